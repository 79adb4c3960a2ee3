' Applies a chosen StringId to selected language-grid rows, either by rewriting the source text of
' ASP script and HTML string resources or by storing the id for control properties in the project
' database. Both functions filter the selected rows by node type, group them per project and, when
' a named resource is among them, look up once per project the resource name whose database
' property carries the StringId. Text edits run file by file through a TextViewWrapper on a
' checked-out project item: positions are corrected first, then rows are edited from the end of
' the file backwards. Property updates mark each affected file dirty afterwards.
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.TextManager.Interop
Imports EnvDTE
Imports EnvDTE80
Imports VB = Microsoft.VisualBasic
Imports VSLangProj80
Imports MultiLangProject
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.Text.Data
Imports Microsoft.VisualStudio.Text.Outlining
Imports VSLangProj
Imports Microsoft.VisualStudio.Text.Operations
Imports Microsoft.VisualStudio.OLE.Interop
Imports Microsoft.VisualStudio.Text
Imports Microsoft.VisualStudio.Shell
Imports MultiLangCommon
Imports MultiLangServices
Imports Microsoft.VisualStudio.Text.Editor
Imports Microsoft.VisualStudio.Text.Classification

Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports MultiLangProjectDatabase
Imports System.Web

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged

    Friend Async Function UpdateStringIdsInAspScriptForNodesAsync(SelectedNodes As List(Of clsLanguageGridRow), StringId As Integer) As Task
        'update StringIds of given rows
        'the given selected rows are a mix of controls, properties and named resources


        Dim jUpdateInAspScriptHash As New HashSet(Of clsLanguageGridRow)(SelectedNodes.Where(Function(n) IsAspScript(n.NodeType) OrElse n.NodeType = enumNodeType.ntHtmlStringResource))
        ' Work is grouped per project because the named resource name and its namespace prefix are
        ' resolved per project.
        Dim usedProjects = jUpdateInAspScriptHash.Select(Function(x) x.MLProject).ToHashSet
        For Each p In usedProjects
            Dim projectItems = jUpdateInAspScriptHash.Where(Function(n) n.MLProject Is p).ToHashSet
            Dim namedResourceChanged As Boolean = False
            Dim namedResourceName As String = Nothing

            If projectItems.Any(Function(n) IsNamedResource(n.NodeType)) Then
                ' The name comes from the first property of the project's named-resource file
                ' whose StringID matches, so every named-resource row of this project is pointed
                ' at that one resource.
                Dim localResourceDBProperty = p.ProjectInfo.PropertiesForComponent(p.FileForNamedResources).FirstOrDefault(Function(prop) prop.StringID = StringId)
                namedResourceName = localResourceDBProperty.ResourceName
            End If

            For Each f In projectItems.Select(Function(x) x.File).ToHashSet
                Dim internalName As String = f.InternalName
                Dim foc = f.ParentFOC
                ' Rows whose file has no parent are left untouched, and nothing is checked out or
                ' saved for them.
                If foc Is Nothing Then Continue For

                Dim pit = foc.MainPit
                CheckOutProjectItem(pit)
                Using DTE = New TextViewWrapper(pit, False)
                    Dim rowsForFile = projectItems.Where(Function(n) n.File Is f).ToList
                    ' Edit positions of this file's rows are brought up to date against the
                    ' current text before any insertion relies on them.
                    Dim jNodesChanged = Await LineNumberCorrectHtmlMultipleAsync(rowsForFile, internalName, DTE, foc, True)
                    namedResourceChanged = namedResourceChanged OrElse jNodesChanged

                    ' Processing rows from the highest position down means text inserted for one
                    ' row does not shift the positions of rows still waiting to be edited.
                    rowsForFile.Sort(AddressOf clsLanguageGridRow.CompareInnerPosDescending2)     ' sortfunction used by original code. so we need it on HTML files

                    For Each row In rowsForFile
                        row.StringId = StringId
                        'note that the name must be an unprefixed name, not a full name with prefix Namespace
                        If IsNamedResource(row.NodeType) Then

                            ' Named Resources are done in one step
                            If row.FullName = namedResourceName Then
                                ' A row already named after the target resource needs no text
                                ' change; its StringId was still set just above.
                                Continue For
                            End If

                            ' The long form of the prefix is built once per row and is what both
                            ' branches below write into the source.
                            Dim prefix As String = p.PrefixNamespaceForNamedResources(namedResourceName, GetResource.ForceLong)
                            If row.NodeType = enumNodeType.ntHtmlStringResource Then
                                'for HTMLstring Named Resources

                                Dim htmlSi As HtmlStringInfo = row.AssociatedObject
                                ' FullName is switched to the resource name before the insert, so
                                ' a repeated call skips this row through the check above.
                                row.FullName = namedResourceName

                                'Ensure that edit positions are correct and up to date
                                htmlSi.LoadEditPositions(DTE)

                                ' Positions are reloaded from the view right before the insert and
                                ' saved right after, so the stored positions include the inserted
                                ' prefix.
                                Await htmlSi.InsertTextAsync(prefix, DTE)
                                htmlSi.SaveEditPositions()


                            ElseIf IsNamedResourceEnabled(row.NodeType) Then
                                'for non-Html Named resources only:
                                'Case Changing StringId and Caption of a named Resource
                                'e.g. aspx CS without HTMLPrefix


                                Dim AspScriptSRI As SourceStringInfo = row.AssociatedObject
                                row.FullName = namedResourceName

                                ' For non-HTML named resources the prefixed name goes in as the
                                ' outer string of the script expression instead of an HTML
                                ' insertion.
                                Await InsertAspScriptOuterStringAsync(DTE, AspScriptSRI, prefix, True)
                            End If


                        Else

                            Dim sri As SourceStringInfo = TryCast(row.AssociatedObject, SourceStringInfo)
                            If sri Is Nothing Then
                                ' Rows without source string info keep the new StringId on the
                                ' row, but nothing is written to the file.
                                Continue For
                            Else
                                row.StringId = StringId
                                sri.StringID = StringId

                                ' The project's programming language is passed along so the
                                ' inserted ML string call fits the file's source language.
                                Await QuickInsertMlStringAsync(sri, StringId, DTE, p.ProgrammingLanguage)

                            End If
                        End If

                    Next
                    ' Saving is done once per file, after all of its rows have been edited.
                    DTE.SaveConditional()

                End Using
            Next

        Next
    End Function

    Friend Async Function UpdateStringIdsInPropertiesForNodesAsync(SelectedNodes As List(Of clsLanguageGridRow), StringId As Integer) As Task
        'update StringIds of given rows
        'the given selected rows are a mix of controls, properties and named resources

        Dim jUpdateInPropertyHash As New HashSet(Of clsLanguageGridRow)(SelectedNodes.Where(Function(n) IsControls(n.NodeType)))
        ' Rows are grouped per project so the named resource lookup runs once for each project.
        Dim usedProjects = jUpdateInPropertyHash.Select(Function(x) x.MLProject).ToHashSet
        For Each p In usedProjects
            Dim projectItems = jUpdateInPropertyHash.Where(Function(n) n.MLProject Is p).ToHashSet
            Dim namedResourceName As String = Nothing

            If projectItems.Any(Function(n) IsNamedResource(n.NodeType)) Then
                Dim localResourceDBProperty = p.ProjectInfo.PropertiesForComponent(p.FileForNamedResources).FirstOrDefault(Function(prop) prop.StringID = StringId)
                ' Only XAML rows use this name below; it stays Nothing when no named-resource row
                ' belongs to the project.
                namedResourceName = localResourceDBProperty.ResourceName
            End If

            For Each row In projectItems
                Dim htmlRow As clsHtmlNode = TryCast(row, clsHtmlNode)
                Dim xmlrow As clsXamlNode = TryCast(row, clsXamlNode)
                Dim controlRow As clsControlsNode = TryCast(row, clsControlsNode)

                If htmlRow IsNot Nothing Then
                    row.StringId = StringId

                    ' HTML rows are stored under their database name and their own resource name,
                    ' while the other two kinds use the row's full name.
                    Await row.MLProject.StoreStringIdForPropertyAsync(row.ComponentName, htmlRow.DatabaseName, htmlRow.ResourceName, StringId)
                End If
                If xmlrow IsNot Nothing Then
                    row.StringId = StringId
                    ' XAML rows are stored with the project-wide named resource name rather than a
                    ' name of their own.
                    Await row.MLProject.StoreStringIdForPropertyAsync(row.ComponentName, row.FullName, namedResourceName, StringId)
                End If
                If controlRow IsNot Nothing Then
                    row.StringId = StringId
                    Await row.MLProject.StoreStringIdForPropertyAsync(row.ComponentName, row.FullName, controlRow.ResourceName, StringId)
                End If

            Next

            ' Parent files are deduplicated so each is marked only once, even when several rows
            ' share it; rows without a parent yield Nothing and are skipped.
            For Each file In projectItems.Select(Function(x) x.File.ParentFOC).ToHashSet
                If file IsNot Nothing Then
                    ' Controls are flagged for update only in ExplicitGlobal mode, but every project
                    ' language is marked dirty regardless of that mode.
                    If file.EffectiveUpdateControlsMode = enumUpdateControlsMode.ExplicitGlobal Then
                        file.MlUpdateControlsDirty = True
                    End If
                    For Each lang As MyCultureInfo In file.MLProject.Languages
                        file.SetDirtyLanguage(lang.IetfTag)
                    Next

                    If IsWPF(file.UiType) Then
                        Dim rowsForFile = projectItems.Where(Function(n) n.File.ParentFOC Is file).ToList

                        ' For WPF files the resource names are also written into the XAML nodes of
                        ' that file's rows.
                        Await XamlParser.UpdateResourceNameInNodes(rowsForFile, file)
                    End If

                End If
            Next
        Next


    End Function

End Class
