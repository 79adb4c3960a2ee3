''' <summary>
''' Buttons of a message shown with ShowUserMsgAsync.
''' </summary>
Public Enum enumMessageType
    OK = MessageBoxButtons.OK
End Enum
