''' <summary>
''' An immutable record that pairs a multilanguage project with a missing component name, optionally
''' a missing control name, and a collection of names that do exist. The project name is read once
''' at construction. The two constructors differ only in the control argument; with the shorter one
''' ControlName stays Nothing, which marks the component-only case.
''' </summary>
Friend Class clsProjectAndComponent
    Private mMlProject As MultiLangProject.ProjectInfoEx
    Private mProjectName As String
    Private mMissingComponent As String
    Private mExistingItems As ICollection(Of String)
    Private mMissingControl As String

    Public Sub New(ByVal MLProject As MultiLangProject.ProjectInfoEx,
                   ByVal Component As String,
                   ByVal ExistingComponents As ICollection(Of String))

        mMlProject = MLProject
        ' The project name is read once, here. MLProject must not be Nothing, or this line
        ' throws.
        mProjectName = mMlProject.ProjectName
        mMissingComponent = Component
        mExistingItems = ExistingComponents
        mMissingControl = Nothing
    End Sub

    Public Sub New(ByVal MLProject As MultiLangProject.ProjectInfoEx,
                   ByVal Component As String,
                   ByVal Control As String,
                   ByVal ExistingComponents As ICollection(Of String))

        mMlProject = MLProject
        ' This is the same one-time read as in the first constructor, so a later rename of the
        ' project does not show up in ProjectName.
        mProjectName = mMlProject.ProjectName
        mMissingComponent = Component
        mExistingItems = ExistingComponents
        mMissingControl = Control
    End Sub

    Public ReadOnly Property Project As MultiLangProject.ProjectInfoEx
        Get
            Return mMlProject
        End Get
    End Property

    Public ReadOnly Property ProjectName As String
        Get
            Return mProjectName
        End Get
    End Property

    Public ReadOnly Property ComponentName As String
        Get
            Return mMissingComponent
        End Get
    End Property

    Public ReadOnly Property ControlName As String
        Get
            Return mMissingControl
        End Get
    End Property

    ''' <summary>
    ''' Returns the same collection instance the constructor received, so changes made to it
    ''' elsewhere show through here.
    ''' </summary>
    Public ReadOnly Property ExistingItems As ICollection(Of String)
        Get
            Return mExistingItems
        End Get
    End Property

End Class
