/*
 * Hosts the setup-charge and insurance-charge lists of one quote, with context menus to add, edit,
 * delete and reprice them and two read-only boxes showing dealer and customer totals. Initialize
 * must run first: it stores the quote, application object, programming points and discount, picks
 * the data source, and fills both lists, the custom-charge catalog and the totals.
 * FilterSetupChargeMenu decides which setup-charge actions show, from security rights and
 * configuration, and which are enabled, from the selection and a programming point. After any
 * change, the handlers raise QuoteSetDirty(false), usually RefreshLines(false), and then reload
 * the affected list and the totals.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;
using ZALDETIA.IDataAccess;
using WeltaRia.ProgrammingPoints;




namespace WeltaRia
{
    /// <summary>
    /// This is the control for editing setup charges
    /// </summary>
    public class SetupChargesControl : System.Windows.Forms.UserControl
    {
        #region Members and constructor

        /// <summary>
        /// Every raise in this control passes false. The handlers raise it without a null check, so
        /// the host must subscribe before any menu action can run.
        /// </summary>
        public delegate void OnQuoteSetDirtyHandler(bool fHeavy);
        public event OnQuoteSetDirtyHandler QuoteSetDirty;
        /// <summary>
        /// Every raise in this control passes false. Like QuoteSetDirty, it is raised without a
        /// null check, so a handler must be attached.
        /// </summary>
        public delegate void OnRefreshLinesHandler(bool RefreshQuoteHeader);
        public event OnRefreshLinesHandler RefreshLines;
        /// <summary>
        /// Raised only by UpdateMe and by the restore handler, and only when a quote is set and a
        /// handler is attached.
        /// </summary>
        public delegate void OnUpdateSetupChargesCountHandler();
        public event OnUpdateSetupChargesCountHandler UpdateSetupChargesCount;

        /// <summary>
        /// Null until Initialize. The list loaders and the totals check for null, but the menu
        /// filters and handlers dereference it directly.
        /// </summary>
        private clsQuotation m_oQuote;
        private clsApplicationObject m_oAppObject;
        /// <summary>
        /// Hook object that decides whether a selected setup charge may be modified, and that is
        /// notified after a delete and on restore.
        /// </summary>
        private AProgrammingPoints m_oProgrammingPoints;
        /// <summary>
        /// True when the user holds either the TwoStepUser or the TwoStep right. LoadSetupCharges
        /// then shows TwoStepPrice in both the list and the dealer columns.
        /// </summary>
        private bool m_bTwoStepUser;
        /// <summary>
        /// Set in Initialize to the remote SQL source for manufacturer users and to the local
        /// source otherwise. Used for the client tax code lookup and by the dealer and customer
        /// pricing dialogs.
        /// </summary>
        private ZALDETIA.IDataAccess.IDataAccess m_oDA;
        /// <summary>
        /// Stored from the host and only forwarded to the add and edit helpers. The lists redisplay
        /// stored prices and do not apply it themselves.
        /// </summary>
        private float m_fCustomerDiscount;
        /// <summary>
        /// Catalog of Manual and LocalDBSetupCharge charges, handed to the edit dialog. Loaded once
        /// in Initialize and not reloaded by UpdateMe.
        /// </summary>
        private CustomSetupChargeList m_listCustomManualSetupCharges;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Panel pnlBottom;
        private System.Windows.Forms.Panel pnlAll;
        private System.Windows.Forms.Panel pnlSetupCharges;
        private System.Windows.Forms.Panel pnlInsurance;
        private System.Windows.Forms.ListView lstvwSetupCharges;
        private System.Windows.Forms.ColumnHeader colSetupName;
        private System.Windows.Forms.ColumnHeader colSetupDescription;
        private System.Windows.Forms.ColumnHeader colSetupListPrice;
        private System.Windows.Forms.ColumnHeader colSetupDealerPrice;
        private System.Windows.Forms.ColumnHeader colSetupCustomerPrice;
        private System.Windows.Forms.GroupBox gbxLines;
        private System.Windows.Forms.ListView lstvwLines;
        private System.Windows.Forms.GroupBox gbxSetupCharges;
        private System.Windows.Forms.SplitContainer scSetupCharges;
        private System.Windows.Forms.GroupBox gbxInsuranceCharges;
        private System.Windows.Forms.ListView lstvwInsuranceCharges;
        private System.Windows.Forms.ColumnHeader colInsuranceDescription;
        private System.Windows.Forms.ColumnHeader colInsuranceType;
        private System.Windows.Forms.ColumnHeader colInsuranceName;
        private System.Windows.Forms.ColumnHeader colInsuranceRate;
        private System.Windows.Forms.ColumnHeader colInsurancePrice;
        private System.Windows.Forms.ContextMenuStrip mnuSetupCharge;
        private System.Windows.Forms.ToolStripMenuItem mnuSetupChargeAdd;
        private System.Windows.Forms.ToolStripMenuItem mnuSetupChargeEdit;
        private System.Windows.Forms.ToolStripMenuItem mnuSetupChargeDelete;
        private System.Windows.Forms.ToolStripMenuItem mnuSetupChargeCustomerPricing;
        private System.Windows.Forms.ToolStripMenuItem mnuSetupChargeDealerPricing;
        private System.Windows.Forms.ToolStripMenuItem mnuSetupChargeRestoreCustom;
        private System.Windows.Forms.ToolStripSeparator separatorPricing;
        private System.Windows.Forms.ContextMenuStrip mnuInsurance;
        private System.Windows.Forms.ToolStripMenuItem mnuInsuranceAdd;
        private System.Windows.Forms.ToolStripMenuItem mnuInsuranceEdit;
        private System.Windows.Forms.ToolStripMenuItem mnuInsuranceDelete;
        private System.Windows.Forms.GroupBox gbxTotalCharges;
        private System.Windows.Forms.TextBox txtCustomerCharges;
        private System.Windows.Forms.TextBox txtDealerCharges;
        private System.Windows.Forms.Label lblCustomerCharges;
        private System.Windows.Forms.Label lblDealerCharges;
        

        /// <summary>
        /// Only builds the designer layout. No data is shown until Initialize is called.
        /// </summary>
        public SetupChargesControl()
        {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();
        }

        #endregion

        #region Public Props

        /// <summary>
        /// There is no setter, so only Initialize replaces the quote.
        /// </summary>
        public clsQuotation Quote
        {
            get { return m_oQuote; }
        }

        #endregion Public Props

        #region GUI Data Handling

        /// <summary>
        /// Initialize this control with the associated Setup Charges
        /// </summary>
        public void Initialize(clsQuotation Quote, clsApplicationObject AppObject, float CustomerDiscount, AProgrammingPoints ProgrammingPoints)
        {
            // The fields must be set before the loaders run, because LoadSetupCharges reads
            // m_oQuote and m_bTwoStepUser.
            m_oQuote = Quote;
            m_oAppObject = AppObject;
            m_oProgrammingPoints = ProgrammingPoints;

            // Holding either right is enough to count as two-step for display.
            m_bTwoStepUser = m_oAppObject.User.ValidateSecurity("TwoStepUser") || m_oAppObject.User.ValidateSecurity("TwoStep");

            m_fCustomerDiscount = CustomerDiscount;

            // Manufacturer users read and price against the remote SQL source. All other users use
            // the local one.
            if (m_oAppObject.User.Manufacturer)
            {
                m_oDA = m_oAppObject.RemoteDataAccessSQL;
            }
            else
            {
                m_oDA = m_oAppObject.LocalDataAccess;
            }

            // The insurance panel shows only when the configuration enables insurance charges.
            pnlInsurance.Visible = m_oAppObject.AppConfig.InsuranceCharges;

            // With setup charges switched off, the setup panel is hidden and the insurance panel
            // docks to fill the space. If both configuration flags are off, both panels are
            // hidden.
            if (m_oAppObject.AppConfig.SetupCharges == false)
            {
                pnlSetupCharges.Visible = false;
                pnlInsurance.Dock = DockStyle.Fill;
            }

            // LoadInsuranceCharges runs after LoadSetupCharges and also clears lstvwLines, so the
            // lines list starts empty.
            LoadSetupCharges();
            LoadCustomSetupCharges();
            LoadInsuranceCharges();
            UpdateTotalPricingDisplay();
        }

        /// <summary>
        /// Re-renders both lists and the totals after the host changes the quote or the discount.
        /// The custom-charge catalog is not reloaded here.
        /// </summary>
        public void UpdateMe(float CustomerDiscount)
        {
            m_fCustomerDiscount = CustomerDiscount;
            LoadSetupCharges();
            LoadInsuranceCharges();
            UpdateTotalPricingDisplay();
            // The count event fires only with a quote set and a subscriber attached.
            if (m_oQuote != null && UpdateSetupChargesCount != null)
                UpdateSetupChargesCount();
        }

        /// <summary>
        /// The dealer total is the setup charges' dealer price only, while the customer total adds
        /// the insurance customer total. For example, setup charges of 100 dealer and 150 customer
        /// with 20 of insurance show 100 and 170 in currency format. With no quote, both boxes keep
        /// their previous text.
        /// </summary>
        private void UpdateTotalPricingDisplay()
        {
            if (m_oQuote != null)
            {
                double dDealerPrice = m_oQuote.SetupCharges.GetDealerPrice();

                double dCustomerPrice = m_oQuote.SetupCharges.GetCustomerPrice();
                dCustomerPrice += m_oQuote.InsuranceCharges.CustomerInsuranceTotal();

                txtDealerCharges.Text = dDealerPrice.ToString("C");
                txtCustomerCharges.Text = dCustomerPrice.ToString("C");
            }
        }

        #endregion

        #region Setup Charges

        #region Context Menu
        /// <summary>
        /// Filters the Setup Charges context menu to determine which options are visible.
        /// </summary>
        private void mnuSetupCharge_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {

            // The menu is re-filtered on every opening, because the selection and the quote flags
            // may have changed since the last one.
            FilterSetupChargeMenu();

        }

        /// <summary>
        /// Works in two passes: Visible comes from rights and configuration, and Enabled comes from
        /// the selection and the programming point. Delete, restore and double-click also call it
        /// so the menu state stays current.
        /// </summary>
        private void FilterSetupChargeMenu()
    {
        // Start by setting every option to hidden
        mnuSetupChargeAdd.Visible = false;
        // Every item is hidden first, so only the branches below can reveal it.
        mnuSetupChargeEdit.Visible = false;
        mnuSetupChargeDelete.Visible = false;
        mnuSetupChargeCustomerPricing.Visible = false;
        mnuSetupChargeDealerPricing.Visible = false;
        mnuSetupChargeRestoreCustom.Visible = false;
        separatorPricing.Visible = false;

        // If the quote is readonly, then nothing is visible at all other than some exceptions
        if (m_oQuote.ReadOnly == false || m_oAppObject.User.ValidateSecurity("ModifyReadOnlyQuotes"))
        {
            // This block runs only when the quote is not read-only or the user holds
            // ModifyReadOnlyQuotes. Otherwise every item stays hidden.
            if (m_oAppObject.User.ValidateSecurity("CustomSetupCharges") ||
                m_oAppObject.User.ValidateSecurity("CustomSetupChargesDBOnly"))
            {
                // If a user can do custom setup charges, they can add/edit/delete them.
                mnuSetupChargeAdd.Visible = true;
                mnuSetupChargeEdit.Visible = true;
                mnuSetupChargeDelete.Visible = true;
                separatorPricing.Visible = true;
            }

            // Dealer pricing shows only for manufacturer users, and only when the configuration
            // makes dealer custom prices visible.
            if (m_oAppObject.AppConfig.DealerCustomPriceVisible && m_oAppObject.User.Manufacturer)
            {
                mnuSetupChargeDealerPricing.Visible = true;
            }

            // Users can always see this option, not sure this is a good thing in all cases?
            if (m_oQuote.PKCustomSetupChargeRemoved == true)
            {
                // The quote flag is set by the delete handler when the configured charge is
                // removed. The item's text names that configured charge, and the disabling block
                // below never touches this item's Enabled value.
                mnuSetupChargeRestoreCustom.Visible = true;
                mnuSetupChargeRestoreCustom.Enabled = true;
                mnuSetupChargeRestoreCustom.Text = "Restore " + m_oAppObject.AppConfig.PKCustomSetupChargeName;
            }

            // Customer pricing shows unless the user holds the HideCustomerPriceButton right.
            if (!m_oAppObject.User.ValidateSecurity("HideCustomerPriceButton"))
            {
                mnuSetupChargeCustomerPricing.Visible = true;
            }

            // When this ends up true, the four per-item actions (customer pricing, dealer pricing,
            // delete and edit) are disabled. Add and Restore are not affected.
            var bEnableSetupChargeControls = false;
            // Only a single selected charge whose DealerVendorID is Guid.Empty goes on to the
            // programming point. The cast relies on each Tag being the SetupCharge set by
            // LoadSetupCharges.
            if (lstvwSetupCharges.SelectedItems.Count == 1 && ((SetupCharge)lstvwSetupCharges.SelectedItems[0].Tag).DealerVendorID == Guid.Empty) // 579686: do not allow for charges based on Equipment/Freight
            {
                // Check our Programming Point
                EnableSetupChargeModificationParameters p = new EnableSetupChargeModificationParameters(m_oAppObject, m_oQuote);
                // The programming point receives the application object, the quote and the
                // selected charge.
                p.SetupCharge = (SetupCharge)lstvwSetupCharges.SelectedItems[0].Tag;
                // When it returns true, the four items are enabled, but their Visible values are
                // unchanged. An item therefore appears only if a right granted it above or below.
                if (m_oProgrammingPoints.EnableSetupChargeModification(p))
                {
                    // Grant rights, if they already have our visibility rights
                    mnuSetupChargeCustomerPricing.Enabled = true;
                    mnuSetupChargeDealerPricing.Enabled = true;
                    mnuSetupChargeDelete.Enabled = true;
                    mnuSetupChargeEdit.Enabled = true;

                    // If this Setup Charge is from a Vendor or the DB, there is some dependency checking on how these are edited.
                    if (((SetupCharge)lstvwSetupCharges.SelectedItems[0].Tag).CustomSetupChargeID != Int32.MinValue)
                    {

                        // For charges that carry a CustomSetupChargeID, this right alone can
                        // reveal Edit, even without the CustomSetupCharges rights.
                        if (m_oAppObject.User.ValidateSecurity("EditSetupChargeCustomerPrice"))
                        {
                            mnuSetupChargeEdit.Visible = true;
                        }

                        // EditSystemSetupCharges reveals Edit only for charge types other than
                        // Manual.
                        if (m_oAppObject.User.ValidateSecurity("EditSystemSetupCharges") &&
                        ((SetupCharge)lstvwSetupCharges.SelectedItems[0].Tag).CustomSetupChargeType !=
                                        CustomSetupChargeType.Manual)
                        {
                            mnuSetupChargeEdit.Visible = true;
                        }

                        // delete should never be allowed on a vendor-level setup charge, otherwise the price file update will pull it right back into the system
                        if (((SetupCharge)lstvwSetupCharges.SelectedItems[0].Tag).CustomSetupChargeType ==
                            CustomSetupChargeType.VendorSetupCharge)
                        {
                            // Delete may still be visible from the rights above, so it shows
                            // greyed out.
                            mnuSetupChargeDelete.Enabled = false;
                        }
                    }

                }  
                else // if not => force to disabled
                {
                    // The programming point refused modification of this charge.
                    bEnableSetupChargeControls = true;
                }


                
            }
            else
            {
                // Reached when the selection is empty, or is a charge with a dealer or vendor ID.
                bEnableSetupChargeControls = true;
            }

            // Every path sets these four Enabled values, so no state carries over from an earlier
            // opening.
            if(bEnableSetupChargeControls)
            {
                mnuSetupChargeCustomerPricing.Enabled = false;
                mnuSetupChargeDealerPricing.Enabled = false;
                mnuSetupChargeDelete.Enabled = false;
                mnuSetupChargeEdit.Enabled = false;
            }
        }
    }
        #endregion

        /// <summary>
        /// Loads the manual setup charges into the list box.
        /// </summary>
        public void LoadSetupCharges()
        {
            // Rebuilds the list from the quote's SetupCharges, cast to ArrayList. The lines list
            // is cleared as well, since rebuilding drops the selection.
            lstvwSetupCharges.BeginUpdate();

            lstvwSetupCharges.Items.Clear();
            lstvwLines.Items.Clear();

            if (m_oQuote != null)
            {
                foreach (SetupCharge oSC in (ArrayList)m_oQuote.SetupCharges)
                {
                    ListViewItem oLI = new ListViewItem();
                    oLI.Text = oSC.Name;
                    oLI.SubItems.Add(oSC.Description);
                    // Two-step users see TwoStepPrice in both the list-price and dealer-price
                    // columns. Other users see ListPrice and DealerPrice.
                    if (m_bTwoStepUser)
                    {
                        oLI.SubItems.Add(oSC.TwoStepPrice.ToString("c"));
                        oLI.SubItems.Add(oSC.TwoStepPrice.ToString("c"));
                    }
                    else
                    {
                        oLI.SubItems.Add(oSC.ListPrice.ToString("c"));
                        oLI.SubItems.Add(oSC.DealerPrice.ToString("c"));
                    }
                    oLI.SubItems.Add(oSC.CustomerPrice.ToString("c"));
                    // The Tag holds the quote's own SetupCharge instance, so the edit and pricing
                    // dialogs change the quote directly.
                    oLI.Tag = oSC;

                    lstvwSetupCharges.Items.Add(oLI);
                }
            }

            // Pairs with BeginUpdate so the list repaints once.
            lstvwSetupCharges.EndUpdate();
        }

        /// <summary>
        /// Nothing changes if the dialog is cancelled.
        /// </summary>
        private void mnuSetupChargeAdd_Click(object sender, System.EventArgs e)
        {
            // Create the Setup Charge with the minimum dependencies to the rest of the system
            SetupCharge oNewSetupCharge = new SetupCharge();
            // Custom must be true, because the delete handler refuses any charge that is not
            // Custom.
            oNewSetupCharge.Custom = true;

            // GetNames(null) passes the names of all existing charges along with the custom
            // catalog.
            FormEditSetupCharge frmSetupCharge = new FormEditSetupCharge(oNewSetupCharge, GetNames(null), m_listCustomManualSetupCharges, m_oAppObject);
            if (frmSetupCharge.ShowDialog(this) == DialogResult.OK)
            {
                // The helper receives the new charge, the quote, the client tax code looked up
                // through m_oDA from the quote's ClientTaxCodeID, and the stored discount.
                SetupChargesHelper.AfterAddSetupCharge(oNewSetupCharge, m_oQuote, m_oAppObject, m_oProgrammingPoints, m_oDA.GetClientTaxCode(m_oQuote.ClientTaxCodeID), m_fCustomerDiscount);

                QuoteSetDirty(false);
                RefreshLines(false);
                LoadSetupCharges();
                UpdateTotalPricingDisplay();
            }
        }        

        /// <summary>
        /// Does nothing unless exactly one charge is selected. The dialog edits that instance in
        /// place.
        /// </summary>
        private void mnuSetupChargeEdit_Click(object sender, System.EventArgs e)
        {
            SetupCharge oFoundSetupCharge = null;
            if (lstvwSetupCharges.SelectedItems.Count == 1)
            {
                oFoundSetupCharge = (SetupCharge)lstvwSetupCharges.SelectedItems[0].Tag;
                // GetNames excludes the charge's own name, so the dialog is given only the other
                // names.
                FormEditSetupCharge frmSetupCharge = new FormEditSetupCharge(oFoundSetupCharge, GetNames(oFoundSetupCharge.Name), m_listCustomManualSetupCharges, m_oAppObject);
                if (frmSetupCharge.ShowDialog(this) == DialogResult.OK)
                {
                    // The dialog's DealerTaxableChanged flag is passed so the helper knows whether
                    // dealer taxability changed.
                    SetupChargesHelper.AfterEditSetupCharge(oFoundSetupCharge, m_oQuote, m_oAppObject, m_oProgrammingPoints,
                                                                                m_fCustomerDiscount, frmSetupCharge.DealerTaxableChanged);
                    LoadSetupCharges();
                    QuoteSetDirty(false); //Need to mark the quote as dirty
                    RefreshLines(false);
                    LoadSetupCharges();
                    UpdateTotalPricingDisplay();
                }
            }
        }

        /// <summary>
        /// Opens the dealer pricing dialog on the selected charge with the quote's markup type. On
        /// OK the host is notified and the list and totals reload.
        /// </summary>
        private void mnuSetupChargeDealerPricing_Click(object sender, System.EventArgs e)
        {
            if (lstvwSetupCharges.SelectedItems.Count == 1)
            {
                SetupCharge oFoundSetupCharge = (SetupCharge)lstvwSetupCharges.SelectedItems[0].Tag;
                //make the call to view the setup charge, passing the markup type.

                DlrCustomPricing frmDlrCustomPrice = new DlrCustomPricing(oFoundSetupCharge, m_oDA, m_oQuote.MarkupType, m_oAppObject, m_oQuote, m_oProgrammingPoints);
                if (frmDlrCustomPrice.ShowDialog(this) == DialogResult.OK)
                {
                    QuoteSetDirty(false); //Need to mark the quote as dirty
                    RefreshLines(false);
                    LoadSetupCharges();
                    UpdateTotalPricingDisplay();
                }
            }
        }

        /// <summary>
        /// Only Custom charges can be deleted, and only after a Yes confirmation. Other charges get
        /// an explanatory message instead.
        /// </summary>
        private void mnuSetupChargeDelete_Click(object sender, System.EventArgs e)
        {
            if (lstvwSetupCharges.SelectedItems.Count == 1)
            {
                SetupCharge oSetupCharge = (SetupCharge)lstvwSetupCharges.SelectedItems[0].Tag;

                //See if this is a custom charge; if it is not, then we display a message saying that only custom charges can be
                //deleted.
                if (oSetupCharge.Custom)
                {
                    DialogResult oDR = MessageBox.Show(this, CenterpointQuoteControlsResources.Strings.DeleteThisSetupCharge, CenterpointQuoteControlsResources.Strings.Delete, MessageBoxButtons.YesNo);
                    if (oDR == DialogResult.Yes)
                    {

                        // 579686
                        // Removed based on dependency checking, so this should only be possible for non-Equipment or Freight charges.
                        if (oSetupCharge.Name == m_oAppObject.AppConfig.PKCustomSetupChargeName)
                        {
                            m_oQuote.PKCustomSetupChargeRemoved = true;
                            FilterSetupChargeMenu();
                        }
                    
                        ((ArrayList)m_oQuote.SetupCharges).Remove(oSetupCharge);

                        // The programming point runs after the removal, so it sees the quote
                        // without the charge and receives the removed charge.
                        ProgrammingPoints.AfterSetupChargeParams n = new ProgrammingPoints.AfterSetupChargeParams(m_oAppObject, m_oQuote, oSetupCharge);
                        m_oProgrammingPoints.AfterDeleteSetupCharge(n);

                        QuoteSetDirty(false);
                        RefreshLines(false);
                        LoadSetupCharges();
                        UpdateTotalPricingDisplay();
                    }
                }
                else
                {
                    MessageBox.Show(this, CenterpointQuoteControlsResources.Strings.OnlyCustomChargesCanBeDeleted);
                }
            }
        }

        /// <summary>
        /// The restoring itself is left to the programming point. This handler does not clear the
        /// quote's removed flag and does not raise RefreshLines.
        /// </summary>
        private void mnuSetupChargeRestoreCustom_Click(object sender, System.EventArgs e)
        {
            ProgrammingPoints.AfterSetupChargeRestored cmdSetupChargeCopyParams
                    = new ProgrammingPoints.AfterSetupChargeRestored(m_oAppObject, m_oQuote);

            //So now we know about the quote and the service charge, lets turn it back on!
            m_oProgrammingPoints.AfterSetupChargeRestored(cmdSetupChargeCopyParams);

            // Re-filtering afterwards lets the Restore item reflect whatever the programming point
            // changed.
            FilterSetupChargeMenu();
            QuoteSetDirty(false);
            LoadSetupCharges();
            UpdateTotalPricingDisplay();

            if(m_oQuote != null)
            {
                if (UpdateSetupChargesCount != null)
                    UpdateSetupChargesCount();
            }
        }

        /// <summary>
        /// Helper method to pull out the setup charge names
        /// </summary>
        /// <param name="MyName">item to remove</param>
        /// <returns></returns>
        private ArrayList GetNames(string MyName)
        {
            // Collects distinct names, skipping MyName. For example, charges named A, B, A and C
            // with MyName "B" give [A, C]. With MyName null, only charges whose Name is null are
            // skipped.
            ArrayList oNames = new ArrayList();
            foreach (SetupCharge oSC in (ArrayList)m_oQuote.SetupCharges ) 
            {
                if(oNames.Contains(oSC.Name)==false && oSC.Name != MyName)
                {
                    oNames.Add(oSC.Name);
                }
            }
            return oNames;
        }

        /// <summary>
        /// Opens the customer pricing dialog on the selected charge. Even after OK, nothing is
        /// recalculated or refreshed unless the dialog reports TotalCostDirty.
        /// </summary>
        private void mnuSetupChargeCustomerPricing_Click(object sender, System.EventArgs e)
        {
            if (lstvwSetupCharges.SelectedItems.Count == 1)
            {
                SetupCharge oSetupCharge = (SetupCharge)lstvwSetupCharges.SelectedItems[0].Tag;

                CtrCustomPricing MyForm = new CtrCustomPricing(oSetupCharge, m_oDA, m_oQuote, m_oAppObject.User,
                                                                m_oAppObject.AppConfig.UseCustomerListPrice, false, m_oAppObject);
                DialogResult oDR = MyForm.ShowDialog(this);
                if (oDR == DialogResult.OK)
                {
                    if (MyForm.TotalCostDirty)
                    {

                        // The margin is recalculated with the two-step rights passed as separate
                        // flags, together with the quote's markup, quote type and two-step company
                        // settings.
                        Pricing.UpdateMargin(oSetupCharge, m_oQuote.CustomerPriceItems,
                                                m_oAppObject.User.ValidateSecurity("TwoStepUser"),
                                                m_oAppObject.User.ValidateSecurity("TwoStep"),
                                                m_oQuote.MarkupType, m_oQuote.QuoteType,
                                                m_oAppObject.AppConfig.UseCustomerListPrice, true, false, false, null, null, false,
                                                UserContexts.QuoteTool, -1, m_oAppObject.AppConfig.CopyDealerPriceToCustomerPriceForManualLines,
                                                m_oQuote.TwoStepCompanyMarkupPriceType, m_oQuote.TwoStepCompanyDiscounts, null);
                        QuoteSetDirty(false);
                        RefreshLines(false);
                        LoadSetupCharges();
                        UpdateTotalPricingDisplay();
                    }
                }
            }
        }

        /// <summary>
        /// The lines list follows the selection: one charge shows its lines, and anything else
        /// clears them.
        /// </summary>
        private void lstvwSetupCharges_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (lstvwSetupCharges.SelectedItems.Count == 1)
                LoadLines((SetupCharge)lstvwSetupCharges.SelectedItems[0].Tag);
            else
                lstvwLines.Items.Clear();
        }

        /// <summary>
        /// Loads the lines for a given Setup Charge
        /// </summary>
        /// <param name="sc"></param>
        private void LoadLines(SetupCharge sc)
        {
            // Lists the display numbers of the lines the charge is tied to. A charge with no line
            // items shows a single "ALL" row.
            lstvwLines.BeginUpdate();

            lstvwLines.Items.Clear();

            if (sc.LineItems.Count > 0)
            {
                foreach (SetupChargeLineItem ln in (ArrayList)sc.LineItems)
                {
                    string sNumber = GetLineNumber(ln.LineItemID);

                    // Line items whose ID is not found in the quote produce no row.
                    if (sNumber != null && sNumber.Length > 0)
                    {
                        ListViewItem oLI = new ListViewItem();
                        oLI.Text = sNumber;
                        lstvwLines.Items.Add(oLI);
                    }
                }
            }

            else
            {
                ListViewItem oLI = new ListViewItem();
                oLI.Text = "ALL";

                lstvwLines.Items.Add(oLI);
            }

            lstvwLines.EndUpdate();
        }

        /// <summary>
        /// Linear search through each master's lines, where the first match wins. For example,
        /// master NumberForDisplay 3 and line Number 2 give "3-2". Returns null when no line
        /// matches.
        /// </summary>
        private string GetLineNumber(Guid LineItemID)
        {
            string sLineNumber = null;
            foreach (clsLineItemMaster masterLine in (ArrayList)m_oQuote.LineItemMasters)
            {
                foreach (clsLineItem line in masterLine.LineItems)
                {
                    if (line.LineItemID == LineItemID)
                    {
                        sLineNumber = masterLine.NumberForDisplay.ToString() + "-" + line.Number.ToString();
                        break;
                    }
                }
                // The inner break leaves only the line loop, so this check stops the master loop
                // too.
                if (sLineNumber != null)
                    break;
            }
            return sLineNumber;
        }


        #endregion

        #region Custom Setup Charge functions

        /// <summary>
        /// Loads the list of custom setup charges - these will be used if the user creates a new
        /// setup charge entirely from scratch.
        /// </summary>
        private void LoadCustomSetupCharges()
        {
            // Only the Manual and LocalDBSetupCharge types are requested, read through
            // m_oAppObject.DataAccess rather than m_oDA.
            List<CustomSetupChargeType> setupChargeTypes = new List<CustomSetupChargeType>();
            setupChargeTypes.Add(CustomSetupChargeType.Manual);
            setupChargeTypes.Add(CustomSetupChargeType.LocalDBSetupCharge);
            m_listCustomManualSetupCharges = m_oAppObject.DataAccess.GetCustomSetupCharges(false, false, setupChargeTypes);
        }

        #endregion

        /// <summary>
        /// Re-filtering first makes double-click obey the same rules as the menu. Edit opens only
        /// if it is both visible and enabled.
        /// </summary>
        private void lstvwSetupCharges_DoubleClick(object sender, System.EventArgs e)
        {
            FilterSetupChargeMenu();
            if (mnuSetupChargeEdit.Visible && mnuSetupChargeEdit.Enabled)
            {
                //stick with the determination we've already done.  this was leading to a bug with the other code
                mnuSetupChargeEdit_Click(sender, e);
            }
        }

        #region Insurance Charges

        /// <summary>
        /// Loads the insurance charges into the list box.
        /// </summary>
        public void LoadInsuranceCharges()
        {
            // Also clears lstvwLines, which is shared with the setup-charge section.
            lstvwInsuranceCharges.BeginUpdate();
            lstvwInsuranceCharges.Items.Clear();
            lstvwLines.Items.Clear();

            if (m_oQuote != null)
            {
                foreach (InsuranceCharge oIC in m_oQuote.InsuranceCharges)
                {
                    ListViewItem oLI = new ListViewItem();
                    oLI.Text = oIC.ChargeName;
                    oLI.SubItems.Add(oIC.InsuranceType.ToString());
                    oLI.SubItems.Add(oIC.Description.ToString());

                    // A flat fee's ListPrice is shown as currency, and any other price type as a
                    // percentage. For example, a ListPrice of 0.015 shows as 1.5 percent.
                    if (oIC.PriceType == ChargePriceType.FlatFee)
                    {
                        oLI.SubItems.Add(oIC.ListPrice.ToString("C"));  // Listprice = charge
                    }
                    else
                    {
                        oLI.SubItems.Add(oIC.ListPrice.ToString("P"));  // Listprice = rate
                    }
                    // The last column is the customer extended price, not the rate.
                    oLI.SubItems.Add(oIC.CustomerExtendedPrice.ToString("C")); // Total
                    oLI.Tag = oIC;

                    lstvwInsuranceCharges.Items.Add(oLI);
                }
            }

            lstvwInsuranceCharges.EndUpdate();
        }

        /// <summary>
        /// Shared by the Edit menu and double-click. The dialog edits the selected charge in place
        /// and opens without an owner window.
        /// </summary>
        private void EditInsuranceCharge()
        {
            if (lstvwInsuranceCharges.SelectedItems.Count == 1)
            {
                InsuranceCharge oIC = (InsuranceCharge)lstvwInsuranceCharges.SelectedItems[0].Tag;

                CenterpointUI.EditInsuranceCharge oEditCharge = new CenterpointUI.EditInsuranceCharge(oIC, m_oQuote, m_oAppObject);


                if (oEditCharge.ShowDialog() == DialogResult.OK)
                {
                    QuoteSetDirty(false);
                    RefreshLines(false);
                    LoadInsuranceCharges();
                    UpdateTotalPricingDisplay();
                }
            }
        }

        private void mnuInsurance_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            FilterInsuranceChargesMenu();
        }

        /// <summary>
        /// Items stay visible, and only Enabled changes. Add requires a manufacturer user, an empty
        /// insurance list and a quote that is not a VirtualModel child, so this menu adds at most
        /// one charge. Edit has the same rules but needs a single selection instead of an empty
        /// list. Delete needs only a manufacturer user and a selection, even on a VirtualModel
        /// child.
        /// </summary>
        private void FilterInsuranceChargesMenu()
        {
            //Control the availability of the menu items
            var bIsSelection = (lstvwInsuranceCharges.SelectedItems.Count == 1);
            this.mnuInsuranceAdd.Enabled = m_oAppObject.User.Manufacturer && lstvwInsuranceCharges.Items.Count == 0 && !(m_oQuote.ChildType == ChildQuoteTypes.VirtualModel);
            this.mnuInsuranceEdit.Enabled = m_oAppObject.User.Manufacturer & bIsSelection && !(m_oQuote.ChildType == ChildQuoteTypes.VirtualModel);
            this.mnuInsuranceDelete.Enabled = m_oAppObject.User.Manufacturer & bIsSelection; 
        }

        /// <summary>
        /// The new charge takes the user's context, and it is added to the quote only after the
        /// dialog returns OK.
        /// </summary>
        private void mnuInsuranceAdd_Click(object sender, System.EventArgs e)
        {
            var oInsurance = new InsuranceCharge();
            oInsurance.UserContext = m_oAppObject.User.UserContext;
            CenterpointUI.EditInsuranceCharge oEditCharge = new CenterpointUI.EditInsuranceCharge(oInsurance, m_oQuote, m_oAppObject);
           
            if (oEditCharge.ShowDialog() == DialogResult.OK)
            {
                m_oQuote.InsuranceCharges.Add(oInsurance);
                QuoteSetDirty(false);
                RefreshLines(false);
                LoadInsuranceCharges();
                UpdateTotalPricingDisplay();
            }
        }

        private void mnuInsuranceEdit_Click(object sender, System.EventArgs e)
        {
            EditInsuranceCharge();
        }

        /// <summary>
        /// Removes the selected insurance charge from the quote after a Yes confirmation.
        /// </summary>
        private void mnuInsuranceDelete_Click(object sender, System.EventArgs e)
        {
            if (lstvwInsuranceCharges.SelectedItems.Count == 1)
            {
                InsuranceCharge charge = (InsuranceCharge)lstvwInsuranceCharges.SelectedItems[0].Tag;
                DialogResult myDlgResult = MessageBox.Show(this, CenterpointQuoteControlsResources.Strings.DeleteThisInsuranceCharge, CenterpointQuoteControlsResources.Strings.Delete, MessageBoxButtons.YesNo);
                if (myDlgResult == DialogResult.Yes)
                {
                    m_oQuote.InsuranceCharges.Remove(charge);
                    QuoteSetDirty(false);
                    RefreshLines(false);
                    LoadInsuranceCharges();
                    UpdateTotalPricingDisplay();

                }
            }
        }

        /// <summary>
        /// The filter is re-run so double-click follows the same rules as the Edit menu item.
        /// </summary>
        private void lstvwInsuranceCharges_DoubleClick(object sender, System.EventArgs e)
        {
            FilterInsuranceChargesMenu();
            //stick with the determination we've already done.  this was leading to a bug with the other code
            if (mnuInsuranceEdit.Enabled)
                EditInsuranceCharge();

        }
        #endregion

        #region Component Designer generated code

        /// <summary>
        /// The components container holds the two context menus.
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
        /// Builds the layout from resources and wires the events. Both lists are single-select,
        /// which the handlers' Count == 1 checks rely on. Only the setup-charge list has a
        /// SelectedIndexChanged handler.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SetupChargesControl));
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.gbxTotalCharges = new System.Windows.Forms.GroupBox();
            this.txtCustomerCharges = new System.Windows.Forms.TextBox();
            this.txtDealerCharges = new System.Windows.Forms.TextBox();
            this.lblCustomerCharges = new System.Windows.Forms.Label();
            this.lblDealerCharges = new System.Windows.Forms.Label();
            this.pnlAll = new System.Windows.Forms.Panel();
            this.pnlSetupCharges = new System.Windows.Forms.Panel();
            this.gbxSetupCharges = new System.Windows.Forms.GroupBox();
            this.scSetupCharges = new System.Windows.Forms.SplitContainer();
            this.lstvwSetupCharges = new System.Windows.Forms.ListView();
            this.colSetupName = new System.Windows.Forms.ColumnHeader();
            this.colSetupDescription = new System.Windows.Forms.ColumnHeader();
            this.colSetupListPrice = new System.Windows.Forms.ColumnHeader();
            this.colSetupDealerPrice = new System.Windows.Forms.ColumnHeader();
            this.colSetupCustomerPrice = new System.Windows.Forms.ColumnHeader();
            this.mnuSetupCharge = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.mnuSetupChargeAdd = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuSetupChargeEdit = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuSetupChargeDelete = new System.Windows.Forms.ToolStripMenuItem();
            this.separatorPricing = new System.Windows.Forms.ToolStripSeparator();
            this.mnuSetupChargeCustomerPricing = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuSetupChargeDealerPricing = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuSetupChargeRestoreCustom = new System.Windows.Forms.ToolStripMenuItem();
            this.gbxLines = new System.Windows.Forms.GroupBox();
            this.lstvwLines = new System.Windows.Forms.ListView();
            this.pnlInsurance = new System.Windows.Forms.Panel();
            this.gbxInsuranceCharges = new System.Windows.Forms.GroupBox();
            this.lstvwInsuranceCharges = new System.Windows.Forms.ListView();
            this.colInsuranceName = new System.Windows.Forms.ColumnHeader();
            this.colInsuranceType = new System.Windows.Forms.ColumnHeader();
            this.colInsuranceDescription = new System.Windows.Forms.ColumnHeader();
            this.colInsuranceRate = new System.Windows.Forms.ColumnHeader();
            this.colInsurancePrice = new System.Windows.Forms.ColumnHeader();
            this.mnuInsurance = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.mnuInsuranceAdd = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuInsuranceEdit = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuInsuranceDelete = new System.Windows.Forms.ToolStripMenuItem();
            this.pnlBottom.SuspendLayout();
            this.gbxTotalCharges.SuspendLayout();
            this.pnlAll.SuspendLayout();
            this.pnlSetupCharges.SuspendLayout();
            this.gbxSetupCharges.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.scSetupCharges)).BeginInit();
            this.scSetupCharges.Panel1.SuspendLayout();
            this.scSetupCharges.Panel2.SuspendLayout();
            this.scSetupCharges.SuspendLayout();
            this.mnuSetupCharge.SuspendLayout();
            this.gbxLines.SuspendLayout();
            this.pnlInsurance.SuspendLayout();
            this.gbxInsuranceCharges.SuspendLayout();
            this.mnuInsurance.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlBottom
            // 
            this.pnlBottom.Controls.Add(this.gbxTotalCharges);
            resources.ApplyResources(this.pnlBottom, "pnlBottom");
            this.pnlBottom.Name = "pnlBottom";
            // 
            // gbxTotalCharges
            // 
            resources.ApplyResources(this.gbxTotalCharges, "gbxTotalCharges");
            this.gbxTotalCharges.Controls.Add(this.txtCustomerCharges);
            this.gbxTotalCharges.Controls.Add(this.txtDealerCharges);
            this.gbxTotalCharges.Controls.Add(this.lblCustomerCharges);
            this.gbxTotalCharges.Controls.Add(this.lblDealerCharges);
            this.gbxTotalCharges.Name = "gbxTotalCharges";
            this.gbxTotalCharges.TabStop = false;
            // 
            // txtCustomerCharges
            // 
            resources.ApplyResources(this.txtCustomerCharges, "txtCustomerCharges");
            this.txtCustomerCharges.Name = "txtCustomerCharges";
            this.txtCustomerCharges.ReadOnly = true;
            // 
            // txtDealerCharges
            // 
            resources.ApplyResources(this.txtDealerCharges, "txtDealerCharges");
            this.txtDealerCharges.Name = "txtDealerCharges";
            this.txtDealerCharges.ReadOnly = true;
            // 
            // lblCustomerCharges
            // 
            resources.ApplyResources(this.lblCustomerCharges, "lblCustomerCharges");
            this.lblCustomerCharges.Name = "lblCustomerCharges";
            // 
            // lblDealerCharges
            // 
            resources.ApplyResources(this.lblDealerCharges, "lblDealerCharges");
            this.lblDealerCharges.Name = "lblDealerCharges";
            // 
            // pnlAll
            // 
            this.pnlAll.Controls.Add(this.pnlSetupCharges);
            this.pnlAll.Controls.Add(this.pnlInsurance);
            resources.ApplyResources(this.pnlAll, "pnlAll");
            this.pnlAll.Name = "pnlAll";
            // 
            // pnlSetupCharges
            // 
            this.pnlSetupCharges.Controls.Add(this.gbxSetupCharges);
            resources.ApplyResources(this.pnlSetupCharges, "pnlSetupCharges");
            this.pnlSetupCharges.Name = "pnlSetupCharges";
            // 
            // gbxSetupCharges
            // 
            resources.ApplyResources(this.gbxSetupCharges, "gbxSetupCharges");
            this.gbxSetupCharges.Controls.Add(this.scSetupCharges);
            this.gbxSetupCharges.Name = "gbxSetupCharges";
            this.gbxSetupCharges.TabStop = false;
            // 
            // scSetupCharges
            // 
            resources.ApplyResources(this.scSetupCharges, "scSetupCharges");
            this.scSetupCharges.Name = "scSetupCharges";
            this.scSetupCharges.Panel1.Controls.Add(this.lstvwSetupCharges);
            this.scSetupCharges.Panel2.Controls.Add(this.gbxLines);
            // 
            // lstvwSetupCharges
            // 
            this.lstvwSetupCharges.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colSetupName,
            this.colSetupDescription,
            this.colSetupListPrice,
            this.colSetupDealerPrice,
            this.colSetupCustomerPrice});
            this.lstvwSetupCharges.ContextMenuStrip = this.mnuSetupCharge;
            resources.ApplyResources(this.lstvwSetupCharges, "lstvwSetupCharges");
            this.lstvwSetupCharges.FullRowSelect = true;
            this.lstvwSetupCharges.MultiSelect = false;
            this.lstvwSetupCharges.Name = "lstvwSetupCharges";
            this.lstvwSetupCharges.UseCompatibleStateImageBehavior = false;
            this.lstvwSetupCharges.View = System.Windows.Forms.View.Details;
            this.lstvwSetupCharges.SelectedIndexChanged += new System.EventHandler(this.lstvwSetupCharges_SelectedIndexChanged);
            this.lstvwSetupCharges.DoubleClick += new System.EventHandler(this.lstvwSetupCharges_DoubleClick);
            // 
            // colSetupName
            // 
            resources.ApplyResources(this.colSetupName, "colSetupName");
            // 
            // colSetupDescription
            // 
            resources.ApplyResources(this.colSetupDescription, "colSetupDescription");
            // 
            // colSetupListPrice
            // 
            resources.ApplyResources(this.colSetupListPrice, "colSetupListPrice");
            // 
            // colSetupDealerPrice
            // 
            resources.ApplyResources(this.colSetupDealerPrice, "colSetupDealerPrice");
            // 
            // colSetupCustomerPrice
            // 
            resources.ApplyResources(this.colSetupCustomerPrice, "colSetupCustomerPrice");
            // 
            // mnuSetupCharge
            // 
            this.mnuSetupCharge.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuSetupChargeAdd,
            this.mnuSetupChargeEdit,
            this.mnuSetupChargeDelete,
            this.separatorPricing,
            this.mnuSetupChargeCustomerPricing,
            this.mnuSetupChargeDealerPricing,
            this.mnuSetupChargeRestoreCustom});
            this.mnuSetupCharge.Name = "contextMenuStrip1";
            resources.ApplyResources(this.mnuSetupCharge, "mnuSetupCharge");
            this.mnuSetupCharge.Opening += new System.ComponentModel.CancelEventHandler(this.mnuSetupCharge_Opening);
            // 
            // mnuSetupChargeAdd
            // 
            this.mnuSetupChargeAdd.Name = "mnuSetupChargeAdd";
            resources.ApplyResources(this.mnuSetupChargeAdd, "mnuSetupChargeAdd");
            this.mnuSetupChargeAdd.Click += new System.EventHandler(this.mnuSetupChargeAdd_Click);
            // 
            // mnuSetupChargeEdit
            // 
            this.mnuSetupChargeEdit.Name = "mnuSetupChargeEdit";
            resources.ApplyResources(this.mnuSetupChargeEdit, "mnuSetupChargeEdit");
            this.mnuSetupChargeEdit.Click += new System.EventHandler(this.mnuSetupChargeEdit_Click);
            // 
            // mnuSetupChargeDelete
            // 
            this.mnuSetupChargeDelete.Name = "mnuSetupChargeDelete";
            resources.ApplyResources(this.mnuSetupChargeDelete, "mnuSetupChargeDelete");
            this.mnuSetupChargeDelete.Click += new System.EventHandler(this.mnuSetupChargeDelete_Click);
            // 
            // separatorPricing
            // 
            this.separatorPricing.Name = "separatorPricing";
            resources.ApplyResources(this.separatorPricing, "separatorPricing");
            // 
            // mnuSetupChargeCustomerPricing
            // 
            this.mnuSetupChargeCustomerPricing.Name = "mnuSetupChargeCustomerPricing";
            resources.ApplyResources(this.mnuSetupChargeCustomerPricing, "mnuSetupChargeCustomerPricing");
            this.mnuSetupChargeCustomerPricing.Click += new System.EventHandler(this.mnuSetupChargeCustomerPricing_Click);
            // 
            // mnuSetupChargeDealerPricing
            // 
            this.mnuSetupChargeDealerPricing.Name = "mnuSetupChargeDealerPricing";
            resources.ApplyResources(this.mnuSetupChargeDealerPricing, "mnuSetupChargeDealerPricing");
            this.mnuSetupChargeDealerPricing.Click += new System.EventHandler(this.mnuSetupChargeDealerPricing_Click);
            // 
            // mnuSetupChargeRestoreCustom
            // 
            this.mnuSetupChargeRestoreCustom.Name = "mnuSetupChargeRestoreCustom";
            resources.ApplyResources(this.mnuSetupChargeRestoreCustom, "mnuSetupChargeRestoreCustom");
            this.mnuSetupChargeRestoreCustom.Click += new System.EventHandler(this.mnuSetupChargeRestoreCustom_Click);
            // 
            // gbxLines
            // 
            this.gbxLines.Controls.Add(this.lstvwLines);
            resources.ApplyResources(this.gbxLines, "gbxLines");
            this.gbxLines.Name = "gbxLines";
            this.gbxLines.TabStop = false;
            // 
            // lstvwLines
            // 
            resources.ApplyResources(this.lstvwLines, "lstvwLines");
            this.lstvwLines.Name = "lstvwLines";
            this.lstvwLines.UseCompatibleStateImageBehavior = false;
            this.lstvwLines.View = System.Windows.Forms.View.List;
            // 
            // pnlInsurance
            // 
            this.pnlInsurance.Controls.Add(this.gbxInsuranceCharges);
            resources.ApplyResources(this.pnlInsurance, "pnlInsurance");
            this.pnlInsurance.Name = "pnlInsurance";
            // 
            // gbxInsuranceCharges
            // 
            resources.ApplyResources(this.gbxInsuranceCharges, "gbxInsuranceCharges");
            this.gbxInsuranceCharges.Controls.Add(this.lstvwInsuranceCharges);
            this.gbxInsuranceCharges.Name = "gbxInsuranceCharges";
            this.gbxInsuranceCharges.TabStop = false;
            // 
            // lstvwInsuranceCharges
            // 
            this.lstvwInsuranceCharges.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.colInsuranceName,
            this.colInsuranceType,
            this.colInsuranceDescription,
            this.colInsuranceRate,
            this.colInsurancePrice});
            this.lstvwInsuranceCharges.ContextMenuStrip = this.mnuInsurance;
            resources.ApplyResources(this.lstvwInsuranceCharges, "lstvwInsuranceCharges");
            this.lstvwInsuranceCharges.FullRowSelect = true;
            this.lstvwInsuranceCharges.MultiSelect = false;
            this.lstvwInsuranceCharges.Name = "lstvwInsuranceCharges";
            this.lstvwInsuranceCharges.UseCompatibleStateImageBehavior = false;
            this.lstvwInsuranceCharges.View = System.Windows.Forms.View.Details;
            this.lstvwInsuranceCharges.DoubleClick += new System.EventHandler(this.lstvwInsuranceCharges_DoubleClick);
            // 
            // colInsuranceName
            // 
            resources.ApplyResources(this.colInsuranceName, "colInsuranceName");
            // 
            // colInsuranceType
            // 
            resources.ApplyResources(this.colInsuranceType, "colInsuranceType");
            // 
            // colInsuranceDescription
            // 
            resources.ApplyResources(this.colInsuranceDescription, "colInsuranceDescription");
            // 
            // colInsuranceRate
            // 
            resources.ApplyResources(this.colInsuranceRate, "colInsuranceRate");
            // 
            // colInsurancePrice
            // 
            resources.ApplyResources(this.colInsurancePrice, "colInsurancePrice");
            // 
            // mnuInsurance
            // 
            this.mnuInsurance.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuInsuranceAdd,
            this.mnuInsuranceEdit,
            this.mnuInsuranceDelete});
            this.mnuInsurance.Name = "mnuInsurance";
            resources.ApplyResources(this.mnuInsurance, "mnuInsurance");
            this.mnuInsurance.Opening += new System.ComponentModel.CancelEventHandler(this.mnuInsurance_Opening);
            // 
            // mnuInsuranceAdd
            // 
            this.mnuInsuranceAdd.Name = "mnuInsuranceAdd";
            resources.ApplyResources(this.mnuInsuranceAdd, "mnuInsuranceAdd");
            this.mnuInsuranceAdd.Click += new System.EventHandler(this.mnuInsuranceAdd_Click);
            // 
            // mnuInsuranceEdit
            // 
            this.mnuInsuranceEdit.Name = "mnuInsuranceEdit";
            resources.ApplyResources(this.mnuInsuranceEdit, "mnuInsuranceEdit");
            this.mnuInsuranceEdit.Click += new System.EventHandler(this.mnuInsuranceEdit_Click);
            // 
            // mnuInsuranceDelete
            // 
            this.mnuInsuranceDelete.Name = "mnuInsuranceDelete";
            resources.ApplyResources(this.mnuInsuranceDelete, "mnuInsuranceDelete");
            this.mnuInsuranceDelete.Click += new System.EventHandler(this.mnuInsuranceDelete_Click);
            // 
            // SetupChargesControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlAll);
            this.Controls.Add(this.pnlBottom);
            this.Name = "SetupChargesControl";
            this.pnlBottom.ResumeLayout(false);
            this.gbxTotalCharges.ResumeLayout(false);
            this.gbxTotalCharges.PerformLayout();
            this.pnlAll.ResumeLayout(false);
            this.pnlSetupCharges.ResumeLayout(false);
            this.gbxSetupCharges.ResumeLayout(false);
            this.scSetupCharges.Panel1.ResumeLayout(false);
            this.scSetupCharges.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.scSetupCharges)).EndInit();
            this.scSetupCharges.ResumeLayout(false);
            this.mnuSetupCharge.ResumeLayout(false);
            this.gbxLines.ResumeLayout(false);
            this.pnlInsurance.ResumeLayout(false);
            this.pnlInsurance.PerformLayout();
            this.gbxInsuranceCharges.ResumeLayout(false);
            this.mnuInsurance.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        #endregion
    }
}
