' Builds the checklist of setup steps for adding a language-selection form or page, with one
' builder for WPF projects in VB and one for Windows Store projects in C#. Each builder points the
' form-level template fields at its templates, then appends items to Hits in a fixed order: a
' heading, the selection form, the application definition XAML, its code file, the startup
' handler, and the call that shows the selector. Each step is marked done or required by probing
' project items and the code model. Later probes read fields set by earlier ones, so the order of
' the steps matters.
Option Compare Text

Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows
Imports System.Windows.Forms
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.CodeAnalysis
Imports Microsoft.VisualBasic.MsgBoxResult
Imports Microsoft.VisualBasic.MsgBoxStyle
Imports Microsoft.VisualStudio.PlatformUI.PropertyPages
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.TextManager.Interop
Imports MultiLang.clsActionListItem.enumActionState
Imports MultiLang.frmAddLangBasic
Imports MultiLangBase
Imports MultiLangCS
Imports MultiLangDteUtil.ProjectInfoExtensions
Imports MultiLangServices.ErrorMessageService
Imports MultiLangUI
Imports MultiLangUtil
Imports MultiLangUtil.FileSystemExtensions
Imports MultiLangUtil.PrivateProfileFunctions
Imports MultiLangUtil.StringExtensions
Imports Constants = Microsoft.VisualStudio.Shell.Interop.Constants
Imports Path = MultiLangUtil.clsMLPath

Partial Friend Class frmAddLanguageSelect2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks a VB WPF project step by step and records each step's state in Hits; the checks only
    ''' inspect the project and change none of its files.
    ''' </summary>
    Private Async Function InitWPFForVBAsync() As Task(Of Boolean)
        ' An ac_NoAction item carries no work and serves as the heading for the group of steps
        ' that follows.
        Hits.Add(New clsActionListItem(clsActionListItem.enumActionCode.ac_NoAction, MLString.ml_string(1307, "WPF VB project"))) 'VB
        LSTemplate = _Templates.WpfVbLangSelectTemplate
        LSTemplate_xaml = _Templates.WpfXamlLangSelectTemplate
        ' Only the file names of the template paths are kept, because project items are looked up
        ' by name, not by full path.
        LSCompName = IO.Path.GetFileName(LSTemplate)
        LSCompName_xaml = IO.Path.GetFileName(LSTemplate_xaml)
        Dim oCmd As New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_AddForm, MLString.ml_string(55, "Add the Language-Selection Form to the project."))
        ' The form counts as present only if both the code file and the XAML file exist; OrElse
        ' skips the XAML lookup once the code file is missing.
        If Await mMLProject.GetPitAsync(LSCompName) Is Nothing OrElse Await mMLProject.GetPitAsync(LSCompName_xaml) Is Nothing Then
            oCmd.SetInitialState(asNotDone, MLString.ml_string(1000, "Required"))
        Else
            oCmd.SetInitialState(asDone, MLString.ml_string(845, "Already present"))
        End If
        Hits.Add(oCmd)
        ' May be Nothing when the project has no application definition, which decides the state
        ' of the next two steps.
        AppDefnPit = mMLProject.FormsAndControls.ApplicationDefinitionPit
        '@/@/REF: http://msdn.microsoft.com/en-us/library/system.windows.application.aspx  System.Windows.Application
        '@/@/ Application.Startup event -- handler OK to create a window and display its content
        'VB Property Application.StartupUri
        '@/@/ Application.StartupUri property (Windows Presentation Foundation)  https://msdn.microsoft.com/en-us/library/system.windows.application.startupuri(v=vs.110).aspx
        '@/@/ Application.Run method (System.Windows)  http://msdn.microsoft.com/en-us/library/system.windows.application.run.aspx
        Await WaitABit()
        Dim oCmd_XAML As New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_AddAppDefnXaml, MLString.ml_string(1304, "Add an application definition file"))
        Dim oCmd_Code As New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_AddAppDefnCodeVB, MLString.ml_string(1308, "Add an application definition code file"))
        ' Cleared first because it is a shared field, so a value left from an earlier run cannot
        ' mark the code file as present.
        AppCodePit = Nothing
        If AppDefnPit Is Nothing Then
            oCmd_XAML.SetInitialState(asNotDone, MLString.ml_string(1000, "Required"))
        Else
            oCmd_XAML.SetInitialState(asDone, MLString.ml_string(845, "Already present"))
            ' The code file's name is the application definition's item name plus ".vb", for
            ' example "Application.xaml" becomes "Application.xaml.vb".
            Dim VBPitName As String = AppDefnPit.Name & ".vb"
            AppCodePit = Await mMLProject.GetPitAsync(VBPitName)
        End If
        If AppCodePit Is Nothing Then
            oCmd_Code.SetInitialState(clsActionListItem.enumActionState.asNotDone, MLString.ml_string(1000, "Required"))
        Else
            oCmd_Code.SetInitialState(clsActionListItem.enumActionState.asDone, MLString.ml_string(845, "Already present"))
            ' This field is assigned only on this branch and is not cleared when the code file is
            ' missing.
            SubMainCodeElWrap = New TextViewWrapper(AppCodePit, False)
        End If
        Hits.Add(oCmd_XAML)
        Hits.Add(oCmd_Code)

        'NB: vb method name (shared sub Main) is not the same as the VB Startup URI property
        Dim oCmd2 As New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_AddAppDefnStartupHandlerVB, MLString.ml_string(1305, "Add an Application.Startup event handler"))
        '@/- Find the WPF class name and Startup handler name
        WpfClassName = Nothing
        ' These names are cleared before the parser fills them, so without an application
        ' definition the later lookups see empty names and skip their searches.
        WpfStartupName = Nothing
        StartupHandler = Nothing
        If AppDefnPit IsNot Nothing Then
            mXamlParser.FindStartupHandler(AppDefnPit, mMLProject, WpfClassName, WpfStartupName)
        End If
        '@/- Find the WPF startup handler
        Dim WpfClass As CodeClass
        ' Searches the whole project code model for the class named in the XAML, then looks among
        ' that class's instance members for the handler named there.
        If HasContent(WpfStartupName) Then
            WpfClass = CType(RecursiveFindCodeElementEx(WpfClassName, vsCMElement.vsCMElementClass, mMLProject.Project.CodeModel.CodeElements), CodeClass)
            If WpfClass IsNot Nothing Then  'VB.Net only for now
                StartupHandler = CType(RecursiveFindCodeElement(WpfStartupName, vsCMElement.vsCMElementFunction, WpfClass.Members, enumShared.IsNotShared, enumScanClasses.Yes, False, 0), CodeFunction)
            End If
        End If
        If StartupHandler Is Nothing Then
            oCmd2.SetInitialState(asNotDone, MLString.ml_string(1000, "Required"))
        Else
            oCmd2.SetInitialState(asDone, MLString.ml_string(845, "Already present"))
        End If
        Hits.Add(oCmd2)
        Dim oCmd3 As New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_ShowFromWpfStartupHandlerVB, MLString.ml_string(1306, "Show the Language-Selection Form from the Application.Startup event handler"))
        ' Starts as required and is raised to done only when the call is found inside the
        ' handler's body.
        oCmd3.SetInitialState(asNotDone, MLString.ml_string(1000, "Required"))
        ' Needs both the code file and a startup name, because the handler is searched in that
        ' file's code model.
        If AppCodePit IsNot Nothing AndAlso HasContent(WpfStartupName) Then
            Dim StartupCodeElement As CodeElement = Nothing
            ' With no file code model, the user is told why, and the step stays required.
            If AppCodePit.FileCodeModel Is Nothing Then
                Await ShowMessageAsync(String.Format(MLString.ml_string(1044, "Can't access code model for {0}. Sometimes this means that the Build Action for the project item is not set to Compile."), AppCodePit.Name), MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
            Else
                StartupCodeElement = RecursiveFindCodeElement(WpfStartupName, vsCMElement.vsCMElementFunction, AppCodePit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                If StartupCodeElement IsNot Nothing Then
                    Dim startupEditPoint As EditPoint = StartupCodeElement.StartPoint.CreateEditPoint
                    If startupEditPoint.FindPattern(".LoadSettingsAndShow") AndAlso startupEditPoint.Line < StartupCodeElement.EndPoint.Line Then
                        oCmd3.SetInitialState(asDone, MLString.ml_string(845, "Already present"))
                    End If
                End If
            End If
        End If
        Hits.Add(oCmd3)

        ' Returns True on every path; a missing piece shows up as a required step rather than as a
        ' failed result.
        Return True
    End Function

    ''' <summary>
    ''' Does the same checks for a C# Windows Store project, using page templates and the
    ''' "OnLaunched" method in place of the startup handler named in the XAML.
    ''' </summary>
    Private Async Function InitWindowsStoreForCSAsync() As Task(Of Boolean)
        Hits.Add(New clsActionListItem(clsActionListItem.enumActionCode.ac_NoAction, MLString.ml_string(3662, "Windows Store project in C#")))

        LSTemplate = _Templates.WinStore_CsLangSelectTemplate
        LSTemplate_xaml = _Templates.WinStore_XamlLangSelectTemplate

        LSCompName = IO.Path.GetFileName(LSTemplate)
        LSCompName_xaml = IO.Path.GetFileName(LSTemplate_xaml)
        Dim oCmd As New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_AddForm, MLString.ml_string(3663, "Add the Language-Selection page to the project."))
        ' Both the code and XAML templates must already be project items for the page step to
        ' count as done.
        If Await mMLProject.GetPitAsync(LSCompName) Is Nothing OrElse Await mMLProject.GetPitAsync(LSCompName_xaml) Is Nothing Then
            oCmd.SetInitialState(asNotDone, MLString.ml_string(1000, "Required"))
        Else
            oCmd.SetInitialState(asDone, MLString.ml_string(845, "Already present"))
        End If
        Hits.Add(oCmd)
        AppDefnPit = mMLProject.FormsAndControls.ApplicationDefinitionPit
        '@/@/REF: http://msdn.microsoft.com/en-us/library/system.windows.application.aspx  System.Windows.Application
        '@/@/ Application.Startup event -- handler OK to create a window and display its content
        'VB Property Application.StartupUri
        '@/@/ Application.StartupUri property (Windows Presentation Foundation)  https://msdn.microsoft.com/en-us/library/system.windows.application.startupuri(v=vs.110).aspx
        '@/@/ Application.Run method (System.Windows)  http://msdn.microsoft.com/en-us/library/system.windows.application.run.aspx
        Await WaitABit()
        Dim oCmd_XAML As New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_AddAppDefnXaml, MLString.ml_string(1304, "Add an application definition file"))
        Dim oCmd_Code As New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_AddAppDefnCodeCS, MLString.ml_string(1308, "Add an application definition code file"))
        ' Reset for the same reason as in the VB path, so that an earlier run's value cannot leak
        ' into this one.
        AppCodePit = Nothing
        If AppDefnPit Is Nothing Then
            oCmd_XAML.SetInitialState(asNotDone, MLString.ml_string(1000, "Required"))
        Else
            oCmd_XAML.SetInitialState(asDone, MLString.ml_string(845, "Already present"))
            ' The C# code file is found by appending ".cs", for example "App.xaml" becomes
            ' "App.xaml.cs".
            Dim Pitname As String = AppDefnPit.Name & ".cs"
            AppCodePit = Await mMLProject.GetPitAsync(Pitname)
        End If
        If AppCodePit Is Nothing Then
            oCmd_Code.SetInitialState(clsActionListItem.enumActionState.asNotDone, MLString.ml_string(1000, "Required"))
        Else
            ' Unlike the VB path, no TextViewWrapper is made for the code file here.
            oCmd_Code.SetInitialState(clsActionListItem.enumActionState.asDone, MLString.ml_string(845, "Already present"))
        End If
        Hits.Add(oCmd_XAML)
        Hits.Add(oCmd_Code)

        'NB: vb method name (shared sub Main) is not the same as the VB Startup URI property
        Dim oCmd2 As New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_AddOnLaunchedCS, MLString.ml_string(3664, "OnLaunched function"))
        '@/- Find the WPF class name and Startup handler name
        WpfClassName = Nothing
        WpfStartupName = Nothing
        StartupHandler = Nothing
        If AppDefnPit IsNot Nothing Then
            ' The parser still runs to fill WpfClassName; the startup name it returns is not used
            ' below.
            mXamlParser.FindStartupHandler(AppDefnPit, mMLProject, WpfClassName, WpfStartupName)
        End If
        '@/- Find the WPF startup handler
        If HasContent(WpfClassName) Then
            Dim WpfClass As CodeClass = CType(RecursiveFindCodeElementEx(WpfClassName, vsCMElement.vsCMElementClass, mMLProject.Project.CodeModel.CodeElements), CodeClass)
            If WpfClass IsNot Nothing Then
                StartupHandler = CType(RecursiveFindCodeElement("OnLaunched", vsCMElement.vsCMElementFunction, WpfClass.Members, enumShared.IsNotShared, enumScanClasses.Yes, False, 0), CodeFunction)
            End If
        End If
        If StartupHandler Is Nothing Then
            oCmd2.SetInitialState(clsActionListItem.enumActionState.asNotDone, MLString.ml_string(1000, "Required"))
        Else
            oCmd2.SetInitialState(clsActionListItem.enumActionState.asDone, MLString.ml_string(845, "Already present"))
        End If
        Hits.Add(oCmd2)
        Dim oCmd3 As New clsActionListItem(clsActionListItem.enumActionCode.ac_LangSelect_ShowFromOnLaunchedCS, MLString.ml_string(3665, "Show the Language-Selection page from the OnLaunched function"))
        oCmd3.SetInitialState(clsActionListItem.enumActionState.asNotDone, MLString.ml_string(1000, "Required"))
        ' The call is searched from the handler found in the class, so this step depends only on
        ' the step before it, not on the code file.
        If StartupHandler IsNot Nothing Then
            Dim functionEditPoint As EditPoint = StartupHandler.StartPoint.CreateEditPoint
            ' As in the VB path, the line bound keeps a match found after the end of OnLaunched
            ' from counting.
            If functionEditPoint.FindPattern("MultiLang.SelectLanguage") AndAlso functionEditPoint.Line < StartupHandler.EndPoint.Line Then
                oCmd3.SetInitialState(clsActionListItem.enumActionState.asDone, MLString.ml_string(845, "Already present"))
            End If
        End If
        Hits.Add(oCmd3)
        ' Always returns True; the state of each step is carried by the items in Hits.
        Return True
    End Function

End Class
