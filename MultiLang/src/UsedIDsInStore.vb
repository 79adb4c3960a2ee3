Imports MultiLangProject
Imports MultiLangProjectDatabase

''' <summary>
''' For one translation store: the projects that use it, and for each string ID from 0 to the
''' store's MaxStringID whether a grid row uses it. Filled by modGlobal.ArrayOfUsedStringIDs and
''' read by the clean-up and unused-ID dialogs.
''' </summary>
Friend Class UsedIDsInStore
    Public TransStore As ITranslationStore
    Public ProjectList As List(Of ProjectInfoEx)
    Public UsedIDs As Boolean()
End Class
