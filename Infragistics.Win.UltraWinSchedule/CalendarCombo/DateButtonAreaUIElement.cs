/*
 * Lays out the calendar combo's date buttons in one row inside a strip with a solid top border,
 * creating or reusing one child element per visible button. The constructor caches the owning
 * combo, and every later member reads from it: appearance resolution, the metrics that size and
 * space the buttons, the button collection and the styling role. PositionChildElements walks the
 * collection in index order. It moves an x cursor past each placed button and hands out the extra
 * pixels from the metrics one at a time.
 */
using Infragistics.Win;



namespace Infragistics.Win.UltraWinSchedule.CalendarCombo
{
    #region DateButtonAreaUIElement

    /// <summary>
    /// UIElement for the DateButtons.
    /// </summary>
    public class DateButtonAreaUIElement : UIElement
    {
        /// <summary>
        /// Set once in the constructor and read by every other member of this element.
        /// </summary>
        private UltraCalendarCombo owningControl;

        /// <summary>
        /// UIElement for the DateButtons.
        /// </summary>
        public DateButtonAreaUIElement(UIElement parent)
            : base(parent)
        {
            // This is a direct cast, so creating this element under any control other than an
            // UltraCalendarCombo throws InvalidCastException.
            this.owningControl = (UltraCalendarCombo)this.ControlElement.UltraControl;
        }

        /// <summary>
        /// Gets the border style of the element.
        /// </summary>
        public override UIElementBorderStyle BorderStyle
        {
            get { return UIElementBorderStyle.Solid; }
        }

        /// <summary>
        /// UIElement has a top border.
        /// </summary>
        public override System.Windows.Forms.Border3DSide BorderSides
        {
            // Only the top side draws the solid border, which separates the button strip from the
            // content above it.
            get { return System.Windows.Forms.Border3DSide.Top; }
        }


        protected override void InitAppearance(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            // Appearance is resolved entirely by the combo, so appearance rules for this strip
            // belong there.
            this.owningControl.ResolveDateButtonAreaAppearance(ref appearance, ref requestedProps);
        }

        /// <summary>
        /// Positions all of the DateButtonUIElements.
        /// </summary>
        protected override void PositionChildElements()
        {
            // The previous children are kept aside so their elements can be pulled out and reused
            // below.
            UIElementsCollection oldChildElements = base.ChildElements;
            // Clearing the field lets the list be rebuilt from scratch as visible buttons are
            // added at the end of the loop.
            this.childElementsCollection = null;

            System.Drawing.Rectangle RectInsideDateButtonArea = this.RectInsideBorders;
            
            UltraCalendarCombo.ComboMetricsClass Metrics = this.owningControl.ComboMonthSizeInfo;

            // Padding is removed from both sides on each axis. For example, padding 3x2 on a
            // 200x30 area moves x by 3 and y by 2, and leaves a width of 194 and a height of 26.
            RectInsideDateButtonArea.Y += Metrics.DateButtonAreaPadding.Height;
            RectInsideDateButtonArea.Height -= Metrics.DateButtonAreaPadding.Height * 2;
            RectInsideDateButtonArea.X += Metrics.DateButtonAreaPadding.Width;
            RectInsideDateButtonArea.Width -= Metrics.DateButtonAreaPadding.Width * 2;

            // If the padding leaves no room, the method returns after the old children were set
            // aside, so no date button elements are added.
            if ( RectInsideDateButtonArea.Height == 0 || RectInsideDateButtonArea.Width == 0 )
                return;

            
            bool useExtraSpacingOnRight = Metrics.IsDateButtonAreaTooSmall;    // this is needed because of rounding errors
            int interItemSpacing = Metrics.InterButtonSpacing;

            // Only one of the two counters gets the extra pixel count. When the area is flagged
            // too small, the first N visible buttons each grow one pixel wider; otherwise they
            // each shift one pixel right. With spacing 4, width 50, start 0, two extra pixels and
            // the flag off, three buttons land at x 5, 60 and 114.
            int extraSpacingCount = useExtraSpacingOnRight ? Metrics.InterButtonSpacingExtra : 0;
            int extraSpacingCount2 = useExtraSpacingOnRight ? 0 : Metrics.InterButtonSpacingExtra;
           
            System.Drawing.Size buttonSize = Metrics.DateButtonSizeActual;

            // Collection order sets left-to-right order, and null or hidden entries take no space.
            for (int i = 0; i < owningControl.DateButtons.Count; i++)
            {
                DateButton button = owningControl.DateButtons[i];
                if ( button != null && button.Visible)
                {
                    // try to recycle an existing date button element
                    DateButtonUIElement dateButtonUIElement = ExtractExistingElement(oldChildElements, typeof(DateButtonUIElement), true) as DateButtonUIElement;

                    // If no old element is left, a new one is made; otherwise the recycled one is
                    // rebound to this button.
                    if (null == dateButtonUIElement)
                    {
                        dateButtonUIElement = new DateButtonUIElement(this, button);
                    }
                    else
                    {
                        dateButtonUIElement.Reset(button);
                    }

                    System.Drawing.Point point =
                        RectInsideDateButtonArea.Location;

                    // Each button starts interItemSpacing to the right of the cursor, which is the
                    // padded left edge for the first button and the previous right edge after
                    // that. It sits at the padded top and uses the metric size.
                    System.Drawing.Rectangle rect =
                        new System.Drawing.Rectangle(point.X + interItemSpacing, RectInsideDateButtonArea.Location.Y, buttonSize.Width, buttonSize.Height);
                    
                    if (useExtraSpacingOnRight && extraSpacingCount > 0)
                    {
                        rect.Width += 1;
                        extraSpacingCount--;
                    }
                    else if (!useExtraSpacingOnRight && extraSpacingCount2 > 0)
                    {
                        rect.X += 1;
                        extraSpacingCount2--;
                    }

                    dateButtonUIElement.Rect = rect;

                    // The cursor moves from the adjusted rectangle, so an extra pixel of width or
                    // shift pushes every later button along too.
                    RectInsideDateButtonArea.X = rect.Right;
                    
                    // Enabled is recomputed by the combo on every layout pass, so a recycled
                    // element never keeps the state of a different button.
                    dateButtonUIElement.Enabled = this.owningControl.IsDateButtonEnabled(button);

                    this.ChildElements.Add(dateButtonUIElement);
                }
            }
        }

        /// <summary>
        /// Gets the default UI role.
        /// </summary>
        public override AppStyling.UIRole UIRole
        {
            get
            {
                UltraCalendarCombo combo = this.owningControl;
                UltraCalendarComboRole comboDateButtonAreaRole = combo.ComponentRole as UltraCalendarComboRole;

                // This assumes the combo's ComponentRole is an UltraCalendarComboRole; the as cast
                // gives null for any other role type.
                return comboDateButtonAreaRole.GetRole(CalendarComboApplicationStylingRole.CalendarComboDateButtonArea);
            }
        }
    }

    #endregion DateButtonAreaUIElement
}
