Imports System.Collections.ObjectModel
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualStudio.CommandBars
Imports Microsoft.VisualStudio.Shell
Imports MultiLangDteUtil
Imports MultiLangOnline
Imports MultiLangProject
Imports MultiLangServices

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' The standard command set and the IDs of the commands whose events are watched: F3
    ''' (Edit.FindNext), Escape and Tools.Options.
    ''' </summary>
    Private Const StandardCommandSet97 As String = "{5EFC7975-14BC-11CF-9B2B-00AA00573819}"
    Private Const cmdidFindNext As Integer = 370
    Private Const cmdidEscape As Integer = 743
    Private Const cmdidToolsOptions As Integer = 264

    ''' <summary>
    ''' The second half of the start, after InitFromWpfVersion_Sync: the global lists, the online
    ''' translators, the settings callbacks, the DTE events, the first project list, the global
    ''' database and the setup options. The WPF control keeps the task in InitCompleted.
    ''' </summary>
    Public Async Function InitFromWpfVersion_Async() As Task
        ' Visual Basic does not allow Await inside a Catch block, so the exception is kept and
        ' shown after the Try block ends.
        Dim exError As Exception = Nothing
        Try
            Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
            Log("InitFromWpfVersion_Async start")

            ActiveProjects = New List(Of ProjectInfoEx)
            SearchInfo = New clsSearchInfo
            ProjectList = New ObservableCollection(Of Object)
            OnPropertyChanged(NameOf(ProjectList))

            ' OnlineService made the three wrappers when the package was initialised.
            MTWrapper = OnlineService.MTWrapper
            GTWrapper = OnlineService.GTWrapper
            DLWrapper = OnlineService.DLWrapper

            ' A changed option page is applied at once. The translation memory page also decides
            ' which global database is open.
            AddHandler GeneralSettings.Apply, AddressOf SettingsChanged
            AddHandler TranslationMemorySettings.Apply, AddressOf TranslationMemorySettingsChangedAsync
            AddHandler WindowsFormsSettings.Apply, AddressOf SettingsChanged
            AddHandler WebProjectSettings.Apply, AddressOf SettingsChanged
            AddHandler WPFProjectSettings.Apply, AddressOf SettingsChanged
            AddHandler CppMfcSettings.Apply, AddressOf SettingsChanged

            InitDteEvents()
            InitEditorCommandBarEvents()

            ' The first project list: the two placeholder entries, then every project the
            ' project cache holds. Later changes arrive through the ProjectCacheEv handlers.
            NoProject = New ProjectInfoDummy(ProjectInfoDummy.enumSelectionType.NoProject, ml_string(1017, "<No project selected>"))
            ProjectList.Add(NoProject)
            ProjectListSelectedItem = NoProject
            SelectProjects = New ProjectInfoDummy(ProjectInfoDummy.enumSelectionType.SelectProjects, ml_string(2189, "<Select projects>"))
            ProjectList.Add(SelectProjects)
            ProjectCacheEv = Await ProjectService.InitializeService_Async(oDte, GlobalService.ServiceProvider)
            If ProjectCacheEv IsNot Nothing Then
                For Each p In ProjectCacheEv.ProjectMap.Values.ToList()
                    ProjectCacheEv_ProjectAdded(p)
                Next
            End If

            ' As when the translation memory options change: the global database, then the setup
            ' options, which start the translator checks.
            Await modGlobalDbUtil.OpenGlobalDatabaseConnectionAsync()
            Await InitAccordingToSetupOptionsAsync()

            Log("InitFromWpfVersion_Async end")
        Catch ex As Exception
            exError = ex
        End Try
        If exError IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exError, "Exception in ctlToolWindow.InitFromWpfVersion_Async", True)
        End If
    End Function

    ''' <summary>
    ''' The event objects are kept in the WithEvents fields, which keeps them firing.
    ''' </summary>
    Private Sub InitDteEvents()
        Dim DteEvents As Events2 = CType(oDte.Events, Events2)

        SolutionEv = oDte.Events.SolutionEvents
        AddHandler SolutionEv.AfterClosing, AddressOf SolutionEv_AfterClosing

        WindowEv = oDte.Events.WindowEvents(Nothing)
        AddHandler WindowEv.WindowActivated, AddressOf WindowEv_WindowActivated
        AddHandler WindowEv.WindowClosing, AddressOf WindowEv_WindowClosing

        BuildEv = oDte.Events.BuildEvents
        AddHandler BuildEv.OnBuildBegin, AddressOf BuildEv_OnBuildBegin
        AddHandler BuildEv.OnBuildDone, AddressOf BuildEv_OnBuildDone

        DebuggerEv = oDte.Events.DebuggerEvents
        AddHandler DebuggerEv.OnEnterDesignMode, AddressOf DebuggerEv_OnEnterDesignMode
        AddHandler DebuggerEv.OnEnterRunMode, AddressOf DebuggerEv_OnEnterRunMode

        ProjectItemsEv = DteEvents.ProjectItemsEvents
        AddHandler ProjectItemsEv.ItemAdded, AddressOf ProjectItemsEv_ItemAdded
        AddHandler ProjectItemsEv.ItemRemoved, AddressOf ProjectItemsEv_ItemRemoved
        AddHandler ProjectItemsEv.ItemRenamed, AddressOf ProjectItemsEv_ItemRenamed

        CodeModelEv = DteEvents.CodeModelEvents(Nothing)
        AddHandler CodeModelEv.ElementChanged, AddressOf CodeModelEv_ElementChanged

        F3Ev = oDte.Events.CommandEvents(StandardCommandSet97, cmdidFindNext)
        AddHandler F3Ev.BeforeExecute, AddressOf F3Ev_BeforeExecute
        EscapeEv = oDte.Events.CommandEvents(StandardCommandSet97, cmdidEscape)
        AddHandler EscapeEv.BeforeExecute, AddressOf EscapeEv_BeforeExecute
        OptionsEv = oDte.Events.CommandEvents(StandardCommandSet97, cmdidToolsOptions)
        AddHandler OptionsEv.AfterExecute, AddressOf OptionsEv_AfterExecute
    End Sub

    ''' <summary>
    ''' Adds the go-to-line button to the context menus of the code, HTML, ASPX, XAML and Razor
    ''' editors. A click selects the string under the caret in the grid.
    ''' </summary>
    Private Sub InitEditorCommandBarEvents()
        GotoLineEv = AddGotoLineButton("Code Window", GotoLineControl)
        HtmlLineEv = AddGotoLineButton("HTML Context", HtmlLineControl)
        HtmlCodeLineEv = AddGotoLineButton("ASPX Code Context", HtmlCodeLineControl)
        HtmlVBCodeLineEv = AddGotoLineButton("ASPX VB Code Context", HtmlVbCodeLineControl)
        XamlEditorLineEv = AddGotoLineButton("XAML Editor", XamlEditorLineControl)
        RazorEditorLineEv = AddGotoLineButton("Razor Editor", RazorEditorLineControl)
    End Sub

    ''' <summary>
    ''' Returns Nothing, after logging why, when the command bar is not there.
    ''' </summary>
    Private Function AddGotoLineButton(BarName As String, ByRef Control As CommandBarControl) As CommandBarEvents
        Try
            Dim Bar As CommandBar = CType(oDte.CommandBars, CommandBars)(BarName)
            Control = Bar.Controls.Add(MsoControlType.msoControlButton, Temporary:=True)
            Control.Caption = "Multi-Language"
            Dim ev As CommandBarEvents = CType(oDte.Events.CommandBarEvents(Control), CommandBarEvents)
            AddHandler ev.Click, AddressOf GotoLineEv_Click
            Return ev
        Catch ex As Exception
            Log($"No go-to-line button in command bar {BarName}: {ex.Message}")
            Return Nothing
        End Try
    End Function

End Class
