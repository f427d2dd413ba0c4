using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.LocalDataAccess;
using WeltaRia;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.ABTesting;

namespace ZALDETIA.CallOldParadigm
{
    /// <summary>
    /// Contains all the information necessary during a call the the IConfigurator or
    /// ValidateFeature methods.
    /// </summary>
    public partial class CallConfigurator
    {
        #region Public Methods

        /// <summary>
        /// This method is used to retrieve the PK testing dimensions from the
        /// configurator when the user has choosen to configure the specified window set
        /// on the specified line item.
        /// </summary>
        /// <param name="windowsetId">The identifier for the window set, or -1 if no
        /// window set is being configured.  If no window set is being configured, the
        /// custom dimension returned should be the custom dimension for the unit
        /// itself, rather than a window set.</param>
        /// <param name="clientId">The identifier for the client (dealer or sales rep).
        /// Used in production for the Custom Option dialog box.</param>
        /// <param name="lim">The master line item with the line items that are to be
        /// configured.  Not all of the information needs to be filled in.  Right now,
        /// only the LineItem information is used (and SpecNumber if the unit type
        /// requires it for retrieving the custom dimension information).</param>
        /// <returns>A string representing the PK testing custom dimension for the
        /// specified window set.</returns>
        public CustomDimension GetPKTestingCustomDimension(int windowsetId, Guid clientId, clsLineItemMaster lim)
        {
            CustomDimension customDimension = new CustomDimension();
            // The PK testing and limitation lookups configure a session only for an in-process
            // configurator. When configuratorNoDomain is null, the freshly created empty result is
            // returned.
            ConfiguratorStruct ConfiguratorData = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, lim.ConfiguratorClass);
            AppDomain oDomain;
            IConfigurator oConfigurator;
            IConfiguratorNoDomain configuratorNoDomain;
            RetrieveConfigurator(ConfiguratorData, out configuratorNoDomain, out oConfigurator, out oDomain);
            try
            {
                if (configuratorNoDomain != null)
                {
                    // Do the call
                    SetupConfigurator(configuratorNoDomain, ConfiguratorData, clientId, false, false, false, true, lim.UnitConfigLastModified, lim.BrandID, lim.IsDealerQuoteLine, false, default(int?), lim, false, false);

                    //Retrieve the custom dimension
                    customDimension = configuratorNoDomain.GetPKTestingCustomDimensions(windowsetId);
                }
            }
            finally
            {
                CleanupIfNeeded(configuratorNoDomain, oConfigurator, oDomain);
            }
            return customDimension;
        }

        /// <summary>
        /// This method is used to retrieve the limitations for the specified window set
        /// when the user has choosen to configure the specified window set on the
        /// specified line item.
        /// </summary>
        /// <param name="windowsetId">The identifier for the window set to be reconfigured.</param>
        /// <param name="lim">The master line item with the line items that are to be
        /// configured.  Not all of the information needs to be filled in.  Right now,
        /// only the LineItem information is used (and SpecNumber if the unit type
        /// requires it for retrieving the custom dimension information).</param>
        /// <returns>A dictionary with the limitations for the specified window set.</returns>
        public IDictionary<string, string> GetLimitationsListForWindowset(int windowsetId, clsLineItemMaster lim)
        {
            IDictionary<string, string> limitationList = new Dictionary<string, string>();
            ConfiguratorStruct ConfiguratorData = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, lim.ConfiguratorClass);
            AppDomain oDomain;
            IConfigurator oConfigurator;
            IConfiguratorNoDomain configuratorNoDomain;
            RetrieveConfigurator(ConfiguratorData, out configuratorNoDomain, out oConfigurator, out oDomain);
            try
            {
                if (configuratorNoDomain != null)
                {
                    SetupConfigurator(configuratorNoDomain, ConfiguratorData, GetQuoteClientID(), false, false, false, true, lim.UnitConfigLastModified, lim.BrandID, lim.IsDealerQuoteLine, false, default(int?), lim, false, false);
                    limitationList = configuratorNoDomain.GetLimitationsListForWindowset(windowsetId);
                }
            }
            finally
            {
                CleanupIfNeeded(configuratorNoDomain, oConfigurator, oDomain);
            }

            return limitationList;
        }

        void DisplayRemoteWarning()
        {
            if (HasRunConfiguratorRemoteSecurity && DataAccessMode == ConfiguratorDataAccessModes.Remote)
            {
                MessageBox.Show(MSG_REMOTE_WARNING, CallParadigmResources.Strings.RemoteMode, MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
        }

        /// <summary>
        /// This method is used to retrieve a new line item master or line item masters
        /// from the configurator based on the parameters provided.
        /// </summary>
        /// <param name="Params">A collection of all information necessary to start the
        /// configurator new line items dialog and return the results.</param>
        /// <remarks>
        /// Required Parameters:
        /// SpecialOrder
        /// MultiConfig
        /// FullScreen
        /// MinWidth
        /// MinHeight
        /// MaxWidth
        /// MaxHeight
        /// Left
        /// Top
        /// ConfiguratorClass
        /// QuoteOpenProgressDialog (may be null)
        /// LineItemMasterList
        /// AvailableLineItemMasters (may be null)
        /// ConfiguratorCalledFromPurchaseView
        /// IsDealerQuoteLine
        /// PreferenceConfiguration
        /// 
        /// These IO parameters will have new values returned after calling the
        /// Configurator
        /// MultiConfig
        /// FullScreen
        /// MinWidth
        /// MinHeight
        /// MaxWidth
        /// MaxHeight
        /// Left
        /// Top
        /// LineItemMasterList
        /// ConfiguratorCalledFromPurchaseView
        /// PreferenceConfiguration
        /// 
        /// Required members to return:
        /// ReturnCode
        /// 
        /// All other parameters will not be used.
        /// </remarks>
        /// <returns>True if a line item master or line item masters were created, False if not.</returns>
        public bool NewLineItemMasterMulti(CallConfiguratorNewParams Params)
        {
            LineItemMasterList oLIMs = Params.LineItemMasterList;
            clsLineItemMaster lim = Params.LineItemMaster;
            bool specialOrder = Params.SpecialOrder;
            bool allowMultiSelect = Params.AllowMultiSelect;
            bool isDealerQuoteLine = Params.IsDealerQuoteLine;


            DisplayRemoteWarning();

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
            string returnCodeSupplement = null;
            bool bAssumingConfiguration = false;
            bool bSwitchingConfiguration = false;

            ConfiguratorStruct ConfiguratorData = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, lim.ConfiguratorClass);
            //Create params from call configurator params:
            ConfiguratorLineItemMasterParams configLineItemMasterParams = new ConfiguratorLineItemMasterParams();
            configLineItemMasterParams.ConfiguratorCalledFromPurchaseView = Params.ConfiguratorCalledFromPurchaseView;

            IConfiguratorNoDomain configuratorNoDomain;
            IConfigurator oConfigurator;
            AppDomain oDomain;
            bool bDataAccessModeOverridden;
            RetrieveConfiguratorWithWrapper(ConfiguratorData, out configuratorNoDomain, out oConfigurator, out oDomain, out bDataAccessModeOverridden);
         
            try
            {
                //Populate configurator fields with call configurator params:
                configuratorNoDomain.CanAddParts = Params.CanAddParts;
                configuratorNoDomain.AllowPerformanceDataToBeWritten = true;
                configuratorNoDomain.ConfigurationSessionPerformanceData = Params.ConfigurationSessionPerformanceData;
                configuratorNoDomain.AllowMultiSelect = allowMultiSelect;

                // The new-line session is given DateTime.MinValue as the unit config last-modified
                // time. In the single-line path, lim.UnitConfigLastModified is passed instead.
                SetupConfigurator(configuratorNoDomain, oConfigurator, bDataAccessModeOverridden, ConfiguratorData, GetQuoteClientID(), specialOrder, false, false, true, System.DateTime.MinValue, lim.BrandID, isDealerQuoteLine, false, oDomain != null, default(int?), lim, false, true);

                //Populate configurator fields with call configurator params:
                configuratorNoDomain.ParentConfiguratorType = Params.ParentConfiguratorType;
                configuratorNoDomain.PreferenceGroupsConfiguration = Params.PreferenceConfiguration;


                // Setup line item master params
                Params.SyncToLineItemMasterParams(configLineItemMasterParams);

                // The wait cursor is cleared before the configurator dialog opens, so the user
                // does not see a busy cursor while working in it.
                System.Windows.Forms.Cursor.Current = Cursors.Default;
                //Call the configurator here:
                bool bConfiguratorNewLIMSucceeded = configuratorNoDomain.NewLineItemMasterMulti(configLineItemMasterParams);

                oLIMs = configLineItemMasterParams.LineItemMasterList;
                
                //Sync edited params:
                Params.SyncFromLineItemMasterParams(configLineItemMasterParams);
                Params.ConfigurationSessionPerformanceData = configuratorNoDomain.ConfigurationSessionPerformanceData;

                // See if the user decided to copy over some of the new lines
                bAssumingConfiguration = !bConfiguratorNewLIMSucceeded && configuratorNoDomain.ReturnCode == ConfiguratorReturnCode.ChoiceUseCurrentRead;
                returnCodeSupplement = configuratorNoDomain.ReturnCodeSupplement;
                bSwitchingConfiguration = !bConfiguratorNewLIMSucceeded && configuratorNoDomain.ReturnCode == ConfiguratorReturnCode.SwitchConfigurators;
                UpdateStateAfterConfigurator(configuratorNoDomain, oConfigurator, false);
            }
            catch (ZALDETIA.CommonLibrary.MissingPKException e)
            {
                MessageBox.Show(e.Message, CallParadigmResources.Strings.NewLineItem, MessageBoxButtons.OK, MessageBoxIcon.Error);
                oLIMs = null;
            }
            finally
            {
                // Cleanup runs in finally, so the configurator and any AppDomain are released even
                // when an exception other than MissingPKException escapes. The progress dialog is
                // also closed on every path.
                CleanupIfNeeded(configuratorNoDomain, oConfigurator, oDomain);
                if (Params.QuoteOpenProgressDialog != null)
                {
                    Params.QuoteOpenProgressDialog.TerminateWithoutDelegate();
                }
            }

            // Post-processing runs only when lines came back. oLIMs is null after a
            // MissingPKException and may be empty when the configurator returns nothing. The
            // assume and switch flags are passed as switchConfig and switchConfigForEdit.
            if (oLIMs != null && oLIMs.Count > 0)
            {
                    // Perform configurator specific setup
                    AfterNewLineItems(oLIMs, Guid.Empty, ConfiguratorData.ClassToLoad, lim.Number, Params.CanAddParts,
                        bAssumingConfiguration, bSwitchingConfiguration, returnCodeSupplement, specialOrder);

            }
            // Return updated structures
            Params.LineItemMasterList = oLIMs;
            // lim is the same object read from Params at the start of the method. Assigning it
            // here writes back the original master, not a configurator result.
            Params.LineItemMaster = lim;

            // Success means that at least one line came back. The return code alone does not
            // decide it.
            return oLIMs != null && oLIMs.Count > 0;
        }

        private void AfterNewLineItems(LineItemMasterList newLines, Guid skipLineItemMasterID, ZALDETIA.CommonLibrary.ConfiguratorClasses configuratorClass,
            int firstNewBaseNumber, bool canAddParts = false, bool switchConfig = false, bool switchConfigForEdit = false,  string quickCode = null, bool specialOrder = false)
        {
            AfterNewLineItems(newLines, skipLineItemMasterID, configuratorClass, firstNewBaseNumber, canAddParts, switchConfig, switchConfigForEdit, quickCode, specialOrder,
                GetQuoteClientID(), m_oQuote,
                UpdateLIs ,

                UpdateConfiguratorData,
                
                DoSwitchConfigurators
                );
        }


        /// <summary>
        /// This static version is the shared post-processing for newly created lines. The
        /// numbering, switching and update steps are supplied as delegates so it can run without a
        /// CallConfigurator instance. The list may change size when a configurator switch happens
        /// at its last entry.
        /// </summary>
        public static void AfterNewLineItems(LineItemMasterList newLines, Guid skipLineItemMasterID, ZALDETIA.CommonLibrary.ConfiguratorClasses configuratorClass,
            int firstNewBaseNumber, bool canAddParts, bool switchConfig, bool switchConfigForEdit, string quickCode, bool specialOrder,
            Guid clientID, clsQuotation quote, Action<clsLineItemMaster, Guid, bool, bool> updateLIsDelegate,Action<clsLineItemMaster> updateConfiguratorDataDelegate,
            DoSwitchConfiguratorsDelegate doSwitchConfiguratorsDelegate)
        {
            // The step added to baseNumber per new line comes from clsQuotation.LineNumberSeed, so
            // new lines are numbered firstNewBaseNumber, firstNewBaseNumber + seed,
            // firstNewBaseNumber + 2 * seed and so on. With a seed of 10 and a first number of 30,
            // three lines get 30, 40 and 50.
            int lineNumber = clsQuotation.LineNumberSeed;
            // Setup quote lines
            int baseNumber = firstNewBaseNumber;
            DateTime currentTime = GetCurrentTime();
          
            for (int i=0; i<newLines.Count; ++i)
            {
                clsLineItemMaster lim = newLines[i];

                // Don't mess with data that was already imported
                if (lim.LineItemMasterID == skipLineItemMasterID)
                {
                    continue;
                }

                // The base number must be assigned before updateConfiguratorDataDelegate runs
                // further down. That delegate can add child rows, and they must not end up sharing
                // the unit row's number.
                lim.InitializeBaseNumber(baseNumber);
                baseNumber += lineNumber;

                // Set the configurator class
                lim.ConfiguratorClass = configuratorClass;

                lim.LastPKModification = currentTime;

                // The factory finishing and extended install warranty flags are OR-ed across the
                // children of the first line item. If any child carries a flag, the parent line
                // gets it. If there are no children, both flags end up false.
                bool fPreFinished = false;
                bool fExtendedInstallWarranty = false;
                // Check to see if the user selected to have the finishing by the factory preference
                if (lim.LineItems.Count > 0 &&
                    ((clsLineItem)lim.LineItems[0]).LineItems.Count > 0)
                {
                    foreach (clsLineItem oLI in ((clsLineItem)lim.LineItems[0]).LineItems)
                    {
                        fPreFinished |= oLI.PKPreFinished;
                        fExtendedInstallWarranty |= oLI.PKExtendedInstallWarranty;
                    }
                }
                // Pre-finishing is written to the parent only when it has unit or composite lines.
                // The warranty flag is written whenever a first line exists, even if that writes
                // false over an earlier value.
                if (lim.LineItems.Count > 0 && ((clsLineItem)lim.LineItems[0]).HasUnitOrCompositeLines())
                {
                    ((clsLineItem)lim.LineItems[0]).PKPreFinished = fPreFinished;
                }
                if (lim.LineItems.Count > 0)
                {
                    ((clsLineItem)lim.LineItems[0]).PKExtendedInstallWarranty = fExtendedInstallWarranty;
                }

				// The switch is handled only once the loop reaches the last entry, so any earlier
				// entries have already been numbered and set up. Base number, class, timestamp and
				// finishing are still applied to the last line before it is handed to the switch
				// delegate.
				bool isLastItem = (i + 1) == newLines.Count;
				// We can only have more than one line to switch configurators or edit for switched configurators in
				// multi-select, we will just always use the last line in our list if we need to switch when processing at the end
				if ((switchConfig || switchConfigForEdit) && isLastItem)
				{
					// The last entry is removed before switching. It is added back only when the
					// delegate succeeds, and only the line returned through ref is added. On
					// failure the list comes back one shorter. Because i is the last index,
					// removing it does not shift any unprocessed entries.
					newLines.RemoveAt(i);
					if (doSwitchConfiguratorsDelegate(ref lim, 1, switchConfigForEdit, quickCode, clientID, specialOrder))
                    {
                        // The new LIM was NOT created NOT in this function, so do NOT call UpdateConfiguratorData(), UpdateLIs() or AfterNewLineItem() for it
                        newLines.Add(lim);
                    }
                }
                else
                {
					// This runs only when parts can be added. Its delegate is called with no null
					// check, unlike updateLIsDelegate below.
					if (canAddParts)
					{
						// This method can potentially ADD LINE ITEMS to the Unit row, so call this AFTER calling clsLineItem.InitializeBaseNumber().  Otherwise, the Unit row will sometimes get the same BaseNumber as one of the added 
						// "LineNumber=0" child lines, which will cause display issues.  Also, upstream calls of AfterNewLineItems() must be careful NOT to call InitializeBaseNumber() for 2+ row LIMs (for the same reason).
						updateConfiguratorDataDelegate(lim);
					}

					if (updateLIsDelegate != null)
					{
						updateLIsDelegate(lim, clientID, false, false);

					}
					// Managed accessories are applied only when there is a quote with at least one
					// managed accessory. Switched lines never reach this step.
					if (quote != null && quote.ManagedAccessories.Count>0)
					{
						// check for AutoAdded Managed Accessories
						ManagedAccessoryHelpers.SetMangedAccessories(lim,quote.ManagedAccessories,quote);
					}
                }
            }
        }

        private void AfterNewLineItem(clsLineItemMaster line, ZALDETIA.CommonLibrary.ConfiguratorClasses configuratorClass,
		bool canAddParts, bool switchConfig, bool switchConfigForEdit, string quickCode, bool specialOrder)
        {
            AfterNewLineItem(line, configuratorClass, canAddParts, switchConfig, switchConfigForEdit, quickCode, specialOrder,
                GetQuoteClientID(), m_oQuote,
                UpdateLIs, UpdateConfiguratorData, DoSwitchConfigurators);
        }

        public static void AfterNewLineItem(clsLineItemMaster line, ZALDETIA.CommonLibrary.ConfiguratorClasses configuratorClass,
        bool canAddParts, bool switchConfig, bool switchConfigForEdit, string quickCode, bool specialOrder,
        Guid clientID, clsQuotation quote, Action<clsLineItemMaster, Guid, bool, bool> updateLIsDelegate, Action<clsLineItemMaster> updateConfiguratorDataDelegate,
        DoSwitchConfiguratorsDelegate doSwitchConfiguratorsDelegate)
        {
            // This wraps the single line in a one-entry list and uses its current Number as the
            // first base number. Guid.Empty is passed so the line is processed unless its own ID
            // is empty.
            AfterNewLineItems(new LineItemMasterList() { line }, System.Guid.Empty, configuratorClass, line.Number, canAddParts, switchConfig, switchConfigForEdit, quickCode, specialOrder,
                clientID, quote,
                updateLIsDelegate, updateConfiguratorDataDelegate, doSwitchConfiguratorsDelegate);
        }

        /// <summary>
        /// This method is used to replace the LineItemMasters with new or updated ones
        /// at create time based on the parameters provided.  This method is used when
        /// the assessment is built with a configurator.
        /// </summary>
        /// <param name="linesToBuild">A collection of all of the line item masters in the line
        /// item creation session.</param>
        /// <param name="updatedLines">A collection of the line item masters that are to be
        /// added to or updated in.</param>
        /// <param name="configuratorCalledFromPurchaseView">Determines whether or not
        /// the configurator is being called from the purchase view.  This is used to
        /// disable certain processing that cannot occur at a purchase point.</param>
        /// <param name="readOnly">Determines if the configurator will be launched in
        /// readonly mode.</param>
		/// <remarks>
        /// Required Parameters on CallConfigurator:
        /// DataAccessmode
        /// 
        /// These IO parameters will have new values returned after calling the
        /// Configurator:
        /// updatedLines
        /// 
        /// Required members to return:
        /// ReturnCode -
        /// 
        /// All other parameters will not be used.
        /// </remarks>
        /// <returns>True if the configure button was pressed, False for all other button presses.</returns>
        public bool BuildLineItemMastersFromAssessment(LineItemMasterList linesToBuild, out LineItemMasterList updatedLines, bool configuratorCalledFromPurchaseView, bool readOnly)
        {
            DisplayRemoteWarning();

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;

            CommonLibrary.PerformanceData.ConfigurationSessionPerformanceInfo performanceInfo = new CommonLibrary.PerformanceData.ConfigurationSessionPerformanceInfo { ConfiguratorLaunchedTime = DateTime.Now };

            updatedLines = null;
            bool bConfigureChosen = false;

            // Check to make sure we have something to build
            if (linesToBuild == null || linesToBuild.Count == 0)
            {
                throw new ArgumentException();
            }
            
            clsLineItemMaster firstLine = linesToBuild[0];
            if (firstLine.TouchQuote == null ||
                firstLine.TouchQuote.AssessmentConfiguratorID != oCS.ConfiguratorID)
            {
                throw new ArgumentException();
            }
            foreach (clsLineItemMaster lim in linesToBuild)
            {
                if (lim.TouchQuote == null ||
                    !lim.TouchQuote.HasAssessmentUnitConfiguration() ||
                    lim.TouchQuote.AssessmentBrandID != firstLine.TouchQuote.AssessmentBrandID ||
                    lim.TouchQuote.AssessmentConfiguratorID != firstLine.TouchQuote.AssessmentConfiguratorID ||
                    lim.ConfiguratorClass != firstLine.ConfiguratorClass)
                {
                    throw new ArgumentException();
                }
            }

            if (m_oQuote == null)
            {
                throw new InvalidOperationException();
            }

            // Save the client id for when making the configurator call.
            Guid clientId = GetQuoteClientID();

            // m_oQuote was already checked for null above, so the fallback to 1 cannot be reached
            // here. lineNumber is passed by ref to AfterEditLineItemMaster and advances across the
            // loop.
            int lineNumber = m_oQuote == null ? 1 : m_oQuote.NextLineItemNumber;

            // These flags start out false and nothing in this method sets them, so every snapshot
            // and setup call receives false.
            bool fPreFinishedAllInLIM = false;
            bool fExtendedInstallWarrantyAllInLIM = false;
            
            ConfiguratorStruct ConfiguratorData = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, firstLine.ConfiguratorClass);
            
            foreach (clsLineItemMaster lim in linesToBuild)
            {
                // If any line needs a transformation PK, the method returns false before a
                // configurator is retrieved. No snapshots are taken and no post-edit processing
                // runs.
                if (CheckForTransformationPKOnEdit(lim, ConfiguratorData))
                {
                    return false;
                }
            }
            
            IConfiguratorNoDomain configuratorNoDomain;
            IConfigurator oConfigurator;
            AppDomain oDomain;

            RetrieveConfigurator(ConfiguratorData, out configuratorNoDomain, out oConfigurator, out oDomain);

            // Pre-edit snapshots are taken in list order before the configurator can change
            // anything. The loop at the end pairs them with results by index.
            List<PreEditLineItemMaster> oOldLIMs = new List<PreEditLineItemMaster>(linesToBuild.Count);
            foreach (clsLineItemMaster oOldLIM in linesToBuild)
            {
                oOldLIMs.Add(new PreEditLineItemMaster(oOldLIM, fPreFinishedAllInLIM, fExtendedInstallWarrantyAllInLIM));
            }

            this.m_bReadOnly = readOnly;
            try
            {
                // An AppDomain-hosted configurator exchanges line item masters as serialized
                // strings. The in-process one takes and returns the list objects directly.
                if (oConfigurator != null)
                {
                    oConfigurator.AllowPerformanceDataToBeWritten = true;
                    oConfigurator.ConfigurationSessionPerformanceData = performanceInfo;
                    oConfigurator.AllowMultiSelect = false;
                    oConfigurator.AllowChangeBrandOnEdit = true;
                    oConfigurator.CanAddParts = false;
                    oConfigurator.ParentConfiguratorType = null;
                    oConfigurator.ReadOnly = readOnly;

                    SetupConfigurator(oConfigurator, ConfiguratorData, clientId, false, fPreFinishedAllInLIM, fExtendedInstallWarrantyAllInLIM, true, firstLine.UnitConfigLastModified, -1, firstLine.IsDealerQuoteLine, oDomain != null, default(int?), null, false, true);

                    System.Windows.Forms.Cursor.Current = Cursors.Default;

                    string updatedLineItemMastersSerialization = oConfigurator.BuildLineItemMastersFromAssessment(linesToBuild.GetSerialization(true), configuratorCalledFromPurchaseView);

                    bConfigureChosen = oConfigurator.ReturnCode == ConfiguratorReturnCode.Normal;

                    // Load back the updated LIMs
                    if (bConfigureChosen && !string.IsNullOrEmpty(updatedLineItemMastersSerialization))
                    {
                        updatedLines = new LineItemMasterList();
                        updatedLines.LoadSerialization(updatedLineItemMastersSerialization);
                    }
                }
                else
                {
                    configuratorNoDomain.AllowPerformanceDataToBeWritten = true;
                    configuratorNoDomain.ConfigurationSessionPerformanceData = performanceInfo;
                    configuratorNoDomain.AllowMultiSelect = false;
                    configuratorNoDomain.AllowChangeBrandOnEdit = true;
                    configuratorNoDomain.CanAddParts = false;
                    configuratorNoDomain.ParentConfiguratorType = null;
                    configuratorNoDomain.ReadOnly = readOnly;

                    SetupConfigurator(configuratorNoDomain, ConfiguratorData, clientId, false, fPreFinishedAllInLIM, fExtendedInstallWarrantyAllInLIM, true, firstLine.UnitConfigLastModified, -1, firstLine.IsDealerQuoteLine, false, default(int?), null, false, true);

                    System.Windows.Forms.Cursor.Current = Cursors.Default;

                    updatedLines = configuratorNoDomain.BuildLineItemMastersFromAssessment(linesToBuild, configuratorCalledFromPurchaseView);
                    
                    bConfigureChosen = configuratorNoDomain.ReturnCode == ConfiguratorReturnCode.Normal;
                }

                UpdateStateAfterConfigurator(configuratorNoDomain, oConfigurator, true);
            }
            catch (ZALDETIA.CommonLibrary.MissingPKException e)
            {
                MessageBox.Show(e.Message, CallParadigmResources.Strings.EditLineItem, MessageBoxButtons.OK, MessageBoxIcon.Error);
                bConfigureChosen = false;
            }
            finally
            {
                CleanupIfNeeded(configuratorNoDomain, oConfigurator, oDomain);
            }


            for (int i = 0; i < oOldLIMs.Count; i++)
            {
                PreEditLineItemMaster oOldLIM = oOldLIMs[i];
                // The i-th result is matched to the i-th snapshot. Snapshots beyond the result
                // count are handled as not found, with a null line.
                bool bFound = bConfigureChosen && updatedLines != null && updatedLines.Count > i;
                clsLineItemMaster line = bFound ? updatedLines[i] : null;
                AfterEditLineItemMaster(line, oOldLIM, bFound, ref lineNumber, clientId, fPreFinishedAllInLIM, fExtendedInstallWarrantyAllInLIM);
            }
            
            return bConfigureChosen;
        }

        private void MergeTestCodes(IConfiguratorNoDomain configurator)
        {
            // Test codes are merged only when the configurator supports A/B test consumption and a
            // quote exists. Otherwise this does nothing.
            IABTestConsumer configuratorTestCodes = configurator as IABTestConsumer;
            if (configuratorTestCodes != null && m_oQuote!=null)
            {
                m_oQuote.TestCodes.Merge(configuratorTestCodes.GetEvaluatedTestCodes());
            }
        }

        private void MergeTestCodes(IConfigurator configurator)
        {
            // The AppDomain variant returns the codes in serialized form, so they are merged
            // through the serialized overload.
            IABTestConsumerInAppDomain configuratorTestCodes = configurator as IABTestConsumerInAppDomain;
            if (configuratorTestCodes != null && m_oQuote != null)
            {
                m_oQuote.TestCodes.Merge(configuratorTestCodes.GetSerializedEvaluatedTestCodes());
            }
        }

        /// <summary>
        /// This method is used to retrieve a new line item master from the configurator based 
        /// on the parameters provided.
        /// </summary>
		/// <param name="Params">A collection of all information necessary to start the configurator new line item dialog and return the results.</param>
		/// <remarks>
        /// Required Parameters:
        /// AllowSwitch
        /// SpecialOrder
        /// ConfiguratorCalledFromPurchaseView
        /// IsDealerQuoteLine
        /// 
        /// These IO parameters will have new values returned after calling the Configurator:
        /// LineItemMaster
        /// 
        /// Required members to return:
        /// ReturnCode -
        /// Any UserFeedback* will require that appropriate switch be made
        ///    also, the addin won't check for the user to decide
        ///    
        /// All other parameters will not be used.
        /// </remarks>
        /// <returns>True if a line item master was created, False if not.</returns>
        public bool NewLineItemMasterSingle(CallConfiguratorNewParams Params)
        {
            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim = Params.LineItemMaster;
            bool specialOrder = Params.SpecialOrder;
            bool isDealerQuoteLine = Params.IsDealerQuoteLine;

            DisplayRemoteWarning();

            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;

            bool bConfiguratorNewLIMSucceeded = false;
            string returnCodeSupplement = null;
            bool bAssumingConfiguration = false;
            bool bSwitchingConfiguration = false;

            ConfiguratorStruct ConfiguratorData = ObtainConfiguratorStruct(oCS, m_bUseLatestPK, lim.ConfiguratorClass);

            //Load params from singleline item masters:
            ConfiguratorLineItemMasterParams configLineItemMasterParams = new ConfiguratorLineItemMasterParams();
            configLineItemMasterParams.UpdatedPreferences = Params.UpdatedPreferences;
            configLineItemMasterParams.TouchQuoteParametersSerialized = Params.TouchQuoteParametersSerialized;

            IConfiguratorNoDomain configuratorNoDomain;
            IConfigurator oConfigurator;
            AppDomain oDomain;
            bool bDataAccessModeOverridden;
            RetrieveConfiguratorWithWrapper(ConfiguratorData, out configuratorNoDomain, out oConfigurator, out oDomain, out bDataAccessModeOverridden);
         
            try
            {
                //Populate configurator fields with call configurator params:
                configuratorNoDomain.CanAddParts = Params.CanAddParts;
                configuratorNoDomain.AllowPerformanceDataToBeWritten = true;
                configuratorNoDomain.ConfigurationSessionPerformanceData = Params.ConfigurationSessionPerformanceData;

                // The single-line path passes the unit's own last-modified time and the
                // nomenclature PK test flag. The multi-line path passes neither.
                SetupConfigurator(configuratorNoDomain, oConfigurator, bDataAccessModeOverridden, ConfiguratorData, GetQuoteClientID(), specialOrder, false, false, true, lim.UnitConfigLastModified, lim.BrandID, isDealerQuoteLine, false, oDomain != null, default(int?), lim, Params.RunNomenclaturePKTest, false);

                //Populate configurator fields with call configurator params:
                configuratorNoDomain.ParentConfiguratorType = Params.ParentConfiguratorType;


                //Setup line item master parameters:
                Params.SyncToLineItemMasterParams(configLineItemMasterParams);

                configuratorNoDomain.PreferenceGroupsConfiguration = Params.PreferenceConfiguration;
                // ReadOnly is read from the line item master params after
                // SyncToLineItemMasterParams has filled them.
                configuratorNoDomain.ReadOnly = configLineItemMasterParams.ReadOnly;

                System.Windows.Forms.Cursor.Current = Cursors.Default;

                bConfiguratorNewLIMSucceeded = configuratorNoDomain.NewLineItemMasterSingle(configLineItemMasterParams);
                lim = configLineItemMasterParams.LineItemMaster;

                Params.ConfigurationSessionPerformanceData = configuratorNoDomain.ConfigurationSessionPerformanceData;

                //Sync edited params, this needs: lim, nomTestResults
                Params.SyncFromLineItemMasterParams(configLineItemMasterParams);

                bAssumingConfiguration = !bConfiguratorNewLIMSucceeded && configuratorNoDomain.ReturnCode == ConfiguratorReturnCode.ChoiceUseCurrentRead;
                returnCodeSupplement = configuratorNoDomain.ReturnCodeSupplement;
                bSwitchingConfiguration = !bConfiguratorNewLIMSucceeded && configuratorNoDomain.ReturnCode == ConfiguratorReturnCode.SwitchConfigurators;
                UpdateStateAfterConfigurator(configuratorNoDomain, oConfigurator, false);
            }
            catch (ZALDETIA.CommonLibrary.MissingPKException e)
            {
                MessageBox.Show(e.Message, CallParadigmResources.Strings.NewLineItem, MessageBoxButtons.OK, MessageBoxIcon.Error);
                bConfiguratorNewLIMSucceeded = false;
            }
            finally
            {
                CleanupIfNeeded(configuratorNoDomain, oConfigurator, oDomain);
            }

            // Check to see if we need user feedback on which configurator to use and call it
            if (bConfiguratorNewLIMSucceeded || bAssumingConfiguration || bSwitchingConfiguration)
            {
                // Perform configurator specific setup
                AfterNewLineItem(lim, ConfiguratorData.ClassToLoad, Params.CanAddParts, bAssumingConfiguration, bSwitchingConfiguration, returnCodeSupplement, specialOrder);
            }

            // Nomenclature test results are copied back only when creation succeeded and the test
            // was requested.
            if (bConfiguratorNewLIMSucceeded && Params.RunNomenclaturePKTest)
            {
                Params.NomenclaturePKTestData = configLineItemMasterParams.NomenclatureTestResults;
            }
            Params.LineItemMaster = lim;



            return bConfiguratorNewLIMSucceeded;
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// This method updates the ConfiguratorData contained in the CLIM with 
        /// the newest version of the current CLIM Configurator Type found in the database
        /// </summary>
		/// <param name="oLIM"></param>
        private void UpdateConfiguratorData(clsLineItemMaster oLIM)
        {
            // Return if the data is null
            if (oLIM == null || oLIM.LineItems == null || oLIM.LineItems.Count == 0)
            {
                return;
            }

            clsLineItem line = (clsLineItem)oLIM.LineItems[0];

            // Let's update things when the configurator is the generic type
            bool fUpdateToLatest = false;
            // Only generic-type configurator data is moved to the newest version, and only when
            // the stored ID differs from the current one for that type. Local data access is
            // preferred, with oDA used when oLDA is null.
            if (line.ConfiguratorType == ConfiguratorTypes.Generic)
            {
                fUpdateToLatest = true;
            }

            if (fUpdateToLatest)
            {
                // Retrieve the newest version for this configurator
                IDataAccess.IDataAccess dataAccess = oLDA;
                Guid configuratorID = (dataAccess ?? oDA).GetConfiguratorID(line.ConfiguratorType);
                if (oLIM.ConfiguratorID != configuratorID)
                {
                    dataAccess = oLDA;
                    ConfiguratorStruct ConfiguratorData = ObtainConfiguratorStruct((dataAccess ?? oDA).GetNewestVersion(configuratorID), m_bUseLatestPK, oLIM.ConfiguratorClass);
                    oLIM.ConfiguratorID = ConfiguratorData.ConfiguratorID;
                    oLIM.ConfiguratorVersion = ConfiguratorData.Version;
                    oLIM.PKVersionNumber = ConfiguratorData.PKVersion;
                    // Every line item is given the new configurator ID, so the master and its
                    // lines stay consistent.
                    foreach (clsLineItem item in oLIM.LineItems)
                    {
                        item.ConfiguratorID = ConfiguratorData.ConfiguratorID;
                    }
                }
            }
        }

        /// <summary>
        /// Retrieves the latest version number from the configurator.
        /// </summary>
        public int GetLatestVersionNumber()
        {
            ConfiguratorStruct ConfiguratorData = ObtainConfiguratorStruct(oCS, m_bUseLatestPK);
            int configuratorType = ConfiguratorData.ConfiguratorType;

            // Type 0 needs no configurator instance, because its version is the PK version already
            // in the struct.
            if (configuratorType == 0)
            {
                return GetPKVersionNumber(ConfiguratorData);
            }

            // Default to the v1
            int nLatestVersion = 1;

            AppDomain oDomain = null;
            IConfigurator oConfigurator = RetrieveConfigurator(ConfiguratorData, ref oDomain);

            // Type 9 reads the version without initializing, so only data access mode, ID and type
            // are set on it. In this branch, as in the other, Cleanup is called for the
            // configurator and its AppDomain.
            if (configuratorType == 9)
            {
                // Change data access mode if specified
                oConfigurator.DataAccessMode = DataAccessMode;
                oConfigurator.ConfiguratorID = ConfiguratorData.ConfiguratorID;
                oConfigurator.ConfiguratorType = ConfiguratorData.ConfiguratorType;
                nLatestVersion = oConfigurator.GetLatestVersionNumberWithoutInitialize();
                Cleanup(oConfigurator, oDomain);
            }
            else
            {
                SetupConfigurator(oConfigurator, ConfiguratorData, Guid.Empty, false, false, false, true, System.DateTime.MinValue, 0, false, oDomain != null, default(int?), null, false, false);
                nLatestVersion = oConfigurator.LatestVersionNumber;
                Cleanup(oConfigurator, oDomain);
            }

            return nLatestVersion;
        }

        /// <summary>
        /// Returns the PK version number for <paramref name="versionInfo"/>
        /// </summary>
        /// <param name="versionInfo">the <see cref="ConfiguratorStruct">configurator information</see>.</param>
        /// <returns></returns>
        private int GetPKVersionNumber(ConfiguratorStruct versionInfo)
        {
            return versionInfo.PKVersion;
        }
        #endregion
    }
}
