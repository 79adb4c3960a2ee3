' Holds one component in a language-switching list: its clsFormOrControl, a read-only component
' name, a class name, a selection flag, and status-plus-text pairs for MlUpdateControls,
' AddHandler and RemoveHandler. It inherits BindableBase so that bound views are told about
' changes. Each status or text setter goes through SetProperty and then also raises a change for
' the matching Bind property. A view bound to the combined clsTristateAndText therefore reads it
' again after either part changes.
Imports MultiLangBase
Imports System.ComponentModel

Friend Class clsLanguageSwitchingCompListItem
  Inherits BindableBase
  Implements IComparable

  Private mFoc As clsFormOrControl
  Private mName As String
  Private mClassName As String
  Private mSelected As Boolean = True
  Private mMlUpdateControlsStatus As enumTristate = enumTristate.IsFalse
  Private mMlUpdateControlsText As String = ""
  Private mAddHandlerStatus As enumTristate = enumTristate.IsFalse
  Private mAddHandlerText As String = ""
  Private mRemoveHandlerStatus As enumTristate = enumTristate.IsFalse
  Private mRemoveHandlerText As String = ""

  Public Sub New(ByVal foc As clsFormOrControl, ByVal Name As String)
    mFoc = foc
    mName = Name
  End Sub

  Public ReadOnly Property FormOrControl() As clsFormOrControl
    Get
      Return mFoc
    End Get
  End Property

  Public ReadOnly Property ComponentName() As String
    Get
      Return mName
    End Get
  End Property

  Public Property Selected() As Boolean
    Get
      Return mSelected
    End Get
    Set(ByVal Value As Boolean)
      ' Selected is assigned directly and raises no change notification, unlike the other settable
      ' properties.
      mSelected = Value
    End Set
  End Property

  Public Property MlUpdateControlsStatus() As enumTristate
    Get
      Return mMlUpdateControlsStatus
    End Get
    Set(value As enumTristate)
      SetProperty(mMlUpdateControlsStatus, value, NameOf(MlUpdateControlsStatus))
      ' Raised after every set, whether or not SetProperty found a change, because
      ' MlUpdateControlsBind is computed from both fields and has no setter of its own.
      OnPropertyChanged(NameOf(MlUpdateControlsBind))
    End Set
  End Property

  Public Property MlUpdateControlsText() As String
    Get
      Return mMlUpdateControlsText
    End Get
    Set(value As String)
      SetProperty(mMlUpdateControlsText, value, NameOf(MlUpdateControlsText))
      OnPropertyChanged(NameOf(MlUpdateControlsBind))
    End Set
  End Property

  Public ReadOnly Property MlUpdateControlsBind() As clsTristateAndText
    Get
      ' A new clsTristateAndText is built from the current fields on each read.
      Return New clsTristateAndText(mMlUpdateControlsStatus, mMlUpdateControlsText)
    End Get
  End Property

  Public Property AddHandlerStatus() As enumTristate
    Get
      Return mAddHandlerStatus
    End Get
    Set(value As enumTristate)
      SetProperty(mAddHandlerStatus, value, NameOf(AddHandlerStatus))
      OnPropertyChanged(NameOf(AddHandlerBind))
    End Set
  End Property

  Public Property AddHandlerText() As String
    Get
      Return mAddHandlerText
    End Get
    Set(value As String)
      SetProperty(mAddHandlerText, value, NameOf(AddHandlerText))
      OnPropertyChanged(NameOf(AddHandlerBind))
    End Set
  End Property

  Public ReadOnly Property AddHandlerBind() As clsTristateAndText
    Get
      Return New clsTristateAndText(mAddHandlerStatus, mAddHandlerText)
    End Get
  End Property

  Public Property RemoveHandlerStatus() As enumTristate
    Get
      Return mRemoveHandlerStatus
    End Get
    Set(value As enumTristate)
      SetProperty(mRemoveHandlerStatus, value, NameOf(RemoveHandlerStatus))
      OnPropertyChanged(NameOf(RemoveHandlerBind))
    End Set
  End Property

  Public Property RemoveHandlerText() As String
    Get
      Return mRemoveHandlerText
    End Get
    Set(value As String)
      SetProperty(mRemoveHandlerText, value, NameOf(RemoveHandlerText))
      OnPropertyChanged(NameOf(RemoveHandlerBind))
    End Set
  End Property

  Public ReadOnly Property RemoveHandlerBind() As clsTristateAndText
    Get
      Return New clsTristateAndText(mRemoveHandlerStatus, mRemoveHandlerText)
    End Get
  End Property

  Public Property ClassName() As String
    Get
      Return mClassName
    End Get
    Set(ByVal value As String)
      ' ClassName has no Bind counterpart, so only its own change is raised.
      SetProperty(mClassName, value, NameOf(ClassName))
    End Set
  End Property

  Public Function CompareTo(ByVal obj As Object) As Integer _
      Implements IComparable.CompareTo
    ' Requires another clsLanguageSwitchingCompListItem; items are ordered by the
    ' culture-sensitive String.CompareTo of their component names.
    Dim li As clsLanguageSwitchingCompListItem = CType(obj, clsLanguageSwitchingCompListItem)
    Return mName.CompareTo(li.mName)
  End Function
End Class
