using System;
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace Infragistics.Win.FormattedLinkLabel
{
	#region PositionElementsCache Class

    /// <summary>
    /// Caches measurement metrics while using a Graphics object.
    /// </summary>
    internal class PositionElementsCache : IDisposable
    {
        #region Private Var's
        internal const System.Drawing.Text.TextRenderingHint TEXT_RENDERING_HINT = System.Drawing.Text.TextRenderingHint.AntiAlias;

        private System.Drawing.Graphics graphics;
        private bool releaseGraphicsOnDispose;

        private Font baseFont;
        #endregion //Private Var's

        #region Class Members

        #region Member Var's

        #region Public Properties
        internal AppearanceData DefaultAppearanceData;
        #endregion Public Properties

        #region Private Properties
        private IFormattedLinkLabelOwner owner;
        private StringFormat	measureTextStringFormat;
		private EditInfo		editInfo;
		private System.Drawing.Text.TextRenderingHint origTextRenderingHint;
		#endregion Private Properties

		#endregion Member Var's

		#region Constructor

        /// <summary>
        /// Initalizes PositionElementsCache.
        /// </summary>
        public PositionElementsCache(IFormattedLinkLabelOwner owner,
			Graphics graphics)
        {
            this.Initialize(owner, graphics, false);
        }

		/// <summary>
		/// Constructor for EditInfo
		/// </summary>
		/// <param name="editInfo">The edit info whose formatted text element is measured.</param>
		public PositionElementsCache(EditInfo editInfo)
		{		
			FormattedTextUIElement formattedTextElem = editInfo.FormattedTextElem;
			// This cached Graphics is returned to DrawUtility in Dispose only because
			// releaseGraphicsOnDispose is true. A Graphics passed in by the caller is never
			// released here.
			Graphics graphics = DrawUtility.GetCachedGraphics( formattedTextElem.Control) ;

			this.Initialize( formattedTextElem.LinkLabelOwner, graphics, true );			
			this.EditInfo = editInfo;
		}
		#endregion Constructor

		#region Private Methods

		#region Initialize

		private void Initialize(IFormattedLinkLabelOwner owner,
			Graphics graphics,
			bool releaseGraphicsOnDispose )
		{
			this.owner = owner;
			this.graphics = graphics;
			this.releaseGraphicsOnDispose = releaseGraphicsOnDispose;

			this.baseFont = owner.BaseFont;
			this.measureTextStringFormat = null;

			// Determine the default appearance info
			//
			ResolveAppearanceContext	context = new ResolveAppearanceContext(this.owner, this.baseFont);

			this.DefaultAppearanceData = new AppearanceData();
			owner.ResolveAppearance( ref this.DefaultAppearanceData, ref context );

			// Enable anti-aliasing for editing support.
			// 
			if ( FormattedTextUIElement.EDITING_SUPPORTED )
			{
				// The caller's hint is saved so Dispose can restore it. Measuring and drawing must
				// use the same hint, or caret positions drift from the glyphs.
				this.origTextRenderingHint = this.graphics.TextRenderingHint;
				this.graphics.TextRenderingHint = TEXT_RENDERING_HINT;
			}
		}

		#endregion //Initialize

		#region Dispose
		/// <summary>
		/// Dispose
		/// </summary>
		public void Dispose()
		{			
			if ( null != this.measureTextStringFormat )
			{
				this.measureTextStringFormat.Dispose();
				this.measureTextStringFormat = null;
			}

			if ( null != this.graphics )
			{
				// Restore the original text rendering hint.
				// 
				if ( FormattedTextUIElement.EDITING_SUPPORTED )
				{
					this.graphics.TextRenderingHint = this.origTextRenderingHint;
				}

				if ( this.releaseGraphicsOnDispose )								
					DrawUtility.ReleaseCachedGraphics(this.graphics);									

				this.graphics = null;
			}
		}
		#endregion //Dispose

		#region CreateStringFormat

		/// <summary>
		/// Creates the string format to use for drawing.
		/// </summary>
		internal static StringFormat CreateStringFormat( bool forDrawing )
		{			
			// Use the generic typographic string format.
			//
			StringFormat format = new StringFormat( StringFormat.GenericTypographic );

			StringFormatFlags flags = format.FormatFlags;
			flags = flags | StringFormatFlags.MeasureTrailingSpaces;
			// Add NoWrap flag so that the text is not wrapped.
			//
			flags = flags | StringFormatFlags.NoWrap;

			// Add the NoClip flag so that the text is drawn pass the layout rectangle
			// specified in the DrawString.
			//
			flags = flags | StringFormatFlags.NoClip;

			// Remove FitBlackBox (MSDN: Partial characters that overhang the bounding rectangle 
			// are also painted. This flag has no effect when the alignment is set to 
			// StringAlignment.Far.) and LineLimit flag.
			//
			flags = flags & (~StringFormatFlags.FitBlackBox);
			// Without LineLimit and with NoWrap a measurement is never cut off or split across
			// lines, which MeasureCharacterRanges relies on.
			flags = flags & (~StringFormatFlags.LineLimit);

			format.FormatFlags = flags;
			
			format.Alignment = StringAlignment.Near;			

			// Make no trimmings happen
			//
			format.Trimming = StringTrimming.None;

			return format;
		}
		#endregion CreateStringFormat

		#endregion //Private Methods

		#region Internal Methods

		#region MeasureString

		internal StringFormat MeasureTextStringFormat
		{
			get 
			{
				if ( null == this.measureTextStringFormat )
					this.measureTextStringFormat = CreateStringFormat( false );

				return this.measureTextStringFormat;
			}
		}

		private CharacterRange[] GetSubRangesHelper( CharacterRange[] arr, int len )
		{
			// When the whole range is used, pass in the whole array so that the system
			// font cache will cache the whole array to make things faster.
			//
			if ( len == arr.Length )
				return arr;

			CharacterRange[] subRange = new CharacterRange[ len ];
			for ( int i = 0; i < subRange.Length; i++ )
				subRange[i] = arr[i];

			return subRange;
		}

		internal void ReMeasureParts( string text, int[] parts, float[] widths, 
			int partStartIndex, int partEndIndex,
			Font font, out float lineHeight )
		{
			RectangleF layout = new RectangleF( 0, 0, float.MaxValue, float.MaxValue );

			float tmpLineHeight = 0;
			Graphics g = this.Graphics;
			StringFormat sf = this.MeasureTextStringFormat;
			// Ranges are measured in batches of at most 32 per MeasureCharacterRanges call; a call
			// of GDI+ rejects more than 32 ranges. For 3 parts starting at index 0 the array has 3
			// slots.
			CharacterRange[] ranges = new CharacterRange[ System.Math.Min( 1 + partEndIndex - partStartIndex, 32 ) ];

			// i runs over part boundaries, one past the part index, so parts[i-1] is the start and
			// parts[i] the end of part i-1. parts must hold partEndIndex + 2 entries in ascending
			// order.
			for ( int i = 1 + partStartIndex; i <= 1 + partEndIndex; )
			{
				// Take advantage of BCL's measure text caching and pass in measurable ranges
				// in chunks.
				// 
				int pos;
				// Each batch is measured from its own first boundary, so range starts are relative
				// to startPos and not to the start of the text.
				int startPos = parts[ i - 1 ];
				for ( pos = 0; pos < ranges.Length && i + pos <= 1 + partEndIndex; pos++ )
				{
					int end = parts[ i + pos - 1 ];
					// A range starts at offset end - startPos and spans to the next boundary. For
					// parts {0, 3, 7} the ranges are (0,3) and (3,4).
					ranges[ pos ] = new CharacterRange( end - startPos, parts[ i + pos ] - end );
				}
				// The final batch can be shorter than the array; only the filled slots are passed
				// on, because unused slots would still be measured.
				CharacterRange[] subRange = this.GetSubRangesHelper( ranges, pos );
				
				// Measure the text up to the end of the last range.
				// 
				if ( null != subRange && subRange.Length > 0 )
				{
					// Only the text up to the end of the last range is measured, which keeps each
					// batch's string short.
					int len = subRange[ subRange.Length - 1 ].First + subRange[ subRange.Length - 1 ].Length;
					string t = Parser.Substring( text, startPos, len );

					RectangleF[] rects;

					if ( this.UseGDIHelper( sf ) )
					{
						rects = this.MeasureCharacterRangesGDI( t, font, sf, subRange );
					}
					else
					{
						// Pad with one extra character so trailing spaces are measured.
						//
						if ( Parser.IsWhiteSpace( t, t.Length - 1 ) )
							t = t + "h";

						// This overwrites the ranges on the shared cached format. The next caller
						// must set its own ranges before it measures.
						sf.SetMeasurableCharacterRanges( subRange );
						Region[] regions = g.MeasureCharacterRanges( t, font, layout, sf );
						rects = new RectangleF[ regions.Length ];
						for ( int j = 0; j < regions.Length; j++ )
						{
							Region region = regions[j];
							rects[j] = region.GetBounds( g );
							// Each returned Region holds a native handle, so it is released right
							// after its bounds are read.
							region.Dispose( );
						}
					}

					float prevWidth = 0;

					for ( int j = 0; j < rects.Length; j++ )
					{
						RectangleF rect = rects[j];

						// rect.Right is measured from the batch start, and prevWidth is the
						// running sum of the widths before it, so the difference is this part's
						// width alone.
						float width = rect.Right - prevWidth;
						// A last range that comes out with no width, for example on some trailing
						// glyphs, is given an estimate so a caret after it still moves.
						if ( width <= 0 && j == rects.Length - 1 )
						{
							if ( j > 0 )
								width = prevWidth / ( subRange[j].First - subRange[0].First );

							if ( width <= 0 )
								width = font.Height / 2.5f;
						}
                    
						widths[i + j - 1] = width;

						prevWidth += width;

						// The line height is the tallest range over all batches.
						tmpLineHeight = Math.Max( tmpLineHeight, rect.Height );
					}
				}

				// This advances by the full batch capacity. The loop condition stops after a short
				// final batch.
				i += ranges.Length;
			}
			
			lineHeight = tmpLineHeight;
		}
		
		internal float[] MeasureParts( string text, int[] parts, 
            Font font, out float lineHeight         )
        {
			// n boundaries define n-1 parts, so parts must have at least two entries.
			float[] widths = new float[ parts.Length - 1 ];
			this.ReMeasureParts( text, parts, widths, 0, parts.Length - 2, font, out lineHeight );
			return widths;
		}

		// GDI specific helpers.
		// 
		internal GdiDrawStringFlags GetGDIDrawStringFlags( )
		{
			return GetGDIDrawStringFlags( this.Owner );
		}

		internal bool UseGDIHelper( )
		{
			return this.UseGDIHelper( this.MeasureTextStringFormat );
		}

		internal bool UseGDIHelper( StringFormat sf )
		{
			return UseGDIHelper( this.GetGDIDrawStringFlags( ), sf );
		}

		internal static bool UseGDIHelper( SectionUIElement sectionElem, StringFormat sf )
		{
			return UseGDIHelper( GetGDIDrawStringFlags( sectionElem ), sf );
		}

		internal static bool UseGDIHelper( GdiDrawStringFlags gdiDrawStringFlags, StringFormat sf )
		{
			return ! DrawUtility.UseGDIPlusHelper( gdiDrawStringFlags, sf );
		}

		internal static GdiDrawStringFlags GetGDIDrawStringFlags( SectionUIElement sectionElem )
		{
			FormattedTextUIStateInfo stateInfo = sectionElem.UIStateInfo;
			IFormattedLinkLabelOwner owner = null != stateInfo ? stateInfo.Owner : null;
			
			if ( null != owner )
				return GetGDIDrawStringFlags( owner );

			return DrawUtility.GetGdiDrawStringFlags( (UIElement)sectionElem );
		}

		internal static GdiDrawStringFlags GetGDIDrawStringFlags( IFormattedLinkLabelOwner owner )
		{
			if ( owner is FormattedTextUIElement.InternalFormattedLinkLabelOwner )
			{
				FormattedTextUIElement.InternalFormattedLinkLabelOwner iowner = 
					( owner as FormattedTextUIElement.InternalFormattedLinkLabelOwner );
				return DrawUtility.GetGdiDrawStringFlags( (UIElement)iowner.FormattedTextElem );
			}
			else if ( owner is LinkEditorInfo )
			{
				LinkEditorInfo leInfo = ( owner as LinkEditorInfo );
				return DrawUtility.GetGdiDrawStringFlags( leInfo.Owner, leInfo.OwnerContext );	
			}

			return DrawUtility.GetGdiDrawStringFlags( owner as UIElement );
		}

		internal static TextFormatFlags GetTextFormatFlags( StringFormat sf )
		{
			TextFormatFlags flags = DrawUtility.TextFormatFlagsFromStringFormat( sf );
			// Mask out the word wrapping and padding flags.
			flags &= ~(
				TextFormatFlags.WordBreak | 
				TextFormatFlags.WordEllipsis | 
				TextFormatFlags.LeftAndRightPadding
				);
			// Don't clip and don't pad the text.
			flags |= TextFormatFlags.NoClipping | TextFormatFlags.NoPadding;
			return flags;
		}
		
		internal SizeF MeasureTextGDI( string text, Font font )
		{
			return this.MeasureTextGDI( text, font, this.MeasureTextStringFormat );
		}
		
		private SizeF MeasureTextGDI( string text, Font font, StringFormat sf )
		{
			TextFormatFlags flags = GetTextFormatFlags( sf );
			Size maxSize = new Size( int.MaxValue, int.MaxValue );
			return TextRenderer.MeasureText( this.Graphics, text, font, maxSize, flags );
		}
		
		private RectangleF[] MeasureCharacterRangesGDI( string text, Font font,	StringFormat sf, 
			CharacterRange[] ranges )
		{
			RectangleF[] rects = new RectangleF[ ranges.Length ];
			float left = 0;
			for ( int i = 0; i < ranges.Length; i++ )
			{
				CharacterRange range = ranges[ i ];
				// GDI cannot measure sub-ranges of one string, so each range is measured on its
				// own and the results are laid side by side. Kerning across range edges is lost.
				string measureText = text.Substring( range.First, range.Length );
				SizeF textSz = this.MeasureTextGDI( measureText, font, sf );
				rects[ i ] = new RectangleF( left, 0, textSz.Width, textSz.Height );
				left += textSz.Width;
			}
			return rects;
		}

		/// <summary>
		/// MeasureText.  The return size is using the expanded regions.
		/// </summary>
		internal SizeF MeasureText( string text, int startIndex, int length, Font font )
		{	
			SizeF textSize = SizeF.Empty;
			text = Parser.Substring( text, startIndex, length );
			if ( text.Length > 0 )
			{
				CharacterRange[] characterRange = new CharacterRange[] { new CharacterRange( 0, text.Length ) };
				StringFormat format = this.MeasureTextStringFormat;

				if ( this.UseGDIHelper( format ) )
					return this.MeasureTextGDI( text, font, format );

				// Pad with one extra character so trailing spaces are measured.
				//
				if ( Parser.IsWhiteSpace( text, text.Length - 1 ) )
				{
					// The same trailing-space padding as in ReMeasureParts. The added character
					// gets its own range so region 0 still covers only the real text.
					text += "W";
					characterRange = new CharacterRange[] { characterRange[ 0 ], new CharacterRange( text.Length - 1, 1 ) };
				}

				format.SetMeasurableCharacterRanges( characterRange );

				RectangleF layoutRect = new RectangleF( 0, 0, float.MaxValue, float.MaxValue );
				Region[] regions = this.Graphics.MeasureCharacterRanges( text, font, layoutRect, format );

				// Measurable ranges are cleared again so the cached format does not carry this
				// call's ranges into later calls.
				format.SetMeasurableCharacterRanges( new CharacterRange[ 0 ] );

				Region region = ( null != regions && regions.Length > 0 ? regions[ 0 ] : null );
				if ( null != region )
				{
					RectangleF rect = region.GetBounds( this.Graphics );
					textSize = rect.Size;

					region.Dispose( );
					
					// Region 0 is the one that is used; the padding region, if present, is still
					// disposed.
					for ( int i = 1; i < regions.Length; i++ )
						regions[i].Dispose( );
				}
				else
				{
					// This fallback runs only when GDI+ returns no region at all.
					textSize = DrawUtility.MeasureString( this.Graphics, text, font, 
						new SizeF( float.MaxValue, float.MaxValue ), format );
				}
			}
			return textSize;
		}
		#endregion MeasureString

		#region MeasurePart

		internal Rectangle MeasurePart( string text, int index, int length, Font font )
		{			
			int baseX;
			int[] parts;

			// The parts are arranged so the requested span is part baseX. index 0 with a partial
			// length gives {0, length, Length}, with the span as part 0. A middle span gives {0,
			// index, index+length, Length}, with the span as part 1.
			if ( 0 == index && length == text.Length )
			{
				parts = new int[] { 0, text.Length };
				baseX = 0;
			}
			else
			{
				if ( 0 == index )
				{
					parts = new int[] { 0, length, text.Length };
					baseX = 0;
				}
				else
				{
					parts = new int[] { 0, index, index + length, text.Length };
					baseX = 1;
				}
			}

			float lineHeight;
			float[] widths = MeasureParts( text, parts, font, out lineHeight );
			int w = (int)Math.Round( widths[ baseX ] );
			int h = (int)Math.Round( lineHeight );

			// For a middle span the x position is the width of the leading part, truncated rather
			// than rounded.
			return new Rectangle( baseX > 0 ? (int)widths[0] : 0, 0, w, h );
		}
		#endregion MeasurePart

		#region MeasureCaretLocation

		/// <summary>
		/// Measures the outside size (not bounds or visual size) of the text 
		/// in pixels using the specified graphics and font that the MeasureText 
		/// will use by default.
		/// </summary>
		internal int MeasureCaretLocation( string text, 
			int caretLocation,
			Font font )
		{
			if (0 == caretLocation)
				return 0;

			// The caret x is the right edge of the text before it, measured within the whole
			// string so kerning matches how the full line is drawn.
			return this.MeasurePart( text, 0, caretLocation, font ).Right;
		}

		#endregion MeasureCaretLocation

		#region GetCharWidths
		internal float[] GetCharWidths( string text, Font font )
		{
			// Use MeasureParts as that takes care of trailing spaces appropriately.
			//
			int[] parts = new int[ 1 + text.Length ];
			for ( int i = 0; i < parts.Length; i++ )
				parts[ i ] = i;

			float lineHeight;
			return this.MeasureParts( text, parts, font, out lineHeight );
		}
		#endregion //GetCharWidths

		#region GetClosestCaretLocation

		internal int GetClosestCaretLocation( string text, Font font, int caretLocationX )
		{
			// x = 0 or empty text always maps to caret 0.
			if ( 0 == caretLocationX || text.Length <= 0 )
				return 0;

			// Use the character width values.
			// 
			float[] widths = this.GetCharWidths( text, font );

			float currX = 0;
			for ( int i = 0; i < widths.Length; i++ )
			{
				float width = widths[i];
				// The caret goes before a character when x is at or left of that character's
				// midpoint. With widths {10, 10}, x = 4 gives 0, x = 6 gives 1 and x = 25 gives 2.
				if ( caretLocationX <= currX + width / 2 )
					return i;

				currX += width;
			}

			return widths.Length;
		}
		#endregion GetClosestCaretLocation

		#region EditInfo
		internal EditInfo EditInfo
		{
			get { return this.editInfo; }
			set { this.editInfo = value; }
		}
		#endregion EditInfo

		#endregion //Internal Methods

		#region Internal Properties

		/// <summary>
		/// Font of the Control
		/// </summary>
		internal Font BaseFont
		{
			get	{ return this.baseFont; }
		}

		/// <summary>
		/// Graphics object.
		/// </summary>
		internal Graphics Graphics
		{
			get { return this.graphics; }
		}

		/// <summary>
		/// Owner of the formatted text.
		/// </summary>
		public IFormattedLinkLabelOwner Owner
		{
			get { return this.owner;}
		}

		#endregion // Internal Properties

        #region Internal Appearance Specific Helpers
        internal void ResolveAppearanceHelper( NodeBase node, ref AppearanceData appData, ref AppearancePropFlags flags )
        {
            ResolveAppearanceContext context = new ResolveAppearanceContext( this.Owner, this.BaseFont );
            context.flags = flags;

            node.ResolveAppearance( ref appData, ref context );

            // Values the node left unresolved are filled from the default appearance. The context
            // flags track which properties are still missing.
            AppearanceData.Merge( ref appData, ref this.DefaultAppearanceData, ref context.flags );

            flags = context.flags;
        }

        internal Font GetFont( NodeBase node, out bool disposeFont )
        {
            disposeFont = false;

            AppearanceData appData = new AppearanceData();
            AppearancePropFlags flags = AppearancePropFlags.FontData;
			ResolveAppearanceHelper( node, ref appData, ref flags );

            Font font = this.BaseFont;
            // A new font is created only when the node's appearance differs from the base font.
            // The caller must then dispose it, as disposeFont signals; the base font must never be
            // disposed.
            Font newFont = appData.CreateFont( font );
            
            if ( null != newFont )
            {                    
                font = newFont;
                disposeFont = true;
            }
            
            return font;
        }

        internal int GetFontHeight( Font font )
        {
            // Round up.
            return (int)Math.Ceiling( font.GetHeight( this.Graphics ) );
        }

        internal int GetFontHeight( NodeBase node )
        {
            bool disposeFont;
            Font font = this.GetFont( node, out disposeFont );
            int height = font.Height;

            if ( disposeFont )
                font.Dispose( );

            return height;
        }
        #endregion // Internal Appearance Specific Helpers

        #endregion
    }
    #endregion PositionElementsCache Class

    #region ContainerElemInfo class
    // This class is used by the LineItem to keep track of the contaienr element.
    //
    internal class ContainerElemInfo
    {
        private UIElement containerElem;
        private UIElementsCollection reuseElemsList;

        // Constructor
        //
        internal ContainerElemInfo( UIElement containerElem )
        {
            if ( null == containerElem )
                throw new ArgumentNullException();

            this.containerElem = containerElem;

            // Existing children are moved aside and the container is emptied, so layout can add
            // elements again and reuse matching old ones through ExtractOldElem.
            if ( containerElem.HasChildElements )
            {
                this.reuseElemsList = new UIElementsCollection( containerElem.ChildElements.Count );
                this.reuseElemsList.AddRange( containerElem.ChildElements );
                containerElem.ChildElements.Clear( );
            }
            else
                this.reuseElemsList = null;
        }

        // Container Element accessor.
        //
        internal UIElement ContainerElem
        {		
            get 
            {
                return this.containerElem;
                
            }
        }

        // Reuse Element Accessor.
        //
        internal UIElementsCollection ReuseElemsList
        {			
            get	{ return this.reuseElemsList; }
        }

        // Method used by the position element function to get element for
        // reuse.
        //
        internal UIElement ExtractOldElem( System.Type type )
        {
            ArrayList list = this.reuseElemsList;

            // Go through each elemnt in the reuse list and check to see if it is
            // a match.
            //
            if ( null != list )
            {
                for ( int i = 0, newCount = list.Count; i < newCount; i++ )
                {
                    object obj = list[i];

                    // all remaining elements in the list are null
                    //
                    if ( null == obj )
                        break;

                    // element is there verify that it can be reused. To be reused
                    // this element must be of the expected type.
                    //
                    if ( obj.GetType() == type )
                    {
                        // Exchange the element with the last slot.
                        //
                        list[i] = list[newCount - 1];
                        list[newCount - 1] = null;

                        return obj as UIElement;
                    }
                }
            }

            return null;
        }

        // Method used to clean up elments which not be used.
        //
        internal void DisposeUnusedElems()
        {
            // Dispose of any of the elements that not being used.
            //
            if ( null != this.reuseElemsList )
                this.reuseElemsList.DisposeElements();

            // After this no element can be reused; ExtractOldElem returns null.
            this.reuseElemsList = null;
		}
	}
     #endregion // ContainerElemInfo class

    /// <summary>
    /// Each line item corresponds to a portion of a node.
    /// </summary>
    internal class LineItem
    {
        // Sentinel value specifying what the Offset is offsetted from.
        internal enum LineItemOffsetType
        {
            FromTopBaseLine    = 0,
            FromBottomBaseLine = 1
        }

        #region Private Vars
        private int offset;
        // Element to be used for the LineItem.
        private UIElement elem;
        private ContainerElemInfo containerElemInfo;
        private NodeBase node;
        internal Size size;
        private object itemInfo;
        // Flags and offset type
        private bool endsWithSpace;
        private bool isSpace;
        private bool beginsWithSpace;
        private bool containsBreakPoint;
        private LineItemOffsetType offsetType = LineItemOffsetType.FromBottomBaseLine;
        #endregion Private Vars

        // Constructor used for LineItems that contain elements (dont require
        // creation)
        //
        internal LineItem( NodeBase node, UIElement elem, ref PositionElementsInfo info )
            : this( node, elem.Rect.Size, null, ref info )
        {
            this.elem = elem;            
        }

        // Contructor used for LineItems that contain itemInfo so that they can be
        // created later.
        //
        internal LineItem( NodeBase node, Size size, object itemInfo, ref PositionElementsInfo info )
        {
            this.node = node;
            this.containerElemInfo = info.ContainerElemInfo;
            this.size = size;
            this.itemInfo = itemInfo;
        }

        #region Public Accessors
		
        // Node Accessor
        //
        internal NodeBase Node 
        {
            get { return this.node; }
        }

        // ItemInfo Accessor
        //
        internal object ItemInfo 
        {
            get { return this.itemInfo; }
		}

        // Element Accessor
        //
        internal UIElement Elem 
		{
            get { return this.elem; }
			
            set { this.elem = value; }
		}

        // ContainerElemInfo Accessor
        //
        internal ContainerElemInfo ContainerElemInfo 
		{
            get { return this.containerElemInfo; }
		}

        // Offset accessor. Offset is the distance from the left to the left edge
        // of the element.
        //
        internal int Offset 
		{
			get { return this.offset; }
			
			set	{ this.offset = value; }
		}

        // OffsetType Accessor.
        //
        internal LineItemOffsetType OffsetType 
		{
			get	{ return this.offsetType; }
			
			set	{ this.offsetType = value; }
		}

        // BeginWithSpae Accessor
        //
        internal bool BeginsWithSpace 
		{
			// A pure-space item counts as both beginning and ending with space, whatever the
			// separate flags hold.
			get { return (this.beginsWithSpace || this.isSpace); }
			
			set	{ this.beginsWithSpace = value; }
		}

        // EndsWithSpace Accessor
        //
        internal bool EndsWithSpace
		{
			get { return (this.endsWithSpace || this.isSpace); }
			
			set { this.endsWithSpace = value; }
		}

        /// <summary>
        /// Used to determine if this line item is just space.
        /// </summary>
        internal bool IsSpace
		{
			get { return this.isSpace; }
			
			set	{ this.isSpace = value;	}
		}

        // Flag that is used to determine if this LineItem contains a break point.
        // break points are element where text can be break.
        // 
        internal bool ContainsBreakPoint
		{
			get { return this.containsBreakPoint; }
			
			set	{ this.containsBreakPoint = value; }
		}
        #endregion Public Accessors
    }
}
