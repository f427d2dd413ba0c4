/*
 * Prices a tree of mull window groups in two passes, and can draw each group and generate its
 * descriptions before pricing it. The first pass walks every level of the list depth-first. It
 * prices each non-composite group, or every group when ParentLine is set. For non-parent lines, a
 * second pass then prices only the composite groups. Both passes stop as soon as the
 * BackgroundWorker reports cancellation, and timings are recorded when performance recording is
 * enabled.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.UserManagement;
using ZALDETIA.CommonLibrary.PerformanceData;

namespace WeltaRia.BusinessLogic
{
    public partial class Convertor
    {
        /// <summary>
        /// Prices one group: it optionally draws it, optionally generates descriptions, then runs
        /// Pricing. Handled errors are swallowed, so PricingRan is still set to true even when
        /// description generation or pricing threw.
        /// </summary>
        private void ProcessWindowGroupingPricingLogic(AWindowGroup oWG, AMullWindowGroup oMWG, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM, 
            bool ParentLine, bool IsTopLevel, BackgroundWorker worker, bool forConfiguratorPricing)
        {
            // Now let's draw the Mull/WindowGroup
            if (!ParentLine && oWG.ParadigmPlusAppConfig.DrawMullWindowGroupsWhenProcessingWindowGroupings)
            {
                // Drawing happens only for non-parent lines with the config flag on, and the
                // wrapping layer is drawn before the common layer.
                oMWG.WrappingDLL.DrawMe();
                oMWG.CommonDLL.DrawMe();
            }

            //tack this on to be sure it's always populated
            if (!ParentLine && !IsTopLevel)
            {
                // Descriptions are skipped only when both conditions hold: this is configurator
                // pricing and the config asks to skip descriptions for background pricing.
                if (!forConfiguratorPricing || !oWG.ParadigmPlusAppConfig.SkipDescriptionsForBackgroundPricing)
                {
                    try
                    {
                        // The start time is taken just before GenerateDescriptions, so the
                        // recorded span covers only that call.
                        DateTime tme = DateTime.Now;

                        oMWG.CommonDLL.GenerateDescriptions();

                        // A record is written only when the config app exists, recording is on,
                        // and a performance data object is registered; otherwise the timing is
                        // dropped.
                        if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null)
                        {
                            AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(
                                tme, DateTime.Now, TimedInfoOperation.GenerateDescriptionForUnit, true, ConfiguratorTypes.Unspecified,
                                Windowset.GetIdentifierForWindowSetList(oWG.WindowSets), m_oConfigApp.ConfiguratorSessionID, 
                                m_bForCombinedProductSelectionAndDEC, oMWG.DataAccess.CurrentBrandID);
                        }
                    }
                    catch (Exception ex)
                    {
                        // When HandleError returns false, the exception is rethrown with its
                        // original stack. Otherwise execution falls through to pricing.
                        if (!ZALDETIA.PKError.clsPKError.HandleError(ex))
                        {
                            throw;
                        }
                    }
                }
            }

            try
            {
                // The flag mirrors ParentLine during Pricing. If Pricing throws and HandleError
                // absorbs it, the reset below is skipped and the flag keeps that value.
                oMWG.CommonDLL.RunningTopLevelPricing = ParentLine;
                DateTime tme2 = DateTime.Now;

                oMWG.CommonDLL.Pricing();

                if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && AddPerformanceDataStatic.AddPerformanceDataObject != null)
                {
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(
                        tme2, DateTime.Now, TimedInfoOperation.CalcAndSetUnitTotalWithOption, true, ConfiguratorTypes.Unspecified,
                        Windowset.GetIdentifierForWindowSetList(oWG.WindowSets), m_oConfigApp.ConfiguratorSessionID,
                        m_bForCombinedProductSelectionAndDEC, oWG.DataAccess.CurrentBrandID);
                }

                //reset this flag back to default
                oMWG.CommonDLL.RunningTopLevelPricing = false;
            }
            catch (Exception ex)
            {
                if (!ZALDETIA.PKError.clsPKError.HandleError(ex))
                {
                    throw;
                }
            }
            // Set after both try blocks regardless of how they ended.
            oMWG.PricingRan = true;
        }

        /// <summary>Method to Process prcessing for each Window Grouping(performs in a iterative manner).</summary>
        /// <param name="oMGL"><seealso cref="AMullWindowGroup">MullWindowGroup</seealso> instance.</param>
        private void ProcessWindowGroupingPricing(MullWindowGroupList oMGL, AWindowGroup oWG, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM, 
            bool ParentLine, BackgroundWorker worker, bool forConfiguratorPricing)
        {
            // The first pass starts with IsTopLevel true, so groups in the top list skip
            // description generation; their descendants receive false and do get descriptions.
            ProcessFirstPassForPricingLogic(oMGL, ParentLine, true, oWG, oLIM, worker, forConfiguratorPricing);

            // Cancellation is checked between passes so a cancelled first pass never starts the
            // second.
            if (worker != null && worker.CancellationPending)
            {
                return;
            }

            // For parent lines the first pass has already priced composite groups too, so the
            // second pass would price them again.
            if (!ParentLine)
            {
                ProcessSecondPassForPricingLogic(oMGL, true, oWG, oLIM, worker, forConfiguratorPricing);
            }
        }

        /// <summary>
        /// Recurses into Children after each group, whether or not that group was priced, so a
        /// composite parent's non-composite descendants are still reached.
        /// </summary>
        private void ProcessFirstPassForPricingLogic(MullWindowGroupList oMGL, bool ParentLine, bool IsTopLevel, AWindowGroup oWG, 
            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM, BackgroundWorker worker, bool forConfiguratorPricing)
        {
            //first process all the non composite mulls - they need to do all the pricing so that they can check
            //to see if they use a combined mark up, then they need to pass that information up to their parents

            foreach (AMullWindowGroup oMWG in (ArrayList)oMGL)
            {
                if (worker != null && worker.CancellationPending)
                {
                    return;
                }
                // The string comparison is exact and case-sensitive: with UnitType "composite" a
                // group counts as non-composite and is priced here.
                if (ParentLine || oMWG.CommonDLL.UnitType != "Composite")
                {
                    ProcessWindowGroupingPricingLogic(oWG, oMWG, oLIM, ParentLine, IsTopLevel, worker, forConfiguratorPricing);

                    if (worker != null && worker.CancellationPending)
                    {
                        return;
                    }
                }
                //remember to process the children
                ProcessFirstPassForPricingLogic(oMWG.Children, ParentLine, false, oWG, oLIM, worker, forConfiguratorPricing);
            }
        }

        /// <summary>
        /// Mirrors the first pass but prices only composite groups, always passing ParentLine
        /// false; IsTopLevel is true only for the outermost list.
        /// </summary>
        private void ProcessSecondPassForPricingLogic(MullWindowGroupList oMGL, bool IsTopLevel,
            AWindowGroup oWG, ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oLIM,
            BackgroundWorker worker, bool forConfiguratorPricing)
        {
            foreach (AMullWindowGroup oMWG in (ArrayList)oMGL)
            {
                if (worker != null && worker.CancellationPending)
                {
                    return;
                }

                // Descendants are visited after their composite parent is priced, so nested
                // composites are priced top-down.
                if (oMWG.CommonDLL.UnitType == "Composite")
                {
                    ProcessWindowGroupingPricingLogic(oWG, oMWG, oLIM, false, IsTopLevel, worker, forConfiguratorPricing);

                    if (worker != null && worker.CancellationPending)
                    {
                        return;
                    }
                }
                //remember to process the children
                ProcessSecondPassForPricingLogic(oMWG.Children, false, oWG, oLIM, worker, forConfiguratorPricing);
            }
        }
    }
}
