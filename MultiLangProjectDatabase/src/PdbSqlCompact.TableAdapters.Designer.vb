Option Strict Off
Option Explicit On

Imports System.Data.SqlServerCe

Namespace PdbSqlCompactTableAdapters

    '''<summary>
    '''Represents the connection and commands used to retrieve and save data of one table of the
    '''SQL Server Compact project database. Insert, update and delete commands are built from the
    '''table's columns and key, with parameters.
    '''</summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"), _
     Global.System.ComponentModel.ToolboxItem(True)> _
    Public MustInherit Class SdfTableAdapterBase(Of TTable As {DataTable, New})
        Inherits Global.System.ComponentModel.Component

        Private _adapter As SqlCeDataAdapter
        Private _connection As SqlCeConnection
        Private _tableName As String
        Private _columns() As String
        Private _keys() As String
        Private _clearBeforeFill As Boolean = True

        Protected Sub New(ByVal tableName As String, ByVal columns() As String, ByVal keys() As String)
            MyBase.New()
            Me._tableName = tableName
            Me._columns = columns
            Me._keys = keys
        End Sub

        Protected Friend ReadOnly Property Adapter() As SqlCeDataAdapter
            Get
                If (Me._adapter Is Nothing) Then
                    Me.InitAdapter()
                End If
                Return Me._adapter
            End Get
        End Property

        Friend Property Connection() As SqlCeConnection
            Get
                Return Me._connection
            End Get
            Set(ByVal value As SqlCeConnection)
                Me._connection = value
                Me._adapter = Nothing
            End Set
        End Property

        Public Property ClearBeforeFill() As Boolean
            Get
                Return Me._clearBeforeFill
            End Get
            Set(ByVal value As Boolean)
                Me._clearBeforeFill = value
            End Set
        End Property

        Private Function Where(ByVal version As DataRowVersion, ByVal command As SqlCeCommand) As String
            Dim parts As New List(Of String)
            For Each key As String In Me._keys
                parts.Add("[" & key & "] = @Original_" & key)
                command.Parameters.Add(New SqlCeParameter() With {.ParameterName = "@Original_" & key, .SourceColumn = key, .SourceVersion = version})
            Next
            Return " WHERE " & String.Join(" AND ", parts)
        End Function

        Private Sub AddColumnParameters(ByVal command As SqlCeCommand)
            For Each column As String In Me._columns
                command.Parameters.Add(New SqlCeParameter() With {.ParameterName = "@" & column, .SourceColumn = column, .SourceVersion = DataRowVersion.Current})
            Next
        End Sub

        Private Sub InitAdapter()
            Dim cols As String = "[" & String.Join("], [", Me._columns) & "]"
            Me._adapter = New SqlCeDataAdapter()
            Me._adapter.SelectCommand = New SqlCeCommand("SELECT " & cols & " FROM [" & Me._tableName & "]", Me._connection)
            Me._adapter.InsertCommand = New SqlCeCommand("INSERT INTO [" & Me._tableName & "] (" & cols & ") VALUES (@" & String.Join(", @", Me._columns) & ")", Me._connection)
            Me.AddColumnParameters(Me._adapter.InsertCommand)
            Me._adapter.UpdateCommand = New SqlCeCommand("", Me._connection)
            Me.AddColumnParameters(Me._adapter.UpdateCommand)
            Me._adapter.UpdateCommand.CommandText = "UPDATE [" & Me._tableName & "] SET " &
                String.Join(", ", Array.ConvertAll(Me._columns, Function(c) "[" & c & "] = @" & c)) &
                Me.Where(DataRowVersion.Original, Me._adapter.UpdateCommand)
            Me._adapter.DeleteCommand = New SqlCeCommand("", Me._connection)
            Me._adapter.DeleteCommand.CommandText = "DELETE FROM [" & Me._tableName & "]" & Me.Where(DataRowVersion.Original, Me._adapter.DeleteCommand)
        End Sub

        '''<summary>Fills a table from a SELECT of this table's columns with the given condition and parameters.</summary>
        Protected Function GetDataWhere(ByVal condition As String, ByVal ParamArray values() As Object) As TTable
            Dim dataTable As New TTable()
            Dim command As New SqlCeCommand(Me.Adapter.SelectCommand.CommandText & condition, Me._connection)
            Me.AddValues(command, values)
            Using adapter As New SqlCeDataAdapter(command)
                adapter.Fill(dataTable)
            End Using
            Return dataTable
        End Function

        Protected Function ExecuteNonQuery(ByVal sql As String, ByVal ParamArray values() As Object) As Integer
            Dim command As New SqlCeCommand(sql, Me._connection)
            Me.AddValues(command, values)
            Return command.ExecuteNonQuery()
        End Function

        Protected Function ExecuteScalar(ByVal sql As String, ByVal ParamArray values() As Object) As Global.System.Nullable(Of Integer)
            Dim command As New SqlCeCommand(sql, Me._connection)
            Me.AddValues(command, values)
            Dim returnValue As Object = command.ExecuteScalar()
            If ((returnValue Is Nothing) OrElse (returnValue.GetType Is GetType(Global.System.DBNull))) Then
                Return New Global.System.Nullable(Of Integer)()
            End If
            Return New Global.System.Nullable(Of Integer)(CType(returnValue, Integer))
        End Function

        ' The values are bound in order to @p0, @p1, ... in the SQL text.
        Private Sub AddValues(ByVal command As SqlCeCommand, ByVal values() As Object)
            For i As Integer = 0 To values.Length - 1
                command.Parameters.AddWithValue("@p" & i, If(values(i), CObj(Global.System.DBNull.Value)))
            Next
        End Sub

        Public Overridable Function Fill(ByVal dataTable As TTable) As Integer
            If (Me.ClearBeforeFill = True) Then
                dataTable.Clear()
            End If
            Return Me.Adapter.Fill(dataTable)
        End Function

        Public Overridable Function GetData() As TTable
            Dim dataTable As New TTable()
            Me.Adapter.Fill(dataTable)
            Return dataTable
        End Function

        Public Overridable Overloads Function Update(ByVal dataTable As TTable) As Integer
            Return Me.Adapter.Update(dataTable)
        End Function

        Public Overridable Overloads Function Update(ByVal dataRow As DataRow) As Integer
            Return Me.Adapter.Update(New DataRow() {dataRow})
        End Function

        Public Overridable Overloads Function Update(ByVal dataRows() As DataRow) As Integer
            Return Me.Adapter.Update(dataRows)
        End Function
    End Class

    Partial Public Class GeneralIDsTableAdapter
        Inherits SdfTableAdapterBase(Of PdbSqlCompact.GeneralIDsDataTable)

        Public Sub New()
            MyBase.New("GeneralIDs", New String() {"StringID", "Comment", "ResourceName"}, New String() {"StringID"})
        End Sub

        Public Function GetDataByStringID(ByVal StringID As Integer) As PdbSqlCompact.GeneralIDsDataTable
            Return Me.GetDataWhere(" WHERE StringID = @p0", StringID)
        End Function

        Public Function InsertStringID(ByVal StringID As Integer) As Integer
            Return Me.ExecuteNonQuery("INSERT INTO GeneralIDs (StringID) VALUES (@p0)", StringID)
        End Function

        Public Function InsertStringIDComment(ByVal StringID As Integer, ByVal Comment As String) As Integer
            Return Me.ExecuteNonQuery("INSERT INTO GeneralIDs (StringID, Comment) VALUES (@p0, @p1)", StringID, Comment)
        End Function

        Public Function InsertStringIDResourceName(ByVal StringID As Integer, ByVal ResourceName As String) As Integer
            Return Me.ExecuteNonQuery("INSERT INTO GeneralIDs (StringID, ResourceName) VALUES (@p0, @p1)", StringID, ResourceName)
        End Function

        Public Function InsertStringIDCommentResourceName(ByVal StringID As Integer, ByVal Comment As String, ByVal ResourceName As String) As Integer
            Return Me.ExecuteNonQuery("INSERT INTO GeneralIDs (StringID, Comment, ResourceName) VALUES (@p0, @p1, @p2)", StringID, Comment, ResourceName)
        End Function

        Public Function UpdateComment(ByVal Comment As String, ByVal StringID As Integer) As Integer
            Return Me.ExecuteNonQuery("UPDATE GeneralIDs SET Comment = @p0 WHERE StringID = @p1", Comment, StringID)
        End Function

        Public Function UpdateResourceName(ByVal ResourceName As String, ByVal StringID As Integer) As Integer
            Return Me.ExecuteNonQuery("UPDATE GeneralIDs SET ResourceName = @p0 WHERE StringID = @p1", ResourceName, StringID)
        End Function

        Public Function ClearComment(ByVal StringID As Integer) As Integer
            Return Me.ExecuteNonQuery("UPDATE GeneralIDs SET Comment = NULL WHERE StringID = @p0", StringID)
        End Function

        Public Function ClearResourceName(ByVal StringID As Integer) As Integer
            Return Me.ExecuteNonQuery("UPDATE GeneralIDs SET ResourceName = NULL WHERE StringID = @p0", StringID)
        End Function

        Public Function DeleteForStringID(ByVal StringID As Integer) As Integer
            Return Me.ExecuteNonQuery("DELETE FROM GeneralIDs WHERE StringID = @p0", StringID)
        End Function

        Public Function MaxStringID() As Global.System.Nullable(Of Integer)
            Return Me.ExecuteScalar("SELECT MAX(StringID) FROM GeneralIDs")
        End Function
    End Class

    Partial Public Class LanguagesTableAdapter
        Inherits SdfTableAdapterBase(Of PdbSqlCompact.LanguagesDataTable)

        Public Sub New()
            MyBase.New("Languages", New String() {"LanguageID", "LanguageName", "IetfLanguageTag", "ColumnNumber"}, New String() {"LanguageID"})
        End Sub

        Public Function GetDataByIetfTag(ByVal IetfTag As String) As PdbSqlCompact.LanguagesDataTable
            Return Me.GetDataWhere(" WHERE IetfLanguageTag = @p0", IetfTag)
        End Function

        Public Function GetDataByLanguageID(ByVal LanguageID As Integer) As PdbSqlCompact.LanguagesDataTable
            Return Me.GetDataWhere(" WHERE LanguageID = @p0", LanguageID)
        End Function

        Public Function InsertAllFields(ByVal LanguageID As Integer, ByVal LanguageName As String, ByVal IetfLanguageTag As String, ByVal ColumnNumber As Integer) As Integer
            Return Me.ExecuteNonQuery("INSERT INTO Languages (LanguageID, LanguageName, IetfLanguageTag, ColumnNumber) VALUES (@p0, @p1, @p2, @p3)", LanguageID, LanguageName, IetfLanguageTag, ColumnNumber)
        End Function

        Public Function DeleteForIetfTag(ByVal IetfTag As String) As Integer
            Return Me.ExecuteNonQuery("DELETE FROM Languages WHERE IetfLanguageTag = @p0", IetfTag)
        End Function

        Public Function SetColumnNumberForIetfTag(ByVal IetfTag As String, ByVal ColumnNumber As Integer) As Integer
            Return Me.ExecuteNonQuery("UPDATE Languages SET ColumnNumber = @p0 WHERE IetfLanguageTag = @p1", ColumnNumber, IetfTag)
        End Function
    End Class

    Partial Public Class GeneralTextsTableAdapter
        Inherits SdfTableAdapterBase(Of PdbSqlCompact.GeneralTextsDataTable)

        Public Sub New()
            MyBase.New("GeneralTexts", New String() {"StringID", "IetfLanguageTag", "LanguageText", "Status"}, New String() {"StringID", "IetfLanguageTag"})
        End Sub

        Public Function GetDataByStringID(ByVal StringID As Integer) As PdbSqlCompact.GeneralTextsDataTable
            Return Me.GetDataWhere(" WHERE StringID = @p0", StringID)
        End Function

        Public Function GetDataByIetfTag(ByVal IetfTag As String) As PdbSqlCompact.GeneralTextsDataTable
            Return Me.GetDataWhere(" WHERE IetfLanguageTag = @p0", IetfTag)
        End Function

        Public Function GetDataByStringIDIetfTag(ByVal StringID As Integer, ByVal IetfTag As String) As PdbSqlCompact.GeneralTextsDataTable
            Return Me.GetDataWhere(" WHERE StringID = @p0 AND IetfLanguageTag = @p1", StringID, IetfTag)
        End Function

        Public Function GetDataByIetfTagAndText(ByVal IetfTag As String, ByVal LanguageText As String) As PdbSqlCompact.GeneralTextsDataTable
            Return Me.GetDataWhere(" WHERE IetfLanguageTag = @p0 AND LanguageText = @p1", IetfTag, LanguageText)
        End Function

        Public Function AddTranslation(ByVal StringID As Integer, ByVal IetfTag As String, ByVal LanguageText As String, ByVal Status As Integer) As Integer
            Return Me.ExecuteNonQuery("INSERT INTO GeneralTexts (StringID, IetfLanguageTag, LanguageText, Status) VALUES (@p0, @p1, @p2, @p3)", StringID, IetfTag, LanguageText, Status)
        End Function

        Public Function UpdateStatus(ByVal Status As Integer, ByVal StringID As Integer, ByVal IetfTag As String) As Integer
            Return Me.ExecuteNonQuery("UPDATE GeneralTexts SET Status = @p0 WHERE StringID = @p1 AND IetfLanguageTag = @p2", Status, StringID, IetfTag)
        End Function

        Public Function SwitchLanguage(ByVal DestinationIetfTag As String, ByVal SourceIetfTag As String) As Integer
            Return Me.ExecuteNonQuery("UPDATE GeneralTexts SET IetfLanguageTag = @p0 WHERE IetfLanguageTag = @p1", DestinationIetfTag, SourceIetfTag)
        End Function

        Public Function DeleteForIetfTag(ByVal IetfTag As String) As Integer
            Return Me.ExecuteNonQuery("DELETE FROM GeneralTexts WHERE IetfLanguageTag = @p0", IetfTag)
        End Function

        Public Function DeleteForStringID(ByVal StringID As Integer) As Integer
            Return Me.ExecuteNonQuery("DELETE FROM GeneralTexts WHERE StringID = @p0", StringID)
        End Function

        Public Function DeleteForStringIDAndIetfTag(ByVal StringID As Integer, ByVal IetfTag As String) As Integer
            Return Me.ExecuteNonQuery("DELETE FROM GeneralTexts WHERE StringID = @p0 AND IetfLanguageTag = @p1", StringID, IetfTag)
        End Function

        Public Function GetCountForIetfTag(ByVal IetfTag As String) As Global.System.Nullable(Of Integer)
            Return Me.ExecuteScalar("SELECT COUNT(*) FROM GeneralTexts WHERE IetfLanguageTag = @p0", IetfTag)
        End Function

        Public Function GetCountNotForIetfTag(ByVal IetfTag As String) As Global.System.Nullable(Of Integer)
            Return Me.ExecuteScalar("SELECT COUNT(*) FROM GeneralTexts WHERE IetfLanguageTag <> @p0", IetfTag)
        End Function

        Public Function GetCountForStatus(ByVal Status As Integer) As Global.System.Nullable(Of Integer)
            Return Me.ExecuteScalar("SELECT COUNT(*) FROM GeneralTexts WHERE Status = @p0", Status)
        End Function

        Public Function GetCountForStatusAndNotForIetfTag(ByVal Status As Integer, ByVal IetfTag As String) As Global.System.Nullable(Of Integer)
            Return Me.ExecuteScalar("SELECT COUNT(*) FROM GeneralTexts WHERE Status = @p0 AND IetfLanguageTag <> @p1", Status, IetfTag)
        End Function

        Public Function GetCountForStringID(ByVal StringID As Integer) As Global.System.Nullable(Of Integer)
            Return Me.ExecuteScalar("SELECT COUNT(*) FROM GeneralTexts WHERE StringID = @p0", StringID)
        End Function
    End Class

    Partial Public Class PropertiesTableAdapter
        Inherits SdfTableAdapterBase(Of PdbSqlCompact.PropertiesDataTable)

        Public Sub New()
            MyBase.New("Properties", New String() {"Component", "Name", "StringID", "Selected", "ResourceName", "Hidden"}, New String() {"Component", "Name"})
        End Sub

        Public Function GetDataByComponentName(ByVal Component As String) As PdbSqlCompact.PropertiesDataTable
            Return Me.GetDataWhere(" WHERE Component = @p0", Component)
        End Function

        Public Function GetDataByComponentNameAndPropertyName(ByVal Component As String, ByVal Name As String) As PdbSqlCompact.PropertiesDataTable
            Return Me.GetDataWhere(" WHERE Component = @p0 AND Name = @p1", Component, Name)
        End Function

        Public Function GetDataByStringID(ByVal StringID As Integer) As PdbSqlCompact.PropertiesDataTable
            Return Me.GetDataWhere(" WHERE StringID = @p0", StringID)
        End Function

        Public Function ClearStringID(ByVal StringID As Integer) As Integer
            Return Me.ExecuteNonQuery("UPDATE Properties SET StringID = NULL WHERE StringID = @p0", StringID)
        End Function
    End Class

    Partial Public Class GeneralAttributesTableAdapter
        Inherits SdfTableAdapterBase(Of PdbSqlCompact.GeneralAttributesDataTable)

        Public Sub New()
            MyBase.New("GeneralAttributes", New String() {"Name", "TextValue", "NumValue"}, New String() {"Name"})
        End Sub
    End Class

    Partial Public Class IgnoredModulesTableAdapter
        Inherits SdfTableAdapterBase(Of PdbSqlCompact.IgnoredModulesDataTable)

        Public Sub New()
            MyBase.New("IgnoredModules", New String() {"ModuleName"}, New String() {"ModuleName"})
        End Sub
    End Class

End Namespace
