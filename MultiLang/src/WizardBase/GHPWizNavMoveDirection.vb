Namespace Global.WizardBase

    ''' <summary>
    ''' Direction of a page move in a <see cref="WizardControl"/>: Forward for Next (and for the
    ''' first page shown), Back for the Back button.
    ''' </summary>
    Public Enum GHPWizNavMoveDirection
        Forward
        Back
    End Enum

End Namespace
