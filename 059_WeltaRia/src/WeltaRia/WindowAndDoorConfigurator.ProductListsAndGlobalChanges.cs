/*
 * Implements the configurator's product-list, Build More and global-change entry points, plus
 * small accessors for brand data and version info. Most entry points hand off to the data access
 * objects in m_dctDataAccess or to static business-logic helpers. A global change turns the line
 * item master into a window group with parameters from GetConversionParametersForGlobalChange,
 * applies the changes through BusinessLogicGlobalChanges, and converts the result back onto the
 * line when side effects are requested. The string overloads deserialize their parameters, call
 * the object overloads, and write the serialized parameters back through the ref argument.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ABTesting;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.Errorhandler;
using WeltaRia.BusinessLogic;
using WeltaRia.DECGraphic;
using WeltaRia.DECGraphic.BuildMore;
using TraceTool;

namespace WeltaRia
{
    /// <summary>
    /// This object is a specific implementation of the IConfiguration interface.
    /// It is contained within the WindowClassLibrary.dll class library. (The library does not have to be a .dll)
    /// IConfiguration defines what methods the implementing object(s) must have.
    /// They are IConfigurator.cs in CommonLib, IConfigurator.vb in App\ApplicationClassLibrary, and
    /// this class.
    /// CommonLib defines Primitive Data Types and Serialization XML.
    /// The idea is that this object receives a logic object from the host program,
    /// (expresed through IConfigurator.CurrentConfiguration).  Then this object
    /// returns an XML string defining object to display through IConfigurator.WindowsToDisplay().
    /// XML serialization works on basic 2D primitives, so we want this class' code to
    /// build XML primitives from a set of rules.  That is, we don't pass primitives down
    /// from the host, we pass high level logical objects that XML rules will make into
    /// primitives.
    /// </summary>
    public partial class WindowAndDoorConfigurator : MarshalByRefObject, IABTestConsumer, IABTestConsumerInAppDomain, IConfigurator, IWindowAndDoorConfigurator, IConfiguratorNoDomain
    {
        /// <summary>
        /// The serialized form round-trips through UserConfigurationChangeManager. A non-empty
        /// string replaces the manager with a freshly loaded one. Null or empty clears the field,
        /// so the getter then returns null.
        /// </summary>
        public string UserConfigurationChangesSerialized
        {
            get
            {
                return m_oUserConfigurationChanges?.GetSerialization();
            }
            set
            {
                if (!string.IsNullOrEmpty(value))
                {
                    m_oUserConfigurationChanges = new UserConfigurationChangeManager();
                    m_oUserConfigurationChanges.LoadSerialization(value);
                }
                else
                {
                    m_oUserConfigurationChanges = null;
                }
            }
        }

        /// <summary>
        /// Prefers the data access registered for CurrentBrandID. If there is none, it falls back
        /// to oDA, and then to NumericDisplayParameters when oDA is null.
        /// </summary>
        public ManufacturerMeasurementTypes GetBackendMeasurementType()
        {
            if (m_dctDataAccess != null && m_dctDataAccess.All.ContainsKey(CurrentBrandID))
            {
                return m_dctDataAccess.All[CurrentBrandID].BackendMeasurementType;
            }
            return oDA?.BackendMeasurementType ?? NumericDisplayParameters.BackendMeasurementType;
        }

        public IntPtr ParentWindowHandle { get; set; }

        /// <summary>
        /// Calls oDA without a null check, so oDA must already be set.
        /// </summary>
        public void RunForLoadTranslationsData()
        {
            oDA.LoadTranslationsData();
        }

        /// <summary>
        /// Stamps the line with the version snapshot built by GetConfiguratorVersion.
        /// </summary>
        protected void SetBrandPKAndConfiguratorVersion(clsLineItemMaster lom)
        {
            BusinessLogic.Convertor.SetLineConfiguratorAndVersion(lom, GetConfiguratorVersion());
        }

        /// <summary>
        /// Copies the current configurator ID, the overall version and PK number, and the per-brand
        /// version maps into one object for stamping lines.
        /// </summary>
        protected WeltaRia.BusinessLogic.ConfiguratorVersionInfo GetConfiguratorVersion()
        {
            var cvi = new WeltaRia.BusinessLogic.ConfiguratorVersionInfo()
            {
                ConfiguratorID = this.configuratorID,
                OverallVersionID = this.CurrentVersion,
                OverallVerionNumber = this.PKVersionNumber,
                BrandConfiguratorVersions = this.BrandConfiguratorVersions,
                BrandPKVersions = this.BrandPKVersions
            };
            return cvi;
        }

        public NumericDisplayParameters NumericDisplayParameters { get; private set; }

        /// <summary>
        /// An unknown brandId returns null instead of throwing; m_dctDataAccess itself must be
        /// non-null.
        /// </summary>
        public InTreeList GetProductTreeForBrand(Int32 brandId)
        {
            IAppDataAccess oDA;
            if (!m_dctDataAccess.All.TryGetValue(brandId, out oDA))
            {
                return null;
            }
            return oDA.GetProductTree();
        }

        /// <summary>
        /// This overload returns false without reading its argument.
        /// </summary>
        public bool NewQuickProject(string multiParamsSerialized)
        {
            return false;
        }

        /// <summary>
        /// Returns false on a start or validation failure, on failed Build More questions, or when
        /// Build More is not allowed. It returns true once the Build More window has been shown,
        /// even if the user cancelled it.
        /// </summary>
        public bool NewQuickProject(ConfiguratorLineItemMasterParams multiParams)
        {
            // The timestamp is taken before the session starts, so the performance record covers
            // the whole quick-project flow.
            var dtBuildMoreStart = DateTime.Now;

            ConfigurationSession oBMSession = null;

            // first we've got a configuration session, where we can "calculate the info we need from it"
            String sTmpError = null;
            try
            {
                // The session is built from the given line item master and the base line object
                // for new lines, and is then validated at the BOM level.
                oBMSession = StartEditSession( multiParams.LineItemMaster, null, multiParams.BaseLIMObjectForNewLine, false, false, null);

                // validate the configuraiton
                sTmpError = oBMSession.PassesFinishValidationChecks(FinishTypes.ValidateBOM);
            }
            catch (FilteredWindowsetException oFilterEx)
            {
                sTmpError = oFilterEx.Message;
            }
            catch (MissingWindowsetException oEx)
            {
                sTmpError = oEx.Message;
            }
            catch (MissingSeriesException oEx) // Task 46039
            {
                sTmpError = oEx.Message;
            }
            catch (Exception ex)
            {
                // Exception types not caught above show the error dialog and end the flow at once,
                // without the message box below.
                using (var frmError = new ErrorHandler(ex))
                {
                    frmError.ShowDialog();
                }

                return false;
            }

            // The filtered or missing windowset and missing series exceptions share this path with
            // a failed validation: their message is shown and the method returns false.
            if (sTmpError != null)
            {
                MessageBox.Show(sTmpError, Strings.BuildMore);
                return false;
            }

            // sTmpError is null, so the configuration's valid.  
            var oBMInfo = oBMSession.GetBuildMoreInfo();
            String msg_OnBMBtnClick = string.Empty;
            if (!oBMInfo.ValidateQuestions(out msg_OnBMBtnClick))
            {
                MessageBox.Show(msg_OnBMBtnClick, Strings.BuildMore);
                return false;
            }

            if (oBMInfo.AllowBuildMore)
            {
                var oBMWindow = new BuildMoreWindow(oBMInfo, this.ApplicationObject, multiParams, oBMSession);
                // ShowDialog returns a nullable bool, so a null result is treated like a cancel
                // and nothing is copied back.
                if (oBMWindow.ShowDialog() ?? false)
                {
                    // Build More logic automatically filled in the Shopping Cart Items from its capabilities
                    // Need to place them back in the Business Objects so the subsequent flow works correctly 
                    multiParams.LineItemMasterList = oBMSession.Parameters.OutputLineItemMasters;

                    // A performance record is written only when the app object asks for one and a
                    // static recorder exists.
                    if ((m_ConfigAppObject != null) && m_ConfigAppObject.RecordPerformanceData && (AddPerformanceDataStatic.AddPerformanceDataObject != null))
                    {
                        AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(dtBuildMoreStart, DateTime.Now, TimedInfoOperation.ConfiguratorNewQuickProject, true, 
							CommonLibrary.ConfiguratorTypes.WindowAndDoor, Windowset.GetIdentifierForWindowSetList(oBMSession.WindowGroup.WindowSets), ((m_ConfigAppObject == null) ? Guid.Empty : m_ConfigAppObject.ConfiguratorSessionID), this.UseUXConfigurator(), oBMSession.WindowGroup.DataAccess.CurrentBrandID);
                    }
                }
            }
            else
            {
                MessageBox.Show(Strings.BuildMoreNotAllowed, Strings.BuildMore);
                return false;
            }

            return true;
        }

        public List<ProductListInfo> GetProductLists()
        {
            return BusinessLogicProductLists.GetProductLists(m_dctDataAccess);
        }

        public void LoadAndFilterProductList(
            string productListBackendName,
            out MultiBrandProductListQuestionList questions,
            out IReadOnlyList<MultiBrandProductListTile> tiles,
            IReadOnlyList<ProductListSelectedAnswer> selectedAnswers,
            string searchString,
            out List<ProductListSelectedAnswer> invalidAnswers)
        {
            BusinessLogicProductLists.LoadAndFilterProductList(m_dctDataAccess, productListBackendName, out questions, out tiles, selectedAnswers, searchString, out invalidAnswers);
        }

#pragma warning disable RECS0165 // Asynchronous methods should return a Task instead of void
        /// <summary>
        /// Callers see results, the updated LIM and line IDs, and the success flags through the
        /// re-serialized Params string.
        /// </summary>
        public bool ApplyGlobalChanges(ref string Params)
#pragma warning restore RECS0165 // Asynchronous methods should return a Task instead of void
        {
            var parameters = new GlobalChangesParameters(Params);
            var bRetval = ApplyGlobalChanges(parameters);
            Params = parameters.GetSerialization();
            return bRetval;
        }

        /// <summary>
        /// Product changes go wholly to DoGlobalChangeToSimilarProduct, skipping the conversion
        /// below and the ModfifyPkErrorXML bracketing.
        /// </summary>
        public virtual bool ApplyGlobalChanges(GlobalChangesParameters parameters)
        {
            bool bSuccess = false;
            bool bMadeAnyChanges = false;
            if (parameters.IsProductChange)
                return DoGlobalChangeToSimilarProduct(parameters);

            clsLineItemMaster oLineItemMaster = parameters.LIM;
            List<System.Guid> oLineIDs = parameters.LineIDs;

            bool bRetVal = false;
            try
            {
                // Paired with the call in finally, so the false call runs on every path past this
                // point, including exceptions.
                ModfifyPkErrorXML(true);

                var oExistingLIMToWGConvertor = GetConvertor();
                // This lookup runs inside the try, so a brand missing from m_dctDataAccess ends in
                // the catch below as a failed change.
                ConvertLIMToWGParams oParams = GetConversionParametersForGlobalChange(parameters);

                // The conversion may apply a PK update; its messages are handed back on
                // parameters.
                var oWindowGroup = oExistingLIMToWGConvertor.ConvertLIMToWG(oLineItemMaster, oParams);
                parameters.PKUpdateMessages = oParams.PKUpdateMessages;
                // The regenerated list is filled only when GetConversionParametersForGlobalChange
                // chose to track IDs; otherwise the original LineIDs stay in use.
                if (oParams.NewTopLevelMullWindowGroupIDs != null)
                {
                    oLineIDs = oParams.NewTopLevelMullWindowGroupIDs; // List of LineIDs may have changed in a PK Update, regenerating them
                }

                AWindowGroup newWGToAssess = null;
                // For an assessment on a line not flagged as assessment without configuration, an
                // assessment window group is built with configuration. On a line that is flagged,
                // an empty window group is made only if some change selects a product. Otherwise
                // newWGToAssess stays null here.
                if (parameters.ForAssessment && !oLineItemMaster.HasAssessmentWithoutConfiguration())
                {
                    // then we want the assessment config, and no user config
                    newWGToAssess = ConvertExistingLIMToWG(oLineItemMaster, false, TQWinAssessmentTypes.AssessmentWithConfiguration, true);
                }
                else if (oLineItemMaster.HasAssessmentWithoutConfiguration())
                {
                    if (parameters.GlobalChanges.Any(x => x.IsProductSelection))
                    {
                        newWGToAssess = GetNewWindowGroup(oLineItemMaster);
                        newWGToAssess.Context = WindowGroupContexts.Assessment;
                        newWGToAssess.CopyLineItemInfoOnBrandChange(oWindowGroup); //Copies the settings from the configuration into the totally empty windowgroup.
                    }
                }

                // TouchQuote may be null at this point; the starting product ID lets the business
                // logic report whether the product changed.
                int? initialProductId = null;
                if (oLineItemMaster.TouchQuote != null)
                    initialProductId = oLineItemMaster.TouchQuote.ProductId;
                // newWGToAssess is passed by ref, so the helper may replace it before the
                // write-back below reads it.
                var result = BusinessLogicGlobalChanges.ApplyGlobalChangesToWindowGroup(oWindowGroup, parameters.UnansweredStopType, parameters.GlobalChanges, 
                    parameters.DoSideEffects, oLineIDs, false, out bSuccess, out bMadeAnyChanges, parameters.Results, null, false, 
                    oWindowGroup.ParadigmPlusAppConfig.ApplyGlobalChangesToInvisibleQandA, ref newWGToAssess, AnsweredBy.SpecialEvent, m_dctDataAccess,
                    this.ApplicationObject, m_ConfigAppObject, initialProductId);
                
                bRetVal = result.Success;
                parameters.MadeAnyChanges = bMadeAnyChanges;
                parameters.WasSuccessful = bSuccess;

                // Changes the helper never tried to apply are recorded as NoMatchingOrders with
                // empty detail strings.
                if (parameters.DoSideEffects)
                {
                    foreach (GlobalChange oTmpGC in parameters.GlobalChanges)
                    {
                        if (!oTmpGC.TriedToApplyGlobalChange)
                        {
                            if (parameters.Results != null)
                            {
                                parameters.Results.AddGlobalChangeResult(oTmpGC.Name, oTmpGC.ReplacementValue, ZALDETIA.CommonLibrary.GlobalChangeResult.NoMatchingOrders, string.Empty, string.Empty, false);
                            }
                        }
                    }
                }

                // The line is rewritten only when the changes succeeded and side effects were
                // requested; otherwise parameters.LIM is left as it came in.
                if (bRetVal && parameters.DoSideEffects)
                {
                    AWindowGroup wgToConvert = oWindowGroup;
                    AWindowGroup wgBase = null;
                    bool bLostAccess = false;
                    if (parameters.ForAssessment || oLineItemMaster.HasAssessmentWithoutConfiguration()) // new WG was made for an assessment and/or handles user configuration
                    {
                        // The assessment window group can still be null here, for example when no
                        // change selected a product.
                        if (newWGToAssess == null)
                        {
                            // they are making a global change to the config on a line with configuration, but no assessment
                            // we need to fully autobuild the assessment WG, as we didn't create one to start with. We need one
                            // for the second pass.
                            newWGToAssess = BusinessLogicNomenclature.PerformAutoBuild(parameters.LIM, oWindowGroup, m_dctDataAccess, bScreensRequired, NumericDisplayParameters, bSpecialOrderUnit, m_ConfigAppObject);
                        }
                        // If auto-build also fails, the line is marked as having lost access and
                        // is converted from oWindowGroup with no base.
                        if (newWGToAssess == null)
                        {
                            bLostAccess = true;
                        }
                        else
                        {
                            // A positive ProductId means a product is sold. The window group
                            // carrying the current product is converted: the assessment one if the
                            // product changed, else the configured one.
                            if (oLineItemMaster.TouchQuote.ProductId > 0)
                            {
                                if (result.ProductChanged)
                                {
                                    wgToConvert = newWGToAssess;
                                }
                                else
                                {
                                    wgToConvert = oWindowGroup;
                                }

                                // The base is a separate window group created from a cloned data
                                // access and filled from a snapshot of wgToConvert. BaseNumber is
                                // then set on it directly.
                                var cloneSnapshot = wgToConvert.GetSnapshotForClone();
                                var wgBaseTmp = (AWindowGroup)((IAppDataAccess)((ICloneable)wgToConvert.DataAccess).Clone()).GetWindowGroupStandardObject();
                                wgBaseTmp.ApplySnapshotForClone(cloneSnapshot);
                                wgBase = wgBaseTmp;

                                wgBase.BaseNumber = wgToConvert.BaseNumber;
                            }
                            else
                            {
                                //Without selling a product, we only have the assessment WindowGroup and there isn't a point to assessing itself.  Without a configuration, its a zero value.
                                wgToConvert = newWGToAssess;
                                // With no sold product the configured window group serves as the
                                // base, and the assessment group is the one converted.
                                wgBase = oWindowGroup;
                            }
                        }
                    }

                    // The converted line replaces parameters.LIM. wgBase and bLostAccess are
                    // passed along so the conversion has the base group and the lost-access state.
                    parameters.LIM = ConvertWGToLIMForExistingLine(oLineItemMaster, wgToConvert, false, true, false,
                        true, parameters.DoUpdateLinesLogic, parameters.DoUpdateLinesLogic, true, 0, false, wgBase,
                        bLostAccess);

                    // Returns the line IDs, which are regenerated ones if the conversion replaced
                    // them.
                    parameters.LineIDs = oLineIDs;

                    // Only a real change is copied, so a NoChange result never clears an approval
                    // state already set on the configurator.
                    if (wgToConvert.ForceQuoteSpecialOrderApproval != QuoteSpecialOrderApprovalChanges.NoChange)
                    {
                        this.ForceQuoteSpecialOrderApproval = wgToConvert.ForceQuoteSpecialOrderApproval;
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception becomes a single Exception result carrying the message, and the
                // method reports failure; the finally block still runs.
                if (parameters.Results != null)
                {
                    parameters.Results.AddGlobalChangeResult("", "", GlobalChangeResult.Exception,  
                        "There was a catastrophic error while applying global changes.\r\n\r\n" + ex.Message, null, false);
                }
                parameters.WasSuccessful = false;
                return false;
            }
            finally
            {
                ModfifyPkErrorXML(false);
            }

            return bRetVal;
        }

        /// <summary>
        /// Builds the options for turning the line into a window group for a global change.
        /// </summary>
        protected ConvertLIMToWGParams GetConversionParametersForGlobalChange(GlobalChangesParameters parameters)
        {
            clsLineItemMaster oLineItemMaster = parameters.LIM;
            List<System.Guid> oLineIDs = parameters.LineIDs;

            IAppDataAccess oDataAccess;
            // Assessments and lines with an assessment but no configuration load the assessment
            // brand's data; other lines use the line's own brand. A brand missing from the
            // dictionary throws from the indexer.
            if (parameters.ForAssessment || oLineItemMaster.HasAssessmentWithoutConfiguration())
            {
                oDataAccess = m_dctDataAccess.All[oLineItemMaster.TouchQuote.AssessmentBrandID];
            }
            else
            {
                oDataAccess = m_dctDataAccess.All[oLineItemMaster.BrandID];
            }
            // Loaded before ParadigmPlusAppConfig is read below.
            oDataAccess.LoadBrandConfigurationFile();

            bool bCheckPKUpdate = parameters.DoUpdateLinesLogic; // global change logic updates the line and checks for PK updates
            // IDs are tracked only when PK updates are checked and mulling groups get no second
            // pass. Example: DoUpdateLinesLogic true and RunSecondPassForMullingGroups false sets
            // the tracked list to oLineIDs plus an empty list sized oLineIDs.Count. Any other
            // combination leaves both null.
            bool bTrackIDsForGLMullRegen = (bCheckPKUpdate && !oDataAccess.ParadigmPlusAppConfig.RunSecondPassForMullingGroups);
            TQWinAssessmentTypes eLoadAssessmentConfiguration = TQWinAssessmentTypes.AssessmentWithConfiguration;
            // For assessment lines, a ProductId of zero or less loads the assessment without
            // configuration. Every other case keeps the with-configuration default.
            if (parameters.ForAssessment || oLineItemMaster.HasAssessmentWithoutConfiguration())
            {
                if (oLineItemMaster.TouchQuote.ProductId > 0)
                {
                    eLoadAssessmentConfiguration = TQWinAssessmentTypes.AssessmentWithConfiguration;
                }
                else
                {
                    eLoadAssessmentConfiguration = TQWinAssessmentTypes.AssessmentWithoutConfiguration;
                }
            }

            // Preferences are passed only when the brand config applies them to answers lost on
            // update.
            var oParams = new ConvertLIMToWGParams()
            {
                DataAccess = oDataAccess,
                ScreensRequired = bScreensRequired,
                ParentConfiguratorType = ParentConfiguratorType,
                CheckPKUpdate = parameters.DoUpdateLinesLogic,
                Preferences = (oDataAccess.ParadigmPlusAppConfig.ApplyPrefsToLostAnswersOnUpdate) ? m_lPreferences : null,
                ForCopy = false,
                LoadAssessmentConfiguration = eLoadAssessmentConfiguration,
                UpdateTheWorld = true,
                ResetIDs = bCheckPKUpdate,
                TopLevelMullWindowGroupIDsToTrack = (bTrackIDsForGLMullRegen) ? oLineIDs : null,
                NewTopLevelMullWindowGroupIDs = (bTrackIDsForGLMullRegen) ? new List<System.Guid>(oLineIDs.Count) : null,
            };

            return oParams;
        }

#pragma warning disable RECS0165 // Asynchronous methods should return a Task instead of void
        /// <summary>
        /// Series counterpart of the string ApplyGlobalChanges overload: deserialize, apply, write
        /// back.
        /// </summary>
        public bool ApplyGlobalChangesSeries(ref string Params)
#pragma warning restore RECS0165 // Asynchronous methods should return a Task instead of void
        {
            var parameters = new GlobalChangesSeriesParameters(Params);
            var bRetval = ApplyGlobalChangesSeries(parameters);
            Params = parameters.GetSerialization();
            return bRetval;
        }
    }
}
