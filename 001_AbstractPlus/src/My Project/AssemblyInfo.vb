' The program's name and version as My.Application.Info, the splash, the login and About show
' them; the version is that of the installed package the seed update log records (21.0.0).
<Assembly: AssemblyTitle("AbstractPlus")>
<Assembly: AssemblyDescription("Cancer registry abstracting")>
<Assembly: AssemblyCompany("")>
<Assembly: AssemblyProduct("AbstractPlus")>
<Assembly: AssemblyCopyright("")>
<Assembly: AssemblyTrademark("")>
<Assembly: ComVisible(False)>
<Assembly: AssemblyVersion("21.0.0.0")>
<Assembly: AssemblyFileVersion("21.0.0.0")>
