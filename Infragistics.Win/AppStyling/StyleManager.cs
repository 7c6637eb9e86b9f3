namespace Infragistics.Win.AppStyling
{
    using System;
    using System.IO;
    using System.Xml;
    using System.Xml.Schema;
    using System.Reflection;
    using System.Threading;
    using System.Collections;
    using System.ComponentModel;
    using System.Security.Permissions;
    using Infragistics.Win.AppStyling.Definitions;
    using System.Windows.Forms;

    /// <summary>
    /// The <see cref="StyleManager"/> contains the infragistics style library and provides support for resolving settings for the various Infragistics components. Role's and shared object's are the fundamental building blocks of the style library.
    /// </summary>
    /// <remarks>
    /// <p class="body">Infragistics Style library relies on a simple object called a Role. A role object will have settings associated with it that define the way Windows Forms components are rendered, the way they behave or the way Windows Form components can be customized.</p>
    /// <seealso cref="UIRole" />
    /// </remarks>
    public class StyleManager
    {
        #region Constants Region

        private const bool ValidateOnLoad = false;

        #endregion //Constants Region

        #region Member Variables

        /// <summary>
        /// Application-wide library; each thread reads it only through a clone taken in
        /// SyncThreadStyleInfo, never directly.
        /// </summary>
        private static StyleLibraryInfo globalStyleLibrary;
        /// <summary>
        /// Bumped under GlobalStyleLock on every load, reset, theme change, default-name change and
        /// first use of style info. Threads compare it to threadStyleVersion to know when to
        /// re-clone.
        /// </summary>
        private static int globalStyleVersion = 1;

        private static readonly object GlobalStyleLock = new object();
        private static readonly object AssemblyTableSyncObject = new object();
        private readonly object InstanceStyleLock = new object();

        // constants
        private static readonly string DefaultStyleNameId = System.Guid.NewGuid().ToString( );
        /// <summary>
        /// Random per-process keys, so no style set name from a library can collide with the
        /// default or disabled manager entries in the StyleManagers table.
        /// </summary>
        private static readonly string DisabledStyleNameId = System.Guid.NewGuid( ).ToString( );

        // events
        private static object EventLock = new object( );
        private static StyleChangedEventHandler styleChangedDelegate = null;
        private static AssemblyStyleInfoLoadedEventHandler assemblyStyleInfoLoadedDelegate = null;

        // fields
        private static string defaultStyleName;
        /// <summary>
        /// Assemblies waiting to be scanned for style metadata. It is guarded by
        /// AssemblyLoadSyncObject and emptied each time ProcessLoadedAssembliesImpl runs.
        /// </summary>
        private static ArrayList assemblyList = new ArrayList();
        /// <summary>
        /// The five lookup tables below are never mutated in place. ProcessLoadedAssembliesImpl
        /// clones, updates and swaps them, so readers always see a complete table without locking.
        /// </summary>
        private static object roleHierarchy;
        private static object registeredComponentProps;
        /// <summary>
        /// Incremented for each queued assembly. ProcessLoadedAssemblies compares it with
        /// lastProcessedAssemblyVersion to skip the scan when nothing new was queued.
        /// </summary>
        private static int loadedAssemblyVersion;

        private static readonly object                                      AssemblyLoadSyncObject  = new object( );              
        private static object                                               supportedComponentProps;
        private static object                                               supportedRoleProps;

        private static object registeredSharedObjProps;
        
        private string styleName;
        // cached role table, and a helper method for caching the roles quickly.
        private Hashtable roleTable;
        /// <summary>
        /// Per-thread clone of the global library, so lookups on one thread are not disturbed by a
        /// Load on another.
        /// </summary>
        [ThreadStatic( )] 
        private static StyleLibraryInfo threadStyleLibrary;
        /// <summary>
        /// Per-thread copy of globalStyleVersion at the last sync. It starts at 0 while the global
        /// version starts at 1, so the first call on every thread always syncs.
        /// </summary>
        [ThreadStatic( )] 
        private static int threadStyleVersion = 0;
        private int styleVersion;
        private StyleSetInfo styleSet;
        private Hashtable componentStyleTable;
        private Hashtable sharedObjectTable;

        /// <summary>
        /// Style managers are cached per thread. The same name gives different instances on
        /// different threads, and the table needs no lock.
        /// </summary>
        [ThreadStatic( )] 
        private static Hashtable styleManagers;

        /// <summary>
        /// Until a control reports use, or a non-null library is loaded, GetRole maps roles from an
        /// empty style set to the empty role. This avoids building role data for applications that
        /// do not use styling.
        /// </summary>
        private static bool styleInfoUsed;
        private static string designerDefaultStyleSetName;
        private static bool useDesignerDefaultStyleSetName;
        private static int lastProcessedAssemblyVersion;

        // Added hooking mechanism to control assembly load notifications when
        // the appdomain doesn't have permission to control the app domain
        private static readonly Hashtable                                   reviewedAssemblies;
        /// <summary>
        /// True when AppDomain.AssemblyLoad could be hooked. When false, reviewedAssemblies is the
        /// only record of which assemblies have been queued, and VerifyStyleInformationRegistered
        /// must queue the rest.
        /// </summary>
        private static readonly bool                                        hookedAssemblyLoad;

        // flag used to indicate that resolved style properties should be resolved
        // using a default style
        private bool isStylingDisabled;

        #endregion //Member Variables
  
        #region Constructor

        /// <summary>
        /// Initializes the shared style tables and the assembly load tracking.
        /// </summary>
        static StyleManager()
        {
            // The tables start out empty. Every assembly's metadata, including already loaded
            // ones, is added lazily by ProcessLoadedAssemblies on first lookup.
            Infragistics.Win.AppStyling.Definitions.AssemblyStyleInfo[] styleInfo = new Infragistics.Win.AppStyling.Definitions.AssemblyStyleInfo[0];

            StyleManager.roleHierarchy = StyleUtilities.CreateRoleHierarchy( styleInfo );
            StyleManager.supportedComponentProps = StyleUtilities.CreateSupportedComponentProps( styleInfo );
            StyleManager.supportedRoleProps = StyleUtilities.CreateSupportedRoleProps( styleInfo );
            StyleManager.registeredComponentProps = StyleUtilities.CreateCustomPropertyTable( styleInfo );

            StyleManager.registeredSharedObjProps = StyleUtilities.CreateSharedCustomPropertyTable( styleInfo );

            // add all currently loaded assemblies to our internal list
            Assembly[] loadedAssemblies = AppDomain.CurrentDomain.GetAssemblies();
            foreach ( Assembly assembly in loadedAssemblies )
                StyleManager.assemblyList.Add( assembly );
			
            // Makes the loaded version differ from lastProcessedAssemblyVersion (both start at 0),
            // so the first lookup scans the initial assembly list.
            StyleManager.loadedAssemblyVersion++;

            // Hook the app domain's AssemblyLoaded event only if we have permissions
            // Otherwise, create a hash table of the assemblies that we've hooked
            // so we can manually check this list when styles are retrieved
            // this way apps that lock down the policy can still use assemblies without
            // style awareness.
            bool bTryToHookAssembly = true;

            // Hooking the event needs ControlAppDomain. Under partial trust the Assert throws and
            // we fall back to manual per-type registration.
            if ( bTryToHookAssembly )
            {
                try
                {
                    // Assert the Control App Domain permission 
                    new SecurityPermission( SecurityPermissionFlag.ControlAppDomain ).Assert( );

                    StyleManager.HookAssemblyLoad( );
                    hookedAssemblyLoad = true;

                }
                catch ( System.Security.SecurityException )
                {
                    hookedAssemblyLoad = false;

                    // Seeds the reviewed set with the assemblies already in assemblyList, so
                    // VerifyStyleInformationRegistered does not queue them a second time.
                    StyleManager.reviewedAssemblies = new Hashtable( );

                    for ( int i = 0; i < loadedAssemblies.Length; i++ )
                        StyleManager.reviewedAssemblies.Add( loadedAssemblies[ i ], null );
                }
            }
        }

        /// <summary>
        /// Instances are created only through FromName, one per style name per thread.
        /// </summary>
        private StyleManager( string styleName )
        {
            this.styleName = styleName;
            this.componentStyleTable = StyleUtilities.CreateHashtable( );
            this.sharedObjectTable = StyleUtilities.CreateHashtable( );

            // The manager keyed by DisabledStyleNameId resolves to the empty style set, whatever
            // library is loaded.
            this.isStylingDisabled = ( styleName == StyleManager.DisabledStyleNameId );
        }

        #endregion //Constructor

        #region Public Properties

        /// <summary>
        /// Access the default style manager.
        /// </summary>
        public static StyleManager Default
        {
            get
            {
                // Null and empty names both map to the DefaultStyleNameId manager.
                return StyleManager.FromName( null );
            }
        }

        /// <summary>
        /// Identifies the style library to use when no style library is specified.
        /// </summary>
        public static string DefaultStyleSetName
        {
            get
            {
                return StyleManager.defaultStyleName;
            }
            set
            {
                // could cause lock contention...
                bool stylesChanged = false;

                // The version bump and the name change happen together under the lock. The event
                // is raised after the lock is released, so handlers cannot deadlock against it.
                lock ( StyleManager.GlobalStyleLock )
                {
                    // Setting the same value again is a no-op and raises no event.
                    if ( !StyleUtilities.AreEqual( value, StyleManager.defaultStyleName ) )
                    {
                        StyleManager.defaultStyleName = value;
                        StyleManager.globalStyleVersion++;
                        stylesChanged = true;
                    }
                }
                if ( stylesChanged )
                    OnStyleChanged( new StyleChangedEventArgs( ) );
            }
        }

        #endregion //Public Properties
    
        #region Internal Properties

        /// <summary>
        /// Indicates if the application style has changed (if you've loaded a new style library).
        /// </summary>
        internal static bool HasApplicationStyleChanged
        {
            get
            {
                // This compares against the calling thread's version, so the result differs by
                // thread.
                return StyleManager.globalStyleVersion != StyleManager.threadStyleVersion;
            }
        }

        internal static int LoadedAssemblyVersion
        {
            get
            {
                return StyleManager.loadedAssemblyVersion;

            }
        }

        #endregion //Internal Properties	

        #region Private Properties
	
        /// <summary>
        /// Double-checked lazy creation. The table is per instance, but the manager is reachable
        /// from any thread that holds a reference to it.
        /// </summary>
        private Hashtable RoleTable
        {                
            get
            {
                if ( this.roleTable == null )
                {
                    lock ( this.InstanceStyleLock )
                    {
                        if ( this.roleTable == null )
                        {
                            this.roleTable = StyleUtilities.CreateHashtable( 20, 0.8f);
                        }
                    }
                }
                return this.roleTable;
            }
        }

        /// <summary>
        /// No lock here, because the backing field is ThreadStatic and only the owning thread
        /// touches it.
        /// </summary>
        private static Hashtable StyleManagers
        {
            get
            {
                if ( StyleManager.styleManagers == null )
                    StyleManager.styleManagers = StyleUtilities.CreateHashtable( 3, 0.1f);
        
		        return StyleManager.styleManagers;
            }
        }
	
        private StyleSetInfo StyleSetInfo
        {
            get
            {
                // Re-syncs before every read so a library change since the last call is picked up.
                this.VerifyStyleSetInfo( );
                return this.styleSet;
            }
        }
	
        /// <summary>
        /// The sum changes whenever either the global version or this manager's synced version
        /// changes, so consumers can cache against it. For example, 3 + 4 = 7; after a load the
        /// global version becomes 5, giving 3 + 5 = 8.
        /// </summary>
        internal int StyleVersion
        {
            get
            {
                return this.styleVersion + StyleManager.globalStyleVersion;
            }
        }

        #endregion //Private Properties	

        #region Public Methods

        /// <summary>
        /// Indicates the version of the style library.
        /// </summary>
        public int Version
        {
            get
            {
                return this.StyleVersion;
            }
        }
        #endregion //Properties

        #region Internal Methods

        /// <summary>
        /// Returns a private copy, so the caller can edit it without affecting the live library.
        /// </summary>
        internal static StyleLibraryInfo CloneGlobalStyleLibraryInfo()
        {
            StyleLibraryInfo clonedLibrary;

            lock ( StyleManager.GlobalStyleLock )
            {

                if ( StyleManager.globalStyleLibrary != null )
                {
                    clonedLibrary = StyleManager.globalStyleLibrary.Clone();

                    // The clone reports the manager's current default name when the library
                    // contains that set. A non-empty name the library lacks clears the default. A
                    // null or empty name leaves the library's own default unchanged.
                    if ( clonedLibrary.HasStyleSet( StyleManager.defaultStyleName ) )
                    {
                        clonedLibrary.DefaultStyleSet = StyleManager.defaultStyleName;
                    }
                    else if ( StyleManager.defaultStyleName != null &&
                        StyleManager.defaultStyleName.Length > 0 )
                    {
                        clonedLibrary.DefaultStyleSet = null;
                    }
                }
                else
                {
                    // With nothing loaded, the caller gets a fresh empty library rather than null.
                    clonedLibrary = new StyleLibraryInfo();
                }
            }
            return clonedLibrary;
        }

        internal ComponentStyleInfo CreateComponentStyleInfo( ComponentRole componentRole )
        {
            // The component name is the cache key, so all instances of one component share the
            // merged result.
            StyleManager.ComponentStyleCache componentStyleCache = this.GetComponentStyleCache( componentRole.Name );
            return componentStyleCache.MergedInfo;
        }
		
        /// <summary>
        /// Called only under InstanceStyleLock, after VerifyStyleSetInfo has reset the tables for
        /// the current version.
        /// </summary>
        private StyleManager.ComponentStyleCache CreateComponentStyleCache( string componentName )
        {
            StyleSetInfo currentStyleSet = this.StyleSetInfo;

            ComponentStyleInfo mergedStyleInfo;

            if ( currentStyleSet != null )
            {
                // Walks from the selected set up through its based-on chain. Later sets are merged
                // into the same instance, so each set's entries are added on top of what the
                // nearer sets already supplied.
                mergedStyleInfo = new ComponentStyleInfo( );

                // because we're checking identity compare, is ok not to check IsEmpty.
                if (StyleSetInfo.Empty != currentStyleSet)
                {
                    StyleLibraryInfo owner = currentStyleSet.Owner;
                    while (currentStyleSet != null)
                    {
                        // get custom property info for the component in the style set
                        ComponentStyleInfo componentStyleInfo = currentStyleSet.GetComponentStyle(componentName);
                        // merge it with the aggregated instance
                        ((CustomPropertyInfo)mergedStyleInfo).Merge(componentStyleInfo);
                        // get merge state that is based on the current style set and merge it into 
                        // the aggregated instance
                        mergedStyleInfo.Merge(currentStyleSet);

                        // go upto the underlying merged style sets
                        currentStyleSet = currentStyleSet.GetBasedOnStyleSet();
                    }
                }
                else
                {
                    // if no style library, but we have a component that
                    // requires resources from the shared resource pool, make
                    // sure that we grab the controls resources.
                    mergedStyleInfo.ResolutionOrder = ResolutionOrder.ControlOnly;
                }
            }
            else
            {
                // Unreachable through VerifyStyleSetInfo, which always replaces null with
                // StyleSetInfo.Empty.
                mergedStyleInfo = ComponentStyleInfo.Empty;
            }

            StyleManager.ComponentStyleCache cache = new StyleManager.ComponentStyleCache(componentName, mergedStyleInfo);

            // Indexer assignment rather than Add, so a concurrent duplicate creation overwrites
            // instead of throwing.
            componentStyleTable[componentName] = cache;
            return cache;
        }
	
        private StyleManager.SharedObjectCache CreateSharedObjectCache( string sharedObjectName )
        {
            StyleSetInfo currentStyleSet = this.StyleSetInfo;

            SharedObjectStyleInfo mergedStyleInfo;
            // This checks the IsEmpty property on the type, not the current set. Any non-null set,
            // including Empty, takes the merge path.
            if (currentStyleSet != null && !StyleSetInfo.IsEmpty)
            {
                mergedStyleInfo = new SharedObjectStyleInfo();

                StyleLibraryInfo owner = currentStyleSet.Owner;
                while (currentStyleSet != null)
                {
                    // get custom property info for the component in the style set
                    SharedObjectStyleInfo SharedObjectStyleInfo = currentStyleSet.GetSharedObject(sharedObjectName);
                    // merge it with the aggregated instance
                    mergedStyleInfo.Merge(SharedObjectStyleInfo);

                    // go upto the underlying merged style sets
                    currentStyleSet = currentStyleSet.GetBasedOnStyleSet();
                }
            }
            else
            {
                mergedStyleInfo = SharedObjectStyleInfo.Empty;
            }

            StyleManager.SharedObjectCache cache = new StyleManager.SharedObjectCache(sharedObjectName, mergedStyleInfo);
            // The cache is stored even when it wraps the empty info, so repeated misses for the
            // same name skip the chain walk.
            sharedObjectTable[sharedObjectName] = cache;
            return cache;
        }

        /// <summary>
        /// Maps schema simpleType names to the types whose member names GetSchema writes as
        /// enumeration values.
        /// </summary>
        private static Hashtable CreateEnumReplacementTable()
        {
            Hashtable table = new Hashtable();
            
            // replace the default enum values with stringified names
			// otherwise the api will systematically lowercase 
			// the enumeration values.
			table[ "gradientAlignmentEnum" ] = typeof( GradientAlignment );
            table[ "gradientStyleEnum" ] = typeof( GradientStyle );
            table[ "backHatchStyleEnum" ] = typeof( BackHatchStyle );
            table[ "imageBackgroundOriginEnum" ] = typeof( ImageBackgroundOrigin );
            table[ "imageBackgroundStyleEnum" ] = typeof( ImageBackgroundStyle );
            table[ "textTrimmingEnum" ] = typeof( TextTrimming );
            table[ "alphaEnum" ] = typeof( Alpha );
            table [ "defaultablBoolEnum" ] = typeof( DefaultableBoolean );
            table [ "vAlignEnum" ] = typeof( VAlign );
            table [ "hAlignEnum" ] = typeof( HAlign );
            table [ "roleStateEnum" ] = typeof( RoleState );
            table [ "viewStyleEnum" ] = typeof( ViewStyle );
            table [ "resolutionOrderEnum" ] = typeof( ResolutionOrder );
            table [ "borderStyleEnum" ] = typeof( UIElementBorderStyle );
            table [ "buttonStyleEnum" ] = typeof( UIElementButtonStyle );
            // Cursors is not an enum. GetSchema handles it separately by listing its static Cursor
            // properties.
            table [ "cursorEnum" ] = typeof( Cursors );
            table [ "headerStyleEnum" ] = typeof( HeaderStyle );

            return table;
        }
        #endregion

        #region Internal Methods
        internal StyleInfo CreateStyleInfo( UIRole role )
        {
            // Null and empty roles share the one StyleInfo.Empty instance.
            if ( role != null && !role.IsEmpty )
            {
                StyleSetInfo currentStyleSet = this.StyleSetInfo;

                if ( currentStyleSet != null )
                {
                    // The first pass only ORs together which states and properties exist anywhere
                    // in the set chain and role ancestry. CreateMergedStyleInfo then sizes its
                    // arrays from these masks.
                    StyleSetInfo originatingStyleLibrary = currentStyleSet;        
                    StyleLibraryInfo owner = currentStyleSet.Owner;
                    RoleState mergedStates = 0;
                    StyleProperty mergedProperties = 0;
                    while ( currentStyleSet != null )
                    {
                        // now do resource paths and shallow paths of the role.
                        for ( string currentRole = role.Name; currentRole != null; currentRole = GetParentRole( currentRole ) )
                        {
                            StyleInfo info = currentStyleSet.GetStyle( currentRole );
                            if ( info != null && !info.IsEmpty )
                            {
                                mergedStates |= info.StateFlags;
                                mergedProperties |= info.PropertyFlags;
                            }
                        }

                        currentStyleSet = currentStyleSet.GetBasedOnStyleSet( );
                    }

                    // Starts again from the originating set, because currentStyleSet is null after
                    // the chain walk.
                    return CreateMergedStyleInfo( role.Name, originatingStyleLibrary, mergedStates, mergedProperties, StyleMergeCategories.All );
                }
            }
            return StyleInfo.Empty;
        }

        /// <summary>
        /// Passing StyleProperty.None means no role-level property values are merged, only state
        /// appearances.
        /// </summary>
        internal static StyleInfo CreateStyleInfo( string roleName, StyleSetInfo styleSet, RoleState state, StyleMergeCategories categories )
        {
            return CreateMergedStyleInfo( roleName, styleSet, state, StyleProperty.None, categories );
        }

        /// <summary>
        /// Characteristics of a UI Role.
        /// </summary>
        private static StyleInfo CreateMergedStyleInfo( string initialRoleName, StyleSetInfo styleSet, RoleState mergedStates, StyleProperty mergedProperties, StyleMergeCategories categories )
        {
            // get the bitcount of states
            int stateBitCount = StyleUtilities.GetBitCount( mergedStates );

            // get the bitcount of the properties
            int propertyBitCount = StyleUtilities.GetBitCount( mergedProperties );

            // Arrays are packed to one slot per set bit. For example, if mergedStates has bits 0x1
            // and 0x4, there are two slots, and state 0x4 lives at index 1.
            AppearancePropFlags[] mergedFlags = new AppearancePropFlags[stateBitCount];
            object[][] mergedValues = new object[stateBitCount][];
            object[] propertyValues = new object[propertyBitCount];

            // 2 work performed here
            //    1. for each state we need to identify additional state flags that
            //       we have to add to convey information to the state
            //
            //    2. work out how many state flags and properties will be in the resultant
            //       StyleInfo.
            string roleName = initialRoleName;
            // Resources always come from the first set's owning library, including while walking
            // based-on sets.
            StyleLibraryInfo owner = styleSet.Owner;

            // in case we have more style sets and need to do lookups again
            // of the original start set...
            StyleSetInfo startSet = styleSet;
            // Resources adds each state's shared resource appearances. Descendants walks parent
            // roles. BasedOnStyleSets walks the based-on chain. Without a category, that step
            // stops after the first item.
            bool resources = ( ( categories & StyleMergeCategories.Resources ) != StyleMergeCategories.None );
            bool applyParent = ( ( categories & StyleMergeCategories.Descendants ) != StyleMergeCategories.None );
            bool mergeBasedOn = ( ( categories & StyleMergeCategories.BasedOnStyleSets ) != StyleMergeCategories.None );
            
            while ( styleSet != null )
            {
                while ( roleName != null )
                {
                    // get the style set and see if there are any non-empty properties..
                    // if there are then get on with the processing...
                    StyleInfo styleInfo = styleSet.GetStyle( roleName );
                    if ( styleInfo != null && !styleInfo.IsEmpty )
                    {
                        // get a loop going and shift bitfields as necessary..
                        long bit = 1; 
                        // Only states present both here and in the merged mask are visited, and
                        // each is looked up among the style's own states.
                        long indexer = (long) styleInfo.StateFlags & (long) mergedStates;

                        // Ascending-bit scan: a bit is cleared as it is consumed, and the loop
                        // ends once no shared bits are left.
                        while ( ( 0 != indexer ) )
                        {
                            if ( 0 != ( indexer & bit ) )
                            {
                                indexer ^= bit;
                                // find which appearance flag index we should be working with..
                                int mergedAppFlagIndex = StyleUtilities.IndexOfBit( bit, (long) mergedStates );
                                StateInfo info = styleInfo.GetState( (RoleState) bit );
                                // Flags accumulate across roles and sets. The second pass needs
                                // the final union before any values are placed.
                                mergedFlags[mergedAppFlagIndex] |= info.AppearanceFlags;

                                if ( info.HasResources )
                                {
                                    if ( resources )
                                    {
                                        for ( int k = 0, count = info.Resources.Count; k < count; k++ )
                                        {
                                            ResourceInfo resourceInfo = owner.GetResource( info.Resources[k] );
                                            if ( resourceInfo != null )
                                                mergedFlags[mergedAppFlagIndex] |= resourceInfo.AppearanceFlags;
                                        }
                                    }
                                }
                            }
                            // shift over...
                            bit <<= 1;
                        }
                    }
                    roleName = applyParent ? StyleManager.GetParentRole( roleName ) : null;
                }
                // Every based-on set is searched from the original role again.
                roleName = initialRoleName;
                styleSet = mergeBasedOn ? styleSet.GetBasedOnStyleSet( ) : null;
            }

            // now initialize the merged values.
            int i;
            for ( i = 0; i < mergedFlags.Length; i ++ )
            {
                // Each state's value array holds exactly one slot per appearance flag that ended
                // up set for that state.
                mergedValues[i] = new object[StyleUtilities.GetBitCount( mergedFlags[ i ] )];
            }

            // now set up for loop
            roleName = initialRoleName;
            styleSet = startSet;
            while ( styleSet != null )
            {
                while ( roleName != null )
                {
                    StyleInfo styleInfo = styleSet.GetStyle( roleName );
                    if ( styleInfo != null && !styleInfo.IsEmpty )
                    {
                        if ( mergedProperties != 0 )
                            StyleUtilities.MergeArrays( styleInfo.PropertyValues, (int)styleInfo.PropertyFlags, propertyValues, (int)mergedProperties );

                        // need to update states and resources that are merged also...
                        long bit = 1;
                        long indexer = (long) styleInfo.StateFlags & (long) mergedStates;

                        while ( ( 0 != indexer ) )
                        {
                            if ( 0 != ( indexer & bit ) )
                            {
                                indexer ^= bit;
                                int mergedAppFlagIndex = StyleUtilities.IndexOfBit( bit, (long) mergedStates );
                                StateInfo info = styleInfo.GetState( (RoleState) bit );
                                // Resources are merged after the state's own values, for each
                                // state in turn.
                                StyleUtilities.MergeArrays( info.AppearanceValues, (long)info.AppearanceFlags, mergedValues[mergedAppFlagIndex], (long)mergedFlags[mergedAppFlagIndex] );

                                if ( info.HasResources )
                                {
                                    if ( resources )
                                    {
                                        for ( int k = 0, count = info.Resources.Count; k < count; k++ )
                                        {
                                            ResourceInfo resourceInfo = owner.GetResource( info.Resources[k] );
                                            if ( resourceInfo != null )
                                            {
                                                StyleUtilities.MergeArrays( resourceInfo.AppearanceValues, (long)resourceInfo.AppearanceFlags, mergedValues[mergedAppFlagIndex], (long)mergedFlags[mergedAppFlagIndex] );
                                            }
                                        }
                                    }
                                }
                            }
                            // shift over...
                            bit <<= 1;
                        }
                    }
                    roleName = applyParent ? StyleManager.GetParentRole( roleName ) : null;
                }
                roleName = initialRoleName;
                styleSet = mergeBasedOn ? styleSet.GetBasedOnStyleSet( ) : null;
            }

            // Each StateInfo pairs its final flag union with the values packed to match it.
            StateInfo[] states = new StateInfo[stateBitCount];

            for ( i = 0; i < mergedFlags.Length; i ++ )
            {
                states[i] = new StateInfo( mergedFlags[i], mergedValues[i]);
            }

            return new StyleInfo(mergedStates, states, mergedProperties, propertyValues);
        }
        #endregion //Internal Methods
	  
        #region Public Methods
        /// <summary>
        /// Signals the StyleManager that it is ok to honor a style library with
        /// a default style library explicitly set to null. This is used by the ControlUIRoleManager
        /// designers to ensure that we retain the default themes included with the product.
        /// </summary>
        /// <remarks>
        /// <p class="note"><b>Note: </b> If you need to reset the default style library to nothing or null use <see cref="StyleManager.DefaultStyleSetName"/> 
        /// to reset it to string.Empty, or call <see cref="StyleManager.Reset"/> to reset all the application style libraries. </p>
        /// <p class="body">When this method is not called, and the default style library is set to null all components will
        /// render in their default manner.
        ///</p>
        /// </remarks> 
        [EditorBrowsable( EditorBrowsableState.Never ) ]
        public static void EnableDesignerDefaultStyleSetName( )
        {
            // could cause lock contention...
            lock ( StyleManager.GlobalStyleLock )
            {
                // setup so that we will honor this value.
                StyleManager.useDesignerDefaultStyleSetName = true;
            }
        }

        /// <summary>
        /// Retrieves a style manager using the name of a style set as a reference.
        /// </summary>
        /// <param name="styleName">The name of a style library.</param>
        public static StyleManager FromName(string styleName)
        {
            // Null and empty both resolve to the default manager.
            if ( styleName == null || styleName.Length == 0 )
                styleName = StyleManager.DefaultStyleNameId;

            StyleManager styleManager;

            // get any style managers...
            if ( StyleManager.StyleManagers.ContainsKey( styleName ) )
            {
                styleManager = (StyleManager)StyleManager.StyleManagers[ styleName ];
            }
            else
            {
                styleManager = new StyleManager( styleName );
                StyleManager.StyleManagers.Add( styleName, styleManager );
            }
            return styleManager;
        }
		
	
        /// <summary>
        /// Resolves a component role to an instance in a style library and retrieves a style manager.
        /// </summary>
        /// <param name="component">An instance of a component.</param>
        public static StyleManager FromComponentRole( ComponentRole component )
        {
            string styleSetName = null;
            if ( component != null )
            {
                // Disabled components share one manager that always resolves to the empty style
                // set.
                if ( component.Enabled )
                {
                    // ensure our notion of the app style library is up to date..
                    StyleManager.SyncThreadStyleInfo( );

                    //  now get the resolved styleset...
                    styleSetName = StyleManager.GetResolvedStyleSetName( component, false /* don't use default */ );
                }
                else
                {
                    styleSetName = StyleManager.DisabledStyleNameId;
                }

            }
            return StyleManager.FromName( styleSetName );

        }

        /// <summary>
        /// Retrieves custom properties registered with the style manager for a given component. 
        /// </summary>
        /// <param name="componentRoleName">The component name for which the properties are being requested.</param>
        /// <param name="propertyName">The name of the custom property being requested.</param>
        /// <remarks>
        /// <p class="body">Custom component properties are declared in the schema and runtime values can be obtained by passing a name of a known component and requesting a property using the specified component's role.</p>
        /// </remarks>
        public object GetComponentPropertyValue( string componentRoleName, string propertyName )
        {
            StyleManager.ComponentStyleCache cache = this.GetComponentStyleCache( componentRoleName );
            return cache.GetProperty( propertyName );
        }

        /// <summary>
        /// Retrieves custom properties registered with the style manager for a given shared object.
        /// </summary>
        /// <param name="componentRole">An instance of a component.</param>
        /// <param name="sharedObjectName">The name of the shared object we are retrieving the property for.</param>
        /// <param name="propertyName">The name of the custom property being requested.</param>
        /// <returns>Returns the value of the requested shared object property.</returns>
        /// <remarks>
        /// <p class="body">Shared Object custom properties are declared in the schema and retrieved by supplying a component role an instance of a component, supplying the shared object name, and the property name. Shared Objects are similar to resources. They are not assigned directly to a role. Instead a role causes a shared object to get initialized. Once that happens any properties set on the shared object can be retrieved through this method.</p>
        /// </remarks>
        public object GetSharedObjectPropertyValue( ComponentRole componentRole, string sharedObjectName, string propertyName )
        {
            // The component role is only checked for null. The lookup uses the shared object name
            // alone.
            if ( componentRole == null )
                throw new ArgumentNullException( "componentRole" );

            StyleManager.SharedObjectCache cache = this.GetSharedObjectCache(sharedObjectName );
            return cache.GetProperty( propertyName );
        }

        #endregion //Public Methods
		
        #region Private/Internal  Methods
        private StyleManager.ComponentStyleCache GetComponentStyleCache( string componentName )
        {
            // Must run before the table lookup, because it clears the table when the library
            // version changed.
            this.VerifyStyleSetInfo( );

            // populate our mruk table
            if ( !this.componentStyleTable.ContainsKey( componentName ) )
            {
                lock ( this.InstanceStyleLock )
                {
                    if ( !this.componentStyleTable.ContainsKey( componentName ) )
                    {
                        this.CreateComponentStyleCache( componentName );
                    }
                }
            }
            // The read happens outside the lock. It relies on Hashtable allowing one writer
            // alongside concurrent readers.
            return (StyleManager.ComponentStyleCache)this.componentStyleTable[ componentName ];
        }
		
        /// <summary>
        /// Resolution order: the designer default (only when enabled and present), then
        /// defaultStyleName, then the first set in the library. It returns null when the thread has
        /// no library or the library has no sets.
        /// </summary>
        private static StyleSetInfo GetDefaultStyleSetInfo()
        {
			StyleSetInfo styleSetInfo = null;

            // now try to locate the appropriate style set, first trying
			// the local default style lib if explicitly set
            if ( StyleManager.threadStyleLibrary != null )
            {
				if ( styleSetInfo == null )
				{
					if ( StyleManager.useDesignerDefaultStyleSetName && 
						StyleManager.designerDefaultStyleSetName != null &&
						StyleManager.threadStyleLibrary.HasStyleSet( StyleManager.designerDefaultStyleSetName ) )
					{
						styleSetInfo = StyleManager.threadStyleLibrary.GetStyleSet( StyleManager.designerDefaultStyleSetName );
					}
				}
				if ( styleSetInfo == null )
				{
					if ( StyleManager.threadStyleLibrary.HasStyleSet( StyleManager.defaultStyleName ) )
					{
						styleSetInfo = StyleManager.threadStyleLibrary.GetStyleSet( StyleManager.defaultStyleName );
					}
				}
				if ( styleSetInfo == null )
				{
					// otherwise grab the first one
					if ( StyleManager.threadStyleLibrary.StyleSetCount > 0 )
					{
                        styleSetInfo = StyleManager.threadStyleLibrary.GetStyleSet( 0 );
                    }
                }
            }
            return styleSetInfo;
        }

        private StyleManager.SharedObjectCache GetSharedObjectCache( string sharedObjectName )
        {
            this.VerifyStyleSetInfo( );

            // A null name is never cached and returns null. The caller then gets a
            // NullReferenceException from GetProperty.
            if ( sharedObjectName != null &&
				!this.sharedObjectTable.ContainsKey( sharedObjectName ) )
            {
                lock ( InstanceStyleLock )
                {
                    if ( !this.sharedObjectTable.ContainsKey( sharedObjectName ) )
                    {
                        this.CreateSharedObjectCache( sharedObjectName );
                    }
                }
            }
            return (StyleManager.SharedObjectCache)this.sharedObjectTable[ sharedObjectName ];
        }

        internal static AppStyleProperty[] GetComponentProperties( string componentRoleName )
        {
            // ensure that we've processed all the loaded assemblies
            StyleManager.ProcessLoadedAssemblies();
        
            // Reads the table reference once. A concurrent swap gives either the old or the new
            // complete table.
            Hashtable table = (Hashtable)registeredComponentProps;
            return (AppStyleProperty[])table[ componentRoleName ];
        }
	
        private static string GetParentRole( string role )
        {
            // ensure that we've processed all the loaded assemblies
            StyleManager.ProcessLoadedAssemblies();
        
            // Returns null for a role with no parent or no registration, which ends the ancestor
            // walks.
            return (string)((Hashtable)roleHierarchy)[ role ];
        }

        /// <summary>
        /// Retrieves a UI role.
        /// </summary>
        /// <param name="componentRole">An instance of a component.</param>
        /// <param name="roleName">The name of the component.</param>
        public UIRole GetRole( ComponentRole componentRole, string roleName )
        {
            if ( componentRole == null )
                throw new ArgumentNullException( "componentRole" );

            if ( roleName == null )
                throw new ArgumentNullException( "roleName" );

            // if the current state info hasn't been used up to this point
            // then just skip out and assume that all roles are empty if the
            // application style library is empty..

            if ( !styleInfoUsed )
            {
                // Until style info is first used, an empty current set maps every role to the
                // single empty-name role.
                StyleSetInfo currentSet = this.StyleSetInfo;
                if ( currentSet != null && currentSet.IsEmpty )
                    roleName = string.Empty;
            }
            
            // Check the enabled flag only when we haven't been notified that
            // style info has been actually used. This check has to occur after the
            // the previous check because disabling an empty library should
            // result in cached mappings that point to empty roles.
            // otherwise, if we don't check this flag, skip over the other checks. This will keep 
            // us from implicitly retrieving style library information when an application
            // is using BCL based controls to render content...
            else if ( this.isStylingDisabled )
                roleName = string.Empty;


            // otherwise, go after the UIRole...
            UIRole role = this.RoleTable[ roleName ] as UIRole;
            if ( role == null )
            {
                lock ( InstanceStyleLock )
                {
                    // Re-read under the lock, so two threads asking for the same new role share
                    // one instance.
                    if ( this.RoleTable[ roleName ] == null )
                    {
                        // A UIRole keeps a reference to this manager. Roles are therefore specific
                        // to the manager and its per-thread style set.
                        this.RoleTable[ roleName ] = role = new UIRole( roleName, this );
                    }
                    else
                    {
                        role = (UIRole)this.RoleTable[roleName];
                    }
                }
            }
            return role;
        }


        /// <summary>
        /// Returns the Xml schema for an application style library. This method supports the designtime role manager.
        /// </summary>
        /// <param name="includeEnumValues">Replaces the generated enumerations with a list of specific enumerated values.</param>
        public static System.Xml.Schema.XmlSchema GetSchema( bool includeEnumValues )
        {
			// We use to just do StyleManager.GetType to get the assembly
			// but that method causes lots of expensive security checks...
			Type type = typeof( StyleManager );

            // We have to use the type's module as the source to ensure that load from partial trust works...
            Stream s = type.Module.Assembly.GetManifestResourceStream( type, "StyleSchema.xml" );

            // return nothing if we're missing the schema info
            if ( s == null)
                return null;

            Stream inputStream = null;
            Stream tempStream = null;
			
            try
            {
                if ( includeEnumValues )
                {
                    // get a replacement table and a document to manage replacing the enum nodes with their
                    // equivalent.
                    Hashtable replaceTable = CreateEnumReplacementTable();
                    XmlDocument doc = new XmlDocument();
                    // With no resolver, external references in the embedded schema are never
                    // fetched while loading.
                    doc.XmlResolver = null;
                    // Keeps the original whitespace nodes, so the replacements below can reuse the
                    // existing indentation.
                    doc.PreserveWhitespace = true;
                    doc.Load( s );

                    // Matches by the literal prefixed tag, so it finds only restrictions written
                    // with the xsd prefix in the embedded file.
                    XmlNodeList restrictions = doc.GetElementsByTagName( "xsd:restriction" );
                    for ( int i = 0; i < restrictions.Count; i++ )
                    {
                        XmlNode simpleType = restrictions[i].ParentNode;
                        XmlNode restriction = restrictions[i];

                        // Only named simpleTypes listed in the replacement table are rewritten.
                        // All others are left as they are.
                        XmlNode node = simpleType.Attributes != null ? simpleType.Attributes[ "name" ] : null;
                        if ( simpleType.LocalName == "simpleType" && node != null )
                        {
                            if ( replaceTable.Contains( node.Value ) )
                            {
                                string[] enums = null;
                                object enumTypeObject = replaceTable[ node.Value ];
                                Type enumType = (Type)enumTypeObject;

                                if ( enumType.IsEnum )
                                    enums = Enum.GetNames( enumType );
                                else if ( enumType.Equals( typeof( Cursors ) ) )
                                {
                                    ArrayList props = new ArrayList();
                                    // Lists every public static Cursor property of Cursors, so the
                                    // schema can accept those names as values.
                                    PropertyInfo [] infos = infos = typeof( Cursors ).GetProperties( BindingFlags.Static | BindingFlags.Public );
                                    foreach( PropertyInfo info in infos )
                                    {
                                        if ( info.PropertyType == typeof( Cursor ) )
                                            props.Add( info.Name );
                                    }
                                    enums = (string[])props.ToArray( typeof( string ) );
                                }
                                    
                                if ( enums != null )
                                {
                                    // The new restriction uses the schema namespace with base
                                    // xsd:string, and lists the names as enumeration values.
                                    XmlElement replaceNode = doc.CreateElement( "xsd", "restriction", "http://www.w3.org/2001/XMLSchema" );

                                    XmlAttribute baseAtt = doc.CreateAttribute("base");
                                    baseAtt.Value = "xsd:string";

                                    replaceNode.Attributes.Append(baseAtt);
                                    

                                    // Use the white space of the original document
                                    XmlWhitespace wsToUse = null;
                                    if ( restriction.PreviousSibling is XmlWhitespace )
                                    {
                                        // use a clone of the white space but adjust the indendentation
                                        wsToUse = restriction.PreviousSibling.CloneNode( false ) as XmlWhitespace;
                                        // One extra tab indents each child one level deeper than
                                        // the restriction itself.
                                        wsToUse.Value += '\t';
                                    }
                                    else
                                    {
                                        // create a new WS using a CRLF
                                        wsToUse = doc.CreateWhitespace( System.Environment.NewLine );
                                    }

                                    for ( int attributeIndex = 0; attributeIndex < enums.Length; attributeIndex++ )
                                    {
                                        XmlElement newNode = doc.CreateElement( "xsd", "enumeration", "http://www.w3.org/2001/XMLSchema" );

                                        XmlAttribute valueAtt = doc.CreateAttribute("value");
                                        valueAtt.Value = enums[attributeIndex];
                                        
                                        newNode.Attributes.Append(valueAtt);		
                                        // Each enumeration gets its own copy of the whitespace,
                                        // because a node can have only one parent.
                                        replaceNode.AppendChild( wsToUse.Clone() );


                                        // add in our new node.
                                        replaceNode.AppendChild( newNode );
                                    }
                                    
                                    // Use the white space of the original document
                                    if ( restriction.NextSibling is XmlWhitespace )
                                    {
                                        // use a clone of the white space but adjust the indendentation
                                        wsToUse = restriction.NextSibling.CloneNode( false ) as XmlWhitespace;
                                        // The closing whitespace also gets one extra tab, so the
                                        // closing tag of the restriction lands deeper than the
                                        // original one did.
                                        wsToUse.Value += '\t';
                                    }
                                    else
                                    {
                                        // create a new WS using a CRLF
                                        wsToUse = doc.CreateWhitespace( System.Environment.NewLine );
                                    }

                                    replaceNode.AppendChild( wsToUse );

                                    // ReplaceChild leaves the XmlNodeList live, but the new
                                    // element has the same tag, so later indexes still point at
                                    // the right restrictions.
                                    simpleType.ReplaceChild( replaceNode, restriction );
                                }
                            }
                        }
                    }
                    tempStream = new MemoryStream();
                    doc.Save( tempStream );

                    // Rewind the stream, because Save leaves the position at the end.
                    tempStream.Position = 0;
                    inputStream = tempStream;
                }
                else
                    inputStream = s;

                // Once we're done, we have to close the streams...
                return XmlSchema.Read( inputStream, null );
            }
            finally
            {
                // Runs before XmlSchema.Read returns its result, but only after the schema has
                // been fully read, so closing here is in order.
                if ( tempStream != null )
                    tempStream.Close( );

                if ( s != null )
                    s.Close( );
            }
        }

        internal static AppStyleProperty[] GetSharedObjectProperties( string sharedObjectName )
        {
            // ensure that we've processed all the loaded assemblies
            StyleManager.ProcessLoadedAssemblies();
        
            Hashtable table = (Hashtable)registeredSharedObjProps;
            // The table is read before the null check, but only the null check decides whether the
            // method returns early.
            if ( sharedObjectName == null )
                return null;

            return (AppStyleProperty[])table[ sharedObjectName ];
        }

        /// <summary>
        /// Determines the style set name to apply when rendering a component.
        /// </summary>
        /// <param name="component">An instance of a component.</param>
        /// <param name="includeDefaultStyleSetName">Indicates if the StyleManager should provide the default style library should none be set on a component.</param>
        internal static string GetResolvedStyleSetName( ComponentRole component, bool includeDefaultStyleSetName )
        {
            // make sure our knowledge of the app style library is up to date..
            StyleManager.SyncThreadStyleInfo( );

            string styleSetName = null;

            // resolve down to a style set
            if ( StyleManager.threadStyleLibrary != null )
            {
                // An explicit set name on the component wins when the library contains it.
                // Otherwise the library's mapping for the component name is used.
                if (  StyleManager.threadStyleLibrary.HasStyleSet( component.StyleSetName ) )
                {
                    styleSetName = component.StyleSetName;
                }
                else
                {
                    // otherwise, now get the target style set out of the library..
                    styleSetName = StyleManager.threadStyleLibrary.GetTargetStyleSet( component.Name );
                }

                if ( styleSetName == null )
                {
                    // When there is no library, the result stays null even if the caller asked for
                    // the default.
                    if ( includeDefaultStyleSetName )
                    {
                        StyleSetInfo styleSet = GetDefaultStyleSetInfo();
                        styleSetName = styleSet != null ? styleSet.Name : null;
                    }
                }
            }
            return styleSetName;	
        }

        private static void HookAssemblyLoad()
        {
            AppDomain.CurrentDomain.AssemblyLoad += new AssemblyLoadEventHandler( OnAssemblyLoaded );
        }

        internal static bool IsPropertySupported( string roleName, SupportedRoleProperties property )
        {
            // ensure that we've processed all the loaded assemblies
            StyleManager.ProcessLoadedAssemblies();

            object value = ((Hashtable)supportedRoleProps)[ roleName ];
            SupportedRoleProperties mask = value != null ? (SupportedRoleProperties)value : 0;
            // True only when every bit requested is supported. Unregistered names count as
            // supporting nothing.
            return property == ( property & mask );
        }

        internal static bool IsPropertySupported( string componentName, SupportedComponentProperties property )
        {
            // ensure that we've processed all the loaded assemblies
            StyleManager.ProcessLoadedAssemblies();
        
            object value = ((Hashtable)supportedComponentProps)[ componentName ];
            SupportedComponentProperties mask = value != null ? (SupportedComponentProperties)value : 0;
            return property == ( property & mask );
        }

        /// <summary>
        /// Loads a style library from a given file. Optionally, a validation pass is performed to validate the style library against the Infragistics schema.
        /// </summary>
        /// <param name="fileName">The file name to laod.</param>
        public static void Load( string fileName )
        {
            StyleManager.Load( fileName, false );
        }


        /// <summary>
        /// Loads a style library from a given file. Optionally, a validation pass is performed to validate the style library against the Infragistics schema.
        /// </summary>
        /// <param name="fileName">The file name to load.</param>
        /// <param name="validate">Indicates if validation occurs against style library schema.</param>
        /// <remarks>
        /// <p class="body">If the <paramref name="validate"/> option is specified the style library
        /// information will be validated against the Infragistics hostable schema. This action will
        /// cause an exception to be thrown when a style library is incompatible with the control schema.</p>
        /// <p class="note"><b>Note: </b> It can be useful to load style information from partial trust without validating the information to ensure backwards compatibilty.</p>
        /// </remarks>
        /// <example>
        /// <code>
        ///StyleManager.Load( "filename.isl" );
        /// </code>
        /// <code>
        /// StyleManager.Load( "filename.isl", true );
        /// </code>
        /// </example>
        public static void Load( string fileName, bool validate )
        {
            // The stream is closed when Load returns or throws.
            FileStream stream = File.OpenRead( fileName );
            using ( stream )
            {
                StyleManager.Load( stream, validate );
            }
        }

        /// <summary>
        /// Loads a style library from a stream.
        /// </summary>
        /// <param name="stream">A <see cref="System.IO.Stream"/> object that specifies the input
        /// <see cref="StyleLibraryInfo"/> stream to be loaded.</param>
        public static void Load( Stream stream )
        {
            StyleManager.Load( stream, false );
        }


        /// <summary>
        /// Loads a style library from a stream using a validation pass to validate the style library against the Infragistics schema.
        /// </summary>
        /// <param name="stream">A <see cref="System.IO.Stream"/> object that specifies the input
        /// <see cref="StyleLibraryInfo"/> stream to be loaded.</param>
        /// <param name="validate">Indicates if validation occurs against style library schema.</param>
        /// <remarks>
        /// <p class="body">If the <paramref name="validate"/> option is specified the style library
        /// information will be validated against the Infragistics hostable schema. This action will
        /// cause an exception to be thrown when a style library is incompatible with the control schema.</p>
        /// <p class="note"><b>Note: </b> It can be useful to load style information from partial trust without validating the information to ensure backwards compatibilty.</p>
        /// </remarks>
        /// <example>
        /// <code>
        /// StyleManager.Load( new  FileStream ( "filename.isl", FileMode.OpenOrCreate, 
        /// FileAccess.ReadWrite ) );
        /// </code>
        /// <code>
        /// StyleManager.Load( new  FileStream ( "filename.isl", FileMode.OpenOrCreate, 
        /// FileAccess.ReadWrite ), true );
        /// </code>
        /// </example>
        public static void Load( Stream stream, bool validate )
        {
            StyleLoadOption styleLoadOption = StyleLoadOption.None;

            if ( validate ) 
                styleLoadOption = StyleLoadOption.ValidateAndDiscard;

            StyleLibraryInfo newStyleLibrary = new StyleLibraryInfo( stream, styleLoadOption );

            // Clear any cached things that we don't need for runtime. This will keep them from being serialized with the binary
            newStyleLibrary.ClearCachedObjects();

            StyleManager.LoadHelper( newStyleLibrary );
        }
        
        /// <summary>
        /// Replaces the application library. Null resets to no library. Passing the current
        /// instance again is a no-op and raises no event.
        /// </summary>
        internal static void LoadHelper( StyleLibraryInfo newStyleLibrary )
        {
            bool notifyStylesChanged = true;
            StyleLibraryInfo oldLibrary;

            lock ( StyleManager.GlobalStyleLock )
            {
                if ( newStyleLibrary != StyleManager.globalStyleLibrary )
                {
                    // Loading a real library counts as use, so GetRole stops short-circuiting to
                    // empty roles.
                    if ( newStyleLibrary != null )
                        StyleManager.styleInfoUsed = true;

                    StyleManager.globalStyleVersion++;

                    // store a reference to the old library so that it can
                    // be released at the end.
                    oldLibrary = StyleManager.globalStyleLibrary;

                    StyleManager.globalStyleLibrary = newStyleLibrary;

                    // A loaded library's own default replaces any name set earlier through
                    // DefaultStyleSetName.
                    StyleManager.defaultStyleName = newStyleLibrary != null ? newStyleLibrary.DefaultStyleSet : null;

                    // The global library is disposed, but threads keep their own clones until
                    // their next sync.
                    if ( oldLibrary != null )
                        oldLibrary.Dispose( );
                }
                else
                {
                    notifyStylesChanged = false;
                }
            }

            if ( notifyStylesChanged )
                OnStyleChanged( new StyleChangedEventArgs( ) );
        }

        internal static void NotifyThemeChanged( )
        {
            // could cause lock contention...
            lock ( StyleManager.GlobalStyleLock )
            {
                StyleManager.globalStyleVersion++;
            }            
            OnStyleChanged( new StyleChangedEventArgs( ) );
        }

        /// <summary>
        /// Notification that the style information was used. This is called by the controls.
        /// </summary>
        internal static void NotifyStyleInfoUsed()
        {
            // The first read is outside the lock. Only the first use anywhere bumps the version
            // and raises StyleChanged.
            if ( !StyleManager.styleInfoUsed )
            {
                // could cause lock contention...
                bool notifyStyleChanged = false;
                lock ( StyleManager.GlobalStyleLock )
                {
                    if ( !StyleManager.styleInfoUsed )
                    {
                        StyleManager.styleInfoUsed = true;
                        StyleManager.globalStyleVersion++;
                        notifyStyleChanged = true;
                    }
                }

                if ( notifyStyleChanged )
                    OnStyleChanged( new StyleChangedEventArgs( ) );
            }
        }

        /// <summary>
        /// Can run on any thread that loads an assembly. It only queues the assembly, and the scan
        /// happens lazily on the next lookup.
        /// </summary>
        private static void OnAssemblyLoaded( object sender, AssemblyLoadEventArgs e )
        {
            StyleManager.OnAssemblyLoaded( e.LoadedAssembly );
        }
		
        private static void OnAssemblyLoaded( Assembly loadedAssembly )
        {
            // lock the assembly list to keep other threads from entering this code..
            try
            {
                Monitor.Enter( AssemblyLoadSyncObject );

                StyleManager.assemblyList.Add( loadedAssembly );
                StyleManager.loadedAssemblyVersion++;
            }
            finally
            {
                Monitor.Exit( AssemblyLoadSyncObject );
            }
        }

        private static void ProcessLoadedAssemblies()
        {
            // Reads the versions without the lock. A race at most causes an extra scan or a
            // deferral to the next call.
            if ( StyleManager.lastProcessedAssemblyVersion != StyleManager.loadedAssemblyVersion )
                StyleManager.ProcessLoadedAssembliesImpl();
        }
		
        private static void ProcessLoadedAssembliesImpl()
        {
            Assembly[] assemblies;
            try
            {
                Monitor.Enter( AssemblyLoadSyncObject );

                // create a local array to use for processing...
                assemblies = new Assembly[StyleManager.assemblyList.Count];

                // The list is copied and cleared under the lock, so assemblies that load during
                // the slow scan below are queued for the next round.
                StyleManager.assemblyList.CopyTo( assemblies );

                StyleManager.assemblyList.Clear();

                StyleManager.lastProcessedAssemblyVersion = StyleManager.loadedAssemblyVersion;
            }
            finally
            {
                Monitor.Exit( AssemblyLoadSyncObject );
            }

            // get all the attribute/assemblyinfo types in the assemblies
            ArrayList assemblyResults = new ArrayList( );
            for ( int i = 0; i < assemblies.Length; i++ )
            {
                StyleUtilities.GetAssemblyInfoTypes( assemblyResults, assemblies[i] );
            }

            if ( assemblyResults.Count > 0 )
            {
                Type[] assemblyTypes = (Type[])assemblyResults.ToArray( typeof( Type ) );

                // now create the appropriate assemblyinfo structs
                Infragistics.Win.AppStyling.Definitions.AssemblyStyleInfo[] assemblyInfos = StyleUtilities.CreateAssemblyStyleInfos( assemblyTypes );

                // Copy, update, then publish. Readers never see a partially updated table.
                // Concurrent scans are serialized so each one builds on the previous swap.
                lock ( StyleManager.AssemblyTableSyncObject )
                {
                    Hashtable roleTable = (Hashtable)((Hashtable)StyleManager.roleHierarchy).Clone( );
                    StyleUtilities.UpdateRoleHierarchy( roleTable, assemblyInfos );
                    Interlocked.Exchange( ref StyleManager.roleHierarchy, roleTable );

                    Hashtable compProps = (Hashtable)((Hashtable)StyleManager.supportedComponentProps).Clone( );
                    StyleUtilities.UpdateSupportedCompProps( compProps, assemblyInfos );
                    Interlocked.Exchange( ref StyleManager.supportedComponentProps, compProps );

                    Hashtable roleProps = (Hashtable)((Hashtable)StyleManager.supportedRoleProps).Clone( );
                    StyleUtilities.UpdateSupportedRoleProps( roleProps, assemblyInfos );
                    Interlocked.Exchange( ref StyleManager.supportedRoleProps, roleProps );

                    Hashtable customProps = (Hashtable)((Hashtable)StyleManager.registeredComponentProps).Clone( );
                    StyleUtilities.UpdateCustomPropertyTable( customProps, assemblyInfos );
                    Interlocked.Exchange( ref StyleManager.registeredComponentProps, customProps );

                    Hashtable customSharedCompProps = (Hashtable)((Hashtable)StyleManager.registeredSharedObjProps).Clone( );
                    StyleUtilities.UpdateSharedCustomPropertyTable( customSharedCompProps, assemblyInfos );
                    Interlocked.Exchange( ref StyleManager.registeredSharedObjProps, customSharedCompProps );
                }

                // ensure that we fire this event after we properly update the
                // style manager tables
                AssemblyStyleInfoLoadedEventArgs args = new AssemblyStyleInfoLoadedEventArgs( assemblyInfos );
                // Raised only after all five tables are published, so handlers can query the new
                // metadata.
                StyleManager.OnAssemblyStyleInfoLoaded( args );

                // we need to reset our local vars in case the event handlers added any assemblies.
                StyleManager.ProcessLoadedAssemblies( );
            } 
        }

        /// <summary>
        /// Resets the loaded styles.
        /// </summary>
        public static void Reset()
        {
            // Null clears the library and the default name, and raises StyleChanged when a library
            // was loaded.
            StyleManager.LoadHelper( null );
        }

        /// <summary>
        /// Sets the designers default style set name for the application.
        /// </summary>
        /// <param name="defaultStyleSet">The name of the style library we're setting as the designer's default.</param>
        /// <param name="invokeStyleChange">Indicates if a style change should be raised when the resolved default changes.</param>
        [EditorBrowsable( EditorBrowsableState.Never ) ]
        public static void SetDesignerDefaultStyleSetName( string defaultStyleSet, bool invokeStyleChange )
        {
            bool changed = false;

            // could cause lock contention...
            lock ( StyleManager.GlobalStyleLock )
            {
                if ( !StyleUtilities.AreEqual( defaultStyleSet, StyleManager.designerDefaultStyleSetName ) )
                {
                    StyleManager.designerDefaultStyleSetName = defaultStyleSet;
                    // A style change is raised only when the new designer default differs from the
                    // runtime default, since only then can resolution change.
                    if ( invokeStyleChange && !StyleUtilities.AreEqual( defaultStyleSet, StyleManager.defaultStyleName ) )
                    {
                        StyleManager.globalStyleVersion++;
                        changed = true;
                    }
                }
            }
            if ( changed )
                OnStyleChanged( new StyleChangedEventArgs( ) );
        }

        // Sync method so we don't have to check the
        // style library version for every role - only the first call
        // after a change.
        //
        private static void SyncThreadStyleInfo( )
        {
            // Unlocked fast path. Only the first call on a thread after a global change takes the
            // lock.
            if ( StyleManager.HasApplicationStyleChanged )
            {
                StyleLibraryInfo oldLibrary;

                // could cause lock contention...
                lock ( StyleManager.GlobalStyleLock )
                {
                    if ( StyleManager.HasApplicationStyleChanged )
                    {
                        // remember the old style library
                        oldLibrary = StyleManager.threadStyleLibrary;

                        // adjust the thread style version
                        StyleManager.threadStyleVersion = StyleManager.globalStyleVersion;

                        // if we have a global style library, then clone it and store a
                        // copy of it locally..
                        if ( StyleManager.globalStyleLibrary != null )
                        {
                            // A clone is taken so this thread's style sets stay stable while other
                            // threads load new libraries.
                            StyleManager.threadStyleLibrary = StyleManager.globalStyleLibrary.Clone( );
                        }
                        // otherwise we have no library locally.
                        else
                        {
                            StyleManager.threadStyleLibrary = null;
                        }

                        // dispose of the old style library....
                        if ( oldLibrary != null )
                            oldLibrary.Dispose( );
                    }
                }
            }
        }

        /// <summary>
        /// This method verifies that the cached StyleSetInfo information in this StyleManager is valid.
        /// </summary>
        private void VerifyStyleSetInfo( )
        {
            StyleManager.SyncThreadStyleInfo( );

            // after we're arrived at the appropriate state...
            if ( this.styleSet == null || this.styleVersion != StyleManager.threadStyleVersion ) 
            {
                // update the cached style version - if this style manager has no style set available
                // we won't be able to short circuit subsequent calls to verify the style info. 
                this.styleVersion = StyleManager.threadStyleVersion;
            
                // Clears all per-component and shared-object results from the previous library
                // before the new set is picked.
                this.componentStyleTable.Clear( );

                this.sharedObjectTable.Clear( );

                // Clear the new default role instance..
                if ( this.roleTable != null && this.roleTable.ContainsKey( String.Empty ) )
                    this.roleTable.Clear( );

                // now lets locate the correct style set to apply...
                if ( StyleManager.threadStyleLibrary != null && !this.isStylingDisabled )
                {
                    StyleSetInfo styleSetInfo = null;
                    // Falls back to the default set when this manager's name is not in the
                    // library. That includes the GUID key of the default manager.
                    if ( StyleManager.threadStyleLibrary.HasStyleSet( styleName ) )
                    {
                        styleSetInfo = StyleManager.threadStyleLibrary.GetStyleSet( styleName );
                    }

                    if ( styleSetInfo == null )
                    {
                        styleSetInfo = GetDefaultStyleSetInfo();
                    }

                    this.styleSet = styleSetInfo;
                }
                else
                {
                    // otherwise null out the stylelibrary
                    this.styleSet = null;
                }

                if ( this.styleSet == null )
                {
                    // Empty rather than null, so callers can compare against StyleSetInfo.Empty
                    // instead of checking for null.
                    this.styleSet = StyleSetInfo.Empty;
                }
            }
        }

        /// <summary>
        /// Verifies that the style information of the assembly containing a given type has been registered.
        /// </summary>
        /// <param name="type">The component type we're verifying the availability of styles on.</param>
        /// <remarks>
        /// <p class="body">This method is used internally by Infragistics controls to ensure that our
        /// control schema is available before we try to load styles for a given assembly. When the
        /// assembly load notifications could not be hooked, the assembly is processed manually the first
        /// time this method is called for it.</p>
        /// </remarks>
        [EditorBrowsable( EditorBrowsableState.Never ) ]
        public static void VerifyStyleInformationRegistered( Type type )
        {
            if ( type != null )
            {
                // When the event is hooked, assemblies are queued automatically and nothing else
                // is needed here.
                if ( !hookedAssemblyLoad )
                {
                    Assembly loadedAssembly = type.Assembly;

                    // Not locked. Concurrent callers with the same new assembly may race on Add.
                    if ( !StyleManager.reviewedAssemblies.ContainsKey( loadedAssembly ) )
                    {
                        StyleManager.reviewedAssemblies.Add( loadedAssembly, null );

                        // Queues the assembly like the event would. The scan runs lazily on the
                        // next lookup.
                        StyleManager.OnAssemblyLoaded( loadedAssembly );
                    }
                }
            }
        }

        /// <summary>
        /// Occurs when the style libary is switched.
        /// </summary>
        public static event StyleChangedEventHandler StyleChanged
        {
            add
            {
                // could cause lock contention...
                lock ( EventLock )
                {
                    // Combining with a null delegate gives the same result, so this check changes
                    // nothing.
                    if ( styleChangedDelegate == null )
                    {
                        styleChangedDelegate = value;
                    }
                    else
                    {
                        styleChangedDelegate += value;
                    }
                }
            }
            remove
            {
                // could cause lock contention...
                lock ( EventLock )
                { 
                    if ( styleChangedDelegate != null )
                    {
                        styleChangedDelegate -= value;
                    }
                }
            }
        }

        // Raised after the style information of newly loaded assemblies has been processed.
        // Handled internally only.
        internal static event    AssemblyStyleInfoLoadedEventHandler AssemblyStyleInfoLoaded 
        {
            add
            {
                lock ( EventLock )
                {
                    if ( assemblyStyleInfoLoadedDelegate == null )
                        assemblyStyleInfoLoadedDelegate = value;
                    else
                        assemblyStyleInfoLoadedDelegate += value;
                }
            }
            remove
            {
                lock ( EventLock )
                {
                    if ( assemblyStyleInfoLoadedDelegate != null)
                        assemblyStyleInfoLoadedDelegate -= value;
                }
            }
        }
	
        private static void OnStyleChanged( StyleChangedEventArgs e )
        {	  
            // A local copy is taken so an unsubscribe on another thread cannot null the field
            // between the check and the call.
            StyleChangedEventHandler eventHandler = styleChangedDelegate;
            if ( eventHandler != null )
                eventHandler( null, e ) ;
        }

        private static void OnAssemblyStyleInfoLoaded( AssemblyStyleInfoLoadedEventArgs e )
        {
            AssemblyStyleInfoLoadedEventHandler eventHandler = assemblyStyleInfoLoadedDelegate;
            if ( eventHandler != null )
                eventHandler( null, e ) ;
        }	
        #endregion //Private/Internal Methods

        #region PropertyInfoCache Class

        private abstract class PropertyInfoCache
        {
            private string name;
            private CustomPropertyInfo mergedInfo;
            private Hashtable parsedProperties;

            internal abstract AppStyleProperty[] GetProperties( );

            internal PropertyInfoCache( string name, CustomPropertyInfo mergedInfo )
            {
                this.name = name;
                this.mergedInfo = mergedInfo;
            }

            internal string Name
            {
                get { return this.name; }
            }

            private CustomPropertyInfo MergedInfo
            {
                get { return this.mergedInfo; }
            }

            private Hashtable ParsedProperties
            {
                get 
                { 
                    if ( this.parsedProperties == null )
                        this.parsedProperties = StyleUtilities.CreateHashtable( );

                    return this.parsedProperties; 
                }
            }

            internal object GetProperty( string propertyName )
            {
                // Results, including null ones, are cached per property. A failed parse is never
                // retried until the cache is rebuilt for a new library version.
                if ( this.parsedProperties != null && this.parsedProperties.ContainsKey( propertyName ) )
                {
                    return this.parsedProperties[ propertyName ];
                }
                return this.ParseProperty( propertyName );
            }

            private object ParseProperty( string propertyName )
            {
                object returnValue;
                AppStyleProperty[] properties = this.GetProperties( );
                // With no registered properties, nothing is cached, so a later assembly
                // registration can still take effect.
                if ( properties != null )
                {
                    string value;

                    AppStyleProperty prop = StyleUtilities.FindProperty( propertyName, properties );

                    // Returns null when the property is unregistered for this name or the merged
                    // style sets never set it.
                    if ( prop != null && this.mergedInfo.TryGetProperty( propertyName, out value ) )
                    {
                        AppStylePropertyConverter converter = prop.ConverterResolved;
                        try
                        {
                            returnValue = converter.ConvertFromString( prop, value );
                        }
                        catch( Exception )
                        {
                            // A value the converter cannot parse is treated as unset rather than
                            // raising an error.
                            returnValue = null;
                        }
                    }
                    else
                    {
                        returnValue = null;
                    }

                    this.ParsedProperties[ propertyName ] = returnValue;
                }
                else
                {
                    returnValue = null;
                }

                return returnValue;
            }
        }
        #endregion //PropertyInfoCache Class

        #region ComponentStyleCache Class

        private class ComponentStyleCache  : StyleManager.PropertyInfoCache
        {
            private ComponentStyleInfo mergedInfo;

            internal ComponentStyleCache( string name, ComponentStyleInfo mergedInfo )
                : base( name, mergedInfo )
            {
                this.mergedInfo = mergedInfo;
            }

            internal ComponentStyleInfo MergedInfo
            {
                get { return this.mergedInfo; }
            }

            internal override AppStyleProperty[] GetProperties( )
            {
                return StyleManager.GetComponentProperties( this.Name );
            }
        }
        #endregion //ComponentStyleCache Class

        #region SharedObjectCache Class

        private class SharedObjectCache  : StyleManager.PropertyInfoCache
        {
            private SharedObjectStyleInfo mergedInfo;

            internal SharedObjectCache( string name, SharedObjectStyleInfo mergedInfo )
                : base( name, mergedInfo )
            {
                this.mergedInfo = mergedInfo;
            }

            internal SharedObjectStyleInfo MergedInfo
            {
                get { return this.mergedInfo; }
            }

            internal override AppStyleProperty[] GetProperties( )
            {
                return StyleManager.GetSharedObjectProperties( this.Name );
            }
        }
        #endregion //SharedObjectCache Class
    }

    
}
