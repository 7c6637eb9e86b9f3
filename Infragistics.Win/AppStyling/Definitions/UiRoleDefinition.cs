using System;
using System.ComponentModel;
using System.Windows.Forms;

using Infragistics.Win.AppStyling;
using Infragistics.Shared;
using Infragistics.Win;

namespace Infragistics.Win.AppStyling.Definitions
{
	/// <summary>
	/// A UIRoleDefinition defines all the capabilities and design-time defaults for a UIRole.
	/// </summary>
	public sealed class UIRoleDefinition
	{
		/// <summary>
		/// Creates a UI role definition, using all default values.
		/// </summary>
		/// <param name="name">The unique name of the UI role.</param>
		/// <param name="baseRole">The secondary UI role to use for all unresolved property values. May be null or empty.</param>
		public UIRoleDefinition(string name, string baseRole)
            : this(name, baseRole, RoleState.Normal)
		{
		}

		/// <summary>
		/// Creates a UI role definition, using all default values.
		/// </summary>
		/// <param name="name">The unique name of the UI role.</param>
		/// <param name="baseRole">The secondary UI role to use for all unresolved property values. May be null or empty.</param>
		/// <param name="supportedProperties">The properties which may be resolved by this UI role. These values are used to 
        /// raise a validation event when a property is resolved which is not supported by this role. Specify 
        /// SupportedRoleProperties.All to not do any validation.</param>
		public UIRoleDefinition(string name, string baseRole, SupportedRoleProperties supportedProperties)
            : this(name, baseRole, RoleState.Normal, supportedProperties)
		{
		}

		/// <summary>
		/// Creates a UI role definition which supports the specified states.
		/// </summary>
		/// <param name="name">The unique name of the UI role.</param>
		/// <param name="baseRole">The secondary UI role to use for all unresolved property values. May be null or empty.</param>
		/// <param name="states">The states supported by this role.</param>
		public UIRoleDefinition(string name, string baseRole, RoleState states)
			: this(name, baseRole, states, SupportedRoleProperties.All)
		{
		}

		/// <summary>
        /// Creates a UI role definition, using all default values.
		/// </summary>
		/// <param name="name">The unique name of the UI role.</param>
		/// <param name="baseRole">The secondary UI role to use for all unresolved property values. May be null or empty.</param>
		/// <param name="states">The states supported by this role.</param>
        /// <param name="supportedProperties">The properties which may be resolved by this UI role. These values are used to 
        /// raise a validation event when a property is resolved which is not supported by this role. Specify 
        /// SupportedRoleProperties.All to not do any validation.</param>
        public UIRoleDefinition(string name, string baseRole, RoleState states, SupportedRoleProperties supportedProperties)
		{
			// Only the name is checked; a null or empty base role is accepted and stored as given.
			if (name == null || name.Length == 0) throw new ArgumentException();

			// The name is fixed here and has no setter, so a role keeps the name it was created
			// with.
			this.name = name;
			// The base role is read-only after construction, unlike States, Description and
			// SupportedProperties.
			this.baseRole = baseRole;
			// Overloads without a states argument pass RoleState.Normal, so such roles support
			// only the normal state.
			this.states = states;
			// Overloads without a supportedProperties argument pass SupportedRoleProperties.All
			// here; only SupportedRoleProperties.All turns validation off.
			this.supportedProperties = supportedProperties;
		}

		/// <summary>
		/// Returns the name of the UI role.
		/// </summary>
		public string Name { get { return this.name; } }

		/// <summary>
		/// Returns the base UI role.
		/// </summary>
		public string BaseRole { get { return this.baseRole; } }

		/// <summary>
		/// Gets or sets a combination of RoleState enumeration values
        /// that determine if this role supports a Hot, Selected, Disabled, or HotSelected state
        /// property value. By default, only Normal is supported.
		/// </summary>
        public RoleState States { get { return this.states; } set { this.states = value; } }

		/// <summary>
		/// Gets or sets descriptive text about the role.
		/// </summary>
		public string Description { get { return this.description; } set { this.description = value; } }

		/// <summary>
		/// Controls which properties the role supports. Resolving a property that the role does not support
        /// will cause the ResolveAppearance event to be raised.
		/// </summary>
		public SupportedRoleProperties SupportedProperties { get { return this.supportedProperties; } set { this.supportedProperties = value; } }

		/// <summary>
		/// Set once in the constructor and never null or empty.
		/// </summary>
		private string name;
		/// <summary>
		/// May hold null or an empty string; both mean the role has no base role.
		/// </summary>
		private string baseRole;
		private RoleState states;
		/// <summary>
		/// Never set by any constructor, so it stays null until assigned.
		/// </summary>
		private string description;
		private SupportedRoleProperties supportedProperties;
	}

}
