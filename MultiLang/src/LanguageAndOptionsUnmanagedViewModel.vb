' Exposes a project's language collection and keeps one selected language for a view, with the
' selection starting at the project's first language.
Imports Microsoft.VisualStudio.Shell.Interop
Imports Microsoft.VisualStudio.Shell
Imports MultiLangProject
Imports System.ComponentModel
Imports System.Linq


Public Class LanguageAndOptionsUnmanagedViewModel

    Private _MLProject As ProjectInfoEx
    Public ReadOnly Property MLProject As ProjectInfoEx
        Get
            Return _MLProject
        End Get
    End Property

    Private _Languages As MyCultureInfoCollection
    Public ReadOnly Property Languages As MyCultureInfoCollection
        Get
            Return _Languages
        End Get
    End Property

    Private _SelectedLanguage As MyCultureInfo
    Public Property SelectedLanguage As MyCultureInfo
        Get
            Return _SelectedLanguage
        End Get
        Set(value As MyCultureInfo)
            _SelectedLanguage = value
        End Set
    End Property

    Public Sub New(p As ProjectInfoEx)
        _MLProject = p
        _Languages = p.Languages
        ' If the project has no languages, FirstOrDefault leaves the selection as Nothing; the
        ' setter raises no change notification.
        SelectedLanguage = Languages.FirstOrDefault
    End Sub

    ''' <summary>
    ''' Leaves the project, the languages and the selection all as Nothing.
    ''' </summary>
    Public Sub New()

    End Sub
End Class
