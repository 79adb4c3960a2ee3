' Collects the items of a Visual Studio project into a list by walking its item tree recursively.
' Only physical files that pass a chosen filter and exist on disk are kept. The constructor starts
' the walk at the project's top-level items. AddChildren tests each item, passes the ones it keeps
' to AddInternal, then descends into that item's children. Lookups by name or by file path then
' scan the collected list, ignoring case.
Option Explicit On
Imports EnvDTE
Imports System.IO

Public Class clsProjectItemArray
    Inherits List(Of ProjectItem)

    ''' <summary>
    ''' Each filter applies only to items whose Kind is a physical file, and the whole tree is
    ''' walked whichever filter is chosen.
    ''' </summary>
    Enum enumFilter
        AbsolutelyAllFiles
        AllExceptResX
        AllExceptAspX
        AllExceptAspXOrResX
        AllExceptDesigner
        WithFileCodeModel
        WithFileCodeModelExceptDesigner
        OnlyResX
    End Enum

    Public Sub New()
    End Sub

    ''' <summary>
    ''' With no filter given, every item except .resx and .resw ones is collected.
    ''' </summary>
    Public Sub New(ByVal Proj As Project, Optional ByVal Filter As enumFilter = enumFilter.AllExceptResX)
        AddChildren(Proj.ProjectItems, Filter)
    End Sub

    ''' <summary>
    ''' Returns the first match in the order the items were collected (each parent before its
    ''' children), or Nothing if no item matches.
    ''' </summary>
    Public Function FindByName(ByVal PitName As String) As ProjectItem
        For Each Pit As ProjectItem In Me
            If String.Compare(Pit.Name, PitName, True) = 0 Then Return Pit
        Next
        Return Nothing
    End Function

    Public Function FindByFullPath(ByVal FullPath As String) As ProjectItem
        For Each Pit As ProjectItem In Me
            Dim I As Integer
            ' File names are indexed from 1 to FileCount, and every file of each item is checked.
            For I = 1 To Pit.FileCount
                If String.Compare(Pit.FileNames(CShort(I)), FullPath, True) = 0 Then Return Pit
            Next
        Next
        Return Nothing
    End Function

    Public Function ContainsName(ByVal PitName As String) As Boolean
        For Each Pit As ProjectItem In Me
            If String.Compare(Pit.Name, PitName, True) = 0 Then Return True
        Next
        Return False
    End Function

    Private Sub AddChildren(ByVal Pits As ProjectItems, ByVal Filter As enumFilter)
        For Each Pit As ProjectItem In Pits

            Dim Ext As String
            Dim FileCodeModelOK As Boolean = False
            ' Some items throw when Kind is read; such an item is never added, but its children
            ' are still visited below.
            Try
                If Pit.Kind = EnvDTE.Constants.vsProjectItemKindPhysicalFile Then
                    FileCodeModelOK = True
                End If
            Catch ex As Exception
                FileCodeModelOK = False
            End Try

            If FileCodeModelOK Then
                Select Case Filter
                    Case enumFilter.AbsolutelyAllFiles
                        AddInternal(Pit)

                    Case enumFilter.AllExceptDesigner
                        If ProjectItemNameContains(Pit, ".designer.") Then
                            'skip this one
                        Else
                            AddInternal(Pit)
                        End If

                    Case enumFilter.AllExceptResX
                        Ext = DotExtension(Pit)
                        ' If DotExtension returns ".RESW", the compare ignores case and returns 0,
                        ' so the item is skipped.
                        If String.Compare(Ext, ".resx", True) = 0 OrElse String.Compare(Ext, ".resw", True) = 0 Then
                            'skip this one
                        Else
                            AddInternal(Pit)
                        End If

                    Case enumFilter.AllExceptAspX
                        Ext = DotExtension(Pit)
                        If String.Compare(Ext, ".aspx", True) = 0 Then
                            'skip this one
                        Else
                            AddInternal(Pit)
                        End If

                    Case enumFilter.AllExceptAspXOrResX
                        Ext = DotExtension(Pit)
                        If String.Compare(Ext, ".aspx", True) = 0 OrElse String.Compare(Ext, ".resx", True) = 0 OrElse String.Compare(Ext, ".resw", True) = 0 Then
                            'skip this one
                        Else
                            AddInternal(Pit)
                        End If

                    Case enumFilter.WithFileCodeModel
                        If SupportsFileCodeModel(Pit) Then
                            AddInternal(Pit)
                        Else
                            'skip this one
                        End If

                    Case enumFilter.WithFileCodeModelExceptDesigner
                        ' AndAlso means ProjectItemNameContains runs only for items that pass
                        ' SupportsFileCodeModel.
                        If SupportsFileCodeModel(Pit) AndAlso Not ProjectItemNameContains(Pit, ".designer.") Then
                            AddInternal(Pit)
                        Else
                            'skip this one
                        End If

                    Case enumFilter.OnlyResX
                        Ext = DotExtension(Pit)
                        If String.Compare(Ext, ".resx", True) = 0 OrElse String.Compare(Ext, ".resw", True) = 0 Then
                            AddInternal(Pit)

                        Else
                            'Skip lots of items
                        End If
                    ' Any other filter value adds nothing, but the walk into the item's children
                    ' still runs.
                    Case Else

                End Select
            End If
            ' The walk recurses whether or not the item was added, so files inside folders are
            ' reached. An error while reading the children skips only that item's subtree.
            Try
                If Pit.ProjectItems IsNot Nothing Then
                    AddChildren(Pit.ProjectItems, Filter)
                End If
            Catch ex As Exception
                'Do nothing, this can occur for deleted CS file in SharedDB Project
            End Try
        Next
    End Sub

    Private Sub AddInternal(ByVal Pit As ProjectItem)
        ' An item is added only if its first file name exists on disk, and an item already in the
        ' list is not added twice.
        If File.Exists(Pit.FileNames(0)) AndAlso Not Me.Contains(Pit) Then Add(Pit)
    End Sub

End Class
