namespace Infragistics.Win.AppStyling.Runtime
{
	using System;

	using System.IO;
	using System.Collections;
	using Infragistics.Shared;
	using Infragistics.Win.AppStyling.Definitions;
	using System.ComponentModel;

	/// <summary>
	/// Represents a style library with StyleSet and Resource 
	/// collections on which changes can be made and saved.
	/// </summary>
    /// <seealso cref="StyleSetSettingsCollection"/>
    /// <seealso cref="ResourceSettingsCollection"/>
    /// <seealso cref="StyleLibraryCategories"/>
    public class ApplicationStyleLibrary
	{
		private const bool ValidateOnLoad = false;

		private StyleLibraryInfo info;
		private StyleSetSettingsCollection styleSets;
		private ResourceSettingsCollection resources;
		private RegisteredStyleInfo registeredInfo;
		private int					loadedAssemblyVersion;

		/// <summary>
		/// Default constructor.
		/// </summary>
        public ApplicationStyleLibrary()
        {
            this.info = new StyleLibraryInfo();
            StyleManager.NotifyStyleInfoUsed();
        }

		/// <summary>
		/// Return a collection of role information.
		/// </summary>
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public RoleNodeCollection RootRoles
		{
			get
			{
				VerifyRoleTreeInfo();
				return this.registeredInfo.RootRoles;
			}
		}

        /// <summary>
        /// Return a collection of component role information.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public ComponentRoleInfoCollection ComponentRoles
		{
			get
			{
				VerifyRoleTreeInfo();
				return this.registeredInfo.ComponentRoles;
			}
		}

        /// <summary>
        /// Return a collection of global element role information.
        /// </summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public SharedObjectInfoCollection SharedObjects
		{
			get
			{
				VerifyRoleTreeInfo();
				return this.registeredInfo.SharedObjects;
			}
		}

		/// <summary>
		/// Return or sets the name of the StyleSet that is to be used by default.
		/// </summary>
		[DefaultValue((string)null), TypeConverter(typeof(DefaultStyleSetNameConverter))]
        public string DefaultStyleSet
		{
			get { return this.Info.DefaultStyleSet; }
			set	{ this.info.DefaultStyleSet = value; }
		}

		/// <summary>
		/// Returns a StyleSetSettingsCollection.
		/// </summary>
		public StyleSetSettingsCollection StyleSets
		{
			get 
			{
				if (this.styleSets == null)
				{
					this.styleSets = new StyleSetSettingsCollection(this);
					this.styleSets.Initialize();
				}
				return this.styleSets; 
			}
		}

		/// <summary>
		/// Returns a ResourceSettingsCollection.
		/// </summary>
		public ResourceSettingsCollection Resources
		{
			get 
			{
				if (this.resources == null)
				{
					this.resources = new ResourceSettingsCollection(this);
					this.resources.Initialize();
				}
				return this.resources;
			}
		}

		internal StyleLibraryInfo Info
		{
			get { return this.info; }
		}

		/// <summary>
		/// Used to load an application style library from a file.
		/// </summary>
		public void Load(string fileName)
		{
			Load(fileName, false);
		}

		/// <summary>
		/// Used to load an application style library from a file, specifying whether
		/// the stream should be validated as it's loaded.
		/// </summary>
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1804:RemoveUnusedLocals", MessageId = "stream", Justification = "Narrowed with 'using' block.")]
		public void Load(string fileName, bool validate)
		{
			using (Stream stream = File.OpenRead(fileName))
				this.Load(stream, validate); 
		}

		/// <summary>
		/// Used to load an application style library from a stream.
		/// </summary>
		public void Load(Stream stream)
		{
			Load(stream, false);
		}

		/// <summary>
		/// Used to load an application style library from a stream, 
		/// specifying whether the stream should be validated as 
		/// it's loaded.
		/// </summary>
		public void Load(Stream stream, bool validate)
		{
			StyleLibraryInfo newInfo = new StyleLibraryInfo(stream, validate ? StyleLoadOption.ValidateAndStore : StyleLoadOption.None);
			this.Load(newInfo);
		}

		/// <summary>
		/// Swaps in the new info before re-initializing the already created collections, so they
		/// rebuild from the new data; the old info is disposed only after that. Collections not yet
		/// created are left alone and will initialize lazily from the new info on first access.
		/// </summary>
		private void Load(StyleLibraryInfo newInfo)
		{
			StyleLibraryInfo	currentInfo	= this.info;
			this.info = newInfo;

			if (this.styleSets != null)
				this.styleSets.Initialize();

			if (this.resources != null)
				this.resources.Initialize();

			if (currentInfo != null)
				currentInfo.Dispose();
		}

		/// <summary>
		/// Saves the current style library to a file.
		/// </summary>
		public void Save(string fileName)
		{
			this.Save(fileName, StyleLibraryCategories.All);
		}

		/// <summary>
		/// Saves the current style library to a file, specifying which categories to include in the file.
		/// </summary>
		[System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1804:RemoveUnusedLocals", MessageId = "stream", Justification = "Narrowed with 'using' block.")]
		public void Save(string fileName, StyleLibraryCategories categories)
		{
			using (Stream stream = File.Open(fileName, FileMode.Create, FileAccess.Write, FileShare.Read))
				this.Save(stream, categories);
		}

		/// <summary>
		/// Saves the current style library to a stream.
		/// </summary>
		public void Save(Stream stream)
		{
			this.Save(stream, StyleLibraryCategories.All);

		}

		/// <summary>
		/// Saves the current style library to a stream, specifying which categories to include in the stream.
		/// </summary>
		public void Save(Stream stream, StyleLibraryCategories categories)
		{
			// make sure that everything has been written into the StyleLibraryInfo
			// object by calling flush on the style sets and resources collections.
			//
			StyleSets.Flush();
			this.Resources.Flush();

			this.info.Save(stream, false, categories);
		}		

		/// <summary>
		/// Returns a boolean indicating whether there is style library information to be processed.
		/// </summary>
		public bool HasStyleInfo
		{
			get
			{
				return this.info != null && (this.info.StyleSetCount > 0 || this.info.ResourceCount > 0);
			}
		}

		/// <summary>
		/// Can be called to populate this object with the current information from the global style library.
		/// </summary>
		public void LoadFromStyleManager()
		{
			StyleLibraryInfo newInfo = StyleManager.CloneGlobalStyleLibraryInfo();
			this.Load(newInfo);
		}

		/// <summary>
		/// Used to save the current information to the StyleManager.
		/// </summary>
		public void UpdateStyleManager()
		{
			// Round-trips through a stream so the StyleManager receives its own copy of the
			// library rather than sharing this object's info.
			using (MemoryStream ms = new MemoryStream())
			{
				// Save this library to a stream
				//
				this.Save(ms);

				// Move the pointer back to the front of the stream.
				//
				ms.Position = 0;

				// Load the StyleManager with this libray information.
				//
				StyleManager.Load(ms, false);
			}
		}

		/// <summary>
		/// The info is renamed before the settings name so the info lookup still finds the resource
		/// under its old name.
		/// </summary>
		internal void OnResourceRenaming(ResourceSettings resource, string newName)
		{
			this.info.RenameResource(resource.Name, newName);
			resource.SetName(newName);
			this.RefreshStateResources();
		}

		internal void OnResourceRemoving(ResourceSettings resource)
		{
			this.Info.RemoveResource(resource.Name);
			this.RefreshStateResources();
		}

		/// <summary>
		/// Shared resource names changed, so each state's resource list is re-read from the info.
		/// If StyleSets has not been created yet there is nothing to refresh; it reads the field directly.
		/// </summary>
		private void RefreshStateResources()
		{
			if (this.styleSets == null)
				return;

			for (int i = 0; i < this.styleSets.Count; i++)
			{
				StyleSetSettings styleSet = this.styleSets[i];
				for (int j = 0; j < styleSet.RoleStyles.Count; j++)
				{
					StyleSettings style = styleSet.RoleStyles[j];
					for (int k = 0; k < style.States.Count; k++)
					{
						style.States[k].Resources.Initialize();
					}
				}
			}
		}

        /// <summary>
        /// Adds the resources described in the specified stream to 
        /// the current collection of resources.
        /// </summary>
        public ResourceSettings[] ImportResources(string fileName, bool validate)
        {
            using (Stream stream = File.OpenRead(fileName))
            {
                return this.ImportResources(stream, validate);
            }
        }

        /// <summary>
        /// Adds the resources described in the specified stream to 
        /// the current collection of resources.
        /// </summary>
        public ResourceSettings[] ImportResources(Stream stream, bool validate)
        {
            StyleLoadOption options = validate ? StyleLoadOption.ValidateAndStore : StyleLoadOption.None;
            string[] names = info.ImportResources(stream, options);
            return this.AddResources(names);
        }

        private ResourceSettings[] AddResources(string[] resourceNames)
        {
            ResourceSettings[] list = new ResourceSettings[resourceNames.Length];
            for (int i = 0; i < resourceNames.Length; i++)
            {
                string name = resourceNames[i];
                ResourceInfo infoResource = this.info.GetResource(name);
                list[i] = this.Resources.AddResource(name, infoResource);
            }
            return list;
        }

        /// <summary>
        /// Returns true if there is information on the clipboard that can be pasted into ResourceSettings objects.
        /// </summary>
        public bool CanPasteResource()
        {
            return this.info.CanPasteResource();
        }

        /// <summary>
        /// Copies the specified resource to the clipboard.
        /// </summary>
        public ResourceSettings CopyResource(string resourceName)
        {
            string newName = info.CopyResource(resourceName);
            return this.AddResources(new string[] { newName })[0];
        }

        /// <summary>
        /// Pastes a copied resource prototype into the current library.
        /// </summary>
        public ResourceSettings PasteResource()
        {
            string newName;
            ResourceInfo resource = info.PasteResource(out newName);
            return resource == null ? null : this.Resources.AddResource(newName, resource);
        }


        /// <summary>
        /// Returns the <see cref="StyleSetSettings"/> that will be used to apply style settings to the specified role.
        /// </summary>
        /// <param name="componentRoleName">
        /// Name of the component role for which the target style set should be resolved.
        /// <para><seealso cref="ComponentRole"/></para></param>
        /// <returns>The StyleSetSettings that will be used, or <b>null</b> if the specified component does not exist in the library.</returns>
        public StyleSetSettings GetTargetStyleSet(string componentRoleName)
        {
            string styleSetName = this.Info.GetTargetStyleSet(componentRoleName);
            return styleSetName == null ? null : this.StyleSets[styleSetName];
        }

		#region Internal methods

		private void VerifyRoleTreeInfo()
		{
			// Rebuilds the registered role information on first use and whenever the loaded
			// assembly version changes, so role trees reflect newly loaded assemblies.
			if (this.registeredInfo == null || loadedAssemblyVersion != StyleManager.LoadedAssemblyVersion)
			{
				this.registeredInfo = StyleUtilities.CreateRegisteredStyleInfo();
				this.loadedAssemblyVersion = StyleManager.LoadedAssemblyVersion;
			}
		}

		/// <summary>
		/// Provides the list of style set names for the default style set.
		/// </summary>
		private class DefaultStyleSetNameConverter : TypeConverter
		{
			public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
			{
				return context != null && context.Instance is ApplicationStyleLibrary;
			}

			public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
			{
				return true;
			}

			public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
			{
				ArrayList styleSetNames = new ArrayList();
				ApplicationStyleLibrary library = context == null ? null : context.Instance as ApplicationStyleLibrary;

				if (library != null)
				{
					for (int i = 0; i < library.StyleSets.Count; i++)
					{
						StyleSetSettings styleSet = library.StyleSets[i];

						styleSetNames.Add(styleSet.Key);
					}

					styleSetNames.Sort(StyleUtilities.StringComparer);
				}

				// A null entry is placed first so the default style set can be cleared from the
				// dropdown.
				styleSetNames.Insert(0, null);

				return new StandardValuesCollection(styleSetNames);
			}
		}
		#endregion Internal methods
	}

	/// <summary>
	/// A collection of <see cref="StyleSetSettings"/> objects.
	/// </summary>
	[TypeConverter(typeof(ExpandableCollectionConverter))]
	public class StyleSetSettingsCollection : KeyedSubObjectsCollectionBase
	{
		#region Private Vars

		private ApplicationStyleLibrary appStyle;

		#endregion Private Vars

		/// <summary>
		/// Creates a new instance of the StyleSetSettingsCollection object.
		/// </summary>
		internal StyleSetSettingsCollection(ApplicationStyleLibrary appStyle)
		{
			this.appStyle = appStyle;
		}

		#region Base Class Overrides

		#region Public

		/// <summary>
		/// ToString override
		/// </summary>
		public override string ToString() { return SR.GetString("CollectionCount", this.Count); }

		#endregion // Public

		#region Protected

		/// <summary>
		/// Returns whether empty keys are allowed.
		/// </summary>
		public override bool AllowEmptyKeys 
		{
			get { return false; }
		}

		/// <summary>
		/// Returns the initial capacity to be used.
		/// </summary>
		protected override int InitialCapacity
		{
			get { return 3; }
		}

		/// <summary>
		/// Returns whether the collection is read-only.
		/// </summary>
        public override bool IsReadOnly
		{
			get { return false; }
		}

		#endregion // Protected

		#endregion Base Class Overrides

		#region Public Props/Meths

		/// <summary>
		/// Returns the item at the specified index.
		/// </summary>
		public StyleSetSettings this[int index]
		{
			get { return this.GetItem(index) as StyleSetSettings; }
		}

		/// <summary>
		/// Returns an item of the specified name.
		/// </summary>
		public StyleSetSettings this[string name]
		{
			get { return this.GetItem(name) as StyleSetSettings; }
		}

		/// <summary>
		/// Addes a item to the collection.
		/// </summary>
		public StyleSetSettings Add(string name)
		{
			this.ValidateKeyDoesNotExist(name);

			// The style set is first added to the info and then wrapped, keeping the settings list
			// and info list in the same order.
			int newIndex = this.Add(appStyle.Info.AddStyleSet(name));
			return this[newIndex];
		}

		private int Add(StyleSetInfo styleSet)
		{
			StyleSetSettings tempValue = new StyleSetSettings(this.appStyle, styleSet);

			return this.Add(tempValue);
		}

		private int Add(StyleSetSettings settings)
		{
        	return this.List.Add(settings);
		}

		/// <summary>
		/// Removes all style setss from the collection.
		/// </summary>
		public void Clear()
		{
			for (int i = this.Count - 1; i >= 0; i--)
				this.RemoveAt(i);
		}

		internal void Flush()
		{
			// make sure that changes made in the collections are visible to styles 
			// generated by the library.
			//
			for (int i = 0, count = this.Count; i < count; i++)
				this[i].Flush();
		}

		/// <summary>
		/// Returns the settings object for the StyleSet with the specified key.
		/// </summary>
		/// <param name="name">The key of the StyleSet to retrieve.</param>
		/// <param name="createIfNull">If true, then a style set will be created with the specified key if it doesn't exist.  If false the method may return null.</param>
		/// <returns>A StyleSetSettings object.</returns>
		public StyleSetSettings GetStyleSet(string name, bool createIfNull)
		{
			// Returns an existing style set by name; otherwise Add creates one, which also adds it
			// to the info.
			int index = this.IndexOf(name);

			return index >= 0
				? this[index]
				: createIfNull 
				? this.Add(name) 
				: null;
		}

		/// <summary>
		/// Removes the item of the specified key.
		/// </summary>
		/// <param name="name">The key of the settings to remove.</param>
		public void Remove(string name)
		{
			this.RemoveAt(this.IndexOf(name));
		}

		/// <summary>
		/// Remove the specified settings from the collection.
		/// </summary>
		public void Remove(StyleSetSettings settings)
		{
			this.Remove(settings.Key);
		}

		/// <summary>
		/// Removes the item at the specified index.
		/// </summary>
		/// <param name="index">Index to remove from the collection.</param>
		public void RemoveAt(int index)
		{
			// Only the upper bound is checked here; a negative index, such as -1 from IndexOf on
			// an unknown name in Remove(string), is left to the calls below.
			if (index >= this.Count)
				throw new ArgumentOutOfRangeException();

			StyleSetSettings oldSetting = this[index];

			// The settings list and the info list are assumed to share indexes, so the same index
			// removes the matching entry from both; both removals must happen together or the two
			// lists drift apart.
			this.InternalRemoveAt(index);
			this.appStyle.Info.RemoveStyleSet(index);

			// Disposed after removal so the converter for BasedOn, which checks Disposed, no
			// longer offers choices for it.
			oldSetting.Dispose();
		}

		#endregion // Public Props/Methds

		#region Internal Props/Meths

		/// <summary>
		/// Rebuilds the list to mirror the current StyleLibraryInfo, reusing an existing
		/// StyleSetSettings when its StyleSetInfo instance is still present, so references held by
		/// callers stay valid across a reload. Settings whose info is gone are dropped from the
		/// list but not disposed here.
		/// </summary>
		internal void Initialize()
		{
			Hashtable oldValues = new Hashtable();

			for (int i = 0; i < this.Count; i++)
				oldValues.Add(this[i].Info, this[i]);

			this.List.Clear();

			// Order follows the info's style set order, which keeps list indexes in step with the
			// info indexes that RemoveAt relies on.
			for (int i = 0, count = appStyle.Info.StyleSetCount; i < count; i++)
			{
				StyleSetInfo infoItem = appStyle.Info.GetStyleSet(i);
				StyleSetSettings settings = oldValues[infoItem] as StyleSetSettings;
				if (settings == null)
					this.Add(appStyle.Info.GetStyleSet(i));
				else
				{
					oldValues.Remove(infoItem);
					this.Add(settings);
				}
			}
		}

		#endregion // Internal Props/Meths
	}


	/// <summary>
	/// Base class for all settings classes that will take their contents from a style set. This
	/// class has almost no implementation and is provided mainly for the type casting purposes.
	/// </summary>	
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public abstract class KeyedStyleSettingsBase : KeyedSubObjectBase, ICustomTypeDescriptor
	{
		StyleSetSettings owner;

		/// <summary>
		/// Creates a new instance of a key element.
		/// </summary>
		/// <param name="key">Unique within the scope of the owning object.</param>
		/// <param name="owner">Styleset settings instance that contains this settings object.</param>
		internal KeyedStyleSettingsBase(StyleSetSettings owner, string key) : base(key) 		
		{
			this.owner = owner;
		}

		#region KeyOverride

		/// <summary>
		/// Returns or sets the key under which this item will be stored in the collection. Keys
		/// must be unique within the containing collection.
		/// </summary>
		[ReadOnly (true)]
		public override string Key
		{
			get { return base.Key; }
			// Keys of these settings come from the style set data and cannot be changed through
			// this property.
			set { throw new NotSupportedException(); }
		}

		#endregion // KeyOverride

		#region Tag Hiding

		/// <summary>
		/// Overriden. Returns or sets an object that contains data that is important to the System.Windows.Forms.Control
		/// </summary>
		/// <remarks>
		/// <para class="body"><see cref="Tag"/> can be used to store custom information about this object.</para>
		/// </remarks>
		[EditorBrowsable(EditorBrowsableState.Never), Browsable(false)]
		public override object Tag 
		{
			get { return base.Tag; }
			set { base.Tag = value; }
		}
	
		#endregion // Tag Hiding

		#region Properties and Methods

		#region Non-Browsable

		/// <summary>
		/// Returns the instancee of the <see cref="StyleSetSettings"/> instance that owns this item.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public StyleSetSettings Owner { get { return this.owner; } }

		#endregion // Non-Browsable

		#endregion // Properties and Methods

		#region ToString

		/// <summary>
		/// Returns the key.
		/// </summary>
		public override string ToString() { return this.Key; }

		#endregion // ToString

		#region Not Inherited
		private PropertyDescriptorCollection GetFilteredProperties(PropertyDescriptorCollection properties, Attribute[] attributes)
		{			
			ArrayList list = new ArrayList();

			foreach (PropertyDescriptor property in properties)
			{
				if (this.ShouldIncludeProperty(property, attributes))
				{
					// The copied attribute array is never used; the original descriptor is the one
					// added.
					Attribute[] array = new Attribute[property.Attributes.Count];
					property.Attributes.CopyTo(array, 0);
					list.Add(property);
				}
			}				

			return new PropertyDescriptorCollection(list.ToArray(typeof(PropertyDescriptor)) as PropertyDescriptor[]);
		}

		internal virtual bool ShouldIncludeProperty(PropertyDescriptor propertyDescriptor, Attribute[] attributes)
		{
			return true;
		}
		#endregion // Not Inherited

		#region ICustomTypeDescriptor interface implementation


		#region ICustomTypeDescriptor Members

		TypeConverter ICustomTypeDescriptor.GetConverter()
		{
			return TypeDescriptor.GetConverter(this, true);
		}

		EventDescriptorCollection ICustomTypeDescriptor.GetEvents(Attribute[] attributes)
		{
			return TypeDescriptor.GetEvents(this, true);
		}

		EventDescriptorCollection ICustomTypeDescriptor.GetEvents()
		{
			return TypeDescriptor.GetEvents(this, true);
		}

		string ICustomTypeDescriptor.GetComponentName()
		{
			return TypeDescriptor.GetComponentName(this, true);
		}

		object ICustomTypeDescriptor.GetPropertyOwner(PropertyDescriptor pd)
		{
			return this;
		}

		AttributeCollection ICustomTypeDescriptor.GetAttributes()
		{
			return TypeDescriptor.GetAttributes(this, true);
		}

		PropertyDescriptorCollection ICustomTypeDescriptor.GetProperties(Attribute[] attributes)
		{
			return GetFilteredProperties(TypeDescriptor.GetProperties(this, attributes, true), attributes);
		}

		PropertyDescriptorCollection ICustomTypeDescriptor.GetProperties()
		{
			return GetFilteredProperties(TypeDescriptor.GetProperties(this, true), null);
		}

		object ICustomTypeDescriptor.GetEditor(Type editorBaseType)
		{
			return TypeDescriptor.GetEditor(this, editorBaseType, true);
		}

		PropertyDescriptor ICustomTypeDescriptor.GetDefaultProperty()
		{
			return TypeDescriptor.GetDefaultProperty(this, true);
		}

		EventDescriptor ICustomTypeDescriptor.GetDefaultEvent()
		{
			return TypeDescriptor.GetDefaultEvent(this, true);
		}

		string ICustomTypeDescriptor.GetClassName()
		{
			return TypeDescriptor.GetClassName(this, true);
		}

		#endregion

		#endregion // ICustomTypeDescriptor interface implementation
	}

	/// <summary>
	/// The root element containing all of the information that makes up a single style.
	/// </summary>
	[TypeConverter(typeof(ExpandableObjectConverter))]
	public class StyleSetSettings : KeyedSubObjectBase
	{
        #region BasedOnTypeConverter
        private class BasedOnTypeConverter : TypeConverter
		{
			public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
			{
				return context != null && context.Instance is StyleSetSettings;
			}

			public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
			{
				return true;
			}

			public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
			{
				ArrayList styleSetNames = new ArrayList();

				StyleSetSettings currentStyleSet = context == null ? null : context.Instance as StyleSetSettings;
				ApplicationStyleLibrary library = currentStyleSet == null ? null : currentStyleSet.Owner;

				if (currentStyleSet != null && library != null && !currentStyleSet.Disposed)
				{
					for (int i = 0; i < library.StyleSets.Count; i++)
					{
						StyleSetSettings styleSet = library.StyleSets[i];

						// Excludes the style set itself and any the info rejects as a base,
						// keeping the BasedOn choices to those the info accepts.
						if (styleSet != currentStyleSet && library.Info.CanUseBasedOn(currentStyleSet.Info, styleSet.Key))
							styleSetNames.Add(styleSet.Key);
					}

					styleSetNames.Sort(StyleUtilities.StringComparer);
				}

				// Here the null entry is placed after the sorted names, so clearing BasedOn
				// appears last.
				styleSetNames.Add(null);

				return new StandardValuesCollection(styleSetNames);
			}
		}
        #endregion //BasedOnTypeConverter

		private StyleSetInfo info;
		private ComponentStyleSettingsCollection componentStyles;
		private StyleSettingsCollection styles;
		private ApplicationStyleLibrary owner;
		private SharedObjectSettingsCollection sharedObjects;


		internal StyleSetSettings(ApplicationStyleLibrary owner, StyleSetInfo info) : base(info.Name)
		{
			this.owner = owner;
			this.info = info;
		}

		#region KeyOverride
		/// <summary>
		/// Returns or sets the settings key. This key must be unique within the StyleSetSettingsCollection
		/// of the owning ApplicationStyleLibrary.
		/// </summary>
		public override string Key 
		{
			get	{ return base.Key; }
			// The info name is changed first; if base.Key then rejects the value, the two names no
			// longer match.
			set	
			{
				this.info.Name = value;
				base.Key = value;
			}
		}

		/// <summary>
		/// Cannot reset key for Settings objects therefore resetting the key has no effect.
		/// </summary>
		public override void ResetKey()
		{
		}
		#endregion // KeyOverride

		#region Tag Hiding

		/// <summary>
		/// Overriden. Returns or sets an object that contains data that is important to the System.Windows.Forms.Control
		/// </summary>
		/// <remarks>
		/// <para class="body"><see cref="Tag"/> can be used to store custom information about this object.</para>
		/// </remarks>
		[EditorBrowsable(EditorBrowsableState.Never), Browsable(false)]
		public override object Tag 
		{
			get { return base.Tag; }
			set { base.Tag = value; }
		}
	
		#endregion // Tag Hiding

		#region ToString

		/// <summary>
		/// Returns the key.
		/// </summary>
		public override string ToString() { return this.Key; }

		#endregion // ToString

		#region Non-Browsable Properties

		internal StyleSetInfo Info
		{
			get { return this.info; }
		}

		/// <summary>
		/// Returns the <see cref="ApplicationStyleLibrary"/> that owns this style set.
		/// </summary>
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public ApplicationStyleLibrary Owner
		{
			get { return this.owner; }
		}

		#endregion // Non-Browsable Properties

		#region Browsable Properties

		/// <summary>
		/// Returns or sets the name of the style set on which this style set is based.
		/// </summary>
		[DefaultValue((string)null), TypeConverter(typeof(BasedOnTypeConverter))]
		public string BasedOn
		{
			get { return this.info.BasedOn; }
			set { this.info.BasedOn = value; }
		}

		#region Appearance

		/// <summary>
		/// Returns or sets a boolean that determines whether flat mode will be applied to a style set.
		/// </summary>
		[Category("LC_Appearance"), LocalizedDescription("LD_StyleSetSettings_P_UseFlatMode"), DefaultValue(DefaultableBoolean.Default)]
		public DefaultableBoolean UseFlatMode
		{
			get { return this.info.UseFlatMode; }
			set { this.info.UseFlatMode = value; }
		}

		/// <summary>
		/// Returns or sets a boolean that determines whether OS theming will be applied to a style set.
		/// </summary>
		[Category("LC_Appearance"), LocalizedDescription("LD_StyleSetSettings_P_UseOsThemes"), DefaultValue(DefaultableBoolean.Default)]
		public DefaultableBoolean UseOsThemes
		{
			get { return this.info.UseOsThemes; }
			set { this.info.UseOsThemes = value; }
		}

		/// <summary>
		/// Specifies the view style for all elements and components in the style set.
		/// </summary>
		[Category("LC_Appearance"), LocalizedDescription("LD_StyleSetSettings_P_ViewStyle"), DefaultValue(ViewStyle.Default)]
		public ViewStyle ViewStyle
		{
			get { return this.Info.ViewStyle; }
			set { this.Info.ViewStyle = value; }
		}

        /// <summary>
        /// Specifies the header style for all header elements in the style set.
        /// </summary>
        [Category("LC_Appearance"), LocalizedDescription("LD_StyleSetSettings_P_HeaderStyle"), DefaultValue(HeaderStyle.Default)]
        public HeaderStyle HeaderStyle
        {
            get { return this.Info.HeaderStyle; }
            set { this.Info.HeaderStyle = value; }
        }

        /// <summary>
        /// Specifies the 3d button style for all 3d buttons in the style set.
        /// </summary>
        [Category("LC_Appearance"), LocalizedDescription("LD_StyleSetSettings_P_ButtonStyle"), DefaultValue(UIElementButtonStyle.Default)]
        public UIElementButtonStyle ButtonStyle
        {
            get { return this.Info.ButtonStyle; }
            set { this.Info.ButtonStyle = value; }
        }

		#endregion // Appearance

		#region Behavior

        /// <summary>
        /// Determines the order that WinEditors, WinButtons and WinGrid search the role tree when rendering.
        /// </summary>
        [Category("LC_Behavior"), LocalizedDescription("LD_StyleSetSettings_P_ResolutionOrder"), DefaultValue(ResolutionOrder.Default)]
        public ResolutionOrder ResolutionOrder
        {
            get { return this.Info.ResolutionOrder; }
            set { this.Info.ResolutionOrder = value; }
        }

		#endregion // Behavior

		#endregion // Browsable Properties

		#region Child Collection Properties


		/// <summary>
		/// Returns a collection of <see cref="StyleSettings"/> for each of the available roles.
		/// </summary>
		/// <remarks>
		/// The role styles will only be applied to components if there are no styles for those components in the <see cref="ComponentStyles"/>
		/// collection.
		/// </remarks>
		public StyleSettingsCollection RoleStyles
		{
			get 
			{
				if (this.styles == null)
					this.styles = new StyleSettingsCollection(this);

				return this.styles;
			}
		}

		/// <summary>
		/// Returns a boolean indicating whether the <see cref="RoleStyles"/> should be serialized.
		/// </summary>
		protected bool ShouldSerializeRoleStyles()
		{
			return this.styles != null && this.styles.ShouldSerialize();
		}

		/// <summary>
		/// Removes all items from the <see cref="RoleStyles"/>.
		/// </summary>
		public void ResetRoleStyles()
		{
			if (this.styles != null)
				this.styles.Clear();
		}

		/// <summary>
		/// Returns a collection of <see cref="SharedObjectSettings"/> that provide style information for the element roles.
		/// </summary>
		public SharedObjectSettingsCollection SharedObjects
		{
			get 
			{
				if (this.sharedObjects == null)
					this.sharedObjects = new SharedObjectSettingsCollection(this);

				return this.sharedObjects;
			}
		}

		/// <summary>
		/// Returns a boolean indicating whether the <see cref="SharedObjects"/> should be serialized.
		/// </summary>
		protected bool ShouldSerializeSharedObjects()
		{
			return this.sharedObjects != null && this.sharedObjects.ShouldSerialize();
		}

		/// <summary>
		/// Removes all items from the <see cref="SharedObjects"/>.
		/// </summary>
		public void ResetSharedObjects()
		{
			if (this.sharedObjects != null)
				this.sharedObjects.Clear();
		}

		/// <summary>
		/// Returns a collection of <see cref="ComponentStyleSettings"/> for individual components.
		/// </summary>
		public ComponentStyleSettingsCollection ComponentStyles
		{
			get 
			{
				if (this.componentStyles == null)
					this.componentStyles = new ComponentStyleSettingsCollection(this);

				return this.componentStyles;
			}
		}

		/// <summary>
		/// Returns a boolean indicating whether the <see cref="ComponentStyles"/> should be serialized.
		/// </summary>
		protected bool ShouldSerializeComponentStyles()
		{
			return this.componentStyles != null && this.componentStyles.ShouldSerialize();
		}

		/// <summary>
		/// Removes all items from the <see cref="ComponentStyles"/>.
		/// </summary>
		public void ResetComponentStyles()
		{
			if (this.componentStyles != null)
				this.componentStyles.Clear();
		}

		#endregion // Child Collection Properties

		#region Methods

		/// <summary>
		/// Adds the specified component role name to the list of target components.
		/// </summary>
		/// <param name="componentRoleName">The name of the <see cref="ComponentRole"/>.</param>
		public void AddTargetComponent(string componentRoleName)
		{
			this.Info.AddTargetComponent(componentRoleName);
		}

		internal void Flush()
		{
			if (this.componentStyles != null)
				this.componentStyles.Flush();

			if (this.styles != null)
				this.styles.Flush();

			if (this.sharedObjects != null)
				this.sharedObjects.Flush();
		}

		/// <summary>
		/// Returns an array of type <see cref="String"/> containing the names of the component roles for which 
		/// this StyleSet specifies style information.
		/// </summary>
		public string[] GetTargetComponents()
		{
			return this.Info.GetTargetComponents();
		}

		/// <summary>
		/// Removes all target components from the list.
		/// </summary>
		public void RemoveAllTargetComponents()
		{
            this.Info.RemoveAllTargetComponents();
		}

		/// <summary>
		/// Removes the component role with the specified name from the list of targets.
		/// </summary>
		/// <param name="componentRoleName">The name of the component role to be removed.</param>
        public void RemoveTargetComponent(string componentRoleName)
		{
			this.Info.RemoveTargetComponent(componentRoleName);
		}

		/// <summary>
		/// Returns a boolean indicating whether this object should be serialized.
		/// </summary>
		public bool ShouldSerialize()
		{
			return this.info.ShouldSerialize();
		}

		#endregion // Methods
	}

    /// <summary>
    /// A collection of <see cref="SharedObjectSettings"/> objects.
    /// </summary>
    [TypeConverter(typeof(ExpandableCollectionConverter))]
	public class SharedObjectSettingsCollection : KeyedSubObjectsCollectionBase
	{
		StyleSetSettings owner;

		#region Constructor

		/// <summary>
		/// Populates from the info's shared object map once, at construction; the enumeration order
		/// of that map decides the initial order of this collection.
		/// </summary>
		internal SharedObjectSettingsCollection(StyleSetSettings owner)
		{
			this.owner = owner;

			if (owner.Info.GetSharedObjectCount() > 0)
			{
				IDictionaryEnumerator enumerator = this.owner.Info.GetSharedObjectEnumerator();

				while (enumerator.MoveNext())
					this.Add((string)enumerator.Key, (SharedObjectStyleInfo)enumerator.Value);
			}

		}

		#endregion // Constructor

		#region Non-Browsable

		/// <summary>
		/// Returns the <see cref="StyleSetSettings"/> instance that owns this collection.
		/// </summary>
		internal StyleSetSettings Owner { get { return this.owner; } } 

		#endregion // Non-Browsable

		#region Base Class Overrides

		#region Public

		/// <summary>
		/// ToString override
		/// </summary>
		public override string ToString() { return SR.GetString("CollectionCount", this.Count); }

		#endregion // Public

		#region Protected

		/// <summary>
		/// Returns whether empty keys are allowed.
		/// </summary>
		public override bool AllowEmptyKeys 
		{ 
			get { return false; }
		}

		/// <summary>
		/// Returns the initial capacity to be used.
		/// </summary>
		protected override int InitialCapacity
		{
			get { return 3; }
		}

		/// <summary>
		/// Returns whether the collection is read-only.
		/// </summary>
        public override bool IsReadOnly
		{
			get { return false; }
		}

		#endregion // Protected

		#endregion Base Class Overrides

		#region Public Props/Meths

		/// <summary>
		/// Returns the item at the specified index.
		/// </summary>
		public SharedObjectSettings this[int index]
		{
			get { return this.GetItem(index) as SharedObjectSettings; }
		}

		/// <summary>
		/// Returns an item of the specified key
		/// </summary>
		public SharedObjectSettings this[string key]
		{
			get { return this.GetItem(key) as SharedObjectSettings; }
		}

		/// <summary>
		/// Adds an item to the collection.
		/// </summary>
		public SharedObjectSettings Add(string sharedObjectName)
		{
			// Checks the info rather than this collection, so a name already in the info throws
			// even if no settings object wraps it yet.
			if (this.Owner.Info.GetSharedObject(sharedObjectName) != null)
				throw new InvalidOperationException("A 'SharedObjectSettings' for the specified name already exists.");

			// With the existence check above, this call always creates a new shared object info.
			SharedObjectStyleInfo info = this.Owner.Info.GetSharedObject(sharedObjectName, true, true);

			return this.Add(sharedObjectName, info);
		}

		private SharedObjectSettings Add(string sharedObjectName, SharedObjectStyleInfo info)
		{
			SharedObjectSettings tempValue = new SharedObjectSettings(this.owner, sharedObjectName, info);

			this.InternalAdd(tempValue);

			return tempValue;
		}

		/// <summary>
		/// Removes all items from the collection.
		/// </summary>
		public void Clear()
		{
			for (int i = this.Count - 1; i >= 0; i--)
				this.RemoveAt(i);
		}

		internal void Flush()
		{
			// make sure that changes made in the collections are visible to styles 
			// generated by the library.
			//
			for (int i = 0, count = this.Count; i < count; i++)
				this[i].Flush();
		}


		/// <summary>
		/// Returns the <see cref="SharedObjectSettings"/> instance that corresponds to the specified shared object key.
		/// </summary>
		/// <param name="name">Unique name of a shared object.</param>
		/// <param name="createIfNull">If true a <see cref="SharedObjectSettings"/> instance will be created with the specified key if it doesn't already exist.</param>
		public SharedObjectSettings GetSharedObject(string name, bool createIfNull)
		{
			int index = this.IndexOf(name);

			return index >= 0
				? this[index]
				: createIfNull 
				? this.Add(name) 
				: null;
		}

		/// <summary>
		/// Removes the item of the specified key.
		/// </summary>
		/// <param name="key">The key of the item to remove.</param>
		public void Remove(string key)
		{
			this.RemoveAt(this.IndexOf(key));
		}

		/// <summary>
		/// Removes the specified item from the collection.
		/// </summary>
		public void Remove(SharedObjectSettings settings)
		{
			this.Remove(settings.Key);
		}

		/// <summary>
		/// Removes the item at the specified index.
		/// </summary>
		/// <param name="index">Index of sharedObjectInfo to remove.</param>
		public void RemoveAt(int index)
		{
			// Only the upper bound is checked; a negative index from IndexOf on an unknown key
			// reaches the info removal and InternalRemoveAt.
			if (index >= this.Count)
				throw new ArgumentOutOfRangeException();

			SharedObjectSettings item= this[index];

			// Removal from the info is by key, not index, because shared objects are stored in the
			// info as a keyed map rather than an ordered list.
			this.Owner.Info.RemoveSharedObject(item.Key);
			this.InternalRemoveAt(index);
		}

		#endregion // Public Props/Methds

		#region Internal methods

		/// <summary>
		/// This member is for internal use only.
		/// </summary>
		public bool ShouldSerialize()
		{
			foreach (SharedObjectSettings item in this)
			{
				if (item.ShouldSerialize())
					return true;
			}

			return false;
		}

		#endregion // Internal methods
	}

	#region CustomPropertyOwnerSettingsBase
	/// <summary>
	/// Base class for ElementSettings and ComponentSettings.
	/// </summary>
	public abstract class CustomPropertyOwnerSettingsBase : KeyedStyleSettingsBase
	{
		private int loadedAssemblyVersion;
		private CustomPropertyInfo info;
		private CustomPropertyManager customProps;

		/// <summary>
		/// Creates a new instance of a <see cref="CustomPropertyOwnerSettingsBase"/>.
		/// </summary>
		internal CustomPropertyOwnerSettingsBase(StyleSetSettings owner, string name, CustomPropertyInfo info) : base(owner, name)
		{
			this.info = info;
		}


		#region CustomProperties
		/// <summary>
		/// Returns a collection of the <see cref="CustomPropertyManager"/> class which allows easy to use of custom properties.
		/// </summary>
		public CustomPropertyManager CustomProperties
		{
			get 
			{
				if (this.customProps == null)
				{
					this.customProps = new CustomPropertyManager();
					this.customProps.PropertyChanged += new CustomPropertyChangedEventHandler(OnCustomPropertyChanged);
				}

				// initialize the custom properties when none have been defined yet and the
				// loaded assembly version has changed since the last initialization.
				if (this.customProps.PropertyCount == 0 && this.loadedAssemblyVersion != StyleManager.LoadedAssemblyVersion)
				{
					this.loadedAssemblyVersion = StyleManager.LoadedAssemblyVersion;

					AppStyleProperty[] props = this.GetPropertiesDefinitions();

					if (props != null)
					{
						this.customProps.Initialize(props);

						if (this.info.HasCustomProperties)
						{
							// Detached while stored values are copied in, so loading from the info
							// does not raise change notifications; it is reattached after the
							// loop.
							this.customProps.PropertyChanged -= new CustomPropertyChangedEventHandler(OnCustomPropertyChanged);
							
							for (int i = 0; i < props.Length; i++)
							{
								AppStyleProperty prop = props[i];

								string val;
								if (info.TryGetProperty(prop.PropertyName, out val))
								{
									AppStylePropertyConverter converter = prop.ConverterResolved;

									// A stored string that the converter cannot parse is skipped,
									// leaving that property at its default instead of failing the
									// whole load.
									try
									{
										object valueM = converter.ConvertFromString(prop, val);
										customProps[prop.PropertyName] = valueM;
									}
									catch (Exception)
									{
									}
								}
							}
							this.customProps.PropertyChanged += new CustomPropertyChangedEventHandler(OnCustomPropertyChanged);
						}

						// Refreshes the cached type descriptor so property grids pick up the newly
						// defined properties.
						TypeDescriptor.Refresh(this.customProps);
					}
				}
			return this.customProps;
			}
		}
		#endregion // CustomProperties

		#region GetPropertiesDefinitions
		internal abstract AppStyleProperty[] GetPropertiesDefinitions();
		#endregion // GetPropertiesDefinitions


		#region Methods

		#region Flush
		/// <summary>
		/// Writes each property that should serialize into the info as a string and removes the
		/// rest, so the info holds only non-default values. A value that fails to convert to a
		/// string is skipped and leaves any earlier stored value in place.
		/// </summary>
		internal void Flush()
		{
			// Reading CustomProperties here may first initialize the property definitions from the
			// info.
			foreach (string name in this.CustomProperties.GetPropertyNames())
			{
				if (this.CustomProperties.ShouldSerialize(name))
				{
					try
					{
						string value = this.CustomProperties.GetValueAsString(name);
						this.info.SetProperty(name, value);
					}
					catch (Exception)
					{
					}
				}
				else
					this.info.RemoveProperty(name);
			}
		}
		#endregion // Flush

		#region OnCustomPropertyChanged
		private void OnCustomPropertyChanged(object sender, CustomPropertyChangedEventArgs e)
		{
		}
		#endregion // OnCustomPropertyChanged

		#region Reset
		/// <summary>
		/// Resets the properties of the object.
		/// </summary>
		public virtual void Reset()
		{
			this.CustomProperties.Reset();
		}
		#endregion // Reset

		#region ShouldSerialize
		/// <summary>
		/// Returns a boolean indicating whether this object should be serialized.
		/// </summary>
		public virtual bool ShouldSerialize()
		{
			// Flushes first so the info reflects current custom property values before it is asked
			// whether it should serialize.
			this.Flush();

			if (this.customProps != null && this.customProps.ShouldSerialize())
				return true;

			return this.info.ShouldSerialize();
		}
		#endregion // ShouldSerialize

		#endregion // Methods
	}
	#endregion // CustomPropertyOwnerSettingsBase

	#region SharedObjectSettings
	/// <summary>
	/// Provides style information for a specific shared object within a style set.
	/// </summary>
	public class SharedObjectSettings : CustomPropertyOwnerSettingsBase
	{
		private SharedObjectStyleInfo info;

		internal SharedObjectSettings(StyleSetSettings owner, string name, SharedObjectStyleInfo info) : base(owner, name, info)
		{
			this.info = info;
		}

		internal override AppStyleProperty[] GetPropertiesDefinitions()
		{
			return StyleManager.GetSharedObjectProperties(Key);
		}
	}
	#endregion // SharedObjectSettings
}
