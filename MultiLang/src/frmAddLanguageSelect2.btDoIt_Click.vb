' Applies the pending language-select actions from the form's action list to the open project
' through the Visual Studio automation model (EnvDTE). The click handler walks Me.Hits, skips each
' item that was present at the start or has already finished, and dispatches on its action code.
' The actions add template files, write or edit a Sub Main or WinMain, clear the startup object,
' add VB application events and startup handlers, or patch WPF and OnLaunched startup code. Code
' edits go through SubMainCodeElWrap, a text-view wrapper shared by the cases and saved once after
' the loop; several cases create or replace it, so the order of Hits matters. Each action records
' its outcome with SetFinalState, and any exception stops the remaining actions and shows an error
' dialog.
Imports EnvDTE
Imports EnvDTE80
Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangServices

Partial Friend Class frmAddLanguageSelect2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Async Sub event handler: each Await resumes on the UI context that raised the click. The
    ''' method returns no Task, so its failures cannot reach the caller and are handled by the
    ''' surrounding Try/Catch instead.
    ''' </summary>
    Private Async Sub btDoIt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btDoIt.Click
        Try
            Dim SMvb As String()
            ' Nothing stands for "no startup object known". The Sub Main and StartApplication
            ' cases test both Nothing and a length below 2 before they use the form name.
            SMvb = Nothing
            If Not Me.StartupObject Is Nothing AndAlso Me.StartupObject.Length > 0 Then
                ' A split limit of 2 keeps everything after the first dot in the second element.
                ' For example, "App.Forms.Main" gives {"App", "Forms.Main"}, and SMvb(1) becomes
                ' the form type passed to Application.Run. A name with no dot gives a one-element
                ' array, which the later cases report as "Can't determine which form to show".
                SMvb = Me.StartupObject.Split(New Char() {"."c}, 2)
            End If


            ' Only items that were not done initially and have not reached asDone yet are
            ' processed. The AddSubMain case can mark later ShowFromSubMain and StartApplication
            ' items done during this same loop, and this check then skips them. Later cases also
            ' depend on code and fields set by earlier ones, for example the startup handler found
            ' by ShowFromStartupHandler.
            For Each iItem As clsActionListItem In Me.Hits
                If iItem.InitialState = clsActionListItem.enumActionState.asNotDone AndAlso _
                        iItem.FinalState <> clsActionListItem.enumActionState.asDone Then
                    Select Case iItem.ActionCode

                        ' Adds the language select form and its companion files in a form that
                        ' suits the project kind: native .rc resources, managed C++ code with
                        ' header and resx, WPF XAML with code-behind, or a single code file with
                        ' an optional designer file.
                        Case clsActionListItem.enumActionCode.ac_LangSelect_AddForm
                            ' Non-managed projects get the dialog as resources, so at least one
                            ' .rc file must already exist for the merge below.
                            If Not Me.mMLProject.ManagedCode Then
                                Dim RcFileList As List(Of clsRcFile)
                                RcFileList = mMLProject.RcUtil.RcFiles
                                ' With no .rc file the user sees a message and the item stays not
                                ' done, with the same text as its reason. Continue For then skips
                                ' the common steps after the branch (condition updates and culture
                                ' list) for this item only.
                                If RcFileList.Count = 0 Then
                                    Await ErrorMessageService.ShowMessageAsync(MLString.ml_string(3667, "Project does not contain a .rc file"))
                                    iItem.SetFinalState(clsActionListItem.enumActionState.asNotDone, MLString.ml_string(3667, "Project does not contain a .rc file"))
                                    Continue For
                                Else
                                    ' Every template this branch needs is checked before anything
                                    ' is added, so a missing one adds no partial set of files. A
                                    ' True result leaves the whole loop with Exit For, so no later
                                    ' items run, although the grid refresh and the save after the
                                    ' loop still happen.
                                    If Await TemplateFileMissing(Me.LSTemplate) Then
                                        Exit For
                                    End If

                                    If Await TemplateFileMissing(Me.LSTemplate_h) Then
                                        Exit For
                                    End If

                                    If Await TemplateFileMissing(Me.LSTemplate_ini) Then
                                        Exit For
                                    End If

                                    ' 'call AddFromTemplate on language select rc file and header
                                    Dim NewItem As ProjectItem
                                    ' The resource script template and its header are both added
                                    ' at the root of the project's items.
                                    NewItem = Await AddFromTemplateAsync(mMLProject.Project.ProjectItems, LSTemplate)
                                    Dim rcItem As ProjectItem
                                    rcItem = Await AddFromTemplateAsync(mMLProject.Project.ProjectItems, LSTemplate_h)

                                    ' Resources from the ini template are merged into the first
                                    ' .rc file in the list only; other .rc files are left
                                    ' unchanged. Dirty is set after the merge to flag the project
                                    ' as modified.
                                    Await RcFileList.Item(0).MergeSelectLanguageResourceAsync(LSTemplate_ini)
                                    mMLProject.Dirty = True

                                End If
                            Else
                                ' Managed C++ needs three templates: the code file, its header and
                                ' a resx. All three are checked before any of them is added.
                                If mMLProject.ProgrammingLanguage = enumProgrammingLanguage.clCpp Then
                                    If Await TemplateFileMissing(Me.LSTemplate) Then
                                        Exit For
                                    End If

                                    If Await TemplateFileMissing(Me.LSTemplate_h) Then
                                        Exit For
                                    End If

                                    If Await TemplateFileMissing(Me.LSTemplate_resx) Then
                                        Exit For
                                    End If

                                    ' 'call AddFromTemplate on language select code file, its header and its resource file
                                    Dim NewItem As ProjectItem
                                    NewItem = Await AddFromTemplateAsync(mMLProject.Project.ProjectItems, LSTemplate)
                                    Dim FormCodeItem As ProjectItem
                                    ' The code item is kept under a second name because the
                                    ' namespace rewrite below edits it separately from the header.
                                    FormCodeItem = NewItem
                                    Dim DesignerItem As ProjectItem
                                    DesignerItem = Await AddFromTemplateAsync(mMLProject.Project.ProjectItems, LSTemplate_h)
                                    Dim ResxItem As ProjectItem
                                    ' The resx is added to DesignerItem.ProjectItems, which nests
                                    ' it under the header item instead of placing it at the
                                    ' project root.
                                    ResxItem = Await AddFromTemplateAsync(DesignerItem.ProjectItems, LSTemplate_resx)

                                    Dim ProjectObject As Object
                                    ' The project's automation object is held As Object, so Files
                                    ' and RootNamespace are resolved late, at run time. A project
                                    ' type without these members throws, and the outer Catch
                                    ' handles that.
                                    ProjectObject = mMLProject.Project.Object
                                    Dim Files As Object
                                    Files = ProjectObject.Files
                                    Dim ns As String
                                    ' CStr turns the late-bound RootNamespace into a string; the
                                    ' replacements below write it into both the code file and the
                                    ' header.
                                    ns = CStr(ProjectObject.RootNamespace)
                                    Using FormCodeTextDoc As New TextViewWrapper(FormCodeItem, False)
                                        ' ReplacePattern, with the regular-expression option,
                                        ' replaces the template's namespace pattern with the
                                        ' project's root namespace throughout the code file.
                                        ' SaveConditional then saves through the wrapper before
                                        ' the Using block disposes it.
                                        FormCodeTextDoc.TextDoc.ReplacePattern("MultiLang~{\:\:ml}", ns, vsFindOptions.vsFindOptionsRegularExpression, Nothing)
                                        FormCodeTextDoc.SaveConditional()
                                    End Using
                                    Using DesignerTextDoc As New TextViewWrapper(DesignerItem, False)
                                        ' The header gets the same namespace replacement, so its
                                        ' declarations match the code file edited just above.
                                        DesignerTextDoc.TextDoc.ReplacePattern("MultiLang~{\:\:ml}", ns, vsFindOptions.vsFindOptionsRegularExpression, Nothing)
                                        DesignerTextDoc.SaveConditional()
                                    End Using
                                ElseIf mMLProject.WPFProject Then
                                    If Await TemplateFileMissing(Me.LSTemplate_xaml) Then
                                        Exit For
                                    End If

                                    If Await TemplateFileMissing(Me.LSTemplate) Then
                                        Exit For
                                    End If

                                    ' 'call AddFromTemplate on language select xaml file and its handler file
                                    Dim XamlItem As ProjectItem
                                    XamlItem = Await AddFromTemplateAsync(mMLProject.Project.ProjectItems, LSTemplate_xaml)
                                    Await AddFromTemplateAsync(XamlItem.ProjectItems, LSTemplate)
                                Else
                                    If Await TemplateFileMissing(Me.LSTemplate) Then
                                        Exit For
                                    End If
                                    ' Any other managed project gets the single code template at
                                    ' the project root.
                                    Await AddFromTemplateAsync(mMLProject.Project.ProjectItems, LSTemplate)

                                    'if the project contains a form designer file copy that for the template
                                    Dim DesignerTemplate As String
                                    ' ChangeExtension replaces only the last extension. For
                                    ' example, "C:\T\SelectLanguage.vb" becomes
                                    ' "C:\T\SelectLanguage.designer.vb", and that designer file is
                                    ' added only when it exists beside the template.
                                    DesignerTemplate = System.IO.Path.ChangeExtension(Me.LSTemplate, ".designer" & System.IO.Path.GetExtension(Me.LSTemplate))
                                    If System.IO.File.Exists(DesignerTemplate) Then
                                        Await AddFromTemplateAsync(mMLProject.Project.ProjectItems, DesignerTemplate)
                                    End If
                                End If
                            End If

                            'modify default button and change label to OK in other forms in project
                            Await UpdateConditionInSelectLanguageFormAsync(Me.mMLProject)


                            'modify any reference to defaultbutton in language extensions
                            Await UpdateConditionInLangExtensionAsync(Me.mMLProject)

                            ' Each branch that gets this far, managed or not, runs the two
                            ' condition updates above and then regenerates the supported cultures
                            ' list before the item is marked Added.
                            Await Me.mMLProject.GenerateSupportedCulturesListAsync()

                            iItem.SetFinalState(clsActionListItem.enumActionState.asDone, MLString.ml_string(846, "Added"))

                        ' Writes a new modMain.vb. Only managed VB projects are handled; for any
                        ' other language, or a non-managed project, this item's final state is not
                        ' changed.
                        Case clsActionListItem.enumActionCode.ac_LangSelect_AddSubMain
                            If Me.mMLProject.ManagedCode Then
                                Select Case Me.mMLProject.ProgrammingLanguage
                                    Case enumProgrammingLanguage.clVisualBasic
                                        Dim SubMainName As String
                                        Dim SMstm As System.IO.StreamWriter
                                        ' The module is placed in the folder of the project file.
                                        ' IO.File.CreateText overwrites an existing modMain.vb
                                        ' there.
                                        SubMainName = IO.Path.GetDirectoryName(Me.mMLProject.Project.FullName) & "\modMain.vb"
                                        ' The form name is checked before the file is created, so
                                        ' a missing startup form leaves no new file behind.
                                        If SMvb Is Nothing OrElse SMvb.Length < 2 Then
                                            iItem.SetFinalState(clsActionListItem.enumActionState.asNotDone, MLString.ml_string(1015, "Can't determine which form to show"))
                                            Continue For
                                        End If
                                        SMstm = IO.File.CreateText(SubMainName)
                                        ' The Finally block closes the writer even when a write
                                        ' fails, so the file handle is released before AddFromFile
                                        ' or the outer error handler runs.
                                        Try
                                        SMstm.WriteLine("Module modMain")
                                        ' Smart device projects get Sub main without the STAThread
                                        ' attribute line; all other projects get the attribute.
                                        If Me.mMLProject.SmartDeviceProject = False Then
                                            SMstm.WriteLine("  <STAThread()> _")
                                        End If
                                        SMstm.WriteLine("  Sub main()")
                                        SMstm.WriteLine("  ")
                                        SMstm.WriteLine("    '" & MLString.ml_string(307, "Show the language select dialog"))
                                        SMstm.WriteLine("    Dim frmLang As New SelectLanguage")
                                        SMstm.WriteLine("    frmLang.LoadSettingsAndShow")
                                        SMstm.WriteLine("    frmLang.Dispose")
                                        SMstm.WriteLine("    frmLang = Nothing")
                                        SMstm.WriteLine("  ")
                                        SMstm.WriteLine("  " & MLString.ml_string(308, "  'Now start the application"))
                                        ' The form part of the startup object becomes the started
                                        ' form. For example, SMvb(1) = "Forms.Main" writes
                                        ' "Application.Run(New Forms.Main())".
                                        SMstm.WriteLine("    Application.Run(New " & SMvb(1) & "())")

                                        SMstm.WriteLine("  ")
                                        SMstm.WriteLine("  End Sub")
                                        SMstm.WriteLine("End Module")
                                        Finally
                                        SMstm.Close()
                                        End Try


                                        ' The file is added to the project only after the writer
                                        ' has been closed above.
                                        Me.mMLProject.Project.ProjectItems.AddFromFile(SubMainName)

                                        iItem.SetFinalState(clsActionListItem.enumActionState.asDone, MLString.ml_string(846, "Added"))

                                        'modify start app and show from submain to done as well
                                        For Each iItem2 As clsActionListItem In Me.Hits
                                            ' The generated Sub main already shows the dialog and
                                            ' starts the application. Every ShowFromSubMain and
                                            ' StartApplication item in Hits is therefore marked
                                            ' done, and the outer loop's FinalState check skips
                                            ' them when it reaches them.
                                            Select Case iItem2.ActionCode
                                                Case clsActionListItem.enumActionCode.ac_LangSelect_ShowFromSubMain, _
                                                        clsActionListItem.enumActionCode.ac_LangSelect_StartApplication
                                                    iItem2.SetFinalState(clsActionListItem.enumActionState.asDone, MLString.ml_string(846, "Added"))
                                            End Select
                                        Next

                                End Select
                            End If

                        ' Inserts the code that shows the language select dialog at the start of
                        ' the startup routine: WinMain for native and C++/CLI projects, Sub Main
                        ' or Main for VB and C#.
                        Case clsActionListItem.enumActionCode.ac_LangSelect_ShowFromSubMain
                            If Not Me.mMLProject.ManagedCode Then
                                Dim mystart As EnvDTE.EditPoint
                                ' The edit point starts at the WinMain element and FindPattern
                                ' searches forward for the first "{", the opening brace of the
                                ' function body.
                                mystart = Me.WinMain.StartPoint.CreateEditPoint()
                                mystart.FindPattern("{", , mystart)

                                Dim found As Boolean
                                found = True

                                Dim EnableStyles As EnvDTE.EditPoint
                                EnableStyles = mystart.CreateEditPoint()

                                If found = True Then
                                    'insert the code to enter show language select dialog - after the initialize
                                    If EnableStyles.GetText(0 - EnableStyles.LineCharOffset + 1).Trim().Length > 0 Then
                                        Dim LeadSpace As String
                                        LeadSpace = New String(" "c, mystart.LineCharOffset - 1)
                                        Await SubMainCodeElWrap.InsertAsync(EnableStyles, vbCrLf)
                                        Await SubMainCodeElWrap.InsertAsync(EnableStyles, LeadSpace)
                                    End If
                                    ' Insertion then happens at column 1. Each inserted line
                                    ' carries its own fixed indentation, so the column of the line
                                    ' does not affect it.
                                    EnableStyles.StartOfLine()
                                Else
                                    'insert after the the last enable visual styles line
                                    EnableStyles.StartOfLine()
                                    EnableStyles.LineDown(1)
                                    Await SubMainCodeElWrap.InsertAsync(EnableStyles, vbCrLf)
                                End If

                                ' MFC projects create a CSelectLanguage object and call its
                                ' method, while plain Win32 projects call a free function and pass
                                ' the hInstance parameter of WinMain.
                                If Me.mMLProject.CppMfcProject Then
                                    Await SubMainCodeElWrap.InsertAsync(EnableStyles, "    //" & MLString.ml_string(307, "Show the language select dialog") & vbCrLf & _
                                                                        "    CSelectLanguage sl ;" & vbCrLf & _
                                                                        "    sl.LoadSettingsAndShow() ;" & vbCrLf)
                                Else
                                    Await SubMainCodeElWrap.InsertAsync(EnableStyles, "    //" & MLString.ml_string(307, "Show the language select dialog") & vbCrLf & _
                                                                        "    LoadSettingsAndShow(hInstance) ;" & vbCrLf)
                                End If

                                ' GetLines treats its end line as exclusive, so this reads just
                                ' the line where the insertion point now sits. If that line still
                                ' holds text, a line break separates it from the inserted block.
                                If EnableStyles.GetLines(EnableStyles.Line, EnableStyles.Line + 1).Trim().Length > 0 Then
                                    Await SubMainCodeElWrap.InsertAsync(EnableStyles, vbCrLf)
                                End If

                                'include the language select header if it is not included yet
                                If Not mystart.FindPattern(Me.LSCompName_h, vsFindOptions.vsFindOptionsFromStart) Then
                                    If mystart.FindPattern("stdafx\.h|pch\.h", vsFindOptions.vsFindOptionsFromStart Or vsFindOptions.vsFindOptionsRegularExpression) Then
                                        mystart.StartOfLine()
                                        mystart.LineDown(1)
                                    Else
                                        mystart.StartOfDocument()
                                    End If
                                    Await SubMainCodeElWrap.InsertAsync(mystart, "#include """ & Me.LSCompName_h & """" & vbCrLf)
                                End If
                                mystart.StartOfDocument()
                            Else
                                Select Case Me.mMLProject.ProgrammingLanguage
                                    Case enumProgrammingLanguage.clVisualBasic
                                        Dim starttp As EnvDTE.TextPoint
                                        ' The body start point of Sub Main is the first position
                                        ' inside the procedure, after its declaration line.
                                        starttp = Me.SubMain.GetStartPoint(vsCMPart.vsCMPartBody)
                                        Dim mystart As EnvDTE.EditPoint
                                        mystart = starttp.CreateEditPoint()
                                        mystart.StartOfLine()

                                        Dim EnableStyles As EnvDTE.EditPoint
                                        EnableStyles = mystart.CreateEditPoint()
                                        ' A successful FindPattern moves mystart to the match, so
                                        ' the second search starts from there. The insertion point
                                        ' ends on the line below the last of these setup calls
                                        ' that was found, or stays at the start of the body when
                                        ' neither is found.
                                        If mystart.FindPattern("Application.EnableVisualStyles") Then
                                            EnableStyles = mystart.CreateEditPoint()
                                            EnableStyles.StartOfLine()
                                            EnableStyles.LineDown(1)
                                        End If

                                        If mystart.FindPattern("Application.SetCompatibleTextRenderingDefault") Then
                                            EnableStyles = mystart.CreateEditPoint()
                                            EnableStyles.StartOfLine()
                                            EnableStyles.LineDown(1)
                                        End If

                                        ' The leading vbCrLf leaves a blank line between the code
                                        ' above and the inserted comment and dialog lines.
                                        Await SubMainCodeElWrap.InsertAsync(EnableStyles, vbCrLf & "    '" & MLString.ml_string(307, "Show the language select dialog") & vbCrLf & _
                                                                            "    Dim frmLang As New SelectLanguage" & vbCrLf & _
                                                                            "    frmLang.LoadSettingsAndShow" & vbCrLf & _
                                                                            "    frmLang.Dispose" & vbCrLf & _
                                                                            "    frmLang = Nothing" & vbCrLf)

                                        ' If the line that follows the insertion point has text, a
                                        ' line break is added to keep the block apart from the
                                        ' next statement.
                                        If EnableStyles.GetLines(EnableStyles.Line, EnableStyles.Line + 1).Trim().Length > 0 Then
                                            Await SubMainCodeElWrap.InsertAsync(EnableStyles, vbCrLf)
                                        End If

                                    Case enumProgrammingLanguage.clCSharp
                                        Dim starttp As EnvDTE.TextPoint
                                        starttp = Me.SubMain.GetStartPoint(vsCMPart.vsCMPartBody)
                                        Dim mystart As EnvDTE.EditPoint
                                        mystart = starttp.CreateEditPoint()

                                        Dim found As Boolean
                                        found = True

                                        Dim EnableStyles As EnvDTE.EditPoint
                                        EnableStyles = mystart.CreateEditPoint()
                                        ' found becomes False when either setup call is present,
                                        ' which switches insertion to the line below that call
                                        ' instead of the start of the body.
                                        If mystart.FindPattern("Application.EnableVisualStyles") Then
                                            EnableStyles = mystart.CreateEditPoint()
                                            found = False
                                        End If

                                        If mystart.FindPattern("Application.SetCompatibleTextRenderingDefault") Then
                                            EnableStyles = mystart.CreateEditPoint()
                                            found = False
                                        End If

                                        If found = True Then
                                            'insert the code to enter show language select dialog - after the initialize
                                            If EnableStyles.GetText(0 - EnableStyles.LineCharOffset + 1).Trim().Length > 0 Then
                                                Dim LeadSpace As String
                                                LeadSpace = New String(" "c, mystart.LineCharOffset - 1)
                                                Await SubMainCodeElWrap.InsertAsync(EnableStyles, vbCrLf)
                                                Await SubMainCodeElWrap.InsertAsync(EnableStyles, LeadSpace)
                                            End If
                                            EnableStyles.StartOfLine()

                                        Else 'if already initialized
                                            'insert after the the last enable visual styles line
                                            EnableStyles.StartOfLine()
                                            EnableStyles.LineDown(1)
                                            Await SubMainCodeElWrap.InsertAsync(EnableStyles, vbCrLf)
                                        End If

                                        ' The C# block is indented six spaces, qualifies the form
                                        ' type with the MultiLang namespace and ends its
                                        ' statements with semicolons.
                                        Await SubMainCodeElWrap.InsertAsync(EnableStyles, "      //" & MLString.ml_string(307, "Show the language select dialog") & vbCrLf & _
                                                                            "      MultiLang.SelectLanguage frmLang = new MultiLang.SelectLanguage() ;" & vbCrLf & _
                                                                            "      frmLang.LoadSettingsAndShow() ;" & vbCrLf & _
                                                                            "      frmLang.Dispose() ;" & vbCrLf & _
                                                                            "      frmLang = null ;" & vbCrLf)

                                        If EnableStyles.GetLines(EnableStyles.Line, EnableStyles.Line + 1).Trim().Length > 0 Then
                                            Await SubMainCodeElWrap.InsertAsync(EnableStyles, vbCrLf)
                                        End If

                                    Case enumProgrammingLanguage.clCpp
                                        Dim mystart As EnvDTE.EditPoint
                                        mystart = Me.WinMain.StartPoint.CreateEditPoint()
                                        ' In C++/CLI the dialog code follows the WinMain body
                                        ' brace, or the last of the three setup statements
                                        ' searched for below.
                                        mystart.FindPattern("{", , mystart)

                                        Dim found As Boolean
                                        found = True

                                        Dim EnableStyles As EnvDTE.EditPoint
                                        EnableStyles = mystart.CreateEditPoint()
                                        ' The three patterns are searched in this order, each
                                        ' starting where the previous match left mystart, so the
                                        ' last one found decides the insertion line.
                                        If mystart.FindPattern("CurrentThread->ApartmentState") Then
                                            EnableStyles = mystart.CreateEditPoint()
                                            found = False
                                        End If

                                        If mystart.FindPattern("Application::EnableVisualStyles") Then
                                            EnableStyles = mystart.CreateEditPoint()
                                            found = False
                                        End If

                                        If mystart.FindPattern("Application::SetCompatibleTextRenderingDefault") Then
                                            EnableStyles = mystart.CreateEditPoint()
                                            found = False
                                        End If

                                        If found = True Then
                                            'insert the code to enter show language select dialog - after the initialize
                                            If EnableStyles.GetText(0 - EnableStyles.LineCharOffset + 1).Trim().Length > 0 Then
                                                Dim LeadSpace As String
                                                LeadSpace = New String(" "c, mystart.LineCharOffset - 1)
                                                Await SubMainCodeElWrap.InsertAsync(EnableStyles, vbCrLf)
                                                Await SubMainCodeElWrap.InsertAsync(EnableStyles, LeadSpace)
                                            End If
                                            EnableStyles.StartOfLine()

                                        Else 'if already initialized
                                            'insert after the the last enable visual styles line
                                            EnableStyles.StartOfLine()
                                            EnableStyles.LineDown(1)
                                            Await SubMainCodeElWrap.InsertAsync(EnableStyles, vbCrLf)
                                        End If

                                        ' C++/CLI syntax: a handle declared with ^, created with
                                        ' gcnew and cleared with nullptr. No Dispose call is
                                        ' inserted here, unlike the VB and C# blocks.
                                        Await SubMainCodeElWrap.InsertAsync(EnableStyles, "    //" & MLString.ml_string(307, "Show the language select dialog") & vbCrLf & _
                                                                            "    SelectLanguage^ frmLang = gcnew SelectLanguage() ;" & vbCrLf & _
                                                                            "    frmLang->LoadSettingsAndShow() ;" & vbCrLf & _
                                                                            "    frmLang = nullptr ;" & vbCrLf)

                                        If EnableStyles.GetLines(EnableStyles.Line, EnableStyles.Line + 1).Trim().Length > 0 Then
                                            Await SubMainCodeElWrap.InsertAsync(EnableStyles, vbCrLf)
                                        End If

                                        'include the language select header if it is not included yet
                                        If Not mystart.FindPattern(Me.LSCompName_h, vsFindOptions.vsFindOptionsFromStart) Then
                                            If mystart.FindPattern("stdafx\.h|pch\.h", vsFindOptions.vsFindOptionsFromStart Or vsFindOptions.vsFindOptionsRegularExpression) Then
                                                mystart.StartOfLine()
                                                mystart.LineDown(1)
                                            Else
                                                mystart.StartOfDocument()
                                            End If
                                            Await SubMainCodeElWrap.InsertAsync(mystart, "#include """ & Me.LSCompName_h & """" & vbCrLf)
                                        End If
                                        mystart.StartOfDocument()
                                End Select

                            End If
                            ' The item is marked Added once whichever language branch applied has
                            ' run.
                            iItem.SetFinalState(clsActionListItem.enumActionState.asDone, MLString.ml_string(846, "Added"))


                        Case clsActionListItem.enumActionCode.ac_LangSelect_SubMainStartup
                            ' Writing an empty string to the StartupObject property clears the
                            ' project's explicit startup object. A project without that property
                            ' makes Item throw, and the outer Catch handles it.
                            mMLProject.Project.Properties.Item("StartupObject").Value = ""
                            iItem.SetFinalState(clsActionListItem.enumActionState.asDone, MLString.ml_string(846, "Added"))

                        Case clsActionListItem.enumActionCode.ac_LangSelect_StartApplication
                            ' The form part of the startup object is required. Without it the item
                            ' stays not done, with the reason shown in the list.
                            If Not SMvb Is Nothing AndAlso SMvb.Length >= 2 Then
                                Dim endtp As EnvDTE.TextPoint
                                endtp = Me.SubMain.GetEndPoint(vsCMPart.vsCMPartBody)
                                Dim myend As EnvDTE.EditPoint
                                myend = endtp.CreateEditPoint()
                                ' myend moves to the start of the line that holds the end of Sub
                                ' Main's body. GetLines(Line - 1, Line) then reads the single line
                                ' above it, and a line break is added first when that line has
                                ' text.
                                myend.StartOfLine()
                                If myend.GetLines(myend.Line - 1, myend.Line).Trim().Length > 0 Then
                                    Await SubMainCodeElWrap.InsertAsync(myend, vbCrLf)
                                End If
                                ' The localized comment text already starts with two spaces and
                                ' two more are prefixed. For example, SMvb = {"App", "MainForm"}
                                ' appends "Application.Run(New MainForm())" followed by a blank
                                ' line.
                                Await SubMainCodeElWrap.InsertAsync(myend, "  " & MLString.ml_string(308, "  'Now start the application") & vbCrLf & "    Application.Run(New " & SMvb(1) & "())" & vbCrLf & vbCrLf)

                                iItem.SetFinalState(clsActionListItem.enumActionState.asDone, MLString.ml_string(846, "Added"))
                            Else
                                iItem.SetFinalState(clsActionListItem.enumActionState.asNotDone, MLString.ml_string(1015, "Can't determine which form to show"))
                            End If

                            'App level language select additions
                        Case clsActionListItem.enumActionCode.ac_LangSelect_AddAppEventsVB
                            Dim AppEventsName As String
                            Dim AppStm As System.IO.StreamWriter
                            ' CreateText replaces any ApplicationEvents.vb in the project folder
                            ' with a skeleton that holds only an empty partial MyApplication class
                            ' inside Namespace My.
                            AppEventsName = IO.Path.GetDirectoryName(Me.mMLProject.Project.FullName) & "\ApplicationEvents.vb"
                            AppStm = IO.File.CreateText(AppEventsName)
                            AppStm.WriteLine("Namespace My")
                            AppStm.WriteLine("  ")
                            AppStm.WriteLine("  Partial Friend Class MyApplication")
                            AppStm.WriteLine("  End Class")
                            AppStm.WriteLine("  ")
                            AppStm.WriteLine("End Namespace")
                            AppStm.Close()

                            Dim tmpProjectItem As EnvDTE.ProjectItem
                            ' The file is added to the project and then registered in
                            ' FormsAndControls as a file of kind NoneOfThem. The AddStartupHandler
                            ' case finds it through that registration by its internal name.
                            tmpProjectItem = Me.mMLProject.Project.ProjectItems.AddFromFile(AppEventsName)
                            Dim tmpfile As clsFile
                            tmpfile = Me.mMLProject.FormsAndControls.Files.AddProjectItem(Me.mMLProject, tmpProjectItem)
                            Dim tmpFormOrcontrol As clsFormOrControl
                            tmpFormOrcontrol = New clsFormOrControl(tmpfile, tmpfile, enumFormOrControl.NoneOfThem, Me.mMLProject, False, False, "")
                            Me.mMLProject.FormsAndControls.Add(tmpFormOrcontrol)

                            iItem.SetFinalState(clsActionListItem.enumActionState.asDone, MLString.ml_string(846, "Added"))


                        Case clsActionListItem.enumActionCode.ac_LangSelect_AddStartupHandler
                            ''find already edited file
                            Dim AppEventsFile As clsFile = Await Me.mMLProject.FormsAndControls.Files.FindByInternalName("ApplicationEvents.vb")
                            ' When ApplicationEvents.vb is not registered, this item is passed
                            ' over without a change to its final state.
                            If Not AppEventsFile Is Nothing Then
                                ' The shared wrapper now points at the events file. This insert
                                ' and the later ShowFromStartupHandler insert edit that file, and
                                ' it is the wrapper saved after the loop.
                                Me.SubMainCodeElWrap = New TextViewWrapper(AppEventsFile.Pit, False)
                                Dim cc As CodeClass
                                ' The file's code model is searched recursively for the
                                ' MyApplication class. If the class is missing, the namespace and
                                ' class are added as text and the code model is queried again
                                ' after each insert to get the new element. If the element still
                                ' cannot be found, an ApplicationException ends the run.
                                cc = modCodeModel.RecursiveFindCodeElement("MyApplication", EnvDTE.vsCMElement.vsCMElementClass, AppEventsFile.Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)

                                Dim EndTP As EnvDTE.TextPoint
                                Dim MyEditPt As EnvDTE.EditPoint

                                If cc Is Nothing Then
                                    Dim NameSpc As CodeNamespace
                                    NameSpc = modCodeModel.RecursiveFindCodeElement("My", EnvDTE.vsCMElement.vsCMElementNamespace, AppEventsFile.Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)

                                    If NameSpc Is Nothing Then
                                        'add my namespace
                                        EndTP = Me.SubMainCodeElWrap.EndTextPoint
                                        ' The My namespace is added at the start of the last line
                                        ' of the file.
                                        MyEditPt = EndTP.CreateEditPoint
                                        MyEditPt.StartOfLine()
                                        Await SubMainCodeElWrap.InsertAsync(MyEditPt, "Namespace My" & vbCrLf & vbCrLf & _
                                                                            "End Namespace" & vbCrLf)

                                        ''find namespace again
                                        NameSpc = modCodeModel.RecursiveFindCodeElement("My", EnvDTE.vsCMElement.vsCMElementNamespace, AppEventsFile.Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                                        If NameSpc Is Nothing Then
                                            Throw New System.ApplicationException("Internal error adding My Namespace.")
                                        End If
                                    End If

                                    ''find the end of the namespace
                                    EndTP = NameSpc.GetEndPoint(vsCMPart.vsCMPartBody)
                                    ' The class text is placed at the start of the line that
                                    ' closes the namespace body, so it falls inside the namespace.
                                    MyEditPt = EndTP.CreateEditPoint
                                    MyEditPt.StartOfLine()

                                    'Add class definition
                                    Await SubMainCodeElWrap.InsertAsync(MyEditPt, "  Partial Friend Class MyApplication" & vbCrLf & vbCrLf & _
                                                                        "  End Class" & vbCrLf & vbCrLf)

                                    'find the class again
                                    cc = modCodeModel.RecursiveFindCodeElement("MyApplication", EnvDTE.vsCMElement.vsCMElementClass, AppEventsFile.Pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                                    If cc Is Nothing Then
                                        Throw New System.ApplicationException("Internal error adding MyApplication class.")
                                    End If
                                End If

                                'add the startup handler
                                EndTP = cc.GetEndPoint(vsCMPart.vsCMPartBody)
                                MyEditPt = EndTP.CreateEditPoint
                                MyEditPt.StartOfLine()
                                ' The handler goes at the start of the class's closing line. A
                                ' line break is added first when the line above it has text.
                                If MyEditPt.GetLines(MyEditPt.Line - 1, MyEditPt.Line).Trim().Length > 0 Then
                                    Await SubMainCodeElWrap.InsertAsync(MyEditPt, vbCrLf)
                                End If

                                ' Handles Me.Startup attaches the empty handler to the
                                ' application's Startup event. ShowFromStartupHandler later fills
                                ' its body.
                                Await SubMainCodeElWrap.InsertAsync(MyEditPt, "    Private Sub MyApplication_Startup(ByVal sender As Object, " & _
                                                                    "ByVal e As Microsoft.VisualBasic.ApplicationServices.StartupEventArgs) Handles Me.Startup" & vbCrLf & _
                                                                    "    End Sub" & vbCrLf & vbCrLf)

                                iItem.SetFinalState(clsActionListItem.enumActionState.asDone, MLString.ml_string(846, "Added"))
                            End If


                        Case clsActionListItem.enumActionCode.ac_LangSelect_ShowFromStartupHandler
                            ' The whole project code model is searched, so the handler added by
                            ' the previous case is found in ApplicationEvents.vb. If none is
                            ' found, the item gets the Failed text and the loop moves on.
                            Me.StartupHandler = modCodeModel.RecursiveFindCodeElement("MyApplication_Startup", EnvDTE.vsCMElement.vsCMElementFunction, Me.mMLProject.Project.CodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                            If Me.StartupHandler Is Nothing Then
                                iItem.SetFinalState(clsActionListItem.enumActionState.asDone, MLString.ml_string(1310, "Failed"))
                                Continue For
                            End If
                            Dim endtp As EnvDTE.TextPoint
                            Dim myend As EnvDTE.EditPoint


                            endtp = Me.StartupHandler.GetStartPoint(vsCMPart.vsCMPartBody)
                            myend = endtp.CreateEditPoint()
                            ' Insertion happens at the start of the first body line, so the dialog
                            ' code runs before any statements already in the handler.
                            myend.StartOfLine()

                            Await SubMainCodeElWrap.InsertAsync(myend, "      '" & MLString.ml_string(307, "Show the language select dialog") & vbCrLf & _
                                                                "      Dim frmLang As New SelectLanguage" & vbCrLf & _
                                                                "      frmLang.LoadSettingsAndShow" & vbCrLf & _
                                                                "      frmLang.Dispose" & vbCrLf & _
                                                                "      frmLang = Nothing" & vbCrLf)
                            iItem.SetFinalState(clsActionListItem.enumActionState.asDone, MLString.ml_string(846, "Added"))

                        Case clsActionListItem.enumActionCode.ac_LangSelect_AddAppDefnXaml
                            ' Marked not done with the Not implemented text, which the list shows
                            ' as the reason.
                            iItem.SetFinalState(clsActionListItem.enumActionState.asNotDone, MLString.ml_string(1309, "Not implemented"))

                        Case clsActionListItem.enumActionCode.ac_LangSelect_AddAppDefnCodeVB
                            iItem.SetFinalState(clsActionListItem.enumActionState.asNotDone, MLString.ml_string(1309, "Not implemented"))

                        Case clsActionListItem.enumActionCode.ac_LangSelect_AddAppDefnCodeCS
                            iItem.SetFinalState(clsActionListItem.enumActionState.asNotDone, MLString.ml_string(1309, "Not implemented"))

                        Case clsActionListItem.enumActionCode.ac_LangSelect_AddAppDefnStartupHandlerVB, _
                             clsActionListItem.enumActionCode.ac_LangSelect_AddAppDefnStartupHandlerCS

                            ' Both the application definition item and its code item must be
                            ' known. Otherwise the item gets the Failed text and nothing is
                            ' changed.
                            If Not Me.AppDefnPit Is Nothing AndAlso Not Me.AppCodePit Is Nothing Then

                                ' mXamlParser.AddStartupHandler receives the application
                                ' definition item, the class name and the handler name before the
                                ' code-behind is looked at.
                                Me.mXamlParser.AddStartupHandler(Me.AppDefnPit, Me.mMLProject, Me.WpfClassName, Me.WpfStartupName)

                                ' Later inserts for the WPF and store-app items go into the App
                                ' code-behind file, through the wrapper that opened it (it saves it).
                                If Me.SubMainCodeElWrap Is Nothing Then Me.SubMainCodeElWrap = New TextViewWrapper(Me.AppCodePit, False)
                                Dim cc As CodeClass
                                ' The class named by WpfClassName is looked up in the code-behind.
                                ' If it is missing, the item fails and the loop continues.
                                cc = modCodeModel.RecursiveFindCodeElementEx(Me.WpfClassName, EnvDTE.vsCMElement.vsCMElementClass, Me.AppCodePit.FileCodeModel.CodeElements)

                                If cc Is Nothing Then
                                    iItem.SetFinalState(clsActionListItem.enumActionState.asDone, MLString.ml_string(1310, "Failed"))
                                    Continue For
                                End If
                                ' Only the class's own members are searched. An existing handler
                                ' is left untouched; otherwise an empty one is added at the end of
                                ' the class body.
                                Me.StartupHandler = modCodeModel.RecursiveFindCodeElement(Me.WpfStartupName, EnvDTE.vsCMElement.vsCMElementFunction, cc.Members, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                                If Me.StartupHandler Is Nothing Then
                                    Dim endtp As EnvDTE.TextPoint
                                    Dim myend As EnvDTE.EditPoint
                                    endtp = cc.GetEndPoint(vsCMPart.vsCMPartBody)
                                    myend = endtp.CreateEditPoint()
                                    myend.StartOfLine()
                                    If myend.GetLines(myend.Line - 1, myend.Line).Trim().Length > 0 Then
                                        Await SubMainCodeElWrap.InsertAsync(myend, vbCrLf)
                                    End If

                                    ' The action code selects the syntax. For example,
                                    ' WpfStartupName "App_Startup" yields "private void
                                    ' App_Startup ( object sender, StartupEventArgs e )" in C#,
                                    ' while the VB form spells out System.Windows.StartupEventArgs
                                    ' in full.
                                    If iItem.ActionCode = clsActionListItem.enumActionCode.ac_LangSelect_AddAppDefnStartupHandlerCS Then
                                        Await SubMainCodeElWrap.InsertAsync(myend, _
                                                                "    private void " & Me.WpfStartupName & " ( object sender, StartupEventArgs e )" & vbCrLf & _
                                                                "    {" & vbCrLf & _
                                                                "    }" & vbCrLf & vbCrLf)
                                    Else
                                        Await SubMainCodeElWrap.InsertAsync(myend, _
                                                            "    Private Sub " & Me.WpfStartupName & " ( ByVal sender As System.Object, ByVal e As System.Windows.StartupEventArgs )" & vbCrLf & _
                                                            "    End Sub" & vbCrLf & vbCrLf)
                                    End If
                                End If
                                iItem.SetFinalState(clsActionListItem.enumActionState.asDone, MLString.ml_string(846, "Added"))
                            Else
                                iItem.SetFinalState(clsActionListItem.enumActionState.asDone, MLString.ml_string(1310, "Failed"))
                            End If


                        Case clsActionListItem.enumActionCode.ac_LangSelect_ShowFromWpfStartupHandlerVB, _
                             clsActionListItem.enumActionCode.ac_LangSelect_ShowFromWpfStartupHandlerCS

                            If Not Me.AppDefnPit Is Nothing AndAlso Not Me.AppCodePit Is Nothing Then
                                Dim cc As CodeClass
                                cc = modCodeModel.RecursiveFindCodeElementEx(Me.WpfClassName, EnvDTE.vsCMElement.vsCMElementClass, Me.AppCodePit.FileCodeModel.CodeElements)

                                If cc Is Nothing Then
                                    iItem.SetFinalState(clsActionListItem.enumActionState.asDone, MLString.ml_string(1310, "Failed"))
                                    Continue For
                                End If
                                ' The handler, added earlier or already present, is looked up
                                ' again among the class members to find where its body starts.
                                Me.StartupHandler = modCodeModel.RecursiveFindCodeElement(Me.WpfStartupName, EnvDTE.vsCMElement.vsCMElementFunction, cc.Members, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)

                                If Me.StartupHandler Is Nothing Then
                                    iItem.SetFinalState(clsActionListItem.enumActionState.asDone, MLString.ml_string(1310, "Failed"))
                                Else
                                    Dim endtp As EnvDTE.TextPoint
                                    Dim myend As EnvDTE.EditPoint


                                    endtp = Me.StartupHandler.GetStartPoint(vsCMPart.vsCMPartBody)
                                    myend = endtp.CreateEditPoint()
                                    ' The block goes at the start of the first body line, ahead of
                                    ' any existing startup code.
                                    myend.StartOfLine()

                                    If iItem.ActionCode = clsActionListItem.enumActionCode.ac_LangSelect_ShowFromWpfStartupHandlerCS Then
                                        ' The generated code saves ShutdownMode, switches to
                                        ' OnExplicitShutdown while the dialog is shown, and then
                                        ' restores it. Under the WPF default mode, closing the
                                        ' dialog as the only open window would end the
                                        ' application.
                                        Await SubMainCodeElWrap.InsertAsync(myend, "      //" & MLString.ml_string(307, "Show the language select dialog") & vbCrLf & _
                                                                   "      System.Windows.ShutdownMode sm = this.ShutdownMode ;" & vbCrLf & _
                                                                   "      this.ShutdownMode = System.Windows.ShutdownMode.OnExplicitShutdown ;" & vbCrLf & _
                                                                   "      MultiLang.SelectLanguage sl = new MultiLang.SelectLanguage() ;" & vbCrLf & _
                                                                   "      sl.LoadSettingsAndShow() ;" & vbCrLf & _
                                                                   "      this.ShutdownMode = sm ;" & vbCrLf)
                                    Else
                                        Await SubMainCodeElWrap.InsertAsync(myend, "      '" & MLString.ml_string(307, "Show the language select dialog") & vbCrLf & _
                                                                   "      Dim sm As System.Windows.ShutdownMode = Me.ShutdownMode" & vbCrLf & _
                                                                   "      Me.ShutdownMode = System.Windows.ShutdownMode.OnExplicitShutdown" & vbCrLf & _
                                                                   "      Dim sl As New MultiLang.SelectLanguage" & vbCrLf & _
                                                                   "      sl.LoadSettingsAndShow" & vbCrLf & _
                                                                   "      Me.ShutdownMode = sm" & vbCrLf)
                                    End If
                                    iItem.SetFinalState(clsActionListItem.enumActionState.asDone, MLString.ml_string(846, "Added"))
                                End If
                            Else
                                iItem.SetFinalState(clsActionListItem.enumActionState.asDone, MLString.ml_string(1310, "Failed"))
                            End If

                        Case clsActionListItem.enumActionCode.ac_LangSelect_AddOnLaunchedVB, _
                                clsActionListItem.enumActionCode.ac_LangSelect_AddOnLaunchedCS
                            iItem.SetFinalState(clsActionListItem.enumActionState.asNotDone, MLString.ml_string(1309, "Not implemented"))

                        Case clsActionListItem.enumActionCode.ac_LangSelect_ShowFromOnLaunchedVB, _
                                clsActionListItem.enumActionCode.ac_LangSelect_ShowFromOnLaunchedCS

                            If Not Me.AppDefnPit Is Nothing AndAlso Not Me.AppCodePit Is Nothing Then

                                ' A fresh wrapper on the App code-behind replaces the shared one
                                ' for the edits of this case.
                                Me.SubMainCodeElWrap = New TextViewWrapper(Me.AppCodePit, False)
                                Dim MyCodeClass As EnvDTE.CodeClass
                                MyCodeClass = modCodeModel.RecursiveFindCodeElementEx(Me.WpfClassName, EnvDTE.vsCMElement.vsCMElementClass, Me.AppCodePit.FileCodeModel.CodeElements)
                                If MyCodeClass Is Nothing Then
                                    Log("Failed to find class {0}", Me.WpfClassName)
                                    iItem.SetFinalState(clsActionListItem.enumActionState.asDone, MLString.ml_string(1310, "Failed"))
                                    Continue For
                                End If
                                ' OnLaunched must exist among the class members and have at least
                                ' one parameter. Each failed check is logged and marks the item
                                ' with the Failed text.
                                Me.StartupHandler = modCodeModel.RecursiveFindCodeElement("OnLaunched", EnvDTE.vsCMElement.vsCMElementFunction, MyCodeClass.Members, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                                If Me.StartupHandler Is Nothing Then
                                    Log("Failed to find OnLaunched function in class {0}", Me.WpfClassName)
                                    iItem.SetFinalState(clsActionListItem.enumActionState.asDone, MLString.ml_string(1310, "Failed"))
                                    Continue For
                                End If
                                If Me.StartupHandler.Parameters.Count = 0 Then
                                    Log("OnLaunched function has no parameters")
                                    iItem.SetFinalState(clsActionListItem.enumActionState.asDone, MLString.ml_string(1310, "Failed"))
                                    Continue For
                                End If

                                Dim ptNav As EditPoint = Nothing
                                ' FindPattern fills ptNav with the end of the match and rngNav
                                ' with the text ranges of the match and its groups. The loop below
                                ' uses both.
                                Dim rngNav As TextRanges = Nothing

                                'Need to parse arguments by identifying balanced bracked closing 
                                Dim myend As EnvDTE.EditPoint
                                myend = Me.StartupHandler.StartPoint.CreateEditPoint()
                                ' Options i and x make the search ignore case and ignore pattern
                                ' whitespace, so the padding and (?# ) comments are not matched.
                                ' indent captures leading spaces, par1 is the first argument with
                                ' balanced nested brackets through the open1 balancing group, and
                                ' par2 is an optional second argument without brackets. For
                                ' example, "    rootFrame.Navigate(typeof(MainPage), e.Arguments)"
                                ' gives four spaces, "typeof(MainPage)" and "e.Arguments".
                                If myend.FindPattern("(?ix)                                        (?# options)" &
                                                         "^                                            (?# start of line)" &
                                                         "(?<indent>\s*)                               (?# indentation)" &
                                                         ".*                                           (?# anything)" &
                                                         "\.Navigate                                   (?# method name Navigate)" &
                                                         "\s*                                          (?# white space)" &
                                                         "\(                                           (?# opening bracket before parameters)" &
                                                         "\s*                                          (?# white space)" &
                                                         "(?<par1>                                     (?# named capture for parameter 1)" &
                                                         "  [^,\(\)]*                                  (?# any text)" &
                                                         "  (?:                                        (?# non capturing group)" &
                                                         "    (?<open1>\([^\(\)]*)+                    (?# opening bracket followed by non-brackets)" &
                                                         "    (?<-open1>\)[^\(\),]*)+                  (?# balanced group definition matching closing bracket followed by text except brackets and comma)" &
                                                         "  )*                                         (?# end non capturing group)" &
                                                         ")                                            (?# end named capture for parameter 1)" &
                                                         "(?:, \s* (?<par2> [^,\(\)]* ) )?             (?# optional non matching group with named capture for second parameter)" &
                                                         "\)                                           (?# closing bracket)", vsFindOptions.vsFindOptionsRegularExpression, ptNav, rngNav) AndAlso Not rngNav Is Nothing Then
                                    Dim indentRng As TextRange = Nothing
                                    Dim indentStr As String = Nothing
                                    Dim argForm As TextRange = Nothing
                                    Dim argFormStr As String = Nothing
                                    Dim argParams As TextRange = Nothing
                                    Dim argFormParams As String = Nothing
                                    Dim offset As Integer = myend.AbsoluteCharOffset
                                    ' myend now sits at the match start, so offset and len mark
                                    ' the whole match. For the sample line starting at offset 100,
                                    ' len is 53.
                                    Dim len As Integer = ptNav.AbsoluteCharOffset - offset
                                    ' Filtering relies on the order of the ranges: whole match,
                                    ' then indent, first argument and second argument. The whole
                                    ' match (length = len) and empty groups are skipped. The range
                                    ' that starts exactly at the match start is the indentation.
                                    ' The next non-empty range is the first argument and the one
                                    ' after it is the second. When the line has no indentation,
                                    ' indentStr stays Nothing and formats as an empty string.
                                    For Each rng As TextRange In rngNav
                                        Dim relOffset = rng.StartPoint.AbsoluteCharOffset()
                                        Dim lenRg As Integer = rng.EndPoint.AbsoluteCharOffset - relOffset
                                        ' Tracing the sample line: 100..153 is the whole match and
                                        ' is skipped, 100..104 is the indentation, 123..139 is
                                        ' argForm ("typeof(MainPage)"), and 141..152 is argParams
                                        ' ("e.Arguments").
                                        If relOffset >= offset AndAlso lenRg <> 0 AndAlso lenRg <> len Then
                                            If relOffset = offset Then
                                                indentRng = rng
                                                indentStr = indentRng.StartPoint.GetText(indentRng.EndPoint)
                                            ElseIf argForm Is Nothing Then
                                                argForm = rng
                                                argFormStr = argForm.StartPoint.GetText(argForm.EndPoint)
                                            Else
                                                argParams = rng
                                                argFormParams = argParams.StartPoint.GetText(argParams.EndPoint)
                                            End If
                                        End If
                                    Next
                                    Dim NewHandlerCode As String = Nothing
                                    If iItem.ActionCode = clsActionListItem.enumActionCode.ac_LangSelect_ShowFromOnLaunchedCS Then
                                        If argFormParams.IsNullOrEmpty Then
                                            argFormParams = "null"
                                        End If
                                        ' In String.Format, {{ and }} produce the literal braces
                                        ' of the object initializer. The sample line gives "
                                        ' MultiLang.SelectLanguageParameters  sl = new
                                        ' MultiLang.SelectLanguageParameters { MainPageType =
                                        ' typeof(MainPage), Arguments = e.Arguments } ;".
                                        NewHandlerCode = String.Format("{0}MultiLang.SelectLanguageParameters  sl = new MultiLang.SelectLanguageParameters {{ MainPageType = {1}, Arguments = {2} }} ;", _
                                                                        indentStr, argFormStr, argFormParams)
                                    ElseIf iItem.ActionCode = clsActionListItem.enumActionCode.ac_LangSelect_ShowFromOnLaunchedVB Then
                                        If argFormParams.IsNullOrEmpty Then
                                            ' Without a second Navigate argument, the Arguments
                                            ' member is set to Nothing in VB and to null in C#.
                                            argFormParams = "Nothing"
                                        End If
                                        NewHandlerCode = String.Format("{0}Dim sl As New MultiLang.SelectLanguageParameters With {{ .MainPageType = {1}, .Arguments = {2} }}",
                                                                        indentStr, argFormStr, argFormParams)


                                    End If
                                    ' Inserted at the match start, which is the beginning of the
                                    ' Navigate line, so the new declaration sits on its own line
                                    ' directly above the call.
                                    Await Me.SubMainCodeElWrap.InsertAsync(myend, NewHandlerCode)
                                    Await SubMainCodeElWrap.InsertAsync(myend, vbCrLf)


                                    'replace form show with show commands
                                    If Not argParams Is Nothing Then
                                        If iItem.ActionCode = clsActionListItem.enumActionCode.ac_LangSelect_ShowFromOnLaunchedCS Then
                                            Await SubMainCodeElWrap.ReplaceTextAsync(argForm.StartPoint, argForm.EndPoint, "typeof(MultiLang.SelectLanguage)", 0)
                                        ElseIf iItem.ActionCode = clsActionListItem.enumActionCode.ac_LangSelect_ShowFromOnLaunchedVB Then
                                            Await SubMainCodeElWrap.ReplaceTextAsync(argForm.StartPoint, argForm.EndPoint, "GetType(MultiLang.SelectLanguage)", 0)
                                        End If
                                        Await SubMainCodeElWrap.ReplaceTextAsync(argParams.StartPoint, argParams.EndPoint, "sl", 0)

                                    Else
                                        If iItem.ActionCode = clsActionListItem.enumActionCode.ac_LangSelect_ShowFromOnLaunchedCS Then
                                            Await SubMainCodeElWrap.ReplaceTextAsync(argForm.StartPoint, argForm.EndPoint, "typeof(MultiLang.SelectLanguage), sl", 0)
                                        ElseIf iItem.ActionCode = clsActionListItem.enumActionCode.ac_LangSelect_ShowFromOnLaunchedVB Then
                                            Await SubMainCodeElWrap.ReplaceTextAsync(argForm.StartPoint, argForm.EndPoint, "GetType(MultiLang.SelectLanguage), sl", 0)
                                        End If

                                    End If
                                End If
                                ' Reaching this point with both app items present marks the item
                                ' Added, whether or not a Navigate call matched.
                                iItem.SetFinalState(clsActionListItem.enumActionState.asDone, MLString.ml_string(846, "Added"))
                            Else
                                iItem.SetFinalState(clsActionListItem.enumActionState.asDone, MLString.ml_string(1310, "Failed"))
                            End If

                    End Select


                End If
            Next

            ' The grid is redrawn so that it shows the final state and text set for each item.
            Me.dgActionList.Refresh()

            If Not Me.SubMainCodeElWrap Is Nothing Then
                ' Text edits made through the shared wrapper are saved here, once for all items.
                ' When no wrapper has been set, nothing is saved.
                Me.SubMainCodeElWrap.SaveConditional()
            End If


        Catch ex As System.Exception
            ' Any exception ends the remaining actions. Items already handled keep their final
            ' states, and the grid refresh above is skipped on this path.
            ErrorMessageService.ShowErrorDialog(ex, "Error adding language select dialog")
        End Try
    End Sub

End Class
