' Adds or removes the multilingual string module in a Visual Studio project and prunes the
' project's list of ignored modules. When adding, the project kind, whether the code is managed
' and the unmanaged string class together pick which source and header templates are used; every
' other project kind goes through the VB/C# routine. A shared Ref(Of Boolean) flag collects
' success from the add calls and decides whether the supported-cultures list is generated. When
' removing, items are looked up by name and either deleted or only detached from the project.
Imports MultiLangDteUtil
Imports MultiLangBase
Imports System.Threading.Tasks
Imports Microsoft.VisualStudio.Shell
Imports MultiLangCodeParser
Imports MultiLangProject
Imports MultiLangDteUtil.EnvDTE
Imports EnvDTE
Imports MultiLangCodeParser.CodeModel
Imports MultiLangCommon
Imports MultiLangUtil.Util
Imports MultiLangProjectDatabase
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

Partial Public Module ProjectInfoExtensions

    <Extension>
    Public Async Function AddMlStringModuleAsync(p As ProjectInfoEx) As Task(Of Boolean)
        Dim Templates As MultiLangServices.TemplateFiles = New MultiLangServices.TemplateFiles
        Dim bOK = New Ref(Of Boolean)(False)
        ' EnvDTE objects are COM objects used on the UI thread, so the switch must happen before
        ' Project.Kind is read.
        Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
        ' Upper-casing makes the match against the GUID literal ignore letter case.
        Select Case p.Project.Kind.ToUpper()
            Case "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}"
                If p.ManagedCode Then
                    ' The header is added and included only when the .cpp step returns OK; bOK is
                    ' passed by reference so the add calls can set it.
                    If Await p.AddFileFromTemplateAsync("MlString.cpp", Templates.CPPMlStringTemplate_cpp, bOK) = DialogResult.OK Then
                        Await p.AddFileFromTemplateAsync("MlString.h", Templates.CPPMlStringTemplate_h, bOK)
                        Await IncludeMlHeaderFile(p, "MlString.h")
                    End If
                ElseIf p.UnmanagedStringClass = UnmanagedCodeStringType.atl_CString Then
                    If Await p.AddFileFromTemplateAsync("MlString.cpp", Templates.Unmanaged_atl_MlString_cpp, bOK) = DialogResult.OK Then
                        Await p.AddFileFromTemplateAsync("MlString.h", Templates.Unmanaged_atl_MlString_h, bOK)
                        Await IncludeMlHeaderFile(p, "MlString.h")
                    End If
                Else
                    If Await p.AddFileFromTemplateAsync("MlString.cpp", Templates.Unmanaged_std_MlString_cpp, bOK) = DialogResult.OK Then
                        Await p.AddFileFromTemplateAsync("MlString.h", Templates.Unmanaged_std_MlString_h, bOK)
                        Await IncludeMlHeaderFile(p, "MlString.h")
                    End If
                End If
            Case Else
                Await p.AddMlStringModule_VB_CSAsync(bOK)
        End Select
        ' bOK stays False unless an add call set it, so a cancelled or failed add skips culture
        ' generation.
        If bOK.Value Then
            Await GenSupportedCulturesListInMlStringModuleAsync(p)
        End If
        Return bOK.Value
    End Function

    <Extension>
    Public Async Function RemovePitByNameAsync(p As ProjectInfoEx, BaseName As String, Delete As Boolean) As Task(Of enumRemoveItemResult)
        Await Task.CompletedTask
        Dim rvalue As enumRemoveItemResult = enumRemoveItemResult.NotFound
        Dim pi As EnvDTE.ProjectItem = Await p.GetPitAsync(BaseName)
        If pi IsNot Nothing Then
            ' Delete removes the item from the project and also deletes its file, while Remove
            ' only takes it out of the project.
            If Delete Then
                pi.Delete()
                rvalue = enumRemoveItemResult.Deleted
            Else
                pi.Remove()
                rvalue = enumRemoveItemResult.Removed
            End If
        End If
        Return rvalue
    End Function

    <Extension>
    Public Async Function RemoveMlStringModule(p As ProjectInfoEx,
                                                                      Delete As Boolean) As Task(Of enumRemoveItemResult)
        Dim SubModule As enumRemoveItemResult = enumRemoveItemResult.NotFound
        If p.ManagedCode Then
            SubModule = Await RemovePitByNameAsync(p, p.MlStringModuleName(), Delete)
        Else
            SubModule = Await RemovePitByNameAsync(p, "MlString.h", Delete)
            ' The .cpp result wins unless it is NotFound. For example, header Deleted and .cpp
            ' NotFound gives Deleted, and header NotFound and .cpp Removed gives Removed.
            Dim CppResult As enumRemoveItemResult = Await RemovePitByNameAsync(p, "MlString.cpp", Delete)
            If CppResult <> enumRemoveItemResult.NotFound Then SubModule = CppResult
        End If
        Return SubModule
    End Function

    <Extension>
    Public Async Function CleanUpIgnoredModulesAsync(p As ProjectInfoEx) As Task
        If p.ProjectInfo IsNot Nothing Then
            ' Any ignored name that is not the InternalName of a current form or control is
            ' un-ignored.
            Dim IgnoredModules As ICollection(Of String) = p.ProjectInfo.IgnoredModuleNames()
            Dim ModulesToIgnore As List(Of String) = New List(Of String)
            For Each f As clsFormOrControl In FormsAndControls(p)
                ModulesToIgnore.Add(f.InternalName)
            Next
            For Each Module1 As String In IgnoredModules
                If ModulesToIgnore.Contains(Module1) Then Continue For
                Await p.ProjectInfo.IgnoreModuleAsync(Module1, False)
            Next
        End If
    End Function

End Module
