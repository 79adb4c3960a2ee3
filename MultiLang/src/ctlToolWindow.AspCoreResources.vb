Imports Microsoft.VisualStudio.Shell

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' MarkDirty callback of the ASP.NET Core resource scan, called with a string ID that was just
    ''' given to a resource. An ASP.NET Core resource is used only where the code asks a localizer
    ''' for it, so the ASP.NET Core resource rows already in the resources grid that hold this ID
    ''' are shown disabled until MarkRequiredResourcesAspNetCore marks them required. Grid rows are
    ''' changed on the UI thread.
    ''' </summary>
    Private Sub MarkResourceDisabledOnMainThread(StringId As Integer)
        ThreadHelper.JoinableTaskFactory.Run(
            Async Function()
                Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
                Dim Rows As New List(Of clsLanguageGridRow)
                GetTranslatableNodes(tgvResourcesGlobal.Nodes, Rows)
                For Each Row As clsLanguageGridRow In Rows
                    If Row.AspNetCoreResx AndAlso Row.StringId = StringId AndAlso Row.NodeType = enumNodeType.ntResourceEnabled Then
                        Row.NodeType = enumNodeType.ntResourceDisabled
                    End If
                Next
            End Function)
    End Sub

    ''' <summary>
    ''' True for the resources grid node of the ASP.NET Core resource file that belongs to the class
    ''' of SourceRow, as MarkRequiredResourcesAspNetCore matches them.
    ''' </summary>
    Private Shared Function IsSignificantlySimilarTo(SourceRow As clsLanguageGridRow, Node As TreeGridViewVirtual.TreeGridNode) As Boolean
        Dim ResourceRow = TryCast(Node, clsLanguageGridRow)
        Return ResourceRow IsNot Nothing AndAlso ResourceRow.NodeType = enumNodeType.ntComponent AndAlso
               ResourceRow.AspNetCoreResx AndAlso ResourceRow.ClassName = SourceRow.ClassName
    End Function

End Class
