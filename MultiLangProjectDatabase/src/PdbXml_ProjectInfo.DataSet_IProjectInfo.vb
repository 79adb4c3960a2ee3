Option Strict Off
Option Explicit On

Imports EnvDTE

'''<summary>
'''Represents a strongly typed in-memory cache of the project information (control properties,
'''general attributes and ignored modules), stored in the project's XML file.
'''</summary>
<Global.System.Serializable(), _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"), _
 Global.System.ComponentModel.ToolboxItem(True), _
 Global.System.Xml.Serialization.XmlRootAttribute("PdbXml_ProjectInfo")> _
Partial Public Class PdbXml_ProjectInfo
    Inherits Global.System.Data.DataSet
    Implements IProjectInfo

    ''' <summary>
    ''' Typed reference to the Properties table. InitClass sets it when the dataset is built, and
    ''' InitVars sets it again by table name after Clone, so it refers to the tables of this
    ''' instance.
    ''' </summary>
    Private tableProperties As PropertiesDataTable

    Private tableGeneralAttributes As GeneralAttributesDataTable

    Private tableIgnoredModules As IgnoredModulesDataTable

    ''' <summary>
    ''' Path of the XML store. TryCheckOut uses it for the checkout and to read the file's read-only
    ''' attribute, and InternalWriteXmlAsync uses it as the save target.
    ''' </summary>
    Private mXmlFileName As String

    ''' <summary>
    ''' Exposed through IsReadOnly. It changes only when TryCheckOut reads the file attributes.
    ''' </summary>
    Private mPdbReadOnly As Boolean = False       'TRUE if Xml storage is read only

    Private mCheckOutAttempted As Boolean = False 'TRUE after a file checkout was attempted (only once)

    ''' <summary>
    ''' Depth of nested bulk updates. While it is above zero, InternalWriteXmlIfNotBulkUpdateAsync
    ''' skips saving. For example, two IncrementBulkUpdate calls followed by two
    ''' DecrementBulkUpdateAsync calls leave the count at 1 after the first decrement, with no
    ''' write, and at 0 after the second, which writes once.
    ''' </summary>
    Private mBulkUpdatePI_Counter As Integer = 0

    Private _log As MultiLangServices.LoggingService = MultiLangServices.LoggingService.GetService()

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")> _
    Public Sub New()
        MyBase.New()
        ' BeginInit and EndInit bracket the table setup in InitClass, so the dataset is
        ' initialised as one unit.
        Me.BeginInit()
        Me.InitClass()
        Me.EndInit()
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.ComponentModel.Browsable(False), _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property Properties() As PropertiesDataTable
        Get
            Return Me.tableProperties
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.ComponentModel.Browsable(False), _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property GeneralAttributes() As GeneralAttributesDataTable
        Get
            Return Me.tableGeneralAttributes
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.ComponentModel.Browsable(False), _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)> _
    Public ReadOnly Property IgnoredModules() As IgnoredModulesDataTable
        Get
            Return Me.tableIgnoredModules
        End Get
    End Property

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Public Overrides Function Clone() As Global.System.Data.DataSet
        ' The clone has its own Tables collection. InitVars re-reads the typed table fields from
        ' it by name, so the clone's accessors do not point at this instance's tables.
        Dim cln As PdbXml_ProjectInfo = CType(MyBase.Clone, PdbXml_ProjectInfo)
        cln.InitVars()
        Return cln
    End Function

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Sub InitVars()
        ' Tables are looked up by the names InitClass gives them. A missing table leaves the field
        ' Nothing and skips its InitVars.
        Me.tableProperties = CType(MyBase.Tables("Properties"), PropertiesDataTable)
        If (Not (Me.tableProperties) Is Nothing) Then
            Me.tableProperties.InitVars()
        End If
        Me.tableGeneralAttributes = CType(MyBase.Tables("GeneralAttributes"), GeneralAttributesDataTable)
        If (Not (Me.tableGeneralAttributes) Is Nothing) Then
            Me.tableGeneralAttributes.InitVars()
        End If
        Me.tableIgnoredModules = CType(MyBase.Tables("IgnoredModules"), IgnoredModulesDataTable)
        If (Not (Me.tableIgnoredModules) Is Nothing) Then
            Me.tableIgnoredModules.InitVars()
        End If
    End Sub

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Private Sub InitClass()
        Me.DataSetName = "PdbXml_ProjectInfo"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/PdbXml_ProjectInfo.xsd"
        ' With constraints enforced, adding a row with a duplicate key throws a
        ' ConstraintException instead of storing the row.
        Me.EnforceConstraints = True
        Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
        Me.tableProperties = New PropertiesDataTable()
        MyBase.Tables.Add(Me.tableProperties)
        Me.tableGeneralAttributes = New GeneralAttributesDataTable()
        MyBase.Tables.Add(Me.tableGeneralAttributes)
        Me.tableIgnoredModules = New IgnoredModulesDataTable()
        MyBase.Tables.Add(Me.tableIgnoredModules)
    End Sub

#Region "IProjectInfo interface"

    Private ReadOnly Property BulkUpdate As Boolean Implements IProjectInfo.BulkUpdate
        Get
            ' True while at least one IncrementBulkUpdate is still waiting for its matching
            ' decrement.
            Return mBulkUpdatePI_Counter > 0
        End Get
    End Property

    Private Sub IncrementBulkUpdate() Implements IProjectInfo.IncrementBulkUpdate
        mBulkUpdatePI_Counter += 1
    End Sub

    Private Async Function DecrementBulkUpdateAsync() As Task Implements IProjectInfo.DecrementBulkUpdateAsync
        ' The count is clamped at zero, so an extra decrement cannot leave a negative count. Every
        ' decrement that ends at zero attempts a save, including one called when the count was
        ' already 0.
        mBulkUpdatePI_Counter -= 1
        If mBulkUpdatePI_Counter < 0 Then mBulkUpdatePI_Counter = 0
        Await InternalWriteXmlIfNotBulkUpdateAsync()
    End Function

    ''' <summary>
    ''' Clears the nesting without attempting a save, unlike DecrementBulkUpdateAsync.
    ''' </summary>
    Private Sub ZeroBulkUpdate() Implements IProjectInfo.ZeroBulkUpdate
        mBulkUpdatePI_Counter = 0
    End Sub

    Private Sub TryCheckOut(VisStudioDTE As DTE) Implements IProjectInfo.TryCheckOut
        ' The checkout runs at most once per instance. Later calls return early and do not re-read
        ' the attribute. After the attempt, the read-only flag is taken from the file itself, so a
        ' checkout that clears the read-only attribute makes IsReadOnly False.
        If mCheckOutAttempted Then Exit Sub
        CheckOutFile(VisStudioDTE, mXmlFileName)
        mCheckOutAttempted = True
        mPdbReadOnly = (System.IO.File.GetAttributes(mXmlFileName) And System.IO.FileAttributes.ReadOnly) <> 0
    End Sub

    Private Async Function StoreContentsAsync(DestinationStore As IProjectInfo) As Task Implements IProjectInfo.StoreContentsAsync
        ' Raising the destination's bulk count defers its saves, so the destination writes once at
        ' the final decrement rather than after each add.
        DestinationStore.IncrementBulkUpdate()
        ' The version name is compared case-insensitively, so any casing of "XmlDatabaseVersion"
        ' is skipped. A null TextValue is sent as "", and a NumValue is sent only when present.
        For Each GeneralAttribute As GeneralAttributesRow In Me.GeneralAttributes
            ' internal usage of database version, don't transfer(!)
            If String.Compare(GeneralAttribute.Name, "XmlDatabaseVersion", True) <> 0 Then
                Await DestinationStore.SetStringAttributeAsync(GeneralAttribute.Name, If(GeneralAttribute.IsTextValueNull, "", GeneralAttribute.TextValue))
                If Not GeneralAttribute.IsNumValueNull Then Await DestinationStore.SetIntegerAttributeAsync(GeneralAttribute.Name, GeneralAttribute.NumValue)
            End If
        Next
        For Each Prop As IControlProperty In Me.Properties
            ' Component is read through a cast to PropertiesRow, so each item in Properties must
            ' be that row type.
            Await DestinationStore.AddPropertyAsync(CType(Prop, PropertiesRow).Component, Prop.Name, Prop.StringID, Prop.Selected, Prop.ResourceName, Prop.Hidden)
        Next
        For Each IgnoredModule As IgnoredModulesRow In Me.IgnoredModules
            ' Each module is sent with Ignore set to True. On a store like this one,
            ' IgnoreModuleAsync adds the module only if it is absent.
            Await DestinationStore.IgnoreModuleAsync(IgnoredModule.ModuleName, True)
        Next
        Await DestinationStore.DecrementBulkUpdateAsync()
    End Function

    ''' <summary>
    ''' A missing row returns DefaultValue. A row whose NumValue is null returns False whatever the
    ''' default is. Any non-zero number counts as True, so 2 gives True.
    ''' </summary>
    Private Function GetBooleanAttribute(Name As String, Optional DefaultValue As Boolean = False) As Boolean Implements IProjectInfo.GetBooleanAttribute
        Dim row As GeneralAttributesRow = GeneralAttributes.FindByName(Name)
        If row Is Nothing Then Return DefaultValue
        If row.IsNumValueNull Then Return False
        Return row.NumValue <> 0
    End Function

    Private Function GetIntegerAttribute(Name As String, Optional DefaultValue As Integer = 0) As Integer Implements IProjectInfo.GetIntegerAttribute
        Dim row As GeneralAttributesRow = GeneralAttributes.FindByName(Name)
        If row Is Nothing Then Return DefaultValue
        ' A row that exists with a null NumValue yields 0, not DefaultValue.
        If row.IsNumValueNull Then Return 0
        Return row.NumValue
    End Function

    Private Function GetStringAttribute(Name As String, Optional DefaultValue As String = "") As String Implements IProjectInfo.GetStringAttribute
        Dim row As GeneralAttributesRow = GeneralAttributes.FindByName(Name)
        If row Is Nothing Then Return DefaultValue
        ' A row that exists with a null TextValue yields "", not DefaultValue.
        If row.IsTextValueNull Then Return ""
        Return row.TextValue
    End Function

    Private Function FindProperty(Component As String, Name As String) As IControlProperty Implements IProjectInfo.FindProperty
        Dim row As PropertiesRow = Me.Properties.FindByComponentName(Component, Name)
        ' A deleted row can still be found by key until changes are accepted, so it is treated as
        ' not found. A successful lookup has a side effect: it sets Detected on the row.
        If row Is Nothing OrElse row.RowState = DataRowState.Deleted Then Return Nothing
        row.Detected = True
        Return row
    End Function

    Private Function PropertiesForComponent(Component As String) As ICollection(Of IControlProperty) Implements IProjectInfo.PropertiesForComponent
        ' The component name goes through EscapeFilterValue, so characters such as quotes keep the
        ' filter expression valid. Select with only a filter returns current rows, not deleted
        ' ones.
        Return Me.Properties.Select(String.Format("Component = '{0}'", EscapeFilterValue(Component)))
    End Function

    Private Function PropertiesForStringID(StringID As Integer) As ICollection(Of IControlProperty) Implements IProjectInfo.PropertiesForStringID
        ' The numeric ID needs no quoting. For example, StringID 42 gives the filter "StringID =
        ' 42".
        Return Me.Properties.Select(String.Format("StringID = {0}", StringID))
    End Function

    Private Function Components() As ICollection(Of String) Implements IProjectInfo.Components
        ' The HashSet keeps one entry per component, even when a component has many property rows.
        ' Deleted rows are skipped because reading a field of a deleted row throws.
        Dim result As New HashSet(Of String)
        For Each row As PropertiesRow In Me.Properties
            If row.RowState <> DataRowState.Deleted Then result.Add(row.Component)
        Next
        Return result
    End Function

    Private Function IgnoredModuleNames() As ICollection(Of String) Implements IProjectInfo.IgnoredModuleNames
        ' The names are copied into a new list, so changing the result does not touch the table.
        Return Me.IgnoredModules.Select(Function(r) r.ModuleName).ToList()
    End Function

    Private ReadOnly Property IsReadOnly As Boolean Implements IProjectInfo.IsReadOnly
        Get
            Return mPdbReadOnly
        End Get
    End Property

    Private Function IsIgnoredModule(ModuleName As String) As Boolean Implements IProjectInfo.IsIgnoredModule
        Return Me.IgnoredModules.FindByModuleName(ModuleName) IsNot Nothing
    End Function

    Private Async Function IgnoreModuleAsync(ModuleName As String, Ignore As Boolean) As Task Implements IProjectInfo.IgnoreModuleAsync
        Dim row As IgnoredModulesRow = Me.IgnoredModules.FindByModuleName(ModuleName)
        ' Only a real change is acted on: adding an absent module or deleting a present one. Any
        ' other case returns without saving. For example, Ignore True on a module that is already
        ' ignored does nothing.
        If Ignore AndAlso row Is Nothing Then
            Me.IgnoredModules.AddIgnoredModulesRow(ModuleName)
        ElseIf Not Ignore AndAlso row IsNot Nothing Then
            row.Delete()
        Else
            Return
        End If
        Await InternalWriteXmlIfNotBulkUpdateAsync()
    End Function

#End Region

    Private Async Function InternalWriteXmlIfNotBulkUpdateAsync() As Task
        ' Saves only when no bulk update is open. Otherwise the save waits for the decrement that
        ' brings the count back to 0.
        If mBulkUpdatePI_Counter = 0 Then Await InternalWriteXmlAsync()
    End Function

End Class
