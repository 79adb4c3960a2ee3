' Finds the languages of a Windows Store app project by walking its project items: a top-level
' "Strings" item whose children are named after cultures, each holding a Resources.resw file. Each
' valid culture not already known is added through AddToPdbAsync, and the caller learns of it
' through the shared LanguageAdded flag. A second function resolves the form-or-control entry for
' named resources and caches it on FormsAndControls(p). It tries the bare file name, then a path
' under NamedResxDirectoryRel, before creating the file.
Option Explicit On
Option Strict On

Imports EnvDTE
Imports MultiLangBase
Imports MultiLangCommon
Imports MultiLangProject

Partial Public Module ProjectInfoExtensions

    <System.Runtime.CompilerServices.Extension>
    Private Async Function GetLanguagesFromWindowsStoreAppAsync(p As ProjectInfoEx, LanguageAdded As Ref(Of Boolean)) As Task

        For Each pi1 As EnvDTE.ProjectItem In p.Project.ProjectItems
            ' Only the first item of this Kind named "Strings" (case-insensitive) is scanned,
            ' because the Exit For after the inner loop stops the outer loop.
            If pi1.Kind = "{6BB5F8EF-4483-11D3-8BCF-00C04F8EC28C}" AndAlso pi1.Name.EqualsNoCase("Strings") Then
                For Each pi2 As EnvDTE.ProjectItem In pi1.ProjectItems
                    If pi2.Kind = "{6BB5F8EF-4483-11D3-8BCF-00C04F8EC28C}" Then
                        Dim Culture As String = pi2.Name

                        Dim c As System.Globalization.CultureInfo = Nothing
                        Try
                            ' GetCultureInfo throws for names that are not cultures, such as a
                            ' subfolder named "Images". The catch turns that into Nothing, so that
                            ' folder is skipped.
                            c = System.Globalization.CultureInfo.GetCultureInfo(Culture)
                        Catch ex As Exception
                            c = Nothing
                        End Try
                        If c Is Nothing Then Continue For

                        For Each pi3 As EnvDTE.ProjectItem In pi2.ProjectItems
                            If pi3.Kind = "{6BB5F8EE-4483-11D3-8BCF-00C04F8EC28C}" AndAlso String.Compare(pi3.Name, "Resources.resw", True) = 0 Then
                                ' Cultures already registered are skipped, so a repeated run adds
                                ' no duplicates and leaves LanguageAdded unchanged.
                                If Not Languages(p).ExistsByIetfTag(Culture) Then
                                    Dim l2 As New MyCultureInfo(c)
                                    Await Languages(p).AddToPdbAsync(l2, p.TranslationStore)
                                    LanguageAdded.Value = True
                                End If
                                ' One matching Resources.resw is enough to accept the culture, so
                                ' the remaining files are not examined.
                                Exit For
                            End If
                        Next
                    End If
                Next
                Exit For
            End If
        Next

    End Function

    <System.Runtime.CompilerServices.Extension>
    Friend Async Function GetFocForNamedResourcesAsync(p As ProjectInfoEx) As Task(Of clsFormOrControl)
        ' Lookup order is the cached value, then FileForNamedResources as given, then a built
        ' path, and creation comes last.
        If FormsAndControls(p).FocForNameResources Is Nothing Then
            FormsAndControls(p).FocForNameResources = FormsAndControls(p).FindByInternalName(p.FileForNamedResources)
        End If
        If FormsAndControls(p).FocForNameResources Is Nothing Then
            Dim filename As String = Nothing
            If p.WindowsStoreApp Then
                ' For Store apps the file sits in the original language's subfolder, for example
                ' dir\en-US\file. Otherwise it sits directly in the directory.
                filename = p.NamedResxDirectoryRel & "\" & p.OriginalIetfTag & "\" & p.FileForNamedResources
            Else
                filename = p.NamedResxDirectoryRel & "\" & p.FileForNamedResources
            End If
            FormsAndControls(p).FocForNameResources = FormsAndControls(p).FindByInternalName(filename)
        End If
        If FormsAndControls(p).FocForNameResources Is Nothing Then
            ' The file is created only when both lookups fail, and the result is cached so later
            ' calls return it directly.
            FormsAndControls(p).FocForNameResources = Await ResXUtil(p).CreateNamedResourceFile()
        End If
        Return FormsAndControls(p).FocForNameResources
    End Function

    Private Enum ExtensionAction
        None = 0
        Add = 1
        Replace = 2
    End Enum

End Module
