' Holds a file path in a text box with a Browse button that opens a file dialog started from the
' current text. Typing in the box raises FileNameChanged, and a confirmed browse raises
' FileSelectedViaBrowse too. The control subscribes to the shared LanguageChanged event when built
' and unsubscribes when disposed.
Imports System.ComponentModel

Friend Class ctlFileName

#Region " HANDLE EVENTS "

	Public Event FileNameChanged(ByVal sender As ctlFileName, ByVal e As EventArgs)
	Public Event FileSelectedViaBrowse(ByVal sender As ctlFileName, ByVal e As EventArgs)

#End Region

	Public Sub New()

		MyBase.New()

		InitializeComponent()

		' Add any initialization after the InitializeComponent() call.
		ml_UpdateControls()
		' The shared event would otherwise keep a reference to this control; the Disposed handler
		' removes it.
		AddHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
	End Sub

	Public Property FileName() As String
		Get
			Return txtFileName.Text
		End Get
		Set(ByVal value As String)
			txtFileName.Text = value
		End Set
	End Property

	<Localizable(True)>
	Public Property Filter() As String
		Get
			Return dlgFile.Filter
		End Get
		Set(value As String)
			dlgFile.Filter = value
		End Set
	End Property

	''' <summary>
	''' When True, Browse accepts a name for a file that does not exist yet.
	''' </summary>
	Dim mSaveFileMode As Boolean = False
	Public Property SaveFileMode() As Boolean
		Get
			Return mSaveFileMode
		End Get
		Set(ByVal value As Boolean)
			mSaveFileMode = value
		End Set
	End Property

	<Localizable(True)>
	Public Property DialogTitle() As String
		Get
			Return dlgFile.Title
		End Get
		Set(value As String)
			dlgFile.Title = value
		End Set
	End Property

	Private Sub btBrowse_Click(sender As System.Object, e As EventArgs) Handles btBrowse.Click
		Try
			With dlgFile
				If (mSaveFileMode) Then
					.CheckFileExists = False
				Else
					.CheckFileExists = True
				End If

				'Use the directory part of the text box setting as the
				'initial directory for the open file dialog box
				Try
					' Path text that GetDirectoryName rejects throws here and is ignored, keeping
					' the dialog's previous initial directory.
					.InitialDirectory = System.IO.Path.GetDirectoryName(txtFileName.Text)
				Catch ex As Exception
				End Try

				.FileName = txtFileName.Text
				If .ShowDialog(controlToolWindow) = System.Windows.Forms.DialogResult.OK Then
					' A changed path fires TextChanged, so FileNameChanged is raised before
					' FileSelectedViaBrowse.
					txtFileName.Text = .FileName
					RaiseEvent FileSelectedViaBrowse(Me, e)
				End If
			End With
		Catch epx As Exception
			Dim frmE As New frmError()
			frmE.ShowError(epx, "Unhandled error")
		End Try
	End Sub

	Private Sub txtFileName_TextChanged(sender As System.Object, e As EventArgs) Handles txtFileName.TextChanged
		RaiseEvent FileNameChanged(Me, e)
	End Sub

	Private Sub ctlFileName_SizeChanged(sender As System.Object, e As EventArgs) Handles MyBase.SizeChanged
		' Height is pinned to the text box, so the control can only be resized in width.
		Height = Me.txtFileName.Height
	End Sub

	''' <summary>
	''' Empty here; it is called once from the constructor and again on every language change, so an
	''' override refreshes displayed text.
	''' </summary>
	Protected Overridable Sub ml_UpdateControls()

	End Sub

	Private Sub ctlFileName_Disposed(sender As System.Object, e As EventArgs) Handles MyBase.Disposed

		RemoveHandler MlRuntime.MlRuntime.LanguageChanged, AddressOf ml_UpdateControls
	End Sub
End Class
