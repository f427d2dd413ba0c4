/*
 * Lets a user view and edit per-client percentage overrides for the discounts of one promotion. On
 * load the form fetches the promotion's clients, discounts and existing overrides through
 * AppObject.RemoteDataAccessSQL. It then builds one list row for each client and discount pair,
 * and tags each row with an override object: either the stored one, or a new one filled with the
 * client, discount and promotion IDs. Apply and Remove change the selected rows' tags and
 * fourth-column text, and record the client IDs they touch. OK saves every row whose percentage
 * text is not "Not Set", and on success flags the recorded clients for a pricing update unless the
 * promotion starts in the future.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using WeltaRia.WebCommon;

namespace ZALDETIA.CenterpointUI
{
    /// <summary>
    /// Modal dialog; Cancel closes it with DialogResult.Cancel and sends nothing, while OK returns
    /// DialogResult.OK only after a successful save.
    /// </summary>
    public class FormPromotionClientDiscountOverrides : Form
    {
        private HelpProvider hpHelpProvider = null;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/Promotion_Client_Discount_Overrides_Form.htm";

        private clsApplicationObject AppObject;
        private Promotion m_oPromotion;
        /// <summary>
        /// Used as a set of client IDs touched by Apply or Remove; the values are always null and
        /// only the keys are read in butOK_Click.
        /// </summary>
        private SortedList<Guid, object> oModifiedClients = new SortedList<Guid, object>();
        /// <summary>
        /// Index of the column the list was last sorted by; with m_eSortOrder it decides whether
        /// the next click on that column reverses the order.
        /// </summary>
        private int m_iColumn;
        private SortOrder m_eSortOrder;
        /// <summary>
        /// One entry per list column, giving the value type passed to the sort comparer for that
        /// column.
        /// </summary>
        private Type[] m_oTypes;
        /// <summary>
        /// Kept as a field so the load code can walk the same client order twice: once to number
        /// the clients, once to build the rows.
        /// </summary>
        private PromotionClientList m_oPromotionClients;
        private PromotionDiscountList m_oPromotionDiscounts;

        #region Constructor/Destructor

        /// <summary>
        /// Wires up context help before anything else, so the help button and F1 open the form's
        /// topic in the help file. Promotion must be non-null because the Load handler reads its
        /// fields.
        /// </summary>
        public FormPromotionClientDiscountOverrides(Icon icon, clsApplicationObject AppObject, Promotion Promotion)
        {
            InitializeComponent();
            hpHelpProvider = new HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
            Icon = icon;

            this.AppObject = AppObject;
            m_oPromotion = Promotion;

            m_iColumn = 0;
            m_eSortOrder = SortOrder.Ascending;

            // Four entries for the four columns: name, integration ID and discount name are text,
            // and the percentage is treated as a single-precision number.
            m_oTypes = new System.Type[4];
            m_oTypes[0] = typeof(System.String);
            m_oTypes[1] = typeof(System.String);
            m_oTypes[2] = typeof(System.String);
            m_oTypes[3] = typeof(System.Single);

            // The sort handler is attached here, while the button and Load handlers are attached
            // in InitializeComponent.
            this.listViewAssociatedClients.ColumnClick += new ColumnClickEventHandler(this.listViewAssociatedClients_ColumnClick);
        }
        #endregion

        #region Methods
        /// <summary>
        /// Clicking a new column sorts it ascending; clicking the same column again flips between
        /// ascending and descending. For example, clicking column 3 twice gives ascending and then
        /// descending. Each click installs a new comparer, which re-sorts the rows.
        /// </summary>
        private void listViewAssociatedClients_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            System.Type iColumnType = m_oTypes[e.Column];

            if (e.Column != m_iColumn)
            {
                m_iColumn = e.Column;
                m_eSortOrder = SortOrder.Ascending;
            }
            else
            {
                if (m_eSortOrder == SortOrder.Ascending)
                {
                    m_eSortOrder = SortOrder.Descending;
                }
                else
                {
                    m_eSortOrder = SortOrder.Ascending;
                }
            }
            this.listViewAssociatedClients.ListViewItemSorter = new ListViewItemComparer(e.Column,
            m_eSortOrder, iColumnType);
        }
        #endregion

        #region Events
        private void FormPromotionClientDiscountOverrides_Load(object sender, EventArgs e)
        {
            //Load the current promotion fields...discounts details in the 
            //listview will need to be loaded after we retreive the promotion clients
            txtName.Text = m_oPromotion.Name;
            // Dates are shown in the current culture's short date format.
            txtStartDate.Text = m_oPromotion.StartDate.ToShortDateString();
            txtStopDate.Text = m_oPromotion.StopDate.ToShortDateString();

            String strDescription = m_oPromotion.Description;
            // Line breaks become spaces so a multi-line description fits a single-line box;
            // "A\r\nB" becomes "A  B", with two spaces.
            strDescription = strDescription.Replace('\r', ' ');
            strDescription = strDescription.Replace('\n', ' ');
            txtDescription.Text = strDescription;

            #region Load the clients and discounts
            //Keep track of the index for the client/discount list so that we easily fill 
            //the PromotionClientDiscountOverride[,] below.
            SortedList<Guid, int> oClientIndices = new SortedList<Guid, int>();
            SortedList<Guid, int> oDiscountIndices = new SortedList<Guid, int>();

            // Each client's position in this list becomes its row index in the override grid built
            // below.
            m_oPromotionClients = AppObject.RemoteDataAccessSQL.GetPromotionClients(m_oPromotion.ID);
            int iCount = 0;
            foreach (PromotionClient oPromotionClient in m_oPromotionClients)
            {
                oClientIndices[oPromotionClient.ClientID] = iCount;
                ++iCount;
            }

            //If there are no clients in the promotion, then we can just leave.
            if (m_oPromotionClients.Count == 0)
            {
                // Returning here leaves the list empty and m_oPromotionDiscounts unset; OK would
                // then save an empty override list.
                return;
            }

            m_oPromotionDiscounts = AppObject.RemoteDataAccessSQL.GetPromotionDiscounts(m_oPromotion.ID);
            iCount = 0;
            foreach (PromotionDiscount oPromotionDiscount in m_oPromotionDiscounts)
            {
                oDiscountIndices[oPromotionDiscount.DiscountID] = iCount;
                ++iCount;
            }

            //If the promotion has no discounts, then there cannot be any overrides, so we can just leave.
            if (m_oPromotionDiscounts.Count == 0)
            {
                return;
            }

            //Keep track of all of the overrides in a 2-D array, with the index into the array being
            //the corresponding index of the client and the index of the list.
            PromotionClientDiscountOverride[,] oClientDiscountOverrides =
                new PromotionClientDiscountOverride[m_oPromotionClients.Count, m_oPromotionDiscounts.Count];

            // Each stored override is placed by its client and discount positions. With 2 clients
            // and 3 discounts, an override for the second client and third discount goes into cell
            // [1,2]. Overrides whose client or discount is no longer in the promotion are dropped.
            foreach (PromotionClientDiscountOverride oOverride in
                AppObject.RemoteDataAccessSQL.GetPromotionDiscountOverrides(m_oPromotion.ID))
            {
                if (oClientIndices.ContainsKey(oOverride.ClientID) && oDiscountIndices.ContainsKey(oOverride.DiscountID))
                {
                    oClientDiscountOverrides[oClientIndices[oOverride.ClientID], oDiscountIndices[oOverride.DiscountID]] = oOverride;
                }
            }

            //Retrieve all the discounts that are associated with this promotion
            DiscountsList oDiscountsList = AppObject.RemoteDataAccessSQL.GetAllDiscounts();
            // Discount names are resolved for the user's current culture before they are copied
            // into oDiscountNames.
            oDiscountsList.SetDiscountNamesForLCID(System.Globalization.CultureInfo.CurrentCulture.LCID);
            SortedList<Guid, String> oDiscountNames = new SortedList<Guid, String>();

            foreach (Discounts oDiscount in oDiscountsList)
            {
                Guid oDiscountID = oDiscount.DiscountID;
                if (oDiscountIndices.ContainsKey(oDiscountID))
                {
                    oDiscountNames[oDiscountID] = oDiscount.DiscountName;
                }
            }

            // The full client list is fetched and then filtered to the promotion's clients, so the
            // rows can show name and integration ID.
            ClientDataLimitedList oClientDataLimitedList = 
                AppObject.RemoteDataAccessSQL.GetClientsNamesAndIntegrationIDs(null);

            //Now associate the client ID with the client data
            SortedList<Guid, ClientDataLimited> oClients = new SortedList<Guid, ClientDataLimited>();
            foreach (ClientDataLimited oClientData in oClientDataLimitedList)
            {
                if (oClientIndices.ContainsKey(oClientData.ClientID))
                {
                    oClients[oClientData.ClientID] = oClientData;
                }
            }

            // These counters follow the same order as the loops that filled oClientIndices and
            // oDiscountIndices, so [iClientCount, iDiscountCount] finds the override for the
            // current pair.
            int iClientCount = 0;
            int iDiscountCount = 0;

            foreach (PromotionClient oPromotionClient in m_oPromotionClients)
            {
                iDiscountCount = 0;
                ClientDataLimited oClientData = oClients[oPromotionClient.ClientID];
                foreach (PromotionDiscount oPromotionDiscount in m_oPromotionDiscounts)
                {
                    ListViewItem item = new ListViewItem();
                    item.Text = oClientData.ClientName;
                    item.SubItems.Add(oClientData.IntegrationID);
                    if (oDiscountNames.ContainsKey(oPromotionDiscount.DiscountID))
                    {
                        item.SubItems.Add(oDiscountNames[oPromotionDiscount.DiscountID]);
                    }
                    else    //Shouldn't ever happen, but this is safer than an exception
                    {
                        item.SubItems.Add("");
                    }

                    PromotionClientDiscountOverride oClientDiscountOverride =
                        oClientDiscountOverrides[iClientCount, iDiscountCount];

                    if (oClientDiscountOverride == null)
                    {
                        // Rows without a stored override get the text "Not Set" and a fresh
                        // override carrying only the IDs. butOK_Click uses that text to skip such
                        // rows unless Apply later sets a value.
                        item.SubItems.Add("Not Set");
                        PromotionClientDiscountOverride oClientDiscountOverrideDefault = new PromotionClientDiscountOverride();
                        oClientDiscountOverrideDefault.ClientID = oPromotionClient.ClientID;
                        oClientDiscountOverrideDefault.DiscountID = oPromotionDiscount.DiscountID;
                        oClientDiscountOverrideDefault.PromotionID = m_oPromotion.ID;

                        item.Tag = oClientDiscountOverrideDefault;
                    }
                    else
                    {
                        item.SubItems.Add(oClientDiscountOverride.DiscountPercentage.ToString());
                        item.Tag = oClientDiscountOverride;
                    }

                    listViewAssociatedClients.Items.Add(item);
                    ++iDiscountCount;
                }
                ++iClientCount;
            }
            #endregion
        }

        private void butApply_Click(object sender, EventArgs e)
        {
            float fDiscountPct;
            // Parsing follows the current culture. The reformatted value replaces the text shown
            // in the rows, so "5.50" is shown as "5.5".
            if (!float.TryParse(this.txtDiscountToAssign.Text, out fDiscountPct))
            {
                MessageBox.Show(CenterpointUIResources.Strings.InvalidDiscountValue);
                return;
            }

            string strPct = fDiscountPct.ToString();
            //Update the selected rows to have the new discount, and mark those clients as being updated.
            if (this.listViewAssociatedClients.SelectedItems != null && this.listViewAssociatedClients.SelectedItems.Count > 0)
            {
                foreach (ListViewItem oListViewItem in this.listViewAssociatedClients.SelectedItems)
                {
                    PromotionClientDiscountOverride oClientDiscountOverride =
                        (PromotionClientDiscountOverride)oListViewItem.Tag;
                    // The tag object is changed in place, so the value reaches the save in
                    // butOK_Click without any other copy.
                    oClientDiscountOverride.DiscountPercentage = fDiscountPct;
                    oListViewItem.SubItems[3].Text = strPct;

                    // Each client is recorded once however many of its discount rows are selected,
                    // because the key is the client ID.
                    oModifiedClients[oClientDiscountOverride.ClientID] = null;
                }
            }
            else    //It is possible no one is selected yet
            {
                MessageBox.Show(CenterpointUIResources.Strings.NoEntriesSelected, CenterpointUIResources.Strings.NoEntriesSelected);
            }
        }

        private void butRemove_Click(object sender, EventArgs e)
        {
            //Update the selected rows to remove the discount...and mark those clients as being updated.
            if (this.listViewAssociatedClients.SelectedItems != null && this.listViewAssociatedClients.SelectedItems.Count > 0)
            {
                foreach (ListViewItem oListViewItem in this.listViewAssociatedClients.SelectedItems)
                {
                    PromotionClientDiscountOverride oClientDiscountOverride =
                        (PromotionClientDiscountOverride)oListViewItem.Tag;

                    // Only the shown text changes; the tag keeps its old percentage, but
                    // butOK_Click leaves out any row whose text is "Not Set".
                    oListViewItem.SubItems[3].Text = "Not Set";
                    oModifiedClients[oClientDiscountOverride.ClientID] = null;
                }
            }
            else    //It is possible no one is selected yet
            {
                MessageBox.Show(CenterpointUIResources.Strings.NoEntriesSelected, CenterpointUIResources.Strings.NoEntriesSelected);
            }
        }

        /// <summary>
        /// The set of overrides is rebuilt from every row rather than from the changed rows alone,
        /// and all of it is passed to SavePromotionOverrideDiscounts for the promotion.
        /// </summary>
        private void butOK_Click(object sender, EventArgs e)
        {
            PromotionClientDiscountOverrideList oOverrides = new PromotionClientDiscountOverrideList();
            foreach (ListViewItem oListViewItem in this.listViewAssociatedClients.Items)
            {
                if (!oListViewItem.SubItems[3].Text.ToString().Equals("Not Set"))
                {
                    oOverrides.Add((PromotionClientDiscountOverride)oListViewItem.Tag);
                }
            }

            if (!AppObject.RemoteDataAccessSQL.SavePromotionOverrideDiscounts(m_oPromotion.ID, oOverrides))
            {
                // On a failed save the form stays open with the user's edits in place, so OK can
                // be tried again.
                MessageBox.Show(CenterpointUIResources.Strings.FailedToSavePromotionOverrideDiscounts);
            }
            else
            {
                // Modified clients are flagged for a pricing update only after a successful save,
                // and only when StartsInFuture returns false.
                if (oModifiedClients.Keys.Count > 0 && !m_oPromotion.StartsInFuture())    //If any clients have been updated, then mark them as such
                {
                    //Update any clients that have had a pricing update
                    List<Guid> oUpdatedClients = new List<Guid>();
                    foreach (Guid oClientID in oModifiedClients.Keys)
                    {
                        oUpdatedClients.Add(oClientID);
                    }

                    AppObject.RemoteDataAccessSQL.UpdateClientLastPricingUpdate(0, oUpdatedClients);
                }
                // Setting DialogResult lets the caller see that the overrides were saved.
                DialogResult = DialogResult.OK;
                Close();
            }
        }
        #endregion

        #region InitializeComponent
        /// <summary>
        /// Disposes the designer component container when one exists, then lets the base Form
        /// release its controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Layout and text for each control come from the form's resource file through
        /// ApplyResources; SuspendLayout and ResumeLayout group the changes into one layout pass.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormPromotionClientDiscountOverrides));
            this.grpPromotionInformation = new System.Windows.Forms.GroupBox();
            this.txtStopDate = new System.Windows.Forms.TextBox();
            this.txtStartDate = new System.Windows.Forms.TextBox();
            this.txtDescription = new System.Windows.Forms.TextBox();
            this.lblDescription = new System.Windows.Forms.Label();
            this.lblEnd = new System.Windows.Forms.Label();
            this.txtName = new System.Windows.Forms.TextBox();
            this.lblName = new System.Windows.Forms.Label();
            this.lblStart = new System.Windows.Forms.Label();
            this.lblDiscountToAssign = new System.Windows.Forms.Label();
            this.butApply = new System.Windows.Forms.Button();
            this.grpAssociatedClients = new System.Windows.Forms.GroupBox();
            this.listViewAssociatedClients = new System.Windows.Forms.ListView();
            this.colClientName = new System.Windows.Forms.ColumnHeader();
            this.colIntegrationID = new System.Windows.Forms.ColumnHeader();
            this.colDiscountName = new System.Windows.Forms.ColumnHeader();
            this.colDiscountPercentage = new System.Windows.Forms.ColumnHeader();
            this.panel1 = new System.Windows.Forms.Panel();
            this.butOK = new System.Windows.Forms.Button();
            this.butCancel = new System.Windows.Forms.Button();
            this.txtDiscountToAssign = new System.Windows.Forms.TextBox();
            this.butRemove = new System.Windows.Forms.Button();
            this.grpPromotionInformation.SuspendLayout();
            this.grpAssociatedClients.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // grpPromotionInformation
            // 
            resources.ApplyResources(this.grpPromotionInformation, "grpPromotionInformation");
            this.grpPromotionInformation.Controls.Add(this.txtStopDate);
            this.grpPromotionInformation.Controls.Add(this.txtStartDate);
            this.grpPromotionInformation.Controls.Add(this.txtDescription);
            this.grpPromotionInformation.Controls.Add(this.lblDescription);
            this.grpPromotionInformation.Controls.Add(this.lblEnd);
            this.grpPromotionInformation.Controls.Add(this.txtName);
            this.grpPromotionInformation.Controls.Add(this.lblName);
            this.grpPromotionInformation.Controls.Add(this.lblStart);
            this.grpPromotionInformation.Name = "grpPromotionInformation";
            this.grpPromotionInformation.TabStop = false;
            // 
            // txtStopDate
            // 
            resources.ApplyResources(this.txtStopDate, "txtStopDate");
            this.txtStopDate.Name = "txtStopDate";
            this.txtStopDate.ReadOnly = true;
            this.txtStopDate.TabStop = false;
            // 
            // txtStartDate
            // 
            resources.ApplyResources(this.txtStartDate, "txtStartDate");
            this.txtStartDate.Name = "txtStartDate";
            this.txtStartDate.ReadOnly = true;
            this.txtStartDate.TabStop = false;
            // 
            // txtDescription
            // 
            resources.ApplyResources(this.txtDescription, "txtDescription");
            this.txtDescription.Name = "txtDescription";
            this.txtDescription.ReadOnly = true;
            this.txtDescription.TabStop = false;
            // 
            // lblDescription
            // 
            resources.ApplyResources(this.lblDescription, "lblDescription");
            this.lblDescription.Name = "lblDescription";
            // 
            // lblEnd
            // 
            resources.ApplyResources(this.lblEnd, "lblEnd");
            this.lblEnd.Name = "lblEnd";
            // 
            // txtName
            // 
            resources.ApplyResources(this.txtName, "txtName");
            this.txtName.Name = "txtName";
            this.txtName.ReadOnly = true;
            this.txtName.TabStop = false;
            // 
            // lblName
            // 
            resources.ApplyResources(this.lblName, "lblName");
            this.lblName.Name = "lblName";
            // 
            // lblStart
            // 
            resources.ApplyResources(this.lblStart, "lblStart");
            this.lblStart.Name = "lblStart";
            // 
            // lblDiscountToAssign
            // 
            resources.ApplyResources(this.lblDiscountToAssign, "lblDiscountToAssign");
            this.lblDiscountToAssign.Name = "lblDiscountToAssign";
            // 
            // butApply
            // 
            resources.ApplyResources(this.butApply, "butApply");
            this.butApply.Name = "butApply";
            this.butApply.UseVisualStyleBackColor = true;
            this.butApply.Click += new System.EventHandler(this.butApply_Click);
            // 
            // grpAssociatedClients
            // 
            resources.ApplyResources(this.grpAssociatedClients, "grpAssociatedClients");
            this.grpAssociatedClients.Controls.Add(this.listViewAssociatedClients);
            this.grpAssociatedClients.MinimumSize = new System.Drawing.Size(620, 237);
            this.grpAssociatedClients.Name = "grpAssociatedClients";
            this.grpAssociatedClients.TabStop = false;
            // 
            // listViewAssociatedClients
            // 
            this.listViewAssociatedClients.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colClientName,
            this.colIntegrationID,
            this.colDiscountName,
            this.colDiscountPercentage});
            resources.ApplyResources(this.listViewAssociatedClients, "listViewAssociatedClients");
            this.listViewAssociatedClients.FullRowSelect = true;
            this.listViewAssociatedClients.HideSelection = false;
            this.listViewAssociatedClients.Name = "listViewAssociatedClients";
            this.listViewAssociatedClients.UseCompatibleStateImageBehavior = false;
            this.listViewAssociatedClients.View = System.Windows.Forms.View.Details;
            // 
            // colClientName
            // 
            resources.ApplyResources(this.colClientName, "colClientName");
            // 
            // colIntegrationID
            // 
            resources.ApplyResources(this.colIntegrationID, "colIntegrationID");
            // 
            // colDiscountName
            // 
            resources.ApplyResources(this.colDiscountName, "colDiscountName");
            // 
            // colDiscountPercentage
            // 
            resources.ApplyResources(this.colDiscountPercentage, "colDiscountPercentage");
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.butOK);
            this.panel1.Controls.Add(this.butCancel);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // butOK
            // 
            resources.ApplyResources(this.butOK, "butOK");
            this.butOK.Name = "butOK";
            this.butOK.UseVisualStyleBackColor = true;
            this.butOK.Click += new System.EventHandler(this.butOK_Click);
            // 
            // butCancel
            // 
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.butCancel.Name = "butCancel";
            this.butCancel.UseVisualStyleBackColor = true;
            // 
            // txtDiscountToAssign
            // 
            resources.ApplyResources(this.txtDiscountToAssign, "txtDiscountToAssign");
            this.txtDiscountToAssign.Name = "txtDiscountToAssign";
            // 
            // butRemove
            // 
            resources.ApplyResources(this.butRemove, "butRemove");
            this.butRemove.Name = "butRemove";
            this.butRemove.UseVisualStyleBackColor = true;
            this.butRemove.Click += new System.EventHandler(this.butRemove_Click);
            // 
            // FormPromotionClientDiscountOverrides
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.butRemove);
            this.Controls.Add(this.txtDiscountToAssign);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.grpAssociatedClients);
            this.Controls.Add(this.butApply);
            this.Controls.Add(this.lblDiscountToAssign);
            this.Controls.Add(this.grpPromotionInformation);
            this.MinimizeBox = false;
            this.Name = "FormPromotionClientDiscountOverrides";
            this.Load += new System.EventHandler(this.FormPromotionClientDiscountOverrides_Load);
            this.grpPromotionInformation.ResumeLayout(false);
            this.grpPromotionInformation.PerformLayout();
            this.grpAssociatedClients.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private System.ComponentModel.IContainer components = null;
        private GroupBox grpPromotionInformation;
        private TextBox txtStopDate;
        private TextBox txtStartDate;
        private TextBox txtDescription;
        private Label lblDescription;
        private Label lblEnd;
        private TextBox txtName;
        private Label lblName;
        private Label lblStart;
        private Label lblDiscountToAssign;
        private Button butApply;
        private GroupBox grpAssociatedClients;
        /// <summary>
        /// Details view with full-row selection. HideSelection is off so the selected rows stay
        /// highlighted while focus is in the discount box or on the Apply and Remove buttons.
        /// Sub-item 3 holds the percentage text or "Not Set", and each row's Tag holds its
        /// override.
        /// </summary>
        private ListView listViewAssociatedClients;
        private ColumnHeader colClientName;
        private ColumnHeader colIntegrationID;
        private ColumnHeader colDiscountName;
        private ColumnHeader colDiscountPercentage;
        private Panel panel1;
        private Button butOK;
        private Button butCancel;
        private TextBox txtDiscountToAssign;
        private Button butRemove;

        #endregion
    }
}
