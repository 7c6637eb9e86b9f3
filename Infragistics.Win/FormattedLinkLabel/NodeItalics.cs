namespace Infragistics.Win.FormattedLinkLabel
{
	/// <summary>
	/// The italic node.
	/// </summary>
	internal class NodeItalics : NodeInline
	{
		///<summary>XML element name.</summary>
		public const string XML_ELEMENT_NAME = "i";

		#region Appearance

		protected override void ResolveSelfAppearance(ref AppearanceData appData, ref ResolveAppearanceContext info)
		{
			// Same resolution as em: italic is claimed only if the flag is still pending, then
			// cleared with XOR.
			if (AppearancePropFlags.FontItalic == (AppearancePropFlags.FontItalic & info.flags))
			{
				appData.FontData.Italic = DefaultableBoolean.True;
				info.flags ^= AppearancePropFlags.FontItalic;
			}
		}

		#endregion

		#region XmlElementName

		///<summary>The name of the XML element that this node represents.</summary>
		public override string XmlElementName { get { return "i"; } }
		
		#endregion
	}
}
