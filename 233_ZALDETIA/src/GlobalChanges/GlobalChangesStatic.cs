// GlobalChangesStatic: missing from the first commit; written from its callers (GCNewWorkFlow, GlobalChangeStatusWPF):
// applies the chosen global changes to one line item master through the configurator and hands back what the call
// reported, which GlobalChangesHelper.DetermineGlobalChangesToSpecificLineOutput turns into the line's messages.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Threading;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia;
using WeltaRia.ProgrammingPoints;

namespace ZALDETIA.GlobalChanges
{
    public static class GlobalChangesStatic
    {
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
