''' <summary>
''' Declares the contract for a per-project store holding named Boolean, Integer and String
''' attributes, each read with a caller-supplied default, plus control properties keyed by component
''' and control name. Each property carries a string ID, a selected flag, a resource name and a
''' hidden flag. Properties can be listed by component, by string ID or across all component names,
''' and whole modules can be marked as ignored. Writes, removals and renames return tasks, while
''' reads are synchronous. A bulk-update count can be raised, lowered asynchronously or reset, and
''' StoreContentsAsync copies contents into another store.
''' </summary>
Public Interface IProjectInfo
  ReadOnly Property BulkUpdate As Boolean
  ReadOnly Property IsReadOnly As Boolean
  Sub IncrementBulkUpdate()
  Function DecrementBulkUpdateAsync() As Task
  Sub ZeroBulkUpdate()

  Function InitForProjectAsync(Project As EnvDTE.Project, CreateNewStore As Boolean, AdditionalInfo As String) As Task(Of Boolean)
  Sub TryCheckOut(VisStudioDTE As EnvDTE.DTE)
  Function StoreContentsAsync(DestinationStore As IProjectInfo) As Task

  Function GetBooleanAttribute(Name As String, Optional DefaultValue As Boolean = False) As Boolean
  Function SetBooleanAttributeAsync(Name As String, NewValue As Boolean) As Task
  Function GetIntegerAttribute(Name As String, Optional DefaultValue As Integer = 0) As Integer
  Function SetIntegerAttributeAsync(Name As String, NewValue As Integer) As Task
  Function GetStringAttribute(Name As String, Optional DefaultValue As String = "") As String
  Function SetStringAttributeAsync(Name As String, NewValue As String) As Task
  Function RemoveAttributeAsync(Name As String) As Task

  Function FindProperty(Component As String, Name As String) As IControlProperty
  Function AddPropertyAsync(Component As String, Name As String, StringID As Integer, Selected As Boolean, ResourceName As String, Hidden As Boolean) As Task(Of IControlProperty)
  Function RemovePropertiesAsync(Component As String, ControlName As String) As Task
  Function RemoveSinglePropertyAsync(Component As String, PropertyName As String) As Task
  Function RemoveComponentAsync(Component As String) As Task
  Function PropertiesForComponent(Component As String) As ICollection(Of IControlProperty)
  Function PropertiesForStringID(StringID As Integer) As ICollection(Of IControlProperty)
  Function Components() As ICollection(Of String)
  Function IsIgnoredModule(ModuleName As String) As Boolean
  Function IgnoredModuleNames() As ICollection(Of String)
  Function IgnoreModuleAsync(ModuleName As String, Ignore As Boolean) As Task

  Function SavePropertyAsync(ControlProperty As IControlProperty) As Task
  Function SavePropertiesAsync() As Task
  Function SetStringIDAsync(ControlProperty As IControlProperty, StringID As Integer) As Task
  Function SetSelectedAsync(ControlProperty As IControlProperty, Selected As Boolean) As Task
  Function SetResourceNameAsync(ControlProperty As IControlProperty, ResourceName As String) As Task
  Function SetHiddenAsync(ControlProperty As IControlProperty, Hidden As Boolean) As Task
  Function SetNameAsync(ControlProperty As IControlProperty, ResourceName As String) As Task

  Function RenameComponentAsync(OldName As String, NewName As String) As Task
  Function RenameControlAsync(Component As String, OldName As String, NewName As String) As Task

End Interface
