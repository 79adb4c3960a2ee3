' Imports the string-table entries of a Windows resource script into the class's in-memory string
' table and into the project's translation store. The file is read line by line while tracking
' three things: the current language from LANGUAGE statements, the BEGIN/END nesting depth, and
' whether a STRINGTABLE block is open. #include lines that name .h files are scanned so that
' symbolic keys can later be resolved through mResourceHSymbols. Each entry whose key resolves to
' a number is recorded per language in mStringTable, and the store is reconciled so that the ID
' belongs to this resource; any conflicting existing entry is first moved to a fresh ID. Newly
' created IDs receive the entry's text, and the caller gets back the resolved IDs and whether a
' language was added.
Option Explicit On

Imports System.Collections.Concurrent
Imports System.Collections.Immutable
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports EnvDTE
Imports EnvDTE80
Imports MultiLang.MultiLangTextEditor
Imports MultiLang.MultiLangTextEditor.WPF
Imports MultiLangCommon
Imports MultiLangProjectDatabase
Imports MultiLangServices
Imports MultiLangUI
Imports MultiLangUtil
Imports Prodige.Drawing
Imports CommunityToolkit.Mvvm.Input
Imports WizardBase.Localizer
Imports System.Threading.Tasks
Imports MultiLang.OpenDocument.OfficeDocument
Imports DocumentFormat.OpenXml.CustomProperties
Imports System.Globalization
Imports Microsoft.Win32
Imports DocumentFormat.OpenXml.Drawing
Imports System.Data.SqlClient
Imports Microsoft.VisualStudio
Imports MultiLangUI.MouseHook
Imports System.Web
Imports MultiLangServices.Extensions.ProjectInfoExtensions
Imports MultiLang.VisualStudio
Imports System.Runtime.CompilerServices

Partial Public Class clsRcFile

#Region "Methods"

    ''' <summary>
    ''' LanguageAdded is only ever set to True here and never reset, so a caller can accumulate it
    ''' across several files. IDsInStringTable receives every resolved ID, and duplicates collapse
    ''' because it is a set. If the file cannot be opened, the method returns without error and
    ''' imports nothing.
    ''' </summary>
    Private Async Function ImportRcFileStringsFromFileAsync(FullPathToRcFile As String, LanguageAdded As Ref(Of Boolean), IDsInStringTable As SortedSet(Of Integer)) As Task

        ' With a limit of 2, splitting on whitespace runs separates the first token from the rest
        ' of the line, e.g. IDS_OK followed by spaces and "OK" gives IDS_OK and "OK".
        Dim ReadLineRegex As New Regex("\s+")

        Dim ReadLineStrings As String()
        Dim LanguageLine As String

        Dim ReadLineLcid As Integer
        Dim ReadLineCultureInfo As System.Globalization.CultureInfo = Nothing
        Dim ReadLIneLanguage As MyCultureInfo = Nothing
        Dim ReadLineLanguageString As String = Nothing
        Dim ReadLineLanguageIetfTag As String = Nothing
        Dim ReadLineCountryString As String = Nothing


        ' These hold the language in force outside resource blocks. They are restored when Depth
        ' returns to zero, so a LANGUAGE statement inside a dialog, menu or similar block only
        ' affects that block.
        Dim SaveLanguageLcid As Integer
        Dim SaveLanguageLanguage As MyCultureInfo = Nothing
        Dim SaveLanguageCultureInfo As System.Globalization.CultureInfo = Nothing
        Dim SaveLanguageLanguageString As String = Nothing
        Dim SaveLanguageIetfTag As String = Nothing
        Dim SaveLanguageCountryString As String = Nothing


        Dim Line As String

        ' Set to True when a top-level DIALOG, DIALOGEX, MENU, MENUEX, ACCELERATORS, RCDATA or
        ' TOOLBAR header is seen. While it is True, LANGUAGE statements do not update the saved
        ' language.
        Dim IsReadingStringTable As Boolean = False

        ' Nested blocks such as menu popups raise this further, so only the END that brings it
        ' back to zero closes the resource.
        Dim Depth As Integer = 0

        Dim RcReader As System.IO.StreamReader

        Dim TranslationStore As ITranslationStore = mMLProject.TranslationStore

        ' True from a STRINGTABLE header with a known language until the END that returns Depth to
        ' zero; only in that range are lines treated as entries.
        Dim IsStringTable As Boolean

        Dim ConfirmedTranslationFound As Boolean = False

        ' IDs created in the store by this call. Only these receive text from the file, so entries
        ' that already exist keep their stored translations.
        Dim StringIDsAdded As HashSet(Of Integer) = New HashSet(Of Integer)

        Dim DeterminedRCStringKey As Boolean

        Dim CurrentResourceKey As String
        Dim DefaultStringText As String

        ProgressBarService.GetService().ProgressText = String.Format(MLString.ml_string(1406, "Importing strings from {0}"), System.IO.Path.GetFileName(FullPathToRcFile))

        Log("Reading resource strings from {0}", FullPathToRcFile)

        ' Runs before the reader opens the file, so whatever it writes to the file is what gets
        ' parsed.
        SaveFileIfOpen(FullPathToRcFile)

        Try
            ' The third argument lets a byte order mark choose the encoding; without one,
            ' Encoding.Default is used.
            RcReader = New StreamReader(FullPathToRcFile, Encoding.Default, True)
        Catch ex As Exception
            Log("Failed to open file {0}", FullPathToRcFile)
            RcReader = Nothing
        End Try

        If RcReader Is Nothing Then
            Return
        End If

        ' Text is assumed to be in the project's original language until a LANGUAGE statement says
        ' otherwise. Its culture name fills the language string, tag and country fields, and the
        ' saved copies start out equal to these.
        Dim OriginalLanguage = Await mMLProject.OriginalLanguageAsync()

        ReadLIneLanguage = OriginalLanguage 'Note that we suppose that body text is in the default language of the Project
        ReadLineCultureInfo = ReadLIneLanguage.CultureInfo
        ReadLineLcid = ReadLineCultureInfo.LCID

        ReadLineCountryString = ReadLineCultureInfo.Name

        ReadLineLanguageString = ReadLineCountryString
        ReadLineLanguageIetfTag = ReadLineCountryString

        SaveLanguageLcid = ReadLineLcid
        SaveLanguageLanguage = ReadLIneLanguage
        SaveLanguageCultureInfo = ReadLineCultureInfo
        SaveLanguageLanguageString = ReadLineLanguageString
        SaveLanguageIetfTag = ReadLineLanguageIetfTag
        SaveLanguageCountryString = ReadLineCountryString

        ' Continue Do jumps to the Loop While test. When ReadLine returns Nothing at end of file
        ' the test fails and the loop ends; empty or blank lines simply move on to the next line.
        Do

            Line = RcReader.ReadLine
            If Line Is Nothing OrElse Line.Length <= 0 Then
                Continue Do
            End If

            Line = Line.TrimStart

            If Line.Length <= 0 Then
                Continue Do
            End If


            ReadLineStrings = ReadLineRegex.Split(Line, 2)

            If ReadLineStrings Is Nothing OrElse ReadLineStrings.Length <= 0 OrElse ReadLineStrings(0).Length <= 0 Then
                Continue Do
            End If


            Select Case ReadLineStrings(0)
                Case "#include"
                    ' Drops the first and last characters of the include argument, i.e. the quotes
                    ' or angle brackets, so "resource.h" becomes resource.h.
                    Dim IncludeFileName As String = ReadLineStrings(1).Substring(1, ReadLineStrings(1).Length - 2)

                    ' Only header files are scanned, and they are looked up relative to the folder
                    ' of the resource script.
                    If Not IncludeFileName.EndsWith(".h") Then
                        Continue Do
                    End If

                    Dim IncludeFileDir = System.IO.Path.GetDirectoryName(FullPathToRcFile)
                    ScanIncludeFile(IncludeFileName, IncludeFileDir)


                Case "LANGUAGE"

                    If ReadLineStrings.Length <= 1 Then
                        Continue Do
                    End If

                    LanguageLine = ReadLineStrings(1)

                    ' Example: LANG_ENGLISH, SUBLANG_ENGLISH_US becomes the two tokens
                    ' LANG_ENGLISH and SUBLANG_ENGLISH_US once the comma is turned into a space.
                    LanguageLine = LanguageLine.Replace(",", " ")

                    ReadLineStrings = ReadLineRegex.Split(LanguageLine)

                    If ReadLineStrings IsNot Nothing AndAlso ReadLineStrings.Length > 0 Then

                        modWinLang.LcidAndCultureForLangSubLang(ReadLineStrings(0), ReadLineStrings(1), ReadLineLcid, ReadLineCultureInfo)
                        ' An LCID of zero means the pair could not be mapped. The language then
                        ' becomes Nothing, so a following STRINGTABLE is skipped.
                        If ReadLineLcid = 0 Then
                            ReadLIneLanguage = Nothing
                        Else
                            ReadLineLanguageString = ReadLineCultureInfo.Name
                            ReadLIneLanguage = mMLProject.Languages.GetByLCID(ReadLineLcid)
                            ' A language not yet in the project is created from the culture and
                            ' added to the project database, and the caller is told through
                            ' LanguageAdded.
                            If ReadLIneLanguage Is Nothing Then

                                ReadLIneLanguage = New MyCultureInfo(ReadLineCultureInfo)
                                Await mMLProject.Languages.AddToPdbAsync(ReadLIneLanguage, mMLProject.TranslationStore)
                                LanguageAdded.Value = True

                            End If

                            ' A specific culture with a non-invariant parent takes the parent's
                            ' name, e.g. en-US gives en, but only if the store already knows that
                            ' language. Neutral cultures and unknown parents leave the tag empty.
                            If ReadLineCultureInfo.IsNeutralCulture OrElse ReadLineCultureInfo.Parent Is CultureInfo.InvariantCulture Then
                                ReadLineLanguageIetfTag = ""
                            Else

                                ReadLineLanguageIetfTag = ReadLineCultureInfo.Parent.Name

                                If TranslationStore.GetLanguage(ReadLineLanguageIetfTag) Is Nothing Then
                                    ReadLineLanguageIetfTag = ""
                                End If

                            End If
                        End If

                    End If


                    ' Outside a resource block the new language also becomes the saved one. This
                    ' includes a LANGUAGE line right after a STRINGTABLE header, because
                    ' STRINGTABLE does not set IsReadingStringTable.
                    If Not IsReadingStringTable Then
                        SaveLanguageLcid = ReadLineLcid
                        SaveLanguageLanguage = ReadLIneLanguage
                        SaveLanguageCultureInfo = ReadLineCultureInfo
                        SaveLanguageLanguageString = ReadLineLanguageString
                        SaveLanguageIetfTag = ReadLineLanguageIetfTag
                        SaveLanguageCountryString = ReadLineCountryString

                    End If


                Case "STRINGTABLE"
                    ' A string table under an unresolved language is not read; its lines fall
                    ' through as non-entries.
                    If ReadLIneLanguage Is Nothing Then
                        Continue Do
                    End If

                    IsStringTable = True

                    ' Records this path as the file holding string tables; a later call that meets
                    ' a string table overwrites it.
                    mStringTableRcFile = FullPathToRcFile

                Case "BEGIN", "{"
                    Depth += 1
                Case "END", "}"
                    ' An END with no open block is ignored, so Depth never goes negative.
                    If Depth <= 0 Then
                        Continue Do
                    End If
                    Depth -= 1
                    ' Leaving the outermost block ends entry reading and undoes any LANGUAGE set
                    ' inside that block.
                    If Depth = 0 Then
                        IsReadingStringTable = False
                        IsStringTable = False
                        ReadLineLcid = SaveLanguageLcid
                        ReadLIneLanguage = SaveLanguageLanguage
                        ReadLineCultureInfo = SaveLanguageCultureInfo
                        ReadLineLanguageString = SaveLanguageLanguageString
                        ReadLineLanguageIetfTag = SaveLanguageIetfTag
                        ReadLineCountryString = SaveLanguageCountryString

                    End If

                Case Else


                    ' An entry is a key followed by quoted text, either on the same line or on the
                    ' next one.
                    If IsStringTable Then

                        CurrentResourceKey = ReadLineStrings(0)

                        Dim ResourceNameFromID As Boolean = False

                        Dim StringDefined As Boolean = False

                        ConfirmedTranslationFound = False

                        If ReadLineStrings.Length > 1 Then
                            LanguageLine = ReadLineStrings(1).TrimEnd
                        Else
                            LanguageLine = ""

                        End If

                        ' If the key stands alone, the text is taken from the next line, e.g.
                        ' IDS_TITLE on one line followed by "Main window" on the next.
                        If LanguageLine.Length = 0 AndAlso Not RcReader.EndOfStream Then
                            LanguageLine = RcReader.ReadLine.Trim
                        End If

                        ' Anything after the closing quote, such as a comment, is not part of the text.
                        If LanguageLine.StartsWith("""") AndAlso LanguageLine.LastIndexOf(""""c) > 0 Then
                            LanguageLine = LanguageLine.Substring(0, LanguageLine.LastIndexOf(""""c) + 1)
                        End If

                        ' Strips the surrounding quotes and then undoes C++ escapes. For example,
                        ' "Hi" with its quotes has length 4 and yields Hi, while a pair of quotes
                        ' alone yields an empty string.
                        If LanguageLine.Length > 2 Then
                            DefaultStringText = LanguageLine.Substring(1, LanguageLine.Length - 2)
                            DefaultStringText = EscapeUtil.UnEscape(DefaultStringText, MultiLangCommon.enumProgrammingLanguage.clCpp, False)
                        Else
                            DefaultStringText = ""
                        End If


                        Dim ID As Integer

                        ' A key such as 0x1F parses as hexadecimal 31, and plain digits parse as
                        ' decimal. Anything else is looked up as a symbol.
                        If CurrentResourceKey.ToLower.StartsWith("0x") Then
                            DeterminedRCStringKey = Integer.TryParse(CurrentResourceKey.Substring(2), System.Globalization.NumberStyles.HexNumber, Nothing, ID)
                        Else
                            DeterminedRCStringKey = Integer.TryParse(CurrentResourceKey, ID)
                        End If

                        If Not DeterminedRCStringKey Then

                            ' A symbol found in mResourceHSymbols supplies the ID, and
                            ' ResourceNameFromID marks the key as a name to keep. Unknown symbols
                            ' are logged, and the entry is skipped.
                            If mResourceHSymbols.ContainsKey(CurrentResourceKey) Then
                                ID = mResourceHSymbols(CurrentResourceKey)
                                DeterminedRCStringKey = True
                                ResourceNameFromID = True
                            Else
                                Log("Unknown resource symbol {0}", CurrentResourceKey)
                            End If

                        End If

                        If DeterminedRCStringKey Then
                            Dim RCStringResourceToUse As RcStringResource = Nothing

                            ' There is one RcStringResource per ID, keyed by language tag. A
                            ' repeated entry for the same ID and language overwrites the text,
                            ' while a different language adds a new one.
                            If mStringTable.ContainsKey(ID) Then
                                RCStringResourceToUse = mStringTable(ID)
                            Else
                                RCStringResourceToUse = New RcStringResource(ID, If(ResourceNameFromID, CurrentResourceKey, Nothing))
                                mStringTable.Add(ID, RCStringResourceToUse)
                            End If

                            If RCStringResourceToUse.Translations.ContainsKey(ReadLIneLanguage.IetfTag) Then
                                RCStringResourceToUse.Translations(ReadLIneLanguage.IetfTag) = DefaultStringText
                            Else
                                RCStringResourceToUse.Translations.Add(ReadLIneLanguage.IetfTag, DefaultStringText)
                            End If

                            ' Tracks the smallest ID seen; UNDEFINED_STRING_ID means none yet.
                            If mMinStringID = UNDEFINED_STRING_ID Then
                                mMinStringID = ID
                            Else
                                mMinStringID = Math.Min(mMinStringID, ID)
                            End If

                            Dim ExistingStringID = mMLProject.TranslationStore.GetStringID(ID)

                            ' An existing store entry belongs to something else in two cases. For
                            ' a symbolic key, its resource name differs; an empty name is accepted
                            ' only when the key equals UnmanagedResourcePrefix followed by the
                            ' ID's digits. For a numeric key, any control property already uses
                            ' the ID.
                            If ExistingStringID IsNot Nothing Then

                                If ResourceNameFromID Then
                                    If String.IsNullOrEmpty(ExistingStringID.ResourceName) Then
                                        If mMLProject.UnmanagedResourcePrefix & ID <> CurrentResourceKey Then
                                            StringDefined = True
                                        End If
                                    ElseIf ExistingStringID.ResourceName <> CurrentResourceKey Then
                                        StringDefined = True
                                    End If
                                Else

                                    Dim ControlPropertiesForStringID = mMLProject.ProjectInfo.PropertiesForStringID(ID)

                                    If ControlPropertiesForStringID.Count <> 0 Then
                                        StringDefined = True
                                    End If

                                End If


                            End If

                            Dim NewID As Integer

                            ' The conflicting entry is moved to a new ID, which gets its comment,
                            ' resource name, control properties and translations; the old entry is
                            ' then removed. Clearing ExistingStringID makes the block below
                            ' recreate this ID for the resource.
                            If StringDefined Then

                                NewID = Await mMLProject.TranslationStore.NewStringIDAsync(ExistingStringID.Comment)
                                mMLProject.TranslationStore.SetResourceName(NewID, ExistingStringID.ResourceName)

                                Dim ControlPropertiesForStringID = mMLProject.ProjectInfo.PropertiesForStringID(ID)

                                For Each ControlProperty In ControlPropertiesForStringID
                                    Await mMLProject.ProjectInfo.SetStringIDAsync(ControlProperty, NewID)
                                Next

                                Dim TranslationsForID = mMLProject.TranslationStore.TranslationsForID(ID)

                                Dim Translation As MultiLangProjectDatabase.ITranslation

                                Dim TargetLanguage As MyCultureInfo

                                For Each Translation In TranslationsForID
                                    TargetLanguage = mMLProject.Languages.GetByIetfTag(Translation.IetfTag)
                                    Dim Result = Await mMLProject.StoreTextAsync(NewID, TargetLanguage, Translation.Text, Translation.Status)
                                Next

                                Await mMLProject.TranslationStore.RemoveStringIDAsync(ExistingStringID)

                                ExistingStringID = Nothing

                            End If


                            ' Only IDs absent from the store, or just vacated above, are created
                            ' and recorded in StringIDsAdded.
                            If ExistingStringID Is Nothing Then
                                Log("Adding new StringID {0} to project database", ID)
                                Await mMLProject.TranslationStore.NewStringIDAsync(ID)
                                StringIDsAdded.Add(ID)
                            End If
                            IDsInStringTable.Add(ID)

                            ' If another store entry already carries this symbol under a different
                            ' ID, its comment, control properties and translations are copied onto
                            ' this ID. The other entry itself is left in place, and the symbol is
                            ' then set as this ID's resource name.
                            If ResourceNameFromID Then

                                Dim ExistingUnmanagedResourceIDProperty =
                                    (mMLProject.TranslationStore.ProjectStringIDs.FirstOrDefault(Function(StringID) StringID.ResourceName = CurrentResourceKey))

                                If ExistingUnmanagedResourceIDProperty IsNot Nothing Then

                                    If ExistingUnmanagedResourceIDProperty.ID <> ID Then
                                        mMLProject.TranslationStore.SetComment(ID, ExistingUnmanagedResourceIDProperty.Comment)

                                        For Each ControlProperty In mMLProject.ProjectInfo.PropertiesForStringID(ExistingUnmanagedResourceIDProperty.ID)
                                            Await mMLProject.ProjectInfo.SetStringIDAsync(ControlProperty, ID)
                                        Next


                                        For Each Translation In mMLProject.TranslationStore.TranslationsForID(ExistingUnmanagedResourceIDProperty.ID)
                                            Dim TargetLanguage = mMLProject.Languages.GetByIetfTag(Translation.IetfTag)
                                            Dim Result = Await mMLProject.StoreTextAsync(ID, TargetLanguage, Translation.Text, Translation.Status)
                                        Next

                                    End If
                                End If
                                mMLProject.TranslationStore.SetResourceName(ID, CurrentResourceKey)
                            End If


                            ' Text is stored for new IDs only. It goes in as original text when
                            ' the reading language is the same object as the project's original
                            ' language, and as imported localization otherwise.
                            If StringIDsAdded.Contains(ID) Then

                                Dim ProjectOriginalLanguage As MyCultureInfo = Await mMLProject.OriginalLanguageAsync()

                                If ReadLIneLanguage Is ProjectOriginalLanguage Then

                                    Dim Result = Await mMLProject.StoreTextAsync(ID, ReadLIneLanguage, DefaultStringText, ITranslation.enumTranslationStatus.tsOriginalText)

                                ElseIf Not ConfirmedTranslationFound Then

                                    Dim Result = Await mMLProject.StoreTextAsync(ID, ReadLIneLanguage, DefaultStringText, ITranslation.enumTranslationStatus.tsImportedLocalization)

                                    If Result = ITranslationStore.AddTranslationStatus.IdenticalText Then
                                        ConfirmedTranslationFound = True
                                    End If

                                End If
                            End If

                        End If

                    ElseIf ReadLineStrings.Length > 1 Then

                        ReadLineStrings = ReadLineRegex.Split(ReadLineStrings(1))

                        ' Example: IDD_ABOUT DIALOGEX 0, 0, 200, 100 yields DIALOGEX here; at
                        ' depth zero this marks the start of a non-string resource block.
                        Select Case ReadLineStrings(0)
                            Case "DIALOG", "DIALOGEX", "MENU", "MENUEX", "ACCELERATORS", "RCDATA", "TOOLBAR"
                                If Depth = 0 Then
                                    IsReadingStringTable = True
                                End If
                        End Select

                    End If

            End Select

        Loop While Line IsNot Nothing

        ' The reader is closed only after the loop has run to end of file.
        If RcReader IsNot Nothing Then
            RcReader.Close()
            RcReader.Dispose()
            RcReader = Nothing
        End If
    End Function

#End Region

End Class
