' Rebuilds the language columns of three tree-grid views from the languages of the active
' projects, plus an optional new language. Tags are gathered per column number, deduplicated into
' ActiveLanguages, and given translator support. Each grid then loses every column from index 5
' on. It gets back an optional comment column on the configured side and one text column per
' language, in the same order. The language list, with the invariant culture appended, and the
' column menu are rebuilt last. The code runs on the UI thread.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports MultiLangProjectDatabase
Imports System.Linq
Imports Wintellect.PowerCollections
Imports System.Runtime.CompilerServices
Imports System.Threading.Tasks

Imports MultiLangBase
Imports MultiLangProject
Imports MultiLangServices

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements Global.System.ComponentModel.INotifyPropertyChanged

    Private Async Function InitLanguageColumnsAsync(Optional NewLanguage As MyCultureInfo = Nothing) As Task

        ' The grids are WinForms controls, so all the column work below must happen on the main
        ' thread; this switch comes before any of it.
        Await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

        ' Keys are column numbers and come back in ascending order, so languages are ordered by
        ' ColumnNumber and not by project order. For example, one project with de at 2 and fr at
        ' 1, and another with fr at 1, gives key 1 {fr} and key 2 {de}, so fr is listed first. The
        ' False argument rejects a duplicate tag under the same key.
        Dim PrjLangSet As New OrderedMultiDictionary(Of Integer, String)(False)
        For Each VSProject As MultiLangProject.ProjectInfoEx In ActiveProjects
            For Each lang As ILanguage In VSProject.TranslationStore.ProjectLanguages
                PrjLangSet.Add(lang.ColumnNumber, lang.IetfTag)
            Next
        Next

        ' A fresh collection drops any language that no active project still lists.
        ActiveLanguages = New MyCultureInfoCollection

        For Each order As Integer In PrjLangSet.Keys
            For Each ietftag As String In PrjLangSet(order)

                ' Projects can put one tag under different column numbers; only the first one met,
                ' at the lowest column number, is kept.
                If (Not ActiveLanguages.ExistsByIetfTag(ietftag)) Then
                    ' A tag that CultureInfo rejects is skipped, as in InitFromDatabase.
                    ActiveLanguages.AddIetfTag(ietftag)
                End If

            Next
        Next

        ' The new language is appended only if its tag is unused and its LCID is either 4096 or
        ' not yet taken. Cultures without their own LCID share 4096, so that value cannot mark a
        ' duplicate.
        If NewLanguage IsNot Nothing AndAlso
           Not ActiveLanguages.ExistsByIetfTag(NewLanguage.IetfTag) AndAlso
           (NewLanguage.CultureInfo.LCID = 4096 OrElse Not ActiveLanguages.ExistsByLCID(NewLanguage.CultureInfo.LCID)) Then
            ActiveLanguages.Add(NewLanguage)
        End If

        ' Runs for every active language, including one just added, before any column is built.
        For Each mci As MyCultureInfo In ActiveLanguages
            mci.InitMicrosoftTranslatorSupport()
            mci.InitGoogleTranslatorSupport()
            mci.InitDeepLTranslatorSupport()
        Next

        'tgvcontrolsglobal
        gCommentCol = -1
        ' -1 means no comment column until one of the Add calls below sets it.
        With tgvControlsGlobal.Columns
            'delete all language columns:
            For i As Integer = .Count - 1 To 5 Step -1
                ' Removing from the end down to index 5 keeps the first five fixed columns and
                ' keeps the remaining indices valid while deleting.
                .RemoveAt(i)
            Next
            ' The column stays Nothing when comments are hidden; both Add calls below test the
            ' same setting, so Nothing is never added.
            Dim dgvCommentColumn As clsDgvCommentColumn = Nothing
            If AddInSettings.ShowCommentColumn Then
                dgvCommentColumn = New clsDgvCommentColumn()

                With dgvCommentColumn
                    .FillWeight = 100
                    .Resizable = DataGridViewTriState.True
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet
                    .HeaderText = ml_string(1103, "Comment")
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                End With
            End If
            ' Add returns the new index. With five fixed columns, Left gives 5, while Right with
            ' three languages gives 8.
            If AddInSettings.ShowCommentColumn AndAlso AddInSettings.CommentInLastColumn = LeftOrRight.Left Then
                gCommentCol = .Add(dgvCommentColumn)
            End If
            For Each mci As MyCultureInfo In ActiveLanguages
                Dim dgvLanguageTextColumn As clsDgvLanguageTextColumn = New clsDgvLanguageTextColumn()
                InitColumnForLanguage(dgvLanguageTextColumn, mci)

                With dgvLanguageTextColumn
                    .FillWeight = 100
                    .Resizable = DataGridViewTriState.True
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                    ' Hidden languages still get a column, so language columns always match
                    ' ActiveLanguages one to one and in order.
                    .Visible = mci.ColumnVisible
                End With

                .Add(dgvLanguageTextColumn)
            Next
            If AddInSettings.ShowCommentColumn AndAlso AddInSettings.CommentInLastColumn = LeftOrRight.Right Then
                gCommentCol = .Add(dgvCommentColumn)
            End If
        End With

        'tgvSourceglobal
        With tgvSourceGlobal.Columns
            'delete all language columns:
            For i As Integer = .Count - 1 To 5 Step -1
                .RemoveAt(i)
            Next
            ' This grid gets its own column instances, because a DataGridViewColumn can belong to
            ' only one grid at a time.
            Dim dgvCommentColumn As clsDgvCommentColumn = Nothing
            If AddInSettings.ShowCommentColumn Then
                dgvCommentColumn = New clsDgvCommentColumn()

                With dgvCommentColumn
                    .FillWeight = 100
                    .Resizable = DataGridViewTriState.True
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet
                    .HeaderText = ml_string(1103, "Comment")
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                End With
            End If
            If AddInSettings.ShowCommentColumn AndAlso AddInSettings.CommentInLastColumn = LeftOrRight.Left Then
                gCommentCol = .Add(dgvCommentColumn)
            End If
            For Each mci As MyCultureInfo In ActiveLanguages
                Dim dgvLanguageTextColumn As clsDgvLanguageTextColumn = New clsDgvLanguageTextColumn()
                InitColumnForLanguage(dgvLanguageTextColumn, mci)

                With dgvLanguageTextColumn
                    .FillWeight = 100
                    .Resizable = DataGridViewTriState.True
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                    .Visible = mci.ColumnVisible
                End With

                .Add(dgvLanguageTextColumn)
            Next
            If AddInSettings.ShowCommentColumn AndAlso AddInSettings.CommentInLastColumn = LeftOrRight.Right Then
                gCommentCol = .Add(dgvCommentColumn)
            End If
        End With

        'tgvResourcesglobal
        With tgvResourcesGlobal.Columns
            'delete all language columns:
            For i As Integer = .Count - 1 To 5 Step -1
                .RemoveAt(i)
            Next
            Dim dgvCommentColumn As clsDgvCommentColumn = Nothing
            If AddInSettings.ShowCommentColumn Then
                dgvCommentColumn = New clsDgvCommentColumn()

                With dgvCommentColumn
                    .FillWeight = 100
                    .Resizable = DataGridViewTriState.True
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet
                    .HeaderText = ml_string(1103, "Comment")
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                End With
            End If
            If AddInSettings.ShowCommentColumn AndAlso AddInSettings.CommentInLastColumn = LeftOrRight.Left Then
                gCommentCol = .Add(dgvCommentColumn)
            End If
            For Each mci As MyCultureInfo In ActiveLanguages
                Dim dgvLanguageTextColumn As clsDgvLanguageTextColumn = New clsDgvLanguageTextColumn()
                InitColumnForLanguage(dgvLanguageTextColumn, mci)

                With dgvLanguageTextColumn
                    .FillWeight = 100
                    .Resizable = DataGridViewTriState.True
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.NotSet
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
                    .Visible = mci.ColumnVisible
                End With

                .Add(dgvLanguageTextColumn)
            Next
            If AddInSettings.ShowCommentColumn AndAlso AddInSettings.CommentInLastColumn = LeftOrRight.Right Then
                ' gCommentCol is shared and overwritten by each grid, so it ends with this grid's
                ' index. It matches the other grids because each keeps five fixed columns and gets
                ' the same languages.
                gCommentCol = .Add(dgvCommentColumn)
            End If
        End With

        ' A new collection is assigned, not the old one cleared, so anything bound to the old list
        ' keeps its former contents until it rebinds.
        Dim LanguageListedItems As New ObservableCollection(Of MyCultureInfo)
        For Each CultureInfo As MyCultureInfo In ActiveLanguages
            LanguageListedItems.Add(CultureInfo)
        Next
        ' The invariant culture is always the last entry of the list, after the project languages.
        LanguageListedItems.Add(New MyCultureInfo(System.Globalization.CultureInfo.InvariantCulture))
        LanguageListItems = LanguageListedItems
        LanguageColumnsMenuItems = New ObservableCollection(Of IDynamicMenuItem)
        ' The two bulk commands come first, then one checkable entry per active language whose
        ' callback receives its MyCultureInfo.
        LanguageColumnsMenuItems.Add(New ColumnMenuItem() With {.InternalHeader = ml_string(3657, "Show all languages"), .InternalCommand = Command_show_all_languages})
        LanguageColumnsMenuItems.Add(New ColumnMenuItem() With {.InternalHeader = ml_string(3658, "Show no languages"), .InternalCommand = Command_show_no_languages})
        For Each CultureInfo As MyCultureInfo In ActiveLanguages
            LanguageColumnsMenuItems.Add(New ColumnMenuItem() With {.InternalHeader = CultureInfo.CultureInfo.DisplayName, .InternalIsCheckable = True, .mci = CultureInfo, .Callback = AddressOf UpdateLanguageVisible})
        Next
        ' Raised once, after the menu is complete, so bindings never see a half-built list.
        OnPropertyChanged("LanguageColumnsMenuItems")

        ' Runs after all columns exist, so word-wrap settings reach the new language columns.
        EnableDisableWordWrap()

    End Function


End Class
