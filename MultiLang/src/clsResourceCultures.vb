' Collects the culture tags of localized .resx files in a Visual Studio project tree into the
' inherited culture collection. The constructor walks the given project items recursively and
' passes each tag it finds to AddIetfTag.
Imports System.Text.RegularExpressions

Partial Friend Class clsResourceCultures
    Inherits MyCultureInfoCollection

    ''' <summary>
    ''' The greedy prefix captures the last dot-separated segment before ".resx". For example,
    ''' "Form1.fr-FR.resx" gives "fr-FR", while "Form1.resx" has only one dot and does not match.
    ''' </summary>
    Private mRegExResFile As Regex = New Regex(".*\.([a-z\-]*)\.resx", RegexOptions.IgnoreCase)

    Sub New(Pits As EnvDTE.ProjectItems)
        MyBase.New()
        Call FindCulturesRecursive(Pits)
    End Sub

    Private Sub FindCulturesRecursive(Pits As EnvDTE.ProjectItems)
        For Each Pit As EnvDTE.ProjectItem In Pits
            If Pit IsNot Nothing Then
                ' Only items of this one fixed kind are examined for a culture.
                If Pit.Kind = "{6BB5F8EE-4483-11D3-8BCF-00C04F8EC28C}" Then
                    Dim mt = mRegExResFile.Match(Pit.Name)
                    If mt.Success Then
                        Dim cult = mt.Groups.Item(1).ToString()
                        Select Case cult.ToLower
                            Case "ascx", "aspx", "master"
                                '# we're definitely not interested in these as they are part of web pages
                            Case Else
                                '# Add Culture to collection, if it's not already there
                                AddIetfTag(cult)
                        End Select
                    End If
                End If
                ' Recursion happens for every item, whatever its kind, so .resx files nested under
                ' forms or folders are found too.
                If Pit.ProjectItems IsNot Nothing Then
                    Call FindCulturesRecursive(Pit.ProjectItems)
                End If
            End If
        Next
    End Sub

End Class
