/// <summary>
/// Constant company name and .NET-specific version string for this assembly.
/// </summary>
internal static class NVersionInfo
{
	public const string Company = "Briradex";
	public const string DotNetVersion = "3.4.NET";
}
