Imports EnvDTE

Friend Module modDteUtil

    ''' <summary>
    ''' If file is under source control, attempt to check it out.
    ''' </summary>
    ''' <param name="Filename">The file to check.</param>
    Friend Sub CheckOutFile(VisStudioDTE As DTE, Filename As String)
        Try
            ' Any failure is logged and swallowed, so the file may stay checked in.
            Dim Source As SourceControl = VisStudioDTE.SourceControl

            If Source.IsItemUnderSCC(Filename) Then
                ' Items already checked out are not checked out again.
                If Not Source.IsItemCheckedOut(Filename) Then
                    MultiLangServices.LoggingService.GetService().Log("Checking out file: " & Filename)
                    Source.CheckOutItem(Filename)
                End If
            End If
        Catch ex As Exception
            MultiLangServices.LoggingService.GetService().Log("Exception checking out file {0}", Filename)
        End Try
    End Sub

    ''' <summary>
    ''' Jet 4.0 with the default Admin user and an empty password. Locking Mode=1 asks for
    ''' record-level locking, and Share Deny None lets other processes open the file at the same
    ''' time.
    ''' </summary>
    Friend Function MakeAccessConnectionString(ByVal MdbFile As String) As String
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Password="""";User ID=Admin;Data Source=" & MdbFile &
               ";Jet OLEDB:Database Locking Mode=1;Mode=Share Deny None"
    End Function

    ''' <summary>
    ''' Mode=Read opens the Access file without write access, with no locking options.
    ''' </summary>
    Friend Function MakeReadOnlyAccessConnectionString(ByVal MdbFile As String) As String
        Return "Provider=Microsoft.Jet.OLEDB.4.0;Password="""";User ID=Admin;Data Source=" & MdbFile & ";Mode=Read"
    End Function

End Module
