' Looks up a fixed pair of Double values for a view by its exact name, with one Select Case branch
' per known view.
Imports System.Windows

''' <summary>
''' Get the window sizes for a list of views
''' </summary>
Public Class clsPageSize

    ''' <summary>
    ''' Holds no state; for example "wndNewName" yields Item1 = 530 and Item2 = 200.
    ''' </summary>
    Function GetSize(name As String) As Tuple(Of Double, Double)
        Select Case name
            Case "frmVerifyCoherenceOptions"
                Return New Tuple(Of Double, Double)(501, 123)

            Case "wndLanguageAndOptionsUnmanaged"
                Return New Tuple(Of Double, Double)(740, 400)

            Case "wndMultilingileMessageBox"
                Return New Tuple(Of Double, Double)(500, 240)

            Case "wndSearchAndReplace"
                ' The second value is built as a sum: 70 + 30 + 90 = 190.
                Return New Tuple(Of Double, Double)(551, 70 + 30 + 90)

            Case "wndRefreshLocalizable"
                Return New Tuple(Of Double, Double)(650, 460)

            Case "wndQueryRefreshLocalizable"
                Return New Tuple(Of Double, Double)(500, 150)

            Case "wndNewName"
                Return New Tuple(Of Double, Double)(530, 200)

            Case "wndMultipleUsage"
                Return New Tuple(Of Double, Double)(850, 400)

            Case "wndGenericEdit"
                Return New Tuple(Of Double, Double)(460, 350)

            ' Any unlisted name, Nothing included, gets (0, 0) rather than an error.
            Case Else
                Return New Tuple(Of Double, Double)(0, 0)
        End Select
    End Function

End Class
