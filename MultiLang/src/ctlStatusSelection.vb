''' <summary>
''' Shows eight checkboxes, one per translation status, that choose which statuses an Excel export
''' includes. LoadSettings copies the stored AddInSettings flags into the boxes, and StoreSettings
''' writes them back in the same pairing and saves to the registry. Captions and tooltips come from
''' ml_string lookups and are refreshed on every runtime language change, with the handler removed
''' on dispose. A Layout handler reflows the boxes into one to four rows depending on the control's
''' height, always in the same reading order.
''' </summary>
Public Class ctlStatusSelection

    ''' <summary>
    ''' Each box maps to exactly one setting; StoreSettings mirrors this pairing, so adding a status
    ''' means adding a line to both methods.
    ''' </summary>
    Public Sub LoadSettings()
        cbMissing.Checked = AddInSettings.ExcelExportStatusMissing
        cbOriginal.Checked = AddInSettings.ExcelExportStatusOriginal
        cbEdited.Checked = AddInSettings.ExcelExportStatusEdited
        cbGlobalDatabase.Checked = AddInSettings.ExcelExportStatusGlobalDB
        cbExcelImport.Checked = AddInSettings.ExcelExportStatusExcelImp
        cbOnlineTranslation.Checked = AddInSettings.ExcelExportStatusOnline
        cbImported.Checked = AddInSettings.ExcelExportStatusImported
        cbOutOfDate.Checked = AddInSettings.ExcelExportStatusOutOfDate
    End Sub

    Public Sub StoreSettings()
        AddInSettings.ExcelExportStatusMissing = cbMissing.Checked
        AddInSettings.ExcelExportStatusOriginal = cbOriginal.Checked
        AddInSettings.ExcelExportStatusEdited = cbEdited.Checked
        AddInSettings.ExcelExportStatusGlobalDB = cbGlobalDatabase.Checked
        AddInSettings.ExcelExportStatusExcelImp = cbExcelImport.Checked
        AddInSettings.ExcelExportStatusOnline = cbOnlineTranslation.Checked
        AddInSettings.ExcelExportStatusImported = cbImported.Checked
        AddInSettings.ExcelExportStatusOutOfDate = cbOutOfDate.Checked
        ' Runs after all eight assignments, so the registry receives the values just copied from
        ' the boxes.
        AddInSettings.SaveToRegistry()
    End Sub

    ''' <summary>
    ''' Runs once from the constructor and again on every language change, so it only assigns texts
    ''' and can safely be repeated.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        'cbEdited
        cbEdited.Text = MLString.ml_string(1263, "Edited")
        tt.SetToolTip(cbEdited, MLString.ml_string(1499, "The translation has been edited in Multi-Language"))
        'cbExcelImport
        cbExcelImport.Text = MLString.ml_string(1510, "Excel Import")
        tt.SetToolTip(cbExcelImport, MLString.ml_string(1505, "The translation was imported from Excel"))
        'cbGlobalDatabase
        cbGlobalDatabase.Text = MLString.ml_string(1508, "Global database")
        tt.SetToolTip(cbGlobalDatabase, MLString.ml_string(1500, "The translation was copied from Multi-Language's global database (translation memory)"))
        'cbImported
        cbImported.Text = MLString.ml_string(1502, "Imported")
        tt.SetToolTip(cbImported, MLString.ml_string(1503, "The translation was imported from previous"))
        'cbMissing
        cbMissing.Text = MLString.ml_string(829, "Missing")
        tt.SetToolTip(cbMissing, MLString.ml_string(1497, "Missing translation"))
        'cbOnlineTranslation
        cbOnlineTranslation.Text = MLString.ml_string(1509, "Online translation")
        tt.SetToolTip(cbOnlineTranslation, MLString.ml_string(1504, "The translation was generated automatically"))
        'cbOriginal
        cbOriginal.Text = MLString.ml_string(1159, "Original")
        tt.SetToolTip(cbOriginal, MLString.ml_string(1498, "The original text from the project"))
        'cbOutOfDate
        cbOutOfDate.Text = MLString.ml_string(1428, "Out of date")
        tt.SetToolTip(cbOutOfDate, MLString.ml_string(1501, "The translation is out of date, because the "))
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ml_UpdateControls()
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls

    End Sub

    ''' <summary>
    ''' Picks the most rows that fit the height and then divides the width among the columns,
    ''' filling row by row in one fixed order.
    ''' </summary>
    Private Sub ctlStatusSelection_Layout(sender As Object, e As LayoutEventArgs) Handles Me.Layout
        Dim lClientHeight As Integer
        Dim lClientWidth As Integer
        ' The 2 subtracted here is a spare bottom margin beyond the trailing border.
        lClientHeight = CInt((Me.Height - 2))

        ' Four rows of 18-pixel boxes with 2-pixel borders span 2 + 4 * 20 = 82 pixels; 62 and 42
        ' follow the same rule for three and two rows.
        If lClientHeight >= 82 Then
            ' 2 columns, 4 rows
            lClientWidth = CInt((Me.Width - 2 - 6) / 2)
            PositionControl(cbMissing, 0, 0, lClientWidth, 18, 2)
            PositionControl(cbOriginal, 1, 0, lClientWidth, 18, 2)
            PositionControl(cbEdited, 0, 1, lClientWidth, 18, 2)
            PositionControl(cbGlobalDatabase, 1, 1, lClientWidth, 18, 2)
            PositionControl(cbExcelImport, 0, 2, lClientWidth, 18, 2)
            PositionControl(cbOnlineTranslation, 1, 2, lClientWidth, 18, 2)
            PositionControl(cbImported, 0, 3, lClientWidth, 18, 2)
            PositionControl(cbOutOfDate, 1, 3, lClientWidth, 18, 2)
        ElseIf lClientHeight >= 62 Then
            ' 3 columns, 3 rows
            lClientWidth = CInt((Me.Width - 2 - 8) / 3)
            PositionControl(cbMissing, 0, 0, lClientWidth, 18, 2)
            PositionControl(cbOriginal, 1, 0, lClientWidth, 18, 2)
            PositionControl(cbEdited, 2, 0, lClientWidth, 18, 2)
            PositionControl(cbGlobalDatabase, 0, 1, lClientWidth, 18, 2)
            PositionControl(cbExcelImport, 1, 1, lClientWidth, 18, 2)
            PositionControl(cbOnlineTranslation, 2, 1, lClientWidth, 18, 2)
            PositionControl(cbImported, 0, 2, lClientWidth, 18, 2)
            PositionControl(cbOutOfDate, 1, 2, lClientWidth, 18, 2)
        ElseIf lClientHeight >= 42 Then
            ' 4 columns, 2 rows
            lClientWidth = CInt((Me.Width - 2 - 10) / 4)
            PositionControl(cbMissing, 0, 0, lClientWidth, 18, 2)
            PositionControl(cbOriginal, 1, 0, lClientWidth, 18, 2)
            PositionControl(cbEdited, 2, 0, lClientWidth, 18, 2)
            PositionControl(cbGlobalDatabase, 3, 0, lClientWidth, 18, 2)
            PositionControl(cbExcelImport, 0, 1, lClientWidth, 18, 2)
            PositionControl(cbOnlineTranslation, 1, 1, lClientWidth, 18, 2)
            PositionControl(cbImported, 2, 1, lClientWidth, 18, 2)
            PositionControl(cbOutOfDate, 3, 1, lClientWidth, 18, 2)
        Else
            ' 8 columns, 1 row
            lClientWidth = CInt((Me.Width - 2 - 18) / 8)
            PositionControl(cbMissing, 0, 0, lClientWidth, 18, 2)
            PositionControl(cbOriginal, 1, 0, lClientWidth, 18, 2)
            PositionControl(cbEdited, 2, 0, lClientWidth, 18, 2)
            PositionControl(cbGlobalDatabase, 3, 0, lClientWidth, 18, 2)
            PositionControl(cbExcelImport, 4, 0, lClientWidth, 18, 2)
            PositionControl(cbOnlineTranslation, 5, 0, lClientWidth, 18, 2)
            PositionControl(cbImported, 6, 0, lClientWidth, 18, 2)
            PositionControl(cbOutOfDate, 7, 0, lClientWidth, 18, 2)
        End If

    End Sub

    ''' <summary>
    ''' One Border precedes the first cell and one follows each cell, so column 2 with Width 100 and
    ''' Border 2 lands at Left 2 + 2 * 102 = 206; the same rule applies to rows.
    ''' </summary>
    Private Sub PositionControl(ctrl As Control, Column As Integer, Row As Integer, Width As Integer, Height As Integer, Border As Integer)
        ctrl.Left = Border + Column * (Width + Border)
        ctrl.Top = Border + Row * (Height + Border)
        ctrl.Width = Width
        ctrl.Height = Height
    End Sub

    Private Sub ctlStatusSelection_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Pairs with the AddHandler in the constructor, so a disposed control is no longer called
        ' on language changes.
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
End Class
