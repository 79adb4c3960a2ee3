Option Strict Off
Option Explicit On

Imports System.Data.OleDb

Namespace MdbTranslationStoreTableAdapters

    '''<summary>
    '''Represents the connection and commands used to retrieve and save data of one table of the
    '''Access project database. The insert, update and delete commands are built from the select
    '''command, with parameters.
    '''</summary>
    <Global.System.ComponentModel.DesignerCategoryAttribute("code"), _
     Global.System.ComponentModel.ToolboxItem(True)> _
    Public MustInherit Class MdbTableAdapterBase
        Inherits Global.System.ComponentModel.Component

        Private _adapter As OleDbDataAdapter
        Private _connection As OleDbConnection
        Private _tableName As String
        Private _clearBeforeFill As Boolean = True

        Protected Sub New(ByVal tableName As String)
            MyBase.New()
            Me._tableName = tableName
        End Sub

        Protected Friend ReadOnly Property Adapter() As OleDbDataAdapter
            Get
                If (Me._adapter Is Nothing) Then
                    Me._adapter = New OleDbDataAdapter("SELECT * FROM [" & Me._tableName & "]", Me._connection)
                    Dim builder As New OleDbCommandBuilder(Me._adapter) With {.QuotePrefix = "[", .QuoteSuffix = "]"}
                    Me._adapter.InsertCommand = builder.GetInsertCommand()
                    Me._adapter.UpdateCommand = builder.GetUpdateCommand()
                    Me._adapter.DeleteCommand = builder.GetDeleteCommand()
                End If
                Return Me._adapter
            End Get
        End Property

        Friend Property Connection() As OleDbConnection
            Get
                Return Me._connection
            End Get
            Set(ByVal value As OleDbConnection)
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

        Public Property ContinueUpdateOnError() As Boolean
            Get
                Return Me.Adapter.ContinueUpdateOnError
            End Get
            Set(ByVal value As Boolean)
                Me.Adapter.ContinueUpdateOnError = value
            End Set
        End Property

        Public Overridable Function Fill(ByVal dataTable As DataTable) As Integer
            If (Me.ClearBeforeFill = True) Then
                dataTable.Clear()
            End If
            Return Me.Adapter.Fill(dataTable)
        End Function

        Public Overridable Overloads Function Update(ByVal dataTable As DataTable) As Integer
            Return Me.Adapter.Update(dataTable)
        End Function

        Public Overridable Overloads Function Update(ByVal dataSet As DataSet) As Integer
            Return Me.Adapter.Update(dataSet, Me._tableName)
        End Function

        Public Overridable Overloads Function Update(ByVal dataRow As DataRow) As Integer
            Return Me.Adapter.Update(New DataRow() {dataRow})
        End Function

        Public Overridable Overloads Function Update(ByVal dataRows() As DataRow) As Integer
            Return Me.Adapter.Update(dataRows)
        End Function
    End Class

    Partial Public Class GeneralIdsTableAdapter
        Inherits MdbTableAdapterBase
        Public Sub New()
            MyBase.New("GeneralIds")
        End Sub
    End Class

    Partial Public Class LanguagesTableAdapter
        Inherits MdbTableAdapterBase
        Public Sub New()
            MyBase.New("Languages")
        End Sub
    End Class

    Partial Public Class GeneralTextsTableAdapter
        Inherits MdbTableAdapterBase
        Public Sub New()
            MyBase.New("GeneralTexts")
        End Sub
    End Class

    Partial Public Class PropertiesTableAdapter
        Inherits MdbTableAdapterBase
        Public Sub New()
            MyBase.New("Properties")
        End Sub
    End Class

    Partial Public Class GeneralAttributesTableAdapter
        Inherits MdbTableAdapterBase
        Public Sub New()
            MyBase.New("GeneralAttributes")
        End Sub
    End Class

    Partial Public Class IgnoredModulesTableAdapter
        Inherits MdbTableAdapterBase
        Public Sub New()
            MyBase.New("IgnoredModules")
        End Sub
    End Class

End Namespace
