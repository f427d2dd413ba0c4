/*
 * A modal options dialog that shows the user's preferences on tabbed pages, each hosted by its own
 * page control. The constructor reads the user's security rights and the app configuration, passes
 * the resulting flags to each page control's Initialize, and removes the shipping and archive tabs
 * when their data or feature is absent. Save asks every page control to save, then saves the
 * shared preferences object and sets DialogResult to OK. Cancel closes the form through its
 * button's DialogResult.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Data;

using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.ApplicationPrefs
{
	public class frmPreferences : System.Windows.Forms.Form
	{
		private System.Windows.Forms.HelpProvider hpHelpProvider;
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/Options.htm";
        /// <summary>
        /// The user's preference object, taken from the app object in the constructor and saved in
        /// butSave_Click after every page control's Save.
        /// </summary>
        private ApplicationPrefs m_oAppPrefs;

		#region Constructor, Dispose and InitializeComponent stuff
		//constructor
        public frmPreferences(Icon icon, clsApplicationObject appObject, DataSet Shipping, bool CanOverRidePrice, ConfiguratorChoiceList configurators)
		{
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();

            //
            // Hook up help
            //
            this.hpHelpProvider = new HelpProvider();
            // WinForms shows the caption help button only when MinimizeBox and MaximizeBox are
            // both false, as InitializeComponent sets them. Help then opens HELP_FILE_TOPIC in the
            // compiled help file.
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            this.Icon = icon;
            m_oAppPrefs = appObject.User.ApplicationPreferences;
            // Each ValidateSecurity call checks one named right for the current user.
            bool calcdp = appObject.User.ValidateSecurity("CalculateDPRatings");
            bool cantchange = appObject.User.ValidateSecurity("CanNotChangePriceOverride");
            bool mpinvoice = appObject.User.ValidateSecurity("MPInvoiceReportsByClient");
            bool cannot = appObject.User.ValidateSecurity("DisableQuoteLimitChanges");
            bool hideDealerPricing = appObject.User.ValidateSecurity("HideDealerPricing");
            // Multiple ways to hide Required Data Tab, global for config and for Dealer/User
            bool hideRqData = appObject.AppConfig.HideRequiredDataTab || appObject.User.ValidateSecurity("HideRequiredDataTab");
            // Multiple ways to hide Sold To Data Tab, global for config and for Dealer/User
            bool hideSoldTo = appObject.AppConfig.HideSoldToTab || appObject.User.ValidateSecurity("HideSoldToTab");
            // The required-data and sold-to tabs hide if either the global config or the user's
            // right says so. Line items depend only on the user's right.
            bool hideLineItemsTab = appObject.User.ValidateSecurity("HideLineItemsTab");
            // These calls need InitializeComponent to have run first, because it creates the page
            // controls.
            generalControl1.Initialize(icon, appObject);
            priceControl1.Initialize(appObject, CanOverRidePrice, cantchange, appObject.User.Manufacturer, hideDealerPricing);
            defaultShippingControl1.Initialize(appObject, Shipping, appObject.User.Manufacturer);
            pkArchive1.Initialize(appObject, appObject.User.Manufacturer);
            quoteControl1.Initialize(appObject, configurators, hideRqData, hideSoldTo, hideLineItemsTab);
            lineItemOptionsControl1.Initialize(appObject, hideDealerPricing);

            // With no shipping data the tab is removed. butSave_Click tests for this tab, so its
            // control's Save is skipped.
            if (Shipping == null)
            {
                tabControl1.TabPages.Remove(tabPageDefaultShipping);
            }

            // The archive tab is removed when automated PK management is off in the app config.
            if (!appObject.AppConfig.AutomatedPKManagementEnabled)
            {
                tabControl1.TabPages.Remove(tabPagePKArchive);
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // InitializeComponent never assigns components, so it can still be null here.
                if (( components != null))
                    components.Dispose();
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmPreferences));
            this.butCancel = new System.Windows.Forms.Button();
            this.butSave = new System.Windows.Forms.Button();
            this.pnlBottomButtons = new System.Windows.Forms.Panel();
            this.panelMain = new System.Windows.Forms.Panel();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPageGeneral = new System.Windows.Forms.TabPage();
            this.generalControl1 = new ZALDETIA.ApplicationPrefs.GeneralControl();
            this.tabPagePricing = new System.Windows.Forms.TabPage();
            this.priceControl1 = new ZALDETIA.ApplicationPrefs.PriceControl();
            this.tabPageDefaultShipping = new System.Windows.Forms.TabPage();
            this.defaultShippingControl1 = new ZALDETIA.ApplicationPrefs.DefaultShippingControl();
            this.tabPagePKArchive = new System.Windows.Forms.TabPage();
            this.pkArchive1 = new ZALDETIA.ApplicationPrefs.PKArchive();
            this.tabPageQuoting = new System.Windows.Forms.TabPage();
            this.quoteControl1 = new ZALDETIA.ApplicationPrefs.QuoteControl();
            this.tabPageLineItemOptions = new System.Windows.Forms.TabPage();
            this.lineItemOptionsControl1 = new ZALDETIA.ApplicationPrefs.LineItemOptionsControl();
            this.pnlBottomButtons.SuspendLayout();
            this.panelMain.SuspendLayout();
            this.tabControl1.SuspendLayout();
            this.tabPageGeneral.SuspendLayout();
            this.tabPagePricing.SuspendLayout();
            this.tabPageDefaultShipping.SuspendLayout();
            this.tabPagePKArchive.SuspendLayout();
            this.tabPageQuoting.SuspendLayout();
            this.tabPageLineItemOptions.SuspendLayout();
            this.SuspendLayout();
            // 
            // butCancel
            // 
            resources.ApplyResources(this.butCancel, "butCancel");
            this.butCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.butCancel.Name = "butCancel";
            // 
            // butSave
            // 
            resources.ApplyResources(this.butSave, "butSave");
            this.butSave.Name = "butSave";
            this.butSave.Click += new System.EventHandler(this.butSave_Click);
            // 
            // pnlBottomButtons
            // 
            this.pnlBottomButtons.Controls.Add(this.butCancel);
            this.pnlBottomButtons.Controls.Add(this.butSave);
            resources.ApplyResources(this.pnlBottomButtons, "pnlBottomButtons");
            this.pnlBottomButtons.Name = "pnlBottomButtons";
            // 
            // panelMain
            // 
            this.panelMain.Controls.Add(this.tabControl1);
            resources.ApplyResources(this.panelMain, "panelMain");
            this.panelMain.Name = "panelMain";
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tabPageGeneral);
            this.tabControl1.Controls.Add(this.tabPagePricing);
            this.tabControl1.Controls.Add(this.tabPageDefaultShipping);
            this.tabControl1.Controls.Add(this.tabPagePKArchive);
            this.tabControl1.Controls.Add(this.tabPageQuoting);
            this.tabControl1.Controls.Add(this.tabPageLineItemOptions);
            resources.ApplyResources(this.tabControl1, "tabControl1");
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            // 
            // tabPageGeneral
            // 
            this.tabPageGeneral.Controls.Add(this.generalControl1);
            resources.ApplyResources(this.tabPageGeneral, "tabPageGeneral");
            this.tabPageGeneral.Name = "tabPageGeneral";
            this.tabPageGeneral.UseVisualStyleBackColor = true;
            // 
            // generalControl1
            // 
            resources.ApplyResources(this.generalControl1, "generalControl1");
            this.generalControl1.Name = "generalControl1";
            // 
            // tabPagePricing
            // 
            this.tabPagePricing.Controls.Add(this.priceControl1);
            resources.ApplyResources(this.tabPagePricing, "tabPagePricing");
            this.tabPagePricing.Name = "tabPagePricing";
            this.tabPagePricing.UseVisualStyleBackColor = true;
            // 
            // priceControl1
            // 
            resources.ApplyResources(this.priceControl1, "priceControl1");
            this.priceControl1.Name = "priceControl1";
            // 
            // tabPageDefaultShipping
            // 
            this.tabPageDefaultShipping.Controls.Add(this.defaultShippingControl1);
            resources.ApplyResources(this.tabPageDefaultShipping, "tabPageDefaultShipping");
            this.tabPageDefaultShipping.Name = "tabPageDefaultShipping";
            this.tabPageDefaultShipping.UseVisualStyleBackColor = true;
            // 
            // defaultShippingControl1
            // 
            resources.ApplyResources(this.defaultShippingControl1, "defaultShippingControl1");
            this.defaultShippingControl1.Name = "defaultShippingControl1";
            // 
            // tabPagePKArchive
            // 
            this.tabPagePKArchive.Controls.Add(this.pkArchive1);
            resources.ApplyResources(this.tabPagePKArchive, "tabPagePKArchive");
            this.tabPagePKArchive.Name = "tabPagePKArchive";
            this.tabPagePKArchive.UseVisualStyleBackColor = true;
            // 
            // pkArchive1
            // 
            resources.ApplyResources(this.pkArchive1, "pkArchive1");
            this.pkArchive1.Name = "pkArchive1";
            // 
            // tabPageQuoting
            // 
            this.tabPageQuoting.Controls.Add(this.quoteControl1);
            resources.ApplyResources(this.tabPageQuoting, "tabPageQuoting");
            this.tabPageQuoting.Name = "tabPageQuoting";
            this.tabPageQuoting.UseVisualStyleBackColor = true;
            // 
            // quoteControl1
            // 
            resources.ApplyResources(this.quoteControl1, "quoteControl1");
            this.quoteControl1.Name = "quoteControl1";
            // 
            // tabPageLineItemOptions
            // 
            this.tabPageLineItemOptions.Controls.Add(this.lineItemOptionsControl1);
            resources.ApplyResources(this.tabPageLineItemOptions, "tabPageLineItemOptions");
            this.tabPageLineItemOptions.Name = "tabPageLineItemOptions";
            this.tabPageLineItemOptions.UseVisualStyleBackColor = true;
            // 
            // lineItemOptionsControl1
            // 
            resources.ApplyResources(this.lineItemOptionsControl1, "lineItemOptionsControl1");
            this.lineItemOptionsControl1.Name = "lineItemOptionsControl1";
            // 
            // frmPreferences
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panelMain);
            this.Controls.Add(this.pnlBottomButtons);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmPreferences";
            this.ShowInTaskbar = false;
            this.pnlBottomButtons.ResumeLayout(false);
            this.panelMain.ResumeLayout(false);
            this.tabControl1.ResumeLayout(false);
            this.tabPageGeneral.ResumeLayout(false);
            this.tabPagePricing.ResumeLayout(false);
            this.tabPageDefaultShipping.ResumeLayout(false);
            this.tabPagePKArchive.ResumeLayout(false);
            this.tabPageQuoting.ResumeLayout(false);
            this.tabPageLineItemOptions.ResumeLayout(false);
            this.ResumeLayout(false);

		}
		#endregion

		#endregion

        /// <summary>
        /// Each page control saves in turn, and the shared preference object saves last.
        /// </summary>
        private void butSave_Click(object sender, EventArgs e)
        {
            generalControl1.Save();
            priceControl1.Save();
            if (tabControl1.TabPages.Contains(tabPageDefaultShipping))
            {
                defaultShippingControl1.Save();
            }
            // This runs whether or not the archive tab was removed in the constructor.
            pkArchive1.Save();
            quoteControl1.Save();
            lineItemOptionsControl1.Save();
            m_oAppPrefs.Save();
            // Setting DialogResult closes the form when it is shown with ShowDialog.
            this.DialogResult = DialogResult.OK;
        }

        private System.Windows.Forms.Button butCancel;
        private System.Windows.Forms.Button butSave;
        private System.Windows.Forms.Panel pnlBottomButtons;
        private System.Windows.Forms.Panel panelMain;
        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tabPageGeneral;
        private System.Windows.Forms.TabPage tabPagePricing;
        private System.Windows.Forms.TabPage tabPageDefaultShipping;
        private GeneralControl generalControl1;
        private PriceControl priceControl1;
        private DefaultShippingControl defaultShippingControl1;
        private System.Windows.Forms.TabPage tabPagePKArchive;
        private PKArchive pkArchive1;
        private System.Windows.Forms.TabPage tabPageQuoting;
        private QuoteControl quoteControl1;
        private System.Windows.Forms.TabPage tabPageLineItemOptions;
        private LineItemOptionsControl lineItemOptionsControl1;

        private System.ComponentModel.Container components = null;
    }
}
