using System;
using System.Reflection;

[assembly: AssemblyTitle(NAssemblyInfo.TitleBase)]
[assembly: AssemblyVersion(NComponentInfo.Version + "." + NAssemblyInfo.VersionBuildRevision)]
