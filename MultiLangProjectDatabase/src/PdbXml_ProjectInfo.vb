' Keeps the XML-backed project database consistent when components or controls are renamed, and
' writes it to the file named by mXmlFileName. Both rename methods rewrite key columns of
' Properties rows in place, first removing any row that already holds the target key, then save
' through InternalWriteXmlIfNotBulkUpdateAsync. FixConstraintsAsync deletes duplicate rows, saves
' when anything changed, and then turns constraint enforcement back on. Write errors are shown to
' the user, not thrown.
Imports System
Imports System.Data
Imports System.Xml
Imports System.Collections
Imports EnvDTE
Imports VSLangProj
Imports System.Threading.Tasks

Partial Public Class PdbXml_ProjectInfo
Inherits Global.System.Data.DataSet
Implements IProjectInfo

#Region "Update specific property"

	''--rename requires special handling in update properties, as it is the primary key
	Public Async Function RenameComponentAsync(OldName As String, NewName As String) As Task Implements IProjectInfo.RenameComponentAsync
		' Single quotes are doubled so the name is a valid literal in the DataTable filter
		' expression, and a Nothing name is treated as an empty string.
		For Each oRow As PropertiesRow In Properties.Select($"Component = '{If(OldName, "").Replace("'", "''")}'")
			' The comparison follows the table's own case rules, so a case-only rename on a
			' case-insensitive table does not remove the row being renamed.
			If String.Compare(oRow.Component, NewName, Not Properties.CaseSensitive, Properties.Locale) <> 0 Then
				Await RemoveSinglePropertyAsync(NewName, CType(oRow, IControlProperty).Name)
			End If
			oRow.Component = NewName
		Next
		Await InternalWriteXmlIfNotBulkUpdateAsync()
	End Function

	''--renaming control is different to the above as we need to rename all resulting properties
	Public Async Function RenameControlAsync(Component As String, OldName As String, NewName As String) As Task Implements IProjectInfo.RenameControlAsync
		' LIKE matches every property of the control, for example OldName "btn" selects "btn.Text"
		' and "btn.Font".
		For Each oRow As PropertiesRow In Properties.Select($"Component = '{If(Component, "").Replace("'", "''")}' AND Name LIKE '{If(OldName, "").Replace("'", "''")}.%'")
			Dim OldFullName As String = oRow.Name
			Dim i As Integer = OldFullName.IndexOf("."c)
			If i > 0 Then
				' Only the part before the first dot is replaced, so "btn.Text" renamed to "cmd"
				' becomes "cmd.Text".
				Dim NewFullName As String = NewName & OldFullName.Substring(i)
				' Any existing row with the new name is removed first to keep Component plus Name
				' unique.
				If String.Compare(OldFullName, NewFullName, Not Properties.CaseSensitive, Properties.Locale) <> 0 Then
					Await RemoveSinglePropertyAsync(Component, NewFullName)
				End If
				oRow.Name = NewFullName
			End If
		Next
		Await InternalWriteXmlIfNotBulkUpdateAsync()
	End Function

#End Region

	#Region "schema modifications for unique identifiers"
	Private Async Function InternalWriteXmlAsync() As Task
		Dim e As System.Exception = Nothing
		' The exception is captured instead of handled in the Catch block, because Visual Basic
		' does not allow Await inside Catch.
		Try
			[WriteXml](Me.mXmlFileName)
		Catch ex As System.Exception
			e = ex
		End Try
		' Access errors get a plain message with the type and text on separate lines; other
		' failures get the full error dialog.
		If TypeOf e Is UnauthorizedAccessException Then
			Await MultiLangServices.ErrorMessageService.ShowMessageAsync(
			$"{e.GetType.ToString}{Chr(13)}{Chr(10)}{e.Message}")
		ElseIf e IsNot Nothing Then
			Await MultiLangServices.ErrorMessageService.ShowErrorDialogAsync(e,
			"Error saving XML project database")
		End If
	End Function

	''--constraints get corrupted e.g. when reloading document which has changed, so call this method before saving
	''--Although XML db is hard-coded to enforce rigid constraints, assignments can still corrupt the constraint state..
	Private Async Function FixConstraintsAsync() As Task
		' The first row for each Component and Name pair is kept and later duplicates are deleted.
		Dim uniqueProperties As New SortedList(Of String, List(Of String))
		For Each oRow As PropertiesRow In Properties.Select
			If Not uniqueProperties.ContainsKey(oRow.Component) Then
				uniqueProperties.Add(oRow.Component, New List(Of String))
			End If
			Dim lst = uniqueProperties(oRow.Component)
			If lst.Contains(oRow.Name) Then
				oRow.Delete()
			Else
				lst.Add(oRow.Name)
			End If
			lst = Nothing
		Next
		' GeneralAttributes rows are unique by Name alone.
		Dim uniqueGenAttrProperties As New List(Of String)
		For Each oRow As GeneralAttributesRow In GeneralAttributes.Select
			If uniqueGenAttrProperties.Contains(oRow.Name) Then
				oRow.Delete()
			Else
				uniqueGenAttrProperties.Add(oRow.Name)
			End If
		Next
		If (HasChanges) Then
			Await InternalWriteXmlAsync()
		End If
		Try
			' A failure here is only logged, so the method still completes.
			Me.EnforceConstraints = True
		Catch ex As Exception
			_log.Log("FAILED TO ENFORCE CONSTRAINTS IN FixConstraints()")
		End Try
	End Function

#End Region

	''' <summary>
	''' Typed handler for GeneralAttributes row change events.
	''' </summary>
	<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
	Public Delegate Sub GeneralAttributesRowChangeEventHandler(ByVal sender As Object, ByVal e As GeneralAttributesRowChangeEvent)

	<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
	Public Delegate Sub IgnoredModulesRowChangeEventHandler(ByVal sender As Object, ByVal e As IgnoredModulesRowChangeEvent)

	<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>
	Public Delegate Sub PropertiesRowChangeEventHandler(ByVal sender As Object, ByVal e As PropertiesRowChangeEvent)

End Class
