' Multi-Language runtime: tells every open form that the user interface language has changed, so each
' one can set its texts again (ml_UpdateControls).
Public NotInheritable Class MLRuntime

  Private Sub New()
  End Sub

  Public Delegate Sub LanguageChangedDelegate()
  Public Shared Event LanguageChanged As LanguageChangedDelegate

  Public Shared Sub BroadcastLanguageChanged()
    RaiseEvent LanguageChanged()
  End Sub

End Class
