' One selectable component line in a list, holding two status/text pairs for two separate steps.
' Each pair is exposed as separately settable properties and as a combined read-only Bind value,
' built fresh from the current fields. Items sort by component name through CompareTo. No change
' notifications are raised, so a bound view sees new values only when it reads them again.
Imports VSLangProj

''' <summary>
''' One line in the "Components" box of frmCultureCodeChange
''' </summary>
Friend Class clsWebLangSwitchingCompListItem
    Implements IComparable

    Private mFoc As clsFormOrControl
    Private mName As String
    Private mClassName As String
    Private mSelected As Boolean
    Private mMlInitCultureStatus As enumTristate
    Private mMlInitCultureText As String
    Private mAddCallInitCultStatus As enumTristate
    Private mAddCallInitCultText As String

    Public Sub New(foc As clsFormOrControl, Name As String)
        ' Every item starts selected, with both statuses false and both texts empty; ClassName
        ' stays Nothing until it is set.
        mSelected = True
        mMlInitCultureStatus = enumTristate.IsFalse
        mMlInitCultureText = ""
        mAddCallInitCultStatus = enumTristate.IsFalse
        mAddCallInitCultText = ""

        mFoc = foc
        mName = Name
    End Sub

    Public ReadOnly Property FormOrControl As clsFormOrControl
        Get
            Return mFoc
        End Get
    End Property

    Public ReadOnly Property ComponentName As String
        Get
            Return mName
        End Get
    End Property

    Public Property Selected As Boolean
        Get
            Return mSelected
        End Get
        Set(value As Boolean)
            mSelected = value
        End Set
    End Property

    Public Property MlInitCultureStatus As enumTristate
        Get
            Return mMlInitCultureStatus
        End Get
        Set(value As enumTristate)
            mMlInitCultureStatus = value
        End Set
    End Property

    Public Property MlInitCultureText As String
        Get
            Return mMlInitCultureText
        End Get
        Set(value As String)
            mMlInitCultureText = value
        End Set
    End Property

    Public ReadOnly Property MlInitCultureBind As clsTristateAndText
        Get
            ' A new clsTristateAndText is created on each read, so a later change to the status or
            ' text shows up only on the next read.
            Return New clsTristateAndText(mMlInitCultureStatus, mMlInitCultureText)
        End Get
    End Property

    Public Property AddCallInitCultStatus As enumTristate
        Get
            Return mAddCallInitCultStatus
        End Get
        Set(value As enumTristate)
            mAddCallInitCultStatus = value
        End Set
    End Property

    Public Property AddCallInitCultText As String
        Get
            Return mAddCallInitCultText
        End Get
        Set(value As String)
            mAddCallInitCultText = value
        End Set
    End Property

    Public ReadOnly Property AddCallInitCultBind As clsTristateAndText
        Get
            Return New clsTristateAndText(mAddCallInitCultStatus, mAddCallInitCultText)
        End Get
    End Property

    Public Property ClassName As String
        Get
            Return mClassName
        End Get
        Set(value As String)
            mClassName = value
        End Set
    End Property

    Public Function CompareTo(obj As Object) As Integer Implements IComparable.CompareTo
        Dim other As clsWebLangSwitchingCompListItem = CType(obj, clsWebLangSwitchingCompListItem)
        ' String.CompareTo compares using the current culture, so the order follows culture rules.
        ' The name must not be Nothing, and obj must be of this type or the cast throws.
        Dim cmp As Integer = mName.CompareTo(other.mName)
        Return cmp
    End Function

End Class
