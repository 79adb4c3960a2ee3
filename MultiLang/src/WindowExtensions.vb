Imports System.Runtime.CompilerServices

''' <summary>
''' ShowDialog for the WPF windows that the tool window's commands await.
''' </summary>
Friend Module WindowExtensions

    ''' <summary>
    ''' Shows the window modally from its dispatcher's queue, so the caller's current work ends
    ''' first, and gives the window's DialogResult.
    ''' </summary>
    <Extension()>
    Friend Async Function ShowDialogAsync(Window As System.Windows.Window) As Task(Of Boolean?)
        Return Await Window.Dispatcher.InvokeAsync(Function() Window.ShowDialog())
    End Function

End Module
