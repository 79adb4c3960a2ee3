' Normalizes display text for comparison, inserts a keyboard accelerator marker into a string, and
' opens the shared global database connection held in gdb. The connection routine reads the
' connection mode and its file name or connection string from AddInSettings, validates them, and
' reports each problem through ErrorMessageService with localized texts from MLString. When the
' settings are usable it keeps the current gdb only if its connection string matches; otherwise it
' closes it, creates the backend class for the mode and opens it. Any path that does not end with
' an open connection leaves gdb as Nothing, so callers can test gdb before use.
Imports System.Windows.Forms
Imports MultiLangBase
Imports MultiLangServices

Module modGlobalDbUtil

    ''' <summary>
    ''' Produces a canonical form of a caption so that texts differing only in case, accelerator
    ''' markers, line breaks, tabs or spacing compare equal; Text must not be Nothing, since ToLower
    ''' is called on it directly.
    ''' </summary>
    Friend Function TrimAndRemoveDoubleSpaces(ByVal Text As String, ByVal ci As Globalization.CultureInfo) As String
        Dim len1 As Integer
        Dim len2 As Integer

        ' With no culture given, ToLower uses the current culture, so the result can differ
        ' between machines for culture-sensitive letters.
        If ci Is Nothing Then
            Text = Text.ToLower()
        Else
            Text = Text.ToLower(ci)
        End If
        ' Every ampersand is dropped, so "&File" and "Fi&le" both become "file", undoing what
        ' InsertAccelerator adds.
        Text = Text.Replace("&", "")

        ' CrLf is replaced before the single Cr and Lf so that each pair becomes one space rather
        ' than two.
        Text = Text.Replace(ControlChars.CrLf, " ")
        Text = Text.Replace(ControlChars.Cr, " ")
        Text = Text.Replace(ControlChars.Lf, " ")
        Text = Text.Replace(ControlChars.Tab, " ")

        ' Trimming happens after the line breaks and tabs have become spaces, so leading or
        ' trailing breaks are removed too.
        Text = Text.Trim()

        ' One Replace pass only halves a run of spaces, so it repeats until the length stops
        ' shrinking; for "a    b" the passes give "a  b", then "a b", then no change, which ends
        ' the loop.
        Do
            len1 = Text.Length
            Text = Text.Replace("  ", " ")
            len2 = Text.Length
        Loop Until len2 >= len1

        Return Text
    End Function

    ''' <summary>
    ''' Inserts "&amp;" before the character at the zero-based AccPos; positions outside 0 to
    ''' Length-1 return BaseString unchanged, so a marker can never be placed after the last
    ''' character.
    ''' </summary>
    Friend Function InsertAccelerator(ByVal BaseString As String, ByVal AccPos As Integer) As String
        If AccPos < 0 Then
            Return BaseString
        ElseIf AccPos >= BaseString.Length Then
            Return BaseString
        Else
            ' For "File", AccPos 0 gives "&File" and AccPos 2 gives "Fi&le"; AccPos 4 is caught
            ' above and returns "File".
            Return BaseString.Substring(0, AccPos) + "&" + BaseString.Substring(AccPos)
        End If
    End Function

    ''' <summary>
    ''' Opens, reuses or discards gdb according to the current settings; errors are reported to the
    ''' user and never rethrown, so the only result a caller sees is whether gdb is set.
    ''' </summary>
    Friend Async Function OpenGlobalDatabaseConnectionAsync() As Task
        Dim ConnectionString As String = Nothing
        Dim FileName As String
        Dim OpenFailed As Boolean

        Try
            ' The flag becomes True only when a mode's settings passed validation and
            ' ConnectionString holds the string to open; despite its name it marks the case where
            ' opening should be attempted.
            OpenFailed = False

            ' A mode not matched by any Case leaves the flag False, which later closes and clears
            ' gdb.
            Select Case AddInSettings.GlobalDBConnectionMode
                Case enumGbdConnectionMode.Access
                    Log("modGlobalDbUtil.OpenGlobalDatabaseConnection - Access Database")
                    FileName = AddInSettings.GlobalDBAccessFileName
                    ' An empty file name is reported before the file system is touched, so the
                    ' existence check below always receives a non-empty path.
                    If FileName.IsNullOrEmpty() Then
                        Await ErrorMessageService.ShowMessageAsync(MLString.ml_string(955, "Cannot open global database.") + ControlChars.CrLf +
                                                                   MLString.ml_string(958, "Database is configured to use an Access database (.mdb) file.") + ControlChars.CrLf +
                                                                   MLString.ml_string(959, "The filename is empty."),
                                                                   MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    Else
                        If Not System.IO.File.Exists(FileName) Then
                            Await ErrorMessageService.ShowMessageAsync(MLString.ml_string(955, "Cannot open global database.") + ControlChars.CrLf +
                                                                       MLString.ml_string(960, "Database is configured to use the Access database file:") + ControlChars.CrLf + FileName + ControlChars.CrLf +
                                                                       MLString.ml_string(961, "The file does not exist."),
                                                                       MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Else
                            OpenFailed = True
                            ' The file name is turned into a provider-specific connection string;
                            ' this string is also what is compared with the open gdb's
                            ' ConnectionString to decide on reuse.
                            ConnectionString = MakeAccessConnectionString(FileName)
                        End If
                    End If

                Case enumGbdConnectionMode.ConnectionString
                    Log("modGlobalDbUtil.OpenGlobalDatabaseConnection - Connection String")
                    ConnectionString = AddInSettings.GlobalDBConnectString
                    ' In this mode the configured string is used as it stands, with no file check,
                    ' so only an empty string is rejected here.
                    If ConnectionString.Length = 0 Then
                        Await ErrorMessageService.ShowMessageAsync(MLString.ml_string(955, "Cannot open global database.") + ControlChars.CrLf +
                                                                   MLString.ml_string(956, "Database is configured to use a connection string.") + ControlChars.CrLf +
                                                                   MLString.ml_string(957, "The connection string is empty."),
                                                                   MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    Else
                        OpenFailed = True
                    End If
                Case enumGbdConnectionMode.SQLServerCompact
                    Log("modGlobalDbUtil.OpenGlobalDatabaseConnection - SQL Server Compact")
                    FileName = AddInSettings.GlobalDBSQLCompactFileName
                    If FileName.IsNullOrEmpty() Then
                        Await ErrorMessageService.ShowMessageAsync(MLString.ml_string(955, "Cannot open global database.") + ControlChars.CrLf +
                                                                   MLString.ml_string(1250, "Database is configured to use an SQL Server Compact file (.sdf).") + ControlChars.CrLf +
                                                                   MLString.ml_string(959, "The filename is empty."),
                                                                   MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    Else
                        If Not System.IO.File.Exists(FileName) Then
                            Await ErrorMessageService.ShowMessageAsync(MLString.ml_string(955, "Cannot open global database.") + ControlChars.CrLf +
                                                                       MLString.ml_string(1249, "Database is configured to use the SQL Server Compact file:") + ControlChars.CrLf + FileName + ControlChars.CrLf +
                                                                       MLString.ml_string(961, "The file does not exist."),
                                                                       MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Else
                            OpenFailed = True
                            ConnectionString = MakeSQLCompactConnectionString(FileName)
                        End If
                    End If
                Case enumGbdConnectionMode.SQLite
                    Log("modGlobalDbUtil.OpenGlobalDatabaseConnection - SQLite")
                    FileName = AddInSettings.GlobalDBSQLiteFileName
                    If FileName.IsNullOrEmpty() Then
                        Await ErrorMessageService.ShowMessageAsync(MLString.ml_string(955, "Cannot open global database.") + ControlChars.CrLf +
                                                                   MLString.ml_string(3701, "Database is configured to use an SQLite file (.sdf).") + ControlChars.CrLf +
                                                                   MLString.ml_string(959, "The filename is empty."),
                                                                   MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    Else
                        If Not System.IO.File.Exists(FileName) Then
                            Await ErrorMessageService.ShowMessageAsync(MLString.ml_string(955, "Cannot open global database.") + ControlChars.CrLf +
                                                                       MLString.ml_string(3702, "Database is configured to use the SQLite file:") + ControlChars.CrLf + FileName + ControlChars.CrLf +
                                                                       MLString.ml_string(961, "The file does not exist."),
                                                                       MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Else
                            OpenFailed = True
                            ConnectionString = MakeSQLiteConnectionString(FileName)
                        End If
                    End If
            End Select

            ' Reached with True only after a successful validation; the False branch handles every
            ' reported configuration error and unmatched mode.
            If OpenFailed Then

                ' Close the global db if already open and with a 
                ' connection string different to the new one
                If gdb IsNot Nothing AndAlso gdb.ConnectionString <> ConnectionString Then
                    gdb.Close()
                    gdb = Nothing
                End If

                ' Open or reopen the global db
                If gdb Is Nothing Then
                    ' Access files and raw connection strings both go through GlobalDatabase,
                    ' while the file-based SQL Server Compact and SQLite modes get their own
                    ' classes.
                    Select Case AddInSettings.GlobalDBConnectionMode
                        Case enumGbdConnectionMode.Access, enumGbdConnectionMode.ConnectionString
                            Log("modGlobalDbUtil.OpenGlobalDatabaseConnection - before new GlobalDatabase")
                            gdb = New GlobalDatabase
                            Log("modGlobalDbUtil.OpenGlobalDatabaseConnection - before GlobalDatabase.Open")
                            gdb.Open(ConnectionString)
                            Log("modGlobalDbUtil.OpenGlobalDatabaseConnection - after GlobalDatabase.Open")
                        Case enumGbdConnectionMode.SQLServerCompact
                            Log("modGlobalDbUtil.OpenGlobalDatabaseConnection - before new GdbSqlCompact")
                            gdb = New GdbSqlCompact
                            Log("modGlobalDbUtil.OpenGlobalDatabaseConnection - before GdbSqlCompact.Open")
                            gdb.Open(ConnectionString)
                            Log("modGlobalDbUtil.OpenGlobalDatabaseConnection - after GdbSqlCompact.Open")
                        Case enumGbdConnectionMode.SQLite
                            Log("modGlobalDbUtil.OpenGlobalDatabaseConnection - before new GdbSqlite")
                            gdb = New GdbSqlite
                            Log("modGlobalDbUtil.OpenGlobalDatabaseConnection - before GdbSqlite.Open")
                            gdb.Open(ConnectionString)
                            Log("modGlobalDbUtil.OpenGlobalDatabaseConnection - after GdbSqlite.Open")
                    End Select
                End If

                ' Check whether the global db openned succesfully
                If gdb Is Nothing OrElse gdb.State <> ConnectionState.Open Then
                    ' This catches both a newly created connection that did not open and a reused
                    ' one that is no longer in the Open state; gdb is cleared so that no half-open
                    ' object stays shared.
                    gdb = Nothing
                    Select Case AddInSettings.GlobalDBConnectionMode
                        Case enumGbdConnectionMode.Access
                            ' Failure messages show the configured file name and the generated
                            ' connection string, so the user can see what was actually tried.
                            Await ErrorMessageService.ShowMessageAsync(MLString.ml_string(962, "Failed to open global database.") + ControlChars.CrLf +
                                                                       MLString.ml_string(960, "Database is configured to use the Access database file:") + ControlChars.CrLf + AddInSettings.GlobalDBAccessFileName + ControlChars.CrLf +
                                                                       MLString.ml_string(964, "The connection string used was:") + ControlChars.CrLf + ConnectionString,
                                                                       MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Case enumGbdConnectionMode.ConnectionString
                            Await ErrorMessageService.ShowMessageAsync(MLString.ml_string(962, "Failed to open global database.") + ControlChars.CrLf +
                                                                       MLString.ml_string(963, "Database is configured to use the connection string:") + ControlChars.CrLf + ConnectionString,
                                                                       MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Case enumGbdConnectionMode.SQLServerCompact
                            Await ErrorMessageService.ShowMessageAsync(MLString.ml_string(962, "Failed to open global database.") + ControlChars.CrLf +
                                                                       MLString.ml_string(1249, "Database is configured to use the SQL Server Compact file:") + ControlChars.CrLf + AddInSettings.GlobalDBSQLCompactFileName + ControlChars.CrLf +
                                                                       MLString.ml_string(964, "The connection string used was:") + ControlChars.CrLf + ConnectionString,
                                                                       MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                        Case enumGbdConnectionMode.SQLite
                            Await ErrorMessageService.ShowMessageAsync(MLString.ml_string(962, "Failed to open global database.") + ControlChars.CrLf +
                                                                       MLString.ml_string(3702, "Database is configured to use the SQLite file:") + ControlChars.CrLf + AddInSettings.GlobalDBSQLiteFileName + ControlChars.CrLf +
                                                                       MLString.ml_string(964, "The connection string used was:") + ControlChars.CrLf + ConnectionString,
                                                                       MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    End Select
                End If
            Else
                ' Close the the global db (if open)
                If gdb IsNot Nothing Then
                    gdb.Close()
                End If
                ' gdb is cleared even when it was already Nothing, so after a configuration error
                ' no previous connection remains in use.
                gdb = Nothing
            End If
        Catch ex As Exception
            ' Exceptions from any step, including creating or opening the connection and showing a
            ' message, leave gdb as Nothing and are shown in a dialog instead of reaching the
            ' caller.
            gdb = Nothing
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Function

End Module
