' Adds two tool-window commands. The first walks every web project's ASP forms and controls and
' inserts a meta resource key for each enabled node of that component in the controls tree. The
' second opens the merge-translations view for the original culture. Both store any exception, let
' the window recover, and then report the error through ShowErrorAndCleanUpAsync.
Imports System.ComponentModel
Imports Microsoft.VisualStudio.Text

Imports EnvDTE
Imports EnvDTE80
Imports VSLangProj80
Imports MultiLangDteUtil
Imports MultiLangProject

Imports MultiLangCodeParser

Imports MultiLangUI
Imports MultiLang.modExtensionsMethods
Imports MultiLang.VBHtmlEncode
Imports VSLangProj
Imports MultiLang.MainAppConstants
Imports MultiLang.MainAppStrings

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged

    Private Async Function Execute_Command_upgrade_asp_1p1_project() As Task
        EnableUserInterface(False, False)
        ShowProgressBar()
        Await SetTabIndexAsync(enumTabNumbers.tnControls)

        Log("tsbUpgradeASP_1p1_Click()")

        ' Visual Basic does not allow Await inside a Catch block, so the exception is kept here
        ' and shown after the Try ends.
        Dim caughtEx As Exception = Nothing
        Try
            For Each p As ProjectInfoEx In ActiveProjects
                If p.WebProject Then
                    Dim asp As List(Of clsFormOrControl) = p.FormsAndControls.Asp
                    ' The progress bar is reset for each web project, sized to that project's ASP
                    ' component count.
                    InitProgressBar(asp.Count, String.Format(MLString.ml_string(3661, "Upgrading project: {0}"), p.ProjectName))

                    For Each f As clsFormOrControl In asp
                        Dim rows As New List(Of clsLanguageGridRow)
                        GetEnabledNodesForComponentInControlsTree(f.MLProject, f.InternalName, rows)
                        Log($"Processing {f.InternalName}: {rows.Count} noted")
                        ' A component with no enabled rows skips opening a text view but still
                        ' advances the progress bar.
                        If rows.Count > 0 Then
                            Using tw As New TextViewWrapper(f.MainPit, False)
                                ' Inserting from the highest inner position downward keeps the
                                ' positions of rows not yet processed unchanged.
                                rows.Sort(AddressOf clsLanguageGridRow.CompareInnerPosDescending2)
                                For Each r As clsLanguageGridRow In rows
                                    Await InsertMetaResourceKeyExAsync(r, False, tw)
                                Next r
                            End Using
                        End If
                        IncrementProgressBar()
                    Next

                End If
            Next p
        Catch ex2 As Exception
            caughtEx = ex2
        End Try
        ' These lines run whether or not the loop failed, so the projects list and the enabled UI
        ' return before any error is shown.
        ShowProjectsList()
        EnableUserInterface(True, False)
        If caughtEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If
    End Function

    Private Async Function Execute_Command_merge_duplicate_translations() As Task
        Dim caughtEx As Exception = Nothing
        Try
            Await ShowMergeTranslationsAsync(MenuCommandProject.OriginalCultureInfo, Nothing, -1, False)
        Catch ex2 As Exception
            caughtEx = ex2
        End Try
        If caughtEx IsNot Nothing Then
            Await ShowErrorAndCleanUpAsync(caughtEx, "Unhandled error", True)
        End If
    End Function

End Class
