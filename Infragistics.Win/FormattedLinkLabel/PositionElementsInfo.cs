/*
 * Lays out formatted content one line at a time and tracks the bounding size of everything laid
 * out. Callers set layoutRect, call InitializeFirstLine, then feed LineItems through AddLineItem.
 * When a line grows past the layout width and wrapping is on, WrapLine flushes the items up to the
 * last recorded break point. FixupCurrLineElems sizes that line, aligns it and positions its UI
 * elements, and the leftover items carry into a new line starting at the old bottom.
 * FinishCurrentLine flushes whatever remains. Both this struct and LineInfo are value types, so
 * methods and node callbacks receive `ref this` to change the caller's copy.
 */
using System;
using Infragistics.Shared;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.FormattedLinkLabel
{
    internal struct PositionElementsInfo
    {
        #region Member Variables

        /// <summary>
        /// Required; the constructor throws on null. It supplies fonts, font heights, the default
        /// appearance and the owner used to resolve text wrapping.
        /// </summary>
        PositionElementsCache cache;
        /// <summary>
        /// Running bounds of all finished lines. It is only ever grown, by UnionCalcSize,
        /// IncreaseCalcSizeRight and IncreaseCalcSizeBottom, and it is updated even when
        /// CalcSizeOnly is set.
        /// </summary>
        internal Rectangle calcSizeRect;
        private bool calcSizeOnly;
        /// <summary>
        /// The line being built. It is a struct field, so it is always changed in place through
        /// this field or passed by ref, never through a copy.
        /// </summary>
        internal LineInfo currLineInfo;
        /// <summary>
        /// A zero width means no horizontal limit: RemainingLineWidth is int.MaxValue, no line
        /// overflows and no alignment offset is computed. A zero height means HasMoreSpace is
        /// always true.
        /// </summary>
        internal Rectangle layoutRect;

        /// <summary>
        /// Null when the struct was built without a container element.
        /// </summary>
        private ContainerElemInfo containerElemInfo;
        private NodeBase currNode;

        #endregion //Member Variables

        #region Constructor

        #region PositionElementsInfo(PositionElementsCache cache, UIElement containerElem, ref PositionElementsInfo source)

        /// <summary>
        /// Takes the cache and container anew and copies the node, mode flag, line and both
        /// rectangles from source. Because LineInfo is a struct, its scalar fields are copied, but
        /// its lineItems ArrayList reference is shared, so items added through either copy land in
        /// the same list.
        /// </summary>
        public PositionElementsInfo(PositionElementsCache cache, UIElement containerElem, ref PositionElementsInfo source)
            : this(cache, containerElem)
        {
            this.currNode = source.currNode;
            this.calcSizeOnly = source.calcSizeOnly;
            this.currLineInfo = source.currLineInfo;
            this.layoutRect = source.layoutRect;
            this.calcSizeRect = source.calcSizeRect;
        }
        #endregion //PositionElementsInfo(PositionElementsCache cache, UIElement containerElem, ref PositionElementsInfo source)

        #region PositionElementsInfo(PositionElementsCache cache, UIElement containerElem)

        /// <summary>
        /// layoutRect starts empty and currLineInfo starts from new LineInfo(), whose
        /// LastItemWithWrapPoint is 0 rather than -1. InitializeFirstLine is therefore needed after
        /// layoutRect is set, so that the line begins at layoutRect.Top and Left with no break
        /// point.
        /// </summary>
        public PositionElementsInfo(PositionElementsCache cache, UIElement containerElem)
        {
            if (cache == null)
                throw new ArgumentNullException("cache");
            this.cache = cache;
            this.currNode = null;
            this.layoutRect = Rectangle.Empty;
            this.currLineInfo = new LineInfo();
            this.calcSizeOnly = false;
            this.calcSizeRect = Rectangle.Empty;
            this.containerElemInfo = containerElem != null ? new ContainerElemInfo(containerElem) : null;
        }
        #endregion //PositionElementsInfo(PositionElementsCache cache, UIElement containerElem)

        #endregion //Constructor

        #region Instance properties/methods

        #region CalcSizeOnly

        internal bool CalcSizeOnly
        {
            get { return this.calcSizeOnly; }
            set { this.calcSizeOnly = value; }
        }
        #endregion //CalcSizeOnly

        #region UnionCalcSize

        /// <summary>
        /// Rectangle.Union does not skip empty rectangles. From the initial Rectangle.Empty, a
        /// union with (10, 5, 20, 10) gives (0, 0, 30, 15), so the result always includes the
        /// origin.
        /// </summary>
        internal void UnionCalcSize(Rectangle rect)
        {
            this.calcSizeRect = Rectangle.Union(this.calcSizeRect, rect);
        }
        #endregion //UnionCalcSize

        #region IncreaseCalcSizeRight

        /// <summary>
        /// Only widens, keeping X fixed. With X = 0 and Width = 50, newRight = 80 sets Width to 80;
        /// newRight = 40 changes nothing.
        /// </summary>
        internal void IncreaseCalcSizeRight(int newRight)
        {
            if (this.calcSizeRect.Right < newRight)
                this.calcSizeRect.Width = newRight - this.calcSizeRect.X;
        }
        #endregion //IncreaseCalcSizeRight

        #region IncreaseCalcSizeBottom

        /// <summary>
        /// Only grows downward, keeping Y fixed, in the same way that IncreaseCalcSizeRight grows
        /// to the right.
        /// </summary>
        internal void IncreaseCalcSizeBottom(int newBottom)
        {
            if (this.calcSizeRect.Bottom < newBottom)
                this.calcSizeRect.Height = newBottom - this.calcSizeRect.Y;
        }
        #endregion //IncreaseCalcSizeBottom

        #endregion //Instance properties/methods

        #region Properties

        internal ContainerElemInfo ContainerElemInfo
        {
            get { return this.containerElemInfo; }
        }

        internal NodeBase CurrNode
        {
            get { return this.currNode; }
            set { this.currNode = value; }
        }

        /// <summary>
        /// The block that owns the current node. Its settings decide WrapTextEnabled and
        /// LineAlignment for the line.
        /// </summary>
        internal NodeBlock CurrBlockNode
        {
            get
            {
                if (this.currNode == null)
                    return null;
                return this.currNode.BlockNode;
            }
        }

        #region HasMoreSpace

        /// <summary>
        /// False only when there is a height limit and the current line starts at or below its
        /// bottom. For example, with layoutRect Y = 0 and Height = 100, a line whose Top is 100 has
        /// no room left.
        /// </summary>
        internal bool HasMoreSpace
        {
            get
            {
                if (this.layoutRect.Height > 0)
                {
                    // if currLinInfo.Top is at or past the layoutRect bottom
                    //    return false
                    if (this.currLineInfo.Top >= this.layoutRect.Bottom)
                        return false;
                }

                return true;
            }
        }
        #endregion //HasMoreSpace

        #region Cache

        internal PositionElementsCache Cache
        {
            get { return this.cache; }
        }
        #endregion //Cache

        #region RemainingLineWidth

        /// <summary>
        /// Clamped at zero once the line has overflowed. With layoutRect.Right = 200, a line Right
        /// of 150 gives 50, and 230 gives 0.
        /// </summary>
        internal int RemainingLineWidth
        {
            get
            {
                if (this.layoutRect.Width == 0)
                    return int.MaxValue;
                return Math.Max(0, (this.layoutRect.Right - this.currLineInfo.Right));
            }
        }
        #endregion //RemainingLineWidth
        #region IsLineOverflowed

        /// <summary>
        /// A line that ends exactly at layoutRect.Right is not overflowed; only one strictly past
        /// it is. With no width limit, no line overflows.
        /// </summary>
        internal bool IsLineOverflowed
        {
            get { return this.currLineInfo.Right > this.layoutRect.Right && this.layoutRect.Width > 0; }
        }
        #endregion //IsLineOverflowed

        #region LineHasMoreSpace

        internal bool LineHasMoreSpace
        {
            get { return this.RemainingLineWidth > 0; }
        }
        #endregion //LineHasMoreSpace

        #region LineHasContent

        internal bool LineHasContent { get { return this.currLineInfo.HasLineItems; } }
        #endregion //LineHasContent

        #region LineHasWrapBreakPoint

        internal bool LineHasWrapBreakPoint { get { return this.currLineInfo.HasWrapPoint; } }
        #endregion //LineHasWrapBreakPoint

        #endregion //Properties

        #region Methods

        #region InitializeFirstLine

        /// <summary>
        /// Starts the line at layoutRect.Top with its Right at layoutRect.Left and no break point,
        /// and clears any items left over.
        /// </summary>
        internal void InitializeFirstLine()
        {
            this.currLineInfo.Initialize(this.layoutRect.Top, true, ref this);
        }
        #endregion //InitializeFirstLine

        #region FixupCurrLineElems

        /// <summary>
        /// Sizes and places the first numOfItemsToProcess items as one finished line. Pass one
        /// trims trailing spaces, computes the line height and both baselines from each item's
        /// offset, and then works out the alignment offset. Pass two, skipped in CalcSizeOnly mode,
        /// creates missing elements, moves each element into place, spreads the justify slack and
        /// adds the elements to their container. Cleaning up and removing the processed items is
        /// left to WrapLine.
        /// </summary>
        private void FixupCurrLineElems(int numOfItemsToProcess)
        {
            #region Member Variables

            ArrayList lineItems = this.currLineInfo.LineItems;
            int maxBelow = 0,
                maxTop = 0,
                maxBottom = 0,
                maxAbove = 0,
                localWidth = layoutRect.Left;

            LineAlignment alignment = this.LineAlignment;

            // True only when items remain beyond this line, that is, when the line was broken by a
            // wrap. The final line flushed whole is therefore never justified.
            bool usingLineJustify = (numOfItemsToProcess < lineItems.Count);

            #endregion //Member Variables

            #region Trim trailing space

            // Trailing spaces are dropped from the count and their elements disposed, so that they
            // add no width to alignment. They stay in the list and are still cleaned up by
            // WrapLine, which uses its own count.
            while (numOfItemsToProcess > 0)
            {
                LineItem item = (LineItem)lineItems[numOfItemsToProcess - 1];
                if (!item.IsSpace)
                    break;

                numOfItemsToProcess--;
                if (item.Elem != null)
                    item.Elem.Dispose();
            }

            #endregion //Trim trailing space

            #region First pass through LineItems

            for (int i = 0; i < numOfItemsToProcess; i++)
            {
                LineItem item = (LineItem)lineItems[i];

                // make sure the current height is at least as great as the
                // height of the LineItem. At the same time keep track of the
                // switch from Top offsets to Bottom offsets.
                //
                if (LineOffsetType.Top == item.OffsetType)
                {
                    // A Top item's offset is relative to the top baseline, so a negative offset
                    // reaches above it. For example, offset -12 with height 16 gives maxTop 12
                    // and, with the bottom 4 past the baseline, maxBelow 4.
                    maxTop = Math.Max(maxTop, -item.Offset);

                    int top = currLineInfo.TopBaseLine + item.Offset;
                    int bottom = top + item.size.Height;
                    maxBelow = Math.Max(maxBelow, bottom - currLineInfo.TopBaseLine);
                }
                else
                {
                    // A Bottom item's offset is relative to the bottom baseline, so a positive
                    // offset hangs below it. For example, offset 3 with height 15 gives maxBottom
                    // 3 and maxAbove 12.
                    maxBottom = Math.Max(maxBottom, item.Offset);

                    int bottom = currLineInfo.BottomBaseLine + item.Offset;
                    int top = bottom - item.size.Height;
                    maxAbove = Math.Max(maxAbove, currLineInfo.BottomBaseLine - top);
                }

                localWidth += item.size.Width;
            }

            // The line height covers the largest extents above and below each baseline.
            this.currLineInfo.Bottom = this.currLineInfo.Top + Math.Max(maxTop + maxBelow, maxAbove + maxBottom);
            // Continuing the two examples, the height is Max(12+4, 12+3) = 16, TopBaseLine is
            // Top+12 and BottomBaseLine is Bottom-3 = Top+13.
            this.currLineInfo.TopBaseLine = this.currLineInfo.Top + maxTop;
            this.currLineInfo.BottomBaseLine = this.currLineInfo.Bottom - maxBottom;

            int horzOffset = 0;
            float justifyOffsetIncrement = 0.0f;

            // these alignments need to have a horizOffset computed
            //
            if (this.layoutRect.Width > 0 && localWidth < this.layoutRect.Right)
            {
                // localWidth started at layoutRect.Left, so it is the content's right edge. With
                // Left 10, Right 210 and items 150 wide, localWidth is 160 and the slack is 50:
                // Right alignment shifts by 50, Center by 25.
                int restToAlign = this.layoutRect.Right - localWidth;

                if (LineAlignment.Center == alignment || LineAlignment.Right == alignment)
                {
                    horzOffset = restToAlign;

                    if (LineAlignment.Center == alignment)
                        horzOffset /= 2;
                }
                else if (LineAlignment.Justify == alignment)
                {
                    // For Justify the whole slack is spread between items in pass two instead of
                    // shifting the line.
                    if (usingLineJustify)
                        justifyOffsetIncrement = restToAlign;
                }
            }

            // The size grows to the aligned right edge and the line bottom whether or not elements
            // are positioned.
            this.IncreaseCalcSizeRight(horzOffset + localWidth);
            this.IncreaseCalcSizeBottom(this.currLineInfo.Bottom);

            #endregion //First pass through LineItems

            #region Second pass through LineItems

            if (!this.CalcSizeOnly)
            {
                float localOffset = 0.0f;
                int horzPosition = layoutRect.Left + horzOffset;
                UIElement lastSpaceUIElem = null;
                for (int i = 0; i < numOfItemsToProcess; i++)
                {
                    LineItem item = (LineItem)lineItems[i];

                    // Elements are created lazily and only for items that have a container to be
                    // added to.
                    if (item.Elem == null && item.ContainerElemInfo != null)
                        item.Node.CreateUIElement(ref this, item);

                    UIElement elem = item.Elem;

                    if (elem != null)
                    {
                        int vertPosition;
                        if (LineOffsetType.Top == item.OffsetType)
                        {
                            // Top items hang from the top baseline, so their offset gives the
                            // element's top directly.
                            vertPosition = currLineInfo.TopBaseLine + (int)item.Offset;
                        }
                        else
                        {
                            // Bottom items sit on the bottom baseline, so the element's height is
                            // subtracted to find its top.
                            vertPosition = currLineInfo.BottomBaseLine + (int)item.Offset - item.size.Height;
                        }

                        int localOffsetInc = 0;
                        if (justifyOffsetIncrement > 0 && i > 0)
                        {
                            // Each gap gets the unspent slack divided by the number of gaps left,
                            // and the first item gets none. With slack 10 and 4 items: i=1 gets
                            // 10/3 = 3, i=2 gets 7/2 = 3 and i=3 gets 4/1 = 4, which uses all 10.
                            localOffsetInc = (int)((float)(justifyOffsetIncrement - localOffset) / (numOfItemsToProcess - i));
                            localOffset += (float)localOffsetInc;
                            horzPosition += localOffsetInc;
                        }

                        Rectangle r = elem.Rect;
                        // Moves the element so that its top-left corner lands at (horzPosition,
                        // vertPosition).
                        elem.Offset(horzPosition - r.X, vertPosition - r.Top, true);
                        horzPosition += item.size.Width;

                        if (localOffsetInc > 0)
                        {
                            int prepend = 0, append = 0;
                            //keep track of the last space ui element we've encountered and increment only it's width.
                            //Also, if the justify increment appears at the beginning of the element, then shift
                            //that element over to the right by the available amount.
                            if (item.IsSpace)
                            {
                                // A gap before a space is covered by stretching that space
                                // leftward back over it. A gap before any other item widens the
                                // most recent space rightward. If no space has been seen yet, the
                                // gap is left empty.
                                prepend = localOffsetInc;
                                lastSpaceUIElem = elem;
                            }
                            else
                                append = localOffsetInc;

                            if (lastSpaceUIElem != null)
                            {
                                Rectangle adjustableRect = lastSpaceUIElem.Rect;
                                adjustableRect.X -= prepend;
                                adjustableRect.Width += prepend + append;
                                lastSpaceUIElem.Rect = adjustableRect;
                            }
                        }

                        // Every positioned element becomes a child of its item's container, in
                        // line order.
                        item.ContainerElemInfo.ContainerElem.ChildElements.Add(elem);
                    }
                }
            }

            #endregion //Second pass through LineItems
        }
        #endregion //FixupCurrLineElems

        #region WrapTextEnabled

        /// <summary>
        /// Uses the current block's resolved setting. Default falls back to the editor owner's
        /// WrapText, and when the cache owner is not a LinkEditorInfo wrapping is on.
        /// </summary>
        internal bool WrapTextEnabled
        {
            get
            {
                NodeBlock node = this.CurrBlockNode;
                DefaultableBoolean resVal = node == null ? DefaultableBoolean.Default : node.WrapTextResolved;
                if (resVal == DefaultableBoolean.Default)
                {
                    LinkEditorInfo linkEditorInfo = this.Cache.Owner as LinkEditorInfo;
                    resVal = (linkEditorInfo == null || linkEditorInfo.Owner.WrapText(linkEditorInfo.OwnerContext))
                        ? DefaultableBoolean.True
                        : DefaultableBoolean.False;
                }

                return DefaultableBoolean.False != resVal;
            }
        }
        #endregion //WrapTextEnabled

        #region LineAlignment

        /// <summary>
        /// A block's own alignment wins, and Justify can only come from there. Default maps from
        /// the default appearance's TextHAlign, and any other HAlign value ends up as Left.
        /// </summary>
        internal LineAlignment LineAlignment
        {
            get
            {
                NodeBlock node = this.CurrBlockNode;
                LineAlignment resVal = node == null ? LineAlignment.Default : node.LineAlignmentResolved;
                if (resVal == LineAlignment.Default)
                {
                    switch (this.Cache.DefaultAppearanceData.TextHAlign)
                    {
                        case HAlign.Left:
                            resVal = LineAlignment.Left;
                            break;
                        case HAlign.Center:
                            resVal = LineAlignment.Center;
                            break;
                        case HAlign.Right:
                            resVal = LineAlignment.Right;
                            break;
                    }

                    if (resVal == LineAlignment.Default)
                        resVal = LineAlignment.Left;
                }


                return resVal;
            }
        }
        #endregion //LineAlignment

        #region FinishCurrentLine

        /// <summary>
        /// Flushes everything left on the current line. A first WrapLine(wrapText) breaks at the
        /// last break point. If content still remains, because there was no break point, wrapping
        /// is off or the tail came after the break, WrapLine(false) emits it all as one line even
        /// if it overflows.
        /// </summary>
        internal void FinishCurrentLine()
        {
            bool wrapText = this.WrapTextEnabled;

            //	when we're flowing to the end of the line and we're not overflowing, we
            //  need to mark the last LineItem as wrappable.
            //
            if (wrapText && this.currLineInfo.HasLineItems && !this.IsLineOverflowed)
                this.currLineInfo.LastItemWithWrapPoint = this.currLineInfo.LineItems.Count;

            this.WrapLine(wrapText);

            //  we call WrapLine again explicitly to wrap and lines with contents.. keep
            //  wrapping forcefully until we are sure that all lines have been spit out.
            //
            if (this.LineHasContent)
                this.WrapLine(false);
        }
        #endregion //FinishCurrentLine

        #region WrapLine

        /// <summary>
        /// Emits one line and returns true, or returns false when nothing was emitted. With
        /// fromLastWrapBreakPoint, only the items before LastItemWithWrapPoint are emitted, after
        /// splitting a straddling item and trimming trailing spaces. The rest carry over to a new
        /// line that starts at this line's bottom.
        /// </summary>
        internal bool WrapLine(bool fromLastWrapBreakPoint)
        {
            if (!this.LineHasContent)
                return false;

            int countToWrap;

            if (fromLastWrapBreakPoint)
            {
                // This is the number of items that stay on this line, so items [0, last) are
                // emitted.
                int last = this.currLineInfo.LastItemWithWrapPoint;
                if (last < 0)
                    return false;

                //handle partial wraps here..
                if ( last < this.currLineInfo.LineItems.Count )
                {
                    // The item at the break index holds an inner break point. It is split so that
                    // left stays on this line (last++ counts it) and right starts the next line.
                    LineItem item = (LineItem)this.currLineInfo.LineItems[last];
                    if (item.ContainsBreakPoint)
                    {
                        LineItem left, right;

                        item.Node.SplitFromLastBreakPoint( ref this, item, out left, out right);

                        this.currLineInfo.LineItems.RemoveAt( last );

                        if ( left != null )
                            this.currLineInfo.LineItems.Insert( last++, left );

                        if ( right != null )
                            this.currLineInfo.LineItems.Insert( last, right );
						
                        // The original is cleaned up only when the split replaced it with new
                        // items.
                        if ( item != left && item != right )
                            item.Node.CleanUpLineItem( ref this, item );
                    }
                }

                //after wrapping handle the case where the last break item is at the end of the next element..
                //which will occur more frequently as the thing above is hit less and less often
                if (last > 0 && last <= this.currLineInfo.LineItems.Count)
                {
                    // Trims spaces off the last kept item. A null result means the item was all
                    // space, so it is removed and the count shrinks by one.
                    LineItem item = (LineItem)this.currLineInfo.LineItems[last - 1];
                    LineItem trimmed = item.Node.TrimTrailingSpaces( ref this, item);

                    if (trimmed != null)
                    {
                        if ( trimmed != item )
                        {
                            this.currLineInfo.LineItems[last - 1] = trimmed;
                            item.Node.CleanUpLineItem( ref this, item );
                        }
                    }
                    else
                    {
                        this.currLineInfo.LineItems.RemoveAt( --last );
                        item.Node.CleanUpLineItem( ref this, item);
                    }
                }

                // Bounds the count by the list size, since the split and trim steps can change the
                // list length.
                countToWrap = Math.Min(last, this.currLineInfo.LineItems.Count);
            }
            else
            {
                countToWrap = this.currLineInfo.LineItems.Count;
            }

            if (countToWrap <= 0)
                return false;

            // Fixup must run before cleanup and removal because it reads the items' sizes, offsets
            // and elements.
            this.FixupCurrLineElems(countToWrap);

            ArrayList items = this.currLineInfo.LineItems;
            for ( int i = 0; i < countToWrap; i++ )
            {
                LineItem item = (LineItem)items[i];
                item.Node.CleanUpLineItem( ref this, item );
            }

            this.currLineInfo.LineItems.RemoveRange( 0, countToWrap);

            // false keeps the carried-over items. Top becomes the old bottom, and the break point
            // resets to -1 even for carried items.
            this.currLineInfo.Initialize(this.currLineInfo.Bottom, false, ref this);

            // reset left offset
            if (this.currLineInfo.HasLineItems)
            {
                // Initialize reset Right to layoutRect.Left, so the carried items' widths are
                // added back.
                int width = layoutRect.Left;
                ArrayList list = this.currLineInfo.LineItems;
                for (int i = 0, count = list.Count; i < count; i++)
                {
                    LineItem item = (LineItem)list[i];
                    width += item.size.Width;
                }

                this.currLineInfo.Right = width;
            }

            return true;
        }
        #endregion //WrapLine

        #region OffsetCurrLineVertically

        /// <summary>
        /// Shifts the whole line, including both baselines, down by vertOffset and grows the size
        /// rectangle to the new bottom.
        /// </summary>
        internal void OffsetCurrLineVertically(int vertOffset)
        {
            this.currLineInfo.Top += vertOffset;
            this.currLineInfo.TopBaseLine += vertOffset;
            this.currLineInfo.Bottom += vertOffset;
            this.currLineInfo.BottomBaseLine += vertOffset;

            this.IncreaseCalcSizeBottom(this.currLineInfo.Bottom);
        }
        #endregion //OffsetCurrLineVertically

        #region AddLineItem

        /// <summary>
        /// A leading space or inner break records a break at the current count, so that WrapLine
        /// can move or split this item. A trailing space records a break after it. An overflow with
        /// wrapping on wraps immediately, so a line never holds more than one overflowing item at
        /// once.
        /// </summary>
        internal void AddLineItem(LineItem item)
        {
            if (item != null)
            {
                // if we have explicit line break points at the start of this item, (tags at first), then do call AddLineBreakPoint 
                //
                if (item.BeginsWithSpace || item.ContainsBreakPoint)
                    this.AddLineBreakPoint();

                this.currLineInfo.LineItems.Add(item);
                this.currLineInfo.Right += item.size.Width;

                if (item.EndsWithSpace)
                    this.AddLineBreakPoint();

                if (this.IsLineOverflowed && this.WrapTextEnabled)
                    this.WrapLine(true);
            }

        }
        #endregion //AddLineItem

        #region AddLineBreakPoint

        /// <summary>
        /// Records no break on an empty line, so a break at the very start of a line is never
        /// stored.
        /// </summary>
        internal void AddLineBreakPoint()
        {
            if (this.currLineInfo.HasLineItems)
                this.currLineInfo.LastItemWithWrapPoint = this.currLineInfo.LineItems.Count;
        }
        #endregion //AddLineBreakPoint

        #region InsertEmptyLine

        /// <summary>
        /// Pushes the current line down by one font height for the current node. The font is
        /// disposed only when the cache created it for this call. Does nothing without a current
        /// node.
        /// </summary>
        internal void InsertEmptyLine()
        {
            if (this.CurrNode == null)
                return;

            bool wasCreated;
            Font font = this.Cache.GetFont(this.CurrNode, out wasCreated);

            try
            {
                int height = this.Cache.GetFontHeight(font);
                this.OffsetCurrLineVertically(height);
            }
            finally
            {
                if (wasCreated)
                    font.Dispose();
            }
        }
        #endregion //InsertEmptyLine

        #endregion //Methods

        #region Nested Structures

        // pass by ref all over..
        internal struct LineInfo
        {
            #region Member Variables

            /// <summary>
            /// right is layoutRect.Left plus the widths of the items added so far.
            /// </summary>
            private int topBaseLine, bottomBaseLine, top, bottom, right;
            /// <summary>
            /// The number of items that fit before the latest break; -1 means there is none.
            /// </summary>
            private int lastItemWithWrapPoint;
            /// <summary>
            /// Created on first access of LineItems, so HasLineItems and LastItem check for null
            /// instead of creating it.
            /// </summary>
            ArrayList lineItems;

            #endregion //Member Variables

            #region Properties

            #region Top

            internal int Top
            {
                get { return this.top; }
                set { this.top = value; }
            }
            #endregion //Top

            #region Bottom

            internal int Bottom
            {
                get { return this.bottom; }
                set { this.bottom = value; }
            }
            #endregion //Bottom

            #region TopBaseLine

            internal int TopBaseLine
            {
                get { return this.topBaseLine; }
                set { this.topBaseLine = value; }
            }
            #endregion //TopBaseLine

            #region BottomBaseLine

            internal int BottomBaseLine
            {
                get { return this.bottomBaseLine; }
                set { this.bottomBaseLine = value; }
            }
            #endregion //BottomBaseLine

            #region Right

            internal int Right
            {
                get { return this.right; }
                set { this.right = value; }
            }
            #endregion //Right

            #region LastItemWithWrapPoint

            internal int LastItemWithWrapPoint
            {
                get { return this.lastItemWithWrapPoint; }
                set { this.lastItemWithWrapPoint = value; }
            }
            #endregion //LastItemWithWrapPoint

            #region HasWrapPoint

            internal bool HasWrapPoint
            {
                get { return this.LastItemWithWrapPoint >= 0; }
            }
            #endregion //HasWrapPoint

            #region LineItems

            internal ArrayList LineItems
            {
                get
                {
                    if (null == this.lineItems)
                        this.lineItems = new ArrayList(4);

                    return this.lineItems;
                }
            }
            #endregion //LineItems

            #region LastItem

            internal LineItem LastItem
            {
                get
                {
                    int lastIndex = this.lineItems != null ? this.lineItems.Count - 1 : -1;
                    if (lastIndex < 0)
                        return null;
                    return (LineItem)this.lineItems[lastIndex];
                }
            }
            #endregion //LastItem

            #region HasLineItems

            internal bool HasLineItems { get { return this.lineItems != null && this.lineItems.Count > 0; } }
            #endregion //HasLineItems

            #endregion //Properties

            #region Methods

            /// <summary>
            /// Collapses top, bottom and both baselines to top, and resets Right to the layout's
            /// left edge. Pass clearLineItemsList false to keep items carried over from a wrap.
            /// </summary>
            internal void Initialize(int top, bool clearLineItemsList, ref PositionElementsInfo info)
            {
                this.top = this.bottom = this.topBaseLine = this.bottomBaseLine = top;
                this.right = info.layoutRect.Left;
                this.lastItemWithWrapPoint = -1;

                if (null != this.lineItems)
                {
                    if (clearLineItemsList)
                        this.lineItems.Clear();
                }
            }
            #endregion //Methods
        }

        #endregion //Nested Structures
    }
}
