Imports System.Runtime.InteropServices


''' <summary>
''' This class implements the tool window exposed by this package and hosts a user control.
''' </summary>
''' <remarks>
''' In Visual Studio tool windows are composed of a frame (implemented by the shell) and a pane,
''' usually implemented by the package implementer.
''' <para>
''' This class derives from the ToolWindowPane class provided from the MPF in order to use its
''' implementation of the IVsUIElementPane interface.
''' </para>
''' </remarks>
<Guid("611e332f-b0e6-4940-a9b8-3dc90ee812ac")>
Public Class MyToolWindow
	Inherits Microsoft.VisualStudio.Shell.ToolWindowPane

	''' <summary>
	''' Standard constructor for the tool window.
	''' </summary>
	Public Sub New()
		MyBase.New(Nothing)
        ' Set the window title reading it from the resources.
        Try
            MyBase.Caption = ProjectResources.ToolWindowTitle
            ' Set the image that will appear on the tab of the window frame
            ' when docked with an other window
            ' The resource ID correspond to the one defined in the resx file
            ' while the Index is the offset in the bitmap strip.
            ' Each image in the strip being 16x16.
            MyBase.BitmapResourceID = 301
            MyBase.BitmapIndex = 1

            ' Calculate VersionString from file version of the assembly
            With System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
                VersionString = String.Format("{0}.{1:00}.{2:0000}", .FileMajorPart, .FileMinorPart, .FilePrivatePart)
            End With

            ' Make sure we have a valid License
            mLicensedOwner = AddInSettings.LicenseOwner
            CalcLicenseCount(mLicensedOwner, AddInSettings.LicenseKey)
            If IsLicensed Then
                ' Make sure that we don't have a Company License (they don't require a server connection or a UDPPort)
                If Not IsCompanyLicense Then
                    ' Only non-company licences log on; when unlicensed, the licence editor is
                    ' shown, and construction continues in every case.
                    Call InitializeAndLogOn(1261)
                End If
            Else
                Using frm As New frmLicenseEditor
                    frm.ShowLicenseEditor()
                End Using
            End If

            ' Open the logfile
            Dim logDirName As String = System.Environment.GetFolderPath(Environment.SpecialFolder.CommonDocuments) & "\MultiLang\Log"
            IO.Directory.CreateDirectory(logDirName)
            LogName = logDirName & "\MultiLang.log"
            LogFile = Nothing
            Try
                ' False overwrites the log of any earlier session; if the file cannot be opened,
                ' LogFile stays Nothing and the numbered fallbacks are tried.
                LogFile = New IO.StreamWriter(LogName, False, System.Text.Encoding.UTF8)
            Catch ex As Exception
            End Try

            Dim i As Integer = 0
            ' Tries MultiLang0.log up to MultiLang19.log, at most 20 more attempts; LogName ends
            ' as the last name tried even when all of them fail.
            While LogFile Is Nothing AndAlso i < 20
                LogName = $"{logDirName}\MultiLang{i}.log"
                i += 1
                Try
                    LogFile = New IO.StreamWriter(LogName, False, System.Text.Encoding.UTF8)
                Catch ex As Exception
                End Try
            End While

            ' Without a log file only a warning is shown; the remaining steps still run.
            If LogFile Is Nothing Then
                ShowMessage(String.Format(ml_string(502, "Failed to open log file in directory {0}"), logDirName), MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Else
                ' AutoFlush writes every line straight through, so the log is complete up to the
                ' point of a crash.
                LogFile.AutoFlush = True
                LogFile.WriteLine("MultiLang.NET Version " & VersionString)
                LogFile.WriteLine(System.Environment.OSVersion.VersionString)
                ' oDte.FullName is the path of the Visual Studio executable, whose file version is
                ' recorded here.
                With System.Diagnostics.FileVersionInfo.GetVersionInfo(oDte.FullName)
                    Dim VsVersionString = ($"{ .FileMajorPart}.{ .FileMinorPart}.{ .FileBuildPart}.{ .FilePrivatePart}")
                    LogFile.WriteLine("Visual Studio Version " & VsVersionString)
                End With
                LogFile.WriteLine(Now.ToString())
                If IsLicensed Then
                    LogFile.WriteLine("Licensed to: " & mLicensedOwner)
                Else
                    LogFile.WriteLine("Unlicensed")
                End If

            End If

            ' The before and after pairs show in the log which step was reached if one of them
            ' throws.
            Log("Before showing language dialog")
            Using language As New SelectLanguage
                language.LoadSettingsAndShow(False)
            End Using
            Log("After showing language dialog")

            Log("Before new ctlToolWindow")
            controlToolWindow = New ctlToolWindow
            Log("After new ctlToolWindow")

            Log("Before ctlToolWindow.InitAddInWindow()")
            controlToolWindow.InitAddInWindow(Me)
            Log("After ctlToolWindow.InitAddInWindow()")

        Catch ex As Exception
            ' Any exception skips the remaining steps, so controlToolWindow can stay Nothing.
            Using frm As New frmError
                frm.ShowError(ex, "Exception in constructor of tool window")
            End Using
        End Try
    End Sub

    ''' <summary>
    ''' This property returns the handle to the user control that should
    ''' be hosted in the Tool Window.  It overrides the same property
    ''' in the base class ("Pane") of the ToolWindow class.
    ''' </summary>
    Public Overrides ReadOnly Property Window() As System.Windows.Forms.IWin32Window
        Get
            ' Nothing if the constructor failed before the control was created.
            Return controlToolWindow
        End Get
    End Property

    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            If controlToolWindow IsNot Nothing Then
                controlToolWindow.TermAddInWindow()
            End If
        Catch ex As Exception
            Using frm As New frmError
                frm.ShowError(ex, "Exception disposing tool window")
            End Using
        End Try
        ' Runs even when TermAddInWindow throws, because that error is caught above.
        MyBase.Dispose(disposing)
    End Sub
End Class
