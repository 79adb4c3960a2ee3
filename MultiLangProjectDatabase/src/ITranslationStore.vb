Imports System.Collections

''' <summary>
''' Contract for a store of three tables (string IDs, languages, and translations addressed by
''' string ID plus IETF tag); several members that add or remove rows return a Task, while the
''' comment, resource-name and column setters are synchronous.
''' </summary>
Public Interface ITranslationStore
  Enum AddTranslationStatus  ' return values from AddTranslationAsync
    NewTranslation
    ModifiedText
    IdenticalText
    Cancelled
  End Enum

  ''' <summary>
  ''' Used only as the optional Sort argument of TranslationsForLang, where stNone is the default.
  ''' </summary>
  Enum SortTranslations
    stNone
    stStringIDAscending
  End Enum

  ReadOnly Property ProjectStringIDs As ICollection(Of IStringID)
  ReadOnly Property ProjectLanguages As ICollection(Of ILanguage)
  ReadOnly Property ProjectTranslations As ICollection(Of ITranslation)
  ''' <summary>
  ''' Unlike the typed Project collections above, this is a non-generic IEnumerable, so callers must
  ''' cast its items.
  ''' </summary>
  ReadOnly Property AllLanguages As IEnumerable
  ReadOnly Property BulkUpdate As Boolean
  ReadOnly Property IsReadOnly As Boolean
  ''' <summary>
  ''' BulkUpdate is a Boolean, while these three members adjust it as a counter; only the decrement
  ''' returns a Task, so callers must await it.
  ''' </summary>
  Sub IncrementBulkUpdate()
  Function DecrementBulkUpdateAsync() As Task
  Sub ZeroBulkUpdate()

  ReadOnly Property MaxStringID As Integer

  ' Projekt-spezifisch
  Function InitForProjectAsync(Project As EnvDTE.Project, CreateNewStore As Boolean, AdditionalInfo As String) As Task(Of Boolean)
  Sub TryCheckOut(VisStudioDTE As EnvDTE.DTE)
  Function StoreContentsAsync(DestinationStore As ITranslationStore) As Task
  Function CheckHashAttributeAsync() As Task


  ' String ID-Tabelle
  Function NewStringIDAsync(Comment As String) As Task(Of Integer)
  Function NewStringIDAsync(StringID As Integer) As Task
  Function NewStringIDAsync(StringID As Integer, Comment As String, ResourceName As String) As Task
  Function RemoveStringIDAsync(StringId As IStringID) As Task(Of Boolean)
  Function GetStringID(Id As Integer) As IStringID
  ''' <summary>
  ''' Each setter has an overload taking the number and one taking the IStringID record; both are
  ''' synchronous.
  ''' </summary>
  Sub SetComment(Id As Integer, Comment As String)
  Sub SetComment(StringID As IStringID, Comment As String)
  Sub SetResourceName(Id As Integer, ResourceName As String)
  Sub SetResourceName(StringID As IStringID, ResourceName As String)

  ' Sprach-Tabelle
  Function GetLanguage(IetfTag As String) As ILanguage
  ''' <summary>
  ''' ColumnNumber is fixed here and can later be changed by IETF tag through SetColumnNumber.
  ''' </summary>
  Function AddLanguageAsync(IetfTag As String, LCID As Integer, Name As String, ColumnNumber As Integer) As Task(Of ILanguage)
  Function RemoveLanguageAsync(Language As ILanguage) As Task(Of Boolean)
  ''' <summary>
  ''' Destination comes before Source in the argument list.
  ''' </summary>
  Function TransferAsync(Destination As ILanguage, Source As ILanguage) As Task(Of Boolean)
  Sub SetColumnNumber(IetfTag As String, ColumnNumber As Integer)

  ' Übersetzungs-Tabelle
  Function AddTranslationAsync(ID As Integer,
                               IetfTag As String,
                               Text As String,
                               TranslationStatus As ITranslation.enumTranslationStatus,
                               OldText As MultiLangCommon.Ref(Of String),
                               Status As MultiLangCommon.Ref(Of AddTranslationStatus),
                               OldTranslationStatus As MultiLangCommon.Ref(Of ITranslation.enumTranslationStatus)) As Task(Of ITranslation)
  Function SetTranslationStatusAsync(Translation As ITranslation, Status As ITranslation.enumTranslationStatus) As Task
  Function RemoveTranslationAsync(Translation As ITranslation) As Task(Of Boolean)
  Function TranslationsForID(Id As Integer) As ICollection(Of ITranslation)
  ''' <summary>
  ''' With no Sort argument the order is whatever the store returns.
  ''' </summary>
  Function TranslationsForLang(IetfTag As String, Optional Sort As SortTranslations = SortTranslations.stNone) As ICollection(Of ITranslation)
  ''' <summary>
  ''' The ID map is keyed by IETF tag, the language map by string ID.
  ''' </summary>
  Function TranslationsMapForID(Id As Integer) As Dictionary(Of String, ITranslation)
  Function TranslationsMapForLang(IetfTag As String) As Dictionary(Of Integer, ITranslation)
  Function TranslationForIDAndLang(Id As Integer, IetfTag As String) As ITranslation

  ''' <summary>
  ''' Both look up the same text in the original language; one returns the record, the other only
  ''' its number.
  ''' </summary>
  Function FindExistingStringId(Text As String, OriginalLangIetfTag As String) As IStringID
  Function FindExistingId(Text As String, OriginalLangIetfTag As String) As Integer

  ''' <summary>
  ''' The Not variants take the tag of a language to leave out of the count.
  ''' </summary>
  Function CountForLang(IetfTag As String) As Integer
  Function CountForNotLang(IetfTag As String) As Integer
  Function CountForId(Id As Integer) As Integer
  Function CountForStatus(Status As ITranslation.enumTranslationStatus) As Integer
  Function CountForStatusAndNotLang(Status As ITranslation.enumTranslationStatus, IetfTag As String) As Integer

  ''' <summary>
  ''' Dispose is a plain member, not IDisposable, so a Using block on this type cannot call it; call
  ''' it directly.
  ''' </summary>
  Sub Dispose()
End Interface
