// Example: puts 008's public entry points to work on input made here, and prints what they computed:
// formatted text with a link, parsed and laid out by the piece's Parser and nodes in a small label and
// clicked; a value list dropped down by the piece's ValueListDropDown and moved through with keys; and
// a style library built, merged, saved and loaded by ApplicationStyleLibrary and StyleManager.
// Usage (needs a display, e.g. under Xvfb): mono bin/Debug/FormattedText.exe

using System;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using Infragistics.Win;
using Infragistics.Win.AppStyling;
using Infragistics.Win.AppStyling.Definitions;
using Infragistics.Win.AppStyling.Runtime;
using Infragistics.Win.FormattedLinkLabel;
using Appearance = Infragistics.Win.Appearance;
using LinkClickedEventArgs = Infragistics.Win.FormattedLinkLabel.LinkClickedEventArgs;

[assembly: AssemblyStyleInfo(typeof(ExampleStyleInfo))]

internal static class Program
{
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
            form.Text = "Formatted text, value list";
            form.StartPosition = FormStartPosition.Manual;
            form.Bounds = new Rectangle(40, 40, 420, 260);
            FormattedLabel label = new FormattedLabel(Markup);
            label.Bounds = new Rectangle(10, 10, 280, 120);
            label.BackColor = Color.White;
            ValueListEdit edit = new ValueListEdit();
            edit.Bounds = new Rectangle(10, 150, 160, 22);
            form.Controls.Add(label);
            form.Controls.Add(edit);
            form.Show();
            Application.DoEvents();

            Label(label);
            DropDown(edit);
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
        value = ParsedFormattedTextValue.Parse("http://localhost/help", ParsedFormattedTextValue.ValueType.AutoDetect, out error);
        Console.WriteLine("a URL becomes a link: " + value);
        value = ParsedFormattedTextValue.Parse("line one\r\nline <two>", ParsedFormattedTextValue.ValueType.Raw, out error);
        Console.WriteLine("raw text keeps its lines: " + value);
        value = ParsedFormattedTextValue.Parse("<b>not closed", ParsedFormattedTextValue.ValueType.FormattedText, out error);
        Console.WriteLine("bad markup: " + (value == null ? "no value, " + error.GetType().Name : value.ToString()));
    }

    private static void Label(FormattedLabel label)
    {
        Console.WriteLine();
        Console.WriteLine("== Formatted link label");
        UIElement main = label.MainUIElement;
        main.VerifyChildElements();
        FormattedLinkEmbeddableUIElement embeddable = (FormattedLinkEmbeddableUIElement)main.GetDescendant(typeof(FormattedLinkEmbeddableUIElement));
        Console.WriteLine("all text fits in " + label.ClientSize.Width + "x" + label.ClientSize.Height + ": " + embeddable.IsDataFullyVisible);
        TextSectionUIElement link = null;
        foreach (TextSectionUIElement section in Sections(embeddable))
        {
            Console.WriteLine("  {0,3},{1,3} {2,3}x{3,-3} \"{4}\"", section.Rect.X, section.Rect.Y, section.Rect.Width, section.Rect.Height, section.Text);
            if (section.Text == "scene help")
                link = section;
        }

        label.Editor.LinkClicked += delegate(object sender, LinkClickedEventArgs e)
        {
            Console.WriteLine("link clicked: href=" + e.LinkRef + " text=\"" + e.LinkText + "\"");
            e.OpenLink = false;
        };
        Point center = new Point(link.Rect.X + link.Rect.Width / 2, link.Rect.Y + link.Rect.Height / 2);
        label.ClickAt(center);
        VisitedLinksCollection visited = (VisitedLinksCollection)label.Editor.VisitedLinksManager;
        Console.WriteLine("visited links: " + visited.Count + ", help:scenes visited: " + visited.Contains("help:scenes"));

        label.Size = new Size(120, 40);
        Application.DoEvents();
        main.VerifyChildElements();
        embeddable.VerifyChildElements();
        Console.WriteLine("all text fits in " + label.ClientSize.Width + "x" + label.ClientSize.Height + ": " + embeddable.IsDataFullyVisible);
    }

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

    private static void DropDown(ValueListEdit edit)
    {
        Console.WriteLine();
        Console.WriteLine("== Value list drop-down");
        ValueList list = edit.ValueList;
        string[] devices = { "Dimmer", "Dimmer 3-way", "Keypad", "Keypad 3-way", "Relay", "Relay 3-way", "Lamp module",
            "Appliance module", "Table top", "USB bridge", "RS232 bridge", "Ethernet bridge" };
        for (int i = 0; i < devices.Length; i++)
            list.ValueListItems.Add(i + 1, devices[i]);
        list.MaxDropDownItems = 5;
        list.SelectedIndexChanged += delegate { Console.WriteLine("selected: " + list.ValueListItems[list.SelectedItemIndex].DisplayText); };
        list.SelectionChangeCommitted += delegate { Console.WriteLine("selection committed: item " + list.SelectedItemIndex); };

        Rectangle editRect = edit.RectangleToScreen(edit.ClientRectangle);
        Console.WriteLine("dropped down: " + list.ShowDropDown(editRect, 2) + ", under the edit at " + editRect);
        Application.DoEvents();
        Control dropDown = DropDownControl(edit);
        Console.WriteLine("list window: " + dropDown.RectangleToScreen(dropDown.ClientRectangle));
        Rows(dropDown);
        list.PerformAction(ValueListDropDownAction.SelectNextItem);
        list.PerformAction(ValueListDropDownAction.PageDown);
        Application.DoEvents();
        Rows(dropDown);
        list.PerformAction(ValueListDropDownAction.CommitSelection);
        list.PerformAction(ValueListDropDownAction.CloseDropDown);
        Console.WriteLine("still dropped down: " + list.IsDroppedDown);
    }

    private static Control DropDownControl(Control owner)
    {
        foreach (Form form in Application.OpenForms)
        {
            if (form != owner.FindForm() && form.Controls.Count > 0)
                return form.Controls[0];
        }
        return null;
    }

    // The rows the drop-down's elements show, and whether it has a scroll bar.
    private static void Rows(Control dropDown)
    {
        UIElement main = ((UltraControlBase)dropDown).MainUIElement;
        main.VerifyChildElements();
        StringBuilder rows = new StringBuilder();
        bool scrollBar = false;
        foreach (UIElement child in main.ChildElements)
        {
            scrollBar |= child is Infragistics.Win.UltraWinScrollBar.ScrollBarUIElement;
            foreach (UIElement row in child.ChildElements)
            {
                ValueListItemUIElement item = row as ValueListItemUIElement;
                if (item != null)
                    rows.Append(" [" + item.ListIndex + "] " + item.ValueListItem.DisplayText + " @" + item.Rect.Y);
            }
        }
        Console.WriteLine("rows:" + rows + (scrollBar ? ", with a scroll bar" : ""));
    }

    private static void Styles()
    {
        Console.WriteLine();
        Console.WriteLine("== Style library");
        StyleManager.StyleChanged += delegate { Console.WriteLine("style manager: styles changed"); };
        ApplicationStyleLibrary library = new ApplicationStyleLibrary();
        ResourceSettings accent = library.Resources.Add("Accent");
        ((Appearance)accent.Appearance).ForeColor = Color.DarkOrange;

        StyleSetSettings day = library.StyleSets.Add("Day");
        ((Appearance)day.RoleStyles.Add("ExampleItem").States.Add(RoleState.Normal).Appearance).BackColor = Color.White;
        ((Appearance)day.RoleStyles.Add("ExampleBase").States.Add(RoleState.Normal).Appearance).FontData.Bold = DefaultableBoolean.True;

        StyleSetSettings night = library.StyleSets.Add("Night");
        night.BasedOn = "Day";
        StateSettings hot = night.RoleStyles.Add("ExampleItem").States.Add(RoleState.HotTracked);
        ((Appearance)hot.Appearance).BackColor = Color.Navy;
        hot.Resources.Add("Accent");
        night.AddTargetComponent("ExampleLabel");
        library.DefaultStyleSet = "Day";

        Console.WriteLine("Night ExampleItem hot-tracked, own settings only: " + Describe(hot.CreateAppearance(false, false, false)));
        Console.WriteLine("with resources, base roles and based-on sets: " + Describe(hot.CreateAppearance(true, true, true)));

        MemoryStream stream = new MemoryStream();
        library.Save(stream);
        string xml = Encoding.UTF8.GetString(stream.ToArray());
        Console.WriteLine("saved library:");
        Console.WriteLine(xml.Substring(xml.IndexOf("<styleLibrary", StringComparison.Ordinal)));

        library.UpdateStyleManager();
        foreach (string component in new string[] { "ExampleLabel", "OtherControl" })
        {
            ComponentRole componentRole = new ComponentRole(component);
            UIRole role = StyleManager.FromComponentRole(componentRole).GetRole(componentRole, "ExampleItem");
            AppearanceData data = new AppearanceData();
            AppearancePropFlags flags = AppearancePropFlags.AllRender;
            role.ResolveAppearance(ref data, ref flags, RoleState.HotTracked);
            StyleSetSettings target = library.GetTargetStyleSet(component);
            Console.WriteLine(component + " (style set " + (target != null ? target.Key : library.DefaultStyleSet + ", the default") + ") ExampleItem hot-tracked: " + Describe(data));
        }

        ApplicationStyleLibrary copy = new ApplicationStyleLibrary();
        copy.LoadFromStyleManager();
        Console.Write("loaded back: default " + copy.DefaultStyleSet + ", style sets");
        foreach (StyleSetSettings set in copy.StyleSets)
            Console.Write(" " + set.Key + (set.BasedOn != null ? " (based on " + set.BasedOn + ", " + set.RoleStyles.Count + " role styles, targets " + string.Join(",", set.GetTargetComponents()) + ")" : ""));
        Console.WriteLine(", resources " + copy.Resources.Count);
        Console.Write("registered roles:");
        foreach (RoleNode node in copy.RootRoles)
            Console.Write(" " + node.Name + (node.ChildRoles.Count > 0 ? " > " + node.ChildRoles[0].Name : ""));
        Console.WriteLine();
    }

    private static string Describe(AppearanceBase appearance)
    {
        return Describe(((Appearance)appearance).ToData());
    }

    private static string Describe(AppearanceData data)
    {
        return "back " + Name(data.BackColor) + ", fore " + Name(data.ForeColor) + ", bold " + data.FontData.Bold;
    }

    private static string Name(Color color)
    {
        return color.IsEmpty ? "(none)" : color.Name;
    }
}

// Registers the example's roles: ExampleItem takes what it does not set from ExampleBase.
internal class ExampleStyleInfo : AssemblyStyleInfo
{
    public override UIRoleDefinition[] GetRoles()
    {
        return new UIRoleDefinition[]
        {
            new UIRoleDefinition("ExampleBase", null),
            new UIRoleDefinition("ExampleItem", "ExampleBase", RoleState.Normal | RoleState.HotTracked)
        };
    }
}

// A label that shows formatted text through the formatted link editor's element.
internal class FormattedLabel : UltraControlBase
{
    private readonly LabelElement element;
    private readonly FormattedLinkEditor editor = new FormattedLinkEditor();

    internal FormattedLabel(string markup)
    {
        editor.TreatValueAs = TreatValueAs.FormattedText;
        element = new LabelElement(this, new LabelOwner(this, markup), editor);
    }

    internal FormattedLinkEditor Editor
    {
        get { return editor; }
    }

    protected override ControlUIElementBase ControlUIElement
    {
        get { return element; }
    }

    // Moves the pointer to the point and clicks there.
    internal void ClickAt(Point point)
    {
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
            return value;
        }

        public override Control GetControl(object ownerContext)
        {
            return control;
        }
    }
}

// An edit area that owns a value list and drops it down.
internal class ValueListEdit : Control, IValueListOwner
{
    private readonly ValueList valueList;

    internal ValueListEdit()
    {
        valueList = new ValueList(this);
        BackColor = Color.White;
    }

    internal ValueList ValueList
    {
        get { return valueList; }
    }

    Control IValueListOwner.Control { get { return this; } }
    IUltraControl IValueListOwner.UltraControl { get { return null; } }
    ImageList IValueListOwner.ImageList { get { return null; } }
    Infragistics.Win.UltraWinScrollBar.ScrollBarLook IValueListOwner.ScrollBarLook { get { return null; } }

    void IValueListOwner.OnCloseUp()
    {
        Console.WriteLine("owner told of the close-up");
    }

    void IValueListOwner.ResolveValueListAppearance(ref AppearanceData appData, AppearancePropFlags requestedProps)
    {
    }
}
