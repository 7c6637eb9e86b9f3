// Plain stand-in for part of the Infragistics.Win.UltraWinSchedule library, which can't be had: the
// calendar combo. It shows its date (Value, or nothing when null is allowed) with a drop-down button;
// the drop-down shows a month (the piece's drop-down element: the months, scroll buttons and date
// buttons), and a day picked there becomes the value. ComboMonthSizeInfo gives the drop-down's sizes.

using System;
using System.Collections;
using System.Drawing;
using System.Globalization;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win.AppStyling;
using Infragistics.Win.UltraWinSchedule.CalendarCombo;

namespace Infragistics.Win.UltraWinSchedule
{
    public class UltraCalendarCombo : UltraMonthViewMultiBase
    {
        private readonly UltraCalendarComboUIElement mainElement;
        private readonly UltraCalendarDropDownControl dropDownControl;
        private readonly DateButtonsCollection dateButtons;
        private readonly Appearance appearance = new Appearance();
        private ToolStripDropDown dropDown;
        private object value = DateTime.Today;
        private bool allowNull = true;
        private bool dateButtonAreaVisible = true;
        private UIElementBorderStyle borderStyleDropDown = UIElementBorderStyle.Default;
        private UIElementBorderStyle borderStyleMonthHeader = UIElementBorderStyle.Default;
        private ComboMetricsClass comboMonthSizeInfo;

        public UltraCalendarCombo()
        {
            mainElement = new UltraCalendarComboUIElement(this);
            dropDownControl = new UltraCalendarDropDownControl(this);
            dateButtons = new DateButtonsCollection();
            dateButtons.Add(new DateButton(this, DateButtonType.Today));
            appearance.Changed += delegate { mainElement.DirtyChildElements(true); };
            SetBoundsCore(0, 0, 121, 21, BoundsSpecified.All);
        }

        protected override ControlUIElementBase ControlUIElement
        {
            get { return mainElement; }
        }

        public UltraCalendarComboUIElement UIElement
        {
            get { return mainElement; }
        }

        protected override ComponentRole CreateComponentRole()
        {
            return new UltraCalendarComboRole(this);
        }

        public Appearance Appearance
        {
            get { return appearance; }
        }

        // The date shown: a DateTime, or null (DBNull) when AllowNull lets it be empty.
        public object Value
        {
            get { return value; }
            set
            {
                DateValidationError code = DateValidationError.UnableToParseValue;
                if ((value == null || value == DBNull.Value) && allowNull)
                    value = null;
                else if (!IsDateValid(value, false, ref code))
                    throw new ArgumentException(SR.GetString("LER_Exception_371", code.ToString()));
                else
                    value = Convert.ToDateTime(value, CultureInfo.CurrentCulture).Date;
                if (Equals(this.value, value))
                    return;
                // The new value is stored and the element redrawn, but no event is raised here,
                // unlike the library's combo, which raises ValueChanged when its value changes.
                this.value = value;
                mainElement.DirtyChildElements(true);
            }
        }

        public bool AllowNull
        {
            get { return allowNull; }
            set { allowNull = value; }
        }

        // True when the value is a date (or a text of one) within the calendar's MinDate..MaxDate; code says why not.
        public bool IsDateValid(object value, bool allowNullValue, ref DateValidationError code)
        {
            if (value == null || value == DBNull.Value)
            {
                code = DateValidationError.UnableToParseValue;
                return allowNullValue;
            }
            DateTime date;
            if (value is DateTime)
                date = (DateTime)value;
            else if (!DateTime.TryParse(Convert.ToString(value, CultureInfo.CurrentCulture), CultureInfo.CurrentCulture, DateTimeStyles.None, out date))
            {
                code = DateValidationError.UnableToParseValue;
                return false;
            }
            if (date.Date < CalendarInfo.MinDate || date.Date > CalendarInfo.MaxDate)
            {
                code = DateValidationError.DateOutOfRange;
                return false;
            }
            return true;
        }

        public DateButtonsCollection DateButtons
        {
            get { return dateButtons; }
        }

        public bool DateButtonAreaVisible
        {
            get { return dateButtonAreaVisible && dateButtons.Count > 0; }
            set { dateButtonAreaVisible = value; comboMonthSizeInfo = null; }
        }

        // A date button can be used when the date it stands for can be picked.
        public bool IsDateButtonEnabled(DateButton button)
        {
            if (button.Type == DateButtonType.NullDate)
                return allowNull;
            DateValidationError code = DateValidationError.UnableToParseValue;
            return IsDateValid(GetDateButtonDate(button), false, ref code);
        }

        internal DateTime GetDateButtonDate(DateButton button)
        {
            switch (button.Type)
            {
                case DateButtonType.ActiveDay:
                    return CalendarInfo.ActiveDay.Date;
                case DateButtonType.MinDate:
                    return CalendarInfo.MinDate;
                case DateButtonType.MaxDate:
                    return CalendarInfo.MaxDate;
                case DateButtonType.Custom:
                    return button.Date;
                default:
                    return DateTime.Today;
            }
        }

        // A date button's press: its date (or none) becomes the value, and the drop-down closes.
        internal void PerformDateButton(DateButton button)
        {
            if (button.Type == DateButtonType.NullDate)
                Value = null;
            else
                Value = GetDateButtonDate(button);
            CloseUp();
        }

        public UIElementBorderStyle BorderStyleDropDownResolved
        {
            get { return borderStyleDropDown != UIElementBorderStyle.Default ? borderStyleDropDown : UIElementBorderStyle.Solid; }
        }

        public UIElementBorderStyle BorderStyleMonthHeaderResolved
        {
            get { return borderStyleMonthHeader != UIElementBorderStyle.Default ? borderStyleMonthHeader : UIElementBorderStyle.Solid; }
        }

        public ComboMetricsClass ComboMonthSizeInfo
        {
            get
            {
                if (comboMonthSizeInfo == null || comboMonthSizeInfo.Version != MetricsVersion)
                    comboMonthSizeInfo = new ComboMetricsClass(this);
                return comboMonthSizeInfo;
            }
        }

        public void ResolveDateButtonAreaAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            ResolveControlAppearanceHelper(ref appData, ref requestedProps, ComponentRole);
        }

        // The drop-down's element holds the months and date buttons.
        public override UIElement CalendarControlUIElement()
        {
            return dropDownControl.MainUIElement;
        }

        public bool DroppedDown
        {
            get { return dropDown != null && dropDown.Visible; }
        }

        // Shows the month of the value under the combo.
        public void DropDown()
        {
            if (DroppedDown)
                return;
            if (value is DateTime)
                FirstMonth = (DateTime)value;
            dropDownControl.Size = ComboMonthSizeInfo.DropDownSize;
            if (dropDown == null)
            {
                dropDown = new ToolStripDropDown();
                dropDown.Padding = Padding.Empty;
                ToolStripControlHost host = new ToolStripControlHost(dropDownControl);
                host.Margin = Padding.Empty;
                host.Padding = Padding.Empty;
                dropDown.Items.Add(host);
            }
            dropDown.Show(this, new Point(0, Height));
        }

        public void CloseUp()
        {
            if (dropDown != null)
                dropDown.Close();
        }

        // A day picked in the drop-down becomes the value.
        protected override void OnCalendarInfoChanged(object sender, CalendarInfoChangedEventArgs args)
        {
            base.OnCalendarInfoChanged(sender, args);
            if (DroppedDown && args.PropChangeInfo.PropId is PropertyIds && (PropertyIds)args.PropChangeInfo.PropId == PropertyIds.ActiveDay)
            {
                Value = CalendarInfo.ActiveDay.Date;
                CloseUp();
            }
        }

        protected override void DirtyControlChildElements(bool invalidate)
        {
            base.DirtyControlChildElements(invalidate);
            if (dropDownControl != null)
                dropDownControl.MainUIElement.DirtyChildElements(invalidate);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (dropDown != null)
                    dropDown.Dispose();
                dropDownControl.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>The sizes of the drop-down's parts: the months, the scroll buttons and the date buttons.</summary>
        public class ComboMetricsClass
        {
            private readonly int version;
            private readonly Size totalCalendarSize;
            private readonly Size dateButtonSize;
            private readonly int buttonCount;
            private readonly Size dateButtonAreaSize;

            internal ComboMetricsClass(UltraCalendarCombo combo)
            {
                version = combo.MetricsVersion;
                Size monthSize = combo.MonthSizeInfo.MonthSize;
                Size dimensions = combo.MonthDimensionsResolved;
                totalCalendarSize = new Size(monthSize.Width * dimensions.Width, monthSize.Height * dimensions.Height);
                int widest = 0;
                foreach (DateButton button in combo.DateButtons)
                {
                    if (button.Visible)
                    {
                        buttonCount++;
                        widest = Math.Max(widest, combo.MeasureString(button.Caption, combo).Width);
                    }
                }
                dateButtonSize = new Size(widest + 8, combo.MeasureString("Wj", combo).Height + 6);
                dateButtonAreaSize = combo.DateButtonAreaVisible
                    ? new Size(totalCalendarSize.Width - DateButtonAreaSpacing.Width * 2, dateButtonSize.Height + DateButtonAreaPadding.Height * 2 + 1)
                    : Size.Empty;
            }

            internal int Version
            {
                get { return version; }
            }

            public Size TotalCalendarSize
            {
                get { return totalCalendarSize; }
            }

            public Size MonthHeaderPadding
            {
                get { return new Size(2, 2); }
            }

            public Size ScrollButtonSize
            {
                get { return new Size(16, 16); }
            }

            public Size DateButtonAreaSpacing
            {
                get { return new Size(2, 2); }
            }

            public Size DateButtonAreaPadding
            {
                get { return new Size(2, 2); }
            }

            public Size DateButtonAreaSize
            {
                get { return dateButtonAreaSize; }
            }

            public Size DateButtonSizeActual
            {
                get { return dateButtonSize; }
            }

            // The room between the buttons when they are spread across the area.
            public int InterButtonSpacing
            {
                get
                {
                    int room = dateButtonAreaSize.Width - DateButtonAreaPadding.Width * 2 - dateButtonSize.Width * buttonCount;
                    return buttonCount == 0 ? 0 : Math.Max(0, room / (buttonCount + 1));
                }
            }

            // The pixels left over by the even spacing, given out one each.
            public int InterButtonSpacingExtra
            {
                get
                {
                    int room = dateButtonAreaSize.Width - DateButtonAreaPadding.Width * 2 - dateButtonSize.Width * buttonCount;
                    return buttonCount == 0 ? 0 : Math.Max(0, room % (buttonCount + 1));
                }
            }

            public bool IsDateButtonAreaTooSmall
            {
                get { return dateButtonAreaSize.Width - DateButtonAreaPadding.Width * 2 < dateButtonSize.Width * buttonCount; }
            }

            // The width (and height) a border of the style takes on both sides.
            public Size BorderWidth(UIElementBorderStyle borderStyle, bool includeFocus)
            {
                UIElementBorderWidths widths = DrawUtility.CalculateBorderWidths(borderStyle);
                return new Size(widths.Left + widths.Right, widths.Top + widths.Bottom);
            }

            public Size DropDownSize
            {
                get { return new Size(totalCalendarSize.Width + 2, totalCalendarSize.Height + dateButtonAreaSize.Height + DateButtonAreaSpacing.Height * 2 + 2); }
            }
        }
    }

    /// <summary>The date buttons of a calendar combo.</summary>
    public class DateButtonsCollection : IEnumerable
    {
        private readonly ArrayList list = new ArrayList();

        public int Count
        {
            get { return list.Count; }
        }

        public DateButton this[int index]
        {
            get { return (DateButton)list[index]; }
        }

        public int Add(DateButton button)
        {
            return list.Add(button);
        }

        public IEnumerator GetEnumerator()
        {
            return list.GetEnumerator();
        }
    }

    /// <summary>The element of the calendar combo: the date and the drop-down button.</summary>
    public class UltraCalendarComboUIElement : ControlUIElementBase
    {
        public UltraCalendarComboUIElement(UltraCalendarCombo combo) : base(combo, combo)
        {
        }

        public override UIElementBorderStyle BorderStyle
        {
            get { return UIElementBorderStyle.Inset; }
        }

        protected override void PositionChildElements()
        {
            UIElementsCollection old = childElementsCollection;
            childElementsCollection = null;
            if (old != null)
                old.DisposeElements();
            Rectangle rect = RectInsideBorders;
            int buttonWidth = SystemInformation.VerticalScrollBarWidth;
            ComboValueUIElement text = new ComboValueUIElement(this);
            text.Rect = new Rectangle(rect.Left, rect.Top, Math.Max(0, rect.Width - buttonWidth), rect.Height);
            ChildElements.Add(text);
            ComboDropDownButtonUIElement button = new ComboDropDownButtonUIElement(this);
            button.Rect = new Rectangle(rect.Right - buttonWidth, rect.Top, buttonWidth, rect.Height);
            ChildElements.Add(button);
        }

        protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            ((UltraCalendarCombo)Control).Appearance.MergeData(ref appData, ref requestedProps);
            if ((requestedProps & AppearancePropFlags.BackColor) != 0)
            {
                appData.BackColor = SystemColors.Window;
                requestedProps &= ~AppearancePropFlags.BackColor;
            }
            base.InitAppearance(ref appData, ref requestedProps);
        }
    }

    // The combo's date, in the culture's short date pattern.
    public class ComboValueUIElement : TextUIElementBase
    {
        public ComboValueUIElement(UIElement parent) : base(parent)
        {
        }

        public override string Text
        {
            get
            {
                object value = ((UltraCalendarCombo)Control).Value;
                return value is DateTime ? ((DateTime)value).ToString("d", CultureInfo.CurrentCulture) : string.Empty;
            }
        }

        protected override void DrawBackColor(ref UIElementDrawParams drawParams)
        {
        }
    }

    // Drops the calendar down (or closes it).
    public class ComboDropDownButtonUIElement : ScrollButtonUIElement
    {
        public ComboDropDownButtonUIElement(UIElement parent) : base(parent, ScrollButton.Down, 0, 0)
        {
        }

        protected override void OnClick()
        {
            UltraCalendarCombo combo = (UltraCalendarCombo)Control;
            if (combo.DroppedDown)
                combo.CloseUp();
            else
                combo.DropDown();
        }
    }

    /// <summary>The control the combo's drop-down shows its months and date buttons in.</summary>
    public class UltraCalendarDropDownControl : UltraControlBase
    {
        private readonly UltraCalendarDropDownUIElement element;

        public UltraCalendarDropDownControl(UltraCalendarCombo combo)
        {
            element = new UltraCalendarDropDownUIElement(this, combo);
            Font = combo.Font;
        }

        protected override ControlUIElementBase ControlUIElement
        {
            get { return element; }
        }
    }
}

namespace Infragistics.Win.UltraWinSchedule.CalendarCombo
{
    /// <summary>A date button of the drop-down.</summary>
    public class DateButtonUIElement : UIElement
    {
        private AccessibleObject accessibleObject;

        public DateButtonUIElement(UIElement parent, DateButton button) : base(parent)
        {
            Reset(button);
        }

        public void Reset(DateButton button)
        {
            PrimaryContext = button;
        }

        public DateButton DateButton
        {
            get { return (DateButton)PrimaryContext; }
        }

        public override UIElementBorderStyle BorderStyle
        {
            get { return UIElementBorderStyle.Raised; }
        }

        public override AccessibleObject AccessibilityInstance
        {
            get
            {
                if (accessibleObject == null)
                    accessibleObject = new UIElementAccessibleObject(this, AccessibleRole.PushButton, DateButton.Caption).AccessibleObject;
                return accessibleObject;
            }
        }

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            TextRenderer.DrawText(drawParams.Graphics, DateButton.Caption, drawParams.Font, RectInsideBorders, drawParams.AppearanceData.GetForeColor(Enabled),
                TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter | TextFormatFlags.SingleLine);
        }

        protected override bool OnMouseDown(MouseEventArgs e, bool adjustableArea, ref UIElement captureMouseForElement)
        {
            if (e.Button != MouseButtons.Left || !Enabled)
                return false;
            UltraCalendarCombo combo = ControlElement.UltraControl as UltraCalendarCombo;
            if (combo != null)
                combo.PerformDateButton(DateButton);
            return true;
        }
    }
}
