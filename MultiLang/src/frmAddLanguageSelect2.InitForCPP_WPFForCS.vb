' Builds the checklist of steps for adding a language-selection form, with one variant for C++
' projects and one for WPF C# projects. Each Init function appends a heading item to Hits and
' stores template paths and component file names in form fields. It then probes the project for
' each prerequisite and appends an action item marked Done ("Already present") or NotDone
' ("Required"). Later checks read state that earlier checks stored, such as WinMain, AppDefnPit,
' AppCodePit, WpfClassName and WpfStartupName, and SubMainCodeElWrap is left wrapping the code
' file that was found. Items enter Hits in the order the checks run.
Imports EnvDTE
Imports EnvDTE80
Imports MultiLangBase
Imports MultiLangServices
Imports PrjItemDictionary = System.Collections.Generic.Dictionary(Of String, EnvDTE.ProjectItem)
Imports Recls = System.Collections.Generic.List(Of MultiLang.clsActionListItem)

Partial Friend Class frmAddLanguageSelect2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' C++ variant: after a short wait it appends a heading plus three action items and returns
    ''' True; any exception is rethrown unchanged.
    ''' </summary>
    Private Async Function InitForCPPAsync() As Task(Of Boolean)

        Try
            Await modGlobal.WaitABit

            ' The ac_NoAction item only labels the group of steps that follows.
            Hits.Add(New clsActionListItem(clsActionListItem.enumActionCode.ac_NoAction, MLString.ml_string(1014, "C++ project")))

            LSTemplate = _Templates.CPPLangSelectTemplate_cpp
            LSTemplate_h = _Templates.CPPLangSelectTemplate_h
            LSTemplate_resx = _Templates.CPPLangSelectTemplate_resx
            ' Only the file name of each template is kept, because project items are looked up by
            ' name rather than by path.
            LSCompName = IO.Path.GetFileName(LSTemplate)
            LSCompName_h = IO.Path.GetFileName(LSTemplate_h)
            LSCompName_resx = IO.Path.GetFileName(LSTemplate_resx)

            Dim aliLSForm As New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_AddForm,
                                                   MLString.ml_string(55, "Add the Language-Selection Form to the project."))
            Dim pit As ProjectItem = Await mMLProject.GetPitAsync(LSCompName)
            ' The form counts as present only when all three components (code, header and resx)
            ' are found. OrElse stops at the first missing one, and that alone marks the step
            ' Required.
            If pit Is Nothing OrElse (Await mMLProject.GetPitAsync(LSCompName_h)) Is Nothing OrElse
                    (Await mMLProject.GetPitAsync(LSCompName_resx)) Is Nothing Then
                aliLSForm.SetInitialState(clsActionListItem.enumActionState.asNotDone, MLString.ml_string(1000, "Required"))
            Else
                aliLSForm.SetInitialState(clsActionListItem.enumActionState.asDone, MLString.ml_string(845, "Already present"))
            End If
            Hits.Add(aliLSForm)

            ' Searches the whole project code model, descending into classes, for a non-shared
            ' function named "main"; the result decides the next two steps.
            WinMain = modCodeModel.RecursiveFindCodeElement("main", vsCMElement.vsCMElementFunction, mMLProject.Project.CodeModel.CodeElements,
                enumShared.IsNotShared, enumScanClasses.Yes, False, 0)

            Dim aliSubMainDef As New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_AddSubMain,
                                                       MLString.ml_string(1012, "Add a main() function to the project"))

            If WinMain Is Nothing Then
                aliSubMainDef.SetInitialState(clsActionListItem.enumActionState.asNotDone, MLString.ml_string(1000, "Required"))
            Else
                aliSubMainDef.SetInitialState(clsActionListItem.enumActionState.asDone, MLString.ml_string(845, "Already present"))
            End If
            Hits.Add(aliSubMainDef)

            Dim aliShowForm As New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_ShowFromSubMain,
                MLString.ml_string(1013, "Show the Language-Selection Form from the main() function"))

            ' Without a main() function there is nowhere to put the call, so this step is Required
            ' whenever main is missing.
            If WinMain Is Nothing Then
                aliShowForm.SetInitialState(clsActionListItem.enumActionState.asNotDone, MLString.ml_string(1000, "Required"))
            Else
                Dim pi As ProjectItem = WinMain.ProjectItem
                ' The wrapper for main's file is kept in SubMainCodeElWrap.
                SubMainCodeElWrap = New TextViewWrapper(pi, False)
                Dim ep As EditPoint = WinMain.StartPoint.CreateEditPoint
                If ep.FindPattern("frmLang->LoadSettingsAndShow") AndAlso
                        ep.Line <= WinMain.EndPoint.Line Then
                    aliShowForm.SetInitialState(clsActionListItem.enumActionState.asDone, MLString.ml_string(845, "Already present"))
                Else
                    aliShowForm.SetInitialState(clsActionListItem.enumActionState.asNotDone, MLString.ml_string(1000, "Required"))
                End If
            End If
            Hits.Add(aliShowForm)
            Return True
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' WPF C# variant: checks the form, the application definition XAML and code file, the Startup
    ''' handler, and the form call inside that handler, appending one item for each; exceptions are
    ''' rethrown.
    ''' </summary>
    Private Async Function InitWPFForCSAsync() As Task(Of Boolean)
        Try
            Hits.Add(New clsActionListItem(clsActionListItem.enumActionCode.ac_NoAction, MLString.ml_string(1303, "WPF C# project")))

            LSTemplate = _Templates.WpfCsLangSelectTemplate
            LSTemplate_xaml = _Templates.WpfXamlLangSelectTemplate

            LSCompName = IO.Path.GetFileName(LSTemplate)
            LSCompName_xaml = IO.Path.GetFileName(LSTemplate_xaml)

            Dim aliLSForm As New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_AddForm,
                                                   MLString.ml_string(55, "Add the Language-Selection Form to the project."))
            Dim pit As ProjectItem = Await mMLProject.GetPitAsync(LSCompName)
            ' The form is present only when both the C# file and its XAML counterpart are found.
            If pit Is Nothing OrElse (Await mMLProject.GetPitAsync(LSCompName_xaml)) Is Nothing Then
                aliLSForm.SetInitialState(clsActionListItem.enumActionState.asNotDone, MLString.ml_string(1000, "Required"))
            Else
                aliLSForm.SetInitialState(clsActionListItem.enumActionState.asDone, MLString.ml_string(845, "Already present"))
            End If
            Hits.Add(aliLSForm)

            AppDefnPit = mMLProject.FormsAndControls.ApplicationDefinitionPit

            Await modGlobal.WaitABit

            Dim aliAppDefnXaml As New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_AddAppDefnXaml,
                                   MLString.ml_string(1304, "Add an application definition file"))
            Dim aliAppDefnCodeCs As New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_AddAppDefnCodeCS,
                                   MLString.ml_string(1308, "Add an application definition code file"))

            ' AppCodePit is cleared first, so it stays Nothing when there is no application
            ' definition and the code-file step then reads Required.
            AppCodePit = Nothing
            If AppDefnPit Is Nothing Then
                aliAppDefnXaml.SetInitialState(clsActionListItem.enumActionState.asNotDone, MLString.ml_string(1000, "Required"))
            Else
                aliAppDefnXaml.SetInitialState(clsActionListItem.enumActionState.asDone, MLString.ml_string(845, "Already present"))
                ' The code-behind name is the XAML item name with ".cs" appended, so "App.xaml"
                ' becomes "App.xaml.cs".
                Dim CsFileName As String = AppDefnPit.Name & ".cs"
                AppCodePit = Await mMLProject.GetPitAsync(CsFileName)
            End If
            If AppCodePit Is Nothing Then
                aliAppDefnCodeCs.SetInitialState(clsActionListItem.enumActionState.asNotDone, MLString.ml_string(1000, "Required"))
            Else
                aliAppDefnCodeCs.SetInitialState(clsActionListItem.enumActionState.asDone, MLString.ml_string(845, "Already present"))
                ' In the WPF case SubMainCodeElWrap wraps the application code file rather than a
                ' main() file.
                SubMainCodeElWrap = New TextViewWrapper(AppCodePit, False)
            End If
            Hits.Add(aliAppDefnXaml)
            Hits.Add(aliAppDefnCodeCs)

            Dim aliAppDefnStartupHandlerCs As New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_AddAppDefnStartupHandlerCS,
                                   MLString.ml_string(1305, "Add an Application.Startup event handler"))
            ' These three are reset before FindStartupHandler is called with the class and startup
            ' names, and they are read afterwards. With no application definition the call is
            ' skipped, WpfStartupName stays Nothing and the handler step becomes Required.
            WpfClassName = Nothing
            WpfStartupName = Nothing
            StartupHandler = Nothing
            If AppDefnPit IsNot Nothing Then mXamlParser.FindStartupHandler(AppDefnPit, mMLProject, WpfClassName, WpfStartupName)
            If WpfStartupName.HasContent Then
                ' The handler is searched only among members of the class named in the XAML, so a
                ' method with the same name in another class is not matched.
                Dim app As CodeClass = modCodeModel.RecursiveFindCodeElementEx(WpfClassName, vsCMElement.vsCMElementClass,
                                                                               mMLProject.Project.CodeModel.CodeElements)
                If app IsNot Nothing Then
                    StartupHandler = modCodeModel.RecursiveFindCodeElement(WpfStartupName, vsCMElement.vsCMElementFunction, app.Members,
                                                                           enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                End If
            End If
            If StartupHandler Is Nothing Then
                aliAppDefnStartupHandlerCs.SetInitialState(clsActionListItem.enumActionState.asNotDone, MLString.ml_string(1000, "Required"))
            Else
                aliAppDefnStartupHandlerCs.SetInitialState(clsActionListItem.enumActionState.asDone, MLString.ml_string(845, "Already present"))
            End If
            Hits.Add(aliAppDefnStartupHandlerCs)

            Dim aliWpfStartupShowFormCs As New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_ShowFromWpfStartupHandlerCS,
                                   MLString.ml_string(1306, "Show the Language-Selection Form from the Application.Startup event handler"))
            ' This item starts as Required and becomes Done only if the show call is found inside
            ' the handler body.
            aliWpfStartupShowFormCs.SetInitialState(clsActionListItem.enumActionState.asNotDone, MLString.ml_string(1000, "Required"))
            If AppCodePit IsNot Nothing AndAlso WpfStartupName.HasContent Then
                Dim CodeEl As CodeElement = Nothing
                ' When the code file has no code model, a message is shown, CodeEl stays Nothing
                ' and the step remains Required; the checks still continue.
                If AppCodePit.FileCodeModel Is Nothing Then
                    Await ErrorMessageService.ShowMessageAsync(
                     String.Format(
                      MLString.ml_string(1044, "Can't access code model for {0}. Sometimes this means that " _
                                        & "the Build Action for the project item is not set to Compile."),
                       AppCodePit.Name), MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
                Else
                    CodeEl = modCodeModel.RecursiveFindCodeElement(WpfStartupName, vsCMElement.vsCMElementFunction, AppCodePit.FileCodeModel.CodeElements,
                                                                   enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                End If
                If CodeEl IsNot Nothing Then
                    Dim ep As EditPoint = CodeEl.StartPoint.CreateEditPoint()
                    ' Any call ending in ".LoadSettingsAndShow" matches, whatever object it is
                    ' made on. The match must lie strictly before the handler's last line, unlike
                    ' the C++ check, which also accepts the last line.
                    If ep.FindPattern(".LoadSettingsAndShow") AndAlso ep.Line < CodeEl.EndPoint.Line Then
                        aliWpfStartupShowFormCs.SetInitialState(clsActionListItem.enumActionState.asDone, MLString.ml_string(845, "Already present"))
                    End If
                End If
            End If
            Hits.Add(aliWpfStartupShowFormCs)
            ' Reaching here means every WPF step has been appended to Hits.
            Return True
        Catch ex As Exception
            Throw
        End Try
    End Function
End Class
