namespace Infragistics.Win.FormattedLinkLabel
{
	/// <summary>
	/// Causes its children to be made underlined in the grid cell text.
	/// </summary>
	internal class NodeUnderline : NodeInline
	{
		#region Methods Not Owned

		#region ResolveSelfAppearance

		protected override void ResolveSelfAppearance(ref AppearanceData appData, ref ResolveAppearanceContext info)
		{
			// Only claims underline if the flag is still unresolved. Clearing it keeps settings
			// from outer nodes from overriding underline for the children.
			if (0 != ((long)AppearancePropFlags.FontUnderline & (long)info.flags))
			{
				appData.FontData.Underline = DefaultableBoolean.True;
				info.flags = info.flags ^ AppearancePropFlags.FontUnderline;
			}
		}

		#endregion Method Not Owned



        public const string XML_ELEMENT_NAME = "u";

        #region Base Class Overrides
        #region XmlElementName
        /// <summary>
        /// Gets the element name that will be emitted in the Xml representation.
        /// </summary>
        public override string XmlElementName { get { return NodeUnderline.XML_ELEMENT_NAME; } }
        #endregion Base Class Overrides
        #endregion
        #endregion Methods Not Owned
	}
}
