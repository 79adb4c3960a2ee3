Imports System.Reflection

<Assembly: AssemblyTitle("VbWinApp")>
<Assembly: AssemblyVersion("1.0.0.0")>
