''' <summary>
''' One row of the action list in frmAddLanguageSelect2: a step that adding language selection to
''' a project needs, with its state before (Initial) and after (Final) the run. The grid binds
''' ActionName, Initial and Final; an item made without SetInitialState is a heading
''' (asNotApplicable), whose text clsDgvMergingTextCell draws across the row.
''' </summary>
Friend Class clsActionListItem

    Public Enum enumActionState
        asNotApplicable
        asNotDone
        asDone
    End Enum

    Public Enum enumActionCode
        ac_NoAction
        ac_LangSelect_AddForm
        ac_LangSelect_AddAppEventsVB
        ac_LangSelect_AddStartupHandler
        ac_LangSelect_ShowFromStartupHandler
        ac_LangSelect_AddSubMain
        ac_LangSelect_ShowFromSubMain
        ac_LangSelect_StartApplication
        ac_LangSelect_SubMainStartup
        ac_LangSelect_AddAppDefnXaml
        ac_LangSelect_AddAppDefnCodeCS
        ac_LangSelect_AddAppDefnCodeVB
        ac_LangSelect_AddAppDefnStartupHandlerCS
        ac_LangSelect_AddAppDefnStartupHandlerVB
        ac_LangSelect_ShowFromWpfStartupHandlerCS
        ac_LangSelect_ShowFromWpfStartupHandlerVB
        ac_LangSelect_AddOnLaunchedCS
        ac_LangSelect_AddOnLaunchedVB
        ac_LangSelect_ShowFromOnLaunchedCS
        ac_LangSelect_ShowFromOnLaunchedVB
    End Enum

    Private mActionCode As enumActionCode
    Private mActionName As String
    Private mInitial As New clsStatusAndText(enumActionState.asNotApplicable, "")
    Private mFinal As New clsStatusAndText(enumActionState.asNotApplicable, "")

    Public Sub New(ActionCode As enumActionCode, ActionName As String)
        mActionCode = ActionCode
        mActionName = ActionName
    End Sub

    Public ReadOnly Property ActionCode As enumActionCode
        Get
            Return mActionCode
        End Get
    End Property

    Public ReadOnly Property ActionName As String
        Get
            Return mActionName
        End Get
    End Property

    Public ReadOnly Property Initial As clsStatusAndText
        Get
            Return mInitial
        End Get
    End Property

    Public ReadOnly Property Final As clsStatusAndText
        Get
            Return mFinal
        End Get
    End Property

    Public ReadOnly Property InitialState As enumActionState
        Get
            Return mInitial.Status
        End Get
    End Property

    Public ReadOnly Property FinalState As enumActionState
        Get
            Return mFinal.Status
        End Get
    End Property

    ''' <summary>
    ''' State found before the run, with the text shown beside its icon.
    ''' </summary>
    Public Sub SetInitialState(State As enumActionState, Text As String)
        mInitial = New clsStatusAndText(State, Text)
    End Sub

    ''' <summary>
    ''' Outcome of the run, with the text shown beside its icon.
    ''' </summary>
    Public Sub SetFinalState(State As enumActionState, Text As String)
        mFinal = New clsStatusAndText(State, Text)
    End Sub

End Class
