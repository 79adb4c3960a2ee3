Imports MultiLangDte
Imports MultiLangUI.UI
Imports MultiLangUtil
Imports EnvDTE
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangUI
Imports MultiLangServices

Partial Friend Class frmAddLanguageSelect2
    Inherits System.Windows.Forms.Form

    '' This subroutine will add the default language select form file to the current project, if
    '' one has been set, and the file does not already exist.
    Private Async Function AddFromTemplateAsync(ByVal Pits As EnvDTE.ProjectItems, ByVal TemplName As String) As Task(Of ProjectItem)
        Dim sFN As String = System.IO.Path.GetFileName(TemplName)
        ' FullPath keeps only the template's file name and puts it in the project's folder. For
        ' example, template C:\T\frmLang.vb and project D:\P\App.vbproj give D:\P\frmLang.vb.
        Dim FullPath As String = System.IO.Path.GetDirectoryName(mMLProject.Project.FullName) & "\" & sFN
        ' The lookup is by file name only. An item already in the project is returned without any
        ' prompt or template copy.
        Dim Pit As ProjectItem = Await mMLProject.GetPitAsync(sFN)

        If (Pit Is Nothing) Then
            If System.IO.File.Exists(FullPath) Then
                Dim Result As DialogResult = Await MultiLangServices.ErrorMessageService.ShowMessageAsync(sFN & MLString.ml_string(233, " already exists in your project directory.") & vbCrLf _
                                        & MLString.ml_string(234, "Do you want to use this file?"), _
                                        MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)
                Select Case Result
                    Case System.Windows.Forms.DialogResult.Yes
                        Pit = Pits.AddFromFile(FullPath)
                    Case System.Windows.Forms.DialogResult.No
                        ' The file will now be replaced with a template version.
                        System.IO.File.Delete(FullPath)
                        ' The old file is deleted first so the template copy can take its name.
                        Pit = Pits.AddFromTemplate(TemplName, sFN)
                    ' Cancel or closing the message leaves Pit as Nothing, so callers must handle
                    ' a Nothing result.
                    Case Else
                        ' Do nothing
                End Select
            Else
                Pit = Pits.AddFromTemplate(TemplName, sFN)
            End If
        End If

        Return Pit
    End Function


    Private Async Function TemplateFileMissing(ByVal FullPath As String) As Task(Of Boolean)
        Await Task.CompletedTask

        Dim Result As Boolean = False
        '' Before setting up this form we need to see if the file exists.... then...
        If (Not System.IO.File.Exists(FullPath)) Then
            Dim Res As DialogResult = Await MultiLangServices.ErrorMessageService.ShowMessageAsync(MLString.ml_string(306, "Language Select Dialog Template") & vbCrLf & FullPath & vbCrLf & MLString.ml_string(231, "does not exist.") & vbCrLf _
                            & MLString.ml_string(3864, "The path to this file can be configured in the set-up dialog."), _
                            MessageBoxButtons.OK, MessageBoxIcon.Asterisk, MessageBoxDefaultButton.Button1)
            ' True means the template is missing and the user has been told.
            Result = True
        End If
        Return Result
    End Function
End Class
