Option Strict On
Option Explicit On
Option Infer Off

''' <summary>
''' Used for the <see cref="frmMultipleUsage"/>.
''' </summary>
Friend Structure typeMultipleUsageInfo

    ''' <summary>
    ''' As a Structure this is copied on assignment, so a changed copy does not reach the caller.
    ''' </summary>
    Public UsageCount As Integer
    Public DisabledCount As Integer
    Public Action As enumMultipleUsage
    Public ApplyToAll As Boolean
    Public StoredAction As enumMultipleUsage

End Structure
