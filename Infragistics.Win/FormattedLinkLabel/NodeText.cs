using System;
using System.Collections.Generic;
using System.Text;
using System.Drawing;

namespace Infragistics.Win.FormattedLinkLabel
{
	/// <summary>
	/// Inline static text
	/// </summary>
	internal class NodeText : NodeInline
	{
		private string		text;

		#region Constructors

		public NodeText() : this (null)
		{}

		public NodeText(string text)
		{
			this.text = text;
		}

		#endregion Constructors

		#region Public Methods

		#region Text

		/// <summary>
		/// Gets/sets the text of the node.
		/// </summary>
		public string Text
		{
			get { return this.text; }
			set { this.text = value; }
		}
		#endregion //Text

		/// <summary>
		/// Appends the text version of the intex text to a given StringBuilder
		/// </summary>
		/// <param name="appendStringBuilder">StringBuilder to which to append the text</param>
		/// <param name="raw">If true, returns the raw text (i.e. it does takes into account if it is within a CDATA block)</param>
		public override void GetInnerText(StringBuilder appendStringBuilder, bool raw)
		{
			string text = this.Text;
			if (null != text)
			{
				if (raw)
					appendStringBuilder.Append(text);
				else
					appendStringBuilder.Append(Parser.EscapeText(text));
			}

			base.GetInnerText(appendStringBuilder, raw);
		}
		#endregion Public Methods

		#region Base Class Overrides

		#region ResolveSelfAppearance

		/// <summary>
		/// Resolves the self appearance.
		/// </summary>
		/// <param name="appData">Structure from which to resolve</param>
		/// <param name="info">Information about the resolution request.</param>
		protected override void ResolveSelfAppearance(ref AppearanceData appData, ref ResolveAppearanceContext info)
		{
			// Only claims TextTrimming when it is still unresolved; clearing the flag with XOR
			// stops later resolvers from overriding it, so text pieces are never trimmed since
			// wrapping already decides what fits.
			if (0 != ((long)AppearancePropFlags.TextTrimming & (long)info.flags))
			{
				appData.TextTrimming = TextTrimming.None;
				info.flags = info.flags ^ AppearancePropFlags.TextTrimming;
			}
		}
		#endregion Method Not Owned

		#region CreateUIElement

		/// <summary>
		/// called to create a ui element for this node.
		/// </summary>
		/// <param name="info">Position elements information that gives information about the current
		/// state of the layout process.</param>
		/// <param name="item">a line item object is passed in that is associated with this element
		/// item that contains positioning information for the element</param>
		public override void CreateUIElement(ref PositionElementsInfo info, LineItem item)
		{
			if (info.ContainerElemInfo == null)
				return;

			// Only items built by CreateLineItem(TextLayoutInfo, ...) carry a TextElemDef; items
			// made by the character-range overload already have their element and are skipped
			// here.
			TextElemDef textElemDef = item.ItemInfo as TextElemDef;
			if (textElemDef == null)
				return;

            string text = textElemDef.textInfo.GetText(textElemDef.startWordIndex, textElemDef.endWordIndex);

			// Reuses a UI element left over from the previous layout pass when one is available,
			// so a relayout does not allocate new elements.
			TextSectionUIElement elem = (TextSectionUIElement)info.ContainerElemInfo.ExtractOldElem(typeof(TextSectionUIElement));

			if (elem == null)
                elem = new TextSectionUIElement(info.ContainerElemInfo.ContainerElem);

			elem.Initialize(this, text);
			Rectangle textRect = new Rectangle(0,0, item.size.Width, item.size.Height);
			elem.Rect = textRect;
			item.Elem = elem;

            // The item offset is the font descent measured from the bottom, so the baseline sits
            // that far above the bottom; for example a height of 16 and a descent of 4 gives a
            // baseline at 12.
            elem.textBaseLine = textRect.Height - item.Offset;

			EditInfo editInfo = info.Cache.EditInfo;
			if (editInfo != null)
			{
				// The caret range is in characters of this node's text, taken from the word
				// boundaries, so editing can map caret positions back into Text.
				EditInfo.Range range = textElemDef.textInfo.GetCharacterRange(textElemDef.startWordIndex, textElemDef.endWordIndex);
				elem.CaretRange = range;
			}
		}
		#endregion Method Not Owned

        #region TrimTrailingSpaces

        /// <summary>
        /// Trims any trailing whitespaces in the specified line item and returns the new line item. If the line item ends
        /// with whitespaces then this method returns a new line item with the trailing whitespaces removed; otherwise it simply
        /// returns the item. This also returns a new line item that contains just the spaces that were removed as an out 
        /// parameter if nonNull is passed in for that parameter. If the node doesn't support whitespace trimming then this 
        /// method may return the specified item.
        /// </summary>
        /// <param name="info"></param>
        /// <param name="item"></param>
        /// <returns></returns>
        public override LineItem TrimTrailingSpaces(ref PositionElementsInfo info, LineItem item)
        {
            TextElemDef def = item.ItemInfo as TextElemDef;

            // Only a trailing space word is dropped. If the item does not end with a space, or has
            // no TextElemDef, it is returned unchanged.
            if (null == def || !item.EndsWithSpace || !def.textInfo.IsSpace(def.endWordIndex))
                return item;

            def.endWordIndex--;

            // The item held only the space word, so nothing is left and null is returned instead
            // of an empty item.
            if (def.endWordIndex < def.startWordIndex)
                return null;

            // Widths are measured again after the change so that the new width stays consistent
            // with how the remaining words render together.
            def.textInfo.ReMeasure(ref info, def.startWordIndex, def.endWordIndex);

            item.size.Width = (int)Math.Ceiling(def.textInfo.GetWidth(def.startWordIndex, def.endWordIndex));

            return item;
        }
        #endregion //TrimTrailingSpaces

        #region SplitFromLastBreakPoint

        /// <summary>
        /// SplitFromLastBreakPoint.
        /// </summary>
        /// <param name="info"></param>
        /// <param name="item"></param>
        /// <param name="item1"></param>
        /// <param name="item2"></param>
        public override void SplitFromLastBreakPoint(ref PositionElementsInfo info, LineItem item, out LineItem item1, out LineItem item2)
        {
            item1 = item;
            item2 = null;

            TextElemDef def = item.ItemInfo as TextElemDef;

            if (null == def)
                return;

            // A split is only possible when the break point lies strictly inside the range; the
            // word at lastBreakPoint is left out of both halves.
            if (def.lastBreakPoint > def.startWordIndex && def.lastBreakPoint < def.endWordIndex)
            {
                // For example words 0..4 with a break point at 3 give items 0..2 and 4..4.
                // CreateLineItemHelper returns null if a half would be empty.
                item1 = this.CreateLineItemHelper(def.textInfo, def.startWordIndex, def.lastBreakPoint - 1, ref info);
                item2 = this.CreateLineItemHelper(def.textInfo, 1 + def.lastBreakPoint, def.endWordIndex, ref info);
            }
        }

        private LineItem CreateLineItemHelper(TextLayoutInfo textInfo, int startWordIndex, int endWordIndex,
            ref PositionElementsInfo info)
        {
            LineItem ret = null;

            if (startWordIndex <= endWordIndex)
            {
                textInfo.ReMeasure(ref info, startWordIndex, endWordIndex);
                ret = this.CreateLineItem(textInfo, startWordIndex, endWordIndex, textInfo.GetWidth(startWordIndex, endWordIndex), ref info);
            }

            return ret;
        }

        #endregion // SplitFromLastBreakPoint

        // When CreateUIElement throws an exception, the resources allocated by the line item
        // (the fonts created for the appearance calculation) need to be cleaned up.
        // 
        #region CleanUpLineItem

        /// <summary>
        /// CleanUpLineItem
        /// </summary>
        /// <param name="info"></param>
        /// <param name="item"></param>
        public override void CleanUpLineItem(ref PositionElementsInfo info, LineItem item)
        {
            TextElemDef def = item.ItemInfo as TextElemDef;

            if (null != def)
            {
                TextLayoutInfo textInfo = def.textInfo;

                // Dispose releases this item's reference first, so the shared TextLayoutInfo, and
                // with it the font it may own, is only freed once no other item refers to it.
                def.Dispose();

                if (0 == textInfo.referenceCount)
                    textInfo.Dispose();
            }
        }
        #endregion // CleanUpLineItem
	
		#endregion Base Class Overrides

		#region Methods Not Owned

		/// <summary>
		/// Positions as much of text as remaining bounds permit.
		/// </summary>
		/// <param name="textInfo"></param>
		/// <param name="startWordIndex">Index into textInfo.Words array. The word index to start at. I.e. the first word to draw.</param>
		/// <param name="info"></param>
		/// <returns>
		/// Returns true if there is more room to draw text in the line.
		/// Returns false if we don't have enough room in the current line to fit additional characters, in which case the caller
		/// is required to flush the current line and start a new one and pass that back in by calling this method again to
		/// fit as much more of text as it can. 
		/// </returns>
		private bool FitLine(TextLayoutInfo textInfo, ref int startWordIndex, ref PositionElementsInfo info)
		{
			// If the last thing on the line is one or more spaces and the very next thing on the line is a line break
			// or a space character then insert a break point. This is to ensure that linking break suppression works correctly.
			if (textInfo.IsSpace(startWordIndex))
				info.AddLineBreakPoint();

			// The previous item on the line decides whether leading spaces belong to this text or
			// whether the text is glued to the item before it.
			LineItem lastItem = info.currLineInfo.LastItem;

			// If the last text is not followed by a space then break suppression is in effect.
			// In that case we dont want to call remove the space at the beginning of this text
			// because that is intentional.
			//
			if (lastItem == null || lastItem.EndsWithSpace)
				textInfo.SkipSpaces(ref startWordIndex);

			// Only spaces were left, so nothing is placed. Returning false lets the caller's loop
			// end, because the index is now at or past WordCount.
			if (startWordIndex >= textInfo.WordCount)
				return false;	// FitLine

			bool multiLine = info.WrapTextEnabled;

			// Split at word boundries.
			//
			// sum of widths of words not split
			float currWidth = 0;

			int wordIndex;
			// Adds whole words until the next one would pass the remaining width. With wrapping
			// off, every remaining word is taken.
			for (wordIndex = startWordIndex; wordIndex < textInfo.WordCount; wordIndex++)
			{
				float fitOnWordWidth = textInfo.Widths[wordIndex];

				// Keep going till we have enough room to fit this word.
				//
				if (currWidth + fitOnWordWidth > info.RemainingLineWidth && multiLine)
					break;

				currWidth += fitOnWordWidth;
			}

			int startIndex = startWordIndex;
			int endIndex = wordIndex - 1;

			// Not even the first word fits. If the line can already wrap, the text is moved to a
			// new line; otherwise the word is placed anyway so that layout always moves forward.
			if (endIndex < startIndex)
			{
				// If there is a line break already on the line then simply leave the line as is and return true
				// indicating that we need new line.
				//
				if (info.LineHasWrapBreakPoint)
					return true; // FitLine
				
				endIndex = startIndex;
				currWidth = textInfo.Widths[startIndex];
			}

			// There are cases where the calculated widths are different than actually measuring the text due to hinting.
			// If we have more than one word in this line item, see if the width would get smaller if we combined the words into one for measuring.
			if(startIndex > 0 || endIndex < textInfo.WordCount - 1)
			{
				int backwardsAddition = 0;
				int additionOffset = 0;
				float totalMeasuredWidth;
				float backwardsTotalMeasuredWidth;
				while (startIndex <= endIndex + additionOffset &&
					endIndex + additionOffset < textInfo.WordCount)
				{
					// ReMeasureParts writes new values into textInfo.Widths for this range, so
					// GetWidth on the next line sums the new widths.
					info.Cache.ReMeasureParts(this.text, textInfo.Words, textInfo.Widths, startIndex, endIndex + additionOffset, textInfo.Font, out totalMeasuredWidth);
					backwardsTotalMeasuredWidth = textInfo.GetWidth(startIndex, endIndex + additionOffset);
					// The first measurement is always taken. Later ones are only kept when they
					// still fit, so backwardsAddition ends as the last range that fits.
					if (additionOffset == 0 || backwardsTotalMeasuredWidth <= info.RemainingLineWidth)
					{
						currWidth = backwardsTotalMeasuredWidth;
						backwardsAddition = additionOffset;
					}

					if (!multiLine)
						break;

					if (additionOffset >= 0 && backwardsTotalMeasuredWidth < info.RemainingLineWidth)
					{
						additionOffset++;
						continue;
					}
					else if (additionOffset <= 0 && backwardsTotalMeasuredWidth > info.RemainingLineWidth)
					{
						additionOffset--;
						continue;
					}
					else
					{
						break;
					}
				}

				// backwardsAddition can be negative, so this step can leave endIndex below
				// startIndex. That case is handled just below.
				endIndex += backwardsAddition;
			}

			if (endIndex < startIndex)
			{
				// If there is a line break already on the line then simply leave the line as is and return true
				// indicating that we need new line.
				//
				if (info.LineHasWrapBreakPoint)
					return true; // FitLine

				endIndex = startIndex;
				currWidth = textInfo.Widths[startIndex];
			}

			LineItem item = CreateLineItem(textInfo, startIndex, endIndex, currWidth, ref info);
			info.AddLineItem(item);
			startWordIndex = 1 + endIndex;

			// Marks a possible wrap point between this item and the rest of the words, so the next
			// FitLine call can move the remainder to a new line.
			if (startWordIndex < textInfo.WordCount)
				info.AddLineBreakPoint();

			return false;
		}

		/// <summary>
		/// Creates a line item for the text for the specified range.
		/// </summary>
		/// <param name="textInfo"></param>	
		/// <param name="startIndex"></param>
		/// <param name="endIndex"></param>
		/// <param name="textWidth"></param>
		/// <param name="info"></param>
		/// <returns></returns>
		private LineItem CreateLineItem(TextLayoutInfo textInfo, int startIndex, int endIndex, float textWidth, 
			ref PositionElementsInfo info)
		{
			// The width is rounded up so that fractional widths never clip the last glyph; for
			// example 41.2 becomes 42.
			Size textSize = new Size((int)Math.Ceiling(textWidth), textInfo.FontHeight);

            TextElemDef itemInfo = new TextElemDef(textInfo, startIndex, endIndex);

			LineItem item = new LineItem(this, textSize, itemInfo, ref info);
			item.OffsetType = LineItem.LineItemOffsetType.FromBottomBaseLine;
			item.Offset = textInfo.FontDescent;

			item.BeginsWithSpace = textInfo.IsSpace(startIndex);
			item.EndsWithSpace = textInfo.IsSpace(endIndex);
			// A space word that stands alone becomes an IsSpace item, which the line logic can
			// treat differently from words.
			item.IsSpace = startIndex == endIndex && item.BeginsWithSpace;

			// Support word wraps by setting the break point of the text.
			//
			itemInfo.lastBreakPoint = !item.EndsWithSpace && startIndex < endIndex ? itemInfo.endWordIndex - 1 : -1;
			item.ContainsBreakPoint = itemInfo.lastBreakPoint >= 0;

			return item;
		}

		/// <summary>
		/// Creates a line item for the specified text and range
		/// </summary>
        /// <param name="info"><see cref="PositionElementsInfo"/> object on which to store the position information.</param>
        /// <param name="font">Font to use for the text</param>
		/// <param name="text">Text</param>
		/// <param name="startIndex">Start index to create measurements for</param>
		/// <param name="length">Number of characters from start index to measure. If start index and length go beyond the
		/// length of the text, they are clipped.</param>
		/// <param name="sizeF">the size of the line item to create.</param>
		/// <returns></returns>
		internal LineItem CreateLineItem(ref PositionElementsInfo info, Font font, string text, int startIndex, int length, SizeF sizeF)
		{
			// Ceiling the width (we were truncating prior to this) because if the text included 
			// a trailing space it would be truncated because when positioning and creating elements
			// we truncate the text to the first whitespace after the end measurement point. And
			// for consistency ceiling the height too.
			//
			Size sz = Size.Ceiling(sizeF);

			LineItem item;

			// If the "info" is in CalcSizeOnly mode then don't create any elements therefore don't 
			// associate this line item with any elements (pass in null).
			TextSectionUIElement elem = null;
			// In CalcSizeOnly mode, or when there is no container, no element is made and the item
			// only carries a size.
			if (!info.CalcSizeOnly && null != info.ContainerElemInfo)
			{
				string subtext = Parser.Substring(text, startIndex, length);

				elem = (TextSectionUIElement)info.ContainerElemInfo.ExtractOldElem(typeof(TextSectionUIElement));

				if (elem == null)
					elem = new TextSectionUIElement(info.ContainerElemInfo.ContainerElem);

				elem.Initialize(this, subtext);
				elem.Rect = new Rectangle(0,0,sz.Width, sz.Height);

				if (info.Cache.EditInfo != null)
					elem.CaretRange = new EditInfo.Range(startIndex, length);

				item = new LineItem(this, elem, ref info);
			}
			else
			{
				item = new LineItem(this, sz, null, ref info);
			}

			int newLineBaseLine, newLineHeight;
			// The out arguments are named the other way round from the parameters (height,
			// descent). The result is used exactly as the code below shows, so the order of these
			// arguments must not change.
			TextLayoutInfo.GetDescentAndHeight(ref info, font, out newLineBaseLine, out newLineHeight);

			item.OffsetType = LineItem.LineItemOffsetType.FromBottomBaseLine;
			item.Offset = newLineHeight;

            if (null != elem)
                elem.textBaseLine = newLineBaseLine - newLineHeight;

			return item;
		}

		/// <summary>
		/// Adds a line item to the info structure for drawing the specified piece of text using the given font.
		/// </summary>
        /// <param name="info"><see cref="PositionElementsInfo"/> to which to add the line item</param>
        /// <param name="font">Font to use for the text</param>
		/// <param name="text">Text</param>
		/// <param name="startIndex">Start index to create measurements for</param>
		/// <param name="length">Number of characters from start index to measure. If start index and length go beyond the
		/// length of the text, they are clipped.</param>
		private void AddLineItem(ref PositionElementsInfo info, Font font, string text, int startIndex, int length, SizeF sizeF)
		{
			LineItem textItem = CreateLineItem(ref info, font, text, startIndex, length, sizeF);

			// A span that is all whitespace is marked as a space item. Otherwise only its first
			// and last characters set the Begins/EndsWithSpace flags used for trimming and for
			// gluing items together.
			if (Parser.IsWhiteSpace(text, startIndex, length))
				textItem.IsSpace = true;
			else
			{
				if (Parser.IsWhiteSpace(text, startIndex))
					textItem.BeginsWithSpace = true;

				if (Parser.IsWhiteSpace(text, startIndex + length - 1))
					textItem.EndsWithSpace = true;
			}

			info.AddLineItem(textItem);
		}

		/// <summary>
		/// Handles the positioning of the node.
		/// </summary>
		/// <param name="info">Position elements information that gives information about the current
		/// state of the layout process.</param>
		protected override void PositionSelf(ref PositionElementsInfo info)
		{
			string text = this.Text;

			if (null == text || 0 >= text.Length)
				return;

			bool disposeFont;
			Font font = info.Cache.GetFont(this, out disposeFont);
			try
			{
				// Justified lines are laid out one item per run of spaces or non-spaces. All other
				// alignments use word measuring with wrapping through FitLine.
				if (LineAlignment.Justify != info.LineAlignment)
				{
					TextLayoutInfo textInfo = new TextLayoutInfo(text, info.WrapTextEnabled, font, disposeFont);

					// Increment the reference count instead of calling ReMeasure at the end of PositionSlef. Otherwise we can 
					// end up overwritting where it spaces are we we perform re-measurement here. That would happen if we can't 
					// measure the whole node in one shot and have to go back and re-measure part of it.
					// We'll need to increment reference count because we are calling textInfo.Measure immediately after.
					// 
					textInfo.referenceCount++;

					textInfo.Measure(ref info);

					int wordStartWordIndex = 0;
					// FitLine advances wordStartWordIndex. When it returns true, the line is
					// wrapped and fitting continues on the new line.
					while (wordStartWordIndex < textInfo.WordCount)
					{
						bool wrapLine = FitLine(textInfo, ref wordStartWordIndex, ref info);

						// If FitLine returned true then indicate to put this line into a sizing bin.
						// This node is still not done with positioning; however, there is no room for
						// more text on this line so return whereby the outer loop will begin positioning
						// on a new line and will call this node's PositionSelf method again and pass
						// in the uncompleted text info structure to allow this node to continue where
						// we had left off.

						// Don't call this.ReMeasure at the end since it is preferred that the text is
						// measured as a whole so kerning etc... occur. Since this will not be called 
						// multiple times we should be ok.
						if (wrapLine)
							info.WrapLine(true);
					}

					textInfo.referenceCount--;

					// Line items still refer to textInfo and so to the font, so the font must not
					// be freed here. Disposal then happens through CleanUpLineItem or
					// TextLayoutInfo.Dispose.
					if ( textInfo.referenceCount > 0 )
						disposeFont = false;
				}
				else
				{
					int remainingWordStartCharIndex = 0;

					// Skip spaces at the beginning if there is a space or line break before or if the last
					// text on the line was followed by a space character. This is to handle cases such as
					//
					// <a href="google.com">Google</a>, the search engine.
					//
					// The comma there is part of the second text node. If we add spaces at the beginning then
					// the comma would not be positioned by the second node on the first line.
					//
					LineItem lastItem = info.currLineInfo.LastItem;
					if (null == lastItem || lastItem.EndsWithSpace)
					{
						while (remainingWordStartCharIndex < text.Length &&
							Parser.IsWhiteSpace(text, remainingWordStartCharIndex))
						{
							remainingWordStartCharIndex++;
						}
					}

					if (remainingWordStartCharIndex < text.Length)
					{
                        // Measure words in full line mode which takes into account kerning etc... We then apply any kerning values that we got from
                        // calling the TextRenderer.MeasureText beause TextRenderer.MeasureText appears to take correctly into account the spaces
                        // and the text height.
						//
						bool curSpanIsSpaces = Parser.IsWhiteSpace(text, remainingWordStartCharIndex);
						// Text is split into alternating runs of spaces and non-spaces, and each
						// run becomes its own item. The loop stops early once the layout reports
						// no more space.
						for (int i = 1 + remainingWordStartCharIndex; i < text.Length && info.HasMoreSpace; i++)
						{
							bool ithCharIsSpace = Parser.IsWhiteSpace(text, i);

							if (ithCharIsSpace != curSpanIsSpaces)
							{
                                SizeF sizeF = info.Cache.MeasureText(text, remainingWordStartCharIndex, i - remainingWordStartCharIndex, font);
								AddLineItem(ref info, font, text, remainingWordStartCharIndex, i - remainingWordStartCharIndex, sizeF);

								remainingWordStartCharIndex = i;
								curSpanIsSpaces = ithCharIsSpace;
							}
						}

						// The last run has no change after it to close it, so it is added here.
						if (remainingWordStartCharIndex < text.Length)
						{
                            SizeF sizeF = info.Cache.MeasureText( text, remainingWordStartCharIndex, text.Length - remainingWordStartCharIndex, font );
							AddLineItem(ref info, font, text, remainingWordStartCharIndex, text.Length - remainingWordStartCharIndex, sizeF);
						}
					}
				}
			}
			finally
			{
                if ( disposeFont ) 
				    font.Dispose();
			}
		}
		#endregion Methods Not Owned

		#region Text Editing Methods

		internal void Insert(int pos, string textToInsert)
		{
			string text = this.Text;
			// String.Insert throws if pos is outside 0..Text.Length or if Text is null.
			text = text.Insert(pos, textToInsert);
			this.Text = text;
		}

		#endregion Text Editing Methods

		#region Overrides related to edit logic

		internal override int PrefixCaretPositionCount
		{
			// Every character is one caret position; a null Text has none.
			get { return null != this.text ? this.text.Length : 0; }
		}

		internal override void RemovePrefixCaretPositions(EditInfo.Range range)
		{
			// The removal range is clipped to this node's text first, so a range that reaches past
			// this node only removes what lies inside it.
			EditInfo.Range thisRange = new EditInfo.Range(0, null != this.text ? this.text.Length : 0);
			thisRange.Intersect(range);

			if (null != this.text)
				this.text = this.text.Remove(thisRange.Start, thisRange.Length);
		}

		internal bool Split(int caretPosition)
		{
			// Splits off everything from caretPosition to the end.
			return Split(caretPosition, this.PrefixCaretPositionCount - caretPosition);
		}

		internal bool Split(int caretPosition, int length)
		{
			string text = this.Text;
			// Nothing is split when length is 0 or covers the whole text; false means the tree has
			// not changed.
			if (0 == length || length >= text.Length)
				return false;

			if (text.Length <= caretPosition)
				return false;

			if (caretPosition + length > text.Length)
				length = text.Length - caretPosition;

			// Up to three pieces are made: before, selected and after. For example "abcdef" split
			// at 2 with length 2 gives "ab", "cd" and "ef".
			string text1 = 0 < caretPosition ? text.Substring(0, caretPosition) : null;
			string text2 = text.Substring(caretPosition, length);
			string text3 = caretPosition + length < text.Length ? text.Substring(caretPosition + length, text.Length - (caretPosition + length)) : null;

			NodeText node1 = null, node2 = null, node3 = null;
			if (null != text1)
			{
				node1 = this;
				node1.Text = text1;
			}

			// This node keeps the first piece that exists; each other piece goes into a clone that
			// keeps the same node settings.
			node2 = null == node1 ? this : (NodeText)this.CloneSelf();
			node2.Text = text2;

			if (null != text3)
			{
				node3 = (NodeText)this.CloneSelf();
				node3.Text = text3;
			}

			// Siblings are inserted in order, node2 after this node and node3 after node2, so the
			// document order stays the same.
			if (this != node2)
				this.InsertSiblingNode(node2);

			if (null != node3)
				node2.InsertSiblingNode(node3);

			return true;
		}

		internal int GetWhiteSpaceCaretPosition(int startPos, bool prev)
		{
			string text = this.Text;

			int i = startPos;
			// Looks forward or backward from startPos and returns the first whitespace index, or
			// -1 when it reaches the end. A startPos that is out of range returns -1 at once.
			while (i >= 0 && i < text.Length)
			{
				if (Parser.IsWhiteSpace(text[i]))
					return i;

				i += prev ? -1 : 1;
			}

			return -1;
		}
		#endregion Overrides related to edit logic

        #region Nested TextElemDef Class

        /// <summary>
        /// Describes one line item as the words startWordIndex..endWordIndex of a shared
        /// TextLayoutInfo. Each instance holds one reference on it until Dispose.
        /// </summary>
        internal class TextElemDef : IDisposable
        {
            internal TextLayoutInfo textInfo;
            internal int startWordIndex;
            internal int endWordIndex;
            internal int lastBreakPoint;

            internal TextElemDef(TextLayoutInfo textInfo, int startWordIndex, int endWordIndex)
            {
                this.textInfo = textInfo;
                this.startWordIndex = startWordIndex;
                this.endWordIndex = endWordIndex;

                // The default break point is the trailing space word itself, or else the word
                // before the last one. -1 means the item cannot be split.
                if (textInfo.IsSpace(endWordIndex))
                    this.lastBreakPoint = endWordIndex;
                else if (startWordIndex < endWordIndex)
                    this.lastBreakPoint = endWordIndex - 1;
                else
                    this.lastBreakPoint = -1;

                // In case an exception gets thrown in CreateUIELement, we can dispose the line item and
                // make it release the resources allocated.
                // 
                textInfo.referenceCount++;
            }

            public void Dispose()
            {
                // In case an exception gets thrown in CreateUIELement, we can dispose the line item and
                // make it release the resources allocated.
                // 
                textInfo.referenceCount--;
            }
        }
        #endregion // TextElemDef Struct

        #region Nested TextLayoutInfo Class

        /// <summary>
        /// Splits text into alternating runs of spaces and non-spaces. words holds the start
        /// offsets plus a final end offset, so word i covers words[i]..words[i+1].
        /// </summary>
        internal class TextLayoutInfo : IDisposable
        {
            #region Private Vars

            private string text;
            private int[] words;
            private float[] widths;
            private bool[] spaces;

            private Font font;
            private bool disposeFont;
            private int fontHeight;
            private int fontDescent;

            private bool wrapText;

            // In case an exception gets thrown in CreateUIELement, we can dispose the line item and
            // make it release the resources allocated.
            // 
            internal int referenceCount;

            #endregion //Private Vars

            #region Constructor
            internal TextLayoutInfo(string text, bool wrapText, Font font, bool disposeFont)
            {
                this.text = text;
                this.font = font;
                this.disposeFont = disposeFont;

                this.wrapText = wrapText;

                CreateWordsArray();
            }
            #endregion //Constructor

            #region Internal Properties

            internal string Text { get { return this.text; } }
            internal Font Font { get { return this.font; } }
            internal int FontHeight { get { return this.fontHeight; } }
            internal int FontDescent { get { return this.fontDescent; } }
            /// <summary>
            /// The last entry in words is only the end offset, so the word count is one less than
            /// the array length.
            /// </summary>
            internal int WordCount { get { return words.Length - 1; } }
            internal int[] Words { get { return this.words; } }
            internal float[] Widths { get { return this.widths; } }

            #endregion //Internal Properties

            #region Internal Methods

            #region GetText

            internal string GetText(int startWordIndex, int endWordIndex)
            {
                // words[1 + endWordIndex] is the end of the range, so for example words {0,5,6,11}
                // and range 0..1 give characters 0..5.
                return Parser.Substring(this.text, this.words[startWordIndex], this.words[1 + endWordIndex] - this.words[startWordIndex]);
            }

            #endregion //GetText

            #region GetCharacterRange

            internal EditInfo.Range GetCharacterRange(int startWordIndex, int endWordIndex)
            {
                return new EditInfo.Range(this.words[startWordIndex], this.words[1 + endWordIndex] - this.words[startWordIndex]);
            }

            #endregion //GetCharacterRange

            #region IsSpace

            internal bool IsSpace(int wordIndex)
            {
                return spaces[wordIndex];
            }

            #endregion //IsSpace

            #region Measure

            internal void Measure(ref PositionElementsInfo info)
            {
                float totalMeasuredWidth;
                this.widths = info.Cache.MeasureParts(this.text, this.words, this.font, out totalMeasuredWidth);                

                // The out arguments here are in the same order as the parameters (height, then
                // descent). The caller in CreateLineItem passes them the other way round.
                GetDescentAndHeight(ref info, font, out this.fontHeight, out this.fontDescent);
            }
            #endregion //Measure

            #region GetDescentAndHeight2
            internal static void GetDescentAndHeight2(ref PositionElementsInfo info, Font font, out int height, out int descent)
            {
                FontFamily family = font.FontFamily;
                int descentInt = family.GetCellDescent(font.Style);
                int emHeightInt = family.GetEmHeight(font.Style);

                float heightFloat = font.GetHeight(info.Cache.Graphics);	// This is in pixel units

                height = (int)Math.Ceiling(heightFloat);
                // The font's design units are scaled to pixels; for example a height of 16 with
                // cell descent 434 out of em 2048 gives ceil(3.39), which is 4.
                descent = (int)Math.Ceiling(heightFloat * descentInt / emHeightInt);
            }
            #endregion //GetDescentAndHeight2

            #region GetDescentAndHeight

            internal static void GetDescentAndHeight(ref PositionElementsInfo info, Font font, out int height, out int descent)
            {
                // When measuring with GDI, use the GDI text metrics. Otherwise, proceed with
                // rest of the procedure.
                if (info.Cache.UseGDIHelper())
                {
                    try
                    {
                        // Getting the GDI text metrics needs unmanaged code permission. Any
                        // failure falls back to the GDI+ family metrics below.
                        System.Security.Permissions.SecurityPermission perm = new System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityPermissionFlag.UnmanagedCode);
                        perm.Assert();                        
                        NativeWindowMethods.TextMetric tm = Utilities.GetGDITextMetrics(info.Cache.Graphics, font);
                        // The height is measured from a sample string with both an ascender and a
                        // descender, so that it matches how GDI renders the text rather than the
                        // cell metrics.
                        height = (int)Math.Ceiling(info.Cache.MeasureTextGDI("hg", font).Height);
                        descent = tm.tmDescent;
                        return;
                    }
                    catch { }
                }
				            
                FontFamily family = font.FontFamily;
                int descentInt = family.GetCellDescent(font.Style);
                int ascentInt = family.GetCellAscent(font.Style); 
                int emHeightInt = family.GetEmHeight(font.Style);
                int lineSpacingPixels = family.GetLineSpacing(font.Style);						

                float heightFloat = font.GetHeight(info.Cache.Graphics);	// This is in pixel units

                height = (int)Math.Ceiling(heightFloat);
                descent = (int)Math.Ceiling(heightFloat * descentInt / emHeightInt);
            }
            #endregion //GetDescentAndHeight

            #region ReMeasure


            internal void ReMeasure(ref PositionElementsInfo info, int startWordIndex, int endWordIndex)
            {
                float totalMeasuredWidth;
                info.Cache.ReMeasureParts(this.text, this.words, this.widths, startWordIndex, endWordIndex, this.font, out totalMeasuredWidth);
            }


            #endregion //ReMeasure

            #endregion //Internal Methods

            #region Private Methods

            #region CreateWordsArray

            private void CreateWordsArray()
            {
                List<bool> spacesList;
                List<int> wordsList;

                // Reads character 0 even when the text is empty. The only caller shown,
                // PositionSelf, passes text that is never empty.
                bool isOnSpace = Parser.IsWhiteSpace(this.text, 0);
                wordsList = new List<int>();												
                wordsList.Add(0);
                spacesList = new List<bool>();
                spacesList.Add(isOnSpace);

                // Only split the text into words when wrap text is enabled. Otherwise
                // just measure the whole string apart from leading and trailing spaces.
                //
                if (wrapText)
                {
                    for (int i = 1; i < this.text.Length; i++)
                    {
                        bool curIsOnSpace = Parser.IsWhiteSpace(this.text, i);
                        if (curIsOnSpace != isOnSpace)
                        {
                            wordsList.Add(i);
                            spacesList.Add(curIsOnSpace);
                            isOnSpace = curIsOnSpace;
                        }
                    }
                }
                else
                {
                    // Without wrapping, the text is at most a leading space run, one body run and
                    // a trailing space run, so the line width is measured in one piece.
                    int i;
                    for (i = 0; i < this.text.Length; i++)
                    {
                        if (!Parser.IsWhiteSpace(this.text, i))
                            break;
                    }

                    int j;
                    for (j = this.text.Length - 1; j > i; j--)
                    {
                        if (!Parser.IsWhiteSpace(this.text, j))
                            break;
                    }

                    if (0 < i && i < this.text.Length)
                    {
                        wordsList.Add(i);
                        spacesList.Add(false);
                    }

                    if (j >= 0 && 1 + j < this.text.Length)
                    {
                        wordsList.Add(1 + j);
                        spacesList.Add(true);
                    }
                }

                wordsList.Add(this.text.Length);
                // This last spaces entry goes with the end offset, not with a real word.
                spacesList.Add(isOnSpace);

                words = wordsList.ToArray();
                spaces = spacesList.ToArray();
            }

            #endregion //CreateWordsArray
            #endregion //Private Methods

            internal void SkipSpaces(ref int index)
            {
                // The loop is bounded by words.Length, not WordCount, so index can end at
                // WordCount; callers check for that before using it.
                while (index < words.Length && IsSpace(index))
                    index++;
            }

            #region IDisposable Members

            public void Dispose()
            {
                if (this.disposeFont && null != this.font)
                    this.font.Dispose();

                this.font = null;
            }

            #endregion

            #region GetWidth

            /// <summary>
            /// Both ends are inclusive, and an empty range (start &gt; end) gives 0.
            /// </summary>
            internal float GetWidth(int startIndex, int endIndex)
            {
                return ArrSum(this.Widths, startIndex, endIndex);
            }

            #endregion //GetWidth

            #region ArrSum

            internal static float ArrSum(float[] arr, int startIndex, int endIndex)
            {
                float sum = 0;

                while (startIndex <= endIndex)
                    sum += arr[startIndex++];

                return sum;
            }

            #endregion //ArrSum

            #region GetWord

            /// <summary>
            /// Finds the word that contains characterIndex; returns -1 for the end offset or any
            /// index outside the text.
            /// </summary>
            internal int GetWord(int characterIndex)
            {
                int[] words = this.Words;

                for (int i = 1; i < words.Length; i++)
                {
                    if (characterIndex >= words[i - 1] && characterIndex < words[i])
                        return i - 1;
                }

                return -1;
            }

            #endregion //GetWord
        }
        #endregion // TextLayoutInfo Struct
	}
}
