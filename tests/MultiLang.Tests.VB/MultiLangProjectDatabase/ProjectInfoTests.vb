Imports System.Data
Imports System.IO
Imports System.Threading.Tasks
Imports MultiLangProjectDatabase

''' <summary>
''' Runs the same property, attribute and module checks against three IProjectInfo stores, chosen by
''' the kind argument and file name. OpenAsync creates a missing file in the form each store
''' expects, initializes the store on it and ends any pending bulk update. Each test writes through
''' one instance and reads through a second one opened on the same file, so only what was persisted
''' is seen.
''' </summary>
Public Class ProjectInfoTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so logging is set up before every test.
    ''' </summary>
    Public Sub New()
        MultiLangServices.LoggingService.InitServiceForUnitTests()
    End Sub

    ' Opens the project-info side of MdbTranslationStore (XML mode), PdbXml_ProjectInfo or PdbSqlCompact.
    Private Shared Async Function OpenAsync(kind As String, file As String) As Task(Of IProjectInfo)
        Dim pi As IProjectInfo
        Select Case kind
            Case "Mdb" : pi = New MdbTranslationStore()
            Case "PdbXml" : pi = New PdbXml_ProjectInfo()
            Case Else : pi = New PdbSqlCompact()
        End Select
        ' An existing file is reused unchanged for the reopen; a missing one is created either as
        ' a database with the project tables or as the store's own DataSet written out as XML.
        If IO.File.Exists(file) Then
        ElseIf kind = "Sdf" Then
            TranslationStoreTests.NewSdf(file)
        Else
            CType(pi, DataSet).WriteXml(file)
        End If
        Assert.True(Await pi.InitForProjectAsync(Nothing, False, file))
        ' PdbSqlCompact serves both interfaces and is opened for both, as ProjectInfoEx does.
        If kind = "Sdf" Then Assert.True(Await CType(pi, ITranslationStore).InitForProjectAsync(Nothing, False, file))
        ' A store that is still in bulk-update mode after init has that count decremented, so the
        ' test's calls start outside a bulk update.
        If pi.BulkUpdate Then Await pi.DecrementBulkUpdateAsync()
        Return pi
    End Function

    <Theory>
    <InlineData("Mdb", "P_ml.xml")>
    <InlineData("PdbXml", "P_mlp.xml")>
    <InlineData("Sdf", "P_ml.sdf")>
    Public Async Function PropertiesAttributesAndModulesSavedAndLoadedBack(kind As String, name As String) As Task
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), name)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Dim pi = Await OpenAsync(kind, file)
        Await pi.AddPropertyAsync("Form1", "Button1.Text", -1, True, "Button1_Text", False)
        Await pi.AddPropertyAsync("Form1", "Label1.Text", -1, False, "", True)
        Await pi.SetBooleanAttributeAsync("UseResX", True)
        Await pi.SetStringAttributeAsync("Prefix", "ml_")
        Await pi.IgnoreModuleAsync("Module1.vb", True)
        ' Renaming the control moves Button1.Text to OkButton.Text with its resource name,
        ' selection and string ID unchanged, as the reopened store shows.
        Await pi.RenameControlAsync("Form1", "Button1", "OkButton")

        Dim back = Await OpenAsync(kind, file)
        Assert.Null(back.FindProperty("Form1", "Button1.Text"))
        Dim ok = back.FindProperty("Form1", "OkButton.Text")
        Assert.Equal({"Button1_Text", "True", "-1"}, {ok.ResourceName, ok.Selected.ToString(), ok.StringID.ToString()})
        Dim label = back.FindProperty("Form1", "Label1.Text")
        Assert.Equal({"", "True"}, {label.ResourceName, label.Hidden.ToString()})
        ' Both properties of Form1 survive the rename, and Form1 stays the only component.
        Assert.Equal(2, back.PropertiesForComponent("Form1").Count)
        Assert.Equal({"Form1"}, back.Components())
        Assert.True(back.GetBooleanAttribute("UseResX"))
        Assert.Equal("ml_", back.GetStringAttribute("Prefix"))
        Assert.True(back.IsIgnoredModule("Module1.vb"))
        Assert.False(back.IsIgnoredModule("Module2.vb"))
    End Function

    ' A rename by letter case only, and a name set to the one the property has, keep every property.
    <Theory>
    <InlineData("Mdb", "P_ml.xml")>
    <InlineData("PdbXml", "P_mlp.xml")>
    <InlineData("Sdf", "P_ml.sdf")>
    Public Async Function RenamingToTheSameNameKeepsTheProperties(kind As String, name As String) As Task
        Dim file = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"), name)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        Dim pi = Await OpenAsync(kind, file)
        Await pi.AddPropertyAsync("Form1", "Button1.Text", -1, True, "Button1_Text", False)
        Await pi.AddPropertyAsync("Form1", "Greet", -1, True, "Greet", False)
        ' A rename by letter case only still leaves the property under the new spelling after
        ' reload, and the count stays at 2.
        Await pi.RenameControlAsync("Form1", "Button1", "BUTTON1")
        Dim greet = pi.FindProperty("Form1", "Greet")
        Await pi.SetNameAsync(greet, "Greet")
        Await pi.SavePropertiesAsync()

        Dim back = Await OpenAsync(kind, file)
        Assert.Equal("Button1_Text", back.FindProperty("Form1", "BUTTON1.Text").ResourceName)
        Assert.Equal("Greet", back.FindProperty("Form1", "Greet").ResourceName)
        Assert.Equal(2, back.PropertiesForComponent("Form1").Count)
    End Function

End Class
