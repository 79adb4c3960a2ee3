' Wrappers over Visual Studio shell services, each fetched from GlobalService.ServiceProvider.
' They query and save documents in the running document table, list its entries to the log, and
' read a project's type GUIDs through its IVsHierarchy. They also create a "Solution Items" folder
' and test for the "CPS" capability. Most helpers swallow exceptions and fall back to a default
' result.
Imports MultiLangServices
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.OLE.Interop

Module modVisualStudioSdkUtil
    'Closes a document window
    Friend Sub CloseRc(ByVal fullPathOfResourceFile As String)
        CloseDocument(fullPathOfResourceFile, CType(&H10200, __FRAMECLOSE))
    End Sub
    'Returns true if the document is in the running documents, false otherwise
    Friend Function IsRunningDocument(ByVal FullPathOfFile As String) As Boolean
        Dim bOpen As Boolean = False
        Try
            Dim h As IVsHierarchy = Nothing
            Dim itemId As UInteger = UInteger.MaxValue
            Dim punkDocData As IntPtr = IntPtr.Zero
            Dim docCookie As UInteger = UInteger.MaxValue
            Dim pRdt As IVsRunningDocumentTable = TryCast(GlobalService.ServiceProvider.GetService(GetType(SVsRunningDocumentTable)), IVsRunningDocumentTable)
            ' RDT_NoLock looks the file up without adding a lock; S_OK means the moniker is
            ' registered. Any exception, including a missing service, leaves bOpen False.
            If pRdt.FindAndLockDocument(CType(_VSRDTFLAGS.RDT_NoLock, UInteger), FullPathOfFile, h, itemId, punkDocData, docCookie) = VSConstants.S_OK Then
                pRdt.UnlockDocument(36UI, docCookie)
                bOpen = True
            End If
        Catch ex As Exception
        End Try
        Return bOpen
    End Function
    'Saves a document in the running document table
    Friend Sub SaveDocument(ByVal FullPathOfFile As String)
        Try
            Dim h As IVsHierarchy = Nothing
            Dim itemId As UInteger = UInteger.MaxValue
            Dim punkDocData As IntPtr = IntPtr.Zero
            Dim docCookie As UInteger = UInteger.MaxValue
            Dim pRdt As IVsRunningDocumentTable = TryCast(GlobalService.ServiceProvider.GetService(GetType(SVsRunningDocumentTable)), IVsRunningDocumentTable)
            If pRdt.FindAndLockDocument(CType(_VSRDTFLAGS.RDT_NoLock, UInteger), FullPathOfFile, h, itemId, punkDocData, docCookie) = VSConstants.S_OK Then
                ' Saves through the hierarchy and item ID that the same lookup returned; files not
                ' in the table are silently skipped.
                pRdt.SaveDocuments(0, h, itemId, docCookie)
                pRdt.UnlockDocument(36UI, docCookie)
            End If
        Catch ex As Exception
        End Try
    End Sub
    'Lists the running documents of a solution
    Friend Sub DumpRunningDocuments()
        Try
            Dim Rdt As IVsRunningDocumentTable = TryCast(GlobalService.ServiceProvider.GetService(GetType(SVsRunningDocumentTable)), IVsRunningDocumentTable)
            Dim pEnumDocs As IEnumRunningDocuments = Nothing
            Dim hr As Integer
            hr = Rdt.GetRunningDocumentsEnum(pEnumDocs)
            If hr = VSConstants.S_OK Then
                Do
                    ' The bounds of 1 give two slots, but the enumerator is asked for one cookie
                    ' per call; the loop ends on a non-S_OK result or when fetched is not 1.
                    Dim cookie(1) As UInteger
                    Dim fetched As UInteger
                    hr = pEnumDocs.Next(1, cookie, fetched)
                    If hr <> VSConstants.S_OK OrElse fetched <> 1 Then
                        Exit Do
                    End If
                    Dim Docu As RunningDocumentInfo = GetDocumentInfo(Rdt, cookie(0))
                    Log("Running document: {0},0x{1:X8},{2},{3}", Docu.Moniker, Docu.Flags, Docu.EditLocks, Docu.ReadLocks)
                Loop
            End If
        Catch ex As Exception
        End Try
    End Sub
    'Returns the project type guids for a project in the Solution Explorer.
    Friend Function GetProjectTypeGuids(ByVal DTEProject As EnvDTE.Project) As String
        Dim ProjectTypeGuids As String
        ' The DTE Kind is the fallback result; it is upper-cased so that callers can use
        ' case-sensitive Contains against uppercase GUID literals.
        ProjectTypeGuids = DTEProject.Kind.ToUpper
        Try
            Dim S As IVsSolution = TryCast(GlobalService.ServiceProvider.GetService(GetType(SVsSolution)), IVsSolution)
            Dim h As IVsHierarchy = Nothing
            Dim hr As Integer
            hr = S.GetProjectOfUniqueName(DTEProject.UniqueName, h)
            Dim ProjectTypeGuidsEx As String = Nothing
            If hr = VSConstants.S_OK Then
                ' The second hr test reuses this result, so a failed hierarchy lookup skips both
                ' steps. A hierarchy that isn't IVsAggregatableProject throws, and the exception
                ' is swallowed, keeping Kind.
                hr = CType(h, IVsAggregatableProject).GetAggregateProjectTypeGuids(ProjectTypeGuidsEx)
            End If
            If hr = VSConstants.S_OK Then
                ProjectTypeGuids = ProjectTypeGuidsEx.ToUpper
            End If
        Catch ex As Exception
        End Try
        Return ProjectTypeGuids
    End Function
    'Return true if it's a web project.
    Friend Function IsWebProject(ByVal DTEProject As EnvDTE.Project) As Boolean
        Dim ProjectTypeGuids As String
        ProjectTypeGuids = GetProjectTypeGuids(DTEProject)
        ' The list may hold several GUIDs, so either literal appearing anywhere in it yields True.
        If ProjectTypeGuids.Contains("{E24C65DC-7377-472B-9ABA-BC803B73C61A}") Then
            Return True
        End If
        If ProjectTypeGuids.Contains("{349C5851-65DF-11DA-9384-00065B846F21}") Then
            Return True
        End If
        Return False
    End Function
    'Returns a running document info or null if document not in the table.
    Private Function GetDocumentInfo(ByVal rdt As IVsRunningDocumentTable, ByVal docCookie As UInteger) As RunningDocumentInfo
        Dim Rdi As New RunningDocumentInfo
        Dim DocData As IntPtr
        ' Fills the fields of Rdi in place; on failure the caller still gets Rdi with default
        ' field values.
        Dim hr As Integer = rdt.GetDocumentInfo(docCookie, Rdi.Flags, Rdi.ReadLocks, Rdi.EditLocks, Rdi.Moniker, Rdi.Hierarchy, Rdi.ItemId, DocData)
        If hr = VSConstants.S_OK Then
            Try
                If DocData <> IntPtr.Zero Then
                    ' The RCW takes its own reference, so the raw DocData pointer is released in
                    ' Finally whether or not wrapping succeeds.
                    Rdi.DocData = Runtime.InteropServices.Marshal.GetObjectForIUnknown(DocData)
                End If
            Finally
                If DocData <> IntPtr.Zero Then
                    Runtime.InteropServices.Marshal.Release(DocData)
                End If
            End Try
        End If
        Return Rdi
    End Function
    'Create a Solution Items folder
    Public Function CreateSolutionItemsFolder() As EnvDTE.Project
        'Could also use vsprojectkind_SolutionFolder
        Dim vssolution As IVsSolution = TryCast(GlobalService.ServiceProvider.GetService(GetType(SVsSolution)), IVsSolution)
        Dim newFolder As IntPtr = IntPtr.Zero
        Dim solutionFolderGUID As Guid = New Guid("2150E333-8FDC-42a3-9474-1A3956D46DE8")
        Dim Iid As Guid = GetType(IVsHierarchy).GUID
        ' ThrowOnFailure turns a failing HRESULT into an exception, so the code below runs only
        ' when the folder was created.
        Microsoft.VisualStudio.ErrorHandler.ThrowOnFailure(vssolution.CreateProject(solutionFolderGUID, Nothing, Nothing, "Solution Items", 0, Iid, newFolder))
        Dim hierarchy As IVsHierarchy
        Try
            ' As with DocData, the wrapper holds the object alive, and the pointer from
            ' CreateProject is released afterwards.
            hierarchy = DirectCast(System.Runtime.InteropServices.Marshal.GetObjectForIUnknown(newFolder), IVsHierarchy)
        Finally
            If newFolder <> IntPtr.Zero Then
                System.Runtime.InteropServices.Marshal.Release(newFolder)
            End If
        End Try
        Const VSITEMID_ROOT As UInteger = &HFFFFFFFEUI
        Dim objextern As Object = Nothing
        ' Reads the automation object of the root node; TryCast returns Nothing when it is not an
        ' EnvDTE.Project.
        Microsoft.VisualStudio.ErrorHandler.ThrowOnFailure(hierarchy.GetProperty(VSITEMID_ROOT, __VSHPROPID.VSHPROPID_ExtObject, objextern))
        Dim project As EnvDTE.Project = TryCast(objextern, EnvDTE.Project)
        Return project
    End Function
    Public Function IsCPSProject(ByVal DTEProject As EnvDTE.Project) As Boolean
        Dim vssolution As IVsSolution = TryCast(GlobalService.ServiceProvider.GetService(GetType(SVsSolution)), IVsSolution)
        Dim h As IVsHierarchy = Nothing
        Dim LngResult As Integer = vssolution.GetProjectOfUniqueName(DTEProject.UniqueName, h)
        ' Answers whether the hierarchy found for the project's unique name matches the capability
        ' expression "CPS".
        Return PackageUtilities.IsCapabilityMatch(h, "CPS")
    End Function
End Module
