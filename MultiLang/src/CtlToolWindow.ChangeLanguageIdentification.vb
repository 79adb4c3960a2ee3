#Region " Imports "

Imports System.ComponentModel
Imports System.IO

Imports EnvDTE
Imports EnvDTE80
Imports Microsoft.CodeAnalysis.Differencing
Imports Microsoft.VisualBasic.FileIO
Imports MultiLang.MultiLangDteUtil
Imports MultiLang.MultiLangProject
Imports VSLangProj
Imports MultiLang.MultiLangServices
Imports MultiLang.MultiLangServices.Utilities
Imports Microsoft.VisualStudio.Threading
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Logging
Imports MultiLang.MultiLangUI
Imports MultiLang.MultiLangProjectDatabase
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualBasic.ApplicationServices
Imports Microsoft.VisualStudio.Shell.Interop
Imports MultiLang.MultiLangBase
Imports System.Runtime.InteropServices.ComTypes


#End Region

Partial Public Class ctlToolWindow
    Inherits UserControl

    ''' <summary>
    ''' Moves every active project that contains the old tag to the new tag. Projects that already
    ''' hold the new tag are left unchanged. If both tags have the same name, nothing happens.
    ''' Returns True when at least one project was changed.
    ''' </summary>
    Private Async Function ChangeLanguageInProjectsAsync(mci As MyCultureInfo, ciNew As MyCultureInfo) As Task(Of Boolean)

        If ciNew.CultureInfo.Name <> mci.CultureInfo.Name Then


            'check if one activated project uses already the ietf tag of the new culture.
            'Warn for such a project(s) that the translations will be lost and that project will not be changed.

            Dim ProjectsToBeChanged As New List(Of ProjectInfoEx)
            Dim ProjectsWithTranslationsAlreadyPresent As New List(Of ProjectInfoEx)

            For Each pi In ActiveProjects
                ' Only projects that contain the old language are considered at all.
                If pi.TranslationStore.GetLanguage(mci.CultureInfo.Name) IsNot Nothing Then
                    If pi.TranslationStore.GetLanguage(ciNew.CultureInfo.Name) IsNot Nothing Then
                        ProjectsWithTranslationsAlreadyPresent.Add(pi)
                    Else
                        ProjectsToBeChanged.Add(pi)
                    End If
                End If
            Next

            ' The prompt only appears when some projects are skipped and others would change. If
            ' every project already uses the new tag, the change list is empty and nothing
            ' happens, with no message.
            If ProjectsWithTranslationsAlreadyPresent.Count > 0 _
            AndAlso ProjectsToBeChanged.Count > 0 Then

                Dim msg As New Text.StringBuilder
                msg.AppendLine(ml_string(1552, "The selected language is already used in the following projects:"))
                For Each pi In ProjectsWithTranslationsAlreadyPresent
                    msg.AppendLine(pi.Project.Name)
                Next
                msg.AppendLine()
                msg.AppendLine(ml_string(1553, "The change will only apply to the following projects:"))
                For Each pi In ProjectsToBeChanged
                    msg.AppendLine(pi.Project.Name)
                Next

                Dim dlgres = Await ErrorMessageService.ShowMessageAsync(msg.ToString,
                                                                        MessageBoxButtons.OKCancel,
                                                                        MessageBoxIcon.Information,
                                                                        MessageBoxDefaultButton.Button1)

                ' Anything other than OK empties the list, so no project is changed.
                If dlgres <> System.Windows.Forms.DialogResult.OK Then ProjectsToBeChanged.Clear()

            End If

            If ProjectsToBeChanged.Count > 0 Then

                'get the "missing" ci
                ciNew.AddSpecificAndNeutralToGDB()
                ciNew.InitMicrosoftTranslatorSupport()
                ciNew.InitGoogleTranslatorSupport()
                ciNew.InitDeepLTranslatorSupport()

                For Each pi In ProjectsToBeChanged
                    Dim newId = ciNew.GetOrCreateIDForNewLangInProj(pi.TranslationStore)
                    Dim newDescr = ciNew.CultureInfo.DisplayName
                    Dim oldLanguage As MultiLangProjectDatabase.ILanguage = pi.TranslationStore.GetLanguage(mci.CultureInfo.Name)
                    ' Reusing the old column number keeps the language in the same column
                    ' position.
                    Dim newLanguage As ILanguage = Await pi.TranslationStore.AddLanguageAsync(ciNew.CultureInfo.Name, newId, newDescr,
                                               oldLanguage.ColumnNumber)

                    ' Translations are copied before the old language is removed. Swapping these
                    ' two steps would lose them.
                    Await pi.TranslationStore.TransferAsync(newLanguage, oldLanguage)

                    Await pi.TranslationStore.RemoveLanguageAsync(oldLanguage)
                    ' The in-memory language list is updated only after the store succeeds, so
                    ' both stay in step.
                    pi.Languages.RemoveByIetfTag(mci.CultureInfo.Name)
                    pi.Languages.Add(ciNew)

                    'change original language!
                    If pi.IsOriginalLanguage(mci) Then
                        Await pi.ChangeOriginalLanguageAsync(ciNew.IetfTag)
                    End If

                Next
                Return True

            End If
        End If
        Return False

    End Function

    Private Async Sub cmiChangeLanguageIdentification_Click(sender As Object, e As EventArgs) _
        Handles cmiChangeLanguageIdentification.Click
        Dim exUnhandled As Exception = Nothing

        ' Await is not allowed inside a Catch block in VB, so the exception is kept and shown
        ' after the Try. Otherwise this Async Sub would let the exception escape unobserved.
        Try
            ' The dialog, grids and menus below must be touched on the UI thread.
            Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()

            Dim ciSelected = ShowChangeLanguageWindow(MouseClickLang.CultureInfo)
            If ciSelected IsNot Nothing Then Await ChangeLanguageIdentificationAsync(ciSelected)
        Catch ex As Exception
            exUnhandled = ex
        End Try

        If exUnhandled IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exUnhandled, "Unhandled error", True)
        End If

    End Sub

    ''' <summary>
    ''' Shows the change-language window (WPF) and returns the chosen culture, Nothing on Cancel.
    ''' Kept apart so that ChangeLanguageIdentificationAsync runs where WPF cannot load.
    ''' </summary>
    Private Function ShowChangeLanguageWindow(ciClicked As Globalization.CultureInfo) As Globalization.CultureInfo
        'show Dialog with the possibility to change country and language ietf tag.
        Dim vm As New MultiLangUI.vmChangeLanguage
        vm.CurrentLanguage = ciClicked
        vm.SelectedLanguage = ciClicked
        Dim wnd As New MultiLangUI.wndChangeLanguage(vm)
        ' The WPF ShowDialog returns a nullable Boolean. Nothing is treated as False here.
        Return If(wnd.ShowDialog() = True, vm.SelectedLanguage, Nothing)
    End Function

    ''' <summary>
    ''' Gives the clicked language (MouseClickLang) the identification chosen in the
    ''' change-language window: stores, grid columns, resources and menu.
    ''' </summary>
    Private Async Function ChangeLanguageIdentificationAsync(ciSelected As Globalization.CultureInfo) As Task
        Dim exUnhandled As Exception = Nothing
        Dim ciClicked As Globalization.CultureInfo

        Try
            ' The old culture is kept here. The old tag is still needed to find the columns,
            ' resources and menu item after the projects have changed.
            ciClicked = MouseClickLang.CultureInfo

            If ciSelected IsNot Nothing Then
                Dim ciNew As New MyCultureInfo(ciSelected)

                If Not Await ChangeLanguageInProjectsAsync(MouseClickLang, ciNew) Then Exit Function

                ' Columns are matched by the old tag and reinitialised for the new culture. The
                ' same is done for the source and resource grids below.
                For Each cww As DataGridViewColumn In tgvControlsGlobal.Columns
                    Dim colT = TryCast(cww, clsDgvLanguageTextColumn)
                    If colT IsNot Nothing Then
                        If colT.LanguageIetfTag = ciClicked.Name Then
                            InitColumnForLanguage(colT, ciNew)
                            'set the icon
                            tgvControlsGlobal.InvalidateColumn(colT.Index)
                        End If
                    End If
                Next

                For Each cww As DataGridViewColumn In tgvSourceGlobal.Columns
                    Dim colT = TryCast(cww, clsDgvLanguageTextColumn)
                    If colT IsNot Nothing Then
                        If colT.LanguageIetfTag = ciClicked.Name Then
                            InitColumnForLanguage(colT, ciNew)
                            'set the icon
                            tgvSourceGlobal.InvalidateColumn(colT.Index)
                        End If
                    End If
                Next

                For Each cww As DataGridViewColumn In tgvResourcesGlobal.Columns
                    Dim colT = TryCast(cww, clsDgvLanguageTextColumn)
                    If colT IsNot Nothing Then
                        If colT.LanguageIetfTag = ciClicked.Name Then
                            InitColumnForLanguage(colT, ciNew)
                            'set the icon
                            tgvResourcesGlobal.InvalidateColumn(colT.Index)
                        End If
                    End If
                Next

                ' The new culture replaces the old one in the active list.
                ActiveLanguages.RemoveByIetfTag(ciClicked.Name)
                ActiveLanguages.Add(ciNew)

                'and generate files with the new culture          'should be deleted and regenerated!
                For Each pi In ActiveProjects
                    ' This runs for every active project, not only those whose store was changed.
                    Await pi.GenerateSupportedCulturesListAsync
                    Await DeleteResXAsync(pi, ciClicked.Name)                       'this is doing nothing for WPF Projects
                    If pi.WPFProject OrElse pi.SourceCodeSupport = MultiLangCommon.enumSourceCodeSupport.None Then
                        'check if we have for WPF project extra new local satellite assembly /satellite resources file is done
                        ' by DatabaseToLocalResXAsync to be updated when we change a language, for this language the satellite assembly should exist 

                        ' dirty project is actually not correctly configured, because developers may have a satellite assembly. ResX ...
                        'the dirty flag in clsFormOrControl is only a flag to make DatabaseToLocalResXAsync be called at the right time.
                        'and the necessary subroutines be called via LanguageAddedOrDeletedCheckIfMissing

                        'So we consider a project dirty only if it is newly built from strings without a local satellite assembly / satellite ResX file
                        'this must be before the first storing of the project in the database.

                        'this is done in clsFormOrControl. Is needed because in DGV and UserControls the initialization is done far too late!

                        Dim frm = Await pi.GetFocForNamedResourcesAsync()

                        If frm IsNot Nothing Then
                            frm.SetDirtyLanguage(ciNew.IetfTag)

                        End If
                        Await StoreDirtyResourcesAsync(Nothing, pi)        'this also checks if the culture code matches

                    End If

                Next

                ' The menu item is matched by the old culture name. Its replacement is appended at
                ' the end, and it is also appended when no old item is found.
                Dim fNew = LanguageColumnsMenuItems.FirstOrDefault(Function(x) TryCast(x, ColumnMenuItem)?.mci?.CultureInfo.Name = ciClicked.Name)
                If fNew IsNot Nothing Then LanguageColumnsMenuItems.Remove(fNew)
                LanguageColumnsMenuItems.Add(New ColumnMenuItem With {.InternalHeader = ciNew.CultureInfo.DisplayName, .InternalIsCheckable = True, .mci = ciNew, .Callback = AddressOf UpdateLanguageVisible})


            End If

        Catch ex As Exception
            exUnhandled = ex
        End Try

        If exUnhandled IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exUnhandled, "Unhandled error", True)
        End If

    End Function

End Class
