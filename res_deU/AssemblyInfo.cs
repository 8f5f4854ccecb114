using System.Reflection;

[assembly: AssemblyTitle("res_deU")]
[assembly: AssemblyVersion("1.0.0.0")]
[assembly: AssemblyFileVersion("1.0.0.0")]
