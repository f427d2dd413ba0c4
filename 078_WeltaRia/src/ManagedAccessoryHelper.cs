/*
 * Re-prices a quote after its managed accessories change. Only line item masters whose accessories
 * changed manufacturer date are affected. An approved quote whose accessory count is unchanged and
 * whose purchase view is visible only gets the after-edit hook on those masters. Every other case
 * runs Update PK on the whole quote, with optional price caching and price-lock handling. A
 * cancelled Update PK restores the previous accessories. Results go back to the caller through the
 * flags on RunAfterManagedAccessoriesLogicParam.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary.Quotation;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    public static class ManagedAccessoryHelper
    {
        public static void RunAfterManagedAccessoriesLogic(
            clsQuotation quote, AProgrammingPoints programmingPoints, clsApplicationObject appObject, List<ManagedAccessory> savedOldValues, bool purchaseViewVisible, Form parentForm, RunAfterManagedAccessoriesLogicParam param)
        {
            // The dirty flag is saved so a cancelled Update PK can restore it, and it is forced
            // true while processing.
            bool oldValueManagedAccessoriesDirty = quote.ManagedAccessoriesDirty;
            quote.ManagedAccessoriesDirty = true;

            List<clsLineItemMaster> lims = new List<clsLineItemMaster>();
            // Each current accessory is matched by Code against the saved old values, and only a
            // changed ManufacturerDate counts. Each non-deleted master that has line items is
            // tested through its first line item, and the Contains check adds each master at most
            // once.
            foreach (ManagedAccessory managedAccessory in quote.ManagedAccessories)
            {
                foreach (ManagedAccessory savedOldValue in savedOldValues)
                {
                    if (managedAccessory.Code == savedOldValue.Code && managedAccessory.ManufacturerDate != savedOldValue.ManufacturerDate)
                    {
                        foreach (clsLineItemMaster lim in quote.LineItemMasters)
                        {
                            if (!lim.Deleted && lim.LineItems.Count > 0)
                            {
                                bool needsToRun = false;
                                ManagedAccessoryHelpers.SetManagedAccessoryDirtyFlag((clsLineItem)lim.LineItems[0], managedAccessory.Code, ref needsToRun);
                                if (needsToRun && !lims.Contains(lim))
                                {
                                    lims.Add(lim);
                                }
                            }
                        }
                    }

                }
            }

            // This path applies only when all three conditions hold, and it skips Update PK
            // entirely.
            if (quote.ManagedAccessories.Count == savedOldValues.Count && quote.Status == QuoteStatus.Approved && purchaseViewVisible)
            {
                foreach (clsLineItemMaster lim in lims)
                {
                    AfterEditLineItemParameters param1 = new AfterEditLineItemParameters(appObject, quote, lim, true, true);
                    programmingPoints.AfterEditLineItem(param1);
                }

                // The param can be null, and the caller then receives no flags.
                if (param != null)
                {
                    param.NeedToDisplayQuote = true;
                    param.NeedToSetQuoteDirty = true;
                }
            }
            else
            {

                // If the setting is off and Purchase View (Cost) is visible,
                // cache prices before running Update PK to avoid recalculation PriceIndexes
                bool cachePrices = (!appObject.AppConfig.UpdateQuotePricesFromManagedAccessoriesPurchaseView && purchaseViewVisible &&
                        (quote.Status == QuoteStatus.Approved || quote.Status == QuoteStatus.ApprovalRequested || 
                        quote.Status == QuoteStatus.Development || quote.Status == QuoteStatus.BackOrder ||
                        quote.Status == QuoteStatus.Ordered || quote.Status == QuoteStatus.TransferredToJetQ));

                // Caching happens only with the config setting off, purchase view visible and the
                // quote in one of the listed statuses.
                if (cachePrices)
                    quote.CacheQuotePrices();

                DialogResult ans = DialogResult.OK;
                // A quote with no masters never runs Update PK, so ans stays OK and the success
                // branch runs.
                if (quote.LineItemMasterCount() > 0)
                {
                    bool bLockDatesForPriceCalcs = false;
                    // Contract date set but no book date: price locks on every line item, except
                    // dealer price, are set to false before Update PK and set to true afterwards.
                    // ignoreVersions is true, so configurator versions are not checked.
                    if (quote.ContractDate > DateTime.MinValue && quote.BookDate == DateTime.MinValue)
                    {
                        bLockDatesForPriceCalcs = true;
                        LockUnlockPriceFieldsForUpdatePK(appObject, quote, false, false, true);
                    }

                    ans = ZALDETIA.UpdatePK.UpdatePKStatic.RunUpdatePK(quote,
                        (List<Guid>)null, appObject, programmingPoints, true, false, false, true, System.Globalization.CultureInfo.InvariantCulture.LCID, parentForm); 

                    if (bLockDatesForPriceCalcs)
                    {
                        LockUnlockPriceFieldsForUpdatePK(appObject, quote, true, false, true);
                    }
                }

                // Cancel puts back the exact list object the caller saved, along with the earlier
                // dirty flag.
                if (ans == DialogResult.Cancel)
                {
                    quote.ManagedAccessories = savedOldValues;
                    quote.ManagedAccessoriesDirty = oldValueManagedAccessoriesDirty;
                }
                else
                {
                    // reset cached prices to avoid Update Qt Prices message box of Update PK was finished successfully
                    if (cachePrices)
                        quote.ResetCachedQuotePrices();

                    if (param != null)
                        param.NeedToSetQuoteDirty = true;
                }

                // From here on, the steps run whether Update PK was cancelled or finished.
                ManagedAccessoryHelpers.SetMangedAccessories(quote);
                LockOutServiceInfo info = new LockOutServiceInfo(appObject, quote);
                info.LineItemMaster = null;
                programmingPoints.AfterLockOutServiceChanged(info);

                UpdateCustomColorInfo info1 = new UpdateCustomColorInfo(appObject, quote);
                programmingPoints.UpdateCustomColor(info1);

                // The masters are copied into a separate list first, so the hook loop walks a
                // fixed snapshot even if the quote's collection changes.
                List<clsLineItemMaster> limpricecalclist = new List<clsLineItemMaster>();
                foreach (clsLineItemMaster lim in quote.LineItemMasters)
                {
                    limpricecalclist.Add(lim);
                }

                foreach (clsLineItemMaster lim in limpricecalclist)
                {
                    // This passes false as the last argument, where the approved-quote path above
                    // passes true.
                    AfterEditLineItemParameters param1 = new AfterEditLineItemParameters(appObject, quote, lim, true, false);
                    programmingPoints.AfterEditLineItem(param1);
                }

                if (param != null)
                {
                    param.NeedToDisplayQuote = true;
                    param.NeedToSetQuoteDirty = true;
                }
            }
        }

        /// <summary>
        /// For each master, the latest configurator version for its first line item's type is
        /// looked up. ProductKnowledge compares it with ProductKnowledgeVer, and Ips compares it
        /// with PKVersionNumber. Example: with latest 5 and setting false, a master at 4 is
        /// unlocked and a master at 5 is left alone. Any known type is touched when setting is
        /// true. ignoreVersions touches every master.
        /// </summary>
        public static void LockUnlockPriceFieldsForUpdatePK(clsApplicationObject appObject, clsQuotation quote,
            bool setting, bool includeDealerPrice, bool ignoreVersions)
        {
            // This populates ConfiguratorLatestVersions before the lookups below cast it to a
            // Dictionary.
            CallOldParadigm.CallConfigurator.EnsureAppObjectConfiguratorLatestVersionsSet(appObject);

            //Lock price related fields for each LineItem to prevent price changes when some adjustment is made due to PK update
            foreach (clsLineItemMaster lim in quote.LineItemMasters)
            {
                int configuratorVer = -1;
                bool configuratorVerIsSet = false;
                bool configuratorDidntMatch = false;

                // A master with no line items never gets a version, so LineItems[0] below is only
                // read when Count > 0. With ignoreVersions, such a master just loops over zero
                // items.
                if (lim.LineItems.Count > 0)
                {
                    configuratorVerIsSet = ((Dictionary<ConfiguratorTypes, int>)appObject.ConfiguratorLatestVersions).TryGetValue(((clsLineItem)lim.LineItems[0]).ConfiguratorType,
                        out configuratorVer);
                }

                if (configuratorVerIsSet && ((clsLineItem)lim.LineItems[0]).ConfiguratorType == ConfiguratorTypes.ProductKnowledge)
                {
                    configuratorDidntMatch = lim.ProductKnowledgeVer < configuratorVer;
                }
                else if (configuratorVerIsSet && ((clsLineItem)lim.LineItems[0]).ConfiguratorType == ConfiguratorTypes.Ips)
                {
                    configuratorDidntMatch = lim.PKVersionNumber < configuratorVer;
                }

                if ((configuratorVerIsSet && (configuratorDidntMatch || setting)) || ignoreVersions)
                {
                    foreach (clsLineItem li in lim.LineItems)
                    {
                        LockUnlockPriceFieldsForUpdatePK(li, setting, includeDealerPrice);
                    }
                }
            }
        }

        /// <summary>
        /// Applies the same lock value down the whole nested line item tree. Dealer price is
        /// touched only when includeDealerPrice is true.
        /// </summary>
        private static void LockUnlockPriceFieldsForUpdatePK(clsLineItem lineItem, bool setting, bool includeDealerPrice)
        {
            //Lock price related fields
            if (includeDealerPrice)
            {
                lineItem.DealerPriceLocked = setting;
            }
            lineItem.DealerQuotePriceLocked = setting;
            lineItem.CustomerListPriceLocked = setting;
            lineItem.CustomerPriceLocked = setting;

            foreach (clsLineItem innerLineItem in lineItem.LineItems)
            {
                LockUnlockPriceFieldsForUpdatePK(innerLineItem, setting, includeDealerPrice);
            }
        }
    }

    /// <summary>
    /// Both flags start false, and the helper only ever sets them to true. Reuse a fresh instance
    /// per call.
    /// </summary>
    public class RunAfterManagedAccessoriesLogicParam
    {
        private bool m_bNeedToDisplayQuote;
        private bool m_bNeedToSetQuoteDirty;

        public bool NeedToDisplayQuote
        {
            get { return m_bNeedToDisplayQuote; }
            set { m_bNeedToDisplayQuote = value; }
        }

        public bool NeedToSetQuoteDirty
        {
            get { return m_bNeedToSetQuoteDirty; }
            set { m_bNeedToSetQuoteDirty = value; }
        }
    }
}
