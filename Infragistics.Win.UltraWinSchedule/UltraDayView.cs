/*
 * Resolves the final appearance of the day view's all-day events, its all-day event area, its
 * hour, minute and time zone label descriptors, and its day headers. Each method reads the
 * resolution order from the component role and then consults sources in a fixed sequence. That
 * sequence is the application style before, then the control or calendar-look appearances, then
 * the application style after, then built-in defaults that depend on the resolved view style, and
 * finally ResolveControlAppearanceHelper. Every stage works on the same AppearanceData and
 * AppearancePropFlags passed by ref. The defaults in this file fill a property only while it is
 * still requested and unset, and then clear its flag, so whatever an earlier stage supplied wins.
 */
using System;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using Infragistics.Shared;
using Infragistics.Win;
using Infragistics.Win.AppStyling;
using Infragistics.Win.UltraWinSchedule.DayView;
using Infragistics.Win.UltraWinScrollBar;
using Infragistics.Win.UltraWinToolbars;

namespace Infragistics.Win.UltraWinSchedule
{
	/// <summary>
	/// Day view control that displays a day at a time.
	/// </summary>
	public partial class UltraDayView :
		UltraScheduleControlBase,
		Infragistics.Shared.IUltraLicensedComponent,
		ISelectionManager,
		ISilentTextBoxOwner,
		IEmbeddableEditorOwner
	{
		#region ComponentRole

		/// <summary>
		/// Builds the appearance of one all-day event, which may be an Appointment or a Holiday.
		/// Any other object, or null, matches neither branch, so only the shared defaults at the
		/// end apply. For an appointment, edit-mode and selected layers are resolved before its own
		/// appearance, so they take precedence over it. Passing includeEditAppearance as false
		/// skips the whole edit-mode layer, even while the appointment is being edited.
		/// </summary>
		internal void ResolveAllDayEventAppearance(
			object allDayEvent,
			ref AppearanceData appearance,
			ref AppearancePropFlags requestedProps,
			bool includeEditAppearance)
		{
			// A null role leaves the defaults below in force: no application styling, with control
			// appearances included.
			UltraDayViewRole role = this.ComponentRole as UltraDayViewRole;

			bool useStyleBefore = false;
			bool useStyleAfter = false;
			bool includeControlInfoAppearance = true;
			UIRole appEventRole = null;
			Infragistics.Win.AppStyling.RoleState styleRoleState = Infragistics.Win.AppStyling.RoleState.Normal;

			if (null != role)
			{
				Infragistics.Win.AppStyling.ResolutionOrderInfo order = role.GetResolutionOrderInfo();
				useStyleBefore = order.UseStyleBefore;
				includeControlInfoAppearance = order.UseControlInfo;
				useStyleAfter = order.UseStyleAfter;
			}

			UltraCalendarLook look = this.CalendarLook;
			ViewStyle styleResolved = this.ViewStyleResolved;
			IEmbeddableEditorOwner owner = this as IEmbeddableEditorOwner;
			Appointment appointment = allDayEvent as Appointment;
			Holiday holiday = allDayEvent as Holiday;
			// Only Appointment and Holiday carry a selection state; for any other object this is
			// false.
			Boolean allDayEventIsSelected = ( null != appointment && appointment.IsSelected ) || ( null != holiday && holiday.IsSelected );

			if ( null != appointment )
			{
				// Cache the UIRole of the element.
				appEventRole = null != role ? role.GetRole( ScheduleControlBaseApplicationStylingRole.ScheduleAllDayEvent ) : null;

				// Computed even when includeEditAppearance is false, because the selected
				// BackColor default further down uses it.
				bool inEditMode = null != appointment && owner.IsActivityInEditMode( appointment );

				// Edit-mode alignment is forced first and its flags are cleared. For example, a
				// request for TextHAlign in edit mode yields Left, and the Center default near the
				// end no longer sees the flag.
				if ( includeEditAppearance )
				{
					if ( inEditMode == true )
					{
					if ( ( requestedProps & AppearancePropFlags.TextHAlign ) == AppearancePropFlags.TextHAlign )
					{
							appearance.TextHAlign = Infragistics.Win.HAlign.Left;
						requestedProps = requestedProps & ~AppearancePropFlags.TextHAlign;
					}

					if ( ( requestedProps & AppearancePropFlags.TextVAlign ) == AppearancePropFlags.TextVAlign )
					{
							appearance.TextVAlign = Infragistics.Win.VAlign.Middle;
						requestedProps = requestedProps & ~AppearancePropFlags.TextVAlign;
					}

						// Both styling passes of the edit layer use the EditMode role state, and
						// EditAppearance is merged between them.
						styleRoleState = Infragistics.Win.AppStyling.RoleState.EditMode;

						if ( useStyleBefore )
						{
						ApplicationStylingUtilities.ResolveAppearance( 
							appEventRole, 
							styleRoleState, 
							ref appearance, 
							ref requestedProps );
						}

					if ( includeControlInfoAppearance && this.HasEditAppearance )
					{
						this.EditAppearance.MergeData( ref appearance, ref requestedProps );
					}

					if ( useStyleAfter )
					{
						ApplicationStylingUtilities.ResolveAppearance(
							appEventRole,
							styleRoleState,
							ref appearance,
							ref requestedProps);
					}
				}
				}

				// The selected layer comes before the appointment's own appearance, so selection
				// colours override the appointment's settings for any property they supply.
				if ( allDayEventIsSelected )
				{
					styleRoleState = Infragistics.Win.AppStyling.RoleState.Selected;

					if ( useStyleBefore )
					{
						ApplicationStylingUtilities.ResolveAppearance(
							appEventRole,
							styleRoleState,
							ref appearance,
							ref requestedProps);
					}

				if ( includeControlInfoAppearance && look.HasSelectedAppointmentAppearance )
				{
					look.SelectedAppointmentAppearance.MergeData( ref appearance, ref requestedProps );
				}

				if ( useStyleAfter )
				{
						ApplicationStylingUtilities.ResolveAppearance( 
							appEventRole,
							styleRoleState,
							ref appearance,
							ref requestedProps );

				}

					// This BackColor fallback applies only to selected events, and only if no
					// selected style or SelectedAppointmentAppearance set it. An appointment being
					// edited gets SystemColors.Window. Otherwise it gets SystemColors.Control
					// under Office2003 or VisualStudio2005, and white under other view styles.
					if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 && false == appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
				{
					if ( false == inEditMode )
					{
						if ( styleResolved == ViewStyle.Office2003 || styleResolved == ViewStyle.VisualStudio2005 )
						{
							appearance.BackColor = SystemColors.Control;
						}
						else
						{
							appearance.BackColor = Color.White;
						}
					}
					else
					{
						appearance.BackColor = SystemColors.Window;
					}

					requestedProps = requestedProps & ~AppearancePropFlags.BackColor;
				}
				}

				// After the edit and selected layers, the order is: the appointment's own
				// appearance, then the look's AllDayEventAppearance, then the Normal-state style
				// wrapped around the look's AppointmentAppearance.
				if ( includeControlInfoAppearance && appointment.HasAppearance )
				{
					appointment.ResolveAppearance( ref appearance, ref requestedProps );
				}

				if ( includeControlInfoAppearance && look.HasAllDayEventAppearance )
				{
					look.AllDayEventAppearance.MergeData( ref appearance, ref requestedProps );
				}
	
				// The role state is reset to Normal because styleRoleState may still hold EditMode
				// or Selected from the layers above.
				styleRoleState = Infragistics.Win.AppStyling.RoleState.Normal;

				if ( useStyleBefore )
				{
					ApplicationStylingUtilities.ResolveAppearance( 
						appEventRole,
						styleRoleState,
						ref appearance,
						ref requestedProps );
				}

				if ( includeControlInfoAppearance && look.HasAppointmentAppearance )
				{
					look.AppointmentAppearance.MergeData( ref appearance, ref requestedProps );
				}

				if ( useStyleAfter )
				{
					ApplicationStylingUtilities.ResolveAppearance( 
						appEventRole,
						styleRoleState,
						ref appearance,
						ref requestedProps );
				}
			}
			else if ( null != holiday )
			{
				// Holidays use the ScheduleHoliday role and have no edit-mode layer.
				appEventRole = null != role ? role.GetRole( ScheduleControlBaseApplicationStylingRole.ScheduleHoliday ) : null;

				// Selected holidays get SelectedHolidayAppearance wrapped in Selected-state
				// styling. The BackColor fallback here uses the same view-style rule as selected
				// appointments, but it ignores edit mode.
				if ( allDayEventIsSelected )
				{
					styleRoleState = Infragistics.Win.AppStyling.RoleState.Selected;

					if ( useStyleBefore )
						ApplicationStylingUtilities.ResolveAppearance(
						appEventRole,
						styleRoleState,
						ref appearance,
						ref requestedProps );

					if ( includeControlInfoAppearance && look.HasSelectedHolidayAppearance )
					{
						look.SelectedHolidayAppearance.MergeData( ref appearance, ref requestedProps );
					}

					if ( useStyleAfter )
						ApplicationStylingUtilities.ResolveAppearance(
						appEventRole,
						styleRoleState,
						ref appearance,
						ref requestedProps );

					if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 && false == appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
					{
						if ( styleResolved == ViewStyle.Office2003 || styleResolved == ViewStyle.VisualStudio2005 )
						{
							appearance.BackColor = SystemColors.Control;
						}
						else
						{
							appearance.BackColor = Color.White;
						}

						requestedProps = requestedProps & ~AppearancePropFlags.BackColor;
					}
				}

				// The holiday's own appearance is merged after the selected layer, and the look's
				// HolidayAppearance is merged after that with Normal-state styling.
				if ( includeControlInfoAppearance && holiday.HasAppearance )
				{
					holiday.Appearance.MergeData( ref appearance, ref requestedProps );
				}

				styleRoleState = Infragistics.Win.AppStyling.RoleState.Normal;

				if ( useStyleBefore )
					ApplicationStylingUtilities.ResolveAppearance(
					appEventRole,
					styleRoleState,
					ref appearance,
					ref requestedProps );

				if ( includeControlInfoAppearance && look.HasHolidayAppearance )
				{
					look.HolidayAppearance.MergeData( ref appearance, ref requestedProps );
				}

				if ( useStyleAfter )
					ApplicationStylingUtilities.ResolveAppearance(
					appEventRole,
					styleRoleState,
					ref appearance,
					ref requestedProps );
			}

			// These defaults apply to every all-day event, whatever its type. For an unselected
			// event with no BackColor from any source, the result is white under Office2003 or
			// VisualStudio2005 and SystemColors.Control otherwise. That is the reverse of the
			// selected fallback above.
			AppearancePropFlags flags = AppearancePropFlags.BackColor;
			if ( ( requestedProps & flags ) == flags && false == appearance.HasPropertyBeenSet( flags ) )
			{
				if ( styleResolved == ViewStyle.Office2003 || styleResolved == ViewStyle.VisualStudio2005 )
				{
					appearance.BackColor = Color.White;
				}
				else
				{
					appearance.BackColor = SystemColors.Control;
				}

				requestedProps = requestedProps & ~flags;
			}

			flags = AppearancePropFlags.BorderColor;
			if ( ( requestedProps & flags ) == flags && false == appearance.HasPropertyBeenSet( flags ) )
			{
				appearance.BorderColor = SystemColors.WindowFrame;
				requestedProps = requestedProps & ~flags;
			}
			flags = AppearancePropFlags.TextHAlign;
			if ( ( requestedProps & flags ) == flags && false == appearance.HasPropertyBeenSet( flags ) )
			{
				appearance.TextHAlign = HAlign.Center;
				requestedProps = requestedProps & ~flags;
			}
			flags = AppearancePropFlags.TextVAlign;
			if ( ( requestedProps & flags ) == flags && false == appearance.HasPropertyBeenSet( flags ) )
			{
				appearance.TextVAlign = VAlign.Middle;
				requestedProps = requestedProps & ~flags;
			}

			// The control-level helper runs after the element defaults above and works on whatever
			// flags they left requested. The ForeColor, font and alpha defaults after it therefore
			// apply only to what is still requested once it returns.
			this.ResolveControlAppearanceHelper(ref appearance, ref requestedProps, role);

			// Set out-of-box default values for any attributes not set by the developer.
			flags = AppearancePropFlags.ForeColor;
			if ( ( requestedProps & flags ) == flags && false == appearance.HasPropertyBeenSet( flags ) )
			{
				appearance.ForeColor = SystemColors.WindowText;
				requestedProps = requestedProps & ~flags;
			}

			// The font name and size default to the constants of AllDayEventUIElement, so all-day
			// event text is not sized by the control font, provided the helper left these flags
			// requested.
			if ( ( requestedProps &
				AppearancePropFlags.FontName ) != 0 &&
				false == appearance.HasPropertyBeenSet( AppearancePropFlags.FontName ) )
			{
				appearance.FontData.Name = Infragistics.Win.UltraWinSchedule.DayView.AllDayEventUIElement.FONT_NAME;
				requestedProps = requestedProps & ~AppearancePropFlags.FontName;
			}
			if ( ( requestedProps &
				AppearancePropFlags.FontSize ) != 0 &&
				false == appearance.HasPropertyBeenSet( AppearancePropFlags.FontSize ) )
			{
				appearance.FontData.SizeInPoints = Infragistics.Win.UltraWinSchedule.DayView.AllDayEventUIElement.FONT_SIZE;
				requestedProps = requestedProps & ~AppearancePropFlags.FontSize;
			}

			// Both alpha settings default to UseAlphaLevel, so the element's alpha level governs
			// transparency unless a source sets them explicitly.
			flags = AppearancePropFlags.BackColorAlpha;
			if ( ( requestedProps & flags ) == flags && false == appearance.HasPropertyBeenSet( flags ) )
			{
				appearance.BackColorAlpha = Alpha.UseAlphaLevel;
				requestedProps = requestedProps & ~flags;
			}

			flags = AppearancePropFlags.ForegroundAlpha;
			if ( ( requestedProps & flags ) == flags && false == appearance.HasPropertyBeenSet( flags ) )
			{
				appearance.ForegroundAlpha = Alpha.UseAlphaLevel;
				requestedProps = requestedProps & ~flags;
			}
		}

		/// <summary>
		/// Builds the appearance of the band that holds all-day events, using the
		/// DayViewAllDayEventArea role with the Normal state only. Font flags are dropped at the
		/// start, and background-image flags are dropped before the helper call, so those
		/// properties stay unresolved here.
		/// </summary>
		internal void ResolveAllDayEventAreaAppearance(
			ref AppearanceData appearance,
			ref AppearancePropFlags requestedProps )
		{
			UltraDayViewRole role = this.ComponentRole as UltraDayViewRole;

			// Get the resolution settings.
			bool useStyleBefore = false;
			bool useStyleAfter = false;
			bool includeControlInfoAppearance = true;
			UIRole useRole= null;
			Infragistics.Win.AppStyling.RoleState styleRoleState = Infragistics.Win.AppStyling.RoleState.Normal;

			if (role != null)
			{
				Infragistics.Win.AppStyling.ResolutionOrderInfo order = role.GetResolutionOrderInfo();
				useStyleBefore = order.UseStyleBefore;
				includeControlInfoAppearance = order.UseControlInfo;
				useStyleAfter = order.UseStyleAfter;
				useRole = role.GetRole( DayViewApplicationStylingRole.DayViewAllDayEventArea );
			}

			UltraCalendarLook look = this.CalendarLook;
			ViewStyle styleResolved = this.ViewStyleResolved;
			bool isOffice2003Look = styleResolved == ViewStyle.Office2003;
			bool isVisualStudio2005Look = styleResolved == ViewStyle.VisualStudio2005;

			// Clear out the propflags corresponding to unrelated appearance settings.
			requestedProps = requestedProps & ~AppearancePropFlags.FontData;

			// Resolve the control appearance at the start if the control level resolution
			// setting requires it.
			if ( useStyleBefore )
				ApplicationStylingUtilities.ResolveAppearance( useRole, styleRoleState, ref appearance, ref requestedProps );

			// AllDayEventAreaAppearance sits between the two styling passes. Which pass wins
			// depends on the role's resolution order.
			if ( includeControlInfoAppearance && this.HasAllDayEventAreaAppearance )
			{
				this.AllDayEventAreaAppearance.MergeData( ref appearance, ref requestedProps );
			}

			if ( useStyleAfter )
				ApplicationStylingUtilities.ResolveAppearance( useRole, styleRoleState, ref appearance, ref requestedProps );

			// Set out-of-box default values for any attributes not set by the developer.
			AppearancePropFlags flags = AppearancePropFlags.BackColor;
			// The BackColor default is a toolbox-header colour under VisualStudio2005 and
			// SystemColors.ControlDark for every other view style, including Office2003.
			if ( ( requestedProps & flags ) == flags && false == appearance.HasPropertyBeenSet( flags ) )
			{
				if ( isVisualStudio2005Look )
				{
					appearance.BackColor = VisualStudio2005ColorTable.Colors.ToolboxGroupHeaderBackColor;
				}
				else
				{
					appearance.BackColor = SystemColors.ControlDark;
				}
				requestedProps = requestedProps & ~flags;
			}

			flags = AppearancePropFlags.BorderColor;
			if ( ( requestedProps & flags ) == flags && false == appearance.HasPropertyBeenSet( flags ) )
			{
				// BorderColor defaults to WindowText under Office2003 or VisualStudio2005, and to
				// ControlDarkDark otherwise.
				if ( isOffice2003Look || isVisualStudio2005Look )
				{
					appearance.BorderColor = SystemColors.WindowText;
				}
				else
				{
					appearance.BorderColor = SystemColors.ControlDarkDark;
				}
				requestedProps = requestedProps & ~flags;
			}

			flags = AppearancePropFlags.BackColorAlpha;
			if ( ( requestedProps & flags ) == flags && false == appearance.HasPropertyBeenSet( flags ) )
			{
				appearance.BackColorAlpha = Alpha.UseAlphaLevel;
				requestedProps = requestedProps & ~flags;
			}

			flags = AppearancePropFlags.BackGradientStyle;
			if ( ( requestedProps & flags ) == flags && false == appearance.HasPropertyBeenSet( flags ) )
			{
				appearance.BackGradientStyle = Infragistics.Win.GradientStyle.None;
				requestedProps = requestedProps & ~flags;
			}

			// These flags are cleared without setting any value, so neither
			// ResolveControlAppearanceHelper nor any later stage resolves a background image for
			// the area.
			if ( ( ( requestedProps & AppearancePropFlags.ImageBackground ) > 0 ) )
			{
				requestedProps = requestedProps & ~AppearancePropFlags.ImageBackground;
			}
			if ( ( ( requestedProps & AppearancePropFlags.ImageBackgroundOrientation ) > 0 ) )
			{
				requestedProps = requestedProps & ~AppearancePropFlags.ImageBackgroundOrientation;
			}

			// The helper is called last, with the flags left after the area defaults and the
			// cleared image flags.
			this.ResolveControlAppearanceHelper(ref appearance, ref requestedProps, role);
		}

		/// <summary>
		/// Resolves the hour descriptor with the large font allowed. The UseLargeFontOnHourElement
		/// setting still decides whether the large font is used.
		/// </summary>
		internal void ResolveHourElementAppearance(
			ref AppearanceData appearance,
			ref AppearancePropFlags requestedProps )
		{
			this.ResolveHourElementAppearance(ref appearance, ref requestedProps, true);
		}

		/// <summary>
		/// Resolves the hour descriptor in the time slot column. It shares the
		/// DayViewTimeSlotDescriptor role and TimeSlotDescriptorAppearance with the minute and time
		/// zone label elements, so those three differ only in their font and alignment defaults.
		/// </summary>
		internal void ResolveHourElementAppearance(
			ref AppearanceData appearance,
			ref AppearancePropFlags requestedProps,
			bool allowLargeFont )
		{
			UltraDayViewRole role = this.ComponentRole as UltraDayViewRole;

			// Get the resolution settings.
			bool useStyleBefore = false;
			bool useStyleAfter = false;
			bool includeControlInfoAppearance = true;
			UIRole useRole= null;
			Infragistics.Win.AppStyling.RoleState styleRoleState = Infragistics.Win.AppStyling.RoleState.Normal;

			if (role != null)
			{
				Infragistics.Win.AppStyling.ResolutionOrderInfo order = role.GetResolutionOrderInfo();
				useStyleBefore = order.UseStyleBefore;
				includeControlInfoAppearance = order.UseControlInfo;
				useStyleAfter = order.UseStyleAfter;
				useRole = role.GetRole( DayViewApplicationStylingRole.DayViewTimeSlotDescriptor );
			}

			// Resolve the control appearance at the start if the control level resolution
			// setting requires it.
			if ( useStyleBefore )
				ApplicationStylingUtilities.ResolveAppearance(
				useRole,
				styleRoleState,
				ref appearance,
				ref requestedProps );

			if ( includeControlInfoAppearance && this.HasTimeSlotDescriptorAppearance )
			{
				this.TimeSlotDescriptorAppearance.MergeData( ref appearance, ref requestedProps );
			}

			if ( useStyleAfter )
				ApplicationStylingUtilities.ResolveAppearance(
				useRole,
				styleRoleState,
				ref appearance,
				ref requestedProps );

			// The large font is used only when the caller allows it and the control setting asks
			// for it. If either is false, the call below gets false, just as the minute and time
			// zone label elements do.
			bool useLargeFont = allowLargeFont && this.UseLargeFontOnHourElement;

			// The font defaults come after every appearance source, so a font set in
			// TimeSlotDescriptorAppearance or by a style is kept.
			HourUIElement.SetFontAppearanceDefaults( useLargeFont, ref appearance, ref requestedProps );

			this.ResolveControlAppearanceHelper(ref appearance, ref requestedProps, role);
		}

		/// <summary>
		/// Resolves the minute descriptor. It follows the same path as the hour descriptor, except
		/// that the font defaults are always requested with the large font turned off.
		/// </summary>
		internal void ResolveMinuteElementAppearance(
			ref AppearanceData appearance,
			ref AppearancePropFlags requestedProps )
		{
			UltraDayViewRole role = this.ComponentRole as UltraDayViewRole;

			// Get the resolution settings.
			bool useStyleBefore = false;
			bool useStyleAfter = false;
			bool includeControlInfoAppearance = true;
			UIRole useRole= null;
			Infragistics.Win.AppStyling.RoleState styleRoleState = Infragistics.Win.AppStyling.RoleState.Normal;

			if (role != null)
			{
				Infragistics.Win.AppStyling.ResolutionOrderInfo order = role.GetResolutionOrderInfo();
				useStyleBefore = order.UseStyleBefore;
				includeControlInfoAppearance = order.UseControlInfo;
				useStyleAfter = order.UseStyleAfter;
				useRole = role.GetRole( DayViewApplicationStylingRole.DayViewTimeSlotDescriptor );
			}

			// Resolve the control appearance at the start if the control level resolution
			// setting requires it.
			if ( useStyleBefore )
				ApplicationStylingUtilities.ResolveAppearance(
				useRole,
				styleRoleState,
				ref appearance,
				ref requestedProps );

			if ( includeControlInfoAppearance && this.HasTimeSlotDescriptorAppearance )
			{
				this.TimeSlotDescriptorAppearance.MergeData( ref appearance, ref requestedProps );
			}

			if ( useStyleAfter )
				ApplicationStylingUtilities.ResolveAppearance(
				useRole,
				styleRoleState,
				ref appearance,
				ref requestedProps );

			HourUIElement.SetFontAppearanceDefaults( false, ref appearance, ref requestedProps );

			this.ResolveControlAppearanceHelper(ref appearance, ref requestedProps, role);
		}

		/// <summary>
		/// Resolves the time zone label above the time slot column. It adds left, bottom and
		/// character-trimming defaults to the shared descriptor resolution.
		/// </summary>
		internal void ResolveTimeZoneLabelElementAppearance(
			ref AppearanceData appearance,
			ref AppearancePropFlags requestedProps )
		{
			UltraDayViewRole role = this.ComponentRole as UltraDayViewRole;

			// Get the resolution settings.
			bool useStyleBefore = false;
			bool useStyleAfter = false;
			bool includeControlInfoAppearance = true;
			UIRole useRole= null;
			Infragistics.Win.AppStyling.RoleState styleRoleState = Infragistics.Win.AppStyling.RoleState.Normal;

			if (role != null)
			{
				Infragistics.Win.AppStyling.ResolutionOrderInfo order = role.GetResolutionOrderInfo();
				useStyleBefore = order.UseStyleBefore;
				includeControlInfoAppearance = order.UseControlInfo;
				useStyleAfter = order.UseStyleAfter;
				useRole = role.GetRole( DayViewApplicationStylingRole.DayViewTimeSlotDescriptor );
			}
			// Resolve the control appearance at the start if the control level resolution
			// setting requires it.
			if ( useStyleBefore )
				ApplicationStylingUtilities.ResolveAppearance(
					useRole,
					styleRoleState,
					ref appearance,
					ref requestedProps);

			if ( includeControlInfoAppearance && this.HasTimeSlotDescriptorAppearance )
			{
				this.TimeSlotDescriptorAppearance.MergeData( ref appearance, ref requestedProps );
			}

			if ( useStyleAfter )
				ApplicationStylingUtilities.ResolveAppearance(
					useRole,
					styleRoleState,
					ref appearance,
					ref requestedProps);

			// The font defaults are those of a normal-sized hour element. The alignment defaults
			// that follow anchor the label to the bottom-left corner.
			HourUIElement.SetFontAppearanceDefaults( false, ref appearance, ref requestedProps );

			AppearancePropFlags flags = AppearancePropFlags.TextHAlign;
			if ( ( requestedProps & flags ) == flags && false == appearance.HasPropertyBeenSet( flags ) )
			{
				appearance.TextHAlign = HAlign.Left;
				requestedProps = requestedProps & ~flags;
			}

			flags = AppearancePropFlags.TextVAlign;
			if ( ( requestedProps & flags ) == flags && false == appearance.HasPropertyBeenSet( flags ) )
			{
				appearance.TextVAlign = VAlign.Bottom;
				requestedProps = requestedProps & ~flags;
			}

			// Character trimming shortens a label that is too long to fit, instead of letting it
			// wrap or spill into the next slot.
			flags = AppearancePropFlags.TextTrimming;
			if ( ( requestedProps & flags ) == flags && false == appearance.HasPropertyBeenSet( flags ) )
			{
				appearance.TextTrimming = TextTrimming.Character;
				requestedProps = requestedProps & ~flags;
			}

			this.ResolveControlAppearanceHelper(ref appearance, ref requestedProps, role);
		}

		/// <summary>
		/// Resolves a day header for the given date. Today's header uses the
		/// ScheduleCurrentDayHeader role and TodayHeaderAppearance; every other date uses
		/// ScheduleDayHeader. Passing DateTime.MinValue skips the look's per-date resolution. Bold
		/// text also depends on the grouping style.
		/// </summary>
		internal void ResolveDayHeaderAppearance(
			DateTime date,
			ref AppearanceData appearance,
			ref AppearancePropFlags requestedProps )
		{
			UltraCalendarLook look = this.CalendarLook;
			ViewStyle styleResolved = this.ViewStyleResolved;
			bool isOffice2003Look = styleResolved == ViewStyle.Office2003;
			bool isVisualStudio2005Look = styleResolved == ViewStyle.VisualStudio2005;

			// The time of day is dropped, so any time within the current local day counts as
			// today.
			bool isTodaysDtHeader = date.Date == DateTime.Today;

			UltraDayViewRole role = this.ComponentRole as UltraDayViewRole;

			// Get the resolution settings.
			bool useStyleBefore = false;
			bool useStyleAfter = false;
			bool includeControlInfoAppearance = true;
			UIRole useRole= null;
			Infragistics.Win.AppStyling.RoleState styleRoleState = Infragistics.Win.AppStyling.RoleState.Normal;

			if (null != role)
			{
				Infragistics.Win.AppStyling.ResolutionOrderInfo order = role.GetResolutionOrderInfo();
				useStyleBefore = order.UseStyleBefore;
				includeControlInfoAppearance = order.UseControlInfo;
				useStyleAfter = order.UseStyleAfter;
				useRole = isTodaysDtHeader ? role.GetRole( ScheduleControlBaseApplicationStylingRole.ScheduleCurrentDayHeader ) : role.GetRole( ScheduleControlBaseApplicationStylingRole.ScheduleDayHeader );
			}

			// Resolve the control appearance at the start if the control level resolution
			// setting requires it.
			if ( useStyleBefore )
				ApplicationStylingUtilities.ResolveAppearance(
					useRole,
					styleRoleState,
					ref appearance,
					ref requestedProps );

			// TodayHeaderAppearance is merged only for today's header. Other dates have no
			// control-level layer between the two styling passes.
			if ( isTodaysDtHeader )
			{
				if ( includeControlInfoAppearance && look.HasTodayHeaderAppearance )
				{
					this.CalendarLook.TodayHeaderAppearance.MergeData( ref appearance, ref requestedProps );
				}
			}

			if ( useStyleAfter )
				ApplicationStylingUtilities.ResolveAppearance(
					useRole,
					styleRoleState,
					ref appearance,
					ref requestedProps );

			// Today's header gets a vertical gradient default, but only under Office2003 or
			// VisualStudio2005 with themes active. Under Office2003 the gradient starts at
			// SystemColors.Control, and its second colour is derived from that same colour.
			if ( isTodaysDtHeader )
			{
				// If we are in an office 2003 or vs2005 theme, then apply the appropriate theme colors.
				//
				if ( isOffice2003Look || isVisualStudio2005Look )
				{
					if ( this.ThemesActive )
					{

						if ( ( requestedProps & AppearancePropFlags.BackColor ) != 0 && false == appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor ) )
						{
							appearance.BackColor = isOffice2003Look ? SystemColors.Control : VisualStudio2005ColorTable.Colors.DockManagerTabAreaGradientLight;

							requestedProps = requestedProps & ~AppearancePropFlags.BackColor;
						}

						if ( ( requestedProps & AppearancePropFlags.BackColor2 ) != 0 && false == appearance.HasPropertyBeenSet( AppearancePropFlags.BackColor2 ) )
						{
							appearance.BackColor2 = isOffice2003Look ? Outlook2003Colors.GetTodayHeaderBackColor2( SystemColors.Control ) : VisualStudio2005ColorTable.Colors.HighlightMouseDownGradientLight;

							requestedProps = requestedProps & ~AppearancePropFlags.BackColor2;
						}

						if ( ( requestedProps & AppearancePropFlags.BackGradientStyle ) != 0 && false == appearance.HasPropertyBeenSet( AppearancePropFlags.BackGradientStyle ) )
						{
							appearance.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical;
							requestedProps = requestedProps & ~AppearancePropFlags.BackGradientStyle;
						}
					}
				}
			}

			// Per-date look resolution is skipped for DateTime.MinValue, which callers can pass
			// when the header has no specific date.
			if ( includeControlInfoAppearance && date != DateTime.MinValue )
			{
				look.ResolveDayViewDayHeaderAppearance( date, ref appearance, ref requestedProps );
			}

			// The general DayHeaderAppearance is merged after the per-date resolution, so per-date
			// settings take precedence over it.
			if ( includeControlInfoAppearance && this.CalendarLook.HasDayHeaderAppearance )
			{
				this.CalendarLook.DayHeaderAppearance.MergeData( ref appearance, ref requestedProps );
			}			

			// Under VisualStudio2005 an unset header becomes a vertical toolbar gradient, made
			// from ToolbarGradientLight, ToolbarGradientDark and the Vertical style below. Other
			// view styles get a flat SystemColors.Control.
			AppearancePropFlags flags = AppearancePropFlags.BackColor;
			if ( ( requestedProps & flags ) == flags && false == appearance.HasPropertyBeenSet( flags ) )
			{
				appearance.BackColor = isVisualStudio2005Look ? VisualStudio2005ColorTable.Colors.ToolbarGradientLight : SystemColors.Control;
				requestedProps = requestedProps & ~flags;
			}

			if ( isVisualStudio2005Look )
			{
				flags = AppearancePropFlags.BackColor2;
				if ( ( requestedProps & flags ) == flags && false == appearance.HasPropertyBeenSet( flags ) )
				{
					appearance.BackColor2 = VisualStudio2005ColorTable.Colors.ToolbarGradientDark;
					requestedProps = requestedProps & ~flags;
				}
			}

			flags = AppearancePropFlags.BackColorAlpha;
			if ( ( requestedProps & flags ) == flags && false == appearance.HasPropertyBeenSet( flags ) )
			{
				appearance.BackColorAlpha = Alpha.UseAlphaLevel;
				requestedProps = requestedProps & ~flags;
			}

			flags = AppearancePropFlags.BackGradientStyle;
			if ( ( requestedProps & flags ) == flags && false == appearance.HasPropertyBeenSet( flags ) )
			{
				appearance.BackGradientStyle = isVisualStudio2005Look ? GradientStyle.Vertical : GradientStyle.None;
				requestedProps = requestedProps & ~flags;
			}

			// The image flags are cleared without setting a value, so day headers never resolve a
			// background image.
			if ( ( ( requestedProps & AppearancePropFlags.ImageBackground ) > 0 ) )
			{
				requestedProps = requestedProps & ~AppearancePropFlags.ImageBackground;
			}
			if ( ( ( requestedProps & AppearancePropFlags.ImageBackgroundOrientation ) > 0 ) )
			{
				requestedProps = requestedProps & ~AppearancePropFlags.ImageBackgroundOrientation;
			}

			this.ResolveControlAppearanceHelper( ref appearance, ref requestedProps, role );

			// The bold default is applied after the helper, so it takes effect only if FontBold is
			// still requested and unset at this point. It is also skipped entirely when the role
			// excludes control info.
			if ( includeControlInfoAppearance )
			{
				// With OwnerWithinDate grouping the date header defaults to bold. With
				// DateWithinOwner the FontBold flag is dropped without a value, which leaves bold
				// unresolved for these headers.
				if ( this.groupingStyle == DayViewGroupingStyle.OwnerWithinDate )
				{


					if ( ( requestedProps & AppearancePropFlags.FontBold ) != 0 && false == appearance.HasPropertyBeenSet( AppearancePropFlags.FontBold ) )
					{
						appearance.FontData.Bold = Infragistics.Win.DefaultableBoolean.True;
						requestedProps = requestedProps & ~AppearancePropFlags.FontBold;
					}
				}
				else if ( this.groupingStyle == DayViewGroupingStyle.DateWithinOwner )
				{
					requestedProps = requestedProps & ~AppearancePropFlags.FontBold;
				}
			}

			// Set out-of-box default values for any attributes not set by the developer.
			flags = AppearancePropFlags.TextHAlign;
			// The alignment, colour and font defaults below apply to every header date, today
			// included.
			if ( ( requestedProps & flags ) == flags && false == appearance.HasPropertyBeenSet( flags ) )
			{
				appearance.TextHAlign = Infragistics.Win.HAlign.Center;
				requestedProps = requestedProps & ~flags;
			}

			flags = AppearancePropFlags.TextVAlign;
			if ( ( requestedProps & flags ) == flags && false == appearance.HasPropertyBeenSet( flags ) )
			{
				appearance.TextVAlign = Infragistics.Win.VAlign.Middle;
				requestedProps = requestedProps & ~flags;
			}

			flags = AppearancePropFlags.ForeColor;
			if ( ( requestedProps & flags ) == flags && false == appearance.HasPropertyBeenSet( flags ) )
			{
				appearance.ForeColor = SystemColors.ControlText;
				requestedProps = requestedProps & ~flags;
			}

			flags = AppearancePropFlags.BorderColor;
			if ( ( requestedProps & flags ) == flags && false == appearance.HasPropertyBeenSet( flags ) )
			{
				appearance.BorderColor = SystemColors.ControlDark;
				requestedProps = requestedProps & ~flags;
			}

			// The font name and size fall back to the constants of DayHeaderUIElement, not to the
			// control's font.
			flags = AppearancePropFlags.FontName;
			if ( ( requestedProps &
				AppearancePropFlags.FontName ) != 0 &&
				false == appearance.HasPropertyBeenSet( AppearancePropFlags.FontName ) )
			{
				appearance.FontData.Name = Infragistics.Win.UltraWinSchedule.DayView.DayHeaderUIElement.FONT_NAME;
				requestedProps = requestedProps & ~AppearancePropFlags.FontName;
			}
			flags = AppearancePropFlags.FontSize;
			if ( ( requestedProps &
				AppearancePropFlags.FontSize ) != 0 &&
				false == appearance.HasPropertyBeenSet( AppearancePropFlags.FontSize ) )
			{
				appearance.FontData.SizeInPoints = Infragistics.Win.UltraWinSchedule.DayView.DayHeaderUIElement.FONT_SIZE;
				requestedProps = requestedProps & ~AppearancePropFlags.FontSize;
			}
		}
		#endregion //ComponentRole
	}
}
