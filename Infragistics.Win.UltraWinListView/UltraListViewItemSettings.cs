using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Security.Permissions;
using System.Windows.Forms;

using Infragistics.Shared;
using Infragistics.Shared.Serialization;
using Infragistics.Win;

namespace Infragistics.Win.UltraWinListView
{
	internal class ItemSettingsResolved
	{
		#region Private Variables

		private UltraListView listView;
		private UltraListViewItemAppearanceManager appearanceManager;

		#endregion Private Variables

		#region Constructor

		internal ItemSettingsResolved(UltraListView listView)
		{
			this.listView = listView;
		}

		#endregion Constructor

		#region Properties
			
			#region Alignment

		public ItemAlignment Alignment
		{
			get
			{
				// While groups are shown, items are always laid out left to right, and the iconic
				// alignment setting is ignored.
				if (this.listView.ShowGroupsResolved)
					return ItemAlignment.LeftToRight;

				UltraListViewIconicViewSettingsBase iconicViewSettings = this.listView.ViewSettings as UltraListViewIconicViewSettingsBase;
				// Views without iconic settings, such as Details and List, stack items top to
				// bottom.
				if (iconicViewSettings == null)
					return ItemAlignment.TopToBottom;

				return iconicViewSettings.Alignment;
			}
		}

			#endregion Alignment

			#region Control

		private UltraListView Control
		{
			get
			{
				return this.listView;
			}
		}

			#endregion Control

			#region DefaultImage

		public Image DefaultImage
		{
			get
			{
				Image defaultImage = this.listView.ItemSettings.DefaultImage;

				UltraListViewRole role = this.listView.ComponentRole as UltraListViewRole;
				// An application-styling value takes priority over the item setting; the setting
				// is passed in as the fallback, and only a result that is an Image is used.
				object propValue = role.GetPropertyValue(UltraListViewApplicationStylingCustomProperty.DefaultImage, defaultImage);

				if (propValue is Image)
					return propValue as Image;

				// With no item-level image the control-level DefaultImage is used.
				Image image = (defaultImage == null) ? this.listView.DefaultImage : defaultImage;
				return image;
			}
		}

			#endregion DefaultImage

			#region Editor

		public EmbeddableEditorBase Editor
		{
			get
			{
				UltraListViewMainColumnSettingsResolved settingsResolved = this.listView.MainColumn.SettingsResolved;
				return settingsResolved.Editor;
			}
		}

			#endregion Editor

			#region FullRowSelect

		public bool FullRowSelect
		{
			get
			{
				// A single-column List view always behaves as full-row select, whatever the
				// Details setting says.
				if (this.listView.View == UltraListViewStyle.List &&
					this.listView.ViewSettingsList.MultiColumn == false)
					return true;

				if (this.listView.View != UltraListViewStyle.Details)
					return false;

				return this.listView.ViewSettingsDetails.FullRowSelect;
			}
		}

			#endregion FullRowSelect

			#region ImageSize

		public Size ImageSize
		{
			get
			{
				Size imageSize = this.listView.ViewSettings.ImageSize;
				Size defaultImageSize = this.listView.ItemMetrics.DefaultImageSize;

				int width = imageSize.Width;
				int height = imageSize.Height;

				// In iconic views a zero size means "use the default", while in other views zero
				// is kept as is, so an image can be hidden, and only negative values fall back.
				if (this.listView.IsViewIconic == true)
				{
					width = width > 0 ? width : defaultImageSize.Width;
					height = height > 0 ? height : defaultImageSize.Height;
				}
				else
				{
					width = width >= 0 ? width : defaultImageSize.Width;
					height = height >= 0 ? height : defaultImageSize.Height;
				}

				return new Size(width, height);
			}
		}

			#endregion ImageSize

            #region IsMultiColumnList

        public bool IsMultiColumnList
        {
            get
            {
                return (this.View == UltraListViewStyle.List &&
                        this.listView.ViewSettingsList.MultiColumn == true);
            }
        }

            #endregion IsMultiColumnList

			#region ImagePadding

		public Size ImagePadding
		{
			get
			{
				UltraListViewStyle viewStyle = this.View;
				switch (viewStyle)
				{
					case UltraListViewStyle.Thumbnails:
					{
						Size imageSize = this.ImageSize;
						// Thumbnails pad the image by half its size on each axis: a 64x48 image
						// gives 32x24 padding. Every other view has no padding.
						imageSize.Width /= 2;
						imageSize.Height /= 2;

						return imageSize;
					}
				}

				return Size.Empty;
			}
		}

			#endregion ImagePadding

			#region SelectionType

		public SelectionType SelectionType
		{
			get
			{
				SelectionType selType = this.listView.ItemSettings.SelectionType;
				if (selType == SelectionType.Default)
					return ItemUltimateDefaults.SelectionType;

				return selType;
			}
		}

			#endregion SelectionType

			#region Spacing

		public Size Spacing
		{
			get
			{
				UltraListViewStyle viewStyle = this.View;
				switch (viewStyle)
				{
					case UltraListViewStyle.Icons:
					case UltraListViewStyle.Tiles:
					case UltraListViewStyle.Thumbnails:
					{
						// Only iconic views reach this point, and the cast assumes their
						// ViewSettings derive from the iconic base.
						UltraListViewIconicViewSettingsBase viewSettings = this.listView.ViewSettings as UltraListViewIconicViewSettingsBase;
						Size settingsSpacing = viewSettings.Spacing;
						Size defaultSpacing = this.listView.ItemMetrics.DefaultSpacing;

						// Each axis falls back to the default spacing on its own, so 0x10 becomes
						// the default width with a height of 10.
						if (settingsSpacing.Width == 0)
							settingsSpacing.Width = defaultSpacing.Width;

						if (settingsSpacing.Height == 0)
							settingsSpacing.Height = defaultSpacing.Height;

						return settingsSpacing;
					}
				}

				return Size.Empty;
			}
		}

			#endregion Spacing

			#region ColumnWidthList

		public int ColumnWidthList
		{
			get
			{
				UltraListViewStyle viewStyle = this.View;
				if (viewStyle != UltraListViewStyle.List)
					return 0;

				int width = this.listView.ViewSettingsList.ColumnWidth;
				// A column width of zero or less means "unset", and 200 pixels is used instead.
				if (width <= 0)
				{
					return 200;
				}

				return width;
			}
		}

			#endregion ColumnWidthList

			#region MaxLines

		public int MaxLines
		{
			get
			{
				UltraListViewStyle viewStyle = this.View;
				switch (viewStyle)
				{
					case UltraListViewStyle.Details:
					case UltraListViewStyle.List:
						return ItemUltimateDefaults.MaxLines;
				}

				UltraListViewIconicViewSettingsBase viewSettings = this.listView.ViewSettings as UltraListViewIconicViewSettingsBase;

				// Details and List, a missing iconic settings object, and the iconic default
				// MaxLines all resolve to the ultimate default of one line.
				if (viewSettings == null ||
					viewSettings.MaxLines == UltraListViewIconicViewSettingsBase.defaultMaxLines)
					return ItemUltimateDefaults.MaxLines;

				return viewSettings.MaxLines;
			}
		}

            #endregion MaxLines

            #region HideSelection

        public bool HideSelection
        {
            get
            {
                // Selection is hidden only when the setting is on and focus lies outside the
                // control and all its children.
                return this.listView.ItemSettings.HideSelection &&
                        !this.listView.ContainsFocus;
            }
        }

            #endregion HideSelection

			#region TextAreaAlignment

		public TextAreaAlignment TextAreaAlignment
		{
			get
			{
				UltraListViewIconicViewSettingsBase viewSettings = this.listView.ViewSettings as UltraListViewIconicViewSettingsBase;
				// An explicit iconic text-area alignment wins; otherwise Tiles place the text to
				// the right and the other iconic views place it below the image.
				if (viewSettings != null && viewSettings.TextAreaAlignment != TextAreaAlignment.Default)
					return viewSettings.TextAreaAlignment;

				UltraListViewStyle viewStyle = this.listView.View;
				switch (viewStyle)
				{
					case UltraListViewStyle.Details:
					case UltraListViewStyle.List:
						return TextAreaAlignment.Default;

					case UltraListViewStyle.Tiles:
						return TextAreaAlignment.Right;

					default:
						return TextAreaAlignment.Bottom;
				}
			}
		}

			#endregion TextAreaAlignment

			#region View

		private UltraListViewStyle View
		{
			get
			{
				if (this.Control == null)
					return UltraListView.defaultView;

				return this.Control.View;
			}
		}

			#endregion View

			#region ItemSize
		public Size ItemSize
		{
			get
			{
				return this.GetItemSize(false);
			}
		}
			#endregion ItemSize

		#endregion Properties

		#region Methods

			#region GetItemSize

		public Size GetItemSize(bool minusSpacing)
		{
			if (this.listView.IsViewIconic)
				return this.GetItemSizeIconic(minusSpacing);
            
			int itemHeight = this.listView.ItemMetrics.ItemHeightList;
			// A multi-column List uses the fixed list column width, and other non-iconic views
			// span the full item container width.
			if ( this.IsMultiColumnList )
			{
				return new Size(listView.ItemSettingsResolved.ColumnWidthList, itemHeight);
			}
				
			return new Size( this.listView.Metrics.ItemContainerSize.Width, itemHeight );
		}

			#endregion GetItemSize
    
			#region AppearanceManager

		public UltraListViewItemAppearanceManager AppearanceManager
		{
			get
			{
				// Created lazily on first use and cached for the lifetime of this object.
				if (this.appearanceManager == null)
				{
					this.appearanceManager = new UltraListViewItemAppearanceManager(this.listView);
				}

				return this.appearanceManager;
			}
		}

			#endregion AppearanceManager

			#region ImageList

		public ImageList ImageList
		{
			get
			{
				return this.listView.ViewSettings.ImageList;
			}
		}

			#endregion ImageList
	
			#region CanEditItem

		public bool CanEditItem(UltraListViewItem item, bool observeAllowEdit)
		{
			EmbeddableEditorBase editor = this.Editor;
			// An editor that cannot edit the main column's data type refuses editing, before any
			// enabled or AllowEdit check is made.
			if (!editor.CanEditType(this.listView.MainColumn.DataType))
				return false;

			if (!this.IsEnabled(item))
				return false;

			// When observeAllowEdit is false, AllowEdit is treated as True, so only the type and
			// enabled checks apply; False or any other value denies.
			switch (observeAllowEdit ? this.listView.ItemSettings.AllowEdit : DefaultableBoolean.True)
			{
				case DefaultableBoolean.True:
					return true;

				case DefaultableBoolean.Default:
					return ItemUltimateDefaults.AllowEdit;
			}

			return false;
		}

			#endregion CanEditItem

			#region GetItemSizeIconic

		public Size GetItemSizeIconic(bool minusSpacing)
		{
			UltraListViewIconicViewSettingsBase iconicViewSettings = this.listView.ViewSettings as UltraListViewIconicViewSettingsBase;

			if (iconicViewSettings == null)
				return Size.Empty;

			Size itemSize = iconicViewSettings.ItemSize;
			// A set item size excludes spacing, so spacing is added on both sides: a width of 100
			// with spacing 4 gives 108.
			if (itemSize.Width > 0)
				itemSize.Width = itemSize.Width + (this.Spacing.Width * 2);

			if (itemSize.Height > 0)
				itemSize.Height = itemSize.Height + (this.Spacing.Height * 2);

			// A configured size of zero or less falls back to the metric defaults, and for those
			// the spacing is not added again.
			int itemWidth = itemSize.Width > 0 ? itemSize.Width : this.listView.ItemMetrics.GetDefaultIconicColumnWidth(true);
			int itemHeight = itemSize.Height > 0 ? itemSize.Height : this.listView.ItemMetrics.GetDefaultIconicRowHeight(true);

			// With minusSpacing the spacing is taken back off both sides, so the 108 above returns
			// to 100.
			Size minusSize = minusSpacing ? this.Spacing : Size.Empty;
			itemWidth -= minusSize.Width * 2;
			itemHeight -= minusSize.Height * 2;

			// The result is clamped to at least 1 so that large spacing can never give an empty or
			// negative item size.
			itemWidth = Math.Max(1, itemWidth);
			itemHeight = Math.Max(1, itemHeight);

			return new Size(itemWidth, itemHeight);
		}

			#endregion GetItemSizeIconic

			#region CanHotTrack

		public bool CanHotTrack(UltraListViewItem item)
		{
			UltraListView listView = item.Control;
			if (listView == null)
				return false;

			// Hot tracking is suppressed while any mouse button is held, for example during a
			// drag.
			if (System.Windows.Forms.Control.MouseButtons != MouseButtons.None)
				return false;

			if (!this.IsEnabled(item))
				return false;

			if (!Utilities.IsControlOnActiveForm(listView))
				return false;

			// An explicit item-level HotTracking overrides the control-wide setting.
			if (item.HotTracking != DefaultableBoolean.Default)
				return item.HotTracking == DefaultableBoolean.True;

			return this.listView.ItemSettings.HotTracking;
		}

			#endregion CanHotTrack

			#region IsEnabled

		public bool IsEnabled(UltraListViewItemBase item)
		{
			// A sub-item defers to its owning item, so enabled and visible are judged at the item,
			// group and control levels.
			UltraListViewItem ownerItem = item is UltraListViewItem ? (item as UltraListViewItem) : ((UltraListViewSubItem)item).Item;

			if (ownerItem.Enabled == false)
				return false;

			if (ownerItem.Group != null && ownerItem.Group.Enabled == false)
				return false;

			return this.listView.Enabled;
		}

			#endregion IsEnabled

			#region IsVisible

		public bool IsVisible(UltraListViewItemBase item)
		{
			UltraListViewItem ownerItem = item is UltraListViewItem ? (item as UltraListViewItem) : ((UltraListViewSubItem)item).Item;

			if (ownerItem.Visible == false)
				return false;

			if (ownerItem.Group != null && ownerItem.Group.Visible == false)
				return false;

			return this.listView.Visible;
		}

			#endregion IsVisible

		#endregion Methods
	}

	internal class ItemEditorOwner : EmbeddableEditorOwnerBase
	{
		#region Private Variables

		private UltraListViewItemSettings itemSettings;

		#endregion Private Variables

		#region Constructor

		internal ItemEditorOwner(UltraListViewItemSettings itemSettings)
		{
			this.itemSettings = itemSettings;
		}

		#endregion Constructor

        #region GetEditorElement

		/// <summary>
		/// Returns the display element which owns the instance of the editor to display .
		/// </summary>
		/// 
		/// <param name="ownerContext">Owner context.</param>
		/// <returns>UIElement which owns the Emmbeddable element.</returns>
		/// <seealso cref="GetValue"/>
		/// <seealso cref="GetEditor"/>
		/// <seealso cref="GetDataType"/>
		/// <seealso cref="GetControl"/>
		/// <seealso cref="GetFormatInfo"/>
		/// <seealso cref="GetImageList"/>
		/// <seealso cref="GetImageTransparentColor"/>
		/// <seealso cref="GetNullText"/>
		/// <seealso cref="GetValueList"/>
		public override EmbeddableUIElementBase GetEditorElement(object ownerContext)
		{
			UltraListViewItem item = ownerContext as UltraListViewItem;
			// Returns null when the context is not an item or the item has no item UI element yet.
			UltraListViewItemUIElement uiElem = item != null ? item.UIElement as UltraListViewItemUIElement : null;

			if (uiElem == null)
				return null;

			return uiElem.ItemEmbeddableElement;
		}

		#endregion GetEditorElement

		#region GetEditor

		/// <summary>
		/// Returns the instance of the editor to display.
		/// </summary>
		/// <param name="ownerContext">Owner context.</param>
		/// <returns>Embeddable editor.</returns>
		/// <seealso cref="DesignMode"/>
		/// <seealso cref="GetValue"/>
		/// <seealso cref="GetDataType"/>
		/// <seealso cref="GetControl"/>
		/// <seealso cref="GetFormatInfo"/>
		/// <seealso cref="GetImageList"/>
		/// <seealso cref="GetImageTransparentColor"/>
		/// <seealso cref="GetNullText"/>
		/// <seealso cref="GetValueList"/>
		public override EmbeddableEditorBase GetEditor(object ownerContext)
		{
			return this.itemSettings.SettingsResolved.Editor;

		}

		#endregion GetEditor
		
		#region DesignMode
		/// <summary>
		/// Returns true if the control is in DesignMode. This is used to determine if the controls state can be modified.
		/// </summary>
		/// <seealso cref="GetEditor"/>
		/// <seealso cref="GetValue"/>
		/// <seealso cref="GetDataType"/>
		/// <seealso cref="GetControl"/>
		/// <seealso cref="GetFormatInfo"/>
		/// <seealso cref="GetImageList"/>
		/// <seealso cref="GetImageTransparentColor"/>
		/// <seealso cref="GetNullText"/>
		/// <seealso cref="GetValueList"/>
		public override bool DesignMode
		{
			get
			{
				return this.itemSettings.Control.IsDesignMode;
			}
		}
		#endregion DesignMode

		#region GetValue

		/// <summary>
		/// Returns the value to be rendered by the editor. The display element must return non-null;
		/// the editor cannot change the value.
		/// Note that the editor can momentarily store a value as it (the editor) is being edited.
		/// Later this value may be applied to the actbileproperty of the element.
		/// </summary>
		/// 
		/// <param name="ownerContext">Owner context.</param>
		/// <returns>Value.</returns>
		/// 
		/// <seealso cref="GetEditor"/>
		/// <seealso cref="GetDataType"/>
		/// <seealso cref="GetControl"/>
		/// <seealso cref="GetFormatInfo"/>
		/// <seealso cref="GetImageList"/>
		/// <seealso cref="GetImageTransparentColor"/>
		/// <seealso cref="GetNullText"/>
		/// <seealso cref="GetValueList"/>
		public override object GetValue(object ownerContext)
		{
			UltraListViewItem item = ownerContext as UltraListViewItem;
			return item.Value;
		}

		#endregion GetValue

		#region GetDataType

		/// <summary>
		/// Returns the data type of the value being displayed.
		/// </summary>
		/// 
		/// <param name="ownerContext">Owner context.</param>
		/// <returns>Type.</returns>
		/// 
		/// <seealso cref="GetEditor"/>
		/// <seealso cref="GetValue"/>
		/// <seealso cref="GetControl"/>
		/// <seealso cref="GetFormatInfo"/>
		/// <seealso cref="GetImageList"/>
		/// <seealso cref="GetImageTransparentColor"/>
		/// <seealso cref="GetNullText"/>
		/// <seealso cref="GetValueList"/>
		public override Type GetDataType(object ownerContext)
		{
			UltraListView control = this.itemSettings.Control;

			// DataType should always be the MainColumn's data type.
			//
			UltraListViewStyle view = control.View;

			Type type = control.MainColumn.DataType;
                
			return type;
		}

		#endregion GetDataType

		#region GetFormatInfo

		/// <summary>
		/// Returns the format and format provider to format the value if needed.
		/// </summary>
		/// 
		/// <param name="ownerContext">Owner context.</param>
		/// <param name="format">Format string.</param>
		/// <param name="provider">Format provider.</param>
		/// 
		/// <seealso cref="GetEditor"/>
		/// <seealso cref="GetDataType"/>
		/// <seealso cref="GetValue"/>
		/// <seealso cref="GetControl"/>
		/// <seealso cref="GetImageList"/>
		/// <seealso cref="GetImageTransparentColor"/>
		/// <seealso cref="GetNullText"/>
		/// <seealso cref="GetValueList"/>
		public override void GetFormatInfo(object ownerContext, out string format, out IFormatProvider provider)
		{
			UltraListViewMainColumn mainColumn = this.itemSettings.Control.MainColumn;

			// We should default to a standard format if not provided.
			//
			string columnFormat = mainColumn.Format;
			IFormatProvider columnProvider = mainColumn.FormatProvider;
			string format2 = string.Empty;
			IFormatProvider provider2 = null;

			// The base values are fetched first so that each of the column's format and provider
			// can fall back on its own: an empty column format uses the base format even when a
			// provider is set.
			base.GetFormatInfo(ownerContext, out format2, out provider2);

			format = columnFormat != null && columnFormat.Length > 0 ? columnFormat : format2;
			provider = columnProvider != null ? columnProvider : provider2;
		}

		#endregion GetFormatInfo

		#region GetImageList

		/// <summary>
		/// Returns the image list for embedded editors that can display images. This is used by the embedded editors
		/// to convert image indexes that come back from GetValue or GetText into images.
		/// In the listview this is the image list of the control, while its index is the image for the item.
		/// </summary>
		/// 
		/// <param name="ownerContext">Owner context.</param>
		/// <returns>Image list.</returns>
		/// <seealso cref="GetEditor"/>
		/// <seealso cref="GetValue"/>
		/// <seealso cref="GetDataType"/>
		/// <seealso cref="GetControl"/>
		/// <seealso cref="GetFormatInfo"/>
		/// <seealso cref="GetImageTransparentColor"/>
		/// <seealso cref="GetNullText"/>
		/// <seealso cref="GetValueList"/>
		public override ImageList GetImageList(object ownerContext)
		{
			UltraListView control = this.itemSettings.Control;

			return control.ViewSettings.ImageList;
		}

		#endregion GetImageList

		#region GetImageTransparentColor

		/// <summary>
		/// Returns the color that is treated as transparent in the images displayed by the embedded editor.
		/// </summary>
		/// 
		/// <param name="ownerContext">Owner context.</param>
		/// <returns>Transparent color of the image.</returns>
		/// <seealso cref="GetEditor"/>
		/// <seealso cref="GetValue"/>
		/// <seealso cref="GetDataType"/>
		/// <seealso cref="GetControl"/>
		/// <seealso cref="GetFormatInfo"/>
		/// <seealso cref="GetImageList"/>
		/// <seealso cref="GetNullText"/>
		/// <seealso cref="GetValueList"/>
		public override Color GetImageTransparentColor(object ownerContext)
		{
			UltraListView control = this.itemSettings.Control;
			return control.ImageTransparentColorResolved;
		}

		#endregion GetImageTransparentColor

		#region GetNullText

		/// <summary>
		/// Returns the null value of the editor.
		/// </summary>
		/// 
		/// <remarks>
		/// <p class="body">It is used to modify the editor showed and the appearance when the underlying value is null.
		/// It is used only when a specific text is not to be displayed</p>
		/// </remarks>
		/// 
		/// <param name="ownerContext">Owner context.</param>
		/// <param name="nullText">Null Text.</param>
		/// <returns>True.</returns>
		/// 
		/// <seealso cref="GetEditor"/>
		/// <seealso cref="GetValue"/>
		/// <seealso cref="GetDataType"/>
		/// <seealso cref="GetControl"/>
		/// <seealso cref="GetFormatInfo"/>
		/// <seealso cref="GetImageList"/>
		/// <seealso cref="GetImageTransparentColor"/>
		/// <seealso cref="GetValueList"/>
		public override bool GetNullText(object ownerContext, out string nullText)
		{
			nullText = this.itemSettings.Control.MainColumn.SettingsResolved.NullText;
			return true;
		}

		#endregion GetNullText

		#region GetValueList

		/// <summary>
		/// ValueList object. Used to display a <see cref="EmbeddableEditorBase"/> that uses a ValueList.
		/// </summary>
		/// 
		/// <remarks>
		/// The value list must be provided for editor which use a value list.
		/// </remarks>
		/// 
		/// <param name="ownerContext">Owner context.</param>
		///	<returns>Value list.</returns>
		/// <seealso cref="ValueList"/>
		/// 
		/// <seealso cref="EmbeddableEditorBase"/>
		/// 
		/// <seealso cref="GetEditor"/>
		/// <seealso cref="GetValue"/>
		/// <seealso cref="GetDataType"/>
		/// <seealso cref="GetControl"/>
		/// <seealso cref="GetFormatInfo"/>
		/// <seealso cref="GetImageList"/>
		/// <seealso cref="GetImageTransparentColor"/>
		/// <seealso cref="GetNullText"/>
		public override IValueList GetValueList(object ownerContext)
		{
			IValueList valueList = this.itemSettings.Control.MainColumn.ValueList;

			// Without a column value list the base owner's default is used.
			if (valueList == null)
				return base.GetValueList(ownerContext);

			return valueList;
		}

		#endregion GetValueList

		#region IsEnabled

		/// <summary>
		/// If true, the element is enabled, and thus editable, otherwise it is disabled.
		/// </summary>
		/// 
		/// <param name="ownerContext">Owner context.</param>
		/// <returns>True if the owner is enabled</returns>
		/// 
		/// <seealso cref="IsReadOnly"/>
		public override bool IsEnabled(object ownerContext)
		{
			UltraListViewItem item = ownerContext as UltraListViewItem;

			return this.itemSettings.SettingsResolved.IsEnabled(item);
		}

		#endregion IsEnabled

		#region IsReadOnly

		/// <summary>
		/// If true, the element is readonly, and thus not editable. This is not called if IsEnabled is False.
		/// </summary>
		/// 
		/// <param name="ownerContext">Owner context.</param>
		/// <returns>True if the association is readonly otherwise False.</returns>
		/// 
		/// <seealso cref="IsEnabled"/>
		public override bool IsReadOnly(object ownerContext)
		{
			return false;
		}

		#endregion IsReadOnly

		#region IsMultiLine

		/// <summary>
		/// Returns true if the value should be displayed on multiple lines, false for a single line.
		/// If this method is not implemented, lines will be computed by word wrapping.
		/// </summary>
		/// 
		/// <param name="ownerContext">Owner context.</param>
		/// <returns>True if text is allowed to occupy multiple lines.</returns>
		/// 
		/// <seealso cref="WrapText"/>
		public override bool IsMultiLine(object ownerContext)
		{
			// Text is multi-line only when more than one line is allowed, and wrapping follows the
			// same rule.
			return this.itemSettings.SettingsResolved.MaxLines > 1;
		}

		#endregion IsMultiLine

		#region WrapText

		/// <summary>
		/// Returns true allow wrapping text, false to prohibit wrapping.
		/// </summary>
		/// 
		/// <remarks>
		/// <p class="body">If <b>WrapText</b> is implemented and <b>IsMultiLine</b> is not implemented, 
		/// it is assumed that the text is always single-line. 
		/// If <b>IsMultiLine</b> is implemented, <b>WrapText</b> will not be called.</p>
		/// </remarks>
		/// 
		/// <param name="ownerContext">Owner context.</param>
		/// <returns>True if the text wrapped.</returns>
		/// 
		/// <seealso cref="IsMultiLine"/>
		public override bool WrapText(object ownerContext)
		{
			return this.IsMultiLine(ownerContext);
		}

		#endregion WrapText
		
		#region ResolveAppearance

		/// <summary>
		/// Sets the appearance data and appearance property flags to use for the appearance of the area type if any exists.
		/// </summary>
		/// 
		/// <remarks>
		/// <p class="body">The underlying appearance resolution code must exclude properties which do not 
		/// belong to the area for which the appearance is being resolved or else the remainder of the 
		/// properties will not be resolved at the correct level (unless the caller can make the distinction
		/// between resolved and default properties).</p>
		/// <p class="body">The appearance resolution code should also exclude properties that don't apply to 
		/// the given area (e.g if we are resolving the appearance for the cell area, we should not be resolving 
		/// the image settings for the appearance unless the cell appearance is to apply the image on an overlap basis). 
		/// This may also require chopping off property bits that did not apply at a given level (e.g. if the control has 
		/// no editor then theme will not set the image properties).</p>
		/// </remarks>
		/// 
		/// <param name="ownerContext">Owner context.</param>
		/// <param name="appearance">Appearance data.</param>
		/// <param name="requestedProps">Property IDs.</param>
		/// <param name="area">Editor area.</param>
		/// <returns> True if the appearance data was resolved.</returns>
		/// 
		/// <seealso cref="EmbeddableEditorArea"/>
		public override bool ResolveAppearance(object ownerContext, ref AppearanceData appearance, ref AppearancePropFlags requestedProps, 
											   EmbeddableEditorArea area, bool hotTracking, string customArea)
		{
			UltraListViewItem item = ownerContext as UltraListViewItem;
			UltraListView control = this.itemSettings.Control;
			UltraListViewItemAppearanceManager appearanceManager = control.ItemSettingsResolved.AppearanceManager;				

			// The item state is computed before appearance resolution so that selection, hot and
			// similar states pick the matching appearance.
			ItemStates itemState = item.GetItemState(true);

			if (area == EmbeddableEditorArea.Default || area == EmbeddableEditorArea.Text)
			{
				// The back colour is made transparent and properties outside the editor context
				// are stripped, so the item element draws its own background behind the text.
				UltraListViewItemAppearanceManager.MakeBackColorTransparent(ref appearance, ref requestedProps);
				UltraListViewItemAppearanceManager.RemoveNonApplicablePropertyBits(ItemAppearanceResolutionContext.EmbeddableEditor, ref requestedProps);

				appearanceManager.ResolveItemAppearanceHelper(item, ref appearance, ref requestedProps, itemState, ItemAppearanceResolutionContext.EmbeddableEditor);

				return true;
			}

			return false;
		}

		#endregion ResolveAppearance

		#region GetControl

		/// <summary>
		/// Returns the control.
		/// </summary>
		/// 
		/// <remarks>
		/// <p class="body">If the GetControl method is implemented, the control's InvokeRequired, 
		/// BeginInvoke, and EndInvoke properties will be used to update the cell asynchronously 
		/// when the control's value changes. This should be implemented if the control might update 
		/// it's value based on user action, such as a combo box showing the dropped list and the 
		/// selection is changing based on the user's mouse or keyboard activity.</p>
		/// </remarks>
		/// 
		/// <param name="ownerContext">Owner context.</param>
		/// <returns>Control of the editor.</returns>
		public override Control GetControl(object ownerContext)
		{
			return this.itemSettings.Control;
		}

		#endregion GetControl

		#region EnterEditModeOnClick

		/// <summary>
		/// Gets whether clicking on the item should activate the item or enter it in edit mode.
		/// </summary>
		/// <param name="ownerContext">The owner context.</param>
		/// <returns>Always returns false.</returns>
		public override bool EnterEditModeOnClick(object ownerContext)
		{
			return false;
		}

		#endregion // EnterEditModeOnClick
		
		#region OnEditorMouseDown

		/// <summary>
		/// Called when the mouse was down on the editor element.
		/// </summary>
		/// <param name="embeddableElem">The selected editor embeddable element recieving the message.</param>
		/// <param name="e">Specifies the information that mouse was down on an embeddable element.</param>
		public override void OnEditorMouseDown( EmbeddableUIElementBase embeddableElem, EmbeddableMouseDownEventArgs e )
		{
            MouseButtons button = e.MouseArgs.Button;

			if ( MouseButtons.Left == button )
			{
				UltraListViewItem item = embeddableElem.OwnerContext as UltraListViewItem;

				// A left click on the glyph area only activates the item; the message is eaten
				// only when activation succeeded, and edit mode is not armed.
				if (EmbeddableClickEventArgs.EmbeddableElementType.GlyphArea == e.ElementType)
				{
					bool success = item.Activate();

					e.EatMessage = success;
					return;
				}

				// Edit mode is entered on mouse up.
				//
				if (null != item &&
					item.IsActive && 
					itemSettings.SettingsResolved.CanEditItem(item, true) && 
					0 == Control.ModifierKeys )
				{
					itemSettings.Control.EmbeddableEditorManager.CanEnterEditModeOnNextMouseUp = true;
				}


			}
			else
			{
				// Relay the event onto the parent element so that
				// the control can attempt to handle it.
				//
				e.NotifyParentElement = true;
				e.EatMessage = false;
			}
		}

		#endregion OnEditorMouseDown

		#region GetBorderStyle

		/// <summary>
		/// Returns the border style for editor element. 
		/// </summary>
		/// 
		/// <param name="ownerContext">Owner context.</param>
		/// <param name="borderStyle">Border style.</param>
		/// <returns>Returns True if the editor border style was provided.</returns>
		public override bool GetBorderStyle(object ownerContext, out UIElementBorderStyle borderStyle)
		{
			borderStyle = UIElementBorderStyle.None;
			return true;
		}

		#endregion // GetBorderStyle
        
		#region GetMaskInfo

		/// <summary>
		/// Sets the mask, edit mode, and display mode.
		/// </summary>
		///
		/// <remarks>
		/// <p class="body">>Method is used to format the data's string representation.</p>
		/// </remarks>
		/// 
		/// <param name="ownerContext">Owner context.</param>
		/// <param name="mask">Mask string</param>
		/// <param name="dataMode">Edit mask mode.</param>
		/// <param name="displayMode">Display mode such as PromptChar, IncludeLiterals.</param>
		/// <param name="clipMode">Clip mode</param>
		/// <returns>True.</returns>
		/// 
		/// <seealso cref="Infragistics.Win.UltraWinMaskedEdit.MaskMode"/>
		public override bool GetMaskInfo(object ownerContext, out string mask, out Infragistics.Win.UltraWinMaskedEdit.MaskMode dataMode, out Infragistics.Win.UltraWinMaskedEdit.MaskMode displayMode, out Infragistics.Win.UltraWinMaskedEdit.MaskMode clipMode)
		{
			string maskString;
			Infragistics.Win.UltraWinMaskedEdit.MaskMode dataMaskMode;
			Infragistics.Win.UltraWinMaskedEdit.MaskMode displayMaskMode;
			Infragistics.Win.UltraWinMaskedEdit.MaskMode clipMaskMode;
			
			// The base mask info is used when it resolves. Otherwise no mask is applied, the
			// display keeps literals and the data stays raw.
			bool resolved = base.GetMaskInfo(ownerContext, out maskString, out dataMaskMode, out displayMaskMode, out clipMaskMode);
			
			if ( resolved )
			{
				mask = maskString;
				displayMode = displayMaskMode;
                dataMode = dataMaskMode;
				clipMode = clipMaskMode;
                
                return true;
			}

			mask = null;
			displayMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.IncludeLiterals;
			dataMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
			clipMode = Infragistics.Win.UltraWinMaskedEdit.MaskMode.Raw;
			
			return true;
		}

		#endregion GetMaskInfo

		#region GetMaxLines

		/// <summary>
		/// Determines the maximum number of lines that can be shown within the item.
		/// </summary>
		/// <param name="ownerContext">The owner context.</param>
		/// <param name="maxLines">The number of lines allowed within the item.</param>
		/// <returns>True as all values are checked.</returns>
		public override bool GetMaxLines(object ownerContext, out int maxLines)
		{
			maxLines = this.itemSettings.SettingsResolved.MaxLines;
			return true;
		}

		#endregion // GetMaxLines
		
		#region UseDefaultEditorCursor

		/// <summary>
		/// Determines if we should force the MouseCursor of the UltraListView to the default cursor when over this item's embedded editor.
		/// </summary>
		/// <param name="ownerContext">The owner associated with the embedded editor.</param>
		/// <returns>False</returns>
		/// <remarks>Returns false because we want the ListView's MouseCursor to determine the mouse icon shown when hovering over this item.</remarks>
		public override bool UseDefaultEditorCursor(object ownerContext)
		{
			return false;
		}

		#endregion // UseDefaultEditorCursor
		
		#region ShouldDrawFocus

		/// <summary>
		/// Determines if an embedded editor should draw UI indicating that it's embedded editor has focus.
		/// </summary>
		/// <param name="ownerContext">The owner associated with the embedded editor.</param>
		/// <returns>False.</returns>
		public override bool ShouldDrawFocus(object ownerContext)
		{
			return false;
		}

		#endregion // ShouldDrawFocus

		#region OnEditorBeforeEnterEditMode

		/// <summary>
		/// Called by the editor before an embedded editor enter edit mode.
		/// </summary>
		/// <param name="editor">The editor embedded within the owner item.</param>
		/// <param name="element">The UIElement associated with the embedded editor.</param>
		protected override bool OnEditorBeforeEnterEditMode( EmbeddableEditorBase editor, EmbeddableUIElementBase element )
		{
			// The editor element sits inside the item's UI element, so the owning item is found by
			// walking up the ancestors; without an item element the editor never enters edit mode.
			UltraListViewItemUIElement itemElement = element.GetAncestor(typeof(UltraListViewItemUIElement)) as UltraListViewItemUIElement;

			if ( itemElement != null )
			{
				// Pass false for observeAllowEdit parameter so that we don't observe AllowEdit only set at Item settings
				// Need to do this so that AllowEdit is observed at the level at which it is set.
				if ( this.itemSettings.SettingsResolved.CanEditItem( itemElement.Item, false ) )
				{					
					UltraListView listView = this.itemSettings.Control;
					// Editor events are hooked only after the edit check passes, so a refused edit
					// leaves no handlers attached.
					listView.EmbeddableEditorManager.HookEditorEvents(editor, true);

					return true;
				}
			}

			return false;
		}
		#endregion // OnEditorBeforeEnterEditMode

		#region IsKeyMapped

		/// <summary>
		/// Returns whether the given key is mapped by the control.
		/// </summary>
		/// <param name="keyData">The key to check.</param>
		/// <param name="element">The element hosting the editor.</param>
		/// <returns>True if the key is mapped.</returns>
		public override bool IsKeyMapped(Keys keyData, EmbeddableUIElementBase element)
		{
			UltraListView listView = this.itemSettings.Control;
			KeyActionMappingCollection mappings = listView.KeyActionMappings;
			// Key mappings are matched against the control's current state flags, so a key is
			// mapped only in the states its mapping allows.
			return mappings.IsKeyMapped(keyData, (long)listView.CurrentState );
		}

		#endregion IsKeyMapped

		#region GetPadding

		/// <summary>
		/// Returns the padding that should be applied for windowless text rendering as well as mouse interaction.
		/// </summary>
		/// <param name="ownerContext">The owner context.</param>
		/// <param name="padding">The padding</param>
		/// <returns>True if the padding is provided</returns>
		public override bool GetPadding( object ownerContext, out Size padding )
		{
			padding = Size.Empty;

			// Only iconic views pad the text area; other views report no padding.
			if ( this.itemSettings.Control.IsViewIconic )
			{
				padding = ItemMetrics.textAreaPaddingIconic;
				return true;
			}

			return false;
		}
		#endregion // GetPadding

		#region GetScrollBarLook

		public override UltraWinScrollBar.ScrollBarLook GetScrollBarLook( object ownerContext )
		{
			UltraListView listView = this.itemSettings.Control;
			// Returns null when the item settings have no control.
			return listView == null ? null : listView.ScrollBarLook;
		}

		#endregion // GetScrollBarLook
	}
}
