' Edits form or control source files so they call ml_UpdateControls, and removes a line that
' unhooks a LanguageChanged handler. The work is done either on text through the Visual Studio
' automation model (EnvDTE edit points and a TextViewWrapper) or on syntax trees through a Roslyn
' DocumentEditor. Each entry point starts from a class element and looks for a target member:
' Page_Load in web projects, otherwise the constructor. It then either inserts a single call line
' into that member or generates a whole member from text. Outcomes go back as a localized status
' string and a flag, through a list item, a returned tuple, or Ref holders.
Imports System.Text
Imports System.Text.RegularExpressions
Imports EnvDTE
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.Editing
Imports MultiLangBase
Imports MultiLangCodeParser
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangUI
Imports MultiLangUtil

Partial Module modCodeModel
  ''' <summary>
  ''' Finds the first line inside the class that removes the LanguageChanged handler, deletes that
  ''' whole line, and records the outcome on ListItem. The regular expression searched for depends
  ''' on the project's programming language.
  ''' </summary>
  Public Async Function RemoveRemoveHandlerStatementProjectItemAsync(ByVal MLProject As ProjectInfoEx, ByVal ViewWrapper As TextViewWrapper, ByVal ClassEl As EnvDTE.CodeElement, ByVal ListItem As clsLanguageSwitchingCompListItem) As Task
    Try
      If ClassEl IsNot Nothing Then
        Dim StartPoint As EnvDTE.TextPoint = Nothing
        Dim EndPoint As EnvDTE.TextPoint = Nothing

        Dim ClassName As String
        If TypeOf ClassEl Is EnvDTE.CodeClass Then
          With CType(ClassEl, EnvDTE.CodeClass)
            ClassName = .Name
            StartPoint = .StartPoint
            EndPoint = .EndPoint
          End With
        ElseIf TypeOf ClassEl Is Microsoft.VisualStudio.VCCodeModel.VCCodeClass Then
          With CType(ClassEl, Microsoft.VisualStudio.VCCodeModel.VCCodeClass)
            ClassName = .Name
            StartPoint = .StartPoint
            EndPoint = .EndPoint
          End With
        End If

        ' The search starts at the class start point. When FindPattern succeeds it sets LastPoint
        ' to the end of the match, which is why LastPoint is compared with the class end
        ' afterwards.
        Dim FirstPoint As EnvDTE.EditPoint = StartPoint.CreateEditPoint
        Dim LastPoint As EnvDTE.EditPoint = Nothing
        Dim Offset As EnvDTE.EditPoint = Nothing
        Dim BlockFound As Boolean
        Select Case MLProject.ProgrammingLanguage
          Case enumProgrammingLanguage.clVisualBasic
            BlockFound = FirstPoint.FindPattern("RemoveHandler.*LanguageChanged", vsFindOptions.vsFindOptionsRegularExpression, LastPoint)
          Case enumProgrammingLanguage.clCSharp
            BlockFound = FirstPoint.FindPattern("LanguageChanged.*-=.*LanguageChangedDelegate", vsFindOptions.vsFindOptionsRegularExpression, LastPoint)
          Case enumProgrammingLanguage.clCpp
            ' C++ uses the same -= pattern as C#.
            BlockFound = FirstPoint.FindPattern("LanguageChanged.*-=.*LanguageChangedDelegate", vsFindOptions.vsFindOptionsRegularExpression, LastPoint)
        End Select
        If BlockFound = True AndAlso LastPoint.LessThan(EndPoint) Then
          ' Moving LastPoint to column 1 and putting Offset one line below it makes the deletion
          ' cover the entire matched line, including its line break, so no blank line is left.
          LastPoint.StartOfLine()
          Offset = LastPoint.CreateEditPoint
          Offset.LineDown()
          Await ViewWrapper.DeleteAsync(LastPoint, Offset)
          ListItem.RemoveHandlerText = ml_string(798, "Removed")
          ListItem.RemoveHandlerStatus = enumTristate.IsFalse
        Else
          ' Both outcomes set the status to IsFalse, so only the text tells them apart.
          ListItem.RemoveHandlerText = ml_string(847, "Not found")
          ListItem.RemoveHandlerStatus = enumTristate.IsFalse
        End If
      End If
    Catch ex As Exception
      ' Any failure, including a class element of neither handled type, is logged and reported as
      ' Undefined status instead of being rethrown.
      Log(ex.GetType().ToString)
      Log(ex.Message)
      Log(ex.StackTrace)

      ListItem.RemoveHandlerText = "Exception"
      ListItem.RemoveHandlerStatus = enumTristate.Undefined
    End Try
  End Function
  ''' <summary>
  ''' Makes sure the target member of ClassEl calls ml_UpdateControls, either by inserting one line
  ''' into the existing member or by generating a new Page_Load or constructor. Returns the status
  ''' text and whether the call is now in place.
  ''' </summary>
  Public Async Function AddCallToUpdateControlsProjectItemAsync(ByVal ViewWrapper As TextViewWrapper, ByVal Pit As EnvDTE.ProjectItem, ByVal ClassEl As EnvDTE.CodeElement) As Task(Of (String, Boolean))
    Dim FunctionEl As EnvDTE.CodeElement = Nothing
    Dim StartPoint As EnvDTE.EditPoint = Nothing
    Dim IndentString As String = Nothing
    ' Captures the leading whitespace of a line, so new code can copy indentation from the
    ' surrounding code.
    Dim Indent As New Regex("^\s*")
    Dim StatusText As String = ""
    Dim StatusBool As Boolean = False

    If ClassEl IsNot Nothing Then
      Dim IsSupportedClassType As Boolean
      If InWebProject(Pit) = True Then
        FunctionEl = FindMemberFunction(ClassEl, "Page_Load")
        IsSupportedClassType = False
      Else
        ' The language identifier decides which member to look for. The identifier whose generated
        ' text is Visual Basic looks for New; the other two look for a member named like the
        ' class, which is how constructors are named in brace-style code.
        Select Case Pit.FileCodeModel.Language
          Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
            FunctionEl = FindMemberFunction(ClassEl, "New")
            IsSupportedClassType = False
          Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}", "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}"
            FunctionEl = FindMemberFunction(ClassEl, ClassEl.Name)
            IsSupportedClassType = False
          Case Else
            ' IsSupportedClassType being True here marks an unhandled language, which sends the
            ' method to the not-supported status with False.
            IsSupportedClassType = True
        End Select
      End If

      If IsSupportedClassType = True Then
        StatusText = ml_string(841, "Not supported for this project type")
        StatusBool = False
        GoTo LeaveFunction
      End If

      If FunctionEl Is Nothing Then
        ' With no target member, new code goes at the start of the class's closing line, so it
        ' lands just before the class end.
        StartPoint = ClassEl.EndPoint.CreateEditPoint
        StartPoint.StartOfLine()
        Dim EndOfClass As String = StartPoint.GetText(StartPoint.LineLength)
        ' A new member gets the closing line's indent plus two spaces. For example, a closing line
        ' "    End Class" yields six spaces, and the body lines add two more.
        IndentString = Indent.Match(EndOfClass).Value & "  "
        If InWebProject(Pit) Then
          Select Case Pit.FileCodeModel.Language
            Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
              Dim sb As New StringBuilder
              ' The leading empty line separates the generated member from the one before it.
              sb.AppendLine()
              sb.AppendLine(IndentString & "Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load")
              sb.AppendLine(IndentString & "  ml_UpdateControls()")
              sb.AppendLine(IndentString & "End Sub")
              Await ViewWrapper.InsertAsync(StartPoint, sb.ToString)
              StatusText = ml_string(842, "Page_Load() Added")
            Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}", "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}"
              Dim sb As New StringBuilder
              sb.AppendLine()
              sb.AppendLine(IndentString & "protected void Page_Load(object sender, EventArgs e)")
              sb.AppendLine(IndentString & "{")
              sb.AppendLine(IndentString & "  ml_UpdateControls() ;")
              sb.AppendLine(IndentString & "}")
              Await ViewWrapper.InsertAsync(StartPoint, sb.ToString)
              StatusText = ml_string(842, "Page_Load() Added")
          End Select
        Else
          Select Case Pit.FileCodeModel.Language
            Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
              Dim sb As New StringBuilder
              sb.AppendLine()
              sb.AppendLine(IndentString & "Public Sub New")
              sb.AppendLine(IndentString & "  InitializeComponent()")
              sb.AppendLine(IndentString & "  ml_UpdateControls()")
              sb.AppendLine(IndentString & "End Sub")
              Await ViewWrapper.InsertAsync(StartPoint, sb.ToString)
              StatusText = ml_string(843, "New() Added")
            Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}", "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}"
              Dim sb As New StringBuilder
              sb.AppendLine()
              sb.AppendLine(IndentString & "public " & ClassEl.Name & "()")
              sb.AppendLine(IndentString & "{")
              sb.AppendLine(IndentString & "  InitializeComponent() ;")
              sb.AppendLine(IndentString & "  ml_UpdateControls() ;")
              sb.AppendLine(IndentString & "}")
              Await ViewWrapper.InsertAsync(StartPoint, sb.ToString)
              StatusText = ml_string(844, "Constructor added")
          End Select
        End If
        StatusBool = True
        ' The view is saved only on paths that inserted text, not on the already-present or
        ' unsupported paths.
        ViewWrapper.Save()
      Else
        ' If the member already has a line starting with ml_UpdateControls, nothing is changed and
        ' the call counts as present.
        If FindPattern(FunctionEl, "^[ \t]*ml_UpdateControls", vsFindOptions.vsFindOptionsRegularExpression) Then
          StatusText = ml_string(845, "Already present")
          StatusBool = True
        Else
          Dim MatchPoint As EnvDTE.EditPoint = Nothing
          StartPoint = FunctionEl.StartPoint.CreateEditPoint
          ' On success, FindPattern moves StartPoint to the start of the InitializeComponent line
          ' and MatchPoint to the match end. The MatchPoint check rejects hits that fall in later
          ' members. The pattern also accepts a leading Call keyword.
          If StartPoint.FindPattern("^(([ \t]*)|([ \t]*Call[ \t]+))InitializeComponent", vsFindOptions.vsFindOptionsRegularExpression, MatchPoint) AndAlso MatchPoint.LessThan(FunctionEl.EndPoint()) Then
            Dim EndOfClass As String = StartPoint.GetText(StartPoint.LineLength)
            ' The new call copies the indentation of the InitializeComponent line. LineDown puts
            ' it on the following line, so it runs after initialization.
            IndentString = Indent.Match(EndOfClass).Value
            StartPoint.LineDown()
          Else
            ' Without an InitializeComponent call, the helper supplies both the insertion point
            ' inside the member and the indent to use.
            Dim OtherTuple As (EnvDTE.EditPoint, String) = Await GetEditPointAtStartOfFunctionAsync(ViewWrapper, FunctionEl, Pit.FileCodeModel.Language)
            StartPoint = OtherTuple.Item1
            IndentString = OtherTuple.Item2
          End If

          Select Case Pit.FileCodeModel.Language
            Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
              ' Brace-style languages get a trailing semicolon; the Visual Basic form does not.
              Await ViewWrapper.InsertLineAsync(StartPoint, IndentString & "ml_UpdateControls()")
            Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}", "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}"
              Await ViewWrapper.InsertLineAsync(StartPoint, IndentString & "ml_UpdateControls() ;")
          End Select

          ViewWrapper.Save()
          StatusText = ml_string(846, "Added")
          StatusBool = True
        End If
      End If
    End If

' This jump target lets the unsupported case return the tuple without nesting the rest of the
' method.
LeaveFunction:
    Return (StatusText, StatusBool)
  End Function
  ''' <summary>
  ''' Roslyn counterpart of the view-based method. It records edits in RoslynDocEditor instead of
  ''' writing to a view, and reports through the Ref holders. These are reset first, so early exits
  ''' leave an empty text and False.
  ''' </summary>
  Public Async Function AddCallToUpdateControlsWithRoslyn(ByVal RoslynDocEditor As Microsoft.CodeAnalysis.Editing.DocumentEditor, ByVal RoslynClass As Microsoft.CodeAnalysis.SyntaxNode, ByVal ClassName As String, ByVal foc As clsFormOrControl, ByVal StatusText As Ref(Of String), ByVal StatusBool As Ref(Of Boolean)) As Task
    Dim RoslynFunction As Microsoft.CodeAnalysis.SyntaxNode = Nothing
    Dim Indent As New Regex("^\s*")
    Dim UserCodePit As EnvDTE.ProjectItem = foc.UserCodePit
    StatusText.Value = ""
    StatusBool.Value = False

    Dim RoslynUtil As New RoslynUtil
    If RoslynClass IsNot Nothing Then
      Dim IsSupportedClassType As Boolean

      If InWebProject(UserCodePit) = True Then
        RoslynFunction = RoslynUtil.FindFunctionInSyntaxNode(foc.MainFile.RoslynLanguageName, RoslynClass, "Page_Load", Nothing)
        IsSupportedClassType = False
      Else
        ' Outside web projects, an empty or whitespace language identifier is the only unsupported
        ' case; any other value goes on to the constructor lookup.
        If String.IsNullOrWhiteSpace(UserCodePit.FileCodeModel.Language) = True Then
          IsSupportedClassType = True
        Else
          RoslynFunction = RoslynUtil.FindConstructor(foc.MainFile.RoslynLanguageName, RoslynClass, Nothing)
          IsSupportedClassType = False
        End If
      End If

      If IsSupportedClassType = True Then
        StatusText.Value = ml_string(841, "Not supported for this project type")
        StatusBool.Value = False
        GoTo LeaveFunction
      End If

      ' A member with no child nodes is treated like a missing one, and its replacement is
      ' generated from text.
      If RoslynFunction Is Nothing OrElse RoslynFunction.ChildNodes.Count = 0 Then
        ' Roslyn does not support prepend node. Added on end of class if no constructor available
        Dim sb As StringBuilder = Nothing
        If InWebProject(UserCodePit) = True Then

          Select Case UserCodePit.FileCodeModel.Language
            Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
              sb = New StringBuilder
              sb.AppendLine()
              ' Unlike the view-based version, this text carries no base indentation because it is
              ' parsed rather than inserted into a view.
              sb.AppendLine("Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load")
              sb.AppendLine("  ml_UpdateControls()")
              sb.AppendLine("End Sub")
              StatusText.Value = ml_string(842, "Page_Load() Added")
            Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}", "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}"
              sb = New StringBuilder
              sb.AppendLine()
              sb.AppendLine("protected void Page_Load(object sender, EventArgs e)")
              sb.AppendLine("{")
              sb.AppendLine("  ml_UpdateControls() ;")
              sb.AppendLine("}")
              StatusText.Value = ml_string(842, "Page_Load() Added")
          End Select
        Else
          Select Case UserCodePit.FileCodeModel.Language
            Case "{B5E9BD33-6D3E-4B5D-925E-8A43B79820B4}"
              sb = New StringBuilder
              sb.AppendLine()
              sb.AppendLine("Public Sub New")
              sb.AppendLine("  InitializeComponent()")
              sb.AppendLine("  ml_UpdateControls()")
              sb.AppendLine("End Sub")
              StatusText.Value = ml_string(843, "New() Added")
            Case "{B5E9BD34-6D3E-4B5D-925E-8A43B79820B4}", "{B5E9BD32-6D3E-4B5D-925E-8A43B79820B4}"
              sb = New StringBuilder
              sb.AppendLine()
              sb.AppendLine("public " & ClassName & "()")
              sb.AppendLine("{")
              sb.AppendLine("  InitializeComponent() ;")
              sb.AppendLine("  ml_UpdateControls() ;")
              sb.AppendLine("}")
              StatusText.Value = ml_string(844, "Constructor added")
          End Select
        End If
        ' sb stays Nothing when the language identifier matches no case. Then nothing is edited,
        ' StatusText stays empty and StatusBool stays False.
        If Not sb Is Nothing Then
          ' The text is parsed with the main file's Roslyn language name. It is then either added
          ' to the class or swapped in for the empty member, so the class does not end up with two
          ' such members.
          Dim Root As SyntaxNode = Await RoslynUtil.ParseAndGetRootAsync(foc.MainFile.RoslynLanguageName, sb.ToString)
          If RoslynFunction Is Nothing Then
            RoslynDocEditor.AddMember(RoslynClass, Root)
          Else
            RoslynDocEditor.ReplaceNode(RoslynFunction, Root)
          End If
          StatusBool.Value = True
        End If
      Else
        ' Here the call is placed after the InitializeComponent call, and the item is reported
        ' as added.
        RoslynUtil.InsertCallAfterCall(foc.MainFile.RoslynLanguageName, RoslynDocEditor, RoslynFunction, "InitializeComponent", "ml_UpdateControls")
        ' This path makes no already-present check, unlike the EnvDTE-based method.
        StatusText.Value = ml_string(846, "Added")
        StatusBool.Value = True
      End If
    End If

' Reached both by the unsupported-language jump and by normal completion; all results are already
' in the Ref holders.
LeaveFunction:
  End Function
End Module
