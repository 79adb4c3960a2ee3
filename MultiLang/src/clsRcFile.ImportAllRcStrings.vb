' Imports the strings of resource script files into the translation store by reading each script
' line by line as a small state machine. The public import method walks AllFiles in order and
' hands each path to the core reader. The core reader tracks the current LANGUAGE, the BEGIN/END
' nesting depth and whether a DIALOG, MENU or STRINGTABLE block is open. It passes each caption,
' control text, popup and menu item text to StoreQuotedTextAsync under a parent ID and a key. The
' removal method touches only the files that contain the given language.
Imports System.IO
Imports System.Text
Imports System.Globalization
Imports System.Threading.Tasks
Imports System.Text.RegularExpressions
Imports MultiLangCommon
Imports MultiLangProjectDatabase
Imports MultiLangServices

Imports MultiLang.ProjectInfoExtensions
Imports System.Windows.Forms

Partial Public Class clsRcFile

  ''' <summary>
  ''' Files are imported one after another, never in parallel. The same two Ref objects are passed
  ''' for every file, so values written into them while reading one file are still there when later
  ''' files are read.
  ''' </summary>
  Public Async Function ImportAllRcStringsFromFileAsync(ByVal StringsImported As Ref(Of Boolean), ByVal UnlicensedLimit As Ref(Of Boolean)) As Task

    For Each binfile In AllFiles
      Await ImportAllRcStringsFromCoreAsync(binfile, StringsImported, UnlicensedLimit)

    Next    'binfile

  End Function

  Private Async Function ImportAllRcStringsFromCoreAsync(ByVal FullPathToRcFile As String,
                                                         ByVal StringsImported As Ref(Of Boolean),
                                                         ByVal UnlicensedLimit As Ref(Of Boolean)) As Task
    ' Runs before the reader opens the path, so whatever it does to the file on disk happens
    ' before any line is read.
    SaveFileIfOpen(FullPathToRcFile)

    Dim srInputFile As StreamReader
    Try
      ' The third argument lets a byte order mark choose the encoding; a file without one is
      ' decoded with Encoding.Default.
      srInputFile = New StreamReader(FullPathToRcFile, System.Text.Encoding.Default, True)
    Catch ex As Exception
      Log("Failed to open input file {0}", FullPathToRcFile)
      srInputFile = Nothing
    End Try

    If srInputFile Is Nothing Then
      ' The message puts the path on its own line ({0} is the newline, {1} the path). The function
      ' then returns without reading anything.
      Await ErrorMessageService.ShowMessageAsync(String.Format(ml_string(1408, "Failed to open resource script file{0}{1}{0}"), vbNewLine, FullPathToRcFile), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
      Exit Function
    End If

    Dim bLanguageApplied As Boolean = False     ' we apply language blocks for languages found in MultiLang Editor project
    Dim bInStringTable As Boolean = False       ' handle stringtable blocks
    Dim bInDialog As Boolean = False            ' handle dialog block
    Dim bInMenu As Boolean = False              ' handle menu block

    Dim iBlockLevel As Integer = 0              ' count BEGIN ... END nesting in LanguageApplied block

    Dim iPathLanguageLCID As Integer
    Dim oPathLanguageCulture As MyCultureInfo
    Dim ciPathLanguage As CultureInfo
    Dim sPathLanguageIetfTag As String
    Dim sPathLanguageParentIetfTag As String
    Dim sOriginalIetfTag As String

    ' These hold the language state set by a top-level LANGUAGE statement. Each END that brings
    ' the nesting back to zero restores them, so a LANGUAGE line inside one resource does not
    ' affect the resources that follow it.
    Dim iSaveLCID = 0
    Dim bSaveLanguageApplied As Boolean = False
    Dim ciSaveOriginalLanguage As CultureInfo
    Dim oSaveOriginalLanguage As MyCultureInfo
    Dim sSaveOriginalLanguageIetfTag As String
    Dim sSavePathLanguageParentIetfTag As String
    Dim sSaveOriginalIetfTag As String

    Dim sParentStringID As String
    Dim sPopup4ID As String

    Dim collLevelIDs As Stack(Of Integer) = New Stack(Of Integer)

    Dim iMyPopupLevel As Integer

    Dim translationStore = mMLProject.TranslationStore
    Dim nBoxNum As Integer = 0
    Dim sLine As String

    Dim matches As MatchCollection
    Dim sToken As String
    Dim sId As String

    ' existing IDs, sorted
    Dim collExistingIDs = New List(Of Integer)

    For Each id As IStringID In mMLProject.TranslationStore.ProjectStringIDs
      collExistingIDs.Add(id.ID)
    Next

    collExistingIDs.Sort()
    sOriginalIetfTag = mMLProject.OriginalIetfTag

    Try
    While True
      ' read & analyze line
      sLine = srInputFile.ReadLine()

      If sLine Is Nothing Then
        Exit While
      End If

      ' The first token is either a statement keyword or a resource name; lines that yield no
      ' token are skipped.
      matches = RegExTokens.Matches(sLine)
      If matches.Count < 1 Then
        Continue While
      End If

      sToken = matches.Item(0).Value

      Select Case sToken
        Case "LANGUAGE"
          bLanguageApplied = False
          oPathLanguageCulture = Nothing

          If matches.Count < 3 Then
            Continue While
          End If

          ' The code then reads iPathLanguageLCID and ciPathLanguage as the results. A zero LCID
          ' or a missing culture leaves bLanguageApplied False, so texts under that LANGUAGE are
          ' not stored.
          LcidAndCultureForLangSubLang(matches.Item(1).Value, matches.Item(2).Value, iPathLanguageLCID, ciPathLanguage)
          If iPathLanguageLCID <> 0 AndAlso ciPathLanguage IsNot Nothing Then
            sPathLanguageIetfTag = ciPathLanguage.Name
            bLanguageApplied = mMLProject.Languages.ExistsByLCID(iPathLanguageLCID)

            If bLanguageApplied Then
              oPathLanguageCulture = New MyCultureInfo(ciPathLanguage)
              ' A parent tag is kept only when a translation in that parent exists. For example,
              ' "de-DE" keeps "de" only if the store has a "de" language; neutral cultures and
              ' cultures whose parent is invariant get "".
              If ciPathLanguage.IsNeutralCulture OrElse ciPathLanguage.Parent Is CultureInfo.InvariantCulture Then
                sPathLanguageParentIetfTag = ""
              Else
                sPathLanguageParentIetfTag = ciPathLanguage.Parent.Name
                If translationStore.GetLanguage(sPathLanguageParentIetfTag) Is Nothing Then
                  ' no translation exists in parent language
                  sPathLanguageParentIetfTag = ""
                End If
              End If
            End If
          End If
          ' A LANGUAGE line inside a DIALOG or MENU applies only to that resource, so the saved
          ' file-level state is left unchanged.
          If bInDialog OrElse bInMenu Then
            Continue While
          End If
          iSaveLCID = iPathLanguageLCID
          bSaveLanguageApplied = bLanguageApplied
          oSaveOriginalLanguage = oPathLanguageCulture
          ciSaveOriginalLanguage = ciPathLanguage
          sSaveOriginalLanguageIetfTag = sPathLanguageIetfTag
          sSavePathLanguageParentIetfTag = sPathLanguageParentIetfTag
          sSaveOriginalIetfTag = sOriginalIetfTag
          Continue While

        Case "STRINGTABLE"
          ' The flag is set only for languages in the project. While it is set, the Case Else
          ' branch skips every line, so no resource header is detected inside the table.
          If Not bLanguageApplied Then
            Continue While
          End If

          ' STRINGTABLE blocks have no PATH token like DIALOG or MENU
          bInStringTable = True
          Continue While

        Case "BEGIN", "{"
          iBlockLevel += 1
          Continue While

        Case "END", "}"
          ' An unmatched END is ignored so the depth never goes negative.
          If iBlockLevel <= 0 Then
            Continue While
          End If

          iBlockLevel -= 1
          ' Back at depth zero, the open resource has ended, so all block flags clear and the
          ' file-level language returns.
          If iBlockLevel = 0 Then
            bInDialog = False
            bInMenu = False
            bInStringTable = False
            iPathLanguageLCID = iSaveLCID
            bLanguageApplied = bSaveLanguageApplied
            oPathLanguageCulture = oSaveOriginalLanguage
            ciPathLanguage = ciSaveOriginalLanguage
            sPathLanguageIetfTag = sSaveOriginalLanguageIetfTag
            sPathLanguageParentIetfTag = sSavePathLanguageParentIetfTag
            sOriginalIetfTag = sSaveOriginalIetfTag
          End If

          ' The END that closes the menu itself has already cleared bInMenu, so only the ENDs of
          ' popups pop the stack.
          If Not bInMenu Then
            Continue While
          End If

          ' Popping restores the enclosing level's popup counter, so the next sibling popup gets
          ' the next number.
          iMyPopupLevel = collLevelIDs.Pop()
          Continue While

        Case "CAPTION"
          If Not bInDialog OrElse Not bLanguageApplied Then
            Continue While
          End If

          If matches.Count < 2 Then
            Continue While
          End If

          Await StoreQuotedTextAsync(sPopup4ID, "CAPTION", sPathLanguageIetfTag, sPathLanguageParentIetfTag, sOriginalIetfTag, oPathLanguageCulture, matches.Item(1).Value, StringsImported, UnlicensedLimit)

        Case "AUTO3STATE", "AUTOCHECKBOX", "AUTORADIOBUTTON", "CHECKBOX", "CONTROL", "CTEXT", "DEFPUSHBUTTON",
           "GROUPBOX", "LTEXT", "PUSHBOX", "PUSHBUTTON", "RADIOBUTTON", "RTEXT", "STATE3"
          ' HandleDialogControl is evaluated before the language check. It therefore runs for
          ' every control line in a dialog, even when the text will not be stored.
          If Not bInDialog _
          OrElse Not HandleDialogControl(matches, nBoxNum, sLine, srInputFile) OrElse Not bLanguageApplied Then
            Continue While
          End If

          sToken = matches.Item(0).Value
          sId = matches.Item(2).Value

          Await StoreQuotedTextAsync(sPopup4ID, sId, sPathLanguageIetfTag, sPathLanguageParentIetfTag, sOriginalIetfTag, oPathLanguageCulture, matches.Item(1).Value, StringsImported, UnlicensedLimit)

        Case "COMBOBOX", "EDITTEXT", "ICON", "LISTBOX", "SCROLLBAR"
          If Not bInDialog Then
            Continue While
          End If

        Case "MENUITEM"
          If Not bInMenu OrElse matches.Count < 3 OrElse Not bLanguageApplied Then
            Continue While
          End If

          sToken = matches.Item(2).Value
          ' A Stack enumerates from its top, so the innermost level is prefixed first. Inside
          ' popup 2 and its first subpopup (stack 1 over 2), ID_X becomes "1.ID_X" and then
          ' "2.1.ID_X".
          For Each iLevelID As Integer In collLevelIDs
            sToken = iLevelID.ToString & "." & sToken
          Next

          Await StoreQuotedTextAsync(sParentStringID, sToken, sPathLanguageIetfTag, sPathLanguageParentIetfTag, sOriginalIetfTag, oPathLanguageCulture, matches.Item(1).Value, StringsImported, UnlicensedLimit)

        Case "POPUP"
          If Not bInMenu OrElse matches.Count < 2 Then
            Continue While
          End If

          ' The counter counts popups at the current level. A second top-level popup goes from 1
          ' to 2, 2 is pushed, and the counter restarts at 0 for its children.
          iMyPopupLevel += 1
          collLevelIDs.Push(iMyPopupLevel)
          iMyPopupLevel = 0

          sToken = ""
          ' Built from the top down with each number put in front, so the stack 1 over 2 yields
          ' ".2.1" and the key "Popup.2.1".
          For Each iLevelID As Integer In collLevelIDs
            sToken = "." & iLevelID.ToString & sToken
          Next

          sToken = "Popup" & sToken

          ' The numbering above advances even when the language is not applied, so popup keys are
          ' the same whatever languages the file contains.
          If bLanguageApplied Then Await StoreQuotedTextAsync(sParentStringID, sToken, sPathLanguageIetfTag, sPathLanguageParentIetfTag, sOriginalIetfTag, oPathLanguageCulture, matches.Item(1).Value, StringsImported, UnlicensedLimit)

        Case Else           ' PATH or dialog/menu?
          ' Resource headers have at least two tokens: the resource name followed by the resource
          ' type.
          If bInStringTable OrElse matches.Count < 2 Then
            Continue While
          End If

          Select Case matches.Item(1).Value()
            Case "DIALOG", "DIALOGEX"
              ' Resource headers count only at the top level. Their texts are stored only while the
              ' language, which the resource's own LANGUAGE statement may change, is in the project.
              If iBlockLevel <> 0 Then
                Continue While
              End If

              ' The resource name becomes the parent ID under which the caption and control texts
              ' are stored.
              sPopup4ID = matches.Item(0).Value()
              bInDialog = True
              Continue While

            Case "MENU", "MENUEX"
              If iBlockLevel <> 0 Then
                Continue While
              End If

              ' Menu items and popups are stored under this menu name.
              sParentStringID = matches.Item(0).Value()
              bInMenu = True

              ' reset popup nesting vars
              iMyPopupLevel = 0
              ' Each new menu starts its popup numbering from 1 with an empty level stack.
              collLevelIDs.Clear()

          End Select

      End Select

      ' line processed
    End While

    ' EOF reached

    Finally
    ' Runs also when storing a text throws, so the file is always closed.
    If srInputFile IsNot Nothing Then
      srInputFile.Close()
      srInputFile.Dispose()
      srInputFile = Nothing
    End If
    End Try

  End Function

#Region "removal methods"
  ''' <summary>
  ''' Files are processed one at a time.
  ''' </summary>
  Public Async Function RemoveLanguageFromRcFiles(ByVal IetfTag As String) As Task

    For Each binfile In AllFiles
      ' Files that LanguageInFile reports as not containing the language are not passed to the
      ' removal method.
      If Not LanguageInFile(binfile, IetfTag) Then
        Continue For
      End If

      Await RemoveLanguageFromFileAsync(binfile, IetfTag)
    Next
  End Function

#End Region

End Class
