Imports System.ComponentModel

Partial Module modTypeUtil
    ''' <summary>
    ''' The properties of a component as its designer shows them, the extender properties such as
    ''' Language and Localizable included.
    ''' </summary>
    Friend Function FastGetProps(ByVal Component As Object) As PropertyDescriptorCollection
        Return TypeDescriptor.GetProperties(Component)
    End Function
End Module
