/*
 * Lists the customer promotions from a CustomerPricingOutput in a tree on a configurator tab, and
 * shows a busy text while no output is available. SetCustomerPricingOutput is the only method that
 * changes what is shown. A null output switches to the loading state. Any other output rebuilds
 * the tree from its promotions and tiered promotions and then hides the busy text. Refresh does
 * nothing, so the tab changes only when a caller supplies output.
 */
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Threading;
using System.Runtime.CompilerServices;
using WeltaRia.BusinessLogic;
using ZALDETIA.CommonLibrary.ConfiguratorAndEditor;
using ZALDETIA.CommonLibrary;
using WeltaRia.UI;
using WeltaRia.Data;
using WeltaRia.DECGraphic.DecGraphicResources;
 
namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for TabPromotions.xaml
    /// </summary>
    public partial class TabPromotions : System.Windows.Controls.UserControl, IUXConfiguratorTab
    {
        #region Public Properties

        public AWindowGroup WindowGroup { get; set; }        
        public IAppDataAccess AppDataAccess { get; set; }
        
        #region IToExtend Members
        #endregion
   
      #endregion

        #region Private Fields

            /// <summary>
            /// The last output passed in; null while a calculation is pending.
            /// </summary>
            private CustomerPricingOutput m_oOutput;

      #endregion

        #region Constructor
        /// <summary>
        /// constructor
        /// </summary>
        /// <param name="WindowGroup">window group</param>
      public TabPromotions(AWindowGroup WindowGroup, IAppDataAccess AppDataAccess)
        {
            InitializeComponent();
            this.WindowGroup = WindowGroup;
            this.AppDataAccess = AppDataAccess;
        }

      #endregion

      #region IUxConfiguratorTab implementation

      public void Destroy()
      {  }


      public void Refresh()
      {

      }

      internal void SetCustomerPricingOutput(CustomerPricingOutput output)
      {
         m_oOutput = output;

         // Null means pricing is being recalculated: the old tree is kept but hidden behind tbBusy
         // until new output arrives.
         if (output == null)
         {
            BeforeBeginBackgroundThreadCalculation();
            return;
         }

         UpdatePricingInUI (m_oOutput, m_oOutput.PricingValid);
      }

      #endregion


      public void SetStyles(ResourceDictionary Styles)
      {

      }

      public void ClearStyles()
      {
      }


      #region Pricing Management

        /// <summary>
        /// Runs on the UI thread, as SetLoadingStateFromUIThread requires.
        /// </summary>
        void BeforeBeginBackgroundThreadCalculation()
        {
         SetLoadingStateFromUIThread(true);
      }

      /// <summary>
      /// Responsible for updating the "busy" state of the UI per the background
      /// thread price calculation status. Call only from the UI thread. Call
      /// BeginInvoke on the dispatcher if you are calling from another thread.
      /// </summary>
      void SetLoadingStateFromUIThread(bool loading)
      {
         // The tree and the busy text are never visible together; exactly one of them is shown.
         treeViewPromotions.Visibility = loading == false ? Visibility.Visible : Visibility.Collapsed;
         tbBusy.Visibility = loading == true ? Visibility.Visible : Visibility.Collapsed;
      }

        /// <summary>
        /// Updates UI to pricing information
        /// </summary>
        private void UpdatePricingInUI(CustomerPricingOutput pricingOutput, bool PricingValid)
        {
         // Cleared first so the tree holds only this output's entries, with plain promotions
         // listed before tiered ones.
         treeViewPromotions.BaseTreeViewControl.Items.Clear();

         foreach (AppliedCustomerPromotion appliedPromotion in pricingOutput.Promotions)
         {
            TreeViewItem treePromotion = new TreeViewItem();
            treePromotion.Header = appliedPromotion.Description;
            // An end date equal to the small-datetime maximum counts as open-ended and shows only
            // the description; any other date is added in short date form.
            if (appliedPromotion.EndDate != DateTimeExtensions.MaxValueForSmallDateTime(appliedPromotion.EndDate))
               treePromotion.Header = string.Format(WeltaRia.DECGraphic.DecGraphicResources.Strings.PromotionUntil,
                                                    appliedPromotion.Description,
                                                    appliedPromotion.EndDate.ToShortDateString());

            treeViewPromotions.BaseTreeViewControl.Items.Add (treePromotion);
         }

         foreach(CustomerPriceItem appliedPromotion in pricingOutput.TieredPromotions)
         {
            TreeViewItem treePromotion = new TreeViewItem();
            treePromotion.Header = appliedPromotion.Description;
            // Tiered promotions follow the same end-date rule as the plain promotions above.
            if (appliedPromotion.EndDate != DateTimeExtensions.MaxValueForSmallDateTime(appliedPromotion.EndDate))
               treePromotion.Header = string.Format(WeltaRia.DECGraphic.DecGraphicResources.Strings.PromotionUntil,
                                                    appliedPromotion.Description,
                                                    appliedPromotion.EndDate.ToShortDateString());

            treeViewPromotions.BaseTreeViewControl.Items.Add(treePromotion);
         }

         // Shows the rebuilt tree only after it is fully filled, leaving the loading state that a
         // null output started.
         SetLoadingStateFromUIThread (false);
      }

      #endregion
   }
}
