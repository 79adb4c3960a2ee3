''' <summary>
''' Plain data holder. ControlsScanID stays -1 until a scan id is assigned.
''' </summary>
Friend Class ControlsNodeInfo
    Public SimpleName As String ' the name of this control, without parent info.  
    Public ArrayIndexOrCount As Integer  ' used to build parent/array index values recursively.

    Public ControlsScanID As Integer = -1 ' the scan id from the controls cache corresponding to the parent form for this
    Public ProgID As String = "" ' the name of the form or module, in case of namespace importing
    Public CompilerName As String = ""
End Class
