' Converts a resource script between one main file and per-language files named root_tag.rc in the
' same folder, and exports string tables into that set. The split reads a renamed backup line by
' line and uses mBlockList, whose entries give a starting line and an optional culture, to route
' each line: lines before the first culture change go to every file, later lines go to the
' matching language file and, for the original language or culture-less blocks, also to the main
' file. The export gives resource names lacking a header symbol a new symbol through clsResH
' before writing string tables to the main and per-language files. The merge appends each
' non-original language file back onto the main file, and each conversion resets AllFiles to the
' files then in use.
Imports MultiLang.MultiLangProjectDatabase
Imports System.Collections.Immutable
Imports System.IO
Imports System.Text
Imports EnvDTE80
Imports MultiLang.MetaDataUtilCLR
Imports Microsoft.CodeAnalysis
Imports System.Windows.Forms

Partial Public Class clsRcFile

    ''' <summary>
    ''' Splits the main script into per-language files; the backup made by RenameFileToBackupAsync
    ''' becomes the input and the main path is rewritten from it.
    ''' </summary>
    Public Async Function ConvertToMultipleRcFilesAsync() As Task
        '' This code assumes that the one single values for RCDATA have ALREADY been updated
        CloseRc(mFullPath)

        DetectConditionalCompilation(mFullPath)

        ' AllFiles is rebuilt here, and each language file is listed even when its writer cannot
        ' be opened.
        AllFiles.Clear()
        AllFiles.Add(mFullPath)

        Dim rootname As String = Path.GetFileNameWithoutExtension(mFullPath)

        ' Keyed by IetfTag so that blocks can find their stream by CultureInfo.Name.
        Dim fileStreams As New Dictionary(Of String, StreamWriter)()

        For Each lang As MultiLangProjectDatabase.ILanguage In mMLProject.TranslationStore.ProjectLanguages
            Dim fname As String = Path.Combine(Path.GetDirectoryName(mFullPath), _
                                rootname + "_" + lang.IetfTag + ".rc")

            AllFiles.Add(fname)

            ' A writer is created only when CheckOutAndCheckReadOnlyAsync returns False; a
            ' language without a writer simply has its block lines dropped.
            If Not Await CheckOutAndCheckReadOnlyAsync(fname) Then
                CloseRc(fname)
                Dim outFile As StreamWriter
                Dim opened As Boolean = False
                Try
                    ' Overwrites any existing file and writes UTF-16.
                    outFile = New StreamWriter(fname, False, Encoding.Unicode)

                    fileStreams.Add(lang.IetfTag, outFile)
                    opened = True

                Catch ex As Exception
                    Log("Failed to open output file {0}", mFullPath)
                End Try
                If Not opened Then
                    Await MultiLangServices.ErrorMessageService.ShowMessageAsync(String.Format(ml_string(1416, "Failed to open resource file {0}{1}{0}in order to update the resources"), vbCrLf, mFullPath), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                End If
            End If
        Next

        ' Item1 reports success and Item2 is the backup path; when it fails, only the writers
        ' opened above are closed and nothing is copied.
        Dim renameResult As (Boolean, String) = Await RenameFileToBackupAsync(mFullPath)
        If renameResult.Item1 Then
            Dim originalIetfTag As String = mMLProject.OriginalIetfTag
            Dim backupFile As String = renameResult.Item2

            Dim inFile As StreamReader

            Try
                ' Reads with the system default code page unless a byte order mark says otherwise.
                inFile = New StreamReader(backupFile, System.Text.Encoding.Default, True)
            Catch ex As Exception
                Log("Failed to open input file {0}", backupFile)
                inFile = Nothing
            End Try
            If (inFile Is Nothing) Then
                Await MultiLangServices.ErrorMessageService.ShowMessageAsync(String.Format(ml_string(1417, "Failed to open (backup) file{0}{2}{0}in order to update the resource file{0}{1}"), vbCrLf, mFullPath, backupFile), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
            Dim outFile As StreamWriter
            Try
                outFile = New StreamWriter(mFullPath, False, Encoding.Unicode)
            Catch ex As Exception
                Log("Failed to open output file {0}", mFullPath)
                outFile = Nothing
            End Try

            If (outFile Is Nothing) Then
                Await MultiLangServices.ErrorMessageService.ShowMessageAsync(String.Format(ml_string(1416, "Failed to open resource file {0}{1}{0}in order to update the resources"), vbCrLf, mFullPath), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
            End If
            ' Copying needs both files; if either failed, the language files opened above are
            ' closed without content.
            If (inFile IsNot Nothing AndAlso outFile IsNot Nothing) Then
                Dim line As String
                Dim lineNumber As Integer = 0
                Dim blockIndex As Integer = 0
                Dim currentCultureInfo As System.Globalization.CultureInfo = Nothing
                Dim currentBlockTag As String = ""
                Dim currentStream As StreamWriter = Nothing
                Dim writeToAllStreams As Boolean = True
                Do While True
                    line = inFile.ReadLine()
                    lineNumber += 1
                    If (blockIndex + 1 < mBlockList.Count) Then
                        If (lineNumber >= mBlockList(blockIndex + 1).Line) Then
                            blockIndex += 1
                            ' Compares object references, so consecutive blocks sharing a
                            ' CultureInfo keep the current routing. A first block change to a
                            ' culture-less block leaves writeToAllStreams True, because
                            ' currentCultureInfo starts as Nothing.
                            If (currentCultureInfo IsNot mBlockList(blockIndex).ci) Then
                                currentCultureInfo = mBlockList(blockIndex).ci
                                If (currentCultureInfo Is Nothing) Then
                                    currentBlockTag = ""
                                Else
                                    currentBlockTag = currentCultureInfo.Name
                                End If
                                writeToAllStreams = False
                                If (fileStreams.ContainsKey(currentBlockTag)) Then
                                    currentStream = fileStreams(currentBlockTag)
                                Else
                                    currentStream = Nothing
                                End If
                            End If
                        End If
                    End If
                    ' ReadLine returns Nothing at end of input, which ends the loop after one last
                    ' harmless block check.
                    If (line IsNot Nothing) Then
                        If (writeToAllStreams) Then 'Duplicate the ResourceCs to all files
                            For Each fout As StreamWriter In fileStreams.Values
                                fout.WriteLine(line)
                            Next
                            outFile.WriteLine(line)
                        Else
                            If currentStream IsNot Nothing Then
                                currentStream.WriteLine(line)
                            End If
                            If currentBlockTag = originalIetfTag OrElse String.IsNullOrEmpty(currentBlockTag) Then
                                outFile.WriteLine(line)
                            End If
                        End If
                    Else : Exit Do
                    End If
                Loop
            End If
            ' Closing flushes every language file; the main writer and the backup reader are
            ' closed afterwards.
            For Each sr As StreamWriter In fileStreams.Values
                sr.Close()
                sr.Dispose()
            Next
            fileStreams.Clear()
            fileStreams = Nothing
            If outFile IsNot Nothing Then
                outFile.Close()
                outFile.Dispose()
                outFile = Nothing
            End If
            If inFile IsNot Nothing Then
                inFile.Close()
                inFile.Dispose()
                inFile = Nothing
            End If
        Else
            ' Rename failed: only the already opened language writers are released.
            For Each sr As StreamWriter In fileStreams.Values
                sr.Close()
                sr.Dispose()
            Next
            fileStreams.Clear()
        End If
    End Function

    ''' <summary>
    ''' Writes string tables to the main file and one file per project language, after making sure
    ''' each exported resource name has a header symbol.
    ''' </summary>
    Public Async Function ExportRcStringsToMultipleFilesAsync() As Task
        CloseRc(mFullPath)

        DetectConditionalCompilation(mFullPath)

        ' Loads templates from the current script before any string table is written.
        GetTemplatesFromRcFile(mFullPath)

        Dim stringIDsToExport As New SortedSet(Of Integer)

        Dim nodesToExport As New List(Of clsLanguageGridRow)
        Dim disabledStringIDs As New HashSet(Of Integer)

        ' Control strings are exported only when the setting puts all strings in the string table.
        If (CppMfcSettings.MfcAllStringsInStringTable) Then
            GetEnabledNodesForProject(mMLProject, tgvControlsGlobal.Nodes, nodesToExport)
        End If
        GetEnabledNodesForProject(mMLProject, tgvSourceGlobal.Nodes, nodesToExport)
        GetTranslatableNodes(mMLProject.RootNodeResources().Nodes, nodesToExport)

        For Each nd As clsLanguageGridRow In nodesToExport
            Dim id As Integer = nd.StringID
            ' IDs outside mMinStringID..mMaxStringID are skipped; disabled nodes stay in the
            ' export but are also recorded so the writer can treat them separately.
            If id >= mMinStringID AndAlso id <= mMaxStringID Then
                stringIDsToExport.Add(id)
                If (Not nd.Enabled) Then
                    disabledStringIDs.Add(id)
                End If
            End If
        Next

        ' Collects IDs whose resource name has no entry in mResourceHSymbols yet; IDs without a
        ' name need no symbol.
        Dim stringIdsWithoutSymbols As New SortedSet(Of Integer)

        For Each id As Integer In stringIDsToExport
            Dim str As IStringID = mMLProject.TranslationStore.GetStringID(id)

            If Not String.IsNullOrEmpty(str.ResourceName) AndAlso Not mResourceHSymbols.ContainsKey(str.ResourceName) Then
                stringIdsWithoutSymbols.Add(id)
            End If
        Next

        If (stringIdsWithoutSymbols.Count > 0) Then

            Using resh As clsResH = New clsResH(mFileContainingNext, mHighestResourceIDName, mHighestResourceIDValue, mHighestControlIDName, mHighestControlIDValue)

                For Each id As Integer In stringIdsWithoutSymbols
                    Dim str As IStringID = mMLProject.TranslationStore.GetStringID(id)
                    If String.IsNullOrEmpty(str.ResourceName) Then Continue For
                    ' Repeats the lookup because mResourceHSymbols grows inside this loop.
                    If mResourceHSymbols.ContainsKey(str.ResourceName) Then
                        Log(String.Format("Unexpected duplicate symbol {0} detected in ExportRcStringsToMultipleFiles", str.ResourceName))
                        Continue For
                    End If
                    resh.NewStringID(str.ResourceName, id)
                    ' Recording the new symbol keeps later lookups from adding it a second time.
                    mResourceHSymbols.Add(str.ResourceName, id)
                Next
                Await resh.SaveAsync()
            End Using
        End If

        ' The main file is written with the original culture.
        Await ExportRcStringsCommonAsync(mFullPath, mMLProject.OriginalCultureInfo, stringIDsToExport, disabledStringIDs, False)

        Dim rootname = Path.GetFileNameWithoutExtension(mFullPath)

        ' Iterates mMLProject.Languages, whereas the split iterates
        ' TranslationStore.ProjectLanguages; both build names as root_tag.rc.
        For Each lang In mMLProject.Languages
            Dim fname As String = Path.Combine(Path.GetDirectoryName(mFullPath), _
                                    rootname + "_" + lang.IetfTag + ".rc")

            Await ExportRcStringsCommonAsync(fname, lang.CultureInfo, stringIDsToExport, disabledStringIDs, False)

        Next
    End Function

    ''' <summary>
    ''' Merges the per-language files back into the main file by appending their resources to it.
    ''' </summary>
    Public Async Function ConvertToSingleRcFilesAsync() As Task
        '' This code assumes that the one single values for RCDATA have ALREADY been updated

        Dim outFile As StreamWriter
        Try
            ' Opens in append mode, so the main file's existing content is kept and languages
            ' follow it.
            outFile = New StreamWriter(mFullPath, True, Encoding.Unicode)
        Catch ex As Exception
            Log("Failed to open output file {0}", mFullPath)
            outFile = Nothing
        End Try

        If (outFile Is Nothing) Then
            Await MultiLangServices.ErrorMessageService.ShowMessageAsync(String.Format(ml_string(1416, "Failed to open resource file {0}{1}{0}in order to update the resources"), vbCrLf, mFullPath), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End If
        If (outFile IsNot Nothing) Then
            Dim rootname As String = Path.GetFileNameWithoutExtension(mFullPath)

            For Each lang In mMLProject.Languages
                ' The original language already lives in the main file, so its separate file is
                ' not appended.
                If (mMLProject.OriginalCultureInfo.Name = lang.IetfTag) Then
                    Continue For
                End If
                Dim fname As String = Path.Combine(Path.GetDirectoryName(mFullPath), _
                                        rootname + "_" + lang.IetfTag + ".rc")
                Await AppendResourcesForSingleLanguageRcFileAsync(fname, lang.IetfTag, outFile)
            Next

            outFile.Close()
            outFile.Dispose()
            outFile = Nothing

        End If

        ' After the merge only the main file remains in AllFiles.
        AllFiles.Clear()
        AllFiles.Add(mFullPath)
    End Function

End Class
