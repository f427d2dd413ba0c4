// FaxStatusControl, used by MasterControl's fax tab (AppObject, then Initialize(shown, quote, shown) on each display of a
// quote, and PrintQuote passed on to the host): the quote's entries in the fax queue (queued and sent dates, the number or
// address, status, tries, error), read from the database for manufacturers and through the remote data access for the
// others. Refresh reads them again; Print asks the host to print (and so fax) the quote again.
using System;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
    public class FaxStatusControl : System.Windows.Forms.UserControl
    {
        private readonly ListView lvFaxes;
        private readonly Button btnRefresh;
        private readonly Button btnPrint;
        private clsApplicationObject oAppObject;
        private clsQuotation m_oQuote;

        public event EventHandler PrintQuote;

        public FaxStatusControl()
        {
            lvFaxes = new ListView();
            lvFaxes.Name = "lvFaxes";
            lvFaxes.View = View.Details;
            lvFaxes.FullRowSelect = true;
            lvFaxes.SetBounds(3, 3, 594, 360);
            lvFaxes.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            lvFaxes.Columns.Add("Queued", 120);
            lvFaxes.Columns.Add("Sent", 120);
            lvFaxes.Columns.Add("To", 140);
            lvFaxes.Columns.Add("Status", 70);
            lvFaxes.Columns.Add("Tries", 45);
            lvFaxes.Columns.Add("Error", 200);

            btnRefresh = new Button();
            btnRefresh.Name = "btnRefresh";
            btnRefresh.Text = "Refresh";
            btnRefresh.SetBounds(441, 369, 75, 23);
            btnRefresh.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnRefresh.Click += delegate { LoadFaxes(); };

            btnPrint = new Button();
            btnPrint.Name = "btnPrint";
            btnPrint.Text = "Print";
            btnPrint.SetBounds(522, 369, 75, 23);
            btnPrint.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnPrint.Click += new EventHandler(btnPrint_Click);

            Size = new System.Drawing.Size(600, 395);
            Controls.Add(lvFaxes);
            Controls.Add(btnRefresh);
            Controls.Add(btnPrint);
        }

        public clsApplicationObject AppObject
        {
            set { oAppObject = value; }
        }

        /// <summary>
        /// Takes the quote shown; when shown, its fax queue entries are read and listed.
        /// </summary>
        public void Initialize(bool enabled, clsQuotation quote, bool load)
        {
            m_oQuote = quote;
            Enabled = enabled;
            if (load)
                LoadFaxes();
        }

        private void LoadFaxes()
        {
            lvFaxes.Items.Clear();
            if (m_oQuote == null || oAppObject == null)
                return;

            FaxQueueDataList faxes = null;
            if (oAppObject.User.Manufacturer)
            {
                faxes = oAppObject.RemoteDataAccessSQL.GetFaxQueueForDisplay(m_oQuote.QuotationID, FaxStatuses.ALL);
            }
            else
            {
                ZALDETIA.RemoteDataAccess.RemoteDataAccess remote = oAppObject.RemoteDataAccess as ZALDETIA.RemoteDataAccess.RemoteDataAccess;
                if (remote != null)
                    remote.GetFaxQueueForDisplay(m_oQuote.QuotationID, FaxStatuses.ALL, out faxes);
            }
            if (faxes == null)
                return;

            foreach (FaxQueueData fax in faxes)
            {
                ListViewItem item = new ListViewItem(fax.QueueDate.ToString("g"));
                item.SubItems.Add(fax.SentDate == DateTime.MinValue ? string.Empty : fax.SentDate.ToString("g"));
                item.SubItems.Add(string.IsNullOrEmpty(fax.FaxNumber) ? fax.Email : fax.FaxNumber);
                item.SubItems.Add(fax.FaxStatus.ToString());
                item.SubItems.Add(fax.TryCount.ToString());
                item.SubItems.Add(fax.ErrorMessage);
                item.Tag = fax;
                lvFaxes.Items.Add(item);
            }
        }

        private void btnPrint_Click(object sender, EventArgs e)
        {
            if (PrintQuote != null)
                PrintQuote(this, e);
        }
    }
}
