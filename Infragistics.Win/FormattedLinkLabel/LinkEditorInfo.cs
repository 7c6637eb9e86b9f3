using System;
using System.Windows.Forms;
using System.Diagnostics;
using System.ComponentModel;
using System.Drawing;

namespace Infragistics.Win.FormattedLinkLabel
{
	#region LinkEditorInfo Class

	/// <summary>
	/// An internal class used to maintain a bit of state
	/// about the owner of the link editor's display.
	/// </summary>
	internal class LinkEditorInfo : IFormattedLinkLabelOwner
	{
		#region Private Members

		private FormattedLinkEditor linkEditor;
		private EmbeddableEditorOwnerBase owner;
		private object ownerContext;
		private object lastValue;
		private ParsedFormattedTextValue lastParsedValue;
		private TreatValueAs lastTreatValueAs;

		#endregion Private Members

		#region Constructor

		/// <summary>
		/// Constructor.
		/// </summary>
		internal LinkEditorInfo( FormattedLinkEditor linkEditor, EmbeddableEditorOwnerBase owner, object ownerContext )
		{
			this.Initialize( linkEditor, owner, ownerContext );
		}

		internal void Initialize( FormattedLinkEditor linkEditor, EmbeddableEditorOwnerBase owner, object ownerContext )
		{
			this.linkEditor = linkEditor;
			this.owner = owner;
			this.ownerContext = ownerContext;
		}

		#endregion Constructor

		#region Properties

		internal FormattedLinkEditor Editor
		{
			get
			{
				return this.linkEditor;
			}
		}

		internal EmbeddableEditorOwnerBase Owner
		{
			get
			{
				return this.owner;
			}
		}

		internal object OwnerContext
		{
			get
			{
				return this.ownerContext;
			}
		}

		internal void ResolveAppearance( ref AppearanceData appData, ref AppearancePropFlags requestedProps )
		{
			this.ResolveAppearance( ref appData, ref requestedProps, EmbeddableEditorArea.Text, null, null, Infragistics.Win.AppStyling.RoleState.Normal );
		}

		internal void ResolveAppearance( ref AppearanceData appData, ref AppearancePropFlags requestedProps, 
			EmbeddableEditorArea area, string customArea, string roleName, Infragistics.Win.AppStyling.RoleState roleState )
		{
			EmbeddableEditorOwnerBase owner = this.Owner;
			object ownerContext = this.OwnerContext;
			if ( null == roleName )
				owner.ResolveAppearance( ownerContext, ref appData, ref requestedProps, area, false, customArea );
			else
			{
				Infragistics.Win.AppStyling.ResolutionOrderInfo resolutionOrder;
				Infragistics.Win.AppStyling.UIRole role = Infragistics.Win.AppStyling.StyleUtilities.GetRole( owner, ownerContext, roleName, out resolutionOrder);

				if ( resolutionOrder.UseStyleBefore && role != null )
					role.ResolveAppearance(ref appData, ref requestedProps, roleState);
			
				if ( resolutionOrder.UseControlInfo )
					owner.ResolveAppearance( ownerContext, ref appData, ref requestedProps, area, false, customArea );

				if ( resolutionOrder.UseStyleAfter && role != null )
					role.ResolveAppearance(ref appData, ref requestedProps, roleState);
			}

			// Make the cursor an IBeam when the mouse is over the element
			// while it's being edited.
			//
			if ( 0 != ( (long) AppearancePropFlags.Cursor & (long) requestedProps ) )
			{
				if ( this.IsBeingEdited )
				{
					appData.Cursor = Cursors.IBeam;

					// Remove the Cursor flag.
					//
					requestedProps = requestedProps ^ AppearancePropFlags.Cursor;
				}
			}
		}

		/// <summary>
		/// Returns the last parsed value.
		/// </summary>
		internal ParsedFormattedTextValue Value
		{
			get
			{
				return this.lastParsedValue;
			}
		}


		/// <summary>
		/// Compares the current value against the last known value and returns true if the value has changed.
		/// </summary>
		internal bool SyncOwnerInfo( bool forceRegetValueFromOwner )
		{
			FormattedLinkEditor linkEditor = this.Editor;
			if ( forceRegetValueFromOwner || ! linkEditor.IsInEditMode )
			{
				object currentValue = this.owner.GetValue( this.ownerContext );
				if ( currentValue != this.lastValue || linkEditor.TreatValueAs != this.lastTreatValueAs )
				{
					ParsedFormattedTextValue parsedValue = linkEditor.ParseValue( currentValue, this.owner, this.ownerContext );

					// Update state
					this.lastValue = currentValue;	
					this.lastParsedValue = parsedValue;

					// Keep track of the last TreatValueAs setting so we don't
					// have to reparse when it hasn't changed.
					//
					this.lastTreatValueAs = linkEditor.TreatValueAs; 

					return true;
				}
			}

			return false;
		}

		#region IsBeingEdited

		/// <summary>
		/// Returns true if this embeddable editor is currently being edited.
		/// </summary>
		internal bool IsBeingEdited
		{
			get
			{
				FormattedLinkEmbeddableUIElement elementBeingEdited = this.Editor.ElementBeingEdited;
				return null != elementBeingEdited && this == elementBeingEdited.LinkEditorInfo;
			}
		}

		#endregion // IsBeingEdited

		#region IsBeingEditedAndFocused

		/// <summary>
		/// Returns true if this embeddable editor is currently in edit mode and has the focus.
		/// </summary>
		internal bool IsBeingEditedAndFocused
		{
			get
			{
				if ( this.IsBeingEdited )
				{
					Control parentControl = this.owner.GetControl( this.ownerContext );
					if ( null != parentControl && parentControl.Focused )
						return true;
				}

				return false;
			}
		}

		#endregion // IsBeingEditedAndFocused

		#endregion Properties

		#region IFormattedLinkLabelOwner Interface

		#region ResolveAppearance

		void IFormattedLinkLabelOwner.ResolveAppearance( ref AppearanceData appData, 
			ref ResolveAppearanceContext info )
		{
			string customArea = null;
			string roleName = null;
			Infragistics.Win.AppStyling.RoleState state = Infragistics.Win.AppStyling.RoleState.Normal;

			switch ( info.context )
			{
				case ResolveAppearanceContext.Context.Link:
					customArea = "Link";
					roleName = "Link";
					state = Infragistics.Win.AppStyling.RoleState.Normal;
					break;
				case ResolveAppearanceContext.Context.LinkActive:
					customArea = "ActiveLink";
					roleName = "Link";
					state = Infragistics.Win.AppStyling.RoleState.Pressed;
					break;
				case ResolveAppearanceContext.Context.LinkHovered:
					customArea = "HotTrackedLink";
					roleName = "Link";
					state = Infragistics.Win.AppStyling.RoleState.HotTracked;
					break;
				case ResolveAppearanceContext.Context.LinkVisited:
					customArea = "VisitedLink";
					roleName = "Link";
					state = Infragistics.Win.AppStyling.RoleState.VisitedLink;
					break;
				case ResolveAppearanceContext.Context.None:
					break;
			}

			EmbeddableEditorArea area = customArea == null ? EmbeddableEditorArea.Text : EmbeddableEditorArea.Custom;
			this.ResolveAppearance( ref appData, ref info.flags, area, customArea, roleName, state );
		}

		#endregion // ResolveAppearance

		#region OnLinkClicked

		void IFormattedLinkLabelOwner.OnLinkClicked( NodeAnchor node )
		{
			string href = node.HRef;
			string text = node.GetText(true);

			object externalContext = this.Owner.GetExternalContext( this.OwnerContext );

			LinkClickedEventArgs args = new 
				LinkClickedEventArgs( href, text, externalContext );

			this.Editor.OnLinkClicked( args );

			if ( args.AddToVisitedLinks )
				this.Editor.VisitedLinksManager.AddToVisitedList( href, text, externalContext );

			// Open the url via the shell if the args.OpenLink is set to true.
			//
			if ( args.OpenLink )
			{
				try
				{
					Process p = new Process( );
					// We will not be using any threads that would be created by Process class
					// so set ShellExecute to true.
					ProcessStartInfo psi = p.StartInfo;
					psi.UseShellExecute = true;
					// Set the filename to href.
					psi.FileName = href;
					// Actually run it, which will cause the shell to essentially run
					// "href".
					p.Start( );
				}
				catch ( Exception )
				{
					// The href could be corrupt or there may be no association 
					// between the extension and a handler.  Just catch any problems
					// and cleanup.
				}
			}
		}

		#endregion // OnLinkClicked

		#region IsLinkVisited

		bool IFormattedLinkLabelOwner.IsLinkVisited( NodeAnchor node )
		{
			return this.Editor.VisitedLinksManager.IsLinkVisited
				( node.HRef, node.GetText( true ), this.Owner.GetExternalContext( this.OwnerContext ) );
		}

		#endregion // IsLinkVisited

		#region AreLinksSupported

		bool IFormattedLinkLabelOwner.AreLinksSupported
		{
			get
			{
				return this.owner.IsActionableAreaSupported(this.ownerContext, Infragistics.Win.EmbeddableEditorOwnerBase.ActionableArea.Link);
			}
		}

		#endregion // AreLinksSupported

		#region Font

		Font IFormattedLinkLabelOwner.BaseFont
		{
			get
			{
				Control parentCtl = this.owner.GetControl( this.ownerContext );
				return parentCtl.Font;
			}
		}

		#endregion // Font

		#region IsEnabled

		bool IFormattedLinkLabelOwner.IsEnabled 
		{
			get
			{
				return this.owner.IsEnabled( this.ownerContext );
			}
		}

		#endregion // IsEnabled

		#endregion IFormattedLinkLabelOwner Interface
	}

	#endregion LinkEditorInfo Class
}
