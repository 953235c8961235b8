Imports System.Reflection

<Assembly: AssemblyTitle("Report Miner")>
<Assembly: AssemblyCompany("The Cynedex Group")>
<Assembly: AssemblyProduct("Report Miner")>

<Assembly: AssemblyVersion("5.2.0.0")>
<Assembly: AssemblyFileVersion("5.2.0.0")>

<Assembly: Runtime.CompilerServices.InternalsVisibleTo("ReportMiner.Tests")>
