using System.Reflection;

[assembly: AssemblyTitle("Telbetra.Framework.Licensing")]
[assembly: AssemblyVersion("1.0.0.0")]
[assembly: AssemblyFileVersion("1.0.0.0")]
