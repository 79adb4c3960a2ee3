''' <summary>
''' This class is used by a DataGridView for list of actions for merging multiple documents
''' </summary>
Friend Class clsSupportAction
    Inherits MultiLangBase.BindableBase

    Private mActionName As String
    Private mSelected As Boolean
    Private mPerformed As Boolean
    Private mStatusText As String

    Public Sub New(ActionName As String)
        mActionName = ActionName
        ' A new action starts selected and not performed, with an empty status.
        mSelected = True
        mPerformed = False
        mStatusText = ""
    End Sub

    Public Property ActionName As String
        Get
            Return mActionName
        End Get
        Set(value As String)
            SetProperty(mActionName, value, "ActionName")
        End Set
    End Property

    Public Property Selected As Boolean
        Get
            Return mSelected
        End Get
        Set(value As Boolean)
            SetProperty(mSelected, value, "Selected")
        End Set
    End Property

    Public Property Performed As Boolean
        Get
            Return mPerformed
        End Get
        Set(value As Boolean)
            ' StatusBind is built from both mPerformed and mStatusText, so a change to either one
            ' also announces StatusBind, letting a bound column rebuild its combined value.
            SetProperty(mPerformed, value, "Performed")
            OnPropertyChanged("StatusBind")
        End Set
    End Property

    Public Property StatusText As String
        Get
            Return mStatusText
        End Get
        Set(value As String)
            SetProperty(mStatusText, value, "StatusText")
            OnPropertyChanged("StatusBind")
        End Set
    End Property

    ''' <summary>
    ''' A new clsBooleanAndText is built on each read, so an instance held earlier does not reflect
    ''' later changes to the status or text.
    ''' </summary>
    Public ReadOnly Property StatusBind As clsBooleanAndText
        Get
            Return New clsBooleanAndText(mPerformed, mStatusText)
        End Get
    End Property

End Class
