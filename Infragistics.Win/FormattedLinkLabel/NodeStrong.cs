namespace Infragistics.Win.FormattedLinkLabel
{
	/// <summary>
	/// Causes its children to be made bold in the grid cell text.
	/// </summary>
	internal class NodeStrong : NodeInline
	{
		#region Methods Not Owned

		#region ResolveSelfAppearance

		protected override void ResolveSelfAppearance(ref AppearanceData appData, ref ResolveAppearanceContext info)
		{
			// Only claims bold if the flag is still unresolved. Clearing it keeps settings from
			// outer nodes from overriding bold for the children.
			if (0 != ((long)AppearancePropFlags.FontBold & (long)info.flags))
			{
				appData.FontData.Bold = DefaultableBoolean.True;
				info.flags = info.flags ^ AppearancePropFlags.FontBold;
			}
		}

		#endregion Method Not Owned



        public const string XML_ELEMENT_NAME = "strong";

        #region Base Class Overrides
        #region XmlElementName
        /// <summary>
        /// Gets the element name that will be emitted in the Xml representation.
        /// </summary>
        public override string XmlElementName { get { return NodeStrong.XML_ELEMENT_NAME; } }
        #endregion Base Class Overrides
        #endregion
        #endregion Methods Not Owned
	}
}
