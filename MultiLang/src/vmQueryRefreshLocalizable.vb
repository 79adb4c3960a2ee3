' View model for a yes/no prompt before refreshing localization. The check box binds to a
' persisted setting that is saved on every change, and Yes or No sets DoIt and closes the window
' passed as the command parameter.
Imports System.Windows
Imports System.ComponentModel

Public Class vmQueryRefreshLocalizable
 Implements System.ComponentModel.INotifyPropertyChanged

 Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
 ''' <summary>
 ''' Starts True, so closing the window without pressing either button counts as yes.
 ''' </summary>
 Public ReadOnly Property DoIt As Boolean = True
 Public ReadOnly Property YesCommand As System.Windows.Input.ICommand = New RelayCommand(AddressOf Execute_YesCommand)
 Public ReadOnly Property NoCommand As System.Windows.Input.ICommand = New RelayCommand(AddressOf Execute_NoCommand)

 Public Property RefreshLocalization As Boolean
  Get
   Return WindowsFormsSettings.RefreshLocalization
  End Get
  Set(value As Boolean)
   WindowsFormsSettings.RefreshLocalization = value
   WindowsFormsSettings.SaveSettingsToStorage()
  End Set
 End Property

 Private Sub NotifyPropertyChanged(info As String)
  RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
 End Sub

 Private Sub Execute_YesCommand(obj As Object)
  _DoIt = True
  ' The command parameter must be the dialog window itself, since TryCast yields Nothing for any
  ' other object.
  TryCast(obj, System.Windows.Window).Close()
 End Sub

 Private Sub Execute_NoCommand(obj As Object)
  _DoIt = False
  TryCast(obj, System.Windows.Window).Close()
 End Sub

End Class
