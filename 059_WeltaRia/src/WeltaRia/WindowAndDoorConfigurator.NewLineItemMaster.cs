/*
 * Adds new quote lines through the window-and-door configurator and writes the results back into
 * the caller's parameter object. The single-line call can hand off to an assessment dialog. Both
 * calls use the combined UX/step configurator when it is enabled, and otherwise a classic flow:
 * pick a product in a tree form, edit it in the DEC dialog, then convert the accepted window group
 * back into a line item master. Methods share results through instance state: m_iReturnCode
 * decides success, m_lsBrandIDsUsed (started with the current brand) selects which preferences
 * come back, and the previous-tree fields let the next call reopen the tree on the last node. The
 * multi-line call keeps creating lines while the DEC asks for another new or copied line, and
 * SetPKData applies serialized answer changes to an existing line and rebuilds it.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Forms;

using System.Media;
using System.Windows.Threading;

using ZALDETIA;

using ZALDETIA.Errorhandler;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ABTesting;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;

using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.DECGraphic;
using WeltaRia.UI;




namespace WeltaRia
{
	public partial class WindowAndDoorConfigurator : System.MarshalByRefObject, ZALDETIA.CommonLibrary.ABTesting.IABTestConsumer, ZALDETIA.CommonLibrary.ABTesting.IABTestConsumerInAppDomain, IConfigurator, IWindowAndDoorConfigurator, IConfiguratorNoDomain
	{
        #region Old Quote Parameters

        /// <summary>
        /// Configures one new line and fills oParams with the line, refreshed preferences and, when
        /// PK testing runs, the nomenclature test results. Returns true only when m_iReturnCode
        /// equals Normal after the chosen branch has run.
        /// </summary>
        public virtual bool NewLineItemMasterSingle(ConfiguratorLineItemMasterParams oParams)
        {
            // A local is needed because a property cannot be passed by ref to the methods below;
            // the final value is written back to oParams.LineItemMaster at the end.
            clsLineItemMaster limObjParam = oParams.LineItemMaster;

            // Both flags are set before any branch runs. UpdatePreferencesAvailableOnDEC is set
            // back to false once the branch returns, so it only holds for this call.
            m_ConfigAppObject.DisableConfiguratorQty = oParams.ConfiguratorCalledFromPurchaseView;
            m_ConfigAppObject.UpdatePreferencesAvailableOnDEC = oParams.UpdatePreferences;

            // Reset on every call and seeded with the current brand; GetPreferences at the end
            // uses this list to pick the brands whose preferences are returned.
            m_lsBrandIDsUsed = new List<int>();
            m_lsBrandIDsUsed.Add(m_iCurrentBrandID);

            // Assessment mode builds a window group, either new or from the existing line, and
            // runs the assessment dialog; an accepted line comes back through limObjParam.
            if (oParams.InAssessmentMode.IsTrue())
            {
                AWindowGroup NewWindowGroup = null;
                AWindowGroup ConfiguredWindowGroup = null;
                AWindowset AssessmentWS = null;
                // For an existing line, a positive TouchQuote.ProductId takes one Standard
                // conversion as the assessment group. Otherwise a QuestionOnly conversion supplies
                // the assessment set, and a second Standard conversion supplies the configured
                // group unless the line has an assessment without configuration.
                if (oParams.StartWithExistingConfiguration)
                {
                    if (oParams.LineItemMaster.TouchQuote.ProductId > 0)
                    {
                        NewWindowGroup = ConvertExistingLIMToWG(oParams.LineItemMaster, true, TQWinAssessmentTypes.Standard, false);

                        // Taking WindowSets[0] requires the conversion to have produced at least
                        // one window set.
                        AssessmentWS = NewWindowGroup.WindowSets[0];
                    }
                    else
                    {
                        NewWindowGroup = ConvertExistingLIMToWG(oParams.LineItemMaster, true, TQWinAssessmentTypes.QuestionOnly, false);

                        AssessmentWS = NewWindowGroup.WindowSets[0];
                        if (!oParams.LineItemMaster.HasAssessmentWithoutConfiguration())
                        {
                            ConfiguredWindowGroup = ConvertExistingLIMToWG(oParams.LineItemMaster, true, TQWinAssessmentTypes.Standard, false);
                        }
                    }
                }
                else
                {
                    // For a fresh assessment unit, the standard catalog uses the line's own brand;
                    // otherwise the configurator's current brand is used.
                    if (oParams.TQUsesStandardCatalog && oParams.LineItemMaster != null)
                    {
                        ConstructAssessmentUnit(oParams.AssessmentNomenclatureID, oParams.LineItemMaster.BrandID, out NewWindowGroup, out AssessmentWS);
                    }
                    else
                    {
                        ConstructAssessmentUnit(oParams.AssessmentNomenclatureID, m_iCurrentBrandID, out NewWindowGroup, out AssessmentWS);
                    }
                }

                // Both groups get the same number, quantity, line id and Edit context from the
                // incoming line, so the assessment dialog sees them as the line being configured.
                if (NewWindowGroup != null)
                {
                    NewWindowGroup.BaseNumber = oParams.LineItemMaster.Number;
                    NewWindowGroup.Quantity = oParams.LineItemMaster.Quantity;
                    NewWindowGroup.CallConfiguratorOnQtyChange = oParams.LineItemMaster.CallConfiguratorOnQtyChange;
                    NewWindowGroup.LineItemMasterID = oParams.LineItemMaster.LineItemMasterID;
                    NewWindowGroup.Context = WindowGroupContexts.Edit;
                    NewWindowGroup.ScreensRequired = bScreensRequired;
                }

                if (ConfiguredWindowGroup != null)
                {
                    ConfiguredWindowGroup.BaseNumber = oParams.LineItemMaster.Number;
                    ConfiguredWindowGroup.Quantity = oParams.LineItemMaster.Quantity;
                    ConfiguredWindowGroup.CallConfiguratorOnQtyChange = oParams.LineItemMaster.CallConfiguratorOnQtyChange;
                    ConfiguredWindowGroup.LineItemMasterID = oParams.LineItemMaster.LineItemMasterID;
                    ConfiguredWindowGroup.Context = WindowGroupContexts.Edit;
                    ConfiguredWindowGroup.ScreensRequired = bScreensRequired;
                }

                // ForEdit false makes the incoming line the line to add, and no section id, name
                // or special column type is passed. A false result counts as cancelled.
                if (RunAssessmentConfigurator(NewWindowGroup, AssessmentWS, ref limObjParam, false, Guid.Empty, string.Empty, ZALDETIA.CommonLibrary.AssessmentTQSpecialColumnType.None, ConfiguredWindowGroup, oParams.InAssessmentMode))
                {
                    m_iReturnCode = ConfiguratorReturnCode.Normal;
                }
                else
                {
                    m_iReturnCode = ConfiguratorReturnCode.Cancel; //cancelled
                }
            }
            else if (UseUXConfigurator() || UseStepConfigurator())
            {
                clsLineItemMaster oConfiguredLIM = null;

                RunCombinedProductSelectionAndDECForSingleNewLine(limObjParam, out oConfiguredLIM, oParams.QuoteOpenProgressDialog, oParams.TouchQuoteParametersSerialized, null);

                // Test results are copied only when nomenclature PK testing is switched on.
                if (m_bRunNomenclaturePKTesting)
                {
                    oParams.NomenclatureTestResults = m_oNomenclaturePKTestData;
                }

                // limObjParam is replaced only on Normal, so a cancelled run leaves the caller's
                // line as it was.
                if (m_iReturnCode == ConfiguratorReturnCode.Normal)
                {
                    limObjParam = oConfiguredLIM;
                }
            }
            else
            {
                // Classic flow: CreateNewLIM sets m_iReturnCode and reassigns limObjParam through
                // ref unless the DEC result is Cancel. Its returned dialog result is not used
                // here, so AcceptNew or AcceptCopy do not start further lines in the single call.
                CreateNewLIM(ref limObjParam, false);
            }

            m_ConfigAppObject.UpdatePreferencesAvailableOnDEC = false;

            // Preferences are read after every branch, including cancelled ones.
            oParams.UpdatedPreferences = oDA.GetPreferences(m_lsBrandIDsUsed);
            oParams.LineItemMaster = limObjParam;

            return m_iReturnCode == ConfiguratorReturnCode.Normal;
        }

        /// <summary>
        /// Builds a CombinedProductSelectionAndDECConfiguration, creates the assessment dialog on
        /// the controller's dispatcher thread, and blocks the calling thread until the dialog
        /// signals FinishedResetEvent. It returns whether the dialog was accepted and, if so,
        /// replaces LineItemMaster with the dialog's accepted line. ForEdit decides whether the
        /// incoming line goes into the configuration as the line to edit or the line to add.
        /// </summary>
        private bool RunAssessmentConfigurator(AWindowGroup oAssessmentWG, AWindowset oAssessmentWS, ref clsLineItemMaster LineItemMaster, bool ForEdit, Guid SelectedSectionID, string SelectedSectionName, ZALDETIA.CommonLibrary.AssessmentTQSpecialColumnType SelectedSectionSpecialType, AWindowGroup ConfiguredWindowGroup, AssessmentModes assessmentMode)
        {
            // Start of the configsetup timing, which runs until the dialog has been built and
            // sited.
            var oStartDT = DateTime.Now;
            clsLineItemMaster oLIMToEdit = null;
            clsLineItemMaster oLIMToAdd = null;

            // Exactly one of oLIMToEdit and oLIMToAdd is non-null, chosen by ForEdit.
            if (ForEdit)
            {
                oLIMToEdit = LineItemMaster;
            }
            else
            {
                oLIMToAdd = LineItemMaster;
            }

            // Data access comes from the assessment group when there is one; otherwise the first
            // entry of m_dctDataAccess.All is used, so that list must not be empty in this case.
            IAppDataAccess appDataAccess;
            if (oAssessmentWG != null)
            {
                appDataAccess = (IAppDataAccess)oAssessmentWG.DataAccess;
            }
            else
            {
                appDataAccess = m_dctDataAccess.All[0];
            }

            // The configuration bundles the add or edit line with the configurator's current
            // session state, display settings, preferences and performance data for the dialog.
            var oProductConfiguratorConfiguration = new CombinedProductSelectionAndDECConfiguration(oLIMToAdd, oLIMToEdit, m_ConfigAppObject,
                                                                                                                m_oQuote, AllowMultiSelect, bScreensRequired,
                                                                                                                appDataAccess, m_dctDataAccess, m_sToken,
                                                                                                                iconAppIcon, BusinessLogicDEC.GetDECFormTitle(appDataAccess.ParadigmPlusAppConfig, oClientInfo),
                                                                                                                NumericDisplayParameters.DisplayMeasurementType, NumericDisplayParameters.FractionTolerance,
                                                                                                                KeepOverRidePricing, KeepOverriddenCustomerPricing, GetConfiguratorVersion(), m_bIsDealerQuoteLine,
                                                                                                                m_iNextMinorLineNumber, m_NoClientStockUnits,
                                                                                                                false, false, bReadOnly,
                                                                                                                this.ApplicationObject, this.ProgrammingPoints, PreferenceGroupsConfiguration,
                                                                                                                PreferenceGroupsConfigurationXML, m_oAppConfigCP,
                                                                                                                null,
                                                                                                                ConfigurationSessionPerformanceData,
                                                                                                                ParentWindowHandle, oClientInfo,
                                                                                                                bSpecialOrderUnit,
                                                                                                                null,
                                                                                                                m_oUserConfigurationChanges,
                                                                                                                ProdNodeImageOverlayRepository);

            AssessmentConfigurator oDialog = null;
            try
            {
                // Dispatcher.Invoke runs the lambda synchronously on the dispatcher's thread and
                // returns its value, so the WPF dialog is created on the thread that owns the
                // controller.
                oDialog = ((ZALDETIA.CommonLibrary.WPFWindowWrapper)AssessmentConfiguratorController).Dispatcher.Invoke<AssessmentConfigurator>(() =>
                {
                    try
                    {
                        var newDialog = new AssessmentConfigurator(oAssessmentWG, oAssessmentWS, oProductConfiguratorConfiguration, SelectedSectionID, SelectedSectionName, SelectedSectionSpecialType, ForEdit, ConfiguredWindowGroup, this.AssessmentConfiguratorController, assessmentMode);

                        AssessmentConfiguratorController.Site(newDialog);
                        // A configsetup performance record is written only when recording is
                        // enabled and a recorder object is registered.
                        if(m_ConfigAppObject != null && m_ConfigAppObject.RecordPerformanceData && ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject != null)
                        {
                            ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(oStartDT, DateTime.Now, ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.configsetup, true, ZALDETIA.CommonLibrary.ConfiguratorTypes.WindowAndDoor, Windowset.GetIdentifierForWindowSetList(oAssessmentWG.WindowSets), m_ConfigAppObject.ConfiguratorSessionID, UseUXConfigurator(), oAssessmentWG.DataAccess.CurrentBrandID);
                        }

                        return newDialog;
                    }
                    catch (Exception exception)
                    {
                        // A failure while building the dialog is shown to the user on the
                        // dispatcher thread and rethrown. Invoke then raises it on the calling
                        // thread, where the outer catch leaves oDialog null and the method returns
                        // false.
                        var eform = new ErrorHandler(exception);
                        eform.ShowDialog();
                        throw;
                    }
                });

                // The calling thread waits here until the dialog sets FinishedResetEvent; Cleanup
                // runs only after that.
                oDialog.FinishedResetEvent.WaitOne();
                oDialog.Cleanup();
            }
            catch
            {
            }

            // False when the dialog was never created or was not accepted; in that case the ref
            // line stays as it was passed in.
            bool okToProceed = (oDialog != null && oDialog.FormIsAccepted);
            if (okToProceed)
            {
                LineItemMaster = oDialog.AcceptedLine;
            }

            return okToProceed;
        }

        #region Create New LIM
        /// <summary>
        /// Stained-glass-only flow: loads the configured stained-glass window set into the group,
        /// presets its numeric layout questions, fills the windows and shows the stained-glass
        /// dialog modally. On OK with a result object, every window in every set of the group gets
        /// that object, the group is redrawn, and the ref outputs become the object's status and
        /// Accept. Otherwise both ref values keep what was passed in.
        /// </summary>
        private void CreateNewLIMStainedGlass(AWindowGroup oWG, ref ZALDETIA.CommonLibrary.ConfigurationStatus TempStainedGlassStatus, ref WeltaRia.DEC.DecDialogResults eResult)
        {
            oWG.MullingWorkflow = MullingWorkflows.StainedGlassText;

            var oWS = (AWindowset)oDA.GetWindowSet(oWG.ParadigmPlusAppConfig.RunStainedGlassOnlyUnit, false);
            // For each Number layout question, the first answer whose FloatValue is exactly 1
            // becomes current, keeping the question's existing AnsweredBy. Questions with no such
            // answer keep their current answer.
            foreach (Question oQuestion in oWS.LayoutQuestions)
            {
                if (oQuestion.LayoutQuestionType == LayoutQuestionTypes.Number)
                {
                    foreach (Answer oAnswer in oQuestion.Answers)
                    {
                        if (oAnswer.FloatValue == 1f)
                        {
                            oQuestion.SetCurrentAnswerAndAnsweredBy(oAnswer, oQuestion.AnsweredBy);
                            break;
                        }
                    }
                }
            }
            ((ArrayList)oWG.WindowSets).Add(oWS);
            // Layout changes are applied before the windows are filled, so the windows follow the
            // chosen layout; Windows[0] below needs at least one window.
            oWS.ApplyLayoutChangesWrap();
            oWS.FillWindowsWrap();

            using (var SGConfigurator = new WeltaRia.DEC.StainedGlassConfigurator(oWS.Windows[0].ID, oDA, null, iconAppIcon, oWG.LineItemMasterID))
            {
                // The instance field windowgroup points to this group from here on and is not
                // reset when the dialog closes.
                windowgroup = oWG;

                // The four dialog events are routed to this configurator's handlers for BOM
                // display, shape changes and data access requests and releases.
                SGConfigurator.ShowBOM += new WeltaRia.DEC.StainedGlassConfigurator.OnShowBOMHandler(DisplaySGBOM);
                SGConfigurator.ChooseNewShape += new WeltaRia.DEC.StainedGlassConfigurator.OnNewShapeHandler(OnChooseNewShapeForSG);
                SGConfigurator.RequestNewDataAccess += new WeltaRia.DEC.StainedGlassConfigurator.RequestNewDataAccessHandler(OnNewDataAccessRequested);
                SGConfigurator.ReleaseDataAccess += new WeltaRia.DEC.StainedGlassConfigurator.ReleaseDataAccessHandler(OnDataAccessReleased);

                SGConfigurator.ShowDialog();

                if ((oWG != null) && (SGConfigurator.DialogResult == DialogResult.OK) && (SGConfigurator.StainedGlassObj != null))
                {
                    // The same StainedGlassObj instance is assigned to every window of every set
                    // in the group.
                    for (int i = 0; (i <= (((ArrayList)oWG.WindowSets).Count - 1)); i++)
                    {
                        AWindowset oSGWS = oWG.WindowSets[i];
                        for (int iWin = 0; (iWin <= (((ArrayList)oSGWS.Windows).Count - 1)); iWin++)
                        {
                            oSGWS.Windows[iWin].StainedGlassObj = (AStainedGlass)SGConfigurator.StainedGlassObj;
                        }
                    }
                    oWG.DrawMe();
                    TempStainedGlassStatus = ((AStainedGlass)(SGConfigurator.StainedGlassObj)).Status;
                    eResult = WeltaRia.DEC.DecDialogResults.Accept;
                }
            }
        }

        /// <summary>
        /// Classic flow for one new line: tree selection, then the DEC dialog, then conversion back
        /// to a line. It returns Cancel, Accept, SwitchConfigurator or a multi-line result
        /// taken from the DEC. It also sets m_iReturnCode.
        /// </summary>
        private WeltaRia.DEC.DecDialogResults CreateNewLIM(ref ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lom, bool AllowAcceptNew)
        {
            // DummyList receives the limitation list from BetweenInitialProductSelectionAndDEC and
            // is not read afterwards.
            LimitationList DummyList = null;

            //Start a new performance session ID
            m_ConfigAppObject.ConfiguratorSessionID = System.Guid.NewGuid();
            // The shared performance data takes the same session ID, so records made while
            // configuring this line belong to one session.
            ConfigurationSessionPerformanceData.ConfigurationSessionID = m_ConfigAppObject.ConfiguratorSessionID;

            int iGrillePrefsUsed = 0;
            int iWindowSetPrefsUsed = 0;

            // Both times start at now, so a performance record still gets valid times when no
            // dialog runs, for example after a tree cancel; they are reset only around the
            // stained-glass dialog or the DEC.
            DateTime decStart = DateTime.Now;
            DateTime decEnd = DateTime.Now;

            Cursor.Current = Cursors.WaitCursor;
            // With these defaults, a tree cancel without a switch request falls through with
            // Cancel, and m_iReturnCode becomes Cancel below.
            ZALDETIA.CommonLibrary.ConfigurationStatus TempStainedGlassStatus = ZALDETIA.CommonLibrary.ConfigurationStatus.CompletedNormally;
            var eResult = WeltaRia.DEC.DecDialogResults.Cancel;

            // Set when the selected group is empty and the configuration treats empty groups as
            // custom process; the DEC is then skipped and the line is accepted as custom process.
            Boolean bCustomProcessIfEmptyAndPromptSkipped = false;
            // Built from the incoming line; the group created by the tree form can replace it
            // below.
            AWindowGroup oWG = GetNewWindowGroup(lom);

            bool bNewWindowGroupCreated = false;
            if (oWG.ParadigmPlusAppConfig.RunStainedGlassOnly)
            {
                decStart = DateTime.Now;
                CreateNewLIMStainedGlass(oWG, ref TempStainedGlassStatus, ref eResult);
                decEnd = DateTime.Now;
            }
            else
            {
                // Custom mulled units are offered in debug mode or when the user has that security
                // right.
                bool AllowCustomMulls = bDebug || ValidateSecurity("CreateCustomMulledUnit");

                ProductSelectionForm oTreeForm = new ProductSelectionForm(m_dctDataAccess, oWG, m_sToken, false, AllowCustomMulls, NumericDisplayParameters, m_ConfigAppObject, iconAppIcon, this.ParentWindowHandle);
                oTreeForm.PartsButtonVisible = oWG.ParadigmPlusAppConfig.ShowPartsButton;
                oTreeForm.ConfigurationSessionPerformanceInfo = ConfigurationSessionPerformanceData;

                // A positive m_iPrevTreeID means an earlier call stored a selection, so the tree
                // opens on that node with its brand and node type; -1 means no preselection.
                if (m_iPrevTreeID > 0)
                {
                    oTreeForm.SelectTreeNode(m_iPrevTreeID, m_iPrevBrandID, m_ePrevTreeType);
                    oTreeForm.TreeNodeIsSet = true;
                }

                Cursor.Current = Cursors.Default;
                // ShowDialog returns a nullable bool; null and false both count as not accepted.
                bool? bTreeResult = oTreeForm.ShowDialog();
                var bSwitchConfigurator = oTreeForm.SwitchConfigurator;
                var eConfiguratorType = oTreeForm.TypeForSwitch;
                var sQuickCode = oTreeForm.QuickCodeForSwitch;
                bNewWindowGroupCreated = oTreeForm.NewWindowGroupCreated;
                var oSelectedWindowGroup = oTreeForm.WindowGroup;
                var oSelectedTreeNode = oTreeForm.SelectedTreeNode;

                // Closed without accepting but with a switch request: return at once with
                // SwitchConfigurators. The quick code goes into m_sReturnCodeSupplement and the
                // target configurator type into the first line item, which is created if the line
                // has none. No performance record is written on this path.
                if (((bTreeResult.HasValue && bTreeResult.Value) == false) && bSwitchConfigurator)
                {
                    m_iReturnCode = WeltaRia.ConfiguratorReturnCode.SwitchConfigurators;
                    m_sReturnCodeSupplement = sQuickCode;
                    if (lom.LineItems.Count == 0)
                    {
                        lom.AddLineItem(new clsLineItem());
                    }
                    ((clsLineItem)lom.LineItems[0]).ConfiguratorType = eConfiguratorType;
                    return WeltaRia.DEC.DecDialogResults.SwitchConfigurator;
                }
                else if (bTreeResult.HasValue && bTreeResult.Value)
                {
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
                    // When the tree built its own group, it replaces oWG, the current brand
                    // follows that group's data access, and the group's IDs are reset.
                    if (bNewWindowGroupCreated)
                    {
                        oWG = oSelectedWindowGroup;
                        this.SwitchCurrentBrand(oWG.DataAccess);
                        oWG.ResetIDs(null, null);
                    }

                    // Remembers the selection for the next call: the first set's TreeID for
                    // nomenclature nodes and its WSID for window-set nodes. Other node types or a
                    // group without sets leave -1, so the next tree opens without preselection.
                    if (oSelectedTreeNode != null)
                    {
                        m_ePrevTreeType = oSelectedTreeNode.TreeNodeDataType;
                        m_iPrevBrandID = m_iCurrentBrandID;
                        m_iPrevTreeID = -1;
                        switch (m_ePrevTreeType)
                        {
                            case TreeNodeDataTypes.nomenclature:
                                if (((ArrayList)oWG.WindowSets).Count > 0)
                                {
                                    m_iPrevTreeID = oWG.WindowSets[0].TreeID;
                                }
                                break;
                            case TreeNodeDataTypes.WindowSet:
                                if (((ArrayList)oWG.WindowSets).Count > 0)
                                {
                                    m_iPrevTreeID = oWG.WindowSets[0].WSID;
                                }
                                break;
                        }
                    }

                    // Preference usage counted in this step starts the two counters; the DEC's own
                    // counts are added after it closes.
                    WeltaRia.BusinessLogic.BusinessLogicDEC.BetweenInitialProductSelectionAndDEC(oWG, null, out DummyList, bSpecialOrderUnit, ref iGrillePrefsUsed, ref iWindowSetPrefsUsed, NomenclatureRoles.Unknown, null, null);

                    // Example: an empty group with EmptyWindowGroupsAreCustomProcess on opens no
                    // DEC, sets eResult to Accept, flags the mull groups as custom process below,
                    // and writes no DEC performance record.
                    bool bWindowGroupIsEmpty = (WindowGroup.IsWindowGroupEmpty(oWG));
                    if (bWindowGroupIsEmpty && oWG.ParadigmPlusAppConfig.EmptyWindowGroupsAreCustomProcess)
                    {
                        bCustomProcessIfEmptyAndPromptSkipped = true;
                    }

                    WeltaRia.DEC.IDecInterface decInterface = null;
                    System.Windows.Forms.Form decForm = null;

                    if (bCustomProcessIfEmptyAndPromptSkipped == false)
                    {
                        decStart = DateTime.Now;
                        // CreateDec returns an object that is both the DEC interface and a
                        // WinForms Form, shown modally below. AcceptNewVisible follows
                        // AllowAcceptNew, which NewLineItemMasterMulti passes as AllowMultiSelect.
                        decInterface = CreateDec(null, oWG, false, false, SpecialOrderStatus.None, false, false, false, iconAppIcon);
                        decForm = (System.Windows.Forms.Form)decInterface;
                        decInterface.PartsButtonVisible = oWG.ParadigmPlusAppConfig.ShowPartsButton;

                        decInterface.AcceptNewVisible = AllowAcceptNew;
                        System.Windows.Forms.Cursor.Current = Cursors.Default;
                        decForm.ShowDialog();
                        eResult = decInterface.DecDialogResult;
                        decEnd = DateTime.Now;
                        iGrillePrefsUsed += decInterface.GrillePrefsUsed;
                        iWindowSetPrefsUsed += decInterface.WindowPrefsUsed;
                    }
                    else
                    {
                        eResult = WeltaRia.DEC.DecDialogResults.Accept;
                    }

                    // A switch request from the DEC returns like the tree switch above, but the
                    // quick code and configurator type come from the DEC.
                    if (eResult == WeltaRia.DEC.DecDialogResults.SwitchConfigurator)
                    {
                        m_iReturnCode = WeltaRia.ConfiguratorReturnCode.SwitchConfigurators;
                        m_sReturnCodeSupplement = decInterface.QuickCodeForSwitch;
                        if (lom.LineItems.Count == 0)
                        {
                            lom.AddLineItem(new clsLineItem());
                        }
                        ((clsLineItem)lom.LineItems[0]).ConfiguratorType = decInterface.TypeForSwitch;

                        return WeltaRia.DEC.DecDialogResults.SwitchConfigurator;
                    }

                    oTreeForm = null;

                    if (decForm != null)
                    {
                        decForm.Dispose();
                        decForm = null;
                    }
                    decInterface = null;
                }
            }


            // Every result other than Cancel, including AcceptNew and AcceptCopy, converts the
            // group into the line.
            if (eResult != WeltaRia.DEC.DecDialogResults.Cancel)
            {
                if (bCustomProcessIfEmptyAndPromptSkipped)
                {
                    // Custom process needs at least one mull group, so an empty list gets a new
                    // one with fresh common and wrapping objects and an empty question group list.
                    // After that, every mull group is flagged as a custom process chosen by the
                    // user.
                    if (((ArrayList)oWG.mullWindowGroups).Count == 0)
                    {
                        MullWindowGroups oMWG = new MullWindowGroups();
                        oMWG.CommonDLL = new VSACommon();
                        oMWG.WrappingDLL = new VSAWrapping();
                        oMWG.WrappingDLL.QuestionGroups = new QuestionGroupList();
                        ((ArrayList)oWG.mullWindowGroups).Add(oMWG);
                    }

                    foreach (AMullWindowGroup MWG in oWG.mullWindowGroups)
                    {
                        MWG.CommonDLL.CustomProcess = true;
                        MWG.CommonDLL.UserSelectedCustomProcess = true;
                    }
                }

                Cursor.Current = Cursors.WaitCursor;
                // Preference changes are saved before conversion. The conversion replaces lom with
                // the converted line, and the preference counts are then stored on that line.
                WeltaRia.BusinessLogic.BusinessLogicQandA.SavePreferenceChanges(oWG, m_ConfigAppObject, PreferenceGroupsConfiguration, PreferenceGroupsConfigurationXML);
                lom = ConvertWGToLIMForNewLine(lom, oWG, TempStainedGlassStatus, true, true);
                Cursor.Current = Cursors.Default;

                m_iReturnCode = WeltaRia.ConfiguratorReturnCode.Normal;
                lom.GrillePrefsUsed = iGrillePrefsUsed;
                lom.WindowPrefsUsed = iWindowSetPrefsUsed;
            }
            else
            {
                m_iReturnCode = WeltaRia.ConfiguratorReturnCode.Cancel; //cancelled
            }

			// The DEC timing record is skipped on the custom process path, where no DEC ran.
			if (!bCustomProcessIfEmptyAndPromptSkipped && m_ConfigAppObject != null && m_ConfigAppObject.RecordPerformanceData && ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject != null)
			{
				ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(decStart, decEnd, ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.dec, true, ZALDETIA.CommonLibrary.ConfiguratorTypes.WindowAndDoor, Windowset.GetIdentifierForWindowSetList(oWG.WindowSets), m_ConfigAppObject.ConfiguratorSessionID, UseUXConfigurator(), oWG.DataAccess.CurrentBrandID);
			}


			return eResult;
        }
        #endregion

		/// <summary>
		/// Adds one or more lines. In the classic flow it keeps reopening the configurator while
		/// the DEC returns AcceptNew or AcceptCopy, and collects every line that was not
		/// cancelled.
		/// </summary>
		public virtual bool NewLineItemMasterMulti(ConfiguratorLineItemMasterParams oParams)
        {
            // The data access and brand in effect at entry are kept so each follow-up new line
            // starts from them again, even if an earlier line switched brand.
            WeltaRia.Data.IAppDataAccess oAppCurrent = oDA;
            int iBrandCurrent = m_iCurrentBrandID;

            m_lsBrandIDsUsed = new List<int>();
            m_lsBrandIDsUsed.Add(m_iCurrentBrandID);

            m_ConfigAppObject.DisableConfiguratorQty = oParams.ConfiguratorCalledFromPurchaseView;

            DateTime decStart = DateTime.Now;
            DateTime decEnd = DateTime.Now;

            clsLineItemMaster LIMToConfigure = oParams.LineItemMaster;
            // Every line made below is built from this template line.
            LIMToConfigure.IsUnitConfigurationLoaded = true; 

            decStart = DateTime.Now;
            LineItemMasterList alLineItemMasters;
            // UX/step path: touch-quote parameters are deserialized only when a serialized string
            // was passed, and the combined runner fills the result list.
            if (UseUXConfigurator() || UseStepConfigurator())
            {
                TouchQuoteParameters oTouchParams = null;

                if ((string.IsNullOrEmpty(oParams.TouchQuoteParametersSerialized) == false))
                {
                    oTouchParams = new TouchQuoteParameters();
                    oTouchParams.LoadSerialization(oParams.TouchQuoteParametersSerialized);
                }


                RunCombinedProductSelectionAndDECForNewLines(LIMToConfigure, out alLineItemMasters, oParams.QuoteOpenProgressDialog, oTouchParams, null, AllowMultiSelect);
            }
            else
            {
                // Classic path: each new line is constructed from the template, and the first is
                // added only when not cancelled.
                ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster oWorkingLIM = new ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster(LIMToConfigure);
                alLineItemMasters = new ZALDETIA.CommonLibrary.Quotation.LineItemMasterList();
                decStart = DateTime.Now;
                var oResults = CreateNewLIM(ref oWorkingLIM, AllowMultiSelect);
                decEnd = DateTime.Now;
                if (oResults != WeltaRia.DEC.DecDialogResults.Cancel)
                {
                    alLineItemMasters.Add(oWorkingLIM);
                }
                // Keeps going while the last dialog asked for another line. Example: a line
                // numbered 10 with LineNumberSeed 10 gives the next line number 20.
                while (oResults == WeltaRia.DEC.DecDialogResults.AcceptNew || oResults == WeltaRia.DEC.DecDialogResults.AcceptCopy)
                {
                    int iNextNumber = oWorkingLIM.Number + m_oAppConfigCP.LineNumberSeed;
                    if (m_oAppConfigCP.UniqueMinorLineNumber)
                    {
                        // With UniqueMinorLineNumber, minor numbering goes on after the largest
                        // minor number of the line just made.
                        m_iNextMinorLineNumber = oWorkingLIM.GreatestMinorNumber + 1;
                    }
                    if (oResults == WeltaRia.DEC.DecDialogResults.AcceptCopy)
                    {
                        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor;
                        // AcceptCopy starts the next line as a copy of the current one and
                        // opens the edit dialog on it.
                        var oCloneLIM = oWorkingLIM.SmartClone(iNextNumber);
                        // The copy is turned into a window group and edited in the DEC under a new
                        // performance session, with its own timing.
                        var wgTemp = ConvertExistingLIMToWG(oCloneLIM, true, TQWinAssessmentTypes.Standard, false);
                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;

                        m_ConfigAppObject.ConfiguratorSessionID = System.Guid.NewGuid();
                        ConfigurationSessionPerformanceData.ConfigurationSessionID = m_ConfigAppObject.ConfiguratorSessionID;

                        decStart = DateTime.Now;
                        oResults = EditWindowGroupDEC(wgTemp, oCloneLIM, true);
                        decEnd = DateTime.Now;
                        switch (oResults)
                        {
                            case WeltaRia.DEC.DecDialogResults.Cancel:
                                // continue re-checks the loop condition with Cancel, which ends
                                // the loop. The cancelled copy is then not added.
                                continue;
                            case WeltaRia.DEC.DecDialogResults.SwitchConfigurator:
                                //don't need to do anything here. leave as is and close. 
                                break;
                            default:
                                // Accepted: the edited group is converted back into the copy, and
                                // both the dec and confignew records are written with the same
                                // times.
                                oCloneLIM = ConvertWGToLIMForNewLine(oCloneLIM, wgTemp, ZALDETIA.CommonLibrary.ConfigurationStatus.CompletedNormally, true, true);
                                if (m_ConfigAppObject != null && m_ConfigAppObject.RecordPerformanceData && ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject != null)
                                {
                                    ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(decStart, decEnd, ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.dec, true, ZALDETIA.CommonLibrary.ConfiguratorTypes.WindowAndDoor, Windowset.GetIdentifierForWindowSetList(wgTemp.WindowSets), m_ConfigAppObject.ConfiguratorSessionID, UseUXConfigurator(), wgTemp.DataAccess.CurrentBrandID);

                                    ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(decStart, decEnd, ZALDETIA.CommonLibrary.PerformanceData.TimedInfoOperation.confignew, true, ZALDETIA.CommonLibrary.ConfiguratorTypes.WindowAndDoor, Windowset.GetIdentifierForWindowSetList(wgTemp.WindowSets), m_ConfigAppObject.ConfiguratorSessionID, UseUXConfigurator(), wgTemp.DataAccess.CurrentBrandID);
                                }
                                break;
                        }
                        // The copy's PO id is reset before it is added and becomes the working
                        // line for the next pass. After SwitchConfigurator the copy is added
                        // without conversion, and the loop ends because the result is neither
                        // AcceptNew nor AcceptCopy.
                        oCloneLIM.ResetPOID();
                        alLineItemMasters.Add(oCloneLIM);
                        oParams.LineItemMaster = oCloneLIM;
                        oWorkingLIM = oCloneLIM;
                    }
                    else
                    {
                        // If it's new, the configurator gets the token, if it's edit it doesn't
                        if (string.IsNullOrEmpty(m_sToken) && !string.IsNullOrEmpty(oWorkingLIM.Token))
                        {
                            m_sToken = oWorkingLIM.Token;
                        }
                        // Restores the entry data access and brand, then translates the token
                        // against the restored data access.
                        oDA = oAppCurrent;
                        m_iCurrentBrandID = iBrandCurrent;
                        if (!string.IsNullOrEmpty(m_sToken))
                        {
                            m_iToken = TranslateToken(m_sToken, oDA);
                        }
                        // A fresh line from the template, numbered iNextNumber. It is added only
                        // when not cancelled, and oParams.LineItemMaster then follows the last
                        // added line.
                        oWorkingLIM = new ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster(LIMToConfigure);
                        oWorkingLIM.InitializeBaseNumber(iNextNumber);
                        decStart = DateTime.Now;
                        oResults = CreateNewLIM(ref oWorkingLIM, AllowMultiSelect);
                        decEnd = DateTime.Now;
                        if (oResults != WeltaRia.DEC.DecDialogResults.Cancel)
                        {
                            alLineItemMasters.Add(oWorkingLIM);
                            oParams.LineItemMaster = oWorkingLIM;
                        }
                    }
                }
                // The DEC may leave the return code at Cancel after the final dialog. If any
                // line was collected, the whole call still counts as success.
                if ((ReturnCode == WeltaRia.ConfiguratorReturnCode.Cancel) & (alLineItemMasters.Count > 0))
                {
                    m_iReturnCode = WeltaRia.ConfiguratorReturnCode.Normal;
                }
            }

            // The list is returned on both paths, and UpdatePreferences takes the app object's
            // current flag.
            oParams.LineItemMasterList = alLineItemMasters;
            oParams.UpdatePreferences = m_ConfigAppObject.UpdateConfigurationPreferences;

            oParams.UpdatedPreferences = oDA.GetPreferences(m_lsBrandIDsUsed);

            // Success is decided only by the final return code, not by how many lines were
            // collected.
            return this.ReturnCode == WeltaRia.ConfiguratorReturnCode.Normal;
        }
        
		#endregion

		#region No Domain Interfaces
		/// <summary>
		/// Write-only; stores the PK DLL version list in m_alPKDLLList.
		/// </summary>
		public ZALDETIA.CommonLibrary.PKDLLInfoByVersionList PKVersionXMLNoDomain
		{
			set { m_alPKDLLList = value; }
		}
		/// <summary>
		/// Returns the performance list held in ppl.
		/// </summary>
		public ZALDETIA.CommonLibrary.ParadigmPerformanceList PerformanceInfoNoDomain
		{
			get
			{
				return ppl;
			}
		}
		/// <summary>
		/// Reads and replaces the quote held in m_oQuote.
		/// </summary>
		public ZALDETIA.CommonLibrary.Quotation.clsQuotation QuoteNoDomain
		{
			get { return m_oQuote;	}
			set { m_oQuote = value; }
		}
		#endregion

		/// <summary>
		/// Data is a serialized NameGuidValueList of answer changes. The line is converted to a
		/// window group, each change is applied to the matching windows, and the group is redrawn
		/// and converted back into lom through ref.
		/// </summary>
		public bool SetPKData(ref ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lom, string Data)
		{
			var oChanges = new ZALDETIA.CommonLibrary.NameValue.NameGuidValueList();
			oChanges.LoadSerialization(Data);
			bool bOk = false;
			try
			{
				//Setting to change the code for the unchanged error messages.
				//Without these, it changes the ones that are being tested as well.
				ModfifyPkErrorXML(true);
				AWindowGroup wgTemp = ConvertExistingLIMToWG(lom, false, TQWinAssessmentTypes.Standard, true);
				// Every change is checked against every window of every set, so a change can touch
				// many windows.
				foreach (NameGuidValue ngvChange in oChanges)
				{
					foreach (AWindowset ws in wgTemp.WindowSets)
					{
						foreach (AWindow a in ws.Windows)
						{
							// A change with an empty ID applies to every window; otherwise only
							// the window with that ID is changed.
							if (ngvChange.ID != System.Guid.Empty)
							{
								if (a.ID != ngvChange.ID)
								{
									continue;
								}
							}

							foreach (QuestionGroup qg in a.QuestionGroups)
							{
								foreach (Question f in qg.Questions)
								{
									// A question matches by display name or backend name and gets
									// the value as a user answer. The break only leaves the
									// current question group, so a match in another group of the
									// same window is changed too.
									if (f.DisplayName == ngvChange.Name || f.BackendName == ngvChange.Name)
									{
										a.TrackQuestionChange(f, ngvChange.Value, AnsweredBy.User);
										break;
									}
								}
							}
						}
					}
				}

				// The group is redrawn before converting back so the converted line reflects the
				// changed answers.
				wgTemp.DrawMe(); //Must call this to set the logical connectors for 
				//menulitem vsa wrapping for these new grille lines.
				lom = ConvertWGToLIMForExistingLine(lom, wgTemp, false, true, false, true, false, false);
			}
			catch
			{
			}
			finally
			{
				//Reset the test indicator.
				ModfifyPkErrorXML(false);
			}

			return bOk;
		}
	}
}
