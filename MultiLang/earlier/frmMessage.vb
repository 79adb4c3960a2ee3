''' <summary>
''' Shows a modal message box in the add-in's own dialog rather than the system MessageBox.
''' ShowMessage fills the label, sets up to three buttons with captions and results, picks an icon
''' from the image list and sets the accept and cancel buttons. It then blocks in ShowDialog and
''' returns the DialogResult of the button used. The title is set at construction and again on each
''' LanguageChanged event. That shared handler is removed only on Dispose, so callers should dispose
''' each instance as clsMessage does.
''' </summary>
Friend Class frmMessage
    ''' <summary>
    ''' Members are implicitly numbered 0 to 7 and serve as indexes into ilIcons.Images, so their
    ''' order must match the order of images in that list; ShowMessage picks only four of them.
    ''' </summary>
    Private Enum enumIcons
        iconError
        iconQuestion
        iconWarning
        iconInfo
        iconStop
        iconQuestion2
        iconExclamation
        iconInfo2
    End Enum

    Public Sub New()

        InitializeComponent()
        ' Sets the title once now, so the form has it even if the language never changes while it
        ' is open.
        ml_UpdateControls()
        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName
        ' The event is Shared, so it keeps a reference to this instance until the Disposed handler
        ' removes it.
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    Public Function ShowMessage(ByVal Text As String, Optional ByVal Buttons As System.Windows.Forms.MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal Icon As System.Windows.Forms.MessageBoxIcon = MessageBoxIcon.None, Optional ByVal DefaultButton As System.Windows.Forms.MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
        Me.lbMessage.Text = Text
        ' Button1 is always the first visible button, and Button2 and Button3 are hidden when
        ' fewer choices are needed; other Buttons values leave the buttons as designed.
        Select Case Buttons
            Case MessageBoxButtons.OK
                Me.Button1.Visible = True
                Me.Button1.Text = ml_string(40, "OK")
                Me.Button1.DialogResult = DialogResult.OK
                Me.Button2.Visible = False
                Me.Button3.Visible = False
                Me.AcceptButton = Me.Button1
                ' With a single OK button, both Enter and Esc close the form with DialogResult.OK.
                Me.CancelButton = Me.Button1

            Case MessageBoxButtons.OKCancel
                Me.Button1.Visible = True
                Me.Button1.Text = ml_string(40, "OK")
                Me.Button1.DialogResult = DialogResult.OK

                Me.Button2.Visible = True
                Me.Button2.Text = ml_string(43, "Cancel")
                Me.Button2.DialogResult = DialogResult.Cancel

                Me.Button3.Visible = False

                Me.AcceptButton = Me.Button1
                Me.CancelButton = Me.Button2

            Case MessageBoxButtons.RetryCancel
                Me.Button1.Visible = True
                Me.Button1.Text = ml_string(344, "Retry")
                Me.Button1.DialogResult = DialogResult.Retry

                Me.Button2.Visible = True
                Me.Button2.Text = ml_string(43, "Cancel")
                Me.Button2.DialogResult = DialogResult.Cancel

                Me.Button3.Visible = False

                Me.AcceptButton = Me.Button1
                Me.CancelButton = Me.Button2

            Case MessageBoxButtons.YesNo
                Me.Button1.Visible = True
                Me.Button1.Text = ml_string(145, "Yes")
                Me.Button1.DialogResult = DialogResult.Yes

                Me.Button2.Visible = True
                Me.Button2.Text = ml_string(146, "No")
                Me.Button2.DialogResult = DialogResult.No

                Me.Button3.Visible = False

                Me.AcceptButton = Me.Button1
                Me.CancelButton = Me.Button2

            Case MessageBoxButtons.YesNoCancel
                Me.Button1.Visible = True
                Me.Button1.Text = ml_string(145, "Yes")
                Me.Button1.DialogResult = DialogResult.Yes

                Me.Button2.Visible = True
                Me.Button2.Text = ml_string(146, "No")
                Me.Button2.DialogResult = DialogResult.No

                Me.Button3.Visible = True
                Me.Button3.Text = ml_string(43, "Cancel")
                Me.Button3.DialogResult = DialogResult.Cancel

                Me.AcceptButton = Me.Button1
                Me.CancelButton = Me.Button3

            Case MessageBoxButtons.AbortRetryIgnore
                Me.Button1.Visible = True
                Me.Button1.Text = ml_string(345, "Abort")
                Me.Button1.DialogResult = DialogResult.Abort

                Me.Button2.Visible = True
                Me.Button2.Text = ml_string(344, "Retry")
                Me.Button2.DialogResult = DialogResult.Retry

                Me.Button3.Visible = True
                Me.Button3.Text = ml_string(346, "Ignore")
                Me.Button3.DialogResult = DialogResult.Ignore

                ' Retry is made the accept button here, but the DefaultButton selection below
                ' replaces AcceptButton; with the default Button1 argument, Enter triggers Abort.
                Me.AcceptButton = Me.Button2
                Me.CancelButton = Me.Button1
        End Select

        ' MessageBoxIcon values that share a number match the same case, e.g. Hand and Stop match
        ' Error, Warning matches Exclamation, Asterisk matches Information.
        Select Case Icon
            Case MessageBoxIcon.Error
                Me.pbIcon.Image = ilIcons.Images(enumIcons.iconError)

            Case MessageBoxIcon.Exclamation
                Me.pbIcon.Image = ilIcons.Images(enumIcons.iconExclamation)

            Case MessageBoxIcon.Information
                Me.pbIcon.Image = ilIcons.Images(enumIcons.iconInfo2)

            Case MessageBoxIcon.Question
                Me.pbIcon.Image = ilIcons.Images(enumIcons.iconQuestion2)

            Case MessageBoxIcon.None
                Me.pbIcon.Image = Nothing

            Case Else
                Me.pbIcon.Image = Nothing
        End Select

        ' Runs after the button setup, so it overrides whatever AcceptButton was chosen there,
        ' while CancelButton keeps its earlier setting.
        Select Case DefaultButton
            Case MessageBoxDefaultButton.Button1
                Me.AcceptButton = Me.Button1
            Case MessageBoxDefaultButton.Button2
                Me.AcceptButton = Me.Button2
            Case MessageBoxDefaultButton.Button3
                Me.AcceptButton = Me.Button3
        End Select

        ' Blocks until a button with a DialogResult is clicked or Esc triggers CancelButton, then
        ' returns that result; controlToolWindow is passed as the owner window.
        Return Me.ShowDialog(controlToolWindow)
    End Function

    Protected Overridable Sub ml_UpdateControls()
        Me.Text = ml_string(94, "Multi-Language for Visual Studio")
    End Sub

    ''' <summary>
    ''' Detaches the handler added in the constructor, so the Shared event no longer calls into this
    ''' disposed form.
    ''' </summary>
    Private Sub frmMessage_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    Private Sub frmMessage_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Visible = True
    End Sub
End Class
