' Keeps a tool window's translations in step with the active designer and the global translation
' database. The window drops string IDs that nothing uses any more. When the selected language
' changes, the code previews that language in the designer: XAML files get a design culture, web
' and alternative-support projects go through a copy operation, and other designers get their root
' component's Language property set. After a load, it fills missing translations from the global
' database. The shared `bInternalUpdate` flag and the `CopyInfo` settings object link these steps
' to the rest of the class.
Imports EnvDTE
Imports System.ComponentModel
Imports MultiLangServices
Imports MultiLangServices.clsCodeElementBase
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangUI
Imports MultiLangCodeParser
Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLang.modGlobal
Imports MultiLangDteUtil

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged

#Region "UnusedStringIdRemoved"

    ''' <summary>
    ''' Does nothing while the string ID still has a usage. In strict mode the ID is always removed
    ''' from the store. Otherwise it is removed only when the store holds at most one translation
    ''' for it. `UnusedStringIdRemoved` is notified in both cases once the usage count is zero.
    ''' </summary>
    Private Async Function RemoveStringIdIfUnusedAsync(TransStore As ITranslationStore, StringID As Integer, ByVal Strict As Boolean) As Task

        If GetUsageCount(TransStore, StringID) <> 0 Then
            Return
        End If

        Dim CheckGlobParseFolder As Boolean = Strict
        ' Example: with Strict False and two translations stored, the ID stays in the store, but
        ' the notification below still runs.
        If Not Strict AndAlso TransStore.CountForId(StringID) <= 1 Then
            CheckGlobParseFolder = True
        End If
        If CheckGlobParseFolder Then
            Dim IStr As IStringID = TransStore.GetStringID(StringID)
            If IStr IsNot Nothing Then
                Await TransStore.RemoveStringIDAsync(IStr)
            End If
        End If

        UnusedStringIdRemoved(TransStore, StringID)

    End Function

#End Region

#Region "cboLangauges"

    Private Async Function LanguageListSelectionChangedAsync() As Task

        ' The exception is kept here and handled after the Try block, because Visual Basic does
        ' not allow Await inside a Catch block.
        Dim caughtEx As Exception = Nothing
        Try

            ' Avoid recursion here, in case the code below causes
            ' cboLanguages.SelectedIndex to be changed.
            If bInternalUpdate Then Return

            Try

                ' The inner Finally resets this flag on every exit path, including the early
                ' Returns below.
                bInternalUpdate = True

                If ActiveFoc Is Nothing Then
                    LanguageListEnabled = False
                    Return
                End If

                Dim MLProject As ProjectInfoEx = ActiveFoc.MLProject
                If MLProject Is Nothing Then
                    LanguageListEnabled = False
                    Return
                End If

                ' Nothing stands for the neutral (invariant) language. The designer or copy
                ' operation then shows the original text rather than a translation.
                Dim CultureInfo As Globalization.CultureInfo
                If LanguageListSelected Is Nothing Then
                    CultureInfo = Nothing
                ElseIf LanguageListSelected.CultureInfo.Equals(Globalization.CultureInfo.InvariantCulture) Then
                    CultureInfo = Nothing
                Else
                    CultureInfo = LanguageListSelected.CultureInfo
                End If

                ' XAML files take a separate route: only the design culture is set, and neither
                ' the copy preview nor the designer Language property is touched.
                If ActiveFoc.MainFile.DotExtension.Equals(".xaml", StringComparison.InvariantCultureIgnoreCase) Then

                    XamlParser.SetXamlDesignCulture(ActiveFoc, CultureInfo)

                    Return
                End If

                If MLProject.WebProject OrElse MLProject.AlternativeSupport Then
                    Await PreviewLanguageByCopyAsync(LanguageListSelected)
                Else

                    If iActiveDesigner Is Nothing Then
                        Log("iActiveDesigner Is Nothing in cboLangauges_SelectedIndexChanged")
                        Return
                    End If

                    Dim oRootComponent As Object = iActiveDesigner.RootComponent

                    If oRootComponent Is Nothing Then
                        Log("iActiveDesigner.RootComponent Is Nothing in cboLangauges_SelectedIndexChanged")
                        Return
                    End If

                    ' The Language property is found by name through TypeDescriptor. Any root
                    ' component that exposes it can be switched, not only forms.
                    Dim oProp As ComponentModel.PropertyDescriptor = TypeDescriptor.GetProperties(oRootComponent)("Language")
                    If oProp Is Nothing Then
                        Log("Root component of designer window does not have a Language property.")
                        Return
                    End If

                    ' Setting this property through its descriptor lets the designer apply the
                    ' culture's resources to the component.
                    oProp.SetValue(oRootComponent, CultureInfo)

                End If

            Finally
                bInternalUpdate = False
            End Try

        Catch ex As Exception
            caughtEx = ex
        End Try
        If caughtEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If

    End Function

    Private Async Function PreviewLanguageByCopyAsync(mci As MyCultureInfo) As Task

        ' Fills the shared `CopyInfo` object before `DoCopyOperationAsync` reads it. The copy is
        ' scoped to the active component's controls, and its target is the preview.
        CopyInfo.Scope1 = enumCopyScope.csComponent
        CopyInfo.ComponentName = ActiveComponentName
        CopyInfo.MLProject = ActiveFoc.MLProject

        ' With no language, or the invariant culture, the current text is the copy source. Any
        ' other language copies that language's stored translations into the preview.
        If mci Is Nothing OrElse mci.CultureInfo.Equals(Globalization.CultureInfo.InvariantCulture) Then
            CopyInfo.SourceSelect = enumCopySelect.ctCurrentText
        Else
            CopyInfo.SourceSelect = enumCopySelect.ctSelectedLang
            CopyInfo.SourceLang = mci
        End If
        CopyInfo.DestSelect = enumCopySelect.ctCopyToPreview
        CopyInfo.Scope2 = enumSearchMode.smControls

        ' An empty list is passed in, so no grid rows are collected as changed by this preview.
        Await DoCopyOperationAsync(New List(Of clsLanguageGridRow))

        ' The current language is recorded only after the copy has finished.
        ActiveFoc.CurrentLanguage = mci
        ' Any failure while switching to the designer view is ignored, so the preview itself still
        ' counts as done.
        Try
            If TypeOf ActiveFoc.MainPit.Document.ActiveWindow.Object Is HTMLWindow Then 'Workaround for closing Preview and selecting another HTML Language, AODL can not work with the Designer open
                oDte.ExecuteCommand("View.ViewDesigner", "")
            End If
        Catch
        End Try

    End Function

#End Region

#Region "Find Global Translations"

    ''' <summary>
    ''' called after Load, returning translations from global database to prevent a new level
    ''' </summary>
    Private Async Function FindGlobalTranslationsAsync(MLProject As ProjectInfoEx, dirtyNodes As List(Of clsLanguageGridRow)) As Task

        ' The Finally block calls `ShowProjectsList` even when one of the early exits below is
        ' taken before the progress bar is shown.
        Try

            Log("FindGlobalTranslations")

            Dim MainLang As MyCultureInfo = Await MLProject.OriginalLanguageAsync
            ' Shared by reference with `UpdateLanguageStringAsync`. Once it becomes True, the
            ' whole search stops at the Return below.
            Dim AllDBChecked As New Ref(Of Boolean)(False)
            Dim LangCount As Integer = MLProject.Languages.Count

            If MainLang Is Nothing Then Exit Function

            If gdb Is Nothing Then Exit Function

            MultiUseInfo.ApplyToAll = False

            Dim FullListFilledNodes As List(Of clsLanguageGridRow) = GetEnabledNodesForProjectAllGrids(MLProject, False)
            Log("{0} enabled nodes", FullListFilledNodes.Count)

            If FullListFilledNodes.Count <= 0 Then Return

            ' DEBUT WORKAROUND GDB BUG (Talking about translations that are not in global database only)
            Dim Langs2 As New List(Of MyCultureInfo)
            ' Languages with no fallback tag are placed ahead of those with one. This means a
            ' fallback language's translation for a row may already have been inserted when its
            ' dependent language is compared against it further down.
            Dim Langs3 As New List(Of MyCultureInfo)
            For Each ci As MyCultureInfo In MLProject.Languages
                If MLProject.IsOriginalLanguage(ci) Then Continue For

                If ci.FallbackIetfTag.IsNullOrEmpty Then
                    Langs2.Add(ci)
                Else
                    Langs3.Add(ci)
                End If
            Next
            Langs2.AddRange(Langs3)
            Langs3 = Nothing
            ' FIN WORKAROUND GDB BUG

            ShowProgressBar()
            InitProgressBar(FullListFilledNodes.Count, MLString.ml_string(1224, "Inserting global translations"))
            For Each oRow As clsLanguageGridRow In FullListFilledNodes

                Dim OriginalText As String = oRow.OriginalText
                If String.IsNullOrEmpty(OriginalText) Then
                    GoTo NextRow
                End If

                Dim TranslationCount As Integer = MLProject.TranslationStore.CountForId(oRow.StringId)
                Log("ID={0} Translation count={1} Language count={2} Text={3}", oRow.StringId, TranslationCount, LangCount, OriginalText)

                ' A row is skipped when the store already has at least as many translations as the
                ' project has languages. For example, 3 languages and 3 stored translations leave
                ' nothing to fill.
                If TranslationCount >= LangCount Then GoTo NextRow

                Dim LanguageId As Integer = MainLang.GdbLanguageId
                Dim NeutralId As Integer = MainLang.GdbNeutralId
                ' Only the first ampersand (the accelerator marker) is removed before the search.
                ' For example, "&File" becomes "File".
                Dim Text As String = Replace(OriginalText, "&", "", 1, 1)

                ' The result table is cleared first, so an empty search text cannot leave matches
                ' from the previous row behind.
                gdb.GeneralTexts.Clear()
                If Not String.IsNullOrEmpty(Text) Then
                    Log("Search GDB for LanguageID={0} Text={1}", NeutralId, Text)
                    gdb.GeneralTexts_FillByNeutralIDAndText(NeutralId, Text)
                End If

                ' If the original text is not in the database, each existing non-original
                ' translation of the row is tried in turn. The first one that finds a match ends
                ' the loop.
                If gdb.GeneralTexts.Count = 0 Then
                    Log("Not found")
                    For Each trans As ITranslation In MLProject.TranslationStore.TranslationsForID(oRow.StringId)

                        If Not MLProject.IsOriginalLanguage(trans.IetfTag) Then

                            Dim ci As MyCultureInfo = MLProject.Languages.GetByIetfTag(trans.IetfTag)
                            If ci IsNot Nothing Then
                                NeutralId = ci.GdbNeutralId
                                Text = trans.Text
                                If Not String.IsNullOrEmpty(Text) Then
                                    Text = Replace(Text, "&", "", 1, 1)
                                    If Not String.IsNullOrEmpty(Text) Then
                                        gdb.GeneralTexts_FillByNeutralIDAndText(NeutralId, Text)
                                        If gdb.GeneralTexts.Count > 0 Then
                                            Log("Found LanguageID={0} Text={1}", NeutralId, Text)
                                            Exit For
                                        End If
                                    End If
                                End If
                            End If

                        End If
                    Next
                End If

                If gdb.GeneralTexts.Count <= 0 Then GoTo NextRow

                ' Only the first match is used. Its global string ID then loads the preferred
                ' translations for every language.
                Dim GdbStringId As Integer = gdb.GeneralTexts.Item(0).StringID
                Log("Getting translations for global database string ID = {0}", GdbStringId)
                gdb.GeneralTextsNeutral_FillByStringIDPreferredOnly(GdbStringId)

                For Each mci As MyCultureInfo In Langs2

                    LanguageId = mci.GdbLanguageId
                    NeutralId = mci.GdbNeutralId

                    ' Existing translations are never overwritten. Only languages without a stored
                    ' translation for this row are filled.
                    If MLProject.TranslationStore.TranslationForIDAndLang(oRow.StringId, mci.IetfTag) IsNot Nothing _
                    Then Continue For

                    Log("Looking for translation with LanguageID {0}", LanguageId)
                    Dim oRows() As IGdbGeneralTextsNeutralRow = gdb.GeneralTextsNeutral.Select("LanguageID = " & LanguageId)

                    ' An exact language match is preferred. If there is none, the row for the
                    ' language's neutral parent is used, for example a neutral entry standing in
                    ' for a regional culture.
                    If oRows.Length = 0 Then
                        Log("Looking for translation with NeutralID {0}", NeutralId)
                        oRows = gdb.GeneralTextsNeutral.Select("NeutralID = " & NeutralId)
                    End If

                    If oRows.Length > 0 Then
                        Log("Found")
                        Dim NewText As String
                        ' The accelerator form of the text is used only when the original text
                        ' contains an ampersand, so that the translated menu text keeps a hotkey.
                        If OriginalText.Contains("&") Then
                            NewText = oRows(0).TextWithAccelerator
                        Else
                            NewText = oRows(0).LanguageText
                        End If
                        ' Trailing whitespace is trimmed only when the text ends in at least five
                        ' spaces. Shorter padding is kept as it is.
                        If NewText.EndsWith("     ") Then
                            NewText = NewText.TrimEnd
                        End If
                        Log("New text = {0}", NewText)
                        Dim FallbackTrans As ITranslation = Nothing
                        ' The fallback language tag that `mci` yields for this project. An empty
                        ' tag skips the fallback comparison.
                        Dim FallbackIetfTag As String = mci(MLProject)
                        If FallbackIetfTag.Length > 0 Then
                            FallbackTrans = MLProject.TranslationStore.TranslationForIDAndLang(oRow.StringId, FallbackIetfTag)
                        End If
                        ' A global translation identical to the fallback language's text adds
                        ' nothing, so it is not stored.
                        If FallbackTrans IsNot Nothing AndAlso NewText = FallbackTrans.Text Then
                            Log("Not using this translation, because it is identical to fallback text for language {0}", FallbackIetfTag)
                        Else
                            Await UpdateLanguageStringAsync(oRow, NewText,
                                        ITranslation.enumTranslationStatus.tsGlobalDatabase,
                                        mci, True, enumMultipleUsageBehaviour.MultipleUsageAlwaysForGlobalOrOnline, False, dirtyNodes, AllDBChecked)
                            If AllDBChecked.Value Then Return
                        End If
                    Else
                        Log("Not Found")
                    End If

                Next

' Every row reaches this point, including skipped ones, so the progress bar counts all enabled
' nodes.
NextRow:
                IncrementProgressBar()
            Next

        Finally
            ShowProjectsList()
        End Try

    End Function

#End Region

End Class
