Imports System.Reflection
Imports System.Runtime.InteropServices

<Assembly: AssemblyTitle("Syvabex")>
<Assembly: AssemblyProduct("Syvabex")>
<Assembly: AssemblyCopyright("Luca Bianchi")>
<Assembly: ComVisible(False)>
<Assembly: AssemblyVersion("8.1.1.0")>
<Assembly: AssemblyFileVersion("8.1.1.0")>
