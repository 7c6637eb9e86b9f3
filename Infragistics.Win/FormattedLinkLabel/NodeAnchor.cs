/*
 * Defines the hyperlink node and the bold node of the formatted-text tree. Appearance is resolved
 * from the innermost node outward: NodeBase.ResolveAppearance calls ResolveSelfAppearance on each
 * node and then on its parent, all sharing one context. A set bit in info.flags means that
 * property is still unresolved. When a node fills a property, it clears the bit so that outer
 * nodes leave the property alone. NodeAnchor asks the owner for its link appearances. Where no
 * color is set, it falls back to default link colors, which are read once per process from the
 * current user's registry into static fields.
 */
using System;
using System.Drawing;
using System.Text;
using Infragistics.Shared;
using Infragistics.Win;
using Microsoft.Win32;

namespace Infragistics.Win.FormattedLinkLabel
{
    //-------------------------------------------------------------------------
    //
    // NodeAnchor
    //
    //-------------------------------------------------------------------------
    // Used for hyperlinks.
    internal class NodeAnchor : NodeInline
    {
        #region Constant data

        public const string XML_ELEMENT_NAME = "a";
        #endregion Constant data

        /// <summary>
        /// Link target. It is written back as the href attribute and is set from a non-empty href
        /// attribute when parsing.
        /// </summary>
        private string href;
        
        #region Constructors
		public NodeAnchor()
		{
		}
		#endregion Constructors

        #region Properties
        public override string XmlElementName
        {
            get
            {
                return XML_ELEMENT_NAME;
            }
        }

        /// <summary>
        /// Writes the base title attribute first and then href. A null href is skipped, but an
        /// empty string would still be written.
        /// </summary>
        public override void GetAttributes( StringBuilder sb )
        {
            base.GetAttributes( sb );

            if ( this.href != null )
            {
                Parser.AppendAttribute( sb, "href", this.href );
            }
        }

        /// <summary>
        /// Gets or sets the link to hyperlinked to
        /// </summary>
        public string HRef 
        {
            get { return this.href; }
            set { this.href = value; }
        }

        // Default link settings, read once from the registry.
        internal static System.Drawing.Color COLOR_LINK = System.Drawing.Color.Empty;
        internal static System.Drawing.Color COLOR_LINK_HOVER = System.Drawing.Color.Empty;
        internal static System.Drawing.Color COLOR_LINK_VISITED = System.Drawing.Color.Empty;
        internal static bool USE_ANCHOR_HOVER_COLOR = false;
        internal static bool ANCHOR_UNDERLINE = false;
        /// <summary>
        /// Becomes true after the first GetRegistrySettings call, even if that call threw, so the
        /// registry is read at most once per process.
        /// </summary>
        internal static bool DEFAULT_VALUES_INITIALIZED = false;

        #endregion Properties
        
        #region Methods nested by Properties
        protected override void ResolveSelfAppearance(ref AppearanceData appData, ref ResolveAppearanceContext info)
        {
            // Fills the static defaults on first use. Later calls return at once.
            this.GetRegistrySettings();

            // The pressed and hovered states apply only when UI state is tracked and the owner
            // supports links and is enabled. The visited and plain link states below apply
            // regardless.
            if (null != info.UIStateInfo && info.Owner.AreLinksSupported && info.Owner.IsEnabled)
            {
                if (info.UIStateInfo.IsMouseDownOnNode(this))
                {
                    // The owner is asked in a fixed order: pressed, hovered, visited, then the
                    // plain link context, all with the same appData and flags.
                    info.context = ResolveAppearanceContext.Context.LinkActive;
                    info.Owner.ResolveAppearance(ref appData, ref info);
                }

                if (info.UIStateInfo.IsNodeHotTracked(this))
                {
                    info.context = ResolveAppearanceContext.Context.LinkHovered;
                    info.Owner.ResolveAppearance(ref appData, ref info);

                    // The hover fallback color may be Color.Empty when the registry leaves it
                    // unset.
                    info.ResolveDefaultForeColor(ref appData, COLOR_LINK_HOVER);

                    // The hand cursor is applied only if no inner node or earlier owner appearance
                    // has already resolved the cursor.
                    if (AppearancePropFlags.Cursor == (AppearancePropFlags.Cursor & info.flags))
                    {
                        appData.Cursor = System.Windows.Forms.Cursors.Hand;

                        // Use the XOR operator to remove the Cursor flag.
                        info.flags ^= AppearancePropFlags.Cursor;
                    }
                }
            }

            if (info.Owner.IsLinkVisited(this))
            {
                info.context = ResolveAppearanceContext.Context.LinkVisited;
                info.Owner.ResolveAppearance(ref appData, ref info);
                info.ResolveDefaultForeColor(ref appData, COLOR_LINK_VISITED);
            }

            info.context = ResolveAppearanceContext.Context.Link;
            info.Owner.ResolveAppearance(ref appData, ref info);

            info.ResolveDefaultForeColor(ref appData, COLOR_LINK);

            // Underline is decided only while it is still unresolved. The editor's UnderlineLinks
            // setting comes first. The registry default applies only when the owner is not a
            // LinkEditorInfo, or when the switch leaves the value at Default.
            if (AppearancePropFlags.FontUnderline == (AppearancePropFlags.FontUnderline & info.flags))
            {
                // Check the LinkEditor's value to see if the anchor
                // should be underlined
                DefaultableBoolean underline = DefaultableBoolean.Default;
                LinkEditorInfo linkEditorInfo = info.Owner as LinkEditorInfo;
                if (null != linkEditorInfo)
                    switch (linkEditorInfo.Editor.UnderlineLinks)
                {
                    case (UnderlineLink.Always):		underline = DefaultableBoolean.True;			break;
                    case (UnderlineLink.Never):			underline = DefaultableBoolean.False;			break;
                    // WhenHovered yields False rather than Default when the link is not
                    // hot-tracked. This means the registry underline default cannot turn the
                    // underline back on.
                    case (UnderlineLink.WhenHovered):	underline = info.UIStateInfo != null &&
                                                                    info.UIStateInfo.IsNodeHotTracked(this) &&
                                                                    info.Owner.AreLinksSupported && info.Owner.IsEnabled ?
                                                                    DefaultableBoolean.True :
                                                                    DefaultableBoolean.False; break;
                }

                // if the underline has been left at Default then check to see
                // if the registry settings indicate that the user's settings
                // are set to always show the links with an underline
                if ((DefaultableBoolean.Default == underline) && ANCHOR_UNDERLINE)
                {
                    underline = DefaultableBoolean.True;
                }

                if ( DefaultableBoolean.Default != underline )
                {
                    // Only specify underline at the node level.
                    appData.FontData.Underline = underline;
                    // This line is only reached when the FontUnderline bit is set, so the XOR
                    // clears it.
                    info.flags ^= AppearancePropFlags.FontUnderline;
                }
            }
        }

        public override bool ReadAttribute( string attributeName, string attributeValue )
        {
            // An empty href falls through to the base, which only recognizes title. For example,
            // href="" returns false and leaves HRef unchanged.
            if ( null != attributeValue &&
                attributeValue.Length > 0 &&
                Parser.StringEquals( "href", attributeName, true )
                )
            {
                this.HRef = attributeValue;
                return true;
            }
            return base.ReadAttribute( attributeName, attributeValue );
        }

        /// <summary>
        /// A link's look depends on the pressed and hovered states, so those input changes always
        /// invalidate. Other input types defer to the parent chain.
        /// </summary>
        public override bool ShouldInvalidate( FormattedTextUIStateInfo info, UIElementInputType inputType )
        {
            switch (inputType)
            {
                case (UIElementInputType.MouseDownUp):
                case (UIElementInputType.MouseEnterLeave):
                    return true;
                default:
                    return base.ShouldInvalidate( info, inputType );
            }
        }
        /// <summary>
        /// Every point inside an anchor counts as actionable, without asking the parent.
        /// </summary>
        public override bool HasMouseActionAt(FormattedTextUIStateInfo info, UIElement elem, System.Windows.Forms.MouseEventArgs eventArgs)
        {
            return true;
        }
        /// <summary>
        /// Unlike the base class, this does not forward the click to the parent, so a click on a
        /// link stops here.
        /// </summary>
        public override void OnClick( FormattedTextUIStateInfo info, UIElement elem, System.Drawing.Point mousePos )
        {
            if ( info.Owner != null )
            {
                // Let the owner know
                info.Owner.OnLinkClicked( this );
                // Invalidate our visuals so the new state colors are applied.
                info.InvalidateDescendants( this );
            }
        }

        /// <summary>
        /// Any exception is swallowed and gives null. This includes the NullReferenceException
        /// raised when OpenSubKey found no key and registryKey is null. A missing value also gives
        /// null.
        /// </summary>
        private string GetRegistryValue(RegistryKey registryKey, string path)
        {
            try
            {
                object result = registryKey.GetValue(path);
                if (null != result)
                    return result.ToString();
            }
            catch
            {
            }

            return null;
        }

        /// <summary>
        /// Expects exactly three comma-separated integers. For example, "0,0,255" splits into three
        /// parts and gives Color.FromArgb(0, 0, 255). "0,0" or a part like "300" or "x", which
        /// makes int.Parse or FromArgb throw, returns Color.Empty.
        /// </summary>
        private Color GetColorFromRegVal(string val)
        {
            Color retval;
            if (null != val && val.Length > 0)
            {
                try
                {
                    string[] elements = val.Split(new char[] { ',' });
                    if (null != elements &&
                        3 == elements.Length)
                    {
                        int red		= int.Parse( elements[0] );
                        int green	= int.Parse( elements[1] );
                        int blue	= int.Parse( elements[2] );

                        retval = Color.FromArgb( red, green, blue );
                        return retval;
                    }
                }
                catch
                { }
            }
            return Color.Empty;
        }

		private void GetRegistrySettings()
		{
            if (DEFAULT_VALUES_INITIALIZED)
                return;

			try
			{
				string keyPath = null;
				Microsoft.Win32.RegistryKey registryKey = null;

				keyPath = @"Software\Microsoft\Internet Explorer\Settings\";
				registryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey( keyPath );

				string name = @"Anchor Color";
				NodeAnchor.COLOR_LINK = this.GetColorFromRegVal( this.GetRegistryValue( registryKey, name ) );
				
				// An absent or malformed link color falls back to blue. The visited color falls
				// back to purple further down.
				if ( NodeAnchor.COLOR_LINK.IsEmpty )
					NodeAnchor.COLOR_LINK = Color.Blue;

				name = @"Anchor Color Hover";
				NodeAnchor.COLOR_LINK_HOVER = this.GetColorFromRegVal( this.GetRegistryValue( registryKey, name ) );
				// the value could have been left empty on purpose in which case we need to keep it as empty

				name = @"Anchor Color Visited";
				NodeAnchor.COLOR_LINK_VISITED = this.GetColorFromRegVal( this.GetRegistryValue( registryKey, name ) );
				
				if ( NodeAnchor.COLOR_LINK_VISITED.IsEmpty )
					NodeAnchor.COLOR_LINK_VISITED = Color.Purple;

				name = @"Use Anchor Hover Color";
				// The comparison ignores case, so "Yes" or "YES" also enable it.
				NodeAnchor.USE_ANCHOR_HOVER_COLOR = Parser.StringEquals("yes", this.GetRegistryValue(registryKey, name), true);

				// Closes the first key before the same variable is reused for the second path.
				if (null != registryKey)
				{
					registryKey.Close();
					registryKey = null;
				}


				keyPath = @"Software\Microsoft\Internet Explorer\Main";
				registryKey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey( keyPath );

				name = @"Anchor Underline";
				// if this is not set or set to anything other than NO then we
				// set our default to always have any hyperlinks display as underlined
				NodeAnchor.ANCHOR_UNDERLINE = !Parser.StringEquals("no", this.GetRegistryValue(registryKey, name), true);

                if (null != registryKey)
                {
                    registryKey.Close();
                    registryKey = null;
                }
			}
			catch
			{}

			// Set outside the try, so a failure partway through keeps whatever values were
			// assigned up to that point.
			DEFAULT_VALUES_INITIALIZED = true;
		}

        #endregion Methods nested by Properties

    }


    //-------------------------------------------------------------------------
    //
    // NodeBold
    //
    //-------------------------------------------------------------------------
    // Used to make the text being contained appear bold.
    internal class NodeBold : NodeInline
    {
        #region Constant data
        // The XML tag name.
        public const string XML_ELEMENT_NAME = "b";
        #endregion Constant data

        #region Methods nested by Properties

        /// <summary>
        /// Sets bold only if no inner node has already resolved it. Clearing the bit stops outer
        /// nodes from overriding it.
        /// </summary>
        protected override void ResolveSelfAppearance(ref AppearanceData appData, ref ResolveAppearanceContext info)
		{
			if ( AppearancePropFlags.FontBold == (AppearancePropFlags.FontBold & info.flags ) )
			{
				appData.FontData.Bold = DefaultableBoolean.True;
				info.flags ^= AppearancePropFlags.FontBold;
			}
		}

        #endregion Methods nested by Properties

        #region Properties
        /// <summary>
        /// Provides the "b" tag that NodeBase.GetText wraps around the inner text when raw is
        /// false.
        /// </summary>
        public override string XmlElementName
        {
            get
            {
                return XML_ELEMENT_NAME;
            }
        }
        #endregion Properties
    }
}
