namespace Infragistics.Win.FormattedLinkLabel
{
    using System;
    using System.Drawing;
    using System.Windows.Forms;
    using System.Collections;
    using Infragistics.Win;


#region EditInfo
    /// <summary>
    /// Editing state for one formatted link editor: the caret and pivot, a caret-position cache
    /// over the parse tree, pending style, and mouse drag state. Positions count caret stops in
    /// document order, from 0 to MaxCaretPosition.
    /// </summary>
    internal class EditInfo
    {
        internal const int CARET_WIDTH = 1;

        #region fields ...
        // The parsed formatted text value.
        //
        private ParsedFormattedTextValue parsedValue;

        // The element which the caret is contained in.
        //
        private FormattedLinkEmbeddableUIElement embeddableElem;

        // Position of the caret.
        //
        private int caretPosition;

        // Position of the pivot point, oppasite of the caret position.
        //
        private int pivotPosition;

        // The calculated rectangle for the caret.
        //
        internal CaretUIElement caretElement;

        // Cache which stores caret info bout the nodes.
        //
        private NodeCaretInfoCache caretInfoCache;

        // Determines whether we're going to patch the editor element after every insert/remove operation.
        //
        private int verificationSuspended;

        // Current style settings.
        //
        private StyleInfo currStyleInfo;

        // If set to true, then the caret and selection rects need to be re-calculated.
        //
        private bool needsToRepositionCaret = true;

        // If set to true, the selection rects need to be re-calculated.
        //
        private bool needsToRecalcSelectionRects = true;

        /// <summary>
        /// Keeps track of the last selection.
        /// </summary>
        private Range lastSelection = Range.Empty;

        // Used when handling the mouse drag event.  Stores the mouse location at the time the mouse down occured.
        // Helps determine whether selection should occur.
        //
        private Point dragStartMouseLoc;

        // Determines whether selection should occur.
        //
        private bool dragSelectionStarted;

        // Determines whether the editor is in a dragging state.
        //
        private bool isDragging;
        #endregion
        #region ctor ...
        internal EditInfo(ParsedFormattedTextValue parsedValue, FormattedLinkEmbeddableUIElement embeddableElem)
        {
            // Both arguments are required. The cache is built against this value's root, so a
            // different value needs a new EditInfo.
            if (null == parsedValue || null == embeddableElem)
                throw new ArgumentNullException();

            this.embeddableElem = embeddableElem;
            this.parsedValue = parsedValue;
            this.caretInfoCache = new NodeCaretInfoCache(this.RootNode);
        }
        #endregion
        
        #region properties ...
        //
        // Readonly
        //
        internal NodeCaretInfoCache CaretInfoCache { get { return this.caretInfoCache; } }
        internal CaretUIElement CaretElement
        {
            get
            {
                // Created on first use and then reused. It is added to or removed from the
                // editor's children by PositionCaret.
                if (null == this.caretElement)
                {
                    this.caretElement = new CaretUIElement(this.EmbeddableElem);
                }

                return this.caretElement;
            }
        }
        internal FormattedTextUIElement FormattedTextElem { get { return this.EmbeddableElem.FormattedTextElem; } }
        internal ParsedFormattedTextValue Value { get { return this.parsedValue; } }
        internal LinkEditorInfo LinkEditorInfo { get { return this.embeddableElem.LinkEditorInfo; } }
        internal FormattedLinkEmbeddableUIElement EmbeddableElem { get { return this.embeddableElem; } }
        internal NodeRoot RootNode { get { return this.Value.RootNode; } }

        // Current caret position.
        public int CaretPosition
        {
            get { return this.caretPosition; }
            set
            {
                // bound the position, since the value the caller may pass may be out of the accepted range
                //
                int boundedCaretPosition = Math.Max(0, Math.Min(this.MaxCaretPosition, value));

                // Redraw work is scheduled only on a real change, so repeated sets to the same
                // value are cheap.
                if (this.caretPosition != boundedCaretPosition)
                {
                    this.caretPosition = boundedCaretPosition;
                    this.DirtyCaretPosition(true, true, true);
                }
            }
        }

        // Current pivot position (opposite of caret position).
        //
        public int PivotPosition
        {
            get { return this.pivotPosition; }
            set
            {
                // bound the position, since the value the caller may pass may be out of the accepted range
                //
                int boundedPivotPosition = Math.Max(0, Math.Min(this.MaxCaretPosition, value));

                if (this.pivotPosition != boundedPivotPosition)
                {
                    this.pivotPosition = boundedPivotPosition;
                    // Moving the pivot changes the selection but not the caret rect, so only the
                    // selection is dirtied.
                    this.DirtyCaretPosition(false, true, true);
                }
            }
        }

        // Requeist to verify current caret position and selection rects.  If the clean flag is true, then the editor
        // in in the process of patching itself after a getter was called.  If the flag is not set, the calculations
        // will happen, but the editor will not be re-drawn.
        //
        internal void DirtyCaretPosition(bool dirtyCaretPos, bool dirtySelection, bool verify)
        {
            if (dirtyCaretPos)
                this.needsToRepositionCaret = true;

            if (dirtySelection)
                this.needsToRecalcSelectionRects = true;

            if (verify)
                this.VerifyCaretAndSelection();
        }

        // Gets the current selection.  Returns the start position and size of the selection.  The size may be 0.
        //
        public Range CurrentSelection
        {
            get
            {
                // Pivot and caret can be in either order. The selection is normalized so that
                // Start is the smaller one. Example: pivot 7 with caret 3 gives Range(3,4).
                int min = this.PivotPosition;
                int max = this.CaretPosition;

                if (min > max)
                    this.Swap(ref min, ref max);

                if (min == max)
                    return Range.Empty;

                return new Range(min, max - min);
            }
        }

        // Supends/resumes the verification process.
        //
        internal void SuspendVerification()
        {
            // A nesting counter, so nested suspend/resume pairs stay balanced. Extra resumes stop
            // at 0.
            this.verificationSuspended++;
        }
        internal void ResumeVerification()
        {
            if (this.verificationSuspended > 0)
            {
                this.verificationSuspended--;
            }
        }
        internal bool VerificationSuspended
        {
            get { return this.verificationSuspended > 0; }
        }

        // Returns the caret start position of the specified node within the entire tree.
        //
        internal int GetNodeCaretStartPosition(NodeBase node)
        {
            return this.CaretInfoCache.GetCaretRange(node).Start;
        }
        #endregion
        #region methods ...
        #region delete ...
        // Deletes the section identified by the specified range.
        //
        public void Delete(Range range)
        {
            Hashtable nodes = this.CaretInfoCache.GetNodes(range, true);

            // Null means no node maps to the range, so an out-of-range or empty range does nothing
            // and leaves the caret where it is.
            if (nodes == null)
                return;

            foreach (DictionaryEntry entry in nodes)
            {
                NodeBase node = (NodeBase)entry.Key;
                // Each info is read before any removal runs, from a cache still built for the tree
                // as it was before the edit. Every range in this loop is therefore checked against
                // the same layout.
                NodeCaretInfo info = this.CaretInfoCache.GetNodeCaretInfo(node);
                Range deletionRange = (Range)entry.Value;

                if (deletionRange.Contains(info.TotalRangeRelative))
                {
                    // the prefix, caret, and postfix regions are completely deleted ...
                    // we can remove the node, which will also cull up any things hight in the tree that are left childless ...
                    node.Remove();
                }
                else
                {
                    // if any part of the prefix region has chars to delete, remove them ...
                    Range removalRange = Range.Intersect(deletionRange, info.PrefixRangeRelative);
                    if (!removalRange.IsEmpty)
                        node.RemovePrefixCaretPositions(removalRange);

                    removalRange = Range.Intersect(deletionRange, info.PostfixRangeRelative);
                    if (!removalRange.IsEmpty)
                        node.RemovePostfixCaretPositions(removalRange);
                }
            }

            // remove empty nodes ...
            //
            this.MinimizeParseTree();

            // requeist cache to be re-built ...
            //
            this.CaretInfoCache.DirtyCache();

            // since the parse tree has been shaken up, the caret element needs to be re-positioned ...
            this.DirtyElem();

            // This is set last so that bounding against MaxCaretPosition uses the rebuilt cache.
            this.SetCaretAndPivot(range.Start);
        }
        private void MinimizeParseTree()
        {
        }
        #endregion
        #region insert ...
        // Inserts text a the location specified by the caret position.
        //
        public void Insert(string text, StyleInfo style, bool advanceCaret)
        {
            int newCaretPos = this.InsertHelper(this.CaretPosition, text, style);
            if (advanceCaret && newCaretPos >= 0)
                this.SetCaretAndPivot(newCaretPos);
        }

        // The Argument NodeBase will be inserted as child of parent node before specified insertAfterNode
        // return: caret position after insert operation
        // 
        private int InsertNodeHelper(NodeBase parentNode, NodeBase insertAfterNode, string text, StyleInfo style)
        {
            if (text == null || text.Length == 0)
                return -1;

            NodeBase nodeToInsert = new NodeText(text);
            if (style != null)
            {
                NodeSpan span = new NodeSpan();
                span.Style = style.Clone();
                span.AddChildNode(nodeToInsert);
                nodeToInsert = span;
            }

            parentNode.InsertChildNode(insertAfterNode, nodeToInsert);

            // The cache is cleared before the new node's range is read, so the returned end
            // reflects the tree after the insert.
            this.DirtyElem();
            this.CaretInfoCache.DirtyCache();
            return this.CaretInfoCache.GetCaretRange(nodeToInsert).End;
        }

        private NodeBase GetInsertNode(int caretPosition)
        {
            int relativePosToInsertionPoint;
            return GetInsertNode(caretPosition, out relativePosToInsertionPoint);
        }

        /// <summary>
        /// Picks the node, and the offset inside it, where text typed at caretPosition should go.
        /// The node before the caret is preferred (position minus 1) so that typed text joins the
        /// preceding run. Example: in "&lt;b&gt;hello&lt;/b&gt;", inserting at the end extends
        /// hello and does not create a new empty bold element.
        /// </summary>
        private NodeBase GetInsertNode(int caretPosition, out int relativePos)
        {
            int tempCaretPos = caretPosition;

            // determine if the last node does not contain any child nodes ...
            // we have to account for something like "<b>hello</b>" where we want to insert at the end of hello
            // the root node has one child node, the bold node, making it seem like there are no child nodes ...
            // it would insert "<b>hello</b><b></b>", which is technically okay, but not very optimal ...
            // 
            NodeBase node = this.CaretInfoCache.GetNodeWithCaretPosition(ref tempCaretPos);
            // A position past the end of the document falls back to the deepest last node, and the
            // end position of that node is used.
            if (null == node)
            {
                node = this.CaretInfoCache.GetLastNode();
                Range range = this.CaretInfoCache.GetCaretRange(node);
                caretPosition = range.End;
                tempCaretPos = range.Length;
            }

            // A block that is empty, or has at most one position (its own prefix), takes the text
            // directly. The relative offset is its full length.
            if (node is NodeBlock && (false == node.HasChildNodes || this.CaretInfoCache.GetCaretPositionCount(node) <= 1))
            {
                relativePos = this.CaretInfoCache.GetCaretRange(node).Length;
                return node;
            }

            bool canDecrementPos = caretPosition > 0;

            // special case: the result node is actually at beginning of doc, and thus no node.
            if (0 == tempCaretPos && null != node.BlockNode && node == node.BlockNode.GetMinimum())
            {
                canDecrementPos = false;
            }

            tempCaretPos = (canDecrementPos) ? (caretPosition - 1) : caretPosition;
            // The node is assumed non-null here. A position beyond the tree at this point would
            // throw when its prefix count is read below.
            node = this.CaretInfoCache.GetNodeWithCaretPosition(ref tempCaretPos);

            // Example: if the step back lands on relative 4 of a node, the offset is 5, just after
            // that character. The result is capped at the node's own prefix plus postfix count. A
            // NodeText therefore takes its own characters as those counts.
            relativePos = Math.Min(node.PrefixCaretPositionCount + node.PostfixCaretPositionCount, ((canDecrementPos) ? (1 + tempCaretPos) : tempCaretPos));

            return node;
        }

        /// <summary>
        /// Returns the caret position after the inserted text, or -1 if nothing was inserted.
        /// Unstyled text is merged into the existing text node. Styled text is placed in a new
        /// span, splitting the text node first when the insertion point falls inside it.
        /// </summary>
        private int InsertHelper(int caretPosition, string text, StyleInfo style)
        {
            int newCaretPos = -1;

            if (null == text || text.Length == 0)
                return newCaretPos;

            // locate the insertion point ...
            int insertionPoint;
            NodeBase node = GetInsertNode(caretPosition, out insertionPoint);
            if (null == node)
                return newCaretPos;

            // if block node and either has no child nodes or has only 1 node, the 1 node being the prefix of the block node
            // then simply insert the text at the block.
            // otherwise, we have to take baths
            if (node is NodeBlock &&
                    (false == node.HasChildNodes || this.CaretInfoCache.GetCaretPositionCount(node) <= 1))
            {
                return InsertNodeHelper(node, null, text, style);
            }

            if (node is NodeText)
            {
                NodeText textNode = (NodeText)node;

                if (null == style)
                {
                    textNode.Insert(insertionPoint, text);

                    // The cache has to be dirtied before the node's start is read, or the old
                    // layout would be used. The returned position is the node start plus the
                    // offset just past the new text.
                    insertionPoint += text.Length;
                    this.CaretInfoCache.DirtyCache();
                    int tempNewCaretPos = GetNodeCaretStartPosition(textNode);
                    this.DirtyElem();
                    if (tempNewCaretPos < 0)
                        return -1;

                    return tempNewCaretPos + insertionPoint; // select the new text, position it at the end of it ...
                }
                else
                {
                    // At offset 0 no split is needed. The span goes in front of the text node,
                    // anchored on its previous sibling.
                    if (insertionPoint == 0)
                    {
                        return InsertNodeHelper(textNode.Parent, textNode.PrevSiblingNode, text, style);
                    }
                    else
                    {
                        // split the existing text node ...
                        textNode.Split(insertionPoint);

                        // add insert a span node that we'll insert the node into ...
                        // first node is the prefix node, 2nd is the node we've just created.
                        return InsertNodeHelper(textNode.Parent, textNode, text, style); ;
                    }
                }
            }
            else
            {
                return InsertNodeHelper(node.Parent, node, text, style);
            }
        }

        /// <summary>
        /// Splits each ancestor of descendantStartNode at the child on the path, going up until the
        /// direct child of subTree. The returned ancestor is the one that sits directly under
        /// subTree. This throws if subTree is not an ancestor.
        /// </summary>
        private NodeBase SplitSubTree(NodeBase subTree, NodeBase descendantStartNode)
        {
            NodeBase child = descendantStartNode;
            for (; child.Parent != subTree; child = child.Parent)
            {
                child.Parent.Split(child);
            }

            return child;
        }

        private NodeBase SplitUptoAncestorBlockNode(NodeBase node)
        {
            // A null block node yields null, which callers treat as a failed insert.
            NodeBlock blockNode = node.BlockNode; // if node is not descendant of block node, return null
            if (blockNode != null)
            {
                return SplitSubTree(blockNode, node);
            }

            return null;
        }

        /// <summary>
        /// Inserts a ready-made node after the node holding the caret. When retainParentNode is
        /// false, the surrounding formatting is split up to the block, so the new node does not
        /// inherit it.
        /// </summary>
        private int InsertHelper(int caretPosition, NodeBase valueToInsert, bool retainParentNode)
        {
            int newCaretPos = -1;

            if (null == valueToInsert)
                return newCaretPos;

            // locate the insertion point ...
            int insertionPoint;
            NodeBase node = GetInsertNode(caretPosition, out insertionPoint);
            if (null == node)
                return newCaretPos;

            if (node is NodeText)
            {
                NodeText textNode = (NodeText)node;

                // split the existing text node ...
                textNode.Split(insertionPoint);
            }

            // With retainParentNode set, the sibling anchor is the caret node's parent and not the
            // node itself.
            NodeBase nodeToInsertSiblingAfter = retainParentNode ? node.Parent : SplitUptoAncestorBlockNode(node);
            if (null == nodeToInsertSiblingAfter)
                return newCaretPos;

            nodeToInsertSiblingAfter.InsertSiblingNode(valueToInsert);

            this.DirtyElem();
            this.CaretInfoCache.DirtyCache();


            // The end of the deepest last node of the inserted value is taken as the caret
            // position after it.
            newCaretPos = this.CaretInfoCache.GetCaretRange(valueToInsert.GetMaximum()).End;
            return newCaretPos;
        }

        private int InsertHelper(NodeBase insertAfterNode, NodeBase valueToInsert, bool inheritNodes)
        {
            int newCaretPos = -1;

            if (null == valueToInsert || null == insertAfterNode)
                return newCaretPos;

            // The split runs up to the block ancestor, so the inserted node sits outside any
            // inline formatting around insertAfterNode. A node with no block ancestor would yield
            // null here.
            if (!inheritNodes) // If node to insert does not inherit node from node to be inserted after, then perform a split up until block parent node
            {
                insertAfterNode = SplitUptoAncestorBlockNode(insertAfterNode);
            }

            insertAfterNode.InsertSiblingNode(valueToInsert);
            this.CaretInfoCache.DirtyCache();

            newCaretPos = this.CaretInfoCache.GetCaretRange(valueToInsert.GetMaximum()).End;
            this.DirtyElem();

            return newCaretPos;
        }
        #endregion

        #region delete/insert/cut/copy/paste ...
        // Deletes the current selection.  If there is no selection, then a single char is deleted ...
        //
        public void Delete()
        {
            Range range = this.CurrentSelection;

            // we have a range selected, delete all of the chars contained within it ...
            //
            if (false == range.IsEmpty)
            {
                this.Delete(range);
                return;
            }

            int tempCaretPos = this.CaretPosition;

            // node containing caret pos ...
            //
            NodeBase containerNode = this.caretInfoCache.GetNodeWithCaretPosition(ref tempCaretPos);
        }

        public bool HasSelection { get { return PivotPosition != CaretPosition; } }

        // Inserts the contents of the clipboard.
        //
        public void Paste()
        {
            // A null data object from the clipboard would throw on the next line.
            IDataObject data = Clipboard.GetDataObject();

            if (data.GetDataPresent(typeof(string)))
            {
                object strObj = data.GetData(typeof(String));
                string str = strObj != null ? strObj.ToString() : String.Empty;

                // Any selection is removed first, so the pasted text replaces it and goes in at
                // the collapsed caret.
                if (this.HasSelection)
                {
                    Delete(); // delete current selection ...
                }

                Insert(str, null, true);
            }
        }
        #endregion
        #region utils ...
        private void Swap(ref int x, ref int y)
        {
            int t = x; x = y; y = t;
        }
        #endregion
        #endregion
        #region navigation ...

        // Returns the largest valid caret position.
        internal int MaxCaretPosition
        {
            get
            {
                // The document has caret-position-count minus 1 as its last index. A tree with no
                // positions gives -1, and the setters then clamp to 0.
                return (caretInfoCache.GetCaretPositionCount(this.RootNode) - 1);
            }
        }

        internal bool CanNavigateLeft() { return this.CaretPosition > 0; }
        internal bool CanNavigateRight() { return this.CaretPosition < this.MaxCaretPosition; }
        internal bool CanNavigateUp(PositionElementsCache cache) { return NavigateUpDownHelper(true, false, cache, false); }
        internal bool CanNavigateDown(PositionElementsCache cache) { return NavigateUpDownHelper(false, false, cache, false); }

        internal void SetPivot() { this.PivotPosition = this.CaretPosition; }

        internal bool NavigateLeft(bool setPivot) { SetCaretPosHelper(CaretPosition - 1, setPivot); return true; }
        internal bool NavigateRight(bool setPivot) { SetCaretPosHelper(1 + CaretPosition, setPivot); return true; }
        internal bool NavigateDown(bool setPivot, PositionElementsCache cache) { return NavigateUpDownHelper(false, setPivot, cache, true); }
        internal bool NavigateUp(bool setPivot, PositionElementsCache cache) { return NavigateUpDownHelper(true, setPivot, cache, true); }

        // Up/Down helper.
        //
        internal bool NavigateUpDownHelper(bool up, bool setPivot, PositionElementsCache cache, bool actuallyPerformOperation)
        {
            // Algorithm for UP/DOWN:
            //
            //  1) Find all the TextUIElements that do not vertically intersect with the displayed rect of the current caret UIElement.
            //  2) From these text elements find the top element (in case of Up) or the bottom element (in case of Down).
            //  3) Find all the text elements that vertically intersect with the top/bottom element.
            //  4) Of these elements, find the element that is closest in the direction (left/right) of the mouse click point.
            //  5) Using the text element set the caret position.
            //

            Rectangle caretRect = this.CaretElement.Rect;
            // With an empty caret rect there is no reference line, so no move is reported.
            if (caretRect.IsEmpty)
                return false; // return if caret is not within the editor ... this code will fail since there is no tree from which to get text elements

            IEnumerable filtered = this.FormattedTextElem.ChildElements;
            filtered = new FormattedTextUtils.MeetsCriteriaEnumerable(filtered, new FormattedTextUtils.MeetsCriteriaComplement(new FilterVerticallyIntersectingElements(caretRect)));

            Point referencePoint = new Point(caretRect.X, (up) ? caretRect.Top : caretRect.Bottom);
            SectionUIElement candidateElem = GetClosestSectionElem(filtered, referencePoint, up ? FilterElementsBasedOnDirection.Direction.Above : FilterElementsBasedOnDirection.Direction.Below);
            if (null != candidateElem)
            {
                int position = candidateElem.GetCaretPositionFromPoint(cache, referencePoint);
                if (position >= 0)
                {
                    if (actuallyPerformOperation)
                        this.SetCaretPosHelper(position, setPivot);

                    return true;
                }
            }

            return false;
        }

        // Moves the caret to the begining of the current line.
        //
        internal bool NavigateLineBegin(bool setPivot, PositionElementsCache cache) { return NavigateLineBeginEnd(true, setPivot, cache); }

        // Moves the caret to the end of the current line.
        //
        internal bool NavigateLineEnd(bool setPivot, PositionElementsCache cache) { return NavigateLineBeginEnd(false, setPivot, cache); }

        /// <summary>
        /// Moves to the start or end of the leftmost or rightmost section on the caret's visual
        /// line. Section caret ranges are node-relative and are shifted by the node's start before
        /// use.
        /// </summary>
        internal bool NavigateLineBeginEnd(bool begin, bool setPivot, PositionElementsCache cache)
        {
            SectionUIElement elementWithCaret = GetElementContainingCaretPosition(this.CaretPosition);
            // A caret sitting right after the last character of a section may match no section, so
            // the sections on the caret's row are used in its place.
            if (null == elementWithCaret) // find the element which contains the caret ... caret may be at the end of a sequence, in which case no element will contain the caret ...
            {
                IEnumerable rawChildElements = new FormattedTextUtils.MeetsCriteriaEnumerable(this.FormattedTextElem.ChildElements, new FilterVerticallyIntersectingElements(this.CaretElement.Rect));
                elementWithCaret = (SectionUIElement)FormattedTextUtils.GetFirstItem(rawChildElements);
            }

            if (null != elementWithCaret)
            {
                IEnumerable rawChildElements = this.FormattedTextElem.ChildElements;
                rawChildElements = new FormattedTextUtils.MeetsCriteriaEnumerable(rawChildElements, new FilterVerticallyIntersectingElements(elementWithCaret.Rect));
                SectionUIElement candidateElem = begin ?
                    (SectionUIElement)FormattedTextUtils.GetMinimum(rawChildElements, new ElementLocationComparer(ElementLocationComparer.CompareType.Left)) :
                    (SectionUIElement)FormattedTextUtils.GetMaximum(rawChildElements, new ElementLocationComparer(ElementLocationComparer.CompareType.Right));
                if (null != candidateElem) // If left/right-most element is found, then use this left/right-most element in place of caret-containing element.
                {
                    elementWithCaret = candidateElem;
                }

                Range range = elementWithCaret.CaretRange;

                if (false == range.IsEmpty)
                {
                    range.Offset(this.GetNodeCaretStartPosition(elementWithCaret.Node));
                    this.SetCaretPosHelper(begin ? range.Start : range.End, setPivot);
                    return true;
                }
            }

            return false;
        }

        // Moves the caret to the begining of the current word.
        //
        internal bool NavigateWordLeft(bool setPivot, PositionElementsCache cache) { return NavigateWordLeftRight(true, setPivot, cache); }

        // Moves the caret to the end of the current word.
        //
        internal bool NavigateWordRight(bool setPivot, PositionElementsCache cache) { return NavigateWordLeftRight(false, setPivot, cache); }

        // Moves the caret to the left or right of the current word.
        //
        internal bool NavigateWordLeftRight(bool left, bool setPivot, PositionElementsCache cache)
        {
            int currCaretPos = this.CaretPosition;
            int maxCaretPos = this.MaxCaretPosition;

            int position = currCaretPos;

            int wordCaretPos = -1;
            int variance = left ? -1 : 1;
            for (; position >= 0 && position <= maxCaretPos; position += variance)
            {
                int tempCaretPos = position;

                NodeBase node = this.CaretInfoCache.GetNodeWithCaretPosition(ref tempCaretPos);
                Range nodeRange = this.CaretInfoCache.GetCaretRange(node);

                if (node is NodeText)
                {
                    NodeText textNode = (NodeText)node;
                    int newWordCaretPos = textNode.GetWhiteSpaceCaretPosition(tempCaretPos, left);

                    if (newWordCaretPos >= 0)
                    {
                        // GetWhiteSpaceCaretPosition returns a node-relative value, so the node
                        // start is added to make it absolute.
                        newWordCaretPos += nodeRange.Start;
                        if (newWordCaretPos == currCaretPos ||
                            (left && newWordCaretPos == currCaretPos - 1) ||
                            (wordCaretPos >= 0 && newWordCaretPos == wordCaretPos + variance))
                        {
                            // only update the wordCaretPos if:
                            // 1) it is equal to the current position
                            // 2) or it is equal to the current position - 1
                            // 3) or wordCaretPos < 0                
                            //
                            wordCaretPos = newWordCaretPos;
                            continue;
                        }
                        else
                        {
                            // since we've already found a position, break out of loop ...
                            //
                            position = 1 + newWordCaretPos;
                            break;
                        }
                    }
                }

                // For leaf nodes, the scan skips straight to the node's first or last position,
                // since the whitespace check already covered the whole node.
                if (false == node.HasChildNodes)
                {
                    position = left ? Math.Min(position, nodeRange.Start) : Math.Max(position, nodeRange.End - 1);
                }
            }

            position = Math.Max(0, Math.Min(position, maxCaretPos));
            this.SetCaretPosHelper(position, setPivot);
            return true;
        }

        // Sets the caret/pivot position based on the setPivot flag ...
        //
        internal void SetCaretPosHelper(int caretPos, bool setPivot)
        {
            this.CaretPosition = caretPos;

            if (setPivot)
                this.SetPivot();
        }

        /// <summary>
        /// Sets all position information (caret and pivot) to the specified position.  Used for just making verification 
        /// suspension a little less painful.
        /// </summary>
        /// <returns></returns>
        internal void SetCaretAndPivot(int position)
        {
            this.SetCaretPosHelper(position, true);
        }
        #endregion
        #region state ...
        // Returns the current state of the editor.  This method is useful for applications which provide toolbar buttons
        // to determine which buttons to enable/disable/hilite.
        //
        internal FormattedLinkEditorState CurrentState
        {
            get
            {
                FormattedLinkEditorState state = FormattedLinkEditorState.None;

                PositionElementsCache cache = this.CreatePositionElementsCache();
                try
                {
                    if (this.CanNavigateDown(cache))
                        state |= FormattedLinkEditorState.CanNavigateDown;

                    if (this.CanNavigateUp(cache))
                        state |= FormattedLinkEditorState.CanNavigateUp;

                    if (this.CanNavigateLeft())
                        state |= FormattedLinkEditorState.CanNavigateLeft;

                    if (this.CanNavigateRight())
                        state |= FormattedLinkEditorState.CanNavigateRight;

                    if (this.HasSelection)
                        state |= FormattedLinkEditorState.Selected;
                }
                finally { cache.Dispose(); }

                return state;
            }
        }
        #endregion
        #region selection ...
        // Returns true if the specified rects share vertical space.
        //
        internal static bool IntersectsVertically(Rectangle a, Rectangle b)
        {
            Range rangeA = new Range(a.Y, a.Height);
            Range rangeB = new Range(b.Y, b.Height);
            return rangeA.IntersectsWith(rangeB);
        }
        internal static bool IntersectsVertically(Rectangle a, Point p)
        {
            return p.Y >= a.Y && p.Y < a.Bottom;
        }

        /// <summary>
        /// Pre-order walk, parent before children. PositionCaret and the lookups above depend on
        /// this document order.
        /// </summary>
        private void GetTrivialDescendants(UIElement elem, ArrayList list)
        {
            list.Add(elem);
            if (elem.HasChildElements)
            {
                foreach (UIElement child in elem.ChildElements)
                {
                    GetTrivialDescendants(child, list);
                }
            }
        }

        private IEnumerable GetTrivialDescendants(UIElement elem)
        {
            ArrayList result = new ArrayList();
            GetTrivialDescendants(elem, result);
            return result;
        }

        /// <summary>
        /// Finds the element which contains the caret position ...
        /// </summary>
        /// <param name="caretPosition"></param>
        /// <returns></returns>
        private SectionUIElement GetElementContainingCaretPosition(int caretPosition)
        {
            // Returns the first section whose absolute caret range contains the position, or ends
            // at it. A caret at a boundary therefore matches the earlier section.
            foreach (UIElement candidate1 in GetTrivialDescendants(this.EmbeddableElem))
            {
                SectionUIElement candidate2 = candidate1 as SectionUIElement;
                if (candidate2 != null)
                {
                    Range candidateRange = candidate2.CaretRange;
                    if (!candidateRange.IsEmpty)
                    {
                        candidateRange.Offset(this.GetNodeCaretStartPosition(candidate2.Node));

                        if (candidateRange.Contains(caretPosition) || (caretPosition == candidateRange.End))
                        {
                            return candidate2;
                        }
                    }
                }
            }

            return null;
        }

        internal Range GetLineRange(int caretPosition)
        {
            SectionUIElement caretElem = GetElementContainingCaretPosition(caretPosition);
            if (null == caretElem)
            {
                return Range.Empty;
            }

            // Unions the caret ranges of all sections sharing rows with the caret's
            // section. Each range is offset by its node start. Returns Empty when no range or a
            // zero-length union is found.
            int minCaretPos = -1, maxCaretPos = -1;

            foreach (UIElement elem1 in GetTrivialDescendants(this.EmbeddableElem))
            {
                SectionUIElement elem2 = elem1 as SectionUIElement;
                if (null != elem2 && IntersectsVertically(elem2.Rect, caretElem.Rect))
                {
                    Range sequenceRange = elem2.CaretRange;
                    sequenceRange.Offset(this.GetNodeCaretStartPosition(elem2.Node));
                    if (!sequenceRange.IsEmpty)
                    {
                        if (-1 == minCaretPos)
                        {
                            minCaretPos = sequenceRange.Start;
                            maxCaretPos = sequenceRange.End;
                        }
                        else
                        {
                            minCaretPos = Math.Min(minCaretPos, sequenceRange.Start);
                            maxCaretPos = Math.Max(maxCaretPos, sequenceRange.End);
                        }
                    }
                }
            }

            if (-1 != minCaretPos)
            {
                int length = maxCaretPos - minCaretPos;
                if (length != 0)
                {
                    return new Range(minCaretPos, length);
                }
            }

            return Range.Empty;
        }

        // Mouse handling ...
        //
        internal void OnDragStart(Point mouseLoc)
        {
            this.dragStartMouseLoc = mouseLoc;

            int position = this.GetCaretPositionFromPoint(mouseLoc);
            // The caret moves on mouse down. Without Shift the pivot follows, so a plain click
            // collapses the selection and a Shift click extends it.
            this.CaretPosition = position;

            if ((Keys.Shift) != (Control.ModifierKeys & Keys.Shift))
                this.SetPivot();

            this.isDragging = true;
        }
        internal void OnDragMove(Point mouseLoc)
        {
            if (this.isDragging)
            {
                // if the mouse has moved, consider this a selection
                //
                if (false == this.dragSelectionStarted)
                {
                    int diffx = mouseLoc.X - this.dragStartMouseLoc.X;
                    int diffy = mouseLoc.Y - this.dragStartMouseLoc.Y;
                    // A movement threshold on the squared distance: more than 2 pixels (dx²+dy² >
                    // 4) is needed before dragging selects. This stops a slight jitter on a click
                    // from selecting text.
                    this.dragSelectionStarted = (diffx * diffx + diffy * diffy) > 4;
                }

                if (this.dragSelectionStarted)
                {
                    int position = this.GetCaretPositionFromPoint(mouseLoc);


                    this.CaretPosition = position;
                }
            }
        }
        internal void OnDragEnd(Point mouseLoc)
        {
            if (this.isDragging)
            {
                this.dragSelectionStarted = false;
                this.isDragging = false;

                // The final position is applied even if the movement threshold was never crossed,
                // so release moves the caret to the release point.
                int position = this.GetCaretPositionFromPoint(mouseLoc);

                this.CaretPosition = position;
            }
        }

        internal bool IsDragging { get { return this.isDragging; } }

        internal PositionElementsCache CreatePositionElementsCache()
        {
            return new PositionElementsCache(this);
        }

        internal int GetCaretPositionFromPoint(Point location)
        {
            PositionElementsCache cache = this.CreatePositionElementsCache();
            try
            {
                int position = this.FormattedTextElem.GetCaretPositionFromPoint(cache, location);
                // A point outside every section maps to the document start.
                if (position < 0)
                    position = 0;

                return position;
            }
            finally { cache.Dispose(); }
        }
        #endregion
        #region perform action ...

        // Performs the specified action.  The 'shift' argument indicates whether the shift key was held down.  The 'control' argument
        // indicates whether the control key was held down.  This is the one and only public method used to perform actions on the
        // editor.  Returns true if the caret position is dirtied, so the editor can be redrawn.
        //
        internal bool PerformAction(FormattedLinkEditorAction actionCode, bool shift, bool control)
        {
            bool dirtyElem = false;
            bool dirtyCaretPosition = false;
            // Shift held means extend the selection, so the navigation calls below receive !shift
            // as setPivot.
            bool clearFont = shift;
            bool clearCurrStyleInfo = true;

            PositionElementsCache cache = this.CreatePositionElementsCache();

            this.SuspendVerification();
            try
            {
                switch (actionCode)
                {
                    case FormattedLinkEditorAction.Backspace:
                        {
                            if (this.HasSelection)
                            {
                                this.Delete();
                            }
                            else
                            {
                                // The style is captured before the character goes. If the delete
                                // changes the resolved style, the old style is kept pending, so
                                // the next typed character continues it.
                                StyleInfo styleInfoBefore = this.ResolveCurrStyleInfo(false);

                                if (this.NavigateLeft(false))
                                {
                                    this.Delete();
                                }

                                StyleInfo styleInfoAfter = this.ResolveCurrStyleInfo(false);

                                if (false == styleInfoBefore.Equals(styleInfoAfter))
                                {
                                    this.currStyleInfo = styleInfoBefore;
                                    clearCurrStyleInfo = false;
                                }
                            }
                        }
                        break;
                    case FormattedLinkEditorAction.Delete:
                        {
                            if (this.HasSelection)
                            {
                                this.Delete();
                            }
                            else if (this.NavigateRight(false))
                            {
                                this.Delete();
                            }
                        }
                        break;
                    case FormattedLinkEditorAction.InsertLineBreak:
                        {
                            // can't actually insert a line break into the middle of the text
                            // element, since it will be replaced with a space (makes no sense)
                            // and the parsed tree will not be consistent ...
                            // so the line break is added to the end of the tree
                            //
                            this.RootNode.AddChildNode(new NodeBreakLine());
                            this.CaretInfoCache.DirtyCache();
                            dirtyElem = true;
                        }
                        break;
                    case FormattedLinkEditorAction.ToggleBold:
                    case FormattedLinkEditorAction.ToggleItalics:
                    case FormattedLinkEditorAction.ToggleUnderline:
                        {
                            // get the current style info ...
                            // if we have a selection, we'll be basing the new style from the style of the selection ...
                            //
                            StyleInfo currentStyle = ResolveCurrStyleInfo();
                            // The toggle is based on the resolved style, but any pending style is
                            // kept, so toggles made before typing combine. Example: bold then
                            // italic gives both.
                            StyleInfo styleToApply = (this.currStyleInfo != null) ? this.currStyleInfo : new StyleInfo();

                            if (FormattedLinkEditorAction.ToggleBold == actionCode)
                            {
                                styleToApply.appData.FontData.Bold = (DefaultableBoolean.True == currentStyle.appData.FontData.Bold) ? DefaultableBoolean.False : DefaultableBoolean.True;
                            }
                            else if (FormattedLinkEditorAction.ToggleItalics == actionCode)
                            {
                                styleToApply.appData.FontData.Italic = (DefaultableBoolean.True == currentStyle.appData.FontData.Italic) ? DefaultableBoolean.False : DefaultableBoolean.True;
                            }
                            else if (FormattedLinkEditorAction.ToggleUnderline == actionCode)
                            {
                                styleToApply.appData.FontData.Underline = (DefaultableBoolean.True == currentStyle.appData.FontData.Underline) ? DefaultableBoolean.False : DefaultableBoolean.True;
                            }

                            this.currStyleInfo = styleToApply;
                            // Toggled styles stay pending across the action, so the next typed
                            // character uses them.
                            clearCurrStyleInfo = false;

                            if (this.HasSelection)
                            {
                                this.ApplyStyle(CurrentSelection, this.currStyleInfo);
                            }
                        }
                        break;
                    case FormattedLinkEditorAction.DocumentBegin:
                        this.SetCaretPosHelper(0, !clearFont);
                        break;
                    case FormattedLinkEditorAction.DocumentEnd:
                        this.SetCaretPosHelper(this.MaxCaretPosition, !clearFont);
                        break;
                    case FormattedLinkEditorAction.Down:
                        this.NavigateDown(!clearFont, cache);
                        break;
                    case FormattedLinkEditorAction.Left:
                        this.NavigateLeft(!clearFont);
                        break;
                    case FormattedLinkEditorAction.Right:
                        this.NavigateRight(!clearFont);
                        break;
                    case FormattedLinkEditorAction.Up:
                        this.NavigateUp(!clearFont, cache);
                        break;
                    case FormattedLinkEditorAction.WordLeft:
                        this.NavigateWordLeft(!clearFont, cache);
                        break;
                    case FormattedLinkEditorAction.WordRight:
                        this.NavigateWordRight(!clearFont, cache);
                        break;
                    case FormattedLinkEditorAction.LineBegin:
                        this.NavigateLineBegin(!clearFont, cache);
                        break;
                    case FormattedLinkEditorAction.LineEnd:
                        this.NavigateLineEnd(!clearFont, cache);
                        break;
                }
            }
            finally
            {
                // Resumed in finally, so a throwing action cannot leave verification suspended for
                // good.
                this.ResumeVerification();
                cache.Dispose();
            }

            if (dirtyElem)
                this.DirtyElem();
            else
            {
                if (dirtyCaretPosition)
                    this.EmbeddableElem.Invalidate();

                // This runs after resume, and any caret or pivot change made during the action is
                // applied here.
                this.VerifyCaretAndSelection();
            }

            if (clearCurrStyleInfo)
                this.currStyleInfo = null;

            return true;
        }
        #endregion
        #region verify dirty states ...
        // Positions the caret/selection rects, if scheduled for a refresh.
        //
        internal void VerifyCaretAndSelection()
        {
            // bail if not allowed ...
            //
            if (this.VerificationSuspended)
                return;

            // can't operate on an element if it's child elements are dirty ...
            if (this.EmbeddableElem.ChildElementsDirty)
                return;

            if (this.needsToRepositionCaret || this.needsToRecalcSelectionRects)
                this.PositionCaret();
        }
        internal void DirtyElem()
        {
            this.EmbeddableElem.DirtyChildElements();
        }
        internal void Invalidate()
        {
            this.EmbeddableElem.Invalidate();
        }
        #endregion
        #region context ...
        // Utility methods.
        //

        internal EmbeddableEditorOwnerBase Owner { get { return this.LinkEditorInfo.Owner; } }
        internal object OwnerContext { get { return this.LinkEditorInfo.OwnerContext; } }
        internal bool ReadOnly { get { return this.Owner.IsReadOnly(this.OwnerContext); } }
        internal FormattedLinkEditor Editor { get { return this.LinkEditorInfo.Editor; } }

        internal StyleInfo CurrStyleInfo
        {
            get { return this.currStyleInfo; }
            set { this.currStyleInfo = value; }
        }

        internal void ClearCurrStyleInfo()
        {
            this.currStyleInfo = null;
        }

        internal StyleInfo ResolveCurrStyleInfo() { return ResolveCurrStyleInfo(true); }

        /// <summary>
        /// Starts from a clone of the pending style when asked, otherwise a fresh style. Appearance
        /// is filled in only for settings the start style leaves at default. With a selection, the
        /// common ancestor of the caret and pivot nodes is used, so only formatting shared by both
        /// ends applies.
        /// </summary>
        internal StyleInfo ResolveCurrStyleInfo(bool considerCurrStyle)
        {
            StyleInfo result = (considerCurrStyle && this.currStyleInfo != null) ? this.currStyleInfo.Clone() : new StyleInfo();

            NodeBase insertNode = this.GetInsertNode(this.CaretPosition);
            NodeBase pivotInsertNode = (this.CaretPosition != this.PivotPosition) ? this.GetInsertNode(this.PivotPosition) : null;

            NodeBase nodeToResolveFrom = (insertNode != null && pivotInsertNode != null) ? NodeBase.GetCommonAncestor(insertNode, pivotInsertNode) :
                (insertNode != null) ? insertNode : pivotInsertNode;

            if (nodeToResolveFrom != null)
            {
                ResolveAppearanceContext context = new ResolveAppearanceContext(this.FormattedTextElem.LinkLabelOwner);
                // Settings already present on the start style are masked out, so resolving from
                // the tree does not overwrite them.
                context.flags = context.flags & ~result.appData.NonDefaultSettings;

                nodeToResolveFrom.ResolveAppearance(ref result.appData, ref context);
            }
            return result;
        }
        #endregion
        #region change appearance ...
        // creates new spans for selected nodes, deletes/modifies original nodes
        internal void ApplyStyle(Range range, StyleInfo style)
        {
            // GetNodes returns null when no node maps to the range, and the foreach below then
            // throws.
            Hashtable nodes = this.CaretInfoCache.GetNodes(range, true);

            foreach (DictionaryEntry entry in nodes)
            {
                NodeBase node = (NodeBase)entry.Key;
                Range selectionRange = (Range)entry.Value;
                NodeCaretInfo nodeCaretInfo = this.CaretInfoCache.GetNodeCaretInfo(node);

                if (selectionRange.Contains(nodeCaretInfo.TotalRangeRelative))
                {
                    node.InsertParentLevelNode(new NodeSpan(style.Clone()));
                }
                else if (node is NodeText)
                {
                    NodeText text = (NodeText)node;

                    // After the split, the selected piece is this node when the selection starts
                    // at 0, and its next sibling otherwise.
                    text.Split(selectionRange.Start, selectionRange.Length);

                    if (selectionRange.Start == 0)
                    {
                        text.InsertParentLevelNode(new NodeSpan(style.Clone()));
                    }
                    else if (text.NextSiblingNode != null)
                    {
                        text.NextSiblingNode.InsertParentLevelNode(new NodeSpan(style.Clone()));
                    }
                }
            }

            this.CaretInfoCache.DirtyCache();
            MinimizeParseTree();
            DirtyElem();
        }
        #endregion
        #region char input handling

        // Inserts the specified chars into the editor.
        internal bool InternalProcessChar(char c)
        {
            if (this.HasSelection)
            {
                this.Delete();
            }

            this.Insert("" + c, this.currStyleInfo, true);

            this.ClearCurrStyleInfo();

            return true;
        }

        internal bool ProcessKeyPress(KeyPressEventArgs e)
        {
            if (this.ReadOnly)
                return false;

            // we're ignoring crtl chars
            if (Char.GetUnicodeCategory(e.KeyChar) == System.Globalization.UnicodeCategory.Control)
                return false;

            bool valueChanged = this.InternalProcessChar(e.KeyChar);
            if (valueChanged)
                this.OnValueChanged();

            return true; // we handle all possible keystrokes
        }

        // Raises the value changed event.
        //
        internal void OnValueChanged()
        {
            this.Editor.RaiseValueChangedEvent();
        }

        #endregion
        #region misc utils ...

        internal static SectionUIElement GetClosestSectionElemToLeft(IEnumerable elems, Point location)
        {
            return GetClosestSectionElem(elems, location, FilterElementsBasedOnDirection.Direction.Left);
        }
        internal static SectionUIElement GetClosestSectionElemToRight(IEnumerable elems, Point location)
        {
            return GetClosestSectionElem(elems, location, FilterElementsBasedOnDirection.Direction.Right);
        }
        internal static SectionUIElement GetClosestSectionElemAbove(IEnumerable elems, Point location)
        {
            return GetClosestSectionElem(elems, location, FilterElementsBasedOnDirection.Direction.Above);
        }
        internal static SectionUIElement GetClosestSectionElemBelow(IEnumerable elems, Point location)
        {
            return GetClosestSectionElem(elems, location, FilterElementsBasedOnDirection.Direction.Below);
        }

        // The location is used to determine distance of a section elem to the specified point.  The supplied directional
        // information is merely to filter out sections that are not completely above, below, to the left/right of the specified
        // point.
        private static SectionUIElement GetClosestSectionElem(IEnumerable elems, Point location, FilterElementsBasedOnDirection.Direction direction)
        {
            // all are potentials, but must all head in the correct direction ...
            FormattedTextUtils.IMeetsCriteria filter1 = new FormattedTextUtils.MeetsCriteriaChain(new FilterSectionElements(), new FilterElementsBasedOnDirection(location, direction), false);
            elems = new FormattedTextUtils.MeetsCriteriaEnumerable(elems, filter1);

            SectionUIElement elem = null;

            IEnumerable filter2 = null;
            // For left and right, the row is the one through the point itself. No row step is
            // taken.
            if (FilterElementsBasedOnDirection.Direction.Left == direction || FilterElementsBasedOnDirection.Direction.Right == direction)
            {
                filter2 = new FormattedTextUtils.MeetsCriteriaEnumerable(elems, new FilterVerticallyIntersectingElements(location));
            }
            else if (FilterElementsBasedOnDirection.Direction.Above == direction || FilterElementsBasedOnDirection.Direction.Below == direction)
            {
                if (FilterElementsBasedOnDirection.Direction.Below == direction)
                {
                    elem = (SectionUIElement)FormattedTextUtils.GetMinimum(elems, new ElementLocationComparer(ElementLocationComparer.CompareType.Top));
                }
                else if (FilterElementsBasedOnDirection.Direction.Above == direction)
                {
                    elem = (SectionUIElement)FormattedTextUtils.GetMaximum(elems, new ElementLocationComparer(ElementLocationComparer.CompareType.Bottom));
                }

                if (null == elem)
                    return null;

                filter2 = new FormattedTextUtils.MeetsCriteriaEnumerable(elems, new FilterVerticallyIntersectingElements(elem.Rect));
            }

            IEnumerable filter3 = new FormattedTextUtils.MeetsCriteriaEnumerable(filter2, new FilterElementsBasedOnDirection(location, FilterElementsBasedOnDirection.Direction.Left));
            elem = (SectionUIElement)FormattedTextUtils.GetMaximum(filter3, new ElementLocationComparer(ElementLocationComparer.CompareType.Right));

            if (null != elem)
                return elem;

            // nothing lies to the left of the location, so take the left-most element.
            //
            elem = (SectionUIElement)FormattedTextUtils.GetMinimum(filter2, new ElementLocationComparer(ElementLocationComparer.CompareType.Left));
            return elem;
        }
        #endregion
        #region region PositionCaret
        internal void PositionCaret() { PositionCaret(false); }
        internal void PositionCaret(bool fromAfterPositionChildElements)
        {
            PositionElementsCache cache = this.CreatePositionElementsCache();


            try
            {
                this.PositionCaret(cache, fromAfterPositionChildElements);
            }
            finally
            {
                cache.Dispose();
            }
        }
        /// <summary>
        /// Walks the section elements in order, using the first one that yields a caret rect for
        /// the position. Every section gets its edit info initialized, even after a match. When
        /// none matches, it falls back to the document start or to just past the last section.
        /// </summary>
        private void PositionCaret(PositionElementsCache cache, bool fromAfterPositionChildElements)
        {
            FormattedLinkEmbeddableUIElement editorElem = this.EmbeddableElem;

            Range selection = this.CurrentSelection;
            int caretPosition = this.CaretPosition;

            Rectangle caretRect = Rectangle.Empty;

            SectionUIElement lastSectionElem = null;

            foreach (UIElement elem in GetTrivialDescendants(editorElem))
            {
                SectionUIElement sectionElem = elem as SectionUIElement;
                NodeBase node = (null != sectionElem) ? sectionElem.Node : null;

                if (null != sectionElem && null != node)
                {
                    sectionElem.InitializeEditInfo(cache);

                    lastSectionElem = sectionElem;

                    if (caretRect.IsEmpty)
                    {
                        Range subRange = this.caretInfoCache.GetCaretRange(node);
                        // Section caret rects are relative to the node and to the element, so the
                        // node start is subtracted and the element location is added.
                        Rectangle pos = sectionElem.GetCaretRect(cache, caretPosition - subRange.Start);
                        if (false == pos.IsEmpty)
                        {
                            pos.Offset(sectionElem.Rect.Location);
                            caretRect = pos;
                        }
                    }
                }
            }

            // initially, we will self to insert at caret pos 0 ... with embedded elements,
            // we can't be sure that a caret element can be fixed there ...
            // requeist a new hight increment ...
            //
            if (caretRect.IsEmpty)
            {
                // Position 0 in an empty or embedded-only document has no section to measure. The
                // caret is placed 2 pixels into the text area, with the font height of the last
                // node.
                if (0 == caretPosition)
                {
                    caretRect = this.FormattedTextElem.Rect;
                    caretRect.X += 2;
                    caretRect.Y += 2;
                    caretRect.Width = EditInfo.CARET_WIDTH;
                    caretRect.Height = cache.GetFontHeight(this.RootNode.GetMaximum());
                }
                else if (null != lastSectionElem)
                {
                    caretRect = lastSectionElem.Rect;
                    caretRect.X = caretRect.Right + 2; // add +2 for margins ...
                    caretRect.Width = EditInfo.CARET_WIDTH;
                }
            }

            // we use the old rect to invalidate ... should we fail to make a new caret rect, then we need to re-draw the old content ...
            if (false == fromAfterPositionChildElements)
                this.CaretElement.Invalidate();

            if (false == caretRect.IsEmpty)
            {
                // Set the size and position/position of the caret ...
                //
                this.CaretElement.Rect = caretRect;
                if (false == fromAfterPositionChildElements)
                    this.CaretElement.Invalidate();

                // The caret is kept among the editor's children only while it has a rect.
                // Otherwise it is removed so nothing is drawn.
                editorElem.ChildElements.Add(this.CaretElement);
            }
            else
            {
                editorElem.ChildElements.Remove(this.CaretElement);
            }

            // only re-draw if the selection has actually changed.  If we don't do this
            // we'll find ourselves with positioning loops which draw over and eventually
            // replaced the caret position, as well as power issues.
            //
            if (false == fromAfterPositionChildElements)
            {
                // The whole element is invalidated only when the selection changed. Doing it every
                // time would trigger another layout pass and loop.
                if (false == this.lastSelection.Equals(selection))
                    this.Invalidate();
            }

            // Both dirty flags are cleared even when no caret rect could be found, so nothing
            // retries until the next change.
            this.lastSelection = selection;
            this.needsToRecalcSelectionRects = false;
            this.needsToRepositionCaret = false;
        }

        internal void OnAfterPositionChildElements(FormattedLinkEmbeddableUIElement editorElem)
        {
            PositionCaret(true);
        }
        #endregion
        #region Nested Types ...
        #region struct Range ...

        // Stores the start and length of a range of caret positions.
        //

        internal struct Range
        {
            private int start;
            private int length;

            internal Range(int start, int length)
            {
                this.start = start;
                this.length = length;
            }

            internal int Start { get { return this.start; } set { this.start = value; } }
            internal int Length { get { return this.length; } set { this.length = value; } }
            internal int End { get { return this.start + this.length; } }
            /// <summary>
            /// Empty is (0,0). An empty range returned from another method therefore carries no
            /// location, and its Start reads as 0.
            /// </summary>
            internal static Range Empty { get { return new Range(0, 0); } }
            /// <summary>
            /// A negative length also counts as empty, so a range built backwards is treated as if
            /// nothing were there.
            /// </summary>
            internal bool IsEmpty { get { return this.length <= 0; } }

            /// <summary>
            /// Half-open intersection: Intersect((2,5),(4,6)) takes start 4 and end min(7,10)=7,
            /// giving Range(4,3). When the ranges only touch, as with (0,3) and (3,2), start 3
            /// &gt;= end 3 and the result is Empty.
            /// </summary>
            internal static Range Intersect(Range x, Range y)
            {
                int start = Math.Max(x.Start, y.Start);
                int end = Math.Min(x.End, y.End);

                if (start >= end)
                    return Range.Empty;

                return new Range(start, end - start);
            }
            internal void Intersect(Range x) { this = Intersect(this, x); }
            internal bool IntersectsWith(Range x) { return !Intersect(this, x).IsEmpty; }

            /// <summary>
            /// The test is inclusive at both ends, so a range contains itself and any empty range
            /// that lies inside its bounds. Delete and ApplyStyle depend on this to spot a node
            /// whose every caret position is selected.
            /// </summary>
            internal bool Contains(Range range)
            {
                return (range.Start >= this.Start && (range.End <= this.End));
            }
            /// <summary>
            /// The test is half-open, so Range(3,2) contains 3 and 4 but not 5. Callers that also
            /// want the end position must test End themselves.
            /// </summary>
            internal bool Contains(int point)
            {
                return point >= this.Start && point < this.End;
            }
            internal void Offset(int delta) { this.start += delta; }
            public override bool Equals(object x)
            {
                // The cast throws when x is not a Range, and a boxed null throws as well.
                Range y = (Range)x;
                return this.start == y.start && this.length == y.length;
            }
            public override String ToString()
            {
                return "Start = " + this.start + ", Length = " + this.length;
            }
            public override int GetHashCode()
            {
                // Start and length are XORed, so (1,2) and (2,1) share a hash. Equals still tells
                // them apart.
                return this.start ^ this.length;
            }
        }
        #endregion
        #region class NodeCaretInfo

        /// <summary>
        /// Caret layout of one node: its prefix positions, then all descendants' positions, then
        /// postfix positions. Absolute ranges start at Position. Relative ranges start at 0 and are
        /// the form used by GetNodes results.
        /// </summary>
        internal class NodeCaretInfo
        {
            private int position;
            private int prefixCount;
            private int childCount;
            private int postfixCount;

            internal NodeCaretInfo(int position, int prefixCount, int childCount, int postfixCount)
            {
                this.position = position;
                this.prefixCount = prefixCount;
                this.childCount = childCount;
                this.postfixCount = postfixCount;
            }
            internal int TotalCount { get { return this.prefixCount + this.childCount + this.postfixCount; } }
            internal int Position { get { return this.position; } set { this.position = value; } }
            internal int PrefixCount { get { return this.prefixCount; } set { this.prefixCount = value; } }
            internal int ChildCount { get { return this.childCount; } set { this.childCount = value; } }
            internal int PostfixCount { get { return this.postfixCount; } set { this.postfixCount = value; } }
            internal Range TotalRange { get { return new Range(this.Position, this.TotalCount); } }
            internal Range PrefixRange { get { return new Range(this.Position, this.PrefixCount); } }
            internal Range ChildRange { get { return new Range(this.Position + this.PrefixCount, this.ChildCount); } }
            internal Range PostfixRange { get { return new Range(this.Position + this.PrefixCount + this.ChildCount, this.PostfixCount); } }

            internal Range TotalRangeRelative { get { return new Range(0, this.TotalCount); } }
            internal Range PrefixRangeRelative { get { return new Range(0, this.PrefixCount); } }
            internal Range ChildRangeRelative { get { return new Range(this.PrefixCount, this.ChildCount); } }
            internal Range PostfixRangeRelative { get { return new Range(this.PrefixCount + this.ChildCount, this.PostfixCount); } }
        }
        #endregion
        #region class NodeCaretInfoCache ...
        /// <summary>
        /// Maps each node in the tree to its NodeCaretInfo. The map is valid only until the tree
        /// changes, and any edit must be followed by DirtyCache.
        /// </summary>
        internal class NodeCaretInfoCache
        {
            private NodeRoot rootNode;
            private Hashtable cache;

            internal NodeCaretInfoCache(NodeRoot rootNode)
            {
                this.rootNode = rootNode;
                this.cache = new Hashtable();
            }

            // Builds the cache, returns the number of characters under and including node.
            //
            private int BuildCacheHelper(NodeBase node, int caretStartPos)
            {
                int prefixCount = node.PrefixCaretPositionCount;

                int childrenCount = 0;
                if (node.HasChildNodes)
                {
                    foreach (NodeBase child in node.ChildNodes)
                    {
                        childrenCount += this.BuildCacheHelper(child, caretStartPos + prefixCount + childrenCount);
                    }
                }

                NodeCaretInfo info = new NodeCaretInfo(caretStartPos, prefixCount, childrenCount, node.PostfixCaretPositionCount);
                this.cache[node] = info;

                return info.TotalCount;
            }

            // Re-builds the cache ...
            //
            private void VerifyCache()
            {
                // An empty table means dirty. The whole tree is rebuilt lazily on the next lookup,
                // so every tree edit has to be followed by DirtyCache or lookups will return stale
                // positions.
                if (this.cache.Count == 0)
                    BuildCacheHelper(rootNode, 0);
            }

            // Dirties the cache, for building at next method call.
            //
            internal void DirtyCache()
            {
                this.cache.Clear();
            }

            // Returns the caret info for the specified node.  Null if node is null, or node is not found.
            //
            internal NodeCaretInfo GetNodeCaretInfo(NodeBase node)
            {
                VerifyCache();

                // The cache is built before the null check, so even a null request can trigger a
                // full rebuild.
                if (node == null) return null;

                return (NodeCaretInfo)this.cache[node];
            }

            // Returns the caret range for the specified node.
            //
            internal Range GetCaretRange(NodeBase node)
            {
                NodeCaretInfo info = this.GetNodeCaretInfo(node);
                // A node outside the cache, such as one detached by an edit made before the cache
                // was dirtied, maps to Empty. GetCaretPositionCount then reports 0 for it.
                if (info == null) return Range.Empty;
                return info.TotalRange;
            }

            // Returns the caret start position for the specified node.
            //
            internal int GetCaretPosition(NodeBase node)
            {
                return this.GetCaretRange(node).Start;
            }

            // Returns the number of caret positions under each node (includes children).
            //
            internal int GetCaretPositionCount(NodeBase node)
            {
                return this.GetCaretRange(node).Length;
            }

            // Returns the node found at the specified position.  The position is modified before return to be relative
            // to start of return value.  Null is returned if the position is out of range ...
            //
            internal NodeBase GetNodeWithCaretPosition(ref int position)
            {
                return GetNodeWithCaretPositionHelper(this.rootNode, ref position);
            }
            /// <summary>
            /// The position is consumed in order: prefix, then each child, then postfix. The ref
            /// parameter ends relative to the returned node. Example: with prefix 1 and children of
            /// counts 3 and 2, position 5 skips the prefix (leaving 4) and the first child (leaving
            /// 1), then recurses into the second child at relative position 1.
            /// </summary>
            internal NodeBase GetNodeWithCaretPositionHelper(NodeBase node, ref int position)
            {
                // Whenever the check fails, the prefix count is subtracted, so a negative position
                // stays negative and finally produces null.
                if (position >= 0 && position < node.PrefixCaretPositionCount)
                    return node;

                // reset position to the start of the children ...
                position = position - node.PrefixCaretPositionCount;

                // now walk through the child nodes, and determine which child node(s) contain the position ...
                if (node.HasChildNodes)
                {
                    foreach (NodeBase child in node.ChildNodes)
                    {
                        int count = this.GetCaretPositionCount(child);
                        // The child counts come from the cache while the prefix and postfix counts
                        // are read live from the node. The two stay consistent only if the cache
                        // has been rebuilt since the last edit.
                        if (position < count)
                        {
                            return GetNodeWithCaretPositionHelper(child, ref position);
                        }

                        // reset position to the start of the next child ...
                        position = position - count;
                    }
                }

                if (position >= 0 && position < node.PostfixCaretPositionCount)
                    return node;

                // reset position to the start of the next child ...
                position = position - node.PostfixCaretPositionCount;

                // Null means the position lies past this node's postfix. The ref value is still
                // reduced, and callers such as GetInsertNode rely on null to detect the end of the
                // document.
                return null;
            }

            // Returns a Hashtable which contains node/range pairs, which are the caret positions that touch the range specified.
            // Node keys are the nodes found in the document ... the associated value is the range.
            // minimal - determines whether to return the root node: the node into which the result set occupies all of it's caret positions
            // otherwise only it's children under the root node are in the result set.  If no nodes mapped to the specified range, then null is returned.
            //
            internal Hashtable GetNodes(Range range, bool minimal)
            {
                return GetNodes(range.Start, range.Length, minimal);
            }

            // Returns a Hashtable which contains node/range pairs, which are the caret positions that bound the nodes specified.
            internal Hashtable GetNodes(int startCaretPosition, int length, bool minimal)
            {
                int tempBeginPos = startCaretPosition;
                int tempEndPos = tempBeginPos + length - 1;

                NodeBase beginNode = this.GetNodeWithCaretPosition(ref tempBeginPos);
                NodeBase endNode = this.GetNodeWithCaretPosition(ref tempEndPos);

                if (beginNode == null || endNode == null)
                    return null;

                // Only the descendants of the common ancestor of the first and last nodes are
                // scanned. This bounds the walk to the subtree that spans the range.
                NodeBase pivotNode = NodeBase.GetCommonAncestor(beginNode, endNode);

                if (pivotNode == null)
                    return null;

                Hashtable result = new Hashtable();
                Range dragRange = new Range(startCaretPosition, length);

                Hashtable minimalCache = new Hashtable();

                foreach (NodeBase node in pivotNode.TrivialDescendantNodes)
                {
                    Range caretRange = GetCaretRange(node);
                    Range intersection = Range.Intersect(dragRange, caretRange);

                    // if minimal, and the options mapped nodes to have their parent
                    // map all of its caret position, then don't return it ...
                    if (minimal &&
                        node.Parent != null &&
                        minimalCache.ContainsKey(node.Parent))
                    {
                        // nullify to keep cache ...
                        minimalCache.Add(node, null);
                    }
                    else if (!intersection.IsEmpty)
                    {
                        // it is minimal ...
                        if (intersection.Contains(caretRange))
                            minimalCache.Add(node, null);

                        // Stored ranges are relative to the node's own start, to match
                        // NodeCaretInfo's *Relative ranges. Example: a drag over (5,4) against a
                        // node spanning (3,10) is stored as (2,4).
                        intersection.Start -= caretRange.Start;
                        result.Add(node, intersection);
                    }
                }

                return (result.Count > 0) ? result : null;
            }

            internal NodeBase GetLastNode()
            {
                NodeBase node = this.rootNode;
                // Follows the last child down to a leaf. The root itself is returned when it has
                // no children.
                for (; node.HasChildNodes; node = node.LastChildNode)
                {
                }

                return node;
            }
        }
        #endregion
        #region class ElementLocationComparer
        private class ElementLocationComparer : IComparer
        {
            internal enum CompareType
            {
                Left,
                Right,
                Top,
                Bottom
            }

            private CompareType compareType;
            private IComparer parent;

            internal ElementLocationComparer(CompareType compareType) : this(compareType, null) { }
            internal ElementLocationComparer(CompareType compareType, IComparer parent)
            {
                this.compareType = compareType;
                this.parent = parent;
            }

            /// <summary>
            /// The optional parent comparer takes precedence, and this comparer only breaks its
            /// ties. Elements are compared by a single edge of their Rect.
            /// </summary>
            public int Compare(Object x, Object y)
            {
                if (parent != null)
                {
                    int result = this.parent.Compare(x, y);
                    if (result != 0)
                        return result;
                }

                Rectangle rectX = ((UIElement)x).Rect;
                Rectangle rectY = ((UIElement)y).Rect;
                switch (this.compareType)
                {
                    case CompareType.Left:
                        return rectX.Left.CompareTo(rectY.Left);

                    case CompareType.Right:
                        return rectX.Right.CompareTo(rectY.Right);

                    case CompareType.Top:
                        return rectX.Top.CompareTo(rectY.Top);

                    case CompareType.Bottom:
                        return rectX.Bottom.CompareTo(rectY.Bottom);

                    default:
                        return 0;
                }
            }
        }
        #endregion
        #region class FilterSectionElements
        // Accepts only section elements.
        //
        internal class FilterSectionElements : FormattedTextUtils.IMeetsCriteria
        {
            public bool MeetsCriteria(Object item)
            {
                return (item is SectionUIElement);
            }
            public FilterSectionElements() { }
        }
        #endregion
        #region class FilterVerticallyIntersectingElements
        // Finds all formatted text elements which intersect vertically with the specified point, on the horizontal line.
        //
        internal class FilterVerticallyIntersectingElements : FormattedTextUtils.IMeetsCriteria
        {
            private Point p;
            private Rectangle rect;
            private bool byRect;

            /// <summary>
            /// A point test is half-open vertically: it matches from Y up to, but not including,
            /// Bottom. A rect test matches any shared row of pixels.
            /// </summary>
            internal FilterVerticallyIntersectingElements(Point p) { this.p = p; byRect = false; }
            internal FilterVerticallyIntersectingElements(Rectangle rect) { this.rect = rect; byRect = true; }

            public bool MeetsCriteria(Object item)
            {
                UIElement elem = (UIElement)item;

                if (byRect)
                    return IntersectsVertically(elem.Rect, this.rect);

                return IntersectsVertically(elem.Rect, this.p);
            }
        }
        #endregion
        #region class FilterElementsBasedOnDirection
        /// <summary>
        /// Keeps elements that extend past the point in the given direction. "Left" means the
        /// element's left edge is left of p.X, not that the whole element lies to the left.
        /// </summary>
        private class FilterElementsBasedOnDirection : FormattedTextUtils.IMeetsCriteria
        {
            internal enum Direction
            {
                Above,
                Below,
                Left,
                Right,
            }

            private Direction direction;
            private Point p;

            internal FilterElementsBasedOnDirection(Point p, Direction direction)
            {
                this.direction = direction;
                this.p = p;
            }

            public bool MeetsCriteria(Object item)
            {
                UIElement elem = (UIElement)item;
                Rectangle rect = elem.Rect;

                switch (this.direction)
                {
                    case Direction.Left:
                        return rect.Left < this.p.X;

                    case Direction.Right:
                        return rect.Right > this.p.X;

                    case Direction.Above:
                        return rect.Top < this.p.Y;

                    case Direction.Below:
                        return rect.Bottom > this.p.Y;

                    default:
                        return false;
                }
            }
        }
        #endregion
        #endregion
    }
    #endregion
}
