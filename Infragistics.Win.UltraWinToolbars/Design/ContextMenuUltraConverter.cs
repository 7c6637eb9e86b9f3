using System;
using System.Collections;
using System.Windows.Forms;
using System.Security.Permissions;
using System.Drawing.Design;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Text;
using Microsoft.Win32;
using System.Globalization;
using Infragistics.Shared;
using Infragistics.Win;



namespace Infragistics.Win.UltraWinToolbars.Design
{
	#region ContextMenuUltraConverter

	/// <summary>
	/// Provides a type converter to convert values of one type to another for a context menu property. 
	/// </summary>
	public class ContextMenuUltraConverter : TypeConverter
	{
		/// <summary>
		/// Determines if the list returned by "GetStandardValues" is a standard set of values.
		/// </summary>
		/// <remarks><para class="body"> Returns true to indicate that the list returned by the "GetStandardValues" method is a standard list of valid values. If the return value is "false", the property list for the component will display a text entry combo box. If "true", the class should also implement "GetValues()" to return one or more values.</para></remarks>
		/// <param name="context">A formatter context. This object can be used to get additional information about the environment from which this converter is being invoked.</param>
		public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
		{
			// return true to render a combo box
			return true;
		}	
	
		/// <summary>
		/// Determines if the list of standard values is exclusive.
		/// </summary>
		/// <remarks><para class="body"> Returns true to indicate that the list returned by the "GetStandardValues" method is the definitive list of valid values. Return value will not be used unless "GetStandardValuesSupported" is implemented to return "true". The default for this is "false", indicating that a read-only combo box will be displayed. if the return value is "false", then a editable combo box will be displayed. Returning "false" is appropriate when the list returned by the "GetStandardValues" method is the list of suggested values as opposed to the definitive list of values.</para></remarks>
		/// <param name="context">A formatter context. This object can be used to get additional information about the environment from which this converter is being invoked.</param>
		public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
		{
			// return true to indicate that this is the whole list, and false if it
			// supplies one or more values
			return true;
		}

		/// <summary>
		/// Returns a collection of standard values of a specified data type that can be used as "default" values for a property. 
		/// </summary>
		/// <param name="context">A formatter context. This object can be used to get additional information about the environment from which this converter is being invoked.</param>
		public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
		{
			ArrayList list = new ArrayList( );

			// A null entry always comes first so the property can be cleared; ConvertTo shows it
			// as the none literal.
			list.Add( (String)null );

			if ( context == null )
				return new TypeConverter.StandardValuesCollection( list );		

			Control ctl = context.Instance as Control;

			UltraToolbarsManager ultraManager = null;


			// When the property is supplied by an extender provider, that provider is the manager
			// whose pop-up menus are offered.
			foreach( Attribute attr in context.PropertyDescriptor.Attributes )
			{
				ExtenderProvidedPropertyAttribute epa = attr as ExtenderProvidedPropertyAttribute;

				if ( epa != null && epa.Provider is UltraToolbarsManager )
				{
					ultraManager = epa.Provider as UltraToolbarsManager;

					break;
				}
			}

			if ( ultraManager == null )
			{
				if ( ctl == null )
					return new TypeConverter.StandardValuesCollection( list );

				Control parentCtl = null;

                // Search the parent chain for a toolbars manager
                while (ctl.Parent != null)
                {
                    ctl = ctl.Parent;

                    parentCtl = ctl;

                    ultraManager = UltraToolbarsManager.FromContainer(parentCtl);

                    if (ultraManager != null)
                        break;
                }
            }

			if ( ultraManager == null )
				return new TypeConverter.StandardValuesCollection( list );

			// Only pop-up tools are listed because these are the menus that can serve as a context
			// menu.
			for ( int i = 0; i < ultraManager.Tools.Count; i++ )
				if ( (ultraManager.Tools[i] as PopupToolBase) != null )
					list.Add( ultraManager.Tools[i].Key );

			// Sorting happens only when at least one key was added, which leaves the null entry
			// alone when there is nothing to sort.
			if ( list.Count > 1 )
				list.Sort( );

			return new TypeConverter.StandardValuesCollection( list );		
		}

		/// <summary>
		/// Converts the given value object to the specified destination type.
		/// </summary>
		/// <param name="context">A formatter context. This object can be used to get additional information about the environment from which this converter is being invoked.</param>
		/// <param name="culture">A CultureInfo object. The method should interpret values with respect to this culture. If a null reference (Nothing in Visual Basic) is passed, the current culture is assumed.</param>
		/// <param name="value">The current value of the property.</param>
		/// <param name="destinationType">The destination type to convert value to.</param>		
		public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
		{
			// A null value is shown as the none literal instead of an empty string so the "no
			// menu" choice is visible in the drop-down.
			if ( destinationType == typeof( String ) && value == null )
				return UltraToolbarsManager.NoneLiteral;
			else
				return base.ConvertTo( context, culture, value, destinationType );
		}
	}

	#endregion // ContextMenuUltraConverter
}
