' Keeps named settings as rows of the GeneralAttributes table, each holding a text form and a
' numeric form of one value. The Boolean, Integer and String setters convert a value into both
' forms and pass it to a single add-or-update routine. Removal deletes the matching row. Every
' change that touches a row then awaits InternalWriteXmlIfNotBulkUpdateAsync. The file also
' declares row-change event handler delegates for four tables.
Imports System.Data.SqlServerCe
Imports MultiLangProjectDatabase.PdbXml_TranslationStoreTableAdapters

Partial Public Class PdbXml_TranslationStore
    Inherits Global.System.Data.DataSet
    Implements ITranslationStore

#Region "Area to save single generall attributes to resp values"

    ''' <summary>
    ''' FindByName returns Nothing for an unknown name, so a new row is added; otherwise both
    ''' columns of the existing row are overwritten. The write step runs in either case.
    ''' </summary>
    Private Async Function SaveAttributeAsync(Name As String, TextVal As String, NumVal As Integer) As Task
        Dim oRow As GeneralAttributesRow
        oRow = Me.GeneralAttributes.FindByName(Name)
        If (oRow Is Nothing) Then
            oRow = Me.GeneralAttributes.AddGeneralAttributesRow(Name, TextVal, NumVal)
        Else
            oRow.TextValue = TextVal
            oRow.NumValue = NumVal
        End If
        Await InternalWriteXmlIfNotBulkUpdateAsync()
    End Function

    Private Async Function SetBooleanAttributeAsync(Name As String, NewValue As Boolean) As Task
        ' True is stored as "True" and 1, and False as "False" and 0, so either column can be read
        ' back.
        Await SaveAttributeAsync(Name, CStr(If(NewValue, "True", "False")), CInt(If(NewValue, 1, 0)))
    End Function
    Private Async Function SetIntegerAttributeAsync(Name As String, NewValue As Integer) As Task
        ' For example, 42 is stored as "42" and 42.
        Await SaveAttributeAsync(Name, NewValue.ToString(), NewValue)
    End Function
    Private Async Function SetStringAttributeAsync(Name As String, NewValue As String) As Task
        ' NumValue is always 0 for strings.
        Await SaveAttributeAsync(Name, NewValue, 0)
    End Function
    Private Async Function RemoveAttributeAsync(Name As String) As Task
        Dim oRow As GeneralAttributesRow
        oRow = Me.GeneralAttributes.FindByName(Name)
        ' An unknown name changes nothing and skips the write.
        If Not (oRow Is Nothing) Then
            oRow.Delete()
            Await InternalWriteXmlIfNotBulkUpdateAsync()
        End If
    End Function
#End Region

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Delegate Sub GeneralAttributesRowChangeEventHandler(ByVal sender As Object, ByVal e As GeneralAttributesRowChangeEvent)

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Delegate Sub GeneralIdsRowChangeEventHandler(ByVal sender As Object, ByVal e As GeneralIdsRowChangeEvent)

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Delegate Sub GeneralTextsRowChangeEventHandler(ByVal sender As Object, ByVal e As GeneralTextsRowChangeEvent)

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "16.0.0.0")>  _
    Public Delegate Sub LanguagesRowChangeEventHandler(ByVal sender As Object, ByVal e As LanguagesRowChangeEvent)

End Class
