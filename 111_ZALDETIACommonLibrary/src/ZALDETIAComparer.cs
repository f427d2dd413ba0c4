/*
 * Compares two values for sorting by turning them into trimmed text and then choosing how to
 * compare that text from a Type's full name. Precedence runs in a fixed order: nulls, then blank
 * text, then the "NOT FOUND" marker, and only then the type-specific rule. Most rules parse both
 * texts and fall back to a culture-sensitive string comparison when either fails to parse; a few
 * parse without a fallback and rely on the catch, which compares the untrimmed texts whenever
 * anything inside the comparison throws. ObjectComparer calls it with the property type it was
 * given.
 */
using System;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.CommonLibrary
{
    public class ZALDETIAComparer
    {
        /// <summary>
        /// Private so the class cannot be created elsewhere; both Compare overloads are static.
        /// </summary>
        private ZALDETIAComparer()
        {
        }

        /// <summary>
        /// Passing String selects the default branch, so after the null, blank and marker checks
        /// the texts are compared as strings.
        /// </summary>
        public static int Compare(Object objVal1, Object objVal2)
        {
            return Compare(objVal1, objVal2, typeof(string));
        }

        /// <summary>
        /// Returns a negative, zero or positive value; the early branches return exactly -1, 0 or
        /// 1, while String.Compare results pass through unchanged.
        /// </summary>
        public static int Compare(Object objVal1, Object objVal2, Type type)
        {
            int result = 0;
            try
            {
                // Check whether either object is null.
                if (objVal1 == null && objVal2 == null)
                {
                    return 0;
                }
                else if (objVal1 == null)
                {
                    // Null sorts before any non-null value, e.g. (null, 5) gives -1.
                    return -1;
                }
                else if (objVal2 == null)
                {
                    return 1;
                }

                // Trimming lets " 42" and "42" parse alike and makes whitespace-only values count
                // as blank.
                string strVal1 = objVal1.ToString().Trim();
                string strVal2 = objVal2.ToString().Trim();
                if (strVal1 == String.Empty && strVal2 == String.Empty)
                {
                    return 0;
                }
                else if (strVal1 == String.Empty)
                {
                    // Blank text sorts before any non-blank value, though after null because of
                    // the checks above.
                    return -1;
                }
                else if (strVal2 == String.Empty)
                {
                    return 1;
                }
                else if (String.Equals(strVal1, "NOT FOUND", StringComparison.OrdinalIgnoreCase))
                {
                    // The marker matches in any casing and sorts after every other non-blank
                    // value, equal only to another marker, e.g. ("not found", "7") gives 1.
                    // Because it is checked before the switch, it never reaches numeric parsing.
                    if (String.Equals(strVal2, "NOT FOUND", StringComparison.OrdinalIgnoreCase))
                    {
                        return 0;
                    }
                    else
                    {
                        return 1;
                    }
                }
                else if (String.Equals(strVal2, "NOT FOUND", StringComparison.OrdinalIgnoreCase))
                {
                    return -1;
                }

                // Matches exact full names only, so a nullable type such as int? has a different
                // full name and falls to the default string comparison.
                switch (type.FullName)
                {
                    case "System.Int16":
                        short iVal1, iVal2;
                        // Numeric order when both parse, plain string order otherwise. E.g. "10"
                        // against "9" gives 1 here, while a string comparison would put "10"
                        // first; "5" against "abc" falls back to the string comparison because
                        // only one side parses. Int32 and Int64 below follow the same pattern.
                        if (Int16.TryParse(strVal1, out iVal1) && Int16.TryParse(strVal2, out iVal2))
                        {
                            result = iVal1.CompareTo(iVal2);
                        }
                        else
                        {
                            result = String.Compare(strVal1, strVal2);
                        }
                        break;
                    case "System.Int32":
                        int intVal1, intVal2;
                        if (Int32.TryParse(strVal1, out intVal1) && Int32.TryParse(strVal2, out intVal2))
                        {
                            result = intVal1.CompareTo(intVal2);
                        }
                        else
                        {
                            result = String.Compare(strVal1, strVal2);
                        }
                        break;
                    case "System.Int64":
                        long lVal1, lVal2;
                        if (Int64.TryParse(strVal1, out lVal1) && Int64.TryParse(strVal2, out lVal2))
                        {
                            result = lVal1.CompareTo(lVal2);
                        }
                        else
                        {
                            result = String.Compare(strVal1, strVal2);
                        }
                        break;
                    case "System.Single":
                        float flVal1, flVal2;
                        // Single, Double and DateTime parse with the current culture, so a value
                        // like "1,5" reads differently under different cultures.
                        if (float.TryParse(strVal1, out flVal1) && float.TryParse(strVal2, out flVal2))
                        {
                            result = flVal1.CompareTo(flVal2);
                        }
                        else
                        {
                            result = String.Compare(strVal1, strVal2);
                        }
                        break;
                    case "System.Double":
                        double dVal1, dVal2;
                        if (double.TryParse(strVal1, out dVal1) && double.TryParse(strVal2, out dVal2))
                        {
                            result = dVal1.CompareTo(dVal2);
                        }
                        else
                        {
                            result = String.Compare(strVal1, strVal2);
                        }
                        break;
                    case "System.Decimal":
                        // Parse with NumberStyles.Any accepts currency symbols, thousands
                        // separators and parentheses, e.g. "1,200" against "950" gives 1 under a
                        // culture that uses ',' for thousands. There is no string fallback here:
                        // text that does not parse throws and is compared in the catch.
                        decimal decVal1 = decimal.Parse(strVal1, System.Globalization.NumberStyles.Any);
                        decimal decVal2 = decimal.Parse(strVal2, System.Globalization.NumberStyles.Any);
                        result = decVal1.CompareTo(decVal2);
                        break;
                    case "System.DateTime":
                        DateTime dtVal1, dtVal2;
                        if (DateTime.TryParse(strVal1, out dtVal1) && DateTime.TryParse(strVal2, out dtVal2))
                        {
                            result = dtVal1.CompareTo(dtVal2);
                        }
                        else
                        {
                            result = String.Compare(strVal1, strVal2);
                        }
                        break;
                    case "System.Boolean":
                      string val1 = strVal1.ToLower();
                      string val2 = strVal2.ToLower();
                      int valueResult = 0;
                      // Both sides are converted to bool only when each text contains "true" or
                      // "false"; otherwise the lower-cased texts are compared. Negating both
                      // values and comparing the second with the first yields the same order as
                      // comparing them directly: true against false gives boolVal1 false and
                      // boolVal2 true, so the result is 1 and true sorts after false. Text that
                      // merely contains the word, such as "not true", passes this test but then
                      // throws in Convert.ToBoolean and lands in the catch.
                      if (val1.IndexOf("true") >= 0 || val1.IndexOf("false") >= 0)
                      {
                              if (val2.IndexOf("true") >= 0 || val2.IndexOf("false") >= 0)
                              {
                                  bool boolVal1 = !Convert.ToBoolean(objVal1);
                                  bool boolVal2 = !Convert.ToBoolean(objVal2);
                                  valueResult = boolVal2.CompareTo(boolVal1);
                              }
                              else
                              {
                             // Lower-casing first makes this comparison ignore letter case.
                             valueResult = string.Compare(val1,val2);
  
                              }
                      }
                      else
                      {
                          valueResult = string.Compare(val1, val2);
  
                      }
                      result = valueResult;
                        break;
                    case "ZALDETIA.CommonLibrary.Scheduling.WorkOrder":
                        // sorting WorkOrder as string cause inconsistence, like '1 of 10' will
                        // be larger than '10 of 10'. So we have to split the is and parse.
                        string workOrder1 = strVal1;  //'1 of 10'
                        // The text before the first space is the work order number and the text
                        // between that space and "of" is the total, each converted with
                        // Convert.ToInt32. E.g. "2 of 10" against "10 of 10" compares 2 with 10
                        // and gives -1. With no space the whole text is the number and the total
                        // stays null, which Convert.ToInt32 turns into 0.
                        string workOrderNumber1 = workOrder1;
                        string totalNumber1 = null;
                        int index1 = workOrder1.IndexOf(" ");
                        if (index1 > 0)
                        {
                            workOrderNumber1 = workOrder1.Substring(0, index1);
                            workOrderNumber1 = workOrderNumber1.Trim();
                            // If "of" is missing, IndexOf returns -1 and Substring throws, sending
                            // the pair to the catch.
                            totalNumber1 = workOrder1.Substring(index1, workOrder1.IndexOf("of") - index1);
                            totalNumber1 = totalNumber1.Trim();
                        }


                        string workOrder2 = strVal2;  //'1 of 10'
                        string workOrderNumber2 = workOrder2;
                        string totalNumber2 = null;
                        int index2 = workOrder2.IndexOf(" ");
                        if (index2 > 0)
                        {
                            workOrderNumber2 = workOrder2.Substring(0, index2);
                            workOrderNumber2 = workOrderNumber2.Trim();
                            totalNumber2 = workOrder2.Substring(index2, workOrder2.IndexOf("of",index2) - index2);
                            totalNumber2 = totalNumber2.Trim();
                        }
                        
                        //compare the work order number first
                        int workOrderNumberVal1 = Convert.ToInt32(workOrderNumber1);
                        // Either conversion throws for text that is not a whole number, which
                        // sends the pair to the string comparison in the catch.
                        int workOrderNumberVal2 = Convert.ToInt32(workOrderNumber2);
                        result = workOrderNumberVal1.CompareTo(workOrderNumberVal2);

                        // work order number are the same, compare the total number
                        if (result == 0)
                        {
                            // Reached only when the work order numbers are equal.
                            int totalNumberVal1 = Convert.ToInt32(totalNumber1);
                            int totalNumberVal2 = Convert.ToInt32(totalNumber2);
                            result = totalNumberVal1.CompareTo(totalNumberVal2);
                        }
                        break;
                    case "ZALDETIA.CommonLibrary.Quotation.LineItemMasterComparer":
                        // sorting LineItem29asString is also useless, like '8-1' larger than '29-1', although '29-1' is expected bigger.
                        // So we have to split the line Item str by '-' and parse.
                        string lineItem1 = strVal1;  
                        // The text before the first '-' is the main number and the rest is the sub
                        // number. E.g. "8-2" against "8-10" compares 8 with 8, then 2 with 10,
                        // giving -1 where a string comparison gives 1. Without a dash the sub
                        // number stays null and counts as 0, so "8" sorts before "8-3". A dash in
                        // first position is not taken as a separator, so "-5" reads as the number
                        // -5.
                        string lineItemNumber1 = lineItem1;
                        string lineItemSubNumber1 = null;
                        int lineItemIndex1 = lineItem1.IndexOf("-");
                        if (lineItemIndex1 > 0)
                        {
                            lineItemNumber1 = lineItem1.Substring(0, lineItemIndex1);
                            lineItemNumber1 = lineItemNumber1.Trim();
                            lineItemSubNumber1 = lineItem1.Substring(lineItemIndex1 + 1);
                            lineItemSubNumber1 = lineItemSubNumber1.Trim();
                        }


                        string lineItem2 = strVal2;  
                        string lineItemNumber2 = lineItem2;
                        string lineItemSubNumber2 = null;
                        int lineItemIndex2 = lineItem2.IndexOf("-");
                        if (lineItemIndex2 > 0)
                        {
                            lineItemNumber2 = lineItem2.Substring(0, lineItemIndex2);
                            lineItemNumber2 = lineItemNumber2.Trim();
                            lineItemSubNumber2 = lineItem2.Substring(lineItemIndex2 + 1);
                            lineItemSubNumber2 = lineItemSubNumber2.Trim();
                        }

                        //compare the line item number first
                        int lineItemNumberVal1 = Convert.ToInt32(lineItemNumber1);
                        int lineItemNumberVal2 = Convert.ToInt32(lineItemNumber2);
                        result = lineItemNumberVal1.CompareTo(lineItemNumberVal2);

                        // line item number are the same, compare the sub line item number
                        if (result == 0)
                        {
                            int lineItemSubNumberVal1 = Convert.ToInt32(lineItemSubNumber1);
                            int lineItemSubNumberVal2 = Convert.ToInt32(lineItemSubNumber2);
                            result = lineItemSubNumberVal1.CompareTo(lineItemSubNumberVal2);
                        }
                        break;
                    case "ZALDETIA.View.SortByScheduleViewField":
                        //if we sort the schedule view field as string, then 1 will bigger than 15
                        int intScheduleViewVal1, intScheduleViewVal2;
                        // Integer order when both parse, string order otherwise.
                        if (Int32.TryParse(strVal1, out intScheduleViewVal1) && Int32.TryParse(strVal2, out intScheduleViewVal2))
                        {
                            result = intScheduleViewVal1.CompareTo(intScheduleViewVal2);
                        }
                        else
                        {
                            result = String.Compare(strVal1, strVal2);
                        }
                        break;
                    default:
                        // String.Compare here uses the current culture's rules, not ordinal
                        // character codes.
                        result = String.Compare(strVal1, strVal2);
                        break;
                }
            }
            catch
            {
                // Any exception in the parsing branches ends here; both values are non-null at
                // this point and are compared as untrimmed text, so leading spaces count.
                string strVal1 = objVal1.ToString();
                string strVal2 = objVal2.ToString();
                result = String.Compare(strVal1, strVal2);
            }

            return result;
        }
    }
}
