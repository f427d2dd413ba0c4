/*
 * Shows a total price and a tree of pricing modifiers, filled from one of two sources. UpdatePrice
 * computes a list price through BusinessLogicDEC, which calls back into
 * LoadPriceModsDisplayProcessing and AddCommonToList to add modifier nodes under _priceModInfo and
 * add to the running total. SetCustomerPricingOutput instead copies an already computed customer
 * pricing result into the same kind of tree, or shows a loading state when given null. Each
 * rebuild first records the expanded and selected node names from the old view model, builds a new
 * one and reapplies those names to it. A one-time flag shared by both sources decides the price
 * label and whether modifier security is read.
 */
using WeltaRia.BusinessLogic;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows;
using System.Windows.Controls;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using WeltaRia.DECGraphic.DecGraphicResources;
using ZALDETIA.User;

namespace WeltaRia.DECGraphic.Steps.Pricing
{
    /// <summary>
    /// Interaction logic for StepsPricingControl.xaml
    /// </summary>
    public partial class StepsPricingControl : UserControl
    {
        #region Private Members

        /// <summary>
        /// Root of the display tree being built. Each update replaces it, and the callbacks append
        /// to its ChildMods, so it must be assigned before pricing is computed.
        /// </summary>
        private StepsPriceModDisplayInfo _priceModInfo = null;
        /// <summary>
        /// When true, modifiers whose Visible flag is false are listed too. It is set only by the
        /// first UpdatePrice call and only when a user is present.
        /// </summary>
        private bool _viewAllModifiers = false;
        /// <summary>
        /// The view model bound as DataContext. The previous instance is read for expanded and
        /// selected state before it is replaced.
        /// </summary>
        private StepsPricingViewModel _rootPricing;
        private CustomerPricingOutput _customerPricingOutput;
        /// <summary>
        /// Shared by both entry points: whichever runs first sets the price label and then blocks
        /// the other from doing so. If SetCustomerPricingOutput runs first, the "viewallmodifiers"
        /// security is never read and _viewAllModifiers stays false.
        /// </summary>
        private bool _loadedModifierSecurity = false;

        #endregion

        #region Public Methods

        public StepsPricingControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Recomputes the list price and rebuilds the pricing modifier tree.
        /// </summary>
        /// <param name="windowGroup">The underlying window group data.</param>
        /// <param name="appConfig">The configurator application configuration.</param>
        /// <param name="appObject">The configurator application object.</param>
        /// <param name="currentState">The current configurator state used to determine how to compute the pricing.</param>
        public void UpdatePrice(AWindowGroup windowGroup, ParadigmPlusAppConfig appConfig, ConfiguratorAppObject appObject, CurrentConfiguratorState currentState)
        {
            if (!_loadedModifierSecurity)
            {                
                if (appObject.User != null)
                {
                    _viewAllModifiers = UserSecurityParser.ValidateSecurity(appObject.User.SecurityXML, "viewallmodifiers");
                }

                textBlockPrice.Text = Strings.StepsPricingListPrice;
                _loadedModifierSecurity = true;
            }

            // UpdatePrice never shows the promotion banner, so any banner from a customer pricing
            // result is hidden here.
            textBlockPromotion.Visibility = Visibility.Collapsed;

            //Get the yet-to-be-serialized current selected and expanded nodes so we can restore those after recomputing
            HashSet<string> expandedMods = new HashSet<string>();
            string selectedMod = string.Empty;
            // This must run before _rootPricing is replaced, because it reads the old tree.
            GetSelectedAndExpanded(ref expandedMods, ref selectedMod);

            //Compute the pricing
            BusinessLogicDEC.PricingTabTotalListPrice pricingState = new BusinessLogicDEC.PricingTabTotalListPrice();

            // Created before the compute call because the callback adds line and modifier nodes to
            // this root.
            _priceModInfo = new StepsPriceModDisplayInfo(Strings.StepsPricingDetails, null, -1);
            // In these three states nothing is computed, so the tree stays empty and the total is
            // whatever a new PricingTabTotalListPrice starts with.
            if (currentState != CurrentConfiguratorState.PartsEnteredOrderAdded &&
                currentState != CurrentConfiguratorState.PartsEnteredOrderNotPriced &&
                currentState != CurrentConfiguratorState.NoPartsEntered)
            {
                // pricingState is handed to the callback as an object and collects the total
                // across all lines.
                BusinessLogicDEC.ComputePricingForDisplayLogic(windowGroup, appConfig, appObject, false, new BusinessLogicDEC.ComputePricingForDisplayDisplayLogic(LoadPriceModsDisplayProcessing), pricingState);
            }
            
            // "c" formats the value as currency in the current culture.
            textBlockPriceValue.Text = pricingState.TotalListPrice.ToString("c");
            
            // The restore step works on this new view model, which only becomes the DataContext
            // afterwards.
            _rootPricing = new StepsPricingViewModel(_priceModInfo);

            //Restore the selected and expanded nodes
            RestoreSelectedAndExpanded(expandedMods, selectedMod);
            
            this.DataContext = _rootPricing;            
        }

        public void SetCustomerPricingOutput(CustomerPricingOutput output)
        {
            // Reached only if UpdatePrice has not run yet. The label then reads as the customer
            // price for the life of the control.
            if (!_loadedModifierSecurity)
            {
                textBlockPrice.Text = Strings.StepsCustomerPrice;
                _loadedModifierSecurity = true;
            }

            _customerPricingOutput = output;

            // Null means pricing is still loading: the tree is hidden and the price text shows the
            // loading string. The previous tree and DataContext stay in place.
            if (_customerPricingOutput == null)
            {
                SetLoadingStateFromUIThread(true);
                textBlockPromotion.Visibility = Visibility.Collapsed;
                return;
            }

            UpdatePricingInUI(_customerPricingOutput);
        }

        private void UpdatePricingInUI(CustomerPricingOutput pricingOutput)
        {
            //Get the yet-to-be-serialized current selected and expanded nodes so we can restore those after recomputing
            HashSet<string> expandedMods = new HashSet<string>();
            string selectedMod = string.Empty;
            GetSelectedAndExpanded(ref expandedMods, ref selectedMod);

            // Copies only two levels: each top node and its direct children. Deeper nodes are not
            // copied, and every node gets a null value and line number -1.
            _priceModInfo = new StepsPriceModDisplayInfo(Strings.StepsPricingDetails, null, -1);
            foreach (MainTreeNode node in pricingOutput.Nodes)
            {
                StepsPriceModDisplayInfo childPriceMod = new StepsPriceModDisplayInfo(node.Text, 
                        null, 
                        -1);
                _priceModInfo.ChildMods.Add(childPriceMod);

                foreach(MainTreeNode childNode in node.Nodes)
                {
                    StepsPriceModDisplayInfo childChildPriceMod = new StepsPriceModDisplayInfo(childNode.Text, 
                        null, 
                        -1);
                    childPriceMod.ChildMods.Add(childChildPriceMod);
                }
            }

            // When pricing is not valid, the price text is left unchanged. After an earlier null
            // call, that means it still shows the loading string.
            if (pricingOutput.PricingValid)
            {
                textBlockPriceValue.Text = pricingOutput.TotalPrice.ToString("c");
            }
            
            _rootPricing = new StepsPricingViewModel(_priceModInfo);

            //Restore the selected and expanded nodes
            RestoreSelectedAndExpanded(expandedMods, selectedMod);
            
            this.DataContext = _rootPricing;

            // The banner shows only with valid pricing, at least one promotion and a positive
            // saving; it is hidden first so a later call without savings clears the old
            // banner.
            textBlockPromotion.Visibility = Visibility.Collapsed;
            if (pricingOutput.PricingValid && pricingOutput.Promotions != null && pricingOutput.Promotions.Count > 0 && pricingOutput.TotalSavings > 0)
            {
                string message = string.Format(Strings.PromotionSaving, pricingOutput.TotalSavings.ToString("c"));
                // The date is compared with what MaxValueForSmallDateTime returns for it. Only
                // when they differ does the message add the short end date.
                if (pricingOutput.PromotionEndDate != ZALDETIA.CommonLibrary.DateTimeExtensions.MaxValueForSmallDateTime(pricingOutput.PromotionEndDate))
                {
                    message = string.Format(Strings.PromotionSavingUntil, pricingOutput.TotalSavings.ToString("c"), pricingOutput.PromotionEndDate.ToShortDateString());
                }
                textBlockPromotion.Text = message;
                textBlockPromotion.Visibility = Visibility.Visible;
            }

            // Makes the tree visible again. The price text is not touched here.
            SetLoadingStateFromUIThread(false);
        }

        private void SetLoadingStateFromUIThread(bool loading)
        {
            treeViewPricing.Visibility = (loading) ? Visibility.Collapsed : Visibility.Visible;
            // The text is replaced only when entering the loading state. Leaving that state relies
            // on the caller having set the price text.
            if (loading) textBlockPriceValue.Text = Strings.StepsLoadingPrice;            
        }

        #endregion

        #region Private Methods

        ///Gets all the nodes in our tree that are currently selected or expanded
        private void GetSelectedAndExpanded(ref HashSet<string> expandedMods, ref string selectedMod)
        {
            // Both arguments are ref, so a null set passed by a caller is replaced with an empty
            // one here.
            if (expandedMods == null)
                expandedMods = new HashSet<string>();

            //Now compute our values
            if ((_rootPricing != null) && (_rootPricing.TopLevelPricing != null) && (_rootPricing.TopLevelPricing.Count > 0))
            {
                foreach (var topPriceMod in _rootPricing.TopLevelPricing)
                {
                    // Walks each top-level node depth-first through CheckSelectedAndExpandedMods.
                    CheckSelectedAndExpandedMods(topPriceMod, ref expandedMods, ref selectedMod);
                }
            }
        }

        private void CheckSelectedAndExpandedMods(StepsPriceModViewModel priceMod, ref HashSet<string> expandedMods, ref string selectedMod)
        {
            Debug.Assert(priceMod != null);

            //If this price mod is expanded, add its name to our expanded list
            if (priceMod.IsExpanded)
            {
                // The HashSet stores each name once, so nodes that share a ModUniqueName all end
                // up expanded on restore.
                expandedMods.Add(priceMod.ModUniqueName);
            }

            if (priceMod.IsSelected)
            {
                // If several nodes are selected, the last one met in depth-first order wins.
                selectedMod = priceMod.ModUniqueName;
            }

            //Now check the nested children
            if (priceMod.Children != null && priceMod.Children.Count > 0)
            {
                foreach (StepsPriceModViewModel child in priceMod.Children)
                {
                    CheckSelectedAndExpandedMods(child, ref expandedMods, ref selectedMod);
                }
            }
        }

        private void RestoreSelectedAndExpanded(HashSet<string> expandedMods, string selectedMod)
        {
            //Now compute our values
            if ((_rootPricing != null) && (_rootPricing.TopLevelPricing != null) && (_rootPricing.TopLevelPricing.Count > 0))
            {
                // The walk is skipped when nothing was expanded and no selection was recorded.
                if ((expandedMods.Count > 0) || (!string.IsNullOrWhiteSpace(selectedMod)))
                {
                    foreach (var topPriceMod in _rootPricing.TopLevelPricing)
                    {
                        CheckRestoreSelectedAndExpandedMods(topPriceMod, expandedMods, selectedMod);
                    }
                }
            }
        }

        private void CheckRestoreSelectedAndExpandedMods(StepsPriceModViewModel priceMod, HashSet<string> expandedMods, string selectedMod)
        {
            Debug.Assert(priceMod != null);

            if (expandedMods.Contains(priceMod.ModUniqueName))
            {
                priceMod.IsExpanded = true;
            }

            // Any node whose ModUniqueName compares equal is selected, so matching is by name
            // only, not by position in the tree.
            if (selectedMod.CompareTo(priceMod.ModUniqueName) == 0)
            {
                priceMod.IsSelected = true;
            }

            //Now check the nested children
            if (priceMod.Children != null && priceMod.Children.Count > 0)
            {
                foreach (StepsPriceModViewModel child in priceMod.Children)
                {
                    CheckRestoreSelectedAndExpandedMods(child, expandedMods, selectedMod);
                }
            }
        }

        private void LoadPriceModsDisplayProcessing(AWindowGroup windowGroup, ConfiguratorAppObject configuratorAppObject, object pricingState)
        {
            // This is the same PricingTabTotalListPrice that UpdatePrice created and later reads,
            // so totals added here reach the displayed price.
            BusinessLogicDEC.PricingTabTotalListPrice totalListPrice = (BusinessLogicDEC.PricingTabTotalListPrice)pricingState;

            //Are we only displaying a single line?
            if (windowGroup.mullWindowGroups.Count == 1 && windowGroup.AdditionalLines.Count == 0)
            {
                // With a single line the modifiers go straight under the root and get line number
                // 1, with no line-number node.
                AddCommonToList(windowGroup.mullWindowGroups[0].CommonDLL, 1, true, totalListPrice);
                return;
            }

            //Many lines, display in a treeview view...
            int lineNumber = 1;
            foreach (AMullWindowGroup mullWindowGroup in windowGroup.mullWindowGroups)
            {
                AddCommonToList(mullWindowGroup.CommonDLL, lineNumber, false, totalListPrice);
                lineNumber++;
            }
            foreach (MIREVELCommon common in windowGroup.AdditionalLines)
            {
                AddCommonToList(common, lineNumber, false, totalListPrice);
                lineNumber++;
            }
        }

        private void AddCommonToList(MIREVELCommon common, int lineNumber, bool onlyLine, BusinessLogicDEC.PricingTabTotalListPrice totalListPrice)
        {
            Debug.Assert(common != null);

            List<StepsPriceModDisplayInfo> pricingModsToUse = null;
            if (onlyLine)
            {
                pricingModsToUse = _priceModInfo.ChildMods;
            }
            else
            {
                // In the multi-line case each line gets an unnamed node carrying its line number,
                // and its modifiers are nested under it.
                StepsPriceModDisplayInfo lineNumPrice = new StepsPriceModDisplayInfo(string.Empty, null, lineNumber);
                _priceModInfo.ChildMods.Add(lineNumPrice);
                pricingModsToUse = lineNumPrice.ChildMods;
            }

            // The total includes every modifier of the line, including ones the visibility filter
            // below hides.
            totalListPrice.TotalListPrice += ZALDETIA.CommonLibrary.Pricing.TotalValue(common.PricingModifiers);

            //Catalogued parts
            foreach (clsNameValueVisible property in common.PricingModifiers)
            {
                // Hidden modifiers are shown only to users granted "viewallmodifiers".
                if (property.Visible || _viewAllModifiers)
                {
                    StepsPriceModDisplayInfo priceModInfo = new StepsPriceModDisplayInfo(property.DisplayName, property.ValueD, lineNumber);
                    pricingModsToUse.Add(priceModInfo);
                }
            }
        }

        #endregion
    }
}
