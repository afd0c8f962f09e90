Imports System.Reflection
Imports System.Runtime.InteropServices

' Information about this assembly is defined by the following
' attributes.
'
' change them to the information which is associated with the assembly
' you compile.

<Assembly: AssemblyTitle("SimpleWeb")>
<Assembly: AssemblyDescription("Se puede navegar por la web con mayor sencillez")>
<Assembly: AssemblyCompany("SimpleWeb Corporation")>
<Assembly: AssemblyProduct("Product Name")>
<Assembly: AssemblyCopyright("Copyright ©  2023 - 2024")>
<Assembly: AssemblyTrademark("Product trademarks")>

' The assembly version has following format :
'
' Major.Minor.Build.Revision
'
' You can specify all the values or you can use the default build and revision
' numbers with the '*' character (the default):

<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: AssemblyFileVersion("1.0.0.0")>

<Assembly: CLSCompliant(True)>

' The tests call the module's Friend members.
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("SimpleWeb.Tests")>

' Don't change the following GUID except you reuse this template
' to create a new project.

' The GUID which is used by typelib if this project is exposed to COM
<Assembly: Guid("2631053b-31e7-4013-a1e5-1d3b9e7d30b9")>
