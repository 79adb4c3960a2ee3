Imports System.IO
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

    Private Shared Sub Scan(h As ToolWindowHarness, project As String, control As String, source As String, resource As String)
        Dim p = h.Project(project)
        ' The original language comes from the new-project wizard (WPF): it is in the project store already.
        h.Pump(p.OpenDataStoreAsync())
        h.Pump(p.ProjectInfo.SetStringAttributeAsync("OriginalLanguageIetfTag", "en-US"))
        h.Pump(p.ProjectInfo.DecrementBulkUpdateAsync())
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
