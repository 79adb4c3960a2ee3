' Extension methods on ProjectInfoEx that find the project's precompiled header item and return
' the project's original culture, which is read from per-project extension data.
#Region "Imported Namespaces"
Imports EnvDTE
Imports Microsoft.VisualStudio.Shell
Imports MultiLangCommon
Imports MultiLangDteUtil.ProjectItemUtil
Imports MultiLangDteUtil.ProjectUtil
Imports MultiLangProject
#Region "Multilang Base"
Imports MultiLangBase.Collections.Async
Imports MultiLangBase.[Delegate].Async
Imports MultiLangBase.Event.Async
Imports MultiLangBase.ExtensionMethodsBase
Imports MultiLangBase.IO.Async
#End Region
#End Region

Partial Public Module ProjectInfoExtensions
    <Runtime.CompilerServices.Extension()>
    Public Async Function Find_StdAfx_h_or_pch_h_ProjectItemAsync(p As ProjectInfoEx) As Task(Of ProjectItem)
        ' EnvDTE project items are accessed on the main thread, so the method switches before
        ' walking them.
        Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

        Dim precompiledHeaderProjectItem As ProjectItem = Nothing
        ' Without precompiled headers enabled or a named header file, the search is skipped and
        ' Nothing is returned.
        If p.UsesPreCompiledHeader AndAlso p.PreCompiledHeaderFile.HasRealContent() Then
            precompiledHeaderProjectItem = FindProjectItemRecursive(p.Project.ProjectItems, p.PreCompiledHeaderFile)
        End If

        Return precompiledHeaderProjectItem
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Async Function OriginalLanguageAsync(p As ProjectInfoEx) As Task(Of MyCultureInfo)
        ' The lookup runs only while no culture is stored for this project; the result is then
        ' read back from the same extension data.
        If ExtensionData(p).OriginalCulture Is Nothing Then
            Await GetOriginalLanguageAsync(p, False, New Ref(Of Boolean)(False))
        End If
        Return ExtensionData(p).OriginalCulture
    End Function

End Module
