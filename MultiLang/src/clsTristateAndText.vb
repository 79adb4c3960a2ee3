''' <summary>
''' Pairs a three-state value with a fixed display text. After construction only the value can
''' change, and only through Toggle.
''' </summary>
Friend Class clsTristateAndText
    Private mTriVal As enumTristate
    Private mText As String

    Public Sub New(TriVal As enumTristate, Text As String)
        mTriVal = TriVal
        mText = Text
    End Sub

    Public ReadOnly Property TristateValue As enumTristate
        Get
            Return mTriVal
        End Get
    End Property

    Public ReadOnly Property Text As String
        Get
            Return mText
        End Get
    End Property

    Public Sub Toggle()
        ' Swaps IsTrue and IsFalse. Any other enumTristate value has no Case here, so it stays
        ' unchanged.
        Select Case mTriVal
            Case enumTristate.IsFalse
                mTriVal = enumTristate.IsTrue
            Case enumTristate.IsTrue
                mTriVal = enumTristate.IsFalse
        End Select
    End Sub
End Class
