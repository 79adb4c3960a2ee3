' Keeps a USE_PROJECT_MLRUNTIME conditional-compilation directive in a project's
' language-selection or language-extension template file in step with whether the project
' references MLRuntime. Each of the two one-argument entry points picks a template file name and
' finds the project item with that name. It then hands the item to the two-argument overload. That
' overload scans the project references and checks the item out. For VB and C# it edits the
' document through Roslyn; for any other language it rewrites the directive line through the
' editor's text buffer.
Imports EnvDTE80
Imports EnvDTE
Imports MultiLangServices
Imports System.Runtime.InteropServices
Imports DteUtilRes = MultiLangDteUtil.DteUtilRes
Imports MultiLangCodeParser

Imports MultiLangProject
Imports MultiLangCommon
Imports MultiLangBase
Imports EnvDteUtils
Imports VisualStudio.Text
Imports VSLangProj80
Imports VSLangProj
Imports PrjItem = EnvDTE.ProjectItem

Imports libpj = MultiLangProject

Module modEditSelLang


    ''' <summary>
    ''' Returns at once for projects that are not managed code. The project-kind GUID, plus the WPF
    ''' flag, selects the template. An unmatched kind leaves an empty name, so nothing is looked up
    ''' or changed. Only the file-name part of the template path is used, so any project item with
    ''' that name is the one updated.
    ''' </summary>
    Friend Async Function UpdateConditionInSelectLanguageFormAsync(ByVal MLProject As ProjectInfoEx) As Task


        If Not MLProject.ManagedCode Then
            Return
        End If

        Dim SelfLangTpl As PrjItem = Nothing

        Dim TemplateFile As String
        Dim RuntimeFiles As New TemplateFiles
        Select Case MLProject.Project.Kind.ToUpper
            Case "{F184B08F-C81C-45F6-A57F-5ABD9991F28F}"
                If MLProject.WPFProject Then
                    TemplateFile = RuntimeFiles.WpfVbLangSelectTemplate
                Else
                    TemplateFile = RuntimeFiles.VBLangSelectTemplate
                End If
            Case "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}"
                TemplateFile = RuntimeFiles.SD_VBLangSelectTemplate
            Case "{FAE04EC0-301F-11D3-BF4B-00C04F79EFBC}"
                If MLProject.WPFProject Then
                    TemplateFile = RuntimeFiles.WpfCsLangSelectTemplate
                Else
                    TemplateFile = RuntimeFiles.CSLangSelectTemplate
                End If
            Case "{20D4826A-C6FA-45DB-90F4-C717570B9F32}"
                TemplateFile = RuntimeFiles.SD_CSLangSelectTemplate
            Case "{8BC9CEB8-8B4A-11D0-8D11-00A0C91BC942}"
                TemplateFile = RuntimeFiles.CPPLangSelectTemplate_cpp
            Case Else
                TemplateFile = ""
        End Select

        If TemplateFile.Length > 0 Then
            Dim SelfLangTpl_FileName As String = IO.Path.GetFileName(TemplateFile)

            SelfLangTpl = Await MLProject.GetPitAsync(SelfLangTpl_FileName)
        End If

        If SelfLangTpl IsNot Nothing Then

            Await UpdateConditionInLangExtensionAsync(MLProject, SelfLangTpl)
        End If

    End Function

    ''' <summary>
    ''' Runs only when WPFProjectNotWinStore is true. Languages other than VB and C# leave
    ''' TemplateFile empty, so HasContent fails and no item is fetched.
    ''' </summary>
    Friend Async Function UpdateConditionInLangExtensionAsync(ByVal MLProject As ProjectInfoEx) As Task

        If Not MLProject.WPFProjectNotWinStore Then
            Return
        End If

        Dim SelfLangTpl As PrjItem = Nothing

        Dim TemplateFile As String = ""
        Dim RuntimeFiles As New TemplateFiles
        Select Case MLProject.ProgrammingLanguage
            Case enumProgrammingLanguage.clVisualBasic
                TemplateFile = RuntimeFiles.VBLangExtensionTemplate
            Case enumProgrammingLanguage.clCSharp
                TemplateFile = RuntimeFiles.CSLangExtensionTemplate
        End Select


        If TemplateFile.HasContent Then
            Dim SelfLangTpl_FileName As String = IO.Path.GetFileName(TemplateFile)

            SelfLangTpl = Await MLProject.GetPitAsync(SelfLangTpl_FileName)
        End If

        If SelfLangTpl IsNot Nothing Then

            Await UpdateConditionInLangExtensionAsync(MLProject, SelfLangTpl)
        End If

    End Function

    Friend Async Function UpdateConditionInLangExtensionAsync(ByVal MLProject As ProjectInfoEx, ByVal TargetPit As PrjItem) As Task

        ' NOTE: Do we need to handle a Framework ProjectItem, which has not been loaded?

        Dim UseMlRuntimeExists As Boolean = False

        ' The flag starts False and becomes True only for a reference named "MLRuntime", compared
        ' case-insensitively. It also stays False when VSProject is Nothing, and a False flag
        ' switches the directive off.
        If MLProject.VSProject IsNot Nothing Then
            For Each oRef As Reference In MLProject.VSProject.References

                If String.Compare(oRef.Name, "MLRuntime", True) = 0 Then
                    UseMlRuntimeExists = True
                    Exit For
                End If
            Next
        End If

        ' The item is checked out before either edit path writes to it.
        modGlobal.CheckOutProjectItem(TargetPit)

        ' VB and C# projects take the Roslyn path below; every other language jumps straight to
        ' the text-buffer path.
        If MLProject.ProgrammingLanguage <> enumProgrammingLanguage.clVisualBasic AndAlso
            MLProject.ProgrammingLanguage <> enumProgrammingLanguage.clCSharp Then GoTo DoTextUpdate

        Dim LocalParser As New RoslynUtil
        Dim TargetFileName As String = TargetPit.FileNames(0S)
        ' The Roslyn document is matched by full path, ignoring case, against the project item's
        ' first file name.
        Dim LanguageExtensionDocument As Microsoft.CodeAnalysis.Document = MLProject.RoslynProject.Documents.FirstOrDefault(Function(x) x.FilePath.Equals(TargetFileName, StringComparison.InvariantCultureIgnoreCase))

        Dim LanguageExtensionDocumentEditor = Await Microsoft.CodeAnalysis.Editing.DocumentEditor.CreateAsync(LanguageExtensionDocument)

        ' UpdateUseMlRuntimeDirectiveAsync records its changes in the DocumentEditor, and
        ' GetChangedRoot then returns the tree with those changes applied.
        Await LocalParser.UpdateUseMlRuntimeDirectiveAsync(UseMlRuntimeExists, LanguageExtensionDocument, LanguageExtensionDocumentEditor)

        Dim PatchedRoot As Microsoft.CodeAnalysis.SyntaxNode = LanguageExtensionDocumentEditor.GetChangedRoot

        ' Only nodes carrying Formatter.Annotation are reformatted, so the layout of the rest of
        ' the file is kept.
        Dim FormattedRoot = Microsoft.CodeAnalysis.Formatting.Formatter.Format(PatchedRoot, Microsoft.CodeAnalysis.Formatting.Formatter.Annotation, GlobalService.VSWorkspace)


        Await MultiLangServices.GlobalService.TryApplyChangesAsync(LanguageExtensionDocument.WithSyntaxRoot(FormattedRoot))

        ' Stops the Roslyn path here so it does not fall through into the text-buffer path.
        Exit Function

DoTextUpdate:

        ' Opens the item through a text view wrapper so the existing directive line can be found
        ' and replaced in place.
        Using TargetVtw As New TextViewWrapper(TargetPit, False)

            Dim StartEditPoint As EditPoint = TargetVtw.StartEditPoint

            Dim ConditionExists As Boolean = False

            Select Case MLProject.ProgrammingLanguage
                Case MultiLangCommon.enumProgrammingLanguage.clVisualBasic
                    ' Each pattern matches the directive keyword, whitespace and the symbol, so on
                    ' and off forms are both found. In VB that means #Const with any value, and in
                    ' C# either #define or #undef. For C++ only #define matches, whatever its
                    ' value.
                    ConditionExists = StartEditPoint.FindPattern("#Const\s+USE_PROJECT_MLRUNTIME", vsFindOptions.vsFindOptionsRegularExpression)
                Case MultiLangCommon.enumProgrammingLanguage.clCSharp
                    ConditionExists = StartEditPoint.FindPattern("#(undef|define)\s+USE_PROJECT_MLRUNTIME", vsFindOptions.vsFindOptionsRegularExpression)
                Case MultiLangCommon.enumProgrammingLanguage.clCpp
                    ConditionExists = StartEditPoint.FindPattern("#define\s+USE_PROJECT_MLRUNTIME", vsFindOptions.vsFindOptionsRegularExpression)
            End Select

            ' A missing directive is never inserted; the file is left untouched.
            If ConditionExists Then

                Dim DirectiveText As String = ""

                If UseMlRuntimeExists Then
                    Select Case MLProject.ProgrammingLanguage
                        Case MultiLangCommon.enumProgrammingLanguage.clVisualBasic
                            DirectiveText = "#Const USE_PROJECT_MLRUNTIME = True"
                        Case MultiLangCommon.enumProgrammingLanguage.clCSharp
                            DirectiveText = "#define USE_PROJECT_MLRUNTIME"
                        Case MultiLangCommon.enumProgrammingLanguage.clCpp
                            DirectiveText = "#define USE_PROJECT_MLRUNTIME 1"
                    End Select
                Else
                    ' Switch the condition off if there is no MLRuntime reference
                    Select Case MLProject.ProgrammingLanguage
                        Case MultiLangCommon.enumProgrammingLanguage.clVisualBasic
                            DirectiveText = "#Const USE_PROJECT_MLRUNTIME = False"
                        Case MultiLangCommon.enumProgrammingLanguage.clCSharp
                            DirectiveText = "#undef USE_PROJECT_MLRUNTIME"
                        Case MultiLangCommon.enumProgrammingLanguage.clCpp
                            DirectiveText = "#define USE_PROJECT_MLRUNTIME 0"
                    End Select
                End If

                ' FindPattern leaves StartEditPoint at the start of the match. The replaced span
                ' therefore runs from there to the end of that line, so any trailing text on the
                ' line is replaced too.
                Dim ConditionEndPoint As EditPoint = StartEditPoint.CreateEditPoint()
                ConditionEndPoint.EndOfLine()

                Dim OldText As String = StartEditPoint.GetText(ConditionEndPoint)

                ' Skips the edit and save when the line already reads correctly. For example, a
                ' C++ file without an MLRuntime reference has "#define USE_PROJECT_MLRUNTIME 1"
                ' rewritten to "... 0". A second run then finds equal text and does nothing.
                If OldText <> DirectiveText Then

                    Await TargetVtw.ReplaceTextAsync(StartEditPoint, ConditionEndPoint, DirectiveText, 0)

                    ' Saves only after an actual replacement, through the wrapper's conditional
                    ' save.
                    TargetVtw.SaveConditional()

                End If
            End If

        End Using


    End Function

End Module
