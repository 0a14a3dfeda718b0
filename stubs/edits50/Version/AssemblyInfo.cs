// Stands in for the version resource of edits50.dll (see EDITS50.csproj): the EDITS version the
// program compares with Database_Version.EDITS_Version at start-up.
using System.Reflection;

[assembly: AssemblyTitle("EDITS 5.0 engine (stand-in)")]
[assembly: AssemblyVersion("5.0.0.0")]
[assembly: AssemblyFileVersion("5.0.0.0")]
[assembly: AssemblyInformationalVersion("21D")]
