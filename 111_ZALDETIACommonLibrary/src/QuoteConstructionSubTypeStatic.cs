/*
 * Converts construction sub-types to and from the display strings "New Construction" and
 * "Remodel". Other values become "" in one direction and NotSpecified in the other.
 */
using System;

namespace ZALDETIA.CommonLibrary
{
    public class QuoteConstructionSubTypeStatic
    {
        public static string ConvertToReadableString(QuoteConstructionSubType ConstructionSubType)
        {
            string returnValue = "";
            if (ConstructionSubType == QuoteConstructionSubType.NewConstruction)
            {
                returnValue = "New Construction";
            }
            else if (ConstructionSubType == QuoteConstructionSubType.Remodel)
            {
                returnValue = "Remodel";
            }
            return returnValue;
        }

        /// <summary>
        /// The comparison is exact and case-sensitive, so "remodel" or "" gives NotSpecified. A
        /// null argument throws NullReferenceException from data.Equals.
        /// </summary>
        public static QuoteConstructionSubType ConvertFromReadableString(string data)
        {
            QuoteConstructionSubType returnValue = QuoteConstructionSubType.NotSpecified;
            if (data.Equals("New Construction"))
            {
                returnValue = QuoteConstructionSubType.NewConstruction;
            }
            else if (data.Equals("Remodel"))
            {
                returnValue = QuoteConstructionSubType.Remodel;
            }
            return returnValue;
        }
    }
}
