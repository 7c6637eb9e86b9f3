/// <summary>
/// Groups compile-time string constants naming the resource base, assembly, product, description,
/// build configuration and title suffix; it holds no logic or state.
/// </summary>
internal class AssemblyRef
{
	public const string BaseResourceName = "Infragistics.Excel.strings";
	private const string AssemblyPrefix = "Pelvalio";
	internal const string AssemblyName = "Pelvalio.Excel.v6.2";
	internal const string AssemblyProduct = "Pelvalio.Excel";
	internal const string AssemblyDescriptionBase = "Infragistics Excel class library";
	internal const string Configuration = "Release";
	internal const string ProductTitleSuffix = "";
}
