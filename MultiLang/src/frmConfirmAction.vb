''' <summary>
''' Shows a modal dialog asking the user to confirm a filter action on one string, filling labels
''' with the action, the string, its module and its line, and returning the dialog result. Captions
''' come from ml_string and are reloaded whenever the runtime raises LanguageChanged; the
''' constructor attaches that handler and Disposed detaches it.
''' </summary>
Friend Class frmConfirmAction
    Sub New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        '### CODE ADDED AFTER INITIALIZECOMPONENT
        ml_UpdateControls()
        '### END OF CODE ADDED AFTER INITIALIZECOMPONENT

        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName

        ' The event is shared, so without the matching RemoveHandler on Disposed it would keep
        ' referencing this form.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf Me.ml_UpdateControls
    End Sub

    Function ConfirmAction(ByVal Action As enumFilterAction, ByVal CurrentString As String, ByVal ModuleName As String, ByVal LineNumber As Integer) As DialogResult
        'default result is "No", i.e. escape with the "Esc" key
        Me.DialogResult = DialogResult.No

        ' Any other action value leaves lblAction with its current text, which starts as the hide
        ' wording.
        Select Case Action
            Case enumFilterAction.faHide
                Me.lblAction.Text = ml_string(751, "HIDE the string")
            Case enumFilterAction.faShow
                Me.lblAction.Text = ml_string(771, "SHOW the string")
            Case enumFilterAction.faSelect
                Me.lblAction.Text = ml_string(772, "SELECT the string")
            Case enumFilterAction.faDeselect
                Me.lblAction.Text = ml_string(773, "DESELECT the string")
        End Select

        Me.lblString.Text = CurrentString
        Me.lblModule.Text = ModuleName
        Me.lblPosition.Text = CStr(LineNumber)

        ' Blocks until the dialog closes, with controlToolWindow as owner.
        Return MyBase.ShowDialog(controlToolWindow)
    End Function
    Protected Overridable Sub ml_UpdateControls()
        Me.Text = ml_string(785, "Confirm Action")
        Me.cmdCancel.Text = ml_string(43, "Cancel")
        Me.cmdNo.Text = ml_string(146, "No")
        Me.cmdYes.Text = ml_string(145, "Yes")
        Me.cmdYesToAll.Text = ml_string(754, "Yes to all")
        ' A language change while the dialog is open resets this label to the hide wording, even
        ' for another action.
        Me.lblAction.Text = ml_string(751, "HIDE the string")
        Me.lblAtLine.Text = ml_string(753, "at line number")
        Me.lblInModule.Text = ml_string(752, "in module")

    End Sub

    Private Sub frmConfirmAction_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf Me.ml_UpdateControls
    End Sub
End Class
