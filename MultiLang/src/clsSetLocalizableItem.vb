' A bindable grid row for one component, built from a clsFormOrControl. That object supplies the
' initial name, the localizable flag and, through the project's ignored-module list, the ignored
' flag. Every public setter stores the value and then raises PropertyChanged with the property's
' name so a bound grid refreshes; Foc raises nothing. The starting StatusText reflects only the
' ignored state, and setting IsIgnored later does not update it.
Imports System.ComponentModel

''' <summary>
''' One line in the "Set Localizables" Grid
''' </summary>
Public Class clsSetLocalizableItem
    Implements INotifyPropertyChanged
    's. http://dotnetslackers.com/articles/dotnet/Understanding-WPF-DataGrid.aspx
    's. http://www.codeproject.com/Articles/33504/Understanding-WPF-DataGrid-Part-I-Introduction

    Private mFoc As clsFormOrControl
    Private mComponentName As String
    Private mIsLocalizable As Boolean  'True if "Yes", false if "No"
    Private mInProgress As Boolean ' True if the wizard for Asp and HTML is running for this component
    Private mIsIgnored As Boolean       ' True, if the project is in the list of ignored components.
    Private mStatusText As String

    Friend Sub New(ByVal foc As clsFormOrControl)
        mFoc = foc
        ' The internal name is both the displayed name and the key for the ignored-module lookup
        ' below.
        mComponentName = foc.InternalName
        mIsLocalizable = foc.QuickIsLocalizable
        mInProgress = False
        ' This is looked up only once; later changes to the project's ignored list are not seen
        ' unless IsIgnored is set.
        mIsIgnored = foc.MLProject.ProjectInfo.IsIgnoredModule(mComponentName)
        If (mIsIgnored) Then
            mStatusText = ml_string(1160, "Ignored")
        Else
            ' An empty string rather than Nothing, so a bound text cell simply shows blank.
            mStatusText = ""
        End If
    End Sub

    Friend Property Foc As clsFormOrControl
        Get
            Return mFoc
        End Get
        Set(ByVal value As clsFormOrControl)
            mFoc = value
        End Set
    End Property


    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Public Property ComponentName As String

        Get
            Return mComponentName
        End Get

        Set(value As String)
            mComponentName = value

            ' The event is raised even when the new value equals the old one.
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ComponentName"))
        End Set

    End Property

    Public Property IsLocalizable As Boolean

        Get
            Return mIsLocalizable
        End Get

        Set(value As Boolean)
            mIsLocalizable = value

            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsLocalizable"))
        End Set

    End Property

    Public Property IsIgnored As Boolean

        Get
            Return mIsIgnored
        End Get

        Set(value As Boolean)
            mIsIgnored = value

            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("IsIgnored"))
        End Set

    End Property

    Public Property InProgress As Boolean

        Get
            Return mInProgress
        End Get

        Set(value As Boolean)
            mInProgress = value

            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("InProgress"))
        End Set

    End Property

    Public Property StatusText As String

        Get
            Return mStatusText
        End Get

        Set(value As String)
            mStatusText = value

            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("StatusText"))
        End Set

    End Property

End Class
