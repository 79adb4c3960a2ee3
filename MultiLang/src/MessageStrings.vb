''' <summary>
''' Titles and texts of the message boxes that clsMessages shows.
''' </summary>
Friend NotInheritable Class MessageStrings
    Friend Shared ReadOnly Property titDefault As String = "Multi-Language"
    Friend Shared ReadOnly Property titQuestion As String = "Multi-Language - Question"
End Class

Friend NotInheritable Class MessageBoxStrings
    Friend Shared ReadOnly Property titDefault As String = "Multi-Language"
    Friend Shared ReadOnly Property OperationCanceled As String = "The operation was cancelled."
End Class
