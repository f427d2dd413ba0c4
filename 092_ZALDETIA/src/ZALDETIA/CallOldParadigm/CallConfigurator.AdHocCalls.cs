/*
 * Runs one-off configurator operations on quotation line items: reconstructing a serialized
 * configuration, running a custom function, generating a BOM, translating a description, copying a
 * master, and applying quantity or global changes. It also collects drawing containers. The
 * operations share one sequence. ObtainConfiguratorStruct picks a configurator.
 * RetrieveConfigurator returns an IConfigurator or an IConfiguratorNoDomain together with an
 * AppDomain. SetupConfigurator primes the configurator, the operation runs, and CleanupIfNeeded
 * releases it in a finally block. Where an IConfigurator is used, data crosses as serialized
 * strings and is reloaded into fresh objects; the no-domain interface receives the objects
 * themselves. The copy, quantity and global-change paths take a PreEditLineItemMaster snapshot
 * before the call and finish through AfterUpdateLineItemMaster.
 */
using AppDomain = System.AppDomain;
using Guid = System.Guid;
using Thread = System.Threading.Thread;
using ParameterizedThreadStart = System.Threading.ParameterizedThreadStart;
using ASITBox = ZALDETIA.CommonLibrary.ASITBox;
using ConfiguratorTypes = ZALDETIA.CommonLibrary.ConfiguratorTypes;
using DateTime = System.DateTime;
using Exception = System.Exception;
using MissingPKException = ZALDETIA.CommonLibrary.MissingPKException;
using ConfiguratorClasses = ZALDETIA.CommonLibrary.ConfiguratorClasses;

namespace ZALDETIA.CallOldParadigm
{
    #region CallConfigurator class
    public partial class CallConfigurator
    {
        #region Methods for User "Ad-Hoc" calling of Translate, Reconstruct, Update, etc.

        // used purely to reconstruct a serialized configuration.
        public ParadigmPlus.PKTestingReconstructConfigurationOutput ReconstructConfiguration(CallConfiguratorUpdatePKToLatestParams mainParams)
        {
            // Nothing is reconstructed unless ValidData accepts the master; otherwise RetVal stays
            // null and is returned as is.
            CommonLibrary.Quotation.clsLineItemMaster LIM = mainParams.LineItemMaster;
            ParadigmPlus.PKTestingReconstructConfigurationOutput RetVal = null;
            if (ValidData(LIM))
            {
                ConfiguratorStruct CS = ObtainConfiguratorStruct(oCS, false, LIM.ConfiguratorClass);

                AppDomain tmpAppDomain;
                ParadigmPlus.IConfigurator tmpIConfigNet;
                ParadigmPlus.IConfiguratorNoDomain tmpIConfig;
                // The branch below tests tmpIConfigNet and otherwise uses tmpIConfig without a
                // check, so a null tmpIConfigNet means tmpIConfig must be set.
                RetrieveConfigurator(CS, out tmpIConfig, out tmpIConfigNet, out tmpAppDomain);
                // The parameter object is built once: the IConfigurator branch sends it as a
                // serialized string, while the other branch passes the object itself.
                ParadigmPlus.UpdateProductKnowledgeParams upkParams = new ParadigmPlus.UpdateProductKnowledgeParams(
                    LIM, string.Empty, mainParams.IgnoreChangedPKData, mainParams.RunNomenclaturePKTest, mainParams.ForCopy,
                    mainParams.CalculateQASnapshot, mainParams.InputQASnapshotSerialized, mainParams.AnswerUnansweredQuestions);
                try
                {
                    if (tmpIConfigNet != null)
                    {
                        // The argument tmpAppDomain != null tells setup whether
                        // RetrieveConfigurator returned an AppDomain; the no-domain branch passes
                        // a plain false in that position.
                        SetupConfigurator(tmpIConfigNet, CS, GetQuoteClientID(), false, mainParams.KeepPrices, mainParams.KeepCustomerPrices, true, LIM.UnitConfigLastModified, LIM.BrandID, LIM.IsDealerQuoteLine, (tmpAppDomain != null), null, LIM, mainParams.RunNomenclaturePKTest);

                        tmpIConfigNet.ParentConfiguratorType = mainParams.ParentConfiguratorType;
                        // A value of -1 or below skips the override. For example, an
                        // OverriddenMinorLineNumber of 3 sets NextMinorLineNumber to 3, while -1
                        // leaves the configurator's own numbering.
                        if (mainParams.OverriddenMinorLineNumber > -1)
                        {
                            tmpIConfigNet.NextMinorLineNumber = (int)mainParams.OverriddenMinorLineNumber;
                        }

                        LIM.GetSerialization();
                        tmpIConfigNet.AllowPerformanceDataToBeWritten = true;
                        // Conformance rules are sent only when the list is non-null and has at
                        // least one entry; otherwise PKConformanceRulesSerialized is left
                        // untouched.
                        if (mainParams.ConformanceRulesToRun != null && mainParams.ConformanceRulesToRun.Count > 0)
                            tmpIConfigNet.PKConformanceRulesSerialized = mainParams.ConformanceRulesToRun.GetSerialization();
                        string SerializedUpkParams = upkParams.GetSerialization();
                        // Only the serialized parameters travel; the output object comes back as
                        // the return value and the master is not reloaded here.
                        RetVal = tmpIConfigNet.ReconstructConfiguration(SerializedUpkParams);
                    }
                    else
                    {
                        SetupConfigurator(tmpIConfig, CS, GetQuoteClientID(), false, mainParams.KeepPrices, mainParams.KeepCustomerPrices, true, LIM.UnitConfigLastModified, LIM.BrandID, LIM.IsDealerQuoteLine, false, null, LIM, mainParams.RunNomenclaturePKTest);

                        tmpIConfig.ParentConfiguratorType = mainParams.ParentConfiguratorType;
                        if (mainParams.OverriddenMinorLineNumber > -1)
                        {
                            tmpIConfig.NextMinorLineNumber = (int)mainParams.OverriddenMinorLineNumber;
                        }
                        tmpIConfig.AllowPerformanceDataToBeWritten = true;
                        if (mainParams.ConformanceRulesToRun != null && mainParams.ConformanceRulesToRun.Count > 0)
                            tmpIConfig.PKConformanceRulesSerialized = mainParams.ConformanceRulesToRun.GetSerialization();
                        RetVal = tmpIConfig.ReconstructConfiguration(upkParams);
                    }
                }
                finally
                {
                    // CleanupIfNeeded runs whether or not reconstruction throws, so the
                    // configurator and AppDomain are released on every path after retrieval.
                    CleanupIfNeeded(tmpIConfig, tmpIConfigNet, tmpAppDomain);
                }
            }
            return RetVal;
        }

        private bool VerifyPKIsAvailable(int pkVersionNumber, int brandID, Guid configuratorID, int configuratorVersionNumber)
        {
            // Returns false without any lookup when oLDA is null; otherwise CheckForPKVersion
            // decides, with the brand wrapped in a one-element list.
            bool hasPK = false;
            if (oLDA != null)
            {
                hasPK = oLDA.CheckForPKVersion(configuratorID, pkVersionNumber, true, false, new System.Collections.Generic.List<int> { brandID });
            }
            return hasPK;
        }

        public object RunCustomPKFunction(int brandID, int libraryId, string functionName, bool createWindowgroupFromFirstParameter, object[] parameters)
        {
            object RetVal = null;
            // No line item is involved, so the Primary class is requested, and setup gets
            // Guid.Empty, DateTime.MinValue and the caller's brand.
            ConfiguratorStruct CS = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, ConfiguratorClasses.Primary);

            AppDomain tmpAppDomain;
            ParadigmPlus.IConfigurator tmpIConfigNet;
            ParadigmPlus.IConfiguratorNoDomain tmpIConfig;

            RetrieveConfigurator(CS, out tmpIConfig, out tmpIConfigNet, out tmpAppDomain);

            try
            {
                // Only the no-domain interface runs the function. When just an IConfigurator comes
                // back, nothing is called and null is returned, though
                // UpdateStateAfterConfigurator still runs.
                if (tmpIConfig != null)
                {
                    SetupConfigurator(tmpIConfig, CS, Guid.Empty, false, false, false, false, DateTime.MinValue, brandID, false, false);

                    RetVal = tmpIConfig.RunCustomPKFunction(libraryId, functionName, createWindowgroupFromFirstParameter, parameters);
                }
                UpdateStateAfterConfigurator(tmpIConfig, tmpIConfigNet, false);
            }
            finally
            {
                CleanupIfNeeded(tmpIConfig, tmpIConfigNet, tmpAppDomain);
            }
            return RetVal;
        }

        public bool GenerateBOMFromUnitConfiguration(ref CommonLibrary.Quotation.clsLineItemMaster oIM,
            Guid clientID)
        {
            bool RetVal = false;
            // oIM is dereferenced for its ConfiguratorClass before anything else, so callers must
            // pass a master.
            ConfiguratorStruct CS = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, oIM.ConfiguratorClass);

            AppDomain tmpAppDomain;
            ParadigmPlus.IConfigurator tmpIConfigNet;
            ParadigmPlus.IConfiguratorNoDomain tmpIConfig;

            RetrieveConfigurator(CS, out tmpIConfig, out tmpIConfigNet, out tmpAppDomain);

            try
            {
                if (tmpIConfigNet != null)
                {
                    SetupConfigurator(tmpIConfigNet, CS, clientID, false, false, false, false,
                        oIM.UnitConfigLastModified, oIM.BrandID, oIM.IsDealerQuoteLine, tmpAppDomain != null);
                    // The master crosses as a string that GenerateBOMForUnitConfig may rewrite.
                    // The result is loaded into a new clsLineItemMaster, which replaces the
                    // caller's reference through ref.
                    string strSerialized = oIM.GetSerialization();
                    RetVal = tmpIConfigNet.GenerateBOMForUnitConfig(ref strSerialized);
                    oIM = new CommonLibrary.Quotation.clsLineItemMaster();
                    oIM.LoadSerialization(strSerialized);
                }
                else
                {
                    SetupConfigurator(tmpIConfig, CS, clientID, false, false, false, true,
                        oIM.UnitConfigLastModified, oIM.BrandID, oIM.IsDealerQuoteLine);
                    // Here the master itself is passed by ref, so the configurator can replace the
                    // caller's instance directly.
                    RetVal = tmpIConfig.GenerateBOMForUnitConfig(ref oIM);
                }
                UpdateStateAfterConfigurator(tmpIConfig, tmpIConfigNet, false);
            }
            finally
            {
                CleanupIfNeeded(tmpIConfig, tmpIConfigNet, tmpAppDomain);
            }

            if (RetVal)
            // If update succeeded then update LIM
            {
                // UpdateLIs receives the master returned by the configurator, not necessarily the
                // instance originally passed in.
                if (oIM != null)
                    UpdateLIs(oIM, clientID,
                        false, false);
            }
            return RetVal;
        }

        public CommonLibrary.TranslatorReturnCodes TranslateLineItemDescription(ParadigmPlus.
            CallConfiguratorTranslateLineItemDescriptionParams mainParams)
        {
            CommonLibrary.TranslatorReturnCodes RetVal = CommonLibrary.TranslatorReturnCodes.UNKNOWN;
            // Both keep flags are fixed to true for every translation, whatever the caller wants.
            bool tmpKeepPrices = true;
            bool tmpKeepCustomerPrices = true;
            // mainParams.LineItemMaster is read here and again for date, brand and dealer flag, so
            // it must be set before calling.
            ConfiguratorStruct CS = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, mainParams.LineItemMaster.ConfiguratorClass);

            AppDomain tmpAppDomain;
            ParadigmPlus.IConfigurator tmpIConfigNet;
            ParadigmPlus.IConfiguratorNoDomain tmpIConfig;

            RetrieveConfigurator(CS, out tmpIConfig, out tmpIConfigNet, out tmpAppDomain);

            try
            {
                if (tmpIConfigNet != null)
                {
                    SetupConfigurator(tmpIConfigNet, CS, mainParams.ClientID, false, tmpKeepPrices, tmpKeepCustomerPrices, true, mainParams.LineItemMaster.UnitConfigLastModified, mainParams.LineItemMaster.BrandID, mainParams.LineItemMaster.IsDealerQuoteLine, (tmpAppDomain != null));
                    tmpIConfigNet.ParentConfiguratorType = mainParams.ParentConfiguratorType;
                    // The whole parameter object, master included, is serialized. The string
                    // returned by ref is loaded back into mainParams, so the caller sees the
                    // results in the object it passed.
                    string tmpSerializedParams = mainParams.GetSerialization();
                    RetVal = tmpIConfigNet.TranslateLineItemDescription(ref tmpSerializedParams);
                    mainParams.LoadSerialization(tmpSerializedParams);
                }
                else
                {
                    SetupConfigurator(tmpIConfig, CS, mainParams.ClientID, false, tmpKeepPrices, tmpKeepCustomerPrices, true, mainParams.LineItemMaster.UnitConfigLastModified, mainParams.LineItemMaster.BrandID, mainParams.LineItemMaster.IsDealerQuoteLine);
                    tmpIConfig.ParentConfiguratorType = mainParams.ParentConfiguratorType;
                    // The no-domain interface works on mainParams directly, so results land there
                    // without a reload.
                    RetVal = tmpIConfig.TranslateLineItemDescription(mainParams);
                }
                UpdateStateAfterConfigurator(tmpIConfig, tmpIConfigNet, false);
            }
            finally
            {
                CleanupIfNeeded(tmpIConfig, tmpIConfigNet, tmpAppDomain);
            }
            return RetVal;
        }

        public bool UpdateLIMForCopy(ParadigmPlus.CallConfiguratorCopyParams copyParams)
        {
            bool RetVal = false;

            if (ValidData(copyParams.LineItemMaster, ParadigmPlus.AssessmentModes.No))
            {
                // With UseThreadedDialog, the copy is wrapped in a named Thread whose start method
                // is UpdateLIMForCopyThread and handed to ASITBox.Show with copyParams. Otherwise
                // the copy runs on the calling thread.
                if (copyParams.UseThreadedDialog)
                {
                    Thread CopyThread = new Thread(new ParameterizedThreadStart(UpdateLIMForCopyThread));
                    CopyThread.Name = "UpdateLIMForCopyThread";
                    ASITBox.Show(CopyThread, CallParadigmResources.Strings.CopyingLineItem, AppName, copyParams);
                }
                else
                {
                    UpdateLIMForCopyThread(copyParams);
                }

                // Success is read back from copyParams: UpdateLIMForCopyThread writes the copied
                // master there, or null when the copy failed or a MissingPKException was caught.
                if (copyParams.LineItemMaster != null)
                {
                    RetVal = true;
                }
            }
            else
            {
                copyParams.ErrorMessage = CallParadigmResources.Strings.FailedToAddLineItemCauseMissingUnitConfig;
            }
            return RetVal;
        }

        /// <summary>
        /// Updates a line item tree recursively. A line is rebuilt only when its UpdateLine flag is
        /// set, then each child is visited with this line as its parent. The result is the OR of
        /// all calls, so it is true if any line in the subtree reported true.
        /// </summary>
        private bool UpdateLI(
            ref CommonLibrary.Quotation.clsLineItem oLI,
            Guid gClientID,
            bool KeepPrices,
            bool KeepCustomerPrices,
            int iBrandID,
            CommonLibrary.Quotation.clsLineItem ParentLine)
        {
            bool RetVal = false;

            #region Update the Line

            if (oLI.UpdateLine)
            {
                // The configurator comes from the newest version of the line's ConfiguratorID,
                // read through oLDA when it is set and through oDA otherwise.
                ConfiguratorStruct CS = ObtainConfiguratorStruct((oLDA ?? (ZALDETIA.IDataAccess.IDataAccess)oDA)
                    .GetNewestVersion(oLI.ConfiguratorID), m_bUseLatestPK, ConfiguratorClasses.Primary);

                AppDomain tmpAppDomain;
                ParadigmPlus.IConfigurator tmpIConfigNet;
                ParadigmPlus.IConfiguratorNoDomain tmpIConfig;

                RetrieveConfigurator(CS, out tmpIConfig, out tmpIConfigNet, out tmpAppDomain);

                try
                {
                    if (tmpIConfigNet != null)
                    {
                        SetupConfigurator(tmpIConfigNet, CS, gClientID, oLI.SpecialOrderUnit, KeepPrices, KeepCustomerPrices, false, DateTime.MinValue, iBrandID, false, (tmpAppDomain != null));
                        string vstrLI = oLI.GetSerialization();
                        // When a parent is given, its serialization goes into
                        // IValueAdd.ParentLineItemSerial. A failing cast or serialization is
                        // swallowed, so the update still runs.
                        if (ParentLine != null)
                        {
                            try
                            {
                                ((ParadigmPlus.IValueAdd)tmpIConfigNet).ParentLineItemSerial = ParentLine.GetSerialization();
                            }
                            catch
                            {
                                // Parent Line Doesn't Exist
                            }
                        }
                        // CalculatePrice is read before the line is serialized. The returned
                        // string is loaded into a new clsLineItem, which is why oLI is a ref
                        // parameter.
                        RetVal = tmpIConfigNet.UpdateLineItem(ref vstrLI, oLI.CalculatePrice);
                        oLI = new CommonLibrary.Quotation.clsLineItem();
                        oLI.LoadSerialization(vstrLI);
                    }
                    else
                    {
                        SetupConfigurator(tmpIConfig, CS, gClientID, oLI.SpecialOrderUnit, KeepPrices, KeepCustomerPrices, false, DateTime.MinValue, iBrandID, false, false);
                        if (ParentLine != null)
                        {
                            try
                            {
                                ((ParadigmPlus.IValueAdd)tmpIConfig).ParentLineItemSerial = ParentLine.GetSerialization();
                            }
                            catch
                            {
                                // Parent Line Doesn't Exist
                            }
                        }
                        RetVal = tmpIConfig.UpdateLineItem(ref oLI, oLI.CalculatePrice);
                    }

                    UpdateStateAfterConfigurator(tmpIConfig, tmpIConfigNet, false);
                }
                finally
                {
                    CleanupIfNeeded(tmpIConfig, tmpIConfigNet, tmpAppDomain);
                }
            }
            #endregion

            #region And/or Update Children

            // The loop goes by index because children may be swapped for new instances. Count
            // stays fixed, since each removal is matched by an insert at the same index.
            for (int vl = 0; vl < oLI.LineItems.Count; vl++)
            {
                CommonLibrary.Quotation.clsLineItem oLIChild = oLI.LineItems[vl];
                if (oLIChild.UpdateLine)
                {
                    // The recursive call can replace oLIChild with a new object through ref, so
                    // the old one is removed and the result reinserted at vl. Example: children A,
                    // B, C with B flagged become A, B', C.
                    oLI.LineItems.Remove(oLIChild);
                    RetVal |= UpdateLI(ref oLIChild, gClientID, KeepPrices, KeepCustomerPrices, iBrandID, oLI);
                    if (oLIChild.ConfiguratorType != ConfiguratorTypes.SERIES)
                    {
                        // don't update a series line with subsequent generation pieces in backwards compatibility.
                        oLIChild.UpdateLine = false;
                    }
                    oLI.LineItems.Insert(vl, oLIChild);
                }
                else
                {
                    // With UpdateLine false, the recursive call skips rebuilding this child and
                    // only descends into its children. The instance already in the list therefore
                    // stays current.
                    RetVal |= UpdateLI(ref oLIChild, gClientID, KeepPrices, KeepCustomerPrices, iBrandID, oLI);
                }
            }
            #endregion

            return RetVal;
        }

        /// <summary>
        /// Serve as a container to copy the line item master with a thread that has a progress dialog
        /// </summary>
        /// <param name="args">Arguments needed to copy a line item master</param>
        private void UpdateLIMForCopyThread(object args)
        {
            // The argument arrives as object because this method is also a
            // ParameterizedThreadStart target. Null fails here with a resource message, and any
            // other type fails at the cast below.
            if (args == null)
            {
                throw new Exception(CallParadigmResources.Strings.LineItemMasterCopyParamNotSet);
            }

            ParadigmPlus.CallConfiguratorCopyParams tmpParams = (ParadigmPlus.CallConfiguratorCopyParams)args;

            bool RetVal = false; // API method return value
            CommonLibrary.Quotation.clsLineItemMaster liMaster = tmpParams.LineItemMaster;
            bool tmpKeepPrices = tmpParams.KeepPrices;
            bool tmpKeepCustomerPrices = tmpParams.KeepCustomerPrices;

            Guid tmpConfigVersion = liMaster.GetConfiguratorVersionForUpdates();
            ConfiguratorStruct CS = ObtainConfiguratorStruct((oLDA ?? (ZALDETIA.IDataAccess.IDataAccess)oDA)
                .GetVersionInfo(tmpConfigVersion), m_bUseLatestPK, liMaster.ConfiguratorClass);

            AppDomain tmpAppDomain;
            ParadigmPlus.IConfigurator tmpIConfigNet;
            ParadigmPlus.IConfiguratorNoDomain tmpIConfig;

            RetrieveConfigurator(CS, out tmpIConfig, out tmpIConfigNet, out tmpAppDomain);
            // The snapshot is taken before the configurator sees the master. It reaches
            // AfterUpdateLineItemMaster together with the final master, whether the copy succeeded
            // or failed.
            PreEditLineItemMaster oPreOverride = new PreEditLineItemMaster(liMaster, tmpKeepPrices, tmpKeepCustomerPrices);

            try
            {
                if (tmpIConfigNet != null)
                {
                    SetupConfigurator(tmpIConfigNet, CS, GetQuoteClientID(), false, tmpKeepPrices, tmpKeepCustomerPrices, false,
                        DateTime.MinValue, liMaster.GetBrandIDForUpdates(), liMaster.IsDealerQuoteLine, (tmpAppDomain != null));
                    // The params object is made to carry liMaster before serializing, so the whole
                    // copy request crosses as one string.
                    tmpParams.LineItemMaster = liMaster;
                    tmpIConfigNet.ParentConfiguratorType = tmpParams.ParentConfiguratorType;
                    string tmpSerialized = tmpParams.GetSerialization();
                    // liMaster is cleared before the call and refilled from a freshly loaded
                    // CallConfiguratorCopyParams only on success, so a false result leaves it
                    // null.
                    liMaster = null;
                    RetVal = tmpIConfigNet.UpdateLineItemMasterForCopy(ref tmpSerialized);
                    if (RetVal)
                    {
                        ParadigmPlus.CallConfiguratorCopyParams tmpCopyParams = new ParadigmPlus.CallConfiguratorCopyParams();
                        tmpCopyParams.LoadSerialization(tmpSerialized);
                        liMaster = tmpCopyParams.LineItemMaster;
                    }
                    else
                    {
                        liMaster = null;
                        // ReturnCodeSupplement becomes the error text that UpdateLIMForCopy's
                        // caller finds on copyParams.
                        tmpParams.ErrorMessage = tmpIConfigNet.ReturnCodeSupplement;
                    }
                }
                else
                {
                    SetupConfigurator(tmpIConfig, CS, GetQuoteClientID(), false, tmpKeepPrices, tmpKeepCustomerPrices, false, DateTime.MinValue,
                        liMaster.GetBrandIDForUpdates(), liMaster.IsDealerQuoteLine);
                    tmpParams.LineItemMaster = liMaster;
                    tmpIConfig.ParentConfiguratorType = tmpParams.ParentConfiguratorType;
                    // The no-domain interface updates tmpParams in place, so on success its
                    // LineItemMaster already holds the copy.
                    RetVal = tmpIConfig.UpdateLineItemMasterForCopy(tmpParams);
                    if (!RetVal)
                    {
                        liMaster = null;
                        tmpParams.ErrorMessage = tmpIConfig.ReturnCodeSupplement;
                    }
                    else
                    {
                        liMaster = tmpParams.LineItemMaster;
                    }
                }
                UpdateStateAfterConfigurator(tmpIConfig, tmpIConfigNet, false);
            }
            catch (MissingPKException mEX)
            {
                // MissingPKException is not rethrown; the copy counts as failed and carries the
                // exception message. Other exceptions still propagate after cleanup.
                liMaster = null;
                tmpParams.ErrorMessage = mEX.Message;
            }
            finally
            {
                CleanupIfNeeded(tmpIConfig, tmpIConfigNet, tmpAppDomain);
            }

            // The success flag is true only when a master came back and the configurator returned
            // true. After a MissingPKException it is false, because liMaster is null.
            AfterUpdateLineItemMaster(liMaster, oPreOverride, (liMaster != null) && RetVal, GetQuoteClientID(),
                tmpKeepPrices, tmpKeepCustomerPrices, false, true);

            // The caller reads this value, which is null on failure, to tell whether the copy
            // worked.
            tmpParams.LineItemMaster = liMaster;
        }

        // Keep pricing
        // ChangeProducts = false
        // DisplayFromMDI = false
        public bool ApplyQuantityChange(
            ref CommonLibrary.Quotation.clsLineItemMaster oIM,
            float NewQuantity,
            ref string ErrorMessage)
        {
            bool RetVal = false;
            bool tmpKeepPrices = true;
            // The same true values go into the snapshot, setup and AfterUpdateLineItemMaster, so
            // all three steps agree.
            bool tmpKeepCustomerPrices = true;

            // An invalid master returns false before any configurator is retrieved, so neither
            // cleanup nor a snapshot is needed.
            if (!ValidData(oIM)) return false;

            ConfiguratorStruct CS = ObtainConfiguratorStruct((oLDA ?? (ZALDETIA.IDataAccess.IDataAccess)oDA)
                .GetVersionInfo(oIM.ConfiguratorVersion), m_bUseLatestPK, oIM.ConfiguratorClass);

            AppDomain tmpAppDomain;
            ParadigmPlus.IConfigurator tmpIConfigNet;
            ParadigmPlus.IConfiguratorNoDomain tmpIConfig;

            RetrieveConfigurator(CS, out tmpIConfig, out tmpIConfigNet, out tmpAppDomain);
            PreEditLineItemMaster oPreOverride = new PreEditLineItemMaster(oIM, tmpKeepPrices, tmpKeepCustomerPrices);

            try
            {
                if (tmpIConfigNet != null)
                {
                    SetupConfigurator(tmpIConfigNet, CS, GetQuoteClientID(), false, tmpKeepPrices, tmpKeepCustomerPrices, false,
                        oIM.UnitConfigLastModified, oIM.BrandID, oIM.IsDealerQuoteLine, (tmpAppDomain != null));
                    // ErrorMessage is passed by ref in both branches, so its text comes straight
                    // from the configurator. The returned string is loaded into a new master that
                    // replaces the caller's reference.
                    string strSerialized = oIM.GetSerialization();
                    RetVal = tmpIConfigNet.ApplyQuantityChange(ref strSerialized, NewQuantity, ref ErrorMessage);
                    oIM = new CommonLibrary.Quotation.clsLineItemMaster();
                    oIM.LoadSerialization(strSerialized);
                }
                else
                {
                    SetupConfigurator(tmpIConfig, CS, GetQuoteClientID(), false, tmpKeepPrices, tmpKeepCustomerPrices, false,
                        oIM.UnitConfigLastModified, oIM.BrandID, oIM.IsDealerQuoteLine);
                    RetVal = tmpIConfig.ApplyQuantityChange(ref oIM, NewQuantity, ref ErrorMessage);
                }
                UpdateStateAfterConfigurator(tmpIConfig, tmpIConfigNet, false);
            }
            finally
            {
                CleanupIfNeeded(tmpIConfig, tmpIConfigNet, tmpAppDomain);
            }
            // This still runs when the quantity change failed, with a false success flag, as long
            // as no exception escaped.
            AfterUpdateLineItemMaster(oIM, oPreOverride, (oIM != null) && RetVal, GetQuoteClientID(),
                tmpKeepPrices, tmpKeepCustomerPrices, false, true);

            return RetVal;
        }

        public bool ApplyGlobalChangesSeries(
            ref CommonLibrary.Quotation.clsLineItemMaster oIM,
            string Change,
            string serieslist,
            ref string ErrorMessage,
            bool KeepPrices,
            bool KeepCustomerPrices,
            out string ResultXML,
            bool ApplyPreferences,
            int SpecificWSID,
            bool DoUpdateLinesLogic,
            out string PKUpdateMessages,
            bool ShowAdditionalInfo)
        {
            bool RetVal = false;
            // Both out strings are set first so they hold empty values even when ValidData rejects
            // the master and false is returned early.
            ResultXML = string.Empty;
            PKUpdateMessages = string.Empty;
            if (!ValidData(oIM)) return false;

            // The version lookup uses the master's own class, but the configurator structure is
            // requested for the Primary class.
            ConfiguratorStruct CS = ObtainConfiguratorStruct((oLDA ?? (ZALDETIA.IDataAccess.IDataAccess)oDA)
                .GetVersionInfo(oIM.ConfiguratorVersion, oIM.ConfiguratorClass), m_bUseLatestPK, ConfiguratorClasses.Primary);
            ParadigmPlus.GlobalChangesSeriesParameters oP =
                new ParadigmPlus.GlobalChangesSeriesParameters(
                oIM,
                Change,
                serieslist,
                SpecificWSID,
                DoUpdateLinesLogic,
                ShowAdditionalInfo);

            // Example: ApplyPreferences false, DoUpdateLinesLogic true and
            // DisplayWarningsOnPKUpdate false give false, while ApplyPreferences true gives true
            // regardless of the others.
            bool bDisplayFromMdi = ApplyPreferences || (DoUpdateLinesLogic && m_oAppConfig.DisplayWarningsOnPKUpdate);

            AppDomain tmpAppDomain;
            ParadigmPlus.IConfigurator tmpIConfigNet;
            ParadigmPlus.IConfiguratorNoDomain tmpIConfig;

            RetrieveConfigurator(CS, out tmpIConfig, out tmpIConfigNet, out tmpAppDomain);
            PreEditLineItemMaster oPreOverride = new PreEditLineItemMaster(oIM, KeepPrices, KeepCustomerPrices);

            try
            {
                if (tmpIConfigNet != null)
                {
                    SetupConfigurator(tmpIConfigNet, CS, GetQuoteClientID(), false, KeepPrices, KeepCustomerPrices, bDisplayFromMdi,
                        oIM.UnitConfigLastModified, oIM.BrandID, oIM.IsDealerQuoteLine, (tmpAppDomain != null));
                    // The parameter object, master included, travels as a string and is reloaded
                    // into oP. After either branch, oP.LIM and its messages hold the
                    // configurator's output.
                    string strSerialized = oP.GetSerialization();
                    RetVal = tmpIConfigNet.ApplyGlobalChangesSeries(ref strSerialized);
                    oP.LoadSerialization(strSerialized);
                }
                else
                {
                    SetupConfigurator(tmpIConfig, CS, GetQuoteClientID(), false, KeepPrices, KeepCustomerPrices, bDisplayFromMdi,
                        oIM.UnitConfigLastModified, oIM.BrandID, oIM.IsDealerQuoteLine);
                    RetVal = tmpIConfig.ApplyGlobalChangesSeries(oP);
                }
                UpdateStateAfterConfigurator(tmpIConfig, tmpIConfigNet, false);
            }
            finally
            {
                CleanupIfNeeded(tmpIConfig, tmpIConfigNet, tmpAppDomain);
            }

            // The caller's master is swapped only on success, but the error, result XML and update
            // messages below are copied out either way.
            if (RetVal)
            {
                oIM = oP.LIM;
            }

            ErrorMessage = oP.ErrorMessage;
            ResultXML = oP.ResultXml;
            PKUpdateMessages = oP.PKUpdateMessages;
            AfterUpdateLineItemMaster(oIM, oPreOverride, (oIM != null) && RetVal, GetQuoteClientID(), KeepPrices,
                KeepCustomerPrices, false, true);
            return RetVal;
        }

        public bool ApplyGlobalChanges(ParadigmPlus.GlobalChangesParameters param, bool KeepPrices, bool KeepCustomerPrices)
        {
            bool RetVal = false;

            // Result fields are reset before validation, so a rejected master returns with
            // WasSuccessful false, MadeAnyChanges false, empty Results and no messages.
            param.MadeAnyChanges = false;
            param.WasSuccessful = true;
            param.Results = new WeltaRia.GlobalChangesResultInfoList();
            param.PKUpdateMessages = string.Empty;

            CommonLibrary.Quotation.clsLineItemMaster LIM = param.LIM;
            ParadigmPlus.AssessmentModes mode = ParadigmPlus.AssessmentModes.No;
            if (param.ForAssessment)
            {
                mode = ParadigmPlus.AssessmentModes.VERIFY_ASSESSMENT;
            }
            if (!ValidData(LIM, mode))
            {
                param.WasSuccessful = false;
                return false;
            }

            // If any line is a manufacturer lock, then turn on flags.
            if (LIM.HasManufacturerPriceLock())
            {
                // These overwrite the caller's arguments, so the snapshot, setup and
                // AfterUpdateLineItemMaster all see true once a lock is found.
                KeepPrices = true;
                KeepCustomerPrices = true;
            }


            // Only an empty version is replaced, by the quote's assessment version with the
            // Primary class. Example: an empty version with ForAssessment takes the first branch.
            // An empty version otherwise takes the second if the quote has a non-empty assessment
            // version, and a non-empty version is kept.
            Guid gConfigVersionID = LIM.ConfiguratorVersion;
            ConfiguratorClasses configuratorClass = LIM.ConfiguratorClass;
            if (gConfigVersionID == Guid.Empty && param.ForAssessment)
            {
                // if form was not yet assessed, we don't know its assessment configurator version.  The only thing we
                // can say about it is the current assessment configurator version.  To be backwards compatible, use
                // the PARADIGM configurator class.
                gConfigVersionID = LIM.TouchQuote.AssessmentConfiguratorVersion;
                configuratorClass = ConfiguratorClasses.Primary;
            }
            else if (gConfigVersionID == Guid.Empty && LIM.TouchQuote != null && LIM.TouchQuote.AssessmentConfiguratorVersion != Guid.Empty)
            {
                // if form was assessed we use other logic that will determine whether this is really an unedited assessment.
                gConfigVersionID = LIM.TouchQuote.AssessmentConfiguratorVersion;
                configuratorClass = ConfiguratorClasses.Primary;
            }
            ConfiguratorStruct CS = ObtainConfiguratorStruct((oLDA ?? (ZALDETIA.IDataAccess.IDataAccess)oDA)
                .GetVersionInfo(gConfigVersionID, configuratorClass), m_bUseLatestPK,
                configuratorClass);

            // Unlike ApplyGlobalChangesSeries, there is no preferences term; display depends only
            // on DoUpdateLinesLogic and the warnings setting.
            bool DisplayFromMdi = param.DoUpdateLinesLogic && m_oAppConfig.DisplayWarningsOnPKUpdate;
            AppDomain tmpAppDomain;
            ParadigmPlus.IConfigurator tmpIConfigNet;
            ParadigmPlus.IConfiguratorNoDomain tmpIConfig;

            RetrieveConfigurator(CS, out tmpIConfig, out tmpIConfigNet, out tmpAppDomain);
            PreEditLineItemMaster oPreOverride = new PreEditLineItemMaster(LIM, KeepPrices, KeepCustomerPrices);

            try
            {
                int tmpBrandID = LIM.BrandID;
                // A master with an assessment but no configuration is set up with brand -1 instead
                // of its own BrandID.
                if (LIM.HasAssessmentWithoutConfiguration())
                {
                    tmpBrandID = -1;
                }
                if (tmpIConfigNet != null)
                {
                    // Brand changes on edit are allowed for product changes and assessments, and
                    // the flag is set before SetupConfigurator runs.
                    tmpIConfigNet.AllowChangeBrandOnEdit = param.IsProductChange || param.ForAssessment;
                    SetupConfigurator(tmpIConfigNet, CS, GetQuoteClientID(), false, KeepPrices, KeepCustomerPrices, DisplayFromMdi,
                        LIM.UnitConfigLastModified, tmpBrandID, LIM.IsDealerQuoteLine, (tmpAppDomain != null));

                    string strSerialized = param.GetSerialization();
                    RetVal = tmpIConfigNet.ApplyGlobalChanges(ref strSerialized);
                    param.LoadSerialization(strSerialized);
                }
                else
                {
                    tmpIConfig.AllowChangeBrandOnEdit = param.IsProductChange || param.ForAssessment;
                    SetupConfigurator(tmpIConfig, CS, GetQuoteClientID(), false, KeepPrices, KeepCustomerPrices, DisplayFromMdi,
                        LIM.UnitConfigLastModified, tmpBrandID, LIM.IsDealerQuoteLine);
                    RetVal = tmpIConfig.ApplyGlobalChanges(param);
                }
                // This is the only call among these operations that passes true to
                // UpdateStateAfterConfigurator.
                UpdateStateAfterConfigurator(tmpIConfig, tmpIConfigNet, true);
            }
            finally
            {
                CleanupIfNeeded(tmpIConfig, tmpIConfigNet, tmpAppDomain);
            }

            // On failure param.LIM is put back to the original master, because the serialized
            // branch may have replaced it while reloading param.
            if (RetVal)
            {
                LIM = param.LIM;
            }
            else
            {
                param.LIM = LIM;
            }
            AfterUpdateLineItemMaster(LIM, oPreOverride, (LIM != null) && RetVal, GetQuoteClientID(),
                KeepPrices, KeepCustomerPrices, false, true);
            return RetVal;
        }

        #endregion

        #region Ad-Hoc method for Old Paradigm Containers that are not associated with a WindowGroup yet

        public System.Collections.ArrayList GetLIMDrawing(
            CommonLibrary.Quotation.clsLineItemMaster oIM,
            int DrawingSection
            )
        {
            // An invalid master yields an empty list rather than null.
            System.Collections.ArrayList arrRetVal = new System.Collections.ArrayList();
            if (ValidData(oIM))
            {
                // Service lines are taken off before the configurator sees the master and put back
                // afterwards, also when the configurator throws.
                System.Collections.Generic.List<CommonLibrary.Quotation.clsLineItem> oServiceLines = null;

                ConfiguratorStruct CS = ObtainConfiguratorStruct((oLDA ?? (ZALDETIA.IDataAccess.IDataAccess)oDA)
                    .GetVersionInfo(oIM.ConfiguratorVersion, oIM.ConfiguratorClass), m_bUseLatestPK, ConfiguratorClasses.Primary);

                AppDomain tmpAppDomain;
                ParadigmPlus.IConfigurator tmpIConfigNet;
                ParadigmPlus.IConfiguratorNoDomain tmpIConfig;

                RetrieveConfigurator(CS, out tmpIConfig, out tmpIConfigNet, out tmpAppDomain);
                try
                {
                    // oServiceLines is declared outside the try so the finally block can hand it
                    // back; it is still null if RemoveServiceLines itself throws.
                    oServiceLines = oIM.RemoveServiceLines();

                    if (tmpIConfigNet != null)
                    {
                        // The master is serialized after its service lines were removed, so the
                        // containers are built from the remaining lines only.
                        SetupConfigurator(tmpIConfigNet, CS, Guid.Empty, false, false, false, false, oIM.UnitConfigLastModified, oIM.BrandID, oIM.IsDealerQuoteLine, (tmpAppDomain != null));

                        arrRetVal = tmpIConfigNet.GetPrimeContainers(oIM.GetSerialization(), DrawingSection);
                    }
                    else
                    {
                        SetupConfigurator(tmpIConfig, CS, Guid.Empty, false, false, false, false, oIM.UnitConfigLastModified, oIM.BrandID, oIM.IsDealerQuoteLine);

                        arrRetVal = tmpIConfig.GetPrimeContainers(oIM, DrawingSection);
                    }
                    UpdateStateAfterConfigurator(tmpIConfig, tmpIConfigNet, false);
                }
                finally
                {
                    // The master is restored before CleanupIfNeeded, so it is whole again before
                    // the configurator is released.
                    oIM.RestoreServiceLines(oServiceLines);
                    CleanupIfNeeded(tmpIConfig, tmpIConfigNet, tmpAppDomain);
                }
            }
            return arrRetVal;
        }

        #endregion
    }
    #endregion
}
