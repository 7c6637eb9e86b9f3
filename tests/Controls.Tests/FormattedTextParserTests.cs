/*
 * Most tests parse markup through the Parse helper and then check three things: the node tree,
 * reached through RootNode, FirstChildNode, NextSiblingNode and LastChildNode; the plain text from
 * GetText(true); and the markup written back by ToString. Several tests parse ToString's output
 * again to show that the written markup reads back the same. The last test calls
 * ParsedFormattedTextValue.Parse itself, because it expects an error that the helper would fail
 * on.
 */
using System;
using System.Drawing;
using Infragistics.Win;
using Infragistics.Win.FormattedLinkLabel;
using Xunit;

namespace Controls.Tests
{
    // The rules of the formatted text parser (008's Parser and nodes): tags nest into a node tree,
    // entities become text, unknown tags keep their content, and bad attributes or markup are refused.
    public class FormattedTextParserTests
    {
        private static ParsedFormattedTextValue Parse(string markup)
        {
            Exception error;
            // The helper asks for FormattedText, and the test fails at once if the parser reports
            // an error.
            ParsedFormattedTextValue value = ParsedFormattedTextValue.Parse(markup, ParsedFormattedTextValue.ValueType.FormattedText, out error);
            Assert.Null(error);
            return value;
        }

        [Fact]
        public void NestedTagsBecomeNestedNodesAndWriteBackTheSame()
        {
            ParsedFormattedTextValue value = Parse("Lights <b>on in the <i>hall</i></b> now");

            NodeRoot root = value.RootNode;
            // The root's first child is the text node "Lights ", so the bold node is its next
            // sibling.
            NodeBase bold = root.FirstChildNode.NextSiblingNode;
            Assert.IsType<NodeBold>(bold);
            Assert.Equal("on in the ", ((NodeText)bold.FirstChildNode).Text);
            Assert.IsType<NodeItalics>(bold.LastChildNode);
            Assert.Equal("hall", ((NodeText)bold.LastChildNode.FirstChildNode).Text);
            Assert.Equal("Lights on in the hall now", value.GetText(true));
            // Here ToString writes the tags back exactly as they were given.
            Assert.Equal("Lights <b>on in the <i>hall</i></b> now", value.ToString());
        }

        [Fact]
        public void AttributesAreWrittenBackSoThatTheMarkupReadsBackTheSame()
        {
            // The &amp; and &quot; entities inside the attribute values are decoded, as the next
            // two assertions show.
            ParsedFormattedTextValue value = Parse("<p align=\"right\"><a href=\"scene?room=1&amp;level=40\" title=\"Evening &quot;dim&quot;\">go</a></p>");

            NodeAnchor anchor = (NodeAnchor)value.RootNode.FirstChildNode.FirstChildNode;
            Assert.Equal("scene?room=1&level=40", anchor.HRef);
            Assert.Equal("Evening \"dim\"", anchor.Title);
            string markup = value.ToString();
            // Whatever escaping ToString chooses, the written markup parses back to the same
            // markup and the same decoded href.
            Assert.Equal(markup, Parse(markup).ToString());
            Assert.Equal("scene?room=1&level=40", ((NodeAnchor)Parse(markup).RootNode.FirstChildNode.FirstChildNode).HRef);
        }

        [Fact]
        public void AFontColourWithoutANameIsWrittenSoThatItReadsBackTheSame()
        {
            ParsedFormattedTextValue value = Parse("<font color=\"#1e90fe\">x</font>");

            NodeFont font = (NodeFont)Parse(value.ToString()).RootNode.FirstChildNode;
            // The colours are compared by ToArgb because Color equality also compares name and
            // state, which can differ between a parsed colour and one made with FromArgb.
            Assert.Equal(Color.FromArgb(0x1e, 0x90, 0xfe).ToArgb(), font.Color.ToArgb());
        }

        [Fact]
        public void EntitiesBecomeTextAndNonBreakingSpacesMerge()
        {
            // The three &nbsp; entities in a row make one NodeNBSP with a SpaceCount of 3, and
            // GetText turns it into three spaces.
            ParsedFormattedTextValue value = Parse("1 &lt; 2 &amp;&amp; 3 &gt; 2&nbsp;&nbsp;&nbsp;ok");

            Assert.Equal("1 < 2 && 3 > 2   ok", value.GetText(true));
            Assert.Equal("1 &lt; 2 &amp;&amp; 3 &gt; 2&nbsp;&nbsp;&nbsp;ok", value.ToString());
            NodeNBSP spaces = null;
            foreach (NodeBase node in value.RootNode.ChildNodes)
                spaces = spaces ?? node as NodeNBSP;
            Assert.NotNull(spaces);
            Assert.Equal(3, spaces.SpaceCount);
        }

        [Fact]
        public void AnUnknownTagIsKeptAsNodeUnknownWithItsContent()
        {
            ParsedFormattedTextValue value = Parse("a<blink>b<b>c</b></blink>d");

            NodeBase unknown = value.RootNode.FirstChildNode.NextSiblingNode;
            Assert.IsType<NodeUnknown>(unknown);
            Assert.IsType<NodeBold>(unknown.LastChildNode);
            Assert.Equal("abcd", value.GetText(true));
            // ToString drops the unknown tag itself but keeps its content, including the nested
            // bold.
            Assert.Equal("ab<b>c</b>d", value.ToString());
        }

        [Fact]
        public void AnAttributeValueThatDoesNotParseIsLeftOut()
        {
            // The values "nosuchcolour", "big" and "middle" do not parse, while face="Verdana"
            // does.
            ParsedFormattedTextValue value = Parse("<font color=\"nosuchcolour\" size=\"big\" face=\"Verdana\">x</font><p align=\"middle\">y</p>");

            NodeFont font = (NodeFont)value.RootNode.FirstChildNode;
            Assert.Equal(Color.Empty, font.Color);
            Assert.Equal("Verdana", font.FaceName);
            // A size that was left out prints as an empty string.
            Assert.Equal("", font.FontSize.ToString());
            NodeParagraph paragraph = (NodeParagraph)font.NextSiblingNode;
            Assert.Equal(LineAlignment.Default, paragraph.HAlign);
        }

        [Fact]
        public void MarkupThatIsNotWellFormedGivesAnErrorAndNoValue()
        {
            Exception error;
            // The unquoted attribute value makes the markup not well-formed, even with AutoDetect,
            // so Parse gives null along with an error.
            ParsedFormattedTextValue value = ParsedFormattedTextValue.Parse("<font color=red>x</font>", ParsedFormattedTextValue.ValueType.AutoDetect, out error);

            Assert.Null(value);
            Assert.NotNull(error);
        }
    }
}
