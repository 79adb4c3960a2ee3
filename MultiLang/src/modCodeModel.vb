' Helpers that inspect the Visual Studio code model of a project item. They map file extensions to
' code model languages, classify a class as a WinForms, WPF or web form or control by walking its
' base classes, locate patterns and members inside code elements, and emit source text. The
' central generator, GenerateMlUpdateControls, reads the enabled rows of the controls tree found
' for a form or control and writes a complete ml_UpdateControls method in VB, C# or C++ that
' reassigns each translatable text. The language is taken from the file code model of the user
' code item, so the same row data yields syntax matching that file. Member lookups descend
' namespace by namespace and then hand off to RecursiveFindCodeElement once the enclosing class is
' reached.
Imports System.ComponentModel.Design
Imports System.IO
Imports System.Text
Imports EnvDTE
Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangServices
Imports MultiLangUI
Imports MultiLangUtil
Imports Prodige.Drawing

Partial Module modCodeModel

  ''' <summary>
  ''' Shared separator for splitting a resource name such as "button1.Text" into its root component
  ''' name. It is kept as one array so each Split call reuses it.
  ''' </summary>
  Private ReadOnly DelimiterDot As Char() = New Char() {"."c}

  '--------------------------------------------------------------------------------------------------
  ''' <summary>
  '''  Checks whether the UI type is a WPF window or user control.
  ''' </summary>
  ''' <param name="FocType"> </param>
  ''' <returns> </returns>
  '--------------------------------------------------------------------------------------------------
  Friend Function IsWPF(ByVal FocType As enumFormOrControl) As Boolean
    ' Windows Store pages and user controls are also reported as WPF here, because UiType maps
    ' them to Window.
    Return FocType = enumFormOrControl.Window OrElse FocType = enumFormOrControl.WpfUserControl
  End Function

  Friend Function IsWinForms(ByVal FocType As enumFormOrControl) As Boolean
    ' All four WinForms kinds count, including the derived variants that AnyBasesFormOrControl
    ' produces when a base class lives in the project.
    Return FocType = enumFormOrControl.Form OrElse FocType = enumFormOrControl.DerivedForm OrElse FocType = enumFormOrControl.Control OrElse FocType = enumFormOrControl.DerivedControl
  End Function

  Friend Function ComputerLanguage(ByVal Pit As ProjectItem) As String
    'Computer language .
    Dim Language As String = ""
    Dim Extension As String
    ' The extension comparisons below ignore case, so "Form1.VB" still counts as VB. C and C++
    ' sources and headers all map to the VC language. Any other extension returns an empty string,
    ' which matches none of the language constants.
    Extension = DotExtension(Pit)
    If String.Compare(Extension, ".vb", True) = 0 Then
      Language = CodeModelLanguageConstants.vsCMLanguageVB
    ElseIf String.Compare(Extension, ".cs", True) = 0 Then
      Language = CodeModelLanguageConstants.vsCMLanguageCSharp
    ElseIf String.Compare(Extension, ".c", True) = 0 OrElse String.Compare(Extension, ".cpp", True) = 0 OrElse String.Compare(Extension, ".h", True) = 0 OrElse String.Compare(Extension, ".hpp", True) = 0 Then
      Language = CodeModelLanguageConstants.vsCMLanguageVC
    End If
    Return Language
  End Function

  Friend Sub RemoveUsingMultiLang(ByVal Pit As ProjectItem)
    'Удаление .
    Using Td As New TextViewWrapper(Pit, False) 'Создание .
      Dim TextDoc As EditPoint
      Dim Found As EditPoint = Nothing
      TextDoc = Td.StartEditPoint
      ' The pattern uses the editor's regular expression syntax and is anchored at the start of a
      ' line. Only a using directive for MultiLang, with optional blanks before the semicolon,
      ' matches. The search runs from the document start and places the end of the match in Found.
      If TextDoc.FindPattern("^[ \t]*using[ \t]+MultiLang[ \t]*;", EnvDTE.vsFindOptions.vsFindOptionsFromStart Or EnvDTE.vsFindOptions.vsFindOptionsRegularExpression, Found) Then
        ' Both points are moved to whole-line boundaries: the edit point goes to the start of the
        ' matched line and Found to the start of the following line. Delete then removes the
        ' entire directive line together with its line break.
        TextDoc.StartOfLine()
        Found.StartOfLine()
        Found.LineDown()
        TextDoc.Delete(Found)
      End If
      ' Reached whether or not a line was deleted.
      Td.SaveConditional() 'Сохранение .
    End Using
  End Sub

  '------------------------------------------------------------------------------------------------
  ''' <summary>
  '''  Determines the UI type from the full name of a base class.
  ''' </summary>
  ''' <param name="FullName"> </param>
  ''' <returns> </returns>
  '-------------------------------------------------------------------------------------------------
  Friend Function UiType(ByVal FullName As String) As enumFormOrControl
    'Check the Fullname regarding the UI type.

    FullName = Replace(FullName, "::", ".") ' To allow C++ spelling

    ' Only exact, case-sensitive full names match, so a class that reaches these types through a
    ' project base is not recognized in one step. That is why AnyBasesFormOrControl calls this
    ' once per step of the base chain. For example, "System::Windows::Forms::Form" from C++
    ' becomes "System.Windows.Forms.Form" above and yields Form.
    Select Case FullName
      Case "System.Windows.Forms.Form"
        UiType = enumFormOrControl.Form
      Case "System.Windows.Forms.UserControl", "Microsoft.Office.Tools.Ribbon.OfficeRibbon", "AddinExpress.MSO.ADXAddinModule"
        UiType = enumFormOrControl.Control
      Case "System.Web.UI.Page"
        UiType = enumFormOrControl.WebPage
      Case "System.Web.UI.UserControl"
        UiType = enumFormOrControl.WebControl
      Case "System.Web.UI.MasterPage"
        UiType = enumFormOrControl.MasterPage
      Case "System.Windows.Window"
        UiType = enumFormOrControl.Window
      Case "System.Windows.Controls.UserControl"
        UiType = enumFormOrControl.WpfUserControl
      Case "Windows.UI.Xaml.Controls.Page", "Windows.UI.Xaml.Controls.UserControl"
        UiType = enumFormOrControl.Window ' Treat WindowsStore App as Wpf
      ' Any other base name gives NoneOfThem, which the base-class walk uses as its signal to keep
      ' climbing.
      Case Else
        UiType = enumFormOrControl.NoneOfThem
    End Select
  End Function

  '------------------------------------------------------------------------------------------------
  ''' <summary>
  '''  Scans the base classes of a code class for a form or control.
  ''' </summary>
  ''' <param name="cc"></param>
  ''' <param name="BaseClassName"></param>
  ''' <returns>
  '''   
  ''' </returns>
  '------------------------------------------------------------------------------------------------
  Friend Function AnyBasesFormOrControl(ByVal cc As EnvDTE.CodeClass, ByRef BaseClassName As String) As enumFormOrControl
    Dim Run As Integer = 0
    Dim PartialClassDetected As Boolean = False 'The code class found is partial class and we need to detect the parent
    Dim BaseClassTemp As String = ""

    ' The result doubles as the loop condition: the walk continues only while no UI type has been
    ' recognized. BaseClassName keeps the first non-empty base name read. That is the direct base
    ' of the starting class, not the UI base found further up.
    AnyBasesFormOrControl = enumFormOrControl.NoneOfThem
    BaseClassName = ""

    ' Each pass follows only the first entry of Bases. Worked example: MyForm derives from
    ' BaseForm, which is defined in the project and derives from System.Windows.Forms.Form. Pass
    ' one reads BaseForm, sets the project flag, records its name and moves cc to BaseForm. Pass
    ' two reads the framework Form and yields Form, which the block after the loop turns into
    ' DerivedForm.
    While AnyBasesFormOrControl = enumFormOrControl.NoneOfThem AndAlso Not cc Is Nothing
      ' A class without location information, or without bases, ends the walk with whatever has
      ' been found so far, which at this point is NoneOfThem.
      If cc.InfoLocation = EnvDTE.vsCMInfoLocation.vsCMInfoLocationNone Then Exit While
      If CodeElementsCount(cc.Bases) = 0 Then Exit While
      Dim CodeEl As EnvDTE.CodeElement = cc.Bases.Item(1)
      If CodeEl Is Nothing Then Exit While
      Try
        ' A base defined in the project's own source marks the result for conversion to a derived
        ' kind. Once set, the flag stays set for the rest of the walk.
        If CodeEl.InfoLocation = EnvDTE.vsCMInfoLocation.vsCMInfoLocationProject Then
          'Partial class?
          PartialClassDetected = True
        End If
      Catch ex As Exception
        Log("Error reading InfoLocation in modCodeModel.AnyBasesFormOrControl()")
      End Try

      ' If FullName throws, the name is left empty so UiType is skipped, and the class and its
      ' files are logged for diagnosis. The walk can still continue through the Kind checks below.
      Try
        BaseClassTemp = CodeEl.FullName
      Catch ex As Exception
        BaseClassTemp = ""
        Log("Error reading BaseClassName in modCodeModel.AnyBasesFormOrControl()")
        Log("Class={0}", cc.FullName)
        For fi As Integer = 0 To cc.ProjectItem.FileCount - 1
          Log("ProjectItem={0}", cc.ProjectItem.FileNames(fi))
        Next
      End Try
      If BaseClassTemp.Length > 0 Then
        If BaseClassName.IsNullOrEmpty() Then BaseClassName = BaseClassTemp
        AnyBasesFormOrControl = UiType(BaseClassTemp)
      End If
      If AnyBasesFormOrControl = enumFormOrControl.NoneOfThem Then
        ' To climb, the base element must be usable as a class. A managed class element is
        ' assigned directly, a C++ base is resolved through its late-bound Class property, and any
        ' other kind stops the walk.
        If CodeEl.Kind = EnvDTE.vsCMElement.vsCMElementClass Then
          cc = CodeEl
        ElseIf CodeEl.Kind = vsCMElement.vsCMElementVCBase Then
          cc = CType(CodeEl, Object).Class
        Else
          Exit While
        End If
      End If
      Run += 1
    End While

    ' Only Form and Control have derived variants. Web, WPF and other types are returned unchanged
    ' even when a project base was seen.
    If AnyBasesFormOrControl <> enumFormOrControl.NoneOfThem AndAlso PartialClassDetected Then
      'We have code class and we need to convert it to partial class of the same type
      Select Case AnyBasesFormOrControl
        Case enumFormOrControl.Form
          AnyBasesFormOrControl = enumFormOrControl.DerivedForm
        Case enumFormOrControl.Control
          AnyBasesFormOrControl = enumFormOrControl.DerivedControl
      End Select
    End If
  End Function

  '--------------------------------------------------------------------------------------------------
  ''' <summary>
  '''  Determines whether a code element is a form or control.
  ''' </summary>
  ''' <param name="ce"> </param>
  ''' <returns> </returns>
  '--------------------------------------------------------------------------------------------------
  Friend Function CodeElementFormOrControl(ByVal ce As CodeElement, ByRef BaseClassName As String) As enumFormOrControl
    ' Non-class elements, and elements that do not cast to CodeClass, return NoneOfThem with an
    ' empty base name.
    CodeElementFormOrControl = enumFormOrControl.NoneOfThem
    BaseClassName = ""
    If ce.Kind = vsCMElement.vsCMElementClass Then
      Dim cc As CodeClass
      cc = TryCast(ce, CodeClass)
      If cc Is Nothing Then
        CodeElementFormOrControl = enumFormOrControl.NoneOfThem
      Else
        CodeElementFormOrControl = AnyBasesFormOrControl(cc, BaseClassName)
      End If
    End If
  End Function

  ''' <summary>
  ''' Convenience overload for callers that do not need the base class name.
  ''' </summary>
  Friend Function CodeElementFormOrControl(ByVal ce As EnvDTE.CodeElement) As enumFormOrControl
    Dim BaseClassNameDummy As String = String.Empty
    Return CodeElementFormOrControl(ce, BaseClassNameDummy)
  End Function

  '--------------------------------------------------------------------------------------------------
  ''' <summary>
  '''  Finds <paramref name="Pattern" /> with <paramref name="FindOptions" /> within the range of the body delimited by <paramref name="cel" />.
  ''' </summary>
  ''' <returns>
  '''  <c>True</c> if the pattern is found and at least partially within the body of the Code Element, else <c>False</c>.
  ''' </returns>
  ''' <param name="cel">The Code Element with the required body to search in.</param>
  ''' <param name="Pattern">A string containing the regular expression to search for.</param>
  ''' <param name="FindOptions">A <see cref="vsFindOptions" /> value that contains find options for the search operation.</param>
  '--------------------------------------------------------------------------------------------------
  Friend Function FindPattern(ByVal cel As CodeElement, ByVal Pattern As String, ByVal FindOptions As vsFindOptions) As Boolean

    ' The search starts at the element's start point but is not bounded by the element. The test
    ' afterwards uses Found, which is the end of the match, so the match must end before the
    ' element's end point. A first match that ends past the element gives False.
    Dim TextDoc As EditPoint = cel.StartPoint.CreateEditPoint
    Dim Found As EditPoint = Nothing
    FindPattern = TextDoc.FindPattern(Pattern, FindOptions, Found) AndAlso _
      Found.LessThan(cel.EndPoint)

  End Function

  '--------------------------------------------------------------------------------------------------
  ''' <summary>
  '''  Создание ml_UpdateControls().
  ''' </summary>
  ''' <param name="foc"></param>
  ''' <param name="IndentString"></param>
  ''' <returns> </returns>
  '--------------------------------------------------------------------------------------------------
  Friend Function GenerateMlUpdateControls(ByVal foc As clsFormOrControl, ByVal IndentString As String) As String
    'Creating String ml_UpdateControls() if necessary .
    Dim Pi As ProjectItem = foc.UserCodePit
    ' InternalName serves both as the key into the controls tree and, below, as the source of the
    ' type name passed to the resource manager.
    Dim FullName As String = foc.InternalName
    Dim MLProject As ProjectInfoEx = foc.MLProject
    ' The effective mode drives three choices below: whether a local resources variable is
    ' declared, whether texts come from ml_string calls or resources.GetString, and whether
    ' ApplyResources replaces per-property assignments.
    Dim UpdateControlsMode As enumUpdateControlsMode = foc.EffectiveUpdateControlsMode
    Dim FoundRow As clsLanguageGridRow
    Dim sb As New StringBuilder
    'Creating the header .

    Select Case Pi.FileCodeModel.Language
      ' Header shape: Windows Store projects get a private method. Derived classes override the
      ' method and first call the base version, so the base class's assignments run before this
      ' class's. All others get an overridable or virtual method that derived classes can
      ' override. C++ always gets a plain void method.
      Case CodeModelLanguageConstants.vsCMLanguageVB
        If MLProject.WindowsStoreApp Then
          sb.AppendLine()
          sb.Append(IndentString)
          sb.AppendLine("Private Sub ml_UpdateControls()")
        ElseIf foc.DerivedClass Then
          sb.Append(IndentString)
          sb.AppendLine("Protected Overrides Sub ml_UpdateControls()")
          sb.Append(IndentString)
          sb.AppendLine("  MyBase.ml_UpdateControls()")
        Else
          sb.Append(IndentString)
          sb.AppendLine("Protected Overridable Sub ml_UpdateControls()")
        End If
      Case CodeModelLanguageConstants.vsCMLanguageCSharp
        If MLProject.WindowsStoreApp Then
          sb.Append(IndentString)
          sb.AppendLine("private void ml_UpdateControls()")
          sb.Append(IndentString)
          sb.AppendLine("{")
        ElseIf foc.DerivedClass Then
          sb.Append(IndentString)
          sb.AppendLine("protected override void ml_UpdateControls()")
          sb.Append(IndentString)
          sb.AppendLine("{")
          sb.Append(IndentString)
          sb.AppendLine("  base.ml_UpdateControls() ;")
        Else
          sb.Append(IndentString)
          sb.AppendLine("protected virtual void ml_UpdateControls()")
          sb.Append(IndentString)
          sb.AppendLine("{")
        End If
      Case CodeModelLanguageConstants.vsCMLanguageVC
        sb.Append(IndentString)
        sb.AppendLine("void ml_UpdateControls()")
        sb.Append(IndentString)
        sb.AppendLine("{")
    End Select
    'Creating the necessary variables .
    Dim frmName As String
    'Creating the necessary variables . resources
    If UpdateControlsMode = enumUpdateControlsMode.ExplicitLocal OrElse UpdateControlsMode = enumUpdateControlsMode.ImplicitLocal Then
      ' GetFileNameWithoutExtension drops any path and the text after the last dot, so a name such
      ' as "Form1.vb" gives "Form1". The result is the type whose resources the manager reads.
      frmName = Path.GetFileNameWithoutExtension(foc.InternalName)
      Select Case Pi.FileCodeModel.Language
        Case CodeModelLanguageConstants.vsCMLanguageVB
          sb.Append(IndentString)
          sb.AppendLine(String.Format("  Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType({0}))", frmName))
        Case CodeModelLanguageConstants.vsCMLanguageCSharp
          sb.Append(IndentString)
          sb.AppendLine(String.Format("  System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager ( typeof ( {0} ) );", frmName))
        Case CodeModelLanguageConstants.vsCMLanguageVC
          sb.Append(IndentString)
          sb.AppendLine(String.Format("  System::ComponentModel::ComponentResourceManager^  resources = (gcnew System::ComponentModel::ComponentResourceManager({0}::typeid));", frmName))
      End Select
    End If
    'Writing text for all controls in the form .
    FoundRow = FindComponentInControlsTreeByInternalName(MLProject, FullName)
    If Not FoundRow Is Nothing Then

      ' Records root component names that already have an ApplyResources call. In ExplicitLocal
      ' mode each component is then applied once, even when several of its properties appear as
      ' rows.
      Dim visitedProps As New HashSet(Of String)

      ' Rows come from GetEnabledNodes of the found row, and their order sets the order of the
      ' generated statements.
      Dim allComponentNodes As List(Of clsLanguageGridRow) = GetEnabledNodes(FoundRow)

      For Each row As clsLanguageGridRow In allComponentNodes
        Dim NodeType = row.NodeType
        Dim OrigText As String = row.OriginalText
        ' Only the first line of the original text is embedded, cut at the first CRLF, CR or LF in
        ' turn. For example, "OK" followed by a line break and "Cancel" becomes "OK". This keeps
        ' each generated string literal on one line.
        Dim idxR As Integer = OrigText.IndexOf(vbNewLine)
        If idxR <> -1 Then
          OrigText = OrigText.Substring(0, idxR)
        End If
        idxR = OrigText.IndexOf(ChrW(13))
        If idxR <> -1 Then
          OrigText = OrigText.Substring(0, idxR)
        End If
        idxR = OrigText.IndexOf(ChrW(10))
        If idxR <> -1 Then
          OrigText = OrigText.Substring(0, idxR)
        End If

        If MLProject.WebProject Then
          ' In web projects every row's associated object is cast to HtmlStringInfo. Its tag id
          ' names the server element whose InnerHtml is set.
          Dim prop As HtmlStringInfo = CType(row.AssociatedObject, HtmlStringInfo)

          Select Case Pi.FileCodeModel.Language
            Case CodeModelLanguageConstants.vsCMLanguageVB

              ' VB literals escape a quote by doubling it, so He said "hi" is written as He said
              ' ""hi"".
              Dim Text = Replace(OrigText, """", """""")
              sb.Append(IndentString)
              sb.AppendLine(String.Format("  {0}.InnerHtml = ml_string ( {1}, ""{2}"" )", prop.TagIdAttribute, row.StringId, Text))

            Case CodeModelLanguageConstants.vsCMLanguageCSharp

              ' Replace "\" with "\\" to avoid escapes like "\n", "\t", "\r"
              Dim Text = Replace(OrigText, "\", "\\")
              ' Backslashes must be doubled before quotes are escaped. In the other order, the
              ' backslash added before each quote would itself be doubled and end the literal. For
              ' example, C:\a "b" becomes C:\\a \"b\".
              Text = Replace(Text, """", "\""")
              sb.Append(IndentString)
              sb.AppendLine(String.Format("  {0}.InnerHtml = ml.ml_string ( {1}, ""{2}"" ) ;", prop.TagIdAttribute, row.StringId, Text))

            Case CodeModelLanguageConstants.vsCMLanguageVC

              ' Replace "\" with "\\" to avoid escapes like "\n", "\t", "\r"
              Dim Text = Replace(OrigText, "\", "\\")
              ' Replace """ -> "\"
              Text = Replace(Text, """", "\""")
              sb.Append(IndentString)
              sb.AppendLine(String.Format("  {0}->InnerHtml = ML_STRING ( {1}, ""{2}"" ) ;", prop.TagIdAttribute, row.StringId, Text))

          End Select

        ElseIf MLProject.WindowsStoreApp OrElse IsWPF(foc.UiType) Then
        Else
          ' For WinForms rows, CompilerName is the target expression, with $this standing for the
          ' root object. ResourceName is the key in the form's resources, and its part before the
          ' first dot names the component.
          Dim cpn = TryCast(row, clsControlsNodeBase)
          Dim CompilerName As String = cpn.CompilerName
          Dim ResourceName As String = cpn.ResourceName
          Select Case Pi.FileCodeModel.Language
            Case CodeModelLanguageConstants.vsCMLanguageVB
              ' $this becomes Me so the generated code refers to the current instance.
              CompilerName = Replace(CompilerName, "$this", "Me")
              Dim Text As String = Replace(OrigText, """", """""")
              Dim str_name1 As String
              ' Only ExplicitGlobal reads the text through an ml_string call with the string id
              ' and the escaped text. Every other mode reads resources.GetString with the resource
              ' key.
              If UpdateControlsMode = enumUpdateControlsMode.ExplicitGlobal Then
                If MLProject.SourceCodeSupport = enumSourceCodeSupport.MLString Then
                  str_name1 = String.Format("ml_string ( {0}, ""{1}"" )", row.StringId, Text)
                Else
                  str_name1 = String.Format("ml_string ( {0}, ""{1}"" )", row.StringId, Text)
                End If
              Else
                str_name1 = String.Format("resources.GetString(""{0}"")", ResourceName)
              End If
              ' Extended properties carry a whole statement in CompilerName, with ? marking where
              ' the text expression goes. They are therefore written as they stand after the
              ' substitution rather than as an assignment.
              If NodeType = enumNodeType.ntExtendedProperty Then
                CompilerName = CompilerName.Replace("?", str_name1)
                sb.Append(IndentString)
                sb.AppendLine(String.Format("  {0}", CompilerName))
              ElseIf UpdateControlsMode = enumUpdateControlsMode.ExplicitLocal Then

                ' In ExplicitLocal mode the row is reduced to its root component. "button1.Text"
                ' and "button1.ToolTip" both give "button1", producing a single
                ' ApplyResources(Me.button1, "button1") line, while "$this" applies resources to
                ' the instance itself.
                Dim rootPropName As String() = ResourceName.Split(DelimiterDot)
                Dim rootPropNameStr As String = rootPropName(0)
                If Not visitedProps.Contains(rootPropNameStr) Then
                  visitedProps.Add(rootPropNameStr)

                  If rootPropNameStr = "$this" Then
                    sb.Append(IndentString)
                    sb.AppendLine("  resources.ApplyResources(Me, ""$this"")")
                  Else
                    sb.Append(IndentString)
                    sb.AppendLine(String.Format("  resources.ApplyResources(Me.{0}, ""{1}"")", rootPropNameStr, rootPropNameStr))
                  End If

                End If

              Else
                ' Remaining modes emit a plain assignment. For example, a CompilerName of
                ' "Me.button1.Text" yields Me.button1.Text = resources.GetString("button1.Text")
                ' when the key is "button1.Text".
                sb.Append(IndentString)
                sb.AppendLine(String.Format("  {0} = {1}", CompilerName, str_name1))
              End If
            Case CodeModelLanguageConstants.vsCMLanguageCSharp
              CompilerName = Replace(CompilerName, "$this", "this")
              Dim Text As String = Replace(OrigText, "\", "\\")
              Text = Replace(Text, """", "\""")
              Dim str_name2 As String
              ' C# differs from VB in ExplicitGlobal mode: when source support is not MLString,
              ' the text comes from the member ml_resources.MultiLang._ followed by the string id
              ' instead of an ml_string call.
              If UpdateControlsMode = enumUpdateControlsMode.ExplicitGlobal Then
                If MLProject.SourceCodeSupport = enumSourceCodeSupport.MLString Then
                  str_name2 = String.Format("ml.ml_string ( {0}, ""{1}"" )", row.StringId, Text)
                Else
                  str_name2 = String.Format("ml_resources.MultiLang._{0}", row.StringId)
                End If
              Else
                str_name2 = String.Format("resources.GetString(""{0}"")", ResourceName)
              End If
              If NodeType = enumNodeType.ntExtendedProperty Then
                CompilerName = CompilerName.Replace("?", str_name2)
                sb.Append(IndentString)
                sb.AppendLine(String.Format("  {0} ;", CompilerName))
              ElseIf UpdateControlsMode = enumUpdateControlsMode.ExplicitLocal Then
                Dim rootPropName As String() = ResourceName.Split(DelimiterDot)
                Dim rootPropNameStr As String = rootPropName(0)
                If Not visitedProps.Contains(rootPropNameStr) Then
                  visitedProps.Add(rootPropNameStr)
                  If rootPropNameStr = "$this" Then
                    sb.Append(IndentString)
                    sb.AppendLine("  resources.ApplyResources(this, ""$this"") ;")
                  Else
                    sb.Append(IndentString)
                    sb.AppendLine(String.Format("  resources.ApplyResources(this.{0}, ""{1}"") ;", rootPropNameStr, rootPropNameStr))
                  End If
                End If
              Else
                sb.Append(IndentString)
                sb.AppendLine(String.Format("  {0} = {1} ;", CompilerName, str_name2))
              End If
            Case CodeModelLanguageConstants.vsCMLanguageVC
              ' C++ needs this and -> for member access, so every dot in the target expression is
              ' converted. Resource keys keep their dots and are passed to GetString as wide
              ' literals with the L prefix.
              CompilerName = Replace(CompilerName, "$this", "this")
              CompilerName = Replace(CompilerName, ".", "->")
              Dim Text As String = Replace(OrigText, "\", "\\")
              Text = Replace(Text, """", "\""")
              Dim str_name As String
              If UpdateControlsMode = enumUpdateControlsMode.ExplicitGlobal Then
                str_name = String.Format("ML_STRING ( {0}, ""{1}"" )", row.StringId, Text)
              Else
                str_name = String.Format("resources->GetString(L""{0}"")", ResourceName)
              End If
              If NodeType = enumNodeType.ntExtendedProperty Then
                CompilerName = CompilerName.Replace("?", str_name)
                sb.Append(IndentString)
                sb.AppendLine(String.Format("  {0} ;", CompilerName))
              ElseIf UpdateControlsMode = enumUpdateControlsMode.ExplicitLocal Then
                Dim rootPropName As String() = ResourceName.Split(DelimiterDot)
                Dim rootPropNameStr As String = rootPropName(0)
                If Not visitedProps.Contains(rootPropNameStr) Then
                  visitedProps.Add(rootPropNameStr)
                  If rootPropNameStr = "$this" Then
                    sb.Append(IndentString)
                    sb.AppendLine("  resources->ApplyResources(this, ""$this"") ;")
                  Else
                    sb.Append(IndentString)
                    sb.AppendLine(String.Format("  resources->ApplyResources(this->{0}, L""{1}"") ;", rootPropNameStr, rootPropNameStr))
                  End If
                End If
              Else
                sb.Append(IndentString)
                sb.AppendLine(String.Format("  {0} = {1} ;", CompilerName, str_name))
              End If
          End Select
        End If
      Next
    End If

    ' Closes the method in the same language as the header. For a file whose language is none of
    ' the three, nothing is appended anywhere and an empty string is returned.
    Select Case Pi.FileCodeModel.Language
      Case CodeModelLanguageConstants.vsCMLanguageVB
        sb.Append(IndentString)
        sb.AppendLine("End Sub")
      Case CodeModelLanguageConstants.vsCMLanguageCSharp
        sb.Append(IndentString)
        sb.AppendLine("}")
      Case CodeModelLanguageConstants.vsCMLanguageVC
        sb.Append(IndentString)
        sb.AppendLine("}")
    End Select
    Return sb.ToString()
  End Function

  '------------------------------------------------------------------------------------------------
  ' Checks whether the file type of the project item supports a code model.
  Friend Function SupportsFileCodeModel(ByVal Pit As ProjectItem) As Boolean
    ' The comparison here is exact, while ComputerLanguage ignores case.
    Dim Extension As String = DotExtension(Pit)
    If Extension = ".vb" OrElse Extension = ".cs" OrElse Extension = ".h" OrElse Extension = ".c" OrElse Extension = ".hpp" OrElse Extension = ".cpp" Then
      SupportsFileCodeModel = True
    Else
      SupportsFileCodeModel = False
    End If
  End Function

  '------------------------------------------------------------------------------------------------
  ' Saves the project item.
  Friend Sub SaveProjectItem(ByVal Pit As ProjectItem)
    'Saving modified documents. .
    If Not Pit.Document Is Nothing Then
      ' An item open in an editor is saved through its document; otherwise the project item itself
      ' is saved.
      Pit.Document.Save()
    Else
      Pit.Save()
    End If
  End Sub

  Friend Function RootIsFormControlWebPage(ByVal Host As IDesignerHost) As Boolean
    ' True when the designer's root component is a WinForms form or user control, a web page or
    ' web user control, or a Picture. WPF roots are not included.
    If TypeOf Host.RootComponent Is System.Windows.Forms.Form OrElse _
   TypeOf Host.RootComponent Is System.Windows.Forms.UserControl OrElse _
   TypeOf Host.RootComponent Is System.Web.UI.Page OrElse _
   TypeOf Host.RootComponent Is System.Web.UI.UserControl OrElse _
   TypeOf Host.RootComponent Is Picture Then
      Return True
    Else
      Return False
    End If
  End Function

  '--------------------------------------------------------------------------------------------------
  ''' <summary>
  '''  Finds the <see cref="T:EnvDTE.CodeElement" /> of the function / member with <paramref name="Name" /> within
  '''  <paramref name="ce" />.
  ''' </summary>
  ''' <param name="ce">The code element to search the member in.</param>
  ''' <param name="Name">The name of the member to find.</param>
  ''' <returns>The <see cref="T:EnvDTE.CodeElement" /> of the function found or <c>null</c>.</returns>
  '--------------------------------------------------------------------------------------------------
  Friend Function FindMemberFunction(ByVal ce As CodeElement, ByVal Name As String) As CodeElement
    ' Delegates to the children search, restricted to functions that are not shared and to the
    ' direct members of ce. The remaining arguments are False and a starting depth of 0.
    Return RecursiveFindCodeElementInChildren(Name, vsCMElement.vsCMElementFunction, ce, enumShared.IsNotShared, enumScanClasses.OneLevelOnly, False, 0)
  End Function

  '--------------------------------------------------------------------------------------------------
  ''' <summary>
  '''  Finds a <see cref="T:EnvDTE.CodeElement" /> in a class.
  ''' </summary>
  ''' <param name="ClassName">The full name of the class element to check down children for </param>
  ''' <param name="ElementName">The  name of the code element to search for </param>
  ''' <param name="ElementKind">The kind of the code element to search for </param>
  ''' <param name="Elements">The code element collection to search through </param>
  ''' <param name="Depth"></param>
  ''' <returns>The <see cref="T:EnvDTE.CodeElement" /> or <c>null</c>.</returns>
  '--------------------------------------------------------------------------------------------------
  Friend Function RecursiveFindCodeElementInClass(ByVal ClassName As String, ByVal ElementName As String, ByVal ElementKind As vsCMElement, ByVal Elements As CodeElements, Optional ByVal Depth As Integer = 0) As CodeElement
    ' UseFullName stays False, so the namespace and class comparisons below use each element's
    ' short Name.
    Dim UseFullName = False
    Dim Found As CodeElement = Nothing

    ' An empty collection, or one whose enumerator cannot be obtained, returns Nothing without
    ' raising an error. The enumerator probe guards the For Each below.
    If CodeElementsCount(Elements) > 0 Then
      Dim canIterate As Boolean = False
      Try
        CType(Elements, IEnumerable).GetEnumerator()
        canIterate = True
      Catch ex As Exception
        'Unable to use for each in the class
      End Try

      If canIterate Then
        For Each el As CodeElement In Elements
          If el.Kind = vsCMElement.vsCMElementNamespace Then
            ' For VB, the Namespace.Name is identical to the last part of the Namespace.Fullname
            ' For C#, the Namespace.Name is the same as Namespace.Fullname
            ' To unify the code we will always use Namespace.Name if VB and Namespace.Fullname if not VB
            Dim NsName As String = If(UseFullName, el.FullName, el.Name)

            ' Remove "Global." - the sub-root namespace in VB and ignore case
            If NsName.StartsWith("Global.", StringComparison.InvariantCultureIgnoreCase) Then
              ' Seven is the length of "Global.", so "Global.MyApp" becomes "MyApp".
              NsName = NsName.Substring(7)
            End If
            ' The trailing dot keeps a namespace from matching a longer name that merely starts
            ' with it. For example, "App." does not match "AppTools.Form1".
            NsName = NsName & "."

            ' Worked example: for ClassName "MyApp.UI.Form1", namespace MyApp matches and its
            ' members are searched for "UI.Form1". Then UI matches and its members are searched
            ' for "Form1", where the class branch below takes over. This prefix test is
            ' case-sensitive, while the class comparison uses EqualsNoCase.
            If ClassName.StartsWith(NsName) Then
              ' If right, remove namespace from class name and rescan namespace
              Dim shorterName As String = ClassName.Substring(NsName.Length)

              Dim subCodeElements As CodeElements = Nothing

              ' Managed and C++ namespaces expose Members through different types, so each is cast
              ' explicitly. A namespace of neither type is skipped.
              If TypeOf el Is EnvDTE.CodeNamespace Then
                subCodeElements = CType(el, EnvDTE.CodeNamespace).Members

              ElseIf TypeOf el Is Microsoft.VisualStudio.VCCodeModel.VCCodeNamespace Then
                subCodeElements = CType(el, Microsoft.VisualStudio.VCCodeModel.VCCodeNamespace).Members

              End If

              If subCodeElements IsNot Nothing Then
                Found = RecursiveFindCodeElementInClass(shorterName, ElementName, ElementKind, _
                  subCodeElements, Depth + 1)
              End If
            End If

          ElseIf el.Kind = vsCMElement.vsCMElementClass Then
            ' For VB, the Class.Name is identical to the last part of the Class.Fullname
            ' For C#, the Class.Name is the same as Class.Fullname
            ' To unify the code we will always use Class.Name if VB and Class.Fullname if not VB
            Dim ElName As String = If(UseFullName, el.FullName, el.Name)
            ' On a class match, the class's members are searched with RecursiveFindCodeElement for
            ' the wanted name and kind, limited to non-shared elements and with class scanning
            ' enabled.
            If ElName.EqualsNoCase(ClassName) Then

              ' Be smart :-) Now use all members of the class
              ' Otherwise e.g. buttons in Forms will cause an error
              Dim subCodeElements As CodeElements = Nothing


              If TypeOf el Is EnvDTE.CodeClass Then
                subCodeElements = CType(el, EnvDTE.CodeClass).Members

              ElseIf TypeOf el Is Microsoft.VisualStudio.VCCodeModel.VCCodeClass Then
                subCodeElements = CType(el, Microsoft.VisualStudio.VCCodeModel.VCCodeClass).Members

              End If

              If subCodeElements IsNot Nothing Then
                Found = RecursiveFindCodeElement(ElementName, ElementKind, subCodeElements, _
                  enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
              End If
            End If
          End If

          ' The first hit in collection order ends the scan; later namespaces or classes are not
          ' examined.
          If Found IsNot Nothing Then
            Exit For
          End If
        Next
      End If
    End If

    Return Found
  End Function

  Friend Function RecursiveFindCodeElementEx(ByVal ElementName As String, ByVal ElementKind As vsCMElement, ByVal Elements As CodeElements) As CodeElement
    ' Runs RecursiveFindCodeElement over the given collection with fixed settings: non-shared
    ' elements only, no scanning into classes, the flag set to True and depth 0.
    RecursiveFindCodeElementEx = RecursiveFindCodeElement(ElementName, ElementKind, Elements, enumShared.IsNotShared, enumScanClasses.No, True, 0)
  End Function
End Module
