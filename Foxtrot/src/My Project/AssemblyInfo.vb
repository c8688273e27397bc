Imports System.Reflection

' The start checks that the title is "Foxtrot" (the DDE name other programs reach it by).
<Assembly: AssemblyTitle("Foxtrot")>
<Assembly: AssemblyDescription("Foxtrot RPA: builds and runs botflows.")>
<Assembly: AssemblyCompany("Cytemex")>
<Assembly: AssemblyProduct("Foxtrot RPA")>
<Assembly: AssemblyCopyright("Copyright © Cytemex")>
<Assembly: AssemblyVersion("1.0.0.0")>
<Assembly: AssemblyFileVersion("1.0.0.0")>
