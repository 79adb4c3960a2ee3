Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports System.Web
Imports EnvDTE
Imports MultiLangCommon
Imports MultiLangProject

''' <summary>
''' Scans ASP.NET markup (.aspx, .ascx, .master and plain HTML pages) into a tree of HtmlStringInfo
''' nodes: the page itself, the server controls with their translatable attributes, the inner
''' property tags and templates of the controls, the static texts and the script blocks with the
''' strings found in their code. ScanWebConfig reads the tag prefixes the project registers, and
''' ScanSingleHtmlFile builds AspTree from the text of one file, which stays in FullText.
''' Positions carry a 0-based offset into FullText and the 1-based line and column the editor's
''' edit points use.
''' </summary>
Friend Class clsHtmlParser

  Private Const WebControlsAssembly As String = "System.Web, Version=4.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a"

  Private mAspTree As HtmlStringInfo = Nothing
  Private mFullText As String = ""
  Private mMLProject As ProjectInfoEx = Nothing

  ''' <summary>
  ''' Namespace and assembly of the controls for each tag prefix, from web.config and the page's
  ''' Register directives.
  ''' </summary>
  Private mTagPrefixes As New Dictionary(Of String, List(Of KeyValuePair(Of String, String)))(StringComparer.OrdinalIgnoreCase)
  Private mWebConfigPrefixes As New Dictionary(Of String, List(Of KeyValuePair(Of String, String)))(StringComparer.OrdinalIgnoreCase)
  ''' <summary>"prefix:name" of the user controls registered with a source file.</summary>
  Private mUserControls As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
  Private mWebConfigUserControls As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

  Private mText As String
  Private mPos As Integer
  Private mLineStarts As List(Of Integer)
  Private mScriptLanguage As enumProgrammingLanguage
  Private mUsedKeys As HashSet(Of String)
  Private mStack As List(Of clsFrame)

  ''' <summary>An open tag whose content belongs to a node of the tree.</summary>
  Private Class clsFrame
    Public Name As String
    Public Info As HtmlStringInfo
    Public Type As Type
    Public SameNameDepth As Integer = 0
    Public HasContent As Boolean = False
    Public TextPending As Boolean = False
  End Class

  Private Class clsAttribute
    Public Name As String
    Public Value As String
    Public Start As Integer
    Public ValueStart As Integer
    Public ValueEnd As Integer
    Public [End] As Integer
  End Class

  Public ReadOnly Property AspTree As HtmlStringInfo
    Get
      Return mAspTree
    End Get
  End Property

  ''' <summary>
  ''' The text AspTree was built from; the offsets of its nodes point into this string.
  ''' </summary>
  Public ReadOnly Property FullText As String
    Get
      Return mFullText
    End Get
  End Property

#Region "web.config"

  ''' <summary>
  ''' Reads the tag prefixes registered in the project's web.config (system.web/pages/controls).
  ''' The asp prefix always stands for System.Web.UI.WebControls.
  ''' </summary>
  Public Sub ScanWebConfig(ByVal MLProject As ProjectInfoEx)
    mMLProject = MLProject
    mWebConfigPrefixes.Clear()
    mWebConfigUserControls.Clear()
    AddPrefix(mWebConfigPrefixes, "asp", "System.Web.UI.WebControls", WebControlsAssembly)

    Dim WebConfig As String = Nothing
    If MLProject IsNot Nothing AndAlso Not String.IsNullOrEmpty(MLProject.BaseDirectory) Then
      WebConfig = Path.Combine(MLProject.BaseDirectory, "web.config")
    End If
    If WebConfig Is Nothing OrElse Not File.Exists(WebConfig) Then Exit Sub

    Try
      Dim Doc As XDocument = XDocument.Load(WebConfig)
      For Each Add As XElement In Doc.Descendants().Where(Function(x) x.Name.LocalName = "add" AndAlso x.Parent IsNot Nothing AndAlso x.Parent.Name.LocalName = "controls")
        Dim Prefix As String = CStr(Add.Attribute("tagPrefix"))
        If String.IsNullOrEmpty(Prefix) Then Continue For
        If Add.Attribute("src") IsNot Nothing Then
          mWebConfigUserControls.Add(Prefix & ":" & CStr(Add.Attribute("tagName")))
        ElseIf Add.Attribute("namespace") IsNot Nothing Then
          AddPrefix(mWebConfigPrefixes, Prefix, CStr(Add.Attribute("namespace")), CStr(Add.Attribute("assembly")))
        End If
      Next
    Catch ex As Exception
      Log("Error reading {0}: {1}", WebConfig, ex.Message)
    End Try
  End Sub

  Private Shared Sub AddPrefix(ByVal Map As Dictionary(Of String, List(Of KeyValuePair(Of String, String))), ByVal Prefix As String, ByVal NameSpace1 As String, ByVal AssemblyName As String)
    Dim Entries As List(Of KeyValuePair(Of String, String)) = Nothing
    If Not Map.TryGetValue(Prefix, Entries) Then
      Entries = New List(Of KeyValuePair(Of String, String))
      Map.Add(Prefix, Entries)
    End If
    Entries.Add(New KeyValuePair(Of String, String)(NameSpace1, AssemblyName))
  End Sub

  ''' <summary>
  ''' The control type of a prefixed tag, or Nothing when its assembly cannot be loaded here.
  ''' </summary>
  Private Function ResolveType(ByVal Prefix As String, ByVal Name As String) As Type
    If mUserControls.Contains(Prefix & ":" & Name) Then Return GetType(System.Web.UI.UserControl)
    Dim Entries As List(Of KeyValuePair(Of String, String)) = Nothing
    If Not mTagPrefixes.TryGetValue(Prefix, Entries) Then Return Nothing
    For Each Entry As KeyValuePair(Of String, String) In Entries
      Try
        Dim T As Type = Nothing
        ' The project's type resolver knows the assemblies the project references
        If mMLProject IsNot Nothing AndAlso mMLProject.TypeResolver IsNot Nothing Then T = mMLProject.TypeResolver.GetType(Entry.Key & "." & Name, False, True)
        If T IsNot Nothing Then
        ElseIf String.Compare(Entry.Key, "System.Web.UI.WebControls", True) = 0 Then
          T = GetType(System.Web.UI.WebControls.WebControl).Assembly.GetType(Entry.Key & "." & Name, False, True)
        ElseIf String.IsNullOrEmpty(Entry.Value) Then
          T = Type.GetType(Entry.Key & "." & Name, False, True)
        Else
          T = Type.GetType(Entry.Key & "." & Name & ", " & Entry.Value, False, True)
        End If
        If T IsNot Nothing Then Return T
      Catch ex As Exception
        ' an assembly that cannot be loaded leaves the tag without type
      End Try
    Next
    Return Nothing
  End Function

#End Region

#Region "Scanning"

  ''' <summary>
  ''' Builds AspTree from the main file of foc: the editor's text when the file is open, otherwise
  ''' the file on disk.
  ''' </summary>
  Public Sub ScanSingleHtmlFile(ByVal foc As clsFormOrControl)
    If foc.MLProject IsNot Nothing Then mMLProject = foc.MLProject
    If mWebConfigPrefixes.Count = 0 Then ScanWebConfig(mMLProject)
    mFullText = ReadText(foc)
    ScanText(mFullText)
  End Sub

  Private Shared Function ReadText(ByVal foc As clsFormOrControl) As String
    Dim Pit As ProjectItem = foc.MainPit
    Try
      If Pit IsNot Nothing AndAlso Pit.Document IsNot Nothing Then
        Dim td = TryCast(Pit.Document.Object("TextDocument"), TextDocument)
        If td IsNot Nothing Then Return td.StartPoint.CreateEditPoint().GetText(td.EndPoint)
      End If
    Catch ex As Exception
      ' a document that cannot be read is taken from disk
    End Try
    Return File.ReadAllText(foc.MainFile.FullPath)
  End Function

  Private Sub ScanText(ByVal Text As String)
    mText = If(Text, "")
    mPos = 0
    mLineStarts = New List(Of Integer) From {0}
    For i As Integer = 0 To mText.Length - 1
      Dim c As Char = mText(i)
      If c = ControlChars.Lf OrElse (c = ControlChars.Cr AndAlso (i + 1 >= mText.Length OrElse mText(i + 1) <> ControlChars.Lf)) Then mLineStarts.Add(i + 1)
    Next

    mTagPrefixes.Clear()
    For Each kv In mWebConfigPrefixes
      mTagPrefixes.Add(kv.Key, New List(Of KeyValuePair(Of String, String))(kv.Value))
    Next
    mUserControls = New HashSet(Of String)(mWebConfigUserControls, StringComparer.OrdinalIgnoreCase)
    mScriptLanguage = If(mMLProject Is Nothing, enumProgrammingLanguage.clCSharp, mMLProject.ProgrammingLanguage)

    ' Keys already on the page are not fabricated again for other tags.
    mUsedKeys = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
    For Each m As Match In Regex.Matches(mText, "meta:resourcekey\s*=\s*[""']([^""']*)[""']", RegexOptions.IgnoreCase)
      mUsedKeys.Add(m.Groups(1).Value)
    Next

    mAspTree = HtmlStringInfo.NewComponentNode()
    mAspTree.ResourceKey = NewResourceKey("Page")
    mAspTree.DatabaseControlName = "Page"
    mStack = New List(Of clsFrame)

    Dim TextStart As Integer = -1
    While mPos < mText.Length
      If mText(mPos) = "<"c AndAlso IsMarkupStart() Then
        If TextStart >= 0 Then AddText(TextStart, mPos)
        TextStart = -1
        ScanMarkup()
      Else
        If TextStart < 0 Then TextStart = mPos
        mPos += 1
      End If
    End While
    If TextStart >= 0 Then AddText(TextStart, mPos)
  End Sub

  Private Function At(ByVal s As String) As Boolean
    Return String.CompareOrdinal(mText, mPos, s, 0, s.Length) = 0
  End Function

  Private Function IsMarkupStart() As Boolean
    If mPos + 1 >= mText.Length Then Return False
    Dim c As Char = mText(mPos + 1)
    Return c = "%"c OrElse c = "!"c OrElse c = "?"c OrElse c = "/"c OrElse Char.IsLetter(c)
  End Function

  Private Function Pos(ByVal Offset As Integer) As PosLineCol
    Dim Line As Integer = mLineStarts.BinarySearch(Offset)
    If Line < 0 Then Line = (Not Line) - 1
    Return New PosLineCol(Offset, Line + 1, Offset - mLineStarts(Line) + 1)
  End Function

  Private Sub SkipPast(ByVal s As String)
    Dim i As Integer = mText.IndexOf(s, mPos, StringComparison.Ordinal)
    mPos = If(i < 0, mText.Length, i + s.Length)
  End Sub

  Private ReadOnly Property CurrentNode As HtmlStringInfo
    Get
      If mStack.Count = 0 Then Return mAspTree
      Return mStack(mStack.Count - 1).Info
    End Get
  End Property

  Private ReadOnly Property CurrentFrame As clsFrame
    Get
      If mStack.Count = 0 Then Return Nothing
      Return mStack(mStack.Count - 1)
    End Get
  End Property

  Private Sub ScanMarkup()
    If At("<%--") Then
      SkipPast("--%>")
    ElseIf At("<%@") Then
      ScanDirective()
    ElseIf At("<%") Then
      ScanScript()
    ElseIf At("<!--") Then
      SkipPast("-->")
    ElseIf At("<!") OrElse At("<?") Then
      SkipPast(">")
    ElseIf At("</") Then
      ScanEndTag()
    Else
      ScanStartTag()
    End If
  End Sub

  ''' <summary>
  ''' Static text; text that is the only content of a control with a Text property becomes the
  ''' control's inner text.
  ''' </summary>
  Private Sub AddText(ByVal StartOffset As Integer, ByVal EndOffset As Integer)
    Dim Raw As String = mText.Substring(StartOffset, EndOffset - StartOffset)
    Dim Decoded As String = HttpUtility.HtmlDecode(Raw).Trim()
    If Decoded.Length = 0 Then Exit Sub
    ' The range leaves out the white space around the text
    While Char.IsWhiteSpace(mText(StartOffset))
      StartOffset += 1
    End While
    While Char.IsWhiteSpace(mText(EndOffset - 1))
      EndOffset -= 1
    End While
    Raw = mText.Substring(StartOffset, EndOffset - StartOffset)

    Dim Frame As clsFrame = CurrentFrame
    If Frame IsNot Nothing AndAlso Frame.TextPending AndAlso Not Frame.HasContent Then
      Frame.Info.SetInnerPositionAndText(Pos(StartOffset), Pos(EndOffset), Raw)
      Frame.HasContent = True
      Exit Sub
    End If
    ' A text takes its tag ID and database name from its parent: that is the HTML server control
    ' it is the first content of (its inner HTML), otherwise the page, so that texts do not share
    ' the name of a control they are only placed in. Its own key is the one it gets when it
    ' becomes a literal.
    Dim Parent As HtmlStringInfo = mAspTree
    If Frame IsNot Nothing AndAlso Not Frame.HasContent AndAlso Frame.Type Is Nothing AndAlso Frame.Info.AspNodeType = enumAspNodeType.AspTag AndAlso
       Not Frame.Name.Contains(":") AndAlso Not ContainerTags.Contains(Frame.Name) Then Parent = Frame.Info
    If Frame IsNot Nothing Then Frame.HasContent = True
    Dim InnerText As String = Regex.Replace(Decoded, "\s+", " ")
    Dim Info As HtmlStringInfo = HtmlStringInfo.NewBasicText(InnerText, Raw, Pos(StartOffset), Pos(EndOffset))
    Info.ResourceKey = NewResourceKey("Literal")
    Info.DatabaseControlName = Info.ResourceKey
    Parent.AddChild(Info)
  End Sub

  Private Shared ReadOnly ContainerTags As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {"html", "head", "body", "form"}

  ''' <summary>
  ''' A code block: &lt;% %&gt;, &lt;%= %&gt;, &lt;%# %&gt; or &lt;%: %&gt;. The strings in its
  ''' code are found by the source parser of the page's language.
  ''' </summary>
  Private Sub ScanScript()
    Dim OuterStart As Integer = mPos
    Dim FirstChar As Char = If(mPos + 2 < mText.Length, mText(mPos + 2), " "c)
    Dim InnerStart As Integer = mPos + 2
    If FirstChar = "="c OrElse FirstChar = "#"c OrElse FirstChar = ":"c Then InnerStart += 1
    Dim InnerEnd As Integer = mText.IndexOf("%>", InnerStart, StringComparison.Ordinal)
    If InnerEnd < 0 Then InnerEnd = mText.Length
    mPos = Math.Min(InnerEnd + 2, mText.Length)

    If CurrentFrame IsNot Nothing Then CurrentFrame.HasContent = True
    Dim InnerText As String = mText.Substring(InnerStart, InnerEnd - InnerStart)
    Dim Script As HtmlStringInfo = HtmlStringInfo.NewScriptNode(Pos(OuterStart), Pos(mPos), Pos(InnerStart), Pos(InnerEnd),
                                                               mText.Substring(OuterStart, mPos - OuterStart), InnerText, FirstChar)
    CurrentNode.AddChild(Script)

    Dim InnerPos As PosLineCol = Pos(InnerStart)
    Dim Parser As New clsSourceParser(mScriptLanguage, If(mMLProject Is Nothing, "MLHIDE", mMLProject.MlHideCommentString))
    Try
      Parser.Parse(New MyCodeBuffer(InnerText, InnerPos.Line, InnerPos.Column), mMLProject, Nothing, False)
      Script.InitScriptNodes(Parser.SubStrings)
    Catch ex As Exception
      Log("Error parsing script at line {0}: {1}", InnerPos.Line, ex.Message)
      Script.InitScriptNodes(New List(Of SourceStringInfo))
    End Try
  End Sub

  ''' <summary>
  ''' Page, Control and Master directives describe the component; Register directives add tag
  ''' prefixes.
  ''' </summary>
  Private Sub ScanDirective()
    Dim OuterStart As Integer = mPos
    mPos += 3
    SkipWhiteSpace()
    Dim Name As String = ReadName()
    Dim Attributes As List(Of clsAttribute) = ReadAttributes("%>")
    If At("%>") Then mPos += 2

    Select Case Name.ToLowerInvariant()
      Case "page", "control", "master"
        If Name.ToLowerInvariant() = "master" Then
          mAspTree.ConvertToMaster()
          mAspTree.DatabaseControlName = "Master"
        End If
        mAspTree.SetTagPositionAndText(Pos(OuterStart), Pos(mPos), mText.Substring(OuterStart, mPos - OuterStart))
        For Each Att As clsAttribute In Attributes
          Select Case Att.Name.ToLowerInvariant()
            Case "language"
              Select Case Att.Value.ToLowerInvariant()
                Case "vb", "vbnet", "vb.net", "visualbasic"
                  mScriptLanguage = enumProgrammingLanguage.clVisualBasic
                Case "c#", "cs", "csharp"
                  mScriptLanguage = enumProgrammingLanguage.clCSharp
              End Select
            Case "meta:resourcekey"
              SetResourceKey(mAspTree, Att)
            Case "title"
              AddAttributeNode(mAspTree, "Title", Att)
          End Select
        Next
      Case "register"
        Dim Prefix As String = AttributeValue(Attributes, "tagprefix")
        If String.IsNullOrEmpty(Prefix) Then Exit Select
        If AttributeValue(Attributes, "src") IsNot Nothing Then
          mUserControls.Add(Prefix & ":" & AttributeValue(Attributes, "tagname"))
        ElseIf AttributeValue(Attributes, "namespace") IsNot Nothing Then
          AddPrefix(mTagPrefixes, Prefix, AttributeValue(Attributes, "namespace"), AttributeValue(Attributes, "assembly"))
        End If
    End Select
  End Sub

  Private Sub ScanEndTag()
    mPos += 2
    Dim Name As String = ReadName()
    SkipPast(">")
    For i As Integer = mStack.Count - 1 To 0 Step -1
      If String.Compare(mStack(i).Name, Name, True) = 0 Then
        If i = mStack.Count - 1 AndAlso mStack(i).SameNameDepth > 0 Then
          mStack(i).SameNameDepth -= 1
        Else
          mStack.RemoveRange(i, mStack.Count - i)
        End If
        Exit Sub
      End If
    Next
  End Sub

  Private Shared ReadOnly VoidElements As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase) From {
    "area", "base", "br", "col", "embed", "hr", "img", "input", "link", "meta", "param", "source", "track", "wbr"}

  Private Sub ScanStartTag()
    Dim OuterStart As Integer = mPos
    mPos += 1
    Dim Name As String = ReadName()
    Dim Attributes As List(Of clsAttribute) = ReadAttributes(">")
    Dim SelfClosing As Boolean = At("/>")
    mPos = Math.Min(mPos + If(SelfClosing, 2, 1), mText.Length)
    Dim TagText As String = mText.Substring(OuterStart, mPos - OuterStart)

    Dim Parent As clsFrame = CurrentFrame
    If Parent IsNot Nothing Then
      Parent.HasContent = True
      If Parent.TextPending Then Parent.TextPending = False
    End If

    Dim Colon As Integer = Name.IndexOf(":"c)
    Dim IsServer As Boolean = String.Compare(AttributeValue(Attributes, "runat"), "server", True) = 0
    Dim Frame As clsFrame = Nothing

    If Colon < 0 AndAlso Not IsServer AndAlso Parent IsNot Nothing AndAlso Parent.Type IsNot Nothing Then
      ' A tag without prefix inside a control is one of its properties: a template or an inner
      ' property tag.
      Dim PropInfo As PropertyInfo = GetPropertyCaseInsensitive(Parent.Type, Name)
      If PropInfo IsNot Nothing Then
        Dim Info As HtmlStringInfo
        If GetType(System.Web.UI.ITemplate).IsAssignableFrom(PropInfo.PropertyType) Then
          Info = HtmlStringInfo.NewTemplateTag(PropInfo.Name, Pos(OuterStart), Pos(mPos))
          Info.ResourceKey = Parent.Info.ResourceKey
          Info.DatabaseControlName = Parent.Info.DatabaseControlName
          Frame = New clsFrame With {.Name = Name, .Info = Info, .Type = Nothing}
        Else
          Info = HtmlStringInfo.NewChildTagNode(PropInfo.Name, PropInfo.PropertyType)
          Info.SetTagPositionAndText(Pos(OuterStart), Pos(mPos), TagText)
          AddAttributeNodes(Info, PropInfo.PropertyType, Attributes)
          Frame = New clsFrame With {.Name = Name, .Info = Info, .Type = PropInfo.PropertyType}
        End If
        Parent.Info.AddChild(Info)
      End If
    ElseIf IsServer OrElse (Colon > 0 AndAlso mTagPrefixes.ContainsKey(Name.Substring(0, Colon))) Then
      Dim LocalName As String = If(Colon > 0, Name.Substring(Colon + 1), Name)
      Dim TagType As Type = If(Colon > 0, ResolveType(Name.Substring(0, Colon), LocalName), Nothing)
      Dim Info As HtmlStringInfo = HtmlStringInfo.NewAspTag(LocalName, TagType)
      Info.SetTagPositionAndText(Pos(OuterStart), Pos(mPos), TagText)
      Dim ID As String = AttributeValue(Attributes, "id")
      Info.TagIdAttribute = ID
      Dim KeyAtt As clsAttribute = Attributes.FirstOrDefault(Function(a) String.Compare(a.Name, "meta:resourcekey", True) = 0)
      If KeyAtt IsNot Nothing Then
        SetResourceKey(Info, KeyAtt)
      Else
        Info.ResourceKey = NewResourceKey(If(String.IsNullOrEmpty(ID), LocalName, ID))
      End If
      Info.DatabaseControlName = If(String.IsNullOrEmpty(ID), Info.ResourceKey, ID)

      Dim TextAtt As clsAttribute = Attributes.FirstOrDefault(Function(a) String.Compare(a.Name, "Text", True) = 0)
      If TextAtt IsNot Nothing AndAlso Not TextAtt.Value.Contains("<%") Then
        Info.SetInnerPositionAndText(Pos(TextAtt.ValueStart), Pos(TextAtt.ValueEnd), TextAtt.Value)
      End If
      ' A literal written by the add-in has its ID as resource key and its text as content.
      If String.Compare(LocalName, "Literal", True) = 0 Then
        Info.NotOurLiteral = Not (TextAtt Is Nothing AndAlso Not String.IsNullOrEmpty(ID) AndAlso (KeyAtt Is Nothing OrElse KeyAtt.Value = ID))
      End If
      If TagType IsNot Nothing Then AddAttributeNodes(Info, TagType, Attributes)
      CurrentNode.AddChild(Info)
      Frame = New clsFrame With {.Name = Name, .Info = Info, .Type = TagType, .TextPending = Info.CanBeTranslated AndAlso TextAtt Is Nothing}
    ElseIf Parent IsNot Nothing AndAlso String.Compare(Parent.Name, Name, True) = 0 AndAlso Not SelfClosing AndAlso Not VoidElements.Contains(Name) Then
      ' A plain tag of the same name inside a server tag closes before the server tag does
      Parent.SameNameDepth += 1
    End If

    If Frame IsNot Nothing AndAlso Not SelfClosing Then mStack.Add(Frame)

    ' Client script and style content is no text to translate
    If Not SelfClosing AndAlso (String.Compare(Name, "script", True) = 0 OrElse String.Compare(Name, "style", True) = 0) Then
      Dim i As Integer = mText.IndexOf("</" & Name, mPos, StringComparison.OrdinalIgnoreCase)
      If i >= 0 Then mPos = i Else mPos = mText.Length
    End If
  End Sub

  ''' <summary>
  ''' Attributes of a control whose property is a localizable string (or any string property with
  ''' the show-all setting). Text is the control's own text, and bound values are no texts.
  ''' </summary>
  Private Sub AddAttributeNodes(ByVal Info As HtmlStringInfo, ByVal T As Type, ByVal Attributes As List(Of clsAttribute))
    For Each Att As clsAttribute In Attributes
      If String.Compare(Att.Name, "Text", True) = 0 AndAlso Info.AspNodeType = enumAspNodeType.AspTag Then Continue For
      If Att.Name.Contains(":") OrElse Att.Value.Contains("<%") Then Continue For
      If String.Compare(Att.Name, "ID", True) = 0 OrElse String.Compare(Att.Name, "runat", True) = 0 Then Continue For
      Dim PropInfo As PropertyInfo = GetPropertyCaseInsensitive(T, Att.Name)
      If PropInfo Is Nothing OrElse PropInfo.PropertyType IsNot GetType(String) Then Continue For
      If AddInSettings.WebShowAllProperties OrElse IsLocalizableEx(PropInfo, T, PropInfo.Name) Then
        AddAttributeNode(Info, PropInfo.Name, Att)
      End If
    Next
  End Sub

  Private Sub AddAttributeNode(ByVal Info As HtmlStringInfo, ByVal Name As String, ByVal Att As clsAttribute)
    Dim Child As HtmlStringInfo = Info.AddAttribute(Name, HttpUtility.HtmlDecode(Att.Value))
    Child.SetTagPositionAndText(Pos(Att.Start), Pos(Att.End), mText.Substring(Att.Start, Att.End - Att.Start))
    Child.SetInnerPositionAndText(Pos(Att.ValueStart), Pos(Att.ValueEnd), Att.Value)
  End Sub

  Private Sub SetResourceKey(ByVal Info As HtmlStringInfo, ByVal Att As clsAttribute)
    Info.ResourceKey = Att.Value
    Info.ResourceKeyPresent = True
    Info.SetResourceKeyPosition(Pos(Att.Start), Att.End - Att.Start)
  End Sub

  ''' <summary>
  ''' A key not used on the page yet, in the form Visual Studio gives local resources: the
  ''' control's ID followed by "Resource1" (or the next free number).
  ''' </summary>
  Private Function NewResourceKey(ByVal BaseName As String) As String
    Dim n As Integer = 1
    While mUsedKeys.Contains(BaseName & "Resource" & n)
      n += 1
    End While
    Dim Key As String = BaseName & "Resource" & n
    mUsedKeys.Add(Key)
    Return Key
  End Function

  Private Shared Function AttributeValue(ByVal Attributes As List(Of clsAttribute), ByVal Name As String) As String
    For Each Att As clsAttribute In Attributes
      If String.Compare(Att.Name, Name, True) = 0 Then Return Att.Value
    Next
    Return Nothing
  End Function

  Private Sub SkipWhiteSpace()
    While mPos < mText.Length AndAlso Char.IsWhiteSpace(mText(mPos))
      mPos += 1
    End While
  End Sub

  Private Function ReadName() As String
    Dim Start As Integer = mPos
    While mPos < mText.Length AndAlso (Char.IsLetterOrDigit(mText(mPos)) OrElse ":_-.".IndexOf(mText(mPos)) >= 0)
      mPos += 1
    End While
    Return mText.Substring(Start, mPos - Start)
  End Function

  ''' <summary>
  ''' Reads attributes up to the end of the tag ("/&gt;" or the given end), which is not passed.
  ''' A quoted value may hold a code block with the same quotes.
  ''' </summary>
  Private Function ReadAttributes(ByVal TagEnd As String) As List(Of clsAttribute)
    Dim Result As New List(Of clsAttribute)
    Do
      SkipWhiteSpace()
      If mPos >= mText.Length OrElse At(TagEnd) OrElse At("/>") Then Exit Do
      Dim Att As New clsAttribute With {.Start = mPos}
      Att.Name = ReadName()
      If Att.Name.Length = 0 Then
        mPos += 1
        Continue Do
      End If
      Dim AfterName As Integer = mPos
      SkipWhiteSpace()
      If mPos < mText.Length AndAlso mText(mPos) = "="c Then
        mPos += 1
        SkipWhiteSpace()
        Dim Quote As Char = If(mPos < mText.Length, mText(mPos), " "c)
        If Quote = """"c OrElse Quote = "'"c Then
          mPos += 1
          Att.ValueStart = mPos
          While mPos < mText.Length AndAlso mText(mPos) <> Quote
            If At("<%") Then SkipPast("%>") Else mPos += 1
          End While
          Att.ValueEnd = Math.Min(mPos, mText.Length)
          If mPos < mText.Length Then mPos += 1
        Else
          Att.ValueStart = mPos
          While mPos < mText.Length AndAlso Not Char.IsWhiteSpace(mText(mPos)) AndAlso mText(mPos) <> ">"c AndAlso Not At("/>")
            mPos += 1
          End While
          Att.ValueEnd = mPos
        End If
        Att.Value = mText.Substring(Att.ValueStart, Att.ValueEnd - Att.ValueStart)
        Att.End = mPos
      Else
        mPos = AfterName
        Att.Value = ""
        Att.ValueStart = mPos
        Att.ValueEnd = mPos
        Att.End = mPos
      End If
      Result.Add(Att)
    Loop
    Return Result
  End Function

#End Region

End Class
