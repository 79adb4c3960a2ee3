Partial Public Class PdbSqlCompact
  Inherits Global.System.Data.DataSet
  Implements ITranslationStore, IProjectInfo

  Private Async Function Global_MultiLangCommon_ITranslationStore_AddTranslationAsync(ID As Integer, IetfTag As String, Text As String, TranslationStatus As ITranslation.enumTranslationStatus, OldText As Global.MultiLangCommon.Ref(Of String), Status As Global.MultiLangCommon.Ref(Of ITranslationStore.AddTranslationStatus), OldTranslationStatus As Global.MultiLangCommon.Ref(Of ITranslation.enumTranslationStatus)) As Global.System.Threading.Tasks.Task(Of ITranslation) Implements ITranslationStore.AddTranslationAsync
    Dim StringIDRow As GeneralIDsRow = GetGeneralIDsRowByStringID(ID)
    Dim TargetLanguage As ILanguage = GetLanguage(IetfTag)
    Dim TranslationRow As GeneralTextsRow = Nothing
    OldTranslationStatus.Value = ITranslation.enumTranslationStatus.tsUnknown

    If TargetLanguage Is Nothing Then
      _log.Log("Language IetfTag={0} not found in Languages DataTable. Cannot add translation.", New Object() {IetfTag})
    ElseIf StringIDRow Is Nothing Then
      _log.Log("StringID {0} not found in GeneralIDs DataTable. Cannot add translation.", ID)
    Else
      TranslationRow = CType(TranslationForIDAndLang(ID, IetfTag), GeneralTextsRow)
      If Not TranslationRow Is Nothing Then
        Dim TT As ITranslation = TranslationRow
        OldText.Value = TT.Text
        OldTranslationStatus.Value = TT.Status
        If OldText.Value = Text Then
          _log.Log("Identical text")
          Status.Value = ITranslationStore.AddTranslationStatus.IdenticalText
        Else
          _log.Log("Text modified. Old: {0}, New: {1}", OldText, Text)
          TranslationRow.LanguageText = Text
          TranslationRow.Status = TranslationStatus
          mAdapterGeneralTexts.Update(TranslationRow)
          Status.Value = ITranslationStore.AddTranslationStatus.ModifiedText
        End If
      Else
        _log.Log("Adding new translation")
        mAdapterGeneralTexts.AddTranslation(ID, IetfTag, Text, TranslationStatus)
        TranslationRow = CType(TranslationForIDAndLang(ID, IetfTag), GeneralTextsRow)
        Status.Value = ITranslationStore.AddTranslationStatus.NewTranslation
        OldText.Value = String.Empty
      End If
    End If
    Await SaveHashAttributeAsync()
    Return TranslationRow
  End Function

  Private Async Function Global_MultiLangCommon_ITranslationStore_SetTranslationStatusAsync(Translation As ITranslation, Status As ITranslation.enumTranslationStatus) As Global.System.Threading.Tasks.Task Implements ITranslationStore.SetTranslationStatusAsync
    mAdapterGeneralTexts.UpdateStatus(Status, Translation.ID, Translation.IetfTag)
    Await SaveHashAttributeAsync()
  End Function

  Private Async Function Global_MultiLangCommon_ITranslationStore_DecrementBulkUpdateAsync() As Global.System.Threading.Tasks.Task Implements ITranslationStore.DecrementBulkUpdateAsync
    Await Task.CompletedTask
    mBulkUpdateTS_Counter -= 1
    If mBulkUpdateTS_Counter < 0 Then mBulkUpdateTS_Counter = 0
  End Function

  Private Async Function Global_MultiLangCommon_IProjectInfo_DecrementBulkUpdateAsync() As Global.System.Threading.Tasks.Task Implements IProjectInfo.DecrementBulkUpdateAsync
    Dim i As Integer
    Await Task.CompletedTask
    mBulkUpdatePI_Counter -= 1
    If mBulkUpdatePI_Counter < 0 Then mBulkUpdatePI_Counter = 0
    If mBulkUpdatePI_Counter = 0 Then
      ' Save changed attributes and module ignored.
      i = mAdapterAttributes.Update(GeneralAttributes)
      _log.Log("Update GeneralAttributes table. {0} records updated.", i)
      i = mAdapterIgnoredModules.Update(IgnoredModules)
      _log.Log("Update IgnoredModules table. {0} records updated.", i)
    End If
  End Function

  Private Async Function Global_MultiLangCommon_ITranslationStore_NewStringIDAsync(Comment As String) As Global.System.Threading.Tasks.Task(Of Integer) Implements ITranslationStore.NewStringIDAsync
    Dim MaxStringID As Integer
    Dim i As Integer?
    Await Task.CompletedTask
    MaxStringID = -1
    i = mAdapterGeneralIDs.MaxStringID()
    If i.HasValue Then
      MaxStringID = CInt(i + 1)
    Else
      MaxStringID = 1
    End If
    If String.IsNullOrEmpty(Comment) Then
      mAdapterGeneralIDs.InsertStringID(MaxStringID)
    Else
      mAdapterGeneralIDs.InsertStringIDComment(MaxStringID, Comment)
    End If
    _log.Log("NewStringID {0}", MaxStringID)
    Return MaxStringID
  End Function

  Private Async Function Global_MultiLangCommon_ITranslationStore_NewStringIDAsync(StringID As Integer) As Global.System.Threading.Tasks.Task Implements ITranslationStore.NewStringIDAsync
    Await Global_MultiLangCommon_ITranslationStore_NewStringIDAsync(StringID, Nothing, Nothing)
  End Function

  Private Async Function Global_MultiLangCommon_ITranslationStore_NewStringIDAsync(StringID As Integer, Comment As String, ResourceName As String) As Global.System.Threading.Tasks.Task Implements ITranslationStore.NewStringIDAsync
    Await Task.CompletedTask
    If GetGeneralIDsRowByStringID(StringID) Is Nothing Then
      If String.IsNullOrEmpty(Comment) Then
        If String.IsNullOrEmpty(ResourceName) Then
          mAdapterGeneralIDs.InsertStringID(StringID)
        Else
          mAdapterGeneralIDs.InsertStringIDResourceName(StringID, ResourceName)
        End If
      Else
        If String.IsNullOrEmpty(ResourceName) Then
          mAdapterGeneralIDs.InsertStringIDComment(StringID, Comment)
        Else
          mAdapterGeneralIDs.InsertStringIDCommentResourceName(StringID, Comment, ResourceName)
        End If
      End If
    End If
  End Function

  Private Async Function Global_MultiLangCommon_ITranslationStore_RemoveLanguageAsync(Language As ILanguage) As Global.System.Threading.Tasks.Task(Of Boolean) Implements ITranslationStore.RemoveLanguageAsync
    Await Task.CompletedTask
    mAdapterGeneralTexts.DeleteForIetfTag(Language.IetfTag)
    mAdapterLanguages.DeleteForIetfTag(Language.IetfTag)
    Return True
  End Function

  Private Async Function Global_MultiLangCommon_ITranslationStore_RemoveStringIDAsync(StringId As IStringID) As Global.System.Threading.Tasks.Task(Of Boolean) Implements ITranslationStore.RemoveStringIDAsync
    Await Task.CompletedTask
    If Not StringId Is Nothing Then
      mAdapterGeneralTexts.DeleteForStringID(StringId.ID)
      mAdapterProperties.ClearStringID(StringId.ID)
      mAdapterGeneralIDs.DeleteForStringID(StringId.ID)
    End If
    Return True
  End Function

End Class
