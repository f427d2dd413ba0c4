/*
 * Each class keeps a running result for one kind of group summary, such as minimum, sum, date
 * range or yes/no test. Values are fed in one at a time through Add, and GetFormattedValue then
 * turns the current state into display text. Action reports which kind of summary the instance
 * computes. Every Add ignores null. Most classes accept values of their native type (Double or
 * DateTime) directly and parse any other value from its ToString text, skipping text that does not
 * parse. Extreme starting values mark "nothing added yet", so an empty group usually formats as an
 * empty string. Each instance keeps its own state and has no reset member, so every group needs a
 * new instance.
 */
using System;

namespace DorroTo.GroupGrid.Aggregates
{
    /// <summary>
    /// Keeps the smallest numeric value seen.
    /// </summary>
    public class AggregateNumericMin : IGroupAggregate
    {
        /// <summary>
        /// Double.MaxValue means no value yet, so an input equal to Double.MaxValue also reads as
        /// empty.
        /// </summary>
        private Double dAggregate = double.MaxValue;
        
        #region IGroupAggregate Members

        public AggregateAction Action
        {
            get { return AggregateAction.NumericMin; }
        }

        public void Add(object Value)
        {
            if (Value != null)
            {
                // Only an exact boxed Double takes this path; an Int32 or Decimal value goes
                // through its ToString text and is parsed.
                if (Value.GetType() == typeof(Double))
                {
                    if ((Double)Value < dAggregate)
                        dAggregate = (Double)Value; 
                }
                else
                {
                    Double dValue = 0;
                    // Text that does not parse, such as "abc", leaves the minimum unchanged.
                    if (Double.TryParse(Value.ToString(), out dValue))
                        if (dValue < dAggregate) dAggregate = dValue;
                }
            }
        }

        public string GetFormattedValue()
        {

            // Inputs 4, "2.5" and "x" leave 2.5 here; with no accepted input the sentinel remains
            // and the result is empty.
            if (dAggregate < Double.MaxValue)
                return dAggregate.ToString();
            else
                return string.Empty;
        }

        #endregion
    }

    /// <summary>
    /// Mirror of the minimum aggregate: it keeps the largest numeric value seen.
    /// </summary>
    public class AggregateNumericMax : IGroupAggregate
    {
        /// <summary>
        /// Double.MinValue is the lowest possible Double, so it means no value yet, and an input of
        /// exactly that value formats as empty.
        /// </summary>
        private Double dAggregate = Double.MinValue;
        
        #region IGroupAggregate Members

        public AggregateAction Action
        {
            get { return AggregateAction.NumericMax; }
        }

        public void Add(object Value)
        {

            if (Value != null)
            {
                if (Value.GetType() == typeof(Double))
                {
                    if ((Double)Value > dAggregate)
                        dAggregate = (Double)Value;
                }
                else
                {
                    Double dValue = 0;
                    if (Double.TryParse(Value.ToString(), out dValue))
                        if (dValue > dAggregate) dAggregate = dValue;
                }
            }

        }

        public string GetFormattedValue()
        {
            if (dAggregate > Double.MinValue)
                return dAggregate.ToString();
            else
                return string.Empty;
        }

        #endregion
    }

    /// <summary>
    /// Tracks both the smallest and largest numeric value and formats them as one span.
    /// </summary>
    public class AggregateNumericRange : IGroupAggregate
    {
        private Double dMax = Double.MinValue;
        private Double dMin = Double.MaxValue;

        
        #region IGroupAggregate Members

        public AggregateAction Action
        {
            get { return AggregateAction.NumericRange; }
        }

        public void Add(object Value)
        {

            if (Value != null)
            {
                if (Value.GetType() == typeof(Double))
                {
                    if ((Double)Value > dMax)
                        dMax = (Double)Value;
                    if ((Double)Value < dMin)
                        dMin = (Double)Value;
                }
                else
                {
                    Double dValue = 0;
                    if (Double.TryParse(Value.ToString(), out dValue))
                    {
                        if (dValue > dMax) dMax = dValue;
                        if (dValue < dMin) dMin = dValue;
                    }
                }
            }
        }

        public string GetFormattedValue()
        {
            // One value 5 sets both ends to 5 and shows "5"; inputs 2 and 7 show "2 - 7"; with no
            // input the ends stay at their unequal sentinels and the result is empty.
            if (dMax.Equals(dMin))
                return dMax.ToString();
            else if(dMax > Double.MinValue && dMin < Double.MaxValue)
                return string.Format("{0} - {1}", dMin, dMax);

            return string.Empty;
        }

        #endregion
    }

    /// <summary>
    /// Adds up numeric inputs; text inputs have the current culture's percent sign removed before
    /// parsing.
    /// </summary>
    public class AggregateNumericSum : IGroupAggregate
    {

        /// <summary>
        /// Starting at zero means an empty group formats as "0" rather than empty.
        /// </summary>
        private Double dAggregate = 0;

        #region IGroupAggregate Members

        public AggregateAction Action
        {
            get { return AggregateAction.NumericSum; }
        }

        public void Add(object Value)
        {
            if (Value != null)
            {
                // A boxed Double is added as is; only other inputs go through the percent-sign
                // removal below.
                if (Value.GetType() == typeof(Double))
                    dAggregate += (Double)Value;
                else
                {
                    Double dValue = 0;

                    // clean any cruft from the input
                    string sCleaned = Value.ToString().Replace(System.Globalization.NumberFormatInfo.CurrentInfo.PercentSymbol, string.Empty);

                    // With a "%" percent symbol, "15%" becomes "15" and adds 15, not 0.15; text
                    // that still fails to parse is skipped.
                    if (Double.TryParse(sCleaned, out dValue))
                        dAggregate += dValue;
                }
            }
        }
        
        public string GetFormattedValue()
        {
            // A negative total shows as a negative number. A zero total, including no input,
            // shows "0"; only a total that is not a number shows as empty.
            if (!Double.IsNaN(dAggregate))
                return dAggregate.ToString();
            else
                return string.Empty;
        }

        #endregion
    }

    /// <summary>
    /// Averages the accepted numeric inputs.
    /// </summary>
    public class AggregateNumericAverage : IGroupAggregate
    {
        private double dTotal = 0;
        /// <summary>
        /// Counts only inputs that were a Double or parsed, so skipped text does not lower the
        /// average.
        /// </summary>
        private int iNum = 0;

        #region IGroupAggregate Members

        public AggregateAction Action
        {
            get { return AggregateAction.NumericAverage; }
        }

        public void Add(object Value)
        {
            if (Value != null)
            {
                if (Value.GetType() == typeof(Double))
                {
                    dTotal += (Double)Value;
                    iNum += 1;
                }
                else
                {
                    Double dValue = 0;

                    if (Double.TryParse(Value.ToString(), out dValue))
                    {
                        dTotal += dValue;
                        iNum += 1;
                    }
                }
            }
        }

        public string GetFormattedValue()
        {
            // Inputs 2, 4 and "x" give total 6 over 2 values, shown as "3"; the check also avoids
            // dividing by zero for an empty group.
            if (iNum > 0)
                return (dTotal / iNum).ToString();
            else
                return string.Empty;
        }

        #endregion
    }

    /// <summary>
    /// Counts non-null values of any type without parsing them.
    /// </summary>
    public class AggregateCount : IGroupAggregate
    {

        private Int32 iCount = 0;

        #region IGroupAggregate Members

        public AggregateAction Action
        {
            get { return AggregateAction.Count; }
        }

        public void Add(object Value)
        {
            if (Value != null)
                iCount += 1;
        }

        public string GetFormattedValue()
        {
            // A group with no non-null values shows empty rather than "0".
            if (iCount > 0)
                return iCount.ToString();
            else
                return string.Empty;
        }

        #endregion
    }

    /// <summary>
    /// Keeps the first non-null value added.
    /// </summary>
    public class AggregateFirst : IGroupAggregate
    {
        /// <summary>
        /// The string.Empty instance marks that no value has been taken yet, and an empty group
        /// formats as empty text.
        /// </summary>
        private object m_oAggregateValue = string.Empty;

        #region IGroupAggregate Members

        public AggregateAction Action
        {
            get { return AggregateAction.First; }
        }

        public void Add(object Value)
        {
            if (Value != null)
            {
                // This is a reference comparison with the sentinel instance; once any other object
                // is stored, later values are ignored.
                if (m_oAggregateValue == (object)string.Empty)
                    m_oAggregateValue = Value;
            }
        }

        public string GetFormattedValue()
        {
            // A DateTime shows as a short date without its time; any other value uses its own
            // ToString.
            if (m_oAggregateValue.GetType() == typeof(DateTime))
                return ((DateTime)m_oAggregateValue).ToShortDateString();
            else
                return m_oAggregateValue.ToString();
        }

        #endregion
    }

    /// <summary>
    /// Keeps the most recent non-null value added, formatted the same way as the first-value
    /// aggregate.
    /// </summary>
    public class AggregateLast : IGroupAggregate
    {

        private object m_oAggregateValue = string.Empty;

        #region IGroupAggregate Members

        public AggregateAction Action
        {
            get { return AggregateAction.Last; }
        }

        public void Add(object Value)
        {
            // Each non-null value overwrites the previous one, so the last value added wins.
            if (Value != null)
                m_oAggregateValue = Value;
        }

        public string GetFormattedValue()
        {
            if (m_oAggregateValue.GetType() == typeof(DateTime))
                return ((DateTime)m_oAggregateValue).ToShortDateString();
            else
                return m_oAggregateValue.ToString();
        }

        #endregion
    }

    /// <summary>
    /// Tracks the earliest and latest dates seen and formats them as a span of short dates.
    /// </summary>
    public class AggregateDateRange : IGroupAggregate
    {
        private DateTime dtEarly = DateTime.MaxValue;
        private DateTime dtLate = DateTime.MinValue;

        #region IGroupAggregate Members

        public AggregateAction Action
        {
            get { return AggregateAction.DateRange; }
        }

        public void Add(object Value)
        {
            if (Value != null)
            {
                // A boxed DateTime is compared directly; other values are parsed from their text
                // with the current culture and skipped if that fails.
                if (Value.GetType() == typeof(DateTime))
                {
                    if ((DateTime)Value < dtEarly)
                        dtEarly = (DateTime)Value;
                    if ((DateTime)Value > dtLate)
                        dtLate = (DateTime)Value;
                }
                else
                {
                    DateTime dtValue = DateTime.MinValue;
                    if (DateTime.TryParse(Value.ToString(), out dtValue))
                    {
                        if (dtValue < dtEarly) dtEarly = dtValue;
                        if (dtValue > dtLate) dtLate = dtValue;
                    }
                }
            }
        }

        public string GetFormattedValue()
        {
            // Equality compares full date and time, so two different times on the same day show
            // the same short date on both sides of the dash; with no input the ends stay at their
            // sentinels and the result is empty.
            if (dtEarly.Equals(dtLate))
                return dtEarly.ToShortDateString();
            else if(dtEarly < DateTime.MaxValue && dtLate > DateTime.MinValue)
                return string.Format("{0} - {1}", dtEarly.ToShortDateString(), dtLate.ToShortDateString());

            return string.Empty;
        }

        #endregion
    }

    /// <summary>
    /// Keeps the latest date seen and shows it as a short date.
    /// </summary>
    public class AggregateDateMax : IGroupAggregate
    {
        private DateTime dtLate = DateTime.MinValue;

        #region IGroupAggregate Members

        public AggregateAction Action
        {
            get { return AggregateAction.DateMax; }
        }

        public void Add(object Value)
        {
            if (Value != null)
            {
                if (Value.GetType() == typeof(DateTime))
                {
                    if ((DateTime)Value > dtLate)
                        dtLate = (DateTime)Value;
                }
                else
                {
                    DateTime date = DateTime.MinValue;
                    if (DateTime.TryParse(Value.ToString(), out date))
                        if (date > dtLate) dtLate = date;
                }
            }
        }

        public string GetFormattedValue()
        {
            // DateTime.MinValue stays only while no date has been accepted, which gives an empty
            // result.
            if (dtLate > DateTime.MinValue)
                return dtLate.ToShortDateString();
            else
                return string.Empty;
        }

        #endregion
    }

    /// <summary>
    /// Keeps the earliest date seen; DateTime.MaxValue means no date yet and formats as empty.
    /// </summary>
    public class AggregateDateMin : IGroupAggregate
    {
        private DateTime dtEarly = DateTime.MaxValue;

        #region IGroupAggregate Members

        public AggregateAction Action
        {
            get { return AggregateAction.DateMin; }
        }

        public void Add(object Value)
        {
            if (Value != null)
            {
                if (Value.GetType() == typeof(DateTime))
                {
                    if ((DateTime)Value < dtEarly)
                        dtEarly = (DateTime)Value;
                }
                else
                {
                    DateTime dtValue = DateTime.Now;
                    if (DateTime.TryParse(Value.ToString(), out dtValue))
                        if (dtValue < dtEarly) dtEarly = dtValue;
                }
            }
        }

        public string GetFormattedValue()
        {
            if (dtEarly < DateTime.MaxValue)
                return dtEarly.ToShortDateString();
            else
                return string.Empty;
        }

        #endregion
    }

    /// <summary>
    /// Shows "Yes" if any added value's text is "Yes", ignoring case, otherwise "No".
    /// </summary>
    public class AggregateYesNoAny : IGroupAggregate
    {
        private bool bValue = false;

        #region IGroupAggregate Members

        public  AggregateAction Action
        {
            get { return AggregateAction.YesNoAny; }
        }

        /// <summary>
        /// Once a match is found, later values are no longer examined; text such as "True" or "1"
        /// does not count as a match.
        /// </summary>
        public void Add(object Value)
        {
            // Null values are skipped.
            if (!bValue && Value != null && Value.ToString().Equals("Yes", StringComparison.OrdinalIgnoreCase))
                bValue = true;
        }

        public string GetFormattedValue()
        {
            if (bValue)
                return "Yes";
            else
                return "No";
        }
        #endregion

    }

    /// <summary>
    /// Shows "Yes" only if at least one non-null value was added and every one of them reads "Yes",
    /// ignoring case.
    /// </summary>
    public class AggregateYesNoAll : IGroupAggregate
    {
        private bool bValue = true;
        /// <summary>
        /// Without this flag, a group with no non-null values would keep bValue true and show
        /// "Yes".
        /// </summary>
        private bool bHasRun = false;

        #region IGroupAggregate Members

        public AggregateAction Action
        {
            get { return AggregateAction.YesNoAll; }
        }

        public void Add(object Value)
        {
            // Null values are skipped.
            if (Value == null)
                return;
            // Any non-null value counts as having run, even one that then fails the "Yes" test.
            bHasRun = true;
            if (!Value.ToString().Equals("Yes", StringComparison.OrdinalIgnoreCase))
                bValue = false;
        }

        public string GetFormattedValue()
        {
            // Inputs "yes" and "YES" give "Yes"; adding "No" or nothing at all gives "No".
            if (bHasRun && bValue)
                return "Yes";
            else
                return "No";
        }
        #endregion
    }

    /// <summary>
    /// Used for the None action: it discards every value and always shows an empty string.
    /// </summary>
    public class AggregateNoOperation : IGroupAggregate
    {

        #region IGroupAggregate Members

        public  AggregateAction Action
        {
            get { return AggregateAction.None; }
        }

        public void Add(object Value) {}

        public string GetFormattedValue()
        {
            return string.Empty;
        }    

        #endregion
    }
}
