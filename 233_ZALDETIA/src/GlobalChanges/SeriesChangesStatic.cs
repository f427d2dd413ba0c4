using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.HelperClasses;
using ZALDETIA.LocalDataAccess;

namespace ZALDETIA.GlobalChanges
{
    /// <summary>
    /// This class contains logic that is or may be common among a particular module's
    /// forms, and perhaps others'. All methods in this class should be static.
    /// </summary>
    public class SeriesChangesStatic
    {
        /// <summary>
        /// Run series changes.
        /// </summary>
        /// <param name="forAlternate">Determines if series changes should be run against original line item masters in the quote.</param>
        /// <param name="affectedLineItemMasters">Lists all affected line items</param>
        /// <param name="doUpdateLinesLogic">Determines if lines should be gythrough CheckModelLineDependendcies AFTER series change is applied.</param>
        /// <param name="programmingPoints">Point before/after of series change execution.</param>
        /// <returns></returns>
        public static bool RunSeriesChanges(bool forAlternate, out List<Guid> affectedLineItemMasters, bool doUpdateLinesLogic, AProgrammingPoints programmingPoints, clsQuotation quote, clsApplicationObject appObject, Icon formIcon, Control parentControl, bool isQuoteView, float customerDiscount)
        {
            // Stays null if the before hook cancels or no configurator is chosen; the after hook
            // and callers must allow a null list.
            affectedLineItemMasters = null;

            //Pre work
            if (!BeforeGlobalSeriesChanges(programmingPoints, quote, appObject))
            {
                // Returning here skips the after hook entirely, so the before and after hooks are
                // not always paired.
                return false;
            }


            bool returnValue = false;
            // A null result means no configurator was picked, and the method falls through to the
            // after hook with returnValue still false.
            ConfiguratorStruct cs = GlobalChangesStatic.ChooseConfiguratorForGlobalChange(true, programmingPoints, quote, appObject, parentControl, isQuoteView);
            if (cs != null)
            {
                bool hasMadeAllChanges = true;
                affectedLineItemMasters = new List<Guid>();
                // The dialog reopens until it reports FinishedMakingChanges, so one call can apply
                // several rounds of changes and merge them into affectedLineItemMasters.
                while (hasMadeAllChanges)
                {
                    GlobalChangesSeries changesForm = new GlobalChangesSeries(quote, forAlternate, appObject, cs, GlobalChangesContext.CenterPoint, null, null, programmingPoints);
                    if (changesForm.ShowDialog(parentControl) == DialogResult.OK)
                    {
                        returnValue = true;
                        // Changes from each accepted round are applied immediately, before the
                        // next dialog opens, so a later cancel does not undo them.
                        ShowStatusAndApplyChanges(changesForm.GetChosenOptions(), cs, affectedLineItemMasters, doUpdateLinesLogic, programmingPoints, quote, appObject, formIcon, parentControl);
                    }
                    else
                    {
                        // After at least one round has been applied, cancelling asks for
                        // confirmation. Answering No keeps the loop running, and the dialog is
                        // shown again.
                        if(affectedLineItemMasters.Count > 0)
                        {
                            if (MessageBox.Show(PrefsGlobalChangesResources.Strings.CancelCreateAlternateMessage, PrefsGlobalChangesResources.Strings.CreateAlternateFormTitle, MessageBoxButtons.YesNo) == DialogResult.Yes)
                            {
                                // This overwrites a true set by earlier rounds, so the after hook
                                // sees failure even though changes were applied to the lines
                                // listed.
                                returnValue = false;
                                break;
                            }
                        }
                        else
                        {
                            returnValue = false;
                            break;
                        }
                    }
                    // This is read before Dispose, because the form's state is not used after
                    // disposal.
                    hasMadeAllChanges = !changesForm.FinishedMakingChanges;
                    // A break above leaves the loop before this line, so a cancelled dialog is not
                    // disposed here.
                    changesForm.Dispose();
                }
            }

            //Post work
            return AfterGlobalSeriesChanges(affectedLineItemMasters, programmingPoints, quote, appObject, returnValue, forAlternate, customerDiscount);
        }

        /// <summary>
        /// Run series changes for an alternate without displaying a dialog. Useful in an integrated mode.
        /// </summary>
        /// <param name="affectedLineItemMasters">Lists all affected line items</param>
        /// <param name="programmingPoints">Point before/after of series change execution.</param>
        /// <param name="changeOptions">The global series change options to use.</param>
        /// <returns></returns>
        public static bool RunSeriesChangesForAlternate(out List<Guid> affectedLineItemMasters, AProgrammingPoints programmingPoints, clsQuotation quote, clsApplicationObject appObject, Form parentForm, GlobalSeriesChangeOptions changeOptions)
        {
            if (changeOptions == null)
            {
                // A null changeOptions falls back to the interactive dialog flow. The -1 discount
                // is passed as given. Only a quote that did not start as a PO counts as quote
                // view.
                return RunSeriesChanges(true, out affectedLineItemMasters, appObject.AppConfig.IntegrateUpdateLineItemsIntoAlternateOptionChanges, programmingPoints, quote, appObject, parentForm.Icon, parentForm, !quote.StartedAsPO, -1);
            }
            else
            {
                // With options supplied, no selection dialog is shown, but the status dialog still
                // appears if there is work to do.
                return RunSeriesChangesWithOptions(true, out affectedLineItemMasters, appObject.AppConfig.IntegrateUpdateLineItemsIntoAlternateOptionChanges, programmingPoints, quote, appObject, parentForm.Icon, parentForm, changeOptions, -1);
            }
        }

        /// <summary>
        /// Runs series changes with the options passed in.
        /// </summary>
        public static bool RunSeriesChangesWithOptions(bool forAlternate, out List<Guid> affectedLineItemMasters, bool doUpdateLinesLogic, AProgrammingPoints programmingPoints, clsQuotation quote, clsApplicationObject appObject, Icon formIcon, Control parentControl, GlobalSeriesChangeOptions changeOptions, float customerDiscount)
        {
            // Left null if the hook cancels or no configurator matches the requested type.
            affectedLineItemMasters = null;

            //Pre work
            if (!BeforeGlobalSeriesChanges(programmingPoints, quote, appObject))
            {
                return false;
            }

            bool returnValue = false;
            // changeOptions must not be null here, because its ConfiguratorType is read right
            // away. If no configurator has that type, cs is null and nothing is applied.
            ConfiguratorStruct cs = appObject.LocalDataAccess.GetAllConfigurators(true, false).Find((cs2) => { return cs2.ConfiguratorType == (int)changeOptions.ConfiguratorType; });

            if (cs != null)
            {
                //Program always needs what lines to change. Only actually display them if using non-headless mode
                DetermineLinesToChange(changeOptions, cs, forAlternate, programmingPoints, quote, appObject);

                affectedLineItemMasters = new List<Guid>();
                // Success is reported once a configurator is found, even if HasWorkToDo is false
                // and nothing changes.
                returnValue = true;
                ShowStatusAndApplyChanges(changeOptions, cs, affectedLineItemMasters, doUpdateLinesLogic, programmingPoints, quote, appObject, formIcon, parentControl);
            }
            return AfterGlobalSeriesChanges(affectedLineItemMasters, programmingPoints, quote, appObject, returnValue, forAlternate, customerDiscount);
        }
        
        /// <summary>
        /// Work to do BEFORE GlobalSeriesChanges.
        /// </summary>
        /// <returns>False if we should exit before GlobalSeriesChanges.</returns>
        private static bool BeforeGlobalSeriesChanges(AProgrammingPoints programmingPoints, clsQuotation quote, clsApplicationObject appObject)
        {
            // Refreshes the quote's dirty state before the hook runs, so the hook sees current
            // data.
            appObject.GetQuoteDirtyData(quote);
            bool doGlobalChanges = programmingPoints.BeforeGlobalSeriesChanges(quote, appObject);

            return doGlobalChanges;
        }

        /// <summary>
        /// Work to do AFTER GlobalSeriesChanges.
        /// </summary>
        /// <returns>Modified success value.</returns>
        private static bool AfterGlobalSeriesChanges(List<Guid> affectedLineItemMasters, AProgrammingPoints programmingPoints, clsQuotation quote, clsApplicationObject appObject, bool success, bool forAlternate, float customerDiscount)
        {

            // Post-processing for the quote runs only on success and only when the changes are not
            // for an alternate.
            if (success && !forAlternate)
            {
                GlobalChangesHelper.AfterRunSeriesChanges(affectedLineItemMasters, quote, customerDiscount, appObject, programmingPoints);
            }

            // The after hook always runs once the before hook has passed, even on failure, and
            // AffectedItemMasters may be null.
            AfterGlobalSeriesChangesInfo gcArgs = new AfterGlobalSeriesChangesInfo(appObject, quote)
            {
                AffectedItemMasters = affectedLineItemMasters
            };

            programmingPoints.AfterGlobalSeriesChanges(gcArgs);

            return success;
        }

        /// <summary>
        /// Shows the status and applies the global series changes.
        /// Called from RunSeriesChanges and RunSeriesChangesWithOptions.
        /// </summary>
        private static void ShowStatusAndApplyChanges(GlobalSeriesChangeOptions changeOptions, ConfiguratorStruct cs, List<Guid> affectedLineItemMasters, bool doUpdateLinesLogic, AProgrammingPoints programmingPoints, clsQuotation quote, clsApplicationObject appObject, Icon formIcon, Control parentControl)
        {
            // With no lines, or with neither a series nor a window set chosen, nothing is shown
            // and nothing is added.
            if (changeOptions.HasWorkToDo)
            {
                try
                {
                    parentControl.Cursor = Cursors.WaitCursor;
                    bool useFindOnly = false;
                    bool keepCustomerOverRide = appObject.AppConfig.AlwaysKeepOverriddenCustomerPrices;
                    // useFindOnly is always false here. Keeping overridden customer prices follows
                    // only the app configuration, not a per-run answer.
                    using (GlobalChangesSeriesStatus status = new GlobalChangesSeriesStatus(changeOptions, quote, appObject, useFindOnly, keepCustomerOverRide, cs, System.Globalization.CultureInfo.CurrentCulture, GlobalChangesContext.CenterPoint, doUpdateLinesLogic, formIcon, programmingPoints))
                    {
                        status.ShowDialog();
                        foreach (Guid item in status.AffectedLineItemMasters)
                        {
                            // Merges the lines without duplicates across loop rounds. Contains is
                            // linear, so merging costs O(n·m).
                            if (!affectedLineItemMasters.Contains(item))
                            {
                                affectedLineItemMasters.Add(item);
                            }
                        }
                    }
                }
                finally
                {
                    // Restores the cursor even if the status dialog throws.
                    parentControl.Cursor = Cursors.Default;
                }
            }
        }

        /// <summary>
        /// Determine the line item masters that will change according to the changeOptions.
        /// </summary>
        private static void DetermineLinesToChange(GlobalSeriesChangeOptions changeOptions, ConfiguratorStruct cs, bool forAlternate, AProgrammingPoints programmingPoints, clsQuotation quote, clsApplicationObject appObject)
        {
            // This only works when changeOptions.LineItemMastersToChange is not null, either at the beginning of the method or if set below.
            List<Guid> lineItemMastersToChange = new List<Guid>();
            // Supplied IDs may be matched by a line's original ID so that they map onto the
            // alternate's new IDs.
            if (changeOptions.LineItemMastersToChange != null)
            {
                //For Alternates, the GUIDS in the quote change when the "alternate" is created. Therefore, the list of GUIDS
                //determined before the "alternate" is created won't match COMPLETLY.
                //Therefore go through the original LIMs and if the OriginalID is in the list of changes, then add the new ID.
                HashSet<Guid> alteredLIMsBeforePhoenixCreation = new HashSet<Guid>(changeOptions.LineItemMastersToChange);
                foreach (clsLineItemMaster lim in quote.LineItemMasters)
                {
                    // For an alternate, a line whose original ID was requested is replaced by its
                    // current ID, for example requested A maps to the new A′.
                    Guid limID = forAlternate ? lim.OriginalLineItemMasterID : lim.LineItemMasterID;

                    // Requested IDs with no matching line are silently dropped.
                    if (alteredLIMsBeforePhoenixCreation.Contains(limID))
                    {
                        lineItemMastersToChange.Add(lim.LineItemMasterID);
                    }
                }
            }
            else
            {
                // With no explicit list, every line the configurator can change is taken, filtered
                // by brand. BrandID -1 means any brand.
                GCNewWorkFlow validator = new GCNewWorkFlow();
                validator.Initialize(quote, programmingPoints, appObject);
                
                foreach (clsLineItemMaster lim in quote.LineItemMasters)
                {
                    if (validator.IsGloballyChangeableLIM(lim, cs.ConfiguratorID, (ConfiguratorTypes)cs.ConfiguratorType, false))
                    {
                        if (changeOptions.BrandID == -1 || lim.BrandID == changeOptions.BrandID)
                        {
                            lineItemMastersToChange.Add(lim.LineItemMasterID);
                        }
                    }
                }
            }


            // This is always non-null afterwards, but it may be empty, which makes HasWorkToDo
            // false.
            changeOptions.LineItemMastersToChange = lineItemMastersToChange.ToArray();
        }
    }
}
