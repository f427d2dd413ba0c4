using System;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Security.Principal;


#region WinApp Specific

using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Inventory;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.ConfiguratorAndEditor;
using WeltaRia;
using WeltaRia.WebCommon;

using CallParadigmResources;

#endregion WinApp Specific

namespace ZALDETIA.CallOldParadigm
{
    public partial class CallConfigurator
    {
        #region EXTERNAL METHODS

        /// <summary>
        /// See Other GenerateBOM with additional parameter and description.
        /// </summary>
        public string GenerateBOM(clsLineItemMaster lineItemMaster, Guid lineItemID)
        {
            return GenerateBOM(lineItemMaster, lineItemID, null);
        }

        /// <summary>
        /// GenerateBOM does not wrap the line item within a pseudo parent line. There are cases where the configurator
        /// could, upon returning a line item usually for the pseudo line, make changes to the other line items. These
        /// changes would get lost by GenerateBOM.
        /// </summary>
        public string GenerateBOM(clsLineItemMaster lineItemMaster, Guid lineItemID, string pkGeneratedLineID)
        {
            string sBOM = "";

            Cursor.Current = Cursors.WaitCursor;
            if (ValidData(lineItemMaster))
            {
                List<clsLineItem> removedServices = null;

                ConfiguratorStruct ConfigStruct =
                    ObtainConfiguratorStruct((oLDA ?? oDA).GetVersionInfo(lineItemMaster.ConfiguratorVersion), m_bUseLatestPK, lineItemMaster.ConfiguratorClass);

                AppDomain oLocalDomain;
                IConfigurator Configurator;
                // The configurator comes back in one of two shapes: Configurator is set when it
                // runs behind the serialized-XML interface, otherwise ConfiguratorNoDomain takes
                // the line item master object directly by ref.
                IConfiguratorNoDomain ConfiguratorNoDomain;
                RetrieveConfigurator(ConfigStruct, out ConfiguratorNoDomain, out Configurator, out oLocalDomain);

                try
                {
                    // Ticket #517595
                    // Remove all service lines before sending to configurator. No configurator likes having
                    // service lines in the LIM that it doesn't know about.
                    removedServices = lineItemMaster.RemoveServiceLines();

                    if (Configurator != null)
                    {
                        SetupConfigurator(Configurator, ConfigStruct, GetQuoteClientID(), false, true, true, false, lineItemMaster.UnitConfigLastModified, lineItemMaster.BrandID, lineItemMaster.IsDealerQuoteLine, oLocalDomain != null, null, lineItemMaster);
                        var xml = lineItemMaster.GetSerialization();
                        // This interface only exchanges serialized XML, so the result is reloaded
                        // into a fresh clsLineItemMaster and searched there; lineItemMaster itself
                        // is left unchanged by the configurator on this path.
                        Configurator.GenerateBOM(ref xml);
                        clsLineItemMaster serializedLIM = new clsLineItemMaster();
                        serializedLIM.LoadSerialization(xml);
                        // The first top-level line whose subtree holds a match wins; an empty
                        // string means "not found yet", so a matching line with an empty BOMXML is
                        // skipped and the search goes on.
                        foreach (clsLineItem livalue in serializedLIM)
                        {
                            sBOM = GetBOMForLineItem(livalue, lineItemID, pkGeneratedLineID);
                            if (sBOM != "")
                            {
                                break;
                            }
                        }
                    }
                    else //UseConfigurator._V30
                    {
                        SetupConfigurator(ConfiguratorNoDomain, ConfigStruct, GetQuoteClientID(), false, true, true, false, lineItemMaster.UnitConfigLastModified, lineItemMaster.BrandID, lineItemMaster.IsDealerQuoteLine, false, null, lineItemMaster);
                        // Here the configurator can change or replace lineItemMaster through the
                        // ref, so the search runs over what it returned.
                        ConfiguratorNoDomain.GenerateBOM(ref lineItemMaster);
                        foreach (clsLineItem livalue in lineItemMaster)
                        {
                            sBOM = GetBOMForLineItem(livalue, lineItemID, pkGeneratedLineID);
                            if (sBOM != "")
                            {
                                break;
                            }
                        }
                    }
                    UpdateStateAfterConfigurator(ConfiguratorNoDomain, Configurator, false);
                }
                finally
                {
                    // Ticket #517595
                    // Restore previously removed services
                    lineItemMaster.RestoreServiceLines(removedServices);

                    // Runs even when the configurator throws, so an app domain it loaded is always
                    // released.
                    CleanupIfNeeded(ConfiguratorNoDomain, Configurator, oLocalDomain);
                }

                // The cursor is only reset inside the valid-data branch; when ValidData fails the
                // wait cursor set above stays in place.
                Cursor.Current = Cursors.Default;
            }

            return sBOM;
        }

        /// <summary>
        /// Depth-first search for the line with lineItemID under li; returns true as soon as it is
        /// found so callers can stop. Only the first matching line gets the cost.
        /// </summary>
        private bool SetLineItemPartCost(clsLineItem li, Guid lineItemID, MultiLevelBOMFlatList partCost)
        {
            bool bFound = false;
            if (li.LineItemID == lineItemID)
            {
                li.CostInformation = partCost;
                bFound = true;
            }
            else
            {
                foreach (clsLineItem liChild in li.LineItems)
                {
                    bFound = SetLineItemPartCost(liChild, lineItemID, partCost);
                    if (bFound)
                    {
                        break;
                    }
                }
            }

            return (bFound);
        }

        /// <summary>
        /// Top-level entry for the search above; stops at the first match, whether it is a
        /// top-level line or a descendant.
        /// </summary>
        private void SetLineItemPartCost(clsLineItemMaster lim, Guid lineItemID, MultiLevelBOMFlatList partCost)
        {
            foreach (clsLineItem li in lim.LineItems)
            {
                if (li.LineItemID == lineItemID)
                {
                    li.CostInformation = partCost;
                    return;
                }

                foreach (clsLineItem liChild in li.LineItems)
                {
                    if (SetLineItemPartCost(liChild, lineItemID, partCost))
                    {
                        return;
                    }
                }
            }
        }

        /// <summary>
        /// The BOM has been generated for the call to GenerateBOM, scan for the line item that needs to be sent back.
        /// If the id passed in is empty, then the line item was a composite line, or the first line in the results was
        /// being asked for.
        /// </summary>
        private string GetBOMForLineItem(clsLineItem oLineItem, Guid IDToFind, string pkGeneratedLineID)
        {
            // A line matches either by ID or, for PK-generated lines, by PKGeneratedLineID. The
            // empty check keeps a null or empty ID from matching lines whose PKGeneratedLineID is
            // also empty.
            if (oLineItem.LineItemID == IDToFind || (oLineItem.IsPKGenerated &&
                !string.IsNullOrEmpty(pkGeneratedLineID) && pkGeneratedLineID == oLineItem.PKGeneratedLineID))
            {
                return oLineItem.BOMXML;
            }

            string sBOM = "";
            // Depth-first, returning the first non-empty BOM; "" means nothing matched in this
            // subtree.
            foreach (clsLineItem li in oLineItem.LineItems)
            {
                sBOM = GetBOMForLineItem(li, IDToFind, pkGeneratedLineID);
                if (sBOM != "")
                {
                    return sBOM;
                }
            }

            return sBOM;
        }

        /// <summary>
        /// Generates the BOM for the Whole line item master sent.  The call to the configurator
        /// needs to return the BOM for the entire lim.
        /// </summary>
        /// <returns>The multilevelbom for all the lines sent containted in a single string.</returns>
        public string GenerateBOM(clsLineItemMaster oLIM)
        {
            string sBOM = "";

            Cursor.Current = Cursors.WaitCursor;
            if (ValidData(oLIM))
            {
                List<clsLineItem> removedServices = null;

                // call configurator
                ConfiguratorStruct ConfigStruct =
                    ObtainConfiguratorStruct((oLDA ?? oDA).GetVersionInfo(oLIM.ConfiguratorVersion), m_bUseLatestPK, oLIM.ConfiguratorClass);

                // An empty ConfiguratorID means no configurator was resolved for this version, so
                // the default struct oCS is used instead. The single-line GenerateBOM has no such
                // fallback.
                if (ConfigStruct.ConfiguratorID == Guid.Empty)
                {
                    ConfigStruct = oCS;
                }

                AppDomain oLocalDomain;
                IConfigurator Configurator;
                IConfiguratorNoDomain ConfiguratorNoDomain;
                RetrieveConfigurator(ConfigStruct, out ConfiguratorNoDomain, out Configurator, out oLocalDomain);

                try
                {
                    // Ticket #517595
                    // Remove all service lines before sending to configurator. No configurator likes having
                    // service lines in the LIM that it doesn't know about.
                    removedServices = oLIM.RemoveServiceLines();

                    if (Configurator != null)
                    {
                        SetupConfigurator(Configurator, ConfigStruct, GetQuoteClientID(), false, true, true, false, oLIM.UnitConfigLastModified, oLIM.BrandID, oLIM.IsDealerQuoteLine, oLocalDomain != null, null, oLIM);
                        var xml = oLIM.GetSerialization();
                        Configurator.GenerateBOM(ref xml);
                        clsLineItemMaster serializedLIM = new clsLineItemMaster();
                        serializedLIM.LoadSerialization(xml);
                        // The BOM covers the whole reloaded master, not a single line.
                        sBOM = ConfiguratorUtilities.GetMultiLevelBomXml(serializedLIM);
                    }
                    else
                    { //UseConfigurator._V30
                        SetupConfigurator(ConfiguratorNoDomain, ConfigStruct, GetQuoteClientID(), false, true, true, false, oLIM.UnitConfigLastModified, oLIM.BrandID, oLIM.IsDealerQuoteLine, false, null, oLIM);
                        ConfiguratorNoDomain.GenerateBOM(ref oLIM);
                        sBOM = ConfiguratorUtilities.GetMultiLevelBomXml(oLIM);
                    }

                    UpdateStateAfterConfigurator(ConfiguratorNoDomain, Configurator, false);
                }
                finally
                {
                    // Ticket #517595
                    // Restore previously removed services
                    oLIM.RestoreServiceLines(removedServices);

                    CleanupIfNeeded(ConfiguratorNoDomain, Configurator, oLocalDomain);
                }
            }

            Cursor.Current = Cursors.Default;
            return sBOM;
        }

        /// <summary>
        /// Generates the lead times for all lines through the configurator. The whold lim needs to be sent. Leadtimes are
        /// sent back to be assigned all line items in the lim on the interface.
        /// </summary>
        /// <returns>An xml containing the lines returned with their particular lead times.</returns>
        public string GenerateLeadTimes(clsLineItemMaster lim)
        {
            string leadtime = string.Empty;
            if (ValidData(lim))
            {
                // Starts as null so the finally can call RestoreServiceLines even when an
                // exception is thrown before the removal runs.
                List<clsLineItem> removedServices = null;
                ConfiguratorStruct ConfigStruct =
                    ObtainConfiguratorStruct((oLDA ?? oDA).GetVersionInfo(lim.ConfiguratorVersion), m_bUseLatestPK, lim.ConfiguratorClass);

                if (ConfigStruct.ConfiguratorID == Guid.Empty)
                {
                    ConfigStruct = oCS;
                }

                AppDomain oLocalDomain;
                IConfigurator Configurator;
                IConfiguratorNoDomain ConfiguratorNoDomain;
                RetrieveConfigurator(ConfigStruct, out ConfiguratorNoDomain, out Configurator, out oLocalDomain);

                try
                {
                    // Ticket #517595
                    // Remove all service lines before sending to configurator. No configurator likes having
                    // service lines in the LIM that it doesn't know about.
                    // This was inside the try block because if something goes wrong we don't have the opportunity to restore
                    // the removed lines to the original quote, causing merge errors and potential data loss.
                    removedServices = lim.RemoveServiceLines();

                    if (Configurator != null)
                    {
                        SetupConfigurator(Configurator, ConfigStruct, GetQuoteClientID(), false, true, true, false, lim.UnitConfigLastModified, lim.BrandID, lim.IsDealerQuoteLine, oLocalDomain != null, null, lim);
                        // Only the serialized copy goes to this interface, so lim is not changed
                        // by the call.
                        leadtime = Configurator.GetLeadTime(lim.GetSerialization());
                    }
                    else
                    {
                        SetupConfigurator(ConfiguratorNoDomain, ConfigStruct, GetQuoteClientID(), false, true, true, false, lim.UnitConfigLastModified, lim.BrandID, lim.IsDealerQuoteLine, false, null, lim);
                        leadtime = ConfiguratorNoDomain.GetLeadTime(lim);
                    }
                    UpdateStateAfterConfigurator(ConfiguratorNoDomain, Configurator, false);
                }
                finally
                {
                    // Ticket #517595
                    // Restore previously removed services
                    lim.RestoreServiceLines(removedServices);

                    CleanupIfNeeded(ConfiguratorNoDomain, Configurator, oLocalDomain);
                }
            }

            return leadtime;
        }

        /// <summary>
        /// Calls V30 or V40 configurator to Edit the LIM sent in.
        /// </summary>
        /// <param name="oIM">the object that will be changed in the configurator</param>
        /// <param name="KeepPrices">flag that will be sent to the configurator</param>
        /// <param name="ReadOnly">Flag that will be sent to the configurator to allow read only operation</param>
        /// <param name="LockMullType">Flag sent to configurator to make mull type not changeable.</param>
        /// <returns>Flag that indicates if the user accepted the changes made to the object.</returns>
        [Obsolete("Use CallConfiguratorEditLineItemMaster(CallConfiguratorEditParams) instead.")]
        public bool CallConfiguratorEditLineItemMaster(ref clsLineItemMaster oIM, bool KeepPrices, bool ReadOnly, bool LockMullType, bool KeepCustomerPrices)
        {
            var callConfigEditParams = new CallConfiguratorEditParams
            {
                KeepCustomerPrices = KeepCustomerPrices,
                KeepPrices = KeepPrices,
                LineItemMaster = oIM,
                LockMullType = LockMullType,
                ReadOnly = ReadOnly
            };
            var result = CallConfiguratorEditLineItemMaster(callConfigEditParams);
            oIM = callConfigEditParams.LineItemMaster; // Sync-back.
            m_bReadOnly = callConfigEditParams.ReadOnly; // Sync-back.
            return result;
        }

        public bool CallConfiguratorEditLineItemMaster(CallConfiguratorEditParams Params)
        {
            if (ValidData(Params.LineItemMaster, Params.InAssessmentMode) == false)
            {
                return false;
            }

            // Display a warning message and pause a few seconds so user can read the message (if a remoting PK)
            DisplayRemoteWarning();

            Cursor.Current = Cursors.WaitCursor;
            bool retVal = false;
            // Without a quote, numbering starts at 1, and AfterEditLineItemMaster then skips
            // renumbering because it only renumbers when the value is above 1.
            int nextMinorLineNumber = (m_oQuote == null ? 1 : m_oQuote.NextLineItemNumber);

            Guid pkVersion = Params.LineItemMaster.ConfiguratorVersion;
            ConfiguratorClasses configClass = Params.LineItemMaster.ConfiguratorClass;
            // A line that has an assessment but no configuration has no version of its own, so the
            // quote's assessment configurator version is used with the default configurator class.
            if (pkVersion == Guid.Empty && Params.InAssessmentMode.IsTrue())
            {
                pkVersion = Params.LineItemMaster.TouchQuote.AssessmentConfiguratorVersion;
                configClass = default(ConfiguratorClasses);
            }

            ConfiguratorStruct versioninfo = Params.OverrideConfiguratorStruct;
            if (versioninfo == null)
            {
                // We can provide our own configurator struct / pk, in which case we can skip trying to get the details off the LIM...
                versioninfo =
                    ObtainConfiguratorStruct((oLDA ?? oDA).GetVersionInfo(pkVersion), m_bUseLatestPK, configClass);
            }
            // An empty Version means the PK files for this line could not be found; the edit stops
            // before anything is changed.
            if (versioninfo.Version == Guid.Empty)
            {
                ZALDETIABox.Show(string.Format(Strings.TheEditUnitPKVersionMissingRequiredfiles, Params.LineItemMaster.ProductKnowledgeVer), Strings.PKMissingFile, MessageBoxButtons.OK);
                return false;
            }
            // Set before the transformation check, so m_bReadOnly reflects this call even when the
            // edit is blocked there.
            m_bReadOnly = Params.ReadOnly;

            // Check if line was done before a PK with a required transformation, and if it was,
            // block the edit
            if (CheckForTransformationPKOnEdit(Params.LineItemMaster, versioninfo))
            {
                return false;
            }

            var configParams = new ConfiguratorLineItemMasterParams();
            configParams.ConfiguratorCalledFromPurchaseView = Params.ConfiguratorCalledFromPurchaseView;

            // Snapshot taken before the configurator runs, so a cancelled or failed edit can be
            // rolled back and kept prices can be restored after an accepted one.
            PreEditLineItemMaster origLine = new PreEditLineItemMaster(Params.LineItemMaster, Params.KeepPrices, Params.KeepCustomerPrices);

            AppDomain localDomain;
            IConfigurator innerConfigurator;
            IConfiguratorNoDomain configuratorNoDomain;
            bool UsedCurrentPK = false;

            RetrieveConfiguratorWithWrapper(versioninfo, out configuratorNoDomain, out innerConfigurator, out localDomain, out UsedCurrentPK);

            // ...and call the configurator the way we're supposed to do it
            try
            {
                configParams.UpdatedPreferences = Params.UpdatedPreferences;
                configuratorNoDomain.AllowPerformanceDataToBeWritten = true;
                configuratorNoDomain.ConfigurationSessionPerformanceData = Params.ConfigurationSessionPerformanceData;
                configuratorNoDomain.ReadOnly = Params.ReadOnly;
                configuratorNoDomain.LockMullType = Params.LockMullType;
                configuratorNoDomain.AllowMultiSelect = Params.AllowMultiSelect;
                configuratorNoDomain.AllowChangeBrandOnEdit = Params.AllowChangeBrandOnEdit;
                SetupConfigurator(configuratorNoDomain, innerConfigurator, UsedCurrentPK, versioninfo, GetQuoteClientID(), false, Params.KeepPrices, Params.KeepCustomerPrices, false, Params.LineItemMaster.UnitConfigLastModified, Params.LineItemMaster.BrandID, Params.LineItemMaster.IsDealerQuoteLine, false, (localDomain != null), null, Params.LineItemMaster, Params.RunNomenclaturePKTest, true);

                configuratorNoDomain.ParentConfiguratorType = Params.ParentConfiguratorType;

                Params.SyncToLineItemMasterParams(configParams);
                configuratorNoDomain.PreferenceGroupsConfiguration = Params.PreferenceConfiguration;

                // Everything up to this point happens very quickly, we don't need the hourglass until the configurator is actually called
                Cursor.Current = Cursors.Default;
                retVal = configuratorNoDomain.EditLineItemMaster(configParams);

                // Copies results such as the edited master back out of configParams; the null and
                // retVal checks below depend on this having run.
                Params.SyncFromLineItemMasterParams(configParams);

                // If we shared out the PK, it should be safe to read data back out of it.
                if (UsedCurrentPK && UserConfigurationChanges != null)
                {
                    // An empty serialization clears UserConfigurationChanges instead of loading
                    // stale data. innerConfigurator is only read when UsedCurrentPK is set.
                    if (!string.IsNullOrEmpty(innerConfigurator.UserConfigurationChangesSerialized))
                    {
                        UserConfigurationChanges.LoadSerialization(innerConfigurator.UserConfigurationChangesSerialized);
                    }
                    else
                    {
                        UserConfigurationChanges = null;
                    }
                }

                UpdateStateAfterConfigurator(configuratorNoDomain, innerConfigurator, true);
            }
            catch (MissingPKException MPEx)
            {
                MessageBox.Show(MPEx.Message, Strings.EditLineItem, MessageBoxButtons.OK, MessageBoxIcon.Error);
                retVal = false;
            }
            finally
            {
                CleanupIfNeeded(configuratorNoDomain, innerConfigurator, localDomain);
            }

            // Fallback-if we got back any indication that the configurator failed, return original object state
            if (Params.LineItemMaster == null || retVal == false)
            {
                retVal = false;
                Params.LineItemMaster = origLine.OriginalLIM;
            }

            // Cleanup edit results.
            this.AfterEditLineItemMaster(Params.LineItemMaster, origLine, retVal,
                ref nextMinorLineNumber, GetQuoteClientID(), Params.KeepPrices, Params.KeepCustomerPrices);

            // If we added new lines by pressing the 'next part' button, need to add these to the quote now
            // all the dirty-checking is done.
            if (retVal == true && Params.AdditionalLines != null && Params.AdditionalLines.Count > 0)
            {
                AfterNewLineItems(Params.AdditionalLines, Params.LineItemMaster.LineItemMasterID,
                    versioninfo.ClassToLoad, Params.BaseLIMObjectForNewLine.Number);
            }

            if (retVal && Params.RunNomenclaturePKTest)
            {
                // Propagate back to the original in/out parameters since c# is dumb.
                Params.NomenclaturePKTestData = configParams.NomenclatureTestResults;
            }


            return retVal;
        }

        /// <summary>
        /// We're allowed to have more functionality here if the owner quote was made after the specified transformation PK
        /// series as opposed to a regular synthesis.
        /// </summary>
        private bool CheckForTransformationPKOnEdit(clsLineItemMaster line, ConfiguratorStruct versioninfo)
        {
            // With no PK version on the line there is nothing to compare with, so the edit is
            // never blocked.
            if (line.HasAssessmentWithoutConfiguration())
                return false; // n/a when there is no PK version of the line to compare with.

            // V1.3 of this ticket: check for any listing in the TP database where
            // the PK is superseded by the current PK but the PK we used when making
            // the line was created before this.  This allows for the PK against the
            // PK that was used in the quote line to be several steps behind the
            // globally latest one.
            if (line.ProductKnowledgeVer < versioninfo.PKVersion)
            {
                int idx = -1;
                IDataAccess.IDataAccess logicalDA = (oLDA ?? oDA);
                TransformationPKInfoList tpl = logicalDA.GetTransformationPKInfo();
                for (int i = 0; i < tpl.Count; i++)
                {
                    var ver = tpl[i];

                    if (ver.BrandID == line.BrandID &&
                        ver.PKVersion > line.ProductKnowledgeVer &&
                        ver.PKVersion <= versioninfo.PKVersion)
                    {
                        idx = ver.PKVersion;
                        break;
                    }
                }

                if (idx != -1)
                {
                    MessageBox.Show(Strings.TransformationRequiredOnEditMessage,
                        Strings.EditLineItem);
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Throws exception when the specified PK requires running in the main application domain and we're done considering
        /// the assessment controller as an alternative.
        /// </summary>
        private void ThrowIfUnableToUseAppDomain(bool useAppDomain)
        {
            // Throws only when both the app domain interface is needed and an assessment
            // controller is set.
            if (useAppDomain && AssessmentConfiguratorController != null)
            {
                throw new ApplicationException("The specified configurator and PK version require the app domain interface and cannot be used in with the assessment controller.");
            }
        }

        /// <summary>
        /// Callback from ExecuteConfigurator that excapsulates the logic we would like to blindly apply to every configurator call
        /// we make within the Client.
        /// </summary>
        private void AfterEditLineItemMaster(clsLineItemMaster updatedLine, PreEditLineItemMaster originalLine, bool accepted, ref int nextMinorLineNumber, Guid clientID, bool keepOverrideDealerPrice, bool keepOverrideCustomerPrice)
        {
            // Instance shortcut that passes this object's quote and its own update and latest-PK
            // callbacks to the static overload.
            AfterEditLineItemMaster(updatedLine, originalLine, accepted, ref nextMinorLineNumber, clientID, keepOverrideDealerPrice, keepOverrideCustomerPrice, m_oQuote, UpdateLIs, AcquireDataFromLatestPK);
        }

        /// <summary>
        /// Callback from ExecuteConfigurator that excapsulates the logic we would like to blindly apply to every configurator call
        /// we make within the Client.
        /// </summary>
        public static void AfterEditLineItemMaster(clsLineItemMaster updatedLine, PreEditLineItemMaster originalLine, bool accepted, ref int nextMinorLineNumber, Guid clientID, bool keepOverrideDealerPrice, bool keepOverrideCustomerPrice, clsQuotation quote, Action<clsLineItemMaster, Guid, bool, bool> updateLIsDelegate, Func<clsLineItemMaster, bool, bool, bool> acquireDataFromLatestPKDelegate)
        {
            // Update line number (Saved Items may have 0)
            if (accepted)
            {
                bool pkPreFinish = false;
                bool preFinish = false;
                bool extendWarranty = false;

                // Only do minor sequencing for booked/in-process quotes.
                if (quote != null)
                {
                    // Renumbering happens only once the quote has been ordered or booked;
                    // otherwise line numbers are left as the configurator set them.
                    if (quote.FirstOrderDate != DateTime.MinValue ||
                        quote.WasBooked == true)
                    {
                        // Values of 1 or less mean there is no quote-level counter to continue
                        // from.
                        if (nextMinorLineNumber > 1)
                        {
                            foreach (clsLineItem livalue in updatedLine.LineItems)
                            {
                                SetLineItemNumber(ref nextMinorLineNumber, livalue);
                            }
                        }
                    }
                }

                // Only the first top-level line gets the flags. The finish flags are OR-ed across
                // its direct children only, so one pre-finished child marks the parent. With no
                // children, all three flags end up cleared.
                if (updatedLine.LineItems.Count > 0)
                {
                    if (((clsLineItem)updatedLine.LineItems[0]).LineItems.Count > 0) //Pass Up Pre Fin Data from line item children
                    {
                        foreach (clsLineItem childItem in ((clsLineItem)updatedLine.LineItems[0]).LineItems)
                        {
                            pkPreFinish |= childItem.PKPreFinished;
                            preFinish |= childItem.PreFinished;

                            // ticket 1000529
                            extendWarranty |= childItem.PKExtendedInstallWarranty;

                        }
                    }
                    // The PK finish flag is written only for unit or composite lines, while
                    // PreFinished and the warranty flag are always overwritten.
                    if (((clsLineItem)updatedLine.LineItems[0]).HasUnitOrCompositeLines())
                    {
                        ((clsLineItem)updatedLine.LineItems[0]).PKPreFinished = pkPreFinish;
                    }
                    ((clsLineItem)updatedLine.LineItems[0]).PreFinished = preFinish;

                    // ticket 1000529
                    ((clsLineItem)updatedLine.LineItems[0]).PKExtendedInstallWarranty = extendWarranty;
                }
            }

            AfterUpdateLineItemMaster(updatedLine, originalLine, accepted, clientID, keepOverrideDealerPrice, keepOverrideCustomerPrice, false, true, quote, updateLIsDelegate, acquireDataFromLatestPKDelegate);
        }

        /// <summary>
        /// Callback from ExecuteConfigurator that excapsulates the logic we would like to blindly apply to every configurator call
        /// we make within the Client.
        /// </summary>
        private void AfterUpdateLineItemMaster(clsLineItemMaster updatedLine, PreEditLineItemMaster originalLine, bool accepted, Guid clientID, bool keepOverrideDealerPrice, bool keepOverrideCustomerPrice, bool ignoreOtherConfigTypes, bool acquireDataFromLatestPK)
        {
            AfterUpdateLineItemMaster(updatedLine, originalLine, accepted, clientID, keepOverrideDealerPrice, keepOverrideCustomerPrice, ignoreOtherConfigTypes, acquireDataFromLatestPK, m_oQuote, UpdateLIs, AcquireDataFromLatestPK);
        }

        /// <summary>
        /// Callback from ExecuteConfigurator that excapsulates the logic we would like to blindly apply to every configurator call
        /// we make within the Client.
        /// </summary>
        public static void AfterUpdateLineItemMaster(clsLineItemMaster updatedLine, PreEditLineItemMaster originalLine, bool accepted, Guid clientID, bool keepOverrideDealerPrice, bool keepOverrideCustomerPrice, bool ignoreOtherConfigTypes, bool acquireDataFromLatestPK, clsQuotation quote, Action<clsLineItemMaster, Guid, bool, bool> updateLIsDelegate, Func<clsLineItemMaster, bool, bool, bool> acquireDataFromLatestPKDelegate)
        {
            if (accepted)
            {
                // Restore default states on line items
                originalLine.RestoreOnAcceptEdit(updatedLine);

                // Stamp the time of the PK modification
                updatedLine.LastPKModification = GetCurrentTime();

                if (!ignoreOtherConfigTypes && updateLIsDelegate != null)
                {
                    updateLIsDelegate(updatedLine, clientID, keepOverrideDealerPrice, keepOverrideCustomerPrice);
                }

                // Copy managed accessories from quote -> new line item master
                if (quote != null && quote.ManagedAccessories.Count > 0)
                {
                    ManagedAccessoryHelpers.SetMangedAccessories(updatedLine, quote.ManagedAccessories, quote);
                }

                if (acquireDataFromLatestPK && acquireDataFromLatestPKDelegate != null)
                {
                    acquireDataFromLatestPKDelegate(updatedLine, keepOverrideDealerPrice, keepOverrideCustomerPrice);
                }
            }
            else
            {
                // On cancel, the original line is restored and no delegate runs.
                originalLine.RestoreOnCancelEdit();
            }
        }

        /// <summary>
        /// Depth-first, parent before children. Only numbers that are at or above the counter are
        /// replaced, so lines that already have lower numbers keep them and do not use up a number.
        /// For example, with the counter at 10, lines numbered 3, 12 and 15 become 3, 10 and 11,
        /// and the counter ends at 12.
        /// </summary>
        private static void SetLineItemNumber(ref int NextMinorNumber, clsLineItem oLI)
        {
            if (oLI.Number >= NextMinorNumber)
            {
                oLI.Number = NextMinorNumber;
                NextMinorNumber++;
            }
            foreach (clsLineItem childli in oLI.LineItems)
            {
                SetLineItemNumber(ref NextMinorNumber, childli);
            }
        }

        /// <summary>
        /// Calls V30 or V40 Configurator to check the data of a given line item master and import any changes.
        /// </summary>
        /// <param name="oIM">the object that will be changed in the configurator</param>
        /// <param name="namevalues">the xml of any vlues that changed applying a different valueset.</param>
        /// <returns>Flag that indicates if the user accepted the changes made to the object.</returns>
        public bool SetPKData(ref clsLineItemMaster oIM, NameGuidValueList namevalues)
        {
            Cursor.Current = Cursors.WaitCursor;
            bool retVal = false;
            // Both stay true, so this refresh always keeps overridden dealer and customer prices.
            bool keepOverrideDealerPrice = true;
            bool keepOverrideCustomerPrice = true;
            if (ValidData(oIM))
            {
                ConfiguratorStruct ConfigStruct =
                    ObtainConfiguratorStruct((oLDA ?? oDA).GetVersionInfo(oIM.ConfiguratorVersion), m_bUseLatestPK, oIM.ConfiguratorClass);

                AppDomain oLocalDomain;
                IConfigurator Configurator;
                IConfiguratorNoDomain ConfiguratorNoDomain;
                RetrieveConfigurator(ConfigStruct, out ConfiguratorNoDomain, out Configurator, out oLocalDomain);

                // Snapshot taken before the call, so AfterUpdateLineItemMaster can roll back on
                // failure.
                var origLine = new PreEditLineItemMaster(oIM, keepOverrideDealerPrice, keepOverrideCustomerPrice);

                try
                {
                    if (Configurator != null)
                    {
                        SetupConfigurator(Configurator, ConfigStruct, GetQuoteClientID(), false, keepOverrideDealerPrice, keepOverrideCustomerPrice, false, oIM.UnitConfigLastModified, oIM.BrandID, oIM.IsDealerQuoteLine, oLocalDomain != null, null, oIM);
                        var xml = oIM.GetSerialization();
                        Cursor.Current = Cursors.Default;
                        retVal = Configurator.SetPKData(ref xml, namevalues.GetSerialization()); //lim passed as a string and needs to be converted
                        // oIM is replaced by a new object, so callers must use the ref value that
                        // comes back, not an older reference.
                        oIM = new clsLineItemMaster();
                        oIM.LoadSerialization(xml);
                    }
                    else
                    { //UseConfigurator._V30
                        SetupConfigurator(ConfiguratorNoDomain, ConfigStruct, GetQuoteClientID(), false, keepOverrideDealerPrice, keepOverrideCustomerPrice, false, oIM.UnitConfigLastModified, oIM.BrandID, oIM.IsDealerQuoteLine, false, null, oIM);
                        Cursor.Current = Cursors.Default;
                        retVal = ConfiguratorNoDomain.SetPKData(ref oIM, namevalues.GetSerialization());
                    }
                    UpdateStateAfterConfigurator(ConfiguratorNoDomain, Configurator, false);
                }
                finally
                {
                    CleanupIfNeeded(ConfiguratorNoDomain, Configurator, oLocalDomain);
                }

                // Counts as accepted only if oIM is not null and the configurator returned true.
                // The final false skips fetching data from the latest PK during this refresh.
                this.AfterUpdateLineItemMaster(oIM, origLine, (oIM != null) && retVal, GetQuoteClientID(), keepOverrideDealerPrice, keepOverrideCustomerPrice, false, false);

            }

            return retVal;
        }
        #endregion // End External functions

    }  // end class
}   // end namespace
