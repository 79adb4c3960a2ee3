Partial Public Class GlobalDatabase

    <Global.System.Serializable(), _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")> _
    Partial Public Class LanguagesDataTable
        Inherits Global.System.Data.TypedTableBase(Of LanguagesRow)
        Implements IGdbLanguages

        ''' <summary>
        ''' Builds an empty Languages table; the name is set before the column set-up, so everything
        ''' added afterwards belongs to a table that already carries its final name.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public Sub New()
            MyBase.New()
            Me.TableName = "Languages"
            ' InitClass runs between BeginInit and EndInit so the table is only finalised once all
            ' columns are defined.
            Me.BeginInit()
            Me.InitClass()
            Me.EndInit()
        End Sub

        ''' <summary>
        ''' Takes its settings from another table, which must belong to a DataSet: every comparison
        ''' below reads table.DataSet, so a table with no DataSet raises a NullReferenceException at
        ''' the first If.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New()
            ' Only the name and the settings below are taken from the source table; its columns
            ' and rows are not copied by this constructor.
            Me.TableName = table.TableName
            ' Copied only when it differs, so otherwise the table keeps following the DataSet
            ' setting.
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            ' The locales are compared by their culture names. For example, "en-US" against
            ' "fr-FR" copies the table's locale, while two cultures that share a name are treated
            ' as equal.
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            ' Follows the same rule as CaseSensitive and Locale: a namespace that matches the
            ' DataSet's is not set on the table, so the table keeps inheriting it.
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            ' Unlike the three settings above, Prefix and MinimumCapacity are copied even when
            ' they match the DataSet or the defaults.
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub

        ''' <summary>
        ''' Used when the table is deserialized: the base constructor restores the table's state
        ''' from info before InitVars runs, so InitVars works on the restored table.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            ' The columns come from the serialized data, so InitClass is not called here.
            Me.InitVars()
        End Sub

        ''' <summary>
        ''' Each column property returns the stored field rather than looking the column up by name,
        ''' so the caller gets whatever that field holds at the time of the call.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public ReadOnly Property LanguageIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnLanguageID
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public ReadOnly Property LanguageNameColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnLanguageName
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public ReadOnly Property NeutralIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnNeutralID
            End Get
        End Property

        ''' <summary>
        ''' ColumnNumberColumn is the DataColumn object for the ColumnNumber field; it is not a
        ''' position index.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public ReadOnly Property ColumnNumberColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnColumnNumber
            End Get
        End Property

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public ReadOnly Property PreferredFontColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnPreferredFont
            End Get
        End Property

        ''' <summary>
        ''' Like the other column properties, this one is read-only, so callers cannot swap in a
        ''' different column object.
        ''' </summary>
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
        Public ReadOnly Property PreferredSizeColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnPreferredSize
            End Get
        End Property

    End Class

End Class
