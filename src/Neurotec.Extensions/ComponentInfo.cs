/// <summary>
/// Holds compile-time string constants used by the assembly attributes. The title comes from
/// TitleBase, and the assembly version joins Version, a dot and VersionBuildRevision.
/// </summary>
internal static class NAssemblyInfo
{
	public const string TitleBase = "Briradex Media Windows Store apps Extensions";
	public const string Variant = null;
	public const string VersionBuildRevision = "0.0";
	public const string CopyrightYears = "2013-2016";
}

internal static class NComponentInfo
{
	public const string Company = "Briradex";
	public const string Name = "Briradex Media";
	public const string Version = "6.0";
}

internal static class NVersionInfo
{
	/// <summary>
	/// Reuses the component company constant, so both classes always carry the same value.
	/// </summary>
	public const string Company = NComponentInfo.Company;
	public const string DotNetVersion = "6.0.NET";
}
