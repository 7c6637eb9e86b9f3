/*
 * Turns a formatted-text markup string into a tree of nodes rooted at a NodeRoot, and holds the
 * string helpers that nodes use to read and write that markup. The static Parse creates a one-off
 * instance, whose Parse method walks an XmlTextReader over the document. Each element becomes a
 * node through CreateNode, which reads the tag name and attributes from the same shared reader.
 * Text runs are whitespace-collapsed and the entities in the table are mapped to text, with
 * consecutive &nbsp; merged into one counted node.
 */
using System;
using System.Text;
using System.Xml;
using System.Globalization;

#pragma warning disable 1591

namespace Infragistics.Win.FormattedLinkLabel
{
	internal class Parser
	{
		internal const string VALUE_POSTFIX_POINT = "pt";
		internal const string VALUE_POSTFIX_PIXEL = "px";
		internal const string VALUE_POSTFIX_PERCENT = "%";

		private NodeRoot root;
		private string document;
		/// <summary>
		/// Shared reader: Parse advances it and CreateNode reads the current element's name and
		/// attributes from it, so CreateNode is valid only while Parse is on an Element node.
		/// </summary>
		private XmlTextReader rr;

		private Parser(string document)
		{
			this.document = document;
		}

		/// <summary>
		/// A null or empty document yields an empty NodeRoot; reader exceptions on malformed markup
		/// reach the caller.
		/// </summary>
		internal static NodeRoot Parse(string document)
		{
			Parser sp = new Parser(document);
			sp.Parse();
			return sp.root;
		}

		#region NormalizeString

		/// <summary>
		/// Collapses each whitespace run to one space and turns a lone non-space whitespace char
		/// into a space. Example "a \t b": the builder starts at '\t' with "a ", skips '\t' and '
		/// ', then appends 'b' to give "a b". If nothing changes, the same instance is returned.
		/// </summary>
		static string NormalizeString(string str)
		{
			StringBuilder sb = null;
			bool lastCharWSpace = false;
			for(int i = 0; i < str.Length; i++)
			{
				char c = str[i];
				bool charWSpace = IsWhiteSpace(c);
				
				if (charWSpace)
				{
					if (lastCharWSpace || ' ' != c)
					{
						if (null == sb)
						{
							// The builder is created lazily, seeded with the i characters already
							// accepted.
							sb = new StringBuilder(str, 0, i, str.Length - 1);
						}
						
						if (lastCharWSpace)
							continue;

						c = ' ';
					}
				}

				lastCharWSpace = charWSpace;
				if (null != sb)
				{
					sb.Append(c);
				}
			}

			if (null != sb)
				return sb.ToString();

			return str;
		}

		#endregion NormalizeString

		#region Parser Add Text

		void AddTextNode(NodeBase parentNode, string text, bool normalize)
		{
			if (normalize)
			{
				text = NormalizeString(text);
			}

			parentNode.AddChildNode(new NodeText(text));
		}
		
		#endregion Parser Add Text

		#region Entity Ref translation

		/// <summary>
		/// Flat pairs of entity name then its text: even indices hold names, odd indices hold text.
		/// </summary>
		static string[] entities = new string[] {
			"nbsp", " ",
			"lt", "<",
			"gt", ">",
			"amp", "&"
		};

		internal static string FromEntityRef(string val)
		{
			for (int i = 0; i < Parser.entities.Length; i += 2)
			{
				if (val == Parser.entities[i])
				{
					return Parser.entities[1 + i];
				}
			}
			return null;
		}

		internal static string ToEntityRef(string val)
		{
			for (int i = 1; i < Parser.entities.Length; i += 2)
			{
				if (val == Parser.entities[i])
				{
					return Parser.entities[i - 1];
				}
			}
			return null;
		}

		internal static string EscapeText(string text)
		{
			// Walks backwards so that '&' is escaped first. Escaping it after '<' or '>' would
			// turn "&lt;" into "&amp;lt;".
			for (int i = Parser.entities.Length - 1; i > 1; i -= 2)
			{
				text = text.Replace(Parser.entities[i], '&' + Parser.entities[i - 1] + ';');
			}

			return text;
		}

		#endregion Entity Ref translation
		
		#region Parse

		const string NBSP = "nbsp";
		
		private void Parse()
		{
			this.root = new NodeRoot();

			if (null == this.document || 0 == this.document.Length)
				return;
			
			// Reading in Element context lets the document be a fragment with several top-level
			// elements and bare text; the null resolver means no external resource is fetched.
			this.rr = new XmlTextReader(document, XmlNodeType.Element, null);
			rr.XmlResolver          = null;
			rr.Normalization        = true;
			rr.WhitespaceHandling   = WhitespaceHandling.All;
			
			NodeBase node = this.root;

			while (this.rr.Read())
			{
				NodeBase child;
				XmlNodeType nodeType = rr.NodeType;
				switch (nodeType)
				{
					case XmlNodeType.Text:
					case XmlNodeType.CDATA:
					case XmlNodeType.Whitespace:
					case XmlNodeType.SignificantWhitespace:
						// CDATA content is kept exactly as written; every other text kind is
						// whitespace-collapsed.
						this.AddTextNode(node, rr.Value, XmlNodeType.CDATA != nodeType);
						break;

					case XmlNodeType.EntityReference:
					{
						string entityRef = rr.Name;
						string text = FromEntityRef(entityRef);
						// Entity names missing from the table map to null and add nothing.
						if (null != text && 0 < text.Length)
						{
							if (Parser.NBSP == entityRef)
							{
								// Consecutive &nbsp; entities merge into one node with a count,
								// and are never whitespace-normalised.
								if (node.LastChildNode is NodeNBSP)
								{
									NodeNBSP nbsp = (NodeNBSP)node.LastChildNode;
									++nbsp.SpaceCount;
								}
								else
								{
									NodeNBSP nbsp = new NodeNBSP();
									nbsp.SpaceCount = 1;
									node.AddChildNode(nbsp); // nbsps will never be normalized
								}
							}
							else
							{
								this.AddTextNode(node, text, false);
							}
						}
						break;
					}
					case XmlNodeType.Element:
						child = this.CreateNode();		
						node.AddChildNode(child);
						if (false == this.rr.IsEmptyElement)
						{
							// Only non-empty elements become the parent for what follows, so <br/>
							// does not swallow later siblings.
							node = child;
						}

						break;
					case XmlNodeType.EndElement:
						node = node.Parent;
						// An unmatched end tag would leave no parent, so the walk falls back to
						// the root.
						if (null == node)
							node = this.root;

						break;
					case XmlNodeType.Attribute:
						// inside CreateNode()
						break;
				}
			}
		}

		private NodeBase CreateNode()
		{
			// Tag names match case-insensitively; unlisted tags become NodeUnknown and still nest
			// their content.
			string name = rr.Name.ToLower();
			NodeBase node;
			switch (name)
			{
				default:
					node = new NodeUnknown();
					break;
				case "span":
					node = new NodeSpan();
					break;
				case "strong":
					node = new NodeStrong();
					break;
				case "u":
					node = new NodeUnderline();
					break;
				case "a":
					node = new NodeAnchor();
					break;
				case "b":
					node = new NodeBold();
					break;
				case "br":
					node = new NodeBreakLine();
					break;
				case "em":
					node = new NodeEmphasize();
					break;
				case "font":
					node = new NodeFont();
					break;
				case "i":
					node = new NodeItalics();
					break;
				case "p":
					node = new NodeParagraph();
					break;
			}

			if (rr.HasAttributes)
			{
				node.ReadAttributes(this.rr);
				// ReadAttributes leaves the reader on an attribute; moving back is needed because
				// Parse checks IsEmptyElement on the element right after this returns.
				rr.MoveToElement();
			}

			return node;
		}

		#endregion Parse

		
		#region Miscelaneous static utility methods


		internal static bool IsWhiteSpace(string text)
		{			
			return IsWhiteSpace(text, 0, text.Length);
		}


		/// <summary>
		/// An empty range (length 0) counts as whitespace.
		/// </summary>
		internal static bool IsWhiteSpace(string text, int index, int length)
		{
			int count = (index + length) - 1;
			for (int i = index; i <= count; i++)
			{				
				if (!IsWhiteSpace(text, i))
				{
					return false;
				}
			}
			return true;
		}


		internal static bool IsWhiteSpace(string text, int index)
		{
			return IsWhiteSpace(text[index]);
		}


		internal static bool IsWhiteSpace(char c)
		{
			return System.Char.IsWhiteSpace(c);
		}

		internal static string EscapeAttributeValue(string attributeValue)
		{
			// '&' is escaped first so the entities added afterwards are not escaped again; '"' is
			// escaped because AppendAttribute wraps values in double quotes.
			return attributeValue.Replace("&", "&amp;").Replace("<", "&lt;").Replace("\"", "&quot;");
		}

		internal static string EscapeAttributeName(string attributeName)
		{
			return attributeName;
		}

		internal static void AppendAttribute(StringBuilder sb, string attributeName, string attributeValue)
		{
			AppendAttribute(sb, attributeName, attributeValue, true);
		}

		internal static void AppendAttribute(StringBuilder sb, string attributeName, string attributeValue, bool prependSpace)
		{
			if (prependSpace)
				sb.Append(' ');

			sb.Append(EscapeAttributeName(attributeName));
			sb.Append('=');
			sb.Append('"').Append(EscapeAttributeValue(attributeValue)).Append('"');
		}

		internal static bool StringEquals(string aa, string bb, bool caseInsensitive)
		{
			return 0 == System.String.Compare(aa, bb, caseInsensitive, CultureInfo.CurrentCulture);
		}

		internal static string Substring(string str, int startIndex)
		{
			if (startIndex == 0)
				return str;

			return str.Substring(startIndex);
		}

		internal static string Substring(string str, int startIndex, int length)
		{
			if (startIndex == 0 && length == str.Length)
				return str;

			return str.Substring(startIndex, length);
		}

		/// <summary>
		/// Clamps instead of throwing: a negative start becomes 0 and an overlong length is cut.
		/// Example "hello", start 3, length 10 gives length 2 and "lo".
		/// </summary>
		internal static string SafeSubstring(string str, int startIndex, int length)
		{
			if (startIndex < 0)
			{
				startIndex = 0;
			}
			
			if (startIndex >= str.Length)
			{
				return string.Empty;	
			}

			if (length <= 0)
			{
				return string.Empty;
			}

			int len = str.Length;

			if (startIndex + length - 1 >= len)
			{
				length = len - startIndex;
			}

			if (length <= 0)
			{
				return string.Empty;
			}

			return Parser.Substring(str, startIndex, length);
		}


		/// <summary>
		/// Removes only a matching pair of outer quotes, e.g. 'x' to x; "x' stays unchanged.
		/// </summary>
		internal static string TrimQuotes(string str)
		{
			if (2 <= str.Length)
			{
				char charStart = str[0];
				char charEnd = str[str.Length - 1];
				if (('\'' == charStart && '\'' == charEnd) ||
					('"' == charStart && '"' == charEnd))
				{
					str = str.Substring(1, str.Length - 2);
				}
			}
			return str;
		}

		internal static int ParseInt(string str)
		{
			// Parsing uses the current culture and throws on text it cannot read.
			return System.Int32.Parse(str, NumberStyles.Number);
		}

		internal static float ParseFloat(string str)
		{
			return System.Single.Parse(str, NumberStyles.Number);
		}

		#endregion Miscellaneous Static Utility Methods
	}
}

#pragma warning restore 1591
