Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices

<Assembly: AssemblyTitle("RALLEREL")>
<Assembly: AssemblyDescription("Uniform Assessment System")>
<Assembly: AssemblyProduct("RALLEREL")>
<Assembly: ComVisible(False)>
<Assembly: InternalsVisibleTo("RALLEREL.Tests")>
<Assembly: InternalsVisibleTo("SetupData")>

' checkVersion compares this with Params RALLEREL-VERSION and runs frmPatch when they differ.
<Assembly: AssemblyVersion("1.0.0.13")>
<Assembly: AssemblyFileVersion("1.0.0.13")>
