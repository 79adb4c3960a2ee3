Option Strict On
Option Explicit On

Imports VsWebSite


''' <summary>
''' A text view associated with a ProjectItem.
''' </summary>
Public Class TextViewWrapper
    Implements IDisposable

    ''' <summary>
    ''' Decides who owns the window. If it is true, the window was already open before this wrapper,
    ''' so Dispose leaves it open and SaveConditional does not save it.
    ''' </summary>
    Private mWasOpen As Boolean = False
    Private mWnd As EnvDTE.Window = Nothing        ' Non-null when the ProjectItem could be opened.
    Private mTextDoc As EnvDTE.TextDocument = Nothing
    Private mPit As EnvDTE.ProjectItem = Nothing
    Private mWebItem As VSWebProjectItem = Nothing
    Private mCheckedForModify As Boolean = False
    ''' <summary>
    ''' Never reset once set, so after one failed edit every later edit and both save methods do
    ''' nothing for the rest of this instance's life.
    ''' </summary>
    Private mExceptionOccured As Boolean = False        ' Disables any textview changes once an exception has occured.
    Private mProjectItemUnavailable As Boolean = False

    ''' <summary>
    ''' Constructs an editable text view for the specified ProjectItem.
    ''' The file must be in the project. MultiLangExtensions.InProject() is useful here.
    ''' </summary>
    ''' <param name="Pit">ProjectItem of the view.</param>
    ''' <param name="LoadWebItem">If true, the web item will be loaded. If false, you must explicitly load it. Not applicable to non-web projects.</param>
    Public Sub New(Pit As EnvDTE.ProjectItem, Optional LoadWebItem As Boolean = False)

        mPit = Pit
        If (Pit Is Nothing) Then
            Throw New ApplicationException("Internal error. TextViewWrapper constructor called with NULL ProjectItem.")
        End If

        ' Determine the view state
        Try
            ' In some corner cases, an exception will occur when checking for IsOpen, indicating that
            ' the underlying projectitem object in the object model is bad.
            mWasOpen = Pit.IsOpen("{7651A703-06E5-11D1-8EBD-00A0C90F26EA}")
        Catch ex As System.Runtime.InteropServices.COMException
            ' Any other exception type still propagates out of the constructor.
            mProjectItemUnavailable = True
        End Try

        If (mProjectItemUnavailable) Then ' Nothing to do.
            ' On this path mWnd and mTextDoc stay Nothing. Only LineCount, Save, SaveConditional
            ' and Dispose check for that.
            Return
        End If

        ' Ensure the web preloader has been called to prevent invisible modal dialogs from appearing
        ' when you Open() a ProjectItem.
        If (LoadWebItem AndAlso InWebProject(Pit)) Then
            ' For objects that are not web items, TryCast yields Nothing, so Load is skipped.
            mWebItem = TryCast(Pit.Object, VSWebProjectItem)
            If (mWebItem IsNot Nothing) Then
                mWebItem.Load()
            End If
        End If

        ' Show the window for the ProjectItem 'Pit'
        ' Documented here: http://msdn.microsoft.com/en-us/library/envdte.projectitem.open.aspx
        mWnd = Pit.Open("{7651A703-06E5-11D1-8EBD-00A0C90F26EA}")

        ' Retrieve the TextDocument (AutomationObject that gives access to text)
        ' Documented here: http://msdn.microsoft.com/en-us/library/envdte.textdocument.aspx
        mTextDoc = CType(mWnd.Document.Object(""), EnvDTE.TextDocument)

    End Sub

    Public Sub Dispose() Implements System.IDisposable.Dispose

        ' Documented here: http://msdn.microsoft.com/en-us/library/envdte.window.close.aspx
        If (Not mWasOpen) Then  ' Close it if it wasn't already open
            If (mWnd IsNot Nothing) Then
                ' Unsaved edits in a window this wrapper opened are discarded here. Call
                ' SaveConditional or Save before Dispose to keep them.
                mWnd.Close(EnvDTE.vsSaveChanges.vsSaveChangesNo)
                ' Cleared so that a second Dispose does not close the window again.
                mWnd = Nothing
            End If

            ' Unload is inside the Not mWasOpen branch, so a web item loaded for an already open
            ' view is not unloaded.
            If (mWebItem IsNot Nothing) Then
                mWebItem.Unload()
                mWebItem = Nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' The underlying EnvDTE.TextDocument (Not the VxCore TextView).
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' Documentation: http://msdn.microsoft.com/en-us/library/envdte.textdocument.aspx
    ''' </remarks>
    Public ReadOnly Property TextDoc() As EnvDTE.TextDocument
        Get
            Return mTextDoc
        End Get
    End Property

    ''' <summary>
    ''' StartPoint of this view.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' Documentation: http://msdn.microsoft.com/en-us/library/envdte.textdocument.startpoint.aspx
    ''' </remarks>
    Public ReadOnly Property StartTextPoint() As EnvDTE.TextPoint
        Get
            Return mTextDoc.StartPoint
        End Get
    End Property

    ''' <summary>
    ''' EndPoint of this view.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' Documentation: http://msdn.microsoft.com/en-us/library/envdte.textdocument.endpoint.aspx
    ''' </remarks>
    Public ReadOnly Property EndTextPoint() As EnvDTE.TextPoint
        Get
            Return mTextDoc.EndPoint
        End Get
    End Property

    ''' <summary>
    ''' Returns an EditPoint where you can modify (insert/delete) document text.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>
    ''' Documentation: http://msdn.microsoft.com/en-us/library/envdte.textpoint.createeditpoint.aspx
    ''' </remarks>
    Public ReadOnly Property StartEditPoint() As EnvDTE.EditPoint
        Get
            Return mTextDoc.StartPoint.CreateEditPoint()
        End Get
    End Property


    ''' <summary>
    ''' The underlying EnvDTE.ProjectItem for which this view represents (can be passed to IsInOpenSolution() in MultiLangProjectUtil).
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property ProjectItem() As EnvDTE.ProjectItem
        Get
            Return mPit
        End Get
    End Property

    ''' <summary>
    ''' Returns the full text of this document.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetFullText() As String

        ' Documentation: http://msdn.microsoft.com/en-us/library/envdte.editpoint.gettext.aspx
        Return mTextDoc.StartPoint.CreateEditPoint().GetText(mTextDoc.EndPoint)

    End Function

    ''' <summary>
    ''' Returns an edit point to the specifed line and column (if valid)
    ''' </summary>
    ''' <param name="Line"></param>
    ''' <param name="Column"></param>
    ''' <returns></returns>
    Public Function EditPointAtLineAndOffset(ByVal Line As Integer, ByVal Column As Integer) As EnvDTE.EditPoint

        Dim ep As EnvDTE.EditPoint = mTextDoc.StartPoint.CreateEditPoint()
        Try
            ep.MoveToLineAndOffset(Line, Column)

        Catch ex As Exception
            Throw
        End Try

        Return ep

    End Function


    ''' <summary>
    ''' Conditionally saves the underlying file of this view. File is saved if this view wasn't already open.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SaveConditional()

        If (mExceptionOccured) Then Return ' An exception occured, and we don't want to save erroneous data.

        If (Not mWasOpen) Then
            ' Documentation: http://msdn.microsoft.com/en-us/library/envdte.document.save.aspx
            If (mWnd IsNot Nothing) Then
                With mWnd.Document
                    .Save(.FullName)
                End With
            End If
        End If

    End Sub


    Public Sub Save()

        ' Unlike SaveConditional, this saves even when the window was already open. It still skips
        ' saving once an edit has failed.
        If Not mExceptionOccured AndAlso mWnd IsNot Nothing Then
            With mWnd.Document
                .Save(.FullName)
            End With
        End If

    End Sub

    ''' <summary>
    ''' Returns the line count of this view (or zero if there is no text document)
    ''' </summary>
    ''' <returns></returns>
    Public Function LineCount() As Integer
        Dim llLineCount As Integer = 0

        ' For an unavailable ProjectItem this returns 0 instead of touching the document.
        If (mTextDoc IsNot Nothing) Then
            With mTextDoc.StartPoint.CreateEditPoint()
                .EndOfDocument()
                ' Lines are 1-based, so the line of the end point equals the line count. A
                ' document with no text still gives 1.
                llLineCount = .Line
            End With
        End If

        Return llLineCount
    End Function

    ''' <summary>
    ''' Brings the window to the front.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ActivateWindow()
        mWnd.Activate()
    End Sub

    ''' <summary>
    ''' Ensures an HTML view is visible.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub EnsureHtmlVisible()
        ' The window is made visible and active first so that the command applies to this
        ' document.
        mWnd.Visible = True
        mWnd.Activate()
        oDte.ExecuteCommand("View.ViewMarkup", "")
    End Sub

    ''' <summary>
    ''' Highlights the text in the editor if the document was open at the creation of this view.
    ''' </summary>
    ''' <param name="Line"></param>
    ''' <param name="Column"></param>
    ''' <param name="Length"></param>
    ''' <remarks></remarks>
    Public Sub SelectTextConditional(Line As Integer, Column As Integer, Length As Integer)

        ' Selection is only applied to windows that were open before this wrapper. Windows this
        ' wrapper opened itself are left unselected.
        If (mWasOpen) Then
            With mTextDoc.Selection()
                .MoveToLineAndOffset(Line, Column, False)
                .MoveToAbsoluteOffset(.ActivePoint.AbsoluteCharOffset() + Length, False)
                .MoveToLineAndOffset(Line, Column, True)
            End With
        End If

    End Sub

    ''' <summary>
    ''' Updates the underlying document with the modified text.
    ''' </summary>
    ''' <param name="ModifiedText">The new text being placed in the view.</param>
    ''' <remarks></remarks>
    Public Async Function SetFullTextAsync(ModifiedText As String) As System.Threading.Tasks.Task

        ' This code replaces the full text of the view.

        ' Documentation: http://msdn.microsoft.com/en-us/library/envdte.textdocument.aspx
        With mTextDoc

            ' Documentation: http://msdn.microsoft.com/en-us/library/envdte.editpoint.aspx
            Dim lep As EnvDTE.EditPoint = .StartPoint.CreateEditPoint()

            ' The range runs from the start point to the end point, so the whole text is replaced
            ' in one edit.
            Await ReplaceTextAsync(lep, .EndPoint, ModifiedText, 0)
        End With

    End Function

    ''' <summary>
    ''' Replaces text in this view, delegates to EnvDTE.EditPoint.ReplaceText()
    ''' </summary>
    ''' <param name="Text">The new text being placed in the view.</param>
    ''' <remarks></remarks>
    Public Async Function ReplaceTextAsync(epStart As EnvDTE.EditPoint, tpEnd As EnvDTE.TextPoint, Text As String, Optional Flags As Integer = 0) As System.Threading.Tasks.Task

        Await System.Threading.Tasks.Task.CompletedTask

        ' Disable writes once an exception has occured to prevent bad file modifications.
        If (Not mCheckedForModify) Then
            ' The check runs once per wrapper, before the first edit.
            Await CheckForModifyAsync()
        End If

        ' This is tested after the check, so an earlier failed edit also blocks this one.
        If (mExceptionOccured) Then Return

        Try
            ' This function definitely modifies text in the view.
            epStart.ReplaceText(tpEnd, Text, Flags)

        Catch ex As System.Exception
            ' The exception is swallowed. Callers learn of the failure only because later edits
            ' and saves become no-ops.
            mExceptionOccured = True
        End Try

    End Function

    ''' <summary>
    ''' Replaces the specified regex in this view, delegates to EnvDTE.EditPoint.ReplacePattern()
    ''' </summary>
    ''' <remarks></remarks>
    Public Async Function ReplacePatternAsync(epRangeStart As EnvDTE.EditPoint, tpRangeEnd As EnvDTE.TextPoint, Pattern As String,
                                              Text As String, Optional FindOptions As Integer = 0) As System.Threading.Tasks.Task

        ' Disable writes once an exception has occured to prevent bad file modifications.
        If (Not mCheckedForModify) Then
            Await CheckForModifyAsync()
        End If

        If (mExceptionOccured) Then Return

        Try
            ' This function definitely modifies text in the view.
            epRangeStart.ReplacePattern(tpRangeEnd, Pattern, Text, FindOptions, Nothing)

        Catch ex As System.Exception
            mExceptionOccured = True
        End Try

    End Function


    ''' <summary>
    ''' Inserts text in this view, delegates to EnvDTE.EditPoint.Insert().
    ''' </summary>
    ''' <remarks></remarks>
    Public Async Function InsertAsync(ep As EnvDTE.EditPoint, Text As String) As System.Threading.Tasks.Task

        ' Disable writes once an exception has occured to prevent bad file modifications.
        If (Not mCheckedForModify) Then
            Await CheckForModifyAsync()
        End If

        If (mExceptionOccured) Then Return

        Try
            ' This function definitely modifies text in the view.
            ep.Insert(Text)

        Catch ex As System.Exception
            mExceptionOccured = True
        End Try

    End Function

    ''' <summary>
    ''' Inserts text in this view followed by a full line ending.
    ''' </summary>
    ''' <remarks></remarks>
    Public Async Function InsertLineAsync(ep As EnvDTE.EditPoint, Text As String) As System.Threading.Tasks.Task
        ' The line ending is always CR LF, whatever the file already uses.
        Await InsertAsync(ep, Text & vbCrLf)
    End Function

    ''' <summary>
    ''' Inserts a full line ending in this view.
    ''' </summary>
    ''' <remarks></remarks>
    Public Async Function InsertLineAsync(ep As EnvDTE.EditPoint) As System.Threading.Tasks.Task
        Await InsertAsync(ep, vbCrLf)
    End Function

    ''' <summary>
    ''' Deletes text in this view, delegates to EnvDTE.EditPoint.Delete().
    ''' </summary>
    ''' <remarks></remarks>
    Public Async Function DeleteAsync(epStart As EnvDTE.EditPoint, tpEnd As EnvDTE.TextPoint) As System.Threading.Tasks.Task

        ' Disable writes once an exception has occured to prevent bad file modifications.
        If (Not mCheckedForModify) Then
            Await CheckForModifyAsync()
        End If

        If (mExceptionOccured) Then Return

        Try
            ' This function definitely modifies text in the view.
            epStart.Delete(tpEnd)

        Catch ex As System.Exception
            mExceptionOccured = True
        End Try

    End Function

    ''' <summary>
    ''' Deletes text in this view, delegates to EnvDTE.EditPoint.Delete().
    ''' </summary>
    ''' <remarks></remarks>
    Public Async Function DeleteAsync(epStart As EnvDTE.EditPoint, Count As Integer) As System.Threading.Tasks.Task

        ' Disable writes once an exception has occured to prevent bad file modifications.
        If (Not mCheckedForModify) Then
            Await CheckForModifyAsync()
        End If

        If (mExceptionOccured) Then Return

        Try
            ' This function definitely modifies text in the view.
            epStart.Delete(Count)

        Catch ex As System.Exception
            mExceptionOccured = True
        End Try

    End Function


    ''' <summary>
    ''' Checks out the file if it needs to be, and if that failed, check whether the file is still writable.
    ''' </summary>
    ''' <remarks></remarks>
    Private Shadows Async Function CheckForModifyAsync() As System.Threading.Tasks.Task

        ' Needs the window opened by the constructor. If the ProjectItem was unavailable, mWnd is
        ' Nothing here.
        Dim lsCheckout As String = mWnd.Document.FullName
        ' The read-only check below runs even when checkout has handled the file.
        CheckOutFile(lsCheckout)

        ' We need to check read-only status as checkout isn't automatic if source control is disabled for the file.
        Await CheckReadOnlyAsync(lsCheckout)

        ' Set only after both calls return. If either throws, the exception leaves the calling
        ' edit method, which does not catch it, and the next edit runs the check again.
        mCheckedForModify = True

    End Function

End Class
