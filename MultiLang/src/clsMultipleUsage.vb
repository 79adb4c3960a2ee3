Imports MultiLangCodeParser
Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangUtil
Imports PowerCollections

''' <summary>
''' Verify a particular usages of a StringId is not being used in more than one place
'''    Called from Virtual Treeview and from Tools\Verify
''' There is only one NodesForStringId at a time
''' </summary>
Public Class clsMultipleUsage


    ''' <summary>
    ''' Flattens the StringId to text map into one row per pair; the Boolean values are ignored.
    ''' Example: {"A": {x, y}, "B": {z}} gives 3 rows. An empty dictionary gives an empty list.
    ''' </summary>
    Shared Function dictRowsToRowList(dictNewTextInFile As Dictionary(Of String, Dictionary(Of String, Boolean))) As List(Of clsLanguageGridRow)
        'Convert the dictionary into a list of rows
        Dim lstRows As New List(Of clsLanguageGridRow)
        For Each nodeStringId In dictNewTextInFile
            For Each nodeText In dictNewTextInFile(nodeStringId.Key)
                lstRows.Add(New clsLanguageGridRow(nodeStringId.Key, nodeText.Key))
            Next
        Next
        Return lstRows
    End Function


    ''' <summary>
    ''' This new edit is a single instance of a stringid, so see if the edit is a new full text that 
    '''   was already in the code.  And if it was NOT in the code, CHECK IF THERE IS A MUTLIPLE USAGE OF THE RESOURCE
    ''' </summary>
    Shared Async Function CheckIfTextAlreadyExists(codeNode As VB_CS_FileItem, FromSelection As Ref(Of Boolean), StringId As String, NewText As String, OriginalCulture As String, candidates As List(Of clsLanguageGridRow)) As Task(Of List(Of clsLanguageGridRow))
        Dim dictNewTextInFile As Dictionary(Of String, Dictionary(Of String, Boolean))

        'For this particular culture get the relevant list of nodes
        Dim lstNodesForStringId = candidates.Where(Function(x)
                                                       ' OriginalCulture must use the same six-letter
                                                       ' format as GetCultureName, or nothing matches and
                                                       ' an empty list is returned.
                                                       Return x.Culture.GetCultureName(enumCultureNameType.SixLetter) = OriginalCulture
                                                   End Function).ToList

        If lstNodesForStringId.Any Then

            dictNewTextInFile = Await clsTranslationRecord.CheckTextAlreadyExistsFromNodeList(OriginalCulture, lstNodesForStringId, FromSelection)

            'If the nodes being edited come from the same file, culture, and object, make sure there is always one default even though there can be multiple usages with different QuotedTextStatus
            If FromSelection IsNot Nothing AndAlso FromSelection.Value Then

                ' When any candidate has an empty text, the current StringId with NewText is added
                ' flagged True. Existing keys are left as they are, so no duplicate is added.
                If candidates.Where(Function(x) x.Text.Length = 0).Any Then
                    If Not dictNewTextInFile.ContainsKey(StringId) Then 'not the current stringid
                        dictNewTextInFile.Add(StringId, New Dictionary(Of String, Boolean))
                    End If
                    If Not dictNewTextInFile(StringId).ContainsKey(NewText) Then
                        dictNewTextInFile(StringId).Add(NewText, True)
                    End If
                End If

            End If

            ' Rows are only returned when the edit did not come from a selection. In every other
            ' case the result is an empty list.
            If FromSelection Is Nothing OrElse Not FromSelection.Value Then

                If dictNewTextInFile.Count > 0 Then
                    Return dictRowsToRowList(dictNewTextInFile)
                End If

            End If
        End If

        ' An empty list means no other usage was found for the original culture.
        Return New List(Of clsLanguageGridRow)
    End Function


    ''' <summary>
    ''' Add all binary files that have any of the given nodes
    ''' </summary>
    Shared Sub AddAllBinaryFiles(frm As frmMultipleUsage, ListOfNodesInOtherFiles As List(Of clsLanguageGridRow))

        'For each file get the list of nodes
        Dim BinaryFilesToBeIncluded As New Dictionary(Of clsFullPath, Boolean)

        ' The dictionary keeps each file only once. Files already listed under the
        ' culture-backtick-space-path key are skipped.
        For Each node In ListOfNodesInOtherFiles
            'Attempt to add the file with the original node information
            If Not frm.listOfBinaryFiles.ContainsKey(node.OriginalCulture.GetCultureName(enumCultureNameType.SixLetter) & "` " & node.FilePath.LocalPath) Then
                BinaryFilesToBeIncluded(node.FilePath) = True
            End If
        Next

        For Each fp In BinaryFilesToBeIncluded
            ' Every file is added with the reference culture, not with the culture of its node.
            frm.AddABinaryFileToCheck(fp.Key, frm.ReferenceCulture.FourLetterLower)
        Next

    End Sub


End Class
