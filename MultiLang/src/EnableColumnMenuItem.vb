''' <summary>
''' Menu strip item labeled with a culture's display name, checked once at construction from its
''' column visibility, and exposing that culture read-only.
''' </summary>
Friend Class EnableColumnMenuItem
    Inherits ToolStripMenuItem

    Private mmci As MyCultureInfo

    Public Sub New(ByVal mci As MyCultureInfo)
        MyBase.New(mci.CultureInfo.DisplayName)
        Checked = mci.ColumnVisible
        Me.mmci = mci
    End Sub

    Public ReadOnly Property mci() As MyCultureInfo
        Get
            Return (mmci)
        End Get
    End Property

End Class
