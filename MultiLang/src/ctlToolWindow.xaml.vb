#Region "Imports"
Imports System.ComponentModel
Imports System.Runtime.Serialization.Formatters

Imports EnvDTE
Imports EnvDTE80

Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.Editor
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic

Imports MultiLangBase
Imports MultiLangCommon
Imports System.Collections.ObjectModel
Imports TreeGridViewVirtual
Imports System.Windows.Input

Imports Microsoft.VisualStudio.Shell.ThreadedWaitDialogHelper
#End Region

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged
#Region "Properties backing fields, constructor, events and  methods"
#Region "backing fields"

    ''' <summary>
    ''' These fields keep the CommandBarEvents objects referenced, because EnvDTE event sources stop
    ''' raising Click once nothing holds them. Each must stay assigned for as long as its menu
    ''' command should respond.
    ''' </summary>
    Private WithEvents GotoLineEv As CommandBarEvents
    ''' <summary>
    ''' Like GotoLineEv above, each of these WithEvents fields has its event handlers attached only
    ''' while it holds an object. Assigning Nothing detaches them, and assigning a new object moves
    ''' the handlers to that object.
    ''' </summary>
    Private WithEvents HtmlLineEv As CommandBarEvents
    Private WithEvents HtmlCodeLineEv As CommandBarEvents
    Private WithEvents HtmlVBCodeLineEv As CommandBarEvents
    Private WithEvents XamlEditorLineEv As CommandBarEvents
    Private WithEvents RazorEditorLineEv As CommandBarEvents

#End Region

#Region "Properties"

#Region "ctlToolWindow Properties"

    ''' <summary>
    ''' These auto-properties raise no PropertyChanged on their own, so a binding sees a changed
    ''' value only when PropertyChanged is raised for that property name.
    ''' </summary>
    Public Property ProjectList As ObservableCollection(Of Object)
    ''' <summary>
    ''' Every Enabled_ flag starts as False, the Boolean default. A control bound to one stays in
    ''' that state until a value is set and PropertyChanged is raised for its name.
    ''' </summary>
    Public Property Enabled_UI As Boolean
    Public Property Enabled_project_commands As Boolean
    Public Property Enabled_unmanaged_project_commands As Boolean
    Public Property Enabled_managed_project_commands As Boolean
    Public Property Enabled_unmanaged_support_commands As Boolean
    Public Property Enabled_full_rescan_all_projects As Boolean
    Public Property Enabled_rescan_current_project As Boolean
    Public Property Enabled_rescan_current_component As Boolean
    Public Property Enabled_runtime_language_switching As Boolean
    Public Property Enabled_import_resources As Boolean
    Public Property Enabled_show_escape_sequences As Boolean
    Public Property Enabled_goto_line As Boolean
    Public Property Enabled_search_next_prev As Boolean

#Region "rescan label captions"
    ''' <summary>
    ''' The captions start as Nothing, so a text binding shows nothing for them until one is
    ''' assigned and announced.
    ''' </summary>
    Public Property Caption_rescan_controls As String
    Public Property Caption_rescan_current_component As String
    Public Property Caption_store_resources_current_project As String
    Public Property Caption_runtime_language_switching As String
    Public Property Caption_add_language_selection As String
    Public Property Caption_import_resources As String
    Public Property Caption_controls_tab As String
#End Region

    ''' <summary>
    ''' CurrentProjectName is a plain string with no link to any project object, so it changes only
    ''' when it is assigned.
    ''' </summary>
    Public Property CurrentProjectName As String
    Public Property HiddenModeForUI As HiddenModeUI

    ''' <summary>
    ''' ProgressBarValue is not checked against zero or ProgressBarMax here. The caller must keep it
    ''' in range, and both values need a PropertyChanged call before a bound bar moves.
    ''' </summary>
    Public Property ProgressBarMax As Integer
    Public Property ProgressBarValue As Integer
    ''' <summary>
    ''' ToolTipBarText is stored exactly as given, whether it is Nothing or an empty string.
    ''' </summary>
    Public Property ToolTipBarText As String
    ''' <summary>
    ''' Adding or removing items notifies bound views through the collection itself. Replacing the
    ''' whole collection does so only if PropertyChanged is raised for this property.
    ''' </summary>
    Public Property LanguageColumnsMenuItems As ObservableCollection(Of IDynamicMenuItem)
#End Region

    ''' <summary>
    ''' Each Command_ property exposes a read-only ICommand held in its backing field. With no
    ''' setter, a binding sees a replaced command only when PropertyChanged is raised for that
    ''' property name, and it sees Nothing until the field is filled.
    ''' </summary>
    Public ReadOnly Property Command_full_rescan_all_projects As ICommand
        Get
            Return _Command_full_rescan_all_projects
        End Get
    End Property

    Public ReadOnly Property Command_full_rescan_current_project As ICommand
        Get
            Return _Command_full_rescan_current_project
        End Get
    End Property

    Public ReadOnly Property Command_rescan_controls_current_project As ICommand
        Get
            Return _Command_rescan_controls_current_project
        End Get
    End Property

    Public ReadOnly Property Command_rescan_source_current_project As ICommand
        Get
            Return _Command_rescan_source_current_project
        End Get
    End Property

    Public ReadOnly Property Command_rescan_resources_current_project As ICommand
        Get
            Return _Command_rescan_resources_current_project
        End Get
    End Property

    Public ReadOnly Property Command_rescan_current_component As ICommand
        Get
            Return _Command_rescan_current_component
        End Get
    End Property

    ''' <summary>
    ''' The getter does no work of its own. Whether the command can run is decided by the ICommand
    ''' object's CanExecute, not here.
    ''' </summary>
    Public ReadOnly Property Command_rescan_selected_components As ICommand
        Get
            Return _Command_rescan_selected_components
        End Get
    End Property

    Public ReadOnly Property Command_add_language As ICommand
        Get
            Return _Command_add_language
        End Get
    End Property

    Public ReadOnly Property Command_store_resources_all_projects As ICommand
        Get
            Return _Command_store_resources_all_projects
        End Get
    End Property

    ''' <summary>
    ''' This follows the same pattern as the other Command_ getters. It returns the field as stored,
    ''' without creating or caching anything, so each read gives the same object until the field is
    ''' reassigned.
    ''' </summary>
    Public ReadOnly Property Command_unmanaged_resources_all_projects As ICommand
        Get
            Return _Command_unmanaged_resources_all_projects
        End Get
    End Property


#End Region 'Properties
#End Region

End Class
