using System.Reflection;

[assembly: AssemblyTitle("Welvoro.Comm.Graphics")]
[assembly: AssemblyVersion("5.4.180.1444")]
