/*
 * Provides the elements used by the formatted link editor: a red caret that ignores input, a
 * transparent element that paints no background, and a scrollable area. The scrollable area hosts
 * one client element inside a clipping container and adds scroll bars when the client is larger
 * than the available space. Scrolling only moves the client's rectangle relative to the container.
 * PositionChildElements decides which bars show, ResetScrollbarValues sets their ranges from the
 * client and container sizes, and the Scroll overloads turn bar values or directional nudges into
 * offsets. Flags block re-entry during layout and scrolling.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win.UltraWinScrollBar;
using Infragistics.Win.FormattedLinkLabel;

namespace Infragistics.Win.FormattedLinkLabel
{
	/// <summary>
	/// INTERNAL CLASS: Used to render the caret on top of an existing TransparentUIElement.
	/// </summary>
    internal class CaretUIElement : UIElement
    {
        #region Constructor
        public CaretUIElement(UIElement parent)
            :
            base(parent)
        { }
        #endregion //Constructor

        #region InitAppearance
        // since this is not a child element of a FormattedLinkEditorElement
        // derived element, we need to init the back color for the focused element
        protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags flags)
        {
			// The back color is always red; the appearance flags are left untouched.
			appData.BackColor = Color.Red;
		}
		#endregion //InitAppearance

		#region WantsInputNotification
        // since this is not a child element of a FormattedLinkEditorElement 
        // derived element, we need to prevent it from getting any
        // notification (so it won't interfere with the mouse 
        // tracking done by the base element)
        protected override bool WantsInputNotification(UIElementInputType inputType, Point point)
        {
            // Returns false for every input type and point.
            return false;
        }
        #endregion //WantsInputNotification
    }

	/// <summary>
	/// INTERNAL CLASS: Used to draw a transparent region in the FormattedLinkEditor. This doesn't draw a background image, or background color
	/// </summary>
	public class TransparetUIElement : UIElement
    {
        #region Base Class Overrides

        #region DrawBackColor

        /// <summary>
        /// Painting no back color or background image lets whatever lies beneath show through.
        /// </summary>
        protected override void DrawBackColor( ref UIElementDrawParams drawParams )
        {
        }

        #endregion DrawBackColor

        #region DrawImageBackground

        protected override void DrawImageBackground( ref UIElementDrawParams drawParams )
        {
        }

        #endregion DrawImageBackground

        #endregion Base Class Overrides

        #region Constructor

        public TransparetUIElement( UIElement parent ) : base( parent )
		{
		}
		#endregion //Constructor
	}

	/// <summary>
	/// INTERNAL CLASS: Used to handle the scrolling of a client area for the FormattedLinkEditor. 
	/// </summary>
	public class ScrollableAreaUIElement : TransparetUIElement
	{
        #region Member Variables
        /// <summary>
        /// The clipping child that holds the client element. It is created on first use and is
        /// always the first child.
        /// </summary>
        private ContainerElement containerElem;
        /// <summary>
        /// The content element, sized to the full content. Its offset from the container's origin
        /// encodes the current scroll position.
        /// </summary>
        private UIElement clientElem;
        /// <summary>
        /// Created on first access, when their Scroll handlers are attached; OnDispose detaches and
        /// disposes them.
        /// </summary>
        private ScrollBarInfo horizontalScrollBarInfo, verticalScrollBarInfo;
		/// <summary>
		/// Created the first time each bar is needed and reused by later layouts.
		/// </summary>
		private ScrollBarUIElement horizontalScrollBarElem, verticalScrollBarElem;
		/// <summary>
		/// Blocks re-entry into PositionChildElements while a layout is in progress.
		/// </summary>
		private bool inPositionChildElements = false;
        /// <summary>
        /// Blocks nested Scroll calls while the offset and bar values are being updated.
        /// </summary>
        private bool inScroll = false;
        #endregion //Member Variables

        #region Constructor
        internal ScrollableAreaUIElement(UIElement parent)
            : base(parent)
        { }
        #endregion //Constructor

        #region Properties

        #region Public Properties

        #region ClientContainerElem

        internal ContainerElement ClientContainerElem
        {
            get
            {
                if (null == this.containerElem)
                    this.containerElem = new ContainerElement(this);

                return this.containerElem;
            }
        }
        #endregion //ClientContainerElem
        
        #region ClientElem

        /// <summary>
        /// Returns or sets the child client element.
        /// </summary>
        public UIElement ClientElem
        {
            get { return this.clientElem; }
            set
            {
                // Marks the children dirty so that layout runs again with the new client.
                if (this.clientElem != value)
                {
                    this.clientElem = value;
                    this.DirtyChildElements();
                }
            }
        }
        #endregion //ClientElem
        
        #endregion //Public Properties
        
        #region Private/Internal

        #region HorizontalScrollBarInfo

        private ScrollBarInfo HorizontalScrollBarInfo
        {
            get
            {
                if (null == this.horizontalScrollBarInfo)
                {
                    this.horizontalScrollBarInfo = new ScrollBarInfo(this.Control, Orientation.Horizontal, null);
                    this.horizontalScrollBarInfo.Scroll += new ScrollEventHandler(this.OnHorizontalScrollbarScrolled);
                }

                return this.horizontalScrollBarInfo;
            }
        }
        #endregion //HorizontalScrollBarInfo

        #region VerticalScrollBarInfo

        private ScrollBarInfo VerticalScrollBarInfo
        {
            get
            {
                if (null == this.verticalScrollBarInfo)
                {
                    this.verticalScrollBarInfo = new ScrollBarInfo(this.Control, Orientation.Vertical, null);
                    this.verticalScrollBarInfo.Scroll += new ScrollEventHandler(this.OnVerticalScrollbarScrolled);
                }

                return this.verticalScrollBarInfo;
            }
        }
        #endregion //VerticalScrollBarInfo
        #endregion //Private/Internal

        #endregion //Properties

        #region Methods

        #region Private/Internal

        #region Scroll

        /// <summary>
        /// Passing int.MinValue leaves that axis unchanged. A bar value is how far the client's
        /// origin sits left of or above the container's. For example, with container X 10 and value
        /// 30, the client X becomes -20.
        /// </summary>
        private void Scroll(int horizScrollbarValue, int vertScrollbarValue)
        {
            if (null == this.clientElem || this.inScroll)
                return;

            this.inScroll = true;
            try
            {
                Rectangle containerRect = this.ClientContainerElem.Rect;
                Rectangle clientRect = this.clientElem.Rect;

                if (horizScrollbarValue != int.MinValue)
                    clientRect.X = containerRect.X - horizScrollbarValue;

                if (vertScrollbarValue != int.MinValue)
                    clientRect.Y = containerRect.Y - vertScrollbarValue;

                // Pulls content back so no empty gap shows past its right or bottom edge. Content
                // smaller than the container stays at the container's origin.
                if (clientRect.Right < containerRect.Right)
                    clientRect.X = Math.Min(containerRect.X, clientRect.X + containerRect.Right - clientRect.Right);

                // Vertical version of the clamp. With the container spanning Y 0 to 100 and a
                // client 60 high at Y -20, the client bottom is 40, so Y becomes Min(0, -20+60) =
                // 0 and short content sits at the top.
                if (clientRect.Bottom < containerRect.Bottom)
                    clientRect.Y = Math.Min(containerRect.Y, clientRect.Y + containerRect.Bottom - clientRect.Bottom);

                Rectangle oldClientRect = this.clientElem.Rect;
                // Shifts the element by the difference from its current position rather than
                // setting its rectangle.
                this.clientElem.Offset(clientRect.X - oldClientRect.X, clientRect.Y - oldClientRect.Y);

                // Brings the bar ranges and values back in line with the new position.
                this.ResetScrollbarValues();
            }
            finally
            {
                this.inScroll = false;
            }
        }
        #endregion //Scroll
        
        #endregion //Private/Internal

        #region Public Methods

        #region ScrollClientPointIntoView

        /// <summary>
        /// Scrolls by the least amount that brings the point inside the container. With the
        /// container spanning X 0 to 100, the client at X -20 and the point at X 130, the value
        /// goes from 20 to 50, moving the content 30 left.
        /// </summary>
        public void ScrollClientPointIntoView(Point pointToScrollIntoView)
        {
            if (null == this.clientElem)
                return;

            Rectangle containerRect = this.ClientContainerElem.Rect;
            if (containerRect.Contains(pointToScrollIntoView))
                return;

            Rectangle clientRect = this.clientElem.Rect;
            int horizScrollbarValue = containerRect.X - clientRect.X;
            int vertScrollbarValue = containerRect.Y - clientRect.Y;

            if (pointToScrollIntoView.X < containerRect.X)
                horizScrollbarValue -= containerRect.X - pointToScrollIntoView.X;
            else if (pointToScrollIntoView.X > containerRect.Right)
                horizScrollbarValue += pointToScrollIntoView.X - containerRect.Right;

            if (pointToScrollIntoView.Y < containerRect.Y)
                vertScrollbarValue -= containerRect.Y - pointToScrollIntoView.Y;
            else if (pointToScrollIntoView.Y > containerRect.Bottom)
                vertScrollbarValue += pointToScrollIntoView.Y - containerRect.Bottom;

            this.Scroll(horizScrollbarValue, vertScrollbarValue);
        }

        /// <summary>
        /// Brings the bottom-right corner in first, then the top-left, so the top-left adjustment
        /// is applied last.
        /// </summary>
        public void ScrollClientRect(Rectangle rectToScrollIntoView)
        {
            this.ScrollClientPointIntoView(new Point(rectToScrollIntoView.Right, rectToScrollIntoView.Bottom));
            this.ScrollClientPointIntoView(rectToScrollIntoView.Location);
        }
        #endregion //ScrollClientPointIntoView
        
        #endregion //Public Methods

        #region EventHandlers

        #region OnHorizontalScrollbarScrolled

        /// <summary>
        /// e is null when the directional Scroll has already set Value, so the value is read back
        /// from the bar.
        /// </summary>
        private void OnHorizontalScrollbarScrolled(object sender, ScrollEventArgs e)
        {
            int horizScrollbarValue;
            if (null != e)
                horizScrollbarValue = e.NewValue;
            else
                horizScrollbarValue = this.HorizontalScrollBarInfo.Value;

            this.Scroll(horizScrollbarValue, int.MinValue);
        }
        #endregion //OnHorizontalScrollbarScrolled

        #region OnVerticalScrollbarScrolled

        private void OnVerticalScrollbarScrolled(object sender, ScrollEventArgs e)
        {
            int vertScrollbarValue;
            if (null != e)
                vertScrollbarValue = e.NewValue;
            else
                vertScrollbarValue = this.VerticalScrollBarInfo.Value;

            this.Scroll(int.MinValue, vertScrollbarValue);
        }
        #endregion //OnVerticalScrollbarScrolled
        
        #endregion //EventHandlers

        #endregion //Methods

        #region Nested Classes

        #region ContainerElement

        /// <summary>
        /// INTERNAL CLASS: Used to handle the scrolling of a client area.
        /// </summary>
        public class ContainerElement : TransparetUIElement
        {
            private UIElement clientElem;

            public ContainerElement(ScrollableAreaUIElement parent)
                : base(parent)
            { }

            public void Initialize(UIElement clientElem)
            {
                this.clientElem = clientElem;
            }
            
            /// <summary>
            /// Rebuilds the single child without touching the client's rectangle, so the scroll
            /// offset survives layout.
            /// </summary>
            protected override void PositionChildElements()
            {
                this.ChildElements.Clear();
                this.ChildElements.Add(this.clientElem);
            }

            /// <summary>
            /// Clipping hides the parts of the offset client that fall outside the container.
            /// </summary>
            protected override bool ClipChildren
            {
                get { return true; }
            }
        }
        #endregion //ContainerElement

        #endregion //Nested Classes
        
        #region ScrollbarPositioningInfo

        #region ScrollDirection

        /// <summary>
        /// The direction of the scrolling action.
        /// </summary>
        internal enum ScrollDirection { Left, Right, Above, Below }
        #endregion // ScrollDirection

        #region Methods

        #region Scroll

        /// <summary>
        /// scrollFactor is clamped to [0, 1] and picks a step between SmallChange and LargeChange.
        /// With SmallChange 10, LargeChange 100 and factor 0.5, the step is 10 + 0.5*90 = 55. The
        /// result is kept within Minimum and Maximum - LargeChange. Does nothing if that bar was
        /// never created.
        /// </summary>
        internal void Scroll(ScrollDirection direction, double scrollFactor)
        {
            if (scrollFactor < 0)
                scrollFactor = 0;
            else if (scrollFactor > 1)
                scrollFactor = 1;

            ScrollBarInfo scrollBarInfo = null;
            if (ScrollDirection.Left == direction || ScrollDirection.Right == direction)
                scrollBarInfo = this.horizontalScrollBarInfo;
            else if (ScrollDirection.Above == direction || ScrollDirection.Below == direction)
                scrollBarInfo = this.verticalScrollBarInfo;

            if (null == scrollBarInfo)
                return;

            int minValue = scrollBarInfo.Minimum;
            int maxValue = scrollBarInfo.Maximum - scrollBarInfo.LargeChange;
            int delta = (int)(scrollBarInfo.SmallChange + scrollFactor * (scrollBarInfo.LargeChange - scrollBarInfo.SmallChange));
            int newValue = scrollBarInfo.Value;

            newValue += (ScrollDirection.Above == direction || ScrollDirection.Left == direction) ? -delta : delta;
            newValue = Math.Min(maxValue, Math.Max(minValue, newValue));
            scrollBarInfo.Value = newValue;

            // Calls the handler with null arguments so that it applies the bar's new Value to the
            // client.
            if (scrollBarInfo == this.horizontalScrollBarInfo)
                this.OnHorizontalScrollbarScrolled(null, null);
            else if (scrollBarInfo == this.verticalScrollBarInfo)
                this.OnVerticalScrollbarScrolled(null, null);
        }
        #endregion // Scroll

        #region ChangeClientElemSize

        /// <summary>
        /// Relays out only when the size actually changes. ClientElem must be set.
        /// </summary>
        public void ChangeClientElemSize(Size newSize)
        {
            Rectangle clientRect = this.ClientElem.Rect;
            if (clientRect.Size != newSize)
            {
                clientRect.Size = newSize;
                this.ClientElem.Rect = clientRect;

                this.PositionChildElements();
            }
        }
        #endregion // ChangeClientElemSize

        #region IsScrollbarShown
        /// <summary>
        /// Checks the current children for a bar element whose ScrollBarInfo context is this area's
        /// bar on that axis, so it reflects only the most recent layout.
        /// </summary>
        internal bool IsScrollbarShown(bool horizontal)
        {
            if (this.childElementsCollection != null)
            {
                for (int i = 0; i < this.childElementsCollection.Count; i++)
                {
                    ScrollBarUIElement scrollBarUIElement = childElementsCollection[i] as ScrollBarUIElement;
                    if (scrollBarUIElement != null)
                    {
                        ScrollBarInfo scrollbarInfo = (ScrollBarInfo)scrollBarUIElement.GetContext(typeof(ScrollBarInfo), true);
                        if (scrollbarInfo != null)
                        {
                            if (horizontal)
                            {
                                if (this.horizontalScrollBarInfo == scrollbarInfo)
                                    return true;
                            }
                            else
                            {
                                if (this.verticalScrollBarInfo == scrollbarInfo)
                                    return true;
                            }
                        }
                    }
                }
            }

            return false;
        }
        #endregion // IsScrollbarShown

        #region ResetScrollbarValues

        /// <summary>
        /// Maximum becomes the content size, LargeChange the container extent (at least 10) and
        /// SmallChange a tenth of that (at least 1). For example, with content 500 high and a
        /// container 120 high, Maximum is 500, LargeChange 120 and SmallChange 12, and when the
        /// maximum changes the value is capped at 381.
        /// </summary>
        internal void ResetScrollbarValues()
        {
            if (null == this.clientElem)
                return;

            Rectangle containerRect = this.ClientContainerElem.Rect;
            Size newSize = this.clientElem.Rect.Size;

            // See if we need to adjust the vertical scrollbar
            //
            if (this.IsScrollbarShown(false))
            {
                this.VerticalScrollBarInfo.Minimum = 0;

                int calcVal = newSize.Height;
                if (this.VerticalScrollBarInfo.Value > calcVal)
                    this.VerticalScrollBarInfo.Value = calcVal;

                int largeChange = Math.Max(10, containerRect.Height);
                if (this.VerticalScrollBarInfo.Maximum != calcVal)
                {
                    this.VerticalScrollBarInfo.Maximum = calcVal;

                    calcVal = calcVal + 1 - largeChange;	// Added 1 because max is exclusive
                    if (this.VerticalScrollBarInfo.Value > calcVal)
                        this.VerticalScrollBarInfo.Value = calcVal;
                }
                this.VerticalScrollBarInfo.LargeChange = largeChange;
                this.VerticalScrollBarInfo.SmallChange = Math.Max(1, this.VerticalScrollBarInfo.LargeChange / 10);
            }

            // See if we need to adjust the horizontal scrollbar
            //
            if (this.IsScrollbarShown(true))
            {
                this.HorizontalScrollBarInfo.Minimum = 0;

                int calcVal = newSize.Width;
                if (this.HorizontalScrollBarInfo.Value > calcVal)
                    this.HorizontalScrollBarInfo.Value = calcVal;

                int largeChange = Math.Max(10, containerRect.Width);
                if (this.HorizontalScrollBarInfo.Maximum != calcVal)
                {
                    this.HorizontalScrollBarInfo.Maximum = calcVal;

                    calcVal = calcVal + 1 - largeChange;	// Added 1 because max is exclusive
                    if (this.HorizontalScrollBarInfo.Value > calcVal)
                        this.HorizontalScrollBarInfo.Value = calcVal;
                }
                this.HorizontalScrollBarInfo.LargeChange = largeChange;
                this.HorizontalScrollBarInfo.SmallChange = Math.Max(1, this.HorizontalScrollBarInfo.LargeChange / 10);
            }
        }
        #endregion // ResetScrollbarValues

        #region PositionChildElements

        /// <summary>
        /// Children are added in a fixed order: the container always, then any vertical bar,
        /// horizontal bar and corner. With no client element, only the container is added.
        /// </summary>
        protected override void PositionChildElements()
        {
            if (this.inPositionChildElements)
                return;

            this.inPositionChildElements = true;
            try
            {
                this.ChildElements.Clear();
                this.ChildElements.Add(this.ClientContainerElem);

                if (null == this.clientElem)
                    return;

                Rectangle rect = this.RectInsideBorders;
                Rectangle clientElemRect = null != this.clientElem ? this.clientElem.Rect : Rectangle.Empty;
                Size size = clientElemRect.Size;
                int scrollbarSize;

                int scrollbarWidth = SystemInformation.VerticalScrollBarWidth;
                int scrollbarHeight = SystemInformation.HorizontalScrollBarHeight;

                bool displayVScroll = false;
                bool displayHScroll = false;
                // Bars are considered only when the content exceeds the area on some axis. Each
                // axis then compares against the area minus one bar thickness. For example, with
                // an area of 200x100, 17-pixel bars and a 190x150 client, the width check is 190 >
                // 183 and the height check is 150 > 83, so both bars show.
                if (size.Width > rect.Width || size.Height > rect.Height)
                {
                    displayHScroll = size.Width > rect.Width - scrollbarWidth;
                    displayVScroll = size.Height > rect.Height - scrollbarHeight;
                }

                scrollbarSize = displayVScroll ? scrollbarWidth : 0;
                int clientWidthAdj = scrollbarSize;

                scrollbarSize = displayHScroll ? scrollbarHeight : 0;
                int clientHeightAdj = scrollbarSize;

                if (displayVScroll)
                {
                    if (null == this.verticalScrollBarElem)
                        this.verticalScrollBarElem = new ScrollBarUIElement(this, VerticalScrollBarInfo);

                    Rectangle scrollbarRect = rect;

                    // The vertical bar runs down the right edge, shortened by the horizontal bar's
                    // height when both show.
                    scrollbarRect.X = rect.Right - scrollbarWidth;
                    scrollbarRect.Width = scrollbarWidth;
                    scrollbarRect.Height -= clientHeightAdj;

                    this.verticalScrollBarElem.Rect = scrollbarRect;
                    this.ChildElements.Add(this.verticalScrollBarElem);
                }
                if (displayHScroll)
                {
                    if (null == this.horizontalScrollBarElem)
                        this.horizontalScrollBarElem = new ScrollBarUIElement(this, HorizontalScrollBarInfo);

                    Rectangle scrollbarRect = rect;

                    // The horizontal bar runs along the bottom edge, shortened by the vertical
                    // bar's width when both show.
                    scrollbarRect.Y = rect.Bottom - scrollbarHeight;
                    scrollbarRect.Height = scrollbarHeight;
                    scrollbarRect.Width -= clientWidthAdj;

                    this.horizontalScrollBarElem.Rect = scrollbarRect;
                    this.ChildElements.Add(this.horizontalScrollBarElem);
                }
                this.ClientContainerElem.Initialize(clientElem);
                // The container gets whatever area the bars leave.
                this.ClientContainerElem.Rect = new Rectangle(rect.X, rect.Y,
                    rect.Width - clientWidthAdj,
                    rect.Height - clientHeightAdj);

                // check this case because we need to fill the right bottom corner
                // with something when both scroll bars are shown
                //
                if (displayVScroll)
                {
                    if (displayHScroll)
                    {
                        // The corner element is created anew on each layout that shows both bars.
                        UIElement corner = new UIElement(this);
                        corner.Rect = new Rectangle(rect.Right - clientWidthAdj, rect.Bottom - clientHeightAdj,
                            clientWidthAdj, clientHeightAdj);

                        this.ChildElements.Add(corner);
                    }
                }

                //reset the scrollbar values..
                this.ResetScrollbarValues();
            }
            finally
            {
                this.inPositionChildElements = false;
            }
        }
        #endregion //PositionChildElements

        #region OnDispose
        /// <summary>
        /// Handlers are detached before the infos are disposed. The new delegates match the
        /// attached ones because delegate equality compares target and method.
        /// </summary>
        protected override void OnDispose()
        {
            if (null != this.verticalScrollBarInfo)
            {
                this.verticalScrollBarInfo.Scroll -= new ScrollEventHandler(this.OnVerticalScrollbarScrolled);

                this.verticalScrollBarInfo.Dispose();
                this.verticalScrollBarInfo = null;
            }

            if (null != this.horizontalScrollBarInfo)
            {
                this.horizontalScrollBarInfo.Scroll -= new ScrollEventHandler(this.OnHorizontalScrollbarScrolled);

                this.horizontalScrollBarInfo.Dispose();
                this.horizontalScrollBarInfo = null;
            }

            base.OnDispose();
        }
        #endregion //OnDispose

        #endregion //Methods

        #endregion //ScrollbarPositioningInfo
    }
}
