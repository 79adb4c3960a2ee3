' Rewrites a resource script so that controls in dialog and menu blocks that lack a unique
' identifier get a generated symbol, and stores quoted texts in the project's translation store.
' RemoveIdcStaticInFileAsync renames the rc file to a backup, reads the backup line by line,
' splits each line into tokens with RegExTokens, and writes every line, changed or not, back to
' the original path. BEGIN/END nesting and LANGUAGE statements decide when a dialog or menu block
' starts and ends. New symbols are registered through the clsResH object and mResourceHSymbols.
' StoreQuotedTextAsync resolves a control to its string id and passes the work to
' StoreQuotedTextForStringIdAsync, which shares its outcome through Ref(Of Boolean) flags.
Imports System.Drawing.Font
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports MultiLangBase
Imports MultiLangCommon

Imports MultiLangProject
Imports MultiLangProjectDatabase.ProjectDatabase
Imports MultiLangProjectDatabase

Partial Public Class clsRcFile

  ' Visual studio's resource compiler doesn't parse dialog properties, the
  ' dialog is just copied to tyhe resource file. Therefore, we need our own
  ' parsing routine.

#Region "Parse a rc file for strings in it - Dialogs "

  Private Async Function RemoveIdcStaticInFileAsync(ByVal FullPathToRcFile As String, ByVal ResH As clsResH) As Task
    Dim CurrentLangId As Integer
    Dim InputStream As StreamReader
    Dim OutputStream As StreamWriter

    CloseRc(FullPathToRcFile)

    ' If the rename fails, nothing is read or written.
    Dim Renamed As (Successful As Boolean, NewRcFile As String) = Await RenameFileToBackupAsync(FullPathToRcFile)
    If Renamed.Successful Then
      Try
        ' Reads with the system default code page unless a byte order mark says otherwise; the
        ' output below is always UTF-16, so the rewritten file can change encoding.
        InputStream = New StreamReader(Renamed.NewRcFile, System.Text.Encoding.Default, True)
      Catch ex As Exception
        Log("Failed to open input file {0}", Renamed.NewRcFile)
        InputStream = Nothing
      End Try
      Try
        OutputStream = New StreamWriter(FullPathToRcFile, False, System.Text.Encoding.Unicode)
      Catch ex As Exception
        Log("Failed to open output file {0}", FullPathToRcFile)
        OutputStream = Nothing
      End Try

      ' If only one stream opened, the loop is skipped, but that stream is still closed after it.
      If Not InputStream Is Nothing AndAlso Not OutputStream Is Nothing Then
        Dim Line As String
        Dim SplitLine As Text.RegularExpressions.MatchCollection

        Dim Culture As System.Globalization.CultureInfo = Nothing
        Dim LangId As Integer
        Dim LangCulture As System.Globalization.CultureInfo
        ' Counts BEGIN/{ nesting; a dialog or menu block ends when this returns to zero.
        Dim CurrentBeginLevel As Integer = 0
        Dim scanningDialog As Boolean = False
        Dim DialogIdString As String = Nothing
        Dim DialogID As String = Nothing
        Dim ControlSymbol As String = Nothing
        Dim ControlIndex As Integer = 0
        ' Both sets are created anew each time a DIALOG or MENU header is seen, so counts and seen
        ' symbols are per block.
        Dim IDCsHash As HashSet(Of String) = Nothing
        Dim ControlHash As Dictionary(Of String, Integer) = Nothing

        Do
          Line = InputStream.ReadLine
          If Not Line Is Nothing Then
            ' The first token is the keyword, or the block name in a header line such as
            ' "IDD_ABOUT DIALOGEX ...".
            SplitLine = RegExTokens.Matches(Line)

            If SplitLine.Count >= 1 Then
              Dim Keyword As String = SplitLine(0).Value
              Select Case Keyword
                Case "LANGUAGE"
                  If SplitLine.Count >= 3 Then
                    ' Inside a block, a LANGUAGE that differs from the current language stops
                    ' renaming for the rest of that block; outside a block, it sets the current
                    ' language.
                    If scanningDialog Then
                      LangId = -1 : LangCulture = Nothing
                      LcidAndCultureForLangSubLang(SplitLine(1).Value, SplitLine(2).Value, LangId, LangCulture)
                      If LangId <> CurrentLangId Then scanningDialog = False
                    Else
                      LcidAndCultureForLangSubLang(SplitLine(1).Value, SplitLine(2).Value, CurrentLangId, Culture)
                    End If
                  End If
                Case "BEGIN", "{"
                  CurrentBeginLevel += 1
                Case "END", "}"
                  ' An END with no open BEGIN is ignored so the level never goes negative.
                  If CurrentBeginLevel > 0 Then
                    CurrentBeginLevel -= 1
                    If CurrentBeginLevel = 0 Then
                      scanningDialog = False
                    End If
                  End If
                Case "AUTO3STATE", "AUTOCHECKBOX", "AUTORADIOBUTTON", "CHECKBOX", "CONTROL", "CTEXT", "DEFPUSHBUTTON",
                  "GROUPBOX", "LTEXT", "PUSHBOX", "PUSHBUTTON", "RADIOBUTTON", "RTEXT", "STATE3", "MENUITEM"
                  If scanningDialog Then
                    ' We are entering a dialog
                    ' We need to check if the dialog controls identifier is the
                    ' standard windows IDC_* identifiers. If so, we will change it
                    ' to a unique id.
                    If Not (Keyword = "MENUITEM" AndAlso SplitLine.Count = 2 AndAlso SplitLine(1).Value = "SEPARATOR") Then
                      ' Counting happens only for controls that HandleDialogControl accepts.
                      If HandleDialogControl(SplitLine, ControlIndex, Line, InputStream) Then
                        Dim ControlNumber As Integer
                        ' The first control of a keyword gets 0, the next 1, and so on; the third
                        ' LTEXT in a block therefore gets ControlNumber 2.
                        If ControlHash.ContainsKey(Keyword) Then
                          ControlHash.Item(Keyword) += 1
                        Else
                          ControlHash.Item(Keyword) = 0
                        End If
                        ControlNumber = ControlHash.Item(Keyword)
                        ' With fewer than three tokens, the identifier is expected on the next
                        ' line; that line is joined with CRLF, so the output keeps both lines, and
                        ' only one extra line is read.
                        If SplitLine.Count < 3 Then
                          Line = Line & vbCrLf & InputStream.ReadLine
                          SplitLine = RegExTokens.Matches(Line)
                        End If

                        If SplitLine.Count >= 3 Then
                          ControlSymbol = SplitLine(2).Value
                          ' Renamed when the id is IDC_STATIC or -1, or when the symbol was
                          ' already used earlier in the same block. For IDD_ABOUT, the third LTEXT
                          ' becomes IDC_ABOUT_LTEXT_002.
                          If ControlSymbol = "IDC_STATIC" OrElse ControlSymbol = "-1" OrElse IDCsHash.Contains(ControlSymbol) Then
                            ' We have a control without a proper unique id
                            Dim NewId As String = String.Format("IDC_{0}_{1}_{2:D3}", DialogID, Keyword, ControlNumber)
                            ' We just change the symbol name and associate 
                            ' it with a new unique number
                            If Not ResH.SymbolExists(NewId) Then
                              ResH.NewResourceIDWithSymbol(NewId, mHighestControlIDName)
                            End If

                            ' Modify the Rc data and replace the symbol
                            Line = Line.Remove(SplitLine(2).Index, SplitLine(2).Length)
                            ' Removing and inserting at the same token index replaces the
                            ' identifier in place. The index refers to the current Line, which may
                            ' include a joined continuation line.
                            Line = Line.Insert(SplitLine(2).Index, NewId)

                            If mResourceHSymbols IsNot Nothing Then
                              If mResourceHSymbols.ContainsKey(mHighestControlIDName) Then
                                'raise error symbol exists, should have been unique.
                                Log("Duplicate symbol {0}", mHighestControlIDName)
                              Else
                                mResourceHSymbols.Add(mHighestControlIDName, mHighestControlIDValue)
                              End If
                            End If

                            ' The generated name is recorded so that a later control using that
                            ' name in the same block is also renamed.
                            IDCsHash.Add(NewId)
                          Else
                            ' The first use of a proper symbol is kept; a second use in the same
                            ' block is then treated as a duplicate.
                            IDCsHash.Add(ControlSymbol)
                          End If
                        End If

                      End If
                    End If
                  End If
                Case Else
                  If SplitLine.Count >= 2 Then
                    Select Case SplitLine(1).Value
                      Case "DIALOG", "DIALOGEX"
                        ' A DIALOG or DIALOGEX header counts only at nesting level zero.
                        If CurrentBeginLevel = 0 Then
                          ' Dialogs cannot be nested.  Simply ignore if we aren't in zero level
                          DialogIdString = Keyword
                          scanningDialog = True
                          ControlHash = New Dictionary(Of String, Integer)()
                          IDCsHash = New HashSet(Of String)
                          ' Strips the prefix without regard to case only when something follows
                          ' it: "IDD_ABOUT" gives "ABOUT", while "IDD_" stays as it is.
                          If DialogIdString.Length > 4 AndAlso DialogIdString.StartsWith("IDD_", StringComparison.InvariantCultureIgnoreCase) Then
                            DialogID = DialogIdString.Substring(4)
                          Else
                            DialogID = DialogIdString
                          End If
                        End If
                      Case "MENU", "MENUEX"
                        If CurrentBeginLevel = 0 Then
                          ' Menus cannot be nested.  Simply ignore if we aren't in zero level
                          DialogIdString = Keyword
                          scanningDialog = True
                          ControlHash = New Dictionary(Of String, Integer)()
                          IDCsHash = New HashSet(Of String)
                          ' Menus use the IDR_ prefix in the same way that dialogs use IDD_.
                          If DialogIdString.Length > 4 AndAlso DialogIdString.StartsWith("IDR_", StringComparison.InvariantCultureIgnoreCase) Then
                            DialogID = DialogIdString.Substring(4)
                          Else
                            DialogID = DialogIdString
                          End If
                        End If
                    End Select
                  End If
              End Select
            End If

            ' Every line read is written back, including comments and lines this loop doesn't
            ' recognise.
            OutputStream.WriteLine(Line)
          End If
        Loop While Not Line Is Nothing
      End If

      ' Close all files.
      If OutputStream IsNot Nothing Then
        ' The output stream is closed first so the rewritten rc file is flushed before the backup
        ' is released.
        OutputStream.Close()
        OutputStream.Dispose()
        OutputStream = Nothing
      End If
      If InputStream IsNot Nothing Then
        InputStream.Close()
        InputStream.Dispose()
        InputStream = Nothing
      End If
    End If

  End Function

  ''' <summary>
  ''' Texts are keyed by "ParentID.ItemID". For example, "IDD_ABOUT" and "IDOK" give
  ''' "IDD_ABOUT.IDOK". If no property is found for that id, the text is dropped without a message.
  ''' </summary>
  Private Async Function StoreQuotedTextAsync(
      ByVal ParentID As String,
      ByVal ItemID As String,
      ByVal IetfTag As String,
      ByVal NeutralIetfTag As String,
      ByVal OriginalIetfTag As String,
      ByVal mci As MyCultureInfo,
      ByVal QuotedString As String,
      ByVal StringsImported As Ref(Of Boolean),
      ByVal UnlicensedLimit As Ref(Of Boolean)) As Task

    Dim ControlID As String = ParentID & "." & ItemID
    Dim ctlprop As MultiLangProjectDatabase.IControlProperty = mMLProject.ProjectInfo.FindProperty(ParentID, ControlID)
    If ctlprop IsNot Nothing Then
      Await StoreQuotedTextForStringIdAsync(ctlprop.StringID, IetfTag, NeutralIetfTag, OriginalIetfTag, mci, QuotedString, StringsImported, UnlicensedLimit)
    End If

  End Function

  ''' <summary>
  ''' Saves one decoded text for a string id and language, but only when it is new or differs from
  ''' what is stored. StringsImported and UnlicensedLimit are shared with the caller across calls.
  ''' </summary>
  Private Async Function StoreQuotedTextForStringIdAsync(
      ByVal StringID As Integer,
      ByVal IetfTag As String,
      ByVal NeutralIetfTag As String,
      ByVal OriginalIetfTag As String,
      ByVal mci As MyCultureInfo,
      ByVal QuotedString As String,
      ByVal StringsImported As Ref(Of Boolean),
      ByVal UnlicensedLimit As Ref(Of Boolean)) As Task

    Dim resStatus As MultiLangProjectDatabase.ITranslationStore.AddTranslationStatus
    Dim DecodeableString As String
    Dim OriginalString As String = Nothing

    ' Convert any escaped text that needs to be
    DecodeableString = QuotedString.Substring(1, QuotedString.Length - 2)
    ' The first and last characters, the quotes, are removed before the RC escapes are decoded. A
    ' string shorter than two characters makes Substring throw.
    DecodeableString = EscapeUtil.UnEscape(DecodeableString, enumProgrammingLanguage.clRCFile, False)

    ' If we can't get the original text or if it is not the same then resave all of it.
    If Not GetTextForStringID(StringID, IetfTag, NeutralIetfTag, OriginalIetfTag, OriginalString) OrElse (DecodeableString <> OriginalString) Then
      ' The original language is saved as original text. Other languages are saved as imported
      ' localizations only until UnlicensedLimit has been set.
      If IetfTag = OriginalIetfTag Then
        resStatus = Await mMLProject.StoreTextAsync(StringID, mci, DecodeableString, MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsOriginalText)
      ElseIf Not UnlicensedLimit.Value Then
        resStatus = Await mMLProject.StoreTextAsync(StringID, mci, DecodeableString, MultiLangProjectDatabase.ITranslation.enumTranslationStatus.tsImportedLocalization)
      End If
      ' Take note that we spent time importing...
      StringsImported.Value = True
      ' A Cancelled result sets the shared UnlicensedLimit, so later calls given the same Ref stop
      ' storing non-original languages.
      If resStatus = ITranslationStore.AddTranslationStatus.Cancelled Then
        ' Tell all others that we are now unlicensed.
        UnlicensedLimit.Value = True
      End If
    End If

  End Function

#End Region

End Class
