' Rewrites a project's ml string module so that it holds the project's current SupportedCultures
' definition. Where managed, it also writes a RootNamespace field, and for Windows Store apps a
' SupportedCultureObjects collection. When the file is found in the Roslyn workspace, the syntax
' tree is rewritten in memory and applied as a workspace change. Otherwise the EnvDTE code model
' is used through a TextViewWrapper: existing declarations are replaced, or new lines are inserted
' just before the end of a container element chosen by language. Everything runs after switching
' to the main thread, and the code-model path saves the file when it is done.
Imports System.Text.RegularExpressions
Imports EnvDTE
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.Formatting
Imports MultiLangBase
Imports MultiLangCodeParser
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports MultiLangProject
Imports MultiLangServices

Partial Public Module ProjectInfoExtensions

    ''' <summary>
    ''' Extension method on ProjectInfoEx. It does nothing when the project item for the module
    ''' cannot be found, and reports problems in message boxes rather than by throwing.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Public Async Function GenSupportedCulturesListInMlStringModuleAsync(p As ProjectInfoEx) As Task

        ' EnvDTE objects such as ProjectItem, FileCodeModel and EditPoint must be used on the UI
        ' thread, so the switch has to come before any of them are touched.
        Await Microsoft.VisualStudio.Shell.ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync() ' else this will not work

        ' Comment suffix appended to each line inserted on the code-model path. Languages not
        ' listed keep the empty string, so their inserted lines get no suffix.
        Dim mlHideCommentString As String = String.Empty
        Select Case p.ProgrammingLanguage
            Case enumProgrammingLanguage.clVisualBasic
                mlHideCommentString = " '" & p.MlHideCommentString
            Case enumProgrammingLanguage.clCSharp
                mlHideCommentString = " //" & p.MlHideCommentString
            Case enumProgrammingLanguage.clCpp
                mlHideCommentString = " //" & p.MlHideCommentString
        End Select

        Dim mlStringModuleFileName As String = p.MlStringModuleName

        ' The module is looked up by its file name. A missing item ends the method silently, with
        ' no message.
        Dim pit = Await p.GetPitAsync(mlStringModuleFileName)
        If pit Is Nothing Then Exit Function

        ' The item is checked out before any edit, so that source-controlled files are writable
        ' when the text is replaced or inserted.
        CheckOutProjectItem(pit)

        ' The Roslyn document is matched by comparing full file paths with the first file name of
        ' the project item. If there is no Roslyn project or no match, rdoc stays Nothing and the
        ' EnvDTE path is used.
        Dim rsln = RoslynProject(p)
        Dim rdoc As Microsoft.CodeAnalysis.Document = Nothing
        If rsln IsNot Nothing Then
            rdoc = rsln.Documents.FirstOrDefault(Function(d) d.FilePath = pit.FileNames(0))
        End If

        If rdoc IsNot Nothing Then
            Dim roslynUtility As New RoslynUtil
            Dim srcTree = Await rdoc.GetSyntaxTreeAsync
            Dim sNode As SyntaxNode = srcTree.GetRoot
            Dim sModel = Await rdoc.GetSemanticModelAsync
            ' The root namespace is updated before the cultures, and each step returns a new root
            ' that is fed into the next. Reordering would only work if both helpers accept the
            ' other's output.
            sNode = Await roslynUtility.UpdateRootNamespaceAsync(sModel.Language, sNode, p.RootNamespace)
            sNode = Await roslynUtility.UpdateSupportedCulturesAsync(sModel.Language, sNode, p.SupportedCulturesDefinition(False))
            ' Formatting with Formatter.Annotation reformats only nodes carrying that annotation,
            ' so the rest of the file keeps its layout.
            sNode = Formatter.Format(sNode, Formatter.Annotation, GlobalService.VSWorkspace)
            Await GlobalService.TryApplyChangesAsync(rdoc.WithSyntaxRoot(sNode))

            ' Returning here keeps the EnvDTE path from editing the same file a second time.
            Exit Function

        Else

            Dim ce As CodeElement = Nothing
            Dim cePos As CodeElement = Nothing
            Dim ep As EditPoint = Nothing

            ' The Using block disposes the wrapper after the final Save, on every exit from the
            ' block.
            Dim viewWrapper = New TextViewWrapper(pit, False)

            Using viewWrapper

                ' Without a code model no element can be located, so only a message is shown.
                ' Execution still reaches the Save call below.
                If pit.FileCodeModel Is Nothing Then

                    Await ErrorMessageService.ShowMessageAsync(
                            String.Format(MLString.ml_string(1044, "Can't access code model for {0}. Sometimes this means that the Build Action for the project item is not set to Compile."), mlStringModuleFileName),
                                   MessageBoxButtons.OK, MessageBoxIcon.None, MessageBoxDefaultButton.Button1)

                Else

                    ' Searches the code elements, classes included, for a variable named
                    ' SupportedCultures. When found, its whole declaration from StartPoint to
                    ' EndPoint is replaced with the new definition.
                    ce = RecursiveFindCodeElement("SupportedCultures", vsCMElement.vsCMElementVariable, pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)

                    If ce IsNot Nothing Then

                        ep = ce.StartPoint.CreateEditPoint
                        Await viewWrapper.ReplaceTextAsync(ep, ce.EndPoint, p.SupportedCulturesDefinition(False), ReplaceOptions.None)

                    Else

                        ' No declaration exists yet, so a container to insert into is chosen. VB
                        ' uses the MLString module, falling back to ml. C# and managed C++ use the
                        ' ml class, and native C++ uses the MultiLang namespace.
                        Select Case p.ProgrammingLanguage
                            Case enumProgrammingLanguage.clVisualBasic
                                cePos = RecursiveFindCodeElement("MLString",
                                                            vsCMElement.vsCMElementModule, pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                                If cePos Is Nothing Then

                                    cePos = RecursiveFindCodeElement("ml", vsCMElement.vsCMElementModule, pit.FileCodeModel.CodeElements, enumShared.IsNotShared,
                                                                     enumScanClasses.Yes, False, 0)
                                End If

                            Case enumProgrammingLanguage.clCSharp
                                cePos = RecursiveFindCodeElement("ml", vsCMElement.vsCMElementClass, pit.FileCodeModel.CodeElements, enumShared.IsNotShared,
                                                                 enumScanClasses.Yes, False, 0)
                            Case enumProgrammingLanguage.clCpp
                                If p.ManagedCode Then
                                    cePos = RecursiveFindCodeElement("ml", vsCMElement.vsCMElementClass, pit.FileCodeModel.CodeElements, enumShared.IsNotShared,
                                                                     enumScanClasses.Yes, False, 0)
                                Else
                                    cePos = RecursiveFindCodeElement("MultiLang", vsCMElement.vsCMElementNamespace, pit.FileCodeModel.CodeElements, enumShared.IsNotShared,
                                                                     enumScanClasses.Yes, False, 0)
                                End If
                        End Select

                        ' cePos can stay Nothing either because no element matched or because the
                        ' language fell through every Case. Both lead to the same warning.
                        If cePos Is Nothing Then
                            Await ErrorMessageService.ShowMessageAsync(
                                     String.Format("Failed to find position in ""{0}"" at which to insert the SupportedCultures array.",
                                     mlStringModuleFileName), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

                        Else
                            ' The container's EndPoint lies on its closing line. Moving to the
                            ' start of that line makes the insertion land just before the closing
                            ' statement, inside the container.
                            ep = cePos.EndPoint.CreateEditPoint
                            ep.StartOfLine()

                            ' The new line is indented to the closing line's whitespace plus two
                            ' spaces. For example, a closing line of four spaces followed by End
                            ' Module yields a six-space indent.
                            Dim m As Match = New Regex("^\s*").Match(ep.GetText(ep.LineLength))
                            Dim leadingWhiteSpace As String = m.Value & "  "

                            Await viewWrapper.InsertLineAsync(ep, leadingWhiteSpace & p.SupportedCulturesDefinition(False) & mlHideCommentString)

                        End If

                    End If

                    ' The RootNamespace field is written only for managed projects. A Nothing
                    ' namespace skips it entirely.
                    If p.ManagedCode Then

                        Dim rootNameSpace As String = p.RootNamespace

                        If rootNameSpace IsNot Nothing Then

                            Dim snippet As String
                            ' The declaration text follows each language's syntax. The VB form has
                            ' no Shared because module members are already shared.
                            Select Case p.ProgrammingLanguage
                                Case enumProgrammingLanguage.clVisualBasic
                                    snippet = String.Format("Private RootNamespace As String = ""{0}""", rootNameSpace)
                                Case enumProgrammingLanguage.clCSharp
                                    snippet = String.Format("private static string RootNamespace = ""{0}"" ;", rootNameSpace)
                                Case enumProgrammingLanguage.clCpp
                                    If p.ManagedCode Then
                                        snippet = String.Format("private: static String^ RootNamespace = ""{0}"" ;", rootNameSpace)
                                    Else
                                        snippet = String.Format("const wchar_t* RootNamespace = L""{0}"" ;", rootNameSpace)
                                    End If
                                ' Unlisted languages get an empty snippet. Any existing
                                ' RootNamespace declaration would then be replaced with nothing.
                                Case Else
                                    snippet = ""
                            End Select

                            snippet = snippet

                            ' This uses the same replace-or-insert pattern as SupportedCultures:
                            ' an existing declaration is overwritten in place, otherwise the
                            ' container is searched with the same per-language rules.
                            ce = RecursiveFindCodeElement("RootNamespace", vsCMElement.vsCMElementVariable, pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)

                            If ce IsNot Nothing Then

                                ep = ce.StartPoint.CreateEditPoint
                                Await viewWrapper.ReplaceTextAsync(ep, ce.EndPoint, snippet, ReplaceOptions.None)

                            Else

                                Select Case p.ProgrammingLanguage
                                    Case enumProgrammingLanguage.clVisualBasic
                                        cePos = RecursiveFindCodeElement("MLString",
                                                                         vsCMElement.vsCMElementModule, pit.FileCodeModel.CodeElements, enumShared.IsNotShared,
                                                                         enumScanClasses.Yes, False, 0)
                                        If cePos Is Nothing Then
                                            cePos = RecursiveFindCodeElement("ml",
                                                                             vsCMElement.vsCMElementModule, pit.FileCodeModel.CodeElements, enumShared.IsNotShared,
                                                                             enumScanClasses.Yes, False, 0)
                                        End If

                                    Case enumProgrammingLanguage.clCSharp
                                        cePos = RecursiveFindCodeElement("ml",
                                                                     vsCMElement.vsCMElementClass, pit.FileCodeModel.CodeElements, enumShared.IsNotShared,
                                                                     enumScanClasses.Yes, False, 0)
                                    Case enumProgrammingLanguage.clCpp
                                        If p.ManagedCode Then
                                            cePos = RecursiveFindCodeElement("ml",
                                                                     vsCMElement.vsCMElementClass, pit.FileCodeModel.CodeElements, enumShared.IsNotShared,
                                                                     enumScanClasses.Yes, False, 0)
                                        Else
                                            cePos = RecursiveFindCodeElement("MultiLang",
                                                                     vsCMElement.vsCMElementNamespace, pit.FileCodeModel.CodeElements, enumShared.IsNotShared,
                                                                    enumScanClasses.Yes, False, 0)
                                        End If
                                End Select

                                ' A failure here is reported separately from the SupportedCultures
                                ' one, so each missing insertion point produces its own message.
                                If cePos Is Nothing Then
                                    Await ErrorMessageService.ShowMessageAsync(
                                             String.Format("Failed to find position in ""{0}"" at which to insert the RootNamespace name.",
                                             mlStringModuleFileName), MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                                Else
                                    ep = cePos.EndPoint.CreateEditPoint
                                    ep.StartOfLine()

                                    ' Indentation is recomputed from the current closing line,
                                    ' because earlier insertions may have moved the container's
                                    ' end.
                                    Dim m As Match = New Regex("^\s*").Match(ep.GetText(ep.LineLength))
                                    Dim leadingWhiteSpace As String = m.Value & "  "

                                    Await viewWrapper.InsertLineAsync(ep, leadingWhiteSpace & snippet & mlHideCommentString)
                                End If

                            End If

                        End If

                    End If

                    ' Only native C++ projects with a real precompiled header file are checked, so
                    ' that the module has an include statement for that header.
                    If Not p.ManagedCode AndAlso p.UsesPreCompiledHeader AndAlso p.PreCompiledHeaderFile.HasRealContent Then
                        Await CheckForIncludeStatement(viewWrapper, p.PreCompiledHeaderFile)
                    End If

                    ' Store apps additionally get a SupportedCultureObjects declaration, replaced
                    ' or inserted the same way as the other two.
                    If p.WindowsStoreApp Then ' arrays or collections of supported cultures not allowed in UWP apps - rather the SupportedCultureObjects collection should be used

                        ce = RecursiveFindCodeElement("SupportedCultureObjects", vsCMElement.vsCMElementVariable, pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)

                        If ce IsNot Nothing Then

                            ep = ce.StartPoint.CreateEditPoint
                            Await viewWrapper.ReplaceTextAsync(ep, ce.EndPoint, p.SupportedCultureObjectsDefinition, ReplaceOptions.None)

                        Else

                            Select Case p.ProgrammingLanguage
                                Case enumProgrammingLanguage.clVisualBasic
                                    cePos = RecursiveFindCodeElement("MLString",
                                                                 vsCMElement.vsCMElementModule, pit.FileCodeModel.CodeElements, enumShared.IsNotShared,
                                                                 enumScanClasses.Yes, False, 0)
                                    If cePos Is Nothing Then

                                        cePos = RecursiveFindCodeElement("ml",
                                                                   vsCMElement.vsCMElementModule, pit.FileCodeModel.CodeElements, enumShared.IsNotShared,
                                                                   enumScanClasses.Yes, False, 0)
                                    End If

                                Case enumProgrammingLanguage.clCSharp
                                    cePos = RecursiveFindCodeElement("ml", vsCMElement.vsCMElementClass, pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                                Case enumProgrammingLanguage.clCpp
                                    If p.ManagedCode Then
                                        cePos = RecursiveFindCodeElement("ml", vsCMElement.vsCMElementClass, pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                                    Else
                                        cePos = RecursiveFindCodeElement("MultiLang", vsCMElement.vsCMElementNamespace, pit.FileCodeModel.CodeElements, enumShared.IsNotShared, enumScanClasses.Yes, False, 0)
                                    End If
                            End Select

                            If cePos Is Nothing Then

                                ' Only this branch and the two failure messages above it use fixed
                                ' English text. The code-model error uses the MLString.ml_string
                                ' lookup.
                                Await ErrorMessageService.ShowMessageAsync(
                                  String.Format("Failed to find position in ""{0}"" at which to insert the SupportedCultureObjects collection.",
                                  mlStringModuleFileName),
                                                 MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)

                            Else

                                ' Insertion here again goes just before the container's closing
                                ' line, indented two spaces deeper than that line.
                                ep = cePos.EndPoint.CreateEditPoint
                                ep.StartOfLine()

                                Dim m As Match = New Regex("^\s*").Match(ep.GetText(ep.LineLength))
                                Dim leadingWhiteSpace As String = m.Value & "  "

                                Await viewWrapper.InsertLineAsync(ep, leadingWhiteSpace & p.SupportedCultureObjectsDefinition & mlHideCommentString)

                            End If

                        End If

                    End If

                End If

                ' The save runs even when the code model was missing or some insertions failed, so
                ' any edits that did succeed are written.
                viewWrapper.Save()

            End Using

        End If

    End Function

End Module
