// MasterControlQoute.Initialize: the part of the line items control that the other pieces and MasterControl call: its
// constructor, the fields no piece declares, Initialize (MasterControl hands it the quote, application object,
// verification helper, programming points and the quote-open progress dialog; it keeps them in the fields the pieces
// read), and the few members MasterControl and the pieces call.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DorroTo.LineItemControl;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CustomUIFramework.Regions;
using ZALDETIA.HelperClasses;
using ZALDETIA.UpdatePK;
using ZALDETIA.CommonLibrary.PerformanceData;

namespace WeltaRia
{
    public partial class MasterControlQoute
    {
        private EditItemShared m_oEditItemShared;
        private QuoteVerificationHelper m_oQVH;
        private IASIProgressCallback4 m_oQuoteOpenProgressDialogCallback;
        private ZALDETIA.LocalDataAccess.clsDataAccess oLocalDataAccess;
        private Icon appIcon;
        private IRegionWrapper m_oCustomRegion;
        private ArrayList m_alCustomButtonNames;
        private List<Guid> m_oLineItemMastersAddedThisSession = new List<Guid>();
        private Guid m_gServiceLineID = Guid.Empty;
        private int m_iPreviousVendorID = 0;

        // Results of the background line validation (read after its wait box closes).
        private bool gcfSuccess;
        private string gcsErrorMessage = "";

        private bool bReOrderQuote;
        private bool bIsManufacturer;
        private bool bTwoStepUser;
        private bool bDealerCustomPriceVisible;
        private bool bCustomerCustomPriceVisible;
        private bool bShowCustomTotalDealerPrice;
        private bool bEditCustomTotalDealerPrice;
        private bool bEditCustomerPrice;
        private bool bEditCustomLIQuantity;
        private bool bLeadTimeVisible;
        private bool bPKVersionVisible;
        private bool bCommentVisible;
        private bool bCommentLock;
        private bool bShowDetailPage;
        private bool bExpandAllDetailPage;
        private bool m_bRefreshQuoteWhenSwitchView;
        private bool m_bConfigDrivenGlobalChanges;
        private bool m_bAlreadyPoppedConfigSelectAutomaticallyOnce;

        public MasterControlQoute()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Called by MasterControl once per quote, before the quote is displayed. Keeps what it is handed, reads the
        /// application's settings and the user's rights into the flags the pieces use, and creates the line item control
        /// (unless CallInitializeLineItemControl already did); with initLineItemControlInvisible the lines stay hidden until
        /// ShowLines.
        /// </summary>
        public void Initialize(clsQuotation Quote, ZALDETIA.ApplicationObject.clsApplicationObject AppObject, QuoteVerificationHelper QVA,
            AProgrammingPoints programmingPoints, bool initLineItemControlInvisible, IASIProgressCallback4 quoteOpenProgressDialog)
        {
            this.AppObject = AppObject;
            this.AppConfig = AppObject.AppConfig;
            this.userObject = AppObject.User;
            this.oDataAccess = AppObject.DataAccess;
            this.oLocalDataAccess = AppObject.LocalDataAccess;
            this.m_oProgrammingPoints = programmingPoints;
            this.m_oQVH = QVA;
            this.m_oQuoteOpenProgressDialogCallback = quoteOpenProgressDialog;
            this.m_oQuote = Quote;
            this.m_oEditItemShared = new ZALDETIA.UpdatePK.EditItemShared(AppObject, programmingPoints, this);

            this.appIcon = AppConfig.ApplicationIconActual;

            this.bIsManufacturer = userObject.Manufacturer;
            this.bTwoStepUser = userObject.ValidateSecurity("TwoStep");
            this.bReOrderQuote = userObject.ValidateSecurity("ReOrderQuote");
            this.bDealerCustomPriceVisible = AppConfig.DealerCustomPriceVisible;
            this.bCustomerCustomPriceVisible = true;
            this.bShowCustomTotalDealerPrice = AppConfig.ShowCustomTotalDealerPrice;
            this.bEditCustomerPrice = AppConfig.EditCustomerPrice;
            this.bLeadTimeVisible = AppConfig.LeadTimeVisible;
            this.bPKVersionVisible = AppConfig.PKVersionVisible;
            this.bCommentVisible = AppConfig.CommentVisible;
            this.bCommentLock = AppConfig.CommentLock;
            this.bShowDetailPage = AppConfig.ShowLineItemDetail;
            this.bDragNDropInside = AppConfig.DragNDropInside;
            this.bResetNumberAfterDelete = AppConfig.ResetNumberAfterDelete;

            if (this.lineItemMasterContainer == null)
            {
                CallInitializeLineItemControl();
            }
            this.lineItemMasterContainer.Visible = !initLineItemControlInvisible;
        }

        /// <summary>Shows the lines a quote opened with initLineItemControlInvisible kept hidden.</summary>
        public void ShowLines()
        {
            if (this.lineItemMasterContainer != null)
            {
                this.lineItemMasterContainer.Visible = true;
            }
        }

        /// <summary>The new-line hot key: adds a line with the user's default configurator, as the New Line request does.</summary>
        public void NewLineFromHotKey()
        {
            if (tsbtnNewLine.Enabled && !ReadOnly)
            {
                NewItem(false, false, userObject.ApplicationPreferences.DefaultConfiguratorChoice, out ConfigurationSessionPerformanceInfo launcherInfo);
                CloseQuoteOpenProgressDialog();
            }
        }

        /// <summary>Moves the focus off the line grid so a text edit still open in it is applied to the quote.</summary>
        public void ForceEditsToApply()
        {
            toolStripLineItems.Focus();
        }

        /// <summary>False (after telling the user which) when two visible lines share a number.</summary>
        public bool DuplicateMasterNumberValidation()
        {
            string dupes = "";
            if (m_oQuote != null && LineItemMasterHelper.CheckForDuplicateLineNumbers(ref dupes, Guid.Empty, -1, m_oQuote))
            {
                string message = dupes.Contains(",") ? CenterpointQuoteControlsResources.Strings.TheFollowingAreDuplicateLineNumbers
                                                     : CenterpointQuoteControlsResources.Strings.TheFollowingIsADuplicateLineNumber;
                MessageBox.Show(this, message + Environment.NewLine + dupes, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            return true;
        }

        /// <summary>Applies the quote's customer discount to every line (where the quote may still take it) and refreshes the totals.</summary>
        private void UpdatePricing()
        {
            if (PricingHelper.CanUpdateQuoteDiscount(fCustomerDiscount, m_oQuote, AppObject, bReOrderQuote))
            {
                foreach (clsLineItemMaster lineItemMaster in m_oQuote.LineItemMasters)
                {
                    CommonLibrary.Pricing.UpdatePricing(lineItemMaster, fCustomerDiscount, AppConfig.DiscountUserEnteredParts);
                }
            }
            UpdatePricingTotals();
        }

        private void SetupLineItemControl()
        {
            SetupLineItemControl(CheckForServiceAllowed(this.AppObject.LocalDataAccess.GetAllConfigurators(true, false)));
        }

        /// <summary>Puts the line items toolbar above the lines.</summary>
        private void InitializeLineItemToolstrip()
        {
            toolStripLineItems.Dock = DockStyle.Top;
            if (!this.Controls.Contains(toolStripLineItems))
            {
                this.Controls.Add(toolStripLineItems);
            }
            toolStripLineItems.SendToBack();
        }

        /// <summary>A row asked (after its event) for the quote to be redisplayed, or a display was deferred during an edit.</summary>
        private void LineItemContainer_PerformDeferredDisplayQuote(object sender, EventArgs e)
        {
            DisplayQuote(this.DeferredDisplayQuoteRequired ? this.DeferredOpenFromOrderHoldForm : m_bOpenFromOrderHoldForm);
        }

        /// <summary>A price button in a line's cell: the customer custom price opens the customer pricing form.</summary>
        private void LineItemContainer_LineItemButtonClick(CellInformationButtons buttonInformation)
        {
            if (buttonInformation.ButtonType != ButtonTypes.CustomerCustomPriceForm || m_oQuote == null)
            {
                return;
            }
            clsLineItemMaster lineItemMaster = m_oQuote.GetLineItemMaster(buttonInformation.LineItemMasterID);
            LineItemDisplayData data = wpfLineItemControl.LineItemContainer.LineItemCollection.FindLineItem(buttonInformation.LineItemID);
            if (lineItemMaster != null && data != null && data.LineItem != null)
            {
                EditCustomerCustomPricing(data.LineItem, lineItemMaster);
            }
        }

        /// <summary>The backorder icon of a line flips its backorder flag, down through its child lines.</summary>
        private void LineItemContainer_LineItemIconClick(IconInformation iconInformation)
        {
            if (iconInformation.IconType != IconTypes.Backorder || m_oQuote == null || ReadOnly)
            {
                return;
            }
            LineItemDisplayData data = wpfLineItemControl.LineItemContainer.LineItemCollection.FindLineItem(iconInformation.LineItemID);
            if (data != null && data.LineItem != null)
            {
                data.LineItem.Backordered = !data.LineItem.Backordered;
                FlipLineItemChildrenBackorderStatus(data.LineItem);
                QuoteSetDirty?.Invoke(false, m_oQuote);
                DisplayQuote(m_bOpenFromOrderHoldForm);
            }
        }

        /// <summary>Lines dragged onto another line: their masters move in front of it and the lines are renumbered.</summary>
        private void LineItemContainer_LineItemDragIn(LineItemDisplayDataList selectedLineItemDisplayDataItems, clsLineItemMaster targetLineItemMaster,
            ProcessDropEventArgs<LineItemDisplayDataList> e)
        {
            if (!bDragNDropInside || ReadOnly || m_oQuote == null || targetLineItemMaster == null)
            {
                return;
            }
            List<clsLineItemMaster> moved = selectedLineItemDisplayDataItems.Select(d => d.LineItemMaster)
                .Where(lim => lim != null && lim != targetLineItemMaster).Distinct().ToList();
            if (moved.Count == 0)
            {
                return;
            }
            foreach (clsLineItemMaster lim in moved)
            {
                m_oQuote.LineItemMasters.Remove(lim);
            }
            m_oQuote.LineItemMasters.InsertRange(m_oQuote.LineItemMasters.IndexOf(targetLineItemMaster), moved);
            m_oQuote.ResetLineItemMasterNumber();
            QuoteSetDirty?.Invoke(true, m_oQuote);
            DisplayQuote(m_bOpenFromOrderHoldForm);
        }
    }
}
