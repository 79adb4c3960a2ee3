' Finds the parent, and optionally the grandparent, of a project item by walking the containing
' project's item tree depth first and comparing items by reference. At each item the direct
' children are checked for the sought item before recursing into them. Items at the project's top
' level have no ProjectItem parent, so searches for them yield Nothing.
Imports EnvDTE

Module modParentOfProjectItem

    Friend Function ParentOfProjectItem(ByVal SearchPit As EnvDTE.ProjectItem) As EnvDTE.ProjectItem
        Dim MyProject As Project = modGlobal.ContainingProjectOrNothing(SearchPit)
        If Not MyProject Is Nothing Then
            For Each ProjectItem As EnvDTE.ProjectItem In MyProject.ProjectItems
                Dim parentPit As EnvDTE.ProjectItem = RecursiveParentOfProjectItem(ProjectItem, SearchPit)
                If Not parentPit Is Nothing Then
                    Return parentPit
                End If
            Next
        End If
        Return Nothing
    End Function

    Private Function RecursiveParentOfProjectItem(ByVal CurrentPit As EnvDTE.ProjectItem, ByVal SearchPit As EnvDTE.ProjectItem) As EnvDTE.ProjectItem
        If Not CurrentPit.ProjectItems Is Nothing Then
            For Each ChildPit As EnvDTE.ProjectItem In CurrentPit.ProjectItems()
                If ChildPit Is SearchPit Then
                    Return CurrentPit
                End If
            Next
            For Each ChildPit As EnvDTE.ProjectItem In CurrentPit.ProjectItems
                Dim parentPit As EnvDTE.ProjectItem = RecursiveParentOfProjectItem(ChildPit, SearchPit)
                If Not parentPit Is Nothing Then
                    Return parentPit
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Example: in Project &gt; A &gt; B &gt; C, searching for C gives Parent B and GrandParent A;
    ''' searching for B gives Parent A and GrandParent Nothing.
    ''' </summary>
    Friend Sub GrandParentOfProjectItem(ByVal SearchPit As EnvDTE.ProjectItem, ByRef Parent As EnvDTE.ProjectItem, ByRef GrandParent As EnvDTE.ProjectItem)
        Dim MyProject As Project = modGlobal.ContainingProjectOrNothing(SearchPit)
        ' Both outputs are cleared first, so a failed search or a missing containing project
        ' returns Nothing for each.
        Parent = Nothing
        GrandParent = Nothing
        If Not MyProject Is Nothing Then
            For Each ProjectItem As EnvDTE.ProjectItem In MyProject.ProjectItems
                RecursiveGrandParentOfProjectItem(ProjectItem, SearchPit, Parent, GrandParent)
                ' The outer loop stops once Parent is found, since the recursion has already
                ' settled both results by then.
                If Not Parent Is Nothing Then
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub RecursiveGrandParentOfProjectItem(ByVal CurrentPit As EnvDTE.ProjectItem, ByVal SearchPit As EnvDTE.ProjectItem, ByRef Parent As EnvDTE.ProjectItem, ByRef GrandParent As EnvDTE.ProjectItem)
        If Not CurrentPit.ProjectItems Is Nothing Then
            For Each ChildPit As EnvDTE.ProjectItem In CurrentPit.ProjectItems
                If ChildPit Is SearchPit Then
                    Parent = CurrentPit
                    Return
                End If
            Next
            For Each ChildPit As EnvDTE.ProjectItem In CurrentPit.ProjectItems
                RecursiveGrandParentOfProjectItem(ChildPit, SearchPit, Parent, GrandParent)
                If Not Parent Is Nothing Then
                    ' Only the first level unwinding after Parent is found sets GrandParent;
                    ' higher levels see it already set and simply return.
                    If GrandParent Is Nothing Then
                        GrandParent = CurrentPit
                    End If
                    Return
                End If
            Next
        End If
    End Sub
End Module
