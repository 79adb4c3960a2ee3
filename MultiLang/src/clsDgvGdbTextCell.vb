' Text cell for a grid whose rows are bound to `clsGdbRow` objects and whose columns are
' `clsDgvGdbTextColumn`s, each standing for one language tag. Formatting fetches the row's
' preferred text for the column's tag, optionally shown with escape sequences. Painting adds left
' padding, an icon and a tooltip when the row holds more than one text for that tag. A mouse press
' on that icon strip opens an alternatives dialog and, on OK, rebuilds the row's texts from `gdb`
' and repaints the row. All three overrides read the column's `LanguageIetfTag` and `ImageWidth`.
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangServices

''' <summary>
''' Class for modeling a data grid view text cell
''' </summary>
''' <remarks></remarks>
Public Class clsDgvGdbTextCell
    Inherits DataGridViewTextBoxCell

    ''' <summary>
    ''' GDB default constructor
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' GDB DataGridView on formatteed value event
    ''' </summary>
    ''' <param name="value"></param>
    ''' <param name="rowIndex"></param>
    ''' <param name="cellStyle"></param>
    ''' <param name="valueTypeConverter"></param>
    ''' <param name="formattedValueTypeConverter"></param>
    ''' <param name="context"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, ByVal valueTypeConverter As TypeConverter, ByVal formattedValueTypeConverter As TypeConverter, ByVal context As DataGridViewDataErrorContexts) As Object
        ' Negative row indices skip the lookup and format as an empty string; so do rows or
        ' columns of other types.
        Dim Result As String = ""

        If rowIndex >= 0 Then
            Dim RowGdb As clsGdbRow = TryCast(DataGridView.Rows(rowIndex).DataBoundItem, clsGdbRow)
            Dim GridTextColumn As clsDgvGdbTextColumn = TryCast(OwningColumn, clsDgvGdbTextColumn)
            If RowGdb IsNot Nothing AndAlso GridTextColumn IsNot Nothing Then _
                Result = RowGdb(GridTextColumn.LanguageIetfTag)
            'Escape backslash first and line feed by "\n", only if demanded in the options
            If Result.HasContent AndAlso AddInSettings.ShowEscapeSequences = DisplayEscapeSequences.Literal Then Result = EscapeUtil.Escape(Result, enumProgrammingLanguage.clCSharp, False)
            ' The formatted text, escaped when that option is on, is written back as the cell
            ' value, so the cell mirrors the bound row object.
            Me.SetValue(rowIndex, Result)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' GDB DataGridView paint event
    ''' </summary>
    ''' <param name="graphics"></param>
    ''' <param name="clipBounds"></param>
    ''' <param name="cellBounds"></param>
    ''' <param name="rowIndex"></param>
    ''' <param name="cellState"></param>
    ''' <param name="value"></param>
    ''' <param name="formattedValue"></param>
    ''' <param name="errorText"></param>
    ''' <param name="cellStyle"></param>
    ''' <param name="advancedBorderStyle"></param>
    ''' <param name="paintParts"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
        If rowIndex >= 0 Then
            Dim RowGdb As clsGdbRow = TryCast(DataGridView.Rows(rowIndex).DataBoundItem, clsGdbRow)
            Dim GridTextColumn As clsDgvGdbTextColumn = TryCast(OwningColumn, clsDgvGdbTextColumn)


            If RowGdb IsNot Nothing AndAlso GridTextColumn IsNot Nothing Then
                ' True only when the row's cell for this tag holds a `Count` above 1.
                Dim MultipleTexts As Boolean = RowGdb.MultipleTexts(GridTextColumn.LanguageIetfTag)
                ' Widens the left padding by the icon width so the text painted by the base class
                ' leaves room for the icon drawn afterwards.
                If MultipleTexts Then _
                    cellStyle.Padding = New Padding(cellStyle.Padding.Left + GridTextColumn.ImageWidth, _
                                                    cellStyle.Padding.Top, _
                                                    cellStyle.Padding.Right, _
                                                    cellStyle.Padding.Bottom)
                ' The base class paints first, so the icon lands on top of the background.
                MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
                If MultipleTexts Then
                    Dim image As Icon = GridTextColumn.ImageMultiple
                    ' The container and clip keep the icon inside the cell and restore the
                    ' graphics state afterwards.
                    Dim state As GraphicsContainer = graphics.BeginContainer
                    graphics.SetClip(cellBounds)
                    ' Centres the icon vertically: for Y=40, Bottom=62 and a 16-pixel icon,
                    ' (40+62-16)/2 = 43, leaving 3 pixels above in a 22-pixel cell. It sits at the
                    ' left edge, inside the added padding.
                    graphics.DrawIcon(image, cellBounds.X, CInt((cellBounds.Y + cellBounds.Bottom - image.Height) / 2))
                    graphics.EndContainer(state)
                End If
                If MultipleTexts Then
                    ' Lists every translation one per line; setting it while painting keeps it in
                    ' step with the latest row data.
                    ToolTipText = RowGdb.Cell(GridTextColumn.LanguageIetfTag).TranslationsToolTip
                Else
                    ToolTipText = String.Empty
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' GDB DataGridView mouse click event
    ''' </summary>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnMouseDown(ByVal e As DataGridViewCellMouseEventArgs)
        ' Any failure here is reported in an error dialog instead of propagating into the grid.
        Try
            With DataGridView.Rows(RowIndex)
                Dim RowGdb As clsGdbRow = TryCast(.DataBoundItem, clsGdbRow)
                Dim GridTextColumn As clsDgvGdbTextColumn = TryCast(OwningColumn, clsDgvGdbTextColumn)
                ' `e.Location` is relative to the cell, so only presses inside the icon strip open
                ' the dialog: with a 16-pixel icon, X=10 opens it and X=20 behaves as a normal
                ' click.
                If RowGdb IsNot Nothing AndAlso GridTextColumn IsNot Nothing AndAlso RowGdb.MultipleTexts(GridTextColumn.LanguageIetfTag) AndAlso e.Location.X < GridTextColumn.ImageWidth Then
                    ' Discards any pending edit and leaves edit mode before the row is rebuilt
                    ' underneath the grid.
                    DataGridView.CancelEdit()
                    DataGridView.EndEdit()
                    Using GlobalAlternatives As New frmGlobalAlternatives
                        If GlobalAlternatives.ShowAlternativeTranslations(RowGdb.StringID) = DialogResult.OK Then
                            ' Clearing first is required, because `AddTranslation` appends to
                            ' existing cells and would otherwise double every count.
                            RowGdb.RemoveAllTexts()
                            gdb.GeneralTexts_FillByStringID(RowGdb.StringID)
                            For Each t As IGdbGeneralTextsRow In gdb.GeneralTexts
                                Dim TextText As String = t.TextWithAccelerator
                                ' Maps each text's language ID to the IETF tag that the columns
                                ' use to find their cell.
                                Dim Language As IGdbLanguagesRow = gdb.Languages.FindByLanguageID(t.LanguageID)
                                RowGdb.AddTranslation(Language.IetfLanguageTag, TextText, t.PreferredTranslation, t.TextID)
                            Next
                            ' Repaints the row so the new preferred texts, icons and tooltips
                            ' show.
                            DataGridView.InvalidateRow(.Index)
                        End If
                    End Using
                End If
            End With
            ' The base handler runs for every press, whether or not the dialog was shown.
            MyBase.OnMouseDown(e)
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Error in GDB Text cell")
        End Try
    End Sub
End Class
