using System;
using System.Drawing;
using System.Globalization;
using System.Text;

namespace Infragistics.Win.FormattedLinkLabel
{
	/// <summary>
	/// Defines the attributes for some inline text.
	/// </summary>
	internal class NodeFont : NodeInline
	{
		///<summary>XML element name.</summary>
		public const string XML_ELEMENT_NAME = "font";

		///<summary>The name of the XML element that this node represents.</summary>
		public override string XmlElementName { get { return XML_ELEMENT_NAME; } }

		#region Structs

		/// <summary>
		/// Carries size info.
		/// </summary>
		internal struct FontSizeInfo
		{
			/// <summary>
			/// Default font size -- inherit from layout subrect or layout rect
			/// </summary>
			public const float DEFAULT_SIZE = float.MinValue;

			/// <summary>
			/// DEFAULT_SIZE (float.MinValue) marks an unset size; ToString gives an empty string
			/// and resolution leaves the font size alone.
			/// </summary>
			private float size;
			private bool isSizeRelative;
			private bool isSizeInPoints;

			internal FontSizeInfo(float size, bool isSizeRelative, bool isSizeInPoints)
			{
				this.size = size;
				this.isSizeInPoints = isSizeInPoints;
				this.isSizeRelative = isSizeRelative;
			}
			
			internal static FontSizeInfo DefaultSize { get { return new FontSizeInfo(DEFAULT_SIZE, false, false); } }

			public float Size
			{
				get { return this.size; }
				set { this.size = value; }
			}

			public bool IsSizeRelative
			{
				get { return this.isSizeRelative; }
				set { this.isSizeRelative = value; }
			}

			public bool IsSizeInPoints
			{
				get { return this.isSizeInPoints; }
				set { this.isSizeInPoints = value; }
			}

			/// <summary>
			/// Builds a string representation of the object.
			/// </summary>
			/// <returns>A string representation of the object.</returns>
			public override string ToString ()
			{
				string temp = string.Empty;

				if (DEFAULT_SIZE != this.Size)
				{
					temp = System.Xml.XmlConvert.ToString(this.Size);
					// A relative size that is negative already carries its '-', so only
					// non-negative values get a '+', keeping the text parseable as relative.
					if (this.IsSizeRelative && this.Size >= 0f)
						temp = "+" + temp;

					if (this.IsSizeInPoints)
						temp += "pt";
				}

				return temp;
			}

			private float GetFontSizeInPoints (ref ResolveAppearanceContext info)
			{
				if (DEFAULT_SIZE == this.Size)
				{
					return 0;
				}

				float size;

				// A size without "pt" is a step index into the shift table, not a point size.
				if (false == this.IsSizeInPoints)
				{
					int sizeShiftIndex = (int)this.Size;
					// Relative steps are centred on index 3 (shift 0): "+1" gives index 4, base
					// size + 2pt; "-2" gives index 1, base size - 4pt.
					if (this.IsSizeRelative)
						sizeShiftIndex += 3;

					int[] sizeShiftTable = new int[] {-10, -4, -2, 0, 2, 4, 10, 25};
					// Out-of-range steps are clamped to the ends of the table, so "+9" acts like
					// "+4" (+25pt).
					int index = Math.Min(sizeShiftTable.Length - 1, Math.Max(0, sizeShiftIndex));
					size = info.BaseFont.SizeInPoints + sizeShiftTable[index];
				}
				else
				{
					size = this.Size;
					if (this.IsSizeRelative)
						size += info.BaseFont.SizeInPoints;
				}

				// The result is kept between 0.1 and 72 points, e.g. a relative "+80pt" on a 10pt
				// base gives 72.
				return Math.Min(72, Math.Max(.1f, size));
			}

			internal void ResolveAppearance(ref AppearanceData appData, ref ResolveAppearanceContext info)
			{
				if (AppearancePropFlags.FontSize == (AppearancePropFlags.FontSize & info.flags))
				{
					float size = this.GetFontSizeInPoints(ref info);
					// A zero means no size is set, so the FontSize flag stays pending for outer
					// nodes.
					if (0 != size)
					{
						appData.FontData.SizeInPoints = size;
						info.flags ^= AppearancePropFlags.FontSize;
					}
				}
			}
		}
		#endregion // Structs

		#region Members

		private string faceName;
		private FontSizeInfo fontSizeInfo = FontSizeInfo.DefaultSize;
		private Color color = Color.Empty;

		#endregion

		#region Attributes

		public override void GetAttributes (StringBuilder sb)
		{
			base.GetAttributes(sb);

			if (null != this.faceName)
				Parser.AppendAttribute(sb, "face", this.faceName);

			string temp = this.fontSizeInfo.ToString();
			if (null != temp && temp.Length > 0)
				Parser.AppendAttribute(sb, "size", temp);

			// An empty color gives null and no color attribute.
			temp = ConvertToString(this.Color);
			if (null != temp && temp.Length > 0)
				Parser.AppendAttribute(sb, "color", temp);
		}

		#endregion

		#region Properties

		internal static string ConvertToString(Color color)
		{
			string value = null;

			if (!color.IsEmpty)
			{
				if (color.IsNamedColor)
				{
					value = color.Name;
				}
				else
				{
					// ToArgb packs alpha into the high byte; masking leaves only RGB, so the
					// attribute never carries transparency.
					int rgb = color.ToArgb();

					// Drop the alpha channel.
					//
					rgb &= 0x00ffffff;

					// Hex padded to six digits after a '#': red gives "#ff0000", blue gives "#0000ff".
					value = "#" + rgb.ToString("x6", System.Globalization.NumberFormatInfo.InvariantInfo);
				}
			}

			return value;
		}

		/// <summary>
		/// Gets/sets the text color.
		/// </summary>
		public Color Color
		{
			get { return this.color; }
			set { this.color = value; }
		}

		/// <summary>
		/// Gets/sets the font face name.
		/// </summary>
		public string FaceName
		{
			get { return this.faceName; }
			set { this.faceName = value; }
		}

		/// <summary>
		/// Gets/sets the font size info.
		/// </summary>
		public FontSizeInfo FontSize
		{
			get { return this.fontSizeInfo; }
			set { this.fontSizeInfo = value; }
		}

		#endregion

		#region Appearance

		protected override void ResolveSelfAppearance(ref AppearanceData appData, ref ResolveAppearanceContext info)
		{
			if (null != this.FaceName && this.FaceName.Length > 0 &&
				AppearancePropFlags.FontName == (AppearancePropFlags.FontName & info.flags))
			{
				appData.FontData.Name = this.FaceName;
				info.flags ^= AppearancePropFlags.FontName;
			}

			if (Color.Empty != this.color &&
				AppearancePropFlags.ForeColor == (AppearancePropFlags.ForeColor & info.flags))
			{
				appData.ForeColor = this.color;
				info.flags ^= AppearancePropFlags.ForeColor;
			}

			this.fontSizeInfo.ResolveAppearance(ref appData, ref info);
		}

		#endregion
	
		#region Parsing

		/// <summary>
		/// Parses a string into a <see cref="Color"/>.
		/// </summary>
		/// <param name="attributeValue">Color as a string.</param>
		/// <param name="color">The color that was created from the string.</param>
		/// <returns>True if the color parsed correctly.</returns>
		internal static bool ParseColor (string attributeValue, out Color color)
		{
			try
			{
				// Any conversion failure, including an unknown name, is caught and reported as
				// false with Color.Empty.
				color = (Color)new ColorConverter().ConvertFromString(null, System.Globalization.CultureInfo.InvariantCulture, attributeValue);
				return true;
			}
			catch
			{
				color = Color.Empty;
				return false;
			}
		}

		/// <summary>
		/// Parses a string into a <see cref="FontSizeInfo"/>
		/// </summary>
		/// <param name="attributeValue">The string to be parsed.</param>
		/// <param name="fontSizeInfo">The font size info.</param>
		/// <returns>True if the parses was successful and fontSizeInfo represents a valid value.</returns>
		internal static bool ParseFontSize (string attributeValue, out FontSizeInfo fontSizeInfo)
		{
			fontSizeInfo = FontSizeInfo.DefaultSize;
			try
			{
				// see if the string ends with "pt" (points)
				// if yes, set an internal bool and
				// remove the trailing "pt" for further parsing the number
				bool inPt = false;
				// The length check keeps a bare "pt" from being cut down to an empty string.
				if (attributeValue.EndsWith("pt") && attributeValue.Length > 2)
				{
					attributeValue = attributeValue.Substring (0, attributeValue.Length - 2);
					inPt = true;
				}

				// see if the string starts with either "-" or "+"
				// if yes, set an internal bool
				bool relative = ('-' == attributeValue[0] || '+' == attributeValue[0]);

				// parse the number after removing "pt"
				float fontSize = Parser.ParseFloat(attributeValue);

				// set the out parameter
				fontSizeInfo = new FontSizeInfo (fontSize, relative, inPt);

				return true;
			}
			catch
			{
				return false;
			}
		}

		/// <summary>
		/// Reads an attribute.
		/// </summary>
		/// <param name="attributeName">Name of the attribute.</param>
		/// <param name="attributeValue">A valid value for the attribute.</param>
		/// <returns>True if the attribute was recognized and legal.</returns>
		public override bool ReadAttribute (string attributeName, string attributeValue)
		{
			if (null != attributeValue && attributeValue.Length > 0)
			{
				try
				{
					if (Parser.StringEquals("face", attributeName, true))
					{
						this.FaceName = attributeValue;
						return true;
					}

					if (Parser.StringEquals("color", attributeName, true))
					{
						// The color field is written directly through out, so a failed parse also
						// resets it to Color.Empty.
						return ParseColor(attributeValue, out this.color);
					}

					if (Parser.StringEquals("size", attributeName, true))
					{
						// A failed parse resets fontSizeInfo to DefaultSize before returning
						// false.
						return ParseFontSize(attributeValue, out this.fontSizeInfo);
					}
				}
				catch
				{
				}
			}

			return base.ReadAttribute(attributeName, attributeValue);
		}
		#endregion // Parsing

		#region Constructor

		/// <summary>
		/// Initializes a new <see cref="NodeFont"/>
		/// </summary>
		public NodeFont()
		{
		}
		#endregion
	}
}
