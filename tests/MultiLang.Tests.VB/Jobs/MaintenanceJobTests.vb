Imports System.Windows.Forms
Imports MultiLang
Imports MultiLangCommon
Imports MultiLangProject
Imports MultiLangProjectDatabase
Imports TreeGridViewVirtual

Public Class MaintenanceJobTests

    ' Tools > Merge duplicate translations: of two IDs with the same text, the second is marked to go into the
    ' first (target); after Merge only the first is left in the store.
    <Fact>
    Public Sub MergingDuplicatesLeavesTheTargetID()
        ToolWindowHarness.Run(
            Sub(h)
                Dim keep, gone As Integer
                Answer(h, "frmMergeDuplicateStringIDs2", Sub(f) Steps(h, f, Function() Grid(f) IsNot Nothing,
                                               Sub()
                                                   Dim g = Grid(f)
                                                   Click(g, Row(g, keep), 1)
                                                   Click(g, Row(g, gone), 2)
                                                   Button(f, "btMerge").PerformClick()
                                               End Sub))
                Dim p = Open(h)
                keep = AddString(h, p, "Same text") : gone = AddString(h, p, "Same text")
                h.Execute(h.Window.Command_merge_duplicate_translations)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.NotNull(p.TranslationStore.GetStringID(keep))
                Assert.Null(p.TranslationStore.GetStringID(gone))
            End Sub)
    End Sub

    ' Tools > Remove unused String IDs (current project): an ID no code uses is listed, "All", "Delete", Close:
    ' it has left the store.
    <Fact>
    Public Sub RemovingUnusedStringIDsDeletesThem()
        ToolWindowHarness.Run(
            Sub(h)
                Answer(h, "frmUnusedStringIDs", Sub(f) Steps(h, f, Function() True, Sub()
                                                                       Button(f, "btAll").PerformClick()
                                                                       Button(f, "btDelete").PerformClick()
                                                                   End Sub, Sub() Button(f, "btClose").PerformClick()))
                Dim p = Open(h)
                Dim unused = AddString(h, p, "Nobody uses me")
                h.Execute(h.Window.Command_remove_unused_current_project)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Null(p.TranslationStore.GetStringID(unused))
                Assert.DoesNotContain("Nobody uses me", h.ReadFile("VbWinApp/VbWinApp_ml.xml"))
            End Sub)
    End Sub

    ' Tools > Clean up project database: the wizard's "Missing components" step lists a component the project no
    ' longer has; "Remove references to this component", then Next to the end and Finish.
    <Fact>
    Public Sub CleanupRemovesAMissingComponent()
        ToolWindowHarness.Run(
            Sub(h)
                Dim nxt As Func(Of Form, Button) = Function(f) f.Controls.Find("Wiz", True)(0).Controls.Cast(Of Control)().
                    SelectMany(Function(c) c.Controls.Cast(Of Control)()).OfType(Of Button)().First(Function(b) b.Text.StartsWith("Next") OrElse b.Text = "Finish")
                Answer(h, "frmCleanup", Sub(f) Steps(h, f, Function() True,
                                               Sub() nxt(f).PerformClick(),
                                               Sub()
                                                   ' The user picks OldForm's row in the list of missing components.
                                                   Dim bs = CType(f.GetType().GetProperty("bsMissingComponents", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), BindingSource)
                                                   bs.Position = bs.List.Cast(Of Object)().ToList().FindIndex(Function(x) CStr(x.GetType().GetProperty("ComponentName").GetValue(x)) = "OldForm")
                                                   Button(f, "btRemoveComponent").PerformClick()
                                               End Sub,
                                               Sub() nxt(f).PerformClick(), Sub() nxt(f).PerformClick(), Sub() nxt(f).PerformClick()))
                Dim p = Open(h)
                h.Pump(p.ProjectInfo.AddPropertyAsync("OldForm", "Label1.Text", -1, True, "", False))
                h.Execute(h.Window.Command_cleanup_project_database)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.DoesNotContain("OldForm", p.ProjectInfo.Components())
                Assert.NotEmpty(p.ProjectInfo.Components())
            End Sub)
    End Sub

    ' Tools > About: the version the package declares (InstalledProductRegistration's 7.02.0.0110, shown without its
    ' build part), and for the refused (trial) licence "Unlicensed version" with the License button.
    <Fact>
    Public Sub AboutShowsTheVersionAndTheTrialLicence()
        ToolWindowHarness.Run(
            Sub(h)
                Dim texts As New Dictionary(Of String, String)
                h.Answer(Of Form)(Sub(f)
                                      For Each n In {"lblVersion", "lblLicensedUser", "btLicenseDialog"}
                                          Dim c = f.Controls.Find(n, True)(0)
                                          texts(n) = If(c.Visible, c.Text, "")
                                      Next
                                      f.DialogResult = DialogResult.OK
                                  End Sub)
                h.Execute(h.Window.Command_about)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Equal("Version 7.02.0110", texts("lblVersion"))
                Assert.Equal("Unlicensed version", texts("lblLicensedUser"))
                Assert.Equal("License", texts("btLicenseDialog"))
            End Sub)
    End Sub

    ''' <summary>Scans VbWinApp (its original language, the new-project wizard's answer, already in its store) and
    ''' opens the Tools menu, which makes it the commands' project.</summary>
    Private Shared Function Open(h As ToolWindowHarness) As ProjectInfoEx
        Dim p = h.Project("VbWinApp")
        h.Pump(p.OpenDataStoreAsync())
        h.Pump(p.ProjectInfo.SetStringAttributeAsync("OriginalLanguageIetfTag", "en-US"))
        h.Pump(p.ProjectInfo.DecrementBulkUpdateAsync())
        h.Execute(h.Window.Command_select_project_scan, p)
        h.Window.ToolsMenuOpening()
        Return p
    End Function

    ''' <summary>A new string ID in the project's store with that original text.</summary>
    Private Shared Function AddString(h As ToolWindowHarness, p As ProjectInfoEx, text As String) As Integer
        Dim t = p.TranslationStore.NewStringIDAsync("")
        h.Pump(t)
        h.Pump(p.TranslationStore.AddTranslationAsync(t.Result, "en-US", text, ITranslation.enumTranslationStatus.tsOriginalText, New Ref(Of String)(Nothing),
                                                      New Ref(Of ITranslationStore.AddTranslationStatus)(Nothing), New Ref(Of ITranslation.enumTranslationStatus)(Nothing)))
        Return t.Result
    End Function

    ''' <summary>Runs the actions one per tick once ready holds, as a user would, and closes the dialog after them.</summary>
    Private Shared Sub Steps(h As ToolWindowHarness, f As Form, ready As Func(Of Boolean), ParamArray actions As Action())
        Dim i = 0
        Dim t As New Timer With {.Interval = 200}
        AddHandler t.Tick, Sub()
                               Try
                                   If Not ready() Then Return
                                   If i < actions.Length Then
                                       actions(i)()
                                       i += 1
                                       Return
                                   End If
                               Catch ex As Exception
                                   h.UnexpectedDialogs.Add(f.Name & " step " & i & ": " & ex.Message)
                               End Try
                               t.Dispose()
                               If f.Visible Then f.Close()
                           End Sub
        t.Start()
    End Sub

    ''' <summary>Answers the dialog of that (Friend) type; any other dialog but the scan's progress is cancelled and listed.</summary>
    Private Shared Sub Answer(h As ToolWindowHarness, typeName As String, action As Action(Of Form))
        h.Answer(Of Form)(Sub(f)
                              If f.GetType().Name = typeName Then
                                  action(f)
                              ElseIf f.GetType().Name = "frmSetLocalizable" Then
                                  ' A progress form that works once activated; Xvfb has no window manager to activate it.
                                  GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {EventArgs.Empty})
                              Else
                                  h.UnexpectedDialogs.Add(f.GetType().Name & ": " & f.Text)
                                  f.DialogResult = DialogResult.Cancel
                              End If
                          End Sub)
    End Sub

    Private Shared Function Button(f As Form, name As String) As Button
        Return CType(f.Controls.Find(name, True)(0), Button)
    End Function

    Private Shared Function Grid(f As Form) As TreeGridView
        Return f.Controls.Find("tgvMerge", True).OfType(Of TreeGridView)().FirstOrDefault()
    End Function

    ''' <summary>The grid row of the merge item holding that string ID.</summary>
    Private Shared Function Row(g As TreeGridView, id As Integer) As Integer
        Return Enumerable.Range(0, g.RowCount).First(Function(r)
                                                         Dim n = g.GetNodeForVirtualIndex(r)
                                                         Dim t = CType(n.GetType().GetProperty("Translation").GetValue(n), ITranslation)
                                                         Return t IsNot Nothing AndAlso t.ID = id
                                                     End Function)
    End Function

    ''' <summary>A click on the cell's content, as the user's mouse gives it.</summary>
    Private Shared Sub Click(g As DataGridView, row As Integer, col As Integer)
        GetType(DataGridView).GetMethod("OnCellContentClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
            Invoke(g, {New DataGridViewCellEventArgs(col, row)})
    End Sub

End Class
