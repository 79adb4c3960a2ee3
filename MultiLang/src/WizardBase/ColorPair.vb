Imports System.ComponentModel

Namespace Global.WizardBase

    ''' <summary>
    ''' Two colours and the angle of the gradient painted between them, in degrees (90 runs from
    ''' top to bottom).
    ''' </summary>
    <TypeConverter(GetType(ExpandableObjectConverter))>
    Public Class ColorPair
        Public Property BackColor1 As Color = Color.White
        Public Property BackColor2 As Color = Color.White
        Public Property Gradient As Integer = 90
    End Class

End Namespace
