Imports System.Reflection

<Assembly: AssemblyTitle("WpfApp")>
<Assembly: AssemblyVersion("1.0.0.0")>
