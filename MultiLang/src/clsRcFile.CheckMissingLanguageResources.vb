' Scans a resource script line by line to find which localizable top-level resources have no copy
' in each project language, then lists the gaps in a dialog. The candidate resources come from the
' primary templates, filtered by LocalizedCopyOf. The block list supplies the culture that applies
' from each line onward. BEGIN/END nesting is tracked so only level-0 definitions count. Each
' project language's LCID is then checked against every candidate, and missing pairs are shown on
' the UI thread. Any exception is logged and swallowed.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports MultiLangProjectDatabase
Imports Microsoft.VisualStudio.Shell

Partial Public Class clsRcFile

    ''' <summary>
    ''' The caller reads VM.Result after this returns, so the dialog must be shown on the main
    ''' thread, which the caller switches to first.
    ''' </summary>
    Private Sub ShowMissingResources(VM As vmMissingUnmanagedResources)
        Dim DLG As New wndMissingUnmanagedResources
        DLG.ShowWithVM(VM)
    End Sub

    Private Async Function CheckMissingLanguageResourcesAsync(FileName As String) As Task

        ' Keys have the form "TYPE:NAME". Each value holds the LCIDs under which a level-0
        ' definition of that resource was seen.
        Dim ResourceDetectedMap As SortedDictionary(Of String, List(Of Integer)) = New SortedDictionary(Of String, List(Of Integer))()

        Dim VM As New vmMissingUnmanagedResources

        Try
            ' The True argument enables byte-order-mark detection, so a BOM overrides the default
            ' encoding.
            Using InFF As New StreamReader(FileName, Encoding.Default, True)
                Dim InCs As String
                ' Stays -1 until a block is entered. A block whose culture is Nothing gives 0.
                Dim CurrentLanguageLCID As Integer = -1
                Dim CurrentCulture As System.Globalization.CultureInfo = Nothing
                Dim Level As Integer = 0
                Dim Section As enumSection
                Dim SectionName As String = ""
                Dim LineNumber As Integer = 0
                ' Block 0's culture is never applied, because the culture only changes when the
                ' scan moves into a later block.
                Dim CurrentBlock As Integer = 0

                ' Build map of resources without a LCID 
                For Each Resource In Me.mTemplateMap.PrimaryTemplates.Keys
                    Dim Template = Me.mTemplateMap.PrimaryTemplates(Resource)
                    ' Resources whose type fails this test are never tracked, so they can never be
                    ' reported as missing.
                    If Me.LocalizedCopyOf(Template.ResourceType) Then
                        Log("Checking resource {0}", Resource)
                        ResourceDetectedMap.Add(Resource, New List(Of Integer))
                    Else
                        Log("Not checking resource {0}", Resource)
                    End If
                Next

                Do
                    InCs = InFF.ReadLine
                    LineNumber += 1
                    Dim NewBlock = CurrentBlock + 1
                    If NewBlock < Me.mBlockList.Count AndAlso LineNumber >= Me.mBlockList(NewBlock).Line Then
                        CurrentBlock = NewBlock

                        ' This is a reference comparison, so the LCID is recomputed only when a
                        ' different culture object appears.
                        If CurrentCulture IsNot Me.mBlockList(CurrentBlock).ci Then
                            CurrentCulture = Me.mBlockList(CurrentBlock).ci
                            CurrentLanguageLCID = If(CurrentCulture Is Nothing, 0, CurrentCulture.LCID)
                        End If
                    End If

                    ' The last ReadLine returns Nothing. That pass still runs the block check
                    ' above, and then the loop ends.
                    If InCs IsNot Nothing Then
                        Dim MatchList As MatchCollection = Me.RegExTokens.Matches(InCs)

                        If MatchList.Count >= 1 Then
                            Dim BeginOrEnd As String = MatchList(0).Value
                            Select Case BeginOrEnd
                                ' An opening token raises the nesting level and skips the rest of
                                ' the line.
                                Case "BEGIN", "{"
                                    Level += 1
                                    Continue Do
                                Case "END", "}"
                                    ' Clamping at zero keeps a stray END from pushing the level
                                    ' negative.
                                    If Level > 0 Then
                                        Level -= 1
                                    End If
                                Case Else
                                    If MatchList.Count >= 2 Then
                                        Select Case MatchList(1).Value
                                            Case "DIALOG", "DIALOGEX", "MENU", "MENUEX", "ACCELERATORS", "RCDATA", "TOOLBAR", "BITMAP", "CURSOR", "FONT", "HTML", "ICON", "MESSAGETABLE", "RT_RIBBON_XML", "28", "CODE", "TYPELIB", "FILE", "PNG", "RT_MANIFEST"
                                                If Level = 0 Then
                                                    ' For example, a top-level line "IDD_ABOUT DIALOGEX
                                                    ' 0, 0, 100, 50" gives the key "DIALOGEX:IDD_ABOUT".
                                                    Dim Resource As String = $"{MatchList(1).Value}:{MatchList(0).Value}"
                                                    ' Definitions that appear before any culture-bearing
                                                    ' block are ignored.
                                                    If CurrentCulture IsNot Nothing Then
                                                        If ResourceDetectedMap.ContainsKey(Resource) Then
                                                            ' A repeat definition in the same language is logged
                                                            ' but not recorded twice.
                                                            If Not ResourceDetectedMap(Resource).Contains(CurrentLanguageLCID) Then
                                                                Log("Resource {0,40} Language {1,8} : Detected", Resource, CurrentCulture.Name)
                                                                ResourceDetectedMap(Resource).Add(CurrentLanguageLCID)
                                                            Else
                                                                Log("Resource {0,40} Language {1,8} : Already detected", Resource, CurrentCulture.Name)
                                                            End If
                                                        Else
                                                            Log("Resource {0,40} not defined in ResourceLanguages table", Resource)
                                                        End If
                                                    End If
                                                End If
                                        End Select
                                    End If
                            End Select
                        End If
                    End If
                Loop While InCs IsNot Nothing

                ' One entry is added per missing resource and language pair. A resource never seen
                ' under any culture therefore appears once for every project language.
                For Each Lang In Me.mMLProject.TranslationStore.ProjectLanguages
                    Dim lcid = Lang.LCID
                    For Each Resource In ResourceDetectedMap
                        If Not Resource.Value.Contains(lcid) Then
                            Log("Resource {0} language {1} missing", Resource.Key, Lang.Name)
                            VM.MissingResources.Add(New ResourceAndLanguage() With {.Resource = Resource.Key, .Language = Lang.Name})
                        End If
                    Next
                Next

                If VM.MissingResources.Count > 0 Then

                    ' The dialog is a window, so the code switches to the main thread before
                    ' creating it.
                    Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
                    ShowMissingResources(VM)

                    ' The project is flagged dirty only when the dialog ends with OK.
                    If VM.Result = System.Windows.Forms.DialogResult.OK Then
                        Me.mMLProject.Dirty = True
                    End If

                End If

            End Using

        Catch ex As Exception
            ' Nothing is rethrown, so the returned task completes normally even when reading or
            ' parsing fails.
            Log("Failed to check missing language resources in {0}: {1}", FileName, ex.ToString())
        End Try


    End Function

    Private Enum BlockType
        HashIf
        HashEndIf
        Language
        Content
        CommentsOnly
        None
    End Enum

    Private Enum enumSection
        Symbols
        Dialog
        None
    End Enum

End Class
