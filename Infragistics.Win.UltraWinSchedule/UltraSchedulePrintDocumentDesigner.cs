using System.Text;
using Infragistics.Shared;
using System.ComponentModel.Design;
using System.Windows.Forms.Design;
using System.Windows.Forms;
using System.ComponentModel.Design.Serialization;
using System.ComponentModel;

namespace Infragistics.Win.UltraWinSchedule
{
	#region UltraSchedulePrintDocumentDesigner

	/// <summary>
	/// <see cref="System.ComponentModel.Design.ComponentDesigner"/> instance that provides desing-time services for a <see cref="UltraSchedulePrintDocument"/>.
	/// </summary> 
	public class UltraSchedulePrintDocumentDesigner : UltraComponentDesigner
	{
		/// <summary>
		/// Built on first read of ActionLists and then reused, so the designer keeps handing out
		/// the same list instance.
		/// </summary>
		private DesignerActionListCollection actionLists;
		#region ActionLists

		/// <summary>
		/// Gets the collection of <see cref="System.ComponentModel.Design.DesignerActionList"/> instances for the designer.
		/// </summary>
		public override DesignerActionListCollection ActionLists
		{
			get
			{
				// Lazy creation means the action list is bound to whatever Component holds at
				// first access; later reads never rebuild it.
				if (this.actionLists == null)
				{
					this.actionLists = new DesignerActionListCollection();
					// The "as" cast yields null when the component is not an
					// UltraSchedulePrintDocument, and that null is passed on to the list
					// unchanged.
					this.actionLists.Add(new UltraSchedulePrintDocumentActionList(this.Component as UltraSchedulePrintDocument));
				}

				return this.actionLists;
			}
		} 
		#endregion //ActionLists

		#region UltraSchedulePrintDocumentActionList

		/// <summary>
		/// <see cref="DesignerActionList"/> used for configuring a <see cref="UltraSchedulePrintDocument"/> instance.
		/// </summary>
		public class UltraSchedulePrintDocumentActionList : UltraScheduleActionListBase<UltraSchedulePrintDocument>
		{
			#region Constructor
			/// <summary>
			/// Initializes a new <see cref="UltraSchedulePrintDocumentActionList"/>
			/// </summary>
			/// <param name="product">The <see cref="UltraSchedulePrintDocument"/> associated with the list.</param>
			public UltraSchedulePrintDocumentActionList(UltraSchedulePrintDocument product) : base(product)
			{ }
			#endregion //Constructor

			#region CreateActionItems
			/// <summary>
			/// Returns the collection of <see cref="DesignerActionItem"/> defining the actions available for the product editor.
			/// </summary>
			/// <param name="actionItems"></param>
			protected override void CreateActionItems(DesignerActionItemCollection actionItems)
			{
				// Base items are added first, so the DocumentName and PrintStyle entries appear
				// after them in the panel.
				base.CreateActionItems(actionItems);

				// The first argument must match a public property name on this list exactly, since
				// the designer binds the item to that property by name.
				actionItems.Add(new DesignerActionPropertyItem("DocumentName", SR.GetString("UltraSchedulePrintDocumentActionList_P_DocumentName_DisplayName"), this.GetCategory("DocumentName"), this.GetDescription("DocumentName")));
				actionItems.Add(new DesignerActionPropertyItem("PrintStyle", SR.GetString("UltraSchedulePrintDocumentActionList_P_PrintStyle_DisplayName"), this.GetCategory("PrintStyle"), this.GetDescription("PrintStyle")));
				
			} 
			#endregion //CreateActionItems

			#region Properties

			#region DocumentName
			/// <summary>
			/// Gets or sets the value of the <see cref="UltraSchedulePrintDocument.DocumentName"/> property.
			/// </summary>
			public string DocumentName
			{
				// Reference-type values go through GetReferenceTypeValue, so the getter can hand
				// back null as well as a string.
				get { return this.GetReferenceTypeValue<string>("DocumentName"); }
				set { this.SetValue("DocumentName", value); }
			} 
			#endregion //DocumentName

			#region PrintStyle
			/// <summary>
			/// Gets or sets the value of the <see cref="UltraSchedulePrintDocument.PrintStyle"/> property.
			/// </summary>
			public SchedulePrintStyle PrintStyle
			{
				// PrintStyle is an enum, so it is read through the value-type accessor rather than
				// the reference-type one.
				get { return this.GetValueTypeValue<SchedulePrintStyle>("PrintStyle"); }
				set { this.SetValue("PrintStyle", value); }
			}
			#endregion //PrintStyle

			#endregion //Properties
		} 
		#endregion //UltraSchedulePrintDocumentActionList
	} 
	#endregion //UltraSchedulePrintDocumentDesigner
}
