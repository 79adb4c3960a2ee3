Imports System.Runtime.InteropServices
Imports EnvDTE
Imports MultiLang.resXUtility
Imports MultiLangBase
Imports MultiLangDteUtil
Imports MultiLangProject

''' <summary>
''' List of project source files. Entries are matched to project items by reference identity and
''' to internal names case-insensitively, with the first match winning.
''' </summary>
Public Class clsFiles
    Inherits List(Of clsFile)

    ''' <summary>
    ''' Add a project item to the list
    ''' </summary>
    ''' <param name="Project"></param>
    ''' <param name="Pit"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' If not in list yet, creates a clsFile with InternalName=RelativePath,
    ''' checks if the associated file exists and if yes, adds it as new entry to 
    ''' the list. OTherwise the file is ignored.
    ''' </remarks>
    Public Function AddProjectItem(Project As ProjectInfoEx, Pit As EnvDTE.ProjectItem) As clsFile
        Dim file As clsFile
        Dim Exists As Boolean

        file = Me.FindByProjectItem(Pit)
        Exists = False
        'Only add if not already inside
        If file Is Nothing Then
            ' The new clsFile is returned even when its file does not exist and it is not
            ' added, so a non-null result does not mean the file is in the list.
            file = New clsFile(Project, Pit)
            Try
                ' Any exception, whether from FullPath or from File.Exists, counts as a
                ' missing file and is logged rather than passed to the caller.
                Exists = System.IO.File.Exists(file.FullPath)
                If Not Exists Then
                    Log("Project item {0} references non existent file {1}", Pit.Name, file.FullPath)
                End If
            Catch exp As Exception
                Exists = False
                Log("Exception {0} ({1}) calling File.Exists({2})", exp.GetType.ToString, exp.Message, file.FullPath)
                Log("Stack trace:")
                Log(exp.StackTrace)
            End Try
            If Exists Then
                Add(file)
            End If
        End If
        AddProjectItem = file
    End Function

    Public Function GetPitByInternalName(InternalName As String) As EnvDTE.ProjectItem
        For Each file As clsFile In Me
            If StrComp(InternalName, file.InternalName, vbTextCompare) = 0 Then Return file.Pit
        Next
        Return Nothing
    End Function

    Overloads Function FindByProjectItem(Pit As EnvDTE.ProjectItem) As clsFile
        ' Matches by object reference (Is), not by name or path. Returns Nothing when no entry
        ' holds this exact ProjectItem.
        Return Me.FirstOrDefault(Function(cf) cf.Pit Is Pit)
    End Function

    ''' <summary>
    ''' Sort files by InternalName;
    ''' assign InternalName=RelativePath for all files that would otherwise
    ''' have the same internal name
    ''' </summary>
    ''' <remarks>
    ''' The different app types treat file extensions differently:
    ''' C# allows two files to have the same internal name as long as their
    ''' extension is different (e.g. A.aspx and A.aspx.cs can exist in the
    ''' same folder with the same class name A).
    ''' VBNET does not allow two different classes in the same folder to
    ''' use the same class name.
    ''' What unites all languages is that any two files cannot have the same
    ''' relative path.
    ''' </remarks>
    Public Sub SortAndAssignInternalNames()
        Dim i As Integer
        Dim k As Integer
        Dim InternalName As String

        ' Only duplicates that sit next to each other after sorting are found, so this relies
        ' on Sort placing equal (case-insensitive) internal names side by side.
        Sort()
        i = 0
        'Assign InternalNames to all duplicate InternalNames
        Do While i < Count - 1
            InternalName = Item(i).InternalName
            'Seek next internal name
            k = i + 1
            ' Example with sorted names A, a, B: at i=0 the loop ends at k=2, so A and a both
            ' get their relative paths, then i=2 ends the loop.
            Do While k < Count AndAlso StrComp(Item(k).InternalName, InternalName, vbTextCompare) = 0
                k += 1
            Loop
            If (k - i) > 1 Then
                'If item i..k-1 have the same internal name
                'assign the relative path to all of them
                For j As Integer = i To k - 1
                    Item(j).InternalName = Item(j).RelativePath
                Next
            End If
            ' Jumps past the whole group so each group is handled once. The list is not
            ' re-sorted after names change.
            i = k
        Loop
    End Sub


    ''' <summary>
    ''' Find a clsFile by its InternalName
    ''' </summary>
    ''' <param name="InternalName"></param>
    ''' <returns></returns>
    ''' <remarks>
    ''' We call WaitABit for each file before comparing it.
    ''' </remarks>
    Public Async Function FindByInternalName(InternalName As String) As Task(Of clsFile)
        For Each Cf As clsFile In Me
            ' Yields before each comparison. The list must not change while this runs, or the
            ' For Each enumerator throws InvalidOperationException.
            Await WaitABit()
            If StrComp(InternalName, Cf.InternalName, vbTextCompare) = 0 Then
                Return Cf
            End If
        Next
        Return Nothing
    End Function


End Class
