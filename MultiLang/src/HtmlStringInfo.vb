' Models one node in a tree of strings and tags found in ASP.NET markup: the page root, ASP tags,
' attributes, child property tags, templates, plain text and script blocks. Shared factory
' functions build each kind, and AddChild or AddAttribute link children to a parent. Tag-level
' values such as Tag, ResourceKey, TagIdAttribute and DatabaseControlName are held only by
' Component, AspTag and Template nodes; every other node reads them from its nearest ancestor.
' Positions are stored as PosLineCol values. The edit methods need LoadEditPositions to turn them
' into EnvDTE EditPoints that move with document edits, then SaveEditPositions to read them back
' and drop the edit points.
Imports EnvDTE
Imports MultiLangBase
Imports System.Web
Imports System.ComponentModel
Imports MultiLangDteUtil
Imports MultiLangCommon

Friend Class HtmlStringInfo

#Region "Constructors"
  ''' <summary>
  ''' Private so that instances come only from the shared factories, each of which fixes the node
  ''' type and sets the fields that kind of node uses.
  ''' </summary>
  Private Sub New(ByVal AspNodeType As enumAspNodeType)
    mAspNodeType = AspNodeType
  End Sub

  Public Shared Function NewComponentNode() As HtmlStringInfo
    ' Root node for a page. Every position has absolute offset zero, which LoadEditPositions and
    ' the comparers treat as "no inner span".
    Return New HtmlStringInfo(enumAspNodeType.Component) With {.mStringType = enumHtmlStringType.NotString, .mInnerText = "", .mOuterText = "", .mAspTag = "Page", .mOuterPos = New PosLineCol(0, 0, 0), .mOuterEnd = New PosLineCol(0, 0, 0), .mInnerPos = New PosLineCol(0, 0, 0), .mInnerEnd = New PosLineCol(0, 0, 0)}
  End Function

  Public Shared Function NewBasicText(ByVal InnerText As String, ByVal OriginalText As String, ByVal StartPos As PosLineCol, ByVal EndPos As PosLineCol) As HtmlStringInfo
    ' The inner and outer spans coincide for plain text. InnerText is taken as given, so the
    ' caller supplies already decoded text. The attribute name "Text" is what ResourceName and
    ' DatabaseName end with.
    Return New HtmlStringInfo(enumAspNodeType.Text) With {.mStringType = enumHtmlStringType.Basic, .mInnerText = InnerText, .mOuterText = OriginalText, .mOriginalText = OriginalText, .mAttributeName = "Text", .mOuterPos = StartPos, .mOuterEnd = EndPos, .mInnerPos = StartPos, .mInnerEnd = EndPos}
  End Function

  Public Shared Function NewAspTag(ByVal ASPTag As String, ByVal TagType As Type) As HtmlStringInfo
    ' Starts untranslatable with string type NotString; the reflection checks below decide both
    ' flags, and a null TagType leaves them unchanged.
    Dim HtmlInfo As New HtmlStringInfo(enumAspNodeType.AspTag) With {.mStringType = enumHtmlStringType.NotString, .mAspTag = ASPTag, .mType = TagType, .mAttributeName = "Text", .mCanBeTranslated = False}
    If TagType IsNot Nothing Then
      Dim PropInfo As Reflection.PropertyInfo = TagType.GetProperty("Text")
      If PropInfo IsNot Nothing Then
        ' With WebShowAllProperties set, any String-typed Text property counts as translatable;
        ' otherwise IsLocalizableEx judges the property.
        If AddInSettings.WebShowAllProperties Then
          If PropInfo.PropertyType Is GetType(String) Then HtmlInfo.mCanBeTranslated = True
        Else
          HtmlInfo.mCanBeTranslated = IsLocalizableEx(PropInfo, TagType, "Text")
        End If
      ElseIf String.Compare(TagType.FullName, "System.Web.UI.UserControl", True) = 0 Then
        HtmlInfo.mCanBeTranslated = True
      End If
    End If
    If HtmlInfo.mCanBeTranslated Then
      HtmlInfo.mStringType = enumHtmlStringType.Basic
    Else
      HtmlInfo.mStringType = enumHtmlStringType.NotString
    End If
    Return HtmlInfo
  End Function

  Public Shared Function NewAttributeNode(ByVal AspNodeType As enumAspNodeType, ByVal ASPAttribute As String, ByVal AttributeValue As String) As HtmlStringInfo
    ' Attribute nodes are always Basic and translatable; no positions are set here, so callers set
    ' spans afterwards.
    Return New HtmlStringInfo(AspNodeType) With {.mStringType = enumHtmlStringType.Basic, .mAttributeName = ASPAttribute, .mInnerText = AttributeValue, .mCanBeTranslated = True}
  End Function

  Public Shared Function NewChildTagNode(ByVal ASPAttribute As String, ByVal TagType As Type) As HtmlStringInfo
    ' For a child property tag the attribute name holds the element name, which TagIs compares and
    ' ResourceName and DatabaseName use as a dotted prefix.
    Return New HtmlStringInfo(enumAspNodeType.AspChildTag) With {.mType = TagType, .mStringType = enumHtmlStringType.NotString, .mAttributeName = ASPAttribute}
  End Function

  Public Shared Function NewTemplateTag(ByVal TemplateTag As String, ByVal OuterStartPos As PosLineCol, ByVal OuterEndPos As PosLineCol) As HtmlStringInfo
    Return New HtmlStringInfo(enumAspNodeType.Template) With {.mStringType = enumHtmlStringType.NotString, .mAspTag = TemplateTag, .mOuterPos = OuterStartPos, .mOuterEnd = OuterEndPos}
  End Function

  Public Shared Function NewScriptNode(ByVal OuterPos As PosLineCol, ByVal OuterEnd As PosLineCol, ByVal InnerPos As PosLineCol, ByVal InnerEnd As PosLineCol, ByVal OuterText As String, ByVal InnerText As String, ByVal FirstChar As Char) As HtmlStringInfo
    Dim NewNodeType As enumAspNodeType = enumAspNodeType.Script
    ' FirstChar picks the script kind: for example '=' gives ScriptEquals, '#' gives ScriptHash,
    ' and anything else gives Script. The string type stays at its default value.
    Select Case FirstChar
      Case "#"c
        NewNodeType = enumAspNodeType.ScriptHash
      Case "="c
        NewNodeType = enumAspNodeType.ScriptEquals
      Case Else
        NewNodeType = enumAspNodeType.Script
    End Select
    Return New HtmlStringInfo(NewNodeType) With {.mOuterPos = OuterPos, .mOuterEnd = OuterEnd, .mInnerPos = InnerPos, .mInnerEnd = InnerEnd, .mOuterText = OuterText, .mInnerText = InnerText}
  End Function
#End Region

#Region "Properties"
  Public ReadOnly Property Text As String
    Get
      Return mInnerText
    End Get
  End Property
  Public Property OuterText() As String
    Get
      Return mOuterText
    End Get
    Set(ByVal Value As String)
      mOuterText = Value
    End Set
  End Property
  ''' <summary>
  ''' Setting the raw text also recomputes the displayed text by HTML-decoding and trimming, e.g. "
  ''' A &amp;amp; B " becomes "A &amp; B"; unlike SetInnerPositionAndText it does not collapse inner
  ''' whitespace.
  ''' </summary>
  Public Property OriginalText() As String
    Get
      Return mOriginalText
    End Get
    Set(ByVal Value As String)
      mOriginalText = Value
      mInnerText = HttpUtility.HtmlDecode(mOriginalText).Trim
    End Set
  End Property
  Public Property StringType() As enumHtmlStringType
    Get
      Return mStringType
    End Get
    Set(ByVal Value As enumHtmlStringType)
      mStringType = Value
    End Set
  End Property
  Public Property TagIdAttribute() As String
    Get
      ' Only tag-level nodes answer from their own field; other nodes ask the parent chain, and a
      ' parentless node gives "". The setter always writes this node's field, even where the
      ' getter ignores it.
      Select Case mAspNodeType
        Case enumAspNodeType.Component, enumAspNodeType.AspTag, enumAspNodeType.Template
          Return mTagIdAttribute

        Case Else
          If mParentNode Is Nothing Then
            Return ""
          Else
            Return mParentNode.TagIdAttribute
          End If
      End Select
    End Get
    Set(ByVal Value As String)
      mTagIdAttribute = Value
    End Set
  End Property
  Public ReadOnly Property AttributeName() As String
    Get
      Return mAttributeName
    End Get
  End Property
  ''' <summary>
  ''' LineNumber and ColumnNumber read and write the outer start position.
  ''' </summary>
  Public Property LineNumber() As Integer
    Get
      Return mOuterPos.Line
    End Get
    Set(ByVal Value As Integer)
      mOuterPos.Line = Value
    End Set
  End Property
  Public Property ColumnNumber() As Integer
    Get
      Return mOuterPos.Column
    End Get
    Set(ByVal Value As Integer)
      mOuterPos.Column = Value
    End Set
  End Property
  Public Property CanBeTranslated() As Boolean
    Get
      Return mCanBeTranslated
    End Get
    Set(ByVal value As Boolean)
      mCanBeTranslated = value
    End Set
  End Property
  Public ReadOnly Property OuterPos As PosLineCol
    Get
      Return mOuterPos
    End Get
  End Property
  Public ReadOnly Property OuterEnd As PosLineCol
    Get
      Return mOuterEnd
    End Get
  End Property
  Public ReadOnly Property ResKeyPos As PosLineCol
    Get
      Return mResKeyPos
    End Get
  End Property
  ''' <summary>
  ''' Zero means no meta:resourcekey span is recorded; RemoveMetaResourceKeyAsync does nothing in
  ''' that case.
  ''' </summary>
  Public ReadOnly Property ResKeyLen As Integer
    Get
      Return mResKeyLen
    End Get
  End Property
  Public ReadOnly Property InnerPos As PosLineCol
    Get
      Return mInnerPos
    End Get
  End Property
  Public ReadOnly Property InnerEnd As PosLineCol
    Get
      Return mInnerEnd
    End Get
  End Property
  Public ReadOnly Property InnerPosOffset As Integer
    Get
      Return mInnerPos.AbsoluteOffset
    End Get
  End Property
  Public ReadOnly Property InnerEndOffset As Integer
    Get
      Return mInnerEnd.AbsoluteOffset
    End Get
  End Property
  ''' <summary>
  ''' Derived from absolute offsets, e.g. an inner span from 120 to 131 gives 11.
  ''' </summary>
  Public ReadOnly Property InnerLen As Integer
    Get
      Return mInnerEnd.AbsoluteOffset - mInnerPos.AbsoluteOffset
    End Get
  End Property
  Public Property Index As Integer
    Get
      Return mIndex
    End Get
    Set(ByVal value As Integer)
      mIndex = value
    End Set
  End Property
  ''' <summary>
  ''' Same parent fallback as TagIdAttribute, but a parentless non-tag node gives Nothing rather
  ''' than "".
  ''' </summary>
  Public ReadOnly Property Tag As String
    Get
      Select Case mAspNodeType
        Case enumAspNodeType.Component, enumAspNodeType.AspTag, enumAspNodeType.Template
          Return mAspTag

        Case Else
          If mParentNode Is Nothing Then
            Return Nothing
          Else
            Return mParentNode.Tag
          End If
      End Select
    End Get
  End Property
  Public ReadOnly Property Type As Type
    Get
      Return mType
    End Get
  End Property
  ''' <summary>
  ''' Inherited like Tag; a parentless non-tag node reports False.
  ''' </summary>
  Public Property ResourceKeyPresent() As Boolean
    Get
      Select Case mAspNodeType
        Case enumAspNodeType.Component, enumAspNodeType.AspTag, enumAspNodeType.Template
          Return mResourceKeyPresent

        Case Else
          If mParentNode Is Nothing Then
            Return False
          Else
            Return mParentNode.ResourceKeyPresent
          End If
      End Select
    End Get
    Set(ByVal Value As Boolean)
      mResourceKeyPresent = Value
    End Set
  End Property
  Public Property ResourceKey() As String
    Get
      Select Case mAspNodeType
        Case enumAspNodeType.Component, enumAspNodeType.AspTag, enumAspNodeType.Template
          Return mResourceKey

        Case Else
          If mParentNode Is Nothing Then
            Return ""
          Else
            Return mParentNode.ResourceKey
          End If
      End Select
    End Get
    Set(ByVal Value As String)
      mResourceKey = Value
    End Set
  End Property
  Public Property RealResourceKey As String
    Get
      ' Unlike ResourceKey, this reads only this node's own fields with no parent fallback, and
      ' gives Nothing while the key is not flagged present.
      If Not mResourceKeyPresent Then Return Nothing
      Return mResourceKey
    End Get
    Set(value As String)
      ' Goes through the public setters: Nothing clears the present flag, and any other value,
      ' even "", sets it.
      ResourceKey = value
      ResourceKeyPresent = (value IsNot Nothing)
    End Set
  End Property
  ''' <summary>
  ''' Builds a dotted resource name. Attribute and child-tag nodes start the walk at their parent.
  ''' Each child tag passed adds its name as a prefix, and the first tag-level ancestor ends the
  ''' walk, adding its key if it has one. For example, attribute "HeaderText" under child tag
  ''' "Columns" under a tag keyed "Grid1" gives "Grid1.Columns.HeaderText".
  ''' </summary>
  Public ReadOnly Property ResourceName As String
    Get
      Dim ResName As String = mAttributeName
      Dim ParentNode As HtmlStringInfo = Me
      Select Case ParentNode.AspNodeType
        Case enumAspNodeType.AspAttribute, enumAspNodeType.AspChildTag
          ParentNode = Parent
      End Select
      Dim ResKey As String
      While ParentNode IsNot Nothing
        Select Case ParentNode.AspNodeType
          Case enumAspNodeType.Component, enumAspNodeType.AspTag, enumAspNodeType.Template
            ResKey = ParentNode.ResourceKey
            ' A tag-level ancestor without a key still ends the walk, so the name comes back
            ' without a key prefix, e.g. "Columns.HeaderText".
            If String.IsNullOrEmpty(ResKey) Then Exit While
            ResName = ResKey & "." & ResName
            Exit While
          Case enumAspNodeType.AspChildTag
            ResName = ParentNode.AttributeName & "." & ResName
        End Select
        ParentNode = ParentNode.Parent
      End While
      Return ResName
    End Get
  End Property
  Public ReadOnly Property DatabaseNameValid As Boolean
    Get
      Select Case mAspNodeType
        Case enumAspNodeType.Component, enumAspNodeType.Template
          'can either name of resource key or tag id
          Return mResourceKeyPresent OrElse Not String.IsNullOrEmpty(mTagIdAttribute)

        Case enumAspNodeType.AspTag
          'can either name of resource key or tag id,
          'but not tag id for tags contained within Template tags
          If mResourceKeyPresent Then Return True
          ' Only the immediate parent is tested, so a tag nested inside a child tag of a template
          ' still falls through to the id check.
          If mParentNode IsNot Nothing AndAlso
             mParentNode.AspNodeType = enumAspNodeType.Template Then Return False
          Return Not String.IsNullOrEmpty(mTagIdAttribute)

        Case Else
          If mParentNode IsNot Nothing Then
            Return mParentNode.DatabaseNameValid
          Else
            Return False
          End If
      End Select
    End Get
  End Property
  ''' <summary>
  ''' Mirrors ResourceName, but the prefix is the ancestor's DatabaseControlName. The stop test
  ''' still uses ResourceKey, so a control named "btnOk" with key "Res1" gives "btnOk.Text", while
  ''' one without a key gives just "Text".
  ''' </summary>
  Public ReadOnly Property DatabaseName As String
    Get
      Dim DbName As String = mAttributeName
      Dim ParentNode As HtmlStringInfo = Me
      Select Case ParentNode.AspNodeType
        Case enumAspNodeType.AspAttribute, enumAspNodeType.AspChildTag
          ParentNode = Parent
      End Select
      While ParentNode IsNot Nothing
        Select Case ParentNode.AspNodeType
          Case enumAspNodeType.Component, enumAspNodeType.AspTag, enumAspNodeType.Template
            If String.IsNullOrEmpty(ParentNode.ResourceKey) Then Exit While
            DbName = ParentNode.DatabaseControlName & "." & DbName
            Exit While
          Case enumAspNodeType.AspChildTag
            DbName = ParentNode.AttributeName & "." & DbName
        End Select
        ParentNode = ParentNode.Parent
      End While
      Return DbName
    End Get
  End Property
  Public Property DatabaseControlName() As String
    Get
      Select Case mAspNodeType
        Case enumAspNodeType.Component, enumAspNodeType.AspTag, enumAspNodeType.Template
          Return mDatabaseControlName

        Case Else
          If mParentNode Is Nothing Then
            Return ""
          Else
            Return mParentNode.DatabaseControlName
          End If
      End Select
    End Get
    Set(ByVal Value As String)
      mDatabaseControlName = Value
    End Set
  End Property
  Public ReadOnly Property AspNodeType() As enumAspNodeType
    Get
      Return mAspNodeType
    End Get
  End Property
  Public ReadOnly Property ChildNodes As List(Of HtmlStringInfo)
    Get
      Return mChildNodes
    End Get
  End Property
  ''' <summary>
  ''' True when any child's type is not AspAttribute, so inferred attributes, text and script
  ''' children all count.
  ''' </summary>
  Public ReadOnly Property AnyChildTags As Boolean
    Get
      Dim AnyChild As Boolean = False
      For Each ChildNode As HtmlStringInfo In mChildNodes
        If ChildNode.AspNodeType <> enumAspNodeType.AspAttribute Then
          AnyChild = True
          Exit For
        End If
      Next
      Return AnyChild
    End Get
  End Property
  Public ReadOnly Property Parent As HtmlStringInfo
    Get
      Return mParentNode
    End Get
  End Property
  Public Property NotOurLiteral As Boolean
    Get
      Return mNotOurLiteral
    End Get
    Set(value As Boolean)
      mNotOurLiteral = value
    End Set
  End Property
  ''' <summary>
  ''' Nothing until InitScriptNodes runs.
  ''' </summary>
  Public ReadOnly Property ScriptNodes As List(Of SourceStringInfo)
    Get
      Return mScriptNodes
    End Get
  End Property
  Public ReadOnly Property InferredText As Boolean
    Get
      Return mInferredText
    End Get
  End Property
#End Region

  ''' <summary>
  ''' Nothing clears both texts. Otherwise the text is decoded, trimmed, and each whitespace run is
  ''' collapsed to a single space, e.g. "  Save\r\n   changes " becomes "Save changes".
  ''' </summary>
  Public Sub SetInnerPositionAndText(ByVal StartPos As PosLineCol, ByVal EndPos As PosLineCol, ByVal Text As String)
    mInnerPos = StartPos
    mInnerEnd = EndPos
    If Text Is Nothing Then
      mOriginalText = ""
      mInnerText = ""
      Exit Sub
    End If
    mOriginalText = Text
    mInnerText = HttpUtility.HtmlDecode(mOriginalText).Trim()
    mInnerText = mInnerText.Trim
    mInnerText = System.Text.RegularExpressions.Regex.Replace(mInnerText, "\s+", " ")
  End Sub

  ''' <summary>
  ''' Counts every character except line feeds, e.g. "ab" &amp; vbCrLf &amp; "cd" gives 5.
  ''' </summary>
  Public Function OuterTextCharacterCount() As Integer
    Dim ReturnValue As Integer = 0
    For Each MyChar As Char In mOuterText
      If MyChar <> ControlChars.Lf Then ReturnValue += 1
    Next
    Return ReturnValue
  End Function

  ''' <summary>
  ''' Case-insensitive match. For child tags it compares the element name held in the attribute
  ''' name, not the tag field.
  ''' </summary>
  Public Function TagIs(ByVal TagName As String) As Boolean
    Select Case mAspNodeType
      Case enumAspNodeType.Component, enumAspNodeType.AspTag, enumAspNodeType.Template
        Return String.Compare(mAspTag, TagName, True) = 0
      Case enumAspNodeType.AspChildTag
        Return String.Compare(mAttributeName, TagName, True) = 0
      Case Else
        Return String.Compare(mAspTag, TagName, True) = 0
    End Select
  End Function

  ''' <summary>
  ''' Inferred attributes get their own node type. ResourceTagRequired recurses only into
  ''' AspAttribute and AspChildTag children, so an inferred attribute never forces a resource key on
  ''' its tag.
  ''' </summary>
  Public Function AddAttribute(ByVal AttributeName As String, ByVal AttributeValue As String, Optional ByVal IsInferred As Boolean = False) As HtmlStringInfo
    Dim NodeType As enumAspNodeType = enumAspNodeType.AspAttribute
    If IsInferred Then NodeType = enumAspNodeType.InferredAttribute
    Dim NewInfo As HtmlStringInfo = NewAttributeNode(NodeType, AttributeName, AttributeValue)
    Me.AddChild(NewInfo)
    Return NewInfo
  End Function

  Public Sub SetResourceKeyPosition(ByVal Pos As PosLineCol, ByVal Length As Integer)
    mResKeyPos = Pos
    mResKeyLen = Length
  End Sub

  Public Sub SetTagPositionAndText(ByVal StartPos As PosLineCol, ByVal EndPos As PosLineCol, ByVal Text As String)
    mOuterPos = StartPos
    mOuterEnd = EndPos
    mOuterText = Text
  End Sub

  ''' <summary>
  ''' The back-link set here is what every inherited property and the name walks follow.
  ''' </summary>
  Public Sub AddChild(ByVal Child As HtmlStringInfo)
    mChildNodes.Add(Child)
    Child.mParentNode = Me
  End Sub

  Public Sub ConvertToMaster()
    mAspTag = "Master"
  End Sub

  ''' <summary>
  ''' Turns the node into an untyped "Literal" AspTag. As NotString it is no longer translated
  ''' itself, though ResourceTagRequired still checks its attribute children.
  ''' </summary>
  Public Sub ConvertToAspLiteral()
    mStringType = enumHtmlStringType.NotString
    mAspNodeType = enumAspNodeType.AspTag
    mAspTag = "Literal"
    mType = Nothing
  End Sub

  Public Sub ConvertToHtmlText()
    mStringType = enumHtmlStringType.Basic
    mAspNodeType = enumAspNodeType.Text
  End Sub

  ''' <summary>
  ''' Makes the node a non-string ScriptEquals node.
  ''' </summary>
  Public Sub ConvertToHtmlResource()
    mStringType = enumHtmlStringType.NotString
    mAspNodeType = enumAspNodeType.ScriptEquals
  End Sub

  ''' <summary>
  ''' These edit points exist only between LoadEditPositions and SaveEditPositions. Because
  ''' EditPoints move with document changes, positions stay right across the inserts made in
  ''' between.
  ''' </summary>
  Private mEpOuterPos As EditPoint
  Private mEpOuterEnd As EditPoint
  Private mEpInnerPos As EditPoint
  Private mEpInnerEnd As EditPoint
  Private mEpResKeyPos As EditPoint

  ''' <summary>
  ''' Outer points are always created. Inner and resource-key points are created only when the
  ''' stored absolute offset is non-zero; otherwise they are left Nothing, which
  ''' InsertTextAttributeAsync uses to detect a missing Text attribute.
  ''' </summary>
  Public Sub LoadEditPositions(ByVal ViewWrapper As TextViewWrapper)
    mEpOuterPos = ViewWrapper.EditPointAtLineAndOffset(mOuterPos.Line, mOuterPos.Column)
    mEpOuterEnd = ViewWrapper.EditPointAtLineAndOffset(mOuterEnd.Line, mOuterEnd.Column)
    If mInnerPos.AbsoluteOffset = 0 Then
      mEpInnerPos = Nothing
      mEpInnerEnd = Nothing
    Else
      mEpInnerPos = ViewWrapper.EditPointAtLineAndOffset(mInnerPos.Line, mInnerPos.Column)
      mEpInnerEnd = ViewWrapper.EditPointAtLineAndOffset(mInnerEnd.Line, mInnerEnd.Column)
    End If
    If mResKeyPos.AbsoluteOffset = 0 Then
      mEpResKeyPos = Nothing
    Else
      mEpResKeyPos = ViewWrapper.EditPointAtLineAndOffset(mResKeyPos.Line, mResKeyPos.Column)
    End If
  End Sub

  ''' <summary>
  ''' Needs a prior LoadEditPositions because the outer points are read unconditionally. Outer and
  ''' inner text are re-read from the document; inner text is decoded and trimmed here without
  ''' collapsing whitespace. All edit points are then released.
  ''' </summary>
  Public Sub SaveEditPositions()
    mOuterPos = New PosLineCol(mEpOuterPos.AbsoluteCharOffset, mEpOuterPos.Line, mEpOuterPos.LineCharOffset)
    mOuterEnd = New PosLineCol(mEpOuterEnd.AbsoluteCharOffset, mEpOuterEnd.Line, mEpOuterEnd.LineCharOffset)
    mOuterText = mEpOuterPos.GetText(mEpOuterEnd)
    If mEpInnerPos IsNot Nothing Then
      mInnerPos = New PosLineCol(mEpInnerPos.AbsoluteCharOffset, mEpInnerPos.Line, mEpInnerPos.LineCharOffset)
      mInnerEnd = New PosLineCol(mEpInnerEnd.AbsoluteCharOffset, mEpInnerEnd.Line, mEpInnerEnd.LineCharOffset)
      mOriginalText = mEpInnerPos.GetText(mEpInnerEnd)
      mInnerText = System.Web.HttpUtility.HtmlDecode(mOriginalText).Trim
    End If
    If mEpResKeyPos IsNot Nothing Then
      mResKeyPos = New PosLineCol(mEpResKeyPos.AbsoluteCharOffset, mEpResKeyPos.Line, mEpResKeyPos.LineCharOffset)
    End If
    mEpOuterPos = Nothing
    mEpOuterEnd = Nothing
    mEpInnerPos = Nothing
    mEpInnerEnd = Nothing
    mEpResKeyPos = Nothing
  End Sub

  ''' <summary>
  ''' Copies the parser nodes into a new list and stamps each with this node's outer span as its
  ''' enclosing script range.
  ''' </summary>
  Public Sub InitScriptNodes(ByVal ParserNodes As IEnumerable(Of SourceStringInfo))
    mScriptNodes = New List(Of SourceStringInfo)(ParserNodes)
    For Each ScriptInfo As SourceStringInfo In mScriptNodes
      ScriptInfo.ScriptPos = mOuterPos
      ScriptInfo.ScriptEnd = mOuterEnd
    Next
  End Sub

  ''' <summary>
  ''' Translate always needs a resource key, and Hidden needs one only when CheckHidden is set.
  ''' Otherwise tag-like nodes recurse into attribute and child-tag children, and the first true
  ''' result wins; any other node gives False.
  ''' </summary>
  Public Function ResourceTagRequired(ByVal CheckHidden As Boolean) As Boolean
    Dim ResourceRequired As Boolean = False
    If mStringType = enumHtmlStringType.Translate Then
      ResourceRequired = True
    ElseIf CheckHidden AndAlso mStringType = enumHtmlStringType.Hidden Then
      ResourceRequired = True
    Else
      Select Case mAspNodeType
        Case enumAspNodeType.Component, enumAspNodeType.AspTag, enumAspNodeType.AspChildTag
          For Each ChildInfo As HtmlStringInfo In mChildNodes
            Select Case ChildInfo.AspNodeType
              Case enumAspNodeType.AspAttribute, enumAspNodeType.AspChildTag
                ResourceRequired = ChildInfo.ResourceTagRequired(CheckHidden)
                If ResourceRequired Then Exit For
            End Select
          Next
      End Select
    End If
    Return ResourceRequired
  End Function

  ''' <summary>
  ''' The stored raw text is HTML-encoded while the displayed text stays plain, e.g. "A &lt; B" is
  ''' stored as "A &amp;lt; B".
  ''' </summary>
  Public Sub SetInferredText(ByVal InferredText As String)
    mInferredText = True
    mOriginalText = HttpUtility.HtmlEncode(InferredText)
    mInnerText = InferredText
  End Sub

  ''' <summary>
  ''' Sort comparer. When either node lacks an inner span, outer start offsets decide; e.g. inner
  ''' offsets 40 and 25 give 15, so r2 sorts first. The descending form swaps the operands.
  ''' </summary>
  Public Shared Function CompareInnerPosAscending(ByVal r1 As HtmlStringInfo, ByVal r2 As HtmlStringInfo) As Integer
    If r1.InnerPos.AbsoluteOffset = 0 OrElse r2.InnerPos.AbsoluteOffset = 0 Then
      Return r1.OuterPos.AbsoluteOffset - r2.OuterPos.AbsoluteOffset
    Else
      Return r1.InnerPos.AbsoluteOffset - r2.InnerPos.AbsoluteOffset
    End If
  End Function
  Public Shared Function CompareInnerPosDescending(ByVal r1 As HtmlStringInfo, ByVal r2 As HtmlStringInfo) As Integer
    If r1.InnerPos.AbsoluteOffset = 0 OrElse r2.InnerPos.AbsoluteOffset = 0 Then
      Return r2.OuterPos.AbsoluteOffset - r1.OuterPos.AbsoluteOffset
    Else
      Return r2.InnerPos.AbsoluteOffset - r1.InnerPos.AbsoluteOffset
    End If
  End Function

  ''' <summary>
  ''' Marks the key present before anything else, then loads edit points so that the stored spans
  ''' shift with the insert. Before a closing "/&gt;" or "%&gt;" the insert point steps back two
  ''' characters, otherwise one, before "&gt;". With `runat="server" /&gt;` the text is inserted
  ''' right before "/&gt;", after the existing space.
  ''' </summary>
  Public Async Function InsertMetaResourceKeyAsync(ByVal ViewWrapper As TextViewWrapper, Optional ByVal SelectString As Boolean = True) As Threading.Tasks.Task
    ResourceKeyPresent = True
    LoadEditPositions(ViewWrapper)
    Dim EpInsertPos As EditPoint = ViewWrapper.EditPointAtLineAndOffset(mOuterEnd.Line, mOuterEnd.Column)
    If EpInsertPos.GetText(-2) = "/>" Then
      EpInsertPos.CharLeft(2)
    ElseIf EpInsertPos.GetText(-2) = "%>" Then
      EpInsertPos.CharLeft(2)
    Else
      EpInsertPos.CharLeft(1)
    End If
    ' Ensures a space separates the new attribute from the preceding text.
    If EpInsertPos.GetText(-1) <> " " Then
      Await ViewWrapper.InsertAsync(EpInsertPos, " ")
    End If
    ' Recorded after any added space, so the key span starts at "meta" and its length equals the
    ' inserted attribute, which RemoveMetaResourceKeyAsync later deletes exactly.
    Dim ResourceKeyPos As PosLineCol = New PosLineCol(EpInsertPos.AbsoluteCharOffset, EpInsertPos.Line, EpInsertPos.LineCharOffset)
    Dim MetaResourceKey As String = "meta:resourcekey=""" & ResourceKey & """"
    Await ViewWrapper.InsertAsync(EpInsertPos, MetaResourceKey)
    ' Saving after the insert refreshes the outer end and outer text so they include the new
    ' attribute.
    SaveEditPositions()
    SetResourceKeyPosition(ResourceKeyPos, MetaResourceKey.Length)
    ' Selects from the insert point to the recorded attribute start, then shows the tool window.
    If SelectString Then
      Dim OuterStringSpan As TextSelection = ViewWrapper.TextDoc.Selection
      OuterStringSpan.MoveToLineAndOffset(EpInsertPos.Line, EpInsertPos.LineCharOffset)
      OuterStringSpan.MoveToAbsoluteOffset(ResourceKeyPos.AbsoluteOffset, True)
      controlToolWindow.ShowToolWindow()
    End If
  End Function

  ''' <summary>
  ''' Deletes the recorded attribute length forward from its start, then one preceding space if
  ''' there is one, so ` meta:resourcekey="k"` disappears entirely. The length and present flag are
  ''' reset, but the stored key value is kept.
  ''' </summary>
  Public Async Function RemoveMetaResourceKeyAsync(ByVal ViewWrapper As TextViewWrapper) As Threading.Tasks.Task
    If mResKeyLen <= 0 Then Exit Function
    LoadEditPositions(ViewWrapper)
    Await ViewWrapper.DeleteAsync(mEpResKeyPos, mResKeyLen)
    If mEpResKeyPos.GetText(-1) = " " Then
      Await ViewWrapper.DeleteAsync(mEpResKeyPos, -1)
    End If
    SaveEditPositions()
    mResKeyLen = 0
    mResourceKeyPresent = False
  End Function

  ''' <summary>
  ''' Handles three cases: no inner span, which adds a Text="" attribute before the tag end and
  ''' writes the encoded text between its quotes; an empty inner span, where the text is inserted;
  ''' and otherwise a replacement. It relies on LoadEditPositions having run and does not save
  ''' positions itself.
  ''' </summary>
  Public Async Function InsertTextAttributeAsync(ByVal ViewWrapper As TextViewWrapper, ByVal UnpaddedText As String) As Threading.Tasks.Task
    Dim NewText As String = HttpUtility.HtmlEncode(UnpaddedText)
    If mEpInnerPos Is Nothing Then
      mEpInnerPos = mEpOuterEnd.CreateEditPoint
      ' The point is stepped back only when the next two characters are not "/>": back over "/>"
      ' if that ends the tag, otherwise over the single closing character.
      If mEpInnerPos.GetText(2) <> "/>" Then
        If mEpInnerPos.GetText(-2) = "/>" Then
          mEpInnerPos.CharLeft(2)
        Else
          mEpInnerPos.CharLeft(1)
        End If
      End If
      If mEpInnerPos.GetText(-1) <> " " Then Await ViewWrapper.InsertAsync(mEpInnerPos, " ")
      Await ViewWrapper.InsertAsync(mEpInnerPos, "Text=""""")
      ' Steps back over the closing quote so that the inner edit points sit between the quotes.
      mEpInnerPos.CharLeft(1)
      mEpInnerEnd = mEpInnerPos.CreateEditPoint
      Await ViewWrapper.InsertAsync(mEpInnerEnd, NewText)
    ElseIf mInnerPos.AbsoluteOffset = mInnerEnd.AbsoluteOffset Then
      Await ViewWrapper.InsertAsync(mEpInnerEnd, NewText)
    Else
      Await ViewWrapper.ReplaceTextAsync(mEpInnerPos, mEpInnerEnd, NewText, 0)
    End If
    ' The markup holds the HTML-encoded text and the inner text the plain form; "A & B" is written
    ' as "A &amp; B".
    mOriginalText = NewText
    mInnerText = UnpaddedText
  End Function

  ''' <summary>
  ''' Needs loaded edit points. It inserts at the end of an empty inner span or replaces the
  ''' existing one, and leaves the stored texts unchanged.
  ''' </summary>
  Public Async Function InsertTextAsync(ByVal UnpaddedText As String, ByVal ViewWrapper As TextViewWrapper) As Threading.Tasks.Task
    Dim NewText As String = HttpUtility.HtmlEncode(UnpaddedText)
    If mInnerPos.AbsoluteOffset = mInnerEnd.AbsoluteOffset Then
      Await ViewWrapper.InsertAsync(mEpInnerEnd, NewText)
    Else
      Await ViewWrapper.ReplaceTextAsync(mEpInnerPos, mEpInnerEnd, NewText, 0)
    End If
  End Function

  ''' <summary>
  ''' An empty outer text means nothing to replace, so the text goes in at the outer end; otherwise
  ''' the whole outer span is replaced.
  ''' </summary>
  Public Async Function InsertOuterTextAsync(ByVal NewText As String, ByVal ViewWrapper As TextViewWrapper) As Threading.Tasks.Task
    If mOuterText.IsNullOrEmpty Then
      Await ViewWrapper.InsertAsync(mEpOuterEnd, NewText)
    Else
      Await ViewWrapper.ReplaceTextAsync(mEpOuterPos, mEpOuterEnd, NewText, 0)
    End If
  End Function

#Region "Internal Variables"
  Private mInnerText As String = ""
  Private mOuterText As String = ""
  Private mOriginalText As String = ""
  Private mStringType As enumHtmlStringType
  ''' <summary>
  ''' Decides whether the tag-level properties use this node's fields or the parent's, and which
  ''' ResourceTagRequired and DatabaseNameValid rules apply.
  ''' </summary>
  Private mAspNodeType As enumAspNodeType
  Private mTagIdAttribute As String = Nothing
  Private mAttributeName As String = Nothing
  Private mOuterPos As PosLineCol
  Private mOuterEnd As PosLineCol
  Private mInnerPos As PosLineCol
  Private mInnerEnd As PosLineCol
  Private mResKeyPos As PosLineCol
  Private mResKeyLen As Integer = 0
  ''' <summary>
  ''' -1 until a caller assigns an index.
  ''' </summary>
  Private mIndex As Integer = -1
  Private mAspTag As String = Nothing
  Private mType As Type = Nothing

  ''' <summary>
  ''' Consulted only for Component, AspTag and Template nodes; the other node types inherit these
  ''' from their parent.
  ''' </summary>
  Private mResourceKeyPresent As Boolean = False
  Private mResourceKey As String = Nothing
  Private mDatabaseControlName As String = Nothing
  Private mChildNodes As New List(Of HtmlStringInfo)
  Private mScriptNodes As List(Of SourceStringInfo) = Nothing
  ''' <summary>
  ''' Set only through AddChild; Nothing marks the root for every upward walk.
  ''' </summary>
  Private mParentNode As HtmlStringInfo = Nothing
  Private mCanBeTranslated As Boolean = False
  Private mNotOurLiteral As Boolean = False
  Private mInferredText As Boolean = False
#End Region

End Class
