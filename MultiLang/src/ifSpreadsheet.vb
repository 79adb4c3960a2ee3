' Contract for spreadsheet formats that import and export project translations through Open XML
' workbook parts. An implementation reports whether it handles multiple worksheets or multiple
' projects, and checks that a sheet or workbook matches its layout. It reads the language list and
' imports texts either per worksheet or per workbook, and it exports to a new file or to an
' already open worksheet. The import methods take a language list of the same item type that the
' GetLanguages methods return. Long operations report through three events: one sets value and
' maximum, one advances the value, one shows text.
Option Strict On
Option Explicit On
Option Infer Off

Imports DocumentFormat.OpenXml.Packaging
Imports MultiLangCommon
Imports MultiLangProject
Imports Wintellect.PowerCollections

Friend Interface ifSpreadsheet

    ReadOnly Property MultipleWorksheet As Boolean
    ReadOnly Property MultipleProject As Boolean
    ReadOnly Property Name As String
    Delegate Sub ProgressInitEventHandler(Value As Integer, Max As Integer)
    Event ProgressInit As ProgressInitEventHandler
    Delegate Sub ProgressValueEventHandler(Value As Integer)
    Event ProgressValue As ProgressValueEventHandler
    Delegate Sub ProgressTextEventHandler(Text As String)
    Event ProgressText As ProgressTextEventHandler

    Function CheckWorksheetFormat(Book As WorkbookPart, Sheet As WorksheetPart) As Boolean
    Function GetLanguagesFromWorksheet(MLProject As ProjectInfoEx, Book As WorkbookPart, Sheet As WorksheetPart) As List(Of clsImportLangListItem)
    ''' <summary>
    ''' LangAdded is passed as a Ref(Of Boolean) so the implementation can set it while the returned
    ''' Task carries no result.
    ''' </summary>
    Function ImportFromWorksheet(MLProject As ProjectInfoEx, Book As WorkbookPart, Sheet As WorksheetPart, UpdateStatusOfAllTexts As Boolean, UseEscapeSequences As Boolean, LanguageList As List(Of clsImportLangListItem), LangAdded As Ref(Of Boolean), OrigIDsForProject As OrderedMultiDictionary(Of String, Integer)) As Task
    Function ExportToWorksheet(MLProject As ProjectInfoEx, DestinationFile$, WorksheetName As String, UseResourceFallback As Boolean, OnlySelectedStatus As Boolean, UseBackgroundColour As Boolean, UseEscapeSequences As Boolean, ExportNonSelectedTexts As Boolean) As Task(of Boolean)
    Sub ExportToOpenWorkbook(MLProject As ProjectInfoEx, ExlSheet As WorksheetPart, UseResourceFallback As Boolean, OnlySelectedStatus As Boolean, UseBackgroundColour As Boolean, UseEscapeSequences As Boolean)
    Function CheckWorkbookFormat(Book As WorkbookPart, Sheet As WorksheetPart) As Boolean
    Function GetLanguagesFromWorkbook(MLProject As ProjectInfoEx, Book As WorkbookPart) As List(Of clsImportLangListItem)
    Function ImportFromWorkbook(MLProject As ProjectInfoEx, Book As WorkbookPart, UpdateStatusOfAllTexts As Boolean, UseEscapeSequences As Boolean, LanguageList As List(Of clsImportLangListItem), LangAdded As Ref(Of Boolean), OrigIDsForProject As OrderedMultiDictionary(Of String, Integer)) As Task

End Interface
