' Wraps one language-grid row as a line of the multiple-strings localization list, fixing its
' display type and location text at construction and exposing them read-only. Whether the row was
' already edited decides its starting checkbox state: edited rows start disabled with an
' always-true extended checkbox, and other rows start enabled and checked. Only Selected raises
' PropertyChanged, and ECBVal accepts a new value only under the flag rule in its setter.
Imports System.ComponentModel

''' ----------------------------------------------------------------------------
''' Project	 : MultiLanguage
''' Class	 : clsMultipleUsageItem
''' 
''' ----------------------------------------------------------------------------
''' <summary>
''' Handles an item of the "Localize Multiple Strings" form
''' </summary>
''' ----------------------------------------------------------------------------
Public Class clsMultipleUsageItem
    Implements INotifyPropertyChanged

#Region "Attributes"
    Private mType As String
    Private mLocation As String
    Private mNode As clsLanguageGridRow
    Private mSelected As Boolean
    Private mEnabled As Boolean
    Private mWasEdited As Boolean  ' True, if a prior instance of the 'Localize to String Table' dialog has changed the language of a string which is present in this clsMultipleUsageItem.
    Private mECBVal As enumExtendedCheckboxValue
#End Region ' Attributes

    Public Sub New(ByVal Node As clsLanguageGridRow, ByVal WasEdited As Boolean)
        mNode = Node
        ' The row name is the default location; rows of a controls type overwrite it below with
        ' the full name.
        mLocation = Node.Name
        mSelected = True
        mWasEdited = WasEdited

        ' An edited row is locked, and because Enabled is read-only it stays disabled for the
        ' whole life of the item.
        If (WasEdited) Then
            mEnabled = False
            mECBVal = enumExtendedCheckboxValue.AlwaysTrue
        Else
            mEnabled = True
            mECBVal = enumExtendedCheckboxValue.Checked
        End If

        ' The checks run in this order and the first match wins; a node type that matches none of
        ' them gets the localized "Unknown" label.
        If (IsAsp(mNode.NodeType)) Then
            mType = "ASP"
        ElseIf (IsControls(mNode.NodeType)) Then
            mType = ml_string(191, "Property")
            mLocation = Node.FullName
        ElseIf (IsRazor(mNode.NodeType)) Then
            mType = "Razor"
        ElseIf (IsSourceCode(mNode.NodeType)) Then
            mType = ml_string(27, "Source Code")
        Else
            mType = ml_string(834, "Unknown")
        End If
    End Sub

    Public ReadOnly Property Component As String
        Get
            Return mNode.ComponentName
        End Get
    End Property

    Public ReadOnly Property ProjectName As String
        Get
            Return mNode.MLProject.ProjectName
        End Get
    End Property

    Public ReadOnly Property Type As String
        Get
            Return mType
        End Get
    End Property

    Public ReadOnly Property Location As String
        Get
            Return mLocation
        End Get
    End Property

    Public ReadOnly Property Enabled As Boolean
        Get
            Return mEnabled
        End Get
    End Property

    Public Property Selected() As Boolean
        Get
            Return mSelected
        End Get
        Set(ByVal value As Boolean)
            mSelected = value
            ' Raised after the field is stored, so a handler that reads Selected sees the new
            ' value.
            NotifyPropertyChanged("Selected")
        End Set
    End Property

    Public Property ECBVal() As enumExtendedCheckboxValue
        Get
            Return mECBVal
        End Get
        Set(ByVal value As enumExtendedCheckboxValue)
            ' The change is accepted only when both the current value and the new value carry the
            ' Unchecked flag bit. Otherwise the assignment is silently ignored, and in either case
            ' no PropertyChanged event is raised.
            If ((mECBVal And enumExtendedCheckboxValue.Unchecked) <> 0 AndAlso (value And enumExtendedCheckboxValue.Unchecked) <> 0) Then
                mECBVal = value
            End If
        End Set
    End Property

    Public ReadOnly Property WasEdited As Boolean
        Get
            Return mWasEdited
        End Get
    End Property

    Public ReadOnly Property Node As clsLanguageGridRow
        Get
            Return mNode
        End Get
    End Property

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Raise event to notify subscribers that a property has been changed
    ''' </summary>
    ''' <param name="info">Contains the name of the property that changed as a string</param>
    Private Sub NotifyPropertyChanged(ByVal info As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(info))
    End Sub
End Class
