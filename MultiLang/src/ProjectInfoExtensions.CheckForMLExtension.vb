' Makes sure a WPF project that is not a Windows Store project contains the language-extension
' source file from a Visual Basic or C# template. The file is added when missing, and replaced
' when its embedded version marker is absent or below 5. Replacement goes through the Roslyn
' workspace when the file is a known document, otherwise through a plain file copy. Whenever the
' file was added or replaced, a Roslyn editing pass rewrites its root namespace and runtime
' directive, with up to three attempts.
Option Explicit On

Imports EnvDTE
Imports MultiLangServices
Imports MultiLangCommon
Imports MultiLangBase
Imports MultiLangCodeParser
Imports MultiLangProject
Imports MultiLangDteUtil
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.Editing
Imports Microsoft.CodeAnalysis.Formatting

Partial Public Module ProjectInfoExtensions
#Region "ProjectInfoEx extensions"

    Public Async Function CheckForMLExtensionAsync(p As ProjectInfoEx) As Task
        If p.WPFProjectNotWinStore Then
            Dim sTemplate As String = ""
            Dim tf As New TemplateFiles()
            Select Case p.ProgrammingLanguage
                Case enumProgrammingLanguage.clVisualBasic
                    sTemplate = tf.VBLangExtensionTemplate
                Case enumProgrammingLanguage.clCSharp
                    sTemplate = tf.CSLangExtensionTemplate
            End Select

            ' Languages other than Visual Basic and C# leave sTemplate empty, so such projects are
            ' skipped entirely.
            If sTemplate.HasContent() Then
                Dim roslyn As New RoslynUtil()
                Dim sLanguage As String = String.Empty
                If p.ProgrammingLanguage = enumProgrammingLanguage.clVisualBasic Then
                    sLanguage = "Visual Basic"
                ElseIf p.ProgrammingLanguage = enumProgrammingLanguage.clCSharp Then
                    sLanguage = "C#"
                End If

                Dim action As ExtensionAction = ExtensionAction.Add
                ' The template's bare file name is the name looked up in the project, so the added
                ' file keeps the template's name.
                Dim sFileName As String = Path.GetFileName(sTemplate)
                Dim item As ProjectItem = Await p.GetPitAsync(sFileName)
                If item IsNot Nothing Then
                    action = ExtensionAction.Replace
                    Dim sFile As String = item.FileNames(0)
                    Dim sText As String = File.ReadAllText(sFile)
                    ' A marker such as "ML_EXTENSION_VERSION = 4" captures 4, which is below 5, so
                    ' action stays Replace; a captured 5 or higher sets None and leaves the file
                    ' untouched.
                    Dim m As Match = New Regex("ML_EXTENSION_VERSION\s*=\s*(?<version>[0-9]+)").Match(sText)
                    Dim nVersion As Integer
                    If m.Success Then
                        nVersion = Integer.Parse(m.Groups("version").Value)
                        modGlobal.Log(String.Format("Checking version of MlExtension. Current version {0}. Required version {1}.", nVersion, 5))
                        If nVersion >= 5 Then
                            action = ExtensionAction.None
                        End If
                    Else
                        ' A file without the marker is treated as outdated and keeps the Replace
                        ' action.
                        modGlobal.Log(String.Format("Checking version of MlExtension. Current version not found. Required version {0}.", 5))
                    End If

                    If action = ExtensionAction.Replace Then
                        modGlobal.Log(String.Format("Updating MlExtension with template {0}", sTemplate))
                        ' The item is checked out before being written, since both branches below
                        ' modify it.
                        modGlobal.CheckOutProjectItem(item)
                        Dim rp As Microsoft.CodeAnalysis.Project = RoslynProject(p)
                        ' Documents are matched by full path, ignoring case; when the Roslyn
                        ' project or document is not found, the file is overwritten on disk
                        ' instead.
                        Dim doc As Microsoft.CodeAnalysis.Document = rp?.Documents.FirstOrDefault(Function(d) String.Equals(d.FilePath, sFile, StringComparison.OrdinalIgnoreCase))
                        If doc IsNot Nothing Then
                            modGlobal.Log("Update using Roslyn")
                            ' Replacing the whole syntax root with the parsed template lets the
                            ' workspace see the new content rather than picking it up from disk.
                            Dim newRoot As SyntaxNode = roslyn.ParseWholeFile(sLanguage, sTemplate)
                            Await GlobalService.TryApplyChangesAsync(doc.WithSyntaxRoot(newRoot))
                        Else
                            modGlobal.Log("Update using file copy")
                            File.Copy(sTemplate, sFile, True)
                        End If
                    End If
                Else
                    modGlobal.Log(String.Format("Adding MlExtension with template {0}", sTemplate))
                    ' Ref wrappers carry the cancel flag and the created item out of the async
                    ' call, which cannot take ByRef parameters.
                    Dim bCancel As New Ref(Of Boolean)(False)
                    Dim refItem As New Ref(Of ProjectItem)(Nothing)
                    Dim res As DialogResult = Await p.AddFileFromTemplateExAsync(sFileName, sTemplate, bCancel, refItem)
                    item = refItem.Value
                    ' A Nothing item means the add was cancelled or failed, so the namespace pass
                    ' below is skipped.
                    If item Is Nothing Then
                        modGlobal.Log("Adding MlExtension was cancelled or failed")
                        Return
                    End If
                End If

                If action <> 0 Then
                    Dim nTry As Integer = 0
                    Dim bOk As Boolean = False
                    ' The loop stops early once TryApplyChangesAsync returns True, or when the
                    ' document cannot be found in the Roslyn project.
                    Do While Not bOk AndAlso nTry < 3
                        Dim sItemFile As String = item.FileNames(0)
                        ' The Roslyn project and document are fetched again on each pass, so a
                        ' retry edits the current workspace snapshot rather than a stale one.
                        Dim rp As Microsoft.CodeAnalysis.Project = RoslynProject(p)
                        Dim doc As Microsoft.CodeAnalysis.Document = rp?.Documents.FirstOrDefault(Function(d) String.Equals(d.FilePath, sItemFile, StringComparison.OrdinalIgnoreCase))
                        If doc Is Nothing Then
                            modGlobal.Log("Failed to update MlExtension using Roslyn")
                            Exit Do
                        End If

                        modGlobal.Log("Updating MlExtension using Roslyn")
                        Dim editor As DocumentEditor = Await DocumentEditor.CreateAsync(doc)
                        Await roslyn.UpdateRootNamespaceAsync(RootNamespace(p), doc, editor)

                        Dim bHasLanguageChanged As Boolean = False
                        Dim comp As Compilation = Await rp.GetCompilationAsync()
                        If comp IsNot Nothing Then
                            ' The runtime type is searched under two spellings; if either has a
                            ' LanguageChanged member, that flag is passed on to the directive
                            ' update.
                            Dim typeSymbol As INamedTypeSymbol = comp.GetTypeByMetadataName("MLRuntime.MLRuntime")
                            If typeSymbol Is Nothing Then
                                typeSymbol = comp.GetTypeByMetadataName("MlRuntime.MlRuntime")
                            End If
                            If typeSymbol IsNot Nothing Then
                                bHasLanguageChanged = typeSymbol.GetMembers().Any(Function(x) x.Name = "LanguageChanged")
                            End If
                        End If
                        Await roslyn.UpdateUseMlRuntimeDirectiveAsync(bHasLanguageChanged, doc, editor)

                        Dim newRoot As SyntaxNode = editor.GetChangedRoot()
                        ' Only nodes carrying Formatter.Annotation are reformatted, so the rest of
                        ' the file keeps its layout.
                        newRoot = Formatter.Format(newRoot, Formatter.Annotation, GlobalService.VSWorkspace)
                        bOk = Await GlobalService.TryApplyChangesAsync(doc.WithSyntaxRoot(newRoot))
                        modGlobal.Log(String.Format("CheckForMLExtension: TryApplyChanges returns {0}", bOk))
                        nTry += 1
                    Loop

                    ' Failure is only logged; the method still completes without an exception.
                    If Not bOk Then
                        modGlobal.Log("Updating RootNamespace in MlExtension failed")
                    End If
                End If
            End If
        End If
    End Function

#End Region

End Module
