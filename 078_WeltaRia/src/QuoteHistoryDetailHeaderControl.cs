/*
 * Shows the detail headers of one history entry as tabs, with one page per header. Each page holds
 * a docked QuoteHistoryDetailControl that displays that header's detail list. DisplayQuote stores
 * the list and lookup cache and rebuilds the pages, and ClearMe drops the list and tears the pages
 * down. The application object set through AppObject is handed to each detail control when its
 * page is built, so it has to be set before DisplayQuote to reach them.
 */
using System.Drawing;
using System.Windows.Forms;
using WeltaRia.CenterpointQuoteControls;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;


namespace WeltaRia
{
	public class QuoteHistoryDetailHeaderControl : System.Windows.Forms.UserControl
	{
		private System.Windows.Forms.TabControl tabControlMain;
		/// <summary> 
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
        /// <summary>
        /// Lookup cache handed on to every detail control that LoadDetail creates.
        /// </summary>
        private QuoteHistoryLookupCache m_oQuoteHistoryLookupCache;

        private HistoryEntryDetailHeaderList alList = null;
        private ZALDETIA.ApplicationObject.clsApplicationObject	oAppObject;

        public void DisplayQuote(HistoryEntryDetailHeaderList detail, QuoteHistoryLookupCache quoteHistoryLookupCache)
        {
            alList = detail;
            m_oQuoteHistoryLookupCache = quoteHistoryLookupCache;
            LoadDetail();
        }

        public ZALDETIA.ApplicationObject.clsApplicationObject AppObject
        {
            set
            {
                oAppObject = value;
            }
        }

        /// <summary>
        /// Clears the grid and removes the reference to the quote.
        /// </summary>
        public void ClearMe()
        {
            alList = null;
            Clear();
        }

		public QuoteHistoryDetailHeaderControl()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();
		}

		/// <summary> 
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary> 
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(QuoteHistoryDetailHeaderControl));
            this.tabControlMain = new System.Windows.Forms.TabControl();
            this.SuspendLayout();
            // 
            // tabControlMain
            // 
            resources.ApplyResources(this.tabControlMain, "tabControlMain");
            this.tabControlMain.Name = "tabControlMain";
            this.tabControlMain.SelectedIndex = 0;
            // 
            // QuoteHistoryDetailHeaderControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.tabControlMain);
            this.Name = "QuoteHistoryDetailHeaderControl";
            this.ResumeLayout(false);
		}
		#endregion

        private void LoadDetail()
        {
            // Pages from any earlier call are disposed first, so repeated calls never stack tabs
            // on top of old ones.
            Clear();

            if (alList != null)
            {
                tabControlMain.SuspendLayout();

                foreach (HistoryEntryDetailHeader oEntry in alList)
                {
                    QuoteHistoryDetailControl ctlQuoteHistoryDetailControl = new QuoteHistoryDetailControl();

                    ctlQuoteHistoryDetailControl.AppObject = oAppObject;

                    // Each detail control is given only the detail list of its own header entry.
                    ctlQuoteHistoryDetailControl.DisplayQuote(oEntry.HistoryEntryDetailList, m_oQuoteHistoryLookupCache);
                    ctlQuoteHistoryDetailControl.Dock = DockStyle.Fill;
                    ctlQuoteHistoryDetailControl.Visible = true;
                    // The header text both names the tab and is kept in the detail control's Tag.
                    ctlQuoteHistoryDetailControl.Tag = oEntry.Header;

                    TabPage pageNew = new TabPage(oEntry.Header);
                    pageNew.Controls.Add(ctlQuoteHistoryDetailControl);
                    tabControlMain.TabPages.Add(pageNew);
                }

                tabControlMain.ResumeLayout();
                tabControlMain.SendToBack();
            }
        }

        private void Clear()
        {
            // Deal with all detail control.
            foreach (TabPage page in tabControlMain.TabPages)
            {
                // Disposing a control removes it from its parent's Controls collection, so the
                // loop runs backwards to keep the remaining indexes valid.
                for (int i = page.Controls.Count - 1; i >= 0; i--)
                    page.Controls[i].Dispose();
                page.Controls.Clear();
            }

            // Page references are copied out before TabPages.Clear removes them, so each page can
            // still be disposed afterwards.
            TabPage[] pages = new TabPage[tabControlMain.TabPages.Count];
            for (int i = 0; i < pages.Length; i++)
                pages[i] = tabControlMain.TabPages[i];

            tabControlMain.TabPages.Clear();

            foreach (TabPage page in pages)
                page.Dispose();
        }
    }
}
