' Switches a project's translation data between storage back ends, and loads the project's
' languages and its forms-and-controls data. ChangeDataStore builds a project-info store and a
' translation store for the chosen storage kind and copies the current contents into them. It then
' disposes the old translation store, unless it is the shared solution-level one, removes the old
' data files from the project and installs the new stores. Before moving to solution-level XML,
' PreprocessBeforeSwitchingToSolutionStore renumbers project string IDs that clash with the shared
' store and rewrites their uses. InitAttributes and InitialiseFormsAndControls prepare languages,
' original language and forms.
Imports System.ComponentModel
Imports System.IO
Imports EnvDTE
Imports System.Globalization
Imports Microsoft.CodeAnalysis
Imports MultiLangCommon
Imports PowerCollections

Partial Friend Class clsProject
    Implements IEditableObject
    Implements INotifyPropertyChanged
    Implements IDisposable

    ''' <summary>
    ''' The current stores stay in use until the new ones are filled. The fields are replaced only
    ''' at the very end, after the old stores are released and the old data files are removed.
    ''' </summary>
    Public Async Function ChangeDataStore(NewStorage As enumProjectStorage) As Task
        Dim pis As clsProjectItemArray
        Dim NewShortName As String = Nothing
        Dim NewFileName As String = Nothing
        Dim NewMdbFileName As String = Nothing
        Dim NewSdfShortName As String = Nothing
        Dim NewFullFileNameOrExtension As String = Nothing
        Dim NewProjectShortName As String = Nothing
        Dim NewLongFileName As String = Nothing
        Dim NewForSolutionPath As String = Nothing
        Dim NewFullSolutionName As String = Nothing
        Dim NewSolutionName As String
        Dim NewProjectInfo As IProjectInfo = Nothing
        Dim NewTranslationStore As ITranslationStore = Nothing

        ' When the storage kind is unchanged there is nothing to copy or remove.
        If Me.mProjectStorage = NewStorage Then Exit Function

        ' This list of project items, excluding resx, serves twice: to find an existing data file
        ' for the new storage, and later to remove the old storage's files.
        pis = New clsProjectItemArray(mProj, clsProjectItemArray.enumFilter.AllExceptResX)
        Select Case NewStorage
            Case enumProjectStorage.SingleXML
                ' An existing project item with this suffix is reused. Otherwise a new path is
                ' built in the data directory, so a project named Demo gets Demo_ml.xml there.
                NewFileName = FindProjectItemEndsWith(pis, "_ml.xml", Nothing)
                If String.IsNullOrEmpty(NewFileName) Then
                    NewShortName = mProjectName & "_ml.xml"
                    NewFileName = $"{mDataDirectory}\{NewShortName}"
                End If
                ' A single instance serves as both project info and translation store, and is
                ' initialised through each interface with the same file.
                NewProjectInfo = New MdbTranslationStore
                NewProjectInfo.InitForProject(mProj, oDte, True, NewFileName)
                NewTranslationStore = NewProjectInfo
                NewTranslationStore.InitForProject(mProj, oDte, True, NewFileName)
                GoTo GotNewFile
            Case enumProjectStorage.AccessDatabase
                ' Either suffix identifies an existing database. A new one always gets the .mlb
                ' suffix.
                NewMdbFileName = FindProjectItemEndsWith(pis, "_ml.mlb", "_ml.mdb")
                If String.IsNullOrEmpty(NewMdbFileName) Then
                    NewMdbFileName = $"{mDataDirectory}\{mProjectName}_ml.mlb"
                End If
                NewProjectInfo = New MdbTranslationStore
                NewProjectInfo.InitForProject(mProj, oDte, True, NewMdbFileName)
                NewTranslationStore = NewProjectInfo
                NewTranslationStore.InitForProject(mProj, oDte, True, NewMdbFileName)
                GoTo GotNewFile
            Case enumProjectStorage.SqlCompactDatabase
                ' A new SQL Compact file gets the .mlsdf suffix, while an existing .sdf or .mlsdf
                ' item is reused.
                NewFullFileNameOrExtension = FindProjectItemEndsWith(pis, "_ml.sdf", "_ml.mlsdf")
                If String.IsNullOrEmpty(NewFullFileNameOrExtension) Then
                    NewSdfShortName = mProjectName & "_ml.mlsdf"
                    NewFullFileNameOrExtension = $"{mDataDirectory}\{NewSdfShortName}"
                End If
                NewProjectInfo = New PdbSqlCompact
                NewProjectInfo.InitForProject(mProj, oDte, True, NewFullFileNameOrExtension)
                NewTranslationStore = NewProjectInfo
                NewTranslationStore.InitForProject(mProj, oDte, True, NewFullFileNameOrExtension)
                GoTo GotNewFile
            Case enumProjectStorage.SolutionLevelXML
                NewLongFileName = FindProjectItemEndsWith(pis, "_mlp.xml", Nothing)
                If String.IsNullOrEmpty(NewLongFileName) Then
                    NewProjectShortName = mProjectName & "_mlp.xml"
                    NewLongFileName = $"{mDataDirectory}\{NewProjectShortName}"
                End If
                ' In this mode the stores are separate: each project keeps its own _mlp.xml
                ' project info, while translations live in one _mlt.xml store shared through
                ' SolutionLevelTS.
                NewProjectInfo = New PdbXml_ProjectInfo
                NewProjectInfo.InitForProject(mProj, oDte, True, NewLongFileName)

                ' The first project to switch creates the shared store, and later projects reuse
                ' the same instance.
                If SolutionLevelTS Is Nothing Then
                    NewFullSolutionName = FindSolutionItemEndsWith("_mlt.xml")
                    If String.IsNullOrEmpty(NewFullSolutionName) Then
                        ' With no existing file, the store sits beside the solution, so a solution
                        ' at C:\Src\App.sln gives C:\Src\App_mlt.xml.
                        Dim NewForSolution As String = oDte.Solution.FullName
                        NewSolutionName = Path.GetFileNameWithoutExtension(NewForSolution)
                        Dim NewSolutionDirectory As String = Path.GetDirectoryName(NewForSolution)
                        NewForSolutionPath = $"{NewSolutionName}_mlt.xml"
                        NewFullSolutionName = Path.Combine(NewSolutionDirectory, NewForSolutionPath)
                    End If
                    NewTranslationStore = New PdbXml_TranslationStore
                    NewTranslationStore.InitForProject(mProj, oDte, True, NewFullSolutionName)
                    SolutionLevelTS = NewTranslationStore
                Else
                    NewTranslationStore = SolutionLevelTS
                End If

                ' The renumbering must happen before the contents are copied at GotNewFile, so
                ' that clashing IDs are already moved when the copy runs.
                Await PreprocessBeforeSwitchingToSolutionStore(NewTranslationStore)
                GoTo GotNewFile
            Case Else
        End Select
GotNewFile:
        ' Contents move from the old stores into the new ones before the old ones are released.
        ' Bulk update mode is then switched off on the old stores.
        mTranslationStore.StoreContents(NewTranslationStore)
        mProjectInfo.StoreContents(NewProjectInfo)
        mTranslationStore.BulkUpdate() = False
        mProjectInfo.BulkUpdate() = False

        ' The shared solution store must stay alive for other projects, so only a store this
        ' project owns is disposed.
        If Me.mTranslationStore IsNot SolutionLevelTS Then
            mTranslationStore.Dispose()
        End If
        mTranslationStore = Nothing
        mProjectInfo = Nothing

        If Me.WebSite = False Then
            ' mProjectStorage still names the old kind here, so the files removed are those of the
            ' old storage and not the new file found above.
            Select Case mProjectStorage
                Case enumProjectStorage.AccessDatabase
                    For Each pi As ProjectItem In pis
                        ' Lowercasing makes the suffix test case-insensitive.
                        Dim FileName As String = pi.FileNames(0).ToLower
                        If FileName.EndsWith("_ml.mlb") OrElse FileName.EndsWith("_ml.mdb") Then
                            pi.Remove()
                        End If
                    Next
                Case enumProjectStorage.SingleXML
                    NewShortName = $"{mProjectName}_ml.xml"
                    For Each pi As ProjectItem In pis
                        ' Only the default-named file is removed. An _ml.xml item with another
                        ' name stays in the project.
                        If String.Compare(pi.Name, NewShortName, True) = 0 Then
                            pi.Remove()
                        End If
                    Next
                Case enumProjectStorage.SqlCompactDatabase
                    For Each pi As ProjectItem In pis
                        Dim FileName As String = pi.FileNames(0).ToLower
                        If FileName.EndsWith("_ml.sdf") OrElse FileName.EndsWith("_ml.mlsdf") Then
                            pi.Remove()
                        End If
                    Next
                Case enumProjectStorage.SolutionLevelXML
                    For Each pi As ProjectItem In pis
                        Dim FileName As String = pi.FileNames(0).ToLower
                        If FileName.EndsWith("_mlp.xml") Then
                            pi.Remove()
                        End If
                    Next
            End Select
        End If
        ' The new stores become current only after the old ones are gone.
        Me.mTranslationStore = NewTranslationStore
        Me.mProjectInfo = NewProjectInfo
        Me.mProjectStorage = NewStorage
    End Function

    'This function is executed when project data stored is changed to Solution level 
    'In this case data from project level data storages should be trannsfered to solution fromat
    Private Async Function PreprocessBeforeSwitchingToSolutionStore(NewTranslationStore As ITranslationStore) As Task
        ' Bulk update stays on while many IDs are rewritten. It is turned off at the end here, and
        ' again by ChangeDataStore.
        mTranslationStore.BulkUpdate = True
        mProjectInfo.BulkUpdate = True
        Dim StringIdsProcessed As New List(Of IStringID)
        ' A project ID that is absent from the solution store can be copied as is, so only IDs
        ' present in both are examined.
        For Each StringId As IStringID In mTranslationStore.ProjectStringIDs
            Dim lStringId As Integer = StringId.ID
            Dim AllTranslationsOk As Boolean = False
            'First check if lStringId exists in NewTranslationStore
            Dim Is_lStringId As IStringID = NewTranslationStore.GetStringID(lStringId)
            If Is_lStringId Is Nothing Then Continue For 'String id doesn't exits

            'Check if lStringId contains same translations as NewTranslationStore
            If Not String.IsNullOrEmpty(StringId.ResourceName) AndAlso Not String.IsNullOrEmpty(Is_lStringId.ResourceName) AndAlso
                StringId.ResourceName <> Is_lStringId.ResourceName Then
                ' AllTranslationsOk set True marks a clash. Two non-empty resource names that
                ' differ count as one.
                AllTranslationsOk = True
            Else
                ' Only languages present in both stores are compared. For example, solution "de" =
                ' "Hallo" against project "de" = "Hallo Welt" is a clash, while a language the
                ' project lacks is not.
                For Each Translation As ITranslation In NewTranslationStore.TranslationsForID(lStringId)
                    Dim t As ITranslation = mTranslationStore.TranslationForIDAndLang(lStringId, Translation.IetfTag)
                    If t IsNot Nothing AndAlso t.Text <> Translation.Text Then 'Translation discrepancy
                        AllTranslationsOk = True
                        Exit For
                    End If
                Next
            End If
            ' No clash means the ID can be shared unchanged.
            If Not AllTranslationsOk Then Continue For

            'lStringId cannot be used
            'Assign new string id
            Dim MaxStringId As Integer = mTranslationStore.MaxStringID
            Dim NewStringIdCandidate As Integer = NewTranslationStore.MaxStringID
            ' The new ID lies above the maximum of both stores. With a project maximum of 120 and
            ' a solution maximum of 150, it becomes 151.
            Dim NewStringId As Integer = Math.Max(MaxStringId, NewStringIdCandidate) + 1

            'Add new NewStringId to database with old translation

            mTranslationStore.NewStringID(NewStringId, StringId.Comment, StringId.ResourceName)
            For Each Translation As ITranslation In mTranslationStore.TranslationsForID(lStringId)
                Dim Message As String = Nothing
                Dim TranslationStatus As ITranslationStore.AddTranslationStatus
                Dim OldTranslationStatus As ITranslation.enumTranslationStatus
                mTranslationStore.AddTranslation(NewStringId, Translation.IetfTag, Translation.Text, Translation.Status, Message, TranslationStatus, OldTranslationStatus)
                ' Marking the language dirty makes it count as changed.
                mLanguages.GetByIetfTag(Translation.IetfTag).Dirty = True
            Next

            'Change string id name in all places (form, properties, sources, razor, resources) wherever is used 
            Me.Dirty = True
            Dim NodesForStringId As List(Of clsLanguageGridRow) = New List(Of clsLanguageGridRow)
            Dim ntsRowFound As New Ref(Of clsLanguageGridRow)(Nothing)
            ' The grid rows that reference the old ID are collected. Their references are then
            ' rewritten to the new ID in properties, ASP script, source code, Razor and resources.
            NodesForStringId = Await controlToolWindow.GetNodesForStringIdWithLineCheck(mTranslationStore, lStringId, ntsRowFound)
            For Each Node As clsLanguageGridRow In NodesForStringId
                Node.InvalidateRow()
            Next
            controlToolWindow.UpdateStringIdsInPropertiesForNodes(NodesForStringId, NewStringId)
            Await controlToolWindow.UpdateStringIdsInAspScriptForNodes(NodesForStringId, NewStringId, Nothing, Nothing)
            Await controlToolWindow.UpdateStringIdsInSourceCodeForNodes(NodesForStringId, NewStringId, Nothing, Nothing)
            Await controlToolWindow.UpdateStringIdsInRazorForNodes(NodesForStringId, NewStringId, Nothing, Nothing)
            controlToolWindow.UpdateStringIdsInResourcesForNodes(NodesForStringId, NewStringId)

            'Add lStringId to list of processed stringIds
            StringIdsProcessed.Add(StringId)
        Next
        'Delete all processed stringIds
        For Each StringId As IStringID In StringIdsProcessed
            ' Removal waits until the loop over ProjectStringIDs has finished, so the collection
            ' being enumerated is not changed mid-loop.
            mTranslationStore.RemoveStringID(StringId)
        Next
        mTranslationStore.BulkUpdate() = False
        mProjectInfo.BulkUpdate() = False
    End Function

    ''' <summary>
    ''' Returns OK unless a dialog is cancelled. LanguageAdded and WizardWasShown are passed back
    ''' through Ref wrappers.
    ''' </summary>
    Public Async Function InitAttributes(LanguageAdded As Ref(Of Boolean),
                                         MultipleProjectDialogShown As Boolean,
                                         WizardWasShown As Ref(Of Boolean)) As Task(Of Windows.Forms.DialogResult)
        Dim rv As Windows.Forms.DialogResult = Windows.Forms.DialogResult.OK

        LanguageAdded.Value = False
        ' After the multiple-project dialog, attributes are not reloaded from project info.
        If MultipleProjectDialogShown = False Then
            InitAttributesFromProjectInfo()
        End If

        ' The language list is rebuilt from the translation store each time.
        mLanguages.Clear()
        mLanguages.InitFromDatabase(mTranslationStore)


        ' A non-managed project with no languages reads them from rc files and asks for the
        ' original language. That choice is saved as OriginalLanguageIetfTag.
        If mManagedCode = False AndAlso mLanguages.Count = 0 AndAlso MultipleProjectDialogShown = False Then
            Await mRcUtil.GetLanguagesFromRc(LanguageAdded)
            Using SelectLanguageFromRc As New frmSelectLanguageFromRcFile
                rv = SelectLanguageFromRc.SelectOrginalLanguage(Me, mOriginalCulture)
                If rv = Windows.Forms.DialogResult.OK Then
                    mOriginalIetfTag = mOriginalCulture.IetfTag
                    Me.mProjectInfo.SetStringAttribute("OriginalLanguageIetfTag", Me.mOriginalIetfTag)
                    WizardWasShown.Value = True
                End If
            End Using
        End If
        ' A cancelled dialog skips all further setup, and that result is returned.
        If rv = Windows.Forms.DialogResult.OK Then
            If Me.mWindowsStoreApp AndAlso Me.mLanguages.Count = 0 Then
                GetLanguagesFromWindowsStoreApp(LanguageAdded)
            End If
            rv = GetOriginalLanguage(MultipleProjectDialogShown, WizardWasShown)
        End If

        If rv = Windows.Forms.DialogResult.OK Then
            Dim SourceCodeSupportWasAdded As Boolean = False

            If (Me.SupportSourceCode AndAlso Me.SourceCodeSupport = enumSourceCodeSupport.MlStringClass) OrElse Me.mUsesJavaScript OrElse Me.mWindowsStoreApp Then
                AddMlStringModule(SourceCodeSupportWasAdded)
            End If

            'Find resx files
            For Each Culture As MyCultureInfo In New clsResourceCultures(Me.mProj.ProjectItems)
                ' Each resx culture not yet known is added to the store and reported through
                ' LanguageAdded.
                If Not mLanguages.ExistsByIetfTag(Culture.CultureInfo.Name) Then
                    mLanguages.AddToPdb(Culture, mTranslationStore)
                    LanguageAdded.Value = True
                End If
            Next

            Me.ImportMissingMultiLangResources()
            ' The supported cultures list is regenerated only when languages or source code
            ' support were added.
            If LanguageAdded.Value OrElse SourceCodeSupportWasAdded Then
                GenerateSupportedCulturesList()
            End If
            Me.InitMicrosoftTranslatorSupport()
            Me.InitGoogleTranslatorSupport()
        End If
        Return rv
    End Function

    ''' <summary>
    ''' For WPF projects, the root namespace and the language condition are written only when the
    ''' language extension module's namespace was newly created.
    ''' </summary>
    Public Async Function InitialiseFormsAndControls() As Task(Of clsFormsAndControls)
        Await mFacs.Reinitialise()
        Await GetFileForNamedResources()
        CleanUpIgnoredModules()
        If Me.mWPFProject Then
            Dim NamespaceCreated As Boolean = False
            AddLangExtensionModule(NamespaceCreated)
            If NamespaceCreated Then
                GenRootNamespaceInLangExtensionModule()
                modEditSelLang.UpdateConditionInLangExtension(Me)
            End If
        End If
        Return mFacs
    End Function
End Class
