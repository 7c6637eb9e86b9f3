using System.Drawing;

namespace Infragistics.Win.UltraWinSchedule.MonthViewSingle
{
	/// <summary>
	/// Represents the parent and container element associated with an all day activity.
	/// </summary>
	public class SingleDayAppointmentSubjectUIElement : UIElement
	{
		/// <summary>
		/// Initializes a new <see cref="SingleDayAppointmentSubjectUIElement"/>
		/// </summary>
		/// <param name="parent">The parent element.</param>
		public SingleDayAppointmentSubjectUIElement(UIElement parent) : base(parent)
		{
		}

		/// <summary>
		/// Overridden to not do anything
		/// </summary>
		protected override void DrawBackColor(ref UIElementDrawParams drawParams)
		{
		}

		/// <summary>
		/// Returns the element's border style.
		/// </summary>
		public override UIElementBorderStyle BorderStyle { get { return UIElementBorderStyle.None; } }

		/// <summary>
		/// Indicates whether child elements are to be clipped to the region of the element that is inside its borders and padding.
		/// </summary>
		protected override bool ClipChildren { get { return true; } }

		/// <summary>
		/// Adds one or more child elements to the element.
		/// </summary>
		protected override void PositionChildElements()
		{
			// The children are read through the ChildElements property before the field is
			// cleared, so the old editor element can still be reused.
			UIElementsCollection oldElements = this.ChildElements;
			if ( this.childElementsCollection != null )
			{
				this.childElementsCollection = null;
			}
			this.AddChildUIElements( oldElements );
		}

		#region OnMouseEnter

		/// <summary>
		/// Called when the mouse cursor moves into the element's rectangle.
		/// </summary>
		protected override void OnMouseEnter()
		{
			SingleDayAppointmentUIElement activityUIElement = this.GetAncestor( typeof( SingleDayAppointmentUIElement ) ) as SingleDayAppointmentUIElement;
			// The ancestor is assumed to be present; without a SingleDayAppointmentUIElement above
			// this element, this throws.
			if ( activityUIElement.ShouldDisplayTooltip )
			{
				UltraMonthViewSingleBase control = this.Control as UltraMonthViewSingleBase;

				// Build the structure of what we want to display.
				System.Text.StringBuilder tooltipText = new System.Text.StringBuilder(256);
				tooltipText.Append(activityUIElement.GetTimeRangeDisplayString(true));
				tooltipText.Append( " " );
				tooltipText.Append( UltraScheduleControlBase.GetAppointmentToolTipText( activityUIElement.Appointment, false ) );
             
				control.toolTip.ToolTipText = tooltipText.ToString();
			
				// Figure out where to show the tooltip.
				Rectangle tooltipRect = activityUIElement.Rect;
				Point screenPoint = control.PointToScreen(new Point(tooltipRect.X, tooltipRect.Y));
				// Only the width is fixed. The height stays the appointment element's height, and
				// the position is changed to screen coordinates.
				tooltipRect.Width = UltraScheduleControlBase.MINIMUM_ACTIVITY_TOOLTIP_WIDTH;
				tooltipRect.X = screenPoint.X;
				tooltipRect.Y = screenPoint.Y;

				// Show the tooltip
				control.toolTip.Show(tooltipRect);
			}

			base.OnMouseEnter();
		}

		#endregion //OnMouseEnter

        #region OnMouseLeave

        /// <summary>
        /// Called when the mouse cursor moves out of the element's rectangle.
        /// </summary>
        protected override void OnMouseLeave( )
        {
            UltraMonthViewSingleBase control = this.Control as UltraMonthViewSingleBase;
            if ( null != control && null != control.toolTip )
                control.toolTip.Hide( );

            base.OnMouseLeave( );
        }

        #endregion // OnMouseLeave

		/// <summary>
		/// Collects child elements to be added.
		/// </summary>
		/// <param name="oldElements"></param>
		private void AddChildUIElements(UIElementsCollection oldElements)
		{
			UltraMonthViewSingleBase control = (UltraMonthViewSingleBase)this.Control;
			SingleDayAppointmentUIElement activityUIElement = (SingleDayAppointmentUIElement)this.Parent;
			
			string locationString = "";
            if (activityUIElement.Appointment.Location.Length > 0)
                locationString = " (" + UltraScheduleControlBase.GetFirstLineOfString(activityUIElement.Appointment.Location) + ")";
			string displayString = string.Concat(UltraScheduleControlBase.GetFirstLineOfString(activityUIElement.Appointment.Subject), locationString);

			AppearanceData appData = new AppearanceData();
			AppearancePropFlags flags = 0;
            flags = AppearancePropFlags.AllRenderAndCursor;
			control.ResolveAppointmentAppearance(activityUIElement.Appointment, ref appData, ref flags);

			// images
			ImageUIElement imageUIElement = null;
			if (appData.HasPropertyBeenSet(Infragistics.Win.AppearancePropFlags.Image))
			{
				System.Drawing.Image img = (System.Drawing.Image)appData.Image;
				if (img != null)
				{
					imageUIElement = new ImageUIElement(this, img);

					// The image element is only added and aligned when an image was resolved.
					this.ChildElements.Add(imageUIElement);
					//
					ContentAlignment imageAlign 
						= control.ConvertHAlignVAlignToContentAlignment(appData.ImageHAlign, appData.ImageVAlign);
					control.AlignImageUIElement(imageUIElement, imageAlign);
				}
			}

			Font fontToCreate = control.Font;
			Font createdFont = null;
			if (appData.HasFontData)
			{
				// A font built from the appearance is disposed at the end of this method; the
				// control font is never disposed here.
				createdFont = appData.CreateFont(fontToCreate);
				if (createdFont != null)
					fontToCreate = createdFont;
			}

			// Add a subject text UI element if necessary.
			Appointment activity = activityUIElement.Appointment;
			IEditableActivity editableConnectorActivity = activity;

			// If the user is allowed to edit the embedded element, make the call to get one for editing.
			EmbeddableEditorBase editor = control.EditorInfoProvider.GetEditor(editableConnectorActivity);
			// The editor's element type is used to find an earlier embeddable element in the old
			// children, so the editor can reuse it.
			EmbeddableUIElementBase elem = ExtractExistingElement(oldElements, editor.GetEmbeddableElementType(), true) as EmbeddableUIElementBase;
        
			bool editingAllowed = control.ShouldIncludeEditElements( activity );

            EmbeddableUIElementBase subject = control.EditorInfoProvider.GetEditor( activity ).GetEmbeddableElement( this, control.EmbeddableEditorOwner, activity, editingAllowed, false, false, false, elem );
			Rectangle rect = this.RectInsideBorders;
			if (imageUIElement == null)
			{
				subject.Rect = rect;
			}
			else
			{
				int left = rect.Left;
				int top = rect.Top;
				int width = rect.Width;
				int height = rect.Height;

				// Process all image alignments.
				//
				if (appData.ImageHAlign == HAlign.Left)
				{
					left += imageUIElement.Rect.Width;
					width -= imageUIElement.Rect.Width;
				}
				else if (appData.ImageHAlign == HAlign.Right)
					width -= imageUIElement.Rect.Width;

				subject.Rect = new Rectangle(left, top, width, height);
			}

			// Resize the subject element vertically a little so that tall fonts aren't clipped
			subject.Rect = new Rectangle( subject.Rect.Left, subject.Rect.Top + 1, subject.Rect.Width, subject.Rect.Height - 2 ); 
			// Its children are rebuilt right away because the rectangle has just changed.
			subject.DirtyChildElements( true );
			subject.VerifyChildElements( true );
			
			base.ChildElements.Add(subject);

            if (control.ShowSymbolCharacters)
            {
                SymbolCharactersUIElement symbolUIElem = new SymbolCharactersUIElement(this, activity);

                Size symbolCharSize = symbolUIElem.GetSize();
                if (!symbolCharSize.IsEmpty)
                {
                    // The symbols are centred vertically in the full inner rectangle, which is not
                    // the subject's shrunk one. For a height of 20 and symbols 12 high, top is
                    // rect.Top+4.
                    int top = rect.Top + rect.Height / 2 - symbolCharSize.Height / 2;

                    symbolUIElem.Rect = new Rectangle(rect.Left, top, symbolCharSize.Width, symbolCharSize.Height);
                    this.ChildElements.Add(symbolUIElem);
                }

                // The subject is pushed right by the symbol width even when that width is 0, so an
                // empty size leaves it unchanged.
                subject.Rect = new Rectangle(subject.Rect.Left + symbolCharSize.Width, subject.Rect.Top, subject.Rect.Width - symbolCharSize.Width, subject.Rect.Height);
            }

			if (createdFont != null)
				createdFont.Dispose();
		}
	}
}
