' Builds language-grid rows for controls read from an .rc resource script, and splices a new
' dialog resource into that script. NodeFromRcFileAsync looks up or creates the string ID for a
' control's caption. It then chooses an enabled or disabled node type from the returned visibility
' flag and appends a clsControlsNode under the given parent row. InsertDialogResourceAsync moves
' the .rc file to a backup and copies the backup back to the original path line by line as UTF-16.
' It inserts the dialog text before the first top-level DIALOG or DIALOGEX statement that follows
' a LANGUAGE statement for the project's original language, or appends it at the end if there is
' none. Both methods rely on the class fields mMLProject, mFile and mFullPath.
#Region "Imports"

Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports EnvDTE
Imports EnvDTE80
Imports VSLangProj
Imports Microsoft.VisualStudio.Shell.Interop
Imports System.Globalization
Imports MultiLangCommon
Imports MultiLangCodeParser
Imports MultiLangServices
Imports MultiLangProjectDatabase
Imports MultiLangProject
Imports MultiLangUtil
Imports MultiLangBase

#End Region ' Imports

Partial Public Class clsRcFile

#Region "Rc / Dialog parsing"

    Private Async Function NodeFromRcFileAsync(ComponentName As String, ParentID As String,
                                       ItemID As String, ControlType As String, Caption As String,
                                       ParentNode As clsLanguageGridRow,
                                       IsWrongLanguage As Boolean, Optional SortkeyPrefix As String = "B") _
                                  As Task(Of clsLanguageGridRow)

        Dim StringId As Integer = -1
        Dim FullName As String = ""
        Dim NodeType As enumNodeType
        Dim VisiblePropertyValue As Ref(Of Boolean)
        Dim IsHiddenDefault As Ref(Of Boolean)
        Dim IsHidden As Ref(Of Boolean)

        ' Async functions cannot take ByRef parameters, so these Ref wrappers carry the three
        ' flags that GetStringIDForPropertyAsync sets back to this method.
        IsHidden = New Ref(Of Boolean)(False) : IsHiddenDefault = New Ref(Of Boolean)(False) : VisiblePropertyValue = New Ref(Of Boolean)(False)

        ' For example, ParentID "IDD_ABOUT" and ItemID "IDOK" give "IDD_ABOUT.IDOK", which is the
        ' key for both the string lookup and the node.
        FullName = $"{ParentID}.{ItemID}"
        StringId = Await GetStringIDForPropertyAsync(Me.mMLProject,
            ParentID, FullName, VisiblePropertyValue, IsHidden, IsHiddenDefault)

        Select Case ControlType
            Case "AUTO3STATE", "AUTOCHECKBOX", "AUTORADIOBUTTON",
                 "CHECKBOX", "CONTROL", "CTEXT", "DEFPUSHBUTTON", "GROUPBOX",
                 "LTEXT", "PUSHBOX", "PUSHBUTTON", "RADIOBUTTON", "RTEXT", "STATE3",
                 "POPUP", "MENUITEM"
            Case Else
        End Select

        ' Controls with the ID IDC_STATIC skip both branches, so no string ID is created for them
        ' and the parsed caption is kept.
        If ItemID = "IDC_STATIC" Then
        ElseIf Not VisiblePropertyValue.Value AndAlso
                Me.mMLProject.OriginalLanguageDefined AndAlso Caption.HasContent Then

            ' A property not yet marked visible gets a string entry keyed by FullName when the
            ' project has an original language and the caption is non-empty; the caption becomes
            ' its text and the node is enabled.
            StringId = Await GetOrCreateStringIdForPropertyAsync(Me.mMLProject, ParentID, FullName, FullName, Caption)
            VisiblePropertyValue.Value = True
        ElseIf IsWrongLanguage AndAlso
               StringId <> -1 Then
            ' In a resource block for a language other than the original, the stored
            ' original-language text replaces the parsed caption when one exists.
            Dim Trans As ITranslation = Me.mMLProject.TranslationStore.TranslationForIDAndLang(StringId, Me.mMLProject.OriginalIetfTag)
            If Trans IsNot Nothing Then
                Caption = Trans.Text
            End If
        End If
        If VisiblePropertyValue.Value Then
            NodeType = enumNodeType.ntSimpleProperty
        Else
            NodeType = enumNodeType.ntSimplePropertyDisabled
        End If
        Dim NewRcFileNode = New clsControlsNode(NodeType, Me.mMLProject, ItemID, ParentID, Me.mFile)
        ' With the default prefix "B" and ItemID "IDOK", the key is "BIDOK", so rows sort by
        ' prefix first and then by ID.
        NewRcFileNode.SortKey = SortkeyPrefix & ItemID
        NewRcFileNode.IsHidden = IsHidden.Value
        NewRcFileNode.FullName = FullName
        NewRcFileNode.StringId = StringId
        NewRcFileNode.OriginalText = Caption
        NewRcFileNode.SimpleName = ItemID
        NewRcFileNode.ArrayIndexOrCount = -1
        NewRcFileNode.ResourceName = ItemID
        NewRcFileNode.ProgID = ControlType
        ParentNode.Nodes.Add(NewRcFileNode)

        Return NewRcFileNode

    End Function

    Private Async Function InsertDialogResourceAsync(DialogResource As String) As Task

        Dim srOriginal As StreamReader
        Dim swOutput As StreamWriter

        ' The original file is moved aside first so its path can be rewritten; if that fails, the
        ' method returns with nothing changed.
        Dim Result As (IsSuccess As Boolean, BackupFullName As String) = Await RenameFileToBackupAsync(Me.mFullPath)
        If Not Result.IsSuccess Then
            Return
        End If

        Try
            ' Encoding.Default is used unless a byte-order mark is detected, while output is
            ' always written as UTF-16 with a BOM, whatever encoding the source had.
            srOriginal = New StreamReader(Result.BackupFullName, System.Text.Encoding.Default, True)
        Catch ex As Exception
            srOriginal = Nothing
        End Try
        ' After the message the method continues; the copy below runs only when both streams
        ' opened, and any stream that did open is still closed at the end.
        If srOriginal Is Nothing Then
            Await ErrorMessageService.ShowMessageAsync(String.Format(
                    MLString.ml_string(1417, "Failed to open (backup) file{0}{2}{0}in order to update the resource file{0}{1}"),
                    vbCrLf, Me.mFullPath, Result.BackupFullName),
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If

        Try
            swOutput = New StreamWriter(Me.mFullPath, False, System.Text.Encoding.Unicode)
        Catch ex As Exception
            Log("Failed to open output file {0}", Me.mFullPath)
            swOutput = Nothing
        End Try
        If swOutput Is Nothing Then
            Await ErrorMessageService.ShowMessageAsync(String.Format(
                    MLString.ml_string(1416, "Failed to open resource file {0}{1}{0}in order to update the resources"),
                    vbCrLf, Me.mFullPath),
                    MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If

        If srOriginal IsNot Nothing AndAlso swOutput IsNot Nothing Then
            Dim strLine As String
            Dim LanguageStatementFound As Boolean = False
            Dim CurrentLocaleId As Integer = Nothing
            Dim CurrentLanguage As CultureInfo = Nothing
            Dim myMatches As MatchCollection
            Dim LanguageMatch As Boolean = False
            Dim CurrentLanguageName2 As String = Nothing
            Dim BlockLevel As Integer = 0

            CurrentLanguageName2 = mMLProject.OriginalIetfTag
            Do
                strLine = srOriginal.ReadLine()
                ' Once the dialog has been inserted, lines are no longer tokenized and are only
                ' copied.
                If strLine IsNot Nothing AndAlso Not LanguageStatementFound Then
                    myMatches = RegExTokens.Matches(strLine)
                    If myMatches.Count > 0 Then
                        Select Case myMatches(0).Value
                            Case "LANGUAGE"
                                If myMatches.Count >= 3 Then
                                    ' LANGUAGE lang, sublang is mapped to a culture, and
                                    ' LanguageMatch stays set for the statements that follow until
                                    ' the next LANGUAGE line.
                                    LcidAndCultureForLangSubLang(myMatches(1).Value,
                                        myMatches(2).Value, CurrentLocaleId, CurrentLanguage)
                                    LanguageMatch = CurrentLanguage.Name = CurrentLanguageName2
                                End If
                            ' BlockLevel counts BEGIN/END or brace nesting and never goes below
                            ' zero, so only statements outside every block are treated as resource
                            ' headers.
                            Case "BEGIN", "{"
                                BlockLevel += 1
                            Case "END", "}"
                                If BlockLevel > 0 Then
                                    BlockLevel -= 1
                                End If
                            Case Else
                                If myMatches.Count >= 2 Then
                                    Select Case myMatches(1).Value
                                        ' A header such as "IDD_ABOUT DIALOGEX 0, 0, 200, 100" has
                                        ' the dialog keyword as its second token; the new resource
                                        ' and a blank line are written just before it.
                                        Case "DIALOG", "DIALOGEX"
                                            'Check for block level
                                            If BlockLevel = 0 Then
                                                If LanguageMatch Then
                                                    swOutput.WriteLine(DialogResource)
                                                    swOutput.WriteLine()
                                                    LanguageStatementFound = True
                                                End If
                                            End If
                                    End Select
                                End If
                        End Select
                    End If
                End If
                ' Every original line is copied unchanged, including the header that triggered the
                ' insertion, which therefore follows the inserted text.
                If strLine IsNot Nothing Then
                    swOutput.WriteLine(strLine)
                End If
            Loop While strLine IsNot Nothing

            ' If no matching top-level dialog was found, the resource is appended at the end of
            ' the file with a blank line before and after it.
            If Not LanguageStatementFound Then
                swOutput.WriteLine()
                swOutput.WriteLine(DialogResource)
                swOutput.WriteLine()
            End If
        End If

        ' The writer is closed before the reader so the rewritten file is flushed to disk.
        If swOutput IsNot Nothing Then
            swOutput.Close()
            swOutput.Dispose()
            swOutput = Nothing
        End If

        If srOriginal IsNot Nothing Then
            srOriginal.Close()
            srOriginal.Dispose()
            srOriginal = Nothing
        End If

    End Function

#End Region ' Rc / Dialog parsing

End Class ' clsRcFile
