' Makes sure a Roslyn project has a class for each custom attribute used in the source. It looks
' at an attribute node whose name has the ml_ or ma_ prefix, searches the node's project for a
' matching class, and adds one when none is found.
Imports System.Collections.Immutable
Imports System.ComponentModel
Imports System.Runtime.ExceptionServices
Imports System.Windows.Controls
Imports System.Windows.Media.Animation
Imports DocumentFormat.OpenXml.Wordprocessing
Imports EnvDTE
Imports EnvDTE80
Imports Microsoft
Imports Microsoft.CodeAnalysis
Imports Microsoft.VisualStudio
Imports Microsoft.VisualStudio.CommandBars
Imports Microsoft.VisualStudio.LanguageServices
Imports Microsoft.VisualStudio.Shell
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.Text.Classification
Imports MultiLang.clsLanguageGridRow
Imports MultiLangCommon
Imports MultiLangProject

Partial Public Class ctlToolWindow
    Inherits System.Windows.Forms.UserControl
    Implements INotifyPropertyChanged

    Private Async Function InsertAttributeClassesRoslynAsync(SourceNode As clsSourceNode, cf As clsFile) As Task

        Dim language = cf.RoslynLanguageName
        Dim fiProject As ProjectInfoEx = SourceNode.MLProject

        If IsAttribute(SourceNode.NodeType) Then
            Dim si As SourceStringInfo = SourceNode.ParserInfo
            Dim attribname As String = si.AttribName
            ' Display and validation attributes are excluded. Only names that start with ml_ or
            ' ma_ pass, and these prefixes are case-sensitive.
            If Not IsDisplayAttribute(SourceNode.NodeType) AndAlso
                    Not IsValidationAttribute(SourceNode.NodeType) AndAlso
                    (attribname.StartsWith("ml_") OrElse attribname.StartsWith("ma_")) Then
                ' The search uses the full class name, so "ml_Foo" becomes "ml_FooAttribute",
                ' while "ml_BarAttribute" is left as it is.
                If Not attribname.EndsWith("Attribute") Then
                    attribname = attribname & "Attribute"
                End If
                Dim cs = Await _RoslynUtil.FindClassInProjectAsync(language, fiProject.RoslynProject, attribname)
                If cs Is Nothing Then
                    ' The class is added only when the lookup returns Nothing, which avoids
                    ' duplicates. Substring(3) drops the three-character prefix, so
                    ' "ml_FooAttribute" is passed as "FooAttribute".
                    Await AddAttributeClassRoslynAsync(fiProject, language, attribname, attribname.Substring(3))
                End If
            End If
        End If

    End Function

End Class
