' Pairs a Boolean that can be flipped in place by Toggle with a text label fixed at construction.
Option Explicit On
Option Strict On

Friend Class clsBooleanAndText

    Private mBoolVal As Boolean
    Private mText As String

    Public Sub New(BoolVal As Boolean, Text As String)
        mBoolVal = BoolVal
        mText = Text
    End Sub

    Public ReadOnly Property BooleanValue() As Boolean
        Get
            Return mBoolVal
        End Get
    End Property

    Public ReadOnly Property Text() As String
        Get
            Return mText
        End Get
    End Property

    Public Sub Toggle()
        mBoolVal = Not mBoolVal
    End Sub

End Class
