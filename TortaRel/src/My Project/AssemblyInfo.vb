Imports System.Reflection
Imports System.Runtime.InteropServices

<Assembly: AssemblyTitle("TortaRel")>
<Assembly: AssemblyProduct("TortaRel")>
<Assembly: AssemblyCopyright("Paolo Verdi")>
<Assembly: ComVisible(False)>
<Assembly: AssemblyVersion("8.1.1.0")>
<Assembly: AssemblyFileVersion("8.1.1.0")>
<Assembly: Runtime.CompilerServices.InternalsVisibleTo("TortaRel.Tests")>
