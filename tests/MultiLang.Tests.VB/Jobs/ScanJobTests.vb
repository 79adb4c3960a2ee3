Imports System.IO
Imports System.Reflection
Imports System.Threading.Tasks
Imports System.Windows.Forms
Imports MultiLang
Imports TreeGridViewVirtual

Public Class ScanJobTests

    ' Pick a project with "scan" (VB, then C#): the grids show the form's controls, the source strings and the
    ' resources, and the project store is written.
    <Fact>
    Public Sub PickingAProjectScansItsFormsSourceAndResources()
        ToolWindowHarness.Run(
            Sub(h)
                Scan(h, "VbWinApp", "Greet", "Goodbye", "Welcome to the sample")
                Scan(h, "CsLib", "Status:", "The operation failed.", "Something went wrong")
            End Sub)
    End Sub

    ' Tools menu (0.1): with no project open the select dialog picks one (first use, 0.3: the event is raised once and
    ' the product stays a trial); opened again, the rescan dialog rescans what changed on disk.
    <Fact>
    Public Sub OpeningFromTheToolsMenuSelectsAProjectThenOffersARescan()
        ToolWindowHarness.Run(
            Sub(h)
                Dim firstUse = 0
                AddHandler h.Window.OnFirstProjectSelected, Sub() firstUse += 1
                Seed(h, "VbWinApp")
                h.Answer(Of Form)(Sub(f) f.DialogResult = If(f.GetType().Name = "frmSelectProject", DialogResult.OK, If(f.GetType().Name = "frmRescanProject", DialogResult.Yes, DialogResult.Cancel)))
                h.Pump(h.Window.SelectedViaAddInMenuAsync())
                WaitForProjects(h, "VbWinApp")
                Assert.Contains("Greet", GridTexts(h.Controls))
                Edit(h, "VbWinApp/Messages.vb", "Goodbye", "See you")
                h.Pump(h.Window.SelectedViaAddInMenuAsync())
                Assert.Contains("See you", GridTexts(h.Source))
                Assert.Equal(1, firstUse)
                Assert.False(MultiLangServices.LicenseService.IsLicensed)
            End Sub)
    End Sub

    ' The rescan dialog's other answer: select another project instead (the select dialog), which replaces the open one.
    <Fact>
    Public Sub TheRescanDialogCanSwitchToAnotherProject()
        ToolWindowHarness.Run(
            Sub(h)
                Scan(h, "VbWinApp", "Greet", "Goodbye", "Welcome to the sample")
                Seed(h, "CsLib")
                h.Answer(Of Form)(Sub(f)
                                      If f.GetType().Name = "frmSelectProject" Then CType(f.Controls.Find("lstProjects", True)(0), ListBox).SelectedItem = h.Project("CsLib")
                                      f.DialogResult = If(f.GetType().Name = "frmSelectProject", DialogResult.OK, If(f.GetType().Name = "frmRescanProject", DialogResult.No, DialogResult.Cancel))
                                  End Sub)
                h.Pump(h.Window.SelectedViaAddInMenuAsync())
                WaitForProjects(h, "CsLib")
                Assert.Contains("The operation failed.", GridTexts(h.Source))
                Assert.DoesNotContain("Goodbye", GridTexts(h.Source))
            End Sub)
    End Sub

    ' Pick with an init mode (1.2): "no scan" shows no scanned strings, "from the store" restores the last scan without
    ' scanning (a change on disk is not seen).
    <Fact>
    Public Sub PickingWithoutScanOrFromTheStoreDoesNotScan()
        ToolWindowHarness.Run(
            Sub(h)
                Scan(h, "VbWinApp", "Greet", "Goodbye", "Welcome to the sample")
                Edit(h, "VbWinApp/Messages.vb", "Goodbye", "See you")
                h.Execute(h.Window.Command_select_project_no_scan, h.Project("CsLib"))
                Assert.DoesNotContain("The operation failed.", GridTexts(h.Source))
                h.Execute(h.Window.Command_select_project_fromdb, h.Project("VbWinApp"))
                Assert.Contains("Goodbye", GridTexts(h.Source))
                Assert.Contains("Greet", GridTexts(h.Controls))
                Assert.DoesNotContain("See you", GridTexts(h.Source))
            End Sub)
    End Sub

    ' Several projects at once (1.3): the "select projects" entry opens frmSelectProjects; the ticked projects open.
    <Fact>
    Public Sub SelectingSeveralProjectsOpensThemAll()
        ToolWindowHarness.Run(
            Sub(h)
                Scan(h, "VbWinApp", "Greet", "Goodbye", "Welcome to the sample")
                Scan(h, "CsLib", "Status:", "The operation failed.", "Something went wrong")
                h.Answer(Of Form)(Sub(f)
                                      If f.GetType().Name = "frmSelectProjects" Then h.Project("VbWinApp").Selected = True : h.Project("CsLib").Selected = True
                                      f.DialogResult = If(f.GetType().Name = "frmSelectProjects", DialogResult.OK, DialogResult.Cancel)
                                  End Sub)
                h.Window.ProjectListSelectedItem = GetType(ctlToolWindow).GetField("SelectProjects", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(h.Window)
                WaitForProjects(h, "CsLib", "VbWinApp")
                Assert.Contains("Goodbye", GridTexts(h.Source))
                Assert.Contains("The operation failed.", GridTexts(h.Source))
            End Sub)
    End Sub

    ' Restoring needs stored scan results: a project picked "from the store" with none is scanned.
    <Fact>
    Public Sub PickingFromTheStoreWithNothingStoredScans()
        ToolWindowHarness.Run(
            Sub(h)
                Seed(h, "CsLib")
                h.Execute(h.Window.Command_select_project_fromdb, h.Project("CsLib"))
                Assert.Contains("The operation failed.", GridTexts(h.Source))
                Assert.Contains("Status:", GridTexts(h.Controls))
            End Sub)
    End Sub

    ' Rescans of the current project (1.4-1.8): each sees what changed on disk in its part.
    <Fact>
    Public Sub RescansSeeChangedFiles()
        ToolWindowHarness.Run(
            Sub(h)
                Scan(h, "VbWinApp", "Greet", "Goodbye", "Welcome to the sample")
                h.Pump(h.Window.RefreshMenuOpeningAsync()) ' as the Rescan menu opens: its current project
                Edit(h, "VbWinApp/Messages.vb", "Goodbye", "See you")
                h.Execute(h.Window.Command_rescan_source_current_project)
                Assert.Contains("See you", GridTexts(h.Source))
                ' (A changed text of a control or resource asks in the modified-texts window, WPF: new texts here.)
                Edit(h, "VbWinApp/Form1.resx", "</root>", Entry("btnGreet.AccessibleName", "Greeting button"))
                h.Execute(h.Window.Command_rescan_controls_current_project)
                Assert.Contains("Greeting button", GridTexts(h.Controls))
                Edit(h, "VbWinApp/My Project/Resources.resx", "</root>", Entry("HintText", "Welcome here"))
                h.Execute(h.Window.Command_rescan_resources_current_project)
                Assert.Contains("Welcome here", GridTexts(h.Resources))
                Edit(h, "VbWinApp/Messages.vb", "See you", "Bye now")
                Edit(h, "VbWinApp/Form1.resx", "</root>", Entry("lblStatus.AccessibleName", "Status line"))
                h.Execute(h.Window.Command_full_rescan_current_project)
                Assert.Contains("Bye now", GridTexts(h.Source))
                Assert.Contains("Status line", GridTexts(h.Controls))
                Edit(h, "VbWinApp/Messages.vb", "Bye now", "So long")
                h.Execute(h.Window.Command_full_rescan_all_projects)
                Assert.Contains("So long", GridTexts(h.Source))
                Assert.Empty(h.UnexpectedDialogs.Where(Function(d) Not d.StartsWith("frmSetLocalizable:")))
            End Sub)
    End Sub

    ' Rescan the active document's component (1.9) and, from the grid's context menu, the clicked row's module (1.11).
    <Fact>
    Public Sub RescanningOneComponentSeesItsChange()
        ToolWindowHarness.Run(
            Sub(h)
                Scan(h, "VbWinApp", "Greet", "Goodbye", "Welcome to the sample")
                h.Host.Dte.Solution.FindProjectItem(Path.Combine(h.Folder, "VbWinApp", "Form1.vb")).Open().Activate()
                Edit(h, "VbWinApp/Form1.resx", "</root>", Entry("btnGreet.AccessibleName", "Greeting button"))
                h.Execute(h.Window.Command_rescan_current_component)
                Assert.Contains("Greeting button", GridTexts(h.Controls))
                Dim row = FindRow(h.Source.Nodes, "Goodbye")
                Edit(h, "VbWinApp/Messages.vb", "Goodbye", "See you")
                GetType(ctlToolWindow).GetField("MouseClickNode", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(h.Window, row)
                GetType(ctlToolWindow).GetMethod("cmiRescanThisModule_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(h.Window, {Nothing, EventArgs.Empty})
                Dim limit = DateTime.Now.AddSeconds(60) ' the handler runs on its own (Async Sub)
                Do Until GridTexts(h.Source).Contains("See you") OrElse DateTime.Now > limit
                    h.Pump(Task.Delay(100))
                Loop
                Assert.Contains("See you", GridTexts(h.Source))
                Assert.Empty(h.UnexpectedDialogs.Where(Function(d) Not d.StartsWith("frmSetLocalizable:")))
            End Sub)
    End Sub

    ' Rescan selected components (1.10): the selection window is WPF, so the run starts at the rescan taking its result
    ' (the components' Selected flags, both scans): the selected form's changes are seen, the unselected module's not.
    <Fact>
    Public Sub RescanningSelectedComponentsScansOnlyThose()
        ToolWindowHarness.Run(
            Sub(h)
                Scan(h, "VbWinApp", "Greet", "Goodbye", "Welcome to the sample")
                Dim p = h.Project("VbWinApp")
                For Each foc In p.FormsAndControls
                    foc.Selected = foc.InternalName.StartsWith("Form1")
                Next
                Edit(h, "VbWinApp/Form1.resx", "</root>", Entry("btnGreet.AccessibleName", "Greeting button"))
                Edit(h, "VbWinApp/Form1.vb", "Hello from the sample", "Hello there")
                Edit(h, "VbWinApp/Messages.vb", "Goodbye", "See you")
                h.Pump(CType(GetType(ctlToolWindow).GetMethods(BindingFlags.NonPublic Or BindingFlags.Instance).Single(
                    Function(m) m.Name = "RescanSelectedComponentsAsync" AndAlso m.GetParameters().Length = 3).Invoke(h.Window, {p, True, True}), Task))
                Assert.Contains("Greeting button", GridTexts(h.Controls))
                Assert.Contains("Hello there", GridTexts(h.Source))
                Assert.DoesNotContain("See you", GridTexts(h.Source))
                Assert.Empty(h.UnexpectedDialogs.Where(Function(d) Not d.StartsWith("frmSetLocalizable:")))
            End Sub)
    End Sub

    Private Shared Function FindRow(nodes As TreeGridNodeCollection, text As String) As clsLanguageGridRow
        For Each n As clsLanguageGridRow In nodes
            Dim found = If(n.OriginalText = text, n, FindRow(n.Nodes, text))
            If found IsNot Nothing Then Return found
        Next
        Return Nothing
    End Function

    Private Shared Sub Seed(h As ToolWindowHarness, project As String)
        Dim p = h.Project(project)
        ' The original language comes from the new-project wizard (WPF): it is in the project store already.
        h.Pump(p.OpenDataStoreAsync())
        h.Pump(p.ProjectInfo.SetStringAttributeAsync("OriginalLanguageIetfTag", "en-US"))
        h.Pump(p.ProjectInfo.DecrementBulkUpdateAsync())
    End Sub

    Private Shared Sub Edit(h As ToolWindowHarness, name As String, text As String, replacement As String)
        Dim f = Path.Combine(h.Folder, name)
        If Not f.EndsWith(".vb") Then File.WriteAllText(f, File.ReadAllText(f).Replace(text, replacement)) : Return
        ' Code is changed in its editor, and saved, as the user does.
        Dim doc = h.Host.Dte.Solution.FindProjectItem(f).Open().Document
        CType(doc.Object("TextDocument"), EnvDTE.TextDocument).ReplacePattern(text, replacement, 0, Nothing)
        doc.Save()
    End Sub

    Private Shared Function Entry(name As String, value As String) As String
        Return $"<data name=""{name}"" xml:space=""preserve""><value>{value}</value></data></root>"
    End Function

    ' The project combo's change runs on its own (Async Sub): wait until the projects have opened and been scanned.
    Private Shared Sub WaitForProjects(h As ToolWindowHarness, ParamArray names As String())
        Dim active = CType(GetType(ctlToolWindow).Assembly.GetType("MultiLang.modGlobal").GetField("ActiveProjects", BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Static).GetValue(Nothing), List(Of MultiLangProject.ProjectInfoEx))
        Dim limit = DateTime.Now.AddSeconds(120)
        Do Until h.Window.Enabled_project_commands AndAlso active.Select(Function(p) p.ProjectName).OrderBy(Function(n) n).SequenceEqual(names)
            If DateTime.Now > limit Then Throw New TimeoutException()
            h.Pump(Task.Delay(100))
        Loop
        h.Pump(Task.Delay(1000))
    End Sub

    Private Shared Sub Scan(h As ToolWindowHarness, project As String, control As String, source As String, resource As String)
        Dim p = h.Project(project)
        Seed(h, project)
        h.Execute(h.Window.Command_select_project_scan, p)
        ' Only the Localizable progress window, which closes itself.
        Assert.Empty(h.UnexpectedDialogs.Where(Function(d) Not d.StartsWith("frmSetLocalizable:")))
        Assert.Contains(control, GridTexts(h.Controls))
        Assert.Contains(source, GridTexts(h.Source))
        Assert.Contains(resource, GridTexts(h.Resources))
        Assert.True(File.Exists(Path.Combine(h.Folder, project, project & "_ml.xml")))
    End Sub

    Private Shared Function GridTexts(g As TreeGridView) As List(Of String)
        g.ExpandAll() ' as the user opens the collapsed form nodes
        Return g.Rows.Cast(Of System.Windows.Forms.DataGridViewRow)().SelectMany(
            Function(r) r.Cells.Cast(Of System.Windows.Forms.DataGridViewCell)().Select(Function(c) Convert.ToString(c.Value))).ToList()
    End Function

End Class
