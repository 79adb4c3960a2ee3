Imports MultiLangServices
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.Shell.Interop

Partial Module modVisualStudioSdkUtil
    'Closes the window of a document if it is open, with the given __FRAMECLOSE options
    Friend Sub CloseDocument(ByVal FullPathOfFile As String, ByVal Options As __FRAMECLOSE)
        ' Any exception, a missing service included, is swallowed, so a failure leaves the
        ' document open and reports nothing.
        Try
            Dim OpenDoc As IVsUIShellOpenDocument = TryCast(GlobalService.ServiceProvider.GetService(GetType(SVsUIShellOpenDocument)), IVsUIShellOpenDocument)
            Dim LogicalView As Guid = Guid.Empty
            Dim h As IVsUIHierarchy = Nothing
            ' IsDocumentOpen returns the item id through a one-element array.
            Dim itemId(0) As UInteger
            Dim Frame As IVsWindowFrame = Nothing
            Dim IsOpen As Integer = 0
            ' IDO_IgnoreLogicalView matches the file in any view, so LogicalView stays empty; the
            ' frame closes only if the call succeeds, reports the file open and returns a frame.
            If OpenDoc IsNot Nothing AndAlso OpenDoc.IsDocumentOpen(Nothing, 0UI, FullPathOfFile, LogicalView, CUInt(__VSIDOFLAGS.IDO_IgnoreLogicalView), h, itemId, Frame, IsOpen) = VSConstants.S_OK _
               AndAlso IsOpen <> 0 AndAlso Frame IsNot Nothing Then
                Frame.CloseFrame(CUInt(Options))
            End If
        Catch ex As Exception
        End Try
    End Sub
End Module
