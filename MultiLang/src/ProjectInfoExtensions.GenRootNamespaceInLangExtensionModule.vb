' Extension methods on ProjectInfoEx for project-level upkeep of a multi-language setup: rewriting
' the root namespace in a language-extension source file through Roslyn, regenerating
' supported-culture lists, storing selected component names, switching the original language and
' reloading forms and controls. They reach shared per-project state through helpers such as
' FormsAndControls, ExtensionData, RcUtil and RoslynProject. Settings persist as string attributes
' on p.ProjectInfo.
Imports EnvDTE
Imports Microsoft.CodeAnalysis
Imports MultiLangCodeParser
Imports Microsoft.CodeAnalysis.Editing
Imports Microsoft.CodeAnalysis.Formatting
Imports MultiLangProject
Imports MultiLangCommon
Imports MultiLangServices
Imports MultiLangServices.GlobalService
Imports Microsoft.VisualStudio.Shell
Imports TaskExt
Imports Microsoft.VisualStudio.Threading
Imports System.Globalization
Imports System.Text

Partial Public Module ProjectInfoExtensions

#Region "Module Level Objects"

#End Region

#Region "Changes to old Legacy code"

#End Region

#Region "Runtime only members needing People reference"

#End Region

#Region "Extensions to ProjectInfoEx Project Level"

    <Runtime.CompilerServices.Extension>
    Public Async Function GenRootNamespaceInLangExtensionModuleAsync(p As ProjectInfoEx) As Task
        ' Only Visual Basic and C# pick a template; for any other language TemplateFile stays
        ' Nothing when it reaches GetFileName.
        Dim TemplateFile As String = Nothing
        Dim Tf As New TemplateFiles
        If p.WPFProjectNotWinStore Then
            Select Case p.ProgrammingLanguage
                Case enumProgrammingLanguage.clVisualBasic
                    TemplateFile = Tf.VBLangExtensionTemplate
                Case enumProgrammingLanguage.clCSharp
                    TemplateFile = Tf.CSLangExtensionTemplate
            End Select
            ' Only the file name is passed to GetPitAsync, so the template's folder plays no part
            ' in finding the project item.
            Dim Fn As String = IO.Path.GetFileName(TemplateFile)
            Dim Pit = Await p.GetPitAsync(Fn)
            If Pit IsNot Nothing Then
                CheckOutProjectItem(Pit)
                ' The item's first file path is matched case-insensitively against the Roslyn
                ' document paths below.
                Dim LangExtension = Pit.FileNames(0)

                Dim Util As New RoslynUtil
                Dim LangExtDoc = RoslynProject(p)?.Documents.FirstOrDefault(Function(x) x.FilePath.Equals(LangExtension, StringComparison.InvariantCultureIgnoreCase))
                ' With no Roslyn project, or no document at that path, the method ends without
                ' editing anything.
                If LangExtDoc Is Nothing Then Return

                Dim Ed = Await DocumentEditor.CreateAsync(LangExtDoc)
                Await Util.UpdateRootNamespaceAsync(RootNamespace(p), LangExtDoc, Ed)

                ' GetChangedRoot gathers every edit the editor recorded during
                ' UpdateRootNamespaceAsync into one new tree.
                Dim NewRoot = Ed.GetChangedRoot
                ' Formatter.Annotation limits reformatting to annotated nodes, so code the update
                ' did not touch keeps its layout.
                NewRoot = Formatter.Format(NewRoot, Formatter.Annotation, VSWorkspace)
                Await TryApplyChangesAsync(LangExtDoc.WithSyntaxRoot(NewRoot))

            End If
        End If
    End Function

    <Runtime.CompilerServices.Extension>
    Public Async Function GenerateSupportedCulturesListAsync(p As ProjectInfoEx) As Task
        ' The UI thread is joined first, so both list generators run on it, the LangSelect list
        ' before the MlString module.
        Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
        Await GenSupportedCulturesListInLangSelectAsync(p)
        Await GenSupportedCulturesListInMlStringModuleAsync(p)
    End Function

    ' Note: This procedure currently not called - was when we were using a ComboBox rather than a Formlist
    <Runtime.CompilerServices.Extension>
    Public Async Function SaveSelectedComponentsAsync(p As ProjectInfoEx) As Task
        Dim sb As New StringBuilder
        For Each foc As clsFormOrControl In FormsAndControls(p)
            If foc.Selected Then
                ' With A and B selected the stored value is "A|B". With none selected it is an
                ' empty string.
                If sb.Length > 0 Then sb.Append("|"c)
                sb.Append(foc.InternalName)
            End If
        Next
        Await p.ProjectInfo.SetStringAttributeAsync("SelectedComponents", sb.ToString)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Async Function ChangeOriginalLanguageAsync(p As ProjectInfoEx, ByVal NewOriginalIetfTag As String) As Task

        ' Try looping over Iets
        For Each m As MyCultureInfo In Languages(p)
            ' An exact, case-sensitive match is required. If no language matches, nothing is
            ' changed or saved.
            If m.IetfTag = NewOriginalIetfTag Then
                If RcUtil(p).RcFiles IsNot Nothing Then
                    ' Resource files are converted from the current OriginalCulture before it is
                    ' overwritten below.
                    Await RcUtil(p).ChangeOriginalLanguageAsync(ExtensionData(p).OriginalCulture, m)
                End If
                Await p.ProjectInfo.SetStringAttributeAsync("OriginalLanguageIetfTag", NewOriginalIetfTag)
                ' Clean up Legacy Cultures
                Await p.ProjectInfo.RemoveAttributeAsync("OriginalLanguage")

                ExtensionData(p).OriginalCulture = m
                p.OriginalCultureInfo = m.CultureInfo
                p.OriginalIetfTag = m.IetfTag
                ' The loop stops at the first match, so only one language is applied.
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Loads or Reloads the list of Forms and Controls, then for any new ones (not in the database), checks for the presence
    ''' of ml flags.
    ''' Updates ML_ComponentNames list in the database
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>For a WPF project, Reinitialise call does not retrieve forms and controls (since it will be a long process)</remarks>
    <Runtime.CompilerServices.Extension>
    Public Async Function InitialiseFormsAndControlsAsync(p As ProjectInfoEx) As Task(Of clsFormsAndControls)
        ' The list is reloaded before the named-resource and ignored-module steps, which run on
        ' the refreshed forms and controls.
        Await FormsAndControls(p).Reinitialise
        Await GetFocForNamedResourcesAsync(p)
        Await CleanUpIgnoredModulesAsync(p)

        If p.WPFProjectNotWinStore Then
            Await CheckForMLExtensionAsync(p)
        End If

        Return FormsAndControls(p)
    End Function

#End Region

End Module
