' Stores control properties and translations for a project in a SQL Server Compact database,
' behind async interface methods whose work runs synchronously before they return.
' InitForProjectAsync runs the common initialisation, creates three table adapters on the shared
' connection mPdbAdoNetConnection, and loads GeneralAttributes and IgnoredModules into memory. The
' property methods use mAdapterProperties, which is created there. AddPropertyAsync inserts or
' updates one property row and returns its proxy, SavePropertyAsync writes such a proxy's row
' back, and the Remove methods run direct DELETE commands on the same connection.
Imports System.Data.SqlServerCe

Imports EnvDTE

Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangServices

Partial Public Class PdbSqlCompact
    Inherits System.Data.DataSet
    Implements ITranslationStore, IProjectInfo

#Region " ITranslationStore (Interface Members) "

    Private Async Function RemoveTranslationAsync(Translation As ITranslation) As Threading.Tasks.Task(Of Boolean) Implements ITranslationStore.RemoveTranslationAsync

        Await System.Threading.Tasks.Task.CompletedTask ' FUDGE to prevent async warning

        ' Only rows matching both the string ID and the IETF tag are deleted. An exception from
        ' the adapter faults the returned task rather than producing False.
        mAdapterGeneralTexts.DeleteForStringIDAndIetfTag(Translation.ID, Translation.IetfTag)

        Return True ' Assume everything always OK

    End Function

    Private Async Function TransferAsync(Destination As ILanguage, Source As ILanguage) As Threading.Tasks.Task(Of Boolean) Implements ITranslationStore.TransferAsync

        Await System.Threading.Tasks.Task.CompletedTask ' FUDGE to prevent async warning

        ' Destination is passed before Source, following the adapter method's parameter order.
        mAdapterGeneralTexts.SwitchLanguage(Destination.IetfTag, Source.IetfTag)

        Return True

    End Function


#End Region
#Region " IProjectInfo (Interface Members) "

    ''' <summary>
    ''' Initialise a project store
    ''' </summary>
    ''' <param name="Project">The project to which this store belongs.</param>
    ''' <param name="CreateNewStore">Whether to create a new store, even if an existing one is found</param>
    ''' <param name="AdditionalInfo">Some additional info to uniquely identify the project-info (if required, otherwise NULL)</param>
    Private Async Function InitForProjectAsync(Project As Project, CreateNewStore As Boolean, AdditionalInfo As String) As Threading.Tasks.Task(Of Boolean) Implements IProjectInfo.InitForProjectAsync

        ' The exception is kept in a variable because Visual Basic does not allow Await inside a
        ' Catch block, so the error dialog is awaited after the Try.
        Dim AnyErrors As Boolean = False
        Dim ErrorException As Exception = Nothing

        Try

            mBulkUpdatePI_Counter = 1

            ' AnyErrors carries the common initialisation's result; an exception anywhere in the
            ' Try replaces it with False at the end.
            AnyErrors = Await Me.CommonInitForProjectAsync(Project, CreateNewStore, AdditionalInfo)

            ' .. and initialise the table-adapters

            mAdapterAttributes = New PdbSqlCompactTableAdapters.GeneralAttributesTableAdapter
            mAdapterProperties = New PdbSqlCompactTableAdapters.PropertiesTableAdapter
            mAdapterIgnoredModules = New PdbSqlCompactTableAdapters.IgnoredModulesTableAdapter

            mAdapterAttributes.Connection = mPdbAdoNetConnection
            mAdapterProperties.Connection = mPdbAdoNetConnection
            mAdapterIgnoredModules.Connection = mPdbAdoNetConnection

            ' Only these two tables are filled up front; properties are queried per call instead.
            mAdapterAttributes.Fill(GeneralAttributes)
            mAdapterIgnoredModules.Fill(IgnoredModules)

        Catch exh As Exception

            ErrorException = exh

        End Try

        If ErrorException IsNot Nothing Then

            ' Display the error, and assume that the problem is non-fatal ..

            Await ErrorMessageService.ShowErrorDialogAsync(ErrorException, "Error initialising project-info store")
            ' A reported exception is turned into a False result.
            AnyErrors = False

        End If

        Return AnyErrors

    End Function

    Private Async Function AddPropertyAsync(Component As String, Name As String, StringID As Integer,
                                            Selected As Boolean, ResourceName As String, Hidden As Boolean) As Threading.Tasks.Task(Of IControlProperty) Implements IProjectInfo.AddPropertyAsync

        Await System.Threading.Tasks.Task.CompletedTask ' FUDGE to prevent async warning

        Dim SIDrow = GetGeneralIDsRowByStringID(StringID)

        ' The query returns a fresh table for this component and name, so zero rows means the
        ' property is new and must be inserted.
        Dim Properties = mAdapterProperties.GetDataByComponentNameAndPropertyName(Component, Name)

        Dim Prow As PropertiesRow = Nothing

        If Properties.Count = 0 Then

            Prow = Properties.AddPropertiesRow(Component, Name, SIDrow, Selected, ResourceName, Hidden)

        Else

            ' An existing property keeps its first row; only Selected, ResourceName and Hidden are
            ' overwritten here, and StringID is set below.
            Prow = CType(Properties.Rows(0), PropertiesRow)

            Prow.Selected = Selected
            Prow.ResourceName = ResourceName
            Prow.Hidden = Hidden

        End If

        ' -1 means no string. Any other ID must exist in GeneralIDs, otherwise it is logged and
        ' stored as NULL, e.g. StringID 42 with no GeneralIDs row leaves the column NULL.
        If StringID = -1 Then
            Prow.SetStringIDNull()
        Else
            If mAdapterGeneralIDs.GetDataByStringID(StringID).Count = 0 Then
                _log.Log("StringID {0} not found in GeneralIDs DataTable in function AddProperty().", StringID)
                Prow.SetStringIDNull() ' NULL = MISSING
            Else
                Prow.StringID = StringID
            End If
        End If

        ' An empty or missing resource name is stored as NULL rather than as an empty string.
        If ResourceName.IsNullOrEmpty Then
            Prow.SetResourceNameNull()
        End If

        ' Every added or updated property is marked as detected.
        Prow.Detected = True

        ' The single row is written straight away, as an insert or an update according to its row
        ' state.
        mAdapterProperties.Update(Prow)

        Return Prow.Proxy

    End Function

    Private Async Function SavePropertyAsync(ControlProperty As IControlProperty) As Threading.Tasks.Task Implements IProjectInfo.SavePropertyAsync

        Await System.Threading.Tasks.Task.CompletedTask ' FUDGE to prevent async warning

        If mPdbReadOnly Then
            _log.Log("Not storing StringID for property in read only database")
            Return
        End If

        ' Only PropertyProxy instances, as returned by AddPropertyAsync, can be saved; any other
        ' implementation is ignored.
        Dim Pr0 = TryCast(ControlProperty, PropertyProxy)

        If Pr0 IsNot Nothing Then

            mAdapterProperties.Update(Pr0.PropertyRow)

        End If

    End Function

    Private Async Function SavePropertiesAsync() As Threading.Tasks.Task Implements IProjectInfo.SavePropertiesAsync

        ' AddPropertyAsync already writes each row, so there is nothing left to flush here.
        Await System.Threading.Tasks.Task.CompletedTask ' FUDGE to prevent async warning

        ' Save any properties following a bulk-add

    End Function

    Private Async Function RemovePropertiesAsync(Component As String, ControlName As String) As Threading.Tasks.Task Implements IProjectInfo.RemovePropertiesAsync

        Await System.Threading.Tasks.Task.CompletedTask ' FUDGE to prevent async warning

        ' Deletes every property named as ControlName followed by a dot. For "btnOK" the pattern
        ' is "btnOK.%", matching "btnOK.Text" but not "btnOK2.Text". LIKE wildcards in the name
        ' are escaped with a backslash, so "my_ctl" becomes "my\_ctl.%" and the underscore is
        ' matched literally.
        Using Cmd = New SqlCeCommand("DELETE FROM PROPERTIES WHERE Component = @Component AND Name LIKE @Name ESCAPE '\'", mPdbAdoNetConnection)
        Cmd.Parameters.AddWithValue("@Component", If(Component, String.Empty))
        Cmd.Parameters.AddWithValue("@Name", If(ControlName, String.Empty).Replace("\", "\\").Replace("%", "\%").Replace("_", "\_").Replace("[", "\[") & ".%")

        Cmd.ExecuteNonQuery()
        End Using

    End Function

    Private Async Function RemoveSinglePropertyAsync(Component As String, ControlName As String) As Threading.Tasks.Task Implements IProjectInfo.RemoveSinglePropertyAsync

        Await System.Threading.Tasks.Task.CompletedTask ' FUDGE to prevent async warning

        ' Unlike RemovePropertiesAsync, this matches only the exact name; a null name becomes an
        ' empty string.
        Using Cmd = New SqlCeCommand("DELETE FROM PROPERTIES WHERE Component = @Component AND Name = @Name", mPdbAdoNetConnection)
        Cmd.Parameters.AddWithValue("@Component", If(Component, String.Empty))
        Cmd.Parameters.AddWithValue("@Name", If(ControlName, String.Empty))

        Cmd.ExecuteNonQuery()
        End Using

    End Function

    Private Async Function RemoveComponentAsync(Component As String) As Threading.Tasks.Task Implements IProjectInfo.RemoveComponentAsync

        Await System.Threading.Tasks.Task.CompletedTask ' FUDGE to prevent async warning

        ' Deletes all property rows of the component, whatever their names.
        Using Cmd = New SqlCeCommand("DELETE FROM PROPERTIES WHERE Component = @Component", mPdbAdoNetConnection)
        Cmd.Parameters.AddWithValue("@Component", If(Component, String.Empty))

        Cmd.ExecuteNonQuery()
        End Using

    End Function

#End Region

End Class
