/// <summary>
/// Constant company name, product name and short version string for this component.
/// </summary>
internal static class NComponentInfo
{
	public const string Company = "Briradex";
	public const string Name = " SentiSight";
	public const string Version = "3.4";
}
