using System;
using System.Diagnostics.CodeAnalysis;
using Infragistics.Win;
using Infragistics.Win.AppStyling;
using System.Runtime;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.FormattedLinkLabel
{
    /// <summary>
    /// A <see cref="SectionUIElement"/> representing a single text section for text data.
    /// </summary>
    public class TextSectionUIElement : SectionUIElement
    {
        private string text;
        private Margins margins;

        /// <summary>
        /// Initializes a new <see cref="TextSectionUIElement"/>
        /// </summary>
        /// <param name="parent">The parent element.</param>
        public TextSectionUIElement(UIElement parent)
            : base(parent)
        {
        }

        /// <summary>
        /// Returns true if the Margins has ever been allocated
        /// </summary>
        private bool HasMarginsBeenAllocated 
        {
            get
            {
                return null != margins;
            }
        }

        internal void Initialize(NodeText textNode, string text)
        {
            this.Initialize(textNode);
            this.text = text;
        }
        
        internal int textBaseLine;

        #region Syncronous Caret Pos APIs

        internal override int GetCaretPositionFromPoint(
            PositionElementsCache cache, 
            Point location)
        {
            // if we don't have a text element or a node, bail out since
            // we can't even measure the text yet
            FormattedTextUIElement parentElement = this.FormattedTextElem;
            NodeBase node = this.Node;

            if (parentElement == null || node == null)
                return -1;

            bool isFontCached;
            Font font = cache.GetFont(node, out isFontCached);

            try
            {
                int docPosition = cache.GetClosestCaretLocation(
                    this.Text,
                    font,
                    location.X - this.Rect.X);

                // only adjust the caret position if there was a hit
                if (docPosition >= 0)
                    docPosition += this.CaretRange.Start + cache.EditInfo.GetNodeCaretStartPosition(node);

                return docPosition;
            }
            finally
            {
                if (isFontCached)
                    font.Dispose();
            }
        }

        internal override void GetCaretAndSelectionRects(
            PositionElementsCache cache, 
            EditInfo.Range selectionRange, 
            int caretPosition,
            out Rectangle selectionRect, 
            out Rectangle caretRect)
        {
            // assume everything is empty
            selectionRect = Rectangle.Empty;
            caretRect = Rectangle.Empty;

            // if we don't have an edit info or a node, bail out since
            // we can't even measure the text yet
            NodeBase node = this.Node;
            EditInfo editInfo = cache.EditInfo;

            if (editInfo == null || node == null)
                return;

            // Call this first so the first caret info is cached. That way
            // we won't have to loop through it again when we need the start pos
            //
            editInfo.CaretInfoCache.GetNodeCaretInfo(node);

            EditInfo.Range textRange = this.CaretRange;
            Rectangle elementRect = this.Rect;
            string text = this.Text;

            // The offsets are element-based and not node-based.
            int delta = textRange.Start;
            textRange.Start = 0;

            bool isFontCached;
            Font font = cache.GetFont(node, out isFontCached);

            if (!selectionRange.IsEmpty)
            {
                selectionRange.Offset(-delta);

                EditInfo.Range intersect = EditInfo.Range.Intersect(selectionRange, textRange);

                if (!intersect.IsEmpty)
                {
                    if (intersect.Contains(textRange))
                        selectionRect = new Rectangle(0, 0, elementRect.Width, elementRect.Height);
                    else
                    {
                        selectionRect = cache.MeasurePart(
                            text,
                            intersect.Start,
                            intersect.Length,
                            font);

                        if (!selectionRect.IsEmpty)
                        {
                            selectionRect.Y = 0;
                            selectionRect.Height = elementRect.Height;

                            // It's a gdi+ issue where they return more empty
                            // space than necessary
                            //
                            if (intersect.Start == textRange.Start)
                            {
                                int extraSpace1 = selectionRect.X;

                                if (extraSpace1 > 0)
                                {
                                    selectionRect.X -= extraSpace1;
                                    selectionRect.Width += extraSpace1;
                                }
                            }

                            if (intersect.End == textRange.End)
                            {
                                int extraSpace1 = elementRect.Width - selectionRect.Right;

                                if (extraSpace1 > 0)
                                    selectionRect.Width += extraSpace1;
                            }
                        }
                    }
                }
            }

            if (caretPosition >= 0)
            {
                caretPosition -= delta;

                if (textRange.Contains(caretPosition) || caretPosition == textRange.End)
                {
                    int caretX = cache.MeasureCaretLocation(
                        text,
                        caretPosition,
                        font);

                    if (caretX >= 0)
                    {
                        if (caretPosition == textRange.Start)
                            caretX = 0;

                        if (caretPosition == textRange.End)
                            caretX = elementRect.Width;

                        caretRect = new Rectangle(
                            caretX,
                            0,
                            1,
                            elementRect.Height);
                    }
                }
            }

            if (isFontCached)
                font.Dispose();
        }

        #endregion //Syncronous Caret Pos APIs

        #region Public Properties

        #region Text

        /// <summary>
        /// Returns or sets the text associated with the element.
        /// </summary>
        /// <seealso cref="Margins"/>
        public string Text 
            {
            get { return this.text; }
            set { this.text = value; }
            }

        #endregion //Text

        #region Margins

        /// <summary>
        /// Returns or sets the margins that should be used when drawing the text content.
        /// </summary>
        public Margins Margins 
        { 
            get { return this.margins; }
            set { this.margins = value; }
        }
        #endregion //Margins

        #endregion //Public Properties

        #region Drawing
        /// <summary>
        /// Draws the element's foreground.
        /// </summary>
        /// <param name="drawParams">The drawing parameters.</param>
        /// <seealso cref="UIElement.DrawBorders"/>
        /// <seealso cref="UIElement.DrawBackColor"/>
        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            Rectangle selectedRect = this.GetSelectedRectHelper();

            if (selectedRect.IsEmpty)
            {
                this.DrawForegroundHelper(ref drawParams);
                return;
            }

            Graphics graphics = drawParams.Graphics;
            Region oldClipRegion = graphics.Clip;

            graphics.ExcludeClip(selectedRect);
            this.DrawForegroundHelper(ref drawParams);

            graphics.Clip = oldClipRegion;

            drawParams.AppearanceData.BackColor = SystemColors.Highlight;
            drawParams.AppearanceData.ForeColor = SystemColors.HighlightText;
            
            graphics.IntersectClip(selectedRect);
            this.DrawForegroundHelper(ref drawParams);

            graphics.Clip = oldClipRegion;

            if (oldClipRegion != null)
                oldClipRegion.Dispose();
        }

        private void DrawForegroundHelper(ref UIElementDrawParams drawParams)
        {
            FormattedTextUIStateInfo stateInfo = this.UIStateInfo;

            if (this.text == null || this.text.Length == 0 || stateInfo == null)
                return;

            StringFormat formatInfo = stateInfo.GetCachedStringFormat(ref drawParams);

            // Calculate the area to draw in (after margins).
            Rectangle rectInsideBorders = this.RectInsideBorders;

            if (this.margins != null)  
                rectInsideBorders = this.margins.AdjustRect(rectInsideBorders, false);

            Font font = drawParams.Font;

            bool useGDIHelper = PositionElementsCache.UseGDIHelper(this, formatInfo);

            if (useGDIHelper)
            {
                TextFormatFlags flags = PositionElementsCache.GetTextFormatFlags(formatInfo);
                Color foreColor = drawParams.AppearanceData.GetForeColor(this.Enabled);
                foreColor = drawParams.GetAlphaBlendColor(foreColor);

                TextRenderer.DrawText(drawParams.Graphics, this.text, font, rectInsideBorders, foreColor, flags);
                return;
            }

            drawParams.Graphics.DrawString(
                this.Text,
                font,
                drawParams.TextBrush,
                rectInsideBorders,
                formatInfo);
        }
        
        /// <summary>
        /// Returns the UIRole object associated with this element.
        /// </summary>
        public override UIRole UIRole
        {
            get
            {
                NodeBase node = this.Node;
                bool makeLink = node != null && node.GetAncestor(typeof(NodeAnchor)) != null;

                if (makeLink)
                    return this.GetUIRole("Link");

                return base.UIRole;
            }
        }
		#endregion //Drawing


	}
}
