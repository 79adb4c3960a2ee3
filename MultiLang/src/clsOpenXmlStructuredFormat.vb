' Exports a project's translatable texts into a copy of a macro-enabled workbook template and
' reads edits back from such a workbook. The template's worksheets are found by their sheet code
' names: a controls sheet, a source-code sheet, a texts sheet and a welcome sheet. On export, this
' class fills the controls and source sheets itself, one row per text grouped under merged
' component header rows, and hands the texts sheet to clsOpenXmlSimpleFormat. On import, the texts
' sheet goes to the same helper first, and then the controls and source sheets are scanned for
' rows whose New ID or Selected mark changed. ExportToWorksheet must set mExportedIDs before
' ExportControls and ExportSource run, because both read it to filter rows.
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet
Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangServices
Imports Wintellect.PowerCollections

''' <summary>
''' Implements ifSpreadsheet for the three-data-worksheet layout. It works only at workbook level:
''' the worksheet-level check, language query, export and import members return False, Nothing,
''' throw or do nothing.
''' </summary>
Friend Class clsOpenXmlStructuredFormat
    Implements ifSpreadsheet
    ''' <summary>
    ''' Holds the clsOpenXmlSimpleFormat instance only while a call is delegated to it and is reset
    ''' to Nothing afterwards. Declaring it WithEvents lets the handlers further down forward its
    ''' progress events to this class's listeners.
    ''' </summary>
    Private WithEvents SimpleExcelImport As ifSpreadsheet
    ''' <summary>
    ''' Shared by both export sheets and handed to the simple-format exporter, so the style indices
    ''' created by CreateStyleSheet are the same on every sheet.
    ''' </summary>
    Dim mUtil As New clsOpenXmlUtil
    ''' <summary>
    ''' String IDs allowed on the controls and source sheets when non-selected texts are not
    ''' exported. It is assigned in ExportToWorksheet before either sheet is written.
    ''' </summary>
    Dim mExportedIDs As List(Of Integer)
    Public Event ProgressText(Text As String) Implements ifSpreadsheet.ProgressText
    Public Event ProgressInit(Value As Integer, Max As Integer) Implements ifSpreadsheet.ProgressInit
    Public Event ProgressValue(Value As Integer) Implements ifSpreadsheet.ProgressValue
    ''' <summary>
    ''' Tells callers that this format spans several worksheets of one workbook rather than a single
    ''' sheet.
    ''' </summary>
    Public ReadOnly Property MultipleWorksheet As Boolean Implements ifSpreadsheet.MultipleWorksheet
        Get
            Return True
        End Get
    End Property
    ''' <summary>
    ''' Tells callers that the workbook holds texts of one project only.
    ''' </summary>
    Public ReadOnly Property MultipleProject As Boolean Implements ifSpreadsheet.MultipleProject
        Get
            Return False
        End Get
    End Property

    Public ReadOnly Property Name As String Implements ifSpreadsheet.Name
        Get
            Return ml_string(1543, "3 worksheet structured format")
        End Get
    End Property

    ''' <summary>
    ''' Recognises the workbook only if all three data sheets exist under their code names. With no
    ''' sheet given, the whole workbook qualifies. Otherwise the given sheet must be one of the
    ''' three, compared by reference. For example, a template whose texts sheet has no code name
    ''' returns False even if the other two sheets are present. Code names are used because the
    ''' visible sheet names are rewritten on export.
    ''' </summary>
    Public Function CheckWorkbookFormat(ExlBookPart As WorkbookPart, ExlSheetPart As WorksheetPart) As Boolean Implements ifSpreadsheet.CheckWorkbookFormat
        Dim ControlsSheet As WorksheetPart = ExlBookPart.WorksheetParts.FirstOrDefault(Function(s) s.Worksheet?.SheetProperties?.CodeName = "VBAControls")
        Dim SourceSheet As WorksheetPart = ExlBookPart.WorksheetParts.FirstOrDefault(Function(s) s.Worksheet?.SheetProperties?.CodeName = "VBASource")
        Dim TextsSheet As WorksheetPart = ExlBookPart.WorksheetParts.FirstOrDefault(Function(s) s.Worksheet?.SheetProperties?.CodeName = "VBATexts")

        If ControlsSheet Is Nothing Then
            Return False
        End If
        If SourceSheet Is Nothing Then
            Return False
        End If
        If TextsSheet Is Nothing Then
            Return False
        End If

        ' A Nothing sheet means the caller asks about the workbook as a whole, and the three
        ' presence checks above already decided that.
        If ExlSheetPart Is Nothing Then
            Return True
        End If

        If ControlsSheet Is ExlSheetPart OrElse SourceSheet Is ExlSheetPart OrElse TextsSheet Is ExlSheetPart Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' Reads the language list from the texts sheet alone through the simple format, since that
    ''' sheet carries the language headers. Returns Nothing when the texts sheet is absent.
    ''' </summary>
    Public Function GetLanguagesFromWorkbook(MLProject As ProjectInfoEx, ExlBookPart As WorkbookPart) As List(Of clsImportLangListItem) Implements ifSpreadsheet.GetLanguagesFromWorkbook
        Dim ImportList As List(Of clsImportLangListItem) = Nothing
        Dim ExlSheetPart As WorksheetPart = ExlBookPart.WorksheetParts.FirstOrDefault(Function(s) s.Worksheet?.SheetProperties?.CodeName = "VBATexts")

        If Not ExlSheetPart Is Nothing Then
            ' Assigned to the WithEvents field rather than a local so progress raised during the
            ' call reaches this class's listeners.
            SimpleExcelImport = New clsOpenXmlSimpleFormat
            ImportList = SimpleExcelImport.GetLanguagesFromWorksheet(MLProject, ExlBookPart, ExlSheetPart)
            SimpleExcelImport = Nothing
        End If

        Return ImportList
    End Function

    ''' <summary>
    ''' Always False, so a lone worksheet is never treated as this format. Only CheckWorkbookFormat
    ''' can select it.
    ''' </summary>
    Public Function CheckWorksheetFormat(Book As WorkbookPart, Sheet As WorksheetPart) As Boolean Implements ifSpreadsheet.CheckWorksheetFormat
        Return False
    End Function


    Public Function GetLanguagesFromWorksheet(MLProject As ProjectInfoEx, Book As WorkbookPart, Sheet As WorksheetPart) As List(Of clsImportLangListItem) Implements ifSpreadsheet.GetLanguagesFromWorksheet
        Return Nothing
    End Function

    ''' <summary>
    ''' Whole-workbook export goes through ExportToWorksheet. Being asked to write into an already
    ''' open sheet is treated as an internal error.
    ''' </summary>
    Public Sub ExportToOpenWorkbook(MLProject As ProjectInfoEx, ExlSheet As WorksheetPart, UseResourceFallback As Boolean, OnlySelectedStatus As Boolean, UseBackgroundColour As Boolean, UseEscapeSequences As Boolean) Implements ifSpreadsheet.ExportToOpenWorkbook
        Throw New Exception("Internal error. ExportToOpenWorkbook not supported by clsStructuredExcel.")
    End Sub

    ''' <summary>
    ''' Rebuilds the controls sheet. Row 1 holds headers and row 2 holds language IDs under the
    ''' language headers. Data starts at row 3. Columns 1 to 5 are Type, Component, Name, Old ID and
    ''' New ID, then an optional Selected column, then one column per selected language, then the
    ''' comment column. For example, with ExportNonSelectedTexts and two languages: Selected is
    ''' column 6, the languages are 7 and 8, Comment is 9, and LastColumn is 9.
    ''' </summary>
    Private Sub ExportControls(MLProject As ProjectInfoEx, ControlsSheet As Worksheet, UseResourceFallback As Boolean, ExportNonSelectedTexts As Boolean)

        Dim ColsXml As Columns = Nothing
        Dim CellX As Cell

        Log("Exporting to strings worksheet")

        Dim SheetData = ControlsSheet.GetFirstChild(Of SheetData)
        ' Template rows are discarded so the sheet holds only the rows written below.
        SheetData.RemoveAllChildren(Of Row)
        SheetData.RemoveAllChildren(Of ProtectedRanges)


        ' Protection is enabled for the sheet, objects and scenarios. When the element is created,
        ' it is inserted before PageMargins to keep the schema's element order.
        Dim SheetProtect = ControlsSheet.GetFirstChild(Of SheetProtection)
        If SheetProtect Is Nothing Then
            SheetProtect = New SheetProtection
            Dim PageMarginsX = ControlsSheet.GetFirstChild(Of PageMargins)
            ControlsSheet.InsertBefore(SheetProtect, PageMarginsX)
        End If
        SheetProtect.Sheet = True
        SheetProtect.Objects = True
        SheetProtect.Scenarios = True

        ' The merge list sits directly after SheetProtection, as the schema order requires. If no
        ' component header row is merged, it is removed again at the end.
        Dim MergeCellsX = ControlsSheet.GetFirstChild(Of MergeCells)
        If MergeCellsX Is Nothing Then
            MergeCellsX = New MergeCells
            ControlsSheet.InsertAfter(MergeCellsX, SheetProtect)
        End If

        ' A Columns element must precede SheetData, so a new one is inserted in front of it. Its
        ' children are then cleared so widths from the template do not accumulate with the ones
        ' appended below.
        ColsXml = ControlsSheet.GetFirstChild(Of Columns)
        If ColsXml Is Nothing Then
            ColsXml = New Columns
            ControlsSheet.InsertBefore(ColsXml, SheetData)
        End If

        ColsXml.RemoveAllChildren()

        'Insert the headers that don't have different fonts for different languages. Their cell contents is the same for all columns.
        mUtil.InsertHeaderCellInWorksheet(enumControlsWorksheetColumns.csType, ControlsSheet, "Type")
        mUtil.InsertHeaderCellInWorksheet(enumControlsWorksheetColumns.csComponent, ControlsSheet, "Component")
        mUtil.InsertHeaderCellInWorksheet(enumControlsWorksheetColumns.csName, ControlsSheet, "Name")
        'Ref: https://www.geekchamp.com/tips/how-to-set-column-width-spreadsheet-open-xml-sdk-2-0
        mUtil.InsertHeaderCellInWorksheet(enumControlsWorksheetColumns.csOldStringID, ControlsSheet, "Old ID")
        mUtil.InsertHeaderCellInWorksheet(enumControlsWorksheetColumns.csNewStringID, ControlsSheet, "New ID")

        ' Columns 1 to 3 (Type, Component, Name) get width 25 and columns 4 to 5 (the two IDs)
        ' width 10.
        ColsXml.Append(New Column() With {
            .Min = 1,
            .Max = 3,
            .Width = 25,
            .CustomWidth = True
        })
        ColsXml.Append(New Column() With {
            .Min = 4,
            .Max = 5,
            .Width = 10,
            .CustomWidth = True
        })

        ' csNextColumn and csSelected share the value 6. The Selected column occupies column 6
        ' only when non-selected texts are exported; otherwise the languages start there. On
        ' import, the row 1 header of column 6 tells the two layouts apart.
        Dim ColIndex As Integer = enumControlsWorksheetColumns.csNextColumn
        If ExportNonSelectedTexts Then
            mUtil.InsertHeaderCellInWorksheet(ColIndex, ControlsSheet, "Selected")
            ColsXml.Append(New Column() With {
                .Min = ColIndex,
                .Max = ColIndex,
                .Width = 10,
                .CustomWidth = True
            })
            ColIndex += 1
        End If


        Dim FirstLanguageColumn As Integer = ColIndex

        Dim SelectedLanguageList = New List(Of typeSelectedLanguage)

        ' Language columns follow the store's ColumnNumber order, so they match the order used for
        ' the texts sheet.
        For Each NextCultureInfo In MLProject.Languages.Where(Function(x) x.Selected).OrderBy(Function(x) MLProject.TranslationStore.GetLanguage(x.IetfTag).ColumnNumber)
            Dim LanguageId As Integer = NextCultureInfo.ProjLanguageId
            Dim LanguageName As String = NextCultureInfo.VisibleName

            Log("Language {0} ID {1} Excel Column {2}", LanguageName, LanguageId, ColIndex)

            mUtil.InsertHeaderCellInWorksheet(ColIndex, ControlsSheet, LanguageName)
            ' Row 2 carries the project language ID under each language name.
            mUtil.InsertSubHeaderCellInWorksheet(ColIndex, ControlsSheet, LanguageId.ToString)

            ' Remembers the column and language tags so each data row can look up text per
            ' language without recomputing the column.
            Dim SelLang As New typeSelectedLanguage
            SelLang.ExcelColumn = ColIndex
            SelLang.IetfTag = NextCultureInfo.IetfTag
            SelLang.FallbackIetfTag = NextCultureInfo(MLProject)
            SelectedLanguageList.Add(SelLang)

            ColIndex += 1
        Next
        ' One Column element covers the whole language block, from the first to the last language
        ' column.
        ColsXml.Append(New Column() With {
            .Min = FirstLanguageColumn,
            .Max = ColIndex - 1,
            .Width = 25,
            .CustomWidth = True
        })

        ' The comment column comes right after the last language and is also the right edge of
        ' each merged component header.
        mUtil.InsertHeaderCellInWorksheet(ColIndex, ControlsSheet, ml_string(1103, "Comment"))
        mUtil.InsertSubHeaderCellInWorksheet(ColIndex, ControlsSheet, "")
        ColsXml.Append(New Column() With {
            .Min = ColIndex,
            .Max = ColIndex,
            .Width = 50,
            .CustomWidth = True
        })

        Dim InsertLangCol As Integer = ColIndex
        Dim LastColumn As Integer = ColIndex
        ' Rows 1 and 2 are headers, so data starts at row 3. The import routines start scanning at
        ' the same row.
        Dim RowIndex As Integer = 3

        'Insert the non-translatable text at the left in columns A to C. 
        'Insert the translatable text to all columns.
        '------------------------------------------

        '1. Add all grids with their properties.

        Dim WorksheetLines = New List(Of clsLanguageGridRow)
        ' Collects the component rows of the controls tree. Each one becomes a header row followed
        ' by its text rows.
        GetComponentNodes(MLProject.RootNodeControls.Nodes, WorksheetLines)

        Dim ListIndex As Integer

        If WorksheetLines.Count > 0 Then

            '1. calculate progress percentages
            ListIndex = 0
            ' Progress counts components, not individual texts, and advances even for components
            ' that end up with no rows.
            RaiseEvent ProgressInit(0, WorksheetLines.Count)
            RaiseEvent ProgressText(ml_string(523, "Exporting controls worksheet"))

            '2. Insert component and property names
            For Each NextComponent In WorksheetLines
                ' With ExportNonSelectedTexts, every non-hidden translatable node is listed,
                ' selected or not. Otherwise only enabled nodes whose StringId is in mExportedIDs
                ' are kept. Removal runs backwards so pending indices stay valid.
                Dim Nodes = New List(Of clsLanguageGridRow)
                If ExportNonSelectedTexts Then
                    GetNonHiddenTranslatableNodes(NextComponent.Nodes, Nodes)
                Else
                    GetEnabledNodes(NextComponent, Nodes, False)
                    For I = Nodes.Count - 1 To 0 Step -1
                        If Not mExportedIDs.Contains(Nodes(I).StringId) Then
                            Nodes.RemoveAt(I)
                        End If
                    Next
                End If
                ' Components with no remaining rows get no header row at all.
                If Nodes.Count > 0 Then
                    Log("Component {0} at line number {1}", NextComponent.ComponentName, RowIndex)
                    ' Component header row: "Component" in the Type column and the relative
                    ' component name in column 2. Columns 2 through LastColumn are merged. For
                    ' example, row 3 with LastColumn 9 gives a reference built from the names
                    ' GetExcelColumnName returns for columns 2 and 9, followed by row 3.
                    CellX = mUtil.InsertCellInWorksheet(enumControlsWorksheetColumns.csType, RowIndex, ControlsSheet)
                    CellX.CellValue = New CellValue("Component")
                    CellX.DataType = CellValues.String
                    CellX.StyleIndex = mUtil.CellFormat_ComponentHeader

                    CellX = mUtil.InsertCellInWorksheet(enumControlsWorksheetColumns.csComponent, RowIndex, ControlsSheet)
                    CellX.CellValue = New CellValue(NextComponent.RelativeComponentName)
                    CellX.DataType = CellValues.String
                    CellX.StyleIndex = mUtil.CellFormat_ComponentHeader

                    Dim MergeString As String = String.Format("{0}{1}:{2}{3}",
                                      mUtil.GetExcelColumnName(enumControlsWorksheetColumns.csComponent), RowIndex,
                                      mUtil.GetExcelColumnName(LastColumn), RowIndex)
                    Dim Merge = New MergeCell() With {.Reference = MergeString}
                    MergeCellsX.Append(Merge)

                    ' Every cell from Name to the last column is written empty but styled, so the
                    ' header formatting spans the full row.
                    For HeaderColIndex As Integer = enumControlsWorksheetColumns.csName To LastColumn
                        CellX = mUtil.InsertCellInWorksheet(HeaderColIndex, RowIndex, ControlsSheet)
                        CellX.CellValue = New CellValue()
                        CellX.DataType = CellValues.String
                        CellX.StyleIndex = mUtil.CellFormat_ComponentHeader
                    Next

                    RowIndex += 1 'Do not remove from here or from controlling loop below. Both are needed.
                    For Each NextNode In Nodes
                        Log("Property {0} at line number {1}", NextNode.FullName, RowIndex)

                        Dim PropertyName As String
                        ' Script nodes are written as "Script:" plus the line from their
                        ' SourceStringInfo. ImportFromControlsWorksheet strips this prefix and
                        ' parses the number back.
                        If IsAspScript(NextNode.NodeType) Then
                            PropertyName = $"Script:{CType(NextNode.AssociatedObject, SourceStringInfo).OuterLine}"
                        Else
                            PropertyName = NextNode.FullName
                        End If

                        mUtil.InsertTextCellInWorksheet(enumControlsWorksheetColumns.csType, RowIndex, ControlsSheet, "Text")
                        mUtil.InsertTextCellInWorksheet(enumControlsWorksheetColumns.csComponent, RowIndex, ControlsSheet, NextComponent.ComponentName)
                        mUtil.InsertTextCellInWorksheet(enumControlsWorksheetColumns.csName, RowIndex, ControlsSheet, PropertyName)
                        ' Old ID and New ID start equal. On import, a row counts as changed when
                        ' the translator has made them differ.
                        mUtil.InsertNumericCellInWorksheet(enumControlsWorksheetColumns.csOldStringID, RowIndex, ControlsSheet, NextNode.StringId)
                        mUtil.InsertNumericCellInWorksheet(enumControlsWorksheetColumns.csNewStringID, RowIndex, ControlsSheet, NextNode.StringId)

                        ' "x" marks a selected (enabled) text; a blank marks an unselected one. On
                        ' import, any non-blank content counts as selected.
                        If ExportNonSelectedTexts Then
                            CellX = mUtil.InsertCellInWorksheet(enumControlsWorksheetColumns.csSelected, RowIndex, ControlsSheet)
                            If IsEnabled(NextNode.NodeType) Then
                                CellX.CellValue = New CellValue("x")
                            Else
                                CellX.CellValue = New CellValue("")
                            End If
                            CellX.DataType = CellValues.String
                            CellX.StyleIndex = mUtil.CellFormat_LanguageText
                        End If

                        For Each NextLanguage In SelectedLanguageList
                            ColIndex = NextLanguage.ExcelColumn
                            Dim TextString As String = String.Empty
                            ' Text choice for enabled nodes: the translation for the language,
                            ' else the fallback language's translation when fallback is on. If
                            ' neither exists, the original text when fallback is on, otherwise an
                            ' empty cell. Nodes that are not enabled always show the original
                            ' text, in every language column.
                            If IsEnabled(NextNode.NodeType) Then
                                Dim TextInfo As ITranslation = MLProject.TranslationStore.TranslationForIDAndLang(NextNode.StringId, NextLanguage.IetfTag)
                                If TextInfo Is Nothing AndAlso UseResourceFallback AndAlso NextLanguage.FallbackIetfTag.Length > 0 Then
                                    TextInfo = MLProject.TranslationStore.TranslationForIDAndLang(NextNode.StringId, NextLanguage.FallbackIetfTag)
                                End If

                                If TextInfo IsNot Nothing OrElse UseResourceFallback Then
                                    'Export the translated text also with the Fallback Language and when ExportSelectedTextsOnly is active. In the latter case
                                    'clear the source code, so the source code can be used in a translation service and at import the status can be set 
                                    If TextInfo IsNot Nothing Then
                                        TextString = TextInfo.Text
                                    Else
                                        TextString = NextNode.OriginalText
                                    End If
                                End If
                            Else
                                TextString = NextNode.OriginalText
                            End If
                            Log("Cell ({0},{1}) = {2}", RowIndex, ColIndex, TextString)
                            CellX = mUtil.InsertCellInWorksheet(ColIndex, RowIndex, ControlsSheet)
                            CellX.CellValue = New CellValue(TextString)
                            CellX.DataType = CellValues.String
                            CellX.StyleIndex = mUtil.CellFormat_LanguageText
                        Next

                        'Insert the comment (usually a note that the text is empty, copied or translated). They come from OnlySelectedTexts. They are 
                        'for information to the translator who edits the workbook. Other external applications should ignore the comments.
                        Dim StringInfo As IStringID = MLProject.TranslationStore.GetStringID(NextNode.StringId)
                        ' A missing string record yields an empty comment rather than an error.
                        Dim CommentString As String = If(StringInfo?.Comment, "")
                        mUtil.InsertTextCellInWorksheetWithFormat(InsertLangCol, RowIndex, ControlsSheet, CommentString, mUtil.CellFormat_CommentText)

                        RowIndex += 1
                    Next
                End If

                ListIndex += 1
                RaiseEvent ProgressValue(ListIndex)
            Next
        End If

        ' An empty MergeCells element is dropped rather than left in the sheet.
        If Not MergeCellsX.HasChildren Then
            ControlsSheet.RemoveAllChildren(Of MergeCells)
        End If
    End Sub

    ''' <summary>
    ''' Builds the source-code sheet with the same layout and row logic as ExportControls, but from
    ''' the source tree. The Name column holds the node's Name rather than FullName, and there is no
    ''' script prefix. ImportFromSourceWorksheet parses that Name column.
    ''' </summary>
    Private Sub ExportSource(MLProject As ProjectInfoEx, SourceSheet As Worksheet, UseResourceFallback As Boolean, ExportNonSelectedTexts As Boolean)

        Dim ColsXml As Columns = Nothing
        Dim CellX As Cell

        Log("Exporting to strings worksheet")

        Dim SheetData = SourceSheet.GetFirstChild(Of SheetData)
        SheetData.RemoveAllChildren(Of Row)
        SheetData.RemoveAllChildren(Of ProtectedRanges)


        Dim SheetProtect = SourceSheet.GetFirstChild(Of SheetProtection)
        If SheetProtect Is Nothing Then
            SheetProtect = New SheetProtection
            Dim PageMarginsX = SourceSheet.GetFirstChild(Of PageMargins)
            SourceSheet.InsertBefore(SheetProtect, PageMarginsX)
        End If
        SheetProtect.Sheet = True
        SheetProtect.Objects = True
        SheetProtect.Scenarios = True

        ' Same placement rule as in the controls sheet: directly after SheetProtection, and
        ' removed at the end if nothing was merged.
        Dim MergeCellsX = SourceSheet.GetFirstChild(Of MergeCells)
        If MergeCellsX Is Nothing Then
            MergeCellsX = New MergeCells
            SourceSheet.InsertAfter(MergeCellsX, SheetProtect)
        End If


        ColsXml = SourceSheet.GetFirstChild(Of Columns)
        If ColsXml Is Nothing Then
            ColsXml = New Columns
            SourceSheet.InsertBefore(ColsXml, SheetData)
        End If

        ColsXml.RemoveAllChildren()

        'Insert the headers that don't have different fonts for different languages. Their cell contents is the same for all columns.
        mUtil.InsertHeaderCellInWorksheet(enumSourceWorksheetColumns.csType, SourceSheet, "Type")
        mUtil.InsertHeaderCellInWorksheet(enumSourceWorksheetColumns.csComponent, SourceSheet, "Component")
        mUtil.InsertHeaderCellInWorksheet(enumSourceWorksheetColumns.csName, SourceSheet, "Name")
        'Ref: https://www.geekchamp.com/tips/how-to-set-column-width-spreadsheet-open-xml-sdk-2-0
        mUtil.InsertHeaderCellInWorksheet(enumSourceWorksheetColumns.csOldStringID, SourceSheet, "Old ID")
        mUtil.InsertHeaderCellInWorksheet(enumSourceWorksheetColumns.csNewStringID, SourceSheet, "New ID")

        ColsXml.Append(New Column() With {
            .Min = 1,
            .Max = 3,
            .Width = 25,
            .CustomWidth = True
        })
        ColsXml.Append(New Column() With {
            .Min = 4,
            .Max = 5,
            .Width = 10,
            .CustomWidth = True
        })

        ' Column 6 is either Selected or the first language, exactly as on the controls sheet.
        Dim ColIndex As Integer = enumSourceWorksheetColumns.csNextColumn
        If ExportNonSelectedTexts Then
            mUtil.InsertHeaderCellInWorksheet(ColIndex, SourceSheet, "Selected")
            ColsXml.Append(New Column() With {
                .Min = ColIndex,
                .Max = ColIndex,
                .Width = 10,
                .CustomWidth = True
            })
            ColIndex += 1
        End If


        Dim FirstLanguageColumn As Integer = ColIndex

        Dim SelectedLanguageList = New List(Of typeSelectedLanguage)

        ' Same language order and fallback data as the controls sheet, so the two sheets have
        ' identical column positions.
        For Each NextCultureInfo In MLProject.Languages.Where(Function(x) x.Selected).OrderBy(Function(x) MLProject.TranslationStore.GetLanguage(x.IetfTag).ColumnNumber)
            Dim LanguageId As Integer = NextCultureInfo.ProjLanguageId
            Dim LanguageName As String = NextCultureInfo.VisibleName

            Log("Language {0} ID {1} Excel Column {2}", LanguageName, LanguageId, ColIndex)

            mUtil.InsertHeaderCellInWorksheet(ColIndex, SourceSheet, LanguageName)
            mUtil.InsertSubHeaderCellInWorksheet(ColIndex, SourceSheet, LanguageId.ToString)

            Dim SelLang As New typeSelectedLanguage
            SelLang.ExcelColumn = ColIndex
            SelLang.IetfTag = NextCultureInfo.IetfTag
            SelLang.FallbackIetfTag = NextCultureInfo(MLProject)
            SelectedLanguageList.Add(SelLang)

            ColIndex += 1
        Next
        ColsXml.Append(New Column() With {
            .Min = FirstLanguageColumn,
            .Max = ColIndex - 1,
            .Width = 25,
            .CustomWidth = True
        })

        mUtil.InsertHeaderCellInWorksheet(ColIndex, SourceSheet, ml_string(1103, "Comment"))
        mUtil.InsertSubHeaderCellInWorksheet(ColIndex, SourceSheet, "")
        ColsXml.Append(New Column() With {
            .Min = ColIndex,
            .Max = ColIndex,
            .Width = 50,
            .CustomWidth = True
        })

        Dim InsertLangCol As Integer = ColIndex
        Dim LastColumn As Integer = ColIndex
        Dim RowIndex As Integer = 3

        'Insert the non-translatable text at the left in columns A to C. 
        'Insert the translatable text to all columns.
        '------------------------------------------

        '1. Add all grids with their properties.

        Dim WorksheetLines = New List(Of clsLanguageGridRow)
        ' Components are taken from the source-code tree, not the controls tree.
        GetComponentNodes(MLProject.RootNodeSource.Nodes, WorksheetLines)

        Dim ListIndex As Integer

        If WorksheetLines.Count > 0 Then

            '1. calculate progress percentages
            ListIndex = 0
            RaiseEvent ProgressInit(0, WorksheetLines.Count)
            RaiseEvent ProgressText(ml_string(524, "Exporting source code worksheet"))

            '2. Insert component and property names
            For Each NextComponent In WorksheetLines
                Dim Nodes = New List(Of clsLanguageGridRow)
                ' Same filtering as the controls sheet: all non-hidden translatable nodes, or
                ' enabled nodes limited to mExportedIDs.
                If ExportNonSelectedTexts Then
                    GetNonHiddenTranslatableNodes(NextComponent.Nodes, Nodes)
                Else
                    GetEnabledNodes(NextComponent, Nodes, False)
                    For I = Nodes.Count - 1 To 0 Step -1
                        If Not mExportedIDs.Contains(Nodes(I).StringId) Then
                            Nodes.RemoveAt(I)
                        End If
                    Next
                End If
                If Nodes.Count > 0 Then
                    Log("Component {0} at line number {1}", NextComponent.ComponentName, RowIndex)
                    CellX = mUtil.InsertCellInWorksheet(enumSourceWorksheetColumns.csType, RowIndex, SourceSheet)
                    CellX.CellValue = New CellValue("Component")
                    CellX.DataType = CellValues.String
                    CellX.StyleIndex = mUtil.CellFormat_ComponentHeader

                    CellX = mUtil.InsertCellInWorksheet(enumSourceWorksheetColumns.csComponent, RowIndex, SourceSheet)
                    CellX.CellValue = New CellValue(NextComponent.RelativeComponentName)
                    CellX.DataType = CellValues.String
                    CellX.StyleIndex = mUtil.CellFormat_ComponentHeader

                    ' Merges the component header from column 2 to the comment column of this row.
                    Dim MergeString As String = String.Format("{0}{1}:{2}{3}",
                                      mUtil.GetExcelColumnName(enumSourceWorksheetColumns.csComponent), RowIndex,
                                      mUtil.GetExcelColumnName(LastColumn), RowIndex)
                    Dim Merge = New MergeCell() With {.Reference = MergeString}
                    MergeCellsX.Append(Merge)

                    For HeaderColIndex As Integer = enumSourceWorksheetColumns.csName To LastColumn
                        CellX = mUtil.InsertCellInWorksheet(HeaderColIndex, RowIndex, SourceSheet)
                        CellX.CellValue = New CellValue()
                        CellX.DataType = CellValues.String
                        CellX.StyleIndex = mUtil.CellFormat_ComponentHeader
                    Next

                    RowIndex += 1 'Do not remove from here or from controlling loop below. Both are needed.
                    For Each NextNode In Nodes
                        Log("Property {0} at line number {1}", NextNode.FullName, RowIndex)

                        mUtil.InsertTextCellInWorksheet(enumSourceWorksheetColumns.csType, RowIndex, SourceSheet, "Text")
                        mUtil.InsertTextCellInWorksheet(enumSourceWorksheetColumns.csComponent, RowIndex, SourceSheet, NextComponent.ComponentName)
                        ' The name written here is read back on import either as a plain number,
                        ' as "name+number", as text ending in a space and a number, or as a bare
                        ' name.
                        mUtil.InsertTextCellInWorksheet(enumSourceWorksheetColumns.csName, RowIndex, SourceSheet, NextNode.Name)
                        mUtil.InsertNumericCellInWorksheet(enumSourceWorksheetColumns.csOldStringID, RowIndex, SourceSheet, NextNode.StringId)
                        mUtil.InsertNumericCellInWorksheet(enumSourceWorksheetColumns.csNewStringID, RowIndex, SourceSheet, NextNode.StringId)

                        If ExportNonSelectedTexts Then
                            CellX = mUtil.InsertCellInWorksheet(enumSourceWorksheetColumns.csSelected, RowIndex, SourceSheet)
                            If IsEnabled(NextNode.NodeType) Then
                                CellX.CellValue = New CellValue("x")
                            Else
                                CellX.CellValue = New CellValue("")
                            End If
                            CellX.DataType = CellValues.String
                            CellX.StyleIndex = mUtil.CellFormat_LanguageText
                        End If

                        ' Same per-language text choice as in ExportControls: translation, then
                        ' fallback translation, then the original text when fallback is on.
                        For Each NextLanguage In SelectedLanguageList
                            ColIndex = NextLanguage.ExcelColumn
                            Dim TextString As String = String.Empty
                            If IsEnabled(NextNode.NodeType) Then
                                Dim TextInfo As ITranslation = MLProject.TranslationStore.TranslationForIDAndLang(NextNode.StringId, NextLanguage.IetfTag)
                                If TextInfo Is Nothing AndAlso UseResourceFallback AndAlso NextLanguage.FallbackIetfTag.Length > 0 Then
                                    TextInfo = MLProject.TranslationStore.TranslationForIDAndLang(NextNode.StringId, NextLanguage.FallbackIetfTag)
                                End If

                                If TextInfo IsNot Nothing OrElse UseResourceFallback Then
                                    'Export the translated text also with the Fallback Language and when ExportSelectedTextsOnly is active. In the latter case
                                    'clear the source code, so the source code can be used in a translation service and at import the status can be set 
                                    If TextInfo IsNot Nothing Then
                                        TextString = TextInfo.Text
                                    Else
                                        TextString = NextNode.OriginalText
                                    End If
                                End If
                            Else
                                TextString = NextNode.OriginalText
                            End If
                            Log("Cell ({0},{1}) = {2}", RowIndex, ColIndex, TextString)
                            CellX = mUtil.InsertCellInWorksheet(ColIndex, RowIndex, SourceSheet)
                            CellX.CellValue = New CellValue(TextString)
                            CellX.DataType = CellValues.String
                            CellX.StyleIndex = mUtil.CellFormat_LanguageText
                        Next

                        'Insert the comment (usually a note that the text is empty, copied or translated). They come from OnlySelectedTexts. They are 
                        'for information to the translator who edits the workbook. Other external applications should ignore the comments.
                        Dim StringInfo As IStringID = MLProject.TranslationStore.GetStringID(NextNode.StringId)
                        Dim CommentString As String = If(StringInfo?.Comment, "")
                        mUtil.InsertTextCellInWorksheetWithFormat(InsertLangCol, RowIndex, SourceSheet, CommentString, mUtil.CellFormat_CommentText)

                        RowIndex += 1
                    Next
                End If

                ListIndex += 1
                RaiseEvent ProgressValue(ListIndex)
            Next
        End If

        ' Drops the merge list when no component header was written.
        If Not MergeCellsX.HasChildren Then
            SourceSheet.RemoveAllChildren(Of MergeCells)
        End If
    End Sub

    ''' <summary>
    ''' Forwards the delegated exporter's and importer's progress events unchanged, so callers see a
    ''' single progress stream.
    ''' </summary>
    Private Sub SimpleExcelImport_ProgressInit(Value As Integer, Max As Integer) Handles SimpleExcelImport.ProgressInit
        RaiseEvent ProgressInit(Value, Max)
    End Sub

    Private Sub SimpleExcelImport_ProgressText(Text As String) Handles SimpleExcelImport.ProgressText
        RaiseEvent ProgressText(Text)
    End Sub

    Private Sub SimpleExcelImport_ProgressValue(Value As Integer) Handles SimpleExcelImport.ProgressValue
        RaiseEvent ProgressValue(Value)
    End Sub

    ''' <summary>
    ''' Imports in a fixed order: the texts sheet through the simple format first, then the controls
    ''' sheet, then the source sheet. Only the texts-sheet step uses the language list,
    ''' update-status flag and original-ID map. The other two steps only reconcile string IDs and
    ''' selection. The three sheets are located by code name, as in CheckWorkbookFormat.
    ''' </summary>
    Public Async Function ImportFromWorkbook(MLProject As ProjectInfoEx, ExlBookPart As WorkbookPart,
                                             UpdateStatusOfAllTexts As Boolean, UseEscapeSequences As Boolean,
                                             LanguageList As List(Of clsImportLangListItem), LangAdded As Ref(Of Boolean),
                                             OrigIDsForProject As OrderedMultiDictionary(Of String, Integer)) As Task Implements ifSpreadsheet.ImportFromWorkbook
        Log("Excel import")
        Dim ControlsSheet As WorksheetPart = ExlBookPart.WorksheetParts.FirstOrDefault(Function(s) s.Worksheet?.SheetProperties?.CodeName = "VBAControls")
        Dim SourceSheet As WorksheetPart = ExlBookPart.WorksheetParts.FirstOrDefault(Function(s) s.Worksheet?.SheetProperties?.CodeName = "VBASource")
        Dim TextsSheet As WorksheetPart = ExlBookPart.WorksheetParts.FirstOrDefault(Function(s) s.Worksheet?.SheetProperties?.CodeName = "VBATexts")
        SimpleExcelImport = New clsOpenXmlSimpleFormat
        Await SimpleExcelImport.ImportFromWorksheet(MLProject, ExlBookPart, TextsSheet, UpdateStatusOfAllTexts, UseEscapeSequences, LanguageList, LangAdded, OrigIDsForProject)
        SimpleExcelImport = Nothing

        Await ImportFromControlsWorksheet(MLProject, ExlBookPart, ControlsSheet)
        Await ImportFromSourceWorksheet(MLProject, ExlBookPart, SourceSheet)
        RaiseEvent ProgressText(ml_string(337, "Import complete"))
    End Function

    ''' <summary>
    ''' Single-sheet import only yields briefly. This format imports through ImportFromWorkbook.
    ''' </summary>
    Public Async Function ImportFromWorksheet(MLProject As ProjectInfoEx, Book As WorkbookPart, Sheet As WorksheetPart,
                                              UpdateStatusOfAllTexts As Boolean, UseEscapeSequences As Boolean,
                                              LanguageList As List(Of clsImportLangListItem), LangAdded As Ref(Of Boolean),
                                              OrigIDsForProject As OrderedMultiDictionary(Of String, Integer)) As Task Implements ifSpreadsheet.ImportFromWorksheet
        Await WaitABit()
    End Function


    ''' <summary>
    ''' Copies the template to the destination with an .xlsm extension, overwriting any existing
    ''' file, and opens the copy for editing. If a code-named sheet is missing, it shows a message
    ''' and writes nothing. Otherwise it renames the sheet tabs, makes the three data sheets
    ''' VeryHidden, which Excel's own unhide command cannot reveal, and leaves the welcome sheet
    ''' visible. It then writes all three data sheets and saves. The document is closed in the
    ''' Finally block whatever happens after opening.
    ''' </summary>
    Public Async Function ExportToWorksheet(MLProject As ProjectInfoEx, DestinationFile As String, WorksheetName As String, UseResourceFallback As Boolean, OnlySelectedStatus As Boolean, UseBackgroundColour As Boolean, UseEscapeSequences As Boolean, ExportNonSelectedTexts As Boolean) As Task(Of Boolean) Implements ifSpreadsheet.ExportToWorksheet
        Dim ExlDocument As SpreadsheetDocument
        Dim ExlBookPart As WorkbookPart = Nothing
        Dim Workbook As Workbook = Nothing
        Dim ControlsSheetRef As Sheet = Nothing
        Dim SourceSheetRef As Sheet = Nothing
        Dim TextsSheetRef As Sheet = Nothing
        Dim WelcomeSheetRef As Sheet = Nothing

        Dim ControlsSheet As WorksheetPart = Nothing
        Dim SourceSheet As WorksheetPart = Nothing
        Dim TextsSheet As WorksheetPart = Nothing
        Dim WelcomeSheet As WorksheetPart = Nothing

        Dim ControlsWorksheet As Worksheet = Nothing
        Dim SourceWorksheet As Worksheet = Nothing
        Dim TextsWorksheet As Worksheet = Nothing

        Log("Excel 3 worksheet export started")

        ' IDs in use in the project. This is the full export set unless OnlySelectedStatus narrows
        ' it below.
        Dim ExportExcelIDs As List(Of Integer) = ListOfUsedIDs(MLProject)

        Dim TemplateFileName As String = New TemplateFiles().ExcelTemplate
        ' The template is looked up under its .xlsm name because the export relies on the
        ' macro-enabled copy.
        TemplateFileName = IO.Path.ChangeExtension(TemplateFileName, ".xlsm")
        If TemplateFileName.IsNullOrEmpty Then
            Await ErrorMessageService.ShowMessageAsync(ml_string(518, "No template file for Excel export.") & vbCrLf & ml_string(519, "You can configure the location of the template via the Multi-Language for Visual Studio settings dialog."))
        ElseIf Not IO.File.Exists(TemplateFileName) Then
            Await ErrorMessageService.ShowMessageAsync("Template file for Excel Export missing." & vbCrLf & ml_string(519, "You can configure the location of the template via the Multi-Language for Visual Studio settings dialog."))
        Else
            Log("Copy Excel worksheet from template")
            ' The destination extension is forced to .xlsm to match the copied template's content.
            DestinationFile = IO.Path.ChangeExtension(DestinationFile, ".xlsm")
            IO.File.Copy(TemplateFileName, DestinationFile, True)
            ExlDocument = SpreadsheetDocument.Open(DestinationFile, True, New OpenSettings With {.RelationshipErrorHandlerFactory = Function(package) New UriRelationshipErrorHandler()})
            Try

            ExlBookPart = ExlDocument.WorkbookPart
            Workbook = ExlBookPart.Workbook

            ControlsSheet = ExlBookPart.WorksheetParts.FirstOrDefault(Function(s) s.Worksheet?.SheetProperties?.CodeName = "VBAControls")
            SourceSheet = ExlBookPart.WorksheetParts.FirstOrDefault(Function(s) s.Worksheet?.SheetProperties?.CodeName = "VBASource")
            TextsSheet = ExlBookPart.WorksheetParts.FirstOrDefault(Function(s) s.Worksheet?.SheetProperties?.CodeName = "VBATexts")
            WelcomeSheet = ExlBookPart.WorksheetParts.FirstOrDefault(Function(s) s.Worksheet?.SheetProperties?.CodeName = "WelcomePage")
            If ControlsSheet Is Nothing Then
                Await ErrorMessageService.ShowMessageAsync(ml_string(520, "Controls worksheet (CodeName=""VBAControls"") not found in Excel template"))
            ElseIf SourceSheet Is Nothing Then
                Await ErrorMessageService.ShowMessageAsync(ml_string(521, "Source code worksheet (CodeName=""VBASource"") not found in Excel template"))
            ElseIf TextsSheet Is Nothing Then
                Await ErrorMessageService.ShowMessageAsync(ml_string(522, "Texts worksheet (CodeName=""VBATexts"") not found in Excel template"))
            ElseIf WelcomeSheet Is Nothing Then
                Await ErrorMessageService.ShowMessageAsync("Welcome worksheet (CodeName=""WelcomePage"") not found in Excel template")
            Else
                ' Maps each sheet part to its Sheet entry in the workbook through the relationship
                ' ID, because the tab name and visibility live on that entry, not on the part.
                Dim Id As String = ExlBookPart.GetIdOfPart(ControlsSheet)
                ControlsSheetRef = Workbook.Descendants(Of Sheet).FirstOrDefault(Function(s) s.Id = Id)
                If ControlsSheetRef IsNot Nothing Then
                    ControlsSheetRef.Name = "Controls"
                    ControlsSheetRef.State = SheetStateValues.VeryHidden
                End If

                Id = ExlBookPart.GetIdOfPart(SourceSheet)
                SourceSheetRef = Workbook.Descendants(Of Sheet).FirstOrDefault(Function(s) s.Id = Id)
                If SourceSheetRef IsNot Nothing Then
                    SourceSheetRef.Name = "Source Code"
                    SourceSheetRef.State = SheetStateValues.VeryHidden
                End If

                Id = ExlBookPart.GetIdOfPart(TextsSheet)
                TextsSheetRef = Workbook.Descendants(Of Sheet).FirstOrDefault(Function(s) s.Id = Id)
                If TextsSheetRef IsNot Nothing Then
                    TextsSheetRef.Name = "Texts"
                    TextsSheetRef.State = SheetStateValues.VeryHidden
                End If

                Id = ExlBookPart.GetIdOfPart(WelcomeSheet)
                WelcomeSheetRef = Workbook.Descendants(Of Sheet).FirstOrDefault(Function(s) s.Id = Id)
                If WelcomeSheetRef IsNot Nothing Then
                    WelcomeSheetRef.Name = "Macros"
                    WelcomeSheetRef.State = SheetStateValues.Visible
                End If

                ' The style sheet is created before any cells are written, since the cell writers
                ' use its CellFormat indices.
                mUtil.CreateStyleSheet(ExlBookPart)

                ControlsWorksheet = ControlsSheet.Worksheet
                SourceWorksheet = SourceSheet.Worksheet
                TextsWorksheet = TextsSheet.Worksheet

                ' With OnlySelectedStatus, only IDs still untranslated in languages that are both
                ' selected and filtered are exported.
                If OnlySelectedStatus Then
                    Dim SelectedLanguageTags As New List(Of String)
                    For Each Lang In MLProject.Languages
                        If Lang.Selected AndAlso Lang.Filtered Then
                            SelectedLanguageTags.Add(Lang.IetfTag)
                        End If
                    Next
                    mExportedIDs = ListOfUntranslatedIds(MLProject.TranslationStore, ExportExcelIDs, SelectedLanguageTags)
                Else
                    mExportedIDs = ExportExcelIDs
                End If

                ' Both sheet writers run after mExportedIDs is set, because they read it when
                ' non-selected texts are excluded.
                ExportControls(MLProject, ControlsWorksheet, UseResourceFallback, ExportNonSelectedTexts)

                ExportSource(MLProject, SourceWorksheet, UseResourceFallback, ExportNonSelectedTexts)

                ' The texts sheet is written by the simple format without IETF tag output. It
                ' reuses this mUtil so its cells use the styles created above. It is assigned to
                ' the WithEvents field to forward progress.
                Dim SimpleExcel As New clsOpenXmlSimpleFormat
                SimpleExcel.ExportIetfTag = False
                SimpleExcel.Util = mUtil
                SimpleExcelImport = SimpleExcel
                SimpleExcelImport.ExportToOpenWorkbook(MLProject, TextsSheet, UseResourceFallback, OnlySelectedStatus, UseBackgroundColour, UseEscapeSequences)

                ' The texts sheet receives the same protection settings as the other two data
                ' sheets.
                Dim SheetProtect = TextsWorksheet.GetFirstChild(Of SheetProtection)
                If SheetProtect Is Nothing Then
                    SheetProtect = New SheetProtection
                    Dim PageMarginsX = TextsWorksheet.GetFirstChild(Of PageMargins)
                    TextsWorksheet.InsertBefore(SheetProtect, PageMarginsX)
                End If
                SheetProtect.Sheet = True
                SheetProtect.Objects = True
                SheetProtect.Scenarios = True

                SimpleExcelImport = Nothing

                ' Save the spreadsheet
                Workbook.Save()

            End If
            Finally
                ExlDocument.Close()
            End Try
        End If
        Return True
    End Function

    ''' <summary>
    ''' Scans the controls sheet from row 3 until the first row with an empty Type cell. Component
    ''' header rows are passed over because their Type is "Component". For "Text" and "HtmlText"
    ''' rows, a changed New ID, or a changed Selected mark when that column exists, is applied to
    ''' the matching node through the controls tool window.
    ''' </summary>
    Private Async Function ImportFromControlsWorksheet(MLProject As ProjectInfoEx, Book As WorkbookPart, ControlsSheet As WorksheetPart) As Task
        Dim ScriptEditChanged As Boolean = False
        Dim ProperyChanged As clsLanguageGridRow
        Dim OldStringID As Integer
        Dim NewStringID As Integer
        Dim Nodes As List(Of clsLanguageGridRow)
        Dim RowIndex As Integer
        Dim IName As String
        Dim TextString As String

        Log("Looking for modified string IDs in the Controls worksheet")
        RaiseEvent ProgressText(ml_string(529, "Looking for changed StringIDs in controls worksheet"))

        ' If row 1 of column 6 reads "Selected" (compared case-insensitively), the workbook was
        ' exported with non-selected texts, and selection changes are honoured.
        If String.Compare(mUtil.GetStringFromCell(enumControlsWorksheetColumns.csSelected, 1, Book, ControlsSheet), "Selected", True) = 0 Then
            ScriptEditChanged = True
        End If

        RowIndex = 3
        Do
            TextString = mUtil.GetStringFromCell(enumControlsWorksheetColumns.csType, RowIndex, Book, ControlsSheet)
            If String.Compare(TextString, "Text", True) = 0 Or String.Compare(TextString, "HtmlText", True) = 0 Then
                Dim OldIdText = mUtil.GetStringFromCell(enumControlsWorksheetColumns.csOldStringID, RowIndex, Book, ControlsSheet)
                Dim NewIdText = mUtil.GetStringFromCell(enumControlsWorksheetColumns.csNewStringID, RowIndex, Book, ControlsSheet)
                ' An ID cell that does not parse as an integer leaves the value at 0.
                Integer.TryParse(OldIdText, OldStringID)
                Integer.TryParse(NewIdText, NewStringID)

                Dim NewBecomesTrans As Boolean = False
                Dim NowRemoved As Boolean = False

                Dim StringChanged As Boolean = NewStringID <> OldStringID
                If ScriptEditChanged Then

                    Dim NowSelected As Boolean = mUtil.GetStringFromCell(enumControlsWorksheetColumns.csSelected, RowIndex, Book, ControlsSheet).Trim().HasContent()
                    ' A row counts as previously selected unless its Old ID is -1. For example,
                    ' Old ID -1 with "x" now in Selected marks the text as newly selected. Old ID
                    ' 42 with a blank Selected cell marks it as removed.
                    Dim WasSelected As Boolean = OldStringID <> -1
                    If Not WasSelected AndAlso NowSelected Then
                        NewBecomesTrans = True
                    ElseIf WasSelected AndAlso Not NowSelected Then
                        NowRemoved = True
                    End If
                End If

                If StringChanged OrElse NewBecomesTrans OrElse NowRemoved Then

                    Dim ComponentName As String = mUtil.GetStringFromCell(enumControlsWorksheetColumns.csComponent, RowIndex, Book, ControlsSheet)
                    IName = mUtil.GetStringFromCell(enumControlsWorksheetColumns.csName, RowIndex, Book, ControlsSheet)

                    Log("Modified ID found at line {0}, Component {1}, Name {2}", RowIndex, ComponentName, IName)

                    ' "Script:" rows carry the script line after the seven-character prefix. A
                    ' non-numeric remainder skips the row.
                    If IName.StartsWith("Script:") Then
                        Dim Line As Integer
                        If Integer.TryParse(IName.Substring(7), Line) Then
                            Await UpdateStringIdForScript(MLProject, OldStringID, NewStringID, ComponentName, Line, NewBecomesTrans, NowRemoved)
                        End If
                    Else
                        ' Other rows are resolved by the component's internal name, then by the
                        ' property's full name anywhere below it. Rows matching neither are
                        ' ignored.
                        Dim ComponentX As clsLanguageGridRow = FindComponentInControlsTreeByInternalName(MLProject, ComponentName)
                        If ComponentX IsNot Nothing Then

                            ProperyChanged = FindNodeWithFullNameRecursive(ComponentX.Nodes, IName)
                            If ProperyChanged IsNot Nothing Then

                                Log("Property located in controls grid at index {0}", ProperyChanged.VirtualIndex)

                                Nodes = New List(Of clsLanguageGridRow) From {ProperyChanged}
                                ' The select and deselect calls differ for web projects and other
                                ' projects. A removed text is only deselected, while a newly
                                ' selected one is selected before its ID is updated.
                                If NowRemoved Then
                                    If MLProject.WebProject Then
                                        Await controlToolWindow.SelectOrDeselectHtmlNodesAsync(MLProject, False, Nodes)
                                    Else
                                        Await controlToolWindow.SelectOrDeselectControlsNodesAsync(MLProject, False, Nodes)
                                    End If
                                Else
                                    If NewBecomesTrans Then
                                        If MLProject.WebProject Then
                                            Await controlToolWindow.SelectOrDeselectHtmlNodesAsync(MLProject, True, Nodes)
                                        Else
                                            Await controlToolWindow.SelectOrDeselectControlsNodesAsync(MLProject, True, Nodes)
                                        End If
                                    End If

                                    ' The ID is written only when the node does not already carry
                                    ' the New ID, so importing the same workbook twice changes
                                    ' nothing the second time.
                                    If ProperyChanged.StringId <> NewStringID Then
                                        Await controlToolWindow.UpdateStringIdsInPropertiesForNodesAsync(Nodes, NewStringID)
                                    Else
                                        Log("New ID already used. Excel file probably imported twice.")
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

            End If

            RowIndex += 1
        Loop Until String.IsNullOrEmpty(TextString)
    End Function


    ''' <summary>
    ''' Same scan and change detection as the controls sheet, but only "Text" rows count. The Name
    ''' column decides the target. A plain number is a position in the component. "name+N" is
    ''' element name plus position N. Text ending in a space and digits is a piece at that position.
    ''' Anything else is an element name with position 0.
    ''' </summary>
    Private Async Function ImportFromSourceWorksheet(MLProject As ProjectInfoEx, Book As WorkbookPart, SourceSheet As WorksheetPart) As Task
        Dim ScriptEditChanged As Boolean = False
        Dim NewStringID As Integer
        Dim RowIndex As Integer
        Dim TextString As String

        Log("Looking for modified string IDs in the Source Code worksheet")
        RaiseEvent ProgressText(ml_string(530, "Looking for changed StringIDs in source code worksheet"))

        ' As on the controls sheet, a "Selected" header in column 6 enables selection-change
        ' handling.
        If String.Compare(mUtil.GetStringFromCell(enumSourceWorksheetColumns.csSelected, 1, Book, SourceSheet), "Selected", True) = 0 Then
            ScriptEditChanged = True
        End If

        RowIndex = 3
        Do
            TextString = mUtil.GetStringFromCell(enumSourceWorksheetColumns.csType, RowIndex, Book, SourceSheet)
            If String.Compare(TextString, "Text", True) = 0 Then
                Dim OldStringID As Integer
                Dim OldIdText = mUtil.GetStringFromCell(enumSourceWorksheetColumns.csOldStringID, RowIndex, Book, SourceSheet)
                Dim NewIdText = mUtil.GetStringFromCell(enumSourceWorksheetColumns.csNewStringID, RowIndex, Book, SourceSheet)
                Integer.TryParse(OldIdText, OldStringID)
                Integer.TryParse(NewIdText, NewStringID)

                Dim NewBecomesTrans As Boolean = False
                Dim NowRemoved As Boolean = False

                'No need to import anything if the New ID was not the old New ID 
                Dim StringChanged As Boolean = NewStringID <> OldStringID
                If ScriptEditChanged Then

                    Dim NowSelected As Boolean = mUtil.GetStringFromCell(enumSourceWorksheetColumns.csSelected, RowIndex, Book, SourceSheet).Trim().HasContent()
                    Dim WasSelected As Boolean = OldStringID <> -1
                    If Not WasSelected AndAlso NowSelected Then
                        NewBecomesTrans = True
                    ElseIf WasSelected AndAlso Not NowSelected Then
                        NowRemoved = True
                    End If
                End If

                If StringChanged OrElse NewBecomesTrans OrElse NowRemoved Then

                    Dim FullName As String = Nothing
                    Dim XPos As Integer
                    Dim Component = mUtil.GetStringFromCell(enumSourceWorksheetColumns.csComponent, RowIndex, Book, SourceSheet)
                    Dim IName = mUtil.GetStringFromCell(enumSourceWorksheetColumns.csName, RowIndex, Book, SourceSheet)

                    ' Example: a Name of "17" updates the text at position 17 of the component.
                    If Integer.TryParse(IName, XPos) = True Then
                        'Check for modification in an existing sentence at Row n, Column m
                        Await UpdateStringIdForSource(MLProject, OldStringID, NewStringID, Component, XPos, NewBecomesTrans, NowRemoved)
                    Else
                        ' Not anchored, so the first "+digits" preceded by non-space characters is
                        ' used. For example, "Label1+2" gives the name "Label1" and position 2.
                        Dim regex As New System.Text.RegularExpressions.Regex("([^ ]*)\+([0-9]+)")
                        Dim match = regex.Match(IName)
                        If match.Success Then
                            'This is a line that is translated and it's the last element of a sentence that was saved by the same ID multiple times. 
                            'E.g. the field is a WCF and all simple sentence pieces were saved successively with the same ID.
                            'No user modification possible for the pieces, but the last, that represents actually the field with all the old pieces when the ExcelWorkbook was created.
                            FullName = match.Groups(1).Value
                            ' CInt gets only the digits captured by the pattern.
                            XPos = CInt(match.Groups(2).Value)
                            Await UpdateStringIdForSourceElement(MLProject, OldStringID, NewStringID, Component, FullName, XPos, NewBecomesTrans, NowRemoved)
                        Else
                            ' The greedy prefix makes the pattern take the digits after the last
                            ' space that is followed by digits. For example, "Piece 4" gives
                            ' position 4.
                            Dim pieceRegex As New System.Text.RegularExpressions.Regex(".* ([0-9]+)")
                            Dim pieceMatch = pieceRegex.Match(IName)
                            If pieceMatch.Success Then
                                'This is a translated WCF piece. Hopefully this doesn't affect already translated multi-piece sentences.
                                XPos = CInt(pieceMatch.Groups(1).Value)
                                Await UpdateStringIdForSource(MLProject, OldStringID, NewStringID, Component, XPos, NewBecomesTrans, NowRemoved)
                            Else
                                ' A name without a position is matched as a whole element, with
                                ' surrounding spaces trimmed.
                                FullName = IName.Trim
                                XPos = 0
                                Await UpdateStringIdForSourceElement(MLProject, OldStringID, NewStringID, Component, FullName, XPos, NewBecomesTrans, NowRemoved)
                            End If
                        End If
                    End If
                End If
            End If

            RowIndex += 1
        Loop Until String.IsNullOrEmpty(TextString)

    End Function

    ''' <summary>
    ''' Fixed column positions on the controls sheet. csNextColumn and csSelected are both 6 because
    ''' the optional Selected column, when present, takes the first free column.
    ''' </summary>
    Private Enum enumControlsWorksheetColumns
        csType = 1
        csComponent = 2
        csName = 3
        csOldStringID = 4
        csNewStringID = 5
        csNextColumn = 6
        csSelected = 6
    End Enum

    ''' <summary>
    ''' Same positions for the source sheet, so both sheets share one layout and the same import
    ''' reading.
    ''' </summary>
    Private Enum enumSourceWorksheetColumns
        csType = 1
        csComponent = 2
        csName = 3
        csOldStringID = 4
        csNewStringID = 5
        csNextColumn = 6
        csSelected = 6
    End Enum

    ''' <summary>
    ''' One entry per exported language: its sheet column, its tag, and the tag used when fallback
    ''' text is needed.
    ''' </summary>
    Private Structure typeSelectedLanguage
        Dim ExcelColumn As Integer
        Dim IetfTag As String
        Dim FallbackIetfTag As String
    End Structure

End Class
