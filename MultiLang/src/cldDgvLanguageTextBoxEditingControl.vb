''' <summary>
'''  Custom editing control
''' </summary>
''' <remarks>
''' To keep cursor control keys away from the DataGridView, see also
''' https://www.codeproject.com/Questions/319425/Capture-Enter-events-while-editing-a-cell-in-the
'''       https://social.technet.microsoft.com/Forums/en-US/177d4900-e588-42af-a767-cff64e7480d3/datagridview-intercept-home-and-end-keys?forum=winformsdesigner
''' </remarks>
Public Class cldDgvLanguageTextBoxEditingControl
    Inherits DataGridViewTextBoxEditingControl

    Public Overrides Function EditingControlWantsInputKey(ByVal keyData As System.Windows.Forms.Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean
        Select Case (keyData And Keys.KeyCode)
            ' Keys.KeyCode masks off modifiers, so Shift+arrow text selection also stays in
            ' the editor instead of moving the grid to another cell.
            Case Keys.End, Keys.Home, Keys.Left, Keys.Right, Keys.Up, Keys.Down
                Return True
        End Select
        Return MyBase.EditingControlWantsInputKey(keyData, dataGridViewWantsInputKey)
    End Function

End Class
