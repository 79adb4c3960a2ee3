' Lists and edits the classes in a project's source files, mainly through Roslyn.
' GetAllClassesInFile gathers class names from a file's Roslyn document, falls back to the EnvDTE
' FileCodeModel, and builds a name from the path for Razor files. AddMlUpdateControlsWithRoslyn
' and AddAddHandlerStatementUsingRoslyn only queue edits on a DocumentEditor given by the caller,
' who must apply them afterwards. CheckForUsingMultiLangUsingRoslyn instead creates its own editor
' and writes the using-directive change back itself through TryApplyChangesAsync.
Imports EnvDTE
Imports MultiLangServices.GlobalService
Imports MultiLangCommon.GlobalCommon
Imports System.IO
Imports System.Text
Imports MultiLangBase.ExtensionMethodsBase
Imports MultiLangCodeParser.RoslynUtil
Imports Microsoft.CodeAnalysis
Imports Microsoft.CodeAnalysis.Formatting
Imports Microsoft.CodeAnalysis.Editing

Partial Module modCodeModel

    ''' <summary>
    ''' Appends to ClassList without clearing it, so a list reused across calls can hold duplicates.
    ''' Files that are neither code nor Razor add nothing. A code file with no Roslyn language name
    ''' uses the FileCodeModel path only if SupportsFileCodeModel allows it.
    ''' </summary>
    Friend Async Function GetAllClassesInFile(cf As clsFile, ClassList As List(Of String)) As Task

        If cf.CodeFile Then
            Dim pit = cf.Pit
            If cf.RoslynLanguageName.HasContent Then
                ' Use Roslyn to get the list of classes in a file
                Dim roslynProject = cf.MLProject.RoslynProject
                Dim roslynDoc As Microsoft.CodeAnalysis.Document = Nothing
                If roslynProject IsNot Nothing Then
                    ' The document is matched by full path ignoring case, and the first match
                    ' wins.
                    roslynDoc = roslynProject.Documents.FirstOrDefault(
                        Function(x) x.FilePath.Equals(cf.FullPath, StringComparison.InvariantCultureIgnoreCase)
                    )
                Else
                    ' With no Roslyn project, the item is opened before its document is searched
                    ' for by path in the whole workspace solution.
                    pit.Open("{7651A703-06E5-11D1-8EBD-00A0C90F26EA}")
                    Dim DocId = VSWorkspace.CurrentSolution.GetDocumentIdsWithFilePath(cf.FullPath).
                       FirstOrDefault()
                    If DocId IsNot Nothing Then
                        roslynDoc = VSWorkspace.CurrentSolution.
                                GetDocument(DocId)
                    End If
                End If

                ' A missing document is only logged, and the list is left unchanged for this file.
                If roslynDoc Is Nothing Then
                    Log($"Failed to get Roslyn document for {cf.InternalName}")
                End If

                If roslynDoc IsNot Nothing Then
                    Dim resClassList = Await New MultiLangCodeParser.RoslynUtil().GetClassesInFileAsync(roslynDoc)
                    ClassList.AddRange(resClassList)

                End If
            ElseIf SupportsFileCodeModel(pit) Then
                ' If the file isn't known to Roslyn, then use the FileCodeModel to get the list of classes in a file
                Dim fcm As FileCodeModel = Nothing
                ' Any exception from reading FileCodeModel is swallowed, and the file then
                ' contributes no classes.
                Try
                    fcm = pit.FileCodeModel

                Catch ex As Exception
                    ' FileCodeModel may throw "Value does not fall within the expected range" Exception
                    fcm = Nothing
                End Try
                If fcm IsNot Nothing Then
                    Dim cxs As CodeElements = Nothing
                    ' A failure here is logged in full, but the walk below still runs with cxs set
                    ' to Nothing.
                    Try
                        cxs = fcm.CodeElements
                    Catch e As Exception
                        cxs = Nothing
                        Log("Exception fetching CodeElements from {0}", pit.Name)
                        Log(e.GetType.ToString)
                        Log(e.Message)
                        Log(e.StackTrace)
                    End Try
                    ResucrsiveGetAllClasses(cxs, ClassList, 0)
                End If
            End If

        ElseIf cf.RazorFile Then
            ' For example, RelativePath "Pages\Index.razor" loses its extension to give
            ' "Pages\Index", then becomes "Pages.Index", and with root namespace "App" the entry
            ' is "App.Pages.Index".
            Dim fn = Path.ChangeExtension(cf.RelativePath, Nothing)
            fn = fn.Replace("\"c, "."c)
            Dim ns = $"{cf.MLProject.RootNamespace}.{fn}"
            ClassList.Add(ns)
        End If

    End Function

    ''' <summary>
    ''' WPF forms and controls are skipped. Otherwise an existing ml_UpdateControls in RoslynClass
    ''' is swapped for freshly generated code, or the generated code is added as a new member.
    ''' </summary>
    Friend Async Function AddMlUpdateControlsWithRoslyn(RoslynDocEditor As Microsoft.CodeAnalysis.Editing.DocumentEditor,
                              RoslynClass As SyntaxNode,
                              foc As clsFormOrControl) As Task
        If Not IsWPF(foc.UiType) Then
            Dim CodeModule = foc.UserCodeFile
            Dim pit = foc.UserCodePit
            Dim ClassName = foc.InternalName
            Dim proj = foc.MLProject
            Dim UpdateControlsMode = foc.EffectiveUpdateControlsMode
            ' The dirty flag is cleared as soon as the edit is queued, although nothing is written
            ' until the caller applies the editor's changes.
            foc.MlUpdateControlsDirty = False
            ' Try to find the function ml_UpdateControls in the class
            Dim RoslynParser = New MultiLangCodeParser.RoslynUtil
            Dim MLUpdateControls = RoslynParser.FindFunctionInSyntaxNode(CodeModule.RoslynLanguageName, RoslynClass, "ml_UpdateControls", Nothing)
            Dim UpdateMethodString = GenerateMlUpdateControls(foc, "")
            ' The generated text is parsed in the code file's language, and the whole parsed root
            ' is what gets inserted or substituted.
            Dim UpdateSyntaxNode = Await RoslynParser.ParseAndGetRootAsync(CodeModule.RoslynLanguageName, UpdateMethodString)
            If MLUpdateControls IsNot Nothing Then
                RoslynDocEditor.ReplaceNode(MLUpdateControls, UpdateSyntaxNode)
            Else
                RoslynDocEditor.AddMember(RoslynClass, UpdateSyntaxNode)
            End If

        End If

    End Function

    Friend Async Function CheckForUsingMultiLangUsingRoslyn(foc As clsFormOrControl) As Task
        Dim CodeModule = foc.UserCodeFile
        Dim proj = foc.MLProject
        Dim UpdateControlsMode = foc.EffectiveUpdateControlsMode
        Dim NamespaceImportStatus As MultiLangCodeParser.NamespaceUpdateStatus = Nothing
        ' Only C# files of projects with ml_string() support need "using MultiLang;" (ml_UpdateControls
        ' calls ml.ml_string there), as in the text document path. Any other file is left unchanged.
        If CodeModule.RoslynLanguageName = "C#" AndAlso
           proj.SourceCodeSupport = MultiLangCommon.enumSourceCodeSupport.MLString Then
            ' Try using Roslyn
            Dim solution = proj.RoslynProject
            ' As in GetAllClassesInFile, with no Roslyn project the document is looked up by its path
            ' in the whole solution. A document that can't be found is only logged, and the file is
            ' left unchanged.
            Dim doc = If(solution IsNot Nothing,
                solution.Documents.FirstOrDefault(Function(x) x.FilePath.Equals(CodeModule.FullPath, StringComparison.InvariantCultureIgnoreCase)),
                VSWorkspace.CurrentSolution.GetDocument(VSWorkspace.CurrentSolution.GetDocumentIdsWithFilePath(CodeModule.FullPath).FirstOrDefault()))
            If doc Is Nothing Then
                Log($"Failed to get Roslyn document for {CodeModule.InternalName}")
                Return
            End If
            Dim RoslynDocEditor = Await Microsoft.CodeAnalysis.Editing.DocumentEditor.CreateAsync(doc)
            Dim JustParse = New MultiLangCodeParser.RoslynUtil
            ' The status tells whether the import was already present, was added through the
            ' editor, or failed.
            NamespaceImportStatus = Await JustParse.CheckForUsingNamespaceAsync("MultiLang", doc, RoslynDocEditor)

            If NamespaceImportStatus <> MultiLangCodeParser.NamespaceUpdateStatus.NoneRequired Then
                ' For any status except NoneRequired, the editor's changed tree is taken and only
                ' nodes marked with Formatter.Annotation are reformatted.
                Dim newRoot = RoslynDocEditor.GetChangedRoot()
                newRoot = Formatter.Format(newRoot, Formatter.Annotation, VSWorkspace)
                ' If the editor couldn't add the import, it is inserted straight into the
                ' formatted tree as the first using directive.
                If NamespaceImportStatus = MultiLangCodeParser.NamespaceUpdateStatus.Failed Then
                    newRoot = JustParse.AddFirstUsingNamespace(CodeModule.RoslynLanguageName,
                        "MultiLang",
                        newRoot)
                End If

                ' WithSyntaxRoot returns a new immutable document; only the following
                ' TryApplyChangesAsync pushes it into the workspace.
                doc = doc.WithSyntaxRoot(newRoot)

                Await TryApplyChangesAsync(doc)
            End If
        End If

    End Function

    ''' <summary>
    ''' Makes sure the class constructor subscribes ml_UpdateControls to MLRuntime.LanguageChanged.
    ''' DocModified is set to False when a subscription already exists and to True when an edit is
    ''' queued. ListItem's text and status record the outcome, and here that status is IsTrue in
    ''' every branch.
    ''' </summary>
    Friend Async Function AddAddHandlerStatementUsingRoslyn(RoslynDocEditor As Microsoft.CodeAnalysis.Editing.DocumentEditor,
                                RoslynClass As SyntaxNode,
                                ClassName As String,
                                cf As clsFile,
                              ListItem As clsLanguageSwitchingCompListItem,
                              DocModified As MultiLangCommon.Ref(Of Boolean)) As Task

        Dim proj = cf.MLProject
        Dim CodeParser = New MultiLangCodeParser.RoslynUtil
        ' Check if the AddHandler statement is already present
        Dim IsPresentRoslyn = CodeParser.CheckForAddHandlerLanguageChanged(
                 cf.RoslynLanguageName,
                RoslynClass
                 )
        ' An existing handler statement means no edit is queued, and the item is reported as
        ' already present.
        If IsPresentRoslyn Then
            DocModified.Value = False

            ListItem.AddHandlerStatus = enumTristate.IsTrue
            ListItem.AddHandlerText = MLString.ml_string(845, "Already present")
        Else
            DocModified.Value = True
            ' Find the constructor
            Dim DoesNotHaveInitializeComponent As New MultiLangCommon.Ref(Of Boolean)(True)

            Dim NewConstructor = CodeParser.FindConstructor(
                cf.RoslynLanguageName,
                RoslynClass,
                DoesNotHaveInitializeComponent)

            ' With no constructor, or one that doesn't call InitializeComponent, a whole
            ' constructor is generated. It calls InitializeComponent and then subscribes the
            ' handler.
            If NewConstructor Is Nothing OrElse DoesNotHaveInitializeComponent.Value Then
                Dim ctorCodeRoslyn As StringBuilder = Nothing
                ' Only "Visual Basic" gets VB text; every other language name receives the C#
                ' form.
                If cf.RoslynLanguageName = "Visual Basic" Then

                    ctorCodeRoslyn = New StringBuilder
                    ctorCodeRoslyn.AppendLine()
                    ctorCodeRoslyn.AppendLine("Public Sub New")
                    ctorCodeRoslyn.AppendLine("  InitializeComponent()")
                    ctorCodeRoslyn.AppendLine("  AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls")
                    ctorCodeRoslyn.AppendLine("End Sub")
                    ListItem.AddHandlerText = MLString.ml_string(843, "New() Added")
                    ListItem.AddHandlerStatus = enumTristate.IsTrue
                Else
                    ctorCodeRoslyn = New StringBuilder
                    ctorCodeRoslyn.AppendLine()
                    ' The C# constructor takes the passed ClassName, so that name must match the
                    ' class for the parsed code to be a constructor.
                    ctorCodeRoslyn.AppendLine($"public {ClassName}()")
                    ctorCodeRoslyn.AppendLine("{")
                    ctorCodeRoslyn.AppendLine("  InitializeComponent() ;")
                    ctorCodeRoslyn.AppendLine("  MLRuntime.MLRuntime.LanguageChanged += new MLRuntime.MLRuntime.LanguageChangedDelegate ( ml_UpdateControls ) ;")
                    ctorCodeRoslyn.AppendLine("}")
                    ListItem.AddHandlerText = MLString.ml_string(844, "Constructor added")
                    ListItem.AddHandlerStatus = enumTristate.IsTrue
                End If

                If ctorCodeRoslyn Is Nothing Then
                    Return
                End If
                Dim NewCtorSyntaxNode =
                        Await CodeParser.
                            ParseAndGetRootAsync(cf.RoslynLanguageName, ctorCodeRoslyn.ToString)

                ' A missing constructor gets the new one added as a member, while an existing one
                ' is replaced whole, body included.
                If NewConstructor Is Nothing Then
                    ' Insert the entire constructor
                    RoslynDocEditor.AddMember(RoslynClass, NewCtorSyntaxNode)

                Else
                    ' Replace the existing New()
                    RoslynDocEditor.ReplaceNode(NewConstructor, NewCtorSyntaxNode)
                End If
            Else
                ' Insert a separate AddHandler statement at the end of the constructor
                Dim AddHandlerText As String
                ' A constructor that already calls InitializeComponent keeps its body, and only
                ' the handler statement is appended at its end.
                If cf.RoslynLanguageName = "Visual Basic" Then
                    AddHandlerText = "AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls" & vbCrLf
                Else
                    AddHandlerText = "MLRuntime.MLRuntime.LanguageChanged += new MLRuntime.MLRuntime.LanguageChangedDelegate ( ml_UpdateControls ) ;"
                End If
                ' The statement is parsed on its own in the file's language before being added
                ' through the editor.
                Dim AddHandlerSyntaxNode As SyntaxNode = CodeParser.ParseStatement(cf.RoslynLanguageName, AddHandlerText)
                CodeParser.
                    AddToEndOfMethod(cf.RoslynLanguageName, RoslynDocEditor, NewConstructor, AddHandlerSyntaxNode)
                ListItem.AddHandlerText = MLString.ml_string(846, "Added")
                ListItem.AddHandlerStatus = enumTristate.IsTrue
            End If
        End If

    End Function

End Module
