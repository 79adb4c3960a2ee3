' Describes one language offered for import: its display name, IETF tag, whether the project
' already has it, and the Excel column it is read from. Every item starts selected. Only the
' CultureInfo constructor sets CultureInfo; items built from plain strings return Nothing there.
Imports System.Globalization

Friend Class clsImportLangListItem
  Private mSelected As Boolean
  Private mInProject As Boolean
  Private mLanguage As String
  Private mIetfTag As String
  Private mExcelColumn As Integer
  Private mCi As CultureInfo = Nothing

  Public Sub New(ByVal NewLanguage As String, ByVal NewIetfTag As String, ByVal NewInProject As Boolean, ByVal NewExcelColumn As Integer)
    mLanguage = NewLanguage
    mIetfTag = NewIetfTag
    mSelected = True
    mInProject = NewInProject
    mExcelColumn = NewExcelColumn
  End Sub

  ''' <summary>
  ''' Both strings come from the culture: DisplayName becomes Language and Name becomes IetfTag, so
  ''' a culture named de-DE gives the IetfTag "de-DE". ci must not be Nothing.
  ''' </summary>
  Public Sub New(ci As CultureInfo, ByVal NewInProject As Boolean, ByVal NewExcelColumn As Integer)
    mCi = ci
    mLanguage = ci.DisplayName
    mIetfTag = ci.Name
    mSelected = True
    mInProject = NewInProject
    mExcelColumn = NewExcelColumn
  End Sub

  Public ReadOnly Property Language() As String
    Get
      Return mLanguage
    End Get
  End Property

  Public ReadOnly Property IetfTag() As String
    Get
      Return mIetfTag
    End Get
  End Property

  Public ReadOnly Property InProject() As Boolean
    Get
      Return mInProject
    End Get
  End Property

  Public Property Selected() As Boolean
    Get
      Return mSelected
    End Get
    Set(ByVal Value As Boolean)
      mSelected = Value
    End Set
  End Property

  Public ReadOnly Property ExcelColumn() As Integer
    Get
      Return mExcelColumn
    End Get
  End Property

  Public ReadOnly Property CultureInfo As CultureInfo
    Get
      Return mCi
    End Get
  End Property

  ''' <summary>
  ''' Returns the same value as Language.
  ''' </summary>
  Public ReadOnly Property VisibleName As String
    Get
      Return mLanguage
    End Get
  End Property
End Class
