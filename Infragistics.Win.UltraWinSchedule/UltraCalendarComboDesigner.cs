/*
 * Gives UltraCalendarCombo its design-time behavior: limited resizing, a smart-tag panel and a
 * text baseline for snap lines. While AutoSize is on, SelectionRules drops the top and bottom
 * sizing handles. ActionLists builds a single action list on first use. That list adds a
 * spin-buttons toggle and a link to the DateButtons editor after the schedule-wide items from its
 * base class. GetTextBaseLine finds the combo's text element and reports where one line of text in
 * the resolved font ends.
 */
using System.Text;

using Infragistics.Shared;
using System.ComponentModel;
using System.ComponentModel.Design;
using Infragistics.Win.Design;

namespace Infragistics.Win.UltraWinSchedule
{
    #region UltraCalendarComboDesigner

    /// <summary>
    /// Designer for <see cref="UltraCalendarCombo"/>
    /// </summary>
    public class UltraCalendarComboDesigner : UltraControlDesigner
    {
        #region Private Members

        /// <summary>
        /// Built on the first ActionLists read, and the same collection is returned on every later
        /// read.
        /// </summary>
        private DesignerActionListCollection actionLists;

        #endregion // Private Members

        #region Base Class Overrides

        /// <summary>
        /// Gets the selection rules that indicate the movement capabilities of a component.
        /// </summary>
        public override System.Windows.Forms.Design.SelectionRules SelectionRules
        {
            get
            {
                UltraCalendarCombo ctrl = this.Control as UltraCalendarCombo;
                // With AutoSize on, the height cannot be dragged at design time, while the other
                // base rules are kept.
                if (ctrl != null && ctrl.AutoSize)
                    return base.SelectionRules
                        & ~System.Windows.Forms.Design.SelectionRules.BottomSizeable
                        & ~System.Windows.Forms.Design.SelectionRules.TopSizeable;
                else
                    return base.SelectionRules;
            }
        }

        /// <summary>
        /// Supports Infragistics-specific smart tag lists and context menus.
        /// </summary>
        public override DesignerActionListCollection ActionLists
        {
            get
            {
                if (this.actionLists == null)
                {
                    this.actionLists = new DesignerActionListCollection();
                    // Each designer holds exactly one action list, bound to the control it
                    // designs.
                    this.actionLists.Add(new UltraCalendarComboActionList(this.Control as UltraCalendarCombo));
                }
                return this.actionLists;
            }
        }

        #endregion // Base Class Overrides

        #region UltraCalendarComboActionList Nested Class

        /// <summary>
        /// ActionList class for <see cref="UltraCalendarCombo"/>.
        /// </summary>
        public class UltraCalendarComboActionList : UltraScheduleActionListBase<UltraCalendarCombo>
        {
            /// <summary>
            /// Creates a new <see cref="UltraCalendarComboActionList"/> instance
            /// </summary>
            public UltraCalendarComboActionList(UltraCalendarCombo product) : base(product) { }

            protected override void CreateActionItems(DesignerActionItemCollection actionItems)
            {
                // The base items are added first, so CalendarLook, CalendarInfo and any Dock or
                // owner style entries appear above the two combo-specific entries.
                base.CreateActionItems(actionItems);

                // The item is bound by name to the SpinButtonsVisible property of this action
                // list, so the string has to match that property's name.
                actionItems.Add(new DesignerActionPropertyItem("SpinButtonsVisible", SR.GetString("UltraCalendarComboActionList_P_SpinButtonsVisible_DisplayName"), GetCategory("SpinButtonsVisible"), GetDescription("SpinButtonsVisible")));
                // The method item calls EditDateButtons by name on this list; its category is
                // taken from the DateButtons property.
                actionItems.Add(new DesignerActionMethodItem(this, "EditDateButtons", SR.GetString("UltraCalendarComboActionList_M_EditDateButtons_DisplayName"), GetCategory("DateButtons"), SR.GetString("UltraCalendarComboActionList_M_EditDateButtons_Description")));
            }

            #region SpinButtonsVisible

            /// <summary>
            /// Gets/Set the value for the SpinButtonsVisible property.
            /// </summary>
            public bool SpinButtonsVisible
            {
                // Reads and writes go through the base class helpers, keyed by the product's
                // property name.
                get { return this.GetValueTypeValue<bool>("SpinButtonsVisible"); }
                set { this.SetValue("SpinButtonsVisible", value); }
            }

            #endregion // SpinButtonsVisible

            #region EditDateButtons

            /// <summary>
            /// Invokes the editor for the DateButtons property.
            /// </summary>
            public void EditDateButtons()
            {
                // Opens the type editor registered for the combo's DateButtons property.
                this.ShowUITypeEditor("DateButtons");
            }
            #endregion EditDateButtons
        }
        #endregion
        #region GetTextBaseLine

        // Overrode to support SnapLines for the cal combo's text area.
        //
        protected override DefaultableInteger GetTextBaseLine()
        {
            UltraCalendarCombo ctl = this.Control as UltraCalendarCombo;

            // The font comes from the control's appearance first.
            System.Drawing.Font fontToUse = ctl.Appearance.CreateFont( ctl.Font );

            // If the appearance produces no font, the control's own font is used.
            if ( fontToUse == null )
                fontToUse = ctl.Font;

            TextUIElementBase textItem = ctl.UIElement.GetDescendant( typeof(TextUIElementBase) ) as TextUIElementBase;

            // If the combo has no text element yet, no baseline is reported.
            if ( textItem == null )
                return DefaultableInteger.Default;
            
            System.Drawing.Rectangle rect = textItem.TextArea;

			// The baseline is the text area's top plus one line's height. For example, a text area
			// from 3 to 18 with a line height of 13 gives a baseline of 16.
			int textHeight = Utilities.GetTextHeight(this.Control, System.Drawing.ContentAlignment.TopLeft, fontToUse);
			int position = rect.Top + textHeight;

			// If one line would end below the text area, the default value is returned instead of
			// a position outside it.
			if ( position > rect.Bottom )
                return DefaultableInteger.Default;

            DefaultableInteger di = new DefaultableInteger( position );
            
            return di;
        }

        #endregion // GetTextBaseline
    }

    #endregion // UltraCalendarComboDesigner
}
