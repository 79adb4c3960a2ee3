' Extension methods on ProjectInfoEx that prepare a project for translation work. One checks a
' code file for the resource namespace's using/imports line, one copies string resources from
' MultiLang resx files into the project's translation store, and one settles the project's
' original language. The original-language step must run before the resx import, because imported
' neutral texts are stored under p.OriginalIetfTag. That step looks in the project info first,
' then the project file, then the add-in defaults or a wizard, and it records the outcome in the
' project's languages, extension data and attributes.
Imports System.IO
Imports System.Resources
Imports System.Runtime.CompilerServices
Imports System.Windows.Forms
Imports System.Xml.Linq

Imports Microsoft.VisualStudio.Shell

Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports MultiLangServices
Imports MultiLangUI
Imports MultiLangUtil

Partial Public Module ProjectInfoExtensions

    ''' <summary>
    ''' Returns 0 without touching the file when full resource names are on, when no form or control
    ''' supplies name resources, or when the prefix has no using part. Otherwise it returns whatever
    ''' CheckForUsingNamespaceAsync reports for the file's text.
    ''' </summary>
    <Extension()>
    Public Async Function CheckForUsingResourceNamespaceAsync(p As ProjectInfoEx, cf As clsFile) As Task(Of Integer)
        Dim Result As Integer = 0
        If Not GeneralSettings.FullResourceNames AndAlso p.FormsAndControls.FocForNameResources IsNot Nothing Then
            Dim UsingPart As String = p.FormsAndControls.FocForNameResources.ResourcePrefixInfo.UsingPart

            If UsingPart.HasContent Then
                ' The wrapper is disposed only after SaveConditional, so any edit made by the
                ' check is saved before the view is released.
                Using TextBuf As New TextViewWrapper(cf.Pit, False)
                    Result = Await CheckForUsingNamespaceAsync(TextBuf, UsingPart, p, cf.ProgLang)
                    TextBuf.SaveConditional()
                End Using
            End If
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Runs two passes. The neutral MultiLang.resx supplies original texts for IDs the store lacks.
    ''' Each language's resx then supplies translations only where that ID and language have none,
    ''' so existing database content is never overwritten.
    ''' </summary>
    <System.Runtime.CompilerServices.Extension>
    Private Async Function ImportMissingMultiLangResourcesAsync(p As ProjectInfoEx) As Task
        Const MultiLangResxName As String = "MultiLang.resx"
        Dim ResX As String = p.MultiLangResxDirectory & "\" & MultiLangResxName
        ' Shared result holders passed to every AddTranslationAsync call; their values are not
        ' read here.
        Dim OldText As New Ref(Of String)(Nothing)
        Dim AddStatus As New Ref(Of ITranslationStore.AddTranslationStatus)
        Dim OldStatus As New Ref(Of ITranslation.enumTranslationStatus)
        If File.Exists(ResX) Then
            Using Resources As New ResXResourceReader(ResX, p.TypeResolver)
                Dim resFileReader As IResourceReader = Resources ' Basically to cast...
                If resFileReader IsNot Nothing Then
                    Resources.BasePath = p.MultiLangResxDirectory
                    ' With data nodes on, each entry value is a ResXDataNode, which gives access
                    ' to the resource comment later stored with a new StringID.
                    Resources.UseResXDataNodes = True

                    Dim ResEnum As IDictionaryEnumerator = resFileReader.GetEnumerator
                    Do While ResEnum.MoveNext()
                        Dim Res As DictionaryEntry = CType(ResEnum.Current, DictionaryEntry)
                        Dim ResID As String = CStr(Res.Key)
                        ' Only keys of the form underscore plus integer are imported: "_42"
                        ' becomes StringID 42, while "_x" or "Title" are skipped.
                        If ResID(0) = "_"c Then
                            Dim StringID As Integer
                            If Integer.TryParse(ResID.Substring(1), StringID) Then
                                ' An ID that already exists is left alone, including its original
                                ' text.
                                If p.TranslationStore.GetStringID(StringID) Is Nothing Then
                                    Dim ResDataNode As ResXDataNode = CType(Res.Value, ResXDataNode)
                                    If ResDataNode IsNot Nothing Then
                                        ' TryCast yields Nothing for non-string resources, so
                                        ' those entries are skipped just like empty strings.
                                        Dim Value As String = TryCast(ResDataNode.GetValue(p.TypeResolver), String)
                                        If Not String.IsNullOrEmpty(Value) Then
                                            Log("Importing StringID {0} to project database", StringID)
                                            Await p.TranslationStore.NewStringIDAsync(StringID, ResDataNode.Comment, ResID)
                                            Await p.TranslationStore.AddTranslationAsync(StringID, p.OriginalIetfTag, Value, ITranslation.enumTranslationStatus.tsOriginalText, OldText, AddStatus, OldStatus)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Loop
                    ' Closed explicitly before the Using block disposes the reader.
                    resFileReader.Close()
                End If
            End Using
        End If

        ' A language's file name is built from its tag, so "de-DE" is read from
        ' MultiLang.de-DE.resx in the same directory. Missing files are skipped.
        For Each Language As ILanguage In p.TranslationStore.AllLanguages
            Dim LangResx As String = $"{p.MultiLangResxDirectory}\MultiLang.{Language.IetfTag}.resx"
            If File.Exists(LangResx) Then
                Using Resources As New ResXResourceReader(LangResx, p.TypeResolver)
                    Dim resFileReader As IResourceReader = Resources ' Basically to cast...
                    If resFileReader IsNot Nothing Then
                        Resources.BasePath = p.MultiLangResxDirectory
                        Resources.UseResXDataNodes = True

                        Dim ResEnum As IDictionaryEnumerator = resFileReader.GetEnumerator
                        Do While ResEnum.MoveNext()
                            Dim Res As DictionaryEntry = CType(ResEnum.Current, DictionaryEntry)
                            Dim ResID As String = CStr(Res.Key)
                            If ResID(0) = "_"c Then
                                Dim StringID As Integer
                                If Integer.TryParse(ResID.Substring(1), StringID) Then
                                    Dim ResDataNode As ResXDataNode = CType(Res.Value, ResXDataNode)
                                    If ResDataNode IsNot Nothing Then
                                        Dim Value As String = TryCast(ResDataNode.GetValue(p.TypeResolver), String)
                                        ' A translation already present for this ID and language
                                        ' wins over the file.
                                        If Not String.IsNullOrEmpty(Value) AndAlso p.TranslationStore.TranslationForIDAndLang(StringID, Language.IetfTag) Is Nothing Then
                                            ' A key found only in a language file still needs its
                                            ' StringID created first, so the translation has an ID
                                            ' to attach to.
                                            If p.TranslationStore.GetStringID(StringID) Is Nothing Then
                                                Log("Importing StringID {0} to project database", StringID)
                                                Await p.TranslationStore.NewStringIDAsync(StringID, ResDataNode.Comment, ResID)
                                            End If
                                            Log("Import ID={0}, IetfTag={1}, Text = {2}", StringID, Language.IetfTag, Value)
                                            ' Stored as tsImportedLocalization rather than
                                            ' original text, so it can be told apart from texts
                                            ' from the neutral file.
                                            Await p.TranslationStore.AddTranslationAsync(StringID, Language.IetfTag, Value, ITranslation.enumTranslationStatus.tsImportedLocalization, OldText, AddStatus, OldStatus)
                                        End If
                                    End If
                                End If
                            End If
                        Loop
                        resFileReader.Close()
                    End If
                End Using
            End If
        Next
    End Function

    ''' <summary>
    ''' Shows the new-project wizard (a WPF window). Kept apart so that GetOriginalLanguageAsync runs
    ''' where WPF cannot load when the wizard is not needed.
    ''' </summary>
    Private Function ShowNewProjectWizard(p As ProjectInfoEx) As DialogResult
        Dim vmNPW As New vmNewProjectWizard(p)
        Dim wndNPW As New wndNewProjectWizard(vmNPW)
        If wndNPW.ShowDialog = True Then
            p.OriginalCultureInfo = vmNPW.SelectedLanguage
            Return DialogResult.OK
        End If
        Return DialogResult.Cancel
    End Function

    ''' <summary>
    ''' Result stays OK unless the wizard is shown and cancelled. WizardWasShown is set only on the
    ''' wizard path, so the caller should initialise it to False.
    ''' </summary>
    <Extension()>
    Public Async Function GetOriginalLanguageAsync(p As ProjectInfoEx, MultipleProjectDialogShown As Boolean, WizardWasShown As Ref(Of Boolean)) As Task(Of DialogResult)

        Dim Result As DialogResult = DialogResult.OK
        p.GetOriginalLanguageFromProjectInfo()
        If p.OriginalCultureInfo Is Nothing AndAlso p.WindowsStoreApp Then
            ' For some reason, Microsoft chose to omit the DefaultLanguage element from the .pri file in Windows Store projects... :-(
            ' But we can read it from the project file...
            Try
                ' The project file is parsed as XML; any load or query failure is reported in the
                ' catch below, and the method carries on without a language.
                Dim Proj As XDocument = XDocument.Load(p.Project.FullName)
                Proj.CreateReader()
                Dim projXml As XElement = Proj.Root
                Dim ns As XNamespace = projXml.GetDefaultNamespace
                ' Takes the first DefaultLanguage element anywhere in the default namespace, so a
                ' file containing <DefaultLanguage>en-US</DefaultLanguage> yields
                ' CultureInfo("en-US").
                Dim DefaultLanguage As IEnumerable(Of String) = projXml.Descendants(ns + "DefaultLanguage").Select(Function(el) el.Value)
                If DefaultLanguage.Count > 0 Then
                    Dim DefaultLanguageText As String = DefaultLanguage(0)

                    Try
                        p.OriginalCultureInfo = New Globalization.CultureInfo(DefaultLanguageText)
                    Catch ex As Exception
                        ' An unrecognised culture name is dropped quietly, so the defaults or the
                        ' wizard below decide instead.
                        p.OriginalCultureInfo = Nothing
                    End Try
                End If
            Catch ex As Exception
                ErrorMessageService.ShowErrorDialog(ex, "Error querying DefaultLanguage")
            End Try
        End If

        If p.OriginalCultureInfo Is Nothing Then
            ' Once the multiple-project dialog has been shown, the add-in defaults are applied
            ' (language and both support flags) rather than prompting for each project.
            If MultipleProjectDialogShown Then
                p.OriginalCultureInfo = AddInSettings.DefaultOriginalLanguage
                p.SupportSourceCode = AddInSettings.DefaultSupportSourceCode
                p.SupportControls = AddInSettings.DefaultSupportControls
            Else
                ' The WPF wizard must run on the UI thread, so execution moves there before it is
                ' shown.
                Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
                WizardWasShown.Value = True
                Result = ShowNewProjectWizard(p)
            End If
        End If
        ' The tag is the culture's Name, e.g. "en-US". The language is added to the project
        ' database first if missing, so GetByIetfTag below can find it.
        If p.OriginalCultureInfo IsNot Nothing Then
            p.OriginalIetfTag = p.OriginalCultureInfo.Name
            If Not p.Languages.ExistsByIetfTag(p.OriginalCultureInfo.Name) Then
                Await p.Languages.AddToPdbAsync(New MyCultureInfo(p.OriginalCultureInfo), p.TranslationStore)
            End If
            p.ExtensionData.OriginalCulture = p.Languages.GetByIetfTag(p.OriginalCultureInfo.Name)
            ' Stores the tag under OriginalLanguageIetfTag and removes any OriginalLanguage
            ' attribute, so only the tag-based attribute remains.
            Await p.ProjectInfo.SetStringAttributeAsync("OriginalLanguageIetfTag", p.OriginalIetfTag)
            Await p.ProjectInfo.RemoveAttributeAsync("OriginalLanguage")
        Else
            ' Reached when no language was found or the wizard was cancelled; clearing both values
            ' keeps the extension data and tag from holding an earlier language.
            p.ExtensionData.OriginalCulture = Nothing
            p.OriginalIetfTag = Nothing
        End If
        Return Result
    End Function

End Module
