// GlobalChangesStatic, used by GCNewWorkFlow and GlobalChangeStatusWPF: applies the chosen global changes to one line
// item master through the configurator and hands back what the call reported, which
// GlobalChangesHelper.DetermineGlobalChangesToSpecificLineOutput turns into the line's messages. The quote window's
// global changes (078) and series changes (SeriesChangesStatic) start here too: which configurator's changes, then the
// changes form and the status window that applies them, as SeriesChangesStatic.RunSeriesChanges does for series.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Windows.Threading;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CenterpointUI;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.HelperClasses;
using WeltaRia;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.GlobalChanges
{
    public static class GlobalChangesStatic
    {
        /// <summary>
        /// Runs global changes on the quote (find and replace, or the changes form; productChange: the product questions).
        /// The BeforeGlobalChanges programming point may stop it. The user picks the configurator whose changes to make
        /// and the changes and lines; the status window applies them. A stored answer to keeping overridden prices skips
        /// that question. On success (not for an alternate) the quote is repriced and renumbered after the changed lines;
        /// AfterGlobalChanges runs when the status window was accepted, and a false from it is a failure.
        /// affectedLineItemMasters: the lines changed; null when nothing ran.
        /// </summary>
        public static bool RunGlobalChanges(bool forAlternate, bool findAndReplace, bool productChange, out List<Guid> affectedLineItemMasters,
            bool doUpdateLinesLogic, AProgrammingPoints programmingPoints, clsQuotation quote, clsApplicationObject appObject, Icon formIcon,
            Control parentControl, bool isQuoteView, ApplicationPrefs.KeepOverridePricesQuoteAnswer keepOverridePricesAnswer, float customerDiscount)
        {
            affectedLineItemMasters = null;

            // The hook sees the quote as the window has it.
            appObject.GetQuoteDirtyData(quote);
            if (!programmingPoints.BeforeGlobalChanges(quote, appObject))
                return false;

            ConfiguratorStruct cs = ChooseConfiguratorForGlobalChange(false, programmingPoints, quote, appObject, parentControl, isQuoteView);
            if (cs == null)
                return false;

            bool success = false;
            AGlobalChangesForm changesForm = findAndReplace
                ? (AGlobalChangesForm)new GlobalChangesFindAndReplace(appObject, quote, cs, programmingPoints)
                : new GlobalChanges(appObject, quote, cs, false, productChange, programmingPoints);
            using (changesForm)
            {
                changesForm.Icon = formIcon;
                changesForm.KeepOverridePricesQuoteAnswer = keepOverridePricesAnswer;
                if (changesForm.ShowDialog(parentControl) != DialogResult.OK)
                    return false;

                // The form's accept stored the answer to keeping overridden prices.
                success = ShowStatusAndApplyChanges(changesForm.GetChosenOptions(), changesForm.KeepOverridePricesQuoteAnswer, cs, out affectedLineItemMasters,
                    doUpdateLinesLogic, programmingPoints, quote, appObject, formIcon, parentControl, out bool accepted);
                if (success && !forAlternate)
                    GlobalChangesHelper.AfterRunGlobalChanges(quote, affectedLineItemMasters, findAndReplace, productChange, customerDiscount, appObject, programmingPoints);
                if (success && accepted && !programmingPoints.AfterGlobalChanges(quote, appObject))
                    success = false;
            }
            return success;
        }

        /// <summary>
        /// Global changes on a new alternate (the series twin: SeriesChangesStatic.RunSeriesChangesForAlternate). Without
        /// options the user chooses them, as RunGlobalChanges for an alternate; with options (integrated mode) no form
        /// shows: the lines they name (by the lines they were copied from), or every line the configurator of their type
        /// can change, get them through the status window, with the given answer to keeping overridden prices. The quote
        /// is not repriced here (the caller does that). affectedLineItemMasters: the lines changed.
        /// </summary>
        public static bool RunGlobalChangesForAlternate(ref List<Guid> affectedLineItemMasters, AProgrammingPoints programmingPoints, clsQuotation quote,
            clsApplicationObject appObject, Form parentForm, ApplicationPrefs.KeepOverridePricesQuoteAnswer keepOverridePrices, GlobalChangeOptions changeOptions)
        {
            bool doUpdateLinesLogic = appObject.AppConfig.IntegrateUpdateLineItemsIntoAlternateOptionChanges;
            if (changeOptions == null)
            {
                return RunGlobalChanges(true, false, false, out affectedLineItemMasters, doUpdateLinesLogic, programmingPoints, quote, appObject,
                    parentForm.Icon, parentForm, !quote.StartedAsPO, keepOverridePrices, -1);
            }

            affectedLineItemMasters = null;
            appObject.GetQuoteDirtyData(quote);
            if (!programmingPoints.BeforeGlobalChanges(quote, appObject))
                return false;

            ConfiguratorStruct cs = appObject.LocalDataAccess.GetAllConfigurators(true, false).Find(c => c.ConfiguratorType == (int)changeOptions.ConfiguratorType);
            if (cs == null)
                return false;

            DetermineLinesToChangeOnAlternate(changeOptions, cs, programmingPoints, quote, appObject);
            affectedLineItemMasters = new List<Guid>();
            // Nothing to change is no failure: the alternate is made as it is.
            if (changeOptions.LineItemMastersToChange.Length == 0)
                return true;

            bool success = ShowStatusAndApplyChanges(changeOptions, keepOverridePrices ?? new ApplicationPrefs.KeepOverridePricesQuoteAnswer(), cs,
                out affectedLineItemMasters, doUpdateLinesLogic, programmingPoints, quote, appObject, parentForm.Icon, parentForm, out bool accepted);
            if (success && accepted && !programmingPoints.AfterGlobalChanges(quote, appObject))
                success = false;
            return success;
        }

        /// <summary>
        /// The alternate's lines got new IDs when it was made: the lines the options name are found by the lines they
        /// were copied from (changes chosen per line follow their line). Without named lines, every line with lines the
        /// configurator can change.
        /// </summary>
        private static void DetermineLinesToChangeOnAlternate(GlobalChangeOptions changeOptions, ConfiguratorStruct cs, AProgrammingPoints programmingPoints,
            clsQuotation quote, clsApplicationObject appObject)
        {
            List<LineItemsForMaster> lines = new List<LineItemsForMaster>();
            Dictionary<int, GlobalChangeList> changes = changeOptions.SeparateChangesPerLIM ? new Dictionary<int, GlobalChangeList>() : changeOptions.Changes;
            if (changeOptions.LineItemMastersToChange != null)
            {
                for (int i = 0; i < changeOptions.LineItemMastersToChange.Length; i++)
                {
                    LineItemsForMaster named = changeOptions.LineItemMastersToChange[i];
                    foreach (clsLineItemMaster lim in quote.LineItemMasters)
                    {
                        if (lim.OriginalLineItemMasterID != named.LineItemMasterID)
                            continue;
                        if (changeOptions.SeparateChangesPerLIM && changeOptions.Changes.TryGetValue(i, out GlobalChangeList limChanges))
                            changes[lines.Count] = limChanges;
                        lines.Add(new LineItemsForMaster { LineItemMasterID = lim.LineItemMasterID, LineItemIDs = named.LineItemIDs });
                        break;
                    }
                }
            }
            else
            {
                GCNewWorkFlow flow = new GCNewWorkFlow();
                flow.Initialize(quote, programmingPoints, appObject);
                foreach (clsLineItemMaster lim in quote.LineItemMasters)
                {
                    List<clsLineItem> candidates = flow.GetCandidateLinesForGlobalChanges(lim, cs.ConfiguratorID, (ConfiguratorTypes)cs.ConfiguratorType, false);
                    if (candidates == null || candidates.Count == 0)
                        continue;
                    LineItemsForMaster limLines = new LineItemsForMaster { LineItemMasterID = lim.LineItemMasterID, LineItemIDs = new List<Guid>() };
                    foreach (clsLineItem li in candidates)
                        limLines.LineItemIDs.Add(li.LineItemID);
                    lines.Add(limLines);
                }
            }
            changeOptions.LineItemMastersToChange = lines.ToArray();
            changeOptions.Changes = changes;
        }

        /// <summary>
        /// The status window applies the chosen changes line by line (its own method: the window is WPF). True when a
        /// change succeeded or a line was edited there, as after a configurator edit; accepted: the user accepted them.
        /// </summary>
        private static bool ShowStatusAndApplyChanges(GlobalChangeOptions options, ApplicationPrefs.KeepOverridePricesQuoteAnswer keepPrices,
            ConfiguratorStruct cs, out List<Guid> affectedLineItemMasters, bool doUpdateLinesLogic, AProgrammingPoints programmingPoints,
            clsQuotation quote, clsApplicationObject appObject, Icon formIcon, Control parentControl, out bool accepted)
        {
            GlobalChangeStatusWPF window = new GlobalChangeStatusWPF(options, quote, appObject, keepPrices.KeepDealerPricing,
                keepPrices.KeepCustomerPricing, cs, System.Threading.Thread.CurrentThread.CurrentUICulture, GlobalChangesContext.CenterPoint,
                doUpdateLinesLogic, formIcon, programmingPoints, false);
            Form parentForm = parentControl == null ? null : parentControl.FindForm();
            if (parentForm != null)
                UIHelper.SetWPFWindowWithWinFormsParentWindow(window, parentForm);
            window.ShowDialog();

            affectedLineItemMasters = window.AffectedLineItemMasters;
            accepted = window.WasAccepted;
            return window.Success || window.HasEditedLine;
        }

        /// <summary>
        /// The configurator whose global changes (seriesChange: whose series changes) to run: among those that have
        /// them and can change at least one line of the quote, the ones the user may choose (as the new line window
        /// offers them); with one it is taken, with several the user picks. None: a message, and null; null too when
        /// the user cancels.
        /// </summary>
        public static ConfiguratorStruct ChooseConfiguratorForGlobalChange(bool seriesChange, AProgrammingPoints programmingPoints, clsQuotation quote,
            clsApplicationObject appObject, Control parentControl, bool isQuoteView)
        {
            GCNewWorkFlow flow = new GCNewWorkFlow();
            flow.Initialize(quote, programmingPoints, appObject);

            ConfiguratorStructList withChanges = new ConfiguratorStructList();
            foreach (ConfiguratorStruct cs in appObject.LocalDataAccess.GetAllConfigurators(true, false))
            {
                if (string.IsNullOrEmpty(seriesChange ? cs.GlobalChangesSeries : cs.GlobalChanges))
                    continue;
                foreach (clsLineItemMaster lim in quote.LineItemMasters)
                {
                    if (flow.IsGloballyChangeableLIM(lim, cs.ConfiguratorID, (ConfiguratorTypes)cs.ConfiguratorType, false))
                    {
                        withChanges.Add(cs);
                        break;
                    }
                }
            }

            ConfiguratorChoiceList choices = new ChooseConfiguratorHelper(appObject, programmingPoints, withChanges, quote).GetConfiguratorsForUser(isQuoteView);
            ConfiguratorStructList candidates = new ConfiguratorStructList();
            foreach (ConfiguratorStruct cs in withChanges)
            {
                if (choices.ContainsChoiceWithConfiguratorID(cs.ConfiguratorID))
                    candidates.Add(cs);
            }

            if (candidates.Count == 0)
            {
                ZALDETIABox.Show(PrefsGlobalChangesResources.Strings.TheQuoteDoesNotContainAnyItemsThatAllowGlobalChanges,
                    seriesChange ? PrefsGlobalChangesResources.Strings.GlobalChangeSeries : PrefsGlobalChangesResources.Strings.GlobalChanges);
                return null;
            }
            if (candidates.Count == 1)
                return candidates[0];

            using (ChooseConfigurator choose = new ChooseConfigurator(candidates, appObject.User, appObject.AppConfig, appObject, programmingPoints, quote, isQuoteView, false))
            {
                return choose.ShowDialog(parentControl) == DialogResult.OK ? choose.Configurator : null;
            }
        }

        /// <summary>
        /// Runs the configurator over the line with the changes (the callers' DoPerformGlobalChangesConfiguratorCall):
        /// sets bTempSuccess to what the configurator call returned.
        /// </summary>
        public delegate void PerformGlobalChangesConfiguratorCall(GlobalChangesParameters oParams, clsQuotation Quote, bool KeepCustomDealerPricing,
            bool KeepCustomCustomerPricing, ref bool bTempSuccess, bool IsProductChange, clsLineItemMaster lim1, CallConfigurator CallConfiguratorObjectForApplyingGC);

        /// <summary>
        /// Applies the changes chosen for row rowIndex of options.LineItemMastersToChange to that line item master (its
        /// listed lines only). The changes are options.Changes[rowIndex] when each line has its own, else the list of
        /// the line's brand. Without a configurator object one is made for the line's configurator. Outputs: the
        /// configurator call's result (tempSuccess), whether it made any changes and was successful, its error message
        /// and PK update messages, its results, and whether the line changed (a successful call that made changes).
        /// </summary>
        public static void ApplyGlobalChangesToSpecificLine(clsApplicationObject appObject, clsQuotation quote, AProgrammingPoints programmingPoints,
            bool doUpdateLinesLogic, out bool tempSuccess, out bool madeAnyChanges, out bool wasSuccessful, bool isProductChange,
            GlobalChangeOptions options, out string errorMessage, out string pkUpdateMessages, int nomenclatureBrandID, int brandIDSearchOption,
            out GlobalChangesResultInfoList results, bool keepCustomDealerPricing, bool keepCustomCustomerPricing, int rowIndex,
            ref clsLineItemMaster lineItemMaster, out bool lineChanged, bool doSideEffects, int nomenclatureID, bool forAssessment,
            PerformGlobalChangesConfiguratorCall performConfiguratorCall, BackgroundWorker worker, Dispatcher dispatcher,
            CallConfigurator callConfigurator)
        {
            tempSuccess = false;
            madeAnyChanges = false;
            wasSuccessful = false;
            errorMessage = null;
            pkUpdateMessages = string.Empty;
            results = new GlobalChangesResultInfoList();
            lineChanged = false;

            if (worker != null && worker.CancellationPending)
                return;

            LineItemsForMaster lineToChange = options.LineItemMastersToChange[rowIndex];
            if (lineItemMaster == null)
                lineItemMaster = quote.LineItemMasters.GetLineItemMaster(lineToChange.LineItemMasterID);
            if (lineItemMaster == null)
                return;

            int key = options.SeparateChangesPerLIM ? rowIndex : lineItemMaster.BrandID;
            GlobalChangeList changes;
            if (options.Changes == null || !options.Changes.TryGetValue(key, out changes))
                changes = new GlobalChangeList();

            GlobalChangesParameters parameters = new GlobalChangesParameters(lineItemMaster, changes, lineToChange.LineItemIDs, StopTypeEnum.Default,
                doSideEffects, doUpdateLinesLogic, isProductChange, nomenclatureBrandID, nomenclatureID, brandIDSearchOption, forAssessment);

            try
            {
                if (callConfigurator == null)
                    callConfigurator = CreateCallConfigurator(appObject, programmingPoints, quote, lineItemMaster);
                performConfiguratorCall(parameters, quote, keepCustomDealerPricing, keepCustomCustomerPricing, ref tempSuccess, isProductChange,
                    lineItemMaster, callConfigurator);
            }
            catch (Exception ex)
            {
                tempSuccess = false;
                errorMessage = ex.Message;
            }

            // The configurator call works on the parameters' line and may hand back another object.
            if (parameters.LIM != null)
                lineItemMaster = parameters.LIM;
            madeAnyChanges = parameters.MadeAnyChanges;
            wasSuccessful = parameters.WasSuccessful;
            pkUpdateMessages = parameters.PKUpdateMessages;
            results = parameters.Results ?? results;
            lineChanged = tempSuccess && madeAnyChanges && wasSuccessful;
        }

        /// <summary>
        /// A configurator object for the line's configurator, as LineItemMasterHelper makes one.
        /// </summary>
        private static CallConfigurator CreateCallConfigurator(clsApplicationObject appObject, AProgrammingPoints programmingPoints, clsQuotation quote,
            clsLineItemMaster lineItemMaster)
        {
            ConfiguratorStructList configurators = appObject.LocalDataAccess != null
                ? appObject.LocalDataAccess.GetAllConfigurators(true, false)
                : appObject.DataAccess.GetAllConfigurators(true);
            Guid configuratorID = lineItemMaster.GetConfiguratorIDForUpdates();
            ConfiguratorStruct configuratorStruct = configurators.Find(x => x.ConfiguratorID == configuratorID);
            Hashtable configuratorHashTable = new Hashtable();
            foreach (ConfiguratorStruct config in configurators)
                configuratorHashTable[config.ConfiguratorID] = config;
            return new CallConfigurator(configuratorStruct, appObject, programmingPoints, quote, configuratorHashTable);
        }
    }
}
