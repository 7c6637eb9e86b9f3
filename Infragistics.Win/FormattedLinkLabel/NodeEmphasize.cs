namespace Infragistics.Win.FormattedLinkLabel
{
	/// <summary>
	/// The emphasize (italic) node.
	/// </summary>
	internal class NodeEmphasize : NodeInline
	{
		///<summary>XML element name.</summary>
		public const string XML_ELEMENT_NAME = "em";

		#region Appearance

		protected override void ResolveSelfAppearance(ref AppearanceData appData, ref ResolveAppearanceContext info)
		{
			// Italic is set only if no nearer node has already claimed FontItalic; XOR then clears
			// the flag.
			if (AppearancePropFlags.FontItalic == (AppearancePropFlags.FontItalic & info.flags))
			{
				appData.FontData.Italic = DefaultableBoolean.True;
				info.flags ^= AppearancePropFlags.FontItalic;
			}
		}

		#endregion

		#region XmlElementName

		///<summary>The name of the XML element that this node represents.</summary>
		public override string XmlElementName { get { return XML_ELEMENT_NAME; } }

		#endregion
 	}
}
