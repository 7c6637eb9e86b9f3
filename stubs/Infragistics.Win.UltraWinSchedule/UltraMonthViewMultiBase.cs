// Plain stand-in for part of the Infragistics.Win.UltraWinSchedule library, which can't be had: the
// base of the controls that show whole months side by side (the calendar combo's drop-down). It keeps
// the months in view (VisibleMonths, a grid of MonthDimensions from FirstMonth on), scrolls them a
// month at a time within the calendar's MinDate..MaxDate, and sizes their parts (MonthSizeInfo). Its
// element tree: a month area with a MonthUIElement (the piece's own) for each visible month, whose
// header and day area hold the weeks and days.

using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win.AppStyling;
using Infragistics.Win.UltraWinSchedule.MonthViewMulti;

namespace Infragistics.Win.UltraWinSchedule
{
    public abstract class UltraMonthViewMultiBase : UltraScheduleControlBase
    {
        private DateTime firstMonth = new DateTime(DateTime.Today.Year, DateTime.Today.Month, 1);
        /// <summary>
        /// The grid is fixed at one month by one here, since nothing in this stub sets this field,
        /// whereas the library's multi-month control takes its grid of months from its
        /// MonthDimensions setting.
        /// </summary>
        private Size monthDimensions = new Size(1, 1);
        private bool monthHeadersVisible = true;
        private bool scrollButtonsVisible = true;
        private bool placeHoldersVisible = true;
        private UIElementButtonStyle buttonStyle = UIElementButtonStyle.Default;
        private int metricsVersion;
        private VisibleMonths visibleMonths;
        private MetricInfo monthSizeInfo;

        // The first month in view.
        public DateTime FirstMonth
        {
            get { return firstMonth; }
            set
            {
                firstMonth = new DateTime(value.Year, value.Month, 1);
                visibleMonths = null;
                DirtyControlChildElements(true);
            }
        }

        public Size MonthDimensionsResolved
        {
            get { return monthDimensions; }
        }

        public bool MonthHeadersVisible
        {
            get { return monthHeadersVisible; }
            set { monthHeadersVisible = value; metricsVersion++; DirtyControlChildElements(true); }
        }

        public bool ScrollButtonsVisible
        {
            get { return scrollButtonsVisible; }
            set { scrollButtonsVisible = value; DirtyControlChildElements(true); }
        }

        // Whether the days of the months before and after are shown to fill the weeks.
        public bool PlaceHoldersVisible
        {
            get { return placeHoldersVisible; }
            set { placeHoldersVisible = value; metricsVersion++; DirtyControlChildElements(true); }
        }

        public UIElementButtonStyle ButtonStyle
        {
            get { return buttonStyle; }
            set { buttonStyle = value; DirtyControlChildElements(true); }
        }

        // Changes whenever the sizes of the months' parts change.
        public int MetricsVersion
        {
            get { return metricsVersion; }
        }

        public VisibleMonths VisibleMonths
        {
            get
            {
                if (visibleMonths == null)
                    visibleMonths = new VisibleMonths(this);
                return visibleMonths;
            }
        }

        public MetricInfo MonthSizeInfo
        {
            get
            {
                if (monthSizeInfo == null || monthSizeInfo.Version != metricsVersion)
                    monthSizeInfo = new MetricInfo(this, metricsVersion);
                return monthSizeInfo;
            }
        }

        protected override void OnFontChanged(EventArgs e)
        {
            metricsVersion++;
            base.OnFontChanged(e);
        }

        protected override void OnCalendarInfoChanged(object sender, CalendarInfoChangedEventArgs args)
        {
            visibleMonths = null;
            DirtyControlChildElements(true);
        }

        public static UltraMonthViewMultiBase GetMonthViewMultiBase(Control control)
        {
            return control as UltraMonthViewMultiBase;
        }

        // The element that holds the months.
        public virtual UIElement CalendarControlUIElement()
        {
            return ControlUIElement;
        }

        // False when a scroll that way would show a month beyond the calendar's MinDate or MaxDate.
        public bool CanScroll(ScrollButton direction)
        {
            UltraCalendarInfo info = CalendarInfo;
            if (direction == ScrollButton.Left || direction == ScrollButton.Up)
                return firstMonth > new DateTime(info.MinDate.Year, info.MinDate.Month, 1);
            DateTime lastMonth = firstMonth.AddMonths(monthDimensions.Width * monthDimensions.Height - 1);
            return lastMonth < new DateTime(info.MaxDate.Year, info.MaxDate.Month, 1);
        }

        public void ScrollMonths(ScrollButton direction)
        {
            if (!CanScroll(direction))
                return;
            FirstMonth = firstMonth.AddMonths(direction == ScrollButton.Left || direction == ScrollButton.Up ? -1 : 1);
        }

        // Selects an item as a click with Shift (extend) or Ctrl (add) would.
        public bool SelectItem(ISelectableItem item, bool extend, bool add)
        {
            ISelectionStrategy strategy = ((ISelectionManager)this).GetSelectionStrategy(item);
            return strategy != null && strategy.ProcessKeyBoardItem(item, extend, add, add);
        }

        public void ResolveScrollButtonAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            ResolveControlAppearanceHelper(ref appData, ref requestedProps, ComponentRole);
        }

        // A month's appearance: the calendar look's day appearance, then the control's colours.
        public void ResolveCalendarAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            if (CalendarLook.HasDayAppearance)
                CalendarLook.DayAppearance.MergeData(ref appData, ref requestedProps);
            if ((requestedProps & AppearancePropFlags.BackColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.BackColor))
            {
                appData.BackColor = SystemColors.Window;
                requestedProps &= ~AppearancePropFlags.BackColor;
            }
            ResolveControlAppearanceHelper(ref appData, ref requestedProps, ComponentRole);
        }

        // The accessible object of an element of the control.
        internal AccessibleObject CreateAccessibilityInstance(object relatedObject)
        {
            UIElement element = relatedObject as UIElement;
            if (element is MonthUIElement)
                return new MonthUIElement.MonthAccessibleObject((MonthUIElement)element).AccessibleObject;
            if (element is MonthScrollButtonUIElement)
                return new MonthScrollButtonUIElement.MonthScrollButtonAccessibleObject((MonthScrollButtonUIElement)element).AccessibleObject;
            return element != null ? new UIElementAccessibleObject(element, AccessibleRole.Client, null).AccessibleObject : null;
        }

        private MonthScrollButtonUIElement FindScrollButton(ScrollButton direction)
        {
            UIElement element = ControlUIElement.GetDescendant(typeof(MonthScrollButtonUIElement), direction);
            return element as MonthScrollButtonUIElement;
        }

        public AccessibleObject GetMonthScrollButtonAccessibleObject(ScrollButton direction)
        {
            MonthScrollButtonUIElement button = FindScrollButton(direction);
            return button != null ? button.AccessibilityInstance : null;
        }

        public AccessibleObject LeftMonthScrollButtonAccessibleObject
        {
            get { return GetMonthScrollButtonAccessibleObject(ScrollButton.Left); }
        }

        public AccessibleObject RightMonthScrollButtonAccessibleObject
        {
            get { return GetMonthScrollButtonAccessibleObject(ScrollButton.Right); }
        }

        // What comes before the left scroll button: the control itself.
        public AccessibleObject GetScrollButtonPreviousAccessibleObject()
        {
            return AccessibilityObject;
        }

        // What comes after the last month, and under the bottom row: the control's next sibling.
        public AccessibleObject GetMonthNextAccessibleObject()
        {
            return AccessibilityObject.Navigate(AccessibleNavigation.Next);
        }

        public AccessibleObject GetMonthDownAccessibleObject()
        {
            return AccessibilityObject.Navigate(AccessibleNavigation.Down);
        }

        /// <summary>The sizes of a month's parts in the control's font.</summary>
        public class MetricInfo
        {
            private readonly int version;
            private readonly Size daySize;
            private readonly Size monthHeaderSize;
            private readonly Size dayOfWeekHeaderSize;

            internal MetricInfo(UltraMonthViewMultiBase control, int version)
            {
                this.version = version;
                Size text = control.MeasureString("30", control);
                daySize = new Size(text.Width + 6, text.Height + 2);
                monthHeaderSize = control.MonthHeadersVisible ? new Size(daySize.Width * 7, text.Height + 6) : Size.Empty;
                dayOfWeekHeaderSize = new Size(daySize.Width * 7, text.Height + 2);
            }

            internal int Version
            {
                get { return version; }
            }

            public Size DaySize
            {
                get { return daySize; }
            }

            public Size MonthHeaderSize
            {
                get { return monthHeaderSize; }
            }

            public Size DayOfWeekHeaderSize
            {
                get { return dayOfWeekHeaderSize; }
            }

            // A month: its header, the day-of-week header and six weeks of days.
            public Size MonthSize
            {
                get { return new Size(daySize.Width * 7 + 4, monthHeaderSize.Height + dayOfWeekHeaderSize.Height + daySize.Height * 6 + 4); }
            }
        }
    }

    /// <summary>A month in view: where it sits in the grid, its weeks, and which days of the months beside it show.</summary>
    public class VisibleMonth
    {
        private readonly UltraMonthViewMultiBase control;
        private readonly Month month;
        private readonly int index;
        private readonly int row;
        private readonly int col;

        internal VisibleMonth(UltraMonthViewMultiBase control, Month month, int index, int row, int col)
        {
            this.control = control;
            this.month = month;
            this.index = index;
            this.row = row;
            this.col = col;
        }

        public Month Month
        {
            get { return month; }
        }

        public int Index
        {
            get { return index; }
        }

        public int Row
        {
            get { return row; }
        }

        public int Col
        {
            get { return col; }
        }

        // The first month shows the days before it, the last the days after it, when place holders are shown.
        public bool ShowsLeadingDays
        {
            get { return control.PlaceHoldersVisible && index == 0; }
        }

        public bool ShowsTrailingDays
        {
            get { return control.PlaceHoldersVisible && index == control.VisibleMonths.Count - 1; }
        }

        // Each month has its own row of day-of-week names.
        public bool HasDayOfWeekHeader
        {
            get { return true; }
        }

        // The weeks that hold a day of the month.
        public Week[] Weeks
        {
            get
            {
                ArrayList weeks = new ArrayList();
                UltraCalendarInfo info = control.CalendarInfo;
                DateTime first = new DateTime(month.Year.YearNumber, month.MonthNumber, 1);
                for (DateTime date = first; date.Month == month.MonthNumber; date = date.AddDays(1))
                {
                    Week week = info.GetWeek(date);
                    if (!weeks.Contains(week))
                        weeks.Add(week);
                }
                return (Week[])weeks.ToArray(typeof(Week));
            }
        }

        public bool Contains(DateTime date)
        {
            return date.Year == month.Year.YearNumber && date.Month == month.MonthNumber;
        }

        public AccessibleObject AccessibilityObject
        {
            get
            {
                UIElement element = control.CalendarControlUIElement().GetDescendant(typeof(MonthUIElement), this);
                return element != null ? element.AccessibilityInstance : null;
            }
        }
    }

    /// <summary>The months in view, by index or by row and column.</summary>
    public class VisibleMonths : IEnumerable
    {
        private readonly VisibleMonth[] months;
        private readonly int columns;

        internal VisibleMonths(UltraMonthViewMultiBase control)
        {
            Size dimensions = control.MonthDimensionsResolved;
            columns = dimensions.Width;
            months = new VisibleMonth[dimensions.Width * dimensions.Height];
            for (int i = 0; i < months.Length; i++)
            {
                DateTime date = control.FirstMonth.AddMonths(i);
                months[i] = new VisibleMonth(control, new Month(control.CalendarInfo, date.Year, date.Month), i, i / columns, i % columns);
            }
        }

        public int Count
        {
            get { return months.Length; }
        }

        public VisibleMonth this[int index]
        {
            get { return months[index]; }
        }

        public VisibleMonth this[int row, int col]
        {
            get { return months[row * columns + col]; }
        }

        public IEnumerator GetEnumerator()
        {
            return months.GetEnumerator();
        }
    }

    /// <summary>The list of months that pops up over a month header, each an item to pick.</summary>
    public class UltraMonthPopupControl : Control, IUIElementTextProvider
    {
        private readonly UltraMonthViewMultiBase monthViewMulti;
        private readonly DateTime firstMonth;

        public UltraMonthPopupControl(UltraMonthViewMultiBase monthViewMulti, DateTime firstMonth)
        {
            this.monthViewMulti = monthViewMulti;
            this.firstMonth = firstMonth;
        }

        public UltraMonthViewMultiBase MonthViewMulti
        {
            get { return monthViewMulti; }
        }

        // The month and year of the item.
        string IUIElementTextProvider.GetText(DependentTextUIElement element)
        {
            MonthPopupItemUIElement item = element as MonthPopupItemUIElement;
            DateTime month = firstMonth.AddMonths(item != null ? item.Index : 0);
            return month.ToString("MMMM yyyy", CultureInfo.CurrentCulture);
        }

        // The item under the mouse is drawn in the highlight colours.
        void IUIElementTextProvider.AdjustAppearance(DependentTextUIElement element, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            MonthPopupItemUIElement item = element as MonthPopupItemUIElement;
            if (item == null || !item.IsMouseOver)
                return;
            if ((requestedProps & AppearancePropFlags.BackColor) != 0)
            {
                appData.BackColor = SystemColors.Highlight;
                requestedProps &= ~AppearancePropFlags.BackColor;
            }
            if ((requestedProps & AppearancePropFlags.ForeColor) != 0)
            {
                appData.ForeColor = SystemColors.HighlightText;
                requestedProps &= ~AppearancePropFlags.ForeColor;
            }
        }
    }
}

namespace Infragistics.Win.UltraWinSchedule.MonthViewMulti
{
    /// <summary>The months of a multi-month control, in the grid of its month dimensions.</summary>
    public class MonthAreaUIElement : UIElement
    {
        public MonthAreaUIElement(UIElement parent) : base(parent)
        {
        }

        public override UIElementBorderStyle BorderStyle
        {
            get { return UIElementBorderStyle.None; }
        }

        protected override void PositionChildElements()
        {
            UIElementsCollection old = childElementsCollection;
            childElementsCollection = null;
            UltraMonthViewMultiBase control = (UltraMonthViewMultiBase)ControlElement.UltraControl;
            Size monthSize = control.MonthSizeInfo.MonthSize;
            Rectangle rect = RectInsideBorders;
            foreach (VisibleMonth visibleMonth in control.VisibleMonths)
            {
                MonthUIElement month = null;
                if (old != null)
                {
                    foreach (UIElement element in old)
                    {
                        MonthUIElement candidate = element as MonthUIElement;
                        if (candidate != null && candidate.Month == visibleMonth.Month && !candidate.HasStateChanged(visibleMonth))
                        {
                            month = candidate;
                            old.Remove(candidate);
                            month.Reset(visibleMonth);
                            break;
                        }
                    }
                }
                if (month == null)
                    month = new MonthUIElement(this, visibleMonth);
                month.Rect = new Rectangle(rect.Left + visibleMonth.Col * monthSize.Width, rect.Top + visibleMonth.Row * monthSize.Height, monthSize.Width, monthSize.Height);
                ChildElements.Add(month);
            }
        }
    }

    /// <summary>The name and year of a month over its days.</summary>
    public class MonthHeaderAreaUIElement : UIElement
    {
        public MonthHeaderAreaUIElement(UIElement parent) : base(parent)
        {
        }

        public override UIElementBorderStyle BorderStyle
        {
            get { return UIElementBorderStyle.Solid; }
        }

        protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            if ((requestedProps & AppearancePropFlags.BackColor) != 0)
            {
                appData.BackColor = SystemColors.Control;
                requestedProps &= ~AppearancePropFlags.BackColor;
            }
            base.InitAppearance(ref appData, ref requestedProps);
        }

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            MonthUIElement month = (MonthUIElement)Parent;
            DateTime date = new DateTime(month.Month.Year.YearNumber, month.Month.MonthNumber, 1);
            TextRenderer.DrawText(drawParams.Graphics, date.ToString("MMMM yyyy", CultureInfo.CurrentCulture), drawParams.Font, RectInsideBorders,
                drawParams.AppearanceData.GetForeColor(Enabled), TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine);
        }
    }

    /// <summary>The day-of-week names and the weeks of a month.</summary>
    public class MonthDayAreaUIElement : UIElement
    {
        public MonthDayAreaUIElement(UIElement parent) : base(parent)
        {
        }

        public override UIElementBorderStyle BorderStyle
        {
            get { return UIElementBorderStyle.None; }
        }

        protected override void PositionChildElements()
        {
            UIElementsCollection old = childElementsCollection;
            childElementsCollection = null;
            if (old != null)
                old.DisposeElements();
            MonthUIElement month = (MonthUIElement)Parent;
            UltraMonthViewMultiBase control = (UltraMonthViewMultiBase)ControlElement.UltraControl;
            UltraMonthViewMultiBase.MetricInfo metrics = control.MonthSizeInfo;
            Rectangle rect = RectInsideBorders;
            int top = rect.Top + (month.VisibleMonth.HasDayOfWeekHeader ? metrics.DayOfWeekHeaderSize.Height : 0);
            foreach (Week week in month.VisibleMonth.Weeks)
            {
                WeekUIElement weekElement = new WeekUIElement(this, week);
                weekElement.Rect = new Rectangle(rect.Left, top, rect.Width, metrics.DaySize.Height);
                ChildElements.Add(weekElement);
                top += metrics.DaySize.Height;
            }
        }

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            MonthUIElement month = (MonthUIElement)Parent;
            if (!month.VisibleMonth.HasDayOfWeekHeader)
                return;
            UltraMonthViewMultiBase control = (UltraMonthViewMultiBase)ControlElement.UltraControl;
            UltraMonthViewMultiBase.MetricInfo metrics = control.MonthSizeInfo;
            Rectangle rect = RectInsideBorders;
            int first = (int)control.CalendarInfo.FirstDayOfWeekResolved;
            for (int i = 0; i < 7; i++)
            {
                DayOfWeek day = control.CalendarInfo.DaysOfWeek[(DayOfWeekEnum)((first + i) % 7)];
                Rectangle cell = new Rectangle(rect.Left + i * metrics.DaySize.Width, rect.Top, metrics.DaySize.Width, metrics.DayOfWeekHeaderSize.Height);
                TextRenderer.DrawText(drawParams.Graphics, day.ShortDescriptionResolved.Substring(0, 1), drawParams.Font, cell,
                    drawParams.AppearanceData.GetForeColor(Enabled), TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
            }
        }
    }

    /// <summary>A week of a month: its seven days.</summary>
    public class WeekUIElement : UIElement
    {
        private AccessibleObject accessibleObject;

        public WeekUIElement(UIElement parent, Week week) : base(parent)
        {
            PrimaryContext = week;
        }

        public Week Week
        {
            get { return (Week)PrimaryContext; }
        }

        public override AccessibleObject AccessibilityInstance
        {
            get
            {
                if (accessibleObject == null)
                    accessibleObject = new UIElementAccessibleObject(this, AccessibleRole.Row, "Week " + Week.WeekNumber).AccessibleObject;
                return accessibleObject;
            }
        }

        protected override void PositionChildElements()
        {
            UIElementsCollection old = childElementsCollection;
            childElementsCollection = null;
            if (old != null)
                old.DisposeElements();
            MonthUIElement month = (MonthUIElement)GetAncestor(typeof(MonthUIElement));
            Rectangle rect = RectInsideBorders;
            int width = rect.Width / 7;
            Day[] days = Week.Days;
            for (int i = 0; i < days.Length; i++)
            {
                bool inMonth = month.VisibleMonth.Contains(days[i].Date);
                bool leading = days[i].Date < new DateTime(month.Month.Year.YearNumber, month.Month.MonthNumber, 1);
                if (!inMonth && !(leading ? month.VisibleMonth.ShowsLeadingDays : month.VisibleMonth.ShowsTrailingDays))
                    continue;
                DayUIElement day = new DayUIElement(this, days[i], inMonth);
                day.Rect = new Rectangle(rect.Left + i * width, rect.Top, width, rect.Height);
                ChildElements.Add(day);
            }
        }
    }

    /// <summary>A day of a month (or of the month before or after, greyed).</summary>
    public class DayUIElement : UIElement
    {
        private readonly bool inMonth;
        private AccessibleObject accessibleObject;

        public DayUIElement(UIElement parent, Day day, bool inMonth) : base(parent)
        {
            PrimaryContext = day;
            this.inMonth = inMonth;
        }

        public Day Day
        {
            get { return (Day)PrimaryContext; }
        }

        // True when the whole day can be seen.
        public bool IsFullyVisible
        {
            get { return ClipRect == Rect; }
        }

        public override ISelectableItem SelectableItem
        {
            get { return Day; }
        }

        public override AccessibleObject AccessibilityInstance
        {
            get
            {
                if (accessibleObject == null)
                    accessibleObject = new UIElementAccessibleObject(this, AccessibleRole.Cell, Day.Date.ToLongDateString()).AccessibleObject;
                return accessibleObject;
            }
        }

        protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            if (Day.Selected && (requestedProps & AppearancePropFlags.BackColor) != 0)
            {
                appData.BackColor = SystemColors.Highlight;
                appData.ForeColor = SystemColors.HighlightText;
                requestedProps &= ~(AppearancePropFlags.BackColor | AppearancePropFlags.ForeColor);
            }
            if (!inMonth && (requestedProps & AppearancePropFlags.ForeColor) != 0)
            {
                appData.ForeColor = SystemColors.GrayText;
                requestedProps &= ~AppearancePropFlags.ForeColor;
            }
            base.InitAppearance(ref appData, ref requestedProps);
        }

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            TextRenderer.DrawText(drawParams.Graphics, Day.Date.Day.ToString(CultureInfo.CurrentCulture), drawParams.Font, RectInsideBorders,
                drawParams.AppearanceData.GetForeColor(Enabled), TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
        }

        protected override bool OnMouseDown(MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement)
        {
            UltraMonthViewMultiBase control = ControlElement.UltraControl as UltraMonthViewMultiBase;
            if (control == null || e.Button != MouseButtons.Left)
                return false;
            control.SelectItem(Day, (Control.ModifierKeys & Keys.Shift) != 0, (Control.ModifierKeys & Keys.Control) != 0);
            return true;
        }
    }
}
