using System.Drawing;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win.FormattedLinkLabel
{
	/// <summary>
	/// INTERNAL CLASS: Used for NodeBlock(s). Drives the tooltip creation process for UIElements associated with NodeBlocks.
	/// </summary>
	internal class NodeToolTipItem : IToolTipItem
	{
        #region Constructor

		// hide 
		private NodeToolTipItem() {}
        #endregion //Constructor

		#region SetToolTipItem

		/// <summary>
		/// Sets the IToolTipItem of the supplied elem to NodeToolTipItem.
		/// </summary>
		/// <param name="elem"></param>
		internal static void SetToolTipItem(UIElement elem)
		{
			//revert back to the 'default' tooltip item..
			NodeToolTipItem calendarToolTipItem = elem.ToolTipItem as NodeToolTipItem;
			// Clears any existing item first, so that each early return below leaves the element
			// with no node tooltip.
			elem.ToolTipItem = null;

            // we don't want to show tooltips for elements that are displayed inside a tooltip.
			EmbeddableUIElementBase embeddableElement = (EmbeddableUIElementBase)elem.GetAncestor(typeof(EmbeddableUIElementBase));
			// An element shown inside a tooltip never gets a tooltip of its own.
			if (embeddableElement != null && embeddableElement.IsToolTip)
				return;

            FormattedLinkEditor flee = embeddableElement != null
                ? embeddableElement.Editor as FormattedLinkEditor
                : null;

			// Only an explicit False turns this off; Default still shows title tooltips.
			if (null != flee && DefaultableBoolean.False == flee.ShowTitleToolTips)
				return;

			// don't reallocate more instances than we need
			if (null == calendarToolTipItem)
				calendarToolTipItem = new NodeToolTipItem();

			elem.ToolTipItem = calendarToolTipItem;
		}
		#endregion //SetToolTipItem
        
		#region GetToolTip

		/// <summary>
		/// The tooltip text is the resolved title of the node tied to the element. It is null when
		/// there is no element or node.
		/// </summary>
		private string GetToolTip(UIElement elem)
		{
			NodeBase node = elem != null
				? FormattedTextUIStateInfo.GetNode(elem)
				: null;

            return node == null ? null : node.TitleResolved;
		}
		#endregion //GetToolTip

		#region HasToolTip

		internal bool HasToolTip( UIElement elem )
		{
			string str = GetToolTip( elem );
			return str != null && str.Length > 0;
		}
		#endregion //HasToolTip

		#region GetToolTipInfo

		ToolTipInfo IToolTipItem.GetToolTipInfo(Point mousePosition, UIElement element, UIElement previousToolTipElement, ToolTipInfo toolTipInfoDefault)
		{
			string str = GetToolTip(element);

            if (str != null && str.Length > 0)
			{
                toolTipInfoDefault.ToolTipText = str;
                // The default info is returned unchanged when there is no title.
                toolTipInfoDefault.DelayUntilMouseHover = true;
			}

			return toolTipInfoDefault;
		}
		#endregion //GetToolTipInfo
	}
}
