Imports System.Globalization
Imports EnvDTE
Imports Microsoft.VisualStudio.Shell.Interop
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Runtime.InteropServices
Imports Microsoft.VisualStudio
Imports Microsoft
Imports Microsoft.CodeAnalysis

Partial Public Class clsRcFile

#Region "Change original language"

    ''' <summary>
    ''' Change the original Language.
    ''' </summary>
    ''' <param name="OldMci">The old <see cref="MyCultureInfo"/>.</param>
    ''' <param name="NewMci">The new <see cref="MyCultureInfo"/>.</param>
    Public Async Function ChangeOriginalLanguageAsync(ByVal OldMci As MyCultureInfo, _
                                                      ByVal NewMci As MyCultureInfo) As Task
        'Change Language in *.rc / *.rc2 / *.h / *.rh files
        For Each File In AllFiles
            ' Only files where LanguageInFile finds the old language's tag are rewritten; all
            ' other files are left untouched.
            If LanguageInFile(File, OldMci.IetfTag) Then
                Await RemoveLanguageFromFileAsync(File, NewMci.IetfTag)
                Await ChangeOriginalLanguageInFileAsync(File, OldMci, NewMci)
            End If
        Next
    End Function


    ''' <summary>
    ''' Remove a language from *.rc file.
    ''' </summary>
    ''' <param name="FullPathToRcFile">The RC file from which the language should be removed.</param>
    ''' <param name="IetfTag">The IETF tag of the language to remove from the file.</param>
    Private Async Function RemoveLanguageFromFileAsync(ByVal FullPathToRcFile As String, ByVal IetfTag As String) As Task
        ' The file is closed in the editor before it is renamed. The renamed backup becomes the
        ' input, and the output is written under the original path.
        CloseRc(FullPathToRcFile)
        DetectConditionalCompilation(FullPathToRcFile)
        ' If the rename fails, return before any stream is opened, so the original file stays as
        ' it was.
        Dim DidRename = Await RenameFileToBackupAsync(FullPathToRcFile)
        If Not DidRename.Item1 Then
            Return
        End If

        Dim InFileName = DidRename.Item2

        Dim SR As StreamReader = Nothing
        Try
            ' A byte order mark in the file decides the encoding. Without one, the system ANSI
            ' code page is used.
            SR = New StreamReader(InFileName, System.Text.Encoding.Default, True)  'Autodetect encoding
        Catch ex As Exception
            Log("Failed to open input file {0}", InFileName)
        End Try

        Dim SW As StreamWriter = Nothing
        Try
            ' Whatever the input encoding was, the output overwrites the original path as UTF-16
            ' with a byte order mark.
            SW = New StreamWriter(FullPathToRcFile, False, Encoding.Unicode)
        Catch ex As Exception
            Log("Failed to open output file {0}", FullPathToRcFile)
        End Try

        ' If either stream failed to open, no lines are copied.
        If SR IsNot Nothing AndAlso SW IsNot Nothing Then
            Dim newLine As String
            Dim Line = 0
            Dim BlockIndex = 0
            Dim IsInLanguageBlock As Boolean = False
            Do
                newLine = SR.ReadLine
                Line += 1
                ' Entries in mBlockList are expected in ascending line order. The loop moves at
                ' most one block ahead per line, and entry 0 is never tested as a start.
                Dim NextBlockIndex = BlockIndex + 1
                If NextBlockIndex < mBlockList.Count Then
                    If Line >= mBlockList(NextBlockIndex).Line Then
                        BlockIndex = NextBlockIndex
                        ' A block without a culture is always kept.
                        If mBlockList(BlockIndex).ci Is Nothing Then
                            IsInLanguageBlock = False
                        Else
                            ' The first line of a matching block is dropped as well, because Line
                            ' is 1-based and the test is >=.
                            IsInLanguageBlock = (mBlockList(BlockIndex).ci.Name = IetfTag)
                        End If
                    End If
                End If

                If Not IsInLanguageBlock Then
                    SW.WriteLine(newLine)
                End If
            Loop Until newLine Is Nothing
        End If

        ' This runs even when copying was skipped, so whichever stream did open is still released.
        If SW IsNot Nothing Then
            SW.Close()
            SW.Dispose()
            SW = Nothing
        End If

        If SR IsNot Nothing Then
            SR.Close()
            SR.Dispose()
            SR = Nothing
        End If
    End Function


    ''' <summary>
    ''' Change Language in *.rc file.
    ''' </summary>
    ''' <param name="FullPathToRcFile">The RC file in which the language should be changed.</param>
    ''' <param name="OldMci">The old <see cref="MyCultureInfo"/>.</param>
    ''' <param name="NewMci">The new <see cref="MyCultureInfo"/>.</param>
    Private Async Function ChangeOriginalLanguageInFileAsync(ByVal FullPathToRcFile As String, _
                                                             ByVal OldMci As MyCultureInfo, ByVal NewMci As MyCultureInfo) As Task
        CloseRc(FullPathToRcFile)
        Dim DidRename = Await RenameFileToBackupAsync(FullPathToRcFile)
        If Not DidRename.Item1 Then
            Return
        End If

        Dim InFileName = DidRename.Item2

        Dim SR As StreamReader = Nothing
        Try
            SR = New StreamReader(InFileName, System.Text.Encoding.Default, True)  'Autodetect encoding
        Catch ex As Exception
            Log("Failed to open input file {0}", InFileName)
        End Try

        Dim SW As StreamWriter = Nothing
        Try
            SW = New StreamWriter(FullPathToRcFile, False, Encoding.Unicode)
        Catch ex As Exception
            Log("Failed to open output file {0}", FullPathToRcFile)
        End Try

        If SR IsNot Nothing AndAlso SW IsNot Nothing Then
            Dim OldLanguageFromLcid As String = Nothing
            Dim OldSubLanguageFromLcid As String = Nothing
            LangSubLangForLcid(OldMci.CultureInfo.LCID, OldLanguageFromLcid, OldSubLanguageFromLcid)
            ' Any amount of whitespace is allowed around the comma and after the keyword, so both
            ' "LANGUAGE A,B" and "LANGUAGE A , B" match. The match is case-sensitive.
            Dim OldLanguage = $"LANGUAGE\s+{OldLanguageFromLcid}\s*,\s*{OldSubLanguageFromLcid}"

            Dim LanguageRegEx As Regex = New Regex(OldLanguage)

            Dim NewLanguageFromLcid As String = Nothing
            Dim NewSubLanguageFromLcid As String = Nothing
            LangSubLangForLcid(NewMci.CultureInfo.LCID, NewLanguageFromLcid, NewSubLanguageFromLcid)

            'Replace Original Language in rc file
            Dim NewLanguage = $"LANGUAGE {NewLanguageFromLcid}, {NewSubLanguageFromLcid}"
            ' The whole file is read at once, so every LANGUAGE statement in it is replaced, and
            ' each is written back as "LANGUAGE new, sub" with single spaces.
            Dim FullText = SR.ReadToEnd()
            Dim ReplacedText = LanguageRegEx.Replace(FullText, NewLanguage)

            'Output translated file
            SW.Write(ReplacedText)
        End If

        If SW IsNot Nothing Then
            SW.Close()
            SW.Dispose()
            SW = Nothing
        End If

        If SR IsNot Nothing Then
            SR.Close()     ' End of file
            SR.Dispose()
            SR = Nothing
        End If
    End Function

#End Region 'Change original language

#Region "New String ID"

    Public Async Function NewStringIdAsync(Optional NewIdName As String = Nothing) As Task(Of (Success As Boolean, Id As Integer, Name As String))
        Dim Id = mMinStringID

        ' This is False for a Boolean, so running out of IDs returns (False, -1, NewIdName).
        Dim Success As Boolean = Nothing
        Dim NewId As Integer = -1

        Dim usedIds = mMLProject.TranslationStore.ProjectStringIDs.Select(Function(x) x.ID).ToList
        If usedIds.Contains(Id) Then
            ' This walks the consecutive used IDs that start at the minimum. For example, with a
            ' minimum of 100 and used IDs 100, 101 and 103, the result is 102.
            usedIds.Sort()
            Dim i As Integer = usedIds.IndexOf(Id)
            While i < usedIds.Count AndAlso usedIds(i) = Id
                Id += 1
                i += 1
                If Id > mMaxStringID Then
                    Exit While
                End If
            End While
        End If

        ' The ID is rejected once the search has passed mMaxStringID.
        If Id <= mMaxStringID Then
            NewId = Id
            If String.IsNullOrWhiteSpace(NewIdName) Then
                ' Without a name given, the name is the prefix followed by the decimal ID.
                NewIdName = mMLProject.UnmanagedResourcePrefix & Id.ToString
            End If
            Success = True

            ' Success stays True on the early exits below, even though resource.h is not written.
            If CppMfcSettings.MfcAllStringsInStringTable Then
                '******************************************************************************************************************************************
                'A StringTable is generated for each language in MFC CPP.
                'If the resource in resource.h is aleady defined then it does not need to be added again.
                'this is done during the writing step
                If mResourceHSymbols.ContainsKey(NewIdName) Then
                    'do not add Id if Id is already in collection
                    GoTo ExitFunction
                End If

                ' The symbol is added to mResourceHSymbols only after NewStringID has run, and the
                ' ContainsKey check above prevents a duplicate-key error on Add.
                Dim ResourceH As New clsResH(mFileContainingNext, mHighestResourceIDName, mHighestResourceIDValue, mHighestControlIDName, mHighestControlIDValue)
                ' Using disposes the header object even if SaveAsync throws.
                Using ResourceH
                    '******************************************************************************************************************************************
                    'Replace next resource Id in resource.h file.
                    ResourceH.NewStringID(NewIdName, NewId)

                    'add Id to collection
                    mResourceHSymbols.Add(NewIdName, NewId)

                    '******************************************************************************************************************************************
                    'Save resource.h file.
                    Await ResourceH.SaveAsync()
                End Using

            Else
                '******************************************************************************************************************************************
                'Only ONE StringTable is generated for the language of Rc file being processed. Other StringTables are ignored. This is the VB6 style.

                If Not NewId > mHighestResourceIDValue Then
                    'Only do something, if id is not yet used.
                    GoTo ExitFunction
                End If

                ' This is reached only when NewId is above the highest resource value already in
                ' the header, so the next-value entry only ever moves upward.
                Dim ResourceH As New clsResH(mFileContainingNext, mHighestResourceIDName, mHighestResourceIDValue, mHighestControlIDName, mHighestControlIDValue)
                Using ResourceH
                    '******************************************************************************************************************************************
                    'Replace next resource Id in resource.h file.
                    ResourceH.AdjustNextResourceValue(NewId)

                    '******************************************************************************************************************************************
                    'Save resource.h file.
                    Await ResourceH.SaveAsync()
                End Using
            End If
        End If

ExitFunction:
        Return (Success, NewId, NewIdName)
    End Function

#End Region 'New String ID

End Class
