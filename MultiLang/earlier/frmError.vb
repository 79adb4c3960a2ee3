' Shows a modal dialog with an exception's type, message, stack trace and extra context, writes
' the same details to the log, and lets the user save or mail a plain-text report. ShowError must
' run first, because it stores the exception and info in fields that ReportString later reads when
' the save or email buttons build the report. The constructor subscribes to the runtime
' language-changed event so the captions are retranslated, and the Disposed handler removes that
' subscription.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Text
Friend Class frmError
    ''' <summary>
    ''' Set by ShowError and read by ReportString, so the report buttons depend on ShowError having
    ''' run before the dialog is shown.
    ''' </summary>
    Private mExc As Exception ' the exeption

    ''' <summary>
    ''' The caller's extra context, extended by ShowError with the file name for file-loading
    ''' exceptions; it is both displayed and written into the report.
    ''' </summary>
    Private mInfo As String
    Public Sub New()

        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Captions are set once here, and again on each language change through the handler added
        ' below.
        ml_UpdateControls()

        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName
        ' Removed in frmError_Disposed, so the runtime event does not keep calling into a disposed
        ' form.
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls

    End Sub

    ''' <summary>
    ''' Fills the labels, writes the details to the log, then blocks in ShowDialog until the user
    ''' closes the form with Continue.
    ''' </summary>
    Public Sub ShowError(ByVal Exc As Exception, ByVal AdditionalInfo As String)

        mExc = Exc
        mInfo = AdditionalInfo
        If TypeOf Exc Is FileNotFoundException Then
            ' A line break is added only when there is earlier text, so empty info becomes just
            ' "File: name" with no leading blank line.
            If mInfo.Length > 0 Then
                mInfo = mInfo + vbCrLf
            End If
            ' Option Strict Off allows this implicit narrowing from Exception to the derived type.
            Dim FnfExc As FileNotFoundException = Exc
            mInfo = mInfo + String.Format(ml_string(869, "File: {0}"), FnfExc.FileName)
        ElseIf TypeOf Exc Is BadImageFormatException Then
            If mInfo.Length > 0 Then
                mInfo = mInfo + vbCrLf
            End If
            Dim BifExc As BadImageFormatException = Exc
            mInfo = mInfo + String.Format(ml_string(869, "File: {0}"), BifExc.FileName)
        End If

        lblVersion.Text = GlobalService.VersionString
        lblInfo.Text = mInfo
        lblDescription.Text = Exc.Message
        txtStackTrace.Text = Exc.StackTrace
        lblException.Text = Exc.GetType.ToString

        ' Logging happens before the dialog opens, so the details are recorded even if the user
        ' never saves or mails a report.
        Log("Exception occured: {0}", Exc.GetType.ToString)
        Log("Description: {0}", Exc.Message)
        Log("Additional info: {0}", mInfo)
        Log("Stack trace:")
        Log(Exc.StackTrace)

        ShowDialog(controlToolWindow)

    End Sub

    ''' <summary>
    ''' Builds the report text: header lines for date, add-in version, OS and host version, then
    ''' description, additional info and stack trace, and for the two file-loading exception types
    ''' the file name, source and fusion log.
    ''' </summary>
    Private Function ReportString() As String

        Dim sb As New StringBuilder
        Dim vfi As FileVersionInfo = FileVersionInfo.GetVersionInfo(oDte.FullName)
        Dim VsVers As String = String.Format("{0}.{1}.{2}.{3}", vfi.FileMajorPart, vfi.FileMinorPart, vfi.FileBuildPart, vfi.FilePrivatePart)
        sb.Append("Date:  " & Now & vbCrLf)
        sb.Append("Vers:  " & GlobalService.VersionString & vbCrLf)
        sb.Append("Win:   " & Environment.OSVersion.VersionString & vbCrLf)
        sb.Append("VS:    " & VsVers & vbCrLf)
        sb.Append("Excep: " & mExc.GetType.ToString & vbCrLf)
        sb.Append(vbCrLf)
        sb.Append("Description:" & vbCrLf)
        sb.Append(vbCrLf)
        sb.Append(mExc.Message & vbCrLf)
        sb.Append(vbCrLf)
        sb.Append("Additional Info:" & vbCrLf)
        sb.Append(vbCrLf)
        sb.Append(mInfo & vbCrLf)
        sb.Append(vbCrLf)
        sb.Append("Stack Trace:" & vbCrLf)
        sb.Append(vbCrLf)
        sb.Append(mExc.StackTrace() & vbCrLf)
        If TypeOf mExc Is FileNotFoundException Then
            sb.Append("FileNotFoundException:" & vbCrLf)
            Dim FnfExc As FileNotFoundException = mExc
            sb.Append("FileName: " + FnfExc.FileName + vbCrLf)
            sb.Append("Source:   " + FnfExc.Source + vbCrLf)
            sb.Append("FusionLog: " & vbCrLf)
            sb.Append(FnfExc.FusionLog + vbCrLf)
        ElseIf TypeOf mExc Is BadImageFormatException Then
            sb.Append("BadImageFormatException:" & vbCrLf)
            Dim BifExc As BadImageFormatException = mExc
            sb.Append("FileName: " + BifExc.FileName + vbCrLf)
            sb.Append("Source:   " + BifExc.Source + vbCrLf)
            sb.Append("FusionLog: " & vbCrLf)
            sb.Append(BifExc.FusionLog & vbCrLf)
        End If

        Return sb.ToString()

    End Function

    Private Sub btContinue_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles btContinue.Click
        Close()
    End Sub
    Private Sub btReport_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles btReport.Click

        Dim myStream As System.IO.FileStream
        Dim saveFileDialog1 As New System.Windows.Forms.SaveFileDialog()
        saveFileDialog1.Filter = ml_string(317, "txt files (*.txt)|*.txt|All files (*.*)|*.*")
        saveFileDialog1.FilterIndex = 1
        saveFileDialog1.RestoreDirectory = True
        saveFileDialog1.FileName = "MlError.txt"
        ' The outer Try catches failures in the dialog, in opening the file or in writing, and
        ' reports them in a message box.
        Try
            If saveFileDialog1.ShowDialog(controlToolWindow) = System.Windows.Forms.DialogResult.OK Then
                myStream = saveFileDialog1.OpenFile()
                Try
                    Dim sw As New System.IO.StreamWriter(myStream)
                    sw.Write(ReportString())
                    sw.Close()
                Finally
                    ' Runs even if writing fails, so the file handle is released.
                    myStream.Close()
                End Try
            End If
        Catch exc As Exception
            clsMessage.ShowMessage( _
                ml_string(318, "Error saving report.") _
                    & vbCrLf & exc.Message, _
                MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    Private Sub btEmail_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles btEmail.Click

        Try
            Dim sText As String = ReportString()
            Dim sSubject As String = ml_string(868, "Error in Multi-Language for Visual Studio")
            Dim m As New MAPI
            ' Attaches the log file, which already holds the details that ShowError logged.
            m.AddAttachment(LoggingService.GetService().LogName)
            m.AddRecipientTo("errors@vendor.example")
            m.SendMailPopup(sSubject, sText)
        Catch exc As Exception
            clsMessage.ShowMessage( _
                ml_string(321, "Error sending email.") _
                    & vbCrLf & exc.Message & vbCrLf & vbCrLf _
                    & ml_string(322, "Please save the information to a report file and ") & vbCrLf _
                    & ml_string(323, "send it via email to errors@vendor.example"), _
                    MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1 _
                    )
        End Try

    End Sub

    Private Sub btHelp_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles btHelp.Click

        Try
            Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))
        Catch exc As Exception
            ' A failure to show help is reported in a new instance of this same dialog, disposed
            ' once its modal display returns.
            Dim fNewErr As New frmError
            fNewErr.ShowError(exc, "Unhandled error")
            fNewErr.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Overridable so derived forms can add their own captions; each text comes from ml_string with
    ''' a numeric id and default text.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        Text = ml_string(94, "Multi-Language for Visual Studio")

        btContinue.Text = ml_string(101, "Continue")
        btEmail.Text = ml_string(103, "Email Report")
        btHelp.Text = ml_string(44, "Help")
        btReport.Text = ml_string(102, "Save Report")
        lblDescriptionCaption.Text = ml_string(100, "Description")
        lblEceptionCaption.Text = ml_string(104, "Exception")
        lblInfoCaption.Text = ml_string(750, "Additional Information")
        lblProgramError.Text = ml_string(95, "Program Error")
        lblStackCaption.Text = ml_string(749, "Stack Trace")
        lblVersionCaption.Text = ml_string(96, "Version")

    End Sub

    Private Sub frmError_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
End Class
