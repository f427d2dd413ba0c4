/*
 * Helpers for the render control that move colors and rectangles to and from text, XML and a
 * binary serialization stream. Colors go between System.Drawing colors and ACI index numbers
 * through one lookup table, and between colors and strings through ColorConverter; the XML and
 * stream loaders both end in the same string parser. Rectangles are written as
 * "{X=..,Y=..,Width=..,Height=..}" and parsed back from that shape. All members are static and the
 * only shared state is the read-only color table, so calls need no set-up or order.
 */
using System;
using System.Drawing;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Xml;
using System.Text.RegularExpressions;

namespace DorroTo.RenderControl.Primes
{
    public class MyUtility
    {

        #region 颜色相关方法

        /// <summary>
        /// ACI颜色表，第 i 行对应 ACI 序号 i+1
        /// </summary>
        private static readonly int[,] AciColors = new int[,]
        {
            {255, 0, 0}, {255, 255, 0}, {0, 255, 0}, {0, 255, 255}, {0, 0, 255}, {255, 0, 255}, {255, 255, 255}, {255, 255, 255}, {255, 255, 255}, //1-9
            {255, 0, 0}, {255, 128, 128}, {166, 0, 0}, {166, 83, 83}, {128, 0, 0}, {128, 64, 64}, {77, 0, 0}, {77, 38, 38}, {38, 0, 0}, {38, 19, 19}, //10
            {255, 64, 0}, {255, 159, 128}, {166, 41, 0}, {166, 104, 83}, {128, 32, 0}, {128, 80, 64}, {77, 19, 0}, {77, 48, 38}, {38, 10, 0}, {38, 24, 19}, //20
            {255, 128, 0}, {255, 191, 128}, {166, 83, 0}, {166, 124, 83}, {128, 64, 0}, {128, 96, 64}, {77, 38, 0}, {77, 57, 38}, {38, 19, 0}, {38, 29, 19}, //30
            {255, 191, 0}, {255, 223, 128}, {166, 124, 0}, {166, 145, 83}, {128, 96, 0}, {128, 112, 64}, {77, 57, 0}, {77, 67, 38}, {38, 29, 0}, {38, 33, 19}, //40
            {255, 255, 0}, {255, 255, 128}, {166, 166, 0}, {166, 166, 83}, {128, 128, 0}, {128, 128, 64}, {77, 77, 0}, {77, 77, 38}, {38, 38, 0}, {38, 38, 19}, //50
            {191, 255, 0}, {223, 255, 128}, {124, 166, 0}, {145, 166, 83}, {96, 128, 0}, {112, 128, 64}, {57, 77, 0}, {67, 77, 38}, {29, 38, 0}, {33, 38, 19}, //60
            {128, 255, 0}, {191, 255, 128}, {83, 166, 0}, {124, 166, 83}, {64, 128, 0}, {96, 128, 64}, {38, 77, 0}, {57, 77, 38}, {19, 38, 0}, {29, 38, 19}, //70
            {64, 255, 0}, {159, 255, 128}, {41, 166, 0}, {104, 166, 83}, {32, 128, 0}, {80, 128, 64}, {19, 77, 0}, {48, 77, 38}, {10, 38, 0}, {24, 38, 19}, //80
            {0, 255, 0}, {128, 255, 128}, {0, 166, 0}, {83, 166, 83}, {0, 128, 0}, {64, 128, 64}, {0, 77, 0}, {38, 77, 38}, {0, 38, 0}, {19, 38, 19}, //90
            {0, 255, 64}, {128, 255, 159}, {0, 166, 41}, {83, 166, 104}, {0, 128, 32}, {64, 128, 80}, {0, 77, 19}, {38, 77, 48}, {0, 38, 10}, {19, 38, 24}, //100
            {0, 255, 128}, {128, 255, 191}, {0, 166, 83}, {83, 166, 124}, {0, 128, 64}, {64, 128, 96}, {0, 77, 38}, {38, 77, 57}, {0, 38, 19}, {19, 38, 29}, //110
            {0, 255, 191}, {128, 255, 223}, {0, 166, 124}, {83, 166, 145}, {0, 128, 96}, {64, 128, 112}, {0, 77, 57}, {38, 77, 67}, {0, 38, 29}, {19, 38, 33}, //120
            {0, 255, 255}, {128, 255, 255}, {0, 166, 166}, {83, 166, 166}, {0, 128, 128}, {64, 128, 128}, {0, 77, 77}, {38, 77, 77}, {0, 38, 38}, {19, 38, 38}, //130
            {0, 191, 255}, {128, 223, 255}, {0, 124, 166}, {83, 145, 166}, {0, 96, 128}, {64, 112, 128}, {0, 57, 77}, {38, 67, 77}, {0, 29, 38}, {19, 33, 38}, //140
            {0, 128, 255}, {128, 191, 255}, {0, 83, 166}, {83, 124, 166}, {0, 64, 128}, {64, 96, 128}, {0, 38, 77}, {38, 57, 77}, {0, 19, 38}, {19, 29, 38}, //150
            {0, 64, 255}, {128, 159, 255}, {0, 41, 166}, {83, 104, 166}, {0, 32, 128}, {64, 80, 128}, {0, 19, 77}, {38, 48, 77}, {0, 10, 38}, {19, 24, 38}, //160
            {0, 0, 255}, {128, 128, 255}, {0, 0, 166}, {83, 83, 166}, {0, 0, 128}, {64, 64, 128}, {0, 0, 77}, {38, 38, 77}, {0, 0, 38}, {19, 19, 38}, //170
            {64, 0, 255}, {159, 128, 255}, {41, 0, 166}, {104, 83, 166}, {32, 0, 128}, {80, 64, 128}, {19, 0, 77}, {48, 38, 77}, {10, 0, 38}, {24, 19, 38}, //180
            {128, 0, 255}, {191, 128, 255}, {83, 0, 166}, {124, 83, 166}, {64, 0, 128}, {96, 64, 128}, {38, 0, 77}, {57, 38, 77}, {19, 0, 38}, {29, 19, 38}, //190
            {191, 0, 255}, {223, 128, 255}, {124, 0, 166}, {145, 83, 166}, {96, 0, 128}, {112, 64, 128}, {57, 0, 77}, {67, 38, 77}, {29, 0, 38}, {33, 19, 38}, //200
            {255, 0, 255}, {255, 128, 255}, {166, 0, 166}, {166, 83, 166}, {128, 0, 128}, {128, 64, 128}, {77, 0, 77}, {77, 38, 77}, {38, 0, 38}, {38, 19, 38}, //210
            {255, 0, 191}, {255, 128, 223}, {166, 0, 124}, {166, 83, 145}, {128, 0, 96}, {128, 64, 112}, {77, 0, 57}, {77, 38, 67}, {38, 0, 29}, {38, 19, 33}, //220
            {255, 0, 128}, {255, 128, 191}, {166, 0, 83}, {166, 83, 124}, {128, 0, 64}, {128, 64, 96}, {77, 0, 38}, {77, 38, 57}, {38, 0, 19}, {38, 19, 29}, //230
            {255, 0, 64}, {255, 128, 159}, {166, 0, 41}, {166, 83, 104}, {128, 0, 32}, {128, 64, 80}, {77, 0, 19}, {77, 38, 48}, {38, 0, 10}, {38, 19, 24}, //240
            {84, 84, 84}, {118, 118, 118}, {152, 152, 152}, {187, 187, 187}, {221, 221, 221}, {255, 255, 255} //250-255
        };

        /// <summary>
        /// 返回颜色的ACI序号
        /// </summary>
        /// <param name="color"></param>
        /// <returns></returns>
        public static string Color2ACI(Color color)
        {
            // 0 is the result when no row matches exactly, so callers get "0" for any color
            // outside the table.
            int aci = 0;
            byte r, g, b;
            //精确一致
            r = color.R;
            g = color.G;
            b = color.B;
            // Alpha is ignored and only an exact RGB match counts. The scan stops at the first
            // hit, so a color listed in more than one row yields the lowest number.
            for (int i = 0; i < AciColors.GetLength(0); i++)
            {
                if (AciColors[i, 0] == r && AciColors[i, 1] == g && AciColors[i, 2] == b)
                {
                    // Row i holds number i+1, so the first row maps to "1".
                    aci = i + 1;
                    break;
                }
            }
            return aci.ToString();
        }

        /// <summary>
        /// 根据ACI序号返回颜色，序号无效时返回白色
        /// </summary>
        /// <param name="colorNumber"></param>
        /// <returns></returns>
        public static Color ACI2Color(string colorNumber)
        {
            // Base-10 parse: text that is not a whole number throws, while a null string converts
            // to 0 and so falls through to white.
            int index = Convert.ToInt32(colorNumber, 10);
            Color result = Color.White;
            // Valid numbers run from 1 to the row count; 0, negatives and anything past the end
            // keep the white default.
            if (index >= 1 && index <= AciColors.GetLength(0))
            {
                result = Color.FromArgb(AciColors[index - 1, 0], AciColors[index - 1, 1], AciColors[index - 1, 2]);
            }
            return result;
        }

        #endregion

        #region  其它方法

        /// <summary>
        /// Reads the attribute at position Count in the node's attribute list, the first one by
        /// default; the color loaders below rely on the value sitting in the first attribute.
        /// </summary>
        public static string GetAttrValue(XmlNode node, int Count = 0)
        {
            return node.Attributes.Item(Count).Value;
        }

        //RectF类型的数据转化成字符串
        public static void ConvertRectFToString(RectangleF rect, IFormatProvider format, XmlWriter myXmlTextWriter)
        {
            // Writes the same text as the string overload straight into the writer's current
            // element or attribute, so the two must stay in step for ConvertStringToRectF to read
            // either back.
            myXmlTextWriter.WriteString("{");
            myXmlTextWriter.WriteString("X=");
            myXmlTextWriter.WriteString(rect.X.ToString("G9", format));
            myXmlTextWriter.WriteString(",Y=");
            myXmlTextWriter.WriteString(rect.Y.ToString("G9", format));
            myXmlTextWriter.WriteString(",Width=");
            myXmlTextWriter.WriteString(rect.Width.ToString("G9", format));
            myXmlTextWriter.WriteString(",Height=");
            myXmlTextWriter.WriteString(rect.Height.ToString("G9", format));
            myXmlTextWriter.WriteString("}");
        }
        /// <summary>
        /// Write out a RectangleF to a string.
        /// </summary>
        /// <param name="rect">The RectangleF to convert</param>
        /// <param name="format">The IFormatProvider to use when writing numbers</param>
        /// <returns>A string representation of the RectangleF</returns>
        public static string ConvertRectFToString(RectangleF rect, IFormatProvider format)
        {
            // "G9" gives enough digits for a float to parse back to the same value; with the
            // invariant culture a rectangle at (1.5, 2) sized 3 by 4 becomes
            // "{X=1.5,Y=2,Width=3,Height=4}".
            StringBuilder stringRep = new StringBuilder();
            stringRep.Append("{");
            stringRep.Append("X=");
            stringRep.Append(rect.X.ToString("G9", format));
            stringRep.Append(",Y=");
            stringRep.Append(rect.Y.ToString("G9", format));
            stringRep.Append(",Width=");
            stringRep.Append(rect.Width.ToString("G9", format));
            stringRep.Append(",Height=");
            stringRep.Append(rect.Height.ToString("G9", format));
            stringRep.Append("}");
            return stringRep.ToString();
        }
        /// <summary>
        /// Convert a string to a RectangleF instance.
        /// </summary>
        /// <param name="dimension">The string representation to convert</param>
        /// <param name="format">The IFormatProvider to use when reading numbers</param>
        /// <returns>The RectangleF instance created from the conversion</returns>
        public static RectangleF ConvertStringToRectF(string dimension, IFormatProvider format)
        {

            // The empty rectangle is returned whenever the text does not split into exactly four
            // parts.
            RectangleF theRectangle = new RectangleF(0, 0, 0, 0);
            dimension = dimension.TrimStart(new char[] { '{' });
            dimension = dimension.TrimEnd(new char[] { '}' });
            // The text must have exactly four comma-separated parts; a number that itself contains
            // a comma changes the count and yields the empty rectangle.
            string[] values = dimension.Split(new char[] { ',' });
            if (values != null && values.Length == 4)
            {
                // Only the part after '=' is parsed and the key names are not checked, so the
                // fields are taken by position: X, Y, Width, Height. A part with no '=' throws
                // here.
                float x = float.Parse(values[0].Split(new char[] { '=' })[1], format);
                float y = float.Parse(values[1].Split(new char[] { '=' })[1], format);
                float width = float.Parse(values[2].Split(new char[] { '=' })[1], format);
                float height = float.Parse(values[3].Split(new char[] { '=' })[1], format);
                theRectangle = new RectangleF(x, y, width, height);
            }
            return theRectangle;
        }
        /// <summary>
        /// Convert a string to a RectangleF instance.
        /// </summary>
        /// <param name="dimension">The string representation to convert</param>
        /// <returns>The RectangleF instance created from the conversion</returns>
        [Obsolete("Replaced by an overload which includes an IFormatProvider parameter. Call that with System.Globalization.CultureInfo.CurrentCulture if a specific provider is not required.")]
        public static RectangleF ConvertStringToRectF(string dimension)
        {
            // Uses the current culture, which must match the culture that wrote the text.
            return ConvertStringToRectF(dimension, CultureInfo.CurrentCulture);
        }

        public static Color ConvertStringToColor(string colorString)
        {
            // Enables the "Color [Name]" retry; when nothing parses the result is Color.Empty
            // rather than an exception.
            Color? color = ConvertStringToColor(colorString, true);
            if (color.HasValue)
            {
                return color.Value;
            }
            return Color.Empty;
        }
        private static Color? ConvertStringToColor(string colorString, bool testToStringFormat)
        {
            Color? color = null;
            ColorConverter converter = new ColorConverter();
            // ColorConverter accepts names, hex forms and comma-separated components; the
            // invariant conversion keeps parsing independent of the thread culture.
            if (converter.IsValid(colorString))
            {
                color = (Color)converter.ConvertFromInvariantString(colorString);
            }
            if (color.HasValue)
            {
                // A parsed color whose ARGB value is zero but is not Color.Empty is replaced by
                // Color.Empty, so all-zero input compares equal to the empty color.
                if (color.Value.ToArgb() == 0)
                {
                    if (!color.Value.IsEmpty)
                    {
                        color = Color.Empty;
                    }
                }
            }
            // Retries once on text shaped like Color.ToString output: "Color [Red]" captures
            // "Red". The recursive call passes false, so the capture is not matched again.
            // Component forms such as "Color [A=255, R=...]" do not match \w+ and stay null.
            if (!color.HasValue && testToStringFormat)
            {
                Match match = Regex.Match(colorString, @"^.+\[(\w+)\]$");
                if (match.Success)
                {
                    color = ConvertStringToColor(match.Groups[1].Value, false);
                }
            }
            return color;
        }
        public static string ConvertColorToString(Color color)
        {
            ColorConverter converter = new ColorConverter();
            // Invariant output that ConvertStringToColor can read back regardless of culture.
            return converter.ConvertToInvariantString(color);
        }
        public static Color LoadColorSerialization(XmlNode parentNode, Color defaultColor, string preferredElementName, string fallbackElementName)
        {
            // The default is passed in as a value, so the nullable overload always returns
            // something and the caller never sees null.
            Color? color = LoadColorSerialization(parentNode, (Color?)defaultColor, preferredElementName, fallbackElementName);
            if (color.HasValue)
            {
                return color.Value;
            }
            return defaultColor;
        }

        /// <summary>
        /// Nullable version of color deserialization.
        /// <para>Reads the preferred element first, then the fallback element; returns defaultColor if neither holds a valid color.</para>
        /// </summary>
        /// <param name="parentNode"></param>
        /// <param name="defaultColor"></param>
        /// <param name="preferredElementName"></param>
        /// <param name="fallbackElementName"></param>
        /// <returns></returns>
        public static Color? LoadColorSerialization(XmlNode parentNode, Color? defaultColor, string preferredElementName, string fallbackElementName)
        {
            // The element names are XPath expressions relative to parentNode; a missing element
            // yields null rather than an error.
            Color? color = LoadColorSerialization(parentNode.SelectSingleNode(preferredElementName));
            // The fallback element is tried only when the preferred one gave no color and a
            // non-blank fallback name was supplied.
            if (!color.HasValue && !string.IsNullOrWhiteSpace(fallbackElementName))
            {
                color = LoadColorSerialization(parentNode.SelectSingleNode(fallbackElementName));
            }
            if (color.HasValue)
            {
                return (Color?)color.Value;
            }
            return defaultColor;
        }
        private static Color? LoadColorSerialization(XmlNode workNode)
        {
            Color? returnColor = null;
            if (workNode != null)
            {
                // The color text is taken from the element's first attribute, with the "Color
                // [Name]" retry enabled.
                returnColor = ConvertStringToColor(MyUtility.GetAttrValue(workNode, 0), true);
            }
            return returnColor;
        }
        /// <summary>
        ///  Backwards compatible code for deserializing colors. Version 1 stored an ARGB integer followed by a boolean
        ///  telling whether the color was stored by name; if so, the name follows. Other versions store the color as a string.
        /// </summary>
        /// <param name="reader"></param>
        /// <param name="version"></param>
        /// <returns></returns>
        public static Color LoadColorSerialization(SerializationReader reader, short version, Color defaultColor)
        {
            Color? color = null;
            if (version == 1)
            {
                // Reads must follow the writer's order exactly: an int, a bool, then a name only
                // when the bool is true. The int is read even when the name is used, which keeps
                // the stream position right.
                int value = reader.ReadInt32();
                if (reader.ReadBoolean())
                {
                    color = Color.FromName(reader.ReadString());
                }
                else
                {
                    color = Color.FromArgb(value);
                }
            }
            else
            {
                // Every version other than 1 stores one string, parsed without the "Color [Name]"
                // retry; text that does not parse gives the default color.
                color = ConvertStringToColor(reader.ReadString(), false);
            }
            if (color.HasValue)
            {
                return color.Value;
            }
            return defaultColor;
        }

        public static float Determinant(float a, float b, float c, float d)
        {
            // Determinant of the 2x2 matrix with rows (a, b) and (c, d): for a=2, b=3, c=1, d=4 it
            // is 2*4 - 3*1 = 5. Zero means the rows are parallel.
            return a * d - b * c;
        }
        #endregion
    }
}
