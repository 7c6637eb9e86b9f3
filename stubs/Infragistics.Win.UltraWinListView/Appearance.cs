// Plain stand-in for part of the Infragistics.Win.UltraWinListView library, which can't be had: the
// resolution of an item's appearance (its own Appearance, then the colours of its state, then the
// window's colours) and the list view's component role, through which an application style can give
// the custom properties of the list.
using System;
using System.Drawing;
using Infragistics.Win.AppStyling;

namespace Infragistics.Win.UltraWinListView
{
    /// <summary>The states of an item that pick its colours.</summary>
    [Flags]
    internal enum ItemStates
    {
        Normal = 0,
        Selected = 1,
        Disabled = 2
    }

    /// <summary>What an item's appearance is resolved for: the item's whole area, or the editor that shows its value.</summary>
    internal enum ItemAppearanceResolutionContext
    {
        Item,
        EmbeddableEditor
    }

    internal class UltraListViewItemAppearanceManager
    {
        // What the item's area draws behind and beside the editor's text: background, borders and image.
        private const AppearancePropFlags AreaProps =
            AppearancePropFlags.BackColor | AppearancePropFlags.BackColor2 | AppearancePropFlags.BackColorAlpha |
            AppearancePropFlags.BackColorDisabled | AppearancePropFlags.BackColorDisabled2 | AppearancePropFlags.BackGradientAlignment |
            AppearancePropFlags.BackGradientStyle | AppearancePropFlags.BackHatchStyle | AppearancePropFlags.BorderAlpha |
            AppearancePropFlags.BorderColor | AppearancePropFlags.BorderColor3DBase | AppearancePropFlags.Image |
            AppearancePropFlags.ImageAlpha | AppearancePropFlags.ImageBackground | AppearancePropFlags.ImageBackgroundAlpha |
            AppearancePropFlags.ImageBackgroundDisabled | AppearancePropFlags.ImageBackgroundOrigin |
            AppearancePropFlags.ImageBackgroundStretchMargins | AppearancePropFlags.ImageBackgroundStyle |
            AppearancePropFlags.ImageHAlign | AppearancePropFlags.ImageVAlign;

        private readonly UltraListView listView;

        internal UltraListViewItemAppearanceManager(UltraListView listView)
        {
            this.listView = listView;
        }

        /// <summary>Gives a requested back colour as transparent, so that what lies behind shows through.</summary>
        internal static void MakeBackColorTransparent(ref AppearanceData appearance, ref AppearancePropFlags requestedProps)
        {
            if ((requestedProps & AppearancePropFlags.BackColor) == 0)
                return;
            appearance.BackColor = Color.Transparent;
            requestedProps &= ~AppearancePropFlags.BackColor;
        }

        /// <summary>Drops the requested properties that the context doesn't draw: an editor draws only the text.</summary>
        internal static void RemoveNonApplicablePropertyBits(ItemAppearanceResolutionContext context, ref AppearancePropFlags requestedProps)
        {
            if (context == ItemAppearanceResolutionContext.EmbeddableEditor)
                requestedProps &= ~AreaProps;
        }

        /// <summary>
        /// Resolves the requested properties for the item: a disabled item's text is grey; then the item's own
        /// appearance; then a shown selection's colours; then the window's colours.
        /// </summary>
        internal void ResolveItemAppearanceHelper(UltraListViewItem item, ref AppearanceData appearance, ref AppearancePropFlags requestedProps,
            ItemStates itemState, ItemAppearanceResolutionContext context)
        {
            RemoveNonApplicablePropertyBits(context, ref requestedProps);
            if ((itemState & ItemStates.Disabled) != 0)
                Resolve(ref appearance, ref requestedProps, AppearancePropFlags.ForeColor, SystemColors.GrayText);
            item.Appearance.MergeData(ref appearance, ref requestedProps);
            if ((itemState & ItemStates.Selected) != 0)
            {
                Resolve(ref appearance, ref requestedProps, AppearancePropFlags.BackColor, SystemColors.Highlight);
                Resolve(ref appearance, ref requestedProps, AppearancePropFlags.ForeColor, SystemColors.HighlightText);
            }
            Resolve(ref appearance, ref requestedProps, AppearancePropFlags.BackColor, this.listView.ListView.BackColor);
            Resolve(ref appearance, ref requestedProps, AppearancePropFlags.ForeColor, this.listView.ListView.ForeColor);
        }

        private static void Resolve(ref AppearanceData appearance, ref AppearancePropFlags requestedProps, AppearancePropFlags prop, Color color)
        {
            if ((requestedProps & prop) == 0)
                return;
            if (prop == AppearancePropFlags.BackColor)
                appearance.BackColor = color;
            else
                appearance.ForeColor = color;
            requestedProps &= ~prop;
        }
    }

    /// <summary>The custom properties that an application style can set for a list view.</summary>
    public enum UltraListViewApplicationStylingCustomProperty
    {
        DefaultImage
    }

    /// <summary>The list view as a component of an application style.</summary>
    public class UltraListViewRole : ComponentRole
    {
        internal UltraListViewRole() : base("UltraListView")
        {
        }

        /// <summary>The value the current style gives the custom property, or defaultValue when it gives none.</summary>
        public object GetPropertyValue(UltraListViewApplicationStylingCustomProperty property, object defaultValue)
        {
            object value = StyleManager.FromComponentRole(this).GetComponentPropertyValue(this.Name, property.ToString());
            return value ?? defaultValue;
        }
    }
}
