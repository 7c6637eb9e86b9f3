// Plain stand-in for part of the Infragistics.Win.UltraWinSchedule library, which can't be had: the
// base of the schedule controls. It binds a control to a calendar information component (its own
// when none is given) and a calendar look, and hands their changes on (OnCalendarInfoChanged,
// OnCalendarLookChanged); it is the control's selection manager (days and activities); it puts an
// editor on activities (EditorInfoProvider); and it gives the measuring, alignment and date-format
// helpers the elements use. The style roles come from the application style (UIRole).

using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Text;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win.AppStyling;

namespace Infragistics.Win.UltraWinSchedule
{
    public abstract class UltraScheduleControlBase : UltraControlBase, ISelectionManager, ISupportAppStyling
    {
        // The least width of an activity's tool tip.
        public const int MINIMUM_ACTIVITY_TOOLTIP_WIDTH = 150;

        private UltraCalendarInfo calendarInfo;
        private UltraCalendarInfo ownCalendarInfo;
        private UltraCalendarLook calendarLook;
        private UltraCalendarLook ownCalendarLook;
        private ComponentRole componentRole;
        private ViewStyle viewStyle = ViewStyle.Default;
        private ScheduleEditorInfoProvider editorInfoProvider;
        private ScheduleEmbeddableEditorOwner embeddableEditorOwner;
        private SelectType selectTypeDay = SelectType.Extended;
        private SelectType selectTypeActivity = SelectType.Extended;
        private ISelectionStrategy dayStrategy;
        private ISelectionStrategy activityStrategy;
        private bool hideSelection;
        private bool useAlternateSelectedDateRanges;
        private bool showSymbolCharacters;

        // The item a range selection starts from, and the activity whose editor is open.
        internal protected ISelectableItem pivotItem;
        internal protected object editModeActivity;

        protected UltraScheduleControlBase()
        {
        }

        #region Calendar info and look

        // The calendar the control shows; its own empty one until one is set.
        public UltraCalendarInfo CalendarInfo
        {
            get
            {
                if (calendarInfo != null)
                    return calendarInfo;
                if (ownCalendarInfo == null)
                {
                    ownCalendarInfo = new UltraCalendarInfo();
                    ownCalendarInfo.CalendarInfoChanged += OnCalendarInfoChangedHandler;
                }
                return ownCalendarInfo;
            }
            set
            {
                if (value == calendarInfo)
                    return;
                if (calendarInfo != null)
                    calendarInfo.CalendarInfoChanged -= OnCalendarInfoChangedHandler;
                calendarInfo = value;
                if (calendarInfo != null)
                    calendarInfo.CalendarInfoChanged += OnCalendarInfoChangedHandler;
                // Another calendar: its first day of the week, active day and activities all count anew.
                OnCalendarInfoChanged(this, new CalendarInfoChangedEventArgs(new PropChangeInfo(this, PropertyIds.FirstDayOfWeek, null)));
                OnCalendarInfoChanged(this, new CalendarInfoChangedEventArgs(new PropChangeInfo(this, PropertyIds.Appointments, null)));
            }
        }

        public UltraCalendarLook CalendarLook
        {
            get
            {
                if (calendarLook != null)
                    return calendarLook;
                if (ownCalendarLook == null)
                {
                    ownCalendarLook = new UltraCalendarLook();
                    ownCalendarLook.CalendarLookChanged += OnCalendarLookChangedHandler;
                }
                return ownCalendarLook;
            }
            set
            {
                if (value == calendarLook)
                    return;
                if (calendarLook != null)
                    calendarLook.CalendarLookChanged -= OnCalendarLookChangedHandler;
                calendarLook = value;
                if (calendarLook != null)
                    calendarLook.CalendarLookChanged += OnCalendarLookChangedHandler;
                OnCalendarLookChanged(this, new CalendarLookChangedEventArgs(new PropChangeInfo(this, PropertyIds.Appearance, null)));
            }
        }

        private void OnCalendarInfoChangedHandler(object sender, CalendarInfoChangedEventArgs e)
        {
            OnCalendarInfoChanged(sender, e);
        }

        private void OnCalendarLookChangedHandler(object sender, CalendarLookChangedEventArgs e)
        {
            OnCalendarLookChanged(sender, e);
        }

        protected virtual void OnCalendarInfoChanged(object sender, CalendarInfoChangedEventArgs args)
        {
        }

        protected virtual void OnCalendarLookChanged(object sender, CalendarLookChangedEventArgs args)
        {
        }

        // Called when the elements must be positioned again (styles, fonts).
        protected virtual void DirtyControlChildElements(bool invalidate)
        {
            ControlUIElementBase element = ControlUIElement;
            if (element != null)
                element.DirtyChildElements(invalidate);
        }

        protected override void OnFontChanged(EventArgs e)
        {
            base.OnFontChanged(e);
            DirtyControlChildElements(true);
        }

        public ViewStyle ViewStyle
        {
            get { return viewStyle; }
            set { viewStyle = value; DirtyControlChildElements(true); }
        }

        // The control's view style, else the calendar look's, else Standard.
        public ViewStyle ViewStyleResolved
        {
            get
            {
                if (viewStyle != ViewStyle.Default)
                    return viewStyle;
                ViewStyle lookStyle = CalendarLook.ViewStyle;
                return lookStyle != ViewStyle.Default ? lookStyle : ViewStyle.Standard;
            }
        }

        // Operating-system themes are not used here.
        public bool ThemesActive
        {
            // A fixed false in this stub, while in Infragistics this property reports whether the
            // control draws with operating-system themes, which depends on the control's settings
            // and on the system.
            get { return false; }
        }

        public bool HideSelection
        {
            get { return hideSelection; }
            set { hideSelection = value; DirtyControlChildElements(true); }
        }

        public bool UseAlternateSelectedDateRanges
        {
            get { return useAlternateSelectedDateRanges; }
            set { useAlternateSelectedDateRanges = value; }
        }

        public bool ShowSymbolCharacters
        {
            get { return showSymbolCharacters; }
            set { showSymbolCharacters = value; DirtyControlChildElements(true); }
        }

        public Color DefaultSelectedDateBackColor
        {
            get { return SystemColors.Highlight; }
        }

        #endregion

        #region Roles

        // The role the control has in the application style.
        public override ComponentRole ComponentRole
        {
            get
            {
                if (componentRole == null)
                    componentRole = CreateComponentRole();
                return componentRole;
            }
        }

        ComponentRole ISupportAppStyling.ComponentRole
        {
            get { return ComponentRole; }
        }

        protected virtual ComponentRole CreateComponentRole()
        {
            return new UltraScheduleControlRoleBase(this, GetType().Name);
        }

        public UltraScheduleControlRoleBase ScheduleControlRole
        {
            get { return ComponentRole as UltraScheduleControlRoleBase; }
        }

        protected internal virtual UIRole ControlAreaRole
        {
            get { return null; }
        }

        // Fills the font settings still requested from the control's font.
        protected internal void ResolveRemainingFontSettings(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            if ((requestedProps & AppearancePropFlags.FontName) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.FontName))
                appData.FontData.Name = Font.Name;
            if ((requestedProps & AppearancePropFlags.FontSize) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.FontSize))
                appData.FontData.SizeInPoints = Font.SizeInPoints;
            requestedProps &= ~AppearancePropFlags.FontData;
        }

        // The control area's style and the control's colours for what is still requested.
        protected internal void ResolveControlAppearanceHelper(ref AppearanceData appData, ref AppearancePropFlags requestedProps, ComponentRole role)
        {
            UIRole areaRole = ControlAreaRole;
            if (areaRole != null)
                areaRole.ResolveAppearance(ref appData, ref requestedProps, RoleState.Normal);
            if ((requestedProps & AppearancePropFlags.BackColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.BackColor))
            {
                appData.BackColor = BackColor;
                requestedProps &= ~AppearancePropFlags.BackColor;
            }
            if ((requestedProps & AppearancePropFlags.ForeColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
            {
                appData.ForeColor = ForeColor;
                requestedProps &= ~AppearancePropFlags.ForeColor;
            }
        }

        // The border style: the property when the control's settings count and it is set, else the default.
        internal static UIElementBorderStyle GetResolvedBorderStyleHelper(UIRole role, ResolutionOrderInfo orderInfo,
            UIElementBorderStyle propertyValue, UIElementBorderStyle defaultValue)
        {
            if (orderInfo.UseControlInfo && propertyValue != UIElementBorderStyle.Default)
                return propertyValue;
            return defaultValue;
        }

        #endregion

        #region Measuring and alignment

        // The size a text takes in the font resolved for the element (or the control's font, for other objects).
        public Size MeasureString(string text, object context)
        {
            Font font = Font;
            Font created = null;
            UIElement element = context as UIElement;
            if (element != null)
            {
                AppearanceData appData = new AppearanceData();
                AppearancePropFlags flags = AppearancePropFlags.FontData;
                element.ResolveAppearance(ref appData, ref flags);
                created = appData.CreateFont(font);
                if (created != null)
                    font = created;
            }
            Graphics graphics = GetCachedGraphics();
            try
            {
                return MeasureStringF(graphics, string.IsNullOrEmpty(text) ? " " : text, font).ToSize();
            }
            finally
            {
                ReleaseCachedGraphics(graphics);
                if (created != null)
                    created.Dispose();
            }
        }

        public SizeF MeasureStringF(Graphics graphics, string text, Font font)
        {
            SizeF size = graphics.MeasureString(text, font);
            return new SizeF((float)Math.Ceiling(size.Width), (float)Math.Ceiling(size.Height));
        }

        public Graphics GetCachedGraphics()
        {
            return DrawUtility.GetCachedGraphics(this);
        }

        public void ReleaseCachedGraphics(Graphics graphics)
        {
            DrawUtility.ReleaseCachedGraphics(graphics);
        }

        public ContentAlignment ConvertHAlignVAlignToContentAlignment(HAlign hAlign, VAlign vAlign)
        {
            int column = hAlign == HAlign.Center ? 1 : hAlign == HAlign.Right ? 2 : 0;
            int row = vAlign == VAlign.Top ? 0 : vAlign == VAlign.Bottom ? 2 : 1;
            return (ContentAlignment)(1 << (row * 4 + column));
        }

        private static Rectangle Align(Rectangle bounds, Size size, ContentAlignment alignment)
        {
            int value = (int)alignment;
            int x = (value & 0x111) != 0 ? bounds.Left : (value & 0x222) != 0 ? bounds.Left + (bounds.Width - size.Width) / 2 : bounds.Right - size.Width;
            int y = value < 0x10 ? bounds.Top : value < 0x100 ? bounds.Top + (bounds.Height - size.Height) / 2 : bounds.Bottom - size.Height;
            return new Rectangle(x, y, Math.Min(size.Width, bounds.Width), Math.Min(size.Height, bounds.Height));
        }

        // Places the image element inside its parent as the alignment says, at the image's size.
        public void AlignImageUIElement(ImageUIElement imageElement, ContentAlignment alignment)
        {
            if (imageElement == null || imageElement.Parent == null)
                return;
            Size size = imageElement.Image != null ? imageElement.Image.Size : Size.Empty;
            imageElement.Rect = Align(imageElement.Parent.RectInsideBorders, size, alignment);
        }

        // Places the text element inside its parent as the alignment says, at the text's size in the font.
        public void AlignTextUIElement(TextUIElement textElement, Font font, ContentAlignment alignment)
        {
            if (textElement == null || textElement.Parent == null)
                return;
            Graphics graphics = GetCachedGraphics();
            Size size;
            try
            {
                size = MeasureStringF(graphics, string.IsNullOrEmpty(textElement.Text) ? " " : textElement.Text, font).ToSize();
            }
            finally
            {
                ReleaseCachedGraphics(graphics);
            }
            textElement.Rect = Align(textElement.Parent.RectInsideBorders, size, alignment);
        }

        public DateTime RemoveTime(DateTime date)
        {
            return date.Date;
        }

        // The time in 12-hour form with the culture's AM/PM designator (minutes when includeMinutes or not on the hour).
        public string GetTimeWithAMPMDesignator(DateTime time, bool includeMinutes)
        {
            DateTimeFormatInfo info = CultureInfo.CurrentCulture.DateTimeFormat;
            string designator = time.Hour < 12 ? info.AMDesignator : info.PMDesignator;
            string text = includeMinutes || time.Minute != 0 ? time.ToString("h:mm", info) : time.ToString("%h", info);
            return string.IsNullOrEmpty(designator) ? text : text + designator.ToLower(CultureInfo.CurrentCulture);
        }

        #endregion

        #region Date format helpers

        // True when the character occurs outside quoted literals.
        public static bool ContainsChar(string format, char character)
        {
            bool inLiteral = false;
            foreach (char c in format)
            {
                if (c == '\'')
                    inLiteral = !inLiteral;
                else if (!inLiteral && c == character)
                    return true;
            }
            return false;
        }

        // Replaces oldValue outside quoted literals; a run of one letter (as "dd") is replaced only where
        // the run is exactly that long, so "ddd" does not take part of "dddd".
        public static void ReplaceIfNotInsideLiteralString(string oldValue, string newValue, ref string format)
        {
            if (string.IsNullOrEmpty(format) || string.IsNullOrEmpty(oldValue))
                return;
            StringBuilder result = new StringBuilder(format.Length);
            bool inLiteral = false;
            bool sameCharToken = oldValue.Trim(oldValue[0]).Length == 0;
            int i = 0;
            while (i < format.Length)
            {
                char c = format[i];
                if (c == '\'')
                {
                    inLiteral = !inLiteral;
                    result.Append(c);
                    i++;
                    continue;
                }
                if (!inLiteral && string.CompareOrdinal(format, i, oldValue, 0, oldValue.Length) == 0)
                {
                    int runEnd = i;
                    while (runEnd < format.Length && format[runEnd] == c)
                        runEnd++;
                    if (!sameCharToken || runEnd - i == oldValue.Length)
                    {
                        result.Append(newValue);
                        i += oldValue.Length;
                        continue;
                    }
                    result.Append(format, i, runEnd - i);
                    i = runEnd;
                    continue;
                }
                result.Append(c);
                i++;
            }
            format = result.ToString();
        }

        // Takes out doubled spaces and separators left where parts were removed.
        public static void CleanFormatString(ref string format)
        {
            while (format.Contains("  "))
                format = format.Replace("  ", " ");
            format = format.Replace(" ,", ",").Replace(",,", ",").Trim();
        }

        // Takes the separators, spaces and quoted literals off both ends of the format.
        public static void StripLiteralsOffEndsOfDateFormatString(ref string format)
        {
            format = format.Trim(' ', ',', '.', '/', '-');
            while (format.Length > 0 && format[0] == '\'')
            {
                int end = format.IndexOf('\'', 1);
                if (end < 0)
                    break;
                format = format.Substring(end + 1).Trim(' ', ',', '.', '/', '-');
            }
            while (format.Length > 1 && format[format.Length - 1] == '\'')
            {
                int start = format.LastIndexOf('\'', format.Length - 2);
                if (start < 0)
                    break;
                format = format.Substring(0, start).Trim(' ', ',', '.', '/', '-');
            }
        }

        public static void StripYearPortionFromFormatString(ref string format)
        {
            ReplaceIfNotInsideLiteralString("yyyy", string.Empty, ref format);
            ReplaceIfNotInsideLiteralString("yy", string.Empty, ref format);
            CleanFormatString(ref format);
        }

        // Puts the culture's name of the date's month into the format as a literal.
        public void ApplyMonthOfYearDescriptionToFormatString(DateTime date, ref string format)
        {
            DateTimeFormatInfo info = CultureInfo.CurrentCulture.DateTimeFormat;
            ReplaceIfNotInsideLiteralString("MMMM", "'" + info.GetMonthName(date.Month) + "'", ref format);
            ReplaceIfNotInsideLiteralString("MMM", "'" + info.GetAbbreviatedMonthName(date.Month) + "'", ref format);
        }

        // Puts the name the calendar's day of the week gives the date into the format as a literal.
        public void ApplyDayOfWeekDescriptionToFormatString(DateTime date, ref string format)
        {
            DayOfWeek dayOfWeek = CalendarInfo.DaysOfWeek[date.DayOfWeek];
            ReplaceIfNotInsideLiteralString("dddd", "'" + dayOfWeek.LongDescriptionResolved + "'", ref format);
            ReplaceIfNotInsideLiteralString("ddd", "'" + dayOfWeek.ShortDescriptionResolved + "'", ref format);
        }

        public static string GetFirstLineOfString(string text)
        {
            if (string.IsNullOrEmpty(text))
                return string.Empty;
            int end = text.IndexOfAny(new char[] { '\r', '\n' });
            return end < 0 ? text : text.Substring(0, end);
        }

        public static string GetAppointmentToolTipText(Appointment appointment, bool includeTime)
        {
            StringBuilder text = new StringBuilder();
            if (includeTime)
                text.Append(GetFormattedAppointmentTime(appointment, false)).Append(' ');
            text.Append(appointment.Subject);
            if (appointment.Location.Length > 0)
                text.Append(" (").Append(appointment.Location).Append(')');
            return text.ToString();
        }

        // The appointment's start (or end) time in the culture's short time pattern.
        public static string GetFormattedAppointmentTime(Appointment appointment, bool endTime)
        {
            return (endTime ? appointment.EndDateTime : appointment.StartDateTime).ToString("t", CultureInfo.CurrentCulture);
        }

        #endregion

        #region Elements

        public ControlUIElementBase GetControlUIElement()
        {
            return ControlUIElement;
        }

        // The element that holds the days (the whole control here).
        public UIElement GetCalendarContainerElement()
        {
            return ControlUIElement;
        }

        public UIElement GetCalendarContainerElement(int x, int y)
        {
            return ControlUIElement;
        }

        // Raises the accessibility event for the child (a negative id for the control itself).
        internal void AccessibilityNotifyClientsInternal(AccessibleEvents accEvent, int childId)
        {
            if (IsHandleCreated)
                AccessibilityNotifyClients(accEvent, childId);
        }

        #endregion

        #region Editing

        public ScheduleEditorInfoProvider EditorInfoProvider
        {
            get
            {
                if (editorInfoProvider == null)
                    editorInfoProvider = new ScheduleEditorInfoProvider(this);
                return editorInfoProvider;
            }
        }

        public EmbeddableEditorOwnerBase EmbeddableEditorOwner
        {
            get
            {
                if (embeddableEditorOwner == null)
                    embeddableEditorOwner = new ScheduleEmbeddableEditorOwner(this);
                return embeddableEditorOwner;
            }
        }

        public bool IsInEditMode
        {
            get { return EditorInfoProvider.IsInEditMode; }
        }

        public bool IsDefaultEditorInUse(object activity)
        {
            return true;
        }

        // Edit elements are shown for an activity that is not locked.
        public bool ShouldIncludeEditElements(object activity)
        {
            IEditableActivity editable = activity as IEditableActivity;
            return editable != null && !editable.LockedResolved;
        }

        // Resolves an appointment's appearance: the selected look, its own, the calendar look's, the defaults.
        public virtual void ResolveAppointmentAppearance(Appointment appointment, ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            UltraCalendarLook look = CalendarLook;
            if (appointment.Selected && !hideSelection)
            {
                if (look.HasSelectedAppointmentAppearance)
                    look.SelectedAppointmentAppearance.MergeData(ref appData, ref requestedProps);
                if ((requestedProps & AppearancePropFlags.BorderColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.BorderColor))
                {
                    appData.BorderColor = SystemColors.Highlight;
                    requestedProps &= ~AppearancePropFlags.BorderColor;
                }
            }
            appointment.ResolveAppearance(ref appData, ref requestedProps);
            if (look.HasAppointmentAppearance)
                look.AppointmentAppearance.MergeData(ref appData, ref requestedProps);
            if ((requestedProps & AppearancePropFlags.BackColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.BackColor))
            {
                appData.BackColor = appointment.AllDayEvent || appointment.IsMultiDay ? Color.FromArgb(255, 244, 188) : SystemColors.Window;
                requestedProps &= ~AppearancePropFlags.BackColor;
            }
            if ((requestedProps & AppearancePropFlags.BorderColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.BorderColor))
            {
                appData.BorderColor = SystemColors.WindowFrame;
                requestedProps &= ~AppearancePropFlags.BorderColor;
            }
            if ((requestedProps & AppearancePropFlags.ForeColor) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
            {
                appData.ForeColor = SystemColors.WindowText;
                requestedProps &= ~AppearancePropFlags.ForeColor;
            }
            if ((requestedProps & AppearancePropFlags.TextVAlign) != 0 && !appData.HasPropertyBeenSet(AppearancePropFlags.TextVAlign))
            {
                appData.TextVAlign = VAlign.Middle;
                requestedProps &= ~AppearancePropFlags.TextVAlign;
            }
            ResolveRemainingFontSettings(ref appData, ref requestedProps);
        }

        #endregion

        #region Selection

        public ISelectionManager GetSelectionManager()
        {
            return this;
        }

        protected void ResetSelectionStrategyDay()
        {
            dayStrategy = null;
        }

        protected void ResetSelectionStrategyActivity()
        {
            activityStrategy = null;
        }

        private ISelectionStrategy CreateStrategy(SelectType type)
        {
            switch (type)
            {
                case SelectType.None:
                    return new SelectionStrategyNone(this);
                case SelectType.Single:
                    return new SelectionStrategySingle(this);
                default:
                    return new SelectionStrategyExtended(this);
            }
        }

        ISelectionStrategy ISelectionManager.GetSelectionStrategy(ISelectableItem item)
        {
            if (item == null)
                return null;
            if (item is Day || item is Week)
            {
                if (dayStrategy == null)
                    dayStrategy = CreateStrategy(selectTypeDay);
                return dayStrategy;
            }
            if (activityStrategy == null)
                activityStrategy = CreateStrategy(selectTypeActivity);
            return activityStrategy;
        }

        private void ClearSelection()
        {
            UltraCalendarInfo info = CalendarInfo;
            foreach (Day day in info.SelectedDays)
                day.Selected = false;
            info.SelectedAppointments.Clear();
            info.SelectedNotes.Clear();
            info.SelectedHolidays.Clear();
        }

        private static void SetSelected(ISelectableItem item, bool selected)
        {
            if (item is Day)
                ((Day)item).Selected = selected;
            else if (item is Week)
            {
                foreach (Day day in ((Week)item).Days)
                    day.Selected = selected;
            }
            else if (item is Appointment)
                ((Appointment)item).Selected = selected;
            else if (item is Note)
                ((Note)item).Selected = selected;
            else if (item is Holiday)
                ((Holiday)item).Selected = selected;
        }

        bool ISelectionManager.SelectItem(ISelectableItem item, bool clearExistingSelection)
        {
            if (item == null)
                return false;
            if (clearExistingSelection)
                ClearSelection();
            SetSelected(item, true);
            return true;
        }

        bool ISelectionManager.UnselectItem(ISelectableItem item, bool clearExistingSelection)
        {
            if (item == null)
                return false;
            if (clearExistingSelection)
                ClearSelection();
            SetSelected(item, false);
            return true;
        }

        // Selects the days from the pivot day to this day; other items are selected alone.
        bool ISelectionManager.SelectRange(ISelectableItem item, bool clearExistingSelection)
        {
            Day day = item as Day;
            Day pivot = pivotItem as Day;
            if (day == null || pivot == null)
                return ((ISelectionManager)this).SelectItem(item, clearExistingSelection);
            if (clearExistingSelection)
                ClearSelection();
            DateTime from = pivot.Date < day.Date ? pivot.Date : day.Date;
            DateTime to = pivot.Date < day.Date ? day.Date : pivot.Date;
            for (DateTime date = from; date <= to; date = date.AddDays(1))
                CalendarInfo.GetDay(date, true).Selected = true;
            return true;
        }

        void ISelectionManager.ActivateItem(ISelectableItem item)
        {
            Day day = item as Day;
            if (day != null)
                CalendarInfo.ActiveDay = day;
        }

        void ISelectionManager.SetPivotItem(ISelectableItem item, bool isRangeSelect)
        {
            if (!isRangeSelect || pivotItem == null)
                pivotItem = item;
        }

        ISelectableItem ISelectionManager.GetPivotItem(ISelectableItem item)
        {
            return pivotItem;
        }

        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (calendarInfo != null)
                    calendarInfo.CalendarInfoChanged -= OnCalendarInfoChangedHandler;
                if (calendarLook != null)
                    calendarLook.CalendarLookChanged -= OnCalendarLookChangedHandler;
                if (ownCalendarInfo != null)
                    ownCalendarInfo.Dispose();
                if (ownCalendarLook != null)
                    ownCalendarLook.Dispose();
            }
            base.Dispose(disposing);
        }
    }

    /// <summary>The role of a schedule control in the application style, which gives its elements' roles.</summary>
    public class UltraScheduleControlRoleBase : ComponentRole
    {
        public UltraScheduleControlRoleBase(UltraScheduleControlBase control, string name) : base(name)
        {
        }

        // The element role of the name in the control's style set.
        public UIRole GetRole(Enum role)
        {
            return StyleManager.FromComponentRole(this).GetRole(this, role.ToString());
        }
    }

    public class UltraMonthViewSingleRole : UltraScheduleControlRoleBase
    {
        public UltraMonthViewSingleRole(UltraScheduleControlBase control) : base(control, "UltraMonthViewSingle")
        {
        }
    }

    public class UltraDayViewRole : UltraScheduleControlRoleBase
    {
        public UltraDayViewRole(UltraScheduleControlBase control) : base(control, "UltraDayView")
        {
        }
    }

    public class UltraWeekViewRole : UltraScheduleControlRoleBase
    {
        public UltraWeekViewRole(UltraScheduleControlBase control) : base(control, "UltraWeekView")
        {
        }
    }

    public class UltraMonthViewMultiBaseRole : UltraScheduleControlRoleBase
    {
        public UltraMonthViewMultiBaseRole(UltraScheduleControlBase control, string name) : base(control, name)
        {
        }
    }

    public class UltraCalendarComboRole : UltraMonthViewMultiBaseRole
    {
        public UltraCalendarComboRole(UltraScheduleControlBase control) : base(control, "UltraCalendarCombo")
        {
        }
    }

    /// <summary>
    /// Puts an editor on a control's activity (an appointment's subject, a note's text). One activity is
    /// edited at a time; leaving edit mode keeps the text (or, cancelled, puts the old one back).
    /// </summary>
    public class ScheduleEditorInfoProvider
    {
        private readonly UltraScheduleControlBase control;
        private readonly ActivityEditor editor = new ActivityEditor();
        private IEditableActivity activity;
        private string originalText;

        internal ScheduleEditorInfoProvider(UltraScheduleControlBase control)
        {
            this.control = control;
        }

        public bool IsInEditMode
        {
            get { return activity != null; }
        }

        public bool IsActivityInEditMode(object activity)
        {
            return activity != null && this.activity == activity;
        }

        public EmbeddableEditorBase GetEditor(object activity)
        {
            return editor;
        }

        // Opens the editor on the activity; a locked one is not edited.
        public bool EnterEditMode(IEditableActivity activity)
        {
            if (activity == null || activity.LockedResolved)
                return false;
            if (this.activity != null && !ExitEditMode(false, true))
                return false;
            this.activity = activity;
            originalText = activity.Subject;
            control.editModeActivity = activity;
            control.GetControlUIElement().DirtyChildElements(true);
            return true;
        }

        // Closes the editor; with cancel, or without saveChanges, the activity gets its text back.
        public bool ExitEditMode(bool cancel, bool saveChanges)
        {
            if (activity == null)
                return true;
            if (cancel || !saveChanges)
                activity.Subject = originalText;
            activity = null;
            control.editModeActivity = null;
            control.GetControlUIElement().DirtyChildElements(true);
            return true;
        }
    }

    // Shows an activity's text in the element the control puts it in.
    public class ActivityEditor : EmbeddableEditorBase
    {
        public override Type GetEmbeddableElementType()
        {
            return typeof(ActivityTextUIElement);
        }

        public override EmbeddableUIElementBase GetEmbeddableElement(UIElement parent, EmbeddableEditorOwnerBase owner, object ownerContext,
            bool includeEditElements, bool reserveSpaceForEditElements, bool drawOuterBorders, bool isToolTip, EmbeddableUIElementBase previousElement)
        {
            ActivityTextUIElement element = previousElement as ActivityTextUIElement;
            if (element == null)
                return new ActivityTextUIElement(parent, owner, this, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip);
            element.Initialize(owner, this, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip);
            return element;
        }

        public override EmbeddableUIElementBase GetEmbeddableElement(UIElement parent, EmbeddableEditorOwnerBase owner, object ownerContext, EmbeddableUIElementBase previousElement)
        {
            return GetEmbeddableElement(parent, owner, ownerContext, false, false, false, false, previousElement);
        }
    }

    // The text of an activity, drawn in the appearance the owner resolves.
    public class ActivityTextUIElement : EmbeddableUIElementBase
    {
        public ActivityTextUIElement(UIElement parent, EmbeddableEditorOwnerBase owner, EmbeddableEditorBase editor, object ownerContext,
            bool includeEditElements, bool reserveSpaceForEditElements, bool drawOuterBorders, bool isToolTip)
            : base(parent, owner, editor, ownerContext, includeEditElements, reserveSpaceForEditElements, drawOuterBorders, isToolTip)
        {
        }

        public string Text
        {
            get { return Owner != null ? Convert.ToString(Owner.GetValue(OwnerContext)) : string.Empty; }
        }

        // True when the whole text fits in the element.
        public override bool IsDataFullyVisible
        {
            get
            {
                UltraScheduleControlBase control = Control as UltraScheduleControlBase;
                if (control == null)
                    return true;
                Size size = control.MeasureString(Text, this);
                return size.Width <= RectInsideBorders.Width && size.Height <= RectInsideBorders.Height;
            }
        }

        protected override void InitAppearance(ref AppearanceData appData, ref AppearancePropFlags requestedProps)
        {
            if (Owner != null)
                Owner.ResolveAppearance(OwnerContext, ref appData, ref requestedProps, EmbeddableEditorArea.Text, false, null);
            base.InitAppearance(ref appData, ref requestedProps);
        }

        protected override void DrawBackColor(ref UIElementDrawParams drawParams)
        {
        }

        protected override void DrawForeground(ref UIElementDrawParams drawParams)
        {
            string text = Text;
            if (string.IsNullOrEmpty(text))
                return;
            TextFormatFlags flags = TextFormatFlags.NoPrefix | TextFormatFlags.SingleLine | TextFormatFlags.EndEllipsis | TextFormatFlags.VerticalCenter;
            TextRenderer.DrawText(drawParams.Graphics, text, drawParams.Font, RectInsideBorders, drawParams.AppearanceData.GetForeColor(Enabled), flags);
        }
    }

    // The owner of the activity editor: the activity's text as the value, the control's appointment look.
    internal class ScheduleEmbeddableEditorOwner : EmbeddableEditorOwnerBase
    {
        private readonly UltraScheduleControlBase control;

        public ScheduleEmbeddableEditorOwner(UltraScheduleControlBase control)
        {
            this.control = control;
        }

        public override object GetValue(object ownerContext)
        {
            IEditableActivity activity = ownerContext as IEditableActivity;
            return activity != null ? activity.Subject : null;
        }

        public override Control GetControl(object ownerContext)
        {
            return control;
        }

        public override bool IsReadOnly(object ownerContext)
        {
            IEditableActivity activity = ownerContext as IEditableActivity;
            return activity == null || activity.LockedResolved;
        }

        public override bool ResolveAppearance(object ownerContext, ref AppearanceData appearance, ref AppearancePropFlags requestedProps,
            EmbeddableEditorArea area, bool hotTracking, string customArea)
        {
            Appointment appointment = ownerContext as Appointment;
            if (appointment == null)
                return false;
            control.ResolveAppointmentAppearance(appointment, ref appearance, ref requestedProps);
            return true;
        }
    }
}
