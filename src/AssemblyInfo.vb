Imports System.Reflection
Imports System.IO.Path


<Assembly: System.Windows.ThemeInfo(System.Windows.ResourceDictionaryLocation.None, System.Windows.ResourceDictionaryLocation.SourceAssembly)> 
<Assembly: System.Reflection.AssemblyTitleAttribute("ZaltaRo")> 
<Assembly: System.Reflection.AssemblyDescriptionAttribute("")> 
<Assembly: System.Reflection.AssemblyCompanyAttribute("Evdenex")> 
<Assembly: System.Reflection.AssemblyProductAttribute("ZaltaRo")> 
<Assembly: System.Reflection.AssemblyCopyrightAttribute("Copyright © Evdenex 2006-2009")> 
<Assembly: System.Reflection.AssemblyTrademarkAttribute("")> 
<Assembly: System.Runtime.InteropServices.ComVisibleAttribute(false)> 
<Assembly: System.CLSCompliantAttribute(true)> 

<Assembly: System.Reflection.AssemblyVersionAttribute("1.3.0.0")> 
<Assembly: System.Reflection.AssemblyFileVersionAttribute("1.3.0.0")> 
