' Exposes the tool window's state to a data-bound menu and toolbar layer. A block of read-only
' ICommand properties hands out command objects kept in backing fields, and a set of read/write
' properties raise PropertyChanged so bound controls refresh. Several setters do more than store a
' value: ColumnMode reconfigures freezing and sizing on all three tree grids,
' ShowResourceNameColumn and WrapMode write through to settings objects, and the selection
' properties start follow-up handlers. InitFromWpfVersion_Sync assigns the pane, grids, settings
' and DTE objects that ShowToolWindow, ColumnMode and the grid-related setters read. The
' *MenuOpening methods recompute captions and enabled flags for the current project just before a
' menu shows, and each passes any exception to ShowErrorAndCleanUpAsync.
Imports System.Collections.ObjectModel
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Diagnostics.Stopwatch
Imports System.Windows.Input
Imports System.ComponentModel

Imports Microsoft.Win32
Imports TreeGridViewVirtual

Imports MultiLang.ConstantsRuntime
Imports MultiLangServices
Imports MultiLangProject
Imports MultiLangCommon
Imports MultiLangBase
Imports MultiLangCS


Imports DTE = EnvDTE
Imports DTE2 = EnvDTE80

Partial Public Class ctlToolWindow
  Inherits UserControl
  Implements INotifyPropertyChanged

  ''' <summary>
  ''' Declared WithEvents so its events can be handled in this class; SolutionEv_AfterClosing treats
  ''' a non-Nothing value as an edit in progress and uses it to reach the owning grid and row.
  ''' </summary>
  Private WithEvents LangEdit As DataGridViewTextBoxEditingControl

#Region " Material copied from WpfToolWindow.xaml"
#End Region

' MainWindow data

#Region " Command_xxx."

  ''' <summary>
  ''' Each command property only returns its backing field and raises no PropertyChanged, so a
  ''' binding sees whatever command object the field holds at the moment it reads it; the fields are
  ''' assigned elsewhere in the class.
  ''' </summary>
  ReadOnly Property Command_store_resources_current_project As ICommand
    Get
      Return _Command_store_resources_current_project
    End Get
  End Property
  ReadOnly Property Command_unmanaged_resources_current_project As ICommand
    Get
      Return _Command_unmanaged_resources_current_project
    End Get
  End Property
  ReadOnly Property Command_runtime_language_switching As ICommand
    Get
      Return _Command_runtime_language_switching
    End Get
  End Property
  ReadOnly Property Command_add_language_selection As ICommand
    Get
      Return _Command_add_language_selection
    End Get
  End Property
  ReadOnly Property Command_import_resources As ICommand
    Get
      Return _Command_import_resources
    End Get
  End Property
  ReadOnly Property Command_excel_export As ICommand
    Get
      Return _Command_excel_export
    End Get
  End Property
  ReadOnly Property Command_excel_import As ICommand
    Get
      Return _Command_excel_import
    End Get
  End Property

  ReadOnly Property Command_opendocument_export As ICommand
    Get
      Return _Command_opendocument_export
    End Get
  End Property
  ReadOnly Property Command_opendocument_import As ICommand
    Get
      Return _Command_opendocument_import
    End Get
  End Property

  ReadOnly Property Command_project_properties As ICommand
    Get
      Return _Command_project_properties
    End Get
  End Property

  ReadOnly Property Command_expand_all_items As ICommand
    Get
      Return _Command_expand_all_items
    End Get
  End Property
  ReadOnly Property Command_collapse_all_items As ICommand
    Get
      Return _Command_collapse_all_items
    End Get
  End Property
  ReadOnly Property Command_expand_one_level As ICommand
    Get
      Return _Command_expand_one_level
    End Get
  End Property

  ReadOnly Property Command_goto_line As ICommand
    Get
      Return _Command_goto_line
    End Get
  End Property
  ReadOnly Property Command_toggle_hidden_mode As ICommand
    Get
      Return _Command_toggle_hidden_mode
    End Get
  End Property
  ReadOnly Property Command_show_all_languages As ICommand
    Get
      Return _Command_show_all_languages
    End Get
  End Property
  ReadOnly Property Command_show_no_languages As ICommand
    Get
      Return _Command_show_no_languages
    End Get
  End Property
  ReadOnly Property Command_search As ICommand
    Get
      Return _Command_search
    End Get
  End Property
  ReadOnly Property Command_search_next As ICommand
    Get
      Return _Command_search_next
    End Get
  End Property
  ReadOnly Property Command_search_prev As ICommand
    Get
      Return _Command_search_prev
    End Get
  End Property

  ReadOnly Property Command_copy As ICommand
    Get
      Return _Command_copy
    End Get
  End Property
  ReadOnly Property Command_properties As ICommand
    Get
      Return _Command_properties
    End Get
  End Property

  ReadOnly Property Command_filter_with_regex As ICommand
    Get
      Return _Command_filter_with_regex
    End Get
  End Property

  ReadOnly Property Command_view_global_database As ICommand
    Get
      Return _Command_view_global_database
    End Get
  End Property

  ReadOnly Property Command_remove_ml_current_project As ICommand
    Get
      Return _Command_remove_ml_current_project
    End Get
  End Property
  ReadOnly Property Command_remove_ml_all_projects As ICommand
    Get
      Return _Command_remove_ml_all_projects
    End Get
  End Property

  ReadOnly Property Command_remove_unused_current_project As ICommand
    Get
      Return _Command_remove_unused_current_project
    End Get
  End Property
  ReadOnly Property Command_remove_unused_all_projects As ICommand
    Get
      Return _Command_remove_unused_all_projects
    End Get
  End Property
  ReadOnly Property Command_cleanup_project_database As ICommand
    Get
      Return _Command_cleanup_project_database
    End Get
  End Property
  ReadOnly Property Command_merge_duplicate_translations As ICommand
    Get
      Return _Command_merge_duplicate_translations
    End Get
  End Property
  ReadOnly Property Command_show_conflicted_translations As ICommand
    Get
      Return _Command_show_conflicted_translations
    End Get
  End Property

  ReadOnly Property Command_look_in_gdb_current_project As ICommand
    Get
      Return _Command_look_in_gdb_current_project
    End Get
  End Property
  ReadOnly Property Command_look_in_gdb_all_projects As ICommand
    Get
      Return _Command_look_in_gdb_all_projects
    End Get
  End Property
  ReadOnly Property Command_save_in_gdb_current_project As ICommand
    Get
      Return _Command_save_in_gdb_current_project
    End Get
  End Property
  ReadOnly Property Command_save_in_gdb_all_projects As ICommand
    Get
      Return _Command_save_in_gdb_all_projects
    End Get
  End Property


  ReadOnly Property Command_microsoft_translator_current_project As ICommand
    Get
      Return _Command_microsoft_translator_current_project
    End Get
  End Property
  ReadOnly Property Command_microsoft_translator_all_projects As ICommand
    Get
      Return _Command_microsoft_translator_all_projects
    End Get
  End Property
  ReadOnly Property Command_google_translator_current_project As ICommand
    Get
      Return _Command_google_translator_current_project
    End Get
  End Property
  ReadOnly Property Command_google_translator_all_projects As ICommand
    Get
      Return _Command_google_translator_all_projects
    End Get
  End Property
  ReadOnly Property Command_deepl_translator_current_project As ICommand
    Get
      Return _Command_deepl_translator_current_project
    End Get
  End Property
  ReadOnly Property Command_deepl_translator_all_projects As ICommand
    Get
      Return _Command_deepl_translator_all_projects
    End Get
  End Property


  ReadOnly Property Command_import_existing_localization As ICommand
    Get
      Return _Command_import_existing_localization
    End Get
  End Property
  ReadOnly Property Command_import_from_another_project As ICommand
    Get
      Return _Command_import_from_another_project
    End Get
  End Property

  ReadOnly Property Command_update_supported_cultures As ICommand
    Get
      Return _Command_update_supported_cultures
    End Get
  End Property
  ReadOnly Property Command_test As ICommand
    Get
      Return _Command_test
    End Get
  End Property

  ReadOnly Property Command_upgrade_asp_1p1_project As ICommand
    Get
      Return _Command_upgrade_asp_1p1_project
    End Get
  End Property

  ReadOnly Property Command_help As ICommand
    Get
      Return _Command_help
    End Get
  End Property
  ReadOnly Property Command_about As ICommand
    Get
      Return _Command_about
    End Get
  End Property
  ReadOnly Property Command_change_language As ICommand
    Get
      Return _Command_change_language
    End Get
  End Property

  ReadOnly Property Command_open_tutorials_directory As ICommand
    Get
      Return _Command_open_tutorials_directory
    End Get
  End Property
  ReadOnly Property Command_open_log_directory As ICommand
    Get
      Return _Command_open_log_directory
    End Get
  End Property
  ReadOnly Property Command_open_log_file As ICommand
    Get
      Return _Command_open_log_file
    End Get
  End Property
  ReadOnly Property Command_visit_solritec_com As ICommand
    Get
      Return _Command_visit_solritec_com
    End Get
  End Property
  ReadOnly Property Command_send_feedback As ICommand
    Get
      Return _Command_send_feedback
    End Get
  End Property
  ReadOnly Property Command_send_feedback_with_log_file As ICommand
    Get
      Return _Command_send_feedback_with_log_file
    End Get
  End Property

  ReadOnly Property Command_back_to_neutral As ICommand
    Get
      Return _Command_back_to_neutral
    End Get
  End Property

  ReadOnly Property Command_select_project_scan As ICommand
    Get
      Return _Command_select_project_scan
    End Get
  End Property
  ReadOnly Property Command_select_project_no_scan As ICommand
    Get
      Return _Command_select_project_no_scan
    End Get
  End Property
  ReadOnly Property Command_select_project_fromdb As ICommand
    Get
      Return _Command_select_project_fromdb
    End Get
  End Property
  ReadOnly Property Command_select_project_dialog As ICommand
    Get
      Return _Command_select_project_dialog
    End Get
  End Property
  ReadOnly Property Command_select_project_select_components As ICommand
    Get
      Return _Command_select_project_select_components
    End Get
  End Property
#End Region

  ''' <summary>
  ''' There is no equality check, so assigning the same item again still notifies and reruns
  ''' ProjectListSelectedItemChanged; the handler runs after the field and bound views already hold
  ''' the new value.
  ''' </summary>
  Property ProjectListSelectedItem As Object
    Get
      Return _ProjectListSelectedItem
    End Get
    Set(value As Object)
      _ProjectListSelectedItem = value
      OnPropertyChanged("ProjectListSelectedItem")
      ProjectListSelectedItemChanged()
    End Set
  End Property

  Property ProjectListDroppedDown As Boolean
    Get
      Return _ProjectListDroppedDown
    End Get
    Set(value As Boolean)
      _ProjectListDroppedDown = value
      OnPropertyChanged("ProjectListDroppedDown")
    End Set
  End Property

  ''' <summary>
  ''' Has no field of its own: the getter reads GeneralSettings, so the value persists with the
  ''' general settings rather than with this window instance.
  ''' </summary>
  Property ShowResourceNameColumn As Boolean
    Get
      Return GeneralSettings.ShowResourceNameColumn
    End Get
    Set(value As Boolean)
      Try
        ' Acting only on a real change avoids redundant notifications and column updates when a
        ' binding writes back the same value.
        If value <> GeneralSettings.ShowResourceNameColumn Then
          GeneralSettings.ShowResourceNameColumn = value
          OnPropertyChanged("ShowResourceNameColumn")
          With Me
            ' Column index 3 is toggled in the controls and source grids only; the resources grid
            ' keeps its column 3 as it is.
            .tgvControls.Columns(3).Visible = GeneralSettings.ShowResourceNameColumn
            .tgvSource.Columns(3).Visible = GeneralSettings.ShowResourceNameColumn
          End With
        End If

      Catch ex As Exception
        ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
      End Try
    End Set
  End Property

  ''' <summary>
  ''' Backed by AddInSettings.WrapText and raises no PropertyChanged here; EnableDisableWordWrap
  ''' runs only when the stored value actually changes.
  ''' </summary>
  Property WrapMode As Boolean
    Get
      Return AddInSettings.WrapText
    End Get
    Set(value As Boolean)
      Try
        If AddInSettings.WrapText <> value Then
          AddInSettings.WrapText = value
          EnableDisableWordWrap()
        End If

      Catch ex As Exception
        ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
      End Try
    End Set
  End Property

  Property ColumnMode As enumColumnMode
    Get
      Return _ColumnMode
    End Get
    Set(value As enumColumnMode)
      ' The old mode is undone and the new one applied in two independent steps, so a switch from
      ' FreezeOriginalLanguage to FitToWindow both unfreezes the columns and turns on Fill sizing.
      If value <> _ColumnMode Then
        If _ColumnMode = enumColumnMode.FreezeOriginalLanguage Then
          ' The loop bound comes from tgvSource but indexes all three grids, so the grids must
          ' have at least as many columns as the source grid; the last column is never touched.
          For i As Integer = 0 To tgvSource.ColumnCount - 2
            tgvSource.Columns(i).Frozen = False
            tgvControls.Columns(i).Frozen = False
            tgvResources.Columns(i).Frozen = False
          Next
        ElseIf value = enumColumnMode.FreezeOriginalLanguage Then
          ' Refreshing MenuCommandProject first makes the original-language test below use the
          ' project that the menus currently treat as current.
          MenuCommandProject = PseudoCurrentProject()
          For i As Integer = 0 To tgvSource.ColumnCount - 2
            Dim bFrozen As Boolean = False
            ' Columns 0 to 4 are never frozen here; only language columns from index 5 on can be.
            ' Example: with 8 columns the loop covers 0 to 6, and if column 6 carries the original
            ' language tag only that assignment is True, while a tag of Nothing (non-language
            ' column) yields whatever IsOriginalLanguage returns for it.
            If i >= 5 Then
              Dim col As clsDgvLanguageTextColumn = TryCast(tgvSource.Columns(i), clsDgvLanguageTextColumn)
              bFrozen = ProjectInfoExtensions.IsOriginalLanguage(MenuCommandProject, col?.LanguageIetfTag)
            End If
            ' In a DataGridView, freezing a column also freezes every column displayed to its
            ' left, so one original-language column freezes the whole leading block.
            tgvSource.Columns(i).Frozen = bFrozen
            tgvControls.Columns(i).Frozen = bFrozen
            tgvResources.Columns(i).Frozen = bFrozen
          Next
        End If

        ' Leaving FitToWindow switches sizing off and restores fixed widths, because Fill mode had
        ' stretched the columns to the window.
        If _ColumnMode = enumColumnMode.FitToWindow Then
          tgvSource.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
          tgvControls.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
          tgvResources.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
          ' Fixed widths: 250 for column 1 and 200 for each column from index 5 to the last one;
          ' columns 0 and 2 to 4 keep their current widths.
          tgvSource.Columns(1).Width = 250
          tgvControls.Columns(1).Width = 250
          tgvResources.Columns(1).Width = 250
          For i As Integer = 5 To tgvSource.ColumnCount - 1
            tgvSource.Columns(i).Width = 200
            tgvControls.Columns(i).Width = 200
            tgvResources.Columns(i).Width = 200
          Next
        ElseIf value = enumColumnMode.FitToWindow Then
          ' Fill mode makes the grid size the columns to its width, which is what FitToWindow
          ' means for these grids.
          tgvSource.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
          tgvControls.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
          tgvResources.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        End If

        ' The field is updated only after the grids are reconfigured, because the branches above
        ' compare against the previous mode.
        _ColumnMode = value
        ' ColumnModeFit, ColumnModeResize and ColumnModeFreeze are derived from _ColumnMode, so
        ' each is notified as well to keep bound check marks in step.
        OnPropertyChanged("ColumnMode")
        OnPropertyChanged("ColumnModeFit")
        OnPropertyChanged("ColumnModeResize")
        OnPropertyChanged("ColumnModeFreeze")

        ' The mode is stored on the project only when exactly one project is active; with none or
        ' several, the choice lives only in this window.
        If ActiveProjects.Count = 1 Then
          ActiveProjects(0).ColumnMode = _ColumnMode
        End If
      End If
    End Set
  End Property
  ''' <summary>
  ''' Each of these three setters selects its own mode whatever Boolean arrives, so together they
  ''' act like a radio group over ColumnMode; ColumnMode's equality check turns a repeated selection
  ''' into a no-op.
  ''' </summary>
  Property ColumnModeFit As Boolean
    Get
      Return _ColumnMode = enumColumnMode.FitToWindow
    End Get
    Set(value As Boolean)
      ColumnMode = enumColumnMode.FitToWindow
    End Set
  End Property
  Property ColumnModeResize As Boolean
    Get
      Return _ColumnMode = enumColumnMode.ResizeAndScroll
    End Get
    Set(value As Boolean)
      ColumnMode = enumColumnMode.ResizeAndScroll
    End Set
  End Property
  Property ColumnModeFreeze As Boolean
    Get
      Return _ColumnMode = enumColumnMode.FreezeOriginalLanguage
    End Get
    Set(value As Boolean)
      ColumnMode = enumColumnMode.FreezeOriginalLanguage
    End Set
  End Property

  Property LanguageListItems As ObservableCollection(Of MyCultureInfo)
    Get
      Return _LanguageListItems
    End Get
    Set(value As ObservableCollection(Of MyCultureInfo))
      _LanguageListItems = value
      OnPropertyChanged("LanguageListItems")
    End Set
  End Property

  ''' <summary>
  ''' bInternalUpdate lets code change the selection and notify bindings without starting
  ''' LanguageListSelectionChangedAsync, which is called here without waiting on any result.
  ''' </summary>
  Property LanguageListSelected As MyCultureInfo
    Get
      Return _LanguageListSelected
    End Get
    Set(value As MyCultureInfo)
      _LanguageListSelected = value
      OnPropertyChanged("LanguageListSelected")
      If Not bInternalUpdate Then
        LanguageListSelectionChangedAsync()
      End If
    End Set
  End Property

  Property LanguageListEnabled As Boolean
    Get
      Return _LanguageListEnabled
    End Get
    Set(value As Boolean)
      _LanguageListEnabled = value
      OnPropertyChanged("LanguageListEnabled")
    End Set
  End Property

  Property UIVsibleBar As VisibleBar
    Get
      Return _UIVsibleBar
    End Get
    Set(value As VisibleBar)
      _UIVsibleBar = value
      OnPropertyChanged("UIVsibleBar")
    End Set
  End Property

  Property TipBarText As String
    Get
      Return _TipBarText
    End Get
    Set(value As String)
      _TipBarText = value
      OnPropertyChanged("TipBarText")
    End Set
  End Property

  ''' <summary>
  ''' After storing and notifying, the matching grid gets Enabled_UI as its enabled state and its
  ''' global grid takes focus; any other index is only stored and notified.
  ''' </summary>
  Property UITabIndex As Integer
    Get
      Return _UITabIndex
    End Get
    Set(value As Integer)
      _UITabIndex = value
      OnPropertyChanged("UITabIndex")
      Select Case _UITabIndex
        Case enumTabNumbers.tnControls
          ControlsGridEnabled = Enabled_UI
          tgvControlsGlobal.Focus()
        Case enumTabNumbers.tnSource
          SourceGridEnabled = Enabled_UI
          tgvSourceGlobal.Focus()
        Case enumTabNumbers.tnResources
          ResourcesGridEnabled = Enabled_UI
          tgvResourcesGlobal.Focus()
      End Select
    End Set
  End Property

  Property ControlsGridEnabled As Boolean
    Get
      Return _ControlsGridEnabled
    End Get
    Set(value As Boolean)
      _ControlsGridEnabled = value
      OnPropertyChanged("ControlsGridEnabled")
    End Set
  End Property

  Property SourceGridEnabled As Boolean
    Get
      Return _SourceGridEnabled
    End Get
    Set(value As Boolean)
      _SourceGridEnabled = value
      OnPropertyChanged("SourceGridEnabled")
    End Set
  End Property

  Property ResourcesGridEnabled As Boolean
    Get
      Return _ResourcesGridEnabled
    End Get
    Set(value As Boolean)
      _ResourcesGridEnabled = value
      OnPropertyChanged("ResourcesGridEnabled")
    End Set
  End Property


#Region " Helpers"

  ''' <summary>
  ''' Must run before the grid-related members are used: both the *Global fields and the plain grid
  ''' fields are set to the same three grids passed in, so either set of names reaches the same
  ''' objects afterwards.
  ''' </summary>
  Sub InitFromWpfVersion_Sync(wp As Microsoft.VisualStudio.Shell.ToolWindowPane,
                              xgvControls As TreeGridView,
                              xgvSource As TreeGridView,
                              xgvResources As TreeGridView)
    mAddInWindowPane = wp

    tgvControlsGlobal = xgvControls
    tgvSourceGlobal = xgvSource
    tgvResourcesGlobal = xgvResources

    tgvControls = xgvControls
    tgvSource = xgvSource
    tgvResources = xgvResources

    ' All three grids share the one ilToolbar image list, so its image indexes mean the same thing
    ' in every grid.
    xgvControls.ImageList = ilToolbar
    xgvSource.ImageList = ilToolbar
    xgvResources.ImageList = ilToolbar

    ' Stores this instance in controlToolWindow so code outside the control can reach it; the
    ' settings objects come from SettingsService, while AddInSettings is a new clsAddInSettings on
    ' every call.
    controlToolWindow = Me
    GeneralSettings = SettingsService.GeneralSettings
    TranslationMemorySettings = SettingsService.TranslationMemorySettings
    WindowsFormsSettings = SettingsService.WindowsFormsSettings
    WebProjectSettings = SettingsService.WebProjectSettings
    WPFProjectSettings = SettingsService.WPFProjectSettings
    CppMfcSettings = SettingsService.CppMfcSettings

    AddInSettings = New clsAddInSettings

    oDte = GlobalService.oDte
    oDte2 = GlobalService.oDte2

  End Sub

  ''' <summary>
  ''' Does nothing while a modal dialog is open, before a pane has been stored, or when the pane's
  ''' frame is not an IVsWindowFrame.
  ''' </summary>
  Sub ShowToolWindow()
    If Not _InModalDialog Then
      If mAddInWindowPane IsNot Nothing Then
        Dim wf = TryCast(mAddInWindowPane.Frame, Microsoft.VisualStudio.Shell.Interop.IVsWindowFrame)
        If wf IsNot Nothing Then
          wf.Show()
        End If
      End If
    End If
  End Sub

  Sub RuntimeSupportMenuOpening()
    Try

      ' flagOk becomes True only when more than one project is active and at least one is
      ' unmanaged. Example: two projects, one unmanaged, gives True; a single unmanaged project
      ' gives False because the loop is skipped.
      Dim flagOk As Boolean = False
      If ActiveProjects.Count > 1 Then
        For Each p In ActiveProjects
          If Not p.ManagedCode Then
            flagOk = True
            Exit For
          End If
        Next
      End If
      Enabled_unmanaged_support_commands = flagOk
      OnPropertyChanged("Enabled_unmanaged_support_commands")

      MenuCommandProject = PseudoCurrentProject()
      ' With no current project the method returns early, so the captions and project flags below
      ' keep the values from the previous menu opening.
      If MenuCommandProject Is Nothing Then
        Return
      End If

      CurrentProjectName = $"({MenuCommandProject.ProjectName})"
      OnPropertyChanged("CurrentProjectName")

      Enabled_managed_project_commands = MenuCommandProject.ManagedCode
      Enabled_unmanaged_project_commands = Not Enabled_managed_project_commands
      OnPropertyChanged("Enabled_managed_project_commands")
      OnPropertyChanged("Enabled_unmanaged_project_commands")

      ' Branch order sets precedence: Web wins over unmanaged, unmanaged over AlternativeSupport.
      ' Example: an unmanaged Web project gets the Web caption.
      If MenuCommandProject.WebProject Then
        Caption_store_resources_current_project = ml_string(1532, "Store resources for Web projects")
      ElseIf Not MenuCommandProject.ManagedCode Then
        Caption_store_resources_current_project = ml_string(1533, "Store resources for unmanaged projects")
      ElseIf MenuCommandProject.AlternativeSupport Then
        Caption_store_resources_current_project = ml_string(1534, "Alternative Runtime Support (using ml_UpdateControls())")
      Else
        Caption_store_resources_current_project = ml_string(1535, "Regenerate resources")
      End If
      OnPropertyChanged("Caption_store_resources_current_project")

      If MenuCommandProject.WebProject Then
        Caption_runtime_language_switching = ml_string(814, "Language Switching Support for Web projects")
      Else
        Caption_runtime_language_switching = ml_string(453, "Support for Runtime Language Switching")
      End If
      OnPropertyChanged("Caption_runtime_language_switching")

      ' Web projects are enabled before the managed check, so an unmanaged Web project still gets
      ' language switching enabled.
      If MenuCommandProject.WebProject Then
        Enabled_runtime_language_switching = True
      ElseIf Not MenuCommandProject.ManagedCode Then
        Enabled_runtime_language_switching = False
      ElseIf MenuCommandProject.WindowsStoreApp Then
        Enabled_runtime_language_switching = False ' yes I know there are ways for it: use ml_getString etc
      Else
        Enabled_runtime_language_switching = True
      End If
      OnPropertyChanged("Enabled_runtime_language_switching")

      If MenuCommandProject.WebProject Then
        Caption_add_language_selection = ml_string(815, "Add language selection control to your project")
      ElseIf Not MenuCommandProject.ManagedCode Then
        Caption_add_language_selection = ml_string(816, "Add language selection form to your project")
      Else
        Caption_add_language_selection = ml_string(816, "Add language selection form to your project")
      End If
      OnPropertyChanged("Caption_add_language_selection")


      ' Web projects show the generic caption but with the command disabled; unmanaged projects
      ' get the .rc import caption.
      If MenuCommandProject.WebProject Then
        Caption_import_resources = ml_string(276, "Import resources")
        Enabled_import_resources = False
      ElseIf Not MenuCommandProject.ManagedCode Then
        Caption_import_resources = ml_string(1111, "Import dialog and menu texts from .rc file")
        Enabled_import_resources = True
      Else
        Caption_import_resources = ml_string(276, "Import resources")
        Enabled_import_resources = True
      End If
      OnPropertyChanged("Caption_import_resources")
      OnPropertyChanged("Enabled_import_resources")


    Catch ex As Exception
      ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
    End Try

  End Sub

  ''' <summary>
  ''' Only refreshes MenuCommandProject through GetCurrentProjectItemAndProject; the project item
  ''' variable is not used afterwards.
  ''' </summary>
  Sub ExcelMenuOpening()
    Try
      Dim pi As DTE.ProjectItem = Nothing
      GetCurrentProjectItemAndProject(pi, MenuCommandProject)

    Catch ex As Exception
      ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
    End Try
  End Sub

  Sub PlusMinusMenuOpening()
    Try
      Dim p As ProjectInfoEx = PseudoCurrentProject()
      ' Escape sequences are disabled only for a Visual Basic project; when there is no current
      ' project the option stays enabled.
      If p IsNot Nothing AndAlso p.ProgrammingLanguage = enumProgrammingLanguage.clVisualBasic Then
        Enabled_show_escape_sequences = False
      Else
        Enabled_show_escape_sequences = True
      End If
      OnPropertyChanged("Enabled_show_escape_sequences")
    Catch ex As Exception
      ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
    End Try
  End Sub

  Sub ToolsMenuOpening()
    Try
      Dim pi As DTE.ProjectItem = Nothing
      Dim bEnabled As Boolean = False

      ' The project name is wrapped in parentheses for menu captions; without a project a fixed
      ' caption is shown and the rescan command is disabled.
      GetCurrentProjectItemAndProject(pi, MenuCommandProject)
      If MenuCommandProject IsNot Nothing Then
        CurrentProjectName = $"({MenuCommandProject.ProjectName})"
        bEnabled = True
      Else
        CurrentProjectName = ml_string(1658, "(Current project)")
        bEnabled = False
      End If

      OnPropertyChanged("CurrentProjectName")
      Enabled_rescan_current_project = bEnabled
      OnPropertyChanged("Enabled_rescan_current_project")

    Catch ex As Exception
      ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
    End Try
  End Sub

#End Region


#Region " Events"


  Private Sub ProjectCacheEv_CacheInitialised() Handles ProjectCacheEv.CacheInitialised
  End Sub

  ''' <summary>
  ''' Resource-DLL projects and projects named MLRuntime (compared without regard to case) are kept
  ''' out of the list, and Contains uses the type's equality so a project already listed is not
  ''' added twice.
  ''' </summary>
  Private Sub ProjectCacheEv_ProjectAdded(p As ProjectInfoEx) Handles ProjectCacheEv.ProjectAdded
    Try
      If Not p.ResourceDll AndAlso
         Not p.ProjectName.EqualsNoCase("MLRuntime") AndAlso
         Not ProjectList.Contains(p) Then
        Log($"Adding project to project list: {p.ProjectName}")
        ProjectList.Add(p)
      End If
    Catch ex As Exception
      ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
    End Try
  End Sub

  Private Sub SolutionEv_AfterClosing()
    Try
      ' mEditCancelled is set before the current cell moves to column 0 of the edited row, because
      ' moving the current cell ends the edit and the handlers that run then must already see the
      ' cancel flag.
      If LangEdit IsNot Nothing Then
        Dim g As TreeGridView = DirectCast(LangEdit.EditingControlDataGridView, TreeGridView)
        mEditCancelled = True
        g.CurrentCell = g.Rows(LangEdit.EditingControlRowIndex).Cells(0)
      End If
    Catch ex As Exception
      ShowErrorAndCleanUpAsync(ex, "Unhandled error", True)
    End Try
  End Sub

  Private Sub ProjectItemsEv_ItemAdded(ProjectItem As EnvDTE.ProjectItem)
  End Sub


#End Region

End Class
