using System.Reflection;

[assembly: AssemblyCompany("Briradex")]
[assembly: AssemblyProduct(" SentiSight 3.4.0.0")]
[assembly: AssemblyVersion("3.4.0.0")]
[assembly: AssemblyCopyright("Copyright © Briradex 2007-2016")]
[assembly: AssemblyTitle(" SentiSight")]
#if DEBUG
[assembly: AssemblyConfiguration("Debug")]
#else
[assembly: AssemblyConfiguration("Release")]
#endif

internal static class NAssemblyInfo
{
	public const string TitleBase = " SentiSight";
	public const string Variant = null;
	public const string VersionBuildRevision = "0.0";
	public const string CopyrightYears = "2007-2016";
}
