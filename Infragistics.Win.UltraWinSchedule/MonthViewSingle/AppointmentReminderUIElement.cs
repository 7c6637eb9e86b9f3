using Infragistics.Win;

namespace Infragistics.Win.UltraWinSchedule.MonthViewSingle {
	/// <summary>
	/// UIElement to represent a reminder flag for an Appointment
	/// </summary>
	public class AppointmentReminderUIElement : UIElement {
		private Appointment appointment;

		/// <summary>
		/// Create a AppointmentReminderUIElement 
		/// </summary>
		/// <param name="parent">Parent of this element</param>
		/// <param name="appointment">Appointment to create element for</param>
		public AppointmentReminderUIElement( UIElement parent, Appointment appointment ) : base( parent ) {
			this.appointment = appointment;
		}

		/// <summary>
		/// Initialize element's appearance
		/// </summary>
		protected override void InitAppearance( ref AppearanceData appearance, ref AppearancePropFlags requestedProps ) {
			UltraMonthViewSingleBase ctl = (UltraMonthViewSingleBase)this.Control;

			// Resolving through the control gives the reminder the same colours as its
			// appointment.
			ctl.ResolveAppointmentAppearance( appointment, ref appearance, ref requestedProps );

			appearance.FontData.Name = "MS Outlook";
            // The font is set explicitly here, so FontData is cleared from the requested flags to
            // stop later resolution from overriding the symbol font.
            requestedProps = requestedProps & ~AppearancePropFlags.FontData;
		}

		/// <summary>
		/// No border
		/// </summary>
		public override UIElementBorderStyle BorderStyle {
			get {
				return UIElementBorderStyle.None;
			}
		}

		/// <summary>
		/// Clip children so that text is cut off, rather than drawn oddly
		/// </summary>
		protected override bool ClipChildren {
			get {
				return true;
			}
		}

		/// <summary>
		/// Position the reminder flag within the element
		/// </summary>
		protected override void PositionChildElements() {

			if ( this.childElementsCollection != null ) {
				// Dropping the old collection means each layout pass rebuilds exactly one child
				// instead of accumulating text elements.
				this.childElementsCollection = null;
			}

			// The single glyph is drawn in the symbol font set in InitAppearance, not as a letter.
			TextUIElement textElement = new TextUIElement( this, "A" );
			// The text fills the whole element, so clipping trims the glyph when space is tight.
			textElement.Rect = this.Rect;

			this.ChildElements.Add( textElement );
		}
	}
}
