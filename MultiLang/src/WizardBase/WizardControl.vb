Namespace Global.WizardBase

    ''' <summary>
    ''' A step wizard: shows one page of WizardSteps at a time above a row with the Help button,
    ''' the page information ("Page {0} of {1}"), Back, Next (Finish on the last page) and Cancel.
    ''' The first page is shown when the control loads. Page numbers in the events are indexes
    ''' into WizardSteps; PageMoveFromNum is -1 when the first page is shown.
    ''' </summary>
    Public Class WizardControl
        Inherits UserControl

        ''' <summary>
        ''' Raised before Back or Next changes the page. Setting Cancel stays on the current page;
        ''' changing PageMoveToNum moves to that page instead.
        ''' </summary>
        Public Event BeforeMovePage(Direction As GHPWizNavMoveDirection, WizPageCurrent As WizardStep, WizPageMoveTo As WizardStep, PageCurrentNum As Integer, ByRef PageMoveToNum As Integer, ByRef Cancel As Boolean)
        Public Event AfterMovePage(Direction As GHPWizNavMoveDirection, WizPageLast As WizardStep, WizPageCurrent As WizardStep, PageMoveFromNum As Integer, PageCurrentNum As Integer)
        Public Event CancelButtonClick As EventHandler
        Public Event FinishButtonClick As EventHandler
        Public Event HelpButtonClick As EventHandler

        Private ReadOnly mSteps As WizardStepCollection
        Private ReadOnly mStepHost As New Panel
        Private WithEvents mButtonBar As New Panel
        Private WithEvents btHelp As New Button
        Private WithEvents btBack As New Button
        Private WithEvents btNext As New Button
        Private WithEvents btCancel As New Button
        Private ReadOnly lblPageInfo As New Label
        Private mCurrent As Integer = -1
        Private mNextCaption As String = "Next >"
        Private mFinishCaption As String = "Finish"
        Private mPageInformationMask As String = "Page {0} of {1}"
        Private mHelpVisible As Boolean = True
        Private mCancelVisible As Boolean = True
        Private mButtonWidth As Integer = 75
        Private mButtonHeight As Integer = 24
        Private mButtonSpacing As Integer = 8

        Public Sub New()
            mSteps = New WizardStepCollection(Me)
            mStepHost.Dock = DockStyle.Fill
            mButtonBar.Dock = DockStyle.Bottom
            btHelp.Text = "Help"
            btBack.Text = "< Back"
            btBack.Enabled = False
            btCancel.Text = "Cancel"
            lblPageInfo.TextAlign = ContentAlignment.MiddleLeft
            mButtonBar.Controls.AddRange(New Control() {btHelp, lblPageInfo, btBack, btNext, btCancel})
            ' The step host fills what the button bar leaves free.
            Controls.Add(mStepHost)
            Controls.Add(mButtonBar)
            UpdateButtons()
            LayoutButtons()
        End Sub

        <System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)>
        Public ReadOnly Property WizardSteps As WizardStepCollection
            Get
                Return mSteps
            End Get
        End Property

        Public Property BackCaption As String
            Get
                Return btBack.Text
            End Get
            Set(value As String)
                btBack.Text = value
            End Set
        End Property

        Public Property NextCaption As String
            Get
                Return mNextCaption
            End Get
            Set(value As String)
                mNextCaption = value
                UpdateButtons()
            End Set
        End Property

        Public Property FinishCaption As String
            Get
                Return mFinishCaption
            End Get
            Set(value As String)
                mFinishCaption = value
                UpdateButtons()
            End Set
        End Property

        Public Property CancelCaption As String
            Get
                Return btCancel.Text
            End Get
            Set(value As String)
                btCancel.Text = value
            End Set
        End Property

        Public Property HelpCaption As String
            Get
                Return btHelp.Text
            End Get
            Set(value As String)
                btHelp.Text = value
            End Set
        End Property

        ''' <summary>
        ''' Format of the page information: {0} is the page number counted from 1, {1} the number
        ''' of pages.
        ''' </summary>
        Public Property PageInformationMask As String
            Get
                Return mPageInformationMask
            End Get
            Set(value As String)
                mPageInformationMask = value
                UpdateButtons()
            End Set
        End Property

        ''' <summary>
        ''' Set on every page move to whether there is a page before the current one; a handler of
        ''' AfterMovePage may change it.
        ''' </summary>
        Public Property BackEnabled As Boolean
            Get
                Return btBack.Enabled
            End Get
            Set(value As Boolean)
                btBack.Enabled = value
            End Set
        End Property

        Public Property NextFinishEnabled As Boolean
            Get
                Return btNext.Enabled
            End Get
            Set(value As Boolean)
                btNext.Enabled = value
            End Set
        End Property

        Public Property CancelEnabled As Boolean
            Get
                Return btCancel.Enabled
            End Get
            Set(value As Boolean)
                btCancel.Enabled = value
            End Set
        End Property

        Public Property CancelVisible As Boolean
            Get
                Return mCancelVisible
            End Get
            Set(value As Boolean)
                mCancelVisible = value
                btCancel.Visible = value
            End Set
        End Property

        Public Property HelpEnabled As Boolean
            Get
                Return btHelp.Enabled
            End Get
            Set(value As Boolean)
                btHelp.Enabled = value
            End Set
        End Property

        Public Property HelpVisible As Boolean
            Get
                Return mHelpVisible
            End Get
            Set(value As Boolean)
                mHelpVisible = value
                btHelp.Visible = value
                LayoutButtons()
            End Set
        End Property

        Public Property ButtonWidth As Integer
            Get
                Return mButtonWidth
            End Get
            Set(value As Integer)
                mButtonWidth = value
                LayoutButtons()
            End Set
        End Property

        Public Property ButtonHeight As Integer
            Get
                Return mButtonHeight
            End Get
            Set(value As Integer)
                mButtonHeight = value
                LayoutButtons()
            End Set
        End Property

        Public Property ButtonSpacing As Integer
            Get
                Return mButtonSpacing
            End Get
            Set(value As Integer)
                mButtonSpacing = value
                LayoutButtons()
            End Set
        End Property

        ''' <summary>
        ''' Called by WizardSteps for each page added: the page fills the step area and stays hidden
        ''' until it becomes the current page.
        ''' </summary>
        Friend Sub StepAdded(WizStep As WizardStep)
            WizStep.Dock = DockStyle.Fill
            WizStep.Visible = False
            mStepHost.Controls.Add(WizStep)
            UpdateButtons()
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            If mCurrent < 0 AndAlso mSteps.Count > 0 Then
                MoveTo(0, GHPWizNavMoveDirection.Forward)
            End If
        End Sub

        Private Sub btNext_Click(sender As Object, e As EventArgs) Handles btNext.Click
            If mCurrent = mSteps.Count - 1 Then
                RaiseEvent FinishButtonClick(Me, EventArgs.Empty)
            Else
                MoveTo(mCurrent + 1, GHPWizNavMoveDirection.Forward)
            End If
        End Sub

        Private Sub btBack_Click(sender As Object, e As EventArgs) Handles btBack.Click
            If mCurrent > 0 Then
                MoveTo(mCurrent - 1, GHPWizNavMoveDirection.Back)
            End If
        End Sub

        Private Sub btCancel_Click(sender As Object, e As EventArgs) Handles btCancel.Click
            RaiseEvent CancelButtonClick(Me, EventArgs.Empty)
        End Sub

        Private Sub btHelp_Click(sender As Object, e As EventArgs) Handles btHelp.Click
            RaiseEvent HelpButtonClick(Me, EventArgs.Empty)
        End Sub

        Private Sub mButtonBar_Resize(sender As Object, e As EventArgs) Handles mButtonBar.Resize
            LayoutButtons()
        End Sub

        ''' <summary>
        ''' Shows the page at PageMoveToNum. BeforeMovePage is raised only when a page is already
        ''' shown, and may cancel or redirect the move; AfterMovePage follows every move.
        ''' </summary>
        Private Sub MoveTo(PageMoveToNum As Integer, Direction As GHPWizNavMoveDirection)
            If mCurrent >= 0 Then
                Dim Cancel As Boolean = False
                RaiseEvent BeforeMovePage(Direction, mSteps(mCurrent), mSteps(PageMoveToNum), mCurrent, PageMoveToNum, Cancel)
                If Cancel OrElse PageMoveToNum < 0 OrElse PageMoveToNum >= mSteps.Count Then
                    Exit Sub
                End If
            End If
            Dim PageMoveFromNum = mCurrent
            Dim WizPageLast As WizardStep = If(mCurrent >= 0, mSteps(mCurrent), Nothing)
            mCurrent = PageMoveToNum
            Dim WizPageCurrent = mSteps(mCurrent)
            WizPageCurrent.Visible = True
            WizPageCurrent.BringToFront()
            If WizPageLast IsNot Nothing AndAlso WizPageLast IsNot WizPageCurrent Then
                WizPageLast.Visible = False
            End If
            BackEnabled = mCurrent > 0
            UpdateButtons()
            RaiseEvent AfterMovePage(Direction, WizPageLast, WizPageCurrent, PageMoveFromNum, mCurrent)
        End Sub

        Private Sub UpdateButtons()
            btNext.Text = If(mCurrent >= 0 AndAlso mCurrent = mSteps.Count - 1, mFinishCaption, mNextCaption)
            lblPageInfo.Text = If(mCurrent >= 0, String.Format(mPageInformationMask, mCurrent + 1, mSteps.Count), "")
        End Sub

        ''' <summary>
        ''' Help sits at the left, followed by the page information; Back and Next stand together
        ''' to the left of Cancel at the right edge.
        ''' </summary>
        Private Sub LayoutButtons()
            mButtonBar.Height = mButtonHeight + 2 * mButtonSpacing
            For Each bt In New Button() {btHelp, btBack, btNext, btCancel}
                bt.SetBounds(0, mButtonSpacing, mButtonWidth, mButtonHeight)
            Next
            btCancel.Left = mButtonBar.ClientSize.Width - mButtonSpacing - mButtonWidth
            btNext.Left = btCancel.Left - mButtonSpacing - mButtonWidth
            btBack.Left = btNext.Left - mButtonWidth
            btHelp.Left = mButtonSpacing
            Dim InfoLeft = If(mHelpVisible, btHelp.Right, 0) + mButtonSpacing
            lblPageInfo.SetBounds(InfoLeft, mButtonSpacing, System.Math.Max(btBack.Left - mButtonSpacing - InfoLeft, 0), mButtonHeight)
        End Sub

    End Class

End Namespace
