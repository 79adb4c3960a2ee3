Imports System.Collections.ObjectModel

Namespace Global.WizardBase

    ''' <summary>
    ''' The pages of a <see cref="WizardControl"/> in their order. A page added here is placed in
    ''' the wizard.
    ''' </summary>
    Public Class WizardStepCollection
        Inherits Collection(Of WizardStep)

        Private ReadOnly mOwner As WizardControl

        Friend Sub New(Owner As WizardControl)
            mOwner = Owner
        End Sub

        Public Sub AddRange(Steps As WizardStep())
            For Each WizStep In Steps
                Add(WizStep)
            Next
        End Sub

        Protected Overrides Sub InsertItem(index As Integer, item As WizardStep)
            MyBase.InsertItem(index, item)
            mOwner.StepAdded(item)
        End Sub

    End Class

End Namespace
