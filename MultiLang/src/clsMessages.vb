Imports System.Windows
#If VSVERSION = 2019 OrElse VSVERSION = 2022 Then
Imports System.Threading.Tasks
Imports Microsoft.VisualBasic.CallType
Imports Microsoft.VisualStudio.Shell

#Else
Imports Microsoft.VisualStudio.Shell
Imports VB = Microsoft.VisualBasic
#End If

''' <summary>
''' Class to display messages, as some versions of VS are very slow when first showing a message box
''' </summary>
Public Class clsMessages

    ''' <summary>
    ''' One shared message window is reused for every message, so the slow first creation is paid
    ''' only once. It stays Nothing until the first request.
    ''' </summary>
    Shared gwndMultilingileMessageBox As wndMultilingileMessageBox

    ''' <summary>
    ''' The button the user pressed in the message window, which writes it before it hides.
    ''' </summary>
    Friend Shared SelectedMultipleLanguageMessageBoxResult As Global.System.Windows.MessageBoxResult

    ''' <summary>
    ''' Buttons for the following messages, set by clsMessagesMessageBoxContext. OK leaves each
    ''' message its own buttons.
    ''' </summary>
    Friend Shared NextMultipleLanguagesMessageBoxButtons As MessageBoxButtons = MessageBoxButtons.OK

    ''' <summary>
    ''' Creates the window lazily, switching to the main thread first because WPF windows must be
    ''' built on the UI thread.
    ''' </summary>
    Private Shared Async Function GetMultipleLanguagesMessageBoxInstance() As Global.System.Threading.Tasks.Task(Of wndMultilingileMessageBox)
        If gwndMultilingileMessageBox Is Nothing Then
            If Not ThreadHelper.CheckAccess Then
                Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
            End If

            gwndMultilingileMessageBox = New wndMultilingileMessageBox()

            If Not ThreadHelper.CheckAccess Then
                Await ThreadHelper.JoinableTaskFactory.SwitchToMainThreadAsync()
            End If
        End If
        Return gwndMultilingileMessageBox
    End Function

    Public Shared Async Function ShowWarning(strWarning As String) As Task
        Await GetMultipleLanguagesMessageBoxInstance()
        Await gwndMultilingileMessageBox.ShowWarning(strWarning)
    End Function

    ''' <summary>
    ''' Returns None when the user cancelled the window. Otherwise it returns the value held in
    ''' SelectedMultipleLanguageMessageBoxResult.
    ''' </summary>
    Public Shared Async Function Show(strMessage As String, strTitle As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, Optional defaultButton As MessageBoxResult = MessageBoxResult.None) As Task(Of MessageBoxResult)
        Await GetMultipleLanguagesMessageBoxInstance()
        Await gwndMultilingileMessageBox.Show(strMessage, strTitle, buttons, icon, defaultButton)

        ' Cancellation takes precedence over any stored selection.
        If gwndMultilingileMessageBox.UserCancelled Then
            Return MessageBoxResult.None
        Else
            Return SelectedMultipleLanguageMessageBoxResult
        End If
    End Function

    Public Shared Function YesNoQuestionWithResourcesTitle(strQuestion As String) As Task(Of MessageBoxResult)
        Return Show(strQuestion, MessageStrings.titDefault, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
    End Function

    Public Shared Function YesNoCancelQuestion(strQuestion As String) As Task(Of MessageBoxResult)
        Return Show(strQuestion, MessageStrings.titQuestion, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
    End Function

    Public Shared Function YesNoQuestionWithResourcesTitle(strQuestion As String, defaultButton As MessageBoxResult) As Task(Of MessageBoxResult)
        Return Show(strQuestion, MessageBoxStrings.titDefault, MessageBoxButtons.YesNo, MessageBoxIcon.Question, defaultButton)
    End Function

    Public Shared Function YesNoQuestion(strQuestion As String, strTitle As String, defaultButton As MessageBoxResult) As Task(Of MessageBoxResult)
        Return Show(strQuestion, strTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question, defaultButton)
    End Function

    Public Shared Function YesNoQuestion(strQuestion As String, strTitle As String) As Task(Of MessageBoxResult)
        Return Show(strQuestion, strTitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
    End Function

    Public Shared Async Function ShowWarningWithOperationCanceled() As Task
        Await ShowWarning(MessageBoxStrings.OperationCanceled)
    End Function


    ''' <summary>
    ''' Next call to any show method will be a Yes/No Question
    ''' </summary>
    ''' <returns></returns>
    Public Shared Function SetNextMessageBoxButtonsToYesNo() As clsMessagesMessageBoxContext
        ' Use this in a Using block. Dispose restores the previous buttons setting; without it,
        ' later calls would stay YesNo.
        Return New clsMessagesMessageBoxContext(MessageBoxButtons.YesNo)
    End Function

    ''' <summary>
    ''' Understands that the next call to any show method will be YesNo
    '''    PreviousYesNoQuestion is set to the result
    ''' </summary>
    Class clsMessagesMessageBoxContext
        Implements IDisposable


        ''' <summary>
        ''' The current setting is saved before it is overridden, so nested contexts restore in
        ''' reverse order.
        ''' </summary>
        Sub New(buttons As MessageBoxButtons)
            Me.saved_MessageBoxButtons = NextMultipleLanguagesMessageBoxButtons
            NextMultipleLanguagesMessageBoxButtons = buttons
        End Sub

#Region "IDisposable Support"
        Private disposedValue As Boolean ' To detect redundant calls

        Protected Overridable Sub Dispose(disposing As Boolean)
            ' Only the first Dispose restores the setting; repeated calls do nothing.
            If Not Me.disposedValue Then
                If disposing Then
                    NextMultipleLanguagesMessageBoxButtons = saved_MessageBoxButtons
                End If
            End If
            Me.disposedValue = True
        End Sub

        ' This code added by Visual Basic to correctly implement the disposable pattern.
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
            Dispose(True)
        End Sub
#End Region

        Private saved_MessageBoxButtons As MessageBoxButtons
    End Class

End Class
