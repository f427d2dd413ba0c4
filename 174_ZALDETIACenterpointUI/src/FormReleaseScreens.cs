/*
 * Runs a dialog for releasing delayed screens: the user picks a client, then a category of that
 * client's quotes, then either saves a ship date for those quotes or marks their screens ready to
 * release. The caller may set the public properties and then calls Initialize, which loads the
 * quote list unless one was already supplied and fills the client combo. Changing the client
 * rebuilds the categories through the category function, and picking a category shows its latest
 * ship date and enables Release or Save. SaveData sends the category's quote IDs to the remote
 * data layer and updates the in-memory list to match. The m_bLoading flag keeps change handlers
 * from running while the constructor sets up controls.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using CenterpointUIResources;

namespace ZALDETIA.CenterpointUI
{
	public class FormReleaseScreens : System.Windows.Forms.Form, ZALDETIA.CommonLibrary.IReleaseScreens
	{
        /// <summary>
        /// Client combo entry; ToString supplies the text the combo shows, and the security flag is
        /// copied from the first quote of the client that passed the filters.
        /// </summary>
        private class ClientComboBoxItem
        {
            public Guid ClientID;
            public String ClientName;
            public bool RequiresReleaseAllScreensSecurity;
            public ClientComboBoxItem(Guid ClientID, String ClientName, bool RequiresReleaseAllScreensSecurity)
            {
                this.ClientID = ClientID;
                this.ClientName = ClientName;
                this.RequiresReleaseAllScreensSecurity = RequiresReleaseAllScreensSecurity;
            }

            public override string ToString()
            {
                return ClientName;
            }
        }

        /// <summary>
        /// Orders quotes by ClientID using Guid.CompareTo, which is the grouping RecomputeClients
        /// depends on to merge a client's quotes into one entry.
        /// </summary>
        private class SortByClient : IComparer<QuoteWithReleasableScreens>
        {
            public int Compare(QuoteWithReleasableScreens x, QuoteWithReleasableScreens y)
            {
                return x.ClientID.CompareTo(y.ClientID);
            }
        }

        /// <summary>
        /// Category combo entry holding the display text and the quotes grouped under it; SaveData
        /// and the category handler work on this Quotes list directly.
        /// </summary>
        private class CategoryEntry
        {
            public string sDisplayName;
            public List<QuoteWithReleasableScreens> Quotes;
            public CategoryEntry(string DisplayName, List<QuoteWithReleasableScreens> Quotes)
            {
                sDisplayName = DisplayName;
                this.Quotes = Quotes;
            }

            public override string ToString()
            {
                return sDisplayName;
            }
        }

        /// <summary>
        /// Three filter states for the release-all-screens security requirement.
        /// </summary>
        private enum ReleaseScreensSecurityFilter
        {
            None,
            RequireReleaseAllScreensSecurity,
            DoNotRequireReleaseAllScreensSecurity
        }
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
		{
			// Only managed components are disposed, and only when called from Dispose rather than
			// from the finalizer.
			if (disposing)
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormReleaseScreens));
            this.grpSearch = new System.Windows.Forms.GroupBox();
            this.pnlClientsAndCategories = new System.Windows.Forms.Panel();
            this.cmbClients = new System.Windows.Forms.ComboBox();
            this.lblClients = new System.Windows.Forms.Label();
            this.cmbCategories = new System.Windows.Forms.ComboBox();
            this.lblCategories = new System.Windows.Forms.Label();
            this.pnlFilters = new System.Windows.Forms.Panel();
            this.chkRestrictToThoseWithShipDateEntered = new System.Windows.Forms.CheckBox();
            this.chkRestrictToThoseRequiringReleaseAllScreensApproval = new System.Windows.Forms.CheckBox();
            this.butRelease = new System.Windows.Forms.Button();
            this.butClose = new System.Windows.Forms.Button();
            this.dtShipDate = new DorroTo.ZALDETIACalendarControl.DatePicker();
            this.lblShipDate = new System.Windows.Forms.Label();
            this.grpShipDate = new System.Windows.Forms.GroupBox();
            this.butSave = new System.Windows.Forms.Button();
            this.pnlSearch = new System.Windows.Forms.Panel();
            this.pnlShipDate = new System.Windows.Forms.Panel();
            this.pnlButtons = new System.Windows.Forms.Panel();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.grpShippingInstructions = new System.Windows.Forms.GroupBox();
            this.txtShippingInstructions = new System.Windows.Forms.RichTextBox();
            this.grpSearch.SuspendLayout();
            this.pnlClientsAndCategories.SuspendLayout();
            this.pnlFilters.SuspendLayout();
            this.grpShipDate.SuspendLayout();
            this.pnlSearch.SuspendLayout();
            this.pnlShipDate.SuspendLayout();
            this.pnlButtons.SuspendLayout();
            this.grpShippingInstructions.SuspendLayout();
            this.SuspendLayout();
            // 
            // grpSearch
            // 
            this.grpSearch.Controls.Add(this.pnlClientsAndCategories);
            this.grpSearch.Controls.Add(this.pnlFilters);
            resources.ApplyResources(this.grpSearch, "grpSearch");
            this.grpSearch.Name = "grpSearch";
            this.grpSearch.TabStop = false;
            // 
            // pnlClientsAndCategories
            // 
            this.pnlClientsAndCategories.Controls.Add(this.cmbClients);
            this.pnlClientsAndCategories.Controls.Add(this.lblClients);
            this.pnlClientsAndCategories.Controls.Add(this.cmbCategories);
            this.pnlClientsAndCategories.Controls.Add(this.lblCategories);
            resources.ApplyResources(this.pnlClientsAndCategories, "pnlClientsAndCategories");
            this.pnlClientsAndCategories.Name = "pnlClientsAndCategories";
            // 
            // cmbClients
            // 
            resources.ApplyResources(this.cmbClients, "cmbClients");
            this.cmbClients.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbClients.FormattingEnabled = true;
            this.cmbClients.Name = "cmbClients";
            this.cmbClients.SelectedIndexChanged += new System.EventHandler(this.cmbClients_SelectedIndexChanged);
            // 
            // lblClients
            // 
            resources.ApplyResources(this.lblClients, "lblClients");
            this.lblClients.Name = "lblClients";
            // 
            // cmbCategories
            // 
            resources.ApplyResources(this.cmbCategories, "cmbCategories");
            this.cmbCategories.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cmbCategories.FormattingEnabled = true;
            this.cmbCategories.Name = "cmbCategories";
            this.cmbCategories.SelectedIndexChanged += new System.EventHandler(this.cmbCategories_SelectedIndexChanged);
            // 
            // lblCategories
            // 
            resources.ApplyResources(this.lblCategories, "lblCategories");
            this.lblCategories.Name = "lblCategories";
            // 
            // pnlFilters
            // 
            this.pnlFilters.Controls.Add(this.chkRestrictToThoseWithShipDateEntered);
            this.pnlFilters.Controls.Add(this.chkRestrictToThoseRequiringReleaseAllScreensApproval);
            resources.ApplyResources(this.pnlFilters, "pnlFilters");
            this.pnlFilters.Name = "pnlFilters";
            // 
            // chkRestrictToThoseWithShipDateEntered
            // 
            resources.ApplyResources(this.chkRestrictToThoseWithShipDateEntered, "chkRestrictToThoseWithShipDateEntered");
            this.chkRestrictToThoseWithShipDateEntered.Checked = true;
            this.chkRestrictToThoseWithShipDateEntered.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkRestrictToThoseWithShipDateEntered.Name = "chkRestrictToThoseWithShipDateEntered";
            this.chkRestrictToThoseWithShipDateEntered.UseVisualStyleBackColor = true;
            this.chkRestrictToThoseWithShipDateEntered.CheckedChanged += new System.EventHandler(this.chkRestrictToThoseWithShipDateEntered_CheckedChanged);
            // 
            // chkRestrictToThoseRequiringReleaseAllScreensApproval
            // 
            resources.ApplyResources(this.chkRestrictToThoseRequiringReleaseAllScreensApproval, "chkRestrictToThoseRequiringReleaseAllScreensApproval");
            this.chkRestrictToThoseRequiringReleaseAllScreensApproval.Checked = true;
            this.chkRestrictToThoseRequiringReleaseAllScreensApproval.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkRestrictToThoseRequiringReleaseAllScreensApproval.Name = "chkRestrictToThoseRequiringReleaseAllScreensApproval";
            this.chkRestrictToThoseRequiringReleaseAllScreensApproval.UseVisualStyleBackColor = true;
            this.chkRestrictToThoseRequiringReleaseAllScreensApproval.CheckedChanged += new System.EventHandler(this.chkRestrictToThoseRequiringReleaseAllScreensApproval_CheckedChanged);
            // 
            // butRelease
            // 
            resources.ApplyResources(this.butRelease, "butRelease");
            this.butRelease.Name = "butRelease";
            this.toolTip1.SetToolTip(this.butRelease, resources.GetString("butRelease.ToolTip"));
            this.butRelease.UseVisualStyleBackColor = true;
            this.butRelease.Click += new System.EventHandler(this.butRelease_Click);
            // 
            // butClose
            // 
            resources.ApplyResources(this.butClose, "butClose");
            this.butClose.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.butClose.Name = "butClose";
            this.butClose.UseVisualStyleBackColor = true;
            // 
            // dtShipDate
            // 
            resources.ApplyResources(this.dtShipDate, "dtShipDate");
            this.dtShipDate.LockExcludedDays = true;
            this.dtShipDate.Name = "dtShipDate";
            this.dtShipDate.Value = new System.DateTime(2008, 9, 15, 0, 0, 0, 0);
            // 
            // lblShipDate
            // 
            resources.ApplyResources(this.lblShipDate, "lblShipDate");
            this.lblShipDate.Name = "lblShipDate";
            // 
            // grpShipDate
            // 
            this.grpShipDate.Controls.Add(this.butSave);
            this.grpShipDate.Controls.Add(this.dtShipDate);
            this.grpShipDate.Controls.Add(this.lblShipDate);
            resources.ApplyResources(this.grpShipDate, "grpShipDate");
            this.grpShipDate.Name = "grpShipDate";
            this.grpShipDate.TabStop = false;
            // 
            // butSave
            // 
            resources.ApplyResources(this.butSave, "butSave");
            this.butSave.Name = "butSave";
            this.toolTip1.SetToolTip(this.butSave, resources.GetString("butSave.ToolTip"));
            this.butSave.UseVisualStyleBackColor = true;
            this.butSave.Click += new System.EventHandler(this.butSave_Click);
            // 
            // pnlSearch
            // 
            this.pnlSearch.Controls.Add(this.grpSearch);
            resources.ApplyResources(this.pnlSearch, "pnlSearch");
            this.pnlSearch.Name = "pnlSearch";
            // 
            // pnlShipDate
            // 
            this.pnlShipDate.Controls.Add(this.grpShipDate);
            resources.ApplyResources(this.pnlShipDate, "pnlShipDate");
            this.pnlShipDate.Name = "pnlShipDate";
            // 
            // pnlButtons
            // 
            this.pnlButtons.Controls.Add(this.butClose);
            this.pnlButtons.Controls.Add(this.butRelease);
            resources.ApplyResources(this.pnlButtons, "pnlButtons");
            this.pnlButtons.Name = "pnlButtons";
            // 
            // grpShippingInstructions
            // 
            this.grpShippingInstructions.Controls.Add(this.txtShippingInstructions);
            resources.ApplyResources(this.grpShippingInstructions, "grpShippingInstructions");
            this.grpShippingInstructions.Name = "grpShippingInstructions";
            this.grpShippingInstructions.TabStop = false;
            // 
            // txtShippingInstructions
            // 
            resources.ApplyResources(this.txtShippingInstructions, "txtShippingInstructions");
            this.txtShippingInstructions.Name = "txtShippingInstructions";
            // 
            // FormReleaseScreens
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.grpShippingInstructions);
            this.Controls.Add(this.pnlButtons);
            this.Controls.Add(this.pnlShipDate);
            this.Controls.Add(this.pnlSearch);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormReleaseScreens";
            this.grpSearch.ResumeLayout(false);
            this.pnlClientsAndCategories.ResumeLayout(false);
            this.pnlClientsAndCategories.PerformLayout();
            this.pnlFilters.ResumeLayout(false);
            this.pnlFilters.PerformLayout();
            this.grpShipDate.ResumeLayout(false);
            this.grpShipDate.PerformLayout();
            this.pnlSearch.ResumeLayout(false);
            this.pnlShipDate.ResumeLayout(false);
            this.pnlButtons.ResumeLayout(false);
            this.grpShippingInstructions.ResumeLayout(false);
            this.ResumeLayout(false);
        }
        #endregion
        
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// The icon and application object come from the caller; the application object supplies
        /// the current user and the remote data access used later by Initialize and SaveData.
        /// </summary>
        public FormReleaseScreens(System.Drawing.Icon Icon, ZALDETIA.ApplicationObject.clsApplicationObject AppObject)
        {
            //Set this to false when we are done loading data into the controls
            //If it is still false, ChangedHandlers will try to run while we are filling.
            m_bLoading = true;

            // Setting the checkboxes below raises CheckedChanged, and m_bLoading is still true
            // here so RecomputeClients does not run before Initialize has loaded m_oQuoteList.
            InitializeComponent();
            this.Icon = Icon;
            m_oAppObject = AppObject;
            m_iReleaseScreensOption = 0;
            this.QuoteWithReleasableScreensCategoriesName = "Lots:";
            // With no user, the security flag stays false and m_gUserID stays Guid.Empty.
            if (AppObject.User != null)
            {
                m_bUserHasReleaseAllScreensSecurity = AppObject.User.ValidateSecurity("ReleaseAllScreens");
                m_gUserID = AppObject.User.UserID;
            }
            this.pnlFilters.Visible = m_bUserHasReleaseAllScreensSecurity;
            // Users without the security cannot see the filters, so the search panel and the form
            // shrink by the filter panel's height to close the gap.
            if (!m_bUserHasReleaseAllScreensSecurity)
            {
                this.pnlSearch.Height -= this.pnlFilters.Height;
                this.Height -= this.pnlFilters.Height;
            }
            // Both filters start on only for users with the security; for everyone else both are
            // off, so every quote in the list is offered.
            this.chkRestrictToThoseRequiringReleaseAllScreensApproval.Checked = m_bUserHasReleaseAllScreensSecurity;
            this.chkRestrictToThoseWithShipDateEntered.Checked = m_bUserHasReleaseAllScreensSecurity;

            m_bLoading = false;
        }


        /// <summary>
        /// Quotes currently offered in the dialog; entries are removed from it after a successful
        /// release.
        /// </summary>
        private QuoteWithReleasableScreensList m_oQuoteList;
        private bool m_bQuoteListLoaded;
        private ZALDETIA.ApplicationObject.clsApplicationObject m_oAppObject;
        /// <summary>
        /// Passed unchanged to GetQuotesWithReleasableScreens when Initialize loads the list.
        /// </summary>
        private int m_iReleaseScreensOption;
        private QuoteWithReleasableScreensCategoryFunction m_oQuoteWithReleasableScreensCategoryFunction;
        private bool m_bUserHasReleaseAllScreensSecurity = false;
        private Guid m_gUserID;
        private bool m_bLoading;
        private GroupBox grpSearch;
        private ComboBox cmbCategories;
        private Label lblCategories;
        private ComboBox cmbClients;
        private Label lblClients;
        private Button butRelease;
        private Button butClose;
        private DorroTo.ZALDETIACalendarControl.DatePicker dtShipDate;
        private Label lblShipDate;
        private GroupBox grpShipDate;
        private Button butSave;
        private CheckBox chkRestrictToThoseWithShipDateEntered;
        private CheckBox chkRestrictToThoseRequiringReleaseAllScreensApproval;
        private Panel pnlSearch;
        private Panel pnlShipDate;
        private Panel pnlButtons;
        private Panel pnlClientsAndCategories;
        private Panel pnlFilters;
        private ToolTip toolTip1;
        private GroupBox grpShippingInstructions;
        private RichTextBox txtShippingInstructions;

        /// <summary>
        /// Default category text, the quote's Lot and Address1 joined by " - "; Initialize uses it
        /// when no category function was set.
        /// </summary>
        private static string DefaultQuoteWithReleasableScreensCategory(QuoteWithReleasableScreens QuoteWithReleasableScreens)
        {
            return QuoteWithReleasableScreens.Lot + " - " + QuoteWithReleasableScreens.Address1;
        }

#region Public Properties

       public string RequireReleaseAllScreensSecurityFilterText
       {
           get
           {
               return this.chkRestrictToThoseRequiringReleaseAllScreensApproval.Text;
           }
           set
           {
               this.chkRestrictToThoseRequiringReleaseAllScreensApproval.Text = value;
           }
       }

       public string ShipDateFilterText
       {
           get
           {
               return this.chkRestrictToThoseWithShipDateEntered.Text;
           }
           set
           {
               this.chkRestrictToThoseWithShipDateEntered.Text = value;
           }
       }

       /// <summary>
       /// Stored in the categories label text rather than a field, so the constructor's "Lots:"
       /// value shows until a caller sets another.
       /// </summary>
       public string QuoteWithReleasableScreensCategoriesName
       {
           get
           {
               return this.lblCategories.Text;
           }
           set
           {
               this.lblCategories.Text = value;
           }
       }

        public int ReleaseScreensOption
        {
            get
            {
                return m_iReleaseScreensOption;
            }

            set
            {
                m_iReleaseScreensOption = value;
            }
        }

        /// <summary>
        /// A caller that supplies its own list should also set QuoteListLoaded to true, or
        /// Initialize replaces the list with a fresh load.
        /// </summary>
        public QuoteWithReleasableScreensList QuoteList
        {
            get
            {
                return m_oQuoteList;
            }

            set
            {
                m_oQuoteList = value;
            }
        }

        public bool QuoteListLoaded
        {
            get
            {
                return m_bQuoteListLoaded;
            }

            set
            {
                m_bQuoteListLoaded = value;
            }
        }

        public QuoteWithReleasableScreensCategoryFunction QuoteWithReleasableScreensCategoryFunction
        {
            get
            {
                return m_oQuoteWithReleasableScreensCategoryFunction;
            }

            set
            {
                m_oQuoteWithReleasableScreensCategoryFunction = value;
            }
        }

#endregion

#region IReleaseScreens Members
        /// <summary>
        /// Loads the quotes with releasable screens, if not already loaded, and fills the client list.
        /// </summary>
        public bool Initialize()
        {
            // Reports false after showing a message when the list is null or empty, so the caller
            // can skip showing the dialog.
            if (!m_bQuoteListLoaded)
                m_oQuoteList = m_oAppObject.RemoteDataAccessSQL.GetQuotesWithReleasableScreens(m_iReleaseScreensOption);
            if ((m_oQuoteList == null) || (m_oQuoteList.Count == 0))
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show(Strings.ThereAreNoScreensThatCanBeReleased, Strings.NoScreensToRelease);
                return false;
            }
            // The category function must be set before RecomputeClients, because it leads to
            // RecomputeCategories, which calls it for each included quote.
            if (m_oQuoteWithReleasableScreensCategoryFunction == null)
                m_oQuoteWithReleasableScreensCategoryFunction = new QuoteWithReleasableScreensCategoryFunction(DefaultQuoteWithReleasableScreensCategory);
            this.RecomputeClients();
            return true;
        }
#endregion

        /// <summary>
        /// Rebuilds the client combo from m_oQuoteList under the current filters; BeginUpdate and
        /// EndUpdate keep the combo from repainting per item.
        /// </summary>
        private void RecomputeClients()
        {
            this.cmbClients.BeginUpdate();
            this.cmbClients.Items.Clear();

            // Only adjacent quotes with the same ClientID are merged, so clients A, A, B, A give
            // entries A, B, A; the list needs to be grouped by client for one entry per client.
            Guid LastClientID = Guid.Empty;
            bool AddedItem = false;
            foreach (QuoteWithReleasableScreens Quote in m_oQuoteList)
            {
                Guid ClientID = Quote.ClientID;
                if (ClientID != LastClientID)
                {
                    // A new client run starts: the first quote of the run that passes
                    // IncludeQuoteWithReleasableScreens adds the entry, and later quotes of the
                    // run are skipped.
                    AddedItem = false;
                    LastClientID = ClientID;
                }
                if (!AddedItem && IncludeQuoteWithReleasableScreens(Quote))
                {
                    this.cmbClients.Items.Add(new ClientComboBoxItem(LastClientID, Quote.ClientName, Quote.RequireReleaseAllScreensSecurity));
                    AddedItem = true;
                }
            }
            this.cmbClients.EndUpdate();
            // Clearing the items reset the selection, so selecting index 0 raises
            // SelectedIndexChanged and the categories are rebuilt for the first client.
            if (this.cmbClients.Items.Count > 0)
                this.cmbClients.SelectedIndex = 0;
            else
            {
                // With no clients left to choose, the categories are emptied and the ship date and
                // both buttons are disabled.
                this.cmbCategories.Items.Clear();
                this.dtShipDate.Value = DateTime.MinValue;
                this.dtShipDate.Text = "None";
                this.dtShipDate.Enabled = false;
                this.butRelease.Enabled = false;
                this.butSave.Enabled = false;
            }
        }

        /// <summary>
        /// A quote passes unless a checked filter rejects it: with the approval filter on, a quote
        /// not needing release-all security is dropped; otherwise with the ship-date filter on, a
        /// quote whose ShipDate is DateTime.MinValue is dropped.
        /// </summary>
        private bool IncludeQuoteWithReleasableScreens(QuoteWithReleasableScreens Quote)
        {
            bool IncludeQuoteWithReleasableScreens = true;
            if (this.chkRestrictToThoseRequiringReleaseAllScreensApproval.Checked && (!Quote.RequireReleaseAllScreensSecurity))
                IncludeQuoteWithReleasableScreens = false;
            else if (chkRestrictToThoseWithShipDateEntered.Checked && (Quote.ShipDate == DateTime.MinValue))
                IncludeQuoteWithReleasableScreens = false;
            return IncludeQuoteWithReleasableScreens;
        }

        /// <summary>
        /// Groups the selected client's included quotes by the text the category function returns;
        /// quotes giving the same text share one entry.
        /// </summary>
        private void RecomputeCategories()
        {
            this.cmbCategories.BeginUpdate();
            this.cmbCategories.Items.Clear();
            if (this.cmbClients.SelectedIndex >= 0)
            {
                Guid gClientID = ((ClientComboBoxItem)this.cmbClients.SelectedItem).ClientID;
                // SortedList keeps category names in key order, so entries "B" and "A" are listed
                // as "A", "B" whatever the order of the quotes.
                SortedList<string, List<QuoteWithReleasableScreens>> CategoriesForClient = new SortedList<string,List<QuoteWithReleasableScreens>>();

                foreach (QuoteWithReleasableScreens Quote in m_oQuoteList)
                {
                    if (Quote.ClientID == gClientID && IncludeQuoteWithReleasableScreens(Quote))
                    {
                        String Category = m_oQuoteWithReleasableScreensCategoryFunction(Quote);
                        if (!CategoriesForClient.ContainsKey(Category))
                            CategoriesForClient[Category] = new List<QuoteWithReleasableScreens>();
                        CategoriesForClient[Category].Add(Quote);
                    }
                }
                foreach (String CategoryName in CategoriesForClient.Keys)
                {
                    this.cmbCategories.Items.Add(new CategoryEntry(CategoryName, CategoriesForClient[CategoryName]));
                }
                // Selecting the first category raises its SelectedIndexChanged, which sets the
                // ship date and the buttons.
                if (this.cmbCategories.Items.Count > 0)
                    this.cmbCategories.SelectedIndex = 0;
            }
            this.cmbCategories.EndUpdate();
        }

        /// <summary>
        /// Shared by Save and Release: ForRelease true marks the category's screens ready to
        /// release, false only stores the ship date; both send the date and the trimmed shipping
        /// instructions.
        /// </summary>
        private void SaveData(bool ForRelease)
        {
            if (this.cmbCategories.SelectedIndex < 0)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show(Strings.NoEntrySelected, Strings.NoEntrySelected);
                return;
            }
            DateTime ShipDate = this.dtShipDate.Value;
            // DateTime.MinValue is the value that stands for no ship date in this form, so a date
            // is required before either action.
            if (ShipDate == DateTime.MinValue)
            {
                ZALDETIA.CommonLibrary.ZALDETIABox.Show(Strings.NoShipDateSelected, Strings.NoShipDateSelected);
                return;
            }
            CategoryEntry SelectedCategory = (CategoryEntry)this.cmbCategories.SelectedItem;
            Guid ClientID = ((ClientComboBoxItem)this.cmbClients.SelectedItem).ClientID;
            List<Guid> QuoteIDs = new List<Guid>();
            foreach (QuoteWithReleasableScreens Quote in SelectedCategory.Quotes)
            {
                QuoteIDs.Add(Quote.QuoteID);
            }
            string Message;
            string MessageBoxTitle;
            if (QuoteIDs.Count == 0)
            {
                Message = ForRelease ? Strings.ThereAreNoScreensToRelease : Strings.ThereAreNoScreensToSetTheShipDate;
                MessageBoxTitle = Strings.NoScreens;
            }
            else if (m_oAppObject.RemoteDataAccessSQL.ReleaseDelayedReleaseScreenLinesForQuotes(QuoteIDs, ForRelease, ShipDate, m_gUserID, txtShippingInstructions.Text.Trim()))
            {
                Message = ForRelease ? Strings.TheScreensWereSuccessfullyMarkedAsReadyToRelease : Strings.TheShipDateWasSuccessfullySet;
                MessageBoxTitle = Strings.SuccessfullyProcessedScreens;
                if (ForRelease)
                {
                    // Released quotes leave m_oQuoteList so a later filter change or client change
                    // does not offer them again.
                    foreach (ZALDETIA.CommonLibrary.QuoteWithReleasableScreens Quote in SelectedCategory.Quotes)
                    {
                        m_oQuoteList.Remove(Quote);
                    }
                    this.cmbCategories.Items.Remove(SelectedCategory);
                    if (this.cmbCategories.Items.Count > 0)
                        this.cmbCategories.SelectedIndex = 0;
                    else
                    {
                        // With the last category gone, the controls are put into the same empty
                        // state used elsewhere so no action can run on a stale selection.
                        this.cmbCategories.SelectedItem = null;
                        this.dtShipDate.Value = DateTime.MinValue;
                        this.dtShipDate.Text = "None";
                        this.dtShipDate.Enabled = false;
                        this.butSave.Enabled = false;
                        this.butRelease.Enabled = false;
                    }
                }
                else
                {
                    // The new date is written onto the in-memory quotes so that selecting the
                    // category again shows it and the ship-date filter counts them.
                    foreach (ZALDETIA.CommonLibrary.QuoteWithReleasableScreens Quote in SelectedCategory.Quotes)
                    {
                        Quote.ShipDate = ShipDate;
                    }
                }
            }
            else
            {
                Message = Strings.UnableToProcessScreens;
                MessageBoxTitle = Strings.UnableToProcessScreens;
            }
            ZALDETIA.CommonLibrary.ZALDETIABox.Show(Message, MessageBoxTitle);
        }

        #region Window Event Handler
        // <summary>
        // when the combobox containing the clients changes, the combobox containing the categories
        // will refresh to the available categories for the client.
        // </summary>
        private void cmbClients_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            // Skipped during construction; outside it, every client change rebuilds the category
            // list.
            if (!m_bLoading)
            {
                this.RecomputeCategories();
            }
        }
        // <summary>
        // Sets the release flag for the quotes to true.
        // </summary>
        private void butRelease_Click(object sender, System.EventArgs e)
        {
            SaveData(true);
        }

        private void butSave_Click(object sender, System.EventArgs e)
        {
            SaveData(false);
        }

        /// <summary>
        /// Both filter checkboxes rebuild the client list, which then cascades to categories and
        /// the ship date.
        /// </summary>
        private void chkRestrictToThoseRequiringReleaseAllScreensApproval_CheckedChanged(object sender, EventArgs e)
        {
            if (!m_bLoading)
            {
                this.RecomputeClients();
            }
        }

        private void chkRestrictToThoseWithShipDateEntered_CheckedChanged(object sender, EventArgs e)
        {
            if (!m_bLoading)
            {
                this.RecomputeClients();
            }
        }

        /// <summary>
        /// Shows the latest ship date among the category's quotes, or "None" when every quote has
        /// DateTime.MinValue; for example dates of 1 March and 5 March show 5 March.
        /// </summary>
        private void cmbCategories_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (this.cmbCategories.SelectedIndex >= 0)
            {
                bool RequiresReleaseAllScreensSecurity = ((ClientComboBoxItem)this.cmbClients.SelectedItem).RequiresReleaseAllScreensSecurity;
                CategoryEntry Category = (CategoryEntry)this.cmbCategories.SelectedItem;
                DateTime LatestShipDate = DateTime.MinValue;
                foreach (ZALDETIA.CommonLibrary.QuoteWithReleasableScreens Quote in Category.Quotes)
                {
                    if (Quote.ShipDate > LatestShipDate)
                        LatestShipDate = Quote.ShipDate;
                }
                if (LatestShipDate == DateTime.MinValue)
                {
                    dtShipDate.Value = DateTime.MinValue;
                    dtShipDate.Text = "None";
                }
                else
                    dtShipDate.Value = LatestShipDate;
                dtShipDate.Enabled = true;

                // The client entry's flag decides: a user without the security, on a client that
                // requires it, gets Save enabled and Release disabled; otherwise Release is
                // enabled and Save disabled.
                bool Enabled = m_bUserHasReleaseAllScreensSecurity || !RequiresReleaseAllScreensSecurity;
                butRelease.Enabled = Enabled;
                butSave.Enabled = !Enabled;
            }
            else
            {
                // With no category selected, both actions and the date picker are disabled so
                // SaveData is not reached through the buttons.
                dtShipDate.Value = DateTime.MinValue;
                dtShipDate.Text = "None";
                dtShipDate.Enabled = false;
                butSave.Enabled = false;
                butRelease.Enabled = false;
            }
        }

        #endregion
    }
}
