' Two bindable row models for an import list: clsImportFromResource describes one resource string
' (name, original text, numeric ID and the Selected and InProject flags) and holds, under string
' keys, clsImportFromTranslation rows that pair the project's current text with the imported text.
' Every property except IetfTag and Translations is set through SetProperty of BindableBase. A
' translation row recomputes SameText whenever either text changes, so a view can show whether the
' import differs without comparing the texts itself.
Imports MultiLangBase.ExtensionMethodsBase

Public Class clsImportFromTranslation
    Inherits MultiLangBase.BindableBase
    Private _selected As Boolean = True
    Private _inProject As Boolean = True
    Private _currentTranslation As String
    Private _importedTranslation As String
    Private _sameText As Boolean = False
    Private _IetfTag As String
    Public Property IetfTag() As String
        Get
            Return Me._IetfTag
        End Get
        Set(ByVal value As String)
            ' Plain assignment, unlike the other setters, which go through SetProperty.
            Me._IetfTag = value
        End Set
    End Property
    Public Property Selected As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            SetProperty(_selected, value)
        End Set
    End Property
    Public Property InProject As Boolean
        Get
            Return _inProject
        End Get
        Set(value As Boolean)
            SetProperty(_inProject, value)
        End Set
    End Property
    Public Property CurrentTranslation As String
        Get
            Return _currentTranslation
        End Get
        Set(value As String)
            ' String.Equals is ordinal and case-sensitive, so "Save" against "save" gives SameText
            ' False. It is called on _importedTranslation, so ImportedTranslation has to be
            ' assigned before CurrentTranslation.
            SetProperty(_currentTranslation, value)
            SameText = _importedTranslation.Equals(_currentTranslation)
        End Set
    End Property
    Public Property ImportedTranslation As String
        Get
            Return _importedTranslation
        End Get
        Set(value As String)
            SetProperty(_importedTranslation, value)
            ' The comparison runs after the field is updated; while CurrentTranslation is still
            ' Nothing, Equals(Nothing) returns False.
            SameText = _importedTranslation.Equals(_currentTranslation)
        End Set
    End Property
    Public Property SameText As Boolean
        Get
            Return _sameText
        End Get
        Private Set(value As Boolean)
            SetProperty(_sameText, value)
        End Set
    End Property
End Class

Public Class clsImportFromResource
    Inherits MultiLangBase.BindableBase
    Private _resourceName As String
    Private _originalText As String
    Private _selected As Boolean = True
    ''' <summary>
    ''' Starts False here, while translation rows start with InProject True.
    ''' </summary>
    Private _inProject As Boolean = False
    ''' <summary>
    ''' -1 until a StringID is assigned.
    ''' </summary>
    Private _stringID As Integer = -1
    Private _Translations As New Dictionary(Of String, clsImportFromTranslation)
    ''' <summary>
    ''' Returns the dictionary itself, so callers add and remove translation rows on it directly.
    ''' </summary>
    Public ReadOnly Property Translations As Dictionary(Of String, clsImportFromTranslation)
        Get
            Return _Translations
        End Get
    End Property
    Public Property ResourceName As String
        Get
            Return _resourceName
        End Get
        Set(value As String)
            SetProperty(_resourceName, value)
        End Set
    End Property
    Public Property OriginalText As String
        Get
            Return _originalText
        End Get
        Set(value As String)
            SetProperty(_originalText, value)
        End Set
    End Property
    Public Property Selected As Boolean
        Get
            Return _selected
        End Get
        Set(value As Boolean)
            SetProperty(_selected, value)
        End Set
    End Property
    Public Property InProject As Boolean
        Get
            Return _inProject
        End Get
        Set(value As Boolean)
            SetProperty(_inProject, value)
        End Set
    End Property
    Public Property StringID As Integer
        Get
            Return _stringID
        End Get
        Set(value As Integer)
            SetProperty(_stringID, value)
        End Set
    End Property
End Class
