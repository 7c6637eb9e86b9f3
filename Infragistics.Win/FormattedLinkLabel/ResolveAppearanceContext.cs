/*
 * Carries what is needed to resolve appearances for formatted text: the owner, the base font, the
 * optional UI state info and a link context. It also tracks which appearance properties still need
 * a value. Being a struct, each copy tracks its own flags.
 */
using System;
using System.Drawing;

namespace Infragistics.Win.FormattedLinkLabel
{
    #region ResolveAppearanceContext Structure

    internal struct ResolveAppearanceContext
    {
        #region Private Vars

        /// <summary>
        /// Bits for the properties still unresolved; they start as AllRender and are cleared as
        /// each value is set.
        /// </summary>
        internal AppearancePropFlags flags;

        private IFormattedLinkLabelOwner owner;

        private Font baseFont;
        private FormattedTextUIStateInfo uiStateInfo;

        /// <summary>
        /// Link state that appearance resolution is being done for; it starts as None.
        /// </summary>
        internal Context context;

        #endregion //Private Vars

        #region constructors

        internal ResolveAppearanceContext(FormattedTextUIElement formattedTextElem)
            : this(formattedTextElem.LinkLabelOwner)
        {
            // Only contexts built from an element carry UI state info; the owner-only constructors
            // leave it null.
            this.uiStateInfo = formattedTextElem.UIStateInfo;
        }

        internal ResolveAppearanceContext(IFormattedLinkLabelOwner owner)
            : this(owner, owner.BaseFont)
        {
        }

        internal ResolveAppearanceContext(IFormattedLinkLabelOwner owner, Font baseFont)
        {
            if (null == owner)
                throw new ArgumentNullException();

            this.owner = owner;
            this.baseFont = baseFont;

            this.flags = AppearancePropFlags.AllRender;

            this.context = Context.None;

            this.uiStateInfo = null;
        }

        #endregion //constructors

        #region Methods

        #region ResolveDefaultForeColor

        internal void ResolveDefaultForeColor(ref AppearanceData appData, Color foreColor)
        {
            // The fore color is set only while its flag is still present, so the first non-empty
            // color wins and later calls leave it alone. An empty color changes nothing and keeps
            // the flag set.
            if ((AppearancePropFlags.ForeColor & this.flags) != 0)
            {
                if (!foreColor.IsEmpty)
                {
                    appData.ForeColor = foreColor;
                    // The XOR runs only when the bit is set, so here it always clears the
                    // ForeColor flag.
                    this.flags ^= AppearancePropFlags.ForeColor;
                }
            }
        }

        #endregion //ResolveDefaultForeColor

        #endregion //Methods

        #region Properties

        internal FormattedTextUIStateInfo UIStateInfo
        {
            get
            {
                return this.uiStateInfo;
            }
        }

        internal System.Drawing.Font BaseFont
        {
            get
            {
                return this.baseFont;
            }
        }

        internal IFormattedLinkLabelOwner Owner
        {
            get
            {
                return this.owner;
            }
        }

        #endregion //Properties

        #region ResolveAppearanceContext.Context Enum

        internal enum Context
        {
            #region ResolveAppearanceContext.Context Members

            None,

            Link,

            LinkHovered,

            LinkActive,

            LinkVisited

            #endregion //ResolveAppearanceContext.Context Members
        }

        #endregion //ResolveAppearanceContext.Context Enum
    }

    #endregion //ResolveAppearanceContext Structure
}
