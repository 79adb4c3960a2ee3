' Sets up a project's language settings and returns a dialog result that tells the caller whether
' setup went through. InitAttributesAsync rebuilds the language list from the translation store.
' For unmanaged projects with no stored languages, it reads the RC file and opens a WPF window
' that asks for the original language. Once the original-language dialog succeeds, it adds missing
' resource cultures, imports resources, regenerates the supported cultures list if a language was
' added, and sets up the translator services. The two ID functions reserve a new string ID, taken
' from resource.h for unmanaged projects when available and otherwise from the translation store.
Imports EnvDTE
Imports EnvDTE80

Imports Pr = MultiLang.My.Resources.Resources_ProjectInfoEx
Imports R = MultiLang.My.Resources.Resources_ProjectInfoExtensions

Imports System.Collections.Immutable
Imports System.Globalization
Imports System.IO
Imports System.Linq
Imports System.Windows.Forms
Imports Microsoft.VisualStudio.Text

Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.Shell

Imports Microsoft.VisualStudio.TextManager.Interop
Imports Microsoft.VisualStudio.PlatformUI

Imports VSLangProj
Imports MultiLangProject
Imports TreeGridViewVirtual
Imports MultiLangCommon
Imports MultiLangDteUtil
Imports MultiLangServices
Imports MultiLangProjectDatabase
Imports MultiLang.ModuleInfo

Imports Microsoft.VisualStudio.Editor
Imports Microsoft.VisualStudio.Shell.TableManager

Partial Public Module ProjectInfoExtensions
    <Runtime.CompilerServices.Extension>
    Public Async Function InitAttributesAsync(p As MultiLangProject.ProjectInfoEx, LanguageAdded As Ref(Of Boolean), MultipleProjectDialogShown As Boolean, WizardWasShown As Ref(Of Boolean)) As Task(Of System.Windows.Forms.DialogResult)


        ' Starts as OK so that managed projects, and unmanaged projects that already have
        ' languages, go straight to the original-language step.
        Dim DialogResult As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.OK

        ' Reset so the caller sees True only when this run added a language; the RC read, the
        ' Windows Store read and the resource-culture loop may each set it.
        LanguageAdded.Value = False

        ' Skipped when the multiple-project dialog was shown, so the project attributes stay as
        ' they are.
        If Not MultipleProjectDialogShown Then
            p.InitAttributesFromProjectInfo()
        End If

        ' Clearing before loading keeps languages from an earlier call from being listed twice.
        p.Languages.Clear()

        p.Languages.InitFromDatabase(p.TranslationStore)

        ' RC-Datei einlesen und ggf. Sprache einlesen
        ' Wenn in der Zieltabelle noch keine Sprachdefinitionen enthalten sind,
        ' nimm stattdessen die Sprachen im RC-File.

        If Not p.ManagedCode Then
            ' With the multiple-project dialog shown, neither the RC file nor the
            ' original-language window is used here, even when no languages are stored.
            If p.Languages.Count = 0 AndAlso Not MultipleProjectDialogShown Then
                Await p.RcUtil.GetLanguagesFromRc(LanguageAdded)

                Dim SourceLanguageISO As New Ref(Of String)
                Dim LanguageSelected = Await SelectOriginalLanguageUnmanagedAsync(p, SourceLanguageISO)

                ' Cancel is the default: closing the window, or choosing a tag that matches no
                ' loaded language, skips every later step and returns Cancel.
                DialogResult = System.Windows.Forms.DialogResult.Cancel

                If LanguageSelected Then
                    ' Matches on CultureInfo.Name, so selecting "de-DE" finds the loaded language
                    ' whose culture name is "de-DE"; FirstOrDefault yields Nothing when none
                    ' matches.
                    p.ExtensionData().OriginalCulture = p.Languages.FirstOrDefault(Function(mci) mci.CultureInfo.Name = SourceLanguageISO.Value)
                    If p.ExtensionData().OriginalCulture IsNot Nothing Then
                        p.OriginalIetfTag = p.ExtensionData().OriginalCulture.IetfTag

                        Await p.ProjectInfo.SetStringAttributeAsync("OriginalLanguageIetfTag", p.OriginalIetfTag)

                        DialogResult = System.Windows.Forms.DialogResult.OK
                        WizardWasShown.Value = True
                    End If
                End If

            End If
        End If

        If DialogResult = System.Windows.Forms.DialogResult.OK Then
            ' Windows Store apps that still have no languages read them from the app before the
            ' original-language dialog.
            If p.WindowsStoreApp AndAlso p.Languages.Count = 0 Then
                Await p.GetLanguagesFromWindowsStoreAppAsync(LanguageAdded)
            End If

            ' Sprachwahldialog zuerst anzeigen, damit ggf. Menüs weiter unten stimmen!
            DialogResult = Await p.GetOriginalLanguageAsync(MultipleProjectDialogShown, WizardWasShown)
        End If

        If DialogResult = System.Windows.Forms.DialogResult.OK Then

            Dim TheLanguageAdded = False

            ' The module's own result is kept apart from LanguageAdded but still triggers the
            ' supported cultures regeneration below.
            If (p.SupportSourceCode AndAlso p.SourceCodeSupport = enumSourceCodeSupport.MLString) OrElse p.UsesJavaScript OrElse p.WindowsStoreApp Then
                TheLanguageAdded = Await p.AddMlStringModuleAsync()
            End If

            ' Each culture found among the project's resource items but missing from the language
            ' list is added to the store and counts as an added language.
            For Each ResourceCulture As MyCultureInfo In New clsResourceCultures(p.Project.ProjectItems)
                If Not p.Languages.ExistsByIetfTag(ResourceCulture.CultureInfo.Name) Then
                    Await p.Languages.AddToPdbAsync(ResourceCulture, p.TranslationStore)
                    LanguageAdded.Value = True
                End If
            Next

            Await p.ImportMissingMultiLangResourcesAsync()

            If LanguageAdded.Value OrElse TheLanguageAdded Then
                Await p.GenerateSupportedCulturesListAsync()
            End If

            p.InitMicrosoftTranslatorSupport()

            p.InitGoogleTranslatorSupport()

            p.InitDeepLTranslatorSupport()

        End If

        ' OK only if both the unmanaged selection (when shown) and GetOriginalLanguageAsync
        ' succeeded.
        Return DialogResult

    End Function

    ''' <summary>
    ''' Asks for the original language of an unmanaged project in its WPF window. Kept apart so that
    ''' InitAttributesAsync runs where WPF cannot load when the window is not needed.
    ''' </summary>
    Private Async Function SelectOriginalLanguageUnmanagedAsync(p As MultiLangProject.ProjectInfoEx, SourceLanguageISO As Ref(Of String)) As Task(Of Boolean)
        ' The view model gets the loaded cultures as a list; its SelectedSourceLanguageISO is read
        ' after the window closes, whatever the outcome.
        Dim vm As New MultiLangUI.vmNewProjectUnmanaged(p, p.Languages.Select(Function(mci) mci.CultureInfo).ToList)
        Dim LanguageSelected = Await MultiLangUI.wndNewProjectUnmanaged.SelectOrginalLanguageStaticAsync(vm)
        SourceLanguageISO.Value = vm.SelectedSourceLanguageISO
        Return LanguageSelected
    End Function

    ''' <summary>
    ''' Gibt die nächste unbelegte Zahl als Value-Attribut der "string"-Tag eines Projekts zurück
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Async Function GetNewStringIDValueAsync(p As ProjectInfoEx, Optional Comment As String = Nothing) As Task(Of Integer)
        ' -1 means resource.h supplied no ID; managed projects always keep it and get their ID
        ' from the store.
        Dim ID As Integer = -1
        Dim ResourceName As String = Nothing

        If Not p.ManagedCode Then
            Dim vc = Await p.RcUtil.NewStringIdFromResourceH()
            ID = vc.Item1
            ResourceName = vc.Item2
        End If

        ' An ID from resource.h is recorded in the store with its resource name; otherwise the
        ' store chooses the ID and returns it.
        If ID <> -1 Then
            ' in Sprachdatei eintragen
            Await p.TranslationStore.NewStringIDAsync(ID, Comment, ResourceName)
        Else
            ID = Await p.TranslationStore.NewStringIDAsync(Comment)
        End If

        Return ID
    End Function

    ''' <summary>
    '''  Gibt die nächste unbelegte Zahl als Value-Attribut der "string"-Tag eines Projekts zurück
    ''' </summary>
    ''' <param name="OriginalText">Original Language Text, used to generate a unique identifier based on that
    ''' text instead of choosing an arbitrary integer number.
    '''</param>
    <Runtime.CompilerServices.Extension>
    Public Async Function GetNewStringIDValueExAsync(p As ProjectInfoEx, OriginalText As String, Optional Comment As String = Nothing) As Task(Of Integer)
        Dim ID As Integer = -1
        Dim ResourceName As String = Nothing

        If Not p.ManagedCode Then
            ' A name built from the text and prefix is made unique against the existing resource.h
            ' symbols, then replaced by the name that NewStringIdFromResourceH returns in
            ' vc.Item2.
            ResourceName = MultiLangCommon.ResourceNameUtil.FabricateNonUniqueResourceName(OriginalText, p.UnmanagedResourcePrefix)
            ResourceName = MultiLangCommon.ResourceNameUtil.CheckUniqueResourceName(ResourceName, p.ResourceHSymbols.Keys)

            Dim vc = Await p.RcUtil.NewStringIdFromResourceH(ResourceName)
            ID = vc.Item1
            ResourceName = vc.Item2
        End If

        If ID <> -1 Then
            ' in Sprachdatei eintragen
            Await p.TranslationStore.NewStringIDAsync(ID, Comment, ResourceName)
        Else
            ID = Await p.TranslationStore.NewStringIDAsync(Comment)
        End If

        Return ID
    End Function

End Module
