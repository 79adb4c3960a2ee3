' Wraps the code view of a Visual Studio project item so callers can read and edit its text, then
' puts the editor back as it was. The constructor records whether the item was already open,
' optionally loads a web project item, and opens the window to get its TextDocument. The edit
' methods run CheckForModify once before the first edit, and a failed edit sets a flag that makes
' later edits and both save methods do nothing. Dispose closes the window without saving, and
' unloads the web item, only if the item was not open beforehand, so callers who want to keep
' changes must call SaveConditional or Save first.
Option Strict On
Friend Class TextViewWrapper
	Implements IDisposable

	Sub New(ByVal Pit As EnvDTE.ProjectItem, Optional ByVal LoadWebItem As Boolean = False)
		mPit = Pit

		If Pit Is Nothing Then
			Throw New ApplicationException("Internal error. TextViewWrapper constructor called with NULL ProjectItem.")
		End If

		Try

			' IsOpen throws a COMException for an item not in the project; the item is then marked
			' unavailable, no window or TextDocument is obtained, TextDoc returns Nothing and
			' LineCount returns 0.
			mWasOpen = Pit.IsOpen(EnvDTE.Constants.vsViewKindCode)
		Catch ex As System.Runtime.InteropServices.COMException
			' File has not been added to project.
			mProjectItemUnavailable = True

		End Try

		If Not mProjectItemUnavailable Then
			' The web item is loaded only when the caller asks for it and the item is in a web
			' project; Dispose unloads it again.
			If LoadWebItem AndAlso InWebProject(Pit) Then
				mWebItem = CType(Pit.Object, VsWebSite.VSWebProjectItem)
				If mWebItem IsNot Nothing Then
					mWebItem.Load()
				End If
			End If

			mWnd = Pit.Open()
			mTextDoc = CType(mWnd.Document.Object(), EnvDTE.TextDocument)
		End If
	End Sub

	Public Sub Dispose() Implements IDisposable.Dispose
		' If not previously open, close the file.
		If Not mWasOpen Then
			' When the wrapper did not open a window, there is nothing to close here.
			If mWnd IsNot Nothing Then
				mWnd.Close(EnvDTE.vsSaveChanges.vsSaveChangesNo)
				mWnd = Nothing
			End If

			If mWebItem IsNot Nothing Then
				mWebItem.Unload()
				mWebItem = Nothing
			End If
		End If
	End Sub

	' The text document object
	Public ReadOnly Property TextDoc() As EnvDTE.TextDocument
		Get
			Return mTextDoc
		End Get
	End Property

	' Text points
	Public ReadOnly Property StartTextPoint() As EnvDTE.TextPoint
		Get
			Return mTextDoc.StartPoint
		End Get
	End Property

	Public ReadOnly Property EndTextPoint() As EnvDTE.TextPoint
		Get
			Return mTextDoc.EndPoint
		End Get
	End Property

	Public ReadOnly Property StartEditPoint() As EnvDTE.EditPoint
		Get
			Return mTextDoc.StartPoint.CreateEditPoint
		End Get
	End Property

	' The full text displayed in the buffer
	Public Property FullText() As String
		Get
			' Reads from the start point to the end point, so the whole buffer comes back as one
			' string.
			Return mTextDoc.StartPoint.CreateEditPoint().GetText(mTextDoc.EndPoint)
		End Get
		Set(ByVal Value As String)
			Dim ep As EnvDTE.EditPoint

			ep = mTextDoc.StartPoint.CreateEditPoint
			' Goes through ReplaceText so that replacing the whole buffer also gets the one-time
			' modify check and the failure flag.
			ReplaceText(ep, mTextDoc.EndPoint, Value)
		End Set
	End Property

	' The project item (may be useful when opening read-only).
	Public ReadOnly Property ProjectItem() As EnvDTE.ProjectItem
		Get
			Return mPit
		End Get
	End Property

	' Get an edit point at a particular location. (Return a new edit point).
	Public Function EditPointAtLineAndOffset(ByVal Line As Integer, ByVal Column As Integer) As EnvDTE.EditPoint
		Dim ep As EnvDTE.EditPoint

		' A new edit point is made on every call, so moving the returned point does not affect
		' points held by other callers.
		ep = mTextDoc.StartPoint.CreateEditPoint()
		Try
			ep.MoveToLineAndOffset(Line, Column)
		Catch ex As Exception
			Throw
		End Try

		Return ep
	End Function

	' Save if conditions are right
	Public Sub SaveConditional()
		Dim doc As EnvDTE.Document

		' Saves only when this wrapper opened the file itself; a file the user already had open is
		' left for the user to save.
		If Not mExceptionOccured Then
			If Not mWasOpen AndAlso mWnd IsNot Nothing Then
				' The file was not originally opened.
				doc = mWnd.Document
				doc.[Save](doc.FullName)
			End If
		End If
	End Sub

	' Save regardlesss
	Public Sub Save()
		Dim doc As EnvDTE.Document

		If Not mExceptionOccured AndAlso mWnd IsNot Nothing Then
			doc = mWnd.Document
			doc.[Save](doc.FullName)
		End If
	End Sub


	' Get number of lines
	Public Function LineCount() As Integer
		Dim ep As EnvDTE.EditPoint
		Dim Count As Integer = 0

		If Not mTextDoc Is Nothing Then
			ep = mTextDoc.StartPoint.CreateEditPoint
			' The line number at the end of the document is the line count, e.g. "a" & vbCrLf &
			' "b" gives 2, and a trailing vbCrLf adds an empty third line that is counted.
			ep.EndOfDocument()

			Count = ep.Line
		End If

		Return Count
	End Function

	' Make the view active.
	Public Sub ActivateWindow()
		mWnd.Activate()
	End Sub

	' Ensure HTML view active
	Public Sub EnsureHtmlVisible()
		mWnd.Visible = True
		mWnd.Activate()
		' The markup command acts on the active window, so the window must be made visible and
		' activated first.
		oDte.ExecuteCommand("View.ViewMarkup", "")
	End Sub

	' Select some text (without activating the page)
	Public Sub SelectTextConditional(ByVal Line As Integer, ByVal Column As Integer, ByVal Length As Integer)
		Dim sel As EnvDTE.TextSelection

		' Selection is changed only in a file the user already had open.
		If mWasOpen Then
			sel = mTextDoc.Selection
			sel.MoveToLineAndOffset(Line, Column)
			sel.MoveToAbsoluteOffset(sel.ActivePoint.AbsoluteCharOffset + Length, False)
			sel.MoveToLineAndOffset(Line, Column, True)
		End If
	End Sub

	' Replace Text
	Public Sub ReplaceText(ByVal epStart As EnvDTE.EditPoint, ByVal tpEnd As EnvDTE.TextPoint, _
	ByVal Text As String, Optional ByVal Flags As Integer = 0)

		' Runs once, before the first edit of this wrapper; it is outside the Try, so an exception
		' from it reaches the caller and the check is tried again on the next edit.
		If Not mCheckedForModify Then
			CheckForModify()
		End If

		If Not mExceptionOccured Then
			' Replace the text
			Try
				epStart.ReplaceText(tpEnd, Text, Flags)
			Catch e As Exception
				' The exception is swallowed; the flag is never cleared, so every later edit and
				' save on this wrapper is skipped.
				mExceptionOccured = True
			End Try
		End If
	End Sub

	' Replace RE Pattern
	Public Sub ReplacePattern(ByVal epRangeStart As EnvDTE.EditPoint, ByVal tpRangeEnd As EnvDTE.TextPoint, _
	ByVal Pattern As String, ByVal Text As String, Optional ByVal FindOptions As Integer = 0)

		If Not mCheckedForModify Then
			CheckForModify()
		End If

		If Not mExceptionOccured Then
			' Replace the text
			Try
				epRangeStart.ReplacePattern(tpRangeEnd, Pattern, Text, FindOptions)
			Catch e As Exception
				mExceptionOccured = True
			End Try
		End If
	End Sub

	' Insert text
	Public Sub Insert(ByVal ep As EnvDTE.EditPoint, ByVal Text As String)

		If Not mCheckedForModify Then
			CheckForModify()
		End If

		If Not mExceptionOccured Then
			Try
				ep.Insert(Text)
			Catch e As Exception
				mExceptionOccured = True
			End Try
		End If
	End Sub

	Public Sub InsertLine(ByVal ep As EnvDTE.EditPoint, ByVal Text As String)
		' Appends vbCrLf and goes through Insert, so it shares the modify check and the failure
		' flag.
		Insert(ep, Text & vbCrLf)
	End Sub

	Public Sub InsertLine(ByVal ep As EnvDTE.EditPoint)
		Insert(ep, vbCrLf)
	End Sub

	Public Sub Delete(ByVal epStart As EnvDTE.EditPoint, ByVal tpEnd As EnvDTE.TextPoint)
		If Not mCheckedForModify Then
			CheckForModify()
		End If

		If Not mExceptionOccured Then
			Try
				epStart.Delete(tpEnd)
			Catch e As Exception
				mExceptionOccured = True
			End Try
		End If
	End Sub

	Public Sub Delete(ByVal epStart As EnvDTE.EditPoint, ByVal Count As Integer)
		If Not mCheckedForModify Then
			CheckForModify()
		End If

		If Not mExceptionOccured Then
			Try

				epStart.Delete(Count)
			Catch e As Exception
				mExceptionOccured = True
			End Try
		End If
	End Sub

	Private Sub CheckForModify()
		Dim FullName As String

		' Uses the path of the document in the window, so it needs the window opened by the
		' constructor.
		FullName = mWnd.Document.FullName

		CheckOutFile(FullName)
		CheckReadOnly(FullName)

		' Set only after both calls return.
		mCheckedForModify = True
	End Sub

	REM * Data members.
	Private mWasOpen As Boolean
	Private mWnd As EnvDTE.Window
	Private mTextDoc As EnvDTE.TextDocument
	Private mPit As EnvDTE.ProjectItem
	Private mWebItem As VsWebSite.VSWebProjectItem
	Private mCheckedForModify As Boolean
	''' <summary>
	''' Set by any failed edit and never reset.
	''' </summary>
	Private mExceptionOccured As Boolean
	''' <summary>
	''' True when IsOpen threw in the constructor; the window and TextDocument are then never set.
	''' </summary>
	Private mProjectItemUnavailable As Boolean
End Class
