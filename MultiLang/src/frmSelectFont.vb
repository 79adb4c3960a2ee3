' Runs a modal dialog that lets the user pick an installed font family and a size for one
' language, showing sample text in each font. SelectFont seeds the private fields, fills the size
' list and binds the grid to the installed families. Binding raises RowsAdded, which styles each
' sample cell and moves the current cell to the family matching the incoming name. Changing the
' size restyles every row. After the dialog closes, SelectFont reads the current row back into the
' caller's arguments. Captions come from ml_UpdateControls, which stays subscribed to
' LanguageChanged until the form is disposed.
Imports MultiLangServices

Friend Class frmSelectFont

#Region "Private Data"

    ''' <summary>
    ''' Family name to preselect. It is overwritten with the chosen row's name when the dialog
    ''' closes.
    ''' </summary>
    Private mFontName As String
    ''' <summary>
    ''' Point size applied to every sample cell. It follows the selected entry in lbFontSize.
    ''' </summary>
    Private mFontSize As Integer
    ''' <summary>
    ''' Text shown in each sample cell. It falls back to "Multi-Language" when empty.
    ''' </summary>
    Private mSampleText As String

#End Region

#Region "Public Methods and Properties"

    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Sets captions once at construction. The handler below refreshes them whenever the
        ' runtime language changes.
        ml_UpdateControls()

        HelpProvider1.HelpNamespace = AddInSettings.HelpFileName

        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

    ''' <summary>
    ''' Both ByRef arguments are written back whatever DialogResult is returned, including Cancel.
    ''' </summary>
    Public Function SelectFont(ByVal Language As String, ByRef FontName As String, ByRef FontSize As Integer,
      ByVal SampleText As String, SubTitle As String) As DialogResult
        Dim objInstalledFonts As New System.Drawing.Text.InstalledFontCollection()

        ' Initialize private data to incoming parameters.
        mFontName = FontName
        ' These fields must be set before the grid is bound, because RowsAdded reads them while
        ' rows are created.
        mFontSize = FontSize
        mSampleText = SampleText
        If (mSampleText Is Nothing) OrElse (mSampleText.Length = 0) Then
            mSampleText = "Multi-Language"
        End If

        ' Add the language to the title
        lblTitle.Text = ml_string(348, "Select Font for ") & Language

        ' Add incoming subtitle
        lblSubtitle.Text = SubTitle

        ' Initialize the font sizes list box
        With lbFontSize
            Dim itus As Integer
            With .Items
                .Clear()
                ' Get the most common font sizes.
                .Add("6")
                .Add("8")
                .Add("9")
                .Add("10")
                .Add("11")
                .Add("12")
                .Add("14")
                .Add("18")

                ' A size outside the common list is appended and selected, so the caller's size is
                ' never lost. For example, 16 is not found and is added at index 8, while 12 is
                ' found at index 5.
                itus = .IndexOf(CStr(mFontSize))
                If (itus = -1) Then
                    itus = .Add(CStr(mFontSize))
                End If
            End With
            ' Setting the index raises SelectedIndexChanged, which copies the selected entry back
            ' into mFontSize.
            .SelectedIndex = itus
        End With

        ' Initialize the list of fonts grid view
        With dgvFonts
            .AutoGenerateColumns = False
            ' Binding creates one row per family and raises RowsAdded for them.
            .DataSource = objInstalledFonts.Families
        End With

        ' Show the dialog and wait for a response.
        SelectFont = ShowDialog(controlToolWindow)

        ' Update the passed arguments from the current selection.
        If (dgvFonts.CurrentRow IsNot Nothing) Then
            Dim objCurrentFamily As FontFamily
            objCurrentFamily = DirectCast(dgvFonts.CurrentRow.DataBoundItem, FontFamily)
            mFontName = objCurrentFamily.Name
        End If
        FontName = mFontName
        FontSize = mFontSize
        ' The families array was already handed to the grid before the collection is disposed
        ' here.
        objInstalledFonts.Dispose()
    End Function

#End Region

#Region "Private Event Handlers"

    Private Sub btHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
      Handles btHelp.Click
        Try
            Help.ShowHelp(Me, AddInSettings.HelpFileName, HelpProvider1.GetHelpKeyword(Me))
        Catch objException As Exception
            ErrorMessageService.ShowErrorDialog(objException, "Unhandled error")
        End Try
    End Sub

    Private Sub lbFontSize_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
      Handles lbFontSize.SelectedIndexChanged
        Try
            ' Set Private Data
            mFontSize = CInt(lbFontSize.SelectedItem)

            ' Only families with a regular style get a sample font. Other rows keep no example
            ' font.
            For Each objFamilyRow As DataGridViewRow In dgvFonts.Rows
                Dim objCurrentFamily As FontFamily
                objCurrentFamily = DirectCast(objFamilyRow.DataBoundItem, FontFamily)
                If (objCurrentFamily.IsStyleAvailable(FontStyle.Regular)) Then
                    Dim objOldFont As Font = objFamilyRow.Cells(colExample.Index).Style.Font
                    objFamilyRow.Cells(colExample.Index).Style.Font = New Font(objCurrentFamily, mFontSize)
                    ' The replaced font is disposed so that repeated size changes do not pile up
                    ' GDI font objects.
                    If (objOldFont IsNot Nothing) Then
                        objOldFont.Dispose()
                    End If
                End If
            Next
        Catch objException As Exception
            ErrorMessageService.ShowErrorDialog(objException, "Unhandled error")
        End Try
    End Sub


#End Region

    ''' <summary>
    ''' Each caption is looked up by number in the string table, with the English text used as the
    ''' fallback.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
        Me.Text = ml_string(195, "Select Font")
        Me.btCancel.Text = ml_string(43, "Cancel")
        Me.btHelp.Text = ml_string(44, "Help")
        Me.btOK.Text = ml_string(40, "OK")
        Me.colExample.HeaderText = ml_string(1158, "Example")
        Me.colFont.HeaderText = ml_string(1157, "Font")
        Me.lblFontSize.Text = ml_string(391, "Font Size")
        Me.lblTitle.Text = ml_string(195, "Select Font")
    End Sub

    Private Sub dgvFonts_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgvFonts.CellDoubleClick
        Try
            ' A row index of -1 is the column header, so double-clicking a header does not accept
            ' the dialog.
            If (e.RowIndex <> -1) AndAlso (dgvFonts.CurrentRow IsNot Nothing) Then
                Me.DialogResult = System.Windows.Forms.DialogResult.OK
                Me.Hide()
            End If
        Catch objException As Exception
            ErrorMessageService.ShowErrorDialog(objException, "Unhandled error")
        End Try
    End Sub

    Private Sub dgvFonts_RowsAdded(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowsAddedEventArgs) Handles dgvFonts.RowsAdded
        Try
            ' Handles only the newly added block of rows, from e.RowIndex for e.RowCount rows.
            For itus_row As Integer = e.RowIndex To e.RowIndex + e.RowCount - 1
                Dim objRow As DataGridViewRow
                objRow = dgvFonts.Rows.Item(itus_row)

                Dim objCurrentFamily As FontFamily
                objCurrentFamily = DirectCast(objRow.DataBoundItem, FontFamily)
                If (objCurrentFamily.IsStyleAvailable(FontStyle.Regular)) Then
                    Dim objCurrentCell As DataGridViewCell
                    objCurrentCell = objRow.Cells(colExample.Index)
                    objCurrentCell.Style.Font = New Font(objCurrentFamily, mFontSize)
                    objCurrentCell.Value = mSampleText
                End If
                ' The comparison ignores case, and the last matching family becomes the current
                ' row that SelectFont reads back.
                If mFontName.Equals(objCurrentFamily.Name, StringComparison.CurrentCultureIgnoreCase) Then
                    dgvFonts.CurrentCell = objRow.Cells(0)
                End If
            Next itus_row
        Catch objException As Exception
            ErrorMessageService.ShowErrorDialog(objException, "Unhandled error")
        End Try
    End Sub

    Private Sub frmSelectFont_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' Unsubscribes from the shared runtime event, so that a disposed form is not called or
        ' kept alive.
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
End Class
