Imports MultiLangProjectDatabase
Imports TreeGridViewVirtual

''' ----------------------------------------------------------------------------
''' Project	 : MultiLanguage
''' Class	 : clsMergeItem
''' 
''' ----------------------------------------------------------------------------
''' <summary>
''' A node in the Merge Strings Form
''' </summary>
''' ----------------------------------------------------------------------------
Friend Class clsMergeItem
    Inherits TreeGridNode

    ''' <summary>
    ''' Only mitGroup and mitNoTarget are set by the constructors below. The other types must be
    ''' assigned through NodeType after construction.
    ''' </summary>
    Public Enum MergeItemType
        mitGroup            ' A group (e.g. "All words fully equal")
        mitTranslation      ' A node with source and (one or multiple) targets
        mitToBeRemoved      ' It ls located in the tree after the ITranslation objects which are to be removed because ther are duplicated by other translation(s).
        mitTarget
        mitNoTarget
    End Enum

    Private _NodeType As MergeItemType               ' The type of this node
    Private _OriginalText As String         ' The Text of this node
    Private _Translation As ITranslation    ' The translation which is handled in this node
    Private _TranslationStore As ITranslationStore  ' The TranslationStore of this Translation
    Private _Scope As String                ' The project or collection of projects which contains this translation
    Private _NewStringID As Integer
    Private _NewText As String
    Private _Comment As String

    Public Property NodeType As MergeItemType
        Get
            Return _NodeType
        End Get
        Set(ByVal value As MergeItemType)
            _NodeType = value
        End Set
    End Property

    Public Property OriginalText As String
        Get
            Return _OriginalText
        End Get
        Set(ByVal value As String)
            _OriginalText = value
        End Set
    End Property

    Public Property Translation As ITranslation
        Get
            Return _Translation
        End Get
        Set(ByVal value As ITranslation)
            _Translation = value
        End Set
    End Property

    Public Property TranslationStore As ITranslationStore
        Get
            Return _TranslationStore
        End Get
        Set(ByVal value As ITranslationStore)
            _TranslationStore = value
        End Set
    End Property

    Public Property Scope As String
        Get
            Return _Scope
        End Get
        Set(ByVal value As String)
            _Scope = value
        End Set
    End Property

    Public Property NewStringID As Integer
        Get
            Return _NewStringID
        End Get
        Set(ByVal value As Integer)
            _NewStringID = value
        End Set
    End Property

    Public Property NewText As String
        Get
            Return _NewText
        End Get
        Set(ByVal value As String)
            _NewText = value
        End Set
    End Property

    Public Property Comment As String
        Get
            Return _Comment
        End Get
        Set(ByVal value As String)
            _Comment = value
        End Set
    End Property

    ''' <summary>
    ''' A node of type mitGroup
    ''' </summary>
    Public Sub New(ByVal Text As String, ByVal ScopeName As String, ByVal Store As ITranslationStore)
        ' A group node carries no translation. NewStringID -1 and a Nothing NewText mean that
        ' no new string has been chosen for it.
        NodeType = MergeItemType.mitGroup
        OriginalText = Text
        Translation = Nothing
        TranslationStore = Store
        Scope = ScopeName
        NewStringID = -1
        NewText = Nothing
        Comment = Nothing
    End Sub

    ''' <summary>
    ''' A node of type mitNoTarget
    ''' </summary>
    Public Sub New(ByVal Trans As ITranslation, ByVal ScopeName As String, ByVal Store As ITranslationStore)
        ' Trans and Store must not be Nothing. Store.GetStringID(Trans.ID) must also return an
        ' object, or this constructor throws NullReferenceException.
        NodeType = MergeItemType.mitNoTarget
        OriginalText = Trans.Text
        Translation = Trans
        TranslationStore = Store
        Scope = ScopeName
        NewStringID = -1
        NewText = Nothing
        ' The comment is read once, here. Later changes to the comment in the store do not
        ' update this node.
        Comment = Store.GetStringID(Trans.ID).Comment
    End Sub

End Class
