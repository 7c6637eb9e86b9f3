// Plain stand-in for part of the Infragistics.Win.UltraWinSchedule library, which can't be had: the
// week view, which shows one week (VisibleWeek, the active day's) as a grid of days: two columns of
// three rows, Saturday and Sunday sharing the last cell. Each day is the piece's own
// WeekView.DayUIElement, which lays out its number and activities.

using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Infragistics.Win.AppStyling;
using Infragistics.Win.UltraWinSchedule.MonthViewSingle;
using Infragistics.Win.UltraWinSchedule.WeekView;
using Infragistics.Win.UltraWinScrollBar;

namespace Infragistics.Win.UltraWinSchedule
{
    public class UltraWeekView : UltraMonthViewSingleBase
    {
        private readonly UltraWeekViewUIElement mainElement;

        public UltraWeekView()
        {
            mainElement = new UltraWeekViewUIElement(this);
            SetBoundsCore(0, 0, 300, 225, BoundsSpecified.All);
        }

        protected override ControlUIElementBase ControlUIElement
        {
            get { return mainElement; }
        }

        protected override ComponentRole CreateComponentRole()
        {
            return new UltraWeekViewRole(this);
        }

        // The week of the active day.
        public Week VisibleWeek
        {
            get { return CalendarInfo.GetWeek(CalendarInfo.ActiveDay.Date); }
        }

        public Infragistics.Win.UltraWinSchedule.WeekView.DayUIElement GetDayUIElementFromPoint(int x, int y)
        {
            for (UIElement element = mainElement.ElementFromPoint(new Point(x, y)); element != null; element = element.Parent)
            {
                Infragistics.Win.UltraWinSchedule.WeekView.DayUIElement day = element as Infragistics.Win.UltraWinSchedule.WeekView.DayUIElement;
                if (day != null)
                    return day;
            }
            return null;
        }

        public override Day GetDayFromPoint(int x, int y)
        {
            Infragistics.Win.UltraWinSchedule.WeekView.DayUIElement day = GetDayUIElementFromPoint(x, y);
            return day != null ? day.Day : null;
        }

        protected internal override void ResolveDayHeaderAppearance(DateTime date, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            AppearanceData defaults = new AppearanceData();
            defaults.BackColor = date.Date == DateTime.Today ? Outlook2003Colors.NonWorkingHourTimeSlotBackColor : SystemColors.Control;
            defaults.ForeColor = SystemColors.ControlText;
            CalendarLook.ResolveDayHeaderAppearance(ScheduleControlRole, date, ref appData, ref requestedProps, false, IsDayActive(date), false, CalendarInfo, ref defaults);
            ResolveRemainingFontSettings(ref appData, ref requestedProps);
        }

        protected override void OnCalendarInfoChanged(object sender, CalendarInfoChangedEventArgs args)
        {
            mainElement.DirtyChildElements(true);
        }

        protected override void OnCalendarLookChanged(object sender, CalendarLookChangedEventArgs args)
        {
            mainElement.DirtyChildElements(true);
        }
    }

    /// <summary>The element of the whole week view: the owners (when grouped) or the week area.</summary>
    public class UltraWeekViewUIElement : ControlUIElementBase
    {
        public UltraWeekViewUIElement(UltraWeekView weekView) : base(weekView, weekView)
        {
        }

        public override UIElementBorderStyle BorderStyle
        {
            get { return UIElementBorderStyle.Solid; }
        }

        protected override void PositionChildElements()
        {
            UIElementsCollection old = childElementsCollection;
            childElementsCollection = null;
            if (old != null)
                old.DisposeElements();
            UltraWeekView weekView = (UltraWeekView)Control;
            Rectangle rect = RectInsideBorders;
            if (weekView.IsAppointmentGroupingInEffect)
            {
                OwnerAreaUIElement ownerArea = new OwnerAreaUIElement(this);
                ownerArea.Rect = rect;
                ChildElements.Add(ownerArea);
            }
            else
            {
                WeekAreaUIElement weekArea = new WeekAreaUIElement(this, weekView.VisibleWeek);
                weekArea.Rect = rect;
                ChildElements.Add(weekArea);
            }
        }
    }
}

namespace Infragistics.Win.UltraWinSchedule.WeekView
{
    /// <summary>The days of a week in two columns of three rows; Saturday and Sunday share the last cell.</summary>
    public class WeekAreaUIElement : UIElement
    {
        private Week week;

        public WeekAreaUIElement(UIElement parent, Week week) : base(parent)
        {
            this.week = week;
            PrimaryContext = week;
        }

        public int GetNumberOfColumns()
        {
            return 2;
        }

        public int GetNumberOfRows()
        {
            return 3;
        }

        internal bool CanMergeAdjacentBorders()
        {
            UIElementBorderStyle style = ((UltraWeekView)Control).BorderStyleDayResolved;
            return style == UIElementBorderStyle.Solid || style == UIElementBorderStyle.Dashed || style == UIElementBorderStyle.Dotted;
        }

        protected override void PositionChildElements()
        {
            UIElementsCollection old = childElementsCollection;
            childElementsCollection = null;
            UltraWeekView weekView = (UltraWeekView)Control;
            week = weekView.VisibleWeek;
            Rectangle rect = RectInsideBorders;
            int columnWidth = rect.Width / 2;
            int rowHeight = rect.Height / 3;
            // Monday to Friday run down the first column and on; the weekend shares the last cell.
            DateTime monday = week.FirstDate;
            while (monday.DayOfWeek != System.DayOfWeek.Monday)
                monday = monday.AddDays(1);
            for (int i = 0; i < 7; i++)
            {
                DateTime date = monday.AddDays(i);
                int cell = Math.Min(i, 5);
                int col = cell / 3;
                int row = cell % 3;
                DaySizeAndPositionInfo position = i < 5 ? DaySizeAndPositionInfo.FullRow : i == 5 ? DaySizeAndPositionInfo.TopHalfOfRow : DaySizeAndPositionInfo.BottomHalfOfRow;
                Rectangle dayRect = new Rectangle(rect.Left + col * columnWidth, rect.Top + row * rowHeight,
                    col == 1 ? rect.Right - rect.Left - columnWidth : columnWidth, row == 2 ? rect.Bottom - rect.Top - rowHeight * 2 : rowHeight);
                if (position == DaySizeAndPositionInfo.TopHalfOfRow)
                    dayRect.Height /= 2;
                else if (position == DaySizeAndPositionInfo.BottomHalfOfRow)
                {
                    dayRect.Y += dayRect.Height / 2;
                    dayRect.Height -= dayRect.Height / 2;
                }
                DayUIElement day = null;
                if (old != null)
                {
                    day = ExtractExistingElement(old, typeof(DayUIElement), true) as DayUIElement;
                    if (day != null)
                        day.ReInitializeElement(date, row, col, position);
                }
                if (day == null)
                    day = new DayUIElement(this, date, row, col, position);
                day.Rect = dayRect;
                ChildElements.Add(day);
            }
            if (old != null)
                old.DisposeElements();
        }
    }

    /// <summary>The date label at the top of a day of the week view.</summary>
    public class DayNumberUIElement : UIElement
    {
        private string text;

        public DayNumberUIElement(UIElement parent, string text) : base(parent)
        {
            this.text = text;
        }

        internal void ReInitializeElement(string text)
        {
            this.text = text;
        }

        protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            DayUIElement day = (DayUIElement)Parent;
            ((UltraWeekView)Control).ResolveDayHeaderAppearance(day.Date, ref appData, ref requestedProps);
        }

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            TextRenderer.DrawText(drawParams.Graphics, text, drawParams.Font, RectInsideBorders, drawParams.AppearanceData.GetForeColor(Enabled),
                TextFormatFlags.Right | TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine | TextFormatFlags.EndEllipsis);
        }
    }
}
