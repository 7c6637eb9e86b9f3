using System;
using System.Drawing;
using System.Text;

namespace Infragistics.Win.FormattedLinkLabel
{
	/// <summary>
	/// Base class for all block nodes.  A block node corresponds
	/// to a block of text and typically starts on a new line.
	/// </summary>
	internal abstract class NodeBlock : NodeBase
	{
		#region Members

		/// <summary>
		/// LineAlignment.Default means no own setting; LineAlignmentResolved then falls back to the
		/// base value.
		/// </summary>
		private LineAlignment hAlign;
		/// <summary>
		/// DefaultableBoolean.Default means inherit; only True or False is written out as the
		/// wraptext attribute.
		/// </summary>
		private DefaultableBoolean wrapText;
		private Margins margins;

		#endregion

		#region Properties

		/// <summary>
		/// Gets an interface that represents the node.
		/// </summary>
		public override NodeBlock BlockNode { get { return this; } }

		#endregion

		#region XmlGen Help

		///<summary>Accumulates my attributes as a string.</summary>
		///<param name="sb">The <see cref="StringBuilder"/> in which the attributes will be placed.</param>
		public override void GetAttributes (StringBuilder sb)
		{
			base.GetAttributes(sb);

			string temp = null;
			// Default and any other value leave temp null, so no align attribute is emitted and an
			// unset node round-trips without one.
			switch (hAlign)
			{
				case LineAlignment.Left:
					temp = "left";
					break;
				case LineAlignment.Center:
					temp = "center";
					break;
				case LineAlignment.Right:
					temp = "right";
					break;
				case LineAlignment.Justify:
					temp = "justify";
					break;
			}
			if (null != temp)
			{
				Parser.AppendAttribute(sb, "align", temp);
			}

			temp = null;
			if (DefaultableBoolean.True == wrapText)
			{
				temp = "true";
			}
			else if (DefaultableBoolean.False == wrapText)
			{
				temp = "false";
			}
			if (null != temp)
			{
				Parser.AppendAttribute(sb, "wraptext", temp);
			}
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets/sets whether to wrap the text or not.
		/// </summary>
		public DefaultableBoolean WrapText
		{
			get { return this.wrapText; }
			set { this.wrapText = value; }
		}

		/// <summary>
		/// Gets/sets the HAlign.
		/// </summary>
		public LineAlignment HAlign
		{
			get { return this.hAlign; }
			set { this.hAlign = value; }
		}

		/// <summary>
		/// Resolved HAlign setting.
		/// </summary>
		public override LineAlignment LineAlignmentResolved
		{
			// An explicit alignment on this block wins; otherwise the base resolution decides.
			get { return this.HAlign != LineAlignment.Default ? this.HAlign : base.LineAlignmentResolved; }
		}

		/// <summary>
		/// Resolved wrap text setting.
		/// </summary>
		public override DefaultableBoolean WrapTextResolved
		{
			get { return this.WrapText != DefaultableBoolean.Default ? this.WrapText : base.WrapTextResolved; }
		}

		/// <summary>
		/// Gets/sets the node's margins.
		/// </summary>
		public virtual Margins Margins
		{
			get { return this.margins; }
			set { this.margins = value; }
		}

		#endregion
		
		#region Parsing

		/// <summary>
		/// Reads an attribute.
		/// </summary>
		/// <param name="attributeName">Name of the attribute.</param>
		/// <param name="attributeValue">A valid value for the attribute.</param>
		/// <returns>True if the attribute was recognized and legal.</returns>
		public override bool ReadAttribute (string attributeName, string attributeValue)
		{
			// Empty or null values skip this node's own attributes and go straight to the base
			// reader.
			if (null != attributeValue && attributeValue.Length > 0)
			{
				if (Parser.StringEquals("align", attributeName, true))
				{
					LineAlignment temp = LineAlignment.Default;
					if (Parser.StringEquals("left", attributeValue, true))
						temp = LineAlignment.Left;
					else if (Parser.StringEquals("center", attributeValue, true))
						temp = LineAlignment.Center;
					else if (Parser.StringEquals("right", attributeValue, true))
						temp = LineAlignment.Right;
					else if (Parser.StringEquals("justify", attributeValue, true))
						temp = LineAlignment.Justify;

					// An unrecognised align value leaves HAlign unchanged and falls through to the
					// base reader instead of returning false here.
					if (LineAlignment.Default != temp)
					{
						this.HAlign = temp;
						return true;
					}
				}
				else if (Parser.StringEquals("wraptext", attributeName, true))
				{
					if (Parser.StringEquals("true", attributeValue, true))
					{
						this.WrapText = DefaultableBoolean.True;
						return true;
					}

					if (Parser.StringEquals("false", attributeValue, true))
					{
						this.WrapText = DefaultableBoolean.False;
						return true;
					}
				}
			}

			return base.ReadAttribute (attributeName, attributeValue);
		}

		#endregion // Parsing

		#region Appearance

		protected override void ResolveSelfAppearance(ref AppearanceData appData, ref ResolveAppearanceContext info)
		{
			// Only applies when this block has its own alignment and the TextHAlign flag is still
			// pending in info.flags.
			if (this.HAlign != LineAlignment.Default &&
				AppearancePropFlags.TextHAlign == (AppearancePropFlags.TextHAlign & info.flags))
			{
				// Justify has no case in the switch, so it is applied as Left.
				Infragistics.Win.HAlign hAlign = Infragistics.Win.HAlign.Left;
				switch (this.HAlign)
				{
					case LineAlignment.Center:
						hAlign = Infragistics.Win.HAlign.Center;
						break;
					case LineAlignment.Right:
						hAlign = Infragistics.Win.HAlign.Right;
						break;
				}
				
				appData.TextHAlign = hAlign;
				// XOR clears the flag because the check above proved it set; nodes resolved later
				// then leave TextHAlign alone.
				info.flags ^= AppearancePropFlags.TextHAlign;
			}
		}

		#endregion

		#region Measurement

		/// <summary>
		/// Positions the child nodes.
		/// </summary>
		/// <param name="info">Measurements.</param>
		protected override void PositionChildNodes (ref PositionElementsInfo info)
		{
			// First complete any pending lines.
			info.FinishCurrentLine();

			// Stash the rectangles.
			Rectangle layoutRect = info.layoutRect;
			// Saved so the block's own size can be unioned back in after the children have been
			// measured from a zero-sized start.
			Rectangle calcSizeRect = info.calcSizeRect;

			// Initialize the calc size area to zero. Each node will create the required size.
			info.calcSizeRect = new Rectangle(calcSizeRect.Location, Size.Empty);

			// The block starts at the top of the current line, which is the line after the one
			// just finished.
			info.layoutRect.Y = info.currLineInfo.Top;

			// If the node has margins, offset the layout rect accordingly.
			Margins margins = this.Margins;
			if (null != margins)
			{
				info.layoutRect.X += margins.Left;
				info.layoutRect.Y += margins.Top;
				
				// A zero width or height means unbounded measuring, so margins are not subtracted
				// from it; that would turn it negative.
				if (info.layoutRect.Width > 0)
					info.layoutRect.Width -= margins.Left + margins.Right;
				if (info.layoutRect.Height > 0)
					info.layoutRect.Height -= margins.Top + margins.Bottom;
			}

			// If width is zero, measure just to get calculated size,
			// or if there's space, process the child nodes.
			if (0 == layoutRect.Width || info.layoutRect.Width > 0)
			{
				// A zero original width still lays out children to get the natural size; margins
				// that eat all the width skip the children entirely.
				info.InitializeFirstLine();
				base.PositionChildNodes(ref info);
			}

			// Complete all pending lines.
			info.FinishCurrentLine();

			// Add the margins to the calculated size.
			if (null != margins)
			{
				// The bottom margin moves the next line down; the left and top margins are already
				// in the children's positions through the offset layout rect.
				info.OffsetCurrLineVertically(margins.Bottom);
				info.calcSizeRect.Width += margins.Right;
			}

			// Restore the layout rect.
			info.layoutRect = layoutRect;

			// Update the calculated size.
			info.UnionCalcSize(calcSizeRect);
		}

		#endregion

		#region ICaretable

		internal override int PostfixCaretPositionCount { get { return 1; } }

		#endregion

		#region ICloneable

		/// <summary>
		/// Clones the node.
		/// </summary>
		/// <returns>A clone of the node.</returns>
		internal override NodeBase CloneSelf()
		{
			// Margins are cloned so the copy and the original do not share one mutable instance;
			// the other fields come from the base clone.
			NodeBlock clone = (NodeBlock)base.CloneSelf();

			if (null != this.margins)
				clone.margins = (Margins)this.margins.Clone();

			return clone;
		}

		#endregion

		#region Constructor

		/// <summary>
		/// Initializes a new <see cref="NodeBlock"/>
		/// </summary>
		protected NodeBlock()
		{
		}

		#endregion
    }
}
