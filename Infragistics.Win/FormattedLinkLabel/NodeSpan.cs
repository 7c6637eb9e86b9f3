using System;
using System.Text;
using System.Drawing;
using System.Drawing.Drawing2D;

namespace Infragistics.Win.FormattedLinkLabel
{
	/// <summary>
	/// class NodeSpan
	/// </summary>
	internal class NodeSpan : NodeInline
	{
		#region Private Vars

		private StyleInfo			style;
		#endregion Private Vars

		#region Constructor

		#region NodeSpan

		internal NodeSpan() : this(null) {}

		internal NodeSpan(StyleInfo style)
		{
			this.style = style;
		}
		#endregion NodeSpan

		#endregion Constructor

		#region Non-static properties

		#region Style

		/// <summary>
		/// Gets/sets the StyleInfo instance. NOTE: this is no longer a struct, but rather a class.
		/// </summary>
		public StyleInfo Style
		{
			get { return this.style; }
			set { this.style = value; }
		}
		#endregion Style

		#region HasStyleBeenAllocated
		/// <summary>
		/// Helper method to determine if we have created our style info yet.
		/// </summary>
		internal bool HasStyleBeenAllocated
		{
			get { return null != this.style; }
		}

		#endregion HasStyleBeenAllocated

		#endregion Non-static properties

		#region Methods Not Owned

		#region ResolveSelfAppearance

		protected override void ResolveSelfAppearance(ref AppearanceData appData, ref ResolveAppearanceContext info)
		{
			if (null != this.style)
				this.style.ResolveAppearance(ref appData, ref info);
		}
		#endregion Method Not Owned

		#region GetAttributes

		public override void GetAttributes(StringBuilder sb)
		{
			base.GetAttributes (sb);

			if (null != this.style)
				this.style.GetAttributes(sb);
		}
		#endregion GetAttributes

		#region ReadAttribute

		public override bool ReadAttribute(string attributeName, string attributeValue)
		{
			// Empty or null values go straight to the base class. If StyleInfo.Parse throws, the
			// error is ignored and the attribute falls through to the base class too.
			if (null != attributeValue && attributeValue.Length > 0)
			{
				try
				{
					if (Parser.StringEquals("style", attributeName, true))
					{
						this.style = StyleInfo.Parse(attributeValue);
						return true;
					}
				}
				catch {}	// Ignore bad error information.
			}

			return base.ReadAttribute (attributeName, attributeValue);
		}
		#endregion Read Attribute

        #region CloneSelf

        internal override NodeBase CloneSelf()
        {
            NodeSpan cloneNode = (NodeSpan)base.CloneSelf();

            // Only clone the StyleInfo if it has one
            if (this.style != null)
                cloneNode.style = this.style.Clone();

            return cloneNode;
        }
        #endregion //CloneSelf	

        #endregion Methods Not Owned

        public const string XML_ELEMENT_NAME = "span";

        #region Base Class Overrides

        public override string XmlElementName
        {
            get { return NodeSpan.XML_ELEMENT_NAME; }
        }

        #region CreateUIElement

        /// <summary>
        /// called to create a ui element for this node.
        /// </summary>
        /// <param name="info">Position elements information that gives information about the current
        /// state of the layout process.</param>
        /// <param name="item">a line item object is passed in that is associated with this element
        /// item that contains positioning information for the element</param>
        public override void CreateUIElement(ref PositionElementsInfo info, LineItem item)
        {
            SectionUIElement elem = (SectionUIElement)info.ContainerElemInfo.ExtractOldElem(typeof(SectionUIElement));

            if (elem == null)
                elem = new SectionUIElement(info.ContainerElemInfo.ContainerElem);

			elem.Initialize(this);
            // Make the rectangle the size of the whole line item instead of just the size of the node.
            // 
            elem.Rect = new Rectangle(Point.Empty, item.size);
            item.Elem = elem;
        }
        #endregion Method Not Owned	

        #endregion Base Class Overrides

        #region PositionChildNodes

        protected override void PositionChildNodes(ref PositionElementsInfo info)
        {
            // Without a min width the span lays out like any other inline node.
            if (null == this.style || null == this.style.minWidthInfo)
            {
                base.PositionChildNodes(ref info);
                return;
            }

            StyleInfo.DimensionInfo minWidthInfo = this.style.minWidthInfo;

            int oldCurLineBaseLine = info.currLineInfo.TopBaseLine;
            int oldCurLineRight = info.currLineInfo.Right;

            base.PositionChildNodes(ref info);

            // If there was at least one item positioned and it was positioned on the same line then
            // if we don't have enough room to meet the minimum width requirement then add the
            // room required to fit the min width.
            if (oldCurLineBaseLine == info.currLineInfo.TopBaseLine &&
                oldCurLineRight < info.currLineInfo.Right &&
                info.currLineInfo.Right - oldCurLineRight < minWidthInfo.Value)
            {
                LineItem lastItem = info.currLineInfo.LastItem;

            
                // The padding is the width still missing; for example a min width of 80 with 50
                // used gives a 30-wide spacer with no height of its own.
                Size size = new Size(minWidthInfo.Value - (info.currLineInfo.Right - oldCurLineRight), 0);
                LineItem item = new LineItem(this, size, null, ref info);

                // Copy the alignment type
                if (null != lastItem)
                {
                    // The spacer takes the last item's baseline settings and height, so it lines
                    // up with the text next to it and does not make the line taller.
                    item.Offset = lastItem.Offset;
                    item.OffsetType = lastItem.OffsetType;

                    item.size.Height = lastItem.size.Height;
                }

                info.AddLineItem(item);
            }
        }
        #endregion //PositionChildNodes
    }
}
