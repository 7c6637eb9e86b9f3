// Plain stand-in for part of the Infragistics.Win library, which can't be had: the formatted link
// editor, the embeddable editor that shows formatted text with links (its element, parser, nodes and
// layout are the piece's own), with what it hands its element: how a value is taken (TreatValueAs),
// the visited links, link underlining, and the LinkClicked event. This editor only displays; it has no
// edit mode. Written from the callers' use.

using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Globalization;
using System.Windows.Forms;

namespace Infragistics.Win.FormattedLinkLabel
{
    // What the formatted text elements ask of the one that shows them.
    internal interface IFormattedLinkLabelOwner
    {
        void ResolveAppearance(ref AppearanceData appData, ref ResolveAppearanceContext info);
        void OnLinkClicked(NodeAnchor node);
        bool IsLinkVisited(NodeAnchor node);
        Font BaseFont { get; }
        bool IsEnabled { get; }
        bool AreLinksSupported { get; }
    }

    public interface IVisitedLinksManager
    {
        void AddToVisitedList(string linkRef, string linkText, object context);
        bool IsLinkVisited(string linkRef, string linkText, object context);
    }

    public enum TreatValueAs
    {
        Auto,
        URL,
        FormattedText
    }

    public enum UnderlineLink
    {
        Always,
        WhenHovered,
        Never
    }

    public enum LineAlignment
    {
        Default,
        Left,
        Center,
        Right,
        Justify
    }

    public enum FormattedLinkEditorAction
    {
        Left,
        Right,
        WordLeft,
        WordRight,
        Up,
        Down,
        LineBegin,
        LineEnd,
        DocumentBegin,
        DocumentEnd,
        Delete,
        Backspace,
        InsertLineBreak,
        Copy,
        Cut,
        Paste,
        ToggleBold,
        ToggleItalics,
        ToggleUnderline
    }

    [Flags]
    public enum FormattedLinkEditorState
    {
        None = 0,
        Selected = 1,
        NotEmpty = 2,
        NotAtEnd = 4,
        NotAtFirstLine = 8,
        NotAtLastLine = 16,
        CanNavigateLeft = 32,
        CanNavigateRight = 64,
        CanNavigateUp = 128,
        CanNavigateDown = 256
    }

    // A click on a link: whether the link is then opened and remembered as visited.
    public class LinkClickedEventArgs : EventArgs
    {
        public LinkClickedEventArgs(string linkRef, string linkText, object context)
        {
            OpenLink = true;
            AddToVisitedLinks = true;
        }

        public bool OpenLink { get; set; }
        public bool AddToVisitedLinks { get; set; }
    }

    public delegate void LinkClickedEventHandler(object sender, LinkClickedEventArgs e);

    public class FormattedLinkEditor : EmbeddableEditorBase
    {
        private TreatValueAs treatValueAs = TreatValueAs.Auto;
        private UnderlineLink underlineLinks = UnderlineLink.Always;
        private DefaultableBoolean showTitleToolTips = DefaultableBoolean.Default;
        private IVisitedLinksManager visitedLinksManager;

        public event LinkClickedEventHandler LinkClicked;

        public TreatValueAs TreatValueAs
        {
            get { return treatValueAs; }
            set { treatValueAs = value; }
        }

        public UnderlineLink UnderlineLinks
        {
            get { return underlineLinks; }
            set { underlineLinks = value; }
        }

        public DefaultableBoolean ShowTitleToolTips
        {
            get { return showTitleToolTips; }
            set { showTitleToolTips = value; }
        }

        // Where visited links are kept; by default a collection of this editor's own.
        public IVisitedLinksManager VisitedLinksManager
        {
            get
            {
                if (visitedLinksManager == null)
                    visitedLinksManager = new VisitedLinksCollection();
                return visitedLinksManager;
            }
            set { visitedLinksManager = value; }
        }

        // Display only: never being edited.
        internal FormattedLinkEmbeddableUIElement ElementBeingEdited
        {
            get { return null; }
        }

        internal EditInfo EditInfo
        {
            get { return null; }
        }

        public override Type GetEmbeddableElementType()
        {
            return typeof(FormattedLinkEmbeddableUIElement);
        }

        public override EmbeddableUIElementBase GetEmbeddableElement(UIElement parent, EmbeddableEditorOwnerBase owner, object ownerContext, EmbeddableUIElementBase previousElement)
        {
            FormattedLinkEmbeddableUIElement element = previousElement as FormattedLinkEmbeddableUIElement;
            if (element == null || element.Parent != parent)
                return new FormattedLinkEmbeddableUIElement(parent, owner, this, ownerContext, false, false, false, false);
            element.Initialize(owner, this, ownerContext, false, false, false, false);
            return element;
        }

        // The size the formatted text of the owner's value takes, laid out by its nodes.
        public override Size GetSize(EmbeddableEditorOwnerBase owner, object ownerContext, int maxWidth)
        {
            ParsedFormattedTextValue value = ParseValue(owner.GetValue(ownerContext), owner, ownerContext);
            Graphics graphics = DrawUtility.GetCachedGraphics(owner.GetControl(ownerContext));
            try
            {
                return value.RootNode.CalcSize(new LinkEditorInfo(this, owner, ownerContext), graphics, maxWidth);
            }
            finally
            {
                DrawUtility.ReleaseCachedGraphics(graphics);
            }
        }

        // The value as formatted text, read as TreatValueAs says; a value that does not parse is shown as plain text.
        internal ParsedFormattedTextValue ParseValue(object value, EmbeddableEditorOwnerBase owner, object ownerContext)
        {
            Exception error;
            ParsedFormattedTextValue parsed = ParsedFormattedTextValue.Parse(value, ParsedFormattedTextValue.ToValueType(treatValueAs), out error);
            if (parsed == null)
                parsed = ParsedFormattedTextValue.Parse(value, ParsedFormattedTextValue.ValueType.Raw, out error);
            return parsed;
        }

        // The room the editor's own borders and padding take; it draws none of its own.
        internal void AdjustForBorderAndPadding(EmbeddableEditorOwnerBase owner, object ownerContext, ref Size size)
        {
        }

        internal void OnLinkClicked(LinkClickedEventArgs e)
        {
            LinkClickedEventHandler handler = LinkClicked;
            if (handler != null)
                handler(this, e);
        }
    }

    // Converts between a parsed value and its markup.
    public class ParsedFormattedTextValueTypeConverter : TypeConverter
    {
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            return sourceType == typeof(string) || base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            string text = value as string;
            if (text == null)
                return base.ConvertFrom(context, culture, value);
            Exception error;
            ParsedFormattedTextValue parsed = ParsedFormattedTextValue.Parse(text, ParsedFormattedTextValue.ValueType.FormattedText, out error);
            if (error != null)
                throw error;
            return parsed;
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            if (destinationType == typeof(string) && value is ParsedFormattedTextValue)
                return value.ToString();
            return base.ConvertTo(context, culture, value, destinationType);
        }
    }

    // The property grid edits the markup as text, through the converter.
    public class ParsedFormattedTextValueEditor : UITypeEditor
    {
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.None;
        }
    }
}

namespace Infragistics.Win
{
    // Space around content: Left, Top, Right, Bottom.
    public class Margins : ICloneable
    {
        private int left, top, right, bottom;

        // The last argument says whether the margins were left at their default.
        public Margins(int left, int top, int right, int bottom, bool isDefault)
        {
            this.left = left;
            this.top = top;
            this.right = right;
            this.bottom = bottom;
            IsDefault = isDefault;
        }

        public int Left { get { return left; } set { left = value; } }
        public int Top { get { return top; } set { top = value; } }
        public int Right { get { return right; } set { right = value; } }
        public int Bottom { get { return bottom; } set { bottom = value; } }
        public bool IsDefault { get; private set; }

        // The rectangle with the margins taken off, or, with outward, added around it.
        public Rectangle AdjustRect(Rectangle rect, bool outward)
        {
            int sign = outward ? -1 : 1;
            return new Rectangle(rect.X + sign * left, rect.Y + sign * top,
                rect.Width - sign * (left + right), rect.Height - sign * (top + bottom));
        }

        public object Clone()
        {
            return MemberwiseClone();
        }
    }
}
