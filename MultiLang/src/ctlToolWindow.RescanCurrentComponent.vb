' Rescans the form or control behind the editor's active document by finding its loaded project,
' looking the item up in that project's forms and controls, and passing the result to the
' single-component rescan, stopping quietly if either lookup finds nothing.
Option Explicit On
Option Infer Off
Option Strict On

Imports MultiLangProject
Imports EnvDTE
Imports Microsoft.VisualStudio.OLE.Interop
Imports EnvDTE80
Imports System
Imports System.Threading.Tasks
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.ComponentModel.DataAnnotations
Imports TreeGridViewVirtual
Imports MultiLangCommon
Imports MultiLangProjectDatabase
Imports Microsoft.VisualStudio.Shell
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Microsoft.VisualStudio.Shell.Interop


Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged

    Private Async Function RescanCurrentComponentAsync() As Task
        Dim oItem As EnvDTE.ProjectItem
        Dim doc As Document
        doc = oDte.ActiveDocument
        oItem = doc.ProjectItem

        ' The match uses reference identity on the DTE project object, so only projects already
        ' held in ActiveProjects can qualify.
        Dim Project As ProjectInfoEx = ActiveProjects.FirstOrDefault(Function(x) x.Project Is oItem.ContainingProject)
        If Project Is Nothing Then Exit Function
        Dim Component As clsFormOrControl = Await Project.FormsAndControls.FindByProjectItem(oItem, True)
        If Component Is Nothing Then Exit Function
        Await RescanSingleComponentAsync(Component)


    End Function

End Class
