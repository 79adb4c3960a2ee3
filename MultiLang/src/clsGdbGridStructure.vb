Imports System.Text

''' <summary>
''' Class clsGdbCell
''' Contains data for one sub cell in a data grid view cell
''' </summary>
''' <remarks></remarks>
Friend Class clsGdbCell
    ''' <summary>
    ''' Holds every translation of one language for one string, and tracks which of them is
    ''' preferred.
    ''' </summary>
    Private mIetfTag As String               'IetfTag of the preferred translation
    Private mCount As Integer = 0            ' Nr. of translations
    Private mPreferred As String = Nothing   'Text ot the preferred translation
    ''' <summary>
    ''' Stays -1 until the first translation is added.
    ''' </summary>
    Private mTextId As Integer = -1          'TextId of the preferred translation
    Private mTranslations As List(Of String) 'List of all translations

    ''' <summary>
    ''' Default construktur
    ''' </summary>
    ''' <param name="IetfTag">IetfTag</param>
    ''' <remarks></remarks>
    Sub New(ByVal IetfTag As String)
        mIetfTag = IetfTag
    End Sub

    ''' <summary>
    ''' Add translation 
    ''' </summary>
    ''' <param name="Translation">Text string</param>
    ''' <param name="Preferred">True, if the translation is the prefered translation; else False</param>
    ''' <remarks></remarks>
    Public Sub AddTranslation(ByVal Translation As String, ByVal Preferred As Boolean, ByVal TextId As Integer)
        ' The first translation is always preferred whatever its flag; a later one replaces it
        ' only when flagged, so the last flagged one wins. For example, A(no), B(yes), C(no) gives
        ' preferred B, list [A, B, C], Count 3.
        If mCount = 0 Then 'First translation
            mPreferred = Translation
            mTextId = TextId
        Else
            ' The list is created only on the second add and seeded with the first text, so while
            ' Count is 1 List is Nothing; read List or TranslationsToolTip only when Count > 1.
            If mCount = 1 Then
                mTranslations = New List(Of String)
                mTranslations.Add(mPreferred)
            End If
            mTranslations.Add(Translation)
            If Preferred Then
                mPreferred = Translation
                mTextId = TextId
            End If
        End If
        mCount += 1
    End Sub

    ''' <summary>
    ''' IetfTag property (readonly)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property IetfTag() As String
        Get
            Return mIetfTag
        End Get
    End Property

    ''' <summary>
    ''' Translation (Text) property
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Translation() As String
        Get
            Return mPreferred
        End Get
        Set(ByVal Value As String)
            ' Only the preferred text changes; PreferredTextId and the list keep their values.
            mPreferred = Value
        End Set
    End Property

    ''' <summary>
    ''' TextId of the preferred translation (readonly)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property PreferredTextId() As Integer
        Get
            Return mTextId
        End Get
    End Property

    ''' <summary>
    ''' Nr of translations (readonly)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Count() As Integer
        Get
            Return mCount
        End Get
    End Property

    ''' <summary>
    ''' All translations (readonly)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property List() As List(Of String)
        Get
            Return mTranslations
        End Get
    End Property

    Public ReadOnly Property TranslationsToolTip As String
        Get
            Dim Tooltip As New StringBuilder
            For Each Translation As String In mTranslations
                ' A line break goes before every entry except the first, so there is none at the
                ' end: [A, B] gives "A", a line break, then "B".
                If Tooltip.Length > 0 Then Tooltip.AppendLine()
                Tooltip.Append(Translation)
            Next
            Return Tooltip.ToString
        End Get
    End Property
End Class


''' <summary>
''' Class clsGdbRow
''' Containes the data of a GDB grid row. It effectively is a 1:max Relation of Cells per language
''' </summary>
''' <remarks></remarks>
Friend Class clsGdbRow
    Private mStringID As Integer               'StringId of the text
    ''' <summary>
    ''' Holds at most one cell per IETF tag, because AddTranslation reuses an existing cell. Lookups
    ''' scan the list in order.
    ''' </summary>
    Private mCells As List(Of clsGdbCell)      'List of all GDB cells of the row

    ''' <summary>
    ''' Standard construktor
    ''' </summary>
    ''' <param name="StringID">StringId of the text</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal StringID As Integer)
        mStringID = StringID
        mCells = New List(Of clsGdbCell)
    End Sub

    ''' <summary>
    ''' Add translation 
    ''' </summary>
    ''' <param name="IetfTag">IetfTag of the translation</param>
    ''' <param name="Translation">Text string</param>
    ''' <param name="Preferred">True, if the translation is the prefered translation; else False</param>
    ''' <remarks></remarks>
    Public Sub AddTranslation(ByVal IetfTag As String, ByVal Translation As String, ByVal Preferred As Boolean, ByVal TextId As Integer)
        Dim Cell As clsGdbCell = Nothing
        'First try to find existing cell
        For Each C As clsGdbCell In mCells
            If C.IetfTag = IetfTag Then
                Cell = C
                Exit For
            End If
        Next
        'If not already existing, add new one
        If Cell Is Nothing Then
            Cell = New clsGdbCell(IetfTag)
            mCells.Add(Cell)
        End If
        'Fill translation
        Cell.AddTranslation(Translation, Preferred, TextId)
    End Sub

    ''' <summary>
    ''' Translation Text property
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Default Public Property PreferredText(ByVal IetfTag As String) As String
        Get
            For Each C As clsGdbCell In mCells
                If C.IetfTag = IetfTag Then
                    Return C.Translation
                End If
            Next
            ' An unknown tag gives Nothing; the setter then does nothing and creates no cell.
            Return Nothing
        End Get
        Set(ByVal value As String)
            For Each C As clsGdbCell In mCells
                If C.IetfTag = IetfTag Then
                    C.Translation = value
                    Return
                End If
            Next
        End Set
    End Property

    ''' <summary>
    ''' Read only translations count property
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property TranslationCount(ByVal IetfTag As String) As Integer
        Get
            For Each C As clsGdbCell In mCells
                If C.IetfTag = IetfTag Then
                    Return C.Count
                End If
            Next
            ' An unknown tag counts as no translations.
            Return 0
        End Get
    End Property

    Public ReadOnly Property MultipleTexts(ByVal IetfTag As String) As Boolean
        Get
            For Each C As clsGdbCell In mCells
                If C.IetfTag = IetfTag Then
                    Return C.Count > 1
                End If
            Next
            ' False for an unknown tag as well as for a single translation.
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Return related cell for the specified IetfTag
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Cell(ByVal IetfTag As String) As clsGdbCell
        For Each C As clsGdbCell In mCells
            If C.IetfTag = IetfTag Then
                Return C
            End If
        Next
        ' An unknown tag gives Nothing; callers check MultipleTexts before reading the tooltip.
        Return Nothing
    End Function

    ''' <summary>
    ''' Return the count of the cells (realted to languages)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Count() As Integer
        Get
            Return mCells.Count
        End Get
    End Property

    ''' <summary>
    ''' StringId property
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property StringID() As Integer
        Get
            Return mStringID
        End Get
        Set(ByVal Value As Integer)
            mStringID = Value
        End Set
    End Property

    ''' <summary>
    ''' Remove the cell with the related IetfTag
    ''' </summary>
    ''' <param name="IetfTag"></param>
    ''' <remarks></remarks>
    Public Sub RemoveIetfTag(ByVal IetfTag As String)
        ' Only the first match is removed; tags are unique, so that is the only one.
        For i = mCells.Count - 1 To 0 Step -1
            If mCells(i).IetfTag = IetfTag Then
                mCells.RemoveAt(i)
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Check whether all translation cells are empty
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AllTextsEmpty() As Boolean
        ' Every stored cell has at least one translation, so this is True only when the row has no
        ' cells at all.
        Dim Cancel As Boolean = True
        For Each cell As clsGdbCell In mCells
            If cell.Count > 0 Then
                Cancel = False
                Exit For
            End If
        Next
        Return Cancel
    End Function

    ''' <summary>
    ''' Remove all translation cells
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub RemoveAllTexts()
        ' Clears every language of the row, for example before its translations are reloaded from
        ' the database.
        mCells.Clear()
    End Sub
End Class
