' Builds the tool window control and puts every field into a known state before any user interface
' exists. Fields come first: pattern matchers, delimiter arrays, enabled and caption properties,
' and one asynchronous command object per menu action, each bound to its matching Execute_
' handler. Only after all of these exist does the designer-generated setup run, followed by
' ml_UpdateControls. Subscriptions to two shared events come last, once the control is fully
' built. The order matters because the designer code and the later update step run with every
' command and flag already assigned rather than still Nothing.
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualStudio.Shell.Interop

Imports MultiLangCodeParser
Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangDteUtil
Imports MultiLangSourceParser.modHelper
Imports MultiLangDAL
Imports MultiLangServices
Imports MultiLangUtil
Imports MultiLangProjectDatabase
Imports MultiLangBase
Imports MultiLangCS
Imports Microsoft.VisualStudio.Editor
Imports Microsoft.VisualStudio.Shell
Imports System.Collections.ObjectModel
Imports CommunityToolkit.Mvvm.Input


Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Runs before the window pane hosts the control, so it may not assume a pane, an edit cell or
    ''' a language editor exists; those three start as Nothing and are set elsewhere.
    ''' </summary>
    Public Sub New()

        mAddInWindowPane = Nothing
        mEditCell = Nothing
        LangEdit = Nothing
        ' An edit starts out not cancelled; the flag only means something once a cell edit is
        ' under way.
        mEditCancelled = False
        ' The counter starts at zero here; other members change it.
        _DisableUICounter = 0
        ' The regex is not anchored and ".*" is greedy, so it matches anywhere inside a type name;
        ' "X.AbcCollection", with the prefix at the front, matches even with text before the
        ' prefix.
        RegExInfragisticsCol = New Regex("Infragistics.*Collection")
        ' An escaped dot is required, so this matches the prefix followed by a literal dot and
        ' then anything, including nothing.
        RegExInfragistics = New Regex("Infragistics\..*")
        RegExKliksoftForms = New Regex("Klik\.Windows\.Forms.*")
        ' The pattern matches a server-side comment marker with any amount of whitespace,
        ' including none, around the keyword, and is case-insensitive; "<%--mlhide--%>" and "<%--
        ' MLHIDE --%>" both match.
        RegExServerSideMlHide = New Regex("<%--\s*MLHIDE\s*--%>", RegexOptions.IgnoreCase)
        bInternalUpdate = False
        ' These character arrays can be passed to Split or IndexOfAny. For example, splitting
        ' "a.b.c" on DelimiterDot gives three parts.
        DelimiterDot = New Char() {"."c}
        ' ToCharArray on "[]" gives two elements, '[' and ']', so either bracket counts as a
        ' delimiter, and likewise for the round brackets on the next line.
        DelimiterSquareBrackets = "[]".ToCharArray()
        DelimiterRoundBrackets = "()".ToCharArray()
        FirstProjectSelected = False
        ' Each control instance gets its own RoslynUtil, so nothing in this helper is shared
        ' between tool window instances.
        _RoslynUtil = New RoslynUtil()
        _InModalDialog = False
        ' CType from zero selects whichever enumColumnMode member has the underlying value 0, even
        ' if no member is declared with that value.
        _ColumnMode = CType(0, enumColumnMode)
        ' All three grids start enabled, and the user interface as a whole starts enabled too.
        _ControlsGridEnabled = True
        _SourceGridEnabled = True
        _ResourcesGridEnabled = True
        Enabled_UI = True
        ' Every project-related and editing capability flag below starts False. Only Enabled_UI
        ' begins True.
        Enabled_project_commands = False
        Enabled_unmanaged_project_commands = False
        Enabled_managed_project_commands = False
        Enabled_unmanaged_support_commands = False
        Enabled_full_rescan_all_projects = False
        Enabled_rescan_current_project = False
        Enabled_rescan_current_component = False
        Enabled_runtime_language_switching = False
        Enabled_import_resources = False
        Enabled_show_escape_sequences = False
        Enabled_goto_line = False
        Enabled_search_next_prev = False
        ' Each caption is looked up by a numeric id and passed an English text as its second
        ' argument. Changing an id while keeping the text, or the reverse, can make the caption
        ' and its lookup disagree.
        Caption_rescan_controls = MLString.ml_string(417, "Rescan Controls")
        Caption_rescan_current_component = MLString.ml_string(3957, "Rescan current component")
        Caption_store_resources_current_project = MLString.ml_string(3958, "Store resources (current project)")
        Caption_runtime_language_switching = MLString.ml_string(453, "Support for Runtime Language Switching")
        Caption_add_language_selection = MLString.ml_string(3959, "Add language selection")
        Caption_import_resources = MLString.ml_string(276, "Import resources")
        Caption_controls_tab = MLString.ml_string(25, "Controls")
        CurrentProjectName = MLString.ml_string(3960, "(current project)")
        ' The collection is created empty so that bindings and later additions always find a live,
        ' observable instance instead of Nothing.
        LanguageColumnsMenuItems = New ObservableCollection(Of IDynamicMenuItem)()
        ' Each AsyncRelayCommand wraps a Task-returning handler. With the library's default
        ' options, CanExecute returns False while that command's previous run is still in
        ' progress, so a second click on the same command does not start an overlapping run.
        _Command_full_rescan_all_projects = New AsyncRelayCommand(AddressOf Execute_Command_full_rescan_all_projects)
        _Command_full_rescan_current_project = New AsyncRelayCommand(AddressOf Execute_Command_full_rescan_current_project)
        _Command_rescan_controls_current_project = New AsyncRelayCommand(AddressOf Execute_Command_rescan_controls_current_project)
        _Command_rescan_source_current_project = New AsyncRelayCommand(AddressOf Execute_Command_rescan_source_current_project)
        _Command_rescan_resources_current_project = New AsyncRelayCommand(AddressOf Execute_Command_rescan_resources_current_project)
        _Command_rescan_current_component = New AsyncRelayCommand(AddressOf Execute_Command_rescan_current_component)
        _Command_rescan_selected_components = New AsyncRelayCommand(AddressOf Execute_Command_rescan_selected_components)
        _Command_add_language = New AsyncRelayCommand(AddressOf Execute_Command_add_language)
        _Command_store_resources_all_projects = New AsyncRelayCommand(AddressOf Execute_Command_store_resources_all_projects)
        _Command_unmanaged_resources_all_projects = New AsyncRelayCommand(AddressOf Execute_Command_unmanaged_resources_all_projects)
        _Command_store_resources_current_project = New AsyncRelayCommand(AddressOf Execute_Command_store_resources_current_project)
        _Command_unmanaged_resources_current_project = New AsyncRelayCommand(AddressOf Execute_Command_unmanaged_resources_current_project)
        _Command_runtime_language_switching = New AsyncRelayCommand(AddressOf Execute_Command_runtime_language_switching)
        _Command_add_language_selection = New AsyncRelayCommand(AddressOf Execute_Command_add_language_selection)
        _Command_import_resources = New AsyncRelayCommand(AddressOf Execute_Command_import_resources)
        _Command_excel_export = New AsyncRelayCommand(AddressOf Execute_Command_excel_export)
        _Command_excel_import = New AsyncRelayCommand(AddressOf Execute_Command_excel_import)
        _Command_opendocument_export = New AsyncRelayCommand(AddressOf Execute_Command_opendocument_export)
        _Command_opendocument_import = New AsyncRelayCommand(AddressOf Execute_Command_opendocument_import)
        _Command_project_properties = New AsyncRelayCommand(AddressOf Execute_Command_project_properties)
        _Command_expand_all_items = New AsyncRelayCommand(AddressOf Execute_Command_expand_all_items)
        _Command_collapse_all_items = New AsyncRelayCommand(AddressOf Execute_Command_collapse_all_items)
        _Command_expand_one_level = New AsyncRelayCommand(AddressOf Execute_Command_expand_one_level)
        _Command_goto_line = New AsyncRelayCommand(AddressOf Execute_Command_goto_line)
        _Command_toggle_hidden_mode = New AsyncRelayCommand(AddressOf Execute_Command_toggle_hidden_mode)
        _Command_show_all_languages = New AsyncRelayCommand(AddressOf Execute_Command_show_all_languages)
        _Command_show_no_languages = New AsyncRelayCommand(AddressOf Execute_Command_show_no_languages)
        _Command_search = New AsyncRelayCommand(AddressOf Execute_Command_search)
        _Command_search_next = New AsyncRelayCommand(AddressOf Execute_Command_search_next)
        _Command_search_prev = New AsyncRelayCommand(AddressOf Execute_Command_search_prev)
        _Command_copy = New AsyncRelayCommand(AddressOf Execute_Command_copy)
        _Command_properties = New AsyncRelayCommand(AddressOf Execute_Command_properties)
        _Command_filter_with_regex = New AsyncRelayCommand(AddressOf Execute_Command_filter_with_regex)
        _Command_view_global_database = New AsyncRelayCommand(AddressOf Execute_Command_view_global_database)
        _Command_remove_ml_current_project = New AsyncRelayCommand(AddressOf Execute_Command_remove_ml_current_project)
        _Command_remove_ml_all_projects = New AsyncRelayCommand(AddressOf Execute_Command_remove_ml_all_projects)
        _Command_remove_unused_current_project = New AsyncRelayCommand(AddressOf Execute_Command_remove_unused_current_project)
        _Command_remove_unused_all_projects = New AsyncRelayCommand(AddressOf Execute_Command_remove_unused_all_projects)
        _Command_cleanup_project_database = New AsyncRelayCommand(AddressOf Execute_Command_cleanup_project_database)
        _Command_merge_duplicate_translations = New AsyncRelayCommand(AddressOf Execute_Command_merge_duplicate_translations)
        _Command_show_conflicted_translations = New AsyncRelayCommand(AddressOf Execute_Command_show_conflicted_translations)
        _Command_look_in_gdb_current_project = New AsyncRelayCommand(AddressOf Execute_Command_look_in_gdb_current_project)
        _Command_look_in_gdb_all_projects = New AsyncRelayCommand(AddressOf Execute_Command_look_in_gdb_all_projects)
        _Command_save_in_gdb_current_project = New AsyncRelayCommand(AddressOf Execute_Command_save_in_gdb_current_project)
        _Command_save_in_gdb_all_projects = New AsyncRelayCommand(AddressOf Execute_Command_save_in_gdb_all_projects)
        _Command_microsoft_translator_current_project = New AsyncRelayCommand(AddressOf Execute_Command_microsoft_translator_current_project)
        _Command_microsoft_translator_all_projects = New AsyncRelayCommand(AddressOf Execute_Command_microsoft_translator_all_projects)
        _Command_google_translator_current_project = New AsyncRelayCommand(AddressOf Execute_Command_google_translator_current_project)
        _Command_google_translator_all_projects = New AsyncRelayCommand(AddressOf Execute_Command_google_translator_all_projects)
        _Command_deepl_translator_current_project = New AsyncRelayCommand(AddressOf Execute_Command_deepl_translator_current_project)
        _Command_deepl_translator_all_projects = New AsyncRelayCommand(AddressOf Execute_Command_deepl_translator_all_projects)
        _Command_import_existing_localization = New AsyncRelayCommand(AddressOf Execute_Command_import_existing_localization)
        _Command_import_from_another_project = New AsyncRelayCommand(AddressOf Execute_Command_import_from_another_project)
        _Command_update_supported_cultures = New AsyncRelayCommand(AddressOf Execute_Command_update_supported_cultures)
        _Command_test = New AsyncRelayCommand(AddressOf Execute_Command_test)
        _Command_upgrade_asp_1p1_project = New AsyncRelayCommand(AddressOf Execute_Command_upgrade_asp_1p1_project)
        _Command_help = New AsyncRelayCommand(AddressOf Execute_Command_help)
        _Command_about = New AsyncRelayCommand(AddressOf Execute_Command_about)
        _Command_change_language = New AsyncRelayCommand(AddressOf Execute_Command_change_language)
        _Command_open_tutorials_directory = New AsyncRelayCommand(AddressOf Execute_Command_open_tutorials_directory)
        _Command_open_log_directory = New AsyncRelayCommand(AddressOf Execute_Command_open_log_directory)
        _Command_open_log_file = New AsyncRelayCommand(AddressOf Execute_Command_open_log_file)
        _Command_visit_solritec_com = New AsyncRelayCommand(AddressOf Execute_Command_visit_solritec_com)
        _Command_send_feedback = New AsyncRelayCommand(AddressOf Execute_Command_send_feedback)
        _Command_send_feedback_with_log_file = New AsyncRelayCommand(AddressOf Execute_Command_send_feedback_with_log_file)
        _Command_back_to_neutral = New AsyncRelayCommand(AddressOf Execute_Command_back_to_neutral)
        ' The generic form passes the command parameter, typed as Object, to the handler. That
        ' lets the project-selection commands receive the chosen item, which the parameterless
        ' commands above cannot do.
        _Command_select_project_scan = New AsyncRelayCommand(Of Object)(AddressOf Execute_Command_select_project_scan)
        _Command_select_project_no_scan = New AsyncRelayCommand(Of Object)(AddressOf Execute_Command_select_project_no_scan)
        _Command_select_project_fromdb = New AsyncRelayCommand(Of Object)(AddressOf Execute_Command_select_project_fromdb)
        _Command_select_project_dialog = New AsyncRelayCommand(Of Object)(AddressOf Execute_Command_select_project_dialog)
        _Command_select_project_select_components = New AsyncRelayCommand(Of Object)(AddressOf Execute_Command_select_project_select_components)
        ' The project list starts with nothing selected and the drop-down closed.
        _ProjectListSelectedItem = Nothing
        _ProjectListDroppedDown = False

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Called only after InitializeComponent, so the child controls created by the designer
        ' already exist when it runs.
        ml_UpdateControls()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, New MLRuntime.MLRuntime.LanguageChangedDelegate(AddressOf LanguageChangedHandler)
        ' Both handlers are attached to shared events, and only after construction is complete, so
        ' a notification cannot arrive while fields or controls are still unset. The event source
        ' holds a reference to this instance for as long as each handler stays attached.
        AddHandler MultiLangServices.GlobalService.CAEvents.CodeAnalyzerEvent, New CodeAnalyzerEvents.AnalyzerEventHandler(AddressOf CodeAnalyzerEventHandler)
    End Sub

    ''' <summary>
    ''' WithEvents means that any method declared with Handles ProjectCacheEv.SomeEvent is connected
    ''' when an instance is assigned to this field and disconnected when the field is reassigned or
    ''' set to Nothing. The constructor never assigns it, so it starts as Nothing.
    ''' </summary>
    Private WithEvents ProjectCacheEv As ProjectCache

End Class
