Imports System.ComponentModel

''' <summary>
''' Abstract class with a base for any Dialog Windows
'''     Base_Bindable from WizardBase needs to be allowed multiple inheritance
''' </summary>
Public MustInherit Class AbstractViewModelDialog
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Pass the exact name of the bound property; a misspelled name raises no error, but the view
    ''' never refreshes.
    ''' </summary>
    Protected Sub OnPropertyChanged(propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

End Class
