Option Strict Off
Option Explicit On

Partial Public Class GdbSqlCompact
	Inherits Global.System.Data.DataSet
	Implements IGlobalDatabase
	
	Partial Public Class GeneralIdsDataTable
		Inherits Global.System.Data.TypedTableBase(Of GeneralIdsRow)
		Implements IGdbGeneralIds
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
			Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
			Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
			Dim ds As GdbSqlCompact = New GdbSqlCompact()
			Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
			any1.Namespace = "http://www.w3.org/2001/XMLSchema"
			any1.MinOccurs = New Decimal(0)
			any1.MaxOccurs = Decimal.MaxValue
			any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
			sequence.Items.Add(any1)
			Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
			any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
			any2.MinOccurs = New Decimal(1)
			any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
			sequence.Items.Add(any2)
			Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
			attribute1.Name = "namespace"
			attribute1.FixedValue = ds.Namespace
			type.Attributes.Add(attribute1)
			Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
			attribute2.Name = "tableTypeName"
			attribute2.FixedValue = "GeneralIdsDataTable"
			type.Attributes.Add(attribute2)
			type.Particle = sequence
			Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
			If xs.Contains(dsSchema.TargetNamespace) Then
				Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
				Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
				Try 
					Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
					dsSchema.Write(s1)
					Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
					Do While schemas.MoveNext
						schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
						s2.SetLength(0)
						schema.Write(s2)
						If (s1.Length = s2.Length) Then
							s1.Position = 0
							s2.Position = 0
							
							Do While ((s1.Position <> s1.Length)  _
										AndAlso (s1.ReadByte = s2.ReadByte))
								
								
							Loop
							If (s1.Position = s1.Length) Then
								Return type
							End If
						End If
						
					Loop
				Finally
					If (Not (s1) Is Nothing) Then
						s1.Close
					End If
					If (Not (s2) Is Nothing) Then
						s2.Close
					End If
				End Try
			End If
			xs.Add(dsSchema)
			Return type
		End Function
		
		Private ReadOnly Property IGdbGeneralIds_Count() As Integer Implements IGdbGeneralIds.Count
			Get
				Return Me.Count
			End Get
		End Property
		
		Private ReadOnly Property IGdbGeneralIds_Item(index As Integer) As IGdbGeneralIdsRow Implements IGdbGeneralIds.Item
			Get
				Return Me.Item(index)
			End Get
		End Property
		
		Private ReadOnly Property IGdbGeneralIds_Rows() As DataRowCollection Implements IGdbGeneralIds.Rows
			Get
				Return Me.Rows
			End Get
		End Property
		
		Private Sub IGdbGeneralIds_Clear() Implements IGdbGeneralIds.Clear
			Me.Clear
		End Sub
		
		Private Function IGdbGeneralIds_Select(filterExpression As String) As IGdbGeneralIdsRow() Implements IGdbGeneralIds.Select
			Return Me.Select(filterExpression)
		End Function
		
		Private Function IGdbGeneralIds_FindByStringID(StringID As Integer) As IGdbGeneralIdsRow Implements IGdbGeneralIds.FindByStringID
			Return Me.FindByStringID(StringID)
		End Function
	End Class
	
	'''<summary>
	'''Represents the strongly named DataTable class.
	'''</summary>
	<Global.System.Serializable(),  _
	 Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
	Public Class GeneralTextsDataTable
		Inherits Global.System.Data.TypedTableBase(Of GeneralTextsRow)
		Implements IGdbGeneralTexts
		
		Private columnTextID As Global.System.Data.DataColumn
		
		Private columnStringID As Global.System.Data.DataColumn
		
		Private columnLanguageID As Global.System.Data.DataColumn
		
		Private columnLanguageText As Global.System.Data.DataColumn
		
		Private columnAcceleratorPosition As Global.System.Data.DataColumn
		
		Private columnPreferredTranslation As Global.System.Data.DataColumn
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Public Sub New()
			MyBase.New
			Me.TableName = "GeneralTexts"
			Me.BeginInit
			Me.InitClass
			Me.EndInit
		End Sub
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Friend Sub New(ByVal table As Global.System.Data.DataTable)
			MyBase.New
			Me.TableName = table.TableName
			If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
				Me.CaseSensitive = table.CaseSensitive
			End If
			If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
				Me.Locale = table.Locale
			End If
			If (table.Namespace <> table.DataSet.Namespace) Then
				Me.Namespace = table.Namespace
			End If
			Me.Prefix = table.Prefix
			Me.MinimumCapacity = table.MinimumCapacity
		End Sub
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
			MyBase.New(info, context)
			Me.InitVars
		End Sub
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Public ReadOnly Property TextIDColumn() As Global.System.Data.DataColumn
			Get
				Return Me.columnTextID
			End Get
		End Property
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Public ReadOnly Property StringIDColumn() As Global.System.Data.DataColumn
			Get
				Return Me.columnStringID
			End Get
		End Property
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Public ReadOnly Property LanguageIDColumn() As Global.System.Data.DataColumn
			Get
				Return Me.columnLanguageID
			End Get
		End Property
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Public ReadOnly Property LanguageTextColumn() As Global.System.Data.DataColumn
			Get
				Return Me.columnLanguageText
			End Get
		End Property
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Public ReadOnly Property AcceleratorPositionColumn() As Global.System.Data.DataColumn
			Get
				Return Me.columnAcceleratorPosition
			End Get
		End Property
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Public ReadOnly Property PreferredTranslationColumn() As Global.System.Data.DataColumn
			Get
				Return Me.columnPreferredTranslation
			End Get
		End Property
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
		 Global.System.ComponentModel.Browsable(false)>  _
		Public ReadOnly Property Count() As Integer
			Get
				Return Me.Rows.Count
			End Get
		End Property
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Public Default ReadOnly Property Item(ByVal index As Integer) As GeneralTextsRow
			Get
				Return CType(Me.Rows(index),GeneralTextsRow)
			End Get
		End Property
		
		<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Public Event GeneralTextsRowChanging As GeneralTextsRowChangeEventHandler
		
		<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Public Event GeneralTextsRowChanged As GeneralTextsRowChangeEventHandler
		
		<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Public Event GeneralTextsRowDeleting As GeneralTextsRowChangeEventHandler
		
		<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Public Event GeneralTextsRowDeleted As GeneralTextsRowChangeEventHandler
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Public Overloads Sub AddGeneralTextsRow(ByVal row As GeneralTextsRow)
			Me.Rows.Add(row)
		End Sub
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Public Overloads Function AddGeneralTextsRow(ByVal parentGeneralIdsRowByFK_GeneralTexts_GeneralIds As GeneralIdsRow, ByVal parentLanguagesRowByFK_GeneralTexts_Languages As LanguagesRow, ByVal LanguageText As String, ByVal AcceleratorPosition As Integer, ByVal PreferredTranslation As Boolean) As GeneralTextsRow
			Dim rowGeneralTextsRow As GeneralTextsRow = CType(Me.NewRow,GeneralTextsRow)
			Dim columnValuesArray() As Object = New Object() {Nothing, Nothing, Nothing, LanguageText, AcceleratorPosition, PreferredTranslation}
			If (Not (parentGeneralIdsRowByFK_GeneralTexts_GeneralIds) Is Nothing) Then
				columnValuesArray(1) = parentGeneralIdsRowByFK_GeneralTexts_GeneralIds(0)
			End If
			If (Not (parentLanguagesRowByFK_GeneralTexts_Languages) Is Nothing) Then
				columnValuesArray(2) = parentLanguagesRowByFK_GeneralTexts_Languages(0)
			End If
			rowGeneralTextsRow.ItemArray = columnValuesArray
			Me.Rows.Add(rowGeneralTextsRow)
			Return rowGeneralTextsRow
		End Function
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Public Function FindByTextID(ByVal TextID As Integer) As GeneralTextsRow
			Return CType(Me.Rows.Find(New Object() {TextID}),GeneralTextsRow)
		End Function
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Public Overrides Function Clone() As Global.System.Data.DataTable
			Dim cln As GeneralTextsDataTable = CType(MyBase.Clone,GeneralTextsDataTable)
			cln.InitVars
			Return cln
		End Function
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
			Return New GeneralTextsDataTable()
		End Function
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Friend Sub InitVars()
			Me.columnTextID = MyBase.Columns("TextID")
			Me.columnStringID = MyBase.Columns("StringID")
			Me.columnLanguageID = MyBase.Columns("LanguageID")
			Me.columnLanguageText = MyBase.Columns("LanguageText")
			Me.columnAcceleratorPosition = MyBase.Columns("AcceleratorPosition")
			Me.columnPreferredTranslation = MyBase.Columns("PreferredTranslation")
		End Sub
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Private Sub InitClass()
			Me.columnTextID = New Global.System.Data.DataColumn("TextID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
			MyBase.Columns.Add(Me.columnTextID)
			Me.columnStringID = New Global.System.Data.DataColumn("StringID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
			MyBase.Columns.Add(Me.columnStringID)
			Me.columnLanguageID = New Global.System.Data.DataColumn("LanguageID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
			MyBase.Columns.Add(Me.columnLanguageID)
			Me.columnLanguageText = New Global.System.Data.DataColumn("LanguageText", GetType(String), Nothing, Global.System.Data.MappingType.Element)
			MyBase.Columns.Add(Me.columnLanguageText)
			Me.columnAcceleratorPosition = New Global.System.Data.DataColumn("AcceleratorPosition", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
			MyBase.Columns.Add(Me.columnAcceleratorPosition)
			Me.columnPreferredTranslation = New Global.System.Data.DataColumn("PreferredTranslation", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
			MyBase.Columns.Add(Me.columnPreferredTranslation)
			Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnTextID}, true))
			Me.columnTextID.AutoIncrement = true
			Me.columnTextID.AutoIncrementSeed = -1
			Me.columnTextID.AutoIncrementStep = -1
			Me.columnTextID.AllowDBNull = false
			Me.columnTextID.ReadOnly = true
			Me.columnTextID.Unique = true
			Me.columnStringID.AllowDBNull = false
			Me.columnLanguageID.AllowDBNull = false
			Me.columnLanguageText.AllowDBNull = false
			Me.columnLanguageText.MaxLength = 4000
			Me.columnPreferredTranslation.AllowDBNull = false
		End Sub
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Public Function NewGeneralTextsRow() As GeneralTextsRow
			Return CType(Me.NewRow,GeneralTextsRow)
		End Function
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
			Return New GeneralTextsRow(builder)
		End Function
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Protected Overrides Function GetRowType() As Global.System.Type
			Return GetType(GeneralTextsRow)
		End Function
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
			MyBase.OnRowChanged(e)
			If (Not (Me.GeneralTextsRowChangedEvent) Is Nothing) Then
				RaiseEvent GeneralTextsRowChanged(Me, New GeneralTextsRowChangeEvent(CType(e.Row,GeneralTextsRow), e.Action))
			End If
		End Sub
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
			MyBase.OnRowChanging(e)
			If (Not (Me.GeneralTextsRowChangingEvent) Is Nothing) Then
				RaiseEvent GeneralTextsRowChanging(Me, New GeneralTextsRowChangeEvent(CType(e.Row,GeneralTextsRow), e.Action))
			End If
		End Sub
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
			MyBase.OnRowDeleted(e)
			If (Not (Me.GeneralTextsRowDeletedEvent) Is Nothing) Then
				RaiseEvent GeneralTextsRowDeleted(Me, New GeneralTextsRowChangeEvent(CType(e.Row,GeneralTextsRow), e.Action))
			End If
		End Sub
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
			MyBase.OnRowDeleting(e)
			If (Not (Me.GeneralTextsRowDeletingEvent) Is Nothing) Then
				RaiseEvent GeneralTextsRowDeleting(Me, New GeneralTextsRowChangeEvent(CType(e.Row,GeneralTextsRow), e.Action))
			End If
		End Sub
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Public Sub RemoveGeneralTextsRow(ByVal row As GeneralTextsRow)
			Me.Rows.Remove(row)
		End Sub
		
		<Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
		 Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
		Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
			Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
			Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
			Dim ds As GdbSqlCompact = New GdbSqlCompact()
			Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
			any1.Namespace = "http://www.w3.org/2001/XMLSchema"
			any1.MinOccurs = New Decimal(0)
			any1.MaxOccurs = Decimal.MaxValue
			any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
			sequence.Items.Add(any1)
			Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
			any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
			any2.MinOccurs = New Decimal(1)
			any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
			sequence.Items.Add(any2)
			Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
			attribute1.Name = "namespace"
			attribute1.FixedValue = ds.Namespace
			type.Attributes.Add(attribute1)
			Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
			attribute2.Name = "tableTypeName"
			attribute2.FixedValue = "GeneralTextsDataTable"
			type.Attributes.Add(attribute2)
			type.Particle = sequence
			Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
			If xs.Contains(dsSchema.TargetNamespace) Then
				Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
				Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
				Try 
					Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
					dsSchema.Write(s1)
					Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
					Do While schemas.MoveNext
						schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
						s2.SetLength(0)
						schema.Write(s2)
						If (s1.Length = s2.Length) Then
							s1.Position = 0
							s2.Position = 0
							
							Do While ((s1.Position <> s1.Length)  _
										AndAlso (s1.ReadByte = s2.ReadByte))
								
								
							Loop
							If (s1.Position = s1.Length) Then
								Return type
							End If
						End If
						
					Loop
				Finally
					If (Not (s1) Is Nothing) Then
						s1.Close
					End If
					If (Not (s2) Is Nothing) Then
						s2.Close
					End If
				End Try
			End If
			xs.Add(dsSchema)
			Return type
		End Function
		
		Private ReadOnly Property IGdbGeneralTexts_Count() As Integer Implements IGdbGeneralTexts.Count
			Get
				Return Me.Count
			End Get
		End Property
		
		Private ReadOnly Property IGdbGeneralTexts_MaxTextLength() As Integer Implements IGdbGeneralTexts.MaxTextLength
			Get
				Return Me.LanguageTextColumn.MaxLength
			End Get
		End Property
		
		Private ReadOnly Property IGdbGeneralTexts_Item(index As Integer) As IGdbGeneralTextsRow Implements IGdbGeneralTexts.Item
			Get
				Return Me.Item(index)
			End Get
		End Property
		
		Private ReadOnly Property IGdbGeneralTexts_Rows() As DataRowCollection Implements IGdbGeneralTexts.Rows
			Get
				Return Me.Rows
			End Get
		End Property
		
		Private Sub IGdbGeneralTexts_Clear() Implements IGdbGeneralTexts.Clear
			Me.Clear
		End Sub
		
		Private Function IGdbGeneralTexts_AddGeneralTextsRow(parentGeneralIdsRow As IGdbGeneralIdsRow, parentLanguagesRow As IGdbLanguagesRow, LanguageText As String, AcceleratorPosition As Integer, PreferredTranslation As Boolean) As IGdbGeneralTextsRow Implements IGdbGeneralTexts.AddGeneralTextsRow
			Return Me.AddGeneralTextsRow(CType(parentGeneralIdsRow,GeneralIdsRow), CType(parentLanguagesRow,LanguagesRow), LanguageText, AcceleratorPosition, PreferredTranslation)
		End Function
		
		Private Function IGdbGeneralTexts_FindByTextID(TextID As Integer) As IGdbGeneralTextsRow Implements IGdbGeneralTexts.FindByTextID
			Return Me.FindByTextID(TextID)
		End Function
		
		Private Function IGdbGeneralTexts_Select(filterExpression As String) As IGdbGeneralTextsRow() Implements IGdbGeneralTexts.Select
			Return Me.Select(filterExpression)
		End Function
	End Class
	
End Class
