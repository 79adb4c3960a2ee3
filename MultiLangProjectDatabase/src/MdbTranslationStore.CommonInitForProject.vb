' Sets up a translation store, a DataSet, for a Visual Studio project. It is backed either by an
' Access database opened through OLE DB or by an XML file read into the dataset, chosen by the
' file's extension. A missing file forces creation: a template database is copied, or the empty
' dataset is written as XML, and the new file is added to the project. Once initialised, a repeat
' call only checks that the same file name is given. InternalWriteXmlAsync saves the dataset under
' a lock and reports failures instead of throwing.
#Region ". . . imports"

Imports System.Data.OleDb
Imports System.IO
Imports MultiLangCommon
Imports MultiLangServices
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop

#End Region

Partial Public Class MdbTranslationStore
    Inherits DataSet
    Implements ITranslationStore
    Implements IProjectInfo

#Region ". . . Initialise and Dispose"

    ''' <summary>
    ''' This method contains the common initialisation code used by
    ''' the InitForProjectAsync methods.
    ''' </summary>
    Private Async Function CommonInitForProjectAsync(Project As EnvDTE.Project,
                                                     CreateNewStore As Boolean,
                                                     AdditionalInfo As String) As Task(Of Boolean)
        ' VB does not allow Await inside a Catch block, so any exception is kept here and the
        ' async error dialog is shown after the Try ends.
        Dim exc As Exception = Nothing
        Try

            ' Starts as OK so that opening an existing Access file without creating it still
            ' reaches the open step below.
            Dim dr As DialogResult = DialogResult.OK
            ' If the dataset has already been initialised, check that
            ' it is initialised to the same project and simply return
            ' a boolean indicating success.
            If mInitialised Then
                ' A second call with a different file is refused with False; the same file returns
                ' True without reopening anything.
                If mMdbFileName <> AdditionalInfo Then

                    Await ErrorMessageService.ShowMessageAsync(
                        $"Inconsistent file name provided for IProjectInfo {AdditionalInfo} and ITranslationStore {mMdbFileName}",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Error,
                        MessageBoxDefaultButton.Button1)

                    Return False
                Else

                    Return True
                End If
            End If

            mMdbFileName = AdditionalInfo

            ' The comparison ignores case, so "Strings.XML" selects XML mode, while "Strings.mdb"
            ' or any other extension selects the Access database.
            If Path.GetExtension(mMdbFileName).ToLower = ".xml" Then
                mStorageMode = enumStorageMode.XML
            Else
                mStorageMode = enumStorageMode.AccessDatabase
            End If

            ' A missing file turns an open request into a create request, so both storage branches
            ' below handle a brand-new file.
            If Not CreateNewStore AndAlso Not File.Exists(mMdbFileName) Then
                CreateNewStore = True

            End If

            If mStorageMode = enumStorageMode.AccessDatabase Then

                If CreateNewStore Then

                    Dim template As New TemplateFiles
                    Directory.CreateDirectory(Path.GetDirectoryName(mMdbFileName))
                    '
                    ' Handle situation where the database already exists.
                    '
                    If File.Exists(mMdbFileName) Then
                        ' An existing file is reused rather than overwritten; dr stays OK, so it
                        ' is still added to the project.
                        _log.Log($"Project database file {mMdbFileName} already exists. This file will be added to the project.")
                        Await ErrorMessageService.ShowMessageAsync(
                            "Project Database File" & vbNewLine &
                            mMdbFileName & vbNewLine &
                            "already exists." & vbNewLine &
                            "This file will be used.",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information,
                            MessageBoxDefaultButton.Button1)

                        dr = DialogResult.OK
                    Else

                        ' Without the template nothing is created; dr becomes Cancel, which skips
                        ' adding to the project and makes the method return False.
                        If Not File.Exists(template.PdbTemplate) Then
                            _log.Log($"Template database does not exist: {template.PdbTemplate}")
                            Await ErrorMessageService.ShowMessageAsync(
                                "Project Database Template" & vbNewLine &
                                template.PdbTemplate & vbNewLine &
                                "does not exist." & vbNewLine &
                                "The path to this file can be configured in the set-up dialog.",
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Information,
                                MessageBoxDefaultButton.Button1)

                            dr = DialogResult.Cancel
                        Else
                            _log.Log($"Copying template database")
                            _log.Log($"From: {template.PdbTemplate}")
                            _log.Log($"To:   {mMdbFileName}")
                            ' Copies without overwrite; the target was just checked to be absent.
                            File.Copy(template.PdbTemplate, mMdbFileName)

                            dr = DialogResult.OK
                        End If
                    End If
                    '
                    ' Add the database file to the project.
                    '
                    If dr = DialogResult.OK Then
                        _log.Log($"Adding file to project: {mMdbFileName}")
                        Dim NewProjectItem = Project.ProjectItems.AddFromFile(mMdbFileName)
                        ' Failures setting these item properties are ignored, so the file stays in
                        ' the project even if the project type rejects a property.
                        Try
                            NewProjectItem.Properties.Item("BuildAction").Value = VSLangProj.prjBuildAction.prjBuildActionNone
                            NewProjectItem.Properties.Item("ItemType").Value = "AdditionalFiles"
                            NewProjectItem.Properties.Item("CustomTool").Value = ""
                            NewProjectItem.Properties.Item("CustomToolNamespace").Value = ""
                        Catch ex As Exception

                        End Try
                    End If
                End If

                ' Only the create path can change dr; when an existing file is opened, dr is still
                ' OK here.
                If dr <> DialogResult.OK Then
                    Return False
                End If

                '
                ' The database file is now set-up as required.
                ' Now check whether it is read-only.
                '
                mPdbReadOnly = (File.GetAttributes(mMdbFileName) And FileAttributes.ReadOnly) <> 0

                If mPdbReadOnly Then
                    _log.Log("Project database is read-only")

                    Await ErrorMessageService.ShowMessageAsync(
                        "Project database is read only." & vbNewLine &
                        "Please remove the write protection and then select the project again.",
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information,
                        MessageBoxDefaultButton.Button1)
                    ' A read-only file is still opened, through a separate connection string; the
                    ' message only tells the user why edits are unavailable.
                    mConnectionString = MakeReadOnlyAccessConnectionString(mMdbFileName)
                Else
                    mConnectionString = MakeAccessConnectionString(mMdbFileName)
                End If
                '
                ' Now open the database
                '
                ' If the stored database has a read-only attribute set, this will be respected.
                '
                mPdbAdoNetConnection = New OleDbConnection(mConnectionString)
                mPdbAdoNetConnection.Open()

                ' Set only after Open succeeds; if Open throws, the flag stays False and a later
                ' call can retry initialisation.
                mInitialised = True

                ' Only writable databases get the version check.
                If Not mPdbReadOnly Then
                    CheckDatabaseVersion()
                End If
            Else

                '
                ' Set a local read-only flag from the file attributes.
                ' The xml database can be used even if the file is read-only.
                '
                If File.Exists(mMdbFileName) Then
                    ' When the file does not exist, mPdbReadOnly keeps whatever value it already
                    ' had.
                    mPdbReadOnly = (File.GetAttributes(mMdbFileName) And FileAttributes.ReadOnly) <> 0
                End If
                Dim cex As ConstraintException
                Dim fExceptionOccured As Boolean = False

                Try

                    If CreateNewStore Then
                        Directory.CreateDirectory(Path.GetDirectoryName(mMdbFileName))
                        ' CreateNewStore may be True while the file exists (the caller asked to
                        ' create); its contents are then read, not overwritten.
                        If Not File.Exists(mMdbFileName) Then
                            ' InternalWriteXmlAsync reports its own errors and does not rethrow,
                            ' so execution continues to the add-to-project step.
                            Await InternalWriteXmlAsync()
                        Else
                            ReadXml(mMdbFileName)
                        End If

                        _log.Log($"Adding file to project: {mMdbFileName}")
                        Dim NewProjectItem = Project.ProjectItems.AddFromFile(mMdbFileName)
                        Try
                            NewProjectItem.Properties.Item("BuildAction").Value = VSLangProj.prjBuildAction.prjBuildActionNone
                            NewProjectItem.Properties.Item("ItemType").Value = "AdditionalFiles"
                            NewProjectItem.Properties.Item("CustomTool").Value = ""
                            NewProjectItem.Properties.Item("CustomToolNamespace").Value = ""
                        Catch ex As Exception

                        End Try
                    Else
                        ReadXml(mMdbFileName)
                    End If
                Catch ex As ConstraintException
                    ' Only constraint violations are caught here; other exceptions reach the outer
                    ' handler. A violation from ReadXml in the create path also skips adding the
                    ' file to the project.
                    cex = ex
                    fExceptionOccured = True
                End Try
                If fExceptionOccured Then

                    ' Awaited outside the Catch block, since VB does not allow Await there.
                    Await FixConstraintsAsync()
                End If
                '
                ' Check the ID numbers are properly configured.
                '
                GeneralIds.StringIDColumn.AutoIncrementStep = 1
                ' The next StringID continues after the highest loaded one. With an empty table
                ' the seed is 1. If the maximum StringID is 41, the seed becomes 42; Compute
                ' returns an Object, hence the late-bound +1 and CLng.
                If GeneralIds.Rows.Count = 0 Then
                    GeneralIds.StringIDColumn.AutoIncrementSeed = 1
                Else
                    GeneralIds.StringIDColumn.AutoIncrementSeed = CLng(GeneralIds.Compute("Max(StringID)", String.Empty) + 1)
                End If

                mInitialised = True

            End If
            ' Both storage branches end here after setting mInitialised.
            Return True

        Catch ex As Exception

            exc = ex

        End Try
        ' Any unexpected failure, including a failed OLE DB Open, is shown in an error dialog, and
        ' the method returns False.
        If exc IsNot Nothing Then

            Await ErrorMessageService.ShowErrorDialogAsync(exc, "Unhandled reading dataset")

        End If
        Return False
    End Function

#End Region

#Region ". . . メソッド"

    ''' <summary>
    ''' Serialises the whole dataset to mMdbFileName. The write happens under _lock, so it cannot
    ''' overlap other code holding the same lock.
    ''' </summary>
    Private Async Function InternalWriteXmlAsync() As Task

        ' The exception is captured and reported after the Try, because Await cannot appear in a
        ' Catch block.
        Dim exc As Exception = Nothing
        Try

            SyncLock _lock
                WriteXml(mMdbFileName)

            End SyncLock

        Catch ex As Exception
            exc = ex
        End Try

        ' An access-denied error, such as writing to a read-only file, gets a plain message with
        ' its type and text. Any other error gets the full error dialog. Neither case rethrows, so
        ' callers cannot tell whether the save succeeded.
        If TypeOf exc Is UnauthorizedAccessException Then
            Await ErrorMessageService.ShowMessageAsync(
                    $"{exc.GetType.ToString}{vbCrLf}{exc.Message}")

        ElseIf Not exc Is Nothing Then

            Await ErrorMessageService.ShowErrorDialogAsync(exc, "Error saving XML project database")

        End If

    End Function

#End Region

End Class
