Imports System.Windows

''' <summary>
''' The message window clsMessages shows. One instance is reused, so a button or the title bar
''' hides it instead of closing it. The pressed button goes to
''' clsMessages.SelectedMultipleLanguageMessageBoxResult; closing by the title bar sets UserCancelled.
''' </summary>
Partial Public Class wndMultilingileMessageBox

    Public Property UserCancelled As Boolean

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Dim size = New clsPageSize().GetSize(NameOf(wndMultilingileMessageBox))
        Me.Width = size.Item1
        Me.Height = size.Item2
    End Sub

    Public Function ShowWarning(strWarning As String) As Task
        Return Show(strWarning, "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
    End Function

    ''' <summary>
    ''' Shows the message modally. Buttons set by clsMessagesMessageBoxContext (anything but OK)
    ''' replace the buttons asked for.
    ''' </summary>
    Public Overloads Function Show(strMessage As String, strTitle As String, buttons As MessageBoxButtons, icon As MessageBoxIcon, Optional defaultButton As MessageBoxResult = MessageBoxResult.None) As Task
        If clsMessages.NextMultipleLanguagesMessageBoxButtons <> MessageBoxButtons.OK Then
            buttons = clsMessages.NextMultipleLanguagesMessageBoxButtons
        End If

        Me.Title = strTitle
        txtMessage.Text = strMessage

        Select Case icon
            Case MessageBoxIcon.Error
                imgIcon.Source = IconSource(Global.System.Drawing.SystemIcons.Error)
            Case MessageBoxIcon.Warning
                imgIcon.Source = IconSource(Global.System.Drawing.SystemIcons.Warning)
            Case MessageBoxIcon.Information
                imgIcon.Source = IconSource(Global.System.Drawing.SystemIcons.Information)
            Case MessageBoxIcon.Question
                imgIcon.Source = IconSource(Global.System.Drawing.SystemIcons.Question)
            Case Else
                imgIcon.Source = Nothing
        End Select

        btnOK.Visibility = If(buttons = MessageBoxButtons.OK OrElse buttons = MessageBoxButtons.OKCancel, Visibility.Visible, Visibility.Collapsed)
        btnYes.Visibility = If(buttons = MessageBoxButtons.YesNo OrElse buttons = MessageBoxButtons.YesNoCancel, Visibility.Visible, Visibility.Collapsed)
        btnNo.Visibility = btnYes.Visibility
        btnCancel.Visibility = If(buttons = MessageBoxButtons.OKCancel OrElse buttons = MessageBoxButtons.YesNoCancel, Visibility.Visible, Visibility.Collapsed)

        ' Without a default button the first positive button is the default.
        btnOK.IsDefault = (defaultButton = MessageBoxResult.OK OrElse defaultButton = MessageBoxResult.None)
        btnYes.IsDefault = (defaultButton = MessageBoxResult.Yes OrElse defaultButton = MessageBoxResult.None)
        btnNo.IsDefault = (defaultButton = MessageBoxResult.No)
        btnCancel.IsDefault = (defaultButton = MessageBoxResult.Cancel)

        clsMessages.SelectedMultipleLanguageMessageBoxResult = MessageBoxResult.None
        UserCancelled = False

        Me.ShowDialog()

        Return Task.CompletedTask
    End Function

    Private Shared Function IconSource(icon As Global.System.Drawing.Icon) As Global.System.Windows.Media.ImageSource
        Return Global.System.Windows.Interop.Imaging.CreateBitmapSourceFromHIcon(icon.Handle, Int32Rect.Empty, Global.System.Windows.Media.Imaging.BitmapSizeOptions.FromEmptyOptions())
    End Function

    Private Sub Answer(result As MessageBoxResult)
        clsMessages.SelectedMultipleLanguageMessageBoxResult = result
        Me.Hide()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs)
        Answer(MessageBoxResult.OK)
    End Sub

    Private Sub btnYes_Click(sender As Object, e As RoutedEventArgs)
        Answer(MessageBoxResult.Yes)
    End Sub

    Private Sub btnNo_Click(sender As Object, e As RoutedEventArgs)
        Answer(MessageBoxResult.No)
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As RoutedEventArgs)
        Answer(MessageBoxResult.Cancel)
    End Sub

    Private Sub wndMultilingileMessageBox_Closing(sender As Object, e As Global.System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' The shared instance must stay usable, so closing only hides it.
        e.Cancel = True
        UserCancelled = True
        Me.Hide()
    End Sub

End Class
