// baseJobSiteControl, used by BaseQuoteHeader (its Job Site tab), like baseBillingControl beside it. The quote's job
// site: one of the client's job sites (or none); choosing one sets the quote's JobSiteID and marks the quote dirty.
using System;
using System.Collections;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
    internal class baseJobSiteControl : UserControl
    {
        public delegate void OnQuoteSetDirtyHandler();
        public event OnQuoteSetDirtyHandler QuoteSetDirty;

        private readonly ComboBox m_cboJobSite = new ComboBox();
        private readonly QuoteHeaderErrorList m_alErrors = new QuoteHeaderErrorList();
        private clsQuotation m_oQuote;
        /// <summary>
        /// True only while UpdateQuoteHeader rebuilds the list, so the SelectedIndexChanged events
        /// raised by Clear, Add and SelectedIndex do not overwrite the quote's JobSiteID or raise
        /// QuoteSetDirty.
        /// </summary>
        private bool m_bLoading;

        public baseJobSiteControl()
        {
            m_cboJobSite.DropDownStyle = ComboBoxStyle.DropDownList;
            m_cboJobSite.Dock = DockStyle.Top;
            m_cboJobSite.SelectedIndexChanged += cboJobSite_SelectedIndexChanged;
            Controls.Add(m_cboJobSite);
        }

        public clsApplicationObject AppObject { get; set; }

        public Guid ClientID { get; set; }

        public clsQuotation Quote
        {
            get { return m_oQuote; }
            set { m_oQuote = value; }
        }

        public QuoteHeaderErrorList Errors
        {
            get { return m_alErrors; }
        }

        /// <summary>
        /// The job site adds no errors, so this and ValidateSubmit only clear Errors and always
        /// pass.
        /// </summary>
        public bool ValidateSave(ArrayList LineItemMaster)
        {
            m_alErrors.Clear();
            return true;
        }

        public bool ValidateSubmit(ArrayList LineItemMaster)
        {
            m_alErrors.Clear();
            return true;
        }

        public void SetReadOnly(bool ReadOnly)
        {
            m_cboJobSite.Enabled = !ReadOnly;
        }

        /// <summary>Lists the client's job sites and selects the quote's.</summary>
        public void UpdateQuoteHeader()
        {
            m_bLoading = true;
            m_cboJobSite.Items.Clear();
            // The blank item at index 0 means "no job site". It stays selected when no listed site
            // matches the quote's JobSiteID.
            m_cboJobSite.Items.Add(new JobSiteItem(null));
            m_cboJobSite.SelectedIndex = 0;
            // With no AppObject, no data access or an empty ClientID, only the blank item is
            // listed.
            if (AppObject != null && AppObject.DataAccess != null && ClientID != Guid.Empty)
            {
                JobSiteList sites = AppObject.DataAccess.GetJobSitesForClient(ClientID);
                if (sites != null)
                {
                    foreach (JobSite site in sites)
                    {
                        int index = m_cboJobSite.Items.Add(new JobSiteItem(site));
                        // If two sites share the quote's ID, the later one ends up selected.
                        if (m_oQuote != null && site.JobSiteID == m_oQuote.JobSiteID)
                            m_cboJobSite.SelectedIndex = index;
                    }
                }
            }
            m_bLoading = false;
        }

        public void QuoteClosed()
        {
            // The quote is cleared before the list, so any index change raised by Clear returns
            // early in the handler instead of writing to the closed quote.
            m_oQuote = null;
            m_cboJobSite.Items.Clear();
        }

        /// <summary>Writes the chosen job site's ID (empty when none).</summary>
        public void GenerateJobSiteXML(XmlWriter myXmlTextWriter)
        {
            var item = m_cboJobSite.SelectedItem as JobSiteItem;
            myXmlTextWriter.WriteStartElement("JobSiteID", null);
            // The blank item, an empty list or no selection all write Guid.Empty. After
            // QuoteClosed, for example, the value written is the empty GUID.
            myXmlTextWriter.WriteAttributeString("Value", item == null || item.Site == null ? Guid.Empty.ToString() : item.Site.JobSiteID.ToString());
            myXmlTextWriter.WriteEndElement();
        }

        private void cboJobSite_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Only user changes with an open quote are written back; loads and closed quotes are
            // skipped.
            if (m_bLoading || m_oQuote == null)
                return;
            var item = m_cboJobSite.SelectedItem as JobSiteItem;
            // Picking the blank item resets JobSiteID to Guid.Empty and still marks the quote
            // dirty.
            m_oQuote.JobSiteID = item == null || item.Site == null ? Guid.Empty : item.Site.JobSiteID;
            if (QuoteSetDirty != null)
                QuoteSetDirty();
        }

        /// <summary>
        /// Wraps a JobSite (or null for "none") so that the combo shows its Description, or empty
        /// text for the blank entry.
        /// </summary>
        private class JobSiteItem
        {
            public readonly JobSite Site;
            public JobSiteItem(JobSite site) { Site = site; }
            public override string ToString()
            {
                return Site == null ? string.Empty : Site.Description;
            }
        }
    }
}
