using System;
using System.Collections;

namespace DorroTo.GroupGrid
{
	/// <summary>
	/// Wraps a quote number string and orders it. There are three forms: "int"-prefixed internal
	/// requests, "front-after" dashed revisions, and plain numbers.
	/// </summary>
	public class SortByQuoteNumber : IComparable, IComparer
	{
        public SortByQuoteNumber(string sQuoteNumber)
        {
            QuoteNumber = sQuoteNumber;
            IsInternalReq = false;
            ContainsDash = false;

            if (QuoteNumber != null)
            {
                // An "INT42"-style value is matched case-insensitively and the digits after the
                // first three characters are parsed, giving FrontNumber 42. If parsing fails,
                // FrontNumber stays 0.
                if (QuoteNumber.StartsWith("int", StringComparison.InvariantCultureIgnoreCase))
                {
                    this.IsInternalReq = true;

                    int number = 0;
                    if (int.TryParse(QuoteNumber.Substring(3), out number)) FrontNumber = number;

                }
                else if (QuoteNumber.Contains("-"))
                {
                    this.ContainsDash = true;

                    // Splits at the first dash only. For "100-2-3", "100" is parsed as
                    // FrontNumber, while "2-3" fails to parse and AfterNumber stays 0.
                    string FrontPortion = QuoteNumber.Substring(0, QuoteNumber.IndexOf("-"));
                    string AfterPortion = QuoteNumber.Substring(QuoteNumber.IndexOf("-") + 1);

                    int number = 0;
                    if (int.TryParse(FrontPortion, out number)) FrontNumber = number;
                    if (int.TryParse(AfterPortion, out number)) AfterNumber = number;
                }
                else
                {
                    int number = 0;
                    if (int.TryParse(QuoteNumber, out number)) FrontNumber = number;
                }
            }
        }

        /// <summary>
        /// Gets a value indicating whether this instance is an internal req.
        /// </summary>
        /// <value>
        /// 	<c>true</c> if this instance is an internal req; otherwise, <c>false</c>.
        /// </value>
        private bool IsInternalReq { get; set; }

        /// <summary>
        /// Gets a value indicating whether this instance contains a dash.
        /// </summary>
        /// <value>
        /// 	<c>true</c> if this instance contains a dash; otherwise, <c>false</c>.
        /// </value>
        private bool ContainsDash { get; set; }

        /// <summary>
        /// Gets or sets the front number.
        /// </summary>
        /// <value>The front number.</value>
        private int FrontNumber { get; set; }

        /// <summary>
        /// Gets or sets the after number.
        /// </summary>
        /// <value>The after number.</value>
        private int AfterNumber { get; set; }

		#region IComparer Members

        public int CompareTo(object o2)
        {
            return (Compare(this, o2));
        }

        public int Compare(object o1, object o2)
        {
            return (Comparison(o1, o2));
        }

		/// <summary>
		/// Non-null sorts after null, and two nulls are equal. Any object that is not already a
		/// wrapper is wrapped using its ToString.
		/// </summary>
		public static  int Comparison(object o1, object o2)
		{
			if(o1!=null && o2!=null)
			{

                var SortByQuoteNumber1 = o1 as SortByQuoteNumber;
                var SortByQuoteNumber2 = o2 as SortByQuoteNumber;

                if (SortByQuoteNumber1 == null)
                    SortByQuoteNumber1 = new SortByQuoteNumber(o1.ToString());

				if (SortByQuoteNumber2 == null)
                    SortByQuoteNumber2 = new SortByQuoteNumber(o2.ToString());

				return CompareQuoteNumbers(SortByQuoteNumber1, SortByQuoteNumber2);
			}

			else if(o1!=null)
				return 1;
			else if(o2!=null)
				return -1;
			else
				return 0;
		}

        private static int CompareQuoteNumbers(SortByQuoteNumber quote1, SortByQuoteNumber quote2)
		{

            if (quote1.QuoteNumber != null && quote2.QuoteNumber != null)
            {


				// Front numbers decide order when both values are internal, when both are plain,
				// or when neither is internal, either has a dash and the fronts differ. For
				// example, "99-5" comes before "100".
				if ((quote1.IsInternalReq  && quote2.IsInternalReq) || // req, req
					(!quote1.IsInternalReq && !quote2.IsInternalReq && !quote1.ContainsDash && !quote2.ContainsDash) || // none, none
					((quote1.ContainsDash || quote2.ContainsDash) && !quote1.IsInternalReq && !quote2.IsInternalReq && quote1.FrontNumber != quote2.FrontNumber)) // one is dash && diff numbers
				{
                    return quote1.FrontNumber.CompareTo(quote2.FrontNumber);
				}
				else if (quote1.IsInternalReq && !quote2.IsInternalReq)
				{
					return -1;
				}
				else if (!quote1.IsInternalReq && quote2.IsInternalReq)
				{
					return 1;
				}
                else if (quote1.ContainsDash && quote2.ContainsDash)
                {
                    return quote1.AfterNumber.CompareTo(quote2.AfterNumber);
                }
                else if (quote1.ContainsDash && !quote2.ContainsDash)
                {
                    return 1;
                }
                else if (!quote1.ContainsDash && quote2.ContainsDash)
                {
                    return -1;
                }


				return 0;
			}

            else if (quote1.QuoteNumber != null)
				return 1;
            else if (quote2.QuoteNumber != null)
				return -1;
			else
				return 0;
		}

		#endregion

		/// <summary>
		/// Returns a <see cref="T:System.String"/> that represents the current <see cref="T:System.Object"/>.
		/// </summary>
		/// <returns>
		/// A <see cref="T:System.String"/> that represents the current <see cref="T:System.Object"/>.
		/// </returns>
		public override string ToString()
		{
			return this.QuoteNumber;
		}

        /// <summary>
        /// Gets or sets the quote number.
        /// </summary>
        /// <value>The quote number.</value>
        public string QuoteNumber { get; set; }
	}
}
