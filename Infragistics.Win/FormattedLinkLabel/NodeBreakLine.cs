namespace Infragistics.Win.FormattedLinkLabel
{
	/// <summary>
	/// The break line node.
	/// </summary>
	internal class NodeBreakLine : NodeInline
	{
		///<summary>XML element name.</summary>
		public const string XML_ELEMENT_NAME = "br";

		///<summary>The name of the XML element that this node represents.</summary>
		public override string XmlElementName { get { return XML_ELEMENT_NAME; } }

		#region Measurement

		/// <summary>
		/// Positions the node.
		/// </summary>
		/// <param name="info">Measurements and other info.</param>
		protected override void PositionSelf (ref PositionElementsInfo info)
		{
			// Complete the current line, if any...
			if (info.LineHasContent)
				info.FinishCurrentLine();
			else
			{
				// ... otherwise insert and complete an empty line.
				info.InsertEmptyLine();
			}
		}
		#endregion

		#region ICaretable

		/// <summary>
		/// A line break holds one caret position before it.
		/// </summary>
		internal override int PrefixCaretPositionCount { get { return 1; } }

		#endregion
	}
}
