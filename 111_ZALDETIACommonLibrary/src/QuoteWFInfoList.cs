// QuoteWFInfoList, used by 055 ARemoteDataAccessSQL and 121.
using System.Collections.Generic;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Adds sorting by a chosen field and paging to a plain List of QuoteWFInfo, plus a total count
    /// that is kept apart from the number of items the list currently holds.
    /// </summary>
    public class QuoteWFInfoList : List<QuoteWFInfo>
    {

        /// <summary>
        /// The list as the server sends it (XML of the items' properties).
        /// </summary>
        public void LoadSerialization(string xml)
        {
            // The list hands itself to LoadList, which fills it in place; nothing is returned.
            WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, xml);
        }
        public void LoadBinarySerialization(byte[] data) { WeltaRia.WebCommon.XmlPropertySerialization.LoadList(this, data); }
        /// <summary>
        /// This value is set separately and is not derived from Count, so a page made by GetRange
        /// starts with it at 0.
        /// </summary>
        public int TotalQuoteCount { get; set; }
        /// <summary>Orders the list by the chosen field, ascending.</summary>
        public void Sort(QuoteWFInfoSortOptions option)
        {
            switch (option)
            {
                case QuoteWFInfoSortOptions.ClientName: Sort((a, b) => string.Compare(a.ClientName, b.ClientName, System.StringComparison.CurrentCultureIgnoreCase)); break;
                case QuoteWFInfoSortOptions.StartDate: Sort((a, b) => a.StartDate.CompareTo(b.StartDate)); break;
                // The end date is worked out during each comparison as StartDate plus TotalDays.
                // For example, a start on day 1 with 10 days ends on day 11. A start on day 5 with
                // 2 days ends on day 7, so it sorts first.
                case QuoteWFInfoSortOptions.EndDate: Sort((a, b) => a.StartDate.AddDays(a.TotalDays).CompareTo(b.StartDate.AddDays(b.TotalDays))); break;
                case QuoteWFInfoSortOptions.NextTaskDueDate: Sort((a, b) => a.NextDueDate.CompareTo(b.NextDueDate)); break;
                // Any option not matched above orders the list by LastUpdated.
                default: Sort((a, b) => a.LastUpdated.CompareTo(b.LastUpdated)); break;
            }
        }

        /// <summary>
        /// The new modifier hides List.GetRange so a page stays a QuoteWFInfoList, holding the same
        /// item references. Code that holds the list as a List&lt;QuoteWFInfo&gt; gets the base
        /// method instead. An index or count out of range throws from base.GetRange.
        /// </summary>
        public new QuoteWFInfoList GetRange(int index, int count)
        {
            QuoteWFInfoList page = new QuoteWFInfoList();
            page.AddRange(base.GetRange(index, count));
            return page;
        }
    }
}
