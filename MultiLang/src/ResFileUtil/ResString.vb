Namespace Global.ResFileUtil

    ''' <summary>
    ''' One string of a string table in a compiled resource (.res) file.
    ''' </summary>
    Public Class ResString
        Public Property ResId As UInt32
        Public Property LocaleId As UInt32
        Public Property Text As String

        Public Sub New(ResId As UInt32, LocaleId As UInt32, Text As String)
            Me.ResId = ResId
            Me.LocaleId = LocaleId
            Me.Text = Text
        End Sub
    End Class

End Namespace
