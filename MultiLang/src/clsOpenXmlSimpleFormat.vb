' Reads and writes translation texts in a single-worksheet layout through the Open XML SDK: two
' header lines carry language names and, below them, either IETF tags or numeric locale IDs;
' column 1 holds numeric string IDs from the first data row down; each language has its own
' column; a comment column follows the last language. CheckWorksheetFormat decides whether a sheet
' has this layout, and GetLanguagesFromWorksheet turns its header into a list of language columns.
' ImportFromWorksheet stores the selected columns into the project's translation store, and
' ExportToWorksheet/ExportToOpenWorkbook write the sheet. All cell access goes through the shared
' mUtil helper, and progress is reported through the three Progress events. The workbook-level
' members report no support.
Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports MultiLangProject
Imports Wintellect.PowerCollections

Imports DocumentFormat.OpenXml
Imports DocumentFormat.OpenXml.Packaging
Imports DocumentFormat.OpenXml.Spreadsheet

Partial Class clsOpenXmlSimpleFormat
	Implements ifSpreadsheet

#Region "Spreadsheet Export"

	''' <summary>
	''' Read only by the export, to choose what goes into the second header line; the import accepts
	''' either form.
	''' </summary>
	Private mExportIetfTag As Boolean = True 'If True: IETF Tag is exported, Lang ID if false

	''' <summary>
	''' Every cell read and write, the table-size scan and the export cell formats come from this
	''' helper, so replacing it through Util changes all of them.
	''' </summary>
	Private mUtil As clsOpenXmlUtil

	Friend Property ExportIetfTag() As Boolean
		Get
			Return mExportIetfTag
		End Get
		Set(ByVal Value As Boolean)
			mExportIetfTag = Value
		End Set
	End Property

	Friend Property Util() As clsOpenXmlUtil
		Get
			Return mUtil
		End Get
		Set(ByVal Value As clsOpenXmlUtil)
			mUtil = Value
		End Set
	End Property

	Public Sub New()
		mUtil = New clsOpenXmlUtil
	End Sub

#Region "Import to Spreadsheet"

	Public Event ProgressText(ByVal Text As String) Implements ifSpreadsheet.ProgressText
	Public Event ProgressInit(ByVal Offset As Integer, ByVal MaxValue As Integer) Implements ifSpreadsheet.ProgressInit
	Public Event ProgressValue(ByVal Value As Integer) Implements ifSpreadsheet.ProgressValue

	''' <summary>
	''' This format handles exactly one worksheet of one project.
	''' </summary>
	Public ReadOnly Property MultipleWorksheet() As Boolean Implements ifSpreadsheet.MultipleWorksheet
		Get
			Return False
		End Get
	End Property

	Public ReadOnly Property MultipleProject() As Boolean Implements ifSpreadsheet.MultipleProject
		Get
			Return False
		End Get
	End Property

	''' <summary>
	''' Localised display name, with "Simple" as the fallback text.
	''' </summary>
	Public ReadOnly Property Name() As String Implements ifSpreadsheet.Name
		Get
			Return MLString.ml_string(1540, "Simple")
		End Get
	End Property


	''' <summary>
	''' Classifies a header line by its first non-empty language cell: ltLocaleId when it parses as
	''' an integer, ltIetfTag when it names a known culture.
	''' </summary>
	Private Enum enumLineType
		ltUnknown
		ltLocaleId
		ltIetfTag
	End Enum

#Region "Check Open Workbook (Format)"

	''' <summary>
	''' Works in two passes: column 1 must contain a run of numeric string IDs, and some header line
	''' above that run must hold a recognisable language line.
	''' </summary>
	Public Function CheckWorksheetFormat(ByVal ExlBookPart As WorkbookPart, ByVal ExlSheetPart As WorksheetPart) As Boolean Implements ifSpreadsheet.CheckWorksheetFormat

		Dim aWorksheet As Worksheet = Nothing
		Dim StringIdColumn As Integer = Nothing
		Dim MaxLineToScan As Integer = Nothing
		Dim IsSimpleFormat As Boolean = True
		Dim CheckPassed As Boolean = False

		If Not ExlSheetPart Is Nothing Then
			aWorksheet = ExlSheetPart.Worksheet
		End If

		' Supplies the last column (StringIdColumn) and row count (MaxLineToScan) that bound both
		' scans below.
		mUtil.CalculateDataTableSize(aWorksheet, StringIdColumn, MaxLineToScan)

		'First check the first column if it only contains numbers
		Dim aCellContent As String
		Dim LineNumber As Integer
		Dim StringIdLineStart As Integer = 0

		' Blank cells are skipped, and non-numeric cells before the first ID are allowed. Example:
		' column 1 = "", "Title", 7, 8, "x" gives StringIdLineStart = 3 and then fails at row 5.
		For i As Integer = 1 To MaxLineToScan
			aCellContent = mUtil.GetStringFromCell(1, i, ExlBookPart, ExlSheetPart)
			If aCellContent.HasRealContent Then
				Dim IsNumber As Boolean = Integer.TryParse(aCellContent, LineNumber)
				If StringIdLineStart = 0 Then
					If IsNumber Then
						StringIdLineStart = i
					End If
				ElseIf Not IsNumber Then
					'No Number in first column
					IsSimpleFormat = False
					Exit For
				End If
			End If
		Next

		' A sheet with no numeric ID in column 1 at all is not in this format.
		If IsSimpleFormat AndAlso StringIdLineStart = 0 Then
			IsSimpleFormat = False
		End If

		If IsSimpleFormat Then

			' Only the header lines above the first ID row are examined.
			For LineIndex As Integer = 1 To StringIdLineStart - 1
				Dim aLineType As enumLineType = enumLineType.ltUnknown
				Dim SectionFound As Boolean = True
				For IDColumn As Integer = 2 To StringIdColumn
					aCellContent = mUtil.GetStringFromCell(IDColumn, LineIndex, ExlBookPart, ExlSheetPart)

					If aCellContent.HasContent Then
						' A cell reading "Project" in any case marks a line of another layout, so
						' that line can never pass.
						If String.Compare(aCellContent.Trim(), "Project", True) = 0 Then
							SectionFound = False
							Exit For
						Else

							' Only the first non-empty cell decides the line type; once it is set,
							' Continue For skips the remaining cells of the line.
							Select Case aLineType
								Case enumLineType.ltUnknown
									'look for first column
								Case enumLineType.ltLocaleId
									Continue For
								Case enumLineType.ltIetfTag
									Continue For
								Case Else
									Continue For
							End Select

							Dim aLangID As Integer
							' A numeric cell marks a locale ID line. Otherwise GetCultureInfo
							' throws for unknown names, the exception is swallowed, and the line
							' stays ltUnknown.
							If Integer.TryParse(aCellContent, aLangID) Then
								aLineType = enumLineType.ltLocaleId

							Else
								Dim aCultureInfo As System.Globalization.CultureInfo
								Try
									aCultureInfo = System.Globalization.CultureInfo.GetCultureInfo(aCellContent)

								Catch ex As Exception
									aCultureInfo = Nothing

								End Try
								If Not aCultureInfo Is Nothing Then
									aLineType = enumLineType.ltIetfTag

								End If
							End If
						End If
					End If

				Next
				' The check passes as soon as one header line qualifies.
				If SectionFound AndAlso aLineType <> enumLineType.ltUnknown Then
					CheckPassed = True
					Exit For
				End If
			Next

		End If

		Return CheckPassed

	End Function

	''' <summary>
	''' Walks the header lines until column 1 holds a number and returns one item per recognised
	''' language cell. Nothing is returned when no line is recognised.
	''' </summary>
	Public Function GetLanguagesFromWorksheet(ByVal MLProject As ProjectInfoEx, ByVal ExlBookPart As WorkbookPart, ByVal ExlSheetPart As WorksheetPart) As List(Of clsImportLangListItem) Implements ifSpreadsheet.GetLanguagesFromWorksheet

		Dim aWorksheet As Worksheet = Nothing

		If Not ExlSheetPart Is Nothing Then
			aWorksheet = ExlSheetPart.Worksheet
		End If

		Dim LangList As List(Of clsImportLangListItem) = Nothing
		Dim StringIdColumn As Integer = Nothing
		Dim MaxLineToScan As Integer = Nothing
		mUtil.CalculateDataTableSize(aWorksheet, StringIdColumn, MaxLineToScan)

		'First column only contains numbers
		Dim StringId As Integer
		' The first row whose column 1 parses as an integer is the first data row and ends the
		' header.
		For LineIndex As Integer = 1 To MaxLineToScan
			Dim CellContent As String = mUtil.GetStringFromCell(1, LineIndex, ExlBookPart, ExlSheetPart)
			If Integer.TryParse(CellContent, StringId) Then
				' first column is a number: end of the header lines
				Exit For
			Else


				' Each line is classified again. A line that classifies starts a fresh LangList,
				' so an earlier locale ID line's list is replaced. An IETF tag line ends the scan
				' after it is read.
				Dim aLineType As enumLineType = enumLineType.ltUnknown
				For IDColumn As Integer = 2 To StringIdColumn
					Dim LangID As Integer = 0
					Dim LineCulture As System.Globalization.CultureInfo = Nothing

					CellContent = mUtil.GetStringFromCell(IDColumn, LineIndex, ExlBookPart, ExlSheetPart)
					If Not String.IsNullOrWhiteSpace(CellContent) Then

						Select Case aLineType
							Case enumLineType.ltUnknown
								'look for first column
								If Integer.TryParse(CellContent, LangID) Then
									'first line only numbers
									'seems to be (Lang_ID, Text1, Text2, ...)

									Try
										' New CultureInfo throws for unknown locale IDs; such a
										' cell is skipped, and the line stays ltUnknown until a
										' later cell succeeds.
										LineCulture = New System.Globalization.CultureInfo(LangID)
										LangList = New List(Of clsImportLangListItem)
										aLineType = enumLineType.ltLocaleId
									Catch ex As Exception
									End Try
								Else
									'normal  (Language, Text1, Text2, ...)

									Try
										LineCulture = System.Globalization.CultureInfo.GetCultureInfo(CellContent)
										LangList = New List(Of clsImportLangListItem)
										aLineType = enumLineType.ltIetfTag
									Catch ex As Exception
									End Try
								End If
							' Once the line type is known, later cells are parsed the same way,
							' and cells that fail to parse are simply left out.
							Case enumLineType.ltLocaleId
								If Integer.TryParse(CellContent, LangID) Then
									Try
										LineCulture = New System.Globalization.CultureInfo(LangID)
									Catch ex As Exception
									End Try
								End If
							Case enumLineType.ltIetfTag
								Try
									LineCulture = System.Globalization.CultureInfo.GetCultureInfo(CellContent)
								Catch ex As Exception
								End Try
						End Select

						If Not LineCulture Is Nothing Then
							' Each item records the culture, whether the project already holds it
							' (matched by IETF tag), and the sheet column IDColumn.
							Dim aImportLangListItem = New clsImportLangListItem(LineCulture, ProjectInfoExtensions.Languages(MLProject).ExistsByIetfTag(LineCulture.Name), IDColumn)
							' The original language is listed but starts deselected.
							If ProjectInfoExtensions.IsOriginalLanguage(MLProject, LineCulture) Then
								aImportLangListItem.Selected = False
							End If
							LangList.Add(aImportLangListItem)
						End If
					End If
				Next
				If aLineType = enumLineType.ltIetfTag Then
					Exit For
				End If
			End If
		Next
		Return LangList

	End Function

#End Region

#Region "Worksheet Export"

	''' <summary>
	''' Writes the sheet WorksheetName of DestinationFile through ExportToOpenWorkbook, creating the
	''' file or the sheet when missing. False when the file is open in another application.
	''' </summary>
	Public Async Function ExportToWorksheet(ByVal MLProject As ProjectInfoEx, ByVal DestinationFile As String, ByVal WorksheetName As String, ByVal UseResourceFallback As Boolean, ByVal OnlySelectedStatus As Boolean, ByVal UseBackgroundColour As Boolean, ByVal UseEscapeSequences As Boolean, ByVal ExportNonSelectedTexts As Boolean) As Task(Of Boolean) Implements ifSpreadsheet.ExportToWorksheet
		' Any IOException from writing the file is reported as the file being open elsewhere, and
		' the method returns False after the message.
		Dim FileInUse As Boolean = False
		Try
			' The helper opens or creates the file and sheet and hands the worksheet part to
			' ExportToOpenWorkbook, which does the actual writing.
			mUtil.ExportToWorkbookFile(DestinationFile, WorksheetName, Sub(SheetPart) ExportToOpenWorkbook(MLProject, SheetPart, UseResourceFallback, OnlySelectedStatus, UseBackgroundColour, UseEscapeSequences))
		Catch ex As IO.IOException
			FileInUse = True
		End Try
		If FileInUse Then
			Dim strMessage As SystemString
			strMessage.Value = ml_string(240, "The file is already open in another application. You may retry after it is closed.")
			Await ShowUserMsgAsync(enumMessageType.OK, strMessage)
			Return False
		End If
		Return True
	End Function

	''' <summary>
	''' Rebuilds the sheet from scratch. Rows from 3 hold one string ID each, columns from 2 hold
	''' one selected language each, and a comment column comes last.
	''' </summary>
	Public Sub ExportToOpenWorkbook(ByVal MLProject As ProjectInfoEx, ByVal ExlSheet As WorksheetPart, ByVal UseResourceFallback As Boolean, ByVal OnlySelectedStatus As Boolean, ByVal UseBackgroundColour As Boolean, ByVal UseEscapeSequences As Boolean) Implements ifSpreadsheet.ExportToOpenWorkbook
		Log("Excel simple format export started (OpenXML)")

		Dim aWorksheet As Worksheet = ExlSheet.Worksheet
		Dim XlsColumns As Columns = Nothing
		' All existing rows are removed, so nothing previously on the sheet survives the export.
		aWorksheet.GetFirstChild(Of SheetData)().RemoveAllChildren()
		XlsColumns = aWorksheet.GetFirstChild(Of Columns)()
		If XlsColumns Is Nothing Then
			XlsColumns = New Columns()
			' Columns must come before SheetData in the worksheet element order, so they are
			' inserted directly before SheetData.
			aWorksheet.InsertBefore(XlsColumns, aWorksheet.GetFirstChild(Of SheetData)())
		End If

		' Old column definitions are dropped; the two width definitions appended after writing
		' replace them.
		XlsColumns.RemoveAllChildren()

		Dim PdbLangInfo As Dictionary(Of Integer, MultiLangProjectDatabase.ITranslation) = Nothing
		Dim OriginalLangInfo As Dictionary(Of Integer, MultiLangProjectDatabase.ITranslation) = Nothing
		Dim FallBackLangInfo As Dictionary(Of Integer, MultiLangProjectDatabase.ITranslation) = Nothing
		Dim LineNumber As Integer

		' Maps string ID to row number, so language and comment cells land on the row of their ID.
		' Hashtable.Add throws on a duplicate ID.
		Dim StringIdCellCollection As New Hashtable

		Log("Excel simple format export started (OpenXML Worksheet)")

		'Collect all used ST_Ids
		Dim StringIdCollection As List(Of Integer) = ListOfUsedIDs(MLProject)

		' With no selected language, nothing is written and only the completion text is raised.
		Dim LangCountOfSheet As Integer = ProjectInfoExtensions.Languages(MLProject).AsEnumerable().Count(Function(x) x.Selected)
		Dim StringIdCollection_languageLangs As List(Of Integer)

		If LangCountOfSheet > 0 Then
			Log(LangCountOfSheet & " Languages")

			If OnlySelectedStatus Then
				' With OnlySelectedStatus, only the IDs that ListOfUntranslatedIds returns for the
				' selected and filtered languages are exported.
				StringIdCollection_languageLangs = ListOfUntranslatedIds(MLProject.TranslationStore, StringIdCollection, New List(Of String)(ProjectInfoExtensions.Languages(MLProject).Where(Function(x) x.Selected AndAlso x.Filtered).Select(Function(x) x.IetfTag)))
			Else
				StringIdCollection_languageLangs = StringIdCollection
			End If

			' Language columns follow each language's ColumnNumber in the translation store, not
			' the order of the project's list.
			Dim LanguageColl As IOrderedEnumerable(Of MyCultureInfo) = ProjectInfoExtensions.Languages(MLProject).Where(Function(x) x.Selected).OrderBy(Function(x) MLProject.TranslationStore.GetLanguage(x.IetfTag).ColumnNumber)

			Log("Write string IDs to first column")
			StringIdCellCollection.Clear()

			'And fill first column with ID numbers
			'The row counter starts with 3 as the following two lines are reserved
			'for the language header
			LineNumber = 3
			' IDs go down column 1 from row 3 in list order, and each row is remembered for the
			' later passes.
			For Each STId As Integer In StringIdCollection_languageLangs
				StringIdCellCollection.Add(STId, LineNumber)

				mUtil.InsertNumericCellInWorksheet(1, LineNumber, aWorksheet, STId)

				LineNumber = LineNumber + 1
			Next

			Log("Initialise the progress bar")
			' One progress step is counted per language cell plus one per comment cell. Example:
			' 10 IDs and 3 languages give a maximum of 10 * 4 = 40.
			Dim StringIdCount As Integer = LineNumber - 3
			Dim ProgressCount = 0
			RaiseEvent ProgressInit(0, (StringIdCount * (LangCountOfSheet + 1)))
			RaiseEvent ProgressText(MLString.ml_string(338, "Exporting"))

			' The original-language map is loaded once and serves as the last fallback for every
			' language.
			If UseResourceFallback AndAlso ProjectInfoExtensions.OriginalLanguageDefined(MLProject) Then
				Log("Read strings in original language for resource fallback: " & MLProject.OriginalCultureInfo.EnglishName)
				OriginalLangInfo = MLProject.TranslationStore.TranslationsMapForLang(MLProject.OriginalIetfTag)
			Else
				OriginalLangInfo = Nothing
			End If

			' Column 1 holds the IDs, so the first language goes to column 2.
			Dim LangIndex As Integer = 2

			For Each CurrentLanguage As MyCultureInfo In LanguageColl

				Dim ProjLanguageId As Integer = CurrentLanguage.ProjLanguageId
				Dim CurrentLanguageName As String = CurrentLanguage.VisibleName
				Dim CurrentLanguageIetfTag As String = CurrentLanguage.IetfTag
				Dim CurrentLanguageCulture As System.Globalization.CultureInfo = CurrentLanguage.CultureInfo

				RaiseEvent ProgressText(CurrentLanguageName)
				Log("Start export: " & CurrentLanguageName)

				mUtil.InsertHeaderCellInWorksheet(LangIndex, aWorksheet, CurrentLanguageName)

				Dim SubHeader As String
				If Not mExportIetfTag Then
					SubHeader = ProjLanguageId.ToString
				Else
					SubHeader = CurrentLanguageIetfTag
				End If

				mUtil.InsertSubHeaderCellInWorksheet(LangIndex, aWorksheet, SubHeader)

				' Read strings for current language
				PdbLangInfo = MLProject.TranslationStore.TranslationsMapForLang(CurrentLanguageIetfTag)

				If UseResourceFallback Then
					' A specific culture falls back to its parent, e.g. de-AT to de. Neutral
					' cultures, and cultures whose parent is the invariant culture, get no parent
					' fallback.
					If CurrentLanguageCulture.IsNeutralCulture OrElse CurrentLanguageCulture.Parent Is System.Globalization.CultureInfo.InvariantCulture Then
						'no fallback
						FallBackLangInfo = Nothing
					Else
						FallBackLangInfo = MLProject.TranslationStore.TranslationsMapForLang(CurrentLanguageCulture.Parent.Name)
					End If
				Else
					FallBackLangInfo = Nothing
				End If

				' Store strings to the corresponding cells in the selected worksheet
				For Each STCellID As Integer In StringIdCellCollection.Keys

					' Text is resolved in this order: own translation, then parent culture, then
					' original language, else an empty cell. Only an own translation can set a
					' status colour.
					Dim aText As String = ""
					Dim TextTranslated As Boolean = False
					Dim CellFormatId As Integer = mUtil.CellFormat_LanguageText

					LineNumber = CInt(StringIdCellCollection(STCellID))

					' This text is the one used; the fallback checks below are skipped once
					' TextTranslated is set.
					If PdbLangInfo.ContainsKey(STCellID) Then

						aText = PdbLangInfo(STCellID).Text
						TextTranslated = True
						Log("StringID: " & STCellID & " - " & aText)
						If UseBackgroundColour Then
							CellFormatId = mUtil.GetCellFormatForStatus(PdbLangInfo(STCellID).Status)
						End If

					End If

					If Not TextTranslated AndAlso UseResourceFallback AndAlso FallBackLangInfo IsNot Nothing AndAlso FallBackLangInfo.ContainsKey(STCellID) Then
						aText = FallBackLangInfo(STCellID).Text
						TextTranslated = True
						Log("StringID: " & STCellID & " - (Fallback to neutral) - " & aText)
					End If

					' This is the last step, so TextTranslated is not needed after it.
					If Not TextTranslated AndAlso UseResourceFallback AndAlso OriginalLangInfo IsNot Nothing AndAlso OriginalLangInfo.ContainsKey(STCellID) Then
						aText = OriginalLangInfo(STCellID).Text
						Log("StringID: " & STCellID & " - (Fallback to original) - " & aText)
					End If

					' Escaping applies only to non-empty texts.
					If aText.Length > 0 AndAlso UseEscapeSequences Then
						aText = EscapeUtil.Escape(aText, enumProgrammingLanguage.clExcelExport, False)
					End If

					mUtil.InsertTextCellInWorksheetWithFormat(LangIndex, LineNumber, aWorksheet, aText, CellFormatId)

					ProgressCount = ProgressCount + 1
					RaiseEvent ProgressValue(ProgressCount)
				Next

				LangIndex = LangIndex + 1
			Next

			' One Column element sets width 25 for all language columns. Example: 3 languages
			' leave LangIndex at 5, giving Min 2 and Max 4.
			XlsColumns.Append(
				 New OpenXmlElement() {New Column() With {
					 .Min = 2UI,
					 .Max = CUInt(LangIndex - 1),
					 .Width = 25,
					 .CustomWidth = True}})

			RaiseEvent ProgressText(MLString.ml_string(1113, "Comments"))
			Log("Start export of comments")

			' The comment column is the one right after the last language column, with an empty
			' second header line.
			mUtil.InsertHeaderCellInWorksheet(LangIndex, aWorksheet, MLString.ml_string(1103, "Comment"))
			mUtil.InsertSubHeaderCellInWorksheet(LangIndex, aWorksheet, "")

			For Each aSTId As Integer In StringIdCellCollection.Keys

				Dim aStringID = MLProject.TranslationStore.GetStringID(aSTId)
				' IDs unknown to the store get no comment cell but still advance the progress
				' count, which keeps the count in line with ProgressInit.
				If aStringID IsNot Nothing Then
					Dim CommentString = aStringID.Comment
					LineNumber = CInt(StringIdCellCollection(aSTId))

					mUtil.InsertTextCellInWorksheetWithFormat(LangIndex, LineNumber, aWorksheet, CommentString, mUtil.CellFormat_CommentText)

					If CommentString.HasContent Then
						Log("StringID {0} - Comment {1}", aSTId, CommentString)
					Else
						Log("StringID {0} - No Comment", aSTId)
					End If
				End If

				ProgressCount = ProgressCount + 1
				RaiseEvent ProgressValue(ProgressCount)
			Next

			' The comment column gets its own wider definition, appended after the language
			' columns.
			XlsColumns.Append(
				 New OpenXmlElement() {New Column() With {
					 .Min = CUInt(LangIndex),
					 .Max = CUInt(LangIndex),
					 .Width = 50,
					 .CustomWidth = True}})

			' Writes the rebuilt worksheet back to its part.
			aWorksheet.Save()

		End If
		RaiseEvent ProgressText(MLString.ml_string(1541, "Export complete"))

	End Sub

#End Region

#End Region

#Region "Import from XML Spreadsheet"

#Region "Check Open Workbook (Format)"

	''' <summary>
	''' Workbook-wide import is not supported by this format.
	''' </summary>
	Public Function CheckWorkbookFormat(ByVal Book As WorkbookPart, ByVal Sheet As WorksheetPart) As Boolean Implements ifSpreadsheet.CheckWorkbookFormat
		Return False
	End Function

	Public Function GetLanguagesFromWorkbook(ByVal MLProject As ProjectInfoEx, ByVal Book As WorkbookPart) As List(Of clsImportLangListItem) Implements ifSpreadsheet.GetLanguagesFromWorkbook
		Return Nothing
	End Function

#End Region

#Region "Workbook Import"

	''' <summary>
	''' Imports each selected language column row by row into the translation store. It adds missing
	''' languages and new string IDs, drops texts whose cells are empty, and records in
	''' OrigIDsForProject the IDs whose original-language text changed.
	''' </summary>
	Public Async Function ImportFromWorksheet(ByVal MLProject As MultiLangProject.ProjectInfoEx, ByVal ExlBookPart As WorkbookPart, ByVal ExlSheetPart As WorksheetPart, ByVal UpdateStatusOfAllTexts As Boolean, ByVal UseEscapeSequences As Boolean, ByVal LanguageList As List(Of clsImportLangListItem), ByVal LangAdded As Ref(Of Boolean),
																																	OrigIDsForProject As Wintellect.PowerCollections.OrderedMultiDictionary(Of String, Integer)) As Task Implements ifSpreadsheet.ImportFromWorksheet
		Await WaitABit()

		Dim aWorksheet As Worksheet = Nothing

		If Not ExlSheetPart Is Nothing Then
			aWorksheet = ExlSheetPart.Worksheet
		End If

		' The caller learns through this flag whether any language was added to the project.
		LangAdded.Value = False

		' Bulk-update mode is opened here and closed by DecrementBulkUpdateAsync at the end.
		MLProject.TranslationStore.IncrementBulkUpdate()
		' The chosen status option is persisted before the import runs.
		AddInSettings.ImportSetStatusOfAllTexts = UpdateStatusOfAllTexts
		AddInSettings.SaveToRegistry()

		Dim StringIdColumn As Integer = Nothing
		Dim MaxLineToScan As Integer = Nothing
		mUtil.CalculateDataTableSize(aWorksheet, StringIdColumn, MaxLineToScan)


		Dim NumberOfLanguagesToImport As Integer = LanguageList.AsEnumerable().Count(Function(x) x.Selected)
		Log("Importing from strings worksheet")
		Log("{0} languages to import", NumberOfLanguagesToImport)
		Log("Excel range contains {0} lines and {1} columns", MaxLineToScan, StringIdColumn)

		If NumberOfLanguagesToImport > 0 Then

			Dim ProgressCount As Integer = 0
			RaiseEvent ProgressText(MLString.ml_string(333, "Importing"))
			' Progress counts rows 3 to MaxLineToScan for each language. Example: 12 lines and 2
			' languages give 2 * 10 = 20 steps.
			RaiseEvent ProgressInit(0, NumberOfLanguagesToImport * (MaxLineToScan - 2))

			' Built once: for every string ID, the forms or controls whose grid rows use it, so
			' each stored text can mark them dirty.
			Dim STIdToFormOrCtrlMap As OrderedMultiDictionary(Of Integer, clsFormOrControl) = New OrderedMultiDictionary(Of Integer, clsFormOrControl)(False)
			Dim LanguageGridRowList As List(Of clsLanguageGridRow) = GetEnabledNodesForProjectAllGrids(MLProject, True)
			For Each aLanguageGridRow In LanguageGridRowList
				' Grid rows whose StringId is -1 are not mapped.
				If aLanguageGridRow.StringId <> -1 Then
					Dim aFormOrControl = ProjectInfoExtensions.FormsAndControls(MLProject).FindByInternalName(aLanguageGridRow.ComponentName)
					If aFormOrControl IsNot Nothing Then
						STIdToFormOrCtrlMap.Add(aLanguageGridRow.StringId, aFormOrControl)
					End If
				End If
			Next

			For Each ImportLanguage As clsImportLangListItem In LanguageList.Where(Function(x) x.Selected)

				Dim aLanguage As MyCultureInfo = Nothing
				' A language not yet in the project is created from its IETF tag and added to the
				' project database before its texts are stored.
				If ImportLanguage.InProject Then
					aLanguage = ProjectInfoExtensions.Languages(MLProject).GetByIetfTag(ImportLanguage.IetfTag)
				Else
					Dim aNetCultureInfo As System.Globalization.CultureInfo
					aNetCultureInfo = New System.Globalization.CultureInfo(ImportLanguage.IetfTag)
					aLanguage = New MyCultureInfo(aNetCultureInfo)
					Await ProjectInfoExtensions.Languages(MLProject).AddToPdbAsync(aLanguage, MLProject.TranslationStore)
					LangAdded.Value = True
				End If

				Dim IsOriginalLanguage As Boolean = ProjectInfoExtensions.IsOriginalLanguage(MLProject, ImportLanguage.IetfTag)


				Dim ColumnNumber As Integer = ImportLanguage.ExcelColumn
				' The first header line gives the language's display text for the progress label.
				Dim aText As String = mUtil.GetStringFromCell(ColumnNumber, 1, ExlBookPart, ExlSheetPart)

				LogHorizontalLine()
				Log("Importing texts from column {0}, Language {1}", ColumnNumber, aLanguage.IetfTag)
				LogHorizontalLine()
				RaiseEvent ProgressText(aText)

				Dim aStringID As Integer
				' Data rows start at row 3, matching the export layout.
				For iLineNum As Integer = 3 To MaxLineToScan
					Dim CellContent = mUtil.GetStringFromCell(1, iLineNum, ExlBookPart, ExlSheetPart)

					If CellContent.HasRealContent Then
						' The parse result is not checked; Integer.TryParse leaves 0 when column 1
						' is not numeric.
						Integer.TryParse(CellContent, aStringID)
						Dim aImportText As String = mUtil.GetStringFromCell(ColumnNumber, iLineNum, ExlBookPart, ExlSheetPart)
						Log("StringID {0}: {1}", aStringID, aImportText)
						' An empty cell drops the stored text. A drop in the original language is
						' recorded so dependent translations can be handled later.
						If String.IsNullOrEmpty(aImportText) Then
							'This is to invalidate the translations with deleted original texts
							Dim aTextDeleted As Boolean = Await ProjectInfoExtensions.DropTextAsync(MLProject, aStringID, aLanguage)
							If aTextDeleted Then
								If IsOriginalLanguage = True Then
									'Text has been dropped
									OrigIDsForProject.Add(MLProject.ProjectName, aStringID)
								End If
							End If

						Else
							'Verify that the STID exists in the translation store
							If MLProject.TranslationStore.GetStringID(aStringID) Is Nothing Then
								Log("Adding new StringID {0} to project database", aStringID)
								Await MLProject.TranslationStore.NewStringIDAsync(aStringID)

								For Each item As clsImportLangListItem In LanguageList
									If Not item.Selected Then
										If item.InProject Then
											Dim aLangOTher As MyCultureInfo = ProjectInfoExtensions.Languages(MLProject).GetByIetfTag(item.IetfTag)
											Dim ColumnIDOther = item.ExcelColumn
											Dim TextOther As String = mUtil.GetStringFromCell(ColumnIDOther, iLineNum, ExlBookPart, ExlSheetPart)
											If UseEscapeSequences Then
												TextOther = EscapeUtil.UnEscape(TextOther, enumProgrammingLanguage.clExcelExport, False)
											End If
											' Line endings are normalised in the same way as for
											' the imported text below.
											TextOther = NormalizeCRLF(TextOther)
											Await ProjectInfoExtensions.StoreTextAsync(MLProject, aStringID, aLangOTher, TextOther, MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsExcelImport)
										End If
									End If
								Next
								OrigIDsForProject.Add(MLProject.ProjectName, aStringID)
							End If

							If UseEscapeSequences Then
								aImportText = EscapeUtil.UnEscape(aImportText, enumProgrammingLanguage.clExcelExport, False)
							End If
							aImportText = NormalizeCRLF(aImportText)
							' A Cancelled status ends only this language's row loop; the next
							' selected language is still processed.
							Dim rv As MultiLangProjectDatabase.ITranslationStore.AddTranslationStatus = Await ProjectInfoExtensions.StoreTextAsync(MLProject, aStringID, aLanguage, aImportText, MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsExcelImport)
							If rv = MultiLangProjectDatabase.ITranslationStore.AddTranslationStatus.Cancelled Then
								RaiseEvent ProgressText(String.Format(MLString.ml_string(800, "Limited to {0} strings in the unlicensed version"), 100))
								Log("Aborting excel import. Limit reached in unlicensed version")
								Exit For
							ElseIf rv = MultiLangProjectDatabase.ITranslationStore.AddTranslationStatus.Cancelled Then
							Else
								' Each form or control mapped to this ID is marked dirty for the
								' imported language.
								For Each item As clsFormOrControl In STIdToFormOrCtrlMap(aStringID)
									item.SetDirtyLanguage(ImportLanguage.IetfTag)
								Next


								' Changed original-language texts are recorded per project name.
								If IsOriginalLanguage Then
									OrigIDsForProject.Add(MLProject.ProjectName, aStringID)
								End If
							End If
						End If
					End If

					' Every scanned row advances progress, blank or not.
					ProgressCount = ProgressCount + 1
					RaiseEvent ProgressValue(ProgressCount)
				Next

			Next
			RaiseEvent ProgressText(MLString.ml_string(337, "Import complete"))
		End If

		' Closes the bulk update opened at the start, whether or not any language was imported.
		Await MLProject.TranslationStore.DecrementBulkUpdateAsync()

	End Function

	''' <summary>
	''' Workbook-wide import only yields and imports nothing.
	''' </summary>
	Public Async Function ImportFromWorkbook(ByVal MLProject As ProjectInfoEx, ByVal ExlBookPart As WorkbookPart, ByVal UpdateStatusOfAllTexts As Boolean, ByVal UseEscapeSequences As Boolean, ByVal LanguageList As List(Of clsImportLangListItem), ByVal LangAdded As Ref(Of Boolean),
																																	OrigIDsForProject As OrderedMultiDictionary(Of String, Integer)) As Task Implements ifSpreadsheet.ImportFromWorkbook
		Await WaitABit()
	End Function

#End Region 'Import from XML Spreadsheet

#End Region

#End Region

End Class
