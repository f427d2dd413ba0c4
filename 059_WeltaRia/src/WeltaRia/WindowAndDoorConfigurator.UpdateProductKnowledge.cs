using System;
using System.Collections.Generic;
using System.Linq;
using System.Data.SqlClient;
using System.Windows;
using System.Windows.Forms;
using System.Windows.Input;
using System.Xml.Serialization;
using System.Reflection;
using System.Drawing;
using System.Diagnostics;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ConfiguratorAndEditor;
using ZALDETIA.CommonLibrary.PKConformanceRules;
using ZALDETIA.CommonLibrary.UI;
using ZALDETIA.CommonLibrary.Quotation;

using WeltaRia;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.ProgrammingPoints;
using WeltaRia.UI;


namespace WeltaRia
{
    public partial class WindowAndDoorConfigurator : MarshalByRefObject, ZALDETIA.CommonLibrary.ABTesting.IABTestConsumer, ZALDETIA.CommonLibrary.ABTesting.IABTestConsumerInAppDomain, IConfigurator, IWindowAndDoorConfigurator, IConfiguratorNoDomain
    {
        #region Quote Methods

        /// <summary>
        /// Returns false when the programming point rejects the copy or any step throws, with the
        /// message in m_sReturnCodeSupplement. On success it replaces copyParams.LineItemMaster
        /// with the line rebuilt from the converted window group. A null copyParams throws when
        /// LineItemMaster is read, which the catch block turns into a false result.
        /// </summary>
        public virtual bool UpdateLineItemMasterForCopy(CallConfiguratorCopyParams copyParams)
        {
            try
            {
                //	This method updates pricing and grilles, cullins, true options
                if ((ProgrammingPoints != null) && (ApplicationObject != null))
                {
                    // The copy's price-keeping flags and threading choice are passed to the custom
                    // logic, so the programming point sees the same options the copy will use.
                    ConfiguratorUpdateLineItemMasterForCopySettings oNotifyParams = new ConfiguratorUpdateLineItemMasterForCopySettings(ApplicationObject, m_oQuote, copyParams.LineItemMaster)
                    {
                        ErrorMessage = string.Empty,
                        KeepCustomerPrices = copyParams.KeepCustomerPrices,
                        KeepPrices = copyParams.KeepPrices,
                        UseThreadedDialog = copyParams.UseThreadedDialog,
                        ParentWindowHandle = ParentWindowHandle,
                    };
                    if (!ProgrammingPoints.RunCustomLogicForConfiguratorUpdateLineItemMasterForCopy(oNotifyParams))
                    {
                        // When the custom logic rejects the copy, its ErrorMessage becomes the
                        // return-code supplement and no conversion is done.
                        m_sReturnCodeSupplement = oNotifyParams.ErrorMessage;
                        return false;
                    }
                }
                clsLineItemMaster lineItemMaster = copyParams.LineItemMaster;
                Convertor oConvertor = GetConvertor();
                // Computed before conversion because it decides two things: which data access
                // GetConverionParametersForUpdateCopy uses, and whether the second assessment
                // conversion below is skipped.
                bool bLineHasAssessmentWithoutConfiguration = lineItemMaster.HasAssessmentWithoutConfiguration();

                ConvertLIMToWGParams conversionParameters = GetConverionParametersForUpdateCopy(copyParams);
                AWindowGroup windowGroup = oConvertor.ConvertLIMToWG(lineItemMaster, conversionParameters);

                // If the group is empty and the app config marks empty groups as a custom process,
                // the method reports success without converting back. copyParams.LineItemMaster
                // then keeps the line passed in, and NumberLocked is left as it was.
                if (WindowGroup.IsWindowGroupEmpty(windowGroup) && windowGroup.ParadigmPlusAppConfig.EmptyWindowGroupsAreCustomProcess)
                {
                    return true;
                }

                AWindowGroup assessmentWindowGroup = null;
                // The second conversion happens only when all of these hold: the line is not
                // already an unconfigured assessment, it has an assessment unit configuration, and
                // its configurator is the assessment configurator. If the assessment brand ID has
                // no entry in m_dctDataAccess.All, TryGetValue fails and assessmentWindowGroup
                // stays null.
                if (!bLineHasAssessmentWithoutConfiguration && lineItemMaster.TouchQuote != null && lineItemMaster.TouchQuote.HasAssessmentUnitConfiguration()
                    && lineItemMaster.ConfiguratorID == lineItemMaster.TouchQuote.AssessmentConfiguratorID)
                {
                    //Pull the assessment brand here, since once a line is upgraded from assessments
                    //the assessments could not be pulled in anymore.
                    WeltaRia.Data.IAppDataAccess oAssessmentBrandDA;
                    if (m_dctDataAccess.All.TryGetValue(lineItemMaster.TouchQuote.AssessmentBrandID, out oAssessmentBrandDA))
                    {
                        oAssessmentBrandDA.LoadBrandConfigurationFile();

                        // The parameters object from the first conversion is reused and changed in
                        // place. Its messages are cleared, and from here on it carries the
                        // assessment data access and the UpgradeAssessmentDoor load type.
                        conversionParameters.PKUpdateMessages = null;
                        conversionParameters.LoadAssessmentConfiguration = TQWinAssessmentTypes.UpgradeAssessmentDoor;
                        conversionParameters.DataAccess = oAssessmentBrandDA;

                        assessmentWindowGroup = oConvertor.ConvertLIMToWG(lineItemMaster, conversionParameters);
                    }
                }

                // The positional flags must stay in the order of ConvertWGToLIMForExistingLine's
                // signature. The copy path passes a different flag pattern from
                // UpdateProductKnowledge, and it passes the optional assessment group and the
                // unconfigured-assessment flag computed above.
                lineItemMaster = ConvertWGToLIMForExistingLine(lineItemMaster,
                                                                windowGroup,
                                                                false,
                                                                true,
                                                                true,
                                                                false,
                                                                true,
                                                                false,
                                                                true,
                                                                InitialConfigurationMethods.DefaultFromPreferences,
                                                                false,
                                                                assessmentWindowGroup,
                                                                bLineHasAssessmentWithoutConfiguration);

                // The rebuilt line is unlocked before it is handed back through copyParams.
                lineItemMaster.NumberLocked = false;
                copyParams.LineItemMaster = lineItemMaster;
            }
            catch (Exception exc)
            {
                // The short message, without target-invocation wrappers, goes to the supplement.
                // The full exception text, including the stack trace, goes to
                // copyParams.ErrorMessage when there is a params object to hold it.
                m_sReturnCodeSupplement = ConfiguratorUtilities.FindMessageIgnoringTargetInvocations(exc);
                if (copyParams != null)
                {
                    copyParams.ErrorMessage = exc.ToString();
                }
                return false;
            }
            return true;
        }

        /// <summary>
        /// Get the ConvertLIMToWGParams needed to convert to an AWindowGroup to UpdateLineItemMasterForCopy.
        /// </summary>
        /// <param name="copyParams"></param>
        protected ConvertLIMToWGParams GetConverionParametersForUpdateCopy(CallConfiguratorCopyParams copyParams)
        {
            // Uses the current brand's data access (oDA) and no assessment load by default. Only a
            // line with an assessment but no configuration switches to the assessment brand's data
            // access, loading that brand's configuration file first.
            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lineItemMaster = copyParams.LineItemMaster;
            bool bLineHasAssessmentWithoutConfiguration = lineItemMaster.HasAssessmentWithoutConfiguration();

            //Change windowgroup if converting.
            IAppDataAccess oDataAccess = oDA;
            TQWinAssessmentTypes eTQWinAssessmentType = TQWinAssessmentTypes.None;
            if (bLineHasAssessmentWithoutConfiguration)
            {
                // Here the indexer is used instead of TryGetValue, so an assessment brand missing
                // from m_dctDataAccess.All throws KeyNotFoundException. The caller's catch block
                // reports that as a failed copy.
                oDataAccess = m_dctDataAccess.All[lineItemMaster.TouchQuote.AssessmentBrandID];
                oDataAccess.LoadBrandConfigurationFile();
                eTQWinAssessmentType = TQWinAssessmentTypes.UpgradeAssessmentDoor;
            }

            // ResetIDs and the EditConfiguration context are set only for copies. The update
            // helper instead sets CheckPKUpdate and Preferences.
            return new ConvertLIMToWGParams
            {
                LoadAssessmentConfiguration = eTQWinAssessmentType,
                DataAccess = oDataAccess,
                ScreensRequired = bScreensRequired,
                Context = WindowGroupContexts.EditConfiguration,
                ParentConfiguratorType = ParentConfiguratorType,
                ForCopy = copyParams.ForCopy,
                UpdateTheWorld = true,
                ResetIDs = true
            };

        }

        /// <summary>
        /// Not supported by this configurator.
        /// </summary>
		public bool UpdateLineItem(ref clsLineItem olim, bool UpdatePrice)
		{
            // Every call throws. Neither the ref line nor the UpdatePrice flag is read.
            throw new NotSupportedException();
		}

        #endregion

        #region Update Product Knowledge Methods
		public virtual bool UpdateProductKnowledge(UpdateProductKnowledgeParams updatePKParams)
		{
            // Delegates with ForceSaveSKUs false, so the result depends only on
            // IgnoreChangedPKData and on warning-level messages.
            return UpdateProductKnowledge(updatePKParams, false);
		}

        /// <summary>
        /// String round trip: the params are deserialized, updated in place by the main overload,
        /// and serialized back into the same ref string. The caller therefore gets ChangesXML and
        /// the other outputs even when the result is false.
        /// </summary>
        public virtual bool UpdateProductKnowledge(ref string sUpdatePKParams)
        {
            UpdateProductKnowledgeParams pkParams = new UpdateProductKnowledgeParams();
            pkParams.LoadSerialization(sUpdatePKParams);

            bool bReturn = UpdateProductKnowledge(pkParams, false);

            sUpdatePKParams = pkParams.GetSerialization();

            return bReturn;
        }
        /// <summary>
        /// Returns true when any of these holds: IgnoreChangedPKData is set, the changes XML has no
        /// warning-level messages, or ForceSaveSKUs is true. It returns false on a
        /// programming-point rejection, a brand mismatch or an exception. The early returns inside
        /// the try block still run the finally block, but they skip the serialization at the end,
        /// so SerializedLineItemMaster keeps the input line in those cases.
        /// </summary>
        public virtual bool UpdateProductKnowledge(UpdateProductKnowledgeParams updatePKParams, bool ForceSaveSKUs)
		{
            // updates Product Knowledge and put them in the return code
            bool blnRetval = false;
            string sChangesXML = "";
            // Starts as an empty list, so an empty result set is still serialized back when no
            // conformance rules are configured or an exception stops the run early.
            PKConformanceRuleList ConformanceResults = new PKConformanceRuleList();

            // Deserialized outside the try block, so a malformed SerializedLineItemMaster throws
            // out of this method instead of producing fatal-error XML.
            clsLineItemMaster oLIM = new clsLineItemMaster();
            oLIM.LoadSerialization(updatePKParams.SerializedLineItemMaster);

            AWindowGroup oWG = null;
            AWindowGroup oAssessmentWG = null;

            try
            {
                if ((ProgrammingPoints != null) && (ApplicationObject != null))
                {
                    ConfiguratorUpdateProductKnowledgeSettings oNotifyParams = new ConfiguratorUpdateProductKnowledgeSettings(ApplicationObject, m_oQuote, oLIM);

                    // The client ID comes from oClientInfo when present, otherwise from the quote.
                    // With neither, it keeps its default.
                    if (oClientInfo != null)
                        oNotifyParams.ClientID = oClientInfo.ClientID;
                    else if (m_oQuote != null)
                        oNotifyParams.ClientID = m_oQuote.ClientID;

                    oNotifyParams.ParentWindowHandle = ParentWindowHandle;
                    oNotifyParams.KeepCustomerPrices = KeepOverriddenCustomerPricing;
                    oNotifyParams.KeepPrices = KeepOverRidePricing;

                    // When the custom logic rejects the update, its Changes text becomes the
                    // returned ChangesXML.
                    if (!ProgrammingPoints.RunCustomLogicForConfiguratorUpdateProductKnowledge(oNotifyParams))
                    {
                        updatePKParams.ChangesXML = oNotifyParams.Changes;
                        return false;
                    }
                }

                //WGIP - 102814
                m_ConfigAppObject.ConfiguratorSessionID = Guid.NewGuid();

                // Performance Monitoring 
                ConfigurationSessionPerformanceData.ConfigurationSessionID = m_ConfigAppObject.ConfiguratorSessionID;

                // Lines holding an unconfigured assessment are exempt from the brand check because
                // they are converted with the assessment brand's data access. Example: current
                // brand 5 and line brand 7 give Error-level XML and a false result.
                bool blnLineHasAssessmentWithoutConfiguration = oLIM.HasAssessmentWithoutConfiguration();
                if (!blnLineHasAssessmentWithoutConfiguration && oLIM.BrandID != m_iCurrentBrandID)
                {
                    var sError = string.Format(Strings.TheCurrentBrand0DoesNotMatchTheBrandOfTheLineBeingUpdated1, m_iCurrentBrandID, oLIM.BrandID); 
                    updatePKParams.ChangesXML = GenerateErrorXML(sError, PKConversionErrorLevels.Error, sError);
                    return false;
                }

                // Paired with ModfifyPkErrorXML(false) in the finally block. The finally block
                // runs on every exit from the try block, including the two returns above that come
                // before this call.
                ModfifyPkErrorXML(true);

                Convertor oConvertor = GetConvertor();

                // WGIP - 700 update DateFlags==>  use current DateFlags and don't use LIM's
                ConvertLIMToWGParams conversionParameters = GetConverionParametersForUpdate(updatePKParams, oLIM);

                // The convertor fills conversionParameters.PKUpdateMessages during this call, and
                // those messages become the starting changes XML.
                oWG = oConvertor.ConvertLIMToWG(oLIM, conversionParameters);

                //WGIP 102570 change to working WG
                sChangesXML = conversionParameters.PKUpdateMessages;
                // The converted group is also stored in the windowgroup field, and the
                // nomenclature test further down reads that field rather than oWG.
                windowgroup = oWG;

                // With real catalogs, a line that has no TouchQuote data or whose ProductId is 0
                // gets TouchQuote filled from the line. Its product ID is then taken from the
                // first window set, and the line stops being treated as an unconfigured
                // assessment. That opens the assessment reconversion check and the transformation
                // step to it.
                if (m_oAppConfigCP != null && m_oAppConfigCP.TouchQuoteUsesRealCatalogs)
                {
                    if (oLIM.TouchQuote == null || oLIM.TouchQuote.ProductId == 0)
                    {
                        if (oLIM.TouchQuote == null)
                        {
                            oLIM.TouchQuote = new TouchQuoteLineItemMasterData();
                        }

                        oLIM.TouchQuote.SetFromLineItemMaster(oLIM);
                        // Uses the indexer on the line's brand, which throws if that brand has no
                        // data access loaded.
                        SetTouchQuoteProductID(oWG, oLIM, m_dctDataAccess.All[oLIM.BrandID]);
                        blnLineHasAssessmentWithoutConfiguration = false;
                    }
                }

                //need to convert again with the correct brand data access if it's an assessment
                oAssessmentWG = null;
                // Same assessment reconversion as the copy path. Here the assessment conversion's
                // messages are merged into the first conversion's messages so both reach
                // ChangesXML.
                if (!blnLineHasAssessmentWithoutConfiguration && oLIM.TouchQuote != null && oLIM.TouchQuote.HasAssessmentUnitConfiguration()
                    && oLIM.ConfiguratorID == oLIM.TouchQuote.AssessmentConfiguratorID)
                {
                    //Pull the assessment brand here, since once a line is upgraded from assessments
                    //the assessments could not be pulled in anymore.
                    WeltaRia.Data.IAppDataAccess oAssessmentBrandDA;
                    if (m_dctDataAccess.All.TryGetValue(oLIM.TouchQuote.AssessmentBrandID, out oAssessmentBrandDA))
                    {
                        oAssessmentBrandDA.LoadBrandConfigurationFile();

                        conversionParameters.PKUpdateMessages = null;
                        conversionParameters.LoadAssessmentConfiguration = TQWinAssessmentTypes.UpgradeAssessmentDoor;
                        conversionParameters.DataAccess = oAssessmentBrandDA;

                        oAssessmentWG = oConvertor.ConvertLIMToWG(oLIM, conversionParameters);
                        sChangesXML = Convertor.MergeMessagesXML(sChangesXML, conversionParameters.PKUpdateMessages);
                    }
                }

                 // Only answer unanswered questions if requested
                 if (updatePKParams.AnswerUnansweredQuestions) 
                 { 
                    // Mull window groups are recalculated with false before dealer answers are
                    // filled in and with true afterwards. The answering runs only when
                    // AnswerUnansweredQuestions is set.
                    oWG.CalcMullWindowGroups(false);
                    BusinessLogicQandA.AnswerUnansweredQuestions(oWG, NumericDisplayParameters, m_dctDataAccess, ConfigAppObject, AnsweredBy.Dealer, null); 
                    oWG.CalcMullWindowGroups(true);

                 }

                // oLIM is replaced by the rebuilt line. That rebuilt line is what gets serialized
                // back, unless a transformation replaces it again below.
                oLIM = ConvertWGToLIMForExistingLine(
                                oLIM,
                                oWG,
                                true,
                                true,
                                false,
                                true,
                                false,
                                false,
                                true,
                                InitialConfigurationMethods.DefaultFromPreferences,
                                false,
                                oAssessmentWG,
                                blnLineHasAssessmentWithoutConfiguration);


                // Set here so the caller gets the conversion messages even if a later step fails.
                // A transformation error overwrites it.
                updatePKParams.ChangesXML = sChangesXML;

                // Brand transformation is considered only when the database schema supports it and
                // the line is not an unconfigured assessment. The first check is whether any
                // transformation entry for the line's brand is marked as a transformation release.
                if (oDA.CurrentSchemaVersion >= DBSchemaVersions.PKTransformations
                    && !blnLineHasAssessmentWithoutConfiguration)
                {
                    var lTransformationPKInfo = oDA.GetTransformationPKInfo();
                    bool brandTransformationRelease = false;
                    bool transformationApplies = false;
                    foreach (var curInfo in lTransformationPKInfo)
                    {
                        if (curInfo.BrandID == oLIM.BrandID && curInfo.IsTransformationRelease)
                        {
                            brandTransformationRelease = true;
                            break;
                        }
                    }

                    if (brandTransformationRelease)
                    {
                        // Mappings are looked up by the WSIDs of the group's window sets, through
                        // the group's own data access.
                        List<int> sourceWSIDs = new List<int>();
                        foreach (AWindowset curWS in oWG.WindowSets)
                        {
                            sourceWSIDs.Add(curWS.WSID);
                        }

                        List<TransformationMapping> mappings = oWG.DataAccess.GetTransformationMappings(sourceWSIDs);

                       
                        MIREVELLibrary oLibrary = (MIREVELLibrary)oDA.GetLibrary();
                        CalculateTransformationMappingArguments arguments = new CalculateTransformationMappingArguments();
                        Dictionary<AWindowset, TransformationMapping> dctFinalMapping = new Dictionary<AWindowset, TransformationMapping>();
                        int targetBrandID = 0;
                        // For each window set, the first mapping whose SourceWSID matches is used.
                        // targetBrandID ends up as the target of the last window set that found a
                        // match.
                        foreach (AWindowset curWS in oWG.WindowSets)
                        {
                            foreach (TransformationMapping curMapping in mappings)
                            {
                                if (curWS.WSID == curMapping.SourceWSID)
                                {
                                    targetBrandID = curMapping.TargetBrandID;
                                    dctFinalMapping.Add(curWS, curMapping); //For multiple selection we should have just one mapping be returned
                                    break;
                                }
                            }
                        }
                        
                        arguments.WindowsetMapping = dctFinalMapping;
                        arguments.SourceWindowGroup = oWG;
                        arguments.Brands = null;
                        arguments.DoTransformation = true;

                        // The library may clear DoTransformation. The coverage and single-brand
                        // checks run only while it stays true.
                        oLibrary.CalculateTransformationMapping(arguments);
                        if (arguments.DoTransformation)
                        {
                            // The transformation applies only if every window set has a mapping
                            // and all mappings share one target brand. Example: two sets both
                            // mapped to brand 12 apply. Sets mapped to 12 and 15, or a set with no
                            // mapping, do not. With no window sets at all, both flags stay true
                            // and targetBrandID is 0.
                            bool allWindowsMapped = true;
                            foreach (AWindowset curWS in oWG.WindowSets)
                            {
                                if (!dctFinalMapping.ContainsKey(curWS))
                                {
                                    allWindowsMapped = false;
                                    break;
                                }
                            }

                            bool singleTargetBrand = true;
                            {
                                // -1 marks that no mapping has been seen yet.
                                int firstTargetBrandID = -1;
                                foreach (TransformationMapping curMapping in dctFinalMapping.Values)
                                {
                                    if (firstTargetBrandID == -1)
                                    {
                                        firstTargetBrandID = curMapping.TargetBrandID;
                                    }
                                    else if (firstTargetBrandID != curMapping.TargetBrandID)
                                    {
                                        singleTargetBrand = false;
                                        break;
                                    }

                                }
                                if (allWindowsMapped && singleTargetBrand)
                                    transformationApplies = true;
                            }
                        }

                        if (brandTransformationRelease && transformationApplies)
                        {
                            // A data access already loaded for the target brand is reused.
                            // Otherwise one is created with the current data access's mode and app
                            // config. Either way its property bag is cleared and A/B testing is
                            // set up before the brand configuration is loaded.
                            IAppDataAccess targetBrandDataAccess = null;
                            if (m_dctDataAccess.All.ContainsKey(targetBrandID))
                            {
                                targetBrandDataAccess = m_dctDataAccess.All[targetBrandID];
                            }
                            else
                            {
                                targetBrandDataAccess = InitializeDataAccess(GetDataAccessMode(oDA.ParadigmPlusAppConfig), false, true, targetBrandID, oDA.ParadigmPlusAppConfig);
                            }
                            targetBrandDataAccess.ClearPropertyBag();
                            InitializeABTestFramework(targetBrandDataAccess);

                            targetBrandDataAccess.LoadBrandConfigurationFile();

                            // The mapping and target data access are stored in fields just before
                            // ApplyGlobalChangesSeries runs; they are not carried in gcParams.
                            GlobalChangesSeriesParameters gcParams = new GlobalChangesSeriesParameters(oLIM, "", "", -1, true, true);
                            gcParams.SynchronizationContextInt = 2;
                            m_dctFinalMappings = arguments.WindowsetMapping;
                            m_oTargetDataAccess = targetBrandDataAccess;

                            // On success the transformed line replaces oLIM. On failure,
                            // Warning-level XML replaces all earlier messages and
                            // IgnoreChangedPKData is cleared. The final check then finds a warning
                            // and returns false unless ForceSaveSKUs is set.
                            if (ApplyGlobalChangesSeries(gcParams))
                            {
                                oLIM = gcParams.LIM;
                            }
                            else //transformation error
                            {
                                sChangesXML = GenerateErrorXML("Transformation Error", PKConversionErrorLevels.Warning,  gcParams.ErrorMessage);
                                updatePKParams.ChangesXML = sChangesXML;
                                blnRetval = false;
                                updatePKParams.IgnoreChangedPKData = false;
                            }
                        }
                    }
                }

                // Run conformance rules if appropriate.
                if (!string.IsNullOrEmpty(this.PKConformanceRulesSerialized))
                {
                    // Rules come from the serialized list held on this instance and run against
                    // the converted group.
                    PKConformanceRuleList rulesToRun = new PKConformanceRuleList();

                    rulesToRun.LoadSerialization(this.PKConformanceRulesSerialized);

                    ConformanceResults = this.RunPKConformanceRules(oWG, rulesToRun);
                }

                if (updatePKParams.RunNomenclaturePKTest)
                {
                    // Reads the windowgroup field set after the first conversion. Its serialized
                    // result is returned to the caller.
                    NomenclaturePKTestResultData testResults = BusinessLogicNomenclature.CreateNomenclaturePKTestData(m_dctDataAccess, m_ConfigAppObject, windowgroup);
                    updatePKParams.SerializedNomenclaturePKTestData = testResults.GetSerialization();
                }

                if (updatePKParams.CalculateQASnapshot)
                {
                    // Dictionaries to generate  and populate for use by the methods of the QASnapshot class.
                    List<QASnapshot> InputQASnapshot = null;

                    // No remnants of old answers.
                    Dictionary<int, Guid> QuestionIDNoLongerUsed = new Dictionary<int, Guid>();

                    // No remnants of old answers.
                    Dictionary<Guid, Dictionary<int, Guid>> QuestionIDInUseDueToPartID = new Dictionary<Guid, Dictionary<int, Guid>>();

                    // No remnant of old question.
                    Dictionary<Guid, Dictionary<Guid, Guid>> HardCodedAnswerIDInUse = new Dictionary<Guid, Dictionary<Guid, Guid>>();

                    // No remnant of old question.
                    List<Guid> AnswerIDStillHardCoded = new List<Guid>();

                    // Not looking at hidden as it is a variable on the target config.
                    Dictionary<int, Guid> MasterQuestionIDInUseButNotVisible = new Dictionary<int, Guid>();

                    // inventory mapping
                    Dictionary<int, Guid> QuestionIDOnlyOnInv = new Dictionary<int, Guid>();
                    
                    Dictionary<int, Guid> AnswerIDOnlyOnInv = new Dictionary<int, Guid>();

                    Dictionary<Guid, Dictionary<Guid, Guid>> MasterToInvAnsIDWhereDiffers = new Dictionary<Guid, Dictionary<Guid, Guid>>();

                    // Inventory in use (not programmed).
                    Dictionary<Guid, Dictionary<Guid, Guid>> AnswerIDInUseInventory = new Dictionary<Guid, Dictionary<Guid, Guid>>();

                    // Mull window groups are recalculated with false before the snapshot and are
                    // not switched back afterwards.
                    oWG.CalcMullWindowGroups(false);
                    List<QASnapshot> OutputQASnapshot = BusinessLogicQandA.BuildSnapshots(oWG, null, QuestionIDNoLongerUsed, QuestionIDInUseDueToPartID,
                        NumericDisplayParameters, HardCodedAnswerIDInUse, AnswerIDStillHardCoded, MasterQuestionIDInUseButNotVisible,
                        QuestionIDOnlyOnInv, MasterToInvAnsIDWhereDiffers, AnswerIDInUseInventory, true, true, false, false, false, false);
                    updatePKParams.OutputQASnapshotSerialized = OutputQASnapshot.SerializeObject();

                    // Differences are built only when the caller sent an earlier snapshot.
                    // Otherwise OutputQADifferences is left as it came in.
                    if (!string.IsNullOrEmpty(updatePKParams.InputQASnapshotSerialized))
                    {
                        InputQASnapshot = new List<QASnapshot>();
                        InputQASnapshot = InputQASnapshot.DeserializeObject<List<QASnapshot>>(updatePKParams.InputQASnapshotSerialized);
                        var lDifferences = new QADifferencesList();
                        lDifferences.Build(InputQASnapshot, OutputQASnapshot, false, true);
                        updatePKParams.OutputQADifferences = lDifferences.ConvertToPKTestQAErrors();
                    }
                }

                // Example: if the changes XML holds two Warning-level messages, MessageCount is 2.
                // The result is then false unless IgnoreChangedPKData or ForceSaveSKUs is set.
                blnRetval = (updatePKParams.IgnoreChangedPKData || (MessageCount(sChangesXML, PKConversionErrorLevels.Warning) <= 0)) || ForceSaveSKUs;
            }
            catch (Exception exc)
            {
                // Any exception is turned into fatal-error XML on the params, and the result is
                // false.
                sChangesXML = GenerateFatalErrorXML(exc);
                updatePKParams.ChangesXML = sChangesXML;
                blnRetval = false;
            }
            finally
            {
                try
                {
                    // A failure here is swallowed so it cannot replace the method's own result.
                    ModfifyPkErrorXML(false);
                }
                catch
                {
                    //Catch this, so we don't return an error if we fail trying to remove PKError.
                }
            }

            // Reached after normal completion or a caught exception, but not after the early
            // returns inside the try block.
            if (ConformanceResults != null)
            {
                updatePKParams.SerializedConformanceRuleResults = ConformanceResults.GetSerialization();
            }

            if (oLIM != null)
            {
                // Writes back whichever line is current: the deserialized input, the rebuilt line
                // or the transformed one.
                updatePKParams.SerializedLineItemMaster = oLIM.GetSerialization();
            }

            return blnRetval;
        }

        /// <summary>
        /// Set the ProductID of the TQProduct to the front WS product when the TouchQuoteUsesRealCatalogs programming point is returning true.
        /// </summary>
        /// <param name="wg">WindowGroup we changed to.</param>
        /// <param name="lim">LineItemMaster we're converting.</param>
        private void SetTouchQuoteProductID(AWindowGroup wg, clsLineItemMaster lim, WeltaRia.Data.IAppDataAccess dataAccess)
        {
            // With no window sets nothing is set. Otherwise the product ID is mapped from the
            // first window set's WSID. If there is no mapping, the first TouchQuote product is
            // used, and if there are no products either, ProductId is left unchanged.
            // lim.TouchQuote must already be non-null.
            if (wg.WindowSets.Count < 1)
            {
                return;
            }
            int wsid = wg.WindowSets[0].WSID;

            int? productID = dataAccess.GetTouchQuoteProductIdFromWSID(wsid);
            if (productID.HasValue)
            {
                lim.TouchQuote.ProductId = productID.Value;
            }
            else
            {
                var firstProduct = dataAccess.GetTouchQuoteProducts().FirstOrDefault();
                if (firstProduct != null)
                {
                    lim.TouchQuote.ProductId = firstProduct.ProductId;
                }
            }
        }
        /// <summary>
        /// Get the ConvertLIMToWGParams needed to convert to an AWindowGroup to UpdateProductKnowledge.
        /// </summary>
        /// <param name="updatePKParams"></param>
        /// <param name="oLIM"></param>
        protected ConvertLIMToWGParams GetConverionParametersForUpdate(UpdateProductKnowledgeParams updatePKParams, clsLineItemMaster oLIM)
        {
            // Picks the data access the same way as the copy helper. The preferences for lost
            // answers are applied only when the chosen data access's app config enables
            // ApplyPrefsToLostAnswersOnUpdate; otherwise none are passed.
            bool bLineHasAssessmentWithoutConfiguration = oLIM.HasAssessmentWithoutConfiguration();

            //Change windowgroup if converting.
            IAppDataAccess oDataAccess = oDA;
            TQWinAssessmentTypes eTQWinAssessmentType = TQWinAssessmentTypes.None;
            if (bLineHasAssessmentWithoutConfiguration)
            {
                oDataAccess = m_dctDataAccess.All[oLIM.TouchQuote.AssessmentBrandID];
                oDataAccess.LoadBrandConfigurationFile();
                eTQWinAssessmentType = TQWinAssessmentTypes.UpgradeAssessmentDoor;
            }

            return new ConvertLIMToWGParams
            {
                LoadAssessmentConfiguration = eTQWinAssessmentType,
                DataAccess = oDataAccess,
                ScreensRequired = bScreensRequired,
                CheckPKUpdate = true,
                Preferences = oDataAccess.ParadigmPlusAppConfig.ApplyPrefsToLostAnswersOnUpdate ? m_lPreferences : null,
                ParentConfiguratorType = ParentConfiguratorType,
                ForCopy = updatePKParams.ForCopy,
                UpdateTheWorld = true
            };//UpdatePK always should update the world if analyses are to be run.
        }

        /// <summary>
        /// Returns null for null or empty input. Unlike the string overload of
        /// UpdateProductKnowledge, the updated params are not serialized back to the caller.
        /// </summary>
        public PKTestingReconstructConfigurationOutput ReconstructConfiguration(string inputParamSerialized)
		{
            if (!string.IsNullOrEmpty(inputParamSerialized))
            {
                UpdateProductKnowledgeParams updatePKParams = new UpdateProductKnowledgeParams();
                updatePKParams.LoadSerialization(inputParamSerialized);
                return ReconstructConfiguration(updatePKParams);
            }
            else
                return null;
		}

        /// <summary>
        /// Returns null on a brand mismatch. In all other cases it returns an output object, with
        /// problems listed in its Errors collection. It always converts with the current brand's
        /// data access and passes no assessment group to the reverse conversion.
        /// </summary>
        public PKTestingReconstructConfigurationOutput ReconstructConfiguration(UpdateProductKnowledgeParams inputParam)
        {
            PKTestingReconstructConfigurationOutput returnResult = new PKTestingReconstructConfigurationOutput();
            string sChangesXML = "";

            clsLineItemMaster oLIM = new clsLineItemMaster();
            oLIM.LoadSerialization(inputParam.SerializedLineItemMaster);


            try
            {
                // WGIP - 102814
                m_ConfigAppObject.ConfiguratorSessionID = Guid.NewGuid();

                // Performance Monitoring 
                ConfigurationSessionPerformanceData.ConfigurationSessionID = m_ConfigAppObject.ConfiguratorSessionID;

                // Unlike UpdateProductKnowledge, this has no exemption for lines holding an
                // unconfigured assessment.
                if (oLIM.BrandID != m_iCurrentBrandID)
                {
                    var sError = string.Format(Strings.TheCurrentBrand0DoesNotMatchTheBrandOfTheLineBeingUpdated1, m_iCurrentBrandID, oLIM.BrandID); 
                    inputParam.ChangesXML = GenerateErrorXML(sError, PKConversionErrorLevels.Error, sError);
                    return null;
                }

                // Paired with ModfifyPkErrorXML(false) in the finally block, which swallows its
                // errors.
                ModfifyPkErrorXML(true);

                Convertor oConvertor = GetConvertor();

                // WGIP - 700 update DateFlags==>  use current DateFlags and don't use LIM's
                ConvertLIMToWGParams conversionParameters = new ConvertLIMToWGParams
                {
                    DataAccess = oDA,
                    ScreensRequired = bScreensRequired,
                    CheckPKUpdate = true,
                    Preferences = oDA.ParadigmPlusAppConfig.ApplyPrefsToLostAnswersOnUpdate ? m_lPreferences : null,
                    ParentConfiguratorType = ParentConfiguratorType,
                    ForCopy = inputParam.ForCopy,
                    UpdateTheWorld = true
                };//UpdatePK always should update the world if analyses are to be run.
                // The convertor's messages are read into the changes XML right after this call,
                // and the group is stored in the windowgroup field.
                AWindowGroup oWG = oConvertor.ConvertLIMToWG(oLIM, conversionParameters);

                //WGIP 102570 change to working WG
                sChangesXML = conversionParameters.PKUpdateMessages;
                windowgroup = oWG;

                // The line is rebuilt from the converted group before reconstruction, so the
                // reconstructed group is later written into an already-updated line.
                oLIM = ConvertWGToLIMForExistingLine(oLIM, oWG, true, true, false, true, false, false, true, InitialConfigurationMethods.DefaultFromPreferences, false, null, false);

                // Reconstruction needs exactly one window set. A null group, no window sets or
                // more than one all add an UnRecoverableMarvSkins error with the
                // multiple-windowsets message.
                inputParam.ChangesXML = sChangesXML;

                // Tests are for a single windowset.

                if (oWG != null && oWG.WindowSets != null && oWG.WindowSets.Count == 1)
                {
                    // Reconstruction receives the pricing version, the markup date, the quote and
                    // the PK version number, so its result depends on this configurator's current
                    // state.
                    var roResult = BusinessLogicReconstruction.ReconstructWindowGroup(new ReconstructWindowGroupParam(oWG, NumericDisplayParameters, m_dctDataAccess, m_ConfigAppObject, ApplicationObject, "", pkversionnum, m_ePricingVersion, m_oQuote, m_dtMarkupDate));
                    returnResult = roResult.ReturnReconstructOutput;

                    // The timer covers only the conversion of the reconstructed group back into
                    // the line, reported in milliseconds as AcceptConfigurationTime.
                    Stopwatch AcceptConfigTimer = new Stopwatch();
                    AcceptConfigTimer.Start();

                    // Changed in place; otherwise old and new WGs are compared, leading to differences that report false positives.
                    ConvertWGToLIMForNewLine(oLIM, roResult.ReconstructedWindowGroup, ConfigurationStatus.Locked, false, true);

                    AcceptConfigTimer.Stop();
                    returnResult.PerformanceMetrics.AcceptConfigurationTime = AcceptConfigTimer.Elapsed.TotalMilliseconds;
                }
                else
                    returnResult.Errors.Add(new PKTestingReconstructError(PKTestingReconstructErrorType.UnRecoverableMarvSkins, "Multiple windowsets are not supported"));
            }
            catch (Exception exc)
            {
                // An exception is reported in two places: fatal-error XML on the params and an
                // Other-type error in the returned output, which is still returned rather than
                // null.
                sChangesXML = GenerateFatalErrorXML(exc);
                inputParam.ChangesXML = sChangesXML;
                returnResult.Errors.Add(new PKTestingReconstructError(PKTestingReconstructErrorType.Other, exc.ToString()));
            }
            finally
            {
                try
                {
                    ModfifyPkErrorXML(false);
                }
                catch
                {
                    //Catch this, so we don't return an error if we fail trying to remove PKError.
                }
            }

            return returnResult;
        }
        #endregion

        private AWindowGroup CreateWindowGroupFromImportData(FENMEROImport nameValues, clsLineItemMaster shellLine, IAppDataAccess oBrandDA, FENMEROUnitImportLog logger)
        {
            // Session parameters are built from the shell line with the current multi-select
            // setting. The created group is stored in Windowgroup and also returned.
            ConfigurationSessionParameters sessParams = CreateSessionParameters(shellLine, null, null, false, false, AllowMultiSelect); 
            Windowgroup = CreateWindowGroupFromValues.CreateWindowGroupFromNameValues(nameValues, sessParams, oBrandDA, logger);
            return Windowgroup;

        }

        /// <summary>
        /// Calls the configurator to create a new windowgroup given a wsid and layout (cladding)
        /// Designed for use by parts catalog when it calls the configurator to create a new windowset image.
        /// </summary>
        /// <returns></returns>
        public bool NewWindowGroupFromWSIDAndLayout(int WSID)
        {
            // Returns false when no window set can be retrieved for the WSID under the current
            // brand; Windowgroup is then left unchanged. Otherwise the group is drawn with grilles
            // so the parts catalog can take its image.
            AddFormBusinessLogic oBL = new AddFormBusinessLogic(m_dctDataAccess, m_ConfigAppObject, false);
            AWindowGroup oWG = GetNewWindowGroup(null);
            Data.WindowSetImages wsImage = new WeltaRia.Data.WindowSetImages();
            wsImage.BrandID = m_iCurrentBrandID;
            wsImage.CanDisplayNumberWide = false;
            wsImage.WindowSetID = WSID;
            AWindowset oWS = oBL.RetrieveChosenWindowsetObject(wsImage, oWG, false, false);
            if (oWS == null)
            {
                return false;
            }
            oWG.FirstBrandID = oWS.BrandID; //Not set by RetrieveChosenWindowsetObject; without it there is no DrawContext when drawing later.
            Windowgroup = oWG;
            bool blnSetDefaults = false;//we don't want to show designer default in parts catalog
            // The window set is added as a structural unit, and mull validation runs only after
            // the add has completed.
            oBL.RunLogicForWindowSetAdd(out blnSetDefaults, ref oWG, oWS, EUnitType.Structural, null, Guid.Empty,null);//adding fillers no reason to have a user defined screen
            oBL.PerformMullValidation(oWG, oWS);

            //generate grilles
            foreach (AWindow oWindow in oWS.Windows)
            {
                // Each window is drawn before its grille steps are set up and applied, so
                // group-level grille work starts from drawn windows.
                oWindow.DrawMe();
                oWindow.GrilleEngine.SetupSteps();
                oWindow.GrilleEngine.ApplyGrilles();
            }

            //adjust door style
            oWG.LoadGrillesTruncations(true);
            // Group grilles are set up while truncations are loaded with true. Mull groups are
            // recalculated before and after start Y positions are computed.
            oWG.GrilleEngine.SetupSteps();
            oWG.CalcMullWindowGroups(true);
            // Start Ys are calculated here only when the group's DrawMe does not update them
            // itself.
            if (!oWG.DrawMeUpdatesStartYs)
            {
                oWG.CalculateStartYs();
            }

            oWG.CalcMullWindowGroups(true);

            oWG.DrawMe();
            oWG.GrilleEngine.ApplyGrilles();

            // Truncations are reloaded with false and the group is drawn a last time, giving the
            // final image state.
            oWG.LoadGrillesTruncations(false);
            oWG.DrawMe();
            return true;
        }

        /// <summary>
        /// Makes it so that the configurator doesn't try to use its own application domain's user if in the same app domain.
        /// </summary>
        public ZALDETIA.User.clsUser UserObjNoDomain
        {
            get { return m_oUser; }
            // The user is also pushed into the configurator application object when it exists, so
            // both hold the same user. If that object is null, only the field is set.
            set
            {
                m_oUser = value;
                if (m_ConfigAppObject != null)
                {
                    m_ConfigAppObject.User = value;
                }
            }
        }

        #region CallAddFormForWindowsetID
        //Returns a windowset and its display image
		public int CallAddFormForWindowsetID(ref Image WindowsetDisplayImage, ref string WindowsetDisplayName)
		{
            // Returns -1, and leaves both ref arguments untouched, when the dialog is not
            // confirmed. The last chosen tree node is preselected only when m_iPrevTreeID is
            // positive.
            int WSID = -1;
			ProductSelectionForm f = new ProductSelectionForm((AWindowGroup)GetWindowGroup(), false, false, 
				m_iToken, NumericDisplayParameters, m_ConfigAppObject, true, iconAppIcon, ParentWindowHandle);
			f.PartsButtonVisible = false;
			if(m_iPrevTreeID > 0)
			{
				f.SelectTreeNode(m_iPrevTreeID, m_iPrevBrandID, m_ePrevTreeType);
				f.TreeNodeIsSet = true;
			}
             
            // The cursor is reset to the default before the modal dialog is shown.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
            if (f.ShowDialog() == true)
			{
				WSID = f.SelectedWSID;
				WindowsetDisplayImage = f.SelectedImage;
				WindowsetDisplayName = f.SelectedDisplayName;
			}
			return WSID;
		}
		#endregion

        /// <summary>
        /// Run a set of PKConformance rules against this window group.
        /// </summary>
        /// <param name="windowGroup"></param>
        /// <param name="rulesToRun"></param>
        /// <returns></returns>
        public PKConformanceRuleList RunPKConformanceRules(AWindowGroup windowGroup, PKConformanceRuleList rulesToRun)
        {
            // Each rule is cloned, so the input list is not modified. The output has one entry per
            // input rule, in the same order, each tagged with the window group's ID.
            PKConformanceRuleList returnList = new PKConformanceRuleList();

            foreach (var curRule in rulesToRun)
            {
                PKConformanceRule ruleToUpdate = curRule.Clone();

                ruleToUpdate.WindowGroupID = windowGroup.ID;

                // The rule's checker is created from the assembly and class named on the rule. A
                // null result is reported as non-conforming with a formatted message.
                var runRule = PKConformanceRulesStatic.CreateRunConformanceRule(ruleToUpdate.Assembly, ruleToUpdate.Class);

                if (runRule != null)
                {
                    runRule.ConformanceRule = ruleToUpdate;
                    // The checker gets the connection string and images path of the group's data
                    // access.
                    runRule.Environment = new PKEnvironment(windowGroup.DataAccess.ConnectionString, windowGroup.DataAccess.ConfiguratorImagesPath);
                    bool result = false;
                    string outputMessage;
                    int FailedRecordCount = 0;
                    try
                    {
                        // An exception from Conforms leaves the result false, records the
                        // exception message and a failed count of 0, so the rule reports as not
                        // conforming.
                        result = runRule.Conforms(windowGroup, out outputMessage, out FailedRecordCount);
                    }
                    catch (Exception exc)
                    {
 		                outputMessage = exc.Message;
                        FailedRecordCount = 0;
                    }
                    

                    if (result)
                    {
                        ruleToUpdate.RunStatus = RuleRunStatuses.RunSuccessfulItConforms;
                    }
                    else
                    {
                        ruleToUpdate.RunStatus = RuleRunStatuses.RunSuccessfulItDoesNotConform;
                    }

                    ruleToUpdate.RunOutputMessage = outputMessage;
                    ruleToUpdate.FailedRecordCount = FailedRecordCount;
                }
                else
                {
                    ruleToUpdate.RunStatus = RuleRunStatuses.RunSuccessfulItDoesNotConform;
                    ruleToUpdate.RunOutputMessage = string.Format(Strings.CouldNotCreateInterfaceUsingAssemblyAndClass, ruleToUpdate.Assembly, ruleToUpdate.Class);
                }

                returnList.Add(ruleToUpdate);
            }

            return returnList;
        }

        public bool KeepLineNumbersOnCopy
        {
            get { return m_bKeepLineNumbersOnCopy; }
            set { m_bKeepLineNumbersOnCopy = value; }
        }

		public bool EnableTranslator
		{
			get { return m_bEnableTranslator; }
			set { m_bEnableTranslator = value;}
		}

        /// <summary>
        /// Runs a CustomPricing, PK Filter function in a similiar manner to how Wincalc and pricing are currently executed. Used by the TQPRICING programs and programming points.
        /// </summary>
        /// <param name="libraryID">The ID of the script in Pricing Elements that the function to run exists in</param>
        /// <param name="functionName">The name of the function to run.</param>
        /// <param name="createWindowgroupFromFirstParameter">If the first parameter(parm[0]) is windowsetId we are converting to a Windowgroup.</param>
        /// <param name="parameters">The paraters the function needs. Due to this function using reflection the data types must be matched perfectly, and not converted to int from string.</param>
        /// <returns>Whatever the function returns, or null if nothing got returned.</returns>
        public object RunCustomPKFunction(int libraryID, string functionName, bool createWindowgroupFromFirstParameter, object[] parameters)
        {
            // With the flag set, parameters[0] must be a boxed int WSID, otherwise the cast
            // throws. On success it is replaced in the caller's array by the new window group. If
            // the group cannot be created, the int stays in place.
            MIREVELLibrary oLibrary = (MIREVELLibrary)oDA.GetLibrary();

            //This comes first to trick the function into only pulling the very first windowset for the examples
            if (createWindowgroupFromFirstParameter) 
            {
                if (NewWindowGroupFromWSID((int)parameters[0])) 
                {
                    parameters[0] = Windowgroup;
                }
            }

            RunCustomPKFunctionParams customPKFunctionParams = new RunCustomPKFunctionParams()
            {
                LibraryID = libraryID,
                FunctionName = functionName,
                Parameters = parameters,
            };

            // The library call's result is returned unchanged; per the summary it may be null when
            // the function returns nothing.
            var output = oLibrary.RunCustomPKFunction(customPKFunctionParams);

            return output;
        }

        public ZALDETIA.CommonLibrary.UserConfigurationChangeManager UserConfigurationChanges
        {
            get { return m_oUserConfigurationChanges; }
            set { m_oUserConfigurationChanges = value; }
        }
     }
}
