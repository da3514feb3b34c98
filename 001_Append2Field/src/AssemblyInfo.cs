using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security.Permissions;
[assembly: SecurityPermission(SecurityAction.RequestMinimum, UnmanagedCode = true)]
[assembly: AssemblyTitle("BaseLib")]
[assembly: AssemblyProduct("BaseLib")]

[assembly: Guid("b4a4ed2c-086f-4163-b7d8-a14c21a0cd28")]
[assembly: AssemblyFileVersion("1.0.0.0")]
[assembly: AssemblyVersion("1.0.0.1")]
