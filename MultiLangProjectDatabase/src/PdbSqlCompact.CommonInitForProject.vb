Imports System.Data.SqlServerCe
Imports System.IO
Imports MultiLangServices

Partial Public Class PdbSqlCompact
    Implements ITranslationStore, IProjectInfo

    ''' <summary>
    ''' Opens the .sdf file named by AdditionalInfo for both interfaces; a new store is a copy of
    ''' the template database.
    ''' </summary>
    Private Async Function CommonInitForProjectAsync(Project As EnvDTE.Project, CreateNewStore As Boolean, AdditionalInfo As String) As Task(Of Boolean)
        ' The exception is kept here so that the error dialog can be awaited after the Try block,
        ' because Visual Basic does not allow Await inside a Catch block.
        Dim exc As Exception = Nothing
        Try
            ' DlgRes works as the success flag for setup: it stays OK unless the template database
            ' is missing.
            Dim DlgRes As DialogResult = DialogResult.OK

            ' Both interfaces are served by the same object, so a second call must name the same
            ' file. It then returns True without opening a second connection.
            If mInitialised Then
                ' The match is an exact, case-sensitive string comparison, so the same path
                ' written with different casing counts as inconsistent.
                If mSdfFileName <> AdditionalInfo Then
                    Await ErrorMessageService.ShowMessageAsync($"Inconsistent file name provided for IProjectInfo {AdditionalInfo} and ITranslationStore {mSdfFileName}",
                                 MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                    Return False
                End If
                Return True
            End If

            ' The name is stored before any checks. If setup fails, mInitialised stays False, so a
            ' later call runs the full setup again and replaces this name.
            mSdfFileName = AdditionalInfo

            ' A missing file sends the call down the create path even when the caller asked to
            ' open an existing store.
            If Not CreateNewStore AndAlso Not File.Exists(mSdfFileName) Then
                CreateNewStore = True
            End If

            If CreateNewStore Then
                Dim template As New TemplateFiles
                Directory.CreateDirectory(Path.GetDirectoryName(mSdfFileName))
                ' When creation is requested but the file is already there, the existing file is
                ' kept, not overwritten, and it is still added to the project below.
                If File.Exists(mSdfFileName) Then
                    _log.Log("Project database file " & mSdfFileName & " already exists. This file will be added to the project.")
                    Await ErrorMessageService.ShowMessageAsync("Project Database File" & vbCrLf & mSdfFileName & vbCrLf & "already exists." & vbCrLf & "This file will be used.",
                                MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                ElseIf Not File.Exists(template.SdfTemplate) Then
                    _log.Log("Template database does not exist: " & template.SdfTemplate)
                    Await ErrorMessageService.ShowMessageAsync("Project Database Template" & vbCrLf & template.SdfTemplate & vbCrLf & "does not exist." & vbCrLf &
                                "The path to this file can be configured in the set-up dialog.",
                                MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    DlgRes = DialogResult.Cancel
                Else
                    _log.Log("Copying template database")
                    _log.Log("From: " & template.SdfTemplate)
                    _log.Log("To:   " & mSdfFileName)
                    File.Copy(template.SdfTemplate, mSdfFileName)
                End If

                ' Both the reused file and the freshly copied template are added to the project.
                ' Only the missing-template case skips this step.
                If DlgRes = DialogResult.OK Then
                    _log.Log("Adding file to project: " & mSdfFileName)
                    Project.ProjectItems.AddFromFile(mSdfFileName)
                End If
            End If
            If DlgRes <> DialogResult.OK Then Return False

            ' The bitwise And leaves a non-zero value only when the ReadOnly attribute bit is set.
            mPdbReadOnly = (File.GetAttributes(mSdfFileName) And FileAttributes.ReadOnly) <> 0
            If mPdbReadOnly Then
                _log.Log("Project database is read-only")
                Await ErrorMessageService.ShowMessageAsync("Project database is read only." & vbCrLf & "Please remove the write protection and then select the project again.",
                            MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                ' A read-only database is still opened, in read-only mode, so the method goes on
                ' and returns True after the warning.
                mConnectionString = "Data Source=" & mSdfFileName & ";Mode=Read Only"
            Else
                mConnectionString = "Data Source=" & mSdfFileName
            End If
            mPdbAdoNetConnection = New SqlCeConnection(mConnectionString)
            mPdbAdoNetConnection.Open()

            ' The flag is set only after Open succeeds. If Open throws, a later call repeats the
            ' whole setup.
            mInitialised = True
            ' The version check runs only on databases opened for writing.
            If Not mPdbReadOnly Then
                CheckDatabaseVersion()
            End If
            Return True
        Catch ex As Exception
            exc = ex
        End Try
        ' Every path through the Try block returns, so these lines run only after an exception was
        ' caught.
        Await ErrorMessageService.ShowErrorDialogAsync(exc, "Unhandled reading dataset")
        Return False
    End Function

    ''' <summary>
    ''' Checks the StatusHash attribute and removes online and imported translations if it is changed.
    ''' </summary>
    Public Async Function CheckHashAttributeAsync() As Task Implements ITranslationStore.CheckHashAttributeAsync
        ' Licensed installations skip the hash check entirely.
        If Not LicenseService.IsLicensed Then
            If GenerateHash() <> GetStringAttribute("StatusHash", "") Then
                Await ErrorMessageService.ShowMessageAsync("Changes have been made to the translation status by editing the project database directly." & vbNewLine & vbNewLine &
                  "This is not allowed in the trial version, because it can be used to circumvent the limitations in this version." & vbNewLine & vbNewLine &
                  "All translations with the status ""imported localization"" or ""online translation"" will be removed.")
                ' Each status is passed as the integer value of its enum member, matching how
                ' Status is compared in GeneralTexts.
                Dim Cmd As New SqlCeCommand("DELETE FROM GeneralTexts WHERE Status = @Imported OR Status = @Online", mPdbAdoNetConnection)
                Cmd.Parameters.AddWithValue("@Imported", CInt(ITranslation.enumTranslationStatus.tsImportedLocalization))
                Cmd.Parameters.AddWithValue("@Online", CInt(ITranslation.enumTranslationStatus.tsOnlineTranslation))
                Cmd.ExecuteNonQuery()
                ' The hash is recomputed after the delete, so the next check compares against the
                ' cleaned data and does not fire again.
                Await SaveHashAttributeAsync()
            End If
        End If
    End Function

    Private Async Function SaveHashAttributeAsync() As Task
        If Not LicenseService.IsLicensed Then
            Await SaveAttributeAsync("StatusHash", GenerateHash(), 0)
        End If
    End Function

    Private Async Function SaveAttributeAsync(Name As String, TextVal As String, NumVal As Integer) As Task
        ' Awaiting a completed task lets this Async function compile normally while all of its
        ' work runs synchronously.
        Await Task.CompletedTask
        ' The attribute is upserted by Name: a missing row is added, and an existing row has both
        ' its text and numeric values overwritten.
        Dim oRow As GeneralAttributesRow = Me.GeneralAttributes.FindByName(Name)
        If oRow Is Nothing Then
            Me.GeneralAttributes.AddGeneralAttributesRow(Name, TextVal, NumVal)
        Else
            oRow.TextValue = TextVal
            oRow.NumValue = NumVal
        End If
        ' The adapter writes the added or changed row back to the database file.
        mAdapterAttributes.Update(Me.GeneralAttributes)
    End Function

    Private Async Function RemoveAttributeAsync(Name As String) As Task
        Await Task.CompletedTask
        Dim oRow As GeneralAttributesRow = Me.GeneralAttributes.FindByName(Name)
        If oRow IsNot Nothing Then
            ' Delete only marks the row; the following Update issues the actual delete against the
            ' database.
            oRow.Delete()
            mAdapterAttributes.Update(Me.GeneralAttributes)
        End If
    End Function

    Private Async Function SaveIgnoreModuleAsync(ModuleName As String, Ignore As Boolean) As Task
        Await Task.CompletedTask
        Dim oRow As IgnoredModulesRow = Me.IgnoredModules.FindByModuleName(ModuleName)
        ' Ignore=True adds the module only if it is absent, and Ignore=False removes it only if it
        ' is present. Update runs in every case, including when nothing changed.
        If Ignore AndAlso oRow Is Nothing Then
            Me.IgnoredModules.AddIgnoredModulesRow(ModuleName)
        ElseIf Not Ignore AndAlso oRow IsNot Nothing Then
            oRow.Delete()
        End If
        mAdapterIgnoredModules.Update(Me.IgnoredModules)
    End Function

    Private Async Function RenameComponentAsync(OldName As String, NewName As String) As Task Implements IProjectInfo.RenameComponentAsync
        For Each oRow As PropertiesRow In mAdapterProperties.GetDataByComponentName(OldName)
            ' The compare is case-insensitive, so removing any clashing property under the new
            ' component name is skipped when the names differ only in case.
            If String.Compare(OldName, NewName, True) <> 0 Then
                Await RemoveSinglePropertyAsync(NewName, oRow.Name)
            End If
            oRow.Component = NewName
            mAdapterProperties.Update(oRow)
        Next
    End Function

    Private Async Function RenameControlAsync(Component As String, OldName As String, NewName As String) As Task Implements IProjectInfo.RenameControlAsync
        For Each oRow As PropertiesRow In mAdapterProperties.GetDataByComponentName(Component)
            Dim OldFullName As String = oRow.Name
            ' The trailing dot limits the match to this control's own properties. For example, a
            ' rename of "Btn" does not touch "Btn2.Text".
            If OldFullName.StartsWith(OldName & ".") Then
                ' Only the control prefix is replaced: renaming "Button1" to "OkButton" turns
                ' "Button1.Text" into "OkButton" & ".Text" = "OkButton.Text".
                Dim NewFullName As String = NewName & OldFullName.Substring(OldName.Length)
                ' A different existing property already stored under the target name is removed
                ' first, so the renamed row does not duplicate it.
                If String.Compare(OldFullName, NewFullName, True) <> 0 Then
                    Await RemoveSinglePropertyAsync(Component, NewFullName)
                End If
                oRow.Name = NewFullName
                mAdapterProperties.Update(oRow)
            End If
        Next
    End Function

End Class
