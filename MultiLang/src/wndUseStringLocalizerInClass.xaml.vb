Imports MultiLangCommon

''' <summary>
''' Asks once per class whether its strings use IStringLocalizer or named resources.
''' </summary>
Partial Public Class wndUseStringLocalizerInClass

    ''' <summary>
    ''' Shows the dialog for the class and returns the mode the user picked.
    ''' </summary>
    Friend Function QuerySupportMode(ClassName As String) As enumSourceCodeSupport
        Dim vm As New vmUseStringLocalizerInClass
        vm.ClassName = ClassName
        vm.win = Me
        Me.DataContext = vm

        Me.ShowDialog()

        Return vm.Mode
    End Function

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

End Class
