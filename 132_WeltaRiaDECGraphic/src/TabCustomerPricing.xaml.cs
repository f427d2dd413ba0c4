/*
 * Displays the customer price of the current configuration as a total label, a two-level tree of
 * price modifiers and an optional promotion line. Content is pushed in from outside through
 * SetCustomerPricingOutput. A null output switches to the busy indicator, as while a calculation
 * is running. A non-null one rebuilds the tree and labels and hides the indicator. Refresh and
 * Destroy do nothing, so the tab only changes when that method is called.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic;
using WeltaRia.DECGraphic.DecGraphicResources;
using WeltaRia.Data;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for TabCustomerPricing.xaml
    /// </summary>
    public partial class TabCustomerPricing : UserControl, IUXConfiguratorTab
    {
        #region Members
        /// <summary>
        /// Copied once from the app config in the constructor; later config changes do not reach
        /// the label.
        /// </summary>
        private String m_sCustomerPricingLabelText;
        private CustomerPricingOutput m_oOutput;
        private ParadigmPlusAppConfig m_oConfiguratorConfiguration;
        #endregion

        #region Properties
        public AWindowGroup WindowGroup { get; set; }

        public Data.IAppDataAccess AppDataAccess { get; set; }

        /// <summary>
        /// Setting this property stores the output without touching the UI, unlike
        /// SetCustomerPricingOutput.
        /// </summary>
        internal CustomerPricingOutput PricingOutput
        {
            get
            {
                return m_oOutput;
            }
            set
            {
                m_oOutput = value;
            }
        }
        #endregion

        #region Methods
        #region IUXConfiguratorTab Members
        public void Destroy()
        {
        }

        public void Refresh()
        {
        }
        #endregion

        internal void SetCustomerPricingOutput(CustomerPricingOutput output)
        {
            m_oOutput = output;
            if (m_oOutput == null)
            {
                BeforeBeginBackgroundThreadCalculation();
            }
            else
            {
                UpdatePricingInUI(m_oOutput, m_oOutput.PricingValid);
            }
        }

        public void SetStyles(ResourceDictionary Styles)
        {
            //No Styles to be changed.
        }

        /// <summary>
        /// Clears all set custom styles.
        /// </summary>
        public void ClearStyles()
        {
            //No Styles to be changed.
        }

        #endregion

        #region Constructors
        public TabCustomerPricing(AWindowGroup WindowGroup, IAppDataAccess AppDataAccess, ParadigmPlusAppConfig ConfiguratorConfiguration)
        {
            this.InitializeComponent();
            this.WindowGroup = WindowGroup;
            this.AppDataAccess = AppDataAccess;
            m_oConfiguratorConfiguration = ConfiguratorConfiguration;
            // The config is dereferenced here, so a null config throws at construction.
            m_sCustomerPricingLabelText = ConfiguratorConfiguration.CustomerPricingLabelText;
        }
        #endregion

        #region Event Handlers
        private void BeforeBeginBackgroundThreadCalculation()
        {
            SetLoadingStateFromUIThread(true);
            tbTotalPrice.Text = m_sCustomerPricingLabelText;
            tbPromotionInfo.Text = string.Empty;
        }

        /// <summary>
        /// The tree and the busy indicator are always opposite: one is Visible, the other
        /// Collapsed.
        /// </summary>
        void SetLoadingStateFromUIThread(bool loading)
        {
            treeViewPriceMods.Visibility = loading ? Visibility.Collapsed : Visibility.Visible;
            tbBusy.Visibility = loading ? Visibility.Visible : Visibility.Collapsed;
        }
        #endregion

        #region Private Methods
        private void UpdatePricingInUI(CustomerPricingOutput pricingOutput, bool PricingValid)
        {
            // Clearing first keeps repeated calls from stacking old modifiers under the new ones.
            treeViewPriceMods.BaseTreeViewControl.Items.Clear();

            tbPromotionInfo.Text = string.Empty;
            // Only two levels are shown; nodes below a subnode are not added.
            foreach (MainTreeNode node in pricingOutput.Nodes)
            {
                TreeViewItem item = new TreeViewItem { Header = node.Text };

                foreach (MainTreeNode subnode in node.Nodes)
                {
                    TreeViewItem subitem = new TreeViewItem { Header = subnode.Text };
                    item.Items.Add(subitem);
                }

                treeViewPriceMods.BaseTreeViewControl.Items.Add(item);
            }

            // Example: label text "Price" and a valid total of 1234.5 give "Price  $1,234.50"
            // under an en-US culture, since "c" formats with the current culture.
            string label = m_sCustomerPricingLabelText + "  ";
            if (PricingValid)
            {
                label += pricingOutput.TotalPrice.ToString("c");
                //Display promotion info if any
                if (pricingOutput.Promotions != null && pricingOutput.Promotions.Count > 0 && pricingOutput.TotalSavings > 0)
                {
                    string promotionSavings = string.Format(Strings.PromotionSaving, pricingOutput.TotalSavings.ToString("c"));
                    // When the end date equals what MaxValueForSmallDateTime returns for it, the
                    // message without an end date is kept.
                    if (pricingOutput.PromotionEndDate != DateTimeExtensions.MaxValueForSmallDateTime(pricingOutput.PromotionEndDate))
                    {
                        promotionSavings = string.Format(Strings.PromotionSavingUntil, pricingOutput.TotalSavings.ToString("c"), pricingOutput.PromotionEndDate.ToShortDateString());
                    }
                    tbPromotionInfo.Text = promotionSavings;
                }
            }
            else
            {
                // An invalid price shows the configured message instead of an amount, and no
                // promotion text.
                label += m_oConfiguratorConfiguration.InvalidCustomerPriceMessage;
            }
            tbTotalPrice.Text = label;

            SetLoadingStateFromUIThread(false);
        }

        private void tbTotalPrice_ToolTipOpening(object sender, ToolTipEventArgs e)
        {
            TextBlock txtBlock = (TextBlock)sender;
            UIHelper.TextBlock_ToolTipOpening(txtBlock, e);
        }
        #endregion
    }
}
