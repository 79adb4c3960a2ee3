Imports System.Reflection
Imports System.Windows.Forms

Public Class FormResourcesTests

    Private Shared ReadOnly Asm As Assembly = GetType(MultiLang.MyCultureInfo).Assembly

    ' The UI texts come from the numbered string table: ml_string(65) is the product name.
    <Fact>
    Public Sub StringTableGivesTheUiTexts()
        Dim MlString = Asm.GetType("MultiLang.MLString").GetMethod("ml_string")
        Assert.Equal("Multi-Language", MlString.Invoke(Nothing, New Object() {65, ""}))
    End Sub

    ' Every dialog reads its icons, images and image lists from its .resx and its captions from
    ' the string table; each one must construct, show and close.
    <Fact>
    Public Sub EveryFormOpens()
        Asm.GetType("MultiLang.modGlobal").GetField("AddInSettings", BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).
            SetValue(Nothing, Activator.CreateInstance(Asm.GetType("MultiLang.clsAddInSettings"), True))
        Dim Types As Type()
        Try
            Types = Asm.GetTypes()
        Catch ex As ReflectionTypeLoadException
            Types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()  ' WPF types under Mono
        End Try
        Dim Failed As New List(Of String)
        Dim Opened As Integer = 0
        For Each t In Types.Where(AddressOf IsDialog)
            Try
                Using f = CType(Activator.CreateInstance(t), Form)
                    f.Show()
                    Application.DoEvents()
                    f.Close()
                End Using
                Opened += 1
            Catch ex As Exception
                Failed.Add(t.Name & ": " & If(ex.InnerException, ex).Message)
            End Try
        Next
        Assert.Empty(Failed)
        Assert.True(Opened > 30)
    End Sub

    Private Shared Function IsDialog(t As Type) As Boolean
        Try
            Return GetType(Form).IsAssignableFrom(t) AndAlso Not t.IsAbstract AndAlso t.GetConstructor(Type.EmptyTypes) IsNot Nothing
        Catch ex As Exception
            Return False  ' a base type from WPF, which Mono lacks
        End Try
    End Function

End Class
