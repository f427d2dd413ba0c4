// QuoteHistory, used by MasterControl's history tab (made with the application object, then DisplayQuote(quote)); it
// hosts the control beside it, QuoteHistoryLineControl (the three-pane history view: lines, their history entries, an
// entry's details), which nothing else hosts. The names the entries refer to by ID come through a
// QuoteHistoryLookupCache on the server data access: the database's for manufacturers, the remote one for the others.
using System.Windows.Forms;
using WeltaRia.CenterpointQuoteControls;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
    public class QuoteHistory : System.Windows.Forms.UserControl
    {
        private readonly QuoteHistoryLineControl quoteHistoryLineControl;
        private clsApplicationObject oAppObject;

        public QuoteHistory(clsApplicationObject appObject)
        {
            quoteHistoryLineControl = new QuoteHistoryLineControl();
            quoteHistoryLineControl.Name = "quoteHistoryLineControl";
            quoteHistoryLineControl.Dock = DockStyle.Fill;
            Controls.Add(quoteHistoryLineControl);
            AppObject = appObject;
        }

        public clsApplicationObject AppObject
        {
            set
            {
                oAppObject = value;
                quoteHistoryLineControl.AppObject = value;
            }
        }

        /// <summary>
        /// Shows the quote's history; set AppObject first.
        /// </summary>
        public void DisplayQuote(clsQuotation quote)
        {
            QuoteHistoryLookupCache cache = oAppObject.User.Manufacturer
                ? new QuoteHistoryLookupCache(oAppObject.RemoteDataAccessSQL)
                : new QuoteHistoryLookupCache(oAppObject.RemoteDataAccess);
            quoteHistoryLineControl.DisplayQuote(quote, cache);
        }
    }
}
