''' <summary>
''' Reads a Windows resource script line by line and collects the text of its STRINGTABLE entries
''' into a dictionary keyed by numeric id, with one translation per language tag. When an #include
''' line names a .h file, ReadResourceH scans that header for #define symbols so that entries keyed
''' by a symbol name can be mapped to a number. Because headers are read only when their line is
''' reached, a symbol must be included before the table that uses it. A LANGUAGE line sets the
''' language for the entries that follow it. A resource's outermost END brings back the language
''' that was in force outside any DIALOG, MENU or similar block. Both methods show errors in a
''' dialog instead of throwing them.
''' </summary>
Public Class clsSimpleRcFile
    ''' <summary>
    ''' The three collections are filled in place and keep whatever they already held. Locales gains
    ''' the tag of every LANGUAGE line that is handled.
    ''' </summary>
    Public Shared Sub ReadStringTable(ByVal FullPathToRcFile As String, ByVal ResourceHSymbols As SortedDictionary(Of String, Integer), ByVal StringTable As Dictionary(Of Integer, MultiLangCommon.RcStringResource), ByVal Locales As HashSet(Of String))
        Dim rgxWhiteSpaces As New Text.RegularExpressions.Regex("\s+")

        Try

            ' The third argument lets a byte order mark override the system default code page.
            Using sr As New IO.StreamReader(FullPathToRcFile, System.Text.Encoding.Default, True)
                If Not sr Is Nothing Then
                    Dim Line As String = Nothing
                    Dim instring As Boolean = False
                    Dim StringSym As String = Nothing
                    Dim StringVal As String = Nothing
                    Dim ParseRcStringTable As Boolean = False
                    ' Set when a DIALOG, MENU or similar header appears at top level; while it is
                    ' set, LANGUAGE lines do not change the default.
                    Dim instringtable As Boolean = False
                    ' Nesting depth of BEGIN or { lines; when it falls back to zero, the current
                    ' resource is closed.
                    Dim bracecount As Integer = 0

                    ' Language under which entries are stored as they are read; it starts unset,
                    ' so entries before any LANGUAGE line are skipped.
                    Dim LastValidLCID As Integer = -1
                    Dim LastValidCulture As System.Globalization.CultureInfo = Nothing

                    ' Language restored whenever a resource block closes.
                    Dim DefaultLCID As Integer = -1
                    Dim DefaultCulture As System.Globalization.CultureInfo = Nothing


                    Do
                        Line = sr.ReadLine

                        If Not Line Is Nothing AndAlso Line.Length > 0 Then
                            ' Leading whitespace is removed so that indented keywords still match.
                            Line = Line.TrimStart

                            If Line.Length > 0 Then

                                ' The limit of 2 keeps the rest of the line intact, so IDS_HELLO
                                ' "Hi there" gives IDS_HELLO and "Hi there".
                                Dim LineElements() As String = rgxWhiteSpaces.Split(Line, 2)

                                If Not LineElements Is Nothing AndAlso LineElements.Length > 0 AndAlso LineElements(0).Length > 0 Then
                                    Select Case LineElements(0)
                                        Case "#include"
                                            ' Drops the first and last characters, the quotes or
                                            ' angle brackets, so "resource.h" becomes resource.h.
                                            Dim IncludeFilename As String = LineElements(1).Substring(1, LineElements(1).Length - 2)
                                            If IncludeFilename.EndsWith(".h") Then
                                                Dim FullPathToIncludeFile As String = Nothing

                                                If IO.Path.IsPathRooted(IncludeFilename) Then
                                                    FullPathToIncludeFile = IncludeFilename
                                                Else
                                                    ' A relative include resolves against the folder of
                                                    ' the .rc file.
                                                    FullPathToIncludeFile = IO.Path.Combine(IO.Path.GetDirectoryName(FullPathToRcFile), IncludeFilename)
                                                End If

                                                If IO.File.Exists(FullPathToIncludeFile) Then
                                                    ' A header that does not exist is passed over
                                                    ' without a message.
                                                    ReadResourceH(FullPathToIncludeFile, ResourceHSymbols)
                                                End If

                                            End If
                                        Case "LANGUAGE"
                                            If LineElements.Length > 1 Then
                                                StringVal = LineElements(1)
                                                ' Commas become spaces so that LANG_ENGLISH,
                                                ' SUBLANG_ENGLISH_US splits into two words.
                                                StringVal = StringVal.Replace(",", " ")

                                                LineElements = rgxWhiteSpaces.Split(StringVal)

                                                If Not LineElements Is Nothing AndAlso LineElements.Length > 0 Then
                                                    ' The primary and sub-language words are passed
                                                    ' along with the current LCID and culture, and the
                                                    ' culture's tag is then added to Locales.
                                                    LcidAndCultureForLangSubLang(LineElements(0), LineElements(1), LastValidLCID, LastValidCulture)
                                                    Locales.Add(LastValidCulture.IetfLanguageTag)
                                                End If

                                                ' Outside a DIALOG or MENU style resource, the new
                                                ' language also becomes the default that is restored
                                                ' after each block.
                                                If Not instringtable Then
                                                    DefaultLCID = LastValidLCID
                                                    DefaultCulture = LastValidCulture
                                                End If

                                            End If
                                        Case "STRINGTABLE"
                                            ' Entries are parsed from here until the closing END
                                            ' brings bracecount back to zero.
                                            ParseRcStringTable = True
                                        Case "BEGIN", "{"
                                            bracecount += 1
                                        Case "END", "}"
                                            ' An END at depth zero is ignored, so the count never
                                            ' goes negative.
                                            If bracecount > 0 Then
                                                bracecount -= 1
                                                If bracecount = 0 Then
                                                    instringtable = False
                                                    ParseRcStringTable = False
                                                    ' Closing a resource undoes any LANGUAGE line given
                                                    ' inside it.
                                                    LastValidLCID = DefaultLCID
                                                    LastValidCulture = DefaultCulture
                                                End If
                                            End If
                                        Case Else
                                            If ParseRcStringTable Then
                                                ' The first word is the id: a decimal number, a 0x
                                                ' hex number, or a header symbol.
                                                StringSym = LineElements(0)
                                                Dim UsesSymbol As Boolean = False

                                                If LineElements.Length > 1 Then
                                                    StringVal = LineElements(1).TrimEnd
                                                Else
                                                    StringVal = ""
                                                End If

                                                ' When the text sits on the next line, that line is
                                                ' consumed here and so never passes through the
                                                ' keyword Select.
                                                If StringVal.Length = 0 AndAlso Not sr.EndOfStream Then
                                                    StringVal = sr.ReadLine.Trim
                                                End If

                                                ' Anything after the closing quote, such as a comment,
                                                ' is not part of the text.
                                                If StringVal.StartsWith("""") AndAlso StringVal.LastIndexOf(""""c) > 0 Then
                                                    StringVal = StringVal.Substring(0, StringVal.LastIndexOf(""""c) + 1)
                                                End If

                                                Dim Value As String = Nothing
                                                If StringVal.Length > 2 Then
                                                    ' Removes the surrounding quotes, so "Hi" becomes
                                                    ' Hi, and then decodes RC escapes; a value of two
                                                    ' characters or fewer, such as "", becomes empty.
                                                    Value = StringVal.Substring(1, StringVal.Length - 2)
                                                    Value = MultiLangCommon.EscapeUtil.UnEscape(Value, MultiLangCommon.enumProgrammingLanguage.clRCFile, False)
                                                Else
                                                    Value = ""
                                                End If

                                                Dim id As Integer
                                                Dim Success As Boolean = False

                                                ' A hex id such as 0x1F parses as 31.
                                                If StringSym.ToLower.StartsWith("0x") Then
                                                    Success = Integer.TryParse(StringSym.Substring(2), Globalization.NumberStyles.HexNumber, Nothing, id)
                                                Else
                                                    Success = Integer.TryParse(StringSym, id)
                                                End If

                                                If Not Success Then
                                                    ' The symbol fallback works only if the header was
                                                    ' included earlier in the file.
                                                    If ResourceHSymbols.ContainsKey(StringSym) Then
                                                        id = ResourceHSymbols(StringSym)
                                                        Success = True
                                                        UsesSymbol = True
                                                    Else
                                                        Log("Unknown resource symbol {0}", StringSym)
                                                    End If
                                                End If

                                                ' An entry with no LANGUAGE statement in force has no language to be
                                                ' stored under, so it is skipped.
                                                If Success AndAlso LastValidCulture IsNot Nothing Then 'the id of this string is now valid

                                                    Dim r As MultiLangCommon.RcStringResource = Nothing
                                                    If StringTable.ContainsKey(id) Then
                                                        r = StringTable(id)
                                                    Else
                                                        ' The symbol name is kept only when the id came from
                                                        ' a symbol, and only the first entry seen for an id
                                                        ' creates the record.
                                                        r = New MultiLangCommon.RcStringResource(id, If(UsesSymbol, StringSym, Nothing))
                                                        StringTable.Add(id, r)
                                                    End If

                                                    ' A later entry with the same id and language
                                                    ' replaces the earlier text.
                                                    If r.Translations.ContainsKey(LastValidCulture.IetfLanguageTag) Then
                                                        r.Translations.Item(LastValidCulture.IetfLanguageTag) = Value
                                                    Else
                                                        r.Translations.Add(LastValidCulture.IetfLanguageTag, Value)
                                                    End If

                                                End If

                                            ElseIf LineElements.Length > 1 Then
                                                ' Outside a string table, the second word of a line
                                                ' such as IDD_ABOUT DIALOGEX 0, 0, 200, 100 gives
                                                ' the resource type.
                                                LineElements = rgxWhiteSpaces.Split(LineElements(1))
                                                Select Case LineElements(0)
                                                    Case "DIALOG", "DIALOGEX", "MENU", "MENUEX", "ACCELERATORS", "RCDATA", "TOOLBAR"
                                                        ' Only a top-level header sets the flag; nested
                                                        ' headers leave it as it is.
                                                        If bracecount = 0 Then
                                                            instringtable = True
                                                        End If
                                                End Select
                                            End If
                                    End Select
                                End If
                            End If
                        End If
                    Loop Until Line Is Nothing
                End If
            End Using

        Catch ex As Exception
            ' Any exception, including a missing file, ends parsing, and the collections keep what
            ' was added up to that point.
            MultiLangServices.ErrorMessageService.ShowErrorDialog(ex, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Adds each #define whose value is a positive decimal or a hex number; a name already present
    ''' keeps its first value.
    ''' </summary>
    Private Shared Sub ReadResourceH(ByVal ResourceHFile As String, ByVal ResourceHSymbols As SortedDictionary(Of String, Integer))
        ' The name may not contain "(", so function-like macros are excluded. The value must be
        ' followed by whitespace, so a define at the very end of the text with no newline after it
        ' is not matched. A decimal value starting with 0 does not match.
        Dim rgxDeclareSymbol As New Text.RegularExpressions.Regex("#define\s+(?<name>[^\s\(]+)\s+(?<value>(0x[0-9a-fA-F]+)|([1-9][0-9]*))\s", Text.RegularExpressions.RegexOptions.IgnoreCase)

        Dim content As String = Nothing
        Dim matchesDeclareSymbol As Text.RegularExpressions.MatchCollection = Nothing

        Try
            Using sr As New IO.StreamReader(ResourceHFile, System.Text.Encoding.Default, True)
                If Not sr Is Nothing Then

                    content = sr.ReadToEnd()
                    matchesDeclareSymbol = rgxDeclareSymbol.Matches(content)

                    For Each m As Text.RegularExpressions.Match In matchesDeclareSymbol
                        Dim name = m.Groups("name")
                        Dim value = m.Groups("value")
                        Dim sName As String = name.Value
                        Dim sValue As String = value.Value
                        Dim iValue As Integer

                        If sValue.ToLower.StartsWith("0x") Then
                            ' With HexNumber, eight hex digits with the top bit set parse as a
                            ' negative number; for example, 0xFFFFFFFF gives -1.
                            iValue = Integer.Parse(sValue.Substring(2), Globalization.NumberStyles.HexNumber)
                        Else
                            ' A decimal value larger than Integer.MaxValue throws an
                            ' OverflowException, which ends the scan.
                            iValue = Integer.Parse(sValue)
                        End If

                        If Not ResourceHSymbols.ContainsKey(sName) Then
                            ResourceHSymbols.Add(sName, iValue)
                        End If
                    Next

                End If
            End Using

        Catch ex As Exception
            ' A failure stops the scan, and symbols added before it remain in the dictionary.
            MultiLangServices.ErrorMessageService.ShowErrorDialog(ex, Nothing)
        End Try

    End Sub

End Class
