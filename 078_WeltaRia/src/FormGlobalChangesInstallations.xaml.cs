/*
 * Shows a dialog for applying one set of installation charges to many line items of a quote at
 * once. The constructor fills the list view with candidate lines from the quote. It then hosts a
 * LineLevelInstallationsControl bound to a fresh, empty ChargeList and a dummy line item, and
 * keeps that control disabled until at least one line is selected. OK records the selected line
 * IDs and closes the window with a true DialogResult. Remove All does the same after a Yes
 * confirmation and also sets RemoveAll. The caller reads SelectedLI, Charges, RemoveAll and the
 * two modified flags after the dialog closes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.ApplicationObject;
using WeltaRia.CenterpointQuoteControlsResources;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GlobalChanges;
using ZALDETIA.GeneralUI;
using Strings = WeltaRia.CenterpointQuoteControlsResources.Strings;

namespace WeltaRia
{
    /// <summary>
    /// Interaction logic for FormGlobalChangesInstallations.xaml
    /// </summary>
    public partial class FormGlobalChangesInstallations : WPFWindowWrapper
    {
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Global_Changes/Introduction20.htm";

        /// <summary>
        /// Created empty in the constructor and passed to the hosted control's Initialize; Charges
        /// exposes this same instance to the caller.
        /// </summary>
        private ChargeList m_oCL;
        /// <summary>
        /// Dummy line item from CreateDummyLineItemForGlobalChangesInstallation; the hosted control
        /// is initialized with it instead of any real line from the quote.
        /// </summary>
        private clsLineItem m_oLI;
        private clsQuotation m_oQuote;
        private clsApplicationObject m_oAppObject;
        private LineLevelInstallationsControl m_oLineLevelInstallationsControl;

        /// <summary>
        /// IDs (liID) of the chosen lines, filled only by a successful OK or a confirmed Remove
        /// All; empty until then.
        /// </summary>
        private List<Guid> m_alLineItems;
        /// <summary>
        /// Set only after a confirmed Remove All; otherwise stays false.
        /// </summary>
        private bool m_bRemoveAll;

        /// <summary>
        /// This form's own modified flags; the public getters below OR each one with the matching
        /// flag of the hosted control.
        /// </summary>
        private bool m_bInvoiceableChargesModified = false;
        private bool m_bNonInvoiceableChargesModified = false;

        public FormGlobalChangesInstallations(clsApplicationObject appObject, System.Drawing.Icon appIcon, clsQuotation quote)
        {
            InitializeComponent();

            this.HelpFileName = HELP_FILE_NAME;
            this.HelpFileTopic = HELP_FILE_TOPIC;

            this.SetIconFromWinFormsIcon(appIcon);

            m_oAppObject = appObject;
            m_oQuote = quote;

            m_oCL = new ChargeList();
            
            m_oLI = LineLevelInstallationsControl.CreateDummyLineItemForGlobalChangesInstallation(quote);
            m_alLineItems = new List<Guid>();
            // Must run after InitializeComponent because it fills lvLineItems; it does not use the
            // hosted control, which is created afterwards.
            InitializeLineNumbers();

            m_oLineLevelInstallationsControl = new LineLevelInstallationsControl();

            // Starts disabled to match the empty initial selection; lvLineItems_SelectionChanged
            // enables it once a line is selected.
            m_oLineLevelInstallationsControl.IsEnabled = false;
            // NaN is WPF's Auto size, so the control sizes itself within the dock panel instead of
            // taking a fixed size.
            m_oLineLevelInstallationsControl.Height = double.NaN;
            m_oLineLevelInstallationsControl.Width = double.NaN;
            m_oLineLevelInstallationsControl.Margin = new Thickness(3, 3, 5, 3);
            m_oLineLevelInstallationsControl.Initialize(appObject, m_oCL, m_oLI, m_oQuote, false, this, false, false);

            dpMain.LastChildFill = true;
            // With LastChildFill set, this control, added as the last child, takes all the space
            // left in dpMain.
            dpMain.Children.Add(m_oLineLevelInstallationsControl);
            this.Title = string.Format(Strings.GlobalChangesInstallationTitle, m_oAppObject.AppConfig.InstallationChargeLabel.ToTitleCase());

            ApplyStyle();
        }

        public List<Guid> SelectedLI
        {
            get { return m_alLineItems; }
        }

        public ChargeList Charges
        {
            get { return m_oCL; }
        }

        public bool RemoveAll
        {
            get { return m_bRemoveAll; }
        }

        /// <summary>
        /// True if either this form's flag or the hosted control's flag is set; the setter changes
        /// only this form's flag, so setting false cannot clear a change the control reports.
        /// </summary>
        public bool InvoiceableChargesModified
        {
            get { return m_bInvoiceableChargesModified || m_oLineLevelInstallationsControl.InvoiceableChargesModified; }
            set { m_bInvoiceableChargesModified = value; }
        }

        /// <summary>
        /// Same OR rule as InvoiceableChargesModified, applied to the non-invoiceable flags.
        /// </summary>
        public bool NonInvoiceableChargesModified
        {
            get { return m_bNonInvoiceableChargesModified || m_oLineLevelInstallationsControl.NonInvoiceableChargesModified; }
            set { m_bNonInvoiceableChargesModified = value; }
        }

        private void InitializeLineNumbers()
        {
            var lines = LineLevelInstallationsControl.GetCandidateLinesForGlobalChangesInstallation(m_oQuote, m_oAppObject.AppConfig);

            foreach (var (oLM, oLI) in lines)
            {
                LineItem item = new LineItem();
                item.limID = oLM.LineItemMasterID;
                item.limNumber = oLM.NumberForDisplay;
                item.liID = oLI.LineItemID;
                item.liNumber = oLI.Number;
                // Newlines and tabs become spaces so a multi-line description fits on one row; for
                // example "Pump\r\nBase" becomes "Pump  Base" with two spaces.
                item.liDescription = oLI.Description.Replace('\n', ' ').Replace('\r', ' ').Replace('\t', ' ');
                lvLineItems.Items.Add(item);
            }
        }

        private void ApplyStyle()
        {
            var styleDictionary = InstallationChargeStyleDictionary.GetOrCreate(m_oAppObject);

            btnOK.Style = styleDictionary["BaseButton"];
            btnCancel.Style = styleDictionary["BaseButton"];

            btnCheckAll.Style = styleDictionary["BaseButton"];
            btnUncheckAll.Style = styleDictionary["BaseButton"];
            btnRemoveAll.Style = styleDictionary["BaseButton"];

            lvLineItems.Style = styleDictionary["BaseListView"];
            lvLineItems.ItemContainerStyle = styleDictionary["BaseListViewItem"];

            gbLineItems.Style = styleDictionary["BaseGroupBox"];
        }

        /// <summary>
        /// Rebuilds m_alLineItems from the current selection, so an earlier attempt leaves no stale
        /// IDs; with nothing selected it shows a prompt and leaves the dialog open.
        /// </summary>
        private void btnOK_Click(object sender, RoutedEventArgs e)
        {
            // Make sure user select at least one line item
            //
            m_alLineItems.Clear();
            if (lvLineItems.SelectedItems.Count > 0) 
            {
                for (int i = 0; i < lvLineItems.SelectedItems.Count; i++)
                {
                    LineItem oLI = new LineItem();
                    // SelectedItems holds the LineItem objects added by InitializeLineNumbers, so
                    // the cast succeeds and liID is the line item's ID.
                    oLI = (LineItem)lvLineItems.SelectedItems[i];
                    m_alLineItems.Add(oLI.liID);
                }
                // Setting DialogResult closes the window and makes ShowDialog return true.
                this.DialogResult = true;
            }
            else
            {
                ZALDETIABox.Show(
                    string.Format(Strings.PleaseSelectTheLineItemsToApplyTheInstallationChargesTo,
                    m_oAppObject.AppConfig.InstallationChargeLabel.ToLower()),
                    m_oAppObject.AppConfig.InstallationChargeLabel.ToTitleCase());
            }
        }

        private void btnCheckAll_Click(object sender, RoutedEventArgs e)
        {
            lvLineItems.SelectAll();
        }

        private void btnUncheckAll_Click(object sender, RoutedEventArgs e)
        {
            // Clearing the selection raises SelectionChanged, which disables the charges control.
            lvLineItems.SelectedIndex = -1;
        }

        private void lvLineItems_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // SelectedIndex is -1 when nothing is selected, so the charges control can be used
            // only while at least one line is picked.
            m_oLineLevelInstallationsControl.IsEnabled = lvLineItems.SelectedIndex >= 0;
        }

        private void btnRemoveAll_Click(object sender, RoutedEventArgs e)
        {// Make sure user select at least one line item
            //
            if (lvLineItems.SelectedItems.Count > 0)
            {
                // Only a Yes answer goes on; No leaves the dialog open with nothing recorded.
                if (ZALDETIABox.Show(
                    string.Format(Strings.AreYouSureYouWantToRemoveAllInstallationChargesFromTheSelectedLines,
                    m_oAppObject.AppConfig.InstallationChargeLabel.ToLower()),
                    m_oAppObject.AppConfig.InstallationChargeLabel.ToTitleCase(),
                    System.Windows.Forms.MessageBoxButtons.YesNo) == System.Windows.Forms.DialogResult.Yes)
                {
                    for (int i = 0; i < lvLineItems.SelectedItems.Count; i++)
                    {
                        LineItem oLI = new LineItem();
                        oLI = (LineItem)lvLineItems.SelectedItems[i];
                        m_alLineItems.Add(oLI.liID);
                    }
                    // RemoveAll is set before DialogResult closes the window, so the caller sees
                    // it as soon as ShowDialog returns.
                    this.m_bRemoveAll = true;
                    this.DialogResult = true;
                }
            }
            else
            {
                ZALDETIABox.Show(Strings.PleaseSelectTheLineItemsToRemoveAllChargesFrom,
                    m_oAppObject.AppConfig.InstallationChargeLabel.ToTitleCase());
            }

        }
    }
}
