using System;
using System.ComponentModel.Design.Serialization;
using System.ComponentModel;
using System.Drawing.Design;
using Infragistics.Win.UltraWinToolTip;

namespace Infragistics.Win.FormattedLinkLabel
{
	/// <summary>
	/// ParsedFormattedTextValue class. Can be used to track down text value parsing errors, also
	/// if used with the Text property of UltraLabel may result in reduction of loading times 
	/// since a pre-parsed value will be assigned to the UltraLabel control.
	/// </summary>
	[TypeConverter(typeof(ParsedFormattedTextValueTypeConverter))]
	[Editor(typeof(ParsedFormattedTextValueEditor), typeof(UITypeEditor))]
	[Serializable()]
	public class ParsedFormattedTextValue
	{
		private NodeRoot rootNode;

		private ParsedFormattedTextValue(NodeRoot rootNode)
		{
			if (null == rootNode)
				throw new ArgumentNullException();

			this.rootNode = rootNode;
		}

		/// <summary>
		/// Determines how a value passed to the parser is interpreted.
		/// </summary>
		public enum ValueType
		{
			/// <summary>
			/// The kind of value is detected from its content.
			/// </summary>
			AutoDetect = 0,

			/// <summary>
			/// The value is treated as raw text.
			/// </summary>
			Raw = 1,

			/// <summary>
			/// The value is treated as a URL.
			/// </summary>
			URL = 2,

			/// <summary>
			/// The value is treated as formatted text.
			/// </summary>
			FormattedText = 3
		}

		internal static ValueType ToValueType(TreatValueAs treatValueAs)
		{
			switch(treatValueAs)
			{
				default:
				case TreatValueAs.Auto:
					return ValueType.AutoDetect;

				case TreatValueAs.URL:
					return ValueType.URL;

				case TreatValueAs.FormattedText:
					return ValueType.FormattedText;
			}
		}

		/// <summary>
		/// Order of tries: an existing parsed value is returned as is, then Uri, then markup, then
		/// URL, and finally raw text. Null or empty input always ends up as an empty root.
		/// </summary>
		private static ParsedFormattedTextValue AutoDetectAndParse(object value, ValueType valueType, out Exception error)
		{
			error = null;

			// always return, in case it is the same one already parsed
			ParsedFormattedTextValue pftv = value as ParsedFormattedTextValue;
			if (null != pftv)
				return pftv;

			// if we think it is a URL then treat it as such
			if (ValueType.AutoDetect == valueType || ValueType.URL == valueType)
			{
				if (value is Uri)
				{
					Uri uri = (Uri)value;
					// The Uri is turned into a string and parsed again as a URL, which skips the
					// markup check.
					return AutoDetectAndParse(uri.ToString(), ValueType.URL, out error);
				}
			}

			string valueString = (null != value) ? value.ToString() : null;

			if (null != valueString && 0 != valueString.Length)
			{
				if (ValueType.AutoDetect == valueType || ValueType.FormattedText == valueType)
				{
					bool tryParseFormattedText = ValueType.FormattedText == valueType;

					// we determine if it is a formatted text string by checking if there is at least at tag in it
					if (ValueType.AutoDetect == valueType)
					{
						
						// Auto-detect counts the value as markup if '<' and a letter are followed
						// by '>' anywhere later, even across newlines. So "a <b text>" counts as
						// markup too.
						System.Text.RegularExpressions.Regex r = new System.Text.RegularExpressions.Regex("\\<[a-zA-Z].*\\>", System.Text.RegularExpressions.RegexOptions.Singleline);
						if (r.IsMatch(valueString))
						{
							tryParseFormattedText = true;
						}
					}

					if (tryParseFormattedText)
					{
						ParsedFormattedTextValue pftv2 = ParseFormattedText(valueString, out error);
						// A parse error is returned at once with a null value rather than falling
						// back to URL or raw text. Only a null result with no error would fall
						// through.
						if (null != pftv2 || null != error)
							return pftv2;
					}
				}

				if (ValueType.AutoDetect == valueType || ValueType.URL == valueType)
				{
					bool tryParsingUri = ValueType.URL == valueType;

					if (ValueType.AutoDetect == valueType)
					{
						// if it can be parsed as a URI then treat as such. otherwise
						// go back to treating it as a raw string
						//
						try
						{
							// Only relative or malformed strings make the Uri constructor throw.
							// Any absolute URI string becomes a link.
							new Uri(valueString);
							tryParsingUri = true;
						}
						catch 
						{
							// do nothing since we're autodetecting
						}
					}

					if(tryParsingUri)
					{
						NodeAnchor node = new NodeAnchor();
						node.HRef = valueString;
						node.AddChildNode(new NodeText(valueString));
						NodeRoot root = new NodeRoot();
						root.AddChildNode(node);

						return new ParsedFormattedTextValue(root);
					}
				}
			}

			// otherwise, treat its string representation as raw text
			{
				NodeRoot root = new NodeRoot();

				// add text to the root node
				if (null != valueString && 0 < valueString.Length)
				{
					// "\r\n" splits into an empty entry between the two. Empty entries are
					// skipped, but a break is still added after each non-empty line that is not
					// last. For example "a\r\nb" gives text a, break, text b.
					string[] lineArr = valueString.Split('\r', '\n');
					if (null == lineArr)
						lineArr = new string[]{ valueString };

					for (int i = 0; i < lineArr.Length; i++)
					{
						string str = lineArr[i];
						if (null == str || 0 == str.Length)
							continue;
                
						root.AddChildNode(new NodeText(str));
						// The break depends on the position in the split array and not on whether
						// a later line is non-empty, so a trailing newline still adds a final
						// break.
						if ((1 + i) < lineArr.Length)
						{
							root.AddChildNode(new NodeBreakLine());
						}
					}
				}

				return new ParsedFormattedTextValue(root);
			}
		}

		/// <summary>
		/// Returns null with error set on failure. A null root from the parser is reported as a
		/// generic error.
		/// </summary>
		private static ParsedFormattedTextValue ParseFormattedText(string formattedText, out Exception error)
		{
			error = null;

			try
			{
				NodeRoot rootNode = Parser.Parse(formattedText);
				if (null != rootNode)
				{
					return new ParsedFormattedTextValue(rootNode);
				}
				else
				{
					error = new Exception("Unknown error.");
				}
			}
			catch(Exception e)
			{
				error = e;
			}

			return null;
		}

		/// <summary>
		/// Parses the input 'value' for a supplied 'valueType'
		/// </summary>
		/// <param name="value">The text or a type that will be typeconverted into text. This can also be of type ParsedFormattedTextValue, if you want to return that particular instance back to the caller.</param>
		/// <param name="valueType">Determines the type of value the passed in param represents.</param>
		/// <param name="error">In case the input value could not be parsed, an error describing the problem is returned to the caller.</param>
		/// <returns>A new instance of ParsedFormattedTextValue</returns>
		public static ParsedFormattedTextValue Parse(object value, ValueType valueType, out Exception error)
		{
			return AutoDetectAndParse(value, valueType, out error);
		}

		/// <summary>
		/// Returns the underlying text of this instance.
		/// </summary>
		/// <param name="withoutFormatting">If true, the returned string will only contain raw text, no formatting info.</param>
		/// <returns>A string.</returns>
		public string GetText(bool withoutFormatting)
		{
			return this.RootNode.GetText(withoutFormatting);
		}

		internal NodeRoot RootNode
		{
			get
			{
				return this.rootNode;
			}
		}

		/// <summary>
		/// Returns the underlying text of this instance including its formatting info.
		/// </summary>
		/// <returns>A string.</returns>
		public override string ToString()
		{
			return this.GetText(false);
		}
	}
}
