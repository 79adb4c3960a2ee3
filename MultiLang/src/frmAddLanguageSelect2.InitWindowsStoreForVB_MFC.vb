' Builds the wizard's action list for two project kinds: Windows Store apps in VB, and unmanaged
' C++ projects (MFC or Win32). Each init function appends clsActionListItem entries to Hits in a
' fixed display order. Each entry is marked done with "Already present" when the project already
' has the file, function or call it describes, and "Required" otherwise. Along the way the
' functions set form fields such as the template names, AppDefnPit, AppCodePit, WpfClassName,
' StartupHandler, WinMain and SubMainCodeElWrap, which keep their values after the call. Both
' functions return True on every path.
Imports EnvDTE
Imports EnvDTE80
Imports MultiLangBase
Imports MultiLangCodeParser.clsCodeElement
Imports MultiLangUI
Imports MultiLang.clsActionListItem
Imports MultiLang.modAddLanguageSelect
Imports MultiLang.modEnvDTE
Imports MultiLang.modProgress
Imports Microsoft.CodeAnalysis
Imports System.Runtime.InteropServices
Imports WizardBase
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangUtil.PathUtil
Imports Microsoft.VisualStudio.Shell.Interop

Partial Friend Class frmAddLanguageSelect2
    Inherits System.Windows.Forms.Form

#Region "Windows Store apps in VB"

    ''' <summary>
    ''' Each check builds on fields set by an earlier step. AppCodePit is looked up only when
    ''' AppDefnPit was found. The OnLaunched search runs only when a class name was found. The
    ''' show-call check runs only when StartupHandler was found, so a missing link leaves every
    ''' later item required.
    ''' </summary>
    Private Async Function InitWindowsStoreForVBAsync() As Task(Of Boolean)

        'Add generic main class
        Hits.Add(New clsActionListItem(enumActionCode.ac_NoAction, ml_string(3666, "Windows Store project in VB")))

        'Add the Language-Selection page
        LSTemplate = _Templates.WinStore_VbLangSelectTemplate
        LSTemplate_xaml = _Templates.WinStore_XamlLangSelectTemplate
        ' Only the file names are kept, so project items are matched by name whatever folder the
        ' templates come from.
        LSCompName = IO.Path.GetFileName(LSTemplate)
        LSCompName_xaml = IO.Path.GetFileName(LSTemplate_xaml)

        Dim aliLS As New clsActionListItem(enumActionCode.ac_LangSelect_AddForm, ml_string(3663, "Add the Language-Selection page to the project."))
        ' The page counts as present only when both the VB file and the XAML file exist. If the
        ' first lookup fails, OrElse skips the second.
        If Await mMLProject.GetPitAsync(LSCompName) Is Nothing OrElse Await mMLProject.GetPitAsync(LSCompName_xaml) Is Nothing Then
            aliLS.SetInitialState(enumActionState.asNotDone, ml_string(1000, "Required"))
        Else
            aliLS.SetInitialState(enumActionState.asDone, ml_string(845, "Already present"))
        End If
        Hits.Add(aliLS)

        'Does the project have an app definition?
        AppDefnPit = mMLProject.FormsAndControls().ApplicationDefinitionPit
        Await WaitABit()

        'We need 4 actions if we add code to the project (or an App.xaml file in the case of a WinStore app).
        Dim aliAppDefn As New clsActionListItem(enumActionCode.ac_LangSelect_AddAppDefnXaml, ml_string(1304, "Add an application definition file"))
        Dim aliAppCode As New clsActionListItem(enumActionCode.ac_LangSelect_AddAppDefnCodeVB, ml_string(1308, "Add an application definition code file"))
        ' Cleared first so a value from an earlier run cannot survive when the project has no app
        ' definition.
        AppCodePit = Nothing
        If AppDefnPit Is Nothing Then
            aliAppDefn.SetInitialState(enumActionState.asNotDone, ml_string(1000, "Required"))
        Else
            aliAppDefn.SetInitialState(enumActionState.asDone, ml_string(845, "Already present"))
            ' The code-behind name is the app definition item's name plus ".vb"; for example,
            ' "App.xaml" gives "App.xaml.vb".
            AppCodePit = Await mMLProject.GetPitAsync(AppDefnPit.Name & ".vb")
        End If
        If AppCodePit Is Nothing Then
            aliAppCode.SetInitialState(enumActionState.asNotDone, ml_string(1000, "Required"))
        Else
            aliAppCode.SetInitialState(enumActionState.asDone, ml_string(845, "Already present"))
        End If
        Hits.Add(aliAppDefn)
        Hits.Add(aliAppCode)

        'We also get the name and location for the Startup statement in the App.xaml file.
        Dim aliAD As New clsActionListItem(enumActionCode.ac_LangSelect_AddOnLaunchedCS, ml_string(3664, "OnLaunched function"))
        ' Cleared first because FindStartupHandler runs only with an app definition. Without one
        ' they stay Nothing and no OnLaunched search follows.
        WpfClassName = Nothing
        WpfStartupName = Nothing
        StartupHandler = Nothing
        If AppDefnPit IsNot Nothing Then
            'Winstore apps have code-generated variables. The application startup handler may be X or Uri.
            mXamlParser.FindStartupHandler(AppDefnPit, mMLProject, WpfClassName, WpfStartupName)
        End If

        ' OnLaunched is searched for only inside the class the XAML parser named as the
        ' application class.
        If WpfClassName.HasContent Then

            'Need to look for the OnLaunched subroutine
            StartupHandler = CType(RecursiveFindCodeElementInClass(WpfClassName, "OnLaunched", vsCMElement.vsCMElementFunction, mMLProject.Project.CodeModel.CodeElements, 0), CodeFunction)

        End If

        If StartupHandler Is Nothing Then
            aliAD.SetInitialState(enumActionState.asNotDone, ml_string(1000, "Required"))
        Else
            aliAD.SetInitialState(enumActionState.asDone, ml_string(845, "Already present"))
        End If
        Hits.Add(aliAD)

#Region "Add Language-Selection actions to (OnLaunched) function"

        Dim aliShowLS As New clsActionListItem(enumActionCode.ac_LangSelect_ShowFromOnLaunchedVB, ml_string(3665, "Show the Language-Selection page from the OnLaunched function"))
        ' Starts as required and is raised to done only when the call is found within the handler;
        ' with no handler it stays required.
        aliShowLS.SetInitialState(enumActionState.asNotDone, ml_string(1000, "Required"))
        If StartupHandler IsNot Nothing Then
            Dim te As EditPoint = StartupHandler.StartPoint.CreateEditPoint
            ' FindPattern searches forward from the handler start and can match text past the
            ' function. The line comparison accepts only a match before the handler's last line.
            If te.FindPattern("MultiLang.SelectLanguage") AndAlso te.Line < StartupHandler.EndPoint.Line Then
                aliShowLS.SetInitialState(enumActionState.asDone, ml_string(845, "Already present"))
            End If
        End If
        Hits.Add(aliShowLS)

#End Region

        Return True

    End Function

#End Region

#Region "other supported project types"

    ''' <summary>
    ''' Initialise all the required data for MFC Windows projects
    ''' </summary>
    Private Async Function InitMFCAsync() As Task(Of Boolean)

        ' The function has no other awaits; this completed task lets it keep the Async signature
        ' and still finish synchronously.
        Await Task.CompletedTask

        'Close any open .rc files (otherwise the .rc file won't get saved to disk)
        For Each cfi As clsFile In Me.mMLProject.FormsAndControls.Files
            ' Only the first file name of each item is checked. ToLower makes the ".rc" test
            ' ignore case, so "App.RC" also matches.
            Dim str1 As String = cfi.Pit.FileNames(0)
            If str1.ToLower.EndsWith(".rc") Then
                CloseRc(str1)
            End If
        Next

        'Add generic main class
        Me.Hits.Add(New clsActionListItem(enumActionCode.ac_NoAction, ml_string(1549, "Unmanaged C++/MFC project")))

        'Get the header location and other stuff we need
        If Me.mMLProject.CppMfcProject Then
            ' MFC projects use the Unmanaged templates and other C++ projects use the Win32 ones.
            ' The ini template below is the same for both.
            Me.LSTemplate = Me._Templates.Unmanaged_SelectTemplate_cpp
            Me.LSTemplate_h = Me._Templates.Unmanaged_SelectTemplate_h
        Else
            Me.LSTemplate = Me._Templates.Win32_SelectTemplate_cpp
            Me.LSTemplate_h = Me._Templates.Win32_SelectTemplate_h
        End If
        ' No component name is taken from the ini template, so it plays no part in the presence
        ' check below.
        Me.LSTemplate_ini = Me._Templates.Unmanaged_SelectTemplate_ini
        Me.LSCompName = IO.Path.GetFileName(LSTemplate)
        Me.LSCompName_h = IO.Path.GetFileName(LSTemplate_h)

        'Add the Language-Selection form
        Dim aliLSF As New clsActionListItem(enumActionCode.ac_LangSelect_AddForm, ml_string(55, "Add the Language-Selection Form to the project."))
        ' The form counts as present only when both the .cpp file and the .h file are project
        ' items.
        If Await Me.mMLProject.GetPitAsync(Me.LSCompName) Is Nothing OrElse Await Me.mMLProject.GetPitAsync(Me.LSCompName_h) Is Nothing Then
            aliLSF.SetInitialState(enumActionState.asNotDone, ml_string(1000, "Required"))
        Else
            aliLSF.SetInitialState(enumActionState.asDone, ml_string(845, "Already present"))
        End If
        Me.Hits.Add(aliLSF)

        'Find the first InitInstance function
        Me.WinMain = RecursiveFindCodeElement("InitInstance", vsCMElement.vsCMElementFunction, _
                                              Me.mMLProject.Project.CodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)

        ' WinMain holds the first non-shared InitInstance found, with class bodies included in the
        ' search; later steps test it against Nothing.
        Dim aliInit As New clsActionListItem(enumActionCode.ac_LangSelect_AddSubMain, ml_string(1550, "Add InitInstance() function to the project"))
        If Me.WinMain Is Nothing Then
            aliInit.SetInitialState(enumActionState.asNotDone, ml_string(1000, "Required"))
        Else
            aliInit.SetInitialState(enumActionState.asDone, ml_string(845, "Already present"))
        End If
        Me.Hits.Add(aliInit)

        'Show the form
        Dim aliLangSelect As New clsActionListItem(enumActionCode.ac_LangSelect_ShowFromSubMain, ml_string(1551, "Show the Language-Selection Form from the InitInstance() function"))
        ' Without InitInstance the show call cannot exist, so it is required and SubMainCodeElWrap
        ' is not replaced.
        If Me.WinMain Is Nothing Then
            aliLangSelect.SetInitialState(enumActionState.asNotDone, ml_string(1000, "Required"))
        Else
            ' The wrapper is built on the project item that contains InitInstance.
            Me.SubMainCodeElWrap = New TextViewWrapper(Me.WinMain.ProjectItem, False)
            Dim ep As EditPoint = Me.WinMain.StartPoint.CreateEditPoint
            ' The call is present only when "LoadSettingsAndShow" is found and the match lies on
            ' or before the function's last line; otherwise it is required.
            If Not ep.FindPattern("LoadSettingsAndShow") OrElse _
                ep.Line > Me.WinMain.EndPoint.Line Then
                aliLangSelect.SetInitialState(enumActionState.asNotDone, ml_string(1000, "Required"))
            Else
                aliLangSelect.SetInitialState(enumActionState.asDone, ml_string(845, "Already present"))
            End If
        End If
        Me.Hits.Add(aliLangSelect)

        ' Returns True whatever the states of the items added above.
        Return True
    End Function

#End Region

End Class
