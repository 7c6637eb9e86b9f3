using System;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Collections;
using System.Drawing.Text;
using System.Text;
using Infragistics.Shared;

using Microsoft.Win32;

namespace Infragistics.Win.FormattedLinkLabel
{
    /// <summary>
    /// Helpers over untyped enumerables and predicates used when walking the formatted text tree.
    /// </summary>
    internal class FormattedTextUtils
    {
        internal static object GetMinimum( IEnumerable items, IComparer comparer )
        {
            return GetMinMax( items, comparer, true );
        }

        internal static object GetMaximum( IEnumerable items, IComparer comparer )
        {
            return GetMinMax( items, comparer, false );
        }

        /// <summary>
        /// Returns the first minimum or maximum: ties keep the earlier item because only a strict
        /// comparison replaces it. An empty sequence gives null; the first item is taken without
        /// calling the comparer, so a single item is returned even if the comparer would reject it.
        /// </summary>
        private static object GetMinMax( IEnumerable items, IComparer comparer, bool min )
        {
            object retVal = null;
            bool first = true;
            foreach ( object item in items )
            {
                if ( false == first )
                {
                    // The comparer receives the candidate first and the current best second, so a
                    // sign of -1 means the candidate is smaller.
                    int comp = comparer.Compare( item, retVal );
                    if ( min ? comp < 0 : comp > 0 )
                        retVal = item;
                }
                else
                {
                    first = false;
                    retVal = item;
                }
            }
            return retVal;
        }

        /// <summary>
        /// Negates another predicate; the wrapped predicate must not be null.
        /// </summary>
        internal class MeetsCriteriaComplement : IMeetsCriteria
        {
            IMeetsCriteria i;

            internal MeetsCriteriaComplement( IMeetsCriteria i )
            {
                this.i = i;
            }

            public bool MeetsCriteria( object item )
            {
                return !i.MeetsCriteria( item );
            }
        }

        /// <summary>
        /// Combines predicates with OR or AND and short-circuits on the first deciding result.
        /// </summary>
        internal class MeetsCriteriaChain : IMeetsCriteria
        {
            IMeetsCriteria[] arr;
            bool combineUsingOr;

            internal MeetsCriteriaChain( IMeetsCriteria x, IMeetsCriteria y, bool combineUsingOr ) :
                this( new IMeetsCriteria[]{ x, y }, combineUsingOr )
            { }

            internal MeetsCriteriaChain( IMeetsCriteria[] arr, bool combineUsingOr )
            {
                this.arr = arr;
                this.combineUsingOr = combineUsingOr;
            }

            public bool MeetsCriteria( object item )
            {
                for ( int i = 0; i < arr.Length; i++ )
                {
                    bool b = arr[i].MeetsCriteria( item );
                    if ( combineUsingOr )
                    {
                        if ( b )
                            return true;
                    }
                    else
                    {
                        if ( false == b )
                            return false;
                    }
                }
                // With no predicates an OR chain yields false and an AND chain yields true, the
                // identity value of each operation.
                return false == combineUsingOr;
            }
        }

        /// <summary>
        /// Rejects only the one instance given, by reference, so an equal but distinct object still
        /// passes.
        /// </summary>
        internal class MeetsCriteriaExcludeSingleItem : IMeetsCriteria
        {
            object item;

            internal MeetsCriteriaExcludeSingleItem( object item )
            {
                this.item = item;
            }

            public bool MeetsCriteria( object o )
            {
                return item != o;
            }
        }

        /// <summary>
        /// Filters an enumerator lazily: MoveNext skips items until one passes the predicate.
        /// </summary>
        internal class MeetsCriteriaEnumerator : IEnumerator
        {
            IEnumerator enumerator;
            IMeetsCriteria meetsCriteriaCallback;
            object currentItem = null;

            internal MeetsCriteriaEnumerator( IEnumerator enumerator, IMeetsCriteria meetsCriteriaCallback )
            {
                this.enumerator = enumerator;
                this.meetsCriteriaCallback = meetsCriteriaCallback;
            }

            public void Reset()
            {
                this.enumerator.Reset();
                this.currentItem = null;
            }

            public bool MoveNext()
            {
                while ( true )
                {
                    if ( false == enumerator.MoveNext() )
                        return false;

                    // Current is set before the test, so after MoveNext returns false it still
                    // holds the last rejected item rather than null.
                    currentItem = enumerator.Current;

                    if ( meetsCriteriaCallback.MeetsCriteria( currentItem ) )
                        return true;
                }
            }

            public object Current
            {
                get { return this.currentItem; }
            }
        }

        /// <summary>
        /// Each GetEnumerator call wraps a fresh enumerator of the source, so the filtered sequence
        /// can be walked more than once.
        /// </summary>
        internal class MeetsCriteriaEnumerable : IEnumerable
        {
            IEnumerable e;
            IMeetsCriteria i;

            internal MeetsCriteriaEnumerable( IEnumerable e, IMeetsCriteria i )
            {
                this.e = e;
                this.i = i;
            }

            internal MeetsCriteriaEnumerable( IEnumerable e, IMeetsCriteria[] criteria, bool combineUsingOr ) :
                this( e, (IMeetsCriteria)new MeetsCriteriaChain( criteria, combineUsingOr ) )
            {
            }
            
            #region IEnumerable Members

            public IEnumerator GetEnumerator()
            {
                return new MeetsCriteriaEnumerator( e.GetEnumerator(), i );
            }

            #endregion
        }

        /// <summary>
        /// Matches by reference, not by Equals.
        /// </summary>
        internal static bool Contains( IEnumerable e, object o )
        {
            foreach (object i in e)
            {
                if (i == o)
                    return true;
            }
            return false;
        }

        /// <summary>
        /// Returns null both for an empty sequence and for one whose first item is null.
        /// </summary>
        internal static object GetFirstItem( IEnumerable e )
        {
            foreach ( object i in e )
                return i;
            return null;
        }

        internal interface IMeetsCriteria
        {
            bool MeetsCriteria( object item );
        }
    }
    /// <summary>
    /// With traverseSiblings the node and the siblings after it are listed; otherwise the node and
    /// its whole subtree, depth first, in pre-order.
    /// </summary>
    internal class NodeEnumerable : IEnumerable
    {
        private NodeBase node;
        private bool traverseSiblings;

        internal NodeEnumerable(NodeBase node, bool traverseSiblings)
        {
            this.node = node;
            this.traverseSiblings = traverseSiblings;
        }

        #region IEnumerable Members

        /// <summary>
        /// The flag's name is inverted relative to the result: false yields the subtree walk.
        /// </summary>
        public IEnumerator GetEnumerator()
        {
            if ( !traverseSiblings )
            {
                IEnumerator e = new DescendantNodesEnumerator( node );
                return e;
            }
            return new ChildNodesEnumerator(node);
        }

        /// <summary>
        /// Recursive pre-order walk: first the subtree root, then one nested enumerator per child,
        /// moving to the next sibling when a child's subtree is exhausted.
        /// </summary>
        private class DescendantNodesEnumerator : IEnumerator
        {
            NodeBase subTree;
            NodeBase n;
            DescendantNodesEnumerator child;

            internal DescendantNodesEnumerator(NodeBase subTree)
            {
                this.subTree = subTree;
                Reset();
            }

            public void Reset()
            {
                n = null;
                child = null;
            }

            public bool MoveNext()
            {
                // The first call returns the root itself.
                if (n == null)
                {
                    n = subTree;
                }
                else if (child == null)
                {
                    // The second call starts on the first child; a leaf root ends here.
                    NodeBase firstChild = subTree.FirstChildNode;
                    if (firstChild != null)
                        child = new DescendantNodesEnumerator( firstChild );
                    else
                        return false;
                }

                while (child != null)
                {
                    if (child.MoveNext())
                    {
                        n = child.Current;
                        break;
                    }
                    // The exhausted child's subtree root gives the next sibling to descend into;
                    // none means the root's children are all done.
                    NodeBase next = child.subTree.NextSiblingNode;
                    if (next != null)
                        child = new DescendantNodesEnumerator( next );
                    else
                        return false;
                }

                return null != n;
            }

            public NodeBase Current
            {
                get { return n; }
            }

            object IEnumerator.Current
            {
                get { return n; }
            }
        }

        /// <summary>
        /// Walks a sibling chain starting at first; a null first gives an empty sequence.
        /// </summary>
        private class ChildNodesEnumerator : IEnumerator
        {
            NodeBase first;
            NodeBase n;

            internal ChildNodesEnumerator(NodeBase first)
            {
                this.first = first;
                this.n = null;
            }

            #region IEnumerator Members

            public void Reset()
            {
                this.n = null;
            }

            public bool MoveNext()
            {
                // The first MoveNext yields first; later calls follow NextSiblingNode until null.
                this.n = null != this.n ? this.n.NextSiblingNode : this.first;
                return null != this.n;
            }

            public object Current
            {
                get { return this.n; }
            }

            #endregion
        }

        #endregion
    }

    //-------------------------------------------------------------------------
    //
    // NodeBase
    //
    //-------------------------------------------------------------------------
    // base class for all XML Tree elements. It contains a recursive definition
    // so that operations when traversing the tree can apply to the node and
    // its child nodes.
    // Inspired by the .NET XmlNode class.
    internal abstract class NodeBase
    {
        #region Fields
        // Parent
        private NodeBase parent;
        // First child node
        private NodeBase firstChildNode;
        // Singly-linked, tree elements sibling nodes.
        private NodeBase nextSiblingNode;
        // The title attribute
        private string title;
        #endregion Fields
        
        #region Constructors
        /// <summary>
        /// Empty constructor. All properties are inited to defaults.
        /// </summary>
        public NodeBase()
        { }
        #endregion Constructors

        #region Public methods

        /// <summary>
        /// Initialize the parent node.
        /// </summary>
        /// <param name="parent">Parent node for this node.</param>
        private void InitParent( NodeBase parent )
        {
            this.parent = parent;
        }

        /// <summary>
        /// Returns true if "node" is a node of a subtree whose root has node "this".
        /// Returns false if "this" is not an ancestor of node.
        /// </summary>
        /// <param name="node">Node to check.</param>
        /// <returns>True if node is an ancestor of "this".</returns>
        public bool IsAncestorOf( NodeBase node )
        {
            // Walks up from node; reaching this means this is an ancestor, including when node is
            // this itself.
            while ( node != null && node != this )
                node = node.Parent;
            return null != node;
        }

        /// <summary>
        /// Returns true if "this" is a node of a subtree whose root has node "node".
        /// Returns false if "this" is not a child node "node".
        /// </summary>
        /// <param name="node">Node to check.</param>
        /// <returns>True is "node" is a descendant.</returns>
        public bool IsDescendantOf( NodeBase node )
        {
            // Throws if node is null, unlike IsAncestorOf, which accepts null.
            return node.IsAncestorOf( this );
        }

        public NodeBase GetAncestor( Type nodeType )
        {
            // The node itself counts, so a node of the requested type returns itself.
            if ( UIElement.IsContextOfType( this, nodeType ) )
                return this;
            if ( null != this.Parent )
                return this.Parent.GetAncestor( nodeType );
            return null;
        }

        public NodeBase GetSibling( bool next )
        {
            // Previous sibling costs a scan of the parent's child list because siblings are singly
            // linked.
            return next ? this.NextSiblingNode : this.PrevSiblingNode;
        }

        /// <summary>
        /// Deepest last descendant along the last-child chain; a leaf returns itself.
        /// </summary>
        public NodeBase GetMaximum()
        {
            if ( false == HasChildNodes )
                return this;
            else
                return LastChildNode.GetMaximum();
        }

        /// <summary>
        /// Deepest first descendant along the first-child chain; a leaf returns itself.
        /// </summary>
        public NodeBase GetMinimum()
        {
            if ( false == HasChildNodes )
                return this;
            else
                return FirstChildNode.GetMinimum();
        }

        /// <summary>
        /// Counts the node itself, so a root has depth 1 and null has depth 0.
        /// </summary>
        private static int GetDepth( NodeBase n )
        {
            int c = 0;
            while( n != null )
            {
                c++;
                n = n.Parent;
            }
            return c;
        }

        /// <summary>
        /// Nodes in different trees yield null; if one node is an ancestor of the other, that
        /// ancestor is returned.
        /// </summary>
        public static NodeBase GetCommonAncestor( NodeBase xx, NodeBase yy )
        {
            if ( xx == null || yy == null )
                return null;

            int px = GetDepth( xx );
            int py = GetDepth( yy );

            // Swap so that yy is always the deeper node.
            if ( py < px )
            {
                NodeBase tempNode = xx;
                xx = yy;
                yy = tempNode;

                int tempDepth = px;
                px = py;
                py = tempDepth;
            }

            // Lift the deeper node to the same depth; e.g. depths 2 and 5 lift yy three levels.
            while( yy != null && px < py ) 
            {
                yy = yy.Parent;
                py--;
            }

            // At equal depth both climb in step until they meet at the common ancestor or run past
            // the roots.
            while( xx != null && yy != null && xx != yy ) 
            {
                xx = xx.Parent;
                yy = yy.Parent;
            }

            return xx != yy ? null : xx;
        }

        /// <summary>
        /// Adds the specified node as the last child node.
        /// </summary>
        public void AddChildNode( NodeBase node )
        {
            // LastChildNode walks the whole chain, so appending n children costs O(n squared).
            this.InsertChildNode( this.LastChildNode, node );
        }

        /// <summary>
        /// A null insertAfter puts the node at the front. The node's previous links are not
        /// cleared, so it must already be detached.
        /// </summary>
        internal void InsertChildNode( NodeBase insertAfter, NodeBase insertNode )
        {
            if ( insertAfter != null )
            {
                // insertAfter is assumed to be a child of this; InsertSiblingNode sets the parent
                // from insertAfter, and the line below sets it again.
                insertAfter.InsertSiblingNode( insertNode );
            }
            else
            {
                insertNode.nextSiblingNode = this.firstChildNode;
                this.firstChildNode = insertNode;
            }
            insertNode.InitParent( this );
        }

        internal void InsertSiblingNode( NodeBase sibling )
        {
            // The new sibling inherits this node's parent; with no parent it stays unattached to
            // any child list.
            sibling.InitParent( this.parent );
            sibling.nextSiblingNode = this.nextSiblingNode;
            this.nextSiblingNode = sibling;
        }

        /// <summary>
        /// Gets the text content of a NodeBase and its sub-tree.
        /// <para>When the <b>raw</b> parameter is set to false, this method will return the text with elements in the text
        /// surrounded by xml brackets, for example &lt;b&gt; surrounding a section of the text that is formatted as bold.
        /// </para>
        /// <para>When the <b>raw</b> parameter is set to true, no xml elements will be placed in the text.
        /// </para>
        /// </summary>
        /// <param name="raw">True if text should be returned with no xml formatting (i.e. no bold or italics tags)</param>
        /// <returns>The text content of the node and its sub-tree.</returns>
        public virtual string GetText( bool raw)
        {
            StringBuilder sb = new StringBuilder();
            GetTextHelper( sb, raw );
            return sb.ToString();
        }

        /// <summary>
        /// Writes the open tag, attributes, inner text and close tag; raw mode writes only the
        /// inner text.
        /// </summary>
        private void GetTextHelper( StringBuilder sb, bool raw )
        {
            string elemName = null;
            if ( !raw )
            {
                elemName = this.XmlElementName;
                if ( null != elemName && elemName.Length > 0 )
                {
                    sb.Append( '<' ).Append( elemName );
                    this.GetAttributes( sb );
                    sb.Append( '>' );
                }
            }

            // Buffer length before the inner text, used to detect an element with no content.
            int preInnerTextLength = sb.Length;
            this.GetInnerText( sb, raw );

            if ( !raw && (null != elemName && elemName.Length > 0 ) )
            {
                // If there's no text at all, create an empty tag, e.g. <b/>
                if ( preInnerTextLength == sb.Length )
                {
                    // Inserts '/' before the '>' just written, turning <b> into <b/>.
                    sb.Insert( sb.Length - 1, '/' );
                }
                else
                {
                    sb.Append( '<' ).Append( '/' ).Append( elemName ).Append( '>' );
                }
            }
        }

        /// <summary>
        /// Appends the attributes of the current element.
        /// </summary>
        public virtual void GetAttributes( StringBuilder appendStringBuilder )
        {
            // A null or empty title writes no attribute.
            if ( null != this.title && this.title.Length > 0 )
            {
                Parser.AppendAttribute( appendStringBuilder, "title", this.title );
            }
        }

        public virtual void GetInnerText( StringBuilder appendStringBuilder, bool raw )
        {
            if ( this.HasChildNodes )
            {
                foreach ( NodeBase child in this.ChildNodes )
                {
                    child.GetTextHelper( appendStringBuilder, raw );
                }
            }
        }

        /// <summary>
        /// Resolves only when the element sits inside a FormattedTextUIElement; otherwise appData
        /// and flags are left untouched.
        /// </summary>
        public void ResolveAppearance(ref AppearanceData appData, ref AppearancePropFlags flags, UIElement elem )
        {
            FormattedTextUIElement formattedTextElem = (FormattedTextUIElement) elem.GetAncestor( typeof( FormattedTextUIElement ) );
                    
            if ( formattedTextElem != null )
            {
                ResolveAppearanceContext context = new ResolveAppearanceContext( formattedTextElem );
                // Flags pass through the context so each node can clear the properties it
                // resolved, and the narrowed set is copied back.
                context.flags = flags;
                this.ResolveAppearance(ref appData, ref context );
                flags = context.flags;
            }
        }

        /// <summary>
        /// Resolves from this node up to the root, so inner elements take precedence: a property
        /// whose flag is already cleared is not set again by an ancestor.
        /// </summary>
        public void ResolveAppearance(ref AppearanceData appData, ref ResolveAppearanceContext info  )
        {
            this.ResolveSelfAppearance( ref appData, ref info );
            if ( this.parent != null )
                this.parent.ResolveAppearance( ref appData, ref info );
        }

        protected virtual void ResolveSelfAppearance(ref AppearanceData appData, ref ResolveAppearanceContext info )
		{
		}

        /// <summary>
        /// Measures only and creates no elements; maxWidth of zero or less leaves the layout width
        /// at its default.
        /// </summary>
        public Size CalcSize( IFormattedLinkLabelOwner owner, Graphics graphics, int maxWidth )
        {
            PositionElementsCache cache = new PositionElementsCache( owner, graphics );
            try
            {
                PositionElementsInfo info = new PositionElementsInfo( cache, null );
                info.CalcSizeOnly = true;

                if ( maxWidth > 0 )
                    info.layoutRect.Width = maxWidth;
                info.InitializeFirstLine();

                this.Position( ref info );

                // The cache is disposed even if layout throws.
                return info.calcSizeRect.Size;
            }
            finally
            {
                cache.Dispose();
            }
        }

        public bool PositionElements( IFormattedLinkLabelOwner owner, UIElement containerElem )
        {
            Size layoutSize;
            return PositionElements( owner, containerElem, out layoutSize );
        }

        public bool PositionElements( IFormattedLinkLabelOwner owner, UIElement containerElem, out Size layoutSize )
        {
            Control control = containerElem.Control;
            // Graphics comes from a shared cache and is released in the finally block.
            Graphics graphics = DrawUtility.GetCachedGraphics( control );

            bool retVal;
            PositionElementsCache cache = new PositionElementsCache( owner, graphics );
            
            // containerElem was already dereferenced above, so this null check never applies here.
            FormattedLinkEmbeddableUIElement embeddableElem = containerElem != null
                ? (FormattedLinkEmbeddableUIElement)containerElem.GetAncestor( typeof( FormattedLinkEmbeddableUIElement ) )
                : null;
            // The edit information is used only when this element is the one being edited.
            if ( embeddableElem != null && embeddableElem.IsInEditMode )
            {
                EditInfo editInfo = embeddableElem.LinkEditorInfo.Editor.EditInfo;
                if ( embeddableElem == editInfo.EmbeddableElem )
                    cache.EditInfo = editInfo;
            }

            try
            {
                PositionElementsInfo info = new PositionElementsInfo( cache, containerElem );
                Rectangle rect = containerElem.Rect;
                info.layoutRect = rect;
                info.InitializeFirstLine();

                this.Position( ref info );

                // Vertically align the layout according to the default appearance.
                // This optimization is for the situation when there is no text that
                // needs to be vertically centered.
                // 
                int extraTopMargin = rect.Bottom - info.calcSizeRect.Bottom;
                if ( extraTopMargin > 0 )
                {
                    int offy = 0;
                    VAlign valign = cache.DefaultAppearanceData.TextVAlign;

                    // Middle splits the space; e.g. 11 spare pixels gives an offset of 5 through
                    // integer division.
                    if ( VAlign.Middle == valign )
                        offy = extraTopMargin / 2;
                    else if ( VAlign.Bottom == valign )
                        offy = extraTopMargin;

                    if ( offy > 0 )
                    {
                        foreach ( UIElement child in containerElem.ChildElements )
                            child.Offset( 0, offy, true );
                    }
                }

                layoutSize = info.calcSizeRect.Size;

                // True when the whole layout fits inside the container rectangle.
                retVal = info.calcSizeRect.Right <= rect.Right && info.calcSizeRect.Bottom <= rect.Bottom;
            }			
            finally
            {
                cache.Dispose();
                DrawUtility.ReleaseCachedGraphics( graphics );
            }
            return retVal;
        }

        /// <summary>
        /// The order is fixed: set the current node, position self, then the before hook, children
        /// and after hook.
        /// </summary>
        private void Position( ref PositionElementsInfo info )
        {
            info.CurrNode = this;
            this.PositionSelf( ref info );
            this.BeforePositionChildNodes( ref info );
            this.PositionChildNodes( ref info );
            this.AfterPositionChildNodes( ref info );
        }

        /// <summary>
        /// Called by Position to allow nodes to position themselves.
        /// <para>
        /// When PositionSelf is called, the info.currNode has been set to "this", but the horz position has
        /// not been computed and the width of the size is not valid. NodeText creates one or more elements 
        /// and word-wraps them, then computes the horz position and sets the size. Graphics is useful for
        /// computing text sizes. Resolve appearance is pre-called.
        /// </para>
        /// </summary>
        /// <param name="info">PositionElements tracking data.</param>
        protected virtual void PositionSelf( ref PositionElementsInfo info )
        {
        }

        /// <summary>
        /// Given a LineItem with the position and size data specified at a text-level
        /// (accomplished via the other CreateUIElement method), create a UIElement and embed 
        /// an IDrawFormatted object to do the drawing for that line item.
        /// </summary>
        /// <param name="item">Line item to create element for.</param>
        public virtual void CreateUIElement( ref PositionElementsInfo info, LineItem item )
		{
		}

        public virtual LineItem TrimTrailingSpaces( ref PositionElementsInfo info, LineItem item )
        {
            return item;
        }
        public virtual void SplitFromLastBreakPoint( ref PositionElementsInfo info, LineItem item, out LineItem item1, out LineItem item2 )
        {
            item1 = item2 = null;
        }

        public virtual void CleanUpLineItem( ref PositionElementsInfo info, LineItem item )
		{
		}

        /// <summary>
        /// When you override PositionChild nodes, you must call this first, before you
        /// make changes to your own nodes.
        /// </summary>
        protected virtual void PositionChildNodes( ref PositionElementsInfo info )
        {
            if ( this.HasChildNodes )
            {
                foreach ( NodeBase child in this.ChildNodes )
                {
                    child.Position( ref info );
                }
            }
        }
        protected virtual void BeforePositionChildNodes( ref PositionElementsInfo info ){}
        protected virtual void AfterPositionChildNodes( ref PositionElementsInfo info ){}

        /// <summary>
        /// Attributes with an empty name are skipped; unknown names are offered to ReadAttribute
        /// and ignored if it returns false.
        /// </summary>
        public void ReadAttributes( System.Xml.XmlReader reader )
        {
            if ( reader.HasAttributes )
            {
                while( reader.MoveToNextAttribute() )
                {
                    string name = reader.Name;
                    string val = reader.Value;
                    if ( null != name && name.Length > 0 )
                    {
                        this.ReadAttribute( name, val );
                    }
                }
            }
        }

        public virtual bool ReadAttribute( string attributeName, string attributeValue )
        {
            // Attribute names match case-insensitively.
            if ( Parser.StringEquals( "title", attributeName, true ) )
            {
                this.Title = attributeValue;
                return true;
            }
            return false;
        }

        /// <summary>
        /// Mouse handling defaults to delegating up the parent chain; a root with no override
        /// answers false or does nothing.
        /// </summary>
        public virtual bool ShouldInvalidate( FormattedTextUIStateInfo info, UIElementInputType inputType )
        {
            return this.Parent != null ? this.Parent.ShouldInvalidate( info, inputType ) : false;
        }
        public virtual void OnClick( FormattedTextUIStateInfo info, UIElement elem, Point mousePos )
        {
            if ( this.Parent != null )
                this.Parent.OnClick( info, elem, mousePos );
        }

        public virtual bool HasMouseActionAt(FormattedTextUIStateInfo info, UIElement elem, MouseEventArgs eventArgs)
        {
            return this.Parent != null ? this.Parent.HasMouseActionAt( info, elem, eventArgs ) : false;
        }
        public virtual void OnMouseDown( FormattedTextUIStateInfo info, UIElement elem, MouseEventArgs eventArgs )
        {
            if ( this.Parent != null )
                this.Parent.OnMouseDown( info, elem, eventArgs );
        }

        /// <summary>
        /// Only detaches the chain; the children still keep their parent references.
        /// </summary>
        internal void ClearChildNodes( )
        {
            this.firstChildNode = null;
        }

        internal bool IsNodeChild( NodeBase childNodeToCheck )
        {
            // Go through all the child nodes.
            // 
            NodeBase childNode = this.firstChildNode;
            while ( null != childNode && childNode != childNodeToCheck )
                childNode = childNode.nextSiblingNode;
            // Null only when the check reaches the end of the chain, so childNode ==
            // childNodeToCheck always holds otherwise.
            return null != childNode && childNode == childNodeToCheck;
        }

        internal virtual void RemovePrefixCaretPositions( EditInfo.Range range ){}
        internal virtual void RemovePostfixCaretPositions( EditInfo.Range range ){}

        /// <summary>
        /// A root node clears its children instead, since it has nothing to detach from.
        /// </summary>
        internal virtual void Remove( )
        {
            if ( null != this.Parent )
                this.Parent.RemoveChildNode( this );
            else
                this.ClearChildNodes( );
        }

        /// <summary>
        /// The parent reference of the removed node is kept, so InsertParentLevelNode can still
        /// reach the old parent.
        /// </summary>
        private void RemoveChildNode( NodeBase childNode )
        {
            NodeBase prevNode = childNode.GetSibling( false );
            if ( null == prevNode )
            {
                if ( childNode == this.firstChildNode )
                    this.firstChildNode = this.firstChildNode.nextSiblingNode;
            }
            else
            {
                if ( childNode == prevNode.nextSiblingNode )
                    prevNode.nextSiblingNode = prevNode.nextSiblingNode.nextSiblingNode;
            }
            childNode.nextSiblingNode = null;
        }

        /// <summary>
        /// Order matters: newParent first takes this node's place after it, then this node is
        /// unlinked and appended under newParent.
        /// </summary>
        internal void InsertParentLevelNode( NodeBase newParent )
        {
            this.InsertSiblingNode( newParent );
            this.Remove( );
            newParent.AddChildNode( this );
        }

        // It inserts a sibling after this node and moves all the child nodes after the specified
        // child node to the newly inserted node.
        // 
        internal void Split( NodeBase childNode )
        {
            NodeBase newNode = this.CloneSelf( );

            if ( IsNodeChild( childNode ) )
            {
                // The children moved over still point at this node, hence the parent reset.
                newNode.firstChildNode = childNode.nextSiblingNode;
                childNode.nextSiblingNode = null;
                newNode.ResetParentsOnChildNodes( );
            }

            this.InsertSiblingNode( newNode );
        }

        private void ResetParentsOnChildNodes( )
        {
            if ( this.HasChildNodes )
            {
                foreach ( NodeBase childNode in this.ChildNodes )
                    childNode.parent = this;
            }
        }

        internal virtual NodeBase CloneSelf( )
        {
            // Shallow copy: fields such as title and href are shared, and the siblings and parent
            // are copied by reference.
            NodeBase newNode = (NodeBase)this.MemberwiseClone( );
            newNode.ClearChildNodes( );
            return newNode;
        }

        #endregion Public methods
        #region Public Properties

        /// <summary>
        /// Gets the parent node of this node.
        /// </summary>
        public NodeBase Parent 
        {
            get { return this.parent; }
        }

        internal virtual NodeRoot Root
        {
            // Throws on a parentless node unless a subclass overrides this.
            get { return this.Parent.Root; }
        }
        
        public virtual NodeBlock BlockNode
        {
            get
            {
                return null != this.Parent ? this.Parent.BlockNode : null;
            } 
        }

        /// <summary>
        /// Gets the next sibling (ordered sibling)
        /// </summary>
        public NodeBase NextSiblingNode 
        {
            get { return this.nextSiblingNode; }
        }

        /// <summary>
        /// Get the prev sibling (ordered sibling)
        /// </summary>
        public NodeBase PrevSiblingNode 
        {
            get 
            {
                if ( null != this.Parent )
                {
                    for ( NodeBase childNode = this.Parent.FirstChildNode; null != childNode; childNode = childNode.NextSiblingNode )
                    {
                        if ( childNode.NextSiblingNode == this )
                        {
                            return childNode;
                        }
                    }
                }
                return null;
            }
        }

        /// <summary>
        /// Returns the child node with the lowest index in the child-node list.
        /// </summary>
        public NodeBase FirstChildNode
        {
            get { return this.firstChildNode; }
        }

        /// <summary>
        /// Returns the child node with the highest index in the child-node list.
        /// </summary>
        public NodeBase LastChildNode
        {
            get 
            {
                // Walks the whole chain: O(n) per call.
                NodeBase lastChild = this.firstChildNode;
                while ( null != lastChild && null != lastChild.nextSiblingNode )
                    lastChild = lastChild.nextSiblingNode;
                return lastChild;
            }
        }

        /// <summary>
        /// Used to enumerate the child nodes.
        /// </summary>
        public IEnumerable ChildNodes
        {
            get
            {
                return new NodeEnumerable( this.firstChildNode, true );
            }
        }

        /// <summary>
        /// Used to enumerate this node and all the descendants recursively.
        /// </summary>
        public IEnumerable TrivialDescendantNodes
        {
            get
            {
                return new NodeEnumerable( this, false );
            }
        }

        /// <summary>
        /// Returns true if this node has child nodes.
        /// </summary>
        public bool HasChildNodes
        {
            get { return this.firstChildNode != null; }
        }
        
        /// <summary>
        /// Gets or sets the title use by this element.
        /// </summary>
        public string Title
        {
            get { return this.title; }
            set { this.title = value; }
        }

        public virtual string XmlElementName
        {
            get
            {
                return null;
            }
        }

        /// <summary>
        /// Finds and returns the title value for this element or the parent elements if none specified.
        /// </summary>
        public string TitleResolved
        {
            get
            {
                // An empty title counts as unset and defers to the parent.
                if ( null != this.Title && this.Title.Length > 0 )
                    return this.Title;
                else if (this.Parent != null)
                    return this.Parent.TitleResolved;

                return null;
            }
        }

        /// <summary>
        /// Resolves the Line Alignment of this <see cref="NodeBase"/> based on the line aligments of its parents
        /// </summary>
        public virtual LineAlignment LineAlignmentResolved
        {
            get
            {
                if ( this.Parent != null )
                    return this.Parent.LineAlignmentResolved;

                return LineAlignment.Default;
            }
        }

        /// <summary>
        /// Resolves the Word Wrap of this <see cref="NodeBase"/> based on the word wrap settings of its parents
        /// </summary>
        public virtual DefaultableBoolean WrapTextResolved
        {
            get
            {
                if ( this.Parent != null )
                    return this.Parent.WrapTextResolved;

                return DefaultableBoolean.Default;
            }
        }		

        internal virtual int PrefixCaretPositionCount
        {
            get
            {
                return 0;
            }
        }

        internal virtual int PostfixCaretPositionCount
        {
            get
            {
                return 0;
            }
        }

        #endregion Public Properties
    }

    //-------------------------------------------------------------------------
    //
    // NodeInline
    //
    //-------------------------------------------------------------------------
    // Used to contain attribute-level tags, such as <B>, <I> and <U>
    internal abstract class NodeInline : NodeBase
    {
        #region Constructors
        protected NodeInline()
		{
		}
		#endregion Constructors
    }
}
