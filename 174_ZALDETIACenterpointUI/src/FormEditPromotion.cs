/*
 * Modal dialog that creates, edits or copies a promotion together with its list of discount
 * percentages. The constructor only stores its inputs. The Load handler fetches the discount
 * catalogue and, for a positive ID, the stored promotion and its discounts, then fills the
 * controls. Add, Edit and Delete change only the ListView, whose item Tags hold the
 * PromotionDiscount objects, and each raises a changed flag. OK validates the input, saves the
 * promotion, saves the discount list when needed, may mark client pricing for update, and leaves
 * the saved object in EditedPromotion for the caller.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Globalization;
using System.Collections;
using System.Resources;

using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using ZALDETIA.GeneralUI;
using CenterpointUIResources;

namespace ZALDETIA.CenterpointUI
{
	public class FormEditPromotion : System.Windows.Forms.Form
	{
        #region FormEditPromotion Private constants
        /*  Help File*/
        private HelpProvider hpHelpProvider;
        /// <summary>
        /// Help file and topic that hpHelpProvider opens when the user presses the title-bar Help
        /// button or F1 on this form.
        /// </summary>
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/Edit_Promotion_Form.htm";
        #endregion

        #region FormEditPromotion Private Constructor

        #endregion

		#region FormEditPromotion Private Variables

        clsApplicationObject AppObject;

        /// <summary>
        /// Caller-supplied ID, where zero or less means a new promotion; after a successful save it
        /// takes the ID read back from the saved object.
        /// </summary>
        int m_iPromotionID;
        /// <summary>
        /// Promotion as loaded or defaulted in Load; butOK_Click compares the new dates against it
        /// and then replaces it with the saved object.
        /// </summary>
        Promotion m_oEditedPromotion;
        /// <summary>
        /// Full discount catalogue, filled in Load; it must be loaded before AddDiscountToList
        /// runs, because rows take their name and description from it.
        /// </summary>
        DiscountsList m_oDiscounts;

		/// <summary>
		/// Raised by Add, Edit and Delete so that butOK_Click writes the discount list back;
		/// loading rows in Load does not raise it.
		/// </summary>
		bool m_bChangedDiscounts;
        /// <summary>
        /// True for a brand-new promotion or a copy; it selects which pricing-update rule
        /// butOK_Click applies.
        /// </summary>
        bool m_bNewPromotion;
        bool m_bAsCopy;

        // LV Sort Variables
        int m_iColumn;
        /// <summary>
        /// Last sorted column and its direction; they persist between clicks so that a repeated
        /// click on one column can flip the order.
        /// </summary>
        SortOrder m_eSortOrder;
        /// <summary>
        /// Value type of each list column, indexed by column number, so it needs one entry for
        /// every column in listDiscounts.
        /// </summary>
        System.Type[] m_oTypes;
		#endregion

        #region FormEditPromotion Designer Variables
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label lblName;
        private System.Windows.Forms.GroupBox grpPromotionInformation;
        private System.Windows.Forms.TextBox txtDescription;
        private System.Windows.Forms.Label lblDescription;
        private System.Windows.Forms.Label lblEnd;
        private DorroTo.ZALDETIACalendarControl.DatePicker dtEnd;
        private System.Windows.Forms.Label lblStart;
        private DorroTo.ZALDETIACalendarControl.DatePicker dtStartDate;
        private System.Windows.Forms.TextBox txtName;
        private System.Windows.Forms.GroupBox grpDiscounts;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.ListView listDiscounts;
        private System.Windows.Forms.ColumnHeader colName;
        private System.Windows.Forms.ColumnHeader colDescription;
        private System.Windows.Forms.ColumnHeader colPromotionDiscount;
        private System.Windows.Forms.Button butDeleteDiscount;
        private System.Windows.Forms.Button butAddDiscount;
        private System.Windows.Forms.Button butCancel;
        private System.Windows.Forms.Button butOK;
        private System.Windows.Forms.Button butEdit;
        private System.Windows.Forms.CheckBox chkSelectedOnQuoteHeader;
        private System.Windows.Forms.TextBox txtBackendName;
        private System.Windows.Forms.Label lblBackendname;
        #endregion

        #region FormEditPromotion Properties

        /// <summary>
        /// Valid for the caller only after OK succeeds, when it holds the object that was just
        /// saved; before that it is the loaded or defaulted promotion.
        /// </summary>
        public Promotion EditedPromotion
        {
            get { return m_oEditedPromotion; }
        }

        #endregion

        #region FormEditPromotion Public Constructors
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="PromotionID">Promotion ID</param>
        /// <param name="AsCopy">True to copy as a new promotion</param>
        public FormEditPromotion(Icon icon, clsApplicationObject AppObject, int PromotionID, bool AsCopy)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			//
			// Instantiate Help Provider
			//
			hpHelpProvider = new HelpProvider();

			//
			// Turn on Help button
			//
			this.HelpButton = true;

			//
			// Set up Help Provider for this Form
			//
			this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			this.hpHelpProvider.SetShowHelp(this, true);

            this.Icon = icon;
            this.AppObject = AppObject;
            m_iPromotionID = PromotionID;
            m_bAsCopy = AsCopy;

            m_iColumn = 0;
            m_eSortOrder = SortOrder.Ascending;
            // Types match the columns name, description and percentage, so the comparer is told
            // the third column holds float values.
            m_oTypes = new Type[] { typeof(string), typeof(string), typeof(float) };
            this.listDiscounts.ColumnClick 
                 += new ColumnClickEventHandler(listDiscounts_ColumnClick);
        }
        #endregion

        #region FormEditPromotion Private Methods

        /// <summary>
        /// Lazy iterator over the DiscountIDs of the rows currently in the list; it is re-read on
        /// each enumeration, and every item Tag must be a PromotionDiscount or the cast throws.
        /// </summary>
        private IEnumerable<Guid> ExistingDiscounts()
        {
            foreach (object o in listDiscounts.Items)
            {
                var pd = (PromotionDiscount)((ListViewItem)o).Tag;
                yield return pd.DiscountID;
            }
        }

        /// <summary>
        /// add a discount to the discount list in the list view
        /// </summary>
        /// <param name="PromotionDiscount"></param>
        private void AddDiscountToList(PromotionDiscount PromotionDiscount)
        {
            // Stay empty when the discount ID is not found in the catalogue, so the row still
            // appears, with blank name and description.
            System.String strDiscountName = "";
            System.String strDiscountDesc = "";
            ListViewItem oItem;

            foreach (Discounts oDiscount in m_oDiscounts)
            {
                if (oDiscount.DiscountID == PromotionDiscount.DiscountID)
                {
                    strDiscountName = oDiscount.DiscountName;
                    strDiscountDesc = oDiscount.Description;
                    break;
                }
            }
            oItem = new ListViewItem();
            oItem.Text = strDiscountName;
            oItem.SubItems.Add(strDiscountDesc);
            // Formatted with the current culture, so 12.5 may show as "12,5" under a culture that
            // uses a comma.
            oItem.SubItems.Add(PromotionDiscount.DiscountPercentage.ToString());
            // The Tag is the object that Edit changes and that butOK_Click collects for saving, so
            // the list itself is the working copy of the discounts.
            oItem.Tag = PromotionDiscount;
            this.listDiscounts.Items.Add(oItem);
        }

        /// <summary>
        /// Sorts the information in teh list view based on the column that was clicked
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void listDiscounts_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            // e.Column indexes m_oTypes, so a column added without a matching type entry would
            // throw here.
            System.Type oType = m_oTypes[e.Column];

            // A different column restarts at ascending; clicking the same column twice gives
            // ascending, then descending.
            if (e.Column != m_iColumn)
            {
                m_iColumn = e.Column;
                m_eSortOrder = SortOrder.Ascending;
            }
            else
            {
                if (m_eSortOrder == SortOrder.Ascending)
                    m_eSortOrder = SortOrder.Descending;
                else
                    m_eSortOrder = SortOrder.Ascending;
            }

            // Assigning a new sorter makes the ListView re-sort at once.
            listDiscounts.ListViewItemSorter = new ListViewItemComparer(e.Column, m_eSortOrder, oType);
        }
        #endregion

		#region FormEditPromotion Event Handlers

		private void FormEditPromotion_Load(object sender, System.EventArgs e)
		{
            // Culture-specific names are set before any row is built, so AddDiscountToList shows
            // names for the current LCID.
            m_oDiscounts = AppObject.RemoteDataAccessSQL.GetAllDiscounts();
            m_oDiscounts.SetDiscountNamesForLCID(CultureInfo.CurrentCulture.LCID);

            if (m_iPromotionID > 0)
            {
                m_oEditedPromotion = AppObject.RemoteDataAccessSQL.GetPromotion(m_iPromotionID);

                // A copy keeps the source's fields but takes ID 0, and it is treated as new for
                // the pricing rule.
                if(m_bAsCopy)
                {
                    m_oEditedPromotion.ID = 0;
                    m_bNewPromotion = true;
                }

                // Rows always come from the source ID, so a copy starts with the original's
                // discounts without raising m_bChangedDiscounts.
                PromotionDiscountList oDiscounts = AppObject.RemoteDataAccessSQL.GetPromotionDiscounts(m_iPromotionID);

                foreach (PromotionDiscount oObject in oDiscounts)
                {
                    AddDiscountToList(oObject);
                }
            }
			else
			{
                // New promotion: today's date at midnight is used as both start and end, so the
                // date pickers hold a valid value.
                m_oEditedPromotion = new Promotion();

				// We want to stuff these dates so the datetimepicker has a valid value (if we don't do this we'll get an
				// error dialog in the debug enviornment when .Value is referenced by the butOK_Click.
                DateTime dt = DateTime.Now;
                m_oEditedPromotion.StartDate = dt.Date;
                m_oEditedPromotion.StopDate = dt.Date;
                m_bNewPromotion = true;
			}

            txtName.Text = m_oEditedPromotion.Name;
            txtDescription.Text = m_oEditedPromotion.Description;
            dtStartDate.Value = m_oEditedPromotion.StartDate;
            dtEnd.Value = m_oEditedPromotion.StopDate;
            txtBackendName.Text = m_oEditedPromotion.BackendName;
            chkSelectedOnQuoteHeader.Checked = m_oEditedPromotion.SelectedOnQuoteHeader;
		}

		private void butCancel_Click(object sender, System.EventArgs e)
		{
			DialogResult = DialogResult.Cancel;
			Close();
		}

		private void butOK_Click(object sender, System.EventArgs e)
		{
			// Only an empty name is rejected; whitespace passes. Each failed check returns and
			// leaves the dialog open.
			if(txtName.Text.Length == 0)
			{
                MessageBox.Show(Strings.NoPromotionNameSpecified);
				return;
			}

			// Start equal to end is allowed; only a start later than the end is refused.
			if(dtStartDate.Value.CompareTo(dtEnd.Value) > 0)
			{
                MessageBox.Show(Strings.StartDateCannotComeAfterEndDate);
				return;
			}

            Promotion oPromotion = new Promotion();

            oPromotion.Name = txtName.Text;
            oPromotion.StartDate = dtStartDate.Value;
            oPromotion.StopDate = dtEnd.Value;
            oPromotion.Description = txtDescription.Text;
            // The round trip through a seconds-only format drops fractions of a second, e.g.
            // 10:15:30.742 is stored as 10:15:30.
            oPromotion.LastUpdated = 
                DateTime.ParseExact(
                    DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture), 
                    "yyyy-MM-dd HH:mm:ss", 
                    CultureInfo.InvariantCulture);
            oPromotion.BackendName = txtBackendName.Text.Trim();
            oPromotion.SelectedOnQuoteHeader = chkSelectedOnQuoteHeader.Checked; 

            int iNewIDFromDD = 0;

            // A copy keeps the promotion ID unset and passes the source ID as the second argument;
            // an edit (or a new promotion with ID 0) sets the ID on the object itself.
            if (m_bAsCopy)
            {
                iNewIDFromDD = m_iPromotionID;
            }
            else
            {
                oPromotion.ID = m_iPromotionID;
            }

            bool bResult = 
                AppObject.RemoteDataAccessSQL.SavePromotion(
                    oPromotion,
                    iNewIDFromDD);

            // On failure nothing else is saved and the dialog stays open.
            if (!bResult)
            {
                MessageBox.Show(Strings.FailedToSavePromotion);
                return;
            }

            // The discount save below uses whatever ID the promotion object holds after
            // SavePromotion returns.
            m_iPromotionID = oPromotion.ID;

            bool bUpdateClients = false;
            // Any change of start or stop date relative to the loaded promotion counts as a change
            // clients must receive.
            if ((oPromotion.StartDate != m_oEditedPromotion.StartDate) 
                || (oPromotion.StopDate != m_oEditedPromotion.StopDate))
            {
                bUpdateClients = true;
            }



            // A copy with rows must always save them, because its rows were loaded from the source
            // and never raised the changed flag.
            if (m_bChangedDiscounts 
                || (m_bAsCopy && listDiscounts.Items.Count > 0))
			{
              PromotionDiscountList oPromotionDiscounts 
                        = new PromotionDiscountList();
				foreach(ListViewItem oItem in listDiscounts.Items)
					oPromotionDiscounts.Add((PromotionDiscount)oItem.Tag);

                bResult = 
                    AppObject.RemoteDataAccessSQL.SavePromotionDiscounts(
                        m_iPromotionID, 
                        oPromotionDiscounts);

				// If this save fails the promotion itself is already stored, but the dialog stays
				// open and the result stays unset.
				if(!bResult)
				{
                    MessageBox.Show(Strings.FailedToSavePromotionDiscounts);
					return;
				}

                bUpdateClients = true;
	
			}

            bool bUpdateLastPricingUpdateData = false;
            // New promotions trigger the pricing update only when copied and not starting in the
            // future; plain new promotions never do.
            if (m_bNewPromotion)
            {
                if (m_bNewPromotion  && m_bAsCopy && !oPromotion.StartsInFuture())
                    bUpdateLastPricingUpdateData = true;
            }
            else
            {
                // An edit triggers it only when dates or discounts changed and either the old or
                // the new version is already in effect, e.g. moving a future start date to another
                // future date does not.
                if(bUpdateClients && (!oPromotion.StartsInFuture() || !m_oEditedPromotion.StartsInFuture()))
                    bUpdateLastPricingUpdateData = true;
            }

            if (bUpdateLastPricingUpdateData)
            {
                AppObject.RemoteDataAccessSQL.UpdateClientLastPricingUpdate(m_iPromotionID, null);
            }

            // Exposes the saved object through EditedPromotion before the dialog closes with OK.
            m_oEditedPromotion = oPromotion;


			DialogResult = DialogResult.OK;
			Close();
		}

        private void butDeleteDiscount_Click(object sender, EventArgs e)
        {
            // MultiSelect is off, so the first selected item is the only one.
            if (this.listDiscounts.SelectedItems != null)
                if (this.listDiscounts.SelectedItems.Count > 0)
                {
                    ListViewItem oItem = this.listDiscounts.SelectedItems[0];
                    if (oItem != null)
                        if (MessageBox.Show(
                            Strings.AreYouSureYouWantToDeleteThisDiscount,
                            Strings.DeleteDiscount, MessageBoxButtons.OKCancel) == DialogResult.OK)
                        {
                            this.listDiscounts.Items.Remove(oItem);
                            m_bChangedDiscounts = true;
                        }
                }
        }

        private void butAddDiscount_Click(object sender, EventArgs e)
        {
            // ExistingDiscounts is passed as a method group, so the dialog gets a delegate and the
            // current row IDs are read only when it enumerates them.
            formEditPromotionDiscount frmAdd = new formEditPromotionDiscount(this.Icon, m_oDiscounts, true,
                                                             Guid.Empty, 0f, ExistingDiscounts);
            if (frmAdd.ShowDialog() == DialogResult.OK)
            {
                PromotionDiscount oItem = new PromotionDiscount();
                oItem.DiscountID = frmAdd.SelectedDiscount;
                oItem.DiscountPercentage = frmAdd.DiscountPercentage;
                // For a new promotion this is still 0 at this point; the IDs are settled when
                // butOK_Click saves the list under m_iPromotionID.
                oItem.PromotionID = m_iPromotionID;

                AddDiscountToList(oItem);
                m_bChangedDiscounts = true;
            }
            // Disposed here because a dialog shown with ShowDialog is not disposed when it closes.
            frmAdd.Dispose();

        }

        private void butEdit_Click(object sender, EventArgs e)
        {
            if (this.listDiscounts.SelectedItems != null)
                if (this.listDiscounts.SelectedItems.Count > 0)
                {
                    ListViewItem oItem = this.listDiscounts.SelectedItems[0];

                    if (oItem != null)
                    {
                        // The tagged object is edited in place, so no new row is needed and the
                        // save in butOK_Click picks up the new values.
                        PromotionDiscount oFee = (PromotionDiscount)oItem.Tag;

                        formEditPromotionDiscount frmEd = 
                            new formEditPromotionDiscount(
                                this.Icon, 
                                m_oDiscounts, 
                                false,
                                oFee.DiscountID,
                                oFee.DiscountPercentage,
                                ExistingDiscounts);

                        if (frmEd.ShowDialog() == DialogResult.OK)
                        {
                            oFee.DiscountID = frmEd.SelectedDiscount;
                            // Only the name and percentage cells are refreshed from the dialog
                            // result.
                            oItem.SubItems[0].Text = frmEd.SelectedDiscountName;
                            oFee.DiscountPercentage = frmEd.DiscountPercentage;
                            oItem.SubItems[2].Text = frmEd.DiscountPercentage.ToString();
                            m_bChangedDiscounts = true;
                        }
                        frmEd.Dispose();
                    }
                }
        }
        #endregion

		#region FormEditPromotion Public Methods
		#endregion

		#region FormEditPromotion Private/Protected Methods
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components holds designer-created components; the hand-made hpHelpProvider is not
            // added to it.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

		#region Windows Forms Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormEditPromotion));
            this.lblName = new System.Windows.Forms.Label();
            this.grpPromotionInformation = new System.Windows.Forms.GroupBox();
            this.chkSelectedOnQuoteHeader = new System.Windows.Forms.CheckBox();
            this.txtBackendName = new System.Windows.Forms.TextBox();
            this.lblBackendname = new System.Windows.Forms.Label();
            this.txtDescription = new System.Windows.Forms.TextBox();
            this.lblDescription = new System.Windows.Forms.Label();
            this.lblEnd = new System.Windows.Forms.Label();
            this.dtEnd = new DorroTo.ZALDETIACalendarControl.DatePicker();
            this.lblStart = new System.Windows.Forms.Label();
            this.dtStartDate = new DorroTo.ZALDETIACalendarControl.DatePicker();
            this.txtName = new System.Windows.Forms.TextBox();
            this.grpDiscounts = new System.Windows.Forms.GroupBox();
            this.listDiscounts = new System.Windows.Forms.ListView();
            this.colName = new System.Windows.Forms.ColumnHeader();
            this.colDescription = new System.Windows.Forms.ColumnHeader();
            this.colPromotionDiscount = new System.Windows.Forms.ColumnHeader();
            this.panel1 = new System.Windows.Forms.Panel();
            this.butEdit = new System.Windows.Forms.Button();
            this.butDeleteDiscount = new System.Windows.Forms.Button();
            this.butAddDiscount = new System.Windows.Forms.Button();
            this.butCancel = new System.Windows.Forms.Button();
            this.butOK = new System.Windows.Forms.Button();
            this.grpPromotionInformation.SuspendLayout();
            this.grpDiscounts.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblName
            // 
            resources.ApplyResources(this.lblName, "lblName");
            this.lblName.Name = "lblName";
            // 
            // grpPromotionInformation
            // 
            this.grpPromotionInformation.Controls.Add(this.chkSelectedOnQuoteHeader);
            this.grpPromotionInformation.Controls.Add(this.txtBackendName);
            this.grpPromotionInformation.Controls.Add(this.lblBackendname);
            this.grpPromotionInformation.Controls.Add(this.txtDescription);
            this.grpPromotionInformation.Controls.Add(this.lblDescription);
            this.grpPromotionInformation.Controls.Add(this.lblEnd);
            this.grpPromotionInformation.Controls.Add(this.dtEnd);
            this.grpPromotionInformation.Controls.Add(this.lblStart);
            this.grpPromotionInformation.Controls.Add(this.dtStartDate);
            this.grpPromotionInformation.Controls.Add(this.txtName);
            this.grpPromotionInformation.Controls.Add(this.lblName);
            resources.ApplyResources(this.grpPromotionInformation, "grpPromotionInformation");
            this.grpPromotionInformation.Name = "grpPromotionInformation";
            this.grpPromotionInformation.TabStop = false;
            // 
            // chkSelectedOnQuoteHeader
            // 
            resources.ApplyResources(this.chkSelectedOnQuoteHeader, "chkSelectedOnQuoteHeader");
            this.chkSelectedOnQuoteHeader.Name = "chkSelectedOnQuoteHeader";
            this.chkSelectedOnQuoteHeader.UseVisualStyleBackColor = true;
            // 
            // txtBackendName
            // 
            resources.ApplyResources(this.txtBackendName, "txtBackendName");
            this.txtBackendName.Name = "txtBackendName";
            // 
            // lblBackendname
            // 
            resources.ApplyResources(this.lblBackendname, "lblBackendname");
            this.lblBackendname.Name = "lblBackendname";
            // 
            // txtDescription
            // 
            resources.ApplyResources(this.txtDescription, "txtDescription");
            this.txtDescription.Name = "txtDescription";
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
            // dtEnd
            // 
            resources.ApplyResources(this.dtEnd, "dtEnd");
            this.dtEnd.LockExcludedDays = true;
            this.dtEnd.Name = "dtEnd";
            this.dtEnd.Value = new System.DateTime(2008, 8, 27, 0, 0, 0, 0);
            // 
            // lblStart
            // 
            resources.ApplyResources(this.lblStart, "lblStart");
            this.lblStart.Name = "lblStart";
            // 
            // dtStartDate
            // 
            resources.ApplyResources(this.dtStartDate, "dtStartDate");
            this.dtStartDate.LockExcludedDays = true;
            this.dtStartDate.Name = "dtStartDate";
            this.dtStartDate.Value = new System.DateTime(2008, 8, 27, 0, 0, 0, 0);
            // 
            // txtName
            // 
            resources.ApplyResources(this.txtName, "txtName");
            this.txtName.Name = "txtName";
            // 
            // grpDiscounts
            // 
            this.grpDiscounts.Controls.Add(this.listDiscounts);
            this.grpDiscounts.Controls.Add(this.panel1);
            resources.ApplyResources(this.grpDiscounts, "grpDiscounts");
            this.grpDiscounts.Name = "grpDiscounts";
            this.grpDiscounts.TabStop = false;
            // 
            // listDiscounts
            // 
            this.listDiscounts.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colName,
            this.colDescription,
            this.colPromotionDiscount});
            resources.ApplyResources(this.listDiscounts, "listDiscounts");
            this.listDiscounts.FullRowSelect = true;
            this.listDiscounts.MultiSelect = false;
            this.listDiscounts.Name = "listDiscounts";
            this.listDiscounts.UseCompatibleStateImageBehavior = false;
            this.listDiscounts.View = System.Windows.Forms.View.Details;
            // 
            // colName
            // 
            resources.ApplyResources(this.colName, "colName");
            // 
            // colDescription
            // 
            resources.ApplyResources(this.colDescription, "colDescription");
            // 
            // colPromotionDiscount
            // 
            resources.ApplyResources(this.colPromotionDiscount, "colPromotionDiscount");
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.butEdit);
            this.panel1.Controls.Add(this.butDeleteDiscount);
            this.panel1.Controls.Add(this.butAddDiscount);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // butEdit
            // 
            resources.ApplyResources(this.butEdit, "butEdit");
            this.butEdit.Name = "butEdit";
            this.butEdit.UseVisualStyleBackColor = true;
            this.butEdit.Click += new System.EventHandler(this.butEdit_Click);
            // 
            // butDeleteDiscount
            // 
            resources.ApplyResources(this.butDeleteDiscount, "butDeleteDiscount");
            this.butDeleteDiscount.Name = "butDeleteDiscount";
            this.butDeleteDiscount.UseVisualStyleBackColor = true;
            this.butDeleteDiscount.Click += new System.EventHandler(this.butDeleteDiscount_Click);
            // 
            // butAddDiscount
            // 
            resources.ApplyResources(this.butAddDiscount, "butAddDiscount");
            this.butAddDiscount.Name = "butAddDiscount";
            this.butAddDiscount.UseVisualStyleBackColor = true;
            this.butAddDiscount.Click += new System.EventHandler(this.butAddDiscount_Click);
            // 
            // butCancel
            // 
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.Name = "butCancel";
            this.butCancel.UseVisualStyleBackColor = true;
            this.butCancel.Click += new System.EventHandler(this.butCancel_Click);
            // 
            // butOK
            // 
            resources.ApplyResources(this.butOK, "butOK");
            this.butOK.Name = "butOK";
            this.butOK.UseVisualStyleBackColor = true;
            this.butOK.Click += new System.EventHandler(this.butOK_Click);
            // 
            // FormEditPromotion
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.butCancel);
            this.Controls.Add(this.butOK);
            this.Controls.Add(this.grpDiscounts);
            this.Controls.Add(this.grpPromotionInformation);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormEditPromotion";
            this.Load += new System.EventHandler(this.FormEditPromotion_Load);
            this.grpPromotionInformation.ResumeLayout(false);
            this.grpPromotionInformation.PerformLayout();
            this.grpDiscounts.ResumeLayout(false);
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);

		}
		#endregion
		#endregion
	}
}
