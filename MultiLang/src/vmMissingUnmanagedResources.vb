' Holds the data and outcome for a dialog that lists resources missing from unmanaged resource
' files, each as a resource and language pair. The caller fills MissingResources, shows the window
' bound to this view model, and reads Result afterwards. The OK and Cancel commands record the
' outcome and then close the window passed as the command parameter.
Imports MultiLangBase

Public Class ResourceAndLanguage
    Public Property Resource As String
    Public Property Language As String
End Class
''' <summary>
''' Viewmodel for the dialog that handles missing resources in unmanaged resource files
''' </summary>
Public Class vmMissingUnmanagedResources

#Region "public and private properties and variables"
    Private _MissingResources As New List(Of ResourceAndLanguage)
    Public ReadOnly Property MissingResources As List(Of ResourceAndLanguage)
        Get
            Return _MissingResources
        End Get
    End Property

    ''' <summary>
    ''' Starts as Cancel, so a dialog closed without either command reports Cancel.
    ''' </summary>
    Private _Result As DialogResult = DialogResult.Cancel
    Public ReadOnly Property Result As DialogResult
        Get
            Return _Result
        End Get
    End Property
#End Region

#Region "delegates to commands"
    Private _OKCommand As System.Windows.Input.ICommand = New RelayCommand(AddressOf Execute_OKCommand)
    Public ReadOnly Property OKCommand As System.Windows.Input.ICommand
        Get
            Return _OKCommand
        End Get
    End Property

    Private _CancelCommand As System.Windows.Input.ICommand = New RelayCommand(AddressOf Execute_CancelCommand)
    Public ReadOnly Property CancelCommand As System.Windows.Input.ICommand
        Get
            Return _CancelCommand
        End Get
    End Property
#End Region

#Region "constructor"

    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "private methods for commands"

    ''' <summary>
    ''' The result is set before Close, so a caller reading Result after the dialog returns sees OK.
    ''' Any exception from closing is shown through the error dialog.
    ''' </summary>
    Private Sub Execute_OKCommand(obj As Object)
        Try
            _Result = DialogResult.OK
            TryCast(obj, System.Windows.Window).Close()
        Catch ex As Exception
            MultiLangServices.ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub
    Private Sub Execute_CancelCommand(obj As Object)
        Try
            _Result = DialogResult.Cancel
            TryCast(obj, System.Windows.Window).Close()
        Catch ex As Exception
            MultiLangServices.ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub
#End Region
End Class
