' Pairs a translation from the project database with the store it came from, a projects string and
' a selection flag that starts False, so that a list can offer translations to pick from. Text and
' ID are read through the wrapped ITranslation on each access and are not cached.
Imports MultiLangProjectDatabase

Friend Class clsBooleanAndTranslation
  Private mSelected As Boolean = False

  Private mTranslation As ITranslation
  Private mStore As ITranslationStore
  Private mProjects As String

  Public Sub New(ByVal Trans As MultiLangProjectDatabase.ITranslation, ByVal ts As MultiLangProjectDatabase.ITranslationStore, ByVal Projects As String)
    mTranslation = Trans
    mStore = ts
    mProjects = Projects
  End Sub

  Public Property Selected() As Boolean
    Get
      Return mSelected
    End Get
    Set(value As Boolean)
      mSelected = value
    End Set
  End Property

  Public ReadOnly Property Text() As String
    Get
      ' Trans must not be Nothing, because both Text and ID read through it.
      Return mTranslation.Text
    End Get
  End Property

  Public ReadOnly Property ID() As Integer
    Get
      Return mTranslation.ID
    End Get
  End Property

  Public ReadOnly Property Translation() As ITranslation
    Get
      Return mTranslation
    End Get
  End Property

  Public ReadOnly Property Projects() As String
    Get
      Return mProjects
    End Get
  End Property

  Public ReadOnly Property TranslationStore() As ITranslationStore
    Get
      Return mStore
    End Get
  End Property
End Class
