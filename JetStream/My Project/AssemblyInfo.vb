Imports System.Reflection
Imports System.Runtime.InteropServices

' The About box shows these values (My.Application.Info).

<Assembly: AssemblyTitle("JetStream")>
<Assembly: AssemblyDescription("Sets up and runs a lighting-control network through a serial gateway.")>
<Assembly: AssemblyCompany("Jalrelix")>
<Assembly: AssemblyProduct("JetStream")>
<Assembly: AssemblyCopyright("Copyright ©")>
<Assembly: AssemblyTrademark("")>

<Assembly: ComVisible(False)>
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("JetStream.Tests")>

<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: AssemblyFileVersion("1.0.0.0")>
