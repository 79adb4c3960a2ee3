' Writes edited original-language text from dirty grid rows back into the project's forms, markup,
' source files and resx files, then refreshes the rows and the scan cache. The work runs in three
' passes, each grouped by project: controls-tab rows, source-code rows, then additional-resource
' rows. Each pass reads TextForUpdate from the rows, so the two closing calls must stay after all
' three passes.
Imports System.ComponentModel
Imports MultiLangCommon

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged

    Private Async Function UpdateOriginalStringDirtyNodesAsync(dirtyNodes As List(Of clsLanguageGridRow)) As Task
        ' ToHashSet makes each project run once, however many of its rows are dirty. Projects are
        ' matched by reference (Is), not by value.
        For Each projInfoEx In (From x In dirtyNodes Where IsControlsTab(x.NodeType) Select x.MLProject).ToHashSet
            Dim localFacs As New List(Of clsFormOrControl)
            ' Component names come from every dirty row of this project, not only from
            ' controls-tab rows. Names that FindByInternalName cannot resolve, and web pages, are
            ' dropped here.
            For Each func In (From x In dirtyNodes Where x.MLProject Is projInfoEx Select x.ComponentName).ToHashSet
                Dim localFac As clsFormOrControl = projInfoEx.FormsAndControls.FindByInternalName(func)
                If localFac IsNot Nothing AndAlso Not localFac.UiType = enumFormOrControl.WebPage Then
                    localFacs.Add(localFac)
                End If
            Next
            ' Only WinForms projects with native support register the collected forms, and they do
            ' it before any form is updated.
            If projInfoEx.WindowsForms AndAlso projInfoEx.NativeSupport Then
                SetLocalizableFacs(localFacs)
            End If

            For Each localFac In localFacs
                ' Managed WinForms forms go through the designer when alternative support is on or
                ' the designer is already open in a language. Every other form only gets its
                ' original language marked dirty.
                If IsWinForms(localFac.UiType) AndAlso projInfoEx.ManagedCode = True AndAlso
                        (projInfoEx.AlternativeSupport OrElse IsDesignerOpenInLanguage(localFac.MainPit, Nothing)) Then
                    Await UpdateNodesInDesignerWindowAsync(projInfoEx, localFac.MainPit, dirtyNodes,
                        enumUpdateSource.TextForUpdate, "")
                Else
                    localFac.SetDirtyLanguage(projInfoEx.OriginalIetfTag)
                End If

                ' Because this is an If/ElseIf, a web project never takes the XAML branch, even if
                ' it is also flagged as a store app.
                If projInfoEx.WebProject Then
                    Dim aspNodes As New List(Of clsLanguageGridRow)
                    For Each row In dirtyNodes
                        If row.MLProject Is projInfoEx AndAlso row.ComponentName = localFac.InternalName Then
                            If IsAsp(row.NodeType) OrElse IsAspScript(row.NodeType) Then
                                ' Rows that use named resources are left out of the in-place
                                ' markup edit.
                                If Not IsNamedResourceEnabled(row.NodeType) Then
                                    aspNodes.Add(row)
                                End If
                            End If
                        End If
                    Next
                    If aspNodes.Count > 0 Then
                        Using pathEdit As New TextViewWrapper(localFac.MainPit, False)
                            ' The edits are applied from the highest inner position to the lowest.
                            ' With rows at offsets 10 and 50, rewriting offset 50 first leaves
                            ' offset 10 still pointing at its text.
                            aspNodes.Sort(AddressOf clsLanguageGridRow.CompareInnerPosDescending2)
                            For Each row In aspNodes
                                If IsAsp(row.NodeType) Then
                                    ' Inferred attributes and inferred tag text have no literal
                                    ' text to rewrite, so they are skipped.
                                    If IsSameBasicType(row.NodeType, enumNodeType.ntAspInferredAttrib) OrElse
                                            IsSameBasicType(row.NodeType, enumNodeType.ntAspTagInferredText) Then
                                        'Do nothing.
                                    Else
                                        ' CType throws if the row is not backed by an
                                        ' HtmlStringInfo. Script rows below use TryCast and are
                                        ' skipped quietly instead.
                                        Dim htmlInfo = CType(row.AssociatedObject, HtmlStringInfo)
                                        ' Positions are loaded against this wrapper before the
                                        ' insert and saved after it. The next row's edit therefore
                                        ' starts from current offsets.
                                        htmlInfo.LoadEditPositions(pathEdit)
                                        Await htmlInfo.InsertTextAttributeAsync(pathEdit, row.TextForUpdate)
                                        htmlInfo.SaveEditPositions()
                                    End If
                                ElseIf IsAspScript(row.NodeType) Then
                                    If (Not IsNamedResource(row.NodeType)) Then
                                        Dim sourceInfo = TryCast(row.AssociatedObject, SourceStringInfo)
                                        If sourceInfo IsNot Nothing Then
                                            Await QuickUpdateStringAsync(sourceInfo, row.TextForUpdate, pathEdit,
                                                projInfoEx.ProgrammingLanguage)
                                        End If
                                    End If
                                End If
                            Next
                            ' The buffer is saved once, conditionally, after every markup row of
                            ' this form has been applied.
                            pathEdit.SaveConditional()
                        End Using
                    End If

                ElseIf projInfoEx.WindowsStoreApp Then
                    XamlParser.UpdateOriginalString(dirtyNodes, localFac)
                End If
            Next
        Next

        For Each projInfoEx In (From x In dirtyNodes Where IsSourceCode(x.NodeType) Select x.MLProject).ToHashSet
            Dim updatedDocuments As New HashSet(Of clsFile)
            For Each row In dirtyNodes
                If IsSourceCode(row.NodeType) AndAlso row.MLProject Is projInfoEx Then
                    If IsLocalizer(row.NodeType) Then
                        Dim sourceNode = TryCast(row, clsSourceNode)
                        ' Only localizer rows whose original text equals their full name are
                        ' identifier rows. These are renamed instead of having their text
                        ' replaced.
                        If sourceNode IsNot Nothing AndAlso row.OriginalText = row.FullName Then
                            Dim identifier = row.FullName
                            Dim Text = row.TextForUpdate
                            Dim projInfo = projInfoEx.ProjectInfo
                            ' The property is looked up by class and old identifier. If none is
                            ' found, the row and its resource nodes are still renamed below.
                            Dim newProperty = projInfo.FindProperty(sourceNode.ClassName, identifier)
                            If newProperty IsNot Nothing Then
                                Await projInfo.SetNameAsync(newProperty, Text)
                                Await projInfo.SetResourceNameAsync(newProperty, Text)
                                Await projInfo.SavePropertiesAsync()
                            End If
                            projInfo = Nothing
                            row.FullName = Text
                            Dim rootResourceStringsNode As clsLanguageGridRow =
                                    CType(RootNodeResources(projInfoEx).Nodes.FirstOrDefault(
                                        Function(n) IsSignificantlySimilarTo(sourceNode, n)), clsLanguageGridRow)
                            ' Child resource nodes that still carry the old identifier get both
                            ' Name and FullName changed to the new text.
                            For Each childNode As clsLanguageGridRow In rootResourceStringsNode.Nodes
                                If childNode.FullName = identifier Then
                                    childNode.Name = Text
                                    childNode.FullName = Text
                                End If
                            Next
                            ' Every language of the project is marked dirty for this class,
                            ' because the resource key changed for all of them.
                            For Each langInfo In projInfoEx.Languages()
                                projInfoEx.DirtyAspCoreLanguages.Add(sourceNode.ClassName, langInfo.IetfTag)
                            Next
                            ' The HashSet keeps each file updated once, even when several rows
                            ' share it.
                            updatedDocuments.Add(row.File)
                        End If
                    ElseIf IsDisplayAttribute(row.NodeType) Then
                        updatedDocuments.Add(row.File)
                    ElseIf IsValidationAttribute(row.NodeType) Then
                        updatedDocuments.Add(row.File)
                    Else
                        ' Plain source strings are rewritten in the file only when named resources
                        ' are not enabled for their type.
                        If Not IsNamedResourceEnabled(row.NodeType) Then
                            updatedDocuments.Add(row.File)
                        End If
                    End If
                End If
            Next
            ' Each file receives the full dirty list, so the call must pick out its own rows from
            ' it.
            For Each doc In updatedDocuments
                Await UpdateSpecificNodesInSourceCodeAsync(doc, dirtyNodes)
            Next
        Next

        ' This third pass handles only web pages: rows whose component resolves to a WebPage form.
        For Each projInfoEx In (From x In dirtyNodes Where IsAdditionalResources(x.NodeType) Select x.MLProject).
                    ToHashSet
            Dim webPages As New List(Of clsFormOrControl)
            For Each webFile In (From x In dirtyNodes Where x.MLProject Is projInfoEx Select x.ComponentName).
                        ToHashSet
                Dim localFac As clsFormOrControl = projInfoEx.FormsAndControls.FindByInternalName(webFile)
                If localFac IsNot Nothing AndAlso localFac.UiType = enumFormOrControl.WebPage Then
                    webPages.Add(localFac)
                End If
            Next
            For Each webPage In webPages
                ' The export target is the form's first file name.
                Dim file As String = webPage.MainPit.FileNames(0)
                Log("Exporting to " & file)
                Await projInfoEx.ResXUtil.ExportSpecificNodesToOriginalResxAsync(file,
                                                                                 webPage.InternalName,
                                                                                 dirtyNodes)
            Next
        Next
        ' This runs only after all passes, since each pass reads the rows' TextForUpdate.
        CopyUpdateTextToOriginalText(dirtyNodes)
        UpdateScanResultsCacheAllProjects(dirtyNodes)
    End Function


End Class
