' Provides checkbox list entries that pair a text with a selection flag and sort by text, plus a
' list type that looks entries up by text. clsListOfCheckboxListItem.Find wraps the search text in
' a clsCheckboxListItemTextCompare and passes its Matches method to List.Find as a predicate.
' Contains is that same lookup tested for Nothing.
Imports System.Collections.Generic

Friend Class clsCheckboxListItem
    Implements IComparable

    Private mSelected As Boolean
    Private mText As String

    Public Sub New(ByVal IsSelected As Boolean, ByVal Text As String)
        mSelected = IsSelected
        mText = Text
    End Sub

    Public Property Selected() As Boolean
        Get
            Return mSelected
        End Get
        Set(ByVal Value As Boolean)
            mSelected = Value
        End Set
    End Property

    Public ReadOnly Property Text() As String
        Get
            Return mText
        End Get
    End Property

    Public Sub Toggle()
        mSelected = Not mSelected
    End Sub

    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        ' A string argument is compared with the item's text, so an item whose text is "Red"
        ' equals "Red". Any other argument falls back to reference equality.
        If TypeOf obj Is String Then
            Return mText.Equals(obj)
        Else
            Return MyBase.Equals(obj)
        End If
    End Function

    Public Function CompareTo(ByVal obj As Object) As Integer _
        Implements IComparable.CompareTo
        Dim cli As clsCheckboxListItem = CType(obj, clsCheckboxListItem)
        Return mText.CompareTo(cli.mText)
    End Function
End Class

Friend Class clsCheckboxListItemTextCompare
  Private mText As String

  Public Sub New(ByVal Pattern As String)
    mText = Pattern
  End Sub

  Public Function Matches(ByVal Item As clsCheckboxListItem) As Boolean
    Return Item.Text = mText
  End Function
End Class

Friend Class clsListOfCheckboxListItem
  Inherits List(Of clsCheckboxListItem)

  Overloads Function Contains(ByVal Text As String) As Boolean
    Return Find(Text) IsNot Nothing
  End Function

  Overloads Function Find(ByVal Text As String) As clsCheckboxListItem
    Dim tc As New clsCheckboxListItemTextCompare(Text)
    ' List.Find returns the first item in list order whose text equals the pattern, or Nothing
    ' when none does.
    Return Find(AddressOf tc.Matches)
  End Function
End Class
