' On first activation, fills the general texts, then walks each language row, resolves a culture
' from its IETF tag and passes every general text of that language to gdb.AddWordIndex under the
' language's neutral ID, while a percentage progress bar advances. Application.DoEvents keeps the
' form responsive, so a close request sets the cancel flag instead of closing, and the loops stop
' early. The form closes itself once mFinishing is set. Localized captions are applied in the
' constructor and reapplied on the runtime's LanguageChanged event until disposal.
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Globalization
Imports MlRuntime

Friend Class frmMakeWordIndex

    ''' <summary>
    ''' Activated can fire repeatedly, so this flag limits the indexing run to the first activation.
    ''' </summary>
    Private mActivated As Boolean = False
    Private mCanceled As Boolean = False
    ''' <summary>
    ''' Set before the form closes itself, so FormClosing lets that close through.
    ''' </summary>
    Private mFinishing As Boolean = False

    Private Sub frmMakeWordIndex_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Try
            If mActivated = False Then

                mActivated = True
                Me.Cursor = Cursors.WaitCursor
                If gdb IsNot Nothing Then
                    Dim neutralText As String
                    Dim languageID As Integer
                    Dim neutralID As Integer
                    Dim ietfLanguage As String
                    Dim cultureInfo As CultureInfo
                    Dim textID As Integer

                    gdb.GeneralTexts_Fill()

                    Dim processedGeneralTexts As Integer = 0
                    Dim processedGeneralTextsProzent As Integer = 0
                    Dim countGeneralTexts As Integer = gdb.GeneralTexts.Count
                    pbWordIndex.Minimum = 0
                    pbWordIndex.Value = 0
                    pbWordIndex.Maximum = 100

                    For Each languagesRow As IGdbLanguagesRow In gdb.Languages

                        languageID = languagesRow.LanguageID
                        neutralID = languagesRow.NeutralID
                        ietfLanguage = languagesRow.IetfLanguageTag
                        Try
                            cultureInfo = New CultureInfo(ietfLanguage)
                        Catch ex As Exception
                            ' Tags that CultureInfo rejects are indexed with invariant culture
                            ' rules rather than aborting the run.
                            cultureInfo = CultureInfo.InvariantCulture
                        End Try

                        For Each generalTextsRow As IGdbGeneralTextsRow In gdb.GeneralTexts.Select("LanguageID = " & languageID)

                            neutralText = generalTextsRow.LanguageText
                            textID = generalTextsRow.TextID
                            gdb.AddWordIndex(neutralText, neutralID, cultureInfo, textID)

                            processedGeneralTexts += 1
                            ' The percentage rises by at most one per text. With 200 texts, text 1
                            ' gives 0.5 > 0, so the bar shows 1; text 2 gives 1.0, no change; text
                            ' 3 gives 1.5, so the bar shows 2. With no texts, the body never runs,
                            ' so nothing divides by zero.
                            If (100 * processedGeneralTexts / countGeneralTexts) > processedGeneralTextsProzent Then
                                processedGeneralTextsProzent += 1
                                pbWordIndex.Text = String.Format("{0} %", processedGeneralTextsProzent)
                                pbWordIndex.Value = processedGeneralTextsProzent
                                pbWordIndex.Refresh()
                            End If
                            ' Lets a pending close reach FormClosing mid-loop, which is how
                            ' mCanceled gets set.
                            Application.DoEvents()
                            If mCanceled Then
                                Exit For ' one loop below
                            End If
                        Next
                        ' The inner Exit For leaves only the per-language loop, so the outer loop
                        ' checks the flag again.
                        If mCanceled Then
                            Exit For
                        End If
                    Next
                End If ' gdb <> Nothing

                mFinishing = True
                Me.Close()

            End If

        Catch ex As Exception
            ' Lets the user close the form after the error dialog instead of the close being
            ' turned into a cancel.
            mFinishing = True
            Dim f As New frmError
            f.ShowError(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub frmMakeWordIndex_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A user close during indexing is refused and only raises mCanceled, which the loops check
        ' after each text.
        If mFinishing = False Then
            mCanceled = True
            e.Cancel = True
        End If
    End Sub

#Region "Multilanguage implementation"

    Protected Overridable Sub ml_UpdateControls()
        Me.Text = ml_string(65, "Multi-Language")
        Me.lblTitle.Text = ml_string(871, "Creating Word Index in Global Database")

    End Sub

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ml_UpdateControls()
        AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

#End Region

    Private Sub frmMakeWordIndex_Disposed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Disposed
        ' Undoes the constructor's AddHandler so the shared runtime event no longer calls into
        ' this disposed form.
        RemoveHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

End Class
