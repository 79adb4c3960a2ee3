' Shows a dialog where the user chooses how texts are marked as hidden in source code. ShowInfo
' loads that choice from GeneralSettings and opens the dialog modally. On OK, it saves the choice
' and the "don't show again" flag. The captions come from ml_UpdateControls, which runs in the
' constructor and again whenever the runtime language changes, until the form is disposed.
Imports MultiLangServices
Imports MLRuntime

Public Class frmHidingTextsInfo
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ml_UpdateControls()
        Me.HelpProvider1.HelpNamespace = AddInSettings.HelpFileName
        ' The shared static event holds a reference to this form, so the Disposed handler must
        ' remove this subscription.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub


    Public Function ShowInfo() As DialogResult
        'Set the radio buttons to what is stored in the settings
        Select Case GeneralSettings.HideInSourceCode
            Case enumHideInSourceCode.HideLineWithComment
                optHideLineWithComment.Checked = True

            Case enumHideInSourceCode.HideWithDoubleBrackets
                optHideWithDoubleBrackets.Checked = True

        End Select

        Dim result As DialogResult = Me.ShowDialog(controlToolWindow)
        ' Settings are written only on OK; any other result leaves them untouched and is just
        ' returned.
        If result = DialogResult.OK Then
            If optHideLineWithComment.Checked Then
                GeneralSettings.HideInSourceCode = enumHideInSourceCode.HideLineWithComment
            ElseIf optHideWithDoubleBrackets.Checked Then
                GeneralSettings.HideInSourceCode = enumHideInSourceCode.HideWithDoubleBrackets
            End If
            ' The checkbox is inverted: ticking "Don't show again" stores False.
            GeneralSettings.ShowMLHideInfo = Not Me.cbDontShowAgain.Checked
            GeneralSettings.SaveSettingsToStorage()
        End If

        Return result
    End Function

    Private Sub btHelp_Click(sender As System.Object, e As System.EventArgs) Handles btHelp.Click
        Try
            ' A failure to open the help topic is reported in an error dialog instead of
            ' propagating.
            System.Windows.Forms.Help.ShowHelp(Me, AddInSettings.HelpFileName, "Hiding_Lines_in_the_Source_Code.htm")
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub


    Protected Overridable Sub ml_UpdateControls()

        Me.Text = ml_string(3830, "Info about hiding texts")
        btHelp.Text = ml_string(3838, "Read more in the Help File")
        btOK.Text = ml_string(40, "OK")
        Me.cbDontShowAgain.Text = ml_string(3829, "Don't show again")
        Me.Label2.Text = ml_string(3833, "New in version 6.01.")
        Me.lblTitle.Text = ml_string(3832, "Different ways to hide texts")
        Me.optHideLineWithComment.Text = ml_string(3834, "Add the comment MLHIDE to the end of the line, for example:")
        Me.optHideWithDoubleBrackets.Text = ml_string(3837, "Enclose the text in double brackets, for example:")

    End Sub

    Private Sub frmHidingTextsInfo_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
End Class
