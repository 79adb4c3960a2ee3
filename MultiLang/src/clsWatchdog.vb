''' <summary>
''' Starts timing when constructed and stops the stopwatch on Dispose, so a Using block times its
''' own body.
''' </summary>
Public Class clsWatchdog
    Implements IDisposable

    Private _MaxRunningTime_ms As Integer
    Private _Stopwatch As Stopwatch

    Public Sub New(MaxRunningTime_ms As Integer)
        _MaxRunningTime_ms = MaxRunningTime_ms
        _Stopwatch = Stopwatch.StartNew
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        _Stopwatch.Stop()
    End Sub
End Class
