''' <summary>
''' Holds one component in a selectable list: a clsFormOrControl reference, its component and class
''' names, a selection flag, and three status-plus-text pairs for MlUpdateControls, AddCallMlUpdate
''' and LocalizableFalse. Each pair can be read as two separate values or as one clsTristateAndText
''' through its Bind property. Items order themselves by component name through IComparable, so a
''' list of them can be sorted with a plain List.Sort call.
''' </summary>
Friend Class clsAltSupportCompListItem
  Implements IComparable

  Private mFoc As clsFormOrControl
  Private mName As String
  Private mClassName As String
  ''' <summary>
  ''' New items start selected until a caller clears the flag.
  ''' </summary>
  Private mSelected As Boolean = True
  ''' <summary>
  ''' The three status fields start as IsFalse with empty text, so a new item shows no status until
  ''' one is assigned.
  ''' </summary>
  Private mMlUpdateControlsStatus As enumTristate = enumTristate.IsFalse
  Private mMlUpdateControlsText As String = ""
  Private mAddCallMlUpdateStatus As enumTristate = enumTristate.IsFalse
  Private mAddCallMlUpdateText As String = ""
  Private mLocalizableFalseStatus As enumTristate = enumTristate.IsFalse
  Private mLocalizableFalseText As String = ""

  Public Sub New(ByVal foc As clsFormOrControl, ByVal Name As String)
    mFoc = foc
    mName = Name
  End Sub

  Public ReadOnly Property FormOrControl() As clsFormOrControl
    Get
      Return mFoc
    End Get
  End Property

  Public Property ComponentName() As String
    Get
      Return mName
    End Get
    Set(value As String)
      mName = value
    End Set
  End Property

  Public Property Selected() As Boolean
    Get
      Return mSelected
    End Get
    Set(ByVal Value As Boolean)
      mSelected = Value
    End Set
  End Property

  Public Property MlUpdateControlsStatus() As enumTristate
    Get
      Return mMlUpdateControlsStatus
    End Get
    Set(value As enumTristate)
      mMlUpdateControlsStatus = value
    End Set
  End Property

  Public Property MlUpdateControlsText() As String
    Get
      Return mMlUpdateControlsText
    End Get
    Set(value As String)
      mMlUpdateControlsText = value
    End Set
  End Property

  ''' <summary>
  ''' Builds a new clsTristateAndText from the current status and text on every read, so it reflects
  ''' the two fields at the moment of the call and must be read again after either one changes.
  ''' </summary>
  Public ReadOnly Property MlUpdateControlsBind() As clsTristateAndText
    Get
      Return New clsTristateAndText(mMlUpdateControlsStatus, mMlUpdateControlsText)
    End Get
  End Property

  Public Property AddCallMlUpdateStatus() As enumTristate
    Get
      Return mAddCallMlUpdateStatus
    End Get
    Set(value As enumTristate)
      mAddCallMlUpdateStatus = value
    End Set
  End Property

  Public Property AddCallMlUpdateText() As String
    Get
      Return mAddCallMlUpdateText
    End Get
    Set(value As String)
      mAddCallMlUpdateText = value
    End Set
  End Property

  Public ReadOnly Property AddCallMlUpdateBind() As clsTristateAndText
    Get
      Return New clsTristateAndText(mAddCallMlUpdateStatus, mAddCallMlUpdateText)
    End Get
  End Property

  Public Property LocalizableFalseStatus() As enumTristate
    Get
      Return mLocalizableFalseStatus
    End Get
    Set(value As enumTristate)
      mLocalizableFalseStatus = value
    End Set
  End Property

  Public Property LocalizableFalseText() As String
    Get
      Return mLocalizableFalseText
    End Get
    Set(value As String)
      mLocalizableFalseText = value
    End Set
  End Property

  Public ReadOnly Property LocalizableFalseBind() As clsTristateAndText
    Get
      Return New clsTristateAndText(mLocalizableFalseStatus, mLocalizableFalseText)
    End Get
  End Property

  Public Property ClassName() As String
    Get
      Return mClassName
    End Get
    Set(ByVal value As String)
      mClassName = value
    End Set
  End Property

  Public Function CompareTo(ByVal obj As Object) As Integer _
      Implements IComparable.CompareTo
    ' The argument must be another clsAltSupportCompListItem, or CType throws. Names are compared
    ' with the culture-sensitive String.CompareTo, so "abc" sorts before "Abd": the letters decide
    ' before case does.
    Dim li As clsAltSupportCompListItem = CType(obj, clsAltSupportCompListItem)
    Return mName.CompareTo(li.mName)
  End Function
End Class
