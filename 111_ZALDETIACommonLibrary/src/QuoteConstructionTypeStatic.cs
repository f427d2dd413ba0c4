/*
 * Converts construction types to and from "Commercial" and "Residential". Only those two
 * round-trip, because every other type becomes "" and "" reads back as NotSpecified.
 */
using System;

namespace ZALDETIA.CommonLibrary
{
    public class QuoteConstructionTypeStatic
    {
        /// <summary>
        /// Returns "" for NotSpecified or any other value.
        /// </summary>
        public static string ConvertToReadableString(QuoteConstructionType ConstructionType)
        {
            string returnValue = "";
            if (ConstructionType == QuoteConstructionType.Commercial)
            {
                returnValue = "Commercial";
            }
            else if (ConstructionType == QuoteConstructionType.Residential)
            {
                returnValue = "Residential";
            }
            return returnValue;
        }

        /// <summary>
        /// Exact, case-sensitive match, so "commercial" gives NotSpecified. A null argument throws
        /// NullReferenceException.
        /// </summary>
        public static QuoteConstructionType ConvertFromReadableString(string data)
        {
            QuoteConstructionType returnValue = QuoteConstructionType.NotSpecified;
            if (data.Equals("Commercial"))
            {
                returnValue = QuoteConstructionType.Commercial;
            }
            else if (data.Equals("Residential"))
            {
                returnValue = QuoteConstructionType.Residential;
            }
            return returnValue;
        }
    }
}
