Imports System.IO
Imports System.Windows.Forms
Imports MultiLang
Imports TreeGridViewVirtual

Public Class StoreAppJobTests

    ' Pick the Windows Store app with "scan", no original language seeded: the project file's DefaultLanguage is the
    ' original, the Strings\<language> folders give the languages, the .resw texts (German too) fill the resources grid
    ' and the store, and the string class (from the store template) lists the languages.
    <Fact>
    Public Sub ScanningAStoreAppReadsItsLanguagesAndResw()
        ToolWindowHarness.Run(
            Sub(h)
                Open(h)
                Dim p = h.Project("StoreApp")
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Equal("en-US", p.OriginalIetfTag)
                Assert.True(p.Languages.ExistsByIetfTag("de"))
                Assert.Contains("Hello from the store", GridTexts(h.Resources))
                Assert.Contains("Hallo aus dem Store", h.ReadFile("StoreApp/StoreApp_ml.xml"))
                Assert.Matches("SupportedCultures = { ""(en-US|de)"", ""(en-US|de)"" }", h.ReadFile("StoreApp/MlString.cs"))
            End Sub, "Store.sln")
    End Sub

    ' Runtime Support > Store resources with French added and the text translated: Strings\fr\Resources.resw holds it
    ' and joins the project as a PRI resource.
    <Fact>
    Public Sub StoringResourcesWritesTheLanguageResw()
        ToolWindowHarness.Run(
            Sub(h)
                SourceAndResourceJobTests.AddLanguage(Open(h), "StoreApp", "fr", "Hello from the store", "Bonjour du magasin")
                h.Execute(h.Window.Command_store_resources_current_project)
                Assert.Empty(h.UnexpectedDialogs)
                Assert.Matches("txtHello.Text""[^>]*>\s*<value>Bonjour du magasin<", h.ReadFile("StoreApp/Strings/fr/Resources.resw"))
                Assert.Contains("<PRIResource Include=""Strings\fr\Resources.resw""", h.ReadFile("StoreApp/StoreApp.csproj"))
            End Sub, "Store.sln")
    End Sub

    ''' <summary>Picks StoreApp with "scan" and makes it the menu commands' project; any dialog is cancelled and listed.</summary>
    Private Shared Function Open(h As ToolWindowHarness) As ToolWindowHarness
        h.Answer(Of Form)(Sub(f)
                              h.UnexpectedDialogs.Add(f.GetType().Name & ": " & f.Text)
                              f.DialogResult = DialogResult.Cancel
                          End Sub)
        h.Execute(h.Window.Command_select_project_scan, h.Project("StoreApp"))
        h.Window.RuntimeSupportMenuOpening()
        Return h
    End Function

    Private Shared Function GridTexts(g As TreeGridView) As List(Of String)
        g.ExpandAll()
        Return g.Rows.Cast(Of DataGridViewRow)().SelectMany(Function(r) r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) Convert.ToString(c.Value))).ToList()
    End Function

End Class
