' Represents one node of the virtual language tree grid: a project, a component (file) or a single
' text, identified by node type, string ID and names. The NodeType setter and the hide setters
' keep the row's image and the base grid's hidden state in step. A pending flag delays hiding
' while the grid is live. PrePaint fills the tooltips of the row's first two cells from the node
' kind and its associated object. The shared Compare functions and SortKeyComparer order rows by
' sort key, name, ID, path or source position.
Imports System.Collections.Generic
Imports System.Text.RegularExpressions
Imports MultiLangServices
Imports MultiLangCommon

''' <summary>
''' This class represents an entry in the Grid and holds the 
''' information about one entry in the language grid
''' </summary>
''' <remarks></remarks>
Public Class clsLanguageGridRow
  Inherits TreeGridViewVirtual.TreeGridNode

  Private mNodeType As enumNodeType = enumNodeType.ntUndefined
  ''' <summary>
  ''' Stays -1 until a string ID is assigned; the StringId setter reports the previous value to the
  ''' project index.
  ''' </summary>
  Private mStringID As Integer = -1
  Private mOriginalText As String = ""
  Protected mAssociatedObject As Object = Nothing
  Private mSortKey As String = ""
  Private mName As String = ""
  Private mComponentName As String
  Private mRelativeName As String
  Private mFullName As String = ""
  Protected mProject As MultiLangProject.ProjectInfoEx
  Private mTextForUpdate As String
  Private mOnSameLine As List(Of clsLanguageGridRow) = Nothing
  Private mIsVerbatim As Boolean = False
  Private mContainsLineBreak As Boolean = False
  Private mIsConflicted As Boolean = False
  Private mComment As String = ""
  ''' <summary>
  ''' Four flags feed the base IsHidden: the three hide flags ask for hiding, while the pending flag
  ''' or an enabled node type keeps the row visible.
  ''' </summary>
  Private mNodeHiddenPending As Boolean = False
  Private mNodeIsHidden As Boolean = False
  Private mNodeIsHiddenString As Boolean = False
  Private mNodeIsHiddenBlock As Boolean = False
  ''' <summary>
  ''' Duplicate-text flags, case-insensitive and case-sensitive; their setters repaint the row only
  ''' when the value actually changes.
  ''' </summary>
  Private mTextIsDuplicate_CI As Boolean = False
  Private mTextIsDuplicate_CS As Boolean = False
  Public Property TextForOnlineTranslation As String = Nothing
  Public Property EscapesForOnlineTranslation As MatchCollection = Nothing
  Public Property AspNetCoreResx As Boolean = False
  Public Property ClassName As String = Nothing

#Region "Properties"
  ''' <summary>
  ''' Builds a component node that takes its project from the file. The constructor then replaces
  ''' the name with the file's relative path, and the component name is the file's internal name.
  ''' </summary>
  Public Shared Function NewComponentNode(Project As MultiLangProject.ProjectInfoEx, cf As clsFile) As clsLanguageGridRow
    Return New clsLanguageGridRow(enumNodeType.ntComponent, cf.MLProject, cf.RelativePath, cf.InternalName, cf, Nothing)
  End Function

  ''' <summary>
  ''' Uses Name as both the name and the component name, but because a file is given the constructor
  ''' overwrites the name. With RelativePath "Forms\Main.vb" and Name "Main", Name becomes
  ''' "Forms\Main.vb" while ComponentName, SortKey and FullName stay "Main".
  ''' </summary>
  Public Shared Function NewComponentNode(Project As MultiLangProject.ProjectInfoEx, cf As clsFile, Name As String) As clsLanguageGridRow
    Return New clsLanguageGridRow(enumNodeType.ntComponent, cf.MLProject, Name, Name, cf, Nothing)
  End Function

  ''' <summary>
  ''' Creator for a clsLanguageGridRow object
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub New(NType As enumNodeType, Project As MultiLangProject.ProjectInfoEx, Name As String, ComponentName As String, FileObject As clsFile, AssociatedObject As Object)
    ' A subclass built as ntComponent is only logged; construction carries on with the same steps.
    If NType = enumNodeType.ntComponent AndAlso Me.GetType().IsSubclassOf(GetType(clsLanguageGridRow)) Then
      LoggingService.GetService().Log($"enumNodeType.ntComponent used with sub class {Me.GetType().Name}")
    EnD If
    ' Set through the property, not the field, so ImageIndex and the base hidden state are
    ' computed. All hide flags are still False at this point, so the row starts visible.
    Me.NodeType = NType
    mProject = Project
    mFile = FileObject
    mName = Name
    mSortKey = Name
    mFullName = Name
    mComponentName = ComponentName
    mAssociatedObject = AssociatedObject
    ' Project nodes leave the relative name Nothing. Other nodes take the file's relative path, or
    ' the component name when no file is given.
    If Me.NodeType <> enumNodeType.ntProject Then
      If mFile Is Nothing Then
        mRelativeName = mComponentName
      Else
        mRelativeName = mFile.RelativePath
      EnD If
      ' Component nodes display their relative path, so the name passed in survives only in
      ' SortKey and FullName.
      If Me.NodeType = enumNodeType.ntComponent Then
        mName = mRelativeName
      End If
    End If
  End Sub

  '''<summary>
  ''' Unique identifier for each language text
  ''' ...usually just a counter
  ''' </summary>
  ''' <remarks></remarks>
  Public Property StringId() As Integer
    Get
      Return mStringID
    End Get
    Set(value As Integer)
      ' Assigning the current value returns early and leaves the project index alone. Otherwise
      ' the index is updated with this row and its old ID, so mProject must already be set.
      If value = mStringID Then Return
      Dim oldStringID As Integer = mStringID
      mStringID = value
      mProject.AddToStringIDIndex(Me, oldStringID)
    End Set
  End Property

  Public Property OriginalText() As String
    Get
      Return mOriginalText
    End Get
    Set(ByVal value As String)
      ' Nothing is stored as an empty string, so OriginalText never returns Nothing.
      ' ContainsLineBreak is recomputed on each set, and any CR or LF counts: "a" & vbLf & "b"
      ' contains a break.
      If value Is Nothing Then
        mOriginalText = ""
        mContainsLineBreak = False
      Else
        mOriginalText = value
        mContainsLineBreak = mOriginalText.IndexOfAny(vbCrLf.ToCharArray) >= 0
      End If
    End Set
  End Property

  Public Property TextForUpdate() As String
    Get
      Return mTextForUpdate
    End Get
    Set(value As String)
      mTextForUpdate = value
    End Set
  End Property

  Public Property NodeType() As enumNodeType
    Get
      Return mNodeType
    End Get
    Set(ByVal value As enumNodeType)
      mNodeType = value
      ' Only translatable types change the image: 108 for required, 89 for enabled and 88
      ' otherwise. Other types keep their current image.
      If IsTranslatable(mNodeType) Then
        If IsRequired(mNodeType) Then
          ImageIndex = 108
        ElseIf IsEnabled(mNodeType) Then
          ImageIndex = 89
        Else
          ImageIndex = 88
        End If
      End If
      ' The base grid hides the row only when it is neither pending nor enabled and at least one
      ' hide flag is set. An enabled text therefore stays visible even when it is marked hidden.
      MyBase.IsHidden = (Not (mNodeHiddenPending OrElse IsEnabled(mNodeType))) AndAlso (mNodeIsHiddenString OrElse mNodeIsHidden OrElse mNodeIsHiddenBlock)
    End Set
  End Property

  Public Property AssociatedObject As Object
    Get
      Return mAssociatedObject
    End Get
    Set(ByVal Value As Object)
      mAssociatedObject = Value
    End Set
  End Property

  Public Property SortKey() As String
    Get
      Return mSortKey
    End Get
    Set(ByVal value As String)
      mSortKey = value
    End Set
  End Property

  Public Property Name() As String
    Get
      Return mName
    End Get
    Set(ByVal value As String)
      mName = value
    End Set
  End Property

  Public Property FullName() As String
    Get
      Return mFullName
    End Get
    Set(ByVal value As String)
      mFullName = value
    End Set
  End Property

  Public Property ComponentName() As String
    Get
      Return mComponentName
    End Get
    Set(value As String)
      mComponentName = value
    End Set
  End Property

  ' ComponentNames may be overridden for controls asc.
  Public ReadOnly Property RelativeComponentName() As String
    Get
      ' Uses the same rule as the constructor's relative name, but is evaluated on each read,
      ' including for project nodes.
      If mFile Is Nothing Then
        Return mComponentName
      Else
        Return mFile.RelativePath
      EnD If
    End Get
  End Property

  Public Property IsVerbatim As Boolean
    Get
      Return mIsVerbatim
    End Get
    Set(value As Boolean)
      mIsVerbatim = value
    End Set
  End Property

  Public Property IsConflicted() As Boolean
    Get
      Return mIsConflicted
    End Get
    Set(value As Boolean)
      mIsConflicted = value
    End Set
  End Property

  Public Property TextIsDuplicate_CI() As Boolean
    Get
      Return mTextIsDuplicate_CI
    End Get
    Set(value As Boolean)
      If value = mTextIsDuplicate_CI Then Return
      mTextIsDuplicate_CI = value
      Me.InvalidateRow()
    End Set
  End Property

  Public Property TextIsDuplicate_CS() As Boolean
    Get
      Return mTextIsDuplicate_CS
    End Get
    Set(value As Boolean)
      If value = mTextIsDuplicate_CS Then Return
      mTextIsDuplicate_CS = value
      Me.InvalidateRow()
    End Set
  End Property

  Public Property Comment() As String
    Get
      Return mComment
    End Get
    Set(value As String)
      mComment = value
    End Set
  End Property

  Public ReadOnly Property ContainsLineBreak() As Boolean
    Get
      Return mContainsLineBreak
    End Get

  End Property

  Public Property OnSameLine() As List(Of clsLanguageGridRow)
    Get
      Return mOnSameLine
    End Get
    Set(ByVal value As List(Of clsLanguageGridRow))
      mOnSameLine = value
    End Set
  End Property

  Public ReadOnly Property MLProject() As MultiLangProject.ProjectInfoEx
    Get
      Return mProject
    End Get
  End Property

  Public Property Enabled() As Boolean
    Get
      Return IsEnabled(mNodeType)
    End Get
    Set(ByVal value As Boolean)
      ' The type is copied, passed to ModifyEnabled, and then written back through NodeType, so
      ' the image and base hidden state are recomputed.
      Dim nt As enumNodeType = Me.NodeType
      ModifyEnabled(nt, value)
      Me.NodeType = nt
    End Set
  End Property

  Public Property HiddenPending As Boolean
    Get
      Return mNodeHiddenPending
    End Get
    Set(ByVal value As Boolean)
      ' Clearing the pending flag lets a hide flag that is already set hide the row at once,
      ' unless the node is enabled.
      mNodeHiddenPending = value
      MyBase.IsHidden = (Not (mNodeHiddenPending OrElse IsEnabled(mNodeType))) AndAlso (mNodeIsHiddenString OrElse mNodeIsHidden OrElse mNodeIsHiddenBlock)
    End Set
  End Property

  Public Overrides Property IsHidden As Boolean
    Get
      ' Returns the row's own hide flag rather than the base grid's state, so it can be True while
      ' the row is still shown because it is enabled or pending.
      Return mNodeIsHidden
    End Get
    Set(ByVal value As Boolean)
      mNodeIsHidden = value
      ' Hiding is held as pending only when a grid exists and renumbering is not suspended. With
      ' no grid, while renumbering is suspended, or when showing the row, pending is cleared and
      ' the change applies at once.
      mNodeHiddenPending = Not (_grid Is Nothing OrElse _grid.RenumberingSuspended) AndAlso value
      MyBase.IsHidden = (Not (mNodeHiddenPending OrElse IsEnabled(mNodeType))) AndAlso (mNodeIsHiddenString OrElse mNodeIsHidden OrElse mNodeIsHiddenBlock)
    End Set
  End Property

#End Region

  Public Property IsHiddenString As Boolean
    Get
      Return mNodeIsHiddenString
    End Get
    Set(ByVal value As Boolean)
      mNodeIsHiddenString = value
      mNodeHiddenPending = Not (_grid Is Nothing OrElse _grid.RenumberingSuspended) AndAlso value
      MyBase.IsHidden = (Not (mNodeHiddenPending OrElse IsEnabled(mNodeType))) AndAlso (mNodeIsHiddenString OrElse mNodeIsHidden OrElse mNodeIsHiddenBlock)
    End Set
  End Property

  Public Property IsHiddenBlock As Boolean
    Get
      Return mNodeIsHiddenBlock
    End Get
    Set(ByVal value As Boolean)
      mNodeIsHiddenBlock = value
      mNodeHiddenPending = Not (_grid Is Nothing OrElse _grid.RenumberingSuspended) AndAlso value
      MyBase.IsHidden = (Not (mNodeHiddenPending OrElse IsEnabled(mNodeType))) AndAlso (mNodeIsHiddenString OrElse mNodeIsHidden OrElse mNodeIsHiddenBlock)
    End Set
  End Property

#Region "Methods"
  Private mFile As clsFile

  Public Property File As clsFile
    Get
      Return mFile
    End Get
    Private Set(value As clsFile)
      mFile = value
    End Set
  End Property

  ''' <summary>
  ''' Rebuilds the tooltips of cells 1 and 0 of this row, found in the grid by its virtual index, so
  ''' both the grid and the virtual index must be set first. Each line comes from ml_string with an
  ''' ID and a default text. Whether the whole component is ignored decides which of the two
  ''' context-menu hints is shown.
  ''' </summary>
  Public Sub PrePaint()
    Dim sb As System.Text.StringBuilder
    Dim IgnoreAll As Boolean = mProject.ProjectInfo.IsIgnoredModule(Me.ComponentName)
    sb = New System.Text.StringBuilder
    If IsTranslatable(mNodeType) Then
      ' Hidden is tested before enabled. A hidden row gets the enable and unhide hints, an enabled
      ' row only the disable hint, and a visible disabled row the enable and hide hints.
      If IsHidden Then
        sb.AppendLine(ml_string(1648, "Click on check box to enable translation of this text (Space)"))
        sb.AppendLine(ml_string(1649, "Click on moon symbol to unhide the text (Shift+Space)"))
      ElseIf IsEnabled(mNodeType) Then
        sb.AppendLine(ml_string(1650, "Click on check box to disable translation of this text (Space)"))
      Else
        sb.AppendLine(ml_string(1648, "Click on check box to enable translation of this text (Space)"))
        sb.AppendLine(ml_string(1651, "Click on sun symbol to hide the text (Shift+Space)"))
      End If
      If IgnoreAll Then
        sb.AppendLine(ml_string(1652, "Use the context menu to stop ignoring this file (Ctrl+Shift+Space)"))
      Else
        sb.AppendLine(ml_string(1653, "Use the context menu to ignore the whole file (Ctrl+Shift+Space)"))
      End If
      sb.AppendLine()
    ElseIf mNodeType = enumNodeType.ntComponent Then
      If Not Me.IsExpanded Then
        sb.AppendLine(MLString.ml_string(4017, "Expand the node to see texts in this component."))
      End If
      If IgnoreAll Then
        sb.AppendLine(ml_string(1652, "Use the context menu to stop ignoring this file (Ctrl+Shift+Space)"))
      Else
        sb.AppendLine(ml_string(1653, "Use the context menu to ignore the whole file (Ctrl+Shift+Space)"))
      End If
      sb.AppendLine()
    End If
    ' Details depend on the node kind. Control nodes are cast to clsControlsNodeBase for resource,
    ' compiler or ProgID; ASP nodes read an HtmlStringInfo; Razor and source-code nodes show only
    ' the component.
    If IsControls(mNodeType) Then
      Dim cng As clsControlsNodeBase = TryCast(Me, clsControlsNodeBase)
      ' Managed projects show the component, the property, the resource (enabled rows only), and
      ' then either the XAML XPath or the compiler name. Other projects show the ProgID as the
      ' class, with the resource last when the row is enabled.
      If mProject.ManagedCode = True Then
        If IsTranslatable(mNodeType) Then
          sb.AppendLine(ml_string(2179, "Component: ") + mComponentName)
          sb.AppendLine(ml_string(2180, "Property: ") + mFullName)
          If IsEnabled(mNodeType) Then
            sb.AppendLine(ml_string(2181, "Resource: ") + cng.ResourceName)
          End If
          Dim xn As clsXamlNode = TryCast(Me, clsXamlNode)
          If xn IsNot Nothing Then
            sb.AppendLine()
            sb.Append("XPath: " + xn.XPath)
          Else
            sb.Append(ml_string(2182, "Compiler: ") + cng.CompilerName)
          EnD If
        EnD If
      Else
        If IsTranslatable(mNodeType) Then
          sb.AppendLine(ml_string(2179, "Component: ") + mComponentName)
          sb.AppendLine(ml_string(2180, "Property: ") + mFullName)
          sb.Append(ml_string(2183, "Class: ") + cng.ProgID)
          If IsEnabled(mNodeType) Then
            sb.AppendLine()
            sb.Append(ml_string(2181, "Resource: ") + cng.ResourceName)
          End If
        End If
      End If
    ElseIf IsAsp(mNodeType) Then
      ' CType requires the associated object to be an HtmlStringInfo; any other type throws here.
      Dim HSI As HtmlStringInfo = CType(mAssociatedObject, HtmlStringInfo)
      sb.AppendLine(ml_string(2179, "Component: ") + mComponentName)
      If IsEnabled(mNodeType) Then
        sb.AppendLine(ml_string(2180, "Property: ") + mFullName)
        sb.AppendLine(ml_string(2181, "Resource: ") + HSI.ResourceName)
      End If
      sb.Append("Tag: " + HSI.Tag)
    ElseIf IsRazor(mNodeType) Then
      sb.Append(MLString.ml_string(2179, "Component: ") + mComponentName)
    ElseIf IsSourceCode(mNodeType) Then
      sb.Append(MLString.ml_string(2179, "Component: ") + mComponentName)
    EnD If
    Me._grid.Rows(Me._virtualIndex).Cells.Item(1).ToolTipText = sb.ToString
    ' A fresh builder for cell 0. Hidden rows get the unhide and ignore hints, and visible
    ' disabled rows get the hide and ignore hints. Enabled and non-translatable rows get an empty
    ' tooltip.
    sb = New System.Text.StringBuilder
    If IsTranslatable(mNodeType) Then
      If IsHidden Then
        sb.AppendLine(MLString.ml_string(1649, "Click on moon symbol to unhide the text (Shift+Space)"))
        sb.AppendLine(MLString.ml_string(1653, "Use the context menu to ignore the whole file (Ctrl+Shift+Space)"))
      ElseIf IsNotEnabled(mNodeType) Then
        sb.AppendLine(MLString.ml_string(1651, "Click on sun symbol to hide the text (Shift+Space)"))
        sb.AppendLine(MLString.ml_string(1653, "Use the context menu to ignore the whole file (Ctrl+Shift+Space)"))
      End If
    End If
    Me._grid.Rows(Me._virtualIndex).Cells.Item(0).ToolTipText = sb.ToString
  End Sub
#End Region

  Public Shared Function CompareSortKeys(ByVal r1 As clsLanguageGridRow, ByVal r2 As clsLanguageGridRow) As Integer
    Return [String].Compare(r1.SortKey, r2.SortKey)
  End Function

  Public Shared Function CompareNames(ByVal r1 As clsLanguageGridRow, ByVal r2 As clsLanguageGridRow) As Integer
    Return [String].Compare(r1.Name, r2.Name)
  End Function

  Public Shared Function CompareStringIDs(ByVal r1 As clsLanguageGridRow, ByVal r2 As clsLanguageGridRow) As Integer
    ' Compares the IDs as decimal text, not as numbers: 10 sorts before 9 because the first
    ' characters '1' and '9' decide.
    Return [String].Compare(CType(r1.StringId, [String]), CType(r2.StringId, [String]))
  End Function

  Public Shared Function CompareRelativePath(ByVal r1 As clsLanguageGridRow, ByVal r2 As clsLanguageGridRow) As Integer
    Return [String].Compare(r1.RelativeComponentName, r2.RelativeComponentName)
  End Function

  ''' <summary>
  ''' Takes the inner position from an HtmlStringInfo first, then from a SourceStringInfo. For any
  ''' other associated object, Line and Column keep the values the caller passed in.
  ''' </summary>
  Private Sub GetLineCol(ByRef Line As Integer, ByRef Column As Integer)
    Dim HSI As HtmlStringInfo = TryCast(Me.mAssociatedObject, HtmlStringInfo)
    If HSI IsNot Nothing Then
      Line = HSI.InnerPos.Line
      Column = HSI.InnerPos.Column
      Exit Sub
    End If
    Dim SCI As SourceStringInfo = TryCast(Me.mAssociatedObject, SourceStringInfo)
    If SCI IsNot Nothing Then
      Line = SCI.InnerLine
      Column = SCI.InnerChar
      Exit Sub
    End If
    Return
  End Sub

  Public Shared Function CompareInnerPosAscending2(ByVal r1 As clsLanguageGridRow, ByVal r2 As clsLanguageGridRow) As Integer
    Dim line1 As Integer = 0
    Dim line2 As Integer = 0
    Dim column1 As Integer = 0
    Dim column2 As Integer = 0
    r1.GetLineCol(line1, column1)
    r2.GetLineCol(line2, column2)
    If line1 = line2 Then
      Return column1 - column2
    EnD If
    Return line1 - line2
  End Function

  ''' <summary>
  ''' Mirrors the ascending comparison with the operands swapped, so later positions come first and
  ''' rows without a position sort after those with positive positions.
  ''' </summary>
  Public Shared Function CompareInnerPosDescending2(ByVal r1 As clsLanguageGridRow, ByVal r2 As clsLanguageGridRow) As Integer
    Dim line1 As Integer = 0
    Dim line2 As Integer = 0
    Dim column1 As Integer = 0
    Dim column2 As Integer = 0
    r1.GetLineCol(line1, column1)
    r2.GetLineCol(line2, column2)
    If line1 = line2 Then
      Return column2 - column1
    EnD If
    Return line2 - line1
  End Function

End Class

Friend Class SortKeyComparer
  Implements IComparer(Of clsLanguageGridRow)
  ''' <summary>
  ''' Gives the same ordering as CompareSortKeys, packaged as an IComparer for APIs that need a
  ''' comparer object.
  ''' </summary>
  Public Function Compare(ByVal r1 As clsLanguageGridRow, ByVal r2 As clsLanguageGridRow) As Integer Implements IComparer(Of clsLanguageGridRow).Compare
    Return [String].Compare(r1.SortKey, r2.SortKey)
  End Function

End Class
