using System;
using System.Windows.Forms;
using WeltaRia;
using System.Drawing;
using Rectangle = System.Drawing.Rectangle;
using ZALDETIA.CommonLibrary;


namespace DorroTo.LineItemControl
{
    /// <summary>
    /// Static helpers only. The private constructor prevents instances.
    /// </summary>
    public class MyUtilities
    {
        private MyUtilities()
        {
        }


        /// <summary>
        /// An empty string and "T.B.D." both return 0. Bad or oversized input shows a message box
        /// and returns -1, so callers cannot tell -1 typed in from an error.
        /// </summary>
        public static double CurrencyToDouble(String currency)
        {
            try
            {
                if (currency == "" || currency == "T.B.D.")
                {
                    return 0;
                }

                // Parsing as Decimal first makes values outside Decimal's range raise
                // OverflowException, even though Double could hold them. The result is discarded.
                Decimal.Parse(currency,
                     System.Globalization.NumberStyles.Currency);
                return Double.Parse(currency,
                     System.Globalization.NumberStyles.Currency);
            }
            catch (FormatException)
            {
                MessageBox.Show(LineItemControlResources.Strings.InvalidInputEnterONLYNumbers,
                    LineItemControlResources.Strings.InvalidData);
                return -1;
            }
            catch (OverflowException)
            {
                MessageBox.Show(LineItemControlResources.Strings.InvalidInputNumbersIsTooBIG,
                    LineItemControlResources.Strings.InvalidData);
                return -1;
            }

        }

        /// <summary>
        /// To convert a string to a 64-bit signed integer.
        /// </summary>
        /// <param name="str"></param>
        /// <returns></returns>
        public static Int64 StringToInt64(String str)
        {
            try
            {
                // A null str throws NullReferenceException, which is not caught. Whitespace-only
                // input returns 0.
                if (str.Trim() == "")
                {
                    return 0;
                }
                // Failures return -1, the same value as the input "-1", and the message box uses
                // the LockedFeature caption.
                return Convert.ToInt64(str);
            }
            catch (FormatException)
            {
                MessageBox.Show(LineItemControlResources.Strings.InvalidInputEnterONLYNumbers,
                    LineItemControlResources.Strings.LockedFeature);
                return -1;
            }
            catch (OverflowException)
            {
                MessageBox.Show(LineItemControlResources.Strings.InvalidInputNumbersIsTooBIG,
                    LineItemControlResources.Strings.LockedFeature);
                return -1;
            }

        }

        /// <summary>
        /// Draws the given pricing string to the Graphics provided
        /// </summary>
        /// <param name="DisplayType">The LineItemPricingDisplayType to use to determine how to draw the string</param>
        /// <param name="g">The Graphics to draw the string to</param>
        /// <param name="PriceString">The string to draw to the Graphics</param>
        /// <param name="Font">The font to use to draw the passed string</param>
        /// <param name="Brush">The color brush to use to draw the passed string</param>
        /// <param name="Rectangle">The rectangle that defines the area to draw the string to</param>
        /// <param name="StringFormat">The string formatting to use to draw the passed string</param>
        static public void DrawPricingString(LineItemPricingDisplayType DisplayType, Graphics g, String PriceString, Font Font, Brush Brush, Rectangle Rectangle, StringFormat StringFormat)
        {
            String sTempString = "";
            if (DisplayType == LineItemPricingDisplayType.LockPrice)
            {
                sTempString = "---";
                // The shared StringFormat is centred only for the dash and then reset to Far. Any
                // other alignment the caller had set is lost after a LockPrice draw.
                StringFormat.Alignment = StringAlignment.Center;
            }
            else if (DisplayType == LineItemPricingDisplayType.TBD)
            {
                sTempString = "T.B.D.";
            }
            else if (DisplayType == LineItemPricingDisplayType.Price)
            {
                // Any display type not listed here draws an empty string.
                sTempString = PriceString;
            }
            g.DrawString(sTempString, Font, Brush, Rectangle, StringFormat);
            if (DisplayType == LineItemPricingDisplayType.LockPrice)
            {
                StringFormat.Alignment = StringAlignment.Far;
            }
        }
    }
}
