/*
 * Holds the inline style of one node, parsed from a "name:value;…" string into AppearanceData plus
 * a font size and a minimum width. Parse splits the string and feeds each pair to SetAttribute.
 * GetStyleString writes the set values back in the same form. ResolveAppearance applies the font
 * size and merges the stored appearance into a caller's AppearanceData under the caller's flags.
 */
using System;
using System.Text;

namespace Infragistics.Win.FormattedLinkLabel
{
	internal class StyleInfo
	{
		internal const string ATTRIBUTE_COLOR = "color";
		internal const string ATTRIBUTE_BACK_COLOR = "background-color";
		internal const string ATTRIBUTE_FONT_FAMILY = "font-family";
		internal const string ATTRIBUTE_FONT_STYLE = "font-style";
		internal const string ATTRIBUTE_FONT_WEIGHT = "font-weight";
		internal const string ATTRIBUTE_FONT_SIZE = "font-size";

		// NOTE: this only partially supports the 'width' style attribute. only 
		// 'min-width' is currently supported.
		internal const string ATTRIBUTE_MIN_WIDTH = "min-width";
		/// <summary>
		/// Null means no min-width, which is also what "auto" sets.
		/// </summary>
		internal DimensionInfo minWidthInfo;

		internal AppearanceData appData = new AppearanceData();
		internal NodeFont.FontSizeInfo fontSizeInfo = NodeFont.FontSizeInfo.DefaultSize;

		internal StyleInfo()
		{
		}

		/// <summary>
		/// A non-negative integer measured either in pixels or as a percentage; its fields are set
		/// only in the constructor.
		/// </summary>
		internal class DimensionInfo
		{
			int val;
			bool isPercentage;
			internal DimensionInfo(int val, bool isPercentage)
			{
				if (val < 0)
				{
					throw new ArgumentOutOfRangeException("val", val, "Val must be non-negative.");
				}
				
				this.val = val;
				this.isPercentage = isPercentage;
			}

			public int Value
			{
				get { return this.val; }
			}

			public bool IsPercentage
			{
				get { return this.isPercentage; }
			}

			public override string ToString()
			{
				// XmlConvert writes the number culture-independently, e.g. 120 with pixels gives
				// "120px".
				string str = System.Xml.XmlConvert.ToString(this.val);

				if (this.IsPercentage)
					str += "%";
				else
					str += "px";

				return str;
			}

			/// <summary>
			/// Returns null instead of throwing. "50%" gives 50 as a percentage and "120px" gives
			/// 120 pixels. "12pt" has no known unit and "px" has no number, so both give null.
			/// "-5px" fails the constructor's check and also gives null.
			/// </summary>
			public static DimensionInfo Parse(string str)
			{
				try
				{
					int idx = str.IndexOf("%");
					if (idx >= 0)
					{
						str = str.Substring(0, idx);
					}		
					else if (str.EndsWith("px"))
					{
						str = str.Substring(0, str.Length - 2);
					}
					else
					{
						return null;
					}

					if (0 >= str.Length)
					{
						return null;
					}

					int val = Parser.ParseInt(str);
					return new DimensionInfo(val, idx >= 0);
				}
				catch
				{
					return null;
				}
			}
		}

		#region Parse

		internal static StyleInfo Parse(string inlineStyleString)
		{
			string[] values = inlineStyleString.Split(';');

			if (values == null || values.Length == 0)
				return null;

			StyleInfo si = new StyleInfo();

			foreach (string s in values)
			{
				// Declarations that do not split into exactly two parts on ':' are skipped,
				// including any value that itself contains a colon.
				string[] nameValuePair = s.Split(':');
				if (2 != nameValuePair.Length)
					continue;

				// Names match the constants case-sensitively and unknown names are ignored; values
				// lose surrounding whitespace and one pair of quotes.
				string name = nameValuePair[0].Trim();
				string valueStr = Parser.TrimQuotes(nameValuePair[1].Trim());
				
				si.SetAttribute(name, valueStr);
			}
			return si;
		}

		#endregion //Parse

		#region SetAttribute

		private void SetAttribute(string name, object valueObj)
		{
			string val = (null != valueObj) ? valueObj.ToString() : null;

			switch (name)
			{
				case ATTRIBUTE_COLOR:
					{
						System.Drawing.Color clr;
                        NodeFont.ParseColor(val, out clr);
                        
						this.appData.ForeColor = clr;
						break;
					}
				case ATTRIBUTE_BACK_COLOR:
					{
						System.Drawing.Color clr;
                        NodeFont.ParseColor(val, out clr);

						this.appData.BackColor = clr;
						break;
					}
				case ATTRIBUTE_FONT_FAMILY:
					// An empty family is stored as null, so GetStyleString omits it.
					this.appData.FontData.Name = (val != null && val.Length > 0) ? val : null;
					break;
				case ATTRIBUTE_FONT_STYLE:
					if (Parser.StringEquals(@"italic", val, true) || Parser.StringEquals(@"oblique", val, true))
					{
						this.appData.FontData.Italic = DefaultableBoolean.True;
					}
					else if (Parser.StringEquals(@"normal", val, true))
					{
						this.appData.FontData.Italic = DefaultableBoolean.False;
					}
					else if (this.appData.HasFontData)
					{
						this.appData.FontData.Italic = DefaultableBoolean.Default;
					}
					break;
				case ATTRIBUTE_FONT_WEIGHT:
					if (Parser.StringEquals(@"bold", val, true))
					{
						this.appData.FontData.Bold = DefaultableBoolean.True;
					}
					else if (Parser.StringEquals(@"normal", val, true))
					{
						this.appData.FontData.Bold = DefaultableBoolean.False;
					}
					else if (this.appData.HasFontData)
					{
						this.appData.FontData.Bold = DefaultableBoolean.Default;
					}
					break;
				case ATTRIBUTE_FONT_SIZE:
					{
		                NodeFont.ParseFontSize(val, out this.fontSizeInfo);
						break;
					}
				case ATTRIBUTE_MIN_WIDTH:
					if (Parser.StringEquals(@"auto", val, true))
					{
						this.minWidthInfo = null;						
					}
					else
					{
						// A null value, as RemoveAttribute passes, makes Parse throw internally
						// and so clears the width to null.
						this.minWidthInfo = DimensionInfo.Parse(val);
					}
					break;
			}
		}

		internal void RemoveAttribute(string name)
		{
			this.SetAttribute(name, null);
		}

		#endregion //SetAttribute

		#region Clone
		
		internal StyleInfo Clone()
		{
			// Shallow copy: the minWidthInfo reference is shared between the clone and the
			// original.
			StyleInfo theClone = (StyleInfo)this.MemberwiseClone();
			return theClone;
		}

		#endregion //Clone
		
		#region GetAttributes
		
		private void AppendStyleAttribute(StringBuilder sb, string attributeName, string attributeValue)
		{
			// Entries with an empty name or value are dropped; ';' goes only between entries, e.g.
			// "font-family:Arial;font-weight:bold".
			if (attributeName.Length > 0 && attributeValue.Length > 0)
			{
				if (sb.Length > 0)
					sb.Append(';');

				sb.Append(attributeName).Append(':').Append(attributeValue);
			}
		}

		internal string GetStyleString()
		{
			StringBuilder sb = new StringBuilder();

			if (this.appData.HasPropertyBeenSet(AppearancePropFlags.ForeColor))
			{
				string str = NodeFont.ConvertToString(this.appData.ForeColor);

				if (null != str && 0 < str.Length)
				{
					this.AppendStyleAttribute(sb, ATTRIBUTE_COLOR, str);
				}
			}

			if (this.appData.HasPropertyBeenSet(AppearancePropFlags.BackColor))
			{
				string str = NodeFont.ConvertToString(this.appData.BackColor);
				if (null != str && 0 < str.Length)
				{
					this.AppendStyleAttribute(sb, ATTRIBUTE_BACK_COLOR, str);
				}
			}

			// name
			string name = this.appData.FontData.Name;
			if (null != name && 0 < name.Length)
			{
				this.AppendStyleAttribute(sb, ATTRIBUTE_FONT_FAMILY, name);
			}

			// italic
			if (DefaultableBoolean.True == this.appData.FontData.Italic)
			{
				this.AppendStyleAttribute(sb, ATTRIBUTE_FONT_STYLE, "italic");
			}

			// bold
			if (DefaultableBoolean.True == this.appData.FontData.Bold)
			{
				this.AppendStyleAttribute(sb, ATTRIBUTE_FONT_WEIGHT, "bold");
			}

			string fontSizeStr = this.fontSizeInfo.ToString();
			if (null != fontSizeStr && 0 < fontSizeStr.Length)
			{
				this.AppendStyleAttribute(sb, ATTRIBUTE_FONT_SIZE, fontSizeStr);
			}

			// min-width
			if (null != minWidthInfo)
			{
				string minWidthStr = minWidthInfo.ToString();
				if (null != minWidthStr && 0 < minWidthStr.Length)
				{
					this.AppendStyleAttribute(sb, ATTRIBUTE_MIN_WIDTH, minWidthStr);
				}
			}

			return sb.ToString();
		}

		internal void GetAttributes(StringBuilder sb)
		{
			string styleStr = this.GetStyleString();
			if (null != styleStr && 0 < styleStr.Length)
			{
				Parser.AppendAttribute(sb, "style", styleStr);
			}
		}
		#endregion //GetAttributes

		internal void ResolveAppearance(ref AppearanceData appData, 
			ref ResolveAppearanceContext info)
		{
			// Font size is resolved before the stored appearance is merged in.
			this.fontSizeInfo.ResolveAppearance(ref appData, ref info);

			AppearanceData.Merge(ref appData, ref this.appData, ref info.flags);
		}

		/// <summary>
		/// Only font size and appearance are compared; minWidthInfo is not.
		/// </summary>
		internal bool Equals(StyleInfo style)
		{
			if (!this.fontSizeInfo.Equals(style.fontSizeInfo))
				return false;

			if (!CompareAppearances(ref this.appData, ref style.appData))
				return false;

			return true;
		}

		internal static bool CompareAppearances(ref AppearanceData a, ref AppearanceData b)
		{
			// Font data is compared only when at least one side has it.
			return (a.Equals(b) && 
				((!a.HasFontData && !b.HasFontData) || (a.FontData.Equals(b.FontData))));
		}
	}
}
