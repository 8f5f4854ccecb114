using System.Reflection;

[assembly: AssemblyTitle("Telbetra.STS.Shared.Version")]
[assembly: AssemblyProduct("Telbetra STS")]
[assembly: AssemblyVersion("1.0.0.0")]
[assembly: AssemblyFileVersion("1.0.0.0")]
