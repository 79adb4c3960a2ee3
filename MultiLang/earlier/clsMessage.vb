''' <summary>
''' Writes the message text to the log and shows it in a new frmMessage dialog, returning the user's
''' choice; the Using block disposes the form afterwards, which also detaches its language handler.
''' </summary>
Friend Class clsMessage
    'Simple shortcut to the frmMessage.
    Public Shared Function ShowMessage(ByVal Text As String, Optional ByVal Buttons As System.Windows.Forms.MessageBoxButtons = MessageBoxButtons.OK, Optional ByVal Icon As System.Windows.Forms.MessageBoxIcon = MessageBoxIcon.None, Optional ByVal DefaultButton As System.Windows.Forms.MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
        Using dlgMessage As New frmMessage
            Log("Message box")
            Log(Text)
            ShowMessage = dlgMessage.ShowMessage(Text, Buttons, Icon, DefaultButton)
        End Using
    End Function
End Class
