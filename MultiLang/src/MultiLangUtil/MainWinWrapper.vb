Namespace Global.MultiLangUtil

    ''' <summary>
    ''' The main window of the host process (Visual Studio's main window inside the IDE), as an
    ''' owner for dialogs shown with ShowDialog.
    ''' </summary>
    Public Class MainWinWrapper
        Implements IWin32Window

        Public ReadOnly Property Handle As IntPtr Implements IWin32Window.Handle
            Get
                Return System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle
            End Get
        End Property

    End Class

End Namespace
