Imports System.Runtime.CompilerServices
Imports System.Xml
Imports MultiLang.Constants
Imports MultiLang.clsMultiLangAppConfig
Imports MultiLangDteUtil
Imports MultiLangDteUtil.ObjectExtensions
Imports MultiLangProjectDatabase
Imports MultiLangServices
Imports MultiLang.VisualStudio.Threading
Imports Microsoft.VisualStudio.Shell.ThreadHelper
Imports MultiLang.VisualStudio.Utility
Imports MultiLangProject
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.VisualStudio.Shell

Partial Public Module ProjectInfoExtensions
   ''' <summary>
   ''' Change the storage type of this project.
   ''' </summary>
   ''' <param name="NewStorage">The project storage that this project will be converted to.</param>
   <Extension()>
   Public Async Function ChangeDataStoreAsync(p As ProjectInfoEx, NewStorage As enumProjectStorage) As Task
      ' Nothing is created, copied or removed when the project already uses the requested storage.
      If p.ProjectStorage = NewStorage Then Exit Function

      Dim sBaseFileName As String
      Dim sProjectInfoPath As String
      Dim sProjectXmlFilePath As String
      Dim sTranslationFileName As String
      Dim sTranslationFilePath As String
      Dim TempProjectInfo As IProjectInfo = Nothing
      Dim TempTS As ITranslationStore = Nothing

      Dim aItems As clsProjectItemArray
      Dim fi As ProjectItem
      Dim sFileName As String
      Dim sSolutionFilePath As String
      Dim sSolutionDirectory As String
      Dim sSolutionInfoFileName As String
      Dim sSolutionInfoPath As String
      Dim sSolutionName As String

      'Get all files of the project, except resx files.
      aItems = New clsProjectItemArray(p.Project, clsProjectItemArray.enumFilter.AllExceptResX)

      'decide the new file name.
      Select Case NewStorage
         ' Each case finds or decides the data file for the new storage, then initializes the new
         ' store against it with the second argument True.
         Case enumProjectStorage.SingleXML
            'Find an existing project info file.
            sProjectXmlFilePath = Await ProjectUtil.FindProjectItemEndsWithRecursiveAsync(p.Project.ProjectItems, "_ml.xml", Nothing)

            'if no project info file name exists in the project, use the one that will be generated.
            If String.IsNullOrEmpty(sProjectXmlFilePath) Then
               ' For a project named Shop this gives "<DataDirectory>\Shop_ml.xml".
               sBaseFileName = p.ProjectName & "_ml.xml"
               sProjectXmlFilePath = p.DataDirectory & "\" & sBaseFileName
            End If

            TempProjectInfo = New MdbTranslationStore
            Await TempProjectInfo.InitForProjectAsync(p.Project, True, sProjectXmlFilePath)
            ' One object serves as both the project info and the translation store for this
            ' storage, so both initializations run on the same instance.
            TempTS = TempProjectInfo

            Await TempTS.InitForProjectAsync(p.Project, True, sProjectXmlFilePath)

         Case enumProjectStorage.AccessDatabase
            'Find an existing project info file.
            sProjectInfoPath = Await ProjectUtil.FindProjectItemEndsWithRecursiveAsync(p.Project.ProjectItems, "_ml.mlb", "_ml.mdb")

            ' Either suffix counts as an existing file; a new one always gets the "_ml.mlb"
            ' suffix.
            If String.IsNullOrEmpty(sProjectInfoPath) Then
               sProjectInfoPath = p.DataDirectory & "\" &
                                p.ProjectName & "_ml.mlb"
            End If

            TempProjectInfo = New MdbTranslationStore
            Await TempProjectInfo.InitForProjectAsync(p.Project, True, sProjectInfoPath)
            TempTS = TempProjectInfo

            Await TempTS.InitForProjectAsync(p.Project, True, sProjectInfoPath)

         Case enumProjectStorage.SqlCompactDatabase
            'Find an existing project info file.
            sTranslationFilePath = Await ProjectUtil.FindProjectItemEndsWithRecursiveAsync(p.Project.ProjectItems, "_ml.sdf", "_ml.mlsdf")

            If String.IsNullOrEmpty(sTranslationFilePath) Then
               sTranslationFileName = p.ProjectName & "_ml.mlsdf"
               sTranslationFilePath = p.DataDirectory & "\" & sTranslationFileName
            End If

            TempProjectInfo = New PdbSqlCompact
            Await TempProjectInfo.InitForProjectAsync(p.Project, True, sTranslationFilePath)
            TempTS = TempProjectInfo

            Await TempTS.InitForProjectAsync(p.Project, True, sTranslationFilePath)

         Case enumProjectStorage.SolutionLevelXML
            'Find an existing project info file.
            sProjectXmlFilePath = Await ProjectUtil.FindProjectItemEndsWithRecursiveAsync(p.Project.ProjectItems, "_mlp.xml", Nothing)

            'if no project info file name exists in the project, use the one that will be generated.
            If String.IsNullOrEmpty(sProjectXmlFilePath) Then
               sFileName = p.ProjectName & "_mlp.xml"
               sProjectXmlFilePath = p.DataDirectory & "\" & sFileName
            End If

            ' In XML storage the project info and the translations live in separate objects.
            TempProjectInfo = New PdbXml_ProjectInfo
            Await TempProjectInfo.InitForProjectAsync(p.Project, True, sProjectXmlFilePath)

            'set the solution level translation store.
            If ProjectInfoEx.SolutionLevelTS Is Nothing Then
               'Find an existing solution info file.
               sSolutionInfoPath = Await ProjectUtil.FindSolutionItemEndsWithAsync(oDte.Solution, "_mlt.xml")

               ' For a solution file "Dir\Shop.sln" this gives "Dir\Shop_mlt.xml".
               If String.IsNullOrEmpty(sSolutionInfoPath) Then
                  'The solution info file does not exist in the solution.
                  sSolutionFilePath = oDte.Solution.FullName
                  sSolutionName = System.IO.Path.GetFileNameWithoutExtension(sSolutionFilePath)
                  sSolutionDirectory = System.IO.Path.GetDirectoryName(sSolutionFilePath)

                  sSolutionInfoFileName = sSolutionName & "_mlt.xml"
                  sSolutionInfoPath = System.IO.Path.Combine(sSolutionDirectory, sSolutionInfoFileName)
               End If
               TempTS = New PdbXml_TranslationStore
               Await TempTS.InitForProjectAsync(p.Project, True, sSolutionInfoPath)
               ' Cached for the app domain, so other projects switching to XML reuse this store
               ' instead of creating another.
               ProjectInfoEx.SolutionLevelTS = TempTS
            Else
               'SolutionLevelTS already exists.
               TempTS = ProjectInfoEx.SolutionLevelTS
            End If

            'SolutionLevelTS contains the new storage info by now for the app domain.
            Await PreprocessBeforeSwitchingToSolutionStoreAsync(p, TempTS)
      End Select

      'Copy the app strings info to the new info.
      Await p.TranslationStore.StoreContentsAsync(TempTS)
      ' The old contents are copied into the new stores before anything old is released or
      ' removed.
      Await p.ProjectInfo.StoreContentsAsync(TempProjectInfo)


      ' Runs only after both copies have finished: the new stores, opened in a bulk update, write their files.
      Await TempTS.DecrementBulkUpdateAsync()
      Await TempProjectInfo.DecrementBulkUpdateAsync()

      'destroy the old project info object.
      If p.TranslationStore IsNot ProjectInfoEx.SolutionLevelTS Then
         p.TranslationStore.Dispose()
      End If
      p.TranslationStore = Nothing
      p.ProjectInfo = Nothing


      ' Website projects keep their old data files.
      If Not p.WebSite Then
         ' ProjectStorage still holds the old storage here, which picks the files to remove.
         Select Case p.ProjectStorage
            Case enumProjectStorage.AccessDatabase
               'Remove the old project info file.
               For Each fi In aItems
                  ' Lowercased so the suffix test ignores case.
                  sFileName = fi.FileNames(0).ToLower

                  If sFileName.EndsWith("_ml.mlb") OrElse sFileName.EndsWith("_ml.mdb") Then
                     fi.Remove()
                  End If
               Next

            Case enumProjectStorage.SingleXML
               'Remove the old project info file.
               sBaseFileName = p.ProjectName & "_ml.xml"
               For Each fi In aItems
                  ' Only the exact default name matches here, compared without case, not any file
                  ' ending in "_ml.xml".
                  If String.Compare(fi.Name, sBaseFileName, True) = 0 Then
                     fi.Remove()
                  End If
               Next

            Case enumProjectStorage.SqlCompactDatabase
               'Remove the old project info file.
               For Each fi In aItems
                  sFileName = fi.FileNames(0).ToLower

                  If sFileName.EndsWith("_ml.sdf") OrElse sFileName.EndsWith("_ml.mlsdf") Then
                     fi.Remove()
                  End If
               Next

            Case enumProjectStorage.SolutionLevelXML
               'Remove the old project info file.
               For Each fi In aItems
                  sFileName = fi.FileNames(0).ToLower

                  If sFileName.EndsWith("_mlp.xml") Then
                     fi.Remove()
                  End If
               Next
         End Select
      End If

      'Switch to the new info file.
      p.TranslationStore = TempTS
      p.ProjectInfo = TempProjectInfo
      ' Set last, since the removal step above depends on the old value.
      p.ProjectStorage = NewStorage
   End Function

End Module
