using System;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.View.ViewGridAdapter
{
    /// <summary>
    /// Contains static methods used by the ViewGridAdapter class.
    /// </summary>
    internal static class ComparerStrategies
    {
        /// <summary>
        /// Static method which performs the comparison between two string values, when
        /// representing a Boolean type value.
        /// </summary>
        /// <param name="sObj1"></param>
        /// <param name="sObj2"></param>
        /// <returns></returns>
        public static int CompareBoolean(string sObj1, string sObj2)
        {
            Boolean b1, b2;
            // A value that parses sorts before one that does not; if neither parses, the raw
            // strings are compared culture-sensitively.
            if (Boolean.TryParse(sObj1, out b1))
            {
                if (Boolean.TryParse(sObj2, out b2))
                {
                    return b1.CompareTo(b2);
                }
                else
                {
                    return -1;
                }
            }
            else
            {
                if (Boolean.TryParse(sObj2, out b2))
                {
                    return 1;
                }
                else
                {
                    return string.Compare(sObj1, sObj2);
                }
            }

        }

        /// <summary>
        /// Static method which performs the comparison between two string values, when
        /// representing a dashed delimited value types.
        /// </summary>
        /// <param name="sObj1"></param>
        /// <param name="sObj2"></param>
        /// <returns></returns>
        public static int CompareDashDelimited(string sObj1, string sObj2)
        {
            // Only the first two dash-separated parts are compared, numerically when they parse.
            // When one side has no dash and matches the other's prefix, the plain value sorts
            // first, so "12" comes before "12-3" and "12-3" before "12-10".
            if (sObj1.Contains("-"))
            {
                string[] sObjs1 = sObj1.Split('-');
                if (sObj2.Contains("-"))
                {
                    string[] sObjs2 = sObj2.Split('-');
                    if (string.Equals(sObjs1[0], sObjs2[0], StringComparison.OrdinalIgnoreCase))
                    {
                        return CompareInt(sObjs1[1], sObjs2[1]);
                    }
                    else
                    {
                        return CompareInt(sObjs1[0], sObjs2[0]);
                    }
                }
                else
                {
                    // Same prefix, but only this side carries a suffix, so it sorts after the
                    // plain value.
                    if (string.Equals(sObjs1[0], sObj2, StringComparison.OrdinalIgnoreCase))
                    {
                        return 1;
                    }
                    else
                    {
                        return CompareInt(sObjs1[0], sObj2);
                    }
                }
            }
            else
            {
                if (sObj2.Contains("-"))
                {
                    string[] sObjs2 = sObj2.Split('-');
                    // Mirror of the case above: the plain value sorts before its dashed form.
                    if (string.Equals(sObjs2[0], sObj1, StringComparison.OrdinalIgnoreCase))
                    {
                        return -1;
                    }
                    else
                    {
                        return CompareInt(sObj1, sObjs2[0]);
                    }
                }
                else
                {
                    return CompareInt(sObj1, sObj2);
                }
            }

        }

        /// <summary>
        /// Static method which performs the comparison between two string values, when
        /// representing a Datetime type value.
        /// </summary>
        /// <param name="sObj1"></param>
        /// <param name="sObj2"></param>
        /// <returns></returns>
        public static int CompareDateTime(string sObj1, string sObj2)
        {
            DateTime d1, d2;
            // DateTime.TryParse uses the current culture, so the same text can parse on one
            // machine and fail on another, which changes where it sorts.
            if (DateTime.TryParse(sObj1, out d1))
            {
                if (DateTime.TryParse(sObj2, out d2))
                {
                    return d1.CompareTo(d2);
                }
                else
                {
                    return -1;
                }
            }
            else
            {
                if (DateTime.TryParse(sObj2, out d2))
                {
                    return 1; ;
                }
                else
                {
                    return string.Compare(sObj1, sObj2);
                }
            }

        }

        /// <summary>
        /// Static method which performs the comparison between two string values, when
        /// representing a Double type value.
        /// </summary>
        /// <param name="sObj1"></param>
        /// <param name="sObj2"></param>
        /// <returns></returns>
        public static int CompareDouble(string sObj1, string sObj2)
        {
            double d1, d2;
            if (double.TryParse(sObj1, out d1))
            {
                if (double.TryParse(sObj2, out d2))
                {
                    return d1.CompareTo(d2);
                }
                else
                {
                    return -1;
                }
            }
            else
            {
                if (double.TryParse(sObj2, out d2))
                {
                    return 1;
                }
                else
                {
                    return string.Compare(sObj1, sObj2, StringComparison.OrdinalIgnoreCase);
                }
            }

        }

        /// <summary>
        /// Static method which performs the comparison between two string values, when
        /// representing an Int type value.
        /// </summary>
        /// <param name="sObj1"></param>
        /// <param name="sObj2"></param>
        /// <returns></returns>
        public static int CompareInt(string sObj1, string sObj2)
        {
            Int32 i1, i2;
            // Any parsable integer sorts before any non-numeric text, so "5" comes before "abc". A
            // null fails TryParse and is treated as non-numeric; two nulls compare equal.
            if (Int32.TryParse(sObj1, out i1))
            {
                if (Int32.TryParse(sObj2, out i2))
                {
                    return i1.CompareTo(i2);
                }
                else
                {
                    return -1;
                }
            }
            else
            {
                if (Int32.TryParse(sObj2, out i2))
                {
                    return 1;
                }
                else
                {
                    return string.Compare(sObj1, sObj2, StringComparison.OrdinalIgnoreCase);
                }
            }

        }

        /// <summary>
        /// Static method which performs the comparison between two string values, when
        /// representing a Quotation.LineItemMasterComparer type value.
        /// </summary>
        /// <param name="sObj1"></param>
        /// <param name="sObj2"></param>
        /// <returns></returns>
        public static int CompareLineItemMaster(string sObj1, string sObj2)
        {

            //Handles the case where the Line Item number has been modified, i.e. 1-1 or 1-18.Rev1
            string sObj1LineItem1, sObj1LineItem2, sObj2LineItem1, sObj2LineItem2;
            // Throws on a null argument. The item is split at the first dash, so "1-18.Rev1" gives
            // "1" and "18.Rev1". A suffix that is not a plain integer sorts after numeric
            // suffixes.
            sObj1 = sObj1.Trim();
            sObj2 = sObj2.Trim();


            //Find out if the line item is in the form 1-1, 10-18 or 20-5
            int iPos1 = sObj1.IndexOf("-");

            // A dash in the first position does not count as a separator, so "-5" is compared
            // whole.
            if (iPos1 > 0)   //There is more than one line item
            {
                sObj1LineItem1 = sObj1.Substring(0,iPos1).Trim();  //It will be the entire item if there is no dash
                sObj1LineItem2 = sObj1.Substring(iPos1 + 1).Trim();
            }
            else
            {
                sObj1LineItem1 = sObj1;
                sObj1LineItem2 = null;
            }

            int iPos2 = sObj2.IndexOf("-");

            if (iPos2 > 0)   //There is more than one line item
            {
                sObj2LineItem1 = sObj2.Substring(0,iPos2).Trim();  //It will be the entire item if there is no dash
                sObj2LineItem2 = sObj2.Substring(iPos2 + 1).Trim();
            }
            else
            {
                sObj2LineItem1 = sObj2;
                sObj2LineItem2 = null;
            }

            //Verify if Line Item 1 is an integer and do a comparison
            int iRes = CompareInt(sObj1LineItem1, sObj2LineItem1);
            // A missing suffix is null, and CompareInt sorts a number before null, so "1-1" sorts
            // before a bare "1" here. This is the opposite of CompareDashDelimited.
            if (iRes == 0) iRes = CompareInt(sObj1LineItem2, sObj2LineItem2) ;
            return iRes;
        }

        /// <summary>
        /// Static method which performs the comparison between two string values, when
        /// representing a Float type value.
        /// </summary>
        /// <param name="sObj1"></param>
        /// <param name="sObj2"></param>
        /// <returns></returns>
        public static int CompareSingle(string sObj1, string sObj2)
        {
            // This parses as float, so decimal text such as "1.5" is ordered numerically.
            float i1, i2;
            if (float.TryParse(sObj1, out i1))
            {
                if (float.TryParse(sObj2, out i2))
                {
                    return i1.CompareTo(i2);
                }
                else
                {
                    return -1;
                }
            }
            else
            {
                if (float.TryParse(sObj2, out i2))
                {
                    return 1;
                }
                else
                {
                    return string.Compare(sObj1, sObj2, StringComparison.OrdinalIgnoreCase);
                }
            }
        }

        /// <summary>
        /// Static method which performs the comparison between two string values, when
        /// representing a Scheduling.WorkOrder type value.
        /// </summary>
        /// <param name="sObj1"></param>
        /// <param name="sObj2"></param>
        /// <returns></returns>
        public static int CompareWorkOrder(string sObj1, string sObj2)
        {

            //Handles the case where the work order number carries a sequence, i.e. 10 1 of 3
            string sObj1LineItem1, sObj1LineItem2, sObj2LineItem1, sObj2LineItem2;
            // Expects the form "10 1 of 3". The first token is the order number and the text
            // between the first space and "of" is the sequence. If a space is present but "of" is
            // not, the sequence runs to the end of the value.
            sObj1 = sObj1.Trim();
            sObj2 = sObj2.Trim();

            //Find out if the line item is in the form 1 of n, 10 or 20
            int iPos1 = sObj1.IndexOf(" ");

            if (iPos1 > 0)   //There is more than one line item
            {
                sObj1LineItem1 = sObj1.Substring(0, iPos1).Trim();  //It will be the entire item if there is no space
                // Both values search for "of" from after the space.
                int iOf1 = sObj1.IndexOf("of", iPos1);
                sObj1LineItem2 = sObj1.Substring(iPos1, (iOf1 < 0 ? sObj1.Length : iOf1) - iPos1).Trim(); ;
            }
            else
            {
                sObj1LineItem1 = sObj1;
                sObj1LineItem2 = null;
            }

            int iPos2 = sObj2.IndexOf(" ");

            if (iPos2 > 0)   //There is more than one line item
            {
                sObj2LineItem1 = sObj2.Substring(0, iPos2).Trim();  //It will be the entire item if there is no space
                int iOf2 = sObj2.IndexOf("of", iPos2);
                sObj2LineItem2 = sObj2.Substring(iPos2, (iOf2 < 0 ? sObj2.Length : iOf2) - iPos2).Trim();
            }
            else
            {
                sObj2LineItem1 = sObj2;
                sObj2LineItem2 = null;
            }

            //Verify if Line Item 1 is an integer and do a comparison
            int iRes = CompareInt(sObj1LineItem1, sObj2LineItem1);

            // The sequence only breaks ties between equal order numbers, for example "10 1 of 3"
            // before "10 2 of 3".
            if (iRes == 0) iRes = CompareInt(sObj1LineItem2, sObj2LineItem2);

            return iRes ;
        }

        /// <summary>
        /// Static method which returns the correct comparison function based on 
        /// the prescribed type.
        /// </summary>
        /// <param name="CompareType">Type to use in returning the correct comparer.</param>
        /// <returns></returns>
        public static Comparison<string> GetComparer(Type CompareType)
        {
            // An exact type match is required. Any type not listed, including enums and
            // SortByQuoteNumber, falls back to culture-sensitive string comparison.
            if (CompareType.Equals(typeof(int)))
            {
                return CompareInt;
            }
            else if (CompareType.Equals(typeof(float)))
            {
                return CompareSingle;
            }
            else if (CompareType.Equals(typeof(double)))
            {
                return CompareDouble;
            }
            else if (CompareType.Equals(typeof(DateTime)))
            {
                return CompareDateTime;
            }
            else if (CompareType.Equals(typeof(bool)))
            {
                return CompareBoolean;
            }
            else if (CompareType.Equals(typeof(WorkOrder)))
            {
                return CompareWorkOrder;
            }
            else if (CompareType.Equals(typeof(LineItemMasterComparer)))
            {
                return CompareLineItemMaster;
            }
            else
            {
                return string.Compare;
            }
        }
    }
}
