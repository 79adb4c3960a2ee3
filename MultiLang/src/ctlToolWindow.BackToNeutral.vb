' Command handlers for a tool window control: mailing feedback with the log file attached,
' returning every designer of the active projects to the invariant (neutral) language, and
' selecting a project in one of three init modes. Each handler uses the same pattern. Any
' exception is stored in a local inside the Catch, and ShowErrorAndCleanUpAsync is awaited only
' after the Try block, because Visual Basic does not allow Await inside a Catch. The
' back-to-neutral command takes one of two paths per project: web and alternative-support projects
' go through the copy machinery configured by the shared CopyInfo, and other projects open each
' designer and reset its Language property.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Threading
Imports EnvDTE
Imports MultiLangDteUtil
Imports MultiLangServices
Imports MultiLangProject
Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangCodeParser

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged
    Private Async Function Execute_Command_send_feedback_with_log_file() As Task
        Dim exCaught As Exception = Nothing
        Try
            Dim Mailer As New MAPI
            ' The current log file is attached so the message opens in the mail client's own
            ' compose window with the log already included.
            Mailer.AddAttachment(LoggingService.GetService.LogName)
            Mailer.AddRecipientTo("feedback@vendor.example")
            Mailer.SendMailPopup("Feedback about Multi-Language for Visual Studio", ml_string(3660, "Add your questions here. The log file is attached."))
        Catch ex As Exception
            exCaught = ex
        End Try
        If exCaught IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exCaught, "Unhandled error", True)
        End If
    End Function
    Private Async Function Execute_Command_back_to_neutral() As Task
        Dim exCaught As Exception = Nothing
        Try
            ' Each project picks its path independently, so a solution can mix both kinds.
            For Each Foc In ActiveProjects
                If Foc.WebProject OrElse Foc.AlternativeSupport Then
                    For Each form In Foc.FormsAndControls.WithDesigner
                        ' Forms with no current language, or one already equal to the invariant
                        ' culture, need no copy and are skipped.
                        If form.CurrentLanguage Is Nothing OrElse form.CurrentLanguage.CultureInfo.Equals(System.Globalization.CultureInfo.InvariantCulture) Then Continue For
                        ' CopyInfo is shared state read by DoCopyOperationAsync, so every field is
                        ' set again for each form before the call. The operation copies the form's
                        ' current texts into the preview for its controls only.
                        CopyInfo.Scope1 = enumCopyScope.csComponent
                        CopyInfo.ComponentName = form.InternalName
                        CopyInfo.MLProject = form.MLProject
                        CopyInfo.SourceSelect = enumCopySelect.ctCurrentText
                        CopyInfo.DestSelect = enumCopySelect.ctCopyToPreview
                        CopyInfo.Scope2 = enumSearchMode.smControls
                        ' A fresh empty list is passed for each form, so rows from one form never
                        ' carry into the next.
                        Dim rows As New List(Of clsLanguageGridRow)
                        Await DoCopyOperationAsync(rows)
                        ' Cleared only after the copy completes, so the copy still sees the
                        ' language being left.
                        form.CurrentLanguage = Nothing
                    Next
                    ' Only the first invariant-culture entry is selected. If the list has none,
                    ' the selection stays unchanged.
                    For Each Lang In LanguageListItems
                        If Lang.CultureInfo.Equals(System.Globalization.CultureInfo.InvariantCulture) Then
                            ' The flag is held around the assignment so that code reacting to the
                            ' selection can tell this change is internal.
                            bInternalUpdate = True
                            LanguageListSelected = Lang
                            bInternalUpdate = False
                            Exit For
                        End If
                    Next
                    Try
                        ' When the active document is in HTML view, it is switched back to the
                        ' designer. Any failure here, such as no active window, is ignored so the
                        ' command still completes.
                        If TypeOf (ActiveFoc.MainPit.Document.ActiveWindow.Object) Is EnvDTE.HTMLWindow Then
                            oDte.ExecuteCommand("View.ViewDesigner", "")
                        End If
                    Catch ex As Exception
                    End Try
                Else
                    ' Resource files are excluded because only items that can open in a designer
                    ' are of interest here.
                    Dim ProjectItems As New clsProjectItemArray(Foc.Project, clsProjectItemArray.enumFilter.AllExceptResX)
                    Try
                        ' The user interface stays disabled for the whole loop, and the Finally
                        ' block re-enables it and refreshes the project list even if a designer
                        ' fails.
                        EnableUserInterface(False, False)
                        ShowProgressBar()
                        InitProgressBar(ProjectItems.Count, ml_string(355, "Setting all designers back to default language"))
                        For Each ProjItem In ProjectItems
                            ' Yields between items so the progress bar and the IDE stay
                            ' responsive.
                            Await WaitABit()
                            Log(String.Format("Open the designer window for {0}", ProjItem.Name))
                            Dim DesignerHost As IDesignerHost = Nothing
                            Dim DesignerDocument As EnvDTE.Document = Nothing
                            Dim DesignerWindow As EnvDTE.Window = Nothing
                            Dim bIsDesigner As Boolean
                            Dim bWasOpen As Boolean
                            Dim bExtra As Boolean
                            ' Reports through ByRef arguments whether the item has a designer and
                            ' whether its window was already open, which decides the close step
                            ' below.
                            GetDesignerWindow(ProjItem, False, DesignerHost, DesignerDocument, DesignerWindow, bIsDesigner, bWasOpen, bExtra)
                            If bIsDesigner Then
                                If RootIsFormControlWebPage(DesignerHost) Then
                                    Dim RootComponent As Object = DesignerHost.RootComponent
                                    Dim LanguageProperty As PropertyDescriptor = TypeDescriptor.GetProperties(RootComponent)("Language")
                                    ' Only roots whose Language is not already invariant are
                                    ' changed. This avoids reloading designers needlessly.
                                    If Not CType(LanguageProperty.GetValue(RootComponent), System.Globalization.CultureInfo).Equals(System.Globalization.CultureInfo.InvariantCulture) Then
                                        DesignerWindow.Activate()
                                        ' Starting at 0 with a maximum of 1, the semaphore blocks
                                        ' until LoadComplete releases it once. The handler is
                                        ' attached before SetValue so a reload raised during the
                                        ' call is not missed.
                                        Dim LoadCompleteSemaphore As New SemaphoreSlim(0, 1)
                                        Dim LoadCompleteHandler = Sub(s As Object, e As Object) LoadCompleteSemaphore.Release()
                                        AddHandler DesignerHost.LoadComplete, LoadCompleteHandler
                                        Log(String.Format("Set language of {0} to Default ", ProjItem.Name))
                                        LanguageProperty.SetValue(RootComponent, Nothing)
                                        ' Waits at most 20000 ms (20 seconds). The result is
                                        ' ignored, so a designer that never reports LoadComplete
                                        ' delays the loop but does not stop it.
                                        Await LoadCompleteSemaphore.WaitAsync(20000)
                                        RemoveHandler DesignerHost.LoadComplete, LoadCompleteHandler
                                    End If
                                End If
                                ' Windows opened only for this command are closed with their
                                ' changes saved, while windows the user already had open remain
                                ' open.
                                If Not bWasOpen Then
                                    DesignerWindow.Close(vsSaveChanges.vsSaveChangesYes)
                                End If
                            End If
                            DesignerHost = Nothing
                            DesignerDocument = Nothing
                            DesignerWindow = Nothing
                            IncrementProgressBar()
                        Next
                    Finally
                        ShowProjectsList()
                        EnableUserInterface(True, False)
                    End Try
                End If
            Next
        Catch ex As Exception
            exCaught = ex
        End Try
        If exCaught IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exCaught, "Unhandled error", True)
        End If
    End Function
    Private Async Function Execute_Command_select_project_scan(sender As Object) As Task
        Dim exCaught As Exception = Nothing
        Try
            Dim fci As ProjectInfoEx = TryCast(sender, ProjectInfoEx)
            ' A sender that is not a ProjectInfoEx ends the command silently, without any error.
            If fci Is Nothing Then Exit Function
            ProjectListDroppedDown = False
            ' The backing field is set and the notification is raised by hand, so no other logic
            ' in the property setter runs for this selection.
            _ProjectListSelectedItem = fci
            OnPropertyChanged("ProjectListSelectedItem")
            Await ProjectSelectedFromSubAsync(fci, EnumProjectInitMode.Scan)
        Catch ex As Exception
            exCaught = ex
        End Try
        If exCaught IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exCaught, "Unhandled error", True)
        End If
    End Function
    Private Async Function Execute_Command_select_project_no_scan(sender As Object) As Task
        Dim exCaught As Exception = Nothing
        Try
            Dim fci As ProjectInfoEx = TryCast(sender, ProjectInfoEx)
            If fci Is Nothing Then Exit Function
            ProjectListDroppedDown = False
            _ProjectListSelectedItem = fci
            OnPropertyChanged("ProjectListSelectedItem")
            Await ProjectSelectedFromSubAsync(fci, EnumProjectInitMode.NoScan)
        Catch ex As Exception
            exCaught = ex
        End Try
        If exCaught IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exCaught, "Unhandled error", True)
        End If
    End Function
    Private Async Function Execute_Command_select_project_fromdb(sender As Object) As Task
        Dim exCaught As Exception = Nothing
        Try
            Dim fci As ProjectInfoEx = TryCast(sender, ProjectInfoEx)
            If fci Is Nothing Then Exit Function
            ProjectListDroppedDown = False
            _ProjectListSelectedItem = fci
            OnPropertyChanged("ProjectListSelectedItem")
            Await ProjectSelectedFromSubAsync(fci, EnumProjectInitMode.FromDB)
        Catch ex As Exception
            exCaught = ex
        End Try
        If exCaught IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(exCaught, "Unhandled error", True)
        End If
    End Function
End Class
