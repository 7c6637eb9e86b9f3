using System;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.FormattedLinkLabel
{
	#region SectionUIElement Class
	/// <summary>
	/// A simple intermediary element that gets added to the hierarchy of the FormattedTextUIElement.
	/// This type of element may be added as a child of the FormattedTextUIElement.
	/// </summary>
	public class SectionUIElement : UIElement
	{
		#region Private Variables

		/// <summary>
		/// Selection rectangle relative to this element; Empty means no selection is drawn.
		/// </summary>
		private Rectangle			selectedPortion = Rectangle.Empty;
		private NodeBase			node;
		private bool				shouldDrawBackColor;
		/// <summary>
		/// Empty means this section covers none of the node's text.
		/// </summary>
		private EditInfo.Range		caretRange = EditInfo.Range.Empty;

		#endregion //Private Variables

		#region Constructor
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="parent">The parent element for this element.</param>
		public SectionUIElement( UIElement parent ) : base( parent )
		{
		}
		#endregion //Constructor

		#region Public Properties

		#region Node
		/// <summary>
		/// Returns the <see cref="Node"/> associated with this element.
		/// </summary>
		internal NodeBase Node
		{
			get { return this.node; }
		}
		#endregion //Node

		#region FormattedTextElem

		/// <summary>
		/// Gets the parent formatted text elem.
		/// </summary>
		/// <value>The parent formatted text elem.</value>
		internal virtual FormattedTextUIElement FormattedTextElem
		{
			get
			{
				return ( FormattedTextUIElement ) this.GetAncestor( typeof( FormattedTextUIElement ) );
			}
		}

		#endregion FormattedTextElem
		
		#endregion //Public Properties

		#region Internal Properties
		#region UIStateInfo

		/// <summary>
		/// Returns the <see cref="FormattedTextUIStateInfo"/> instance associated with the <see cref="FormattedTextUIElement"/>.
		/// </summary>
		internal virtual FormattedTextUIStateInfo UIStateInfo
		{
			get
			{
				FormattedTextUIElement formattedTextElem = this.FormattedTextElem;
				if ( null == formattedTextElem )
					return null;

				return formattedTextElem.UIStateInfo;
			}
		}

		#endregion //UIStateInfo

		#endregion //Internal Properties

		#region Internal Methods

		#region Initialize

		/// <summary>
		/// Initializes the element
		/// </summary>
		/// <param name="node">The node associated with this element</param>
		internal void Initialize( NodeBase node )
		{
			// Sets the node as the primary context and clears any selection left from an earlier
			// node.
			Debug.Assert( null != node, "The node must be set before Initialize is called!" );

			this.node = node;
			this.PrimaryContext = this.node;
			this.ResetEditInfo( );
		}
		#endregion //Initialize

		#region ResetEditInfo

		/// <summary>
		/// Resets the editing information.
		/// </summary>
		internal virtual void ResetEditInfo( )
		{
			this.selectedPortion = Rectangle.Empty;
		}
		#endregion //ResetEditInfo

		#region InitializeEditInfo
		/// <summary>
		/// Initializes the element's editing information from the specified cache.
		/// </summary>
		/// <param name="cache">The cache to store data in.</param>
		internal virtual void InitializeEditInfo( PositionElementsCache cache )
		{
			// Get the EditInfo cache.
			EditInfo editInfo = cache.EditInfo;
			
			// Get the node.
			NodeBase node = this.Node;

			if ( null != node && null != editInfo )
			{
				// Reset the selected portion.
				this.selectedPortion = Rectangle.Empty;

				// Get the ranges of the selection and the node's caret.
				EditInfo.Range selectionRange = editInfo.CurrentSelection;
				// The node's caret range is absolute, so the selection is shifted to start at zero
				// for this node; for example, selection 12–15 with node start 10 becomes 2–5.
				EditInfo.Range nodeCaretRange = editInfo.CaretInfoCache.GetCaretRange( node );

				// Adjust the selection range to exclude 'selection' in play that is
				// outside the range of text represented by the current element.
				if ( selectionRange.IntersectsWith( nodeCaretRange ) )
				{
					selectionRange.Intersect( nodeCaretRange );

					// Adjust the range to be relative to the beginning of this element's
					// caret range.
					selectionRange.Offset( -nodeCaretRange.Start );

					// Get the location to represenet the selection.
					this.selectedPortion = this.GetSelectionRect( cache, selectionRange );
				}
			}
		}
		#endregion //InitializeEditInfo	
    
		#region GetSelectedRectHelper
		
		/// <summary>
		/// Helper	 method that returns the portion of the element that represent the selection.
		/// </summary>
		/// <returns>The rectangle representing the selected portion of the element.</returns>
		internal Rectangle GetSelectedRectHelper()
		{
			// Get a reference to locally used variable.
			Rectangle selectedRect = this.selectedPortion;

			// If the rect isn't empty
			if (false == selectedRect.IsEmpty)
			{
				// Offset it.
				selectedRect.Offset(this.Rect.Location);
			}

			// Return the rectangle
			return selectedRect;
		}

		#endregion //GetSelectedRectHelper

		#region CaretRange

		/// <summary>
		/// Gets / sets the range in the node's text that represents this element. If <see cref="Range.Empty"/>
		/// it indicates that no portion of this element represents any portion of the node's text.
		/// </summary>
		internal EditInfo.Range CaretRange
		{
			get { return this.caretRange; }
			set { this.caretRange = value; }
		}
        
		#endregion //CaretRange	
    
		#region GetCaretPositionFromPoint
		/// <summary>
		/// Returns the index within the node's text into which the user would be placing the cursor if clicking
		/// on the portion of the element underneath the specified point.
		/// </summary>
		/// <param name="cache">The cache containing information about the <see cref="FormattedTextUIElement"/> being positioned.</param>
		/// <param name="location">The location relative to the element.</param>
		/// <returns>The index within the node's text. A value of -1 indicates the element doesn't represent a position within the node's text.</returns>
		internal virtual int GetCaretPositionFromPoint( PositionElementsCache cache, Point location )
		{
			// If we have children, see if any child is to the left or right
			// of the location. If it is, invoke this method on the child.
			if (this.HasChildElements)
			{
                SectionUIElement section;

                // First try for a child to the left.
                section = EditInfo.GetClosestSectionElemToLeft(this.ChildElements, location);
                // Children are tried to the left, then right, above and below; the first match
                // handles the request recursively.
                if (null == section)
                {
                    // Now try for one to the right.
                    section = EditInfo.GetClosestSectionElemToRight(this.ChildElements, location);
                }
                // Search above and below, as well.
                if (null == section)
                {
                    section = EditInfo.GetClosestSectionElemAbove(this.ChildElements, location);
                }
                if (null == section)
                {
                    section = EditInfo.GetClosestSectionElemBelow(this.ChildElements, location);
                }

                if (null != section)
                {
                    return section.GetCaretPositionFromPoint(cache, location);
                }
            }

			// First, get our caret range.
			EditInfo.Range caretRange = this.CaretRange;
			// -1 tells the caller that this section covers no text.
			if (caretRange.IsEmpty)
			{
				// This section doesn't cover any text, so return -1.
				return -1;
			}

			// The caret position is recorded as a position in the formatted text.
			// We want to take the range of the caret and add the offset of this node.
			return this.CaretRange.End + cache.EditInfo.GetNodeCaretStartPosition(this.Node);
		}
		#endregion //GetCaretPositionFromPoint

		#region GetSelectionRect
		/// <summary>
		/// Returns the part of this element representing the portion of this element
		/// selected, relative to this element.
		/// </summary>
		/// <param name="cache">The cache for the element.</param>
		/// <param name="selectionRange">This element's range of text that is selected.</param>
		/// <returns>The rectangle representing the selection area, relative to this element.</returns>
		internal Rectangle GetSelectionRect(PositionElementsCache cache, EditInfo.Range selectionRange)
		{
			// The caret position -1 is passed so that only the selection rectangle is computed.
			Rectangle selectedPortion, caretPortion;

			// Call the helper method.
			this.GetCaretAndSelectionRects(cache, selectionRange, -1, out selectedPortion, out caretPortion);

			// Return the selected portion.
			return selectedPortion;
		}
		#endregion //GetSelectionRect

		#region GetCaretRect
        /// <summary>
        /// Returns the part of this element representing the position of the caret.
        /// </summary>
        /// <param name="cache">The cache for the element.</param>
        /// <param name="caretPosition">The current position of the caret.</param>
        /// <returns>The rectangle representing the position of the caret, relative to this element.</returns>
		internal Rectangle GetCaretRect( PositionElementsCache cache, int caretPosition )
		{
			Rectangle selectedPortion, caretPortion;

			// Call the helper method.
            this.GetCaretAndSelectionRects(cache, EditInfo.Range.Empty, caretPosition, out selectedPortion, out caretPortion );

			// Return the caret portion.
			return caretPortion;
		}
		#endregion //GetCaretRect

		#region GetCaretAndSelectionRects
        /// <summary>
        /// Returns the part of this element representing the selection and position of the caret.
        /// </summary>
        /// <param name="cache">The cache for the element.</param>
        /// <param name="selectionRange">The location of text that is selected, relative to the node's text.</param>
        /// <param name="caretPosition">The current position of the caret.</param>
        /// <param name="selectionRect">The portion of this element that represents the selected portion of this element.</param>
        /// <param name="caretRect">The portion of this element that represents the caret's position; this will be Rectangle.Empty if the
        /// cursor doesn't intersect this element.</param>
        internal virtual void GetCaretAndSelectionRects( PositionElementsCache cache, EditInfo.Range selectionRange, int caretPosition, out Rectangle selectionRect, out Rectangle caretRect )
		{
			// Initialize both out values to Rectangle.Empty.
			selectionRect = Rectangle.Empty;
			// Both outputs stay Empty when there is no edit info or the section covers no text.
			caretRect = Rectangle.Empty;

			// This implementation simply returns the caret / selection at
			// the front or end of the element, depending of course, on
			// whether this element represents the selected area / is under the caret.
			// Derived classes may do more sophisticated behaviors.
			EditInfo editInfo = cache.EditInfo;
			Rectangle ourArea = this.Rect;
			EditInfo.Range caretRange = this.CaretRange;

			if (null == editInfo || caretRange.IsEmpty)
				return;

			// If the area is fully covered, the entire rectangle gets returned.
			if (caretRange.Equals(selectionRange))
			{
				// Return a Rectangle representing the entire control.
				selectionRect = new Rectangle(0, 0, ourArea.Width, ourArea.Height);
			}
			
			// Otherwise, return just a portion.
			if (caretPosition == caretRange.Start)
			{
				// Return a width of 1px to represent the cursor at the start of this element.
				caretRect = new Rectangle(0, 0, 1, ourArea.Height);
			}
			else if (caretPosition == caretRange.End)
			{
				// Return a width of 1px to represent the cursor at the end of this element.
				caretRect = new Rectangle(ourArea.Width, 0, 1, ourArea.Height);
			}
		}
		#endregion //GetCaretAndSelectionRects	
    
		#endregion //Internal Methods

		#region Base Class Overloads

		#region InitAppearance
		/// <summary>
		/// Overridden. Initializes the Appearance
		/// </summary>
		/// <param name="appData">The <see cref="Infragistics.Win.AppearanceData"/> structure to be updated with values from the inheritance chain.</param>
		/// <param name="flags">The <see cref="Infragistics.Win.AppearancePropFlags"/> enum values identifying which properties of the structure need to be updated.</param>
		protected override void InitAppearance( ref AppearanceData appData, ref AppearancePropFlags flags )
		{
			NodeBase node = this.Node;
			if ( node != null )
			{
				// Back color is drawn only if it was still unresolved before this call and the
				// node resolved it.
				bool shouldDraw = flags.HasFlag( AppearancePropFlags.BackColor );
                
				node.ResolveAppearance( ref appData, ref flags, this );

				if ( shouldDraw )
					this.shouldDrawBackColor = !flags.HasFlag( AppearancePropFlags.BackColor );
			}
		}
		#endregion //InitAppearance
        
		#region DrawBackColor
		/// <summary>
		/// Draws the <see cref="AppearanceData.BackColor"/>
		/// </summary>
		/// <param name="drawParams">The <see cref="UIElementDrawParams"/>.</param>
		protected override void DrawBackColor( ref UIElementDrawParams drawParams )
		{
			// If the appearance has a background color then draw it
			if (this.shouldDrawBackColor)
				base.DrawBackColor(ref drawParams);
			
			// Draw the selected portion behind the text
			if ( ! this.selectedPortion.IsEmpty )
			{
				// Get the portion that represent the selection.
				Rectangle selectedRect = this.GetSelectedRectHelper();

				// Set the background color of the DrawParams to the color representing selection.
				drawParams.AppearanceData.BackColor = SystemColors.Highlight;

				// Get a reference to the graphics object.
				Graphics graphics = drawParams.Graphics;

				// Save the clip region.
				Region clipRegion = graphics.Clip;

				// Intersect the clipping region with the area to be drawn for selected.
				graphics.IntersectClip(selectedRect);

				// Back color should now draw.
				drawParams.DrawBackColor(selectedRect);

				// Restore the clip region.
				graphics.Clip = clipRegion;

				if ( null != clipRegion )
					clipRegion.Dispose( );
			}
		}
		#endregion //DrawBackColor

		#region DrawImageBackground
		
		/// <summary>
		/// We don't support image background support for the text which is drawn in the link area.
		/// </summary>
		/// <param name="drawParams"></param>
		protected override void DrawImageBackground( ref UIElementDrawParams drawParams )
		{
		}

		#endregion DrawImageBackground

		#region PositionChildElements
		/// <summary>
		/// Positions the child elements.
		/// </summary>
		protected override void PositionChildElements()
		{
			// A section has no children of its own; positioning only attaches the node's tooltip.
			NodeToolTipItem.SetToolTipItem( this );
		}
		#endregion //PositionChildElements

		#endregion //Base Class Overloads
	}
	#endregion //SectionUIElement Class
}
