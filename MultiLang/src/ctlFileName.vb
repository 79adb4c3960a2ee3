' Provides a text box with a Browse button for choosing a file path; the dialog's filter, title
' and open-or-save checking are exposed as properties. Typing and browsing both write the same
' text box, so FileNameChanged fires whenever the text actually changes, whichever way it changed.
' FileSelectedViaBrowse fires only after the dialog returns OK. The control attaches to the
' runtime's language-change event when constructed and detaches on dispose, so a derived class can
' relabel itself by overriding ml_UpdateControls.
Imports System.IO
Imports MultiLangServices

Friend Class ctlFileName

    Public Event FileNameChanged(sender As ctlFileName, e As EventArgs)

    Public Event FileSelectedViaBrowse(sender As ctlFileName, e As EventArgs)

    ''' <summary>
    ''' Only read when Browse is clicked, so a change takes effect on the next click; True turns off
    ''' the dialog's existing-file check.
    ''' </summary>
    Private mSaveFileMode As Boolean = False

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        ml_UpdateControls()
        ' The Disposed handler removes this again, so the shared event stops holding a reference
        ' to the control.
        AddHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls

    End Sub

    Public Property FileName() As String
        Get
            Return txtFileName.Text
        End Get

        Set(ByVal value As String)
            txtFileName.Text = value
        End Set
    End Property

    <System.ComponentModel.Localizable(True)>
    Public Property Filter() As String
        Get
            Return dlgFile.Filter
        End Get

        'Menampilkan pilihan jenis file di Browse 

        Set(ByVal value As String)
            dlgFile.Filter = value
        End Set
    End Property

    Public Property SaveFileMode() As Boolean
        Get
            Return mSaveFileMode
        End Get
        Set(ByVal value As Boolean)
            mSaveFileMode = value
        End Set
    End Property

    <System.ComponentModel.Localizable(True)>
    Public Property DialogTitle() As String
        'Judul Browse

        Get
            Return dlgFile.Title
        End Get
        Set(ByVal Value As String)
            dlgFile.Title = Value
        End Set
    End Property

    Private Sub btBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btBrowse.Click
        'Tipe Folder Browse (Save/Open)

        Try
            With dlgFile
                If mSaveFileMode Then
                    .CheckFileExists = False
                Else
                    .CheckFileExists = True
                End If

                ' GetDirectoryName can throw for a malformed path; the failure is swallowed, so
                ' the dialog still opens and InitialDirectory keeps its previous value.
                Try
                    .InitialDirectory = Path.GetDirectoryName(txtFileName.Text)
                Catch ex As Exception
                End Try
                .FileName = txtFileName.Text

                ' On Cancel, nothing is changed and no event is raised.
                If .ShowDialog(MultiLang.controlToolWindow) = DialogResult.OK Then
                    txtFileName.Text = .FileName
                    ' Raised after the text assignment, so any FileNameChanged from that
                    ' assignment has already fired.
                    RaiseEvent FileSelectedViaBrowse(Me, e)
                End If
            End With
        Catch ex As Exception
            ErrorMessageService.ShowErrorDialog(ex, "Unhandled error")
        End Try
    End Sub

    Private Sub txtFileName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtFileName.TextChanged
        RaiseEvent FileNameChanged(Me, e)
    End Sub

    Private Sub ctlFileName_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        ' Pins the control's height to the text box, leaving only the width adjustable.
        Me.Height = txtFileName.Height
    End Sub

    ''' <summary>
    ''' Empty here; it is called from the constructor and on each language change, so an override
    ''' can set captions.
    ''' </summary>
    Protected Overridable Sub ml_UpdateControls()
    End Sub

    Private Sub ctlFileName_Disposed(sender As Object, e As EventArgs) Handles Me.Disposed
        RemoveHandler MLRuntime.MLRuntime.LanguageChanged, AddressOf ml_UpdateControls
    End Sub

End Class
