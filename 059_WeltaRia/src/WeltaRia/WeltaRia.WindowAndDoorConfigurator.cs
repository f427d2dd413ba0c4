/*
 * Opens modal WinForms configurator dialogs for window and door line items and writes their
 * results back into this object's shared state. Edits go to a stained glass editor, a DEC form, an
 * assessment runner, or a combined product selection session that uses either the steps window or
 * the combined window. New lines may first pass through a product list selector. Each combined or
 * steps session stamps a new session GUID, starts user change tracking, builds a
 * CombinedProductSelectionAndDECConfiguration from instance fields, shows the dialog, then calls
 * UpdateState. UpdateState copies back the token, the next minor line number, the brand IDs used,
 * the window group and the return code. Small helpers map the configured data access mode to the
 * mode in effect.
 */
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.DEC;
using WeltaRia.DECGraphic;
using System;
using System.Collections.Generic;
using System.Xml;

using System.Windows.Forms;

namespace WeltaRia
{
    /// <summary>
    /// Window and Door Configurator Component
    /// </summary>
    public partial class WindowAndDoorConfigurator : MarshalByRefObject, ZALDETIA.CommonLibrary.ABTesting.IABTestConsumer, ZALDETIA.CommonLibrary.ABTesting.IABTestConsumerInAppDomain, IConfigurator, IWindowAndDoorConfigurator, IConfiguratorNoDomain
    {
        #region --- Methods ---
        /// <summary>
        /// Packs the arguments and many instance fields (user, version number, token, read-only
        /// flag, programming points) into a DecGraphicConfiguration, then wraps it in a FormMain
        /// together with m_ConfigAppObject and m_oQuote. The form is returned without being shown
        /// or disposed, so the caller must do both.
        /// </summary>
        private System.Windows.Forms.Form CreateGraphicDecFormWrapper(AWindowGroup oWG, bool AddingStandard, bool AddingWindowsetStandard,
            CommonLibrary.Quotation.SpecialOrderStatus status, bool Edit, bool DisableAddDelete, bool preLoading)
        {
            return new FormMain(
                new DecGraphicConfiguration(oWG, AddingStandard, this.NumericDisplayParameters,
                    iconAppIcon, bDebug, AddingWindowsetStandard, m_oUser,
                    status, pkversionnum, bReadOnly, m_iToken, Edit, DisableAddDelete, preLoading, this.ApplicationObject, this.ProgrammingPoints,
                    m_NoClientStockUnits, this.ConfigurationSessionPerformanceData),
                    m_ConfigAppObject, m_oQuote);
        }

        public bool UpdateLineItem(ref string olim, bool UpdatePrice)
        {
            // This member of the interface does not work for this configurator: every call throws
            // before olim is touched.
            throw new NotSupportedException();
        }

        /// <summary>
        /// Two BOM editors are possible and the app config flag picks one. BomXML is replaced only
        /// when the dialog returns OK, and then the result is true; on any other result the string
        /// is left as passed in and false is returned. LineItemID is passed only to the special
        /// order editor.
        /// </summary>
        public bool ModifyBom(ref string BomXML, Guid LineItemID)
        {
            bool result = false;
            if (oDA.ParadigmPlusAppConfig.UseMultiLevelBom)
            {
                // Multi-level path: the edited BOM is read back from the form's XML property.
                FormModifyBom frm = new FormModifyBom(this.iconAppIcon, BomXML);
                if (frm.ShowDialog() == DialogResult.OK)
                {
                    result = true;
                    BomXML = frm.XML;
                }
            }
            else
            {
                // Special order path: the edited BOM is read back from BillOfMaterials instead of
                // XML.
                FormSpecialOrderBOMMain frm = new FormSpecialOrderBOMMain(this.iconAppIcon, BomXML, LineItemID);
                if (frm.ShowDialog() == DialogResult.OK)
                {
                    result = true;
                    BomXML = frm.BillOfMaterials;
                }
            }
            return result;
        }

        /// <summary>
        /// Invoked to update a line item master in an existing quote
        /// </summary>
        /// <param name="sParams">Serialization of line item master params</param>
        /// <returns>Changed/not changed indicator</returns>
        public virtual bool EditLineItemMaster(ref string sParams)
        {
            // String-based wrapper: deserializes the params, runs the overload that takes the
            // params object, then serializes that object back so the caller sees any changes made
            // during the edit.
            ConfiguratorLineItemMasterParams edit = new ConfiguratorLineItemMasterParams();
            edit.LoadSerialization(sParams);
            bool result = EditLineItemMaster(edit);
            // The params are reserialized into sParams on both true and false results, so the
            // caller's string is always replaced with a fresh serialization of the same object.
            sParams = edit.GetSerialization();
            return result;
        }

        /// <summary>
        /// Determines if we actually want to display the combined product selection AND DEC configurator. 
        /// It is not the same as the data access mode; this App Parm takes precedence for CP bindings.
        /// </summary>
        /// <returns></returns>
        private bool UseUXConfigurator()
        {
            // When oDA is null, a null config is passed; the overload then treats stained glass as
            // off and leaves the decision to the security check alone.
            return this.UseUXConfigurator(this.oDA != null ? this.oDA.ParadigmPlusAppConfig : null);
        }

        private bool UseUXConfigurator(ParadigmPlusAppConfig appConfig)
        {
            // The stained glass setting vetoes the UX configurator. Otherwise either
            // AlwaysUseUXConfigurator or the "UseCombinedProductSelectionAndDEC" security right
            // turns it on. Example: a null config passes the first clause, and the result equals
            // ValidateSecurity; a config with StainedGlassConfigurator true gives false without
            // checking security.
            return (appConfig == null || appConfig.StainedGlassConfigurator == false)
                && ((appConfig != null && appConfig.AlwaysUseUXConfigurator) || ValidateSecurity("UseCombinedProductSelectionAndDEC"));
        }

        private bool UseStepConfigurator()
        {
            return this.UseStepConfigurator(this.oDA != null ? this.oDA.ParadigmPlusAppConfig : null);
        }

        private bool UseStepConfigurator(ParadigmPlusAppConfig appConfig)
        {
            // Same rule as the UX check, but it uses AlwaysUseStepConfigurator and the
            // "UseStepConfigurator" right. Both checks can be true together; the run methods test
            // the step configurator first, so in that case the step configurator wins.
            return (appConfig == null || appConfig.StainedGlassConfigurator == false)
                && ((appConfig != null && appConfig.AlwaysUseStepConfigurator) || ValidateSecurity("UseStepConfigurator"));
        }

        /// <summary>
        /// Only Local mode, or Mixed mode with a product version loaded (pkversionnum not
        /// negative) and mixed mode enabled in the app config, may use local data access. Every other
        /// mode gets false. In Mixed mode appConfig must not be null.
        /// </summary>
        private bool AllowMixedDataAccessMode(ParadigmPlusAppConfig appConfig)
        {
            // We want to stay in IDataAccess mode.
            if (this.DataAccessMode == ConfiguratorDataAccessModes.Local)
            {
                // Local returns before appConfig is read, so a null config is harmless in this
                // mode.
                return true;
            }

            // We want mixed modes
            else if (this.DataAccessMode == ConfiguratorDataAccessModes.Mixed)
            {
                // We need to be loading a product of some sort!
                if (this.pkversionnum < 0)
                {
                    // The version check comes before appConfig is read. So Mixed mode with no
                    // product (for example pkversionnum -1) returns false even when appConfig is
                    // null.
                    return false;
                }

                else if (!appConfig.UseMixedModeDataAccess)
                {
                    return false;
                }

                return true;
            }

            return false;
        }

        private DataAccessModes GetDataAccessMode(ParadigmPlusAppConfig appConfig)
        {
            // Maps the configurator's mode one-to-one to DataAccessModes. Only Mixed consults
            // appConfig, and only through AllowMixedDataAccessMode.
            switch (this.DataAccessMode)
            {
                case ConfiguratorDataAccessModes.None:
                    return DataAccessModes.None;

                case ConfiguratorDataAccessModes.Local:
                    return DataAccessModes.Local;

                case ConfiguratorDataAccessModes.Remote:
                    return DataAccessModes.Remote;

                // Mixed mode falls back to Remote whenever AllowMixedDataAccessMode refuses, for
                // example when pkversionnum is -1.
                case ConfiguratorDataAccessModes.Mixed:
                    if (this.AllowMixedDataAccessMode(appConfig))
                    {
                        return DataAccessModes.Local;
                    }
                    return DataAccessModes.Remote;

                default:
                    // An enum value not listed here throws. A new mode must be added here and in
                    // MayUseSqlServer, or both will fail at run time.
                    throw new NotImplementedException();
            }
        }

        /// <summary>
        /// Every mode except None may reach SQL Server, including Remote. Unknown modes throw, as in
        /// GetDataAccessMode.
        /// </summary>
        private bool MayUseSqlServer()
        {
            // Looks only at the configured mode and ignores appConfig and pkversionnum. So Mixed
            // counts as SQL-capable whether it resolves to Local or Remote.
            switch (this.DataAccessMode)
            {
                case ConfiguratorDataAccessModes.None:
                    return false;

                case ConfiguratorDataAccessModes.Remote:
                case ConfiguratorDataAccessModes.Local:
                case ConfiguratorDataAccessModes.Mixed:
                    return true;

                default:
                    throw new NotImplementedException();
            }
        }

        /// <summary>
        /// Brands come from SQL Server exactly when the effective data access mode is Remote. This
        /// includes Mixed mode that fell back to Remote.
        /// </summary>
        private bool ShouldLoadBrandsFromSqlServer(ParadigmPlusAppConfig appConfig)
        {
            // Example: Mixed with pkversionnum 5 and UseMixedModeDataAccess true resolves to
            // Local, so this returns false. The same settings with pkversionnum -1 resolve to
            // Remote, so it returns true.
            return this.GetDataAccessMode(appConfig) == DataAccessModes.Remote;
        }

        /// <summary>
        /// This method shows an instance of the StainedGlassConfigurator.
        /// </summary>
        /// <param name="wg"></param>
        /// <param name="originalLIM"></param>
        /// <returns></returns>
        private WeltaRia.DEC.DecDialogResults EditWindowGroupStainedGlass(
           AWindowGroup wg,
           CommonLibrary.Quotation.clsLineItemMaster originalLIM,
           out CommonLibrary.ConfigurationStatus updatedStatus)
        {
            // These defaults are what the caller gets if the dialog is cancelled or comes back OK
            // with no stained glass object.
            DecDialogResults decDialogResult = DecDialogResults.Cancel;
            updatedStatus = CommonLibrary.ConfigurationStatus.EngineeringRssReviewNotRequired;
            // The workflow is set before the dialog opens and stays set even if the user cancels.
            wg.MullingWorkflow = MullingWorkflows.StainedGlass;

            // The form is keyed by the first window of the first windowset, so wg needs at least
            // one windowset holding a window. The line item master ID comes from originalLIM when
            // there is one, otherwise from wg.
            using (StainedGlassConfigurator form = new StainedGlassConfigurator(wg.WindowSets[0].Windows[0].ID,
                this.oDA,
                null,
                iconAppIcon,
                originalLIM == null ? wg.LineItemMasterID : originalLIM.LineItemMasterID))
            {
                // The event handlers are attached to a form the using block disposes. They
                // therefore only have to live as long as the dialog does.
                form.ShowBOM += this.DisplaySGBOM;
                form.ChooseNewShape += this.OnChooseNewShapeForSG;
                form.RequestNewDataAccess += this.OnNewDataAccessRequested;
                form.ReleaseDataAccess += this.OnDataAccessReleased;

                //is there a shape (edited)
                form.StainedGlassObj = (StainedGlass)wg.WindowSets[0].Windows[0].StainedGlassObj;
                // Seeds the shape's status. A missing original, or one with no line items, starts
                // as review-not-required; otherwise the first line item's ConfigurationStatus is
                // carried in.
                if (originalLIM == null || originalLIM.LineItems.Count == 0)
                {
                    form.StainedGlassObj.Status = CommonLibrary.ConfigurationStatus.EngineeringRssReviewNotRequired;
                }
                else
                {
                    form.StainedGlassObj.Status = ((CommonLibrary.Quotation.clsLineItem)originalLIM.LineItems[0]).ConfigurationStatus;
                }

                // The result is read afterwards from form.DialogResult, not from the ShowDialog
                // return value; for a modal form both report the same value.
                form.ShowDialog();

                if (wg != null && form.DialogResult == DialogResult.OK)
                {
                    // Only OK together with a non-null stained glass object counts as acceptance.
                    // OK with a null object still returns Cancel and the default status.
                    if (form.StainedGlassObj != null)
                    {
                        // we need to apply the configured shape to all windows
                        for (int wsIndex = 0; wsIndex < wg.WindowSets.Count; wsIndex++)
                        {
                            AWindowset ws = wg.WindowSets[wsIndex];
                            for (int wIndex = 0; wIndex < ws.Windows.Count; wIndex++)
                            {
                                // The object the form returns is assigned to every window of every
                                // windowset, not just the first window that seeded the dialog.
                                ws.Windows[wIndex].StainedGlassObj = form.StainedGlassObj;
                            }
                        }
                        // we need to allow the windowgroup to redraw with the shape
                        wg.DrawMe();
                        // get the status of the shape
                        updatedStatus = form.StainedGlassObj.Status;
                        // FormAccepted is set after the group is redrawn and updatedStatus is
                        // taken from the shape's final status.
                        decDialogResult = DecDialogResults.FormAccepted;
                    }
                }
                return decDialogResult;
            }
        }

        /// <summary>
        /// Shows the DEC/graphic DEC screen for editing
        /// </summary>
        /// <param name="wg"></param>
        /// <param name="originalLIM"></param>
        /// <returns></returns>
        private WeltaRia.DEC.DecDialogResults EditWindowGroupDEC(AWindowGroup wg,
                                                                         CommonLibrary.Quotation.clsLineItemMaster originalLIM,
                                                                         bool forAcceptAndCopy)
        {
            WeltaRia.DEC.DecDialogResults decDialogResult = DecDialogResults.Cancel;

            // The windowgroup field is set before the dialog opens, so other members of this class
            // work on the group under edit while it is showing.
            windowgroup = wg;
            BusinessLogicDEC.PerformPreEditProcessing(wg, true, false);

            // The special order status and the booked flag are derived from originalLIM and passed
            // to CreateDec, which uses them to set up the form's edit behaviour.
            CommonLibrary.Quotation.SpecialOrderStatus status = Convertor.GetSpecialStatus(originalLIM);
            bool wasPreviouslyBooked = Convertor.LineItemWasBooked(originalLIM);

            // The returned interface is also cast to Form below, so CreateDec must return a Form
            // here or the cast throws InvalidCastException.
            WeltaRia.DEC.IDecInterface form = CreateDec(null, wg, false, false, status, true, wasPreviouslyBooked, false, iconAppIcon);

            System.Windows.Forms.Form formDec = (System.Windows.Forms.Form)form;

            // Accept-and-copy mode shows the Accept New button, and shows the Parts button only
            // when the group's app config allows it.
            if (forAcceptAndCopy)
            {
                form.PartsButtonVisible = wg.ParadigmPlusAppConfig.ShowPartsButton;
                form.AcceptNewVisible = true;
            }

            // Resets the cursor so the modal dialog opens with the default cursor instead of
            // whatever cursor was current.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
            formDec.ShowDialog();

            decDialogResult = form.DecDialogResult;

            // On a switch request, the return code and quick code are stored for the caller. The
            // first line item is retyped to the target configurator and ConfiguratorID is cleared
            // to Guid.Empty. This path reads originalLIM directly, so it must not be null here.
            if (decDialogResult == DecDialogResults.SwitchConfigurator)
            {
                this.m_iReturnCode = ConfiguratorReturnCode.SwitchConfiguratorType;
                this.m_sReturnCodeSupplement = form.QuickCodeForSwitch;

                // An empty master gets a new line item first, so that index 0 exists when
                // ConfiguratorType is written.
                if (originalLIM.LineItems.Count == 0)
                    originalLIM.AddLineItem(new CommonLibrary.Quotation.clsLineItem());
                ((CommonLibrary.Quotation.clsLineItem)originalLIM.LineItems[0]).ConfiguratorType = form.TypeForSwitch;
                originalLIM.ConfiguratorID = System.Guid.Empty;
            }

            // The form is not in a using block, so it is disposed explicitly once its result and
            // switch data have been read.
            formDec.Dispose();
            form = null;

            return decDialogResult;
        }

        /// <summary>
        /// Shows the Ux configurator screen for editing.
        /// Calls RunCombinedProductSelectionAndDECForEdit, which supports both the new and classic product selection.
        /// </summary>
        /// <param name="configuredUnit">The window group to be used for configuration logic</param>
        /// <param name="originalLIM">The line item master that will be edited by the configurator</param>
        /// <param name="updatedLIM">The line item master that the configurator created and edited</param>
        /// <param name="allowMultiSelectParam">Whether the user is allowed to make multiple product selections</param>
        /// <param name="touchQuoteParams">Additional properties for settings specific to the touch quote application</param>
        /// <returns>FormAccepted if configurator successfully edits the line item, otherwise the dialog result of the configurator</returns>
        private WeltaRia.DEC.DecDialogResults EditWindowGroupUXC(
            AWindowGroup configuredUnit,
            CommonLibrary.Quotation.clsLineItemMaster originalLIM,
            out CommonLibrary.Quotation.clsLineItemMaster updatedLIM,
            bool allowMultiSelectParam,
            CommonLibrary.Quotation.clsLineItemMaster baseLIMObjectForNewLines,
            out CommonLibrary.Quotation.LineItemMasterList additionalLineItemMasters,
            TouchQuoteParameters touchQuoteParams)
        {
            // As in the DEC path, windowgroup is set and pre-edit processing runs before the
            // combined session starts.
            windowgroup = configuredUnit;

            BusinessLogicDEC.PerformPreEditProcessing(configuredUnit, true, false);

            CommonLibrary.Quotation.LineItemMasterList resultLineItemMasters = null;

            // FormAccepted comes back only when UpdateState set OkButtonPressed. That happens only
            // when the session produced at least one line item master, so indexing the first entry
            // below is safe.
            WeltaRia.DEC.DecDialogResults checkStatus = this.RunCombinedProductSelectionAndDECForEdit(
                        configuredUnit,
                        originalLIM,
                        allowMultiSelectParam,
                        baseLIMObjectForNewLines,
                        out resultLineItemMasters,
                        touchQuoteParams);

            if (checkStatus == WeltaRia.DEC.DecDialogResults.FormAccepted)
            {
                // The first output master is the edited line and the rest are new lines. Example:
                // three masters returned gives updatedLIM = the first, and
                // additionalLineItemMasters holds the other two. RemoveAt changes the session's
                // own output list, and that same list is handed back.
                updatedLIM = resultLineItemMasters[0];
                resultLineItemMasters.RemoveAt(0);
                additionalLineItemMasters = resultLineItemMasters;
                return checkStatus;
            }

            // Any result other than FormAccepted sets both outputs to null, whatever the session
            // produced.
            updatedLIM = null;
            additionalLineItemMasters = null;
            return checkStatus;
        }

        /// <summary>
        /// Launches UXC for editing Assessment.
        /// </summary>
        /// <param name="assessment">The window group to be used for configuration logic</param>
        /// <param name="originalLIM">The line item master that will be edited by the configurator</param>
        /// <param name="updatedLIM">The line item master that the configurator created and edited</param>
        /// <param name="editParams">The edit parameters holding the selected section and assessment mode</param>
        /// <returns>FormAccepted if configurator successfully edits the line item, Cancel otherwise</returns>
        private WeltaRia.DEC.DecDialogResults EditWindowGroupAssessment(
            AWindowGroup assessment,
            CommonLibrary.Quotation.clsLineItemMaster originalLIM,
            out CommonLibrary.Quotation.clsLineItemMaster updatedLIM,
            ConfiguratorLineItemMasterParams editParams)
        {
            // Tracking starts here because this path does not go through a combined session setup,
            // which would start it otherwise.
            if (this.m_oUserConfigurationChanges != null)
            {
                this.m_oUserConfigurationChanges.StartTracking();
            }

            AWindowGroup tempWindowGroup = null;
            // If the original line item master is a standard accessory, the windowgroup provided will be of base type.
            // In this scenario, we want to create a temporary shell of a window to run the check on custom sizes.
            // Assessments will always have a configurator associated; with or w/o assessment configuration.
            if (!originalLIM.HasAssessmentWithoutConfiguration() &&
                originalLIM.TouchQuote.ProductId <= 0)
            {
                // A temporary window group is built from originalLIM only when it is not an
                // assessment without configuration and its TouchQuote product ID is 0 or less. The
                // group then gets full pre-edit processing. Otherwise tempWindowGroup stays null
                // and the runner receives null. originalLIM is dereferenced here, so it must not
                // be null.
                tempWindowGroup = ConvertExistingLIMToWG(originalLIM, false, TQWinAssessmentTypes.None, true);
                BusinessLogicDEC.PerformPreEditProcessing(tempWindowGroup, true, false);
            }

            // The assessment group is pre-processed with the first flag false, unlike the
            // temporary group above.
            BusinessLogicDEC.PerformPreEditProcessing(assessment, false, false);
            
            // Starts as the same reference as originalLIM. The runner may replace it through ref,
            // so on success updatedLIM may be the original object or a new one.
            CommonLibrary.Quotation.clsLineItemMaster produceUpdatedLIM = originalLIM;
            
            WeltaRia.DEC.DecDialogResults checkStatus = DecDialogResults.Cancel;
            
            // Runs on the first windowset only. The selected section's ID, name and special column
            // type and the assessment mode all come from editParams.
            if (this.RunAssessmentConfigurator(
                        assessment,
                        assessment.WindowSets[0],
                        ref produceUpdatedLIM, true,
                        editParams.SelectedSectionID,
                        editParams.SelectedSectionName,
                        editParams.SelectedSectionSpecialColumnType,
                        tempWindowGroup,
                        editParams.InAssessmentMode))
            {
                updatedLIM = produceUpdatedLIM;
                // This path sets m_iReturnCode itself, because UpdateState is never called for an
                // assessment edit.
                this.m_iReturnCode = ConfiguratorReturnCode.OkButtonPressed;
                checkStatus = DecDialogResults.FormAccepted;
            }
            else
            {
                updatedLIM = null;
                this.m_iReturnCode = ConfiguratorReturnCode.CancelButtonPressed;
                checkStatus = DecDialogResults.Cancel;
            }

            return checkStatus;
        }

        /// <summary>
        /// Build out line item masters for assessment
        /// </summary>
        /// <param name="linesToBuild"></param>
        /// <param name="configuratorCalledFromPurchaseView"></param>
        /// <returns></returns>
        public ZALDETIA.CommonLibrary.Quotation.LineItemMasterList BuildLineItemMastersFromAssessment(CommonLibrary.Quotation.LineItemMasterList linesToBuild, bool configuratorCalledFromPurchaseView)
        {
            // Each build gets a new session GUID, copied into the performance data so both refer
            // to the same session.
            this.m_ConfigAppObject.ConfiguratorSessionID = System.Guid.NewGuid();
            this.ConfigurationSessionPerformanceData.ConfigurationSessionID = this.m_ConfigAppObject.ConfiguratorSessionID;
            
            if (this.m_oUserConfigurationChanges != null)
            {
                this.m_oUserConfigurationChanges.StartTracking();
            }

            // The state has no base or original master, no starting group and no touch quote
            // params, and multi-select is off. The lines to build and the assessment update flag
            // are supplied through the initializer.
            var formState = new DECGraphic.CombinedProductSelectionAndDECConfiguration(
                                      null,
                                      null,
                                      this.m_ConfigAppObject,
                                      this.m_oQuote,
                                      false,
                                      this.bScreensRequired,
                                      this.oDA,
                                      this.m_dctDataAccess,
                                      this.m_sToken,
                                      this.iconAppIcon,
                                      BusinessLogicDEC.GetDECFormTitle(this.oDA.ParadigmPlusAppConfig, this.oClientInfo),
                                      this.NumericDisplayParameters.DisplayMeasurementType,
                                      this.NumericDisplayParameters.FractionTolerance,
                                      this.KeepOverRidePricing,
                                      this.KeepOverriddenCustomerPricing,
                                      this.GetConfiguratorVersion(),
                                      m_bIsDealerQuoteLine,
                                      this.m_iNextMinorLineNumber,
                                      this.m_NoClientStockUnits,
                                      false,
                                      false,
                                      this.bReadOnly,
                                      this.ApplicationObject,
                                      this.ProgrammingPoints,
                                      this.PreferenceGroupsConfiguration,
                                      this.PreferenceGroupsConfigurationXML,
                                      this.m_oAppConfigCP,
                                      null,
                                      this.ConfigurationSessionPerformanceData,
                                      this.ParentWindowHandle,
                                      this.oClientInfo,
                                      this.bSpecialOrderUnit,
                                      null,
                                      this.m_oUserConfigurationChanges,
                                      ProdNodeImageOverlayRepository)
            {
                LinesToBuild = linesToBuild,
                UpdateAssessmentBasedOnConfiguration = this.UpdateAssessmentBasedOnConfiguration
            };

            // The session runs in the BuildFromAssessment context. UpdateState is called with
            // forEdit true, so ForceQuoteSpecialOrderApproval is also copied. The output list is
            // returned without checking the dialog result, so the caller may get null, an empty
            // list or built masters.
            using (DECGraphic.CombinedProductSelectionAndDEC form = new DECGraphic.CombinedProductSelectionAndDEC(formState, ConfigurationSessionContexts.BuildFromAssessment))
            {
                form.ShowDialog();
                this.UpdateState(form, formState, true);
                return formState.OutputLineItemMasters;
            }
        }

        /// <summary>
        /// Build out line item masters for assessment
        /// </summary>
        /// <param name="linesToBuild"></param>
        /// <param name="configuratorCalledFromPurchaseView"></param>
        /// <returns></returns>
        public string BuildLineItemMastersFromAssessment(string linesToBuild, bool configuratorCalledFromPurchaseView)
        {
            // String wrapper: deserializes the input list and delegates to the list overload. A
            // null result stays null, while an empty list is serialized rather than turned into
            // null.
            CommonLibrary.Quotation.LineItemMasterList newLinesToBuildList = new CommonLibrary.Quotation.LineItemMasterList();
            newLinesToBuildList.LoadSerialization(linesToBuild);
            CommonLibrary.Quotation.LineItemMasterList returnLIMList = this.BuildLineItemMastersFromAssessment(newLinesToBuildList, configuratorCalledFromPurchaseView);

            if (returnLIMList == null)
            {
                return null;
            }
            else
            {
                return returnLIMList.GetSerialization(true);
            }
        }

        /// <summary>
        /// Switches the current IDataAccess instance to the specified one.
        /// </summary>
        /// <param name="newBrandDA"></param>
        private void SwitchCurrentBrand(IDataAccess newBrandDA)
        {
            // The new data access must also implement IAppDataAccess, or the cast throws. oDA is
            // assigned before TranslateToken so the token is translated against the new brand's
            // data access.
            this.oDA = (IAppDataAccess)newBrandDA;
            this.m_iCurrentBrandID = newBrandDA.CurrentBrandID;
            // Each brand is recorded at most once, and only when the list of brand IDs used
            // exists.
            if (m_lsBrandIDsUsed != null && !m_lsBrandIDsUsed.Contains(m_iCurrentBrandID))
            {
                m_lsBrandIDsUsed.Add(m_iCurrentBrandID);
            }
            this.m_iToken = TranslateToken(this.m_sToken, this.oDA);
        }

        private void RunCombinedProductSelectionAndDECForNewLines(
            CommonLibrary.Quotation.clsLineItemMaster baseLIM,
            out CommonLibrary.Quotation.LineItemMasterList outputLineItemMasters,
            ZALDETIA.CommonLibrary.IASIProgressCallback4 quoteOpenProgressDialog,
            TouchQuoteParameters touchQuoteParams,
            AWindowGroup startingWindowGroup,
            bool allowMultiSelect)
        {
            // The new-line session gets its own GUID, shared with the performance data, before any
            // UI is built.
            this.m_ConfigAppObject.ConfiguratorSessionID = System.Guid.NewGuid();
            this.ConfigurationSessionPerformanceData.ConfigurationSessionID = this.m_ConfigAppObject.ConfiguratorSessionID;

            if (this.m_oUserConfigurationChanges != null)
            {
                this.m_oUserConfigurationChanges.StartTracking();
            }

            var formState = new DECGraphic.CombinedProductSelectionAndDECConfiguration(
                                      baseLIM,
                                      null,
                                      this.m_ConfigAppObject,
                                      this.m_oQuote,
                                      allowMultiSelect,
                                      this.bScreensRequired,
                                      this.oDA,
                                      this.m_dctDataAccess,
                                      this.m_sToken,
                                      this.iconAppIcon,
                                      BusinessLogicDEC.GetDECFormTitle(this.oDA.ParadigmPlusAppConfig, this.oClientInfo),
                                      this.NumericDisplayParameters.DisplayMeasurementType,
                                      this.NumericDisplayParameters.FractionTolerance,
                                      this.KeepOverRidePricing,
                                      this.KeepOverriddenCustomerPricing,
                                      this.GetConfiguratorVersion(),
                                      m_bIsDealerQuoteLine,
                                      this.m_iNextMinorLineNumber,
                                      this.m_NoClientStockUnits,
                                      false,
                                      false,
                                      this.bReadOnly,
                                      this.ApplicationObject,
                                      this.ProgrammingPoints,
                                      this.PreferenceGroupsConfiguration,
                                      this.PreferenceGroupsConfigurationXML,
                                      this.m_oAppConfigCP,
                                      startingWindowGroup,
                                      this.ConfigurationSessionPerformanceData,
                                      this.ParentWindowHandle,
                                      this.oClientInfo,
                                      this.bSpecialOrderUnit,
                                      touchQuoteParams,
                                      this.m_oUserConfigurationChanges,
                                      ProdNodeImageOverlayRepository);

            // The product list selector appears only when neither a starting window group nor
            // touch quote params were supplied. If the user cancels it, UpdateState runs with a
            // null form, so it counts as not accepted and the window group is left alone. The
            // output list is returned as it stands, usually leaving a cancel return code.
            if (startingWindowGroup == null && touchQuoteParams == null)
            {
                ProductListSelections selections = null;
                if(!DECGraphic.ProductList.ProductListSelectorWindow.ShowProductList(formState, out selections, ParentWindowHandle))
                {
                    //user canceled the product list selector form
                    this.UpdateState(form: null, formState: formState, forEdit: false);
                    outputLineItemMasters = formState.OutputLineItemMasters;
                    return;
                }

                // UsingProductList is true exactly when the selector returned selections.
                formState.InitialProductListSelections = selections;
                formState.UsingProductList = formState.InitialProductListSelections != null;
            }

            // The step configurator takes priority over the combined window. Parts are initialized
            // only on the combined path.
            if (this.UseStepConfigurator())
            {
                formState.IsStepsConfigurator = true;
                using (DECGraphic.Steps.StepsConfiguratorWindow form = new DECGraphic.Steps.StepsConfiguratorWindow(formState, ConfigurationSessionContexts.NewLine))
                {
                    // The quote-open progress dialog is closed only after the configurator form
                    // exists, and only if its UI was created, so it is gone before the modal
                    // dialog appears.
                    if (quoteOpenProgressDialog != null && quoteOpenProgressDialog.UICreated)
                    {
                        quoteOpenProgressDialog.TerminateWithoutDelegate();
                    }

                    form.ShowDialog();

                    // forEdit is false, so a new-line session never changes
                    // ForceQuoteSpecialOrderApproval.
                    this.UpdateState(form, formState, false);
                    outputLineItemMasters = formState.OutputLineItemMasters;
                }
            }
            else
            {
                this.InitializePartsForConfigurationSession(formState);

                using (DECGraphic.CombinedProductSelectionAndDEC form = new DECGraphic.CombinedProductSelectionAndDEC(
                    formState, ConfigurationSessionContexts.NewLine))
                {
                    if (quoteOpenProgressDialog != null && quoteOpenProgressDialog.UICreated)
                    {
                        quoteOpenProgressDialog.TerminateWithoutDelegate();
                    }

                    form.ShowDialog();

                    this.UpdateState(form, formState, false);
                    outputLineItemMasters = formState.OutputLineItemMasters;
                }
            }
        }

        /// <summary>
        /// This is the method in call that opens the configurator for Edit.
        /// </summary>
        /// <param name="wg"></param>
        /// <param name="originalLIM"></param>
        /// <param name="allowMultiSelectParam">Whether the user is allowed to make multiple product selections</param>
        /// <param name="baseLIMObjectForNewLines"></param>
        /// <param name="outputLineItemMasters"></param>
        /// <param name="touchQuoteParameters"></param>
        /// <returns></returns>
        private WeltaRia.DEC.DecDialogResults RunCombinedProductSelectionAndDECForEdit(
            AWindowGroup wg,
            CommonLibrary.Quotation.clsLineItemMaster originalLIM,
            bool allowMultiSelectParam,
            CommonLibrary.Quotation.clsLineItemMaster baseLIMObjectForNewLines,
            out CommonLibrary.Quotation.LineItemMasterList outputLineItemMasters,
            TouchQuoteParameters touchQuoteParameters = null)
        {
            // A new session GUID is shared with the performance data, and the output is set to
            // null in case setup throws before a session runs.
            m_ConfigAppObject.ConfiguratorSessionID = System.Guid.NewGuid();
            this.ConfigurationSessionPerformanceData.ConfigurationSessionID = this.m_ConfigAppObject.ConfiguratorSessionID;
            outputLineItemMasters = null;   //init

            if (this.m_oUserConfigurationChanges != null)
            {
                this.m_oUserConfigurationChanges.StartTracking();
            }

            var formState = new DECGraphic.CombinedProductSelectionAndDECConfiguration(
                                      baseLIMObjectForNewLines,
                                      originalLIM,
                                      this.m_ConfigAppObject,
                                      this.m_oQuote,
                                      allowMultiSelectParam,
                                      this.bScreensRequired,
                                      this.oDA,
                                      this.m_dctDataAccess,
                                      this.m_sToken,
                                      this.iconAppIcon,
                                      BusinessLogicDEC.GetDECFormTitle(this.oDA.ParadigmPlusAppConfig, this.oClientInfo),
                                      this.NumericDisplayParameters.DisplayMeasurementType,
                                      this.NumericDisplayParameters.FractionTolerance,
                                      this.KeepOverRidePricing,
                                      this.KeepOverriddenCustomerPricing,
                                      this.GetConfiguratorVersion(),
                                      m_bIsDealerQuoteLine,
                                      this.m_iNextMinorLineNumber,
                                      this.m_NoClientStockUnits,
                                      false,
                                      false,
                                      this.bReadOnly,
                                      this.ApplicationObject,
                                      this.ProgrammingPoints,
                                      this.PreferenceGroupsConfiguration,
                                      this.PreferenceGroupsConfigurationXML,
                                      this.m_oAppConfigCP,
                                      wg,
                                      this.ConfigurationSessionPerformanceData,
                                      this.ParentWindowHandle,
                                      this.oClientInfo,
                                      this.bSpecialOrderUnit,
                                      touchQuoteParameters,
                                      this.m_oUserConfigurationChanges,
                                      ProdNodeImageOverlayRepository)
            {
                // Only the edit session passes DisplayWarrantyInfo; the other sessions built in
                // this class leave it unset.
                DisplayWarrantyInfo = this.DisplayWarrantyInfo,
                UpdateAssessmentBasedOnConfiguration = this.UpdateAssessmentBasedOnConfiguration
            };
            
            DecDialogResults status;
            if (this.UseStepConfigurator())
            {
                formState.IsStepsConfigurator = true;
                using (DECGraphic.Steps.StepsConfiguratorWindow form = new DECGraphic.Steps.StepsConfiguratorWindow(formState, ConfigurationSessionContexts.EditLine))
                {
                    form.ShowDialog();

                    this.UpdateState(form, formState, true);
                    outputLineItemMasters = formState.OutputLineItemMasters;
                    // The status comes from m_iReturnCode as UpdateState left it, not from the
                    // form's dialog result. It is FormAccepted only when the form state reported
                    // OK and produced at least one master.
                    status = this.m_iReturnCode == ConfiguratorReturnCode.OkButtonPressed
                        ? DecDialogResults.FormAccepted
                        : DecDialogResults.Cancel;
                }
            }
            else
            {
                this.InitializePartsForConfigurationSession(formState);

                using (DECGraphic.CombinedProductSelectionAndDEC form = new DECGraphic.CombinedProductSelectionAndDEC(
                    formState, ConfigurationSessionContexts.EditLine))
                {
                    form.ShowDialog();

                   this.UpdateState(form, formState, true);

                    outputLineItemMasters = formState.OutputLineItemMasters;
                    // Same mapping as on the steps path, so callers see the same result whichever
                    // UI ran.
                    status =  this.m_iReturnCode == ConfiguratorReturnCode.OkButtonPressed
                        ? DecDialogResults.FormAccepted
                        : DecDialogResults.Cancel;
                 }
            }

            return status;
        }

        /// <summary>
        /// Additional entry point + logic for new unit parameter passing to the Combined Product Selection And DEC form.
        /// </summary>
        /// <param name="baseLIM"></param>
        /// <param name="outputLIM"></param>
        private void RunCombinedProductSelectionAndDECForSingleNewLine(CommonLibrary.Quotation.clsLineItemMaster baseLIM, 
                                                                       out CommonLibrary.Quotation.clsLineItemMaster outputLIM,
                                                                       ZALDETIA.CommonLibrary.IASIProgressCallback4 quoteOpenProgressDialog,
                                                                       String touchQuoteParamsSerialized,
                                                                       AWindowGroup startingWindowGroup)
        {
            // Touch quote params are built only from a non-empty string; null or "" leaves them
            // null, which lets the product list selector appear.
            TouchQuoteParameters touchQuoteParams = null;
            if (!string.IsNullOrEmpty(touchQuoteParamsSerialized))
            {
                touchQuoteParams = new TouchQuoteParameters();
                touchQuoteParams.LoadSerialization(touchQuoteParamsSerialized);
            }

            CommonLibrary.Quotation.LineItemMasterList outputLineItemMasters;
            this.RunCombinedProductSelectionAndDECForNewLines(baseLIM,
                                                              out outputLineItemMasters,
                                                              quoteOpenProgressDialog,
                                                              touchQuoteParams,
                                                              startingWindowGroup,
                                                              false);

            // Multi-select is off for a single new line, and only the first master is used. The
            // Count check runs only when OK was set, and OK means the list is non-empty, so the
            // list is never null at that point.
            if (this.m_iReturnCode == ConfiguratorReturnCode.OkButtonPressed && outputLineItemMasters.Count > 0)
            {
                outputLIM = outputLineItemMasters[0];
            }
            else
            {
                outputLIM = null;
            }
        }

        /// <summary>
        /// Shared logic for updating the configurator classes state after a successful or canceled discounting of its state.
        /// </summary>
        private void UpdateState(
            WeltaRia.DECGraphic.IConfigurationDEC form,
            DECGraphic.CombinedProductSelectionAndDECConfiguration formState,
            bool forEdit)
        {
            // A null form, or a null FormWasAccepted, counts as not accepted. Example: a cancelled
            // product list passes form null, so this is false.
            var formWasNotCloseAsCanceled = form?.FormWasAccepted.GetValueOrDefault(false) ?? false;
            // Output exists only when the list is non-null and has at least one master; the later
            // steps branch on this flag.
            var hasOutput = formState.OutputLineItemMasters != null && formState.OutputLineItemMasters.Count != 0;
            
            if (hasOutput)
            {
                // The token, token ID and next minor line number are copied back only when the
                // session produced lines, so a cancelled session keeps the previous token.
                this.m_sToken = formState.Token;
                this.m_iToken = formState.TokenID;
                this.m_iNextMinorLineNumber = formState.NextMinorLineNumber;
                
                //Only applicable for Edit.
                if (forEdit)
                {
                    this.ForceQuoteSpecialOrderApproval = formState.ForceQuoteSpecialOrderApproval;
                }

                if (m_lsBrandIDsUsed != null)
                {
                    // Every brand used by the output masters is added once to the list of brand
                    // IDs used, when that list exists.
                    foreach (CommonLibrary.Quotation.clsLineItemMaster LIM in formState.OutputLineItemMasters)
                    {
                        if (!m_lsBrandIDsUsed.Contains(LIM.BrandID))
                        {
                            m_lsBrandIDsUsed.Add(LIM.BrandID);
                        }
                    }
                }
            }
            else if (this.m_oUserConfigurationChanges != null)
            {
                // With no output, user change tracking is cancelled even if the form reported
                // acceptance.
                this.m_oUserConfigurationChanges.CancelTracking();
            }
            
            if (formWasNotCloseAsCanceled)
            {
                // The session's window group is adopted only when the form was accepted. If its
                // brand differs from the current one, SwitchCurrentBrand moves oDA, the brand ID
                // and the token over to that brand.
                this.windowgroup = formState.WindowGroup;

                if (this.windowgroup != null && this.windowgroup.DataAccess.CurrentBrandID != this.m_iCurrentBrandID)
                {
                    this.SwitchCurrentBrand(this.windowgroup.DataAccess);
                }

                if (this.m_bRunNomenclaturePKTesting)
                {
                    // Nomenclature test data is rebuilt from the newly adopted window group when
                    // that testing is enabled.
                    this.m_oNomenclaturePKTestData =
                        BusinessLogicNomenclature.CreateNomenclaturePKTestData(
                        this.m_dctDataAccess,
                        this.m_ConfigAppObject,
                        this.windowgroup);
                }
            }

            // Rules for the return code: a non-OK code from the form state wins, together with its
            // supplement. OK with output stays OK. OK without output becomes Cancel. Example: OK
            // with an empty output list leaves CancelButtonPressed, which the edit paths map to
            // DecDialogResults.Cancel.
            if (formState.ReturnCode != ConfiguratorReturnCode.OkButtonPressed)
            {
                this.m_iReturnCode = formState.ReturnCode;
                this.m_sReturnCodeSupplement = formState.ReturnCodeSupplement;
            }
            else if (hasOutput)
            {
                this.m_iReturnCode = ConfiguratorReturnCode.OkButtonPressed;
                this.m_sReturnCodeSupplement = null;
            }
            else
            {
                this.m_iReturnCode = ConfiguratorReturnCode.CancelButtonPressed;
                this.m_sReturnCodeSupplement = null;
            }
        }
        #endregion --- Methods ---
    }
}
