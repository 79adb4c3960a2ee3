' Edits project source so localisation calls are in place or taken out. One routine uses the
' EnvDTE code model to find the member that should hold an ml_UpdateControls line and deletes that
' line. Another returns the edit point just past a function signature, along with an indent for
' code inserted there. The Roslyn routine locates Startup.ConfigureServices, patches its text with
' localisation calls, re-parses it, ensures the Razor namespace import and applies the result to
' the workspace. The last routine passes one shared list through every forms-and-controls file of
' the project.
Option Explicit On
Option Strict On

Imports EnvDTE80
Imports EnvDTE
Imports System.Text.RegularExpressions

Imports Microsoft.CodeAnalysis
Imports MultiLangCodeParser
Imports Microsoft.CodeAnalysis.Editing
Imports MultiLangServices
Imports MultiLangProject
Imports MultiLangCommon

Partial Module modCodeModel


#Region "Call to UpdateControls"


    ''' <summary>
    ''' Chooses the member by project type: Page_Load for web projects and one project kind, New for
    ''' the VB kinds, and a member named after the class for the C# kinds. Any other kind leaves
    ''' FuncEl Nothing, so the result is "Not found" with False. The Boolean is True only when a
    ''' line was actually deleted.
    ''' </summary>
    Async Function RemoveCallToUpdateControlsProjectItemAsync(ViewWrapper As TextViewWrapper, ClassEl As CodeElement) As Task(Of (String, Boolean)) 'Boolean = Worked, but no event coded

        Dim FuncEl As CodeElement = Nothing
        Dim Msg As String = ""

        'Page_Load contains the call to UpdateControls for ASP.NET
        'If it does not exist the we have yet to visit the web page

        If ClassEl Is Nothing Then
            ' A missing class returns an empty message, unlike the "Not found" message returned
            ' further down.
            Return (Msg, False)
        End If

        'Is this in a Web site "Page_Load" event handler?
        If InWebProject(ViewWrapper.ProjectItem) Then
            FuncEl = FindMemberFunction(ClassEl, "Page_Load")
        Else
            Select Case ProjectKind(ViewWrapper.ProjectItem)
                Case "{E24C65DC-7377-472B-9ABA-BC803B73C61A}"
                    FuncEl = FindMemberFunction(ClassEl, "Page_Load")
                Case VSLangProj.PrjKind.prjKindVBProject, "{CB4CE8C6-1BDB-4DC7-A4D3-65A1999772F8}"
                    FuncEl = FindMemberFunction(ClassEl, "New")
                Case VSLangProj.PrjKind.prjKindCSharpProject, "{20D4826A-C6FA-45DB-90F4-C717570B9F32}"
                    FuncEl = FindMemberFunction(ClassEl, ClassEl.Name)
            End Select
        End If

        Dim Found As Boolean = False
        Dim StartPoint As EditPoint = Nothing

        'Now find the call to UpdateControls
        If FuncEl IsNot Nothing Then
            ' The search starts at the member's start and runs on through the rest of the
            ' document. The pattern allows only spaces or tabs before the name, so commented-out
            ' calls are not matched.
            Found = FuncEl.StartPoint.CreateEditPoint.FindPattern("^[ \t]*ml_UpdateControls", vsFindOptions.vsFindOptionsRegularExpression, StartPoint)
            ' Because the search is not limited to the member, a match at or past the member's end
            ' is rejected so a call in a later member is left alone.
            If Found AndAlso Not StartPoint.LessThan(FuncEl.EndPoint) Then Found = False
        End If

        If Found Then
            'Remove the line and CRLF
            StartPoint.StartOfLine()
            ' StartOfLine plus a range one line down makes the deletion cover the leading
            ' whitespace, the text and the line break.
            Dim EndP As EditPoint = StartPoint.CreateEditPoint
            EndP.LineDown(1)

            Await ViewWrapper.DeleteAsync(StartPoint, EndP)

            Msg = MLString.ml_string(798, "Removed")
            Return (Msg, True)

        Else
            Msg = MLString.ml_string(847, "Not found")
            Return (Msg, False)
        End If

    End Function 'RemoveCallToUpdateControlsProjectItem

#End Region

    

    ''' <summary>
    ''' The indent is the signature line's leading whitespace plus two spaces. For example, a
    ''' signature line starting with four spaces gives six. For a language other than VB, C# or VC,
    ''' the point stays at the start of the signature line.
    ''' </summary>
    Friend Async Function GetEditPointAtStartOfFunctionAsync(ViewWrapper As TextViewWrapper, FuncEl As EnvDTE.CodeElement, LanguageUUID As String) As Task(Of (EnvDTE.EditPoint, String))
        'Return the startpoint AFTER the Function Signature
        'This is for inserting intial fetch
        Dim FuncText As String
        ' "^\s*" always matches, possibly with an empty value, so Match.Value can be concatenated
        ' safely.
        Dim pattern As New System.Text.RegularExpressions.Regex("^\s*")
        Dim SigEnd As EnvDTE.EditPoint = FuncEl.StartPoint.CreateEditPoint
        SigEnd.StartOfLine()
        Dim Match As System.Text.RegularExpressions.Match
        FuncText = SigEnd.GetText(SigEnd.LineLength)
        Match = pattern.Match(FuncText)
        Dim NewIndent As String = Match.Value & "  "

        Select Case LanguageUUID
            Case CodeModelLanguageConstants.vsCMLanguageVB
                ' A VB line ending in "_", "," or "(" continues onto the next line. Keep stepping down until
                ' the signature is complete.
                While FuncText.EndsWith("_") OrElse FuncText.EndsWith(",") OrElse FuncText.EndsWith("(")
                    'sometimes the param list spans several lines
                    SigEnd.LineDown()
                    ' Each new line is re-read so the loop tests it. For example, "Sub F(a As
                    ' Integer," followed by "b As Integer)" stops after the second line.
                    FuncText = SigEnd.GetText(SigEnd.LineLength)
                End While
                ' After the last signature line, one more step down puts the point on the first
                ' body line.
                SigEnd.LineDown()

            Case CodeModelLanguageConstants.vsCMLanguageCSharp, CodeModelLanguageConstants.vsCMLanguageVC
                SigEnd.FindPattern("{")
                SigEnd.CharRight()
                ' LineCharOffset is 1-based, so for a 10-character line at offset 5 this reads the
                ' remaining 6 characters.
                FuncText = SigEnd.GetText(SigEnd.LineLength - SigEnd.LineCharOffset + 1)

                FuncText = FuncText.Trim

                ' When code follows the brace on the same line, a line break is inserted so the
                ' body starts on its own line.
                If FuncText.Length > 0 Then
                    'We are already at the first line
                    Await ViewWrapper.InsertLineAsync(SigEnd)
                Else
                    SigEnd.LineDown()
                End If

                ' In both branches the returned point sits at column one.
                SigEnd.StartOfLine()
        End Select

        Return (SigEnd, NewIndent)

    End Function

#Region "ASPNET 5 Localisation Services"


    ''' <summary>
    ''' Ensure that the localisation services are installed for te MVC Core app
    ''' </summary>
    ''' <param name="MLProject"></param>
    ''' <returns></returns>
    Friend Async Function CheckForLocalisationServicesRoslyn(MLProject As ProjectInfoEx) As Task
        ' Logs and returns quietly when Startup or ConfigureServices is missing. It returns
        ' unchanged when all three calls are already present.
        Const StartupClassname As String = "Startup"
        Dim RoslynPrj As Microsoft.CodeAnalysis.Project = MLProject.RoslynProject
        Dim Compilation As Compilation = Await RoslynPrj.GetCompilationAsync()
        Dim RoslynUtil As New RoslynUtil
        Dim LanguageName As String = Nothing
        ' Only VB and C# map to a Roslyn language name; any other language leaves LanguageName
        ' Nothing.
        Select Case MLProject.ProgrammingLanguage
            Case enumProgrammingLanguage.clVisualBasic
                LanguageName = "Visual Basic"
            Case enumProgrammingLanguage.clCSharp
                LanguageName = "C#"
        End Select

        Dim StartupClass As MultiLangCodeParser.FoundClassItem
        StartupClass = RoslynUtil.FindClassInProject(LanguageName, Compilation, MLProject.RootNamespace, StartupClassname)
        If StartupClass Is Nothing Then
            Log("Startup class not found")
            Return
        End If

        ' Picks the document holding Startup by comparing file paths case-insensitively.
        Dim DocumentID As Microsoft.CodeAnalysis.Document = RoslynPrj.Documents.FirstOrDefault(Function(d As Microsoft.CodeAnalysis.Document) d.FilePath.Equals(StartupClass.ClassTree.FilePath,
                                                                                     StringComparison.InvariantCultureIgnoreCase))
        ' Get the SemanticModel of the document
        Dim Editor As Microsoft.CodeAnalysis.Editing.DocumentEditor
        Editor = Await DocumentEditor.CreateAsync(DocumentID)

        'Does Startup Have a ConfigureServices() Function?
        Dim FuncNode As SyntaxNode
        FuncNode = RoslynUtil.FindFunctionInSyntaxNode(LanguageName, StartupClass.ClassNode, "ConfigureServices", New Ref(Of Boolean)(True))
        If FuncNode Is Nothing Then
            Log("Startup.ConfigureServices function not found")
            Return
        End If

        'Check that we have at least
        '   services.AddMvc().AddDataAnnotationsLocalization();
        Dim FuncText As String = FuncNode.GetText.ToString

        'Check if AddLocalization has has already been added
        Dim HasAddLocalization As Boolean = FuncText.Contains("AddLocalization")
        ' These are plain substring tests on the whole function text, so a name appearing only in
        ' a comment also counts as present.
        Dim AddViewLocalization As Boolean = FuncText.Contains("AddViewLocalization")
        Dim HasAddAnnotationsLocalization As Boolean = FuncText.Contains("AddDataAnnotationsLocalization")

        If HasAddLocalization AndAlso AddViewLocalization AndAlso HasAddAnnotationsLocalization Then Return

        ' https://docs.microsoft.com/en-us/aspnet/core/fundamentals/localization
        '        public void ConfigureServices(IServiceCollection services)
        '{
        '   services.AddLocalization(options => options.ResourcesPath = "Resources");

        '    services.AddMvc()
        '        .AddViewLocalization(LanguageViewLocationExpanderFormat.Suffix,
        '             opts => { opts.ResourcesPath = "Resources"; })
        '        .AddDataAnnotationsLocalization();
        If LanguageName = "Visual Basic" Then

            ' VB projects reach this only when something is missing, and then throw.
            Throw New Exception("MVC ASP.CORE not supported for Visual Basic")
        End If

        ' Load the existing ConfigureServices Function
        Dim i As Integer
        If Not HasAddLocalization Then
            'Insert the AddLocalization line after the first {
            i = FuncText.IndexOf("{"c)
            i += 1
            FuncText = FuncText.Insert(i, "services.AddLocalization(options => options.ResourcesPath = ""Resources"");")
        End If
        'Note: AddMvc is depreciated for pages but as an MVC we will use it anyway
        If Not HasAddAnnotationsLocalization Then
            ' Only ".AddMvc()" or ".AddRazorPages()" with empty parentheses and a leading dot are
            ' extended. For example, "services.AddMvc();" becomes
            ' "services.AddMvc().AddDataAnnotationsLocalization();". If neither call exists, the
            ' text is unchanged and the failure is logged.
            FuncText = Regex.Replace(FuncText, "\.\s*AddMvc\s*\(\s*\)", ".AddMvc().AddDataAnnotationsLocalization()")
            FuncText = Regex.Replace(FuncText, "\.\s*AddRazorPages\s*\(\s*\)", ".AddRazorPages().AddDataAnnotationsLocalization()")
            If FuncText.Contains("AddDataAnnotationsLocalization") Then
                Log("AddDataAnnotationsLocalization() inserted")
            Else
                Log("Failed to insert AddDataAnnotationsLocalization()")
            End If
        End If
        If Not AddViewLocalization Then
            ' This runs after the annotations step, so
            ' ".AddMvc().AddDataAnnotationsLocalization()" becomes
            ' ".AddMvc().AddViewLocalization(...).AddDataAnnotationsLocalization()".
            FuncText = Regex.Replace(FuncText, "\.\s*AddMvc\s*\(\s*\)", ".AddMvc().AddViewLocalization(LanguageViewLocationExpanderFormat.Suffix,opts => opts.ResourcesPath = ""Resources"" )")
            FuncText = Regex.Replace(FuncText, "\.\s*AddRazorPages\s*\(\s*\)", ".AddRazorPages().AddViewLocalization(LanguageViewLocationExpanderFormat.Suffix,opts => opts.ResourcesPath = ""Resources"" )")
            If FuncText.Contains("AddViewLocalization") Then
                Log("AddViewLocalization() inserted")
            Else
                Log("Failed to insert AddViewLocalization()")
            End If
        End If

        ' Insert new FuncText
        Dim NewNode As SyntaxNode
        ' The whole edited function text is parsed, and its root replaces the original method node
        ' through the editor.
        NewNode = Await RoslynUtil.ParseAndGetRootAsync(LanguageName, FuncText)

        Editor.ReplaceNode(FuncNode, NewNode)

        ' Does the Document have "using Microsoft.AspNetCore.Mvc.Razor"
        Dim NSStatus As NamespaceUpdateStatus
        ' The import check goes through the same editor. A Failed status is handled after
        ' formatting by adding the directive to the new root.
        NSStatus = Await RoslynUtil.CheckForUsingNamespaceAsync("Microsoft.AspNetCore.Mvc.Razor",
                                                                DocumentID, Editor)
        Dim NewRoot = Editor.GetChangedRoot
        ' Formatting is limited to nodes carrying Formatter.Annotation and uses the Visual Studio
        ' workspace options.
        NewRoot = Microsoft.CodeAnalysis.Formatting.Formatter.Format(NewRoot, Microsoft.CodeAnalysis.Formatting.Formatter.Annotation,
                                   GlobalService.VSWorkspace)
        If NSStatus = NamespaceUpdateStatus.Failed Then
            NewRoot = RoslynUtil.AddFirstUsingNamespace(LanguageName, "Microsoft.AspNetCore.Mvc.Razor", NewRoot)
        End If
        ' The document is given the new tree and then applied back to the workspace.
        DocumentID = DocumentID.WithSyntaxRoot(NewRoot)

        Dim Success As Boolean = Await GlobalService.TryApplyChangesAsync(DocumentID)
    End Function

#End Region
  
#Region "CodeModel"

    ''' <summary>
    ''' The same list is handed to GetAllClassesInFile for each file in FormsAndControls, one file
    ''' at a time, and is returned once all files are done. With no files, the list comes back
    ''' empty.
    ''' </summary>
    Friend Async Function GetAllClassesInProject2(MLProject As ProjectInfoEx) As Task(Of List(Of String))
        Dim AllFiles As New List(Of String)

        For Each FileInfo As clsFile In MLProject.FormsAndControls.Files
            Await GetAllClassesInFile(FileInfo, AllFiles)
        Next

        Return AllFiles
    End Function


#End Region

End Module
