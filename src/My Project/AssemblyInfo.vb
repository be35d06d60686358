Imports System.Reflection
Imports System.Runtime.CompilerServices

<Assembly: AssemblyTitle("WindowsApplication1")>
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: InternalsVisibleTo("WindowsApplication1.Tests")>
