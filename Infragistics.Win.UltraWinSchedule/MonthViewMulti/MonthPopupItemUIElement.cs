namespace Infragistics.Win.UltraWinSchedule.MonthViewMulti
{
	using System;
	using System.Windows.Forms;
	using System.Drawing;
	using System.ComponentModel;
	
	#region MonthPopupItemUIElement Class

	/// <summary>
	/// A UIElement object that represents an item displayed within the month popup.
	/// </summary>
	public class MonthPopupItemUIElement : DependentTextUIElement		 
	{
		#region Private Variables

		private int index;
		/// <summary>
		/// Starts as true so that the first CheckIfMouseOverElement call sees a change if the mouse
		/// turns out to be elsewhere; the constructor and Reset both recompute it straight away.
		/// </summary>
		private bool isMouseOver = true;
		#endregion // Private Variables
	
		#region Constructor
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="parent">Parent of this element</param>
		/// <param name="monthPopupControl">Month Popup control</param>
		/// <param name="index">The index of the item that this element represents.</param>
		public MonthPopupItemUIElement(UIElement parent, UltraMonthPopupControl monthPopupControl, int index)
			: base(parent, monthPopupControl)
		{
			this.index = index;
			// Passes false because the element is still being built or reused and has no painted
			// state yet, so a hover change here needs no repaint.
			this.CheckIfMouseOverElement(false);
		}

		#endregion // Constructor

		#region Properties
		#region Index

		/// <summary>
		/// The index of the item that this element represents.
		/// </summary>
		public int Index
		{
			get { return this.index; }
		}

		#endregion Index
		#endregion Properties

		#region Methods

		#region Reset

		/// <summary>
		/// Resets the element so that it can be used for a different item
		/// </summary>
		/// <param name="index">The new index</param>
		[EditorBrowsable(EditorBrowsableState.Advanced)]
		public void Reset(int index)
		{
			this.index = index;
			// Sets the flag before the check, as the constructor does, so a reused element starts
			// from the same state as a new one and keeps no hover from its previous item.
			this.isMouseOver = true;
			this.CheckIfMouseOverElement(false);
		}

		#endregion Reset
		#region OnMouseEnter

		/// <summary>
		/// Invoked when the mouse enters the element area.
		/// </summary>
		protected override void OnMouseEnter()
		{
			this.isMouseOver = true;
			this.Invalidate();
		}

		#endregion OnMouseEnter
		#region OnMouseLeave

		/// <summary>
		/// Invoked when the mouse leaves the element area.
		/// </summary>
		protected override void OnMouseLeave()
		{
			// Only the flag changes; the repaint below redraws the item in its non-hover look.
			this.isMouseOver = false;
			this.Invalidate();
		}

		#endregion OnMouseLeave
		#region DrawBackColor

		/// <summary>
		/// This is called to draw the element's background color. This method should be overridden if you want to customize the display of the element's background.
		/// </summary>
		/// <param name="drawParams">An object that contains parameters used to draw the element.</param>
		protected override void DrawBackColor(ref UIElementDrawParams drawParams)
		{
			// Fills only the area inside the borders, so the border drawn by the base element is
			// not painted over.
			drawParams.DrawBackColor(this.RectInsideBorders);
		}

		#endregion DrawBackColor
		#region IsMouseOver

		/// <summary>
		/// Returns true if the mouse is hovering over this element.
		/// </summary>
		/// <remarks>
		/// <para class="note">
		/// <b>Note: </b>Changing text doesn't invalidate surface, so sometimes IsMouseOver
		/// won't work immediately after text is changed.
		/// </para>
		/// </remarks>
		public bool IsMouseOver
		{
			get
			{
				// Polls the real cursor position on every read instead of trusting the enter and
				// leave events, which may not have fired yet after the item was reset or its text
				// changed.
				this.CheckIfMouseOverElement(false);
				return this.isMouseOver;
			}
		}

		#endregion IsMouseOver
		#region CheckIfMouseOverElement

		/// <summary>
		/// Checks if the mouse is currently over this element and updates the isMouseOver state accordingly.
		/// </summary>
		/// <param name="invalidate">True to invalidate the element when the state changes.</param>
		public void CheckIfMouseOverElement(bool invalidate)
		{
			// Control.MousePosition is in screen coordinates; PointInElement works in the
			// control's client coordinates, hence the conversion.
			Point mousePos = Control.MousePosition;
			mousePos = this.Control.PointToClient(mousePos);

			bool wasMouseOver = this.isMouseOver;

			this.isMouseOver = this.PointInElement(mousePos);

			// Repaints only when the caller asks and the hover state really flipped, which avoids
			// needless invalidation on repeated checks.
			if (invalidate && this.isMouseOver != wasMouseOver)
				this.Invalidate();
		}

		#endregion CheckIfMouseOverElement
		#endregion

		#region UIRole
		/// <summary>
		/// Returns the UIRole that is associated with this UIElement instance.
		/// </summary>
		public override Infragistics.Win.AppStyling.UIRole UIRole
		{
			get
			{
				// get the text provider associated with this element
				Infragistics.Win.IUIElementTextProvider provider = this.Provider;

				// get the UltraMonthPopupControl
				UltraMonthPopupControl monthPopupControl = provider as UltraMonthPopupControl;

				// Each step of this chain may yield null, when the provider is not a month popup
				// control or the control has no styling role, and the property then returns null
				// instead of throwing.
				UltraMonthViewMultiBase ultraMonthViewMulti = monthPopupControl != null ? monthPopupControl.MonthViewMulti : null;

				// get the control role
				UltraMonthViewMultiBaseRole containingControlRole = ultraMonthViewMulti != null ? ultraMonthViewMulti.ComponentRole as UltraMonthViewMultiBaseRole : null;

				// get the UIRole instance for this UIElement instance from the control role.
				MonthViewMultiBaseApplicationStylingRole elementRole = MonthViewMultiBaseApplicationStylingRole.MonthViewMultiMonthPopupItem;
				return containingControlRole != null ? containingControlRole.GetRole(elementRole) : null;
			}
		}
		#endregion // UIRole
	}
	#endregion MonthPopupItemUIElement Class
}
