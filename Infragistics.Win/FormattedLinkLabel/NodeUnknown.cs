namespace Infragistics.Win.FormattedLinkLabel
{
	/// <summary>
	/// Represents an element that could neither be determined to be inline nor block-level.
	/// </summary>
	internal class NodeUnknown : NodeBase
	{
	}
}
