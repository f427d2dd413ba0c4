// QuoteHistoryDetailControl (QuoteHistoryDetailHeaderControl puts one on the tab of each detail header of a history entry):
// the entry's changed fields, one row each with the old and the new value. Values that are IDs (client, shipping method and
// zone, two-step company) show the names the lookup cache finds, dates show in local time, and details marked Ignore are not
// shown.
using System;
using System.Globalization;
using System.Windows.Forms;
using WeltaRia.CenterpointQuoteControls;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
    public class QuoteHistoryDetailControl : System.Windows.Forms.UserControl
    {
        private readonly ListView listViewDetail;
        private ZALDETIA.ApplicationObject.clsApplicationObject oAppObject;

        public QuoteHistoryDetailControl()
        {
            listViewDetail = new ListView();
            listViewDetail.Name = "listViewDetail";
            listViewDetail.Dock = DockStyle.Fill;
            listViewDetail.View = View.Details;
            listViewDetail.FullRowSelect = true;
            listViewDetail.HideSelection = false;
            listViewDetail.Columns.Add(CenterpointQuoteControlsResources.Strings.Name, 180);
            listViewDetail.Columns.Add("Old Value", 200);
            listViewDetail.Columns.Add("New Value", 200);
            Controls.Add(listViewDetail);
        }

        public ZALDETIA.ApplicationObject.clsApplicationObject AppObject
        {
            set { oAppObject = value; }
        }

        /// <summary>
        /// Shows the details in their order; the lookup cache names the IDs (without one the IDs show as they are).
        /// </summary>
        public void DisplayQuote(HistoryEntryDetailList details, QuoteHistoryLookupCache quoteHistoryLookupCache)
        {
            listViewDetail.Items.Clear();
            if (details == null)
                return;

            foreach (HistoryEntryDetail detail in details)
            {
                if (detail.HistoryDetailHandling == HistoryDetailHandling.Ignore)
                    continue;
                ListViewItem item = new ListViewItem(detail.Name);
                item.SubItems.Add(DisplayValue(detail.OldValue, detail.HistoryDetailHandling, quoteHistoryLookupCache));
                item.SubItems.Add(DisplayValue(detail.NewValue, detail.HistoryDetailHandling, quoteHistoryLookupCache));
                listViewDetail.Items.Add(item);
            }
        }

        private static string DisplayValue(string value, HistoryDetailHandling handling, QuoteHistoryLookupCache cache)
        {
            if (string.IsNullOrEmpty(value))
                return string.Empty;

            Guid id;
            DateTime date;
            switch (handling)
            {
                case HistoryDetailHandling.ClientID:
                    if (cache != null && Guid.TryParse(value, out id))
                        return cache.GetClientName(id);
                    break;
                case HistoryDetailHandling.ShippingMethodID:
                    if (cache != null && Guid.TryParse(value, out id))
                        return cache.GetShippingMethodName(id);
                    break;
                case HistoryDetailHandling.ShippingZoneID:
                    if (cache != null && Guid.TryParse(value, out id))
                        return cache.GetShippingZoneName(id);
                    break;
                case HistoryDetailHandling.TwoStepCompanyID:
                    if (cache != null && Guid.TryParse(value, out id))
                        return cache.GetTwoStepCompanyName(id);
                    break;
                case HistoryDetailHandling.DateTime:
                    if (DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, out date))
                        return date.ToString("g");
                    break;
                case HistoryDetailHandling.NewDateFormat:
                    // Stored in UTC (yyyy-MM-dd HH:mm:ss.fffZ), shown in local time.
                    if (DateTime.TryParseExact(value, "yyyy-MM-dd HH:mm:ss.fff'Z'", CultureInfo.InvariantCulture,
                        DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal, out date))
                        return date.ToLocalTime().ToString("g");
                    break;
                case HistoryDetailHandling.Date:
                    if (DateTime.TryParse(value, CultureInfo.InvariantCulture, DateTimeStyles.None, out date))
                        return date.ToShortDateString();
                    break;
            }
            return value;
        }
    }
}
