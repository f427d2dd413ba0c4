/*
 * Shows a read-only dialog that compares the pricing modifiers of an original and a current window
 * group, for both dealer and customer prices. The constructor stores its inputs and reads two
 * security rights from the user. It may then remove the dealer tab, and finally runs
 * DoCalculations. DoCalculations converts each window group to a line-item master and splits each
 * master's modifiers into a dealer list and a customer list. Each list fills one list view and one
 * total box. Two difference boxes then show current minus original for the dealer and customer
 * totals.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.BusinessLogic;
using ZALDETIA.User;

namespace WeltaRia.DEC
{
	/// <summary>
	/// Summary description for ViewPricing.
	/// </summary>
	public class ViewPricing : System.Windows.Forms.Form
	{
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
		private System.Windows.Forms.TabControl tcViewPricing;
		private System.Windows.Forms.TabPage tpDealerPrice;
		private System.Windows.Forms.Button btnClose;
		private System.Windows.Forms.GroupBox grpBoxDealerCur;
		private System.Windows.Forms.GroupBox grpBoxDealerOrig;
		private System.Windows.Forms.TextBox txtDealerOrigTot;
		private System.Windows.Forms.Panel pnlDealerOrig;
		private System.Windows.Forms.ListView lvDealerOrigMods;
		private System.Windows.Forms.ColumnHeader clmDealerOrigMods;
		private System.Windows.Forms.ColumnHeader clmDealerOrigValues;
		private System.Windows.Forms.Label lblDealerOrigTot;
		private System.Windows.Forms.Label lblDealerCurTot;
		private System.Windows.Forms.TextBox txtDealerCurTot;
		private System.Windows.Forms.Label lblDealerDiff;
		private System.Windows.Forms.TextBox txtDealerDiff;
		private System.Windows.Forms.Panel pnlDealerCur;
		private System.Windows.Forms.ListView lvDealerCurMods;
		private System.Windows.Forms.ColumnHeader clmDealerCurMods;
		private System.Windows.Forms.ColumnHeader clmDealerCurValues;
		private System.Windows.Forms.TabPage tabListPrice;
		private System.Windows.Forms.GroupBox grpBoxCustomerCurr;
		private System.Windows.Forms.Label lblCustDiff;
		private System.Windows.Forms.Label lblCustCurTot;
		private System.Windows.Forms.TextBox txtListDiff;
		private System.Windows.Forms.TextBox txtListCurTot;
		private System.Windows.Forms.Panel pnlListCur;
		private System.Windows.Forms.ListView lvListCurMods;
		private System.Windows.Forms.ColumnHeader clmListCurMods;
		private System.Windows.Forms.ColumnHeader clmListCurValues;
		private System.Windows.Forms.GroupBox grpBoxCustomerOrig;
		private System.Windows.Forms.Label lblCustOrigTot;
		private System.Windows.Forms.TextBox txtListOrigTot;
		private System.Windows.Forms.Panel pnlListOrig;
		private System.Windows.Forms.ListView lvListOrigMods;
		private System.Windows.Forms.ColumnHeader clmListOrigMods;
		private System.Windows.Forms.ColumnHeader clmListOrigValues;

        /// <summary>
        /// Either group may be null; that side then shows no rows and a zero total.
        /// </summary>
        private AWindowGroup m_oOrigWindows;
        private AWindowGroup m_oCurrWindows;
        /// <summary>
        /// Both masters stay null until ConvertWindowGroups assigns them.
        /// </summary>
        private clsLineItemMaster m_oOrigLIM;     // cached so file doesn't have to be reprocessed on load
        private clsLineItemMaster m_oCurrLIM;     // cached so file doesn't have to be reprocessed on load
        private Convertor m_oConvert;
        private ParadigmPlusAppConfig m_oAppConfig;
        private clsUser m_oUser;
        private Cursor m_oPrevCursor = Cursors.Default;

		/// <summary>
		/// Running sums that PopulatePrices adds to through ref; they start at 0 and are never
		/// reset.
		/// </summary>
		private double m_dDealerOrigTot;
		private double m_dDealerCurrTot;
		private double m_dCustmrOrigTot;
		private double m_dCustmrCurrTot;
		/// <summary>
		/// Set from the user's security rights in the constructor; both are false when the user is
		/// null.
		/// </summary>
		private bool m_bViewAllMods;
		private bool m_bHideDealerPrice;
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Window_and_Door_Configurator/The_Window_and_Door_Configurator_Form.htm";

        public ViewPricing(ParadigmPlusAppConfig appConfig, clsUser user, AWindowGroup origWindows, 
            AWindowGroup currWindows, Convertor convert, Cursor prevCursor, Icon appIcon)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
            hpHelpProvider = new HelpProvider();
            // WinForms shows the title-bar help button only because InitializeComponent turns off
            // both the maximize and minimize boxes; pressing it or F1 opens the topic set here.
            HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            this.Icon = appIcon;
            this.m_oOrigWindows = origWindows;
			this.m_oCurrWindows = currWindows;
            this.m_oConvert = convert;
			this.m_oAppConfig = appConfig;
            this.m_oUser = user;
            this.m_oPrevCursor = prevCursor;

            this.m_bViewAllMods = this.m_oUser != null && this.m_oUser.ValidateSecurity("viewallmodifiers");
            this.m_bHideDealerPrice = this.m_oUser != null && this.m_oUser.ValidateSecurity("HideDealerPricing");

			// Removing the tab only hides the dealer page; the dealer lists and totals are still
			// calculated below.
			this.Initialize();
			this.DoCalculations();


			//Change to the prev cursor 
			Cursor.Current = this.m_oPrevCursor;
		}
        
		/// <summary>
		/// Converts each non-null window group into a line-item master through the convertor. If
		/// the convertor, user or app config is missing, it returns without converting. Both
		/// masters then stay null, so every list ends up empty and every total shows currency zero.
		/// </summary>
		private void ConvertWindowGroups()
		{
			// do nothing if objects not created (happens when kits are assembled, etc)
            if ((this.m_oConvert == null) || (this.m_oUser == null) || (this.m_oAppConfig == null))
				return;

            if (this.m_oOrigWindows != null)
                this.m_oOrigLIM = this.m_oConvert.ConvertWGToLIMForPrice(this.m_oOrigWindows, null);

			if (this.m_oCurrWindows != null)
                this.m_oCurrLIM = this.m_oConvert.ConvertWGToLIMForPrice(this.m_oCurrWindows, null);
		}

		private void DoCalculations()
		{
			// Dealer and customer modifier lists for the original group, then the same pair for
			// the current group.
			PKTestPriceModList oDealerOrigList = new PKTestPriceModList();
			PKTestPriceModList oDealerCurList = new PKTestPriceModList();
			PKTestPriceModList oCustomerOrigList = new PKTestPriceModList();
			PKTestPriceModList oCustomerCurList = new PKTestPriceModList();

			this.ConvertWindowGroups();

            this.GetPriceMods(this.m_oOrigLIM, oDealerOrigList, oCustomerOrigList);
            this.GetPriceMods(this.m_oCurrLIM, oDealerCurList, oCustomerCurList);

			this.PopulatePrices(oDealerOrigList, ref this.m_dDealerOrigTot, this.lvDealerOrigMods, this.txtDealerOrigTot);
			this.PopulatePrices(oDealerCurList, ref this.m_dDealerCurrTot, this.lvDealerCurMods, this.txtDealerCurTot);
			this.PopulatePrices(oCustomerOrigList, ref this.m_dCustmrOrigTot, this.lvListOrigMods, this.txtListOrigTot);
			this.PopulatePrices(oCustomerCurList, ref this.m_dCustmrCurrTot, this.lvListCurMods, this.txtListCurTot);

			// The difference is current minus original: a current total of 1,250.00 and an
			// original of 1,200.00 show 50.00 in currency format, and a price drop shows as
			// negative.
			this.txtDealerDiff.Text = (this.m_dDealerCurrTot - this.m_dDealerOrigTot).ToString("C"); 
			this.txtListDiff.Text = (this.m_dCustmrCurrTot - this.m_dCustmrOrigTot).ToString("C"); 
		}

        /// <summary>
        /// Walks every line item of the master, copying its dealer modifiers into priceMods and its
        /// customer modifiers into priceModsCustomer. A null master leaves both lists untouched.
        /// </summary>
        private void GetPriceMods(clsLineItemMaster lineItemMaster, PKTestPriceModList priceMods, PKTestPriceModList priceModsCustomer)
		{
			// The order counters run across all line items rather than per item: two items with
			// three and two dealer modifiers get orders 0 to 4 and line numbers 1,1,1,2,2.
			int iDealerModOrder = 0;
			int iCustomerModOrder = 0;
            int liNumber = 1;

            if (lineItemMaster == null)
                return;

            foreach (clsLineItem litem in lineItemMaster.LineItems)
            {
                foreach (clsNameValueVisible item in litem.PricingModifiers)
                {
                    PKTestPriceMod priceModifier = new PKTestPriceMod();
                    priceModifier.ModName = item.Name;
                    priceModifier.ModOrder = iDealerModOrder;
                    // double.Parse uses the current culture and throws on a non-numeric value,
                    // which aborts building the form.
                    priceModifier.ModValue = double.Parse(item.Value);
                    priceModifier.ModVisible = item.Visible;
                    priceModifier.LineItemNumber = liNumber;
                    priceMods.Add(priceModifier);
                    iDealerModOrder++;
                }
                foreach (clsNameValueVisible item in litem.PricingModifiersCustomer)
                {
                    PKTestPriceMod priceModifier = new PKTestPriceMod();
                    priceModifier.ModName = item.Name;
                    priceModifier.ModOrder = iCustomerModOrder;
                    priceModifier.ModValue = double.Parse(item.Value);
                    priceModifier.ModVisible = item.Visible;
                    priceModifier.LineItemNumber = liNumber;
                    priceModsCustomer.Add(priceModifier);
                    iCustomerModOrder++;
                }
                
                // Line numbers start at 1 on each call, so original and current masters number
                // their items independently.
                liNumber++;
            }
		}

		/// <summary>
		/// Runs before DoCalculations; it only changes which tabs are shown.
		/// </summary>
		private void Initialize()
		{
			if (this.m_bHideDealerPrice == true)
				this.tcViewPricing.TabPages.Remove(this.tpDealerPrice);
		}

        /// <summary>
        /// Clears one list view and refills it from priceMods, adds each rounded value to total,
        /// and writes the result as currency into textBox. A null list leaves the view empty and
        /// shows total unchanged.
        /// </summary>
        private void PopulatePrices(PKTestPriceModList priceMods, ref double total, ListView listView, TextBox textBox)
		{
			// BeginUpdate and EndUpdate stop the view from redrawing for each added row.
			listView.BeginUpdate();
			listView.Items.Clear();

			if (priceMods != null)
			{
				foreach (PKTestPriceMod oPriceMod in priceMods)
				{
					// data is already rounded out to 6 decimal places by the Configurator core
					// so we round here to match what is in the Configurator core spreadsheet
					double dValue = System.Math.Round(oPriceMod.ModValue, 2, MidpointRounding.AwayFromZero);

					// Hidden modifiers are left out of the view unless the user may view all
					// modifiers, yet they still count toward the total.
					if (oPriceMod.ModVisible == true || this.m_bViewAllMods == true)
					{
						ListViewItem lviItem = new ListViewItem();
						lviItem.Text = oPriceMod.ModName;
						lviItem.SubItems.Add(dValue.ToString("C"));

						listView.Items.Add(lviItem);
					}

					// The total sums the rounded values, so it matches the rows: 2.125 rounds away
					// from zero to 2.13 (banker's rounding would give 2.12), and adding 1.004 as
					// 1.00 gives 3.13.
					total = total + dValue;
				}
			}

			listView.EndUpdate();
			textBox.Text = total.ToString("C");
		}


		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Owned components are disposed only when disposing is true; the base dispose runs in
			// both cases.
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ViewPricing));
            this.tcViewPricing = new System.Windows.Forms.TabControl();
            this.tpDealerPrice = new System.Windows.Forms.TabPage();
            this.grpBoxDealerCur = new System.Windows.Forms.GroupBox();
            this.lblDealerDiff = new System.Windows.Forms.Label();
            this.lblDealerCurTot = new System.Windows.Forms.Label();
            this.txtDealerDiff = new System.Windows.Forms.TextBox();
            this.txtDealerCurTot = new System.Windows.Forms.TextBox();
            this.pnlDealerCur = new System.Windows.Forms.Panel();
            this.lvDealerCurMods = new System.Windows.Forms.ListView();
            this.clmDealerCurMods = new System.Windows.Forms.ColumnHeader();
            this.clmDealerCurValues = new System.Windows.Forms.ColumnHeader();
            this.grpBoxDealerOrig = new System.Windows.Forms.GroupBox();
            this.lblDealerOrigTot = new System.Windows.Forms.Label();
            this.txtDealerOrigTot = new System.Windows.Forms.TextBox();
            this.pnlDealerOrig = new System.Windows.Forms.Panel();
            this.lvDealerOrigMods = new System.Windows.Forms.ListView();
            this.clmDealerOrigMods = new System.Windows.Forms.ColumnHeader();
            this.clmDealerOrigValues = new System.Windows.Forms.ColumnHeader();
            this.tabListPrice = new System.Windows.Forms.TabPage();
            this.grpBoxCustomerCurr = new System.Windows.Forms.GroupBox();
            this.txtListDiff = new System.Windows.Forms.TextBox();
            this.txtListCurTot = new System.Windows.Forms.TextBox();
            this.pnlListCur = new System.Windows.Forms.Panel();
            this.lvListCurMods = new System.Windows.Forms.ListView();
            this.clmListCurMods = new System.Windows.Forms.ColumnHeader();
            this.clmListCurValues = new System.Windows.Forms.ColumnHeader();
            this.lblCustDiff = new System.Windows.Forms.Label();
            this.lblCustCurTot = new System.Windows.Forms.Label();
            this.grpBoxCustomerOrig = new System.Windows.Forms.GroupBox();
            this.txtListOrigTot = new System.Windows.Forms.TextBox();
            this.pnlListOrig = new System.Windows.Forms.Panel();
            this.lvListOrigMods = new System.Windows.Forms.ListView();
            this.clmListOrigMods = new System.Windows.Forms.ColumnHeader();
            this.clmListOrigValues = new System.Windows.Forms.ColumnHeader();
            this.lblCustOrigTot = new System.Windows.Forms.Label();
            this.btnClose = new System.Windows.Forms.Button();
            this.tcViewPricing.SuspendLayout();
            this.tpDealerPrice.SuspendLayout();
            this.grpBoxDealerCur.SuspendLayout();
            this.pnlDealerCur.SuspendLayout();
            this.grpBoxDealerOrig.SuspendLayout();
            this.pnlDealerOrig.SuspendLayout();
            this.tabListPrice.SuspendLayout();
            this.grpBoxCustomerCurr.SuspendLayout();
            this.pnlListCur.SuspendLayout();
            this.grpBoxCustomerOrig.SuspendLayout();
            this.pnlListOrig.SuspendLayout();
            this.SuspendLayout();
            // 
            // tcViewPricing
            // 
            this.tcViewPricing.Controls.Add(this.tpDealerPrice);
            this.tcViewPricing.Controls.Add(this.tabListPrice);
            resources.ApplyResources(this.tcViewPricing, "tcViewPricing");
            this.tcViewPricing.Name = "tcViewPricing";
            this.tcViewPricing.SelectedIndex = 0;
            this.tcViewPricing.TabStop = false;
            // 
            // tpDealerPrice
            // 
            this.tpDealerPrice.Controls.Add(this.grpBoxDealerCur);
            this.tpDealerPrice.Controls.Add(this.grpBoxDealerOrig);
            resources.ApplyResources(this.tpDealerPrice, "tpDealerPrice");
            this.tpDealerPrice.Name = "tpDealerPrice";
            this.tpDealerPrice.UseVisualStyleBackColor = true;
            // 
            // grpBoxDealerCur
            // 
            this.grpBoxDealerCur.Controls.Add(this.lblDealerDiff);
            this.grpBoxDealerCur.Controls.Add(this.lblDealerCurTot);
            this.grpBoxDealerCur.Controls.Add(this.txtDealerDiff);
            this.grpBoxDealerCur.Controls.Add(this.txtDealerCurTot);
            this.grpBoxDealerCur.Controls.Add(this.pnlDealerCur);
            resources.ApplyResources(this.grpBoxDealerCur, "grpBoxDealerCur");
            this.grpBoxDealerCur.Name = "grpBoxDealerCur";
            this.grpBoxDealerCur.TabStop = false;
            // 
            // lblDealerDiff
            // 
            resources.ApplyResources(this.lblDealerDiff, "lblDealerDiff");
            this.lblDealerDiff.Name = "lblDealerDiff";
            // 
            // lblDealerCurTot
            // 
            resources.ApplyResources(this.lblDealerCurTot, "lblDealerCurTot");
            this.lblDealerCurTot.Name = "lblDealerCurTot";
            // 
            // txtDealerDiff
            // 
            this.txtDealerDiff.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.txtDealerDiff, "txtDealerDiff");
            this.txtDealerDiff.Name = "txtDealerDiff";
            this.txtDealerDiff.ReadOnly = true;
            // 
            // txtDealerCurTot
            // 
            this.txtDealerCurTot.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.txtDealerCurTot, "txtDealerCurTot");
            this.txtDealerCurTot.Name = "txtDealerCurTot";
            this.txtDealerCurTot.ReadOnly = true;
            // 
            // pnlDealerCur
            // 
            this.pnlDealerCur.Controls.Add(this.lvDealerCurMods);
            resources.ApplyResources(this.pnlDealerCur, "pnlDealerCur");
            this.pnlDealerCur.Name = "pnlDealerCur";
            // 
            // lvDealerCurMods
            // 
            this.lvDealerCurMods.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.clmDealerCurMods,
            this.clmDealerCurValues});
            resources.ApplyResources(this.lvDealerCurMods, "lvDealerCurMods");
            this.lvDealerCurMods.FullRowSelect = true;
            this.lvDealerCurMods.Name = "lvDealerCurMods";
            this.lvDealerCurMods.TabStop = false;
            this.lvDealerCurMods.UseCompatibleStateImageBehavior = false;
            this.lvDealerCurMods.View = System.Windows.Forms.View.Details;
            // 
            // clmDealerCurMods
            // 
            resources.ApplyResources(this.clmDealerCurMods, "clmDealerCurMods");
            // 
            // clmDealerCurValues
            // 
            resources.ApplyResources(this.clmDealerCurValues, "clmDealerCurValues");
            // 
            // grpBoxDealerOrig
            // 
            this.grpBoxDealerOrig.Controls.Add(this.lblDealerOrigTot);
            this.grpBoxDealerOrig.Controls.Add(this.txtDealerOrigTot);
            this.grpBoxDealerOrig.Controls.Add(this.pnlDealerOrig);
            resources.ApplyResources(this.grpBoxDealerOrig, "grpBoxDealerOrig");
            this.grpBoxDealerOrig.Name = "grpBoxDealerOrig";
            this.grpBoxDealerOrig.TabStop = false;
            // 
            // lblDealerOrigTot
            // 
            resources.ApplyResources(this.lblDealerOrigTot, "lblDealerOrigTot");
            this.lblDealerOrigTot.Name = "lblDealerOrigTot";
            // 
            // txtDealerOrigTot
            // 
            this.txtDealerOrigTot.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.txtDealerOrigTot, "txtDealerOrigTot");
            this.txtDealerOrigTot.Name = "txtDealerOrigTot";
            this.txtDealerOrigTot.ReadOnly = true;
            // 
            // pnlDealerOrig
            // 
            this.pnlDealerOrig.Controls.Add(this.lvDealerOrigMods);
            resources.ApplyResources(this.pnlDealerOrig, "pnlDealerOrig");
            this.pnlDealerOrig.Name = "pnlDealerOrig";
            // 
            // lvDealerOrigMods
            // 
            this.lvDealerOrigMods.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.clmDealerOrigMods,
            this.clmDealerOrigValues});
            resources.ApplyResources(this.lvDealerOrigMods, "lvDealerOrigMods");
            this.lvDealerOrigMods.FullRowSelect = true;
            this.lvDealerOrigMods.Name = "lvDealerOrigMods";
            this.lvDealerOrigMods.TabStop = false;
            this.lvDealerOrigMods.UseCompatibleStateImageBehavior = false;
            this.lvDealerOrigMods.View = System.Windows.Forms.View.Details;
            // 
            // clmDealerOrigMods
            // 
            resources.ApplyResources(this.clmDealerOrigMods, "clmDealerOrigMods");
            // 
            // clmDealerOrigValues
            // 
            resources.ApplyResources(this.clmDealerOrigValues, "clmDealerOrigValues");
            // 
            // tabListPrice
            // 
            this.tabListPrice.Controls.Add(this.grpBoxCustomerCurr);
            this.tabListPrice.Controls.Add(this.grpBoxCustomerOrig);
            resources.ApplyResources(this.tabListPrice, "tabListPrice");
            this.tabListPrice.Name = "tabListPrice";
            this.tabListPrice.UseVisualStyleBackColor = true;
            // 
            // grpBoxCustomerCurr
            // 
            this.grpBoxCustomerCurr.Controls.Add(this.txtListDiff);
            this.grpBoxCustomerCurr.Controls.Add(this.txtListCurTot);
            this.grpBoxCustomerCurr.Controls.Add(this.pnlListCur);
            this.grpBoxCustomerCurr.Controls.Add(this.lblCustDiff);
            this.grpBoxCustomerCurr.Controls.Add(this.lblCustCurTot);
            resources.ApplyResources(this.grpBoxCustomerCurr, "grpBoxCustomerCurr");
            this.grpBoxCustomerCurr.Name = "grpBoxCustomerCurr";
            this.grpBoxCustomerCurr.TabStop = false;
            // 
            // txtListDiff
            // 
            this.txtListDiff.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.txtListDiff, "txtListDiff");
            this.txtListDiff.Name = "txtListDiff";
            this.txtListDiff.ReadOnly = true;
            // 
            // txtListCurTot
            // 
            this.txtListCurTot.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.txtListCurTot, "txtListCurTot");
            this.txtListCurTot.Name = "txtListCurTot";
            this.txtListCurTot.ReadOnly = true;
            // 
            // pnlListCur
            // 
            this.pnlListCur.Controls.Add(this.lvListCurMods);
            resources.ApplyResources(this.pnlListCur, "pnlListCur");
            this.pnlListCur.Name = "pnlListCur";
            // 
            // lvListCurMods
            // 
            this.lvListCurMods.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.clmListCurMods,
            this.clmListCurValues});
            resources.ApplyResources(this.lvListCurMods, "lvListCurMods");
            this.lvListCurMods.FullRowSelect = true;
            this.lvListCurMods.Name = "lvListCurMods";
            this.lvListCurMods.TabStop = false;
            this.lvListCurMods.UseCompatibleStateImageBehavior = false;
            this.lvListCurMods.View = System.Windows.Forms.View.Details;
            // 
            // clmListCurMods
            // 
            resources.ApplyResources(this.clmListCurMods, "clmListCurMods");
            // 
            // clmListCurValues
            // 
            resources.ApplyResources(this.clmListCurValues, "clmListCurValues");
            // 
            // lblCustDiff
            // 
            resources.ApplyResources(this.lblCustDiff, "lblCustDiff");
            this.lblCustDiff.Name = "lblCustDiff";
            // 
            // lblCustCurTot
            // 
            resources.ApplyResources(this.lblCustCurTot, "lblCustCurTot");
            this.lblCustCurTot.Name = "lblCustCurTot";
            // 
            // grpBoxCustomerOrig
            // 
            this.grpBoxCustomerOrig.Controls.Add(this.txtListOrigTot);
            this.grpBoxCustomerOrig.Controls.Add(this.pnlListOrig);
            this.grpBoxCustomerOrig.Controls.Add(this.lblCustOrigTot);
            resources.ApplyResources(this.grpBoxCustomerOrig, "grpBoxCustomerOrig");
            this.grpBoxCustomerOrig.Name = "grpBoxCustomerOrig";
            this.grpBoxCustomerOrig.TabStop = false;
            // 
            // txtListOrigTot
            // 
            this.txtListOrigTot.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.txtListOrigTot, "txtListOrigTot");
            this.txtListOrigTot.Name = "txtListOrigTot";
            this.txtListOrigTot.ReadOnly = true;
            // 
            // pnlListOrig
            // 
            this.pnlListOrig.Controls.Add(this.lvListOrigMods);
            resources.ApplyResources(this.pnlListOrig, "pnlListOrig");
            this.pnlListOrig.Name = "pnlListOrig";
            // 
            // lvListOrigMods
            // 
            this.lvListOrigMods.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.clmListOrigMods,
            this.clmListOrigValues});
            resources.ApplyResources(this.lvListOrigMods, "lvListOrigMods");
            this.lvListOrigMods.FullRowSelect = true;
            this.lvListOrigMods.Name = "lvListOrigMods";
            this.lvListOrigMods.TabStop = false;
            this.lvListOrigMods.UseCompatibleStateImageBehavior = false;
            this.lvListOrigMods.View = System.Windows.Forms.View.Details;
            // 
            // clmListOrigMods
            // 
            resources.ApplyResources(this.clmListOrigMods, "clmListOrigMods");
            // 
            // clmListOrigValues
            // 
            resources.ApplyResources(this.clmListOrigValues, "clmListOrigValues");
            // 
            // lblCustOrigTot
            // 
            resources.ApplyResources(this.lblCustOrigTot, "lblCustOrigTot");
            this.lblCustOrigTot.Name = "lblCustOrigTot";
            // 
            // btnClose
            // 
            resources.ApplyResources(this.btnClose, "btnClose");
            this.btnClose.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnClose.Name = "btnClose";
            this.btnClose.UseVisualStyleBackColor = true;
            // 
            // ViewPricing
            // 
            this.AcceptButton = this.btnClose;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnClose;
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.tcViewPricing);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ViewPricing";
            this.ShowInTaskbar = false;
            this.tcViewPricing.ResumeLayout(false);
            this.tpDealerPrice.ResumeLayout(false);
            this.grpBoxDealerCur.ResumeLayout(false);
            this.grpBoxDealerCur.PerformLayout();
            this.pnlDealerCur.ResumeLayout(false);
            this.grpBoxDealerOrig.ResumeLayout(false);
            this.grpBoxDealerOrig.PerformLayout();
            this.pnlDealerOrig.ResumeLayout(false);
            this.tabListPrice.ResumeLayout(false);
            this.grpBoxCustomerCurr.ResumeLayout(false);
            this.grpBoxCustomerCurr.PerformLayout();
            this.pnlListCur.ResumeLayout(false);
            this.grpBoxCustomerOrig.ResumeLayout(false);
            this.grpBoxCustomerOrig.PerformLayout();
            this.pnlListOrig.ResumeLayout(false);
            this.ResumeLayout(false);

		}
		#endregion
	}
}
