using System.Reflection;
using System.Runtime.InteropServices;
using System.Security;
using System.Security.Permissions;

[assembly: AssemblyTitle("BigStretch")]
[assembly: AssemblyDescription("")]
[assembly: AssemblyCompany("Example Author")]
[assembly: AssemblyProduct("BigStretch")]
[assembly: AssemblyCopyright("Copyright © #YEAR#, Example Author")]
[assembly: AssemblyTrademark("https://code.example/bigstretch")]
[assembly: ComVisible(false)]
[assembly: AssemblyVersion("2.0.0.0")]
[assembly: AssemblyFileVersion("2.0.0.0")]
