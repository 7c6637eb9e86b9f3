using System;
using System.Text;
using System.Drawing;

namespace Infragistics.Win.FormattedLinkLabel
{
	/// <summary>
	/// A non breaking string of whitespaces
	/// </summary>
	internal class NodeNBSP : NodeText
	{
		#region Private Vars

		private const string SPACE = " ";

		private int spaceCount = 1;

		#endregion Private Vars

		#region Public Methods

		#region SpaceCount

		public int SpaceCount
		{
			get { return this.spaceCount; }
			set
			{
				if (this.spaceCount != value)
				{
					// The check is inside the change test, so a negative value is only rejected
					// when it differs from the current count.
					if (value < 0)
						throw new ArgumentOutOfRangeException();

					this.spaceCount = value;

					if (value <= 0)
						this.Text = string.Empty;
					else
					{
						StringBuilder sb = new StringBuilder(value);
						// This builds Text as spaceCount plain space characters; GetInnerText
						// writes each one back as an entity.
						for (int i = 0, len = this.SpaceCount; i < len; i++)
							sb.Append(SPACE);

						this.Text = sb.ToString();
					}
				}
			}
		}
		#endregion //SpaceCount	
		#region Constructor
		public NodeNBSP()
		{
		}
		#endregion Constructor

		public override void GetInnerText(StringBuilder appendStringBuilder, bool raw)
		{
			if (raw)
				appendStringBuilder.Append(this.Text);
			else
			{
				// Each space is written as its own entity reference, so the count survives a round
				// trip through the markup.
				string entity = Parser.ToEntityRef(SPACE);
				for (int i = 0, len = this.SpaceCount; i < len; i++)
					appendStringBuilder.Append('&').Append(entity).Append(';');
			}
		}
		#endregion Public Methods

		#region Base Class Overrides

		#region PositionSelf

		/// <summary>
		/// Handles the positioning of the node.
		/// </summary>
		/// <param name="info">Position elements information that gives information about the current
		/// state of the layout process.</param>
		protected override void PositionSelf(ref PositionElementsInfo info)
		{
			int spaceCount = this.SpaceCount;

			if (spaceCount <= 0)
				return;

			bool disposeFont;
			Font font = info.Cache.GetFont(this, out disposeFont);
			try
			{
				// Pretend like there are a bunch of words and line break after each barrier
				StringBuilder sb = new StringBuilder(spaceCount);
			
				int i;
				// All the spaces go into a single line item, so the run cannot be broken across
				// lines.
				for (i = 0; i < spaceCount; i++)
					sb.Append(SPACE);

				string text = sb.ToString();

                SizeF sizeF = info.Cache.MeasureText(text, 0, text.Length, font);

				LineItem item = CreateLineItem(ref info, font, text, 0, text.Length, sizeF);

				info.AddLineItem(item);
			}
			finally
			{
				if (disposeFont)
					font.Dispose();
			}
		}
		#endregion Method Not Owned

		#endregion Base Class Overrides
	}
}
