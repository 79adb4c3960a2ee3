' Help-menu command handlers for the tool window, each opening one resource: a help topic, the
' about box, the language dialog, a folder, the log file, a web page or a mail draft. Every
' handler follows the same error pattern: a failure is stored in a local inside Try and reported
' through ShowErrorAndCleanUpAsync only after the Try block ends. This split is needed because
' Visual Basic does not allow Await inside a Catch block.
Imports System.Threading.Tasks
Imports EnvDTE80
Imports EnvDTE

Imports VSLangProj
Imports VSLangProj80
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop

Imports MultiLangServices
Imports MultiLangDteUtil

Imports System.Windows.Forms
Imports Microsoft.VisualStudio.Threading

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged

#Region " Command methods "

    'help : launch help
    Private Async Function Execute_Command_help() As Task
        ' Stays Nothing unless ShowHelp throws, so the check below reports only a real failure.
        Dim caughtException As System.Exception = Nothing
        Try
            System.Windows.Forms.Help.ShowHelp(Me, AddInSettings.HelpFileName _
                        , "Introducing_the_Multi-Language_Add-In_for_VisualStudio.NET.htm")
        Catch ex As System.Exception
            caughtException = ex
        End Try
        ' The same reporting call closes every handler, so a change to its arguments should be
        ' made in all eight places.
        If caughtException IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtException, "Unhandled error", True)
        End If
    End Function

    'about : launch about box
    Private Async Function Execute_Command_about() As Task
        Dim caughtException As System.Exception = Nothing
        Try
            ' Forms must be created and shown on the UI thread, so the method moves there first
            ' and continues there for the rest of its body.
            Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
            ' Using disposes the about form once ShowAboutBox returns, and also when it throws.
            Using oFrm As New frmAbout()
                oFrm.ShowAboutBox()
            End Using
        Catch ex As System.Exception
            caughtException = ex
        End Try
        If caughtException IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtException, "Unhandled error", True)
        End If
    End Function


    ''' <summary>
    ''' Shows the language selection dialog on the calling thread, with no switch to the main
    ''' thread, unlike the about handler.
    ''' </summary>
    Private Async Function Execute_Command_change_language() As Task
        Dim caughtException As System.Exception = Nothing
        Try
            Dim dialog = New SelectLanguage
            dialog.LoadSettingsAndShow(True)
        Catch ex As System.Exception
            caughtException = ex
        End Try
        If caughtException IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtException, "Unhandled error", True)
        End If

    End Function

    Private Async Function Execute_Command_open_tutorials_directory() As Task
        Dim caughtException As System.Exception = Nothing
        Try
            ' The folder sits under MultiLangRoot, so it depends on that value being set when the
            ' command runs.
            Dim directory = System.IO.Path.Combine(GlobalService.MultiLangRoot, "Tutorials")
            ' UseShellExecute lets the shell open the folder in its default file browser; without
            ' it, Process.Start would try to run the directory as a program and fail.
            Dim psiTutorialsDir As New System.Diagnostics.ProcessStartInfo() With _
                {.FileName = directory, .UseShellExecute = True}
            Dim procTutorialsDir As New System.Diagnostics.Process() With {.StartInfo = psiTutorialsDir}
            procTutorialsDir.Start()
        Catch ex As System.Exception
            caughtException = ex
        End Try
        If caughtException IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtException, "Unhandled error", True)
        End If
    End Function

    Private Async Function Execute_Command_open_log_directory() As Task
        Dim caughtException As System.Exception = Nothing
        Try
            ' For example, this might resolve to C:\Users\Public\Documents\MultiLang\Log, a
            ' location shared by all users.
            Dim directory As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonDocuments) & "\MultiLang\Log"
            ' CreateDirectory does nothing if the folder already exists, so the shell call below
            ' cannot fail just because logging has not written anything yet.
            System.IO.Directory.CreateDirectory(directory)
            Dim psiLogDir As New System.Diagnostics.ProcessStartInfo() With _
                {.FileName = directory, .UseShellExecute = True}
            Dim procLogDir As New System.Diagnostics.Process() With {.StartInfo = psiLogDir}
            procLogDir.Start()
        Catch ex As System.Exception
            caughtException = ex
        End Try
        If caughtException IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtException, "Unhandled error", True)
        End If
    End Function

    Private Async Function Execute_Command_open_log_file() As Task
        Dim caughtException As System.Exception = Nothing
        Try
            Await WaitABit()
            ' The shell opens the log with whatever application is associated with its file
            ' extension.
            Dim psiLogFile As New System.Diagnostics.ProcessStartInfo() With _
                {.FileName = LoggingService.GetService().LogName, .UseShellExecute = True}
            Dim procLogFile As New System.Diagnostics.Process() With {.StartInfo = psiLogFile}
            procLogFile.Start()
        Catch ex As System.Exception
            caughtException = ex
        End Try
        If caughtException IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtException, "Unhandled error", True)
        End If
    End Function

    Private Async Function Execute_Command_visit_solritec_com() As Task
        Dim caughtException As System.Exception = Nothing
        Try
            Await WaitABit()
            ' The shell passes the web address to the default browser.
            Dim psiVendor As New System.Diagnostics.ProcessStartInfo() With _
                {.FileName = "http://www.vendor.example", .UseShellExecute = True}
            Dim procVendor As New System.Diagnostics.Process() With {.StartInfo = psiVendor}
            procVendor.Start()
        Catch ex As System.Exception
            caughtException = ex
        End Try
        If caughtException IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtException, "Unhandled error", True)
        End If
    End Function

    Private Async Function Execute_Command_send_feedback() As Task
        Dim caughtException As System.Exception = Nothing
        Try
            ' A mailto URI makes the shell open the default mail client with a new message and the
            ' subject already filled in.
            Dim psiFeedback As New System.Diagnostics.ProcessStartInfo() With _
                {.FileName = "MailTo:support@vendor.example?Subject=Feedback about Multi-Language for Visual Studio", .UseShellExecute = True}
            Dim procFeedback As New System.Diagnostics.Process() With {.StartInfo = psiFeedback}
            procFeedback.Start()
        Catch ex As System.Exception
            caughtException = ex
        End Try
        If caughtException IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtException, "Unhandled error", True)
        End If
    End Function

#End Region

End Class
