namespace ZALDETIA.GeneralUI
{
    partial class FormQuoteSearch
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormQuoteSearch));
            this.ctlSearchTabs = new System.Windows.Forms.TabControl();
            this.pageQuoteSearch = new System.Windows.Forms.TabPage();
            this.ctlQuoteSearch = new QuoteSearch();
            this.pageLineSearch = new System.Windows.Forms.TabPage();
            this.ctlLineItemSearch = new LineItemSearch();
            this.pageTQSearch = new System.Windows.Forms.TabPage();
            this.ctlTQQuoteSearch = new TQQuoteSearch();
            this.ctlSearchTabs.SuspendLayout();
            this.pageQuoteSearch.SuspendLayout();
            this.pageLineSearch.SuspendLayout();
            this.pageTQSearch.SuspendLayout();
            this.SuspendLayout();
            // 
            // ctlSearchTabs
            // 
            this.ctlSearchTabs.Controls.Add(this.pageQuoteSearch);
            this.ctlSearchTabs.Controls.Add(this.pageLineSearch);
            this.ctlSearchTabs.Controls.Add(this.pageTQSearch);
            resources.ApplyResources(this.ctlSearchTabs, "ctlSearchTabs");
            this.ctlSearchTabs.Name = "ctlSearchTabs";
            this.ctlSearchTabs.SelectedIndex = 0;
            // 
            // pageQuoteSearch
            // 
            this.pageQuoteSearch.Controls.Add(this.ctlQuoteSearch);
            resources.ApplyResources(this.pageQuoteSearch, "pageQuoteSearch");
            this.pageQuoteSearch.Name = "pageQuoteSearch";
            this.pageQuoteSearch.UseVisualStyleBackColor = true;
            // 
            // ctlQuoteSearch
            // 
            this.ctlQuoteSearch.AllowMultipleQuoteSelect = true;
            resources.ApplyResources(this.ctlQuoteSearch, "ctlQuoteSearch");
            this.ctlQuoteSearch.Name = "ctlQuoteSearch";
            this.ctlQuoteSearch.SearchCanceled += new QuoteSearch.OnSearchCanceled(this.Search_Canceled);
            this.ctlQuoteSearch.QuotesOpened += new QuoteSearch.OnOpenQuotes(this.ctlQuoteSearch_QuotesOpened);
            // 
            // pageLineSearch
            // 
            this.pageLineSearch.Controls.Add(this.ctlLineItemSearch);
            resources.ApplyResources(this.pageLineSearch, "pageLineSearch");
            this.pageLineSearch.Name = "pageLineSearch";
            this.pageLineSearch.UseVisualStyleBackColor = true;
            // 
            // ctlLineItemSearch
            // 
            this.ctlLineItemSearch.AllowMultipleLineSelect = true;
            resources.ApplyResources(this.ctlLineItemSearch, "ctlLineItemSearch");
            this.ctlLineItemSearch.Name = "ctlLineItemSearch";
            this.ctlLineItemSearch.SearchCanceled += new LineItemSearch.OnSearchCanceled(this.Search_Canceled);
            this.ctlLineItemSearch.QuotesOpened += new LineItemSearch.OnOpenQuotes(this.ctlLineItemSearch_QuotesOpened);
            // 
            // pageTQSearch
            // 
            this.pageTQSearch.Controls.Add(this.ctlTQQuoteSearch);
            resources.ApplyResources(this.pageTQSearch, "pageTQSearch");
            this.pageTQSearch.Name = "pageTQSearch";
            this.pageTQSearch.UseVisualStyleBackColor = true;
            // 
            // ctlTQQuoteSearch
            // 
            resources.ApplyResources(this.ctlTQQuoteSearch, "ctlTQQuoteSearch");
            this.ctlTQQuoteSearch.ImportQuote = false;
            this.ctlTQQuoteSearch.Name = "ctlTQQuoteSearch";
            this.ctlTQQuoteSearch.SearchCanceled += new TQQuoteSearch.OnSearchCanceled(this.TQSearch_Canceled);
            this.ctlTQQuoteSearch.QuotesOpened += new TQQuoteSearch.OnOpenQuotes(this.ctlTQQuoteSearch_QuotesOpened);
            // 
            // FormQuoteSearch
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.ctlSearchTabs);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormQuoteSearch";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.FormQuoteSearch_FormClosing);
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.FormQuoteSearch_FormClosed);
            this.Load += new System.EventHandler(this.FormQuoteSearch_Load);
            this.ctlSearchTabs.ResumeLayout(false);
            this.pageQuoteSearch.ResumeLayout(false);
            this.pageQuoteSearch.PerformLayout();
            this.pageLineSearch.ResumeLayout(false);
            this.pageTQSearch.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.TabControl ctlSearchTabs;
        private System.Windows.Forms.TabPage pageQuoteSearch;
        private System.Windows.Forms.TabPage pageLineSearch;
        private QuoteSearch ctlQuoteSearch;
        private LineItemSearch ctlLineItemSearch;
        private System.Windows.Forms.TabPage pageTQSearch;
        private TQQuoteSearch ctlTQQuoteSearch;
    }
}
