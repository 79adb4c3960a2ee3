' Manages the set of .rc resource files in an MFC project and applies project-wide operations to
' each of them in turn. GetRcFiles builds the list from the project's form files; most public
' methods then loop over that cached list, so the list must be built first. RcFileScanAsync
' imports strings from every file, assigns each file a string ID range, then scans each file while
' mCurrentScan points at it, so NewStringIdFromResourceH allocates IDs in that file. Other methods
' set the preprocessor defines and output folders of per-language satellite DLL projects, and
' create, find, remove and re-populate them in the open solution.
Imports System.IO
Imports System.Text
Imports MultiLangCommon
Imports MultiLangServices
Public Class clsRcUtil

#Region "Private definitions"
    ''' <summary>
    ''' Project settings and the EnvDTE project that every operation here reads from or writes to.
    ''' </summary>
    Private mMLProject As MultiLangProject.ProjectInfoEx
    ''' <summary>
    ''' Cached list of distinct .rc files. It stays Nothing until GetRcFiles or RcFileScanAsync
    ''' fills it, and methods that loop over it without a Nothing check expect one of those to have
    ''' run first.
    ''' </summary>
    Private mRcFiles As List(Of clsRcFile)

    'When looking at rc files in a VS/MFC project, we can usually only have one rc file open,
    'which we are currently scanning. This allows us to set this file directly. Therefore, when
    'we scan the rc file, we set the member mCurrentScan to the current clsRcFile. Then, when
    'we find a symbol, and we need to define a new string ID, we don't ask the clsSourceFile
    'instance for which rc file to look in, we just use this one.
    Private mCurrentScan As clsRcFile = Nothing

#End Region

#Region "Constructors"
    Public Sub New(ByVal MLProject As MultiLangProject.ProjectInfoEx)
        Me.mMLProject = MLProject
        mRcFiles = Nothing
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Returns the cached list as is, so it is Nothing before the first call to GetRcFiles.
    ''' </summary>
    Public ReadOnly Property RcFiles() As List(Of clsRcFile)
        Get
            Return mRcFiles
        End Get
    End Property
#End Region

#Region "Methods"
    ''' <summary>
    ''' Rebuilds the list on every call, discarding any earlier list and its MinStringID/MaxStringID
    ''' settings.
    ''' </summary>
    Public Function GetRcFiles() As List(Of clsRcFile)
        mRcFiles = New List(Of clsRcFile)
        For Each cppFile As clsFile In mMLProject.FormsAndControls.Files
            ' Only the first file name of each form is checked for an .rc extension.
            Dim strFn As String = cppFile.Pit.FileNames(0)

            'Does the C++ file have an .rc file form?
            If strFn.ToLower.EndsWith(".rc") AndAlso IO.File.Exists(strFn) Then
                ' Several forms can point at the same .rc file; ContainsFile keeps one clsRcFile
                ' per file, and the first form found owns it.
                If Not mRcFiles.Any(Function(r) r.ContainsFile(strFn)) Then
                    mRcFiles.Add(New clsRcFile(mMLProject, strFn, cppFile))
                End If
            End If
        Next
        Return mRcFiles
    End Function

    ''' <summary>
    ''' Used after converting between single and per-language rc layouts so that existing satellite
    ''' DLL projects reference the right files. Languages without a matching project are skipped.
    ''' </summary>
    Private Sub SwitchRcFilesInSatelliteDlls()
        If mMLProject.MfcSatelliteDlls Then
            For Each ci As MyCultureInfo In mMLProject.Languages
                ' Satellite projects are found by name only, e.g. project "App" and tag "fr-FR"
                ' give "App_fr-FR".
                Dim SatelliteDllProjectName As String = mMLProject.ProjectName & "_" & ci.IetfTag
                Dim SatelliteDllProject As EnvDTE.Project = FindSatelliteDllProject(SatelliteDllProjectName)
                If Not SatelliteDllProject Is Nothing Then
                    SwitchRcFilesInSatelliteDll(SatelliteDllProject, ci)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Gives each rc file its own ID range by sorting on MinStringID and ending each range just
    ''' below the next file's start. Example: if the first file has 65536 it starts at 128; a second
    ''' file with 65536 gets 128 + 4096 = 4224, and the first file's MaxStringID becomes 4223.
    ''' </summary>
    Public Sub SetMaxStringIdForRcFiles()
        If mRcFiles.Count > 0 Then
            mRcFiles.Sort(AddressOf clsRcFile.CompareMinStringID)

            Dim CurMin As Integer = mRcFiles(0).MinStringID
            ' A MinStringID of 65536 is treated as "no minimum", and a default is assigned.
            If CurMin = 65536 Then
                CurMin = 128
                mRcFiles(0).MinStringID = CurMin
            End If

            ' Walks adjacent pairs, so the last file in sorted order never gets a MaxStringID
            ' here.
            For I As Integer = 0 To mRcFiles.Count - 2
                Dim NextMin As Integer = mRcFiles(I + 1).MinStringID
                If NextMin = 65536 Then
                    NextMin = CurMin + 4096
                    mRcFiles(I + 1).MinStringID = NextMin
                End If
                'If, for whatever reason, the second ID is smaller than the first,
                'it will be set to equal the first and then changed by clsStringID.ChangeId()
                'when the first string is added to the busy list. Therefore, to avoid a conflict,
                'we'll round down the first ID so it is divisible by 16, which corresponds to
                'the two bits hidden in the numerical ID.
                'But don't round down Melange_Start.
                NextMin = CInt(NextMin And 65520L)
                CurMin = NextMin
                mRcFiles(I).MaxStringID = NextMin - 1
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns Proj if it has the first project kind GUID and its name matches case-insensitively.
    ''' For the second kind, its children are searched through FindSatelliteDllProjectInFolder,
    ''' which calls back here, so nested folders are searched depth-first.
    ''' </summary>
    Private Function CheckSatelliteDllProject(ByVal Proj As EnvDTE.Project, _
                                              ByVal ProjectName As String) As EnvDTE.Project
        Dim satProj As EnvDTE.Project = Nothing
        If Proj.Kind.ToUpper = "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}" AndAlso _
            String.Compare(Proj.Name, ProjectName, True) = 0 Then
            satProj = Proj
        Else
            If Proj.Kind.ToUpper = "{66A26720-8FB5-11D2-AA7E-00C04F688DDE}" Then
                satProj = FindSatelliteDllProjectInFolder(Proj, ProjectName)
            End If
        End If

        Return satProj
    End Function

    Private Function FindSatelliteDllProjectInFolder(ByVal Folder As EnvDTE.Project, _
                                                     ByVal ProjectName As String) As EnvDTE.Project
        Dim satProj As EnvDTE.Project = Nothing
        ' Only items with a SubProject are followed; the first match ends the search.
        For Each ProjItem As EnvDTE.ProjectItem In Folder.ProjectItems
            If Not ProjItem.SubProject Is Nothing AndAlso TypeOf (ProjItem.SubProject) Is EnvDTE.Project Then
                satProj = CheckSatelliteDllProject(ProjItem.SubProject, ProjectName)
                If Not satProj Is Nothing Then Exit For
            End If
        Next ProjItem
        Return satProj
    End Function

    Private Function FindSatelliteDllProject(ByVal ProjectName As String) As EnvDTE.Project
        Dim satProj As EnvDTE.Project = Nothing

        ' The solution's Projects collection is 1-based, hence 1 To Count; the first match wins.
        For I As Integer = 1 To oDte.Solution.Projects.Count
            If TypeOf (oDte.Solution.Projects.Item(I)) Is EnvDTE.Project Then
                satProj = CheckSatelliteDllProject(oDte.Solution.Projects.Item(I), ProjectName)
                If Not satProj Is Nothing Then Exit For 'project found
            End If
        Next I

        Return satProj
    End Function

    ''' <summary>
    ''' Uses late binding on the VC project object, so a missing member raises a runtime exception,
    ''' which the Catch reports in a dialog. Each configuration's resource compiler gets
    ''' AFX_RESOURCE_DLL and AFX_TARG_ plus the Windows three-letter language name, e.g.
    ''' "AFX_TARG_ENU".
    ''' </summary>
    Private Sub AddPreprocessorDefines(ByVal DteProject As EnvDTE.Project, _
                                       ByVal ci As System.Globalization.CultureInfo)
        Try
            Dim VcProj As Object = DteProject.Object
            If VcProj Is Nothing Then Exit Sub
            Dim afxTargLang As String = "AFX_TARG_" & ci.ThreeLetterWindowsLanguageName
            For Each VcConfig As Object In VcProj.Configurations
                Dim ToolRc As Object = VcConfig.Tools.Item("VCResourceCompilerTool")
                If Not ToolRc Is Nothing Then
                    'First set the preprocessor definitions.
                    Dim strVal As String = CStr(ToolRc.PreprocessorDefinitions)
                    ' Empty or missing definitions are replaced outright. Otherwise each define is
                    ' appended only when its text does not already occur, so repeated calls do not
                    ' duplicate it.
                    If MultiLangBase.ExtensionMethodsBase.IsNullOrEmpty(strVal) Then
                        strVal = "AFX_RESOURCE_DLL;" & afxTargLang
                    Else
                        If Not strVal.Contains("AFX_RESOURCE_DLL") Then
                            strVal &= ";AFX_RESOURCE_DLL"
                        End If
                        If Not strVal.Contains(afxTargLang) Then
                            strVal = strVal & ";" & afxTargLang
                        End If
                    End If
                    ToolRc.PreprocessorDefinitions = strVal
                    ' Then the Culture.
                    ToolRc.Culture = ci.LCID
                End If
            Next VcConfig
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Error adding preprocessor defines AFX_RESOURCE_DLL and AFX_TARG_xxx")
        End Try
    End Sub

    ''' <summary>
    ''' Reverses AddPreprocessorDefines. Example: "WIN32,AFX_RESOURCE_DLL;AFX_TARG_ENU" becomes
    ''' "WIN32;;", then "WIN32;", and a trailing separator can remain.
    ''' </summary>
    Private Sub RemovePreprocessorDefines(ByVal DteProject As EnvDTE.Project)
        Try
            Dim VcProj As Object = DteProject.Object
            If VcProj Is Nothing Then Exit Sub
            For Each VcConfig As Object In VcProj.Configurations
                Dim ToolRc As Object = VcConfig.Tools.Item("VCResourceCompilerTool")
                If Not ToolRc Is Nothing Then
                    Dim str As String = CStr(ToolRc.PreprocessorDefinitions)
                    Dim OldLen As Integer = str.Length
                    ' Commas are normalised to semicolons so the AFX_TARG_ pattern, which stops at
                    ' ';', also stops at a comma.
                    str = str.Replace(",", ";")
                    str = str.Replace("AFX_RESOURCE_DLL", "")
                    str = System.Text.RegularExpressions.Regex.Replace(str, "AFX_TARG_[^;]*", "")
                    While str.Contains(";;") : str = str.Replace(";;", ";") : End While
                    If str = ";" Then str = ""
                    ' The property is written only when the text got shorter, i.e. something was
                    ' removed; comma normalisation alone does not change the length.
                    If str.Length < OldLen Then ToolRc.PreprocessorDefinitions = str
                End If
            Next VcConfig
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Error removing preprocessor defines AFX_RESOURCE_DLL and AFX_TARG_xxx")
        End Try
    End Sub

    Private Sub SwitchRcFilesInSatelliteDll(ByVal SatelliteDllProject As EnvDTE.Project, _
                                            ByVal mci As MyCultureInfo)
        Dim ProjItem As EnvDTE.ProjectItem
        ' Walks the 1-based collection backwards because removing an item shifts the indexes of
        ' later items.
        For I As Integer = SatelliteDllProject.ProjectItems.Count To 1 Step -1
            ProjItem = SatelliteDllProject.ProjectItems.Item(I)
            If ProjItem.Name.EndsWith(".rc", True, Nothing) Then ProjItem.Remove()
        Next I

        For Each f As clsRcFile In mRcFiles
            Dim strFn As String = f.FullPath
            ' With per-language rc files, each satellite DLL gets "Name_tag.rc" instead of the
            ' original, e.g. "App.rc" becomes "App_fr-FR.rc". Files that do not exist on disk are
            ' skipped.
            If mMLProject.MfcPerLanguageRcFile Then
                Dim buf As String = IO.Path.GetFileNameWithoutExtension(strFn)
                strFn = IO.Path.Combine(IO.Path.GetDirectoryName(strFn), buf & "_" & mci.IetfTag & ".rc")
            End If
            If IO.File.Exists(strFn) Then
                SatelliteDllProject.ProjectItems.AddFromFile(strFn)
            End If
        Next f
    End Sub

    ''' <summary>
    ''' Sets the main project's defines to match the satellite DLL mode, optionally creates or
    ''' removes satellite projects, and then writes the rc strings. The write step runs in either
    ''' case.
    ''' </summary>
    Public Async Function ExportRcStringsAsync(ByVal RegenerateForLanguages As Boolean) As Task
        If mMLProject.MfcSatelliteDlls Then
            'Add preprocessor defines to original project
            AddPreprocessorDefines(mMLProject.Project, mMLProject.OriginalCultureInfo)
        Else
            'Remove any preprocessor defines for the original Rc file.
            RemovePreprocessorDefines(mMLProject.Project)
        End If

        If mMLProject.MfcSatelliteDlls AndAlso mMLProject.GenerateMfcSatelliteDlls Then
            For Each ci As MyCultureInfo In mMLProject.Languages
                Dim SatelliteDllProjectName As String = mMLProject.ProjectName & "_" & ci.IetfTag

                'First, do we have a project with the correct name?
                Dim SatelliteDllProject As EnvDTE.Project = FindSatelliteDllProject(SatelliteDllProjectName)

                ' A satellite DLL for the original language is created only when
                ' MfcSatForOriginalLang is set; otherwise any existing project for that language
                ' is removed from the solution.
                If (mMLProject.MfcSatForOriginalLang) OrElse _
                   (ci.IetfTag <> mMLProject.OriginalIetfTag) Then
                    If SatelliteDllProject Is Nothing Then
                        ' A failure to add one satellite project is reported, and the loop goes on
                        ' to the next language.
                        Try
                            SatelliteDllProject = Await AddSatelliteDllProjectAsync(SatelliteDllProjectName, ci)
                        Catch ex As Exception
                            ErrorMessageService.ShowErrorDialog(ex, "Error adding satellite DLL")
                        End Try
                    End If
                Else
                    'A satellite DLL for the original project can only be used with a new language.
                    If Not SatelliteDllProject Is Nothing Then
                        oDte.Solution.Remove(SatelliteDllProject)
                    End If
                End If
            Next
        End If

        'And now the usual task ; Create single language Rc files from the original one.
        If mMLProject.MfcPerLanguageRcFile Then
            ' Per-language mode writes one rc file per language; otherwise each rc file is
            ' regenerated in place, with RegenerateForLanguages passed through.
            For Each rcFile As clsRcFile In mRcFiles
                Await rcFile.ExportRcStringsToMultipleFilesAsync()
            Next
        Else
            For Each rcFile As clsRcFile In mRcFiles
                Await rcFile.ExportRcStringsToFileAsync(RegenerateForLanguages)
            Next
        End If
    End Function

    Public Async Function ConvertToMultipleRcFilesAsync() As Task
        For Each rcFile As clsRcFile In mRcFiles
            Await rcFile.ConvertToMultipleRcFilesAsync()
        Next
        ' Project references are switched after all files are converted, because the per-language
        ' file names must exist for AddFromFile to pick them up.
        SwitchRcFilesInSatelliteDlls()
    End Function

    Public Async Function ConvertToSingleRcFilesAsync() As Task
        For Each rcFile As clsRcFile In mRcFiles
            Await rcFile.ConvertToSingleRcFilesAsync()
        Next
        SwitchRcFilesInSatelliteDlls()
    End Function

    Public Async Function GetLanguagesFromRc(ByVal LanguageAdded As Ref(Of Boolean)) As Task
        ' Forms and controls must be initialised first because GetRcFiles reads their file list.
        Await mMLProject.InitialiseFormsAndControlsAsync
        Dim rcFiles As List(Of clsRcFile) = GetRcFiles()
        For Each rcFile As clsRcFile In rcFiles
            Await rcFile.GetLanguagesFromRcFileAsync(LanguageAdded)
        Next
    End Function

    Public Async Function ImportAllRcStringsAsync(ByVal StringsImported As Ref(Of Boolean)) As Task
        ' Each file's second flag is collected into this shared local and then discarded; only
        ' StringsImported is reported back, reset to False before any file runs.
        Dim UnusedFlag As New Ref(Of Boolean)(False)
        StringsImported.Value = False
        For Each rcFile As clsRcFile In mRcFiles
            Await rcFile.ImportAllRcStringsFromFileAsync(StringsImported, UnusedFlag)
        Next
    End Function

    Public Async Function RemoveLanguageFromRcFilesAsync(ByVal IetfTag As String) As Task
        For Each rcFile As clsRcFile In mRcFiles
            Await rcFile.RemoveLanguageFromRcFiles(IetfTag)
        Next
    End Function

    Public Async Function ChangeOriginalLanguageAsync(ByVal OldMci As MyCultureInfo, _
                                                           ByVal NewMci As MyCultureInfo) As Task
        ' Unlike the other loops here, this one tolerates a list that has not been built yet.
        If Not mRcFiles Is Nothing Then
            For Each rcFile As clsRcFile In mRcFiles
                Await rcFile.ChangeOriginalLanguageAsync(OldMci, NewMci)
            Next
        End If
    End Function

    Public Async Function RenameSymbolAsync(ByVal OldName As String, ByVal NewName As String, ByVal IDValue As Integer) As Task
        For Each rcFile As clsRcFile In mRcFiles
            Await rcFile.RenameSymbolAsync(OldName, NewName, IDValue)
        Next
    End Function
#End Region

#Region "Satellite DLL project"
    ''' <summary>
    ''' Creates the satellite project in BaseDirectory\ProjectName from the template, adds it to the
    ''' solution, and copies output folders from the main project. Returns Nothing if the directory
    ''' could not be created.
    ''' </summary>
    Private Async Function AddSatelliteDllProjectAsync(ByVal ProjectName As String, _
                                                       ByVal mci As MyCultureInfo) As Task(Of EnvDTE.Project)
        Dim SatProject As EnvDTE.Project = Nothing
        Dim LangDir As String = mci.IetfTag
        Dim SatDllPrjFn As String = (New TemplateFiles).Unmanaged_SatelliteDll_prj
        Dim strDir As String = Path.Combine(mMLProject.BaseDirectory, ProjectName)
        System.IO.Directory.CreateDirectory(strDir)
        If Not Directory.Exists(strDir) Then
            Await ErrorMessageService.ShowMessageAsync(String.Format(ml_string(3961, "Failed to create the directory: {0}"), strDir))
            Exit Function
        End If
        'The project file doesn't need to be multilingual, but I see no reason
        'not to allow it.
        Dim strPrjFn As String = ProjectName & Path.GetExtension(SatDllPrjFn)
        Dim PrjPath As String = Path.Combine(strDir, strPrjFn)
        ' An existing project file is reused rather than overwritten.
        If Not File.Exists(PrjPath) Then
            File.Copy(SatDllPrjFn, PrjPath)
        End If
        SatProject = oDte.Solution.AddFromFile(PrjPath, False)
        SatProject.Name = ProjectName

        'Although targeting ATL vs MFC influences the files in a VC++ project - for example,
        'adding an ATL/MFC form adds the appropriate file to the project - the property
        'VCProject.Target never seems to change.
        'This is demonstrated in http://support.microsoft.com/kb/828374
        'which sets out how to change the target with EnvDTE80.SolutionClass
        'and BuildSystem.Solution2.AddFromFileEx().

        AddPreprocessorDefines(SatProject, mci.CultureInfo)

        Dim satVc As Object = SatProject.Object
        Dim mainVc As Object = mMLProject.Project.Object
        ' Configurations are paired by both configuration name and platform name; satellite
        ' configurations without a counterpart keep their output directory.
        For Each satConfig As Object In satVc.Configurations
            For Each mainConfig As Object In mainVc.Configurations
                If (mainConfig.Name = satConfig.Name AndAlso _
                    mainConfig.Platform.Name = satConfig.Platform.Name) Then
                    'Set the OutputDirectory of the output, in case it is not relative to
                    'the BaseDirectory of the project.
                    Dim OutputDir As String = CStr(mainConfig.OutputDirectory)
                    ' The satellite project sits one folder below BaseDirectory, so relative paths
                    ' gain one level: ".\Debug" becomes "..\Debug" and "Debug" becomes "..\Debug".
                    ' Rooted paths and $(SolutionDir) paths stay as they are. Then "\fr-FR\" style
                    ' language folders are appended, e.g. "..\Debug\fr-FR\".
                    If OutputDir.StartsWith(".\") Then
                        OutputDir = "." & OutputDir
                    ElseIf OutputDir.StartsWith("$(SolutionDir)") Then
                        'Leave as is
                    ElseIf Not IO.Path.IsPathRooted(OutputDir) Then
                        OutputDir = "..\" & OutputDir
                    End If
                    If Not OutputDir.EndsWith("\") Then OutputDir &= "\"
                    OutputDir &= LangDir & "\"
                    satConfig.OutputDirectory = OutputDir
                End If
            Next
        Next

        'Is this file already in the project?
        Dim DllProjFiles As New HashSet(Of String)
        For Each rcFile As clsRcFile In mRcFiles
            Dim strRc As String = rcFile.FullPath
            ' Same per-language naming as in SwitchRcFilesInSatelliteDll; here the rc file is
            ' added without checking that it exists.
            If mMLProject.MfcPerLanguageRcFile Then
                Dim buf As String = IO.Path.GetFileNameWithoutExtension(strRc)
                strRc = IO.Path.Combine(IO.Path.GetDirectoryName(strRc), buf & "_" & mci.IetfTag & ".rc")
            End If
            SatProject.ProjectItems.AddFromFile(strRc)

            'The language-independent .H files need to be added to the DLL project
            'to allow ClassWizard and ResourceView to work in the satellite DLL projects.
            Dim strH As String = rcFile.HFile.ToLower
            ' Header paths are lowercased for the HashSet, so rc files sharing one header add it
            ' once, regardless of case.
            If strH.Length > 0 AndAlso Not DllProjFiles.Contains(strH) Then
                If File.Exists(strH) Then
                    SatProject.ProjectItems.AddFromFile(strH)
                End If
                DllProjFiles.Add(strH)
            End If
        Next rcFile

        Return SatProject
    End Function
#End Region

#Region "Synchronisation"
    ''' <summary>
    ''' Asks the file being scanned first, then each rc file until one reports success. Returns the
    ''' ID and symbol name from the last file asked, or (128, Nothing) if no file was asked at all.
    ''' </summary>
    Public Async Function NewStringIdFromResourceH(Optional NewIdName As String = Nothing) As Task(Of (Integer, String))
        Dim FoundOne As Boolean = False
        Dim NewId As Integer = 128
        Dim strNewId As String = Nothing

        'This Rc file is from the control we are currently modifying,
        'so we can add the string ID directly into the correct table.
        If Not mCurrentScan Is Nothing Then
            ' Item1 is the success flag, Item2 the numeric ID and Item3 the symbol name.
            With Await mCurrentScan.NewStringIdAsync(NewIdName)
                FoundOne = .Item1
                NewId = .Item2
                strNewId = .Item3
            End With
        End If

        If Not FoundOne Then
            For Each rcFile As clsRcFile In mRcFiles
                With Await rcFile.NewStringIdAsync(NewIdName)
                    FoundOne = .Item1
                    NewId = .Item2
                    strNewId = .Item3
                End With
                If FoundOne Then Exit For

            Next rcFile
        End If
        Return (NewId, strNewId)
    End Function
#End Region

#Region "Import existing strings"
    ''' <summary>
    ''' Imports strings from every file before setting ID ranges, and sets ID ranges before any
    ''' dialog or menu scan, so IDs created during scanning fall inside each file's range. The
    ''' progress bar has three steps per file: one import and two scan stages.
    ''' </summary>
    Public Async Function RcFileScanAsync(ByVal LanguageAdded As Ref(Of Boolean), _
                                          ByVal IDsInStringTable As SortedSet(Of Integer)) As Task

        GetRcFiles()

        If mRcFiles.Count > 0 Then
            InitProgressBar(3 * mRcFiles.Count, _
                String.Format(ml_string(1639, "Scanning .rc files: {0}"), mMLProject.ProjectName))
            For Each rcFile As clsRcFile In mRcFiles
                ProgressBarService.GetService().ProgressText = String.Format(ml_string(1640, "Reading strings from {0}"), rcFile.InternalName)
                Await rcFile.ImportRcFileStringsAsync(LanguageAdded, IDsInStringTable)
                IncrementProgressBar()
            Next rcFile
            SetMaxStringIdForRcFiles()

            For Each rcFile As clsRcFile In mRcFiles
                ' While a file is being scanned, mCurrentScan makes NewStringIdFromResourceH
                ' allocate from that file first; it is cleared afterwards, so later calls fall
                ' back to searching all files.
                mCurrentScan = rcFile

                ProgressBarService.GetService().ProgressText = String.Format(ml_string(1641, "Removing ID_STATIC from {0}"), rcFile.InternalName)
                Await rcFile.RemoveIdcStaticInFile_2_Async()
                IncrementProgressBar()

                ProgressBarService.GetService().ProgressText = String.Format(ml_string(1642, "Scanning dialogs and menus in {0}"), rcFile.InternalName)
                Await rcFile.ScanSingleRcFileExAsync()
                IncrementProgressBar()

                mCurrentScan = Nothing
            Next
        End If

    End Function
#End Region

#Region "Format converters"

    ''' <summary>
    ''' Applies the prefix change to each rc file in list order.
    ''' </summary>
    Public Async Function ChangeResourcePrefixAsync(ByVal OldPrefix As String, ByVal NewPrefix As String) As Task
        For Each rcFile As clsRcFile In mRcFiles
            Await rcFile.ChangeResourcePrefixAsync(OldPrefix, NewPrefix)
        Next
    End Function

#End Region

End Class
