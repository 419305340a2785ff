Imports System.Reflection

<Assembly: AssemblyTitle("Jallavik Macchine")>
<Assembly: AssemblyProduct("Jallavik Macchine")>
<Assembly: AssemblyCompany("Jallavik")>
<Assembly: AssemblyVersion("4.4.0.0")>
<Assembly: AssemblyFileVersion("4.4.0.0")>
