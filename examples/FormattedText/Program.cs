// Example: puts 008's public entry points to work on input made here, and prints what they computed:
// formatted text with a link, parsed and laid out by the piece's Parser and nodes in a small label and
// clicked; and a style library built, merged, saved and loaded back by ApplicationStyleLibrary.
// Usage (needs a display, e.g. under Xvfb): mono bin/Debug/FormattedText.exe

using System;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.AppStyling;
using Infragistics.Win.AppStyling.Runtime;
using Infragistics.Win.FormattedLinkLabel;
using Appearance = Infragistics.Win.Appearance;
using LinkClickedEventArgs = Infragistics.Win.FormattedLinkLabel.LinkClickedEventArgs;

/// <summary>
/// Three independent demonstrations run in a fixed order: Parsing needs no window, Label needs the
/// shown form, and Styles runs after the form is disposed.
/// </summary>
internal static class Program
{
    /// <summary>
    /// Parsing and the label both get this markup, so their outputs can be compared. Label searches
    /// for the link text "scene help" and checks the href "help:scenes", so both strings must
    /// change together with this constant.
    /// </summary>
    private const string Markup =
        "<p align=\"left\">Kitchen: <b>4 dimmers</b> at <font color=\"DarkGreen\" size=\"+1\">75&nbsp;%</font>, " +
        "<i>scene</i> &lt;Evening&gt; &amp; more. See <a href=\"help:scenes\" title=\"How scenes work\">scene help</a>.</p>" +
        "<span style=\"color:Maroon;font-weight:bold\">Not connected</span><br/><blink>unknown tag, text kept</blink>";

    [STAThread]
    private static int Main()
    {
        Parsing();
        using (Form form = new Form())
        {
            form.Text = "Formatted text";
            form.StartPosition = FormStartPosition.Manual;
            form.Bounds = new Rectangle(40, 40, 420, 260);
            FormattedLabel label = new FormattedLabel(Markup);
            label.Bounds = new Rectangle(10, 10, 280, 120);
            label.BackColor = Color.White;
            form.Controls.Add(label);
            form.Show();
            // DoEvents lets the newly shown form handle its pending window messages before Label
            // reads element rectangles, which only layout fills in.
            Application.DoEvents();

            Label(label);
        }
        Styles();
        return 0;
    }

    private static void Parsing()
    {
        Console.WriteLine("== Parsing");
        Exception error;
        ParsedFormattedTextValue value = ParsedFormattedTextValue.Parse(Markup, ParsedFormattedTextValue.ValueType.AutoDetect, out error);
        Console.WriteLine("text:   " + value.GetText(true));
        Console.WriteLine("markup: " + value);
    }

    private static void Label(FormattedLabel label)
    {
        Console.WriteLine();
        Console.WriteLine("== Formatted link label");
        UIElement main = label.MainUIElement;
        // The children have to be current before GetDescendant searches them; for this label they
        // come from LabelElement.PositionChildElements, which creates the
        // FormattedLinkEmbeddableUIElement.
        main.VerifyChildElements();
        FormattedLinkEmbeddableUIElement embeddable = (FormattedLinkEmbeddableUIElement)main.GetDescendant(typeof(FormattedLinkEmbeddableUIElement));
        Console.WriteLine("all text fits in " + label.ClientSize.Width + "x" + label.ClientSize.Height + ": " + embeddable.IsDataFullyVisible);
        TextSectionUIElement link = null;
        foreach (TextSectionUIElement section in Sections(embeddable))
        {
            // {0,3} right-aligns in three characters and {3,-3} left-aligns, so an X of 5 prints
            // as "  5" and the columns line up.
            Console.WriteLine("  {0,3},{1,3} {2,3}x{3,-3} \"{4}\"", section.Rect.X, section.Rect.Y, section.Rect.Width, section.Rect.Height, section.Text);
            // The click below needs a section whose text is exactly "scene help"; if that text
            // were laid out over more than one section, link stays null.
            if (section.Text == "scene help")
                link = section;
        }

        // The link is only marked visited, not opened.
        label.Editor.LinkClicked += delegate(object sender, LinkClickedEventArgs e) { e.OpenLink = false; };
        // Integer center of the link in client coordinates: a rectangle at X 100 with width 61
        // gives X 130.
        Point center = new Point(link.Rect.X + link.Rect.Width / 2, link.Rect.Y + link.Rect.Height / 2);
        label.ClickAt(center);
        // The cast assumes the visited-links manager is a VisitedLinksCollection; its count and
        // Contains show whether the click above registered the href.
        VisitedLinksCollection visited = (VisitedLinksCollection)label.Editor.VisitedLinksManager;
        Console.WriteLine("visited links: " + visited.Count + ", help:scenes visited: " + visited.Contains("help:scenes"));
    }

    /// <summary>
    /// Yields every TextSectionUIElement below element, depth first: a section comes before the
    /// sections inside it, and all sections under one child come before those under the next child.
    /// </summary>
    private static System.Collections.Generic.IEnumerable<TextSectionUIElement> Sections(UIElement element)
    {
        foreach (UIElement child in element.ChildElements)
        {
            TextSectionUIElement section = child as TextSectionUIElement;
            if (section != null)
                yield return section;
            foreach (TextSectionUIElement inner in Sections(child))
                yield return inner;
        }
    }

    private static void Styles()
    {
        Console.WriteLine();
        Console.WriteLine("== Style library");
        ApplicationStyleLibrary library = new ApplicationStyleLibrary();
        // Accent's DarkOrange is the only fore colour set in this method, so a DarkOrange fore
        // colour printed below can only come from this resource.
        ResourceSettings accent = library.Resources.Add("Accent");
        ((Appearance)accent.Appearance).ForeColor = Color.DarkOrange;

        StyleSetSettings day = library.StyleSets.Add("Day");
        ((Appearance)day.RoleStyles.Add("ExampleItem").States.Add(RoleState.Normal).Appearance).BackColor = Color.White;

        StyleSetSettings night = library.StyleSets.Add("Night");
        night.BasedOn = "Day";
        StateSettings hot = night.RoleStyles.Add("ExampleItem").States.Add(RoleState.HotTracked);
        ((Appearance)hot.Appearance).BackColor = Color.Navy;
        // The state takes the Accent resource by the same key that library.Resources holds.
        hot.Resources.Add("Accent");
        night.AddTargetComponent("ExampleLabel");
        library.DefaultStyleSet = "Day";

        // Navy is set on this state and White only on Day's Normal state, so the printed back and
        // fore colours show which sources CreateAppearance merged in with these flags.
        Console.WriteLine("Night ExampleItem hot-tracked, with its resource and based-on set: " + Describe(hot.CreateAppearance(true, true, true)));

        MemoryStream stream = new MemoryStream();
        // After Save the stream is positioned at its end, so the copy is loaded from a new stream
        // over the saved bytes, which starts at zero.
        library.Save(stream);
        string xml = Encoding.UTF8.GetString(stream.ToArray());
        Console.WriteLine("saved library:");
        // Printing from "<styleLibrary" drops whatever Save wrote before that element, such as an
        // XML declaration. If that text is absent, IndexOf gives -1 and Substring throws.
        Console.WriteLine(xml.Substring(xml.IndexOf("<styleLibrary", StringComparison.Ordinal)));

        ApplicationStyleLibrary copy = new ApplicationStyleLibrary();
        copy.Load(new MemoryStream(stream.ToArray()));
        Console.Write("loaded back: default " + copy.DefaultStyleSet + ", style sets");
        foreach (StyleSetSettings set in copy.StyleSets)
            Console.Write(" " + set.Key + (set.BasedOn != null ? " (based on " + set.BasedOn + ", " + set.RoleStyles.Count + " role styles, targets " + string.Join(",", set.GetTargetComponents()) + ")" : ""));
        Console.WriteLine(", resources " + copy.Resources.Count);
    }

    private static string Describe(AppearanceBase appearance)
    {
        AppearanceData data = ((Appearance)appearance).ToData();
        return "back " + Name(data.BackColor) + ", fore " + Name(data.ForeColor);
    }

    private static string Name(Color color)
    {
        // An empty colour prints as "(none)"; a named colour prints its name, such as "Navy".
        return color.IsEmpty ? "(none)" : color.Name;
    }
}

// A label that shows formatted text through the formatted link editor's element.
internal class FormattedLabel : UltraControlBase
{
    private readonly LabelElement element;
    private readonly FormattedLinkEditor editor = new FormattedLinkEditor();

    internal FormattedLabel(string markup)
    {
        // Set before the element is built, so the editor takes the owner's string as formatted
        // text.
        editor.TreatValueAs = TreatValueAs.FormattedText;
        element = new LabelElement(this, new LabelOwner(this, markup), editor);
    }

    internal FormattedLinkEditor Editor
    {
        get { return editor; }
    }

    /// <summary>
    /// Hands the base class the LabelElement as this control's element.
    /// </summary>
    protected override ControlUIElementBase ControlUIElement
    {
        get { return element; }
    }

    // Moves the pointer to the point and clicks there.
    internal void ClickAt(Point point)
    {
        // The point is in client coordinates, and PointToScreen converts it for Cursor.Position.
        // This control's own handlers then run directly in a real click's order (move, left down,
        // up, click) without any window message.
        Cursor.Position = PointToScreen(point);
        OnMouseMove(new MouseEventArgs(MouseButtons.None, 0, point.X, point.Y, 0));
        OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, point.X, point.Y, 0));
        OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, point.X, point.Y, 0));
        OnClick(EventArgs.Empty);
    }

    private class LabelElement : ControlUIElementBase
    {
        private readonly EmbeddableEditorOwnerBase owner;
        private readonly FormattedLinkEditor editor;
        private EmbeddableUIElementBase editorElement;

        internal LabelElement(Control control, EmbeddableEditorOwnerBase owner, FormattedLinkEditor editor) : base(control, null)
        {
            this.owner = owner;
            this.editor = editor;
        }

        protected override void PositionChildElements()
        {
            // Runs on each layout: the child list is cleared, and the one editor element, created
            // on the first run and reused after that, is sized to the area inside the borders and
            // added back.
            ChildElements.Clear();
            editorElement = editorElement ?? new FormattedLinkEmbeddableUIElement(this, owner, editor, null, false, false, false, false);
            editorElement.Rect = RectInsideBorders;
            ChildElements.Add(editorElement);
        }
    }

    private class LabelOwner : EmbeddableEditorOwnerBase
    {
        private readonly Control control;
        private readonly string value;

        internal LabelOwner(Control control, string value)
        {
            this.control = control;
            this.value = value;
        }

        public override object GetValue(object ownerContext)
        {
            // Both overrides ignore ownerContext: every call gets the same markup string and the
            // same control.
            return value;
        }

        public override Control GetControl(object ownerContext)
        {
            return control;
        }
    }
}
