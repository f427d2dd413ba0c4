/*
 * Shows a customer price breakdown as a tree, with a total price line below it, and computes the
 * prices off the UI thread with a BackgroundWorker. A host calls Initialize first and then
 * BeginLoadCustomerPricing. The worker's DoWork runs the business-logic pricing call, and every UI
 * change it needs goes through methods that switch to the UI thread with Invoke when they are
 * called from the worker. A load request that arrives while a load is running is either dropped
 * or, with cancelCurrent, becomes a cancel plus a flagged restart, which RunWorkerCompleted then
 * carries out. While a load runs, the busy label takes the place of the tree.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using WeltaRia.DECGraphic.DecGraphicResources;
using WeltaRia.BusinessLogic;

namespace WeltaRia.DECGraphic
{
    using Node = WeltaRia.BusinessLogic.Node;
    public partial class CustomerPriceControl : UserControl
    {
        private DecGraphicConfiguration m_oDECConfiguration;
        private ConfiguratorAppObject m_oConfigApp;

        /// <summary>
        /// Holds the result of SmartClone from Initialize, or a new empty quotation. The pricing
        /// run reads this object, not the quote the caller passed in.
        /// </summary>
        private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote;

        /// <summary>
        /// Set when a running load is cancelled, so that RunWorkerCompleted starts a new load
        /// instead of ending the busy state. It is cleared again just before that restart.
        /// </summary>
        private bool m_bIsLoadCustomerPricingRestartRequired = false;

        public CustomerPriceControl()
        {
            this.InitializeComponent();
        }

        private bool ForCombinedProductSelectionAndDEC { get; set; }

        private DecGraphicConfiguration DECConfiguration
        {
            get { return m_oDECConfiguration; }
            set { m_oDECConfiguration = value; }
        }

        private ConfiguratorAppObject ConfigApp
        {
            get { return m_oConfigApp; }
            set { m_oConfigApp = value; }
        }

        private ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote
        {
            get { return m_oQuote; }
            set { m_oQuote = value; }
        }

        public bool IsLoadCustomerPricingRestartRequired
        {
            get { return m_bIsLoadCustomerPricingRestartRequired; }
            private set { m_bIsLoadCustomerPricingRestartRequired = value; }
        }

        private bool ShowPromotionSavings { get; set; }

        #region Public Interfaces

        /// <summary>
        /// Must run before any load, because the worker reads DECConfiguration, Quote and
        /// ConfigApp. decConfiguration is dereferenced for AppConfig, so a null argument throws
        /// here. A null quote is replaced with a new empty quotation.
        /// </summary>
        public void Initialize(DecGraphicConfiguration decConfiguration, ConfiguratorAppObject configApp, ZALDETIA.CommonLibrary.Quotation.clsQuotation quote, bool forCombinedProductSelectionAndDEC)
        {
            this.DECConfiguration = decConfiguration;
            this.ConfigApp = configApp;

            if (quote != null)
            {
                this.Quote = quote.SmartClone(false, false);
            }
            else
            {
                this.Quote = new ZALDETIA.CommonLibrary.Quotation.clsQuotation();
            }

            this.ForCombinedProductSelectionAndDEC = forCombinedProductSelectionAndDEC;
            // Read once here, so a later change to this app config setting has no effect on the
            // control until Initialize runs again.
            this.ShowPromotionSavings = decConfiguration.AppConfig.ShowPromotionalCustomerPricing;
        }

        /// <summary>
        /// If no load is running, one starts at once. If one is running, cancelCurrent true
        /// requests cancellation and queues a restart, while false leaves the running load alone
        /// and drops this request.
        /// </summary>
        public void BeginLoadCustomerPricing(bool cancelCurrent)
        {
            this._LoadCustomerPricing(cancelCurrent);
        }

        #endregion

        #region Delegates

        protected delegate void SetLoadingStateDelegate(bool loading);

        protected delegate void UpdateTotalPriceDelegate(double totalPrice, double totalSavings, DateTime promotionEndDate);

        protected delegate void ClearTotalPriceDelegate();

        protected delegate void PopulateTreeViewDelegate(IEnumerable<TreeNode> node);

        protected delegate void SetInvalidPriceMessageDelegate(string message);

        #endregion

        /// <summary>
        /// Called from the worker thread at the start of a load and from RunWorkerCompleted at the
        /// end, so it can run on either thread. Invoke blocks the caller until the UI thread has
        /// applied the state.
        /// </summary>
        protected void SetLoadingState(bool loading)
        {
            if (this.treeViewPriceMods.InvokeRequired)
            {
                this.Invoke(new SetLoadingStateDelegate(this.SetLoadingStateFromUIThread), loading);
                return;
            }
            else
            {
                this.SetLoadingStateFromUIThread(loading);
            }
        }

        private void SetLoadingStateFromUIThread(bool loading)
        {
            // Hiding the tree and turning off its scrolling while the busy label shows keeps old
            // nodes from being seen or scrolled during a reload.
            this.treeViewPriceMods.Visible = !loading;
            this.lblBusy.Visible = loading;
            this.treeViewPriceMods.Scrollable = !loading;
        }

        /// <summary>
        /// Replaces all tree nodes with the given ones. The nodes are built on the worker thread
        /// and attached to the tree only here, on the UI thread.
        /// </summary>
        protected void PopulateTreeView(IEnumerable<TreeNode> nodes)
        {
            if (this.treeViewPriceMods.InvokeRequired)
            {
                PopulateTreeViewDelegate d = (PopulateTreeViewDelegate)this.PopulateTreeView;
                this.Invoke(d, new object[] { nodes });
            }
            else
            {
                this.treeViewPriceMods.Nodes.Clear();
                foreach (TreeNode node in nodes)
                {
                    this.treeViewPriceMods.Nodes.Add(node);
                }
            }
        }

        /// <summary>
        /// Writes the total in the current culture's currency format; for example, 1234.5 becomes
        /// "$1,234.50" under en-US. The savings label is set only when promotion savings are
        /// enabled and totalSavings is above zero. Otherwise it keeps its old text, which
        /// ClearTotalPrice empties before each load when savings are shown.
        /// </summary>
        protected void UpdateTotalPrice(double totalPrice, double totalSavings, DateTime promotionEndDate)
        {
            if (this.labelListPriceDisplay.InvokeRequired)
            {
                UpdateTotalPriceDelegate d = (UpdateTotalPriceDelegate)this.UpdateTotalPrice;
                this.Invoke(d, new object[] { totalPrice, totalSavings, promotionEndDate });
            }
            else
            {
                this.labelListPriceDisplay.Text = totalPrice.ToString("c");
                if (this.ShowPromotionSavings == true && totalSavings > 0)
                {
                    var savingsText = " (" + Strings.Save + " " + totalSavings.ToString("c");
                    // MinValue and MaxValue both mean there is no end date, so the Until part is
                    // left out. For example, savings of 50 with MaxValue give " (" + Save + "
                    // $50.00)" under en-US.
                    if (promotionEndDate != DateTime.MinValue && promotionEndDate != DateTime.MaxValue)
                    {
                        savingsText += " " + Strings.Until + " " + promotionEndDate.ToShortDateString();
                    }
                    savingsText += ")";
                    this.lblListPriceSavings.Text = savingsText;
                    // The savings text is shown in bold, using a font built from the label's
                    // current font.
                    var boldFont = new Font(this.lblListPriceSavings.Font, FontStyle.Bold);
                    this.lblListPriceSavings.Font = boldFont;
                }
            }
        }

        /// <summary>
        /// Runs at the start of each load, so an old total is not left showing beside the busy
        /// label.
        /// </summary>
        protected void ClearTotalPrice()
        {
            if (this.labelListPriceDisplay.InvokeRequired)
            {
                ClearTotalPriceDelegate d = (ClearTotalPriceDelegate)this.ClearTotalPrice;
                this.Invoke(d);
            }
            else
            {
                this.labelListPriceDisplay.Text = string.Empty;
                if (this.ShowPromotionSavings == true)
                {
                    this.lblListPriceSavings.Text = string.Empty;
                }
            }
        }

        /// <summary>
        /// Puts the configured invalid-price text in the price label in place of a currency amount.
        /// </summary>
        protected void SetInvalidPriceMessage(string message)
        {
            if (this.labelListPriceDisplay.InvokeRequired)
            {
                SetInvalidPriceMessageDelegate d = (SetInvalidPriceMessageDelegate)this.SetInvalidPriceMessage;
                this.Invoke(d, new object[] { message });
            }
            else
            {
                this.labelListPriceDisplay.Text = message;
            }
        }

        /// <summary>
        /// Runs from RunWorkerCompleted. The flag is cleared first, so the restarted load ends
        /// normally unless it is cancelled again. Passing false means the restart never cancels
        /// anything itself.
        /// </summary>
        protected void RestartLoadCustomerPricing()
        {
            this.IsLoadCustomerPricingRestartRequired = false;
            this.BeginLoadCustomerPricing(false);
        }

        #region Private Helper Functions

        private void _InitializeUI()
        {
            this.lblBusy.Visible = false;
        }

        #endregion

        #region Load

        /// <summary>
        /// The IsBusy check is needed because RunWorkerAsync throws InvalidOperationException while
        /// the worker is still running.
        /// </summary>
        private void _LoadCustomerPricing(bool cancelCurrent)
        {
            if (!this.bwLoadCustomerPricing.IsBusy)
            {
                this.bwLoadCustomerPricing.RunWorkerAsync();
            }
            else if (cancelCurrent)
            {
                this.IsLoadCustomerPricingRestartRequired = true;
                this.bwLoadCustomerPricing.CancelAsync();
            }
        }

        /// <summary>
        /// Runs on the worker thread through DoWork. The worker object is passed to the pricing
        /// call so that the call can see a CancelAsync request. Only when the call returns true is
        /// the UI filled in; when it returns false, the price stays cleared and the busy label
        /// stays up until the completion handler runs.
        /// </summary>
        private void _LoadCustomerPricingThread()
        {
            this.SetLoadingState(true);
            this.ClearTotalPrice();

            CustomerPricingOutput pricingOutput;
            bool completed = BusinessLogicDEC.ThreadedCustomerPricingLogic(
                        this.bwLoadCustomerPricing,
                        this.Quote,
                        this.DECConfiguration.WindowGroup,
                        false,
                        this.DECConfiguration.NoClientStockUnits,
                        this.DECConfiguration.ApplicationObject,
                        this.DECConfiguration.ProgrammingPoints,
                        false,
                        this.m_oConfigApp,
                        out pricingOutput);

            if (completed)
            {
                this._UpdatePricingUI(pricingOutput);
            }
        }

        /// <summary>
        /// Converts the nodes before checking validity. When pricing is invalid, the output's node
        /// list is emptied and the resulting empty list is shown, which clears the tree, and the
        /// configured invalid-price message takes the place of the total.
        /// </summary>
        private void _UpdatePricingUI(CustomerPricingOutput pricingOutput)
        {
            IEnumerable<TreeNode> nodes = this.ConvertToUIControls(pricingOutput.Nodes);

            if (pricingOutput.PricingValid == true)
            {
                this.PopulateTreeView(nodes);
                this.UpdateTotalPrice(pricingOutput.TotalPrice, pricingOutput.TotalSavings, pricingOutput.PromotionEndDate);
            }
            else
            {
                pricingOutput.Nodes.Clear();
                this.PopulateTreeView(this.ConvertToUIControls(pricingOutput.Nodes));
                this.SetInvalidPriceMessage(this.DECConfiguration.AppConfig.InvalidCustomerPriceMessage);
            }
        }

        /// <summary>
        /// Converts a list of nodes to a list of tree view nodes that can be used to populate the UI.
        /// </summary>
        /// <param name="nodes">The list of models to be converted.</param>
        /// <returns>A list of tree view nodes.</returns>
        private List<TreeNode> ConvertToUIControls(List<MainTreeNode> nodes)
        {
            // Calls itself once for each level of the tree, so the TreeNodes have the same shape
            // as the input nodes. An empty list gives an empty result.
            List<TreeNode> toReturn = new List<TreeNode>();

            foreach (MainTreeNode node in nodes)
            {
                TreeNode imageNode = new TreeNode()
                {
                    Text = ((Node)node).Text,
                    Name = node.Name,
                };

                List<TreeNode> childUINodes = this.ConvertToUIControls(node.Nodes);
                foreach (TreeNode n in childUINodes)
                {
                    imageNode.Nodes.Add(n);
                }

                toReturn.Add(imageNode);
            }

            return toReturn;
        }


        #endregion

        #region Events

        private void CustomerPriceControl_Load(object sender, EventArgs e)
        {
            this._InitializeUI();
        }


        #region Background Workers

        #region Customer Pricing
        private void bwLoadCustomerPricing_DoWork(object sender, DoWorkEventArgs e)
        {
            this._LoadCustomerPricingThread();
        }

        /// <summary>
        /// The BackgroundWorker is no longer busy when this event is raised, so
        /// RestartLoadCustomerPricing can start a new run from here. In that case the busy state
        /// stays on and carries over into the new run.
        /// </summary>
        private void bwLoadCustomerPricing_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            if (this.IsLoadCustomerPricingRestartRequired == true)
            {
                this.RestartLoadCustomerPricing();
            }
            else
            {
                this.SetLoadingState(false);
            }
        }

        #endregion

        #endregion

        #endregion

        #region UI Properties

        /// <summary>
        /// The caption shown before the price amount in the flow panel.
        /// </summary>
        public string CustomerPricingLabelText
        {
            get { return this.labelListPrice.Text; }
            set { this.labelListPrice.Text = value; }
        }

        #endregion
    }
}
