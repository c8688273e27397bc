Imports System.Reflection
<Assembly: AssemblyTitle("FTWin32")> 
<Assembly: AssemblyDescription("Classes for the Windows API Interface for Verified and Functional Test Software.")> 
<Assembly: AssemblyCompany("Example Software, Inc. www.examplesoft.example")> 
<Assembly: AssemblyProduct("Verified and Functional Test (VFT)")> 
<Assembly: AssemblyCopyright("Copyright © Example Software, Inc. 2023")> 
<Assembly: AssemblyTrademark("Verified and Functional Test, vft, ExampleSoft")> 
<Assembly: AssemblyVersion("15.1.2.0")> 
<Assembly: AssemblyFileVersion("15.1.2.0")> 
