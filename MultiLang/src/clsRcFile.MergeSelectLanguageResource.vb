' These partial-class methods edit and scan resource files. Three of them,
' RemoveIdcStaticInFile_2_Async, MergeSelectLanguageResourceAsync and RenameSymbolAsync, build a
' clsResH from the class's fields for the file holding the next IDs and for the highest resource
' and control ID names and values, make their changes through it, and await SaveAsync before the
' Using block disposes it. MergeSelectLanguageResourceAsync reads an ini file section by section:
' it registers SYMBOLS entries with clsResH and gathers the DIALOG text for
' InsertDialogResourceAsync. ScanSingleRcFileExAsync fills a template map from every file in
' AllFiles, then scans the primary templates and reads translations from the secondary ones.
Imports System.IO
Imports System.Text.RegularExpressions
Imports MultiLang.BinaryFileUtil
Imports MultiLang.ParseFileUtil
Imports MultiLangCodeParser
Imports MultiLangServices

Partial Public Class clsRcFile

    ''' <summary>
    ''' Only files for which IdcStaticInFile returns True are processed, and every call gets the
    ''' same rh, which is saved once after the loop.
    ''' </summary>
    Public Async Function RemoveIdcStaticInFile_2_Async() As Task
        Using rh As New clsResH(mFileContainingNext, mHighestResourceIDName, mHighestResourceIDValue,
                          mHighestControlIDName, mHighestControlIDValue)
            For Each fn As String In AllFiles
                If IdcStaticInFile(fn) Then
                    Await RemoveIdcStaticInFileAsync(fn, rh)
                End If
            Next
            Await rh.SaveAsync()
        End Using
    End Function

    Public Async Function MergeSelectLanguageResourceAsync(ByVal IniFilePath As String) As Task

        Dim ir As StreamReader = Nothing
        ' The pattern is not anchored, so any line containing a bracketed name counts as a section
        ' start. For example, "  [ Symbols ]" yields "Symbols", which is uppercased to SYMBOLS
        ' below.
        Dim LinePattern As New Regex("\s*\[\s*(?<name>[^\s\[\]]+)\s*\]", RegexOptions.IgnoreCase)
        Dim foundSymbols As Boolean = False
        Dim foundDialog As Boolean = False
        Dim CurrentSection As enumSection = enumSection.None

        Dim Success As Boolean = True

        Dim sb As New System.Text.StringBuilder

        Using rh As New clsResH(mFileContainingNext, mHighestResourceIDName, mHighestResourceIDValue,
                          mHighestControlIDName, mHighestControlIDValue)
            If Success Then
                Try
                    ' A byte order mark, if present, overrides Encoding.Default, because BOM
                    ' detection is enabled.
                    ir = New StreamReader(IniFilePath, System.Text.Encoding.Default, True)
                Catch ex As Exception
                    ir = Nothing
                    Success = False
                End Try

                ' If the file cannot be opened, the message is shown and every later step except
                ' rh.SaveAsync is skipped.
                If Not Success Then
                    Await ErrorMessageService.ShowMessageAsync(String.Format(ml_string(1564, "Failed to open ini-file {0}"), IniFilePath), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If
            End If

            If Success Then
                Dim sLine As String
                ' The null check inside the loop means the final read, which returns Nothing, does
                ' no work before the loop ends.
                Do
                    sLine = ir.ReadLine
                    If sLine IsNot Nothing Then
                        Dim match As MatchCollection = LinePattern.Matches(sLine)
                        If match.Count = 0 Then

                            'This is not a section start.
                            'Action depends on current section
                            Select Case CurrentSection
                                Case enumSection.Symbols
                                    'Scan for symbol definitons
                                    Dim t As String = sLine.Trim()
                                    ' The prefix test ignores case. IDR_ and IDD_ lines become
                                    ' resource IDs, IDC_ lines become control IDs, and any other
                                    ' line in the section is ignored. The whole trimmed line is
                                    ' used as the symbol, and the matching highest-name field is
                                    ' set to it.
                                    If t.ToUpper.StartsWith("IDR_") OrElse
                                                 t.ToUpper.StartsWith("IDD_") Then

                                        rh.NewResourceIDWithSymbol(t, mHighestResourceIDValue)
                                        mHighestResourceIDName = t
                                    ElseIf t.ToUpper.StartsWith("IDC_") Then

                                        rh.NewControlID(t, mHighestControlIDValue)
                                        mHighestControlIDName = t
                                    End If
                                Case enumSection.Dialog
                                    ' Dialog lines are kept untrimmed and in order, blank lines
                                    ' included.
                                    sb.AppendLine(sLine)
                            End Select
                        Else
                            ' This is a SECTION start.
                            ' Initialize depending on the section start found.
                            Dim name As String = match(0).Groups("name").Value.ToUpper
                            Select Case name
                                Case "SYMBOLS"
                                    CurrentSection = enumSection.Symbols
                                    foundSymbols = True
                                Case "DIALOG"
                                    CurrentSection = enumSection.Dialog
                                    foundDialog = True
                                ' An unknown section resets the state to None, so its lines are
                                ' skipped until the next SYMBOLS or DIALOG header.
                                Case Else
                                    CurrentSection = enumSection.None
                            End Select
                        End If
                    End If

                Loop While sLine IsNot Nothing

                ' A missing section only triggers a message; any DIALOG text that was found is
                ' still inserted below.
                If foundSymbols AndAlso foundDialog Then
                Else
                    Dim msg As String = ml_string(1565, "The following sections are missing in the SelectLanguage.ini file:")
                    If Not foundSymbols Then
                        msg &= vbCrLf & "[SYMBOLS]"
                    End If
                    If Not foundDialog Then
                        msg &= vbCrLf & "[DIALOG]"
                    End If
                    Await ErrorMessageService.ShowMessageAsync(msg, MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)
                End If

            End If


            If Success Then
                ' An empty buffer, meaning no DIALOG section or one without lines, skips the
                ' insertion.
                If sb.Length > 0 Then
                    Await InsertDialogResourceAsync(sb.ToString)
                End If
            End If

            ' The reader may be Nothing after a failed open, so it is closed only when it exists.
            If ir IsNot Nothing Then
                ir.Close()
                ir.Dispose()
                ir = Nothing
            End If

            Await rh.SaveAsync()
        End Using
    End Function


    Public Async Function ScanSingleRcFileExAsync() As Task
        ProgressBarService.GetService.ProgressText = $"Scanning dialogs and menus in {IO.Path.GetFileName(mFullPath)}"
        Log("Scanning resource file {0}", mFullPath)
        ' A fresh map is created for each scan, so templates from an earlier scan are not carried
        ' over.
        mTemplateMap = New TwoLevelTemplateMap(mMLProject)

        For Each fn As String In AllFiles
            SaveFileIfOpen(fn)
            DetectConditionalCompilation(fn)
            GetTemplatesFromRcCore(fn)
        Next
        ' This must run after every file has fed the map, because PrimaryTemplates and
        ' SecondaryTemplates are read only afterwards.
        mTemplateMap.CreatePhaseTwoLists()

        For Each rt As ResourceTemplate In mTemplateMap.PrimaryTemplates.Values
            Await ScanRcTemplateAsync(mFile.InternalName, rt)
        Next

        For Each rt As ResourceTemplate In mTemplateMap.SecondaryTemplates
            ' Secondary templates whose culture is not one of the project's languages are skipped,
            ' since the lookup by IETF tag returns Nothing for them.
            Dim ci As MyCultureInfo = mMLProject.Languages.GetByIetfTag(rt.ci.Name)
            If ci Is Nothing Then Continue For
            Await GetTranslationsFromRcTemplateAsync(rt, ci)
        Next

        ' The missing-language check runs only when the project does not use a separate rc file
        ' per language.
        If mMLProject.MfcPerLanguageRcFile Then
        Else
            Await CheckMissingLanguageResourcesAsync(mFullPath)
        End If

    End Function


    Public Async Function RenameSymbolAsync(ByVal OldName As String, ByVal NewName As String, ByVal IDValue As Integer) As Task

        Using rh As New clsResH(mFileContainingNext, mHighestResourceIDName, mHighestResourceIDValue,
                                  mHighestControlIDName, mHighestControlIDValue)

            ' The rename is written only when SaveAsync runs before rh is disposed.
            rh.RenameSymbol(OldName, NewName, IDValue)
            Await rh.SaveAsync()
        End Using
    End Function
End Class
