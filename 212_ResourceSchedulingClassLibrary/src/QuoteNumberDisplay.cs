using System;

namespace ResourceSchedulingClassLibrary
{
    /// <summary>
    /// Display class for quote numbers
    /// </summary>
    public class QuoteNumberDisplay : IComparable
    {
        /// <summary>
        /// Construct a display class for a quote number for the ProductLine list box
        /// </summary>
        /// <param name="Number">The quote number to use for display and sort</param>
        public QuoteNumberDisplay(string Number)
        {
            QuoteNumber = Number;
        }
        /// <summary>
        /// The QuoteNumber to display and sort
        /// </summary>
        public string QuoteNumber { get; set; }
        /// <summary>
        /// The string to display
        /// </summary>
        /// <returns>The QuoteNumber</returns>
        public override string ToString()
        {
            return QuoteNumber;
        }
        # region IComparable Members

        /// <summary>
        /// This method implements the IComparble interface.   It will sort double tryparsable quote 
        /// numbers as less than numbers that can't be interpreted as double, and sorts the list
        /// lexically by the quote number.
        /// </summary>
        /// <param name="obj">The other quote number being compared</param>
        /// <returns>IComparble result as defined by the interface</returns>
        int IComparable.CompareTo(object obj)
        {
            // Throws InvalidCastException for other types and NullReferenceException for null, so
            // lists must hold only QuoteNumberDisplay items.
            QuoteNumberDisplay myCompare = (QuoteNumberDisplay)obj;

            string sCompareQuoteNumber = myCompare.QuoteNumber;
            double dThisQuoteNumber;
            double dCompareQuoteNumber;

 
            // Each side is tried as a plain number, then as "INT" followed by a number, then as a
            // parent-child number. Anything else maps to 0, meaning "not numeric".
            if (!double.TryParse(QuoteNumber, out dThisQuoteNumber))
                if (!QuoteNumber.StartsWith("INT") || !double.TryParse(QuoteNumber.Substring(3), out dThisQuoteNumber))
                    if (!TryParseChildQuoteNumber(QuoteNumber, out dThisQuoteNumber))
                        dThisQuoteNumber = 0; //Can't parse it as a double
                            
            if (!double.TryParse(sCompareQuoteNumber, out dCompareQuoteNumber))
                if (!sCompareQuoteNumber.StartsWith("INT") || !double.TryParse(sCompareQuoteNumber.Substring(3), out dCompareQuoteNumber))
                    if (!TryParseChildQuoteNumber(sCompareQuoteNumber, out dCompareQuoteNumber))
                        dCompareQuoteNumber = 0; //Can't parse it as a double

         
            // Numeric numbers sort before non-numeric ones. When neither side is numeric they fall
            // back to ordinal-by-culture string order. A number that genuinely parses to 0 is
            // treated as non-numeric.
            if (dThisQuoteNumber != 0 && dCompareQuoteNumber != 0)
                return dThisQuoteNumber.CompareTo(dCompareQuoteNumber);
            else if ( dThisQuoteNumber != 0 && dCompareQuoteNumber == 0)
                return -1;
            else if (dThisQuoteNumber == 0 && dCompareQuoteNumber != 0)
                return 1;
            else
                return QuoteNumber.CompareTo(sCompareQuoteNumber);
        }

        /// <summary>
        /// Splits at the first '-' or '_'. The part before must be numeric; the part after may
        /// itself be nested and is parsed recursively.
        /// </summary>
        private bool TryParseChildQuoteNumber(string sQuoteNumber, out double dQuoteNumber)
        {
            bool bSuccessful = true;
            dQuoteNumber = 0;
            //first group is parent quote number.  This needs to be an int
            int iFirstIndex = sQuoteNumber.IndexOfAny(new char[] { '-', '_' });
            if (iFirstIndex >= 0)
            {
                string sParent = sQuoteNumber.Substring(0, iFirstIndex);
                string sChild = sQuoteNumber.Substring(iFirstIndex + 1);
                double dParent = 0;
                double dChild = 0;
                if (double.TryParse(sParent, out dParent))
                {
                    if (double.TryParse(sChild, out dChild))
                        bSuccessful = true;
                    else
                        //child might have multiple chilren.
                        bSuccessful = TryParseChildQuoteNumber(sChild, out dChild);
                }
                else
                    bSuccessful = false;
                if (bSuccessful)
                    dQuoteNumber = dParent + dChild / 100;// assumes child is not larger than 99
            }
            else
                bSuccessful = false;
            return bSuccessful;


        }
        #endregion
    }
}
