' Holds one changed text entry awaiting a decision: its string id, where it came from, the
' original and modified text, the grid rows that share the string id, and the action chosen for
' it. Most setters go through the BindableBase SetProperty helper, so changes raise property
' notifications. ModifiedCount compared with NodeCount drives AllModified and N_of_M_Text, and
' AllModified also changes how the Action setter treats Accept. The four Action* Boolean
' properties are views of the single Action value. AddOtherTranslation collects old and new
' translations in other languages, keyed by IETF tag.
Imports System.ComponentModel
Imports MultiLangBase

''' <summary>
''' One language's translation before and after the change; stored in OtherTexts under the same
''' IetfTag value.
''' </summary>
Public Class clsModifiedTranslation
    Public Property IetfTag As String
    Public Property OldTranslation As String
    Public Property NewTranslation As String
End Class
Public Class clsModifiedTextItem
    Inherits BindableBase

    Private _Node As clsLanguageGridRow
    ''' <summary>
    ''' Stays Nothing until assigned, and NodeCount reads Nothing as zero rows.
    ''' </summary>
    Private _NodesForStringId As List(Of clsLanguageGridRow) = Nothing
    Private _ModifiedCount As Integer
    Private _ComponentName As String
    Private _Location As String
    Private _StringID As Integer
    Private _OriginalText As String
    Private _ModifiedText As String
    ''' <summary>
    ''' Starts as Accept, but the Action setter can turn a later Accept into Everywhere.
    ''' </summary>
    Private _Action As enumModifiedTextAction = enumModifiedTextAction.Accept
    Private _OriginalLanguageChanged As Boolean = False
    Private _OtherLanguageChanged As Boolean = False
    ''' <summary>
    ''' Created only on the first AddOtherTranslation call, so OtherTexts returns Nothing before
    ''' that.
    ''' </summary>
    Private _OtherTexts As Dictionary(Of String, clsModifiedTranslation)
    Private _Processed As Boolean

    Public Property Processed As Boolean
        Get
            Return _Processed
        End Get
        Set(value As Boolean)
            _Processed = value
        End Set
    End Property
    Public Property Node As clsLanguageGridRow
        Get
            Return _Node
        End Get
        Set(value As clsLanguageGridRow)
            SetProperty(_Node, value)
        End Set
    End Property
    Public Property NodesForStringId As List(Of clsLanguageGridRow)
        Get
            Return _NodesForStringId
        End Get
        Set(value As List(Of clsLanguageGridRow))
            SetProperty(_NodesForStringId, value)
        End Set
    End Property
    ''' <summary>
    ''' Number of rows sharing this StringID; zero when NodesForStringId has not been set.
    ''' </summary>
    Public ReadOnly Property NodeCount As Integer
        Get
            If _NodesForStringId IsNot Nothing Then
                NodeCount = _NodesForStringId.Count
            Else
                NodeCount = 0
            End If
        End Get
    End Property
    Public Property ModifiedCount As Integer
        Get
            Return _ModifiedCount
        End Get
        Set(value As Integer)
            SetProperty(_ModifiedCount, value)
        End Set
    End Property
    ''' <summary>
    ''' For example, ModifiedCount 2 with NodeCount 5 gives "2 of 5", while 5 with 5 gives "All".
    ''' </summary>
    Public ReadOnly Property N_of_M_Text As String
        Get
            If AllModified Then
                N_of_M_Text = "All"
            Else
                N_of_M_Text = $"{ModifiedCount} of {NodeCount}"
            End If
        End Get
    End Property
    ''' <summary>
    ''' True whenever the two counts are equal, which includes both being zero when no rows list was
    ''' set.
    ''' </summary>
    Public ReadOnly Property AllModified As Boolean
        Get
            AllModified = ModifiedCount = NodeCount
        End Get
    End Property

    Public Property ComponentName As String
        Get
            Return _ComponentName
        End Get
        Set(value As String)
            SetProperty(_ComponentName, value)
        End Set
    End Property
    Public Property Location As String
        Get
            Return _Location
        End Get
        Set(value As String)
            SetProperty(_Location, value)
        End Set
    End Property
    Public Property StringID As Integer
        Get
            Return _StringID
        End Get
        Set(value As Integer)
            SetProperty(_StringID, value)
        End Set
    End Property
    Public Property OriginalText As String
        Get
            Return _OriginalText
        End Get
        Set(value As String)
            SetProperty(_OriginalText, value)
        End Set
    End Property
    Public Property ModifiedText As String
        Get
            Return _ModifiedText
        End Get
        Set(value As String)
            SetProperty(_ModifiedText, value)
        End Set
    End Property

    ''' <summary>
    ''' Reads _Node.NodeType, so Node must be assigned before this is read or a
    ''' NullReferenceException follows.
    ''' </summary>
    Public ReadOnly Property IsNamedResource As Boolean
        Get
            Return modGlobal.IsNamedResource(_Node.NodeType) OrElse IsAdditionalResources(_Node.NodeType)
        End Get
    End Property
    Public Property Action As enumModifiedTextAction
        Get
            Return _Action
        End Get
        Set(value As enumModifiedTextAction)
            ' When every row is modified, Accept is stored as Everywhere; for example, with
            ' ModifiedCount 3 and NodeCount 3, setting Accept leaves Action as Everywhere.
            If AllModified = True AndAlso value = enumModifiedTextAction.Accept Then
                value = enumModifiedTextAction.Everywhere
            End If

            ' Notifies only on a real change, and also raises the four Action* names because their
            ' getters are derived from _Action and would otherwise show stale values.
            If _Action <> value Then
                SetProperty(_Action, value)
                OnPropertyChanged("ActionEverywhere")
                OnPropertyChanged("ActionAccept")
                OnPropertyChanged("ActionReject")
                OnPropertyChanged("ActionIgnore")
            End If
        End Set
    End Property
    Public Property OtherLanguageChanged As Boolean
        Get
            Return _OtherLanguageChanged
        End Get
        Set(value As Boolean)
            SetProperty(_OtherLanguageChanged, value)
        End Set
    End Property
    Public Property OriginalLanguageChanged As Boolean
        Get
            Return _OriginalLanguageChanged
        End Get
        Set(value As Boolean)
            SetProperty(_OriginalLanguageChanged, value)
        End Set
    End Property

    Public ReadOnly Property OtherTexts As Dictionary(Of String, clsModifiedTranslation)
        Get
            Return _OtherTexts
        End Get
    End Property

    ''' <summary>
    ''' Adds a new entry or, for a tag already present, overwrites its old and new text in place
    ''' rather than letting Dictionary.Add throw on the duplicate key.
    ''' </summary>
    Public Sub AddOtherTranslation(ietfTag As String, oldTranslation As String, newTranslation As String)
        If _OtherTexts Is Nothing Then
            _OtherTexts = New Dictionary(Of String, clsModifiedTranslation)
        End If

        If _OtherTexts.ContainsKey(ietfTag) Then
            _OtherTexts(ietfTag).OldTranslation = oldTranslation
            _OtherTexts(ietfTag).NewTranslation = newTranslation
        Else
            _OtherTexts.Add(ietfTag, New clsModifiedTranslation With {.IetfTag=ietfTag, .OldTranslation=oldTranslation, .NewTranslation=newTranslation})
        End If
    End Sub
    ''' <summary>
    ''' The assigned Boolean is ignored here and in the three properties below: assigning either
    ''' True or False selects that action.
    ''' </summary>
    Public Property ActionAccept As Boolean
        Get
            Return _Action = enumModifiedTextAction.Accept
        End Get
        Set(value As Boolean)
            ' Routed through Action so that the Accept-to-Everywhere rule and the notifications
            ' still apply.
            Action = enumModifiedTextAction.Accept
        End Set
    End Property

    Public Property ActionEverywhere As Boolean
        Get
            Return _Action = enumModifiedTextAction.Everywhere
        End Get
        Set(value As Boolean)
            Action = enumModifiedTextAction.Everywhere
        End Set
    End Property

    Public Property ActionReject As Boolean
        Get
            Return _Action = enumModifiedTextAction.Reject
        End Get
        Set(value As Boolean)
            Action = enumModifiedTextAction.Reject
        End Set
    End Property

    Public Property ActionIgnore As Boolean
        Get
            Return _Action = enumModifiedTextAction.Ignore
        End Get
        Set(value As Boolean)
            Action = enumModifiedTextAction.Ignore
        End Set
    End Property

End Class
