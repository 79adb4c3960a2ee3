' Handles two project-selection commands that run when a project is picked from the dropdown list.
' Each handler closes the list and records the chosen project. It then raises the change
' notification and initializes the project in SelectComponents mode. The second handler also
' rescans the selected components. Errors are captured inside the Try and reported only after it
' ends.
Imports Microsoft.VisualStudio
Imports CommunityToolkit.Mvvm.ComponentModel

Imports System.ComponentModel
Imports System.Data.SqlServerCe
Imports System.Data.SQLite
Imports System.Drawing
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Windows.Forms
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualBasic
Imports Microsoft.VisualStudio.Shell
Imports System.Threading.Tasks
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.Editor
Imports Microsoft.CodeAnalysis.Workspaces
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.Editor
Imports Microsoft.VisualStudio.Text
Imports Microsoft.VisualStudio.Text.Classification
Imports Microsoft.VisualStudio.Text.Editor
Imports Microsoft.VisualStudio.Text.Tagging
Imports MultiLangUI
Imports MultiLangProject

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged

#Region " Initialization "
#End Region

#Region " Execute Commands "

#Region " Project "

    ''' <summary>
    ''' A sender that is not a ProjectInfoEx makes the handler return quietly, with no error shown.
    ''' </summary>
    Private Async Function Execute_Command_select_project_dialog(sender As Object) As Task

        Dim exUnhandled As Exception = Nothing

        Try
            Dim oProject = TryCast(sender, ProjectInfoEx)
            If oProject Is Nothing Then Return

            ProjectListDroppedDown = False
            ' Writes the backing field and raises the notification by hand, so bindings refresh
            ' without going through the property's setter.
            _ProjectListSelectedItem = oProject
            OnPropertyChanged(NameOf(ProjectListSelectedItem))

            Await ProjectSelectedFromSubAsync(oProject, EnumProjectInitMode.SelectComponents)

        Catch ex As Exception
            ' The exception is held and reported after the Try, because Visual Basic does not
            ' allow Await inside a Catch block.
            exUnhandled = ex
        End Try

        If exUnhandled IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exUnhandled, "Unhandled error", True)
        End If

    End Function

    Private Async Function Execute_Command_select_project_select_components(sender As Object) As Task

        Dim exUnhandled As Exception = Nothing

        Try
            Dim oProject = TryCast(sender, ProjectInfoEx)
            If oProject Is Nothing Then Return

            ProjectListDroppedDown = False
            _ProjectListSelectedItem = oProject
            OnPropertyChanged(NameOf(ProjectListSelectedItem))

            Await ProjectSelectedFromSubAsync(oProject, EnumProjectInitMode.SelectComponents)
            ' Runs only after initialization has finished; if that step throws, the rescan is
            ' skipped and the error is reported instead.
            Await RescanSelectedComponentsAsync(oProject)

        Catch ex As Exception
            exUnhandled = ex
        End Try

        If exUnhandled IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exUnhandled, "Unhandled error", True)
        End If

    End Function
#End Region

#End Region
End Class
