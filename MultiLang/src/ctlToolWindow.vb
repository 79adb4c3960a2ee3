' Declares the shared state of a Windows Forms user control that implements INotifyPropertyChanged
' so that WPF bindings can observe its properties. The fields hold Visual Studio automation event
' sources, three tree grids, the details captured by a right-click on a grid, designer services,
' command-bar controls that can be run to reach a source line, and the backing stores of bound
' properties and ICommand objects. No field here has an initializer, so each one starts as
' Nothing, False or 0 until other members of the class assign it. Public events let whoever hosts
' the control react to its requests.
Imports System.ComponentModel.Design
Imports System.ComponentModel
Imports System.Text
Imports EnvDTE
Imports EnvDTE80
Imports MultiLang.LanguageTranslation
Imports MultiLang.Constants

Imports MultiLangProject
Imports WizardBase
Imports MultiLangBase
Imports MultiLangServices
Imports MultiLangProjectDatabase
Imports MultiLangUI
Imports MultiLangCS
Imports MultiLangCodeParser
Imports MultiLangDteUtil
Imports MultiLangCommon
Imports MultiLangUtil
Imports System.Drawing
Imports MetaDataUtilCLR
Imports MultiLangOnline
Imports System.ComponentModel.Design.ObjectSelectorEditor
Imports DocumentFormat.OpenXml.Office2010.Word
Imports MultiLangCodeParser.RoslynUtil
Imports ResFileUtil._ResXFile.clsResEntry
Imports MultiLangUtil.AsyncObservableCollection
Imports System.Text.RegularExpressions
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Input
Imports System.Collections.ObjectModel
Imports MultiLangProjectDatabase.Types

Partial Public Class ctlToolWindow : Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged

    Private components As System.ComponentModel.IContainer

#Region "WPF events dependency property"

    ''' <summary>
    ''' WPF bindings re-read a property only when this event is raised with that property's name, so
    ''' a setter of a bound property has to raise it after storing the new value in its backing
    ''' field.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Event ShowBar As ShowBarEventHandler

    Public Event StartIncrementalSearch As StartIncrementalSearchEventHandler

    Public Event OnFirstProjectSelected As OnFirstProjectSelectedEventHandler

    Public Event SetFocusControlsGrid As SetFocusControlsGridEventHandler

    Public Event SetFocusSourceGrid As SetFocusSourceGridEventHandler

    Public Event SetFocusResourcesGrid As SetFocusResourcesGridEventHandler

#End Region

#Region "Fields"
    ''' <summary>
    ''' A WithEvents field wires every method with a Handles clause on it when the field is
    ''' assigned, and unwires those methods when the field is replaced or set to Nothing.
    ''' </summary>
    Friend WithEvents cmiLanguageDeepLTranslator As System.Windows.Forms.ToolStripMenuItem
#End Region

    ''' <summary>
    ''' Automation event objects have to stay referenced by fields like these. If only a local
    ''' variable held one, its COM wrapper could be collected and the attached handlers would
    ''' silently stop firing.
    ''' </summary>
    Friend WithEvents SolutionEv As EnvDTE.SolutionEvents
    Friend WithEvents WindowEv As EnvDTE.WindowEvents
    Friend WithEvents BuildEv As EnvDTE.BuildEvents
    Friend WithEvents ProjectItemsEv As EnvDTE.ProjectItemsEvents
    Friend WithEvents CodeModelEv As EnvDTE80.CodeModelEvents
    ''' <summary>
    ''' CommandEvents can be obtained filtered to one command, so a separate field keeps each
    ''' watched command's event source alive on its own.
    ''' </summary>
    Friend WithEvents F3Ev As EnvDTE.CommandEvents
    Friend WithEvents EscapeEv As EnvDTE.CommandEvents
    Friend WithEvents OptionsEv As EnvDTE.CommandEvents
    Friend WithEvents DebuggerEv As EnvDTE.DebuggerEvents

    Private mAddInWindowPane As Microsoft.VisualStudio.Shell.ToolWindowPane

    Private mEditCell As System.Windows.Forms.DataGridViewCell
    'Introduce a reference to the Edit control, created by the dataGridView.
    Private mEditCancelled As Boolean 'set this as soon a change in the edited cell contents is detected. This is used
    'to revert the cell to its original state in a click->F2 edit session
    Private mSelectedLanguages As MyCultureInfoCollection

    'These properties are valid after a column header or cell has been right-clicked
    Private MouseClickColumn As Integer
    ''' <summary>
    ''' Until a right-click assigns them, MouseClickColumn and MouseClickIndex stay 0, which is also
    ''' a valid grid position, so their value alone cannot tell whether a click has happened.
    ''' </summary>
    Private MouseClickIndex As Integer
    Private MouseClickLang As MyCultureInfo 'Language of the column
    Private MouseClickIetfTag As String     'Language of the column
    ''' <summary>
    ''' This field has the same type as the three grids declared further down, so one set of click
    ''' fields can describe a click in any of those grids.
    ''' </summary>
    Private MouseClickGrid As TreeGridViewVirtual.TreeGridView
    Private MouseClickRow As System.Windows.Forms.DataGridViewRow
    Private MouseClickNode As clsLanguageGridRow
    Private MouseClickCell As System.Windows.Forms.DataGridViewCell

    ''' <summary>
    ''' The user interface is disabled if this counter is larger than zero
    ''' </summary>
    Private _DisableUICounter As Integer

    Private MenuCommandProject As ProjectInfoEx
    ''' <summary>
    ''' Each Regex object is kept in a field so that it can be built once and reused for every
    ''' match. Each one is Nothing until it is assigned.
    ''' </summary>
    Private RegExInfragisticsCol As System.Text.RegularExpressions.Regex
    Private RegExInfragistics As System.Text.RegularExpressions.Regex
    Private RegExKliksoftForms As System.Text.RegularExpressions.Regex
    Private RegExServerSideMlHide As System.Text.RegularExpressions.Regex

    Private CompareToResXMode As Boolean

    ''' <summary>
    ''' The designer's IComponentChangeService raises ComponentChanging and ComponentChanged when a
    ''' component in the design surface is edited, and ComponentAdded and ComponentRemoved when
    ''' components come and go.
    ''' </summary>
    Private iCCS As System.ComponentModel.Design.IComponentChangeService
    Private bInternalUpdate As Boolean
    ''' <summary>
    ''' IDesignerHost exposes the root component being designed and the container of all its
    ''' components.
    ''' </summary>
    Private iActiveDesigner As System.ComponentModel.Design.IDesignerHost
    Private ActiveComponentName As String

    'If the active window is not a designer, but contains form, user control or web user control,
    'this variable can be set to a clsFormOrControl object
    Private ActiveFoc As clsFormOrControl

    ''' <summary>
    ''' ReadOnly arrays can only be assigned in a declaration or a constructor. Their elements can
    ''' still be changed afterwards.
    ''' </summary>
    Private ReadOnly DelimiterDot() As Char
    Private ReadOnly DelimiterSquareBrackets() As Char
    Private ReadOnly DelimiterRoundBrackets() As Char

    ''' <summary>
    ''' Dummy object used to clear the project list
    ''' </summary>
    Private NoProject As ProjectInfoDummy

    Private SelectProjects As ProjectInfoDummy

    Private FirstProjectSelected As Boolean

#Region "Use Goto Line tool window"

    ''' <summary>
    ''' Calling Execute on a CommandBarControl runs the Visual Studio command the control stands
    ''' for, just as if the user had chosen it from the menu.
    ''' </summary>
    Private GotoLineControl As Microsoft.VisualStudio.CommandBars.CommandBarControl

#End Region

#Region "Use Find and Replace tool window for incremental search"

    Private HtmlLineControl As Microsoft.VisualStudio.CommandBars.CommandBarControl

#End Region

#Region "Use code editor tool window for incremental search on code windows"

    ''' <summary>
    ''' There is one field per editor kind, and any of them stays Nothing if it has never been
    ''' looked up. Code that runs one of them has to check it first.
    ''' </summary>
    Private HtmlCodeLineControl As Microsoft.VisualStudio.CommandBars.CommandBarControl

    Private HtmlVbCodeLineControl As Microsoft.VisualStudio.CommandBars.CommandBarControl

    Private XamlEditorLineControl As Microsoft.VisualStudio.CommandBars.CommandBarControl

    Private RazorEditorLineControl As Microsoft.VisualStudio.CommandBars.CommandBarControl

    Private _RoslynUtil As MultiLangCodeParser.RoslynUtil

#End Region

    Private _InModalDialog As Boolean

#Region "WPF properties"

    ''' <summary>
    ''' These are the backing stores for bound properties. A WPF view sees a new value here only
    ''' after the matching property raises PropertyChanged.
    ''' </summary>
    Private _ColumnMode As MultiLangServices.enumColumnMode
    ''' <summary>
    ''' An ObservableCollection raises CollectionChanged itself, so items added to it or removed
    ''' from it appear in a bound list without PropertyChanged. Replacing the whole collection
    ''' object does need PropertyChanged.
    ''' </summary>
    Private _LanguageListItems As ObservableCollection(Of MyCultureInfo)
    Private _LanguageListSelected As MyCultureInfo
    Private _LanguageListEnabled As Boolean
    Private _UIVsibleBar As VisibleBar
    Private _TipBarText As String
    Private _UITabIndex As Integer
    Private _ControlsGridEnabled As Boolean
    Private _SourceGridEnabled As Boolean
    Private _ResourcesGridEnabled As Boolean

    ''' <summary>
    ''' The grids are declared WithEvents so that Handles clauses on tgvControls, tgvResources and
    ''' tgvSource attach when each grid is assigned.
    ''' </summary>
    Friend WithEvents tgvControls As TreeGridViewVirtual.TreeGridView
    Friend WithEvents tgvResources As TreeGridViewVirtual.TreeGridView
    Friend WithEvents tgvSource As TreeGridViewVirtual.TreeGridView

#End Region

#Region "WPF command properties"

    ''' <summary>
    ''' WPF buttons and menu items bind to ICommand objects. A bound control calls CanExecute to
    ''' decide whether it is enabled and calls Execute when it is used, and a control bound to a
    ''' command that is still Nothing does nothing when clicked.
    ''' </summary>
    Private _Command_full_rescan_all_projects As System.Windows.Input.ICommand
    Private _Command_full_rescan_current_project As System.Windows.Input.ICommand
    Private _Command_rescan_controls_current_project As System.Windows.Input.ICommand
    Private _Command_rescan_source_current_project As System.Windows.Input.ICommand
    Private _Command_rescan_resources_current_project As System.Windows.Input.ICommand
    Private _Command_rescan_current_component As System.Windows.Input.ICommand
    Private _Command_rescan_selected_components As System.Windows.Input.ICommand
    Private _Command_add_language As System.Windows.Input.ICommand
    Private _Command_store_resources_all_projects As System.Windows.Input.ICommand
    Private _Command_unmanaged_resources_all_projects As System.Windows.Input.ICommand
    Private _Command_store_resources_current_project As System.Windows.Input.ICommand
    Private _Command_unmanaged_resources_current_project As System.Windows.Input.ICommand
    Private _Command_runtime_language_switching As System.Windows.Input.ICommand
    Private _Command_add_language_selection As System.Windows.Input.ICommand
    Private _Command_import_resources As System.Windows.Input.ICommand
    Private _Command_excel_export As System.Windows.Input.ICommand
    Private _Command_excel_import As System.Windows.Input.ICommand
    Private _Command_opendocument_export As System.Windows.Input.ICommand
    Private _Command_opendocument_import As System.Windows.Input.ICommand
    Private _Command_project_properties As System.Windows.Input.ICommand
    Private _Command_expand_all_items As System.Windows.Input.ICommand
    Private _Command_collapse_all_items As System.Windows.Input.ICommand
    Private _Command_expand_one_level As System.Windows.Input.ICommand
    Private _Command_goto_line As System.Windows.Input.ICommand
    Private _Command_toggle_hidden_mode As System.Windows.Input.ICommand
    Private _Command_show_all_languages As System.Windows.Input.ICommand
    Private _Command_show_no_languages As System.Windows.Input.ICommand
    Private _Command_search As System.Windows.Input.ICommand
    Private _Command_search_next As System.Windows.Input.ICommand
    Private _Command_search_prev As System.Windows.Input.ICommand
    Private _Command_copy As System.Windows.Input.ICommand
    Private _Command_properties As System.Windows.Input.ICommand
    Private _Command_filter_with_regex As System.Windows.Input.ICommand
    Private _Command_view_global_database As System.Windows.Input.ICommand
    Private _Command_remove_ml_current_project As System.Windows.Input.ICommand
    Private _Command_remove_ml_all_projects As System.Windows.Input.ICommand
    Private _Command_remove_unused_current_project As System.Windows.Input.ICommand
    Private _Command_remove_unused_all_projects As System.Windows.Input.ICommand
    Private _Command_cleanup_project_database As System.Windows.Input.ICommand
    Private _Command_merge_duplicate_translations As System.Windows.Input.ICommand
    Private _Command_show_conflicted_translations As System.Windows.Input.ICommand
    Private _Command_look_in_gdb_current_project As System.Windows.Input.ICommand
    Private _Command_look_in_gdb_all_projects As System.Windows.Input.ICommand
    Private _Command_save_in_gdb_current_project As System.Windows.Input.ICommand
    Private _Command_save_in_gdb_all_projects As System.Windows.Input.ICommand
    Private _Command_microsoft_translator_current_project As System.Windows.Input.ICommand
    Private _Command_microsoft_translator_all_projects As System.Windows.Input.ICommand
    Private _Command_google_translator_current_project As System.Windows.Input.ICommand
    Private _Command_google_translator_all_projects As System.Windows.Input.ICommand
    Private _Command_deepl_translator_current_project As System.Windows.Input.ICommand
    Private _Command_deepl_translator_all_projects As System.Windows.Input.ICommand
    Private _Command_import_existing_localization As System.Windows.Input.ICommand
    Private _Command_import_from_another_project As System.Windows.Input.ICommand
    Private _Command_update_supported_cultures As System.Windows.Input.ICommand
    Private _Command_test As System.Windows.Input.ICommand
    Private _Command_upgrade_asp_1p1_project As System.Windows.Input.ICommand
    Private _Command_help As System.Windows.Input.ICommand
    Private _Command_about As System.Windows.Input.ICommand
    Private _Command_change_language As System.Windows.Input.ICommand
    Private _Command_open_tutorials_directory As System.Windows.Input.ICommand
    Private _Command_open_log_directory As System.Windows.Input.ICommand
    Private _Command_open_log_file As System.Windows.Input.ICommand
    Private _Command_visit_solritec_com As System.Windows.Input.ICommand
    Private _Command_send_feedback As System.Windows.Input.ICommand
    Private _Command_send_feedback_with_log_file As System.Windows.Input.ICommand
    Private _Command_back_to_neutral As System.Windows.Input.ICommand

    ''' <summary>
    ''' Like the commands above, these stay Nothing until assigned. A bound control re-queries
    ''' CanExecute only when the command raises CanExecuteChanged.
    ''' </summary>
    Private _Command_select_project_scan As System.Windows.Input.ICommand
    Private _Command_select_project_no_scan As System.Windows.Input.ICommand
    Private _Command_select_project_fromdb As System.Windows.Input.ICommand
    Private _Command_select_project_dialog As System.Windows.Input.ICommand
    Private _Command_select_project_select_components As System.Windows.Input.ICommand

#End Region

    ''' <summary>
    ''' This field is typed Object, so it can hold a ProjectInfoEx or a ProjectInfoDummy such as
    ''' NoProject or SelectProjects, and readers have to check the type before treating it as a real
    ''' project.
    ''' </summary>
    Private _ProjectListSelectedItem As Object

    Private _ProjectListDroppedDown As Boolean

End Class
