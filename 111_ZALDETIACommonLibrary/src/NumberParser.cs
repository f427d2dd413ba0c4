/*
 * Parses measurement text into inches. Feet are split off at an apostrophe and an optional
 * trailing inch mark is allowed. Each number is read as a plain float or, failing that, as a
 * fraction via GeneralMath.TryConvertFractionToDecimal. ParseToInches wraps the static
 * TryParseToInches, turning failure into FormatException and blank input into 0; the Text property
 * and its field take no part in parsing.
 */
using System;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
    public class NumberParser
    {
        /// <summary>
        /// Gets or sets the text to be parsed.
        /// </summary>
        /// <value>The text.</value>
        [Obsolete("This property no longer serves a purpose since ParseToInches now has a parameter for the input text and will immediately return the parsed number.")]
        public string Text
        {
            set { p = value; }
            get { return p; }
        } 
        private string p = "";

        public NumberParser()
        {
        }

        /// <summary>
        /// Try to parse as a valid value in inches.
        /// </summary>
        public float ParseToInches(string text)
        {
            // Blank input must be caught here to give 0, because TryParseToInches returns false
            // for it and would cause a FormatException.
            if (text == null) throw new ArgumentNullException("text");
            if (String.IsNullOrWhiteSpace(text)) return 0;
            float result;
            if (TryParseToInches(text, out result))
                return result;
            else
                throw new FormatException();
        }

        /// <summary>
        /// Try to parse as a valid value in inches. 
        /// </summary>
        public static bool TryParseToInches(string text, out float parsed)
        {
            parsed = 0;
            if (String.IsNullOrWhiteSpace(text)) return false;
            // One part means inches only, two means feet then inches, and more apostrophes fail;
            // for example "5' 6\"" gives 5 * 12 + 6 = 66.
            string[] components = text.Split('\'');

            if (components.Length == 1)
            {
                return TryParseNumberWithInchSymbol(components[0], out parsed);
            }
            else if (components.Length == 2)
            {
                float feet;
                if (!TryParseNumber(components[0], out feet))
                    return false;
                float inches = 0;
                // An empty inches part, as in "5'", leaves inches at 0.
                if (!String.IsNullOrWhiteSpace(components[1]) && !TryParseNumberWithInchSymbol(components[1], out inches))
                    return false;
                // Inches take the sign of the feet, so "-1' 6" gives -12 - 6 = -18; the sign check
                // covers "-0' 6", whose feet parse to zero.
                if (feet < 0 || (feet == 0 && components[0].TrimStart().StartsWith(NumberFormatInfo.CurrentInfo.NegativeSign)))
                {
                    inches = -inches;
                }
                parsed = feet * 12 + inches;
                return true;
            }
            else
                return false;
        }

        private static bool TryParseNumberWithInchSymbol(string text, out float parsed)
        {
            parsed = 0;
            if (String.IsNullOrWhiteSpace(text)) return false;
            string[] components = text.Split('"');
            if (components.Length == 1)
            {
                return TryParseNumber(components[0], out parsed);
            }
            else if (components.Length == 2)
            {
                // Anything but whitespace after the inch mark, such as "6\" x", fails.
                if (!String.IsNullOrWhiteSpace(components[1]))
                    return false;
                return TryParseNumber(components[0], out parsed);
            }
            // More than one inch mark returns false.
            return false;
        }

        private static bool TryParseNumber(string text, out float parsed)
        {
            // Culture-aware float parse first; text like "1 1/2" falls through to the fraction
            // parser.
            if (Single.TryParse(text, out parsed))
                return true;
            if (GeneralMath.TryConvertFractionToDecimal(text, out parsed))
                return true;
            return false;
        }
    }
}
