/*
 * Tracks mouse state for one formatted-text element so that the nodes it draws can hot-track, show
 * a pressed look and take clicks, and it caches the StringFormat used to draw that text. Mouse
 * events come in through OnMouseMove, OnElementMouseDown and OnElementMouseUp. These keep the last
 * hovered node and the pressed node, and repaint only the parts of the element tree whose nodes
 * ask for it through ShouldInvalidate. When the ancestor embeddable element exposes an EditInfo, a
 * press without Ctrl starts a drag through it instead of the node press handling.
 */
#region Using directives
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using Microsoft.Win32;
using Infragistics.Shared;
using Infragistics.Win;

#endregion // Using directives


namespace Infragistics.Win.FormattedLinkLabel
{
	#region FormattedTextUIStateInfo Class
	internal class FormattedTextUIStateInfo
	{
		/// <summary>
		/// Last element passed to SyncElemUnderMouse, so repeated moves over the same element
		/// return before any node lookup.
		/// </summary>
		private UIElement                           lastElemUnderMouse      = null;
		/// <summary>
		/// Node resolved from the hovered element; IsNodeHotTracked tests nodes against it.
		/// </summary>
		private NodeBase												lastNodeUnderMouse      = null;
		private FormattedTextUIElement              formattedTextElem       = null;
		private IFormattedLinkLabelOwner						owner                   = null;
		/// <summary>
		/// Node pressed by the last non-drag mouse down; it is cleared on mouse up, or by
		/// IsMouseDownOnNode once no button is held.
		/// </summary>
		private NodeBase                            mouseDownNode           = null;
		/// <summary>
		/// Owned by this object: it is disposed when replaced or in ClearCache, so callers must not
		/// dispose the instance they are handed.
		/// </summary>
		private StringFormat                        cachedStringFormat      = null;

		#region Constructor
		
		internal FormattedTextUIStateInfo(FormattedTextUIElement formattedTextElem)
		{
			if (null == formattedTextElem)
				throw new ArgumentNullException();

			this.formattedTextElem = formattedTextElem;			
			this.owner = this.formattedTextElem.LinkLabelOwner;
		}

		#endregion //Constructor
		
		#region Methods

		#region GetCachedStringFormat

		/// <summary>
		/// Maps the horizontal alignment to a StringAlignment: Right gives Far, Center gives
		/// Center, and any other value gives Near.
		/// </summary>
		internal StringFormat GetCachedStringFormat(ref UIElementDrawParams drawParams)
		{
			StringAlignment align = StringAlignment.Near;

			HAlign textAlign = drawParams.AppearanceData.TextHAlign;

			if ( HAlign.Right == textAlign )
				align = StringAlignment.Far;
			else if ( HAlign.Center == textAlign )
				align = StringAlignment.Center;
			
			// The format is rebuilt only when the alignment changes; drawing left-aligned and then
			// right-aligned text disposes the Near format and creates a Far one.
			if ( null == this.cachedStringFormat ||
				 this.cachedStringFormat.Alignment != align )
			{
				if ( null != this.cachedStringFormat)
					this.cachedStringFormat.Dispose();

				this.cachedStringFormat = PositionElementsCache.CreateStringFormat(true);
				cachedStringFormat.Alignment = align;
			}

			return this.cachedStringFormat;
		}

		#endregion //GetCachedStringFormat

		#region ClearCache
		
		internal void ClearCache()
		{
			if (cachedStringFormat != null)
			{
				cachedStringFormat.Dispose();
				cachedStringFormat = null;
			}
		}

		#endregion //ClearCache
		
		#region Owner

		internal IFormattedLinkLabelOwner Owner
		{
			get
			{
				return this.owner;
			}
		}

		#endregion //Owner

		#region IsNodeHotTracked
		internal bool IsNodeHotTracked( NodeBase node )
		{
			// A node counts as hot-tracked when the hovered node satisfies node.IsAncestorOf, so
			// an enclosing node can show hover state for any hovered node it contains.
			return null != this.lastNodeUnderMouse && node.IsAncestorOf( this.lastNodeUnderMouse );
		}
		#endregion

		#region IsMouseDownOnNode

		internal bool IsMouseDownOnNode(NodeBase node)
		{
			bool isMouseDown = null != this.mouseDownNode && node.IsAncestorOf(this.mouseDownNode);

			// A press still recorded while no button is held is treated as stale: it is repainted
			// and cleared here, and false is returned.
			if ( isMouseDown && Control.MouseButtons == MouseButtons.None )
			{
				isMouseDown = false;
				this.InvalidateAncestors(this.mouseDownNode, UIElementInputType.MouseDownUp);
				this.mouseDownNode = null;
			}

			return isMouseDown;
		}

		#endregion //IsMouseDownOnNode

		#region GetNode

		internal static NodeBase GetNode(UIElement elem)
		{
			if (null == elem)
				return null;

			// Walks up the element context chain to the nearest NodeBase, so an element with no
			// node of its own resolves to its parent's node.
			return (NodeBase)elem.GetContext(typeof(NodeBase), true);
		}

		#endregion //GetNode

		#region SyncElemUnderMouse

		internal void SyncElemUnderMouse(UIElement newElemUnderMouse)
		{
			if (lastElemUnderMouse == newElemUnderMouse)
				return;

			this.lastElemUnderMouse = newElemUnderMouse;

			NodeBase newNodeUnderMouse = FormattedTextUIStateInfo.GetNode(newElemUnderMouse);

			if (this.lastNodeUnderMouse == newNodeUnderMouse)
				return;

			// Leave events run from the old node up to, but not including, the common ancestor,
			// and enter events run from below it down to the new node; moving from A>B>C to A>B>D
			// raises leave for C and enter for D only.
			NodeBase commonAncestor = NodeBase.GetCommonAncestor(newNodeUnderMouse, this.lastNodeUnderMouse);

			OnNodeEnterLeaveHelper(commonAncestor, this.lastNodeUnderMouse, false);

			this.lastNodeUnderMouse = newNodeUnderMouse;

			OnNodeEnterLeaveHelper(commonAncestor, newNodeUnderMouse, true);

			this.lastNodeUnderMouse = newNodeUnderMouse;
		}

		#endregion //SyncElemUnderMouse

		#region OnNodeEnterLeaveHelper

		/// <summary>
		/// Leaving calls OnNodeEnterLeave before recursing, so innermost nodes go first; entering
		/// calls it after recursing, so outermost nodes go first. Null nodes and the ceiling stop
		/// the recursion.
		/// </summary>
		private void OnNodeEnterLeaveHelper(NodeBase ceiling, NodeBase node, bool enter)
		{
			if (node != ceiling && null != node)
			{
				if (false == enter)
					this.OnNodeEnterLeave(node, true);

				this.OnNodeEnterLeaveHelper(ceiling, node.Parent, enter);

				if (true == enter)
					this.OnNodeEnterLeave(node, false);
			}
		}

		#endregion //OnNodeEnterLeaveHelper

		#region OnNodeEnterLeave

		internal void OnNodeEnterLeave(NodeBase node, bool enter)
		{
			// Only nodes that report a visual change for enter/leave are repainted, and their
			// elements have their child elements dirtied, not just invalidated.
			if (false == node.ShouldInvalidate(this, UIElementInputType.MouseEnterLeave))
				return;

			this.InvalidateDescendants(node, true);
		}

		#endregion //OnNodeEnterLeave

		#region InvalidateDescendants

		internal void InvalidateDescendants(NodeBase node)
		{
			this.InvalidateDescendants(node, false);
		}

		internal void InvalidateDescendants(NodeBase node, bool dirtyElem)
		{
			this.InvalidateDescendants(node, this.formattedTextElem, dirtyElem);
		}

		internal void InvalidateDescendants(NodeBase node, UIElement elem, bool dirtyElem)
		{
			NodeBase elemNode = GetNode(elem);

			// The first element whose node falls under node is handled and its subtree is not
			// searched further; other elements pass the search on to their children.
			if (null != elemNode && elemNode.IsDescendantOf(node))
			{
				if (dirtyElem)
					elem.DirtyChildElements();
				else
					elem.Invalidate();
			}
			else if (elem.HasChildElements)
			{
				foreach (UIElement childElem in elem.ChildElements)
					this.InvalidateDescendants(node, childElem, dirtyElem);
			}
		}

		#endregion //InvalidateDescendants

		#region GetCurrMousePos

		private Point GetCurrMousePos(UIElement elem)
		{
			Control control = null != elem ? elem.Control : null;
			Point screenPos = Control.MousePosition;

			if (null == control)
				return screenPos;

			// Converts the screen cursor position into the client coordinates of the element's
			// control; without a control the screen point is returned unchanged.
			return control.PointToClient(screenPos);
		}

		#endregion //GetCurrMousePos

		#region OnElementClicked

		internal void OnElementClicked(UIElement elem)
		{
			NodeBase node = FormattedTextUIStateInfo.GetNode(elem);

			if (null != node)
				node.OnClick(this, elem, this.GetCurrMousePos(elem));
		}

		#endregion //OnElementClicked

		#region InvalidateAncestors

		private void InvalidateAncestors(NodeBase node, UIElementInputType inputType)
		{
			// Climbs to the root and keeps the outermost node that wants a repaint for this input;
			// if none does, the starting node itself is repainted.
			NodeBase ceilingNode = node;

			while (null != node)
			{
				if (node.ShouldInvalidate(this, inputType))
					ceilingNode = node;

				node = node.Parent;
			}

			if (null != ceilingNode)
				this.InvalidateDescendants(ceilingNode);
		}

		#endregion //InvalidateAncestors

		#region OnElementMouseDown

		internal void OnElementMouseDown(UIElement elem, System.Windows.Forms.MouseEventArgs eventArgs, out bool captureMouse)
		{
			captureMouse = false;
			Point pt = new Point(eventArgs.X, eventArgs.Y);

			// In edit mode a plain press starts a drag selection, and the mouse is captured only
			// if the drag actually began; Ctrl+press falls through to the node handling, for
			// example to follow a link.
			if ( null != this.EditInfo && false == this.IsControlKeyDown )
			{
				this.EditInfo.OnDragStart( pt );
				captureMouse = this.EditInfo.IsDragging;
				return;
			}

			NodeBase elemNode = FormattedTextUIStateInfo.GetNode(elem);

			// The old pressed node is repainted before the reference moves, so it loses its
			// pressed look.
			if (null != this.mouseDownNode)
				InvalidateAncestors(this.mouseDownNode, UIElementInputType.MouseDownUp);

			this.mouseDownNode = elemNode;

			if (null != this.mouseDownNode)
			{
				InvalidateAncestors(this.mouseDownNode, UIElementInputType.MouseDownUp);
				this.mouseDownNode.OnMouseDown(this, elem, eventArgs);
			}
		}

		#endregion //OnElementMouseDown

		#region OnMouseMove

		internal void OnMouseMove( UIElement elemUnderMouse, MouseEventArgs e )
		{
			Point pt = new Point(e.X, e.Y);

			// Hover tracking is updated on every move, even during a drag.
			this.SyncElemUnderMouse( elemUnderMouse );

			if ( null != this.EditInfo && this.EditInfo.IsDragging )
				this.EditInfo.OnDragMove( pt );
		}

		#endregion //OnMouseMove

		#region OnElementMouseUp

		internal void OnElementMouseUp(UIElement elemUnderMouse, System.Windows.Forms.MouseEventArgs eventArgs)
		{
			Point pt = new Point(eventArgs.X, eventArgs.Y);

			// Ending a drag returns early and leaves any recorded pressed node to be cleared later
			// by IsMouseDownOnNode.
			if ( null != this.EditInfo && this.EditInfo.IsDragging )
			{
				this.EditInfo.OnDragEnd( pt );
				return;
			}

			if (null != this.mouseDownNode)
				InvalidateAncestors(this.mouseDownNode, UIElementInputType.MouseDownUp);

			this.mouseDownNode = null;
		}

		#endregion //OnElementMouseUp

		#region EditInfo
		internal EditInfo EditInfo
		{
			get
			{
				// Found again on each access by searching the element's ancestors for the
				// embeddable element.
				FormattedLinkEmbeddableUIElement embeddable = (FormattedLinkEmbeddableUIElement)this.formattedTextElem.GetAncestor(typeof(FormattedLinkEmbeddableUIElement));
				return embeddable.EditInfo;
			}
		}
		#endregion // EditInfo

		#region IsInEditMode
		internal bool IsInEditMode
		{
			get
			{
				return null != this.EditInfo;
			}
		}
		#endregion // IsInEditMode

		#region IsControlKeyDown
		internal bool IsControlKeyDown
		{
			get
			{
				// Tests only the Ctrl bit, so Ctrl+Shift or Ctrl+Alt also count as Ctrl held.
				return (int)Keys.Control == ( (int)Keys.Control & (int)Control.ModifierKeys );
			}
		}
		#endregion // IsControlKeyDown

		#endregion //Methods

	}
	#endregion //FormattedTextUIStateInfo Class
}
