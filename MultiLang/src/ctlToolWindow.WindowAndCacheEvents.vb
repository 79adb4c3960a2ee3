Option Strict Off

Imports EnvDTE
Imports EnvDTE80
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Globalization
Imports MultiLangProject
Imports MultiLangBase.MultiLangBase
Imports MultiLangBase.MultiLangBase.MLHelpers

''' <summary>
''' Dieses Benutzersteuerelement hostet das Fenster des Multilang-Tools.
''' </summary>
Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged

#Region "Projekt-Cache - Projekte geschlossen"
    'das ist nötig, um veraltete Verweise auf Projekte zu kicken
    Private Async Sub ProjectCacheEv_CacheCleared() Handles ProjectCacheEv.CacheCleared
        ' Await is not allowed inside a Catch block in Visual Basic, so the exception is kept
        ' here and the error is shown after End Try. The other handlers in this class use the
        ' same pattern.
        Dim exError As Exception = Nothing
        Try
            Log("ProjectCacheEv_CacheCleared called")
            'new project object will force deinitialization of the old one and initialization of the new one
            Await CloseAllProjectsAsync()
            ' After a reset, the list always holds exactly the two placeholder entries, with
            ' NoProject first and selected. SelectProjects is always last.
            Me.ProjectList.Clear()
            Me.NoProject = New MultiLangDteUtil.ProjectInfoDummy(MultiLangDteUtil.ProjectInfoDummy.enumSelectionType.NoProject, ml_string(1017, "<No project selected>"))
            Me.ProjectList.Add(Me.NoProject)
            Me.ProjectListSelectedItem = Me.NoProject
            Me.SelectProjects = New MultiLangDteUtil.ProjectInfoDummy(MultiLangDteUtil.ProjectInfoDummy.enumSelectionType.SelectProjects, ml_string(2189, "<Select projects>"))
            Me.ProjectList.Add(Me.SelectProjects)
        Catch ex As Exception
            exError = ex
        End Try
        If exError IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exError, "Unhandled error", True)
        End If
    End Sub
#End Region

#Region "Projekt-Cache - Projekt geschlossen"
    Private Async Sub ProjectCacheEv_ProjectRemoved(p As ProjectInfoEx) Handles ProjectCacheEv.ProjectRemoved
        Dim exError As Exception = Nothing
        Try
            'new project object will force deinitialization of the old one and initialization of the new one
            Await ProjectCloseAsync(p)
            ' The selection is moved to NoProject before the item is removed. That way the
            ' selected item never refers to an entry that is no longer in the list.
            If Me.ProjectListSelectedItem Is p Then
                Me.ProjectListSelectedItem = Me.NoProject
            End If
            Me.ProjectList.Remove(p)
        Catch ex As Exception
            exError = ex
        End Try
        If exError IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exError, "Unhandled error", True)
        End If
    End Sub
#End Region

#Region "Ein Projekt-Item wurde umbenannt"
    Private Async Sub ProjectItemsEv_ItemRenamed(ProjectItem As EnvDTE.ProjectItem, OldName As String)
        Dim exError As Exception = Nothing
        Try
            For Each Project In ActiveProjects
                If Project.ContainsProjectItem(ProjectItem) Then
                    Dim FoC As clsFile
                    ' The lookup uses the old internal name, so it runs before the component
                    ' is renamed in the project info and the properties are saved.
                    FoC = Await Project.FormsAndControls.Files.FindByInternalName(OldName)
                    If Not FoC Is Nothing Then
                        FoC.Reinit()
                    End If
                    Await Project.ProjectInfo.RenameComponentAsync(OldName, ProjectItem.Name)
                    Await Project.ProjectInfo.SavePropertiesAsync()
                    ' Only the first active project that contains the item is updated.
                    Exit For
                End If
            Next
        Catch ex As Exception
            exError = ex
        End Try
        If exError IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exError, "Unhandled error", True)
        End If
    End Sub
#End Region

#Region "Fokus für Dokument geändert - WindowEvents.WindowActivated"
    Private Async Sub WindowEv_WindowActivated(GotFocus As Window, LostFocus As Window)
        Try
            ' bInternalUpdate is set around the LanguageListSelected assignments below. While
            ' it is set, this handler does nothing.
            If Me.bInternalUpdate Then Exit Sub
            ' If the focus moves between windows of the same document, nothing is done. If
            ' LostFocus is Nothing, a window without a document also exits here.
            If GotFocus.Document Is If(Not LostFocus Is Nothing, LostFocus.Document, Nothing) Then Exit Sub 'Dokument hat sich nicht geändert
            If GotFocus.Project Is Nothing Then Exit Sub
            Dim Project As ProjectInfoEx = Nothing
            'Fokus liegt auf irgendeinem Projekt
            For Each p In ActiveProjects
                If p.Project Is GotFocus.Project Then
                    'Current project found
                    Project = p
                    Exit For
                End If
            Next
            ' Go-to-line is enabled only for text or HTML windows that belong to one of the
            ' active projects.
            If TypeOf (GotFocus.Object) Is EnvDTE.TextWindow OrElse TypeOf (GotFocus.Object) Is HTMLWindow Then
                'Für den Markerbereich und ähnliches
                If Not Project Is Nothing Then
                    Me.Enabled_goto_line = True
                Else
                    Me.Enabled_goto_line = False
                End If
            Else
                Me.Enabled_goto_line = False
            End If
            'OnPropertyChange is needed to update enable status of property
            'Else a shift between sorted view and unsorted view was needed
            OnPropertyChanged("Enabled_goto_line")
            If Not Me.iCCS Is Nothing Then
                ' The handler is detached on every real activation before a new designer may
                ' be attached. So at most one change service is listened to, and a
                ' non-designer window leaves none.
                RemoveHandler Me.iCCS.ComponentChanged, AddressOf Me.OnComponentChanged 'Alten Handler entfernen, wenn ein Projektwechsel stattfindet
                Me.iCCS = Nothing
            End If

            'XAML? Hier muss ein Spezialfall behandelt werden, da die Klasse nach dem Wechsel zu einem XAML Designer ansonsten nicht mehr das XAML
            'zurücksetzt (nur der Code wird geändert). Beim Speichern muss damit garantiert sein, dass das XAML gesetzt ist.
            Dim bIsXAMLFile As Boolean = IO.Path.GetExtension(GotFocus.Caption)?.Equals(".xaml", StringComparison.InvariantCultureIgnoreCase)
            ' Windows outside the active projects, and windows that are not designers, HTML or
            ' XAML, disable the language list and stop here. ActiveFoc and the selection keep
            ' their previous values.
            If (TypeOf (GotFocus.Object) Is IDesignerHost OrElse TypeOf (GotFocus.Object) Is HTMLWindow OrElse bIsXAMLFile) AndAlso
               Not Project Is Nothing Then
                'Fokus liegt auf einem Multilang.Designer-Dokument, das im Designer geöffnet ist.
                'Es handelt sich damit automatisch um ein zulässiges Dokument, da der Designer nur
                'für zulässige Dokumente geöffnet wird. Der MultilangContainer wird beim Übersetzen über den
                'Designcode eingeführt, daher muss zum Sammeln der Controls nicht der MultilangContainer überprüft werden.
                Dim ProjectItem As ProjectItem
                ProjectItem = GotFocus.Document.ProjectItem
                ' The comparison is case-sensitive.
                If String.Compare(DotExtension(ProjectItem), ".resx") = 0 Then
                    'Dies wird künftig bei Resx-Dateien verwendet.
                    Me.ActiveFoc = Nothing
                Else
                    ActiveFoc = Await Project.FormsAndControls.FindByProjectItem(ProjectItem, Me.Enabled_UI)
                End If
            Else
                Me.LanguageListEnabled = False
                Exit Sub
            End If
            If Not Me.ActiveFoc Is Nothing Then
                Me.ActiveComponentName = Me.ActiveFoc.InternalName
                If bIsXAMLFile Then
                    'XAML File
                    Me.LanguageListEnabled = Me.Enabled_UI AndAlso
                        oDte.Mode = EnvDTE.vsIDEMode.vsIDEModeDesign AndAlso
                        Not oDte.Solution.SolutionBuild.BuildState = vsBuildState.vsBuildStateInProgress
                    Dim Culture As CultureInfo
                    ' XAML files get no designer reference and no change-service handler. The
                    ' selection follows the XAML design culture, and the invariant culture is
                    ' used when none is set. If no list item matches, the selection stays as
                    ' it was.
                    Me.iActiveDesigner = Nothing
                    Culture = XamlParser.GetXamlDesignCulture(Me.ActiveFoc)
                    If Culture Is Nothing Then
                        Culture = CultureInfo.InvariantCulture
                    End If
                    For Each LI In Me.LanguageListItems
                        If LI.CultureInfo.Equals(Culture) Then
                            'Also update the buttons
                            bInternalUpdate = True
                            Me.LanguageListSelected = LI
                            bInternalUpdate = False
                            Exit For
                        End If
                    Next
                    Exit Sub
                End If
                ' For web projects the list is always disabled, but the selection is still
                ' synchronized.
                If Project.WebProject OrElse Project.AlternativeSupport Then
                    If Project.WebProject Then
                        Me.LanguageListEnabled = False
                    Else
                        Me.LanguageListEnabled = Me.Enabled_UI AndAlso
                            oDte.Mode = EnvDTE.vsIDEMode.vsIDEModeDesign AndAlso
                            Not oDte.Solution.SolutionBuild.BuildState = vsBuildState.vsBuildStateInProgress
                    End If
                    Me.iActiveDesigner = Nothing
                    Dim Culture As CultureInfo
                    If Me.ActiveFoc.CurrentLanguage Is Nothing Then
                        Culture = CultureInfo.InvariantCulture
                    Else
                        Culture = Me.ActiveFoc.CurrentLanguage.CultureInfo
                    End If
                    Dim bFound As Boolean = False
                    For Each LI In Me.LanguageListItems
                        If LI.CultureInfo.Equals(Culture) Then
                            'Also update the buttons
                            bInternalUpdate = True
                            Me.LanguageListSelected = LI
                            bInternalUpdate = False
                            bFound = True
                            Exit For
                        End If
                    Next
                    ' If the file's language is not in the list, the invariant entry is
                    ' selected instead. If that is missing too, the selection is left
                    ' unchanged.
                    If Not bFound Then
                        'Get Invariant
                        Culture = CultureInfo.InvariantCulture
                        For Each LI In Me.LanguageListItems
                            If LI.CultureInfo.Equals(Culture) Then
                                'Also update the buttons
                                bInternalUpdate = True
                                Me.LanguageListSelected = LI
                                bInternalUpdate = False
                                bFound = True
                                Exit For
                            End If
                        Next
                    End If
                Else
                    If TypeOf (GotFocus.Object) Is IDesignerHost Then
                        'Fokus liegt auf einem Multilang.Designer-Dokument, das im Designer geöffnet ist.
                        'Es handelt sich damit automatisch um ein zulässiges Dokument, da der Designer nur
                        'für zulässige Dokumente geöffnet wird
                        Me.iActiveDesigner = CType(GotFocus.Object, IDesignerHost)
                        Dim v As Object = Me.iActiveDesigner.RootComponent
                        If Not v Is Nothing Then
                            'Setze die Sprachauswahl auf die Designersprache
                            Dim prop = TypeDescriptor.GetProperties(v)("Language")
                            Dim Culture As CultureInfo = CType(prop.GetValue(v), CultureInfo)
                            ' A designer without a Language value is treated as the invariant
                            ' culture.
                            If Culture Is Nothing Then Culture = CultureInfo.InvariantCulture
                            Await ShowDesignerLanguageAsync(Project, Culture)
                            Me.LanguageListEnabled = Me.Enabled_UI AndAlso
                                oDte.Mode = EnvDTE.vsIDEMode.vsIDEModeDesign AndAlso
                                Not oDte.Solution.SolutionBuild.BuildState = vsBuildState.vsBuildStateInProgress
                            ' The change handler is attached only here, after a root component
                            ' was found. It is removed again at the next activation.
                            If Not Me.iCCS Is Nothing Then RemoveHandler Me.iCCS.ComponentChanged, AddressOf Me.OnComponentChanged
                            Me.iCCS = CType(Me.iActiveDesigner.GetService(GetType(IComponentChangeService)), IComponentChangeService)
                            AddHandler Me.iCCS.ComponentChanged, AddressOf Me.OnComponentChanged 'Den neuen connecten, wenn ein Projekt gefunden werden konnte
                        Else
                            'Rootkomponente wurde nicht gefunden, der Designer ist wohl noch im Aufbau. Daher Liste sperren.
                            Me.LanguageListEnabled = False
                        End If
                    End If
                End If
            Else
                'Kein Fokus auf einer Form
                Me.LanguageListEnabled = False
            End If
        Catch ex As Exception
            ' This is an Async Sub, so an exception that escaped would not return to the
            ' caller. Here errors are only logged, unlike the other handlers, which show them.
            MultiLangServices.LoggingService.GetService().LogException(ex, "WindowEv_WindowActivated")
        End Try
    End Sub
#End Region

End Class
