Namespace Global.ResFileUtil

    ''' <summary>
    ''' The strings of a <see cref="ResFile"/>, one entry per string ID and locale.
    ''' </summary>
    Public Class ResStringList
        Inherits List(Of ResString)

        ''' <summary>
        ''' The distinct string IDs, in ascending order.
        ''' </summary>
        Public ReadOnly Property ResIds As IEnumerable(Of UInt32)
            Get
                Return Me.Select(Function(x) x.ResId).Distinct().OrderBy(Function(x) x).ToList()
            End Get
        End Property

        ''' <summary>
        ''' The string with this ID in this locale, or Nothing when the file has none.
        ''' </summary>
        Public Function GetByLocaleAndResId(LocaleId As UInt32, ResId As UInt32) As ResString
            Return Me.FirstOrDefault(Function(x) x.LocaleId = LocaleId AndAlso x.ResId = ResId)
        End Function
    End Class

End Namespace
