Imports System.Reflection
Imports System.Runtime.InteropServices

<Assembly: AssemblyTitle("InstallaDataBaseSyvabex")>
<Assembly: AssemblyProduct("InstallaDataBaseSyvabex")>
<Assembly: AssemblyCopyright("Paolo Verdi")>
<Assembly: ComVisible(False)>
<Assembly: AssemblyVersion("8.1.1.0")>
<Assembly: AssemblyFileVersion("8.1.1.0")>
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("InstallaDataBaseSyvabex.Tests")>
