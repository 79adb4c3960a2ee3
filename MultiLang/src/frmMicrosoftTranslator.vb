' Lets the user choose which languages to send to one online translator (Microsoft, Google or
' DeepL) and returns the dialog result. GetOnlineTranslationLanguages stores the translator and
' the language list, then sets up the grid's support column, caption and status label. It clears
' the selection on unsupported languages, sorts and binds the list, and shows the form modally.
' Grid edits and the All, None and Invert buttons change Selected only on supported languages.
' After each change the selections are recounted, so OK is enabled only while at least one
' language is selected.
Imports MultiLangServices

Friend Class frmMicrosoftTranslator
    Private mLangCount As Integer
    ''' <summary>
    ''' Stays False until the list is bound, so CellValueChanged events raised during binding do not
    ''' run the support check or the recount.
    ''' </summary>
    Private mInitialised As Boolean = False
    Private mLanguageList As MyCultureInfoCollection
    ''' <summary>
    ''' Defaults to Google until GetOnlineTranslationLanguages sets the real choice, and every
    ''' support check reads it.
    ''' </summary>
    Private mOnlineTranslator As enumOnlineTranslator = enumOnlineTranslator.otGoogle

    ''' <summary>
    ''' Maps the current translator to the matching per-language support flag; an unmatched
    ''' translator value gives False, so every language counts as unsupported.
    ''' </summary>
    Private Function TranslatorSupport(mci As MyCultureInfo) As Boolean
        Dim Support As Boolean
        Select Case mOnlineTranslator
            Case enumOnlineTranslator.otMicrosoft
                Support = mci.MicrosoftTranslatorSupport
            Case enumOnlineTranslator.otGoogle
                Support = mci.GoogleTranslatorSupport
            Case enumOnlineTranslator.otDeepL
                Support = mci.DeepLTargetSupport
            Case Else
                Support = False
        End Select
        Return Support
    End Function
    Public Function GetOnlineTranslationLanguages(Languages As MyCultureInfoCollection, ot As enumOnlineTranslator) As DialogResult
        ' Must be stored before the loop below, because TranslatorSupport reads this field; a
        ' value outside the three cases leaves the column binding, caption and status label as
        ' designed.
        mOnlineTranslator = ot
        mLanguageList = Languages
        Select Case mOnlineTranslator
            Case enumOnlineTranslator.otMicrosoft
                Me.colSupported.DataPropertyName = "MicrosoftTranslatorSupport"
                Me.Text = "Microsoft Translator"
                Me.lblStatus.Text = OnlineTranslationStatusText(MTWrapper.Status)
            Case enumOnlineTranslator.otGoogle
                Me.colSupported.DataPropertyName = "GoogleTranslatorSupport"
                Me.Text = "Google Translator"
                Me.lblStatus.Text = OnlineTranslationStatusText(GTWrapper.Status)
            Case enumOnlineTranslator.otDeepL
                Me.colSupported.DataPropertyName = "DeepLSourceSupport"
                Me.Text = "DeepL Translator"
                Me.lblStatus.Text = OnlineTranslationStatusText(DLWrapper.Status)
        End Select

        Me.dgvLanguages.DefaultCellStyle.Font = New Font("Arial", 10, FontStyle.Regular)

        ' Clears any earlier selection of unsupported languages, so they cannot be returned as
        ' selected.
        For Each ci In mLanguageList
            If Not TranslatorSupport(ci) Then ci.Selected = False
        Next

        ' force order
        mLanguageList.Sort()

        ' Only the designer's columns are shown, and each is bound through its DataPropertyName.
        Me.dgvLanguages.AutoGenerateColumns = False
        Me.dgvLanguages.DataSource = mLanguageList
        mInitialised = True

        CountLanguagesAndEnableOK()

        ' Selected is changed on the items of the passed collection, so those changes remain after
        ' the dialog closes.
        GetOnlineTranslationLanguages = Me.ShowDialog(modGlobal.controlToolWindow)

    End Function

    Private Sub dgvLanguages_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgvLanguages.CellValueChanged
        Try
            If mInitialised Then
                If e.RowIndex >= 0 Then
                    ' If the user ticks a language the translator does not support, the tick is
                    ' reverted here straight away.
                    Dim mci As MyCultureInfo = TryCast(Me.dgvLanguages.Rows(e.RowIndex).DataBoundItem, MyCultureInfo)
                    If mci IsNot Nothing Then
                        If Not TranslatorSupport(mci) Then
                            mci.Selected = False
                        End If
                    End If
                End If
                ' The recount also runs for header-row events, where RowIndex is negative.
                CountLanguagesAndEnableOK()
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Rows of unsupported languages are painted grey as a cue; the colour is worked out on every
    ''' paint rather than stored.
    ''' </summary>
    Private Sub dgvLanguages_RowPrePaint(sender As Object, e As DataGridViewRowPrePaintEventArgs) Handles dgvLanguages.RowPrePaint
        Try
            If e.RowIndex >= 0 Then
                Dim mci As MyCultureInfo = TryCast(Me.dgvLanguages.Rows(e.RowIndex).DataBoundItem, MyCultureInfo)
                If mci IsNot Nothing Then
                    If TranslatorSupport(mci) Then
                        Me.dgvLanguages.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.White
                    Else
                        Me.dgvLanguages.Rows(e.RowIndex).DefaultCellStyle.BackColor = Color.Gainsboro
                    End If
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub btLangAll_Click(sender As Object, e As EventArgs) Handles btLangAll.Click
        SelectDeselectAllLanguages(True)
    End Sub

    Private Sub btLangNone_Click(sender As Object, e As EventArgs) Handles btLangNone.Click
        SelectDeselectAllLanguages(False)
    End Sub

    Private Sub btLangInvert_Click(sender As Object, e As EventArgs) Handles btLangInvert.Click
        Try
            For Each ci As MyCultureInfo In mLanguageList
                ' Only supported languages flip, and unsupported ones stay False; for example,
                ' three supported languages with one selected end with two selected.
                If TranslatorSupport(ci) Then ci.Selected = Not ci.Selected
            Next
            ' The items were changed directly rather than through the grid, so the grid is redrawn
            ' to show the new tick states.
            Me.dgvLanguages.Refresh()
            CountLanguagesAndEnableOK()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    ''' <summary>
    ''' Used by both All (True) and None (False), skipping languages the current translator does not
    ''' support.
    ''' </summary>
    Private Sub SelectDeselectAllLanguages(Value As Boolean)
        Try
            For Each ci As MyCultureInfo In mLanguageList
                If TranslatorSupport(ci) Then ci.Selected = Value
            Next
            Me.dgvLanguages.Refresh()
            CountLanguagesAndEnableOK()
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub CountLanguagesAndEnableOK()
        mLangCount = 0
        For Each cItem In mLanguageList
            If cItem.Selected Then mLangCount += 1
        Next
        ' For example, after None the count is 0, so OK is disabled until a language is ticked.
        Me.btOK.Enabled = (mLangCount > 0)
    End Sub

    ''' <summary>
    ''' Has a body only when MLTABLE is defined; each call looks up a numbered string and falls back
    ''' to the English text given.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
#If MLTABLE Then
        Me.Text = MLString.ml_string(1259, "Online Translation")
        Me.btCancel.Text = MLString.ml_string(43, "Cancel")
        Me.btHelp.Text = MLString.ml_string(44, "Help")
        Me.btLangAll.Text = MLString.ml_string(123, "All")
        Me.btLangInvert.Text = MLString.ml_string(125, "Invert")
        Me.btLangNone.Text = MLString.ml_string(124, "None")
        Me.btOK.Text = MLString.ml_string(40, "OK")
        Me.ClsDgvBooleanColumn1.HeaderText = MLString.ml_string(1260, "Supported")
        Me.colSupported.HeaderText = MLString.ml_string(1260, "Supported")
        Me.colVisibleName.HeaderText = MLString.ml_string(396, "Language")
        Me.DataGridViewTextBoxColumn1.HeaderText = MLString.ml_string(396, "Language")
        Me.DataGridViewTextBoxColumn2.HeaderText = MLString.ml_string(1236, "IETF Tag")
        Me.lblTitle.Text = MLString.ml_string(1259, "Online Translation")
#End If
    End Sub
    ''' <summary>
    ''' Captions are translated once at creation, and then again whenever the runtime language
    ''' changes.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        '''Create the form
        'This call is for the windows form designer
        InitializeComponent()

        '''''''''''''''''''''''''''''''''''''''''''''''''''
        '''Initialize all controls with current language
        ml_UpdateControls()

        ' Add any initialization after the InitializeComponent() call.

        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls

    End Sub

    Private Sub frmMicrosoftTranslator_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        ' Removes the handler from the shared event so that a later language change cannot update
        ' the controls of a disposed form.
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub
End Class
