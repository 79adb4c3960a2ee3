Imports MultiLangBase

Partial Public Class PdbXml_ProjectInfo
    Inherits Global.System.Data.DataSet
    Implements IProjectInfo

    Private Async Function InitForProjectAsync(ByVal Project As EnvDTE.Project, ByVal CreateNewStore As Boolean, ByVal AdditionalInfo As String) As System.Threading.Tasks.Task(Of Boolean) Implements IProjectInfo.InitForProjectAsync
        Dim Result As Boolean = False
        Dim InitException As Exception = Nothing

        Try
            mBulkUpdatePI_Counter = 1

            mXmlFileName = AdditionalInfo

            'Enforce CreateNewStore is no existent store is present
            If (Not CreateNewStore) AndAlso (Not System.IO.File.Exists(mXmlFileName)) Then CreateNewStore = True

            'Read only?
            If System.IO.File.Exists(mXmlFileName) Then mPdbReadOnly = ((IO.File.GetAttributes(mXmlFileName) And IO.FileAttributes.ReadOnly) <> 0)

            Dim FixCstr As Boolean = False

            Try
                If CreateNewStore Then
                    System.IO.Directory.CreateDirectory(System.IO.Path.GetDirectoryName(mXmlFileName))
                    If System.IO.File.Exists(mXmlFileName) Then
                        Me.ReadXml(mXmlFileName)
                    Else
                        Await Me.InternalWriteXmlAsync()
                    End If
                    _log.Log("Adding file to project: " & mXmlFileName)
                    Project.ProjectItems.AddFromFile(mXmlFileName)
                Else
                    Me.ReadXml(mXmlFileName)
                End If
            Catch CstrEx As Data.ConstraintException
                FixCstr = True
            End Try

            'Try to recover from otherwise corrupt data
            If FixCstr Then Await Me.FixConstraintsAsync()

            Result = True
        Catch ex As Exception
            InitException = ex
        End Try

        If InitException IsNot Nothing Then
            Await MultiLangServices.ErrorMessageService.ShowErrorDialogAsync(InitException, "Error initialising project-info store")
            Result = False
        End If

        Return Result

    End Function

    Private Async Function AddPropertyAsync(ByVal Component As String, ByVal Name As String, ByVal StringID As Integer, ByVal Selected As Boolean, ByVal ResourceName As String, ByVal Hidden As Boolean) As Threading.Tasks.Task(Of IControlProperty) Implements IProjectInfo.AddPropertyAsync
        Dim RowProperty As PropertiesRow
        RowProperty = Me.Properties.FindByComponentName(Component, Name)
        If Not RowProperty Is Nothing Then
            RowProperty.StringID = StringID
            RowProperty.Selected = Selected
            RowProperty.ResourceName = ResourceName
            RowProperty.Hidden = Hidden
        Else
            RowProperty = Me.Properties.AddPropertiesRow(Component, Name, StringID, Selected, ResourceName, Hidden)
        End If

        If ResourceName.IsNullOrEmpty() Then RowProperty.SetResourceNameNull()

        RowProperty.Detected = True

        'Attention!
        'Under no circumstances we may call PreProcess from here! This would lead to a weired loop!
        Await Me.InternalWriteXmlIfNotBulkUpdateAsync()

        Return RowProperty
    End Function

    Private Async Function SavePropertyAsync(ByVal ControlProperty As IControlProperty) As System.Threading.Tasks.Task Implements IProjectInfo.SavePropertyAsync
        'This tiny piece of code answers to the question "What to do with newly detected string ids from controls?"
        'The problem is as follows:
        'In ProcessFile, we scan element trees for controls with resource name and string id.
        'Storing all new string ids persistently would not hurt but we do not need them persistent.
        'We have to assign all new ids "softly" to properties of type PdbProperty. But we did not scan for
        'these properties yet.
        'One possibility would be to store all properties as soon as they appear. Anyway we have to store
        'properties permissively before showing the property dialog. For example as soon as a control was
        'selected in the winforms designer. In any case we would have to do an InitializeProperties routine
        'to prepare all PdbProperty objects by detecting all controls in a component.
        'When  storing these objects, their CodePosition-Property is still Nothing. The reason is, that the
        'component was detected in the overly cheap scanning function FileIsRelevant. Would we call
        'ProcessFile at this stage, all position informations for all elements had to be entered to the database,
        'too, may be tens of thousands values for each controls, member calls, usages, using statements and so
        'on. In addition, the location of string declarations and resource manager definitions depend on this code,
        'but not control property values.
        'So the first possibility does not seem to be of any use, except that a need for the use of control
        'properties becomes clear. This observation leads us to the second possibility.
        'The second possibility is to store the id values which come in from detection of string ids to a temporary
        'plain old list and deal with them after the real ProcessFile run was performed and we have detected all
        'necessary information of control properties by the way.
        'Does this affect properties with not resource and without string id? These properties could be affected with
        'the next function call that is not explained with the lines above. If forms appear which now contain fewer
        'string ids than before, an old name under the same name may cause the old string id. The name of such a
        'control is likely to be the same as before.

        'Anyway, information about localisations, independant from the key/name, is not handled here. If such info
        'becomes reachable somewhere else, it can be stored in ControlProperty now.
        If mPdbReadOnly Then
            _log.Log("Not storing StringID for property in read only database")
        Else
            Await Me.InternalWriteXmlIfNotBulkUpdateAsync()
        End If

    End Function

    Private Async Function SavePropertiesAsync() As System.Threading.Tasks.Task Implements IProjectInfo.SavePropertiesAsync
        'This is used, when all undetected properties were set to detected and thus these rows have to be written.
        Await Me.InternalWriteXmlIfNotBulkUpdateAsync()
    End Function

    Private Shared Function EscapeFilterValue(ByVal Value As String) As String
        If Value Is Nothing Then Return Value
        Return Value.Replace("'", "''")
    End Function

    Private Async Function RemovePropertiesAsync(ByVal Component As String, ByVal ControlName As String) As System.Threading.Tasks.Task Implements IProjectInfo.RemovePropertiesAsync
        Dim str As String = String.Format("Component = '{0}' AND Name LIKE '{1}.%'", EscapeFilterValue(Component), EscapeFilterValue(ControlName))
        Dim rows As PropertiesRow() = CType(Me.Properties.Select(str), PropertiesRow())
        For Each r As PropertiesRow In rows
            r.Delete()
        Next
        Await Me.InternalWriteXmlIfNotBulkUpdateAsync()
    End Function

    Private Async Function RemoveSinglePropertyAsync(ByVal Component As String, ByVal ControlName As String) As System.Threading.Tasks.Task Implements IProjectInfo.RemoveSinglePropertyAsync
        Dim str As String = String.Format("Component = '{0}' AND Name = '{1}'", EscapeFilterValue(Component), EscapeFilterValue(ControlName))
        Dim rows As PropertiesRow() = CType(Me.Properties.Select(str), PropertiesRow())
        For Each r As PropertiesRow In rows
            r.Delete()
        Next
        Await Me.InternalWriteXmlIfNotBulkUpdateAsync()
    End Function

    Private Async Function RemoveComponentAsync(ByVal Component As String) As System.Threading.Tasks.Task Implements IProjectInfo.RemoveComponentAsync
        Dim str As String = String.Format("Component = '{0}'", EscapeFilterValue(Component))
        Dim rows As PropertiesRow() = CType(Me.Properties.Select(str), PropertiesRow())
        For Each r As PropertiesRow In rows
            r.Delete()
        Next
        Await Me.InternalWriteXmlIfNotBulkUpdateAsync()
    End Function

    Private Async Function SaveAttributeAsync(ByVal Name As String, ByVal TextVal As String, ByVal NumVal As Integer) As System.Threading.Tasks.Task
        Dim OldRow As GeneralAttributesRow
        OldRow = Me.GeneralAttributes.FindByName(Name)
        If OldRow Is Nothing Then
            OldRow = Me.GeneralAttributes.AddGeneralAttributesRow(Name, TextVal, NumVal)
        Else
            OldRow.TextValue = TextVal
            OldRow.NumValue = NumVal
        End If
        Await Me.InternalWriteXmlIfNotBulkUpdateAsync()
    End Function

End Class
