' Turns the script strings found in an ASP/HTML file into child rows of a translation grid node,
' one row per parsed script entry. Each string gets a string ID, from the parser or, for named
' resources, from the project's resource lookup. An ID unknown to the translation store is
' registered there with its text as original-language text. Consecutive rows ending at the same
' statement position share one list, so they can be treated as one line.
Imports EnvDTE
Imports EnvDTE80
Imports System.ComponentModel
Imports Microsoft.VisualStudio.Shell.Interop
Imports MultiLang.MultiLangProject

Imports MultiLang.clsCodeParser
Imports MultiLang.VSLangProj
Imports MultiLang.VSLangProj80
Imports MultiLangCodeParser
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.CodeAnalysis
Imports MultiLangProjectDatabase.clsProjectSettings
Imports TreeGridViewVirtual
Imports System.Collections.Immutable
Imports MultiLang.MultiLangProjectDatabase
Imports MultiLang.VBaProject
Imports MultiLang.MultiLangCodeParser

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements System.ComponentModel.INotifyPropertyChanged


    Private Async Function AddAspScriptNodesAsync(ScriptNode As clsLanguageGridRow, hni As HtmlStringInfo, foc As clsFormOrControl, DisabledNodeType As enumNodeType) As Task

        Dim FormName = foc.InternalName
        Dim ProjectInfo = foc.MLProject
        Dim ScriptNode2 As clsLanguageGridRow = Nothing
        Dim EndOfStatement2 As Integer = -1
        Dim lstNodesOnSameLine As List(Of clsLanguageGridRow) = Nothing
        ' Each iteration restarts from DisabledNodeType, which changes only for a named resource
        ' or a string with a valid ID.
        For Each ss In hni.ScriptNodes
            Dim ScriptStringInfo = ss
            Dim NodeType = DisabledNodeType

            Dim ResName = String.Format(ml_string(1547, "Script at Line {0}"), ScriptStringInfo.InnerLine)

            Dim iStringId = ScriptStringInfo.StringID
            Dim orgtext = ScriptStringInfo.Text
            Dim EndOfStatement = ScriptStringInfo.EndOfStatement

            Dim resFileName As String = Nothing
            If ScriptStringInfo.IsNamedResource Then
                SetNamedResource(NodeType)
                resFileName = ScriptStringInfo.NamedResource.ResourceName

                ' For a named resource, the parser's ID is replaced by one found or created from
                ' the resource file name and resource name.
                iStringId = Await ProjectInfo.GetOrCreateStringIdForPropertyAsync(ScriptStringInfo.NamedResource.ResourceFile.Filename, resFileName, resFileName, ScriptStringInfo.Text)
            End If
            ' -1 marks a string without an ID. Its row is still added but keeps the disabled node
            ' type and gets no store entry.
            If iStringId <> -1 Then
                Dim ExistingStringId = ProjectInfo.TranslationStore.GetStringID(iStringId)
                SetEnabled(NodeType)
                ' Only an ID missing from the store is seeded, so existing entries are left
                ' untouched.
                If ExistingStringId Is Nothing Then
                    Await ProjectInfo.TranslationStore.NewStringIDAsync(iStringId)
                    Dim InitialCulture = Await ProjectInfo.OriginalLanguageAsync
                    Await ProjectInfo.StoreTextAsync(iStringId, InitialCulture, orgtext, ITranslation.enumTranslationStatus.tsOriginalText)
                End If
            End If


            Dim LanguageGridRow As New clsLanguageGridRow(NodeType, ProjectInfo, ResName, FormName, foc.MainFile, ss)
            ScriptNode.Nodes.Add(LanguageGridRow)
            LanguageGridRow.OriginalText = orgtext
            LanguageGridRow.StringId = iStringId

            LanguageGridRow.IsHidden = ScriptStringInfo.IsHiddenLine
            LanguageGridRow.IsHiddenBlock = ScriptStringInfo.IsHiddenBlock
            LanguageGridRow.IsHiddenString = ScriptStringInfo.IsHiddenString
            LanguageGridRow.IsVerbatim = ScriptStringInfo.IsVerbatim
            LanguageGridRow.FullName = resFileName
            LanguageGridRow.SortKey = $"{ScriptStringInfo.InnerLine:D5}_{ScriptStringInfo.InnerChar:D5}"

            ' Only the immediately preceding row is compared. On the first match a list holding
            ' the previous row is created, and later matches append to that same instance.
            If EndOfStatement = EndOfStatement2 Then
                If lstNodesOnSameLine Is Nothing Then
                    lstNodesOnSameLine = New List(Of clsLanguageGridRow)
                    lstNodesOnSameLine.Add(ScriptNode2)
                    ScriptNode2.OnSameLine = lstNodesOnSameLine
                End If
                lstNodesOnSameLine.Add(LanguageGridRow)
                LanguageGridRow.OnSameLine = lstNodesOnSameLine
            Else
                lstNodesOnSameLine = Nothing
            End If

            ScriptNode2 = LanguageGridRow
            EndOfStatement2 = EndOfStatement
        Next
    End Function

End Class
