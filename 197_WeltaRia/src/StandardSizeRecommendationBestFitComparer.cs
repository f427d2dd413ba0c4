using System;
using System.Collections;
using System.Collections.Generic;

namespace WeltaRia
{
    #region StandardSizeRecommendationBestFitComparer
    /// <summary>
    /// This class implements the IComparer interface for comparing 
    /// StandardSizeRecommendationBestFits
    /// </summary>
    public class StandardSizeRecommendationBestFitComparer : IComparer
    {
        /// <summary>
        /// Compare two StandardSizeRecommendationBestFit objects.
        /// The total difference is compared first and then the width difference.
        /// </summary>
        /// <param name="x">the first size recommendation to compare</param>
        /// <param name="y">the second size recommendation to compare</param>
        /// <returns>-1 if x is the better fit, 1 if y is the better fit, 0 if they fit equally</returns>
        public int Compare(Object x, Object y)
        {
            // A null argument, or one that does not implement IStandardSizeRecommendation, makes
            // the items fit equally (0).
            IStandardSizeRecommendation oX = x as IStandardSizeRecommendation; 
            IStandardSizeRecommendation oY = y as IStandardSizeRecommendation;
            
            if (oX != null && oY != null)
            {
                    //Get the Difference and compare
                    float fTotalDiffX = oX.TotalDifference;
                    // A NaN difference fails every comparison, so it falls through to the next
                    // step instead of ordering.
                    float fTotalDiffY = oY.TotalDifference;

                    // A smaller total difference sorts first, e.g. totals 1.5 and 2.0 put the 1.5
                    // first.
                    if (fTotalDiffX < fTotalDiffY)
                    {
                        return -1;
                    }
                    if (fTotalDiffY < fTotalDiffX)
                    {
                        return 1;
                    }

                    //Difference is equal, so compare for the width/offset then.
                    float x_widthdiff = oX.WidthDifference;
                    float y_widthdiff = oY.WidthDifference;

                //Just compare the ABSOLUTE VALUE of offset
                    float x_widthdiffabs = Math.Abs(x_widthdiff);
                    float y_widthdiffabs = Math.Abs(y_widthdiff);
                    // On a tied total, the smaller width difference by magnitude wins, e.g. -1
                    // beats +3.
                    if (x_widthdiffabs < y_widthdiffabs)
                    {
                        return -1;
                    }
                    if (y_widthdiffabs < x_widthdiffabs)
                    {
                        return 1;
                    }

                /*We know that x_widthdiffabs = y_widthdiffabs is TRUE.

                    e.g abs(+2) = abs(-2) is TRUE.
                    So one of the widthdiff still can be less than the other.
                   Now we will compare x_widthdiff and y_widthdiff.
                 */
                    //Keep on checking..as the width are matching
                    if (x_widthdiff < y_widthdiff)
                    {
                        // When magnitudes are equal, the negative width difference sorts first,
                        // e.g. -2 before +2.
                        return -1;
                    }
                    if (y_widthdiff < x_widthdiff)
                    {
                        return 1;
                    }
               //If we still have not returned anything, they fit equally
                return 0;
                }
            
            return 0;
        }
    }
    #endregion
}
