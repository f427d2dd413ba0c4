/*
 * Turns a configured window group or room into a line item master for editing, updating, creating
 * or pricing a line. Each public conversion first calls ConvertWGToLIM or ConvertRoomToLIM and
 * stamps the configurator and version. Most then call SyncLineItemMaster against the old line to
 * carry pricing and numbering forward, and some add a special-order BOM. The window-group update
 * path can also attach an assessment configuration, loading it from the old line through another
 * brand's data access when none is passed, and a question/answer grid built from the active steps.
 * Shared helpers merge XML message lists, clone window groups and finish loading them, and attach
 * per-section drawings to room lines.
 */
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Constants;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using DorroTo.RenderControl.Primes;
using WeltaRia.Data;
using System;
using System.Collections.Generic;
using System.Globalization;

namespace WeltaRia.BusinessLogic
{
    public partial class Convertor
    {
        #region CenterPoint Methods
         
        /// <summary>
        /// Converts WindowGroup to a LIM for editing a LineItem object for CenterPoint
        /// </summary>
        /// <param name="oldLIM"></param>
        /// <param name="windowGroup"></param>
        /// <returns></returns>
        public clsLineItemMaster ConvertWGToLIMForEditLine(clsLineItemMaster oldLIM, AWindowGroup windowGroup, ConfigurationStatus stainedGlassStatus, clsApplicationConfiguration centerPointAppConfig, bool keepOverRidePricing, bool keepOverriddenCustomerPricing, ConfiguratorVersionInfo versionInfo, Action<clsLineItemMaster> showSpecialOrderForm, string specialOrderDescriptionFormat, int nextMinorLineNumber, InitialConfigurationMethods updatedConfigurationMethod, Action<clsLineItemMaster> displayWarrantyInfo)
        {
            // On the edit path groupings are always generated, and false fills the argument slot
            // where the update path passes skipAttributeProcessing, so that step is not skipped
            // here.
            bool generateGroupings = true;
            bool forBOMGeneration = false;

            // The BOM XML is built from the window group before conversion, and only when the
            // application configuration asks for client-side generation.
            if (centerPointAppConfig.GenerateBOMOnClientMachine)
            {
                GenerateBOMXml(windowGroup);
            }

            // No background worker is passed, and price locking is off for the conversion itself.
            // Price locking from the configuration is applied later, in SyncLineItemMaster.
            clsLineItemMaster lim = ConvertWGToLIM(windowGroup, versionInfo.ConfiguratorID, oldLIM, keepOverRidePricing, false, keepOverriddenCustomerPricing, generateGroupings, forBOMGeneration, null, false, nextMinorLineNumber, centerPointAppConfig.GenerateLeadTimesLocally);

            SetLineConfiguratorAndVersion(lim, versionInfo);

            // In a stained-glass-only run, the first line item takes the caller's status. This
            // expects the converted master to hold at least one line item.
            if (windowGroup.ParadigmPlusAppConfig.RunStainedGlassOnly)
            {
                ((clsLineItem)lim.LineItems[0]).ConfigurationStatus = stainedGlassStatus;
            }
            lim.InitialConfigurationMethod = updatedConfigurationMethod;

            // The warranty callback is optional and sees the converted line before it is synced
            // with the old one.
            if (displayWarrantyInfo != null)
            {
                displayWarrantyInfo(lim);
            }

            // Editing never syncs the special-order BOM, never copies the master and never keeps
            // line numbers on copy. Price locking comes only from the configuration's
            // PriceLockingLocksAllPrices.
            SyncLineItemMaster(oldLIM, lim, false, windowGroup.Quantity, false, centerPointAppConfig.PriceLockingLocksAllPrices, false, keepOverRidePricing, keepOverriddenCustomerPricing, windowGroup.ParadigmPlusAppConfig, nextMinorLineNumber, false, windowGroup.Quote, specialOrderDescriptionFormat, windowGroup.WebContext);

            // The special-order BOM is generated after the sync, so it is built on the final line.
            if (HasSpecialOrderUnit(lim, windowGroup.ParadigmPlusAppConfig))
            {
                GenerateSpecialBOM(lim, windowGroup);
            }

            // A soft stop is set when all of these hold: the line carries a stacked assessment
            // configuration, that assessment belongs to a brand other than the current one, and
            // the group has exactly one window set.
            if (lim.TouchQuote != null && lim.TouchQuote.HasAssessmentStackedUnitConfiguration() && windowGroup.DataAccess.CurrentBrandID != lim.TouchQuote.AssessmentBrandID && windowGroup.WindowSets.Count == 1)
            {
                lim.StopType = StopTypeEnum.Soft;
            }

            // The special-order form comes last, after the special BOM exists. It is shown only
            // when a callback is supplied.
            if (HasSpecialOrderUnit(lim, windowGroup.ParadigmPlusAppConfig) && showSpecialOrderForm != null)
            {
                showSpecialOrderForm(lim);
            }

            return lim;
        }

        /// <summary>
        /// Converts WindowGroup to a LIM for updating a LineItem object for CenterPoint
        /// </summary>
        /// <param name="oldLIM"></param>
        /// <param name="windowGroup"></param>
        /// <param name="priceLockingFlag"></param>
        /// <param name="generateGroupings"></param>
        /// <param name="syncSpecialOrderBOM"></param>
        /// <param name="copyLM"></param>
        /// <returns></returns>
        public clsLineItemMaster ConvertWGToLIMForExistingLine(clsLineItemMaster oldLIM, AWindowGroup windowGroup, bool priceLockingFlag, bool generateGroupings, bool syncSpecialOrderBOM, bool generateSpecialBOM, bool copyLM, bool combinedUpdateAndChangeForAlternate, bool generateBOMForClientMachine, clsApplicationConfiguration centerPointAppConfig, bool keepOverRidePricing, bool keepOverriddenCustomerPricing, ConfiguratorVersionInfo versionInfo, string specialOrderDescriptionFormat, int nextMinorLineNumber, InitialConfigurationMethods updatedConfigurationMethod, bool keepLineNumbersOnCopy, MultiBrandDataAccess allDataAccess, bool forBOMGeneration, AWindowGroup assessment, bool primaryWindowGroupIsAssessment, bool updateAssessmentBasedOnConfiguration, NumericDisplayParameters displayParameters)
        {
            // Client-side BOM XML needs both the caller's flag and the configuration setting;
            // either one being false skips it.
            if (generateBOMForClientMachine && centerPointAppConfig.GenerateBOMOnClientMachine)
            {
                GenerateBOMXml(windowGroup);
            }

            // Attribute processing is skipped only for BOM generation when the configuration says
            // so. For example, forBOMGeneration true with
            // SkipFinalizationPKScriptsAfterGenerateBOM false gives false.
            bool skipAttributeProcessing = forBOMGeneration && windowGroup.ParadigmPlusAppConfig.SkipFinalizationPKScriptsAfterGenerateBOM;

            clsLineItemMaster lim = ConvertWGToLIM(windowGroup, versionInfo.ConfiguratorID, oldLIM, keepOverRidePricing, priceLockingFlag,
                                                keepOverriddenCustomerPricing, generateGroupings, skipAttributeProcessing, null, false, nextMinorLineNumber, centerPointAppConfig.GenerateLeadTimesLocally);

            SetLineConfiguratorAndVersion(lim, versionInfo);
            lim.InitialConfigurationMethod = updatedConfigurationMethod;

            // Prices auto-sync when either the caller locks prices or the configuration locks all
            // prices.
            bool autoSyncAllPrices = (priceLockingFlag || centerPointAppConfig.PriceLockingLocksAllPrices);

            SyncLineItemMaster(oldLIM, lim, syncSpecialOrderBOM, windowGroup.Quantity, copyLM, autoSyncAllPrices, combinedUpdateAndChangeForAlternate, keepOverRidePricing, keepOverriddenCustomerPricing, windowGroup.ParadigmPlusAppConfig, nextMinorLineNumber, keepLineNumbersOnCopy, windowGroup.Quote, specialOrderDescriptionFormat, windowGroup.WebContext);

            // This is the same soft-stop rule as the edit path: a stacked assessment from another
            // brand on a single-window-set group.
            if (lim.TouchQuote != null && lim.TouchQuote.HasAssessmentStackedUnitConfiguration() && windowGroup.DataAccess.CurrentBrandID != lim.TouchQuote.AssessmentBrandID && windowGroup.WindowSets.Count == 1)
            {
                lim.StopType = StopTypeEnum.Soft;
            }

            if (generateSpecialBOM && HasSpecialOrderUnit(lim, windowGroup.ParadigmPlusAppConfig))
            {
                GenerateSpecialBOM(lim, windowGroup);
            }

            // There are three outcomes. An assessment group marks the line as an assessment and
            // clears its mismatches. A normal configuration saves the assessment and the grid. BOM
            // generation skips both.
            if (primaryWindowGroupIsAssessment)
            {
                lim.SetAsAssessmentLine();
                lim.TouchQuote.AssessmentMismatches = null;
            }
            else if (!forBOMGeneration)
            {
                // The assessment is rebuilt from the old line only when none was passed in, the
                // old line holds one made by this same configurator, and brand lookups were
                // supplied.
                if (assessment == null && oldLIM.TouchQuote.HasAssessmentUnitConfiguration() && versionInfo.ConfiguratorID == oldLIM.TouchQuote.AssessmentConfiguratorID && allDataAccess != null)
                {
                    IAppDataAccess assessmentDA;
                    // If the assessment brand is not in the lookup, assessment stays null and
                    // SaveAssessmentToConfiguredLine handles the null case.
                    if (allDataAccess.All.TryGetValue(oldLIM.TouchQuote.AssessmentBrandID, out assessmentDA))
                    {
                        // The brand configuration file is loaded before the old line is converted
                        // with that brand's data access.
                        assessmentDA.LoadBrandConfigurationFile();
                        // The conversion loads only the assessment, reuses the configured group's
                        // screens flag and context, and sets UpdateTheWorld, the flag
                        // AfterConvertToWG reads to finish loading the group.
                        var params2 = new ConvertLIMToWGParams();
                        params2.LoadAssessmentConfiguration = TQWinAssessmentTypes.AssessmentOnly;
                        params2.DataAccess = assessmentDA;
                        params2.ScreensRequired = windowGroup.ScreensRequired;
                        params2.Context = windowGroup.Context;
                        params2.UpdateTheWorld = true;
                        assessment = ConvertLIMToWG(oldLIM, params2);
                    }
                }
                // The assessment is saved before the grid is built from the configured group.
                SaveAssessmentToConfiguredLine(lim, assessment, versionInfo, windowGroup, updateAssessmentBasedOnConfiguration);

                SaveTouchQuoteGridToConfiguredLine(lim, windowGroup, displayParameters);
            }

            return lim;
        }

        /// <summary>
        /// Converts WindowGroup to a LIM for pricing only in CenterPoint.
        /// </summary>
        /// <param name="windowGroup"></param>
        /// <param name="worker"></param>
        /// <returns></returns>
        public clsLineItemMaster ConvertWGToLIMForPrice(AWindowGroup windowGroup, System.ComponentModel.BackgroundWorker worker)
        {
            //we don't care about any of the pricing info for just pricing, so we just send in some defaults
            return ConvertWGToLIM(windowGroup, Guid.Empty, null, false, false, false, true, false, worker, true, 1, false);
        }

        /// <summary>
        /// Converts Room to a LIM for new LineItem in CenterPoint
        /// </summary>
        /// <param name="shellLIM"></param>
        /// <param name="room"></param>
        /// <returns></returns>
        public clsLineItemMaster ConvertRoomToLIMForNewLine(clsLineItemMaster shellLIM, ARoom room, bool keepOverRidePricing, bool keepOverriddenCustomerPricing, ConfiguratorVersionInfo versionInfo, int nextMinorLineNumber, bool generateGroupings, clsApplicationConfiguration centerPointAppConfig)
        {
            // The shell line takes the place of the old line, and there is no SyncLineItemMaster
            // call afterwards. Quantity and minor line numbers are therefore applied directly
            // below.
            clsLineItemMaster lim = ConvertRoomToLIM(room, versionInfo.ConfiguratorID, shellLIM, keepOverRidePricing, false, keepOverriddenCustomerPricing, generateGroupings, false, nextMinorLineNumber, centerPointAppConfig.GenerateLeadTimesLocally);
            SetLineConfiguratorAndVersion(lim, versionInfo);

            // Each line item receives the master's quantity.
            foreach (clsLineItem aNFLI in lim.LineItems)
            {
                ApplyQuantity(aNFLI, lim.Quantity);
            }

            // Minor numbers are assigned after quantities, using nextMinorLineNumber.
            AssignMinorLineNumbers(lim, nextMinorLineNumber);

            return lim;
        }

        /// <summary>
        /// Converts Room to a LIM for updating LineItem in CenterPoint
        /// </summary>
        /// <param name="oldLIM"></param>
        /// <param name="room"></param>
        /// <returns></returns>
        public clsLineItemMaster ConvertRoomToLIMForExistingLine(clsLineItemMaster oldLIM, ARoom room, bool generateGroupings, bool generateSpecialBOM, bool combinedUpdateAndChangeForAlternate, clsApplicationConfiguration centerPointAppConfig, bool keepOverRidePricing, bool keepOverriddenCustomerPricing, ConfiguratorVersionInfo versionInfo, string specialOrderDescriptionFormat, int nextMinorLineNumber, bool keepLineNumbersOnCopy, bool forBOMGeneration)
        {
            // This is the same rule as the window-group update: skip attribute processing only
            // when generating for BOM and the configuration asks for it.
            bool skipAttributeProcessing = forBOMGeneration && room.ParadigmPlusAppConfig.SkipFinalizationPKScriptsAfterGenerateBOM;

            // Price locking is not applied during a room conversion; it is handled by the sync
            // below.
            clsLineItemMaster lim = ConvertRoomToLIM(room, versionInfo.ConfiguratorID, oldLIM, keepOverRidePricing, false, keepOverriddenCustomerPricing, generateGroupings,
                                                  skipAttributeProcessing, nextMinorLineNumber, centerPointAppConfig.GenerateLeadTimesLocally);

            SetLineConfiguratorAndVersion(lim, versionInfo);

            // Unlike the window-group paths, the web context comes from the room's data access.
            // Price locking comes only from the configuration.
            SyncLineItemMaster(oldLIM, lim, false, room.Quantity, false, centerPointAppConfig.PriceLockingLocksAllPrices, combinedUpdateAndChangeForAlternate, keepOverRidePricing, keepOverriddenCustomerPricing, room.ParadigmPlusAppConfig, nextMinorLineNumber, keepLineNumbersOnCopy, room.Quote, specialOrderDescriptionFormat, room.DataAccess.WebContext);

            // The special BOM is generated once per wall, each time into the same master.
            if (generateSpecialBOM && HasSpecialOrderUnit(lim, room.ParadigmPlusAppConfig))
            {
                foreach (AWindowGroup aWG in room.Walls)
                {
                    GenerateSpecialBOM(lim, aWG);
                }
            }
            return lim;
        }

        /// <summary>
        /// Saves question, answer and nomenclature names from a TQ unit onto a line item.
        /// </summary>
        /// <param name="configuredLine"></param>
        /// <param name="configuration"></param>
        /// <param name="displayParms"></param>
        public void SaveTouchQuoteGridToConfiguredLine(clsLineItemMaster configuredLine, AWindowGroup configuration, NumericDisplayParameters displayParms)
        {
            // The nomenclature list configuration does not generate its own grid.
            if (configuration == null || configuration.DataAccess.IsNomenclatureBrand || configuredLine.TouchQuote == null || configuredLine.TouchQuote.ProductId < 1)
            {
                // With no configuration, a nomenclature brand, no TouchQuote or a ProductId below
                // 1, the grid is cleared by passing null steps to the overload. That overload
                // writes to TouchQuote, so it is called only when TouchQuote exists.
                if (configuredLine.TouchQuote != null)
                {
                    SaveTouchQuoteGridToConfiguredLine(configuredLine, configuration, null, null);
                }
                return;
            }

            // The IDs of every window set and window, plus a flat window list, are gathered across
            // all window sets in order.
            List<Guid> windowRecordIds = new List<Guid>();
            WindowList windows = new WindowList();
            List<Guid> windowsetRecordIds = new List<Guid>();
            foreach (AWindowset wset in configuration.WindowSets)
            {
                windowsetRecordIds.Add(wset.ID);
                foreach (AWindow window in wset.Windows)
                {
                    windowRecordIds.Add(window.ID);
                    windows.Add(window);
                }
            }
            Dictionary<AWindowset, VisualIndicator> windowSetVisualIndicatorLookup;
            Dictionary<AWindow, VisualIndicator> windowVisualIndicatorLookup;
            Dictionary<Guid, VisualIndicator> dimensionVisualIndicatorLookup;
            // Visual indicators are computed from the windows with empty mull lists. The window
            // and dimension lookups feed the Q&A parameters below.
            BusinessLogicQandA.DetermineVisualIndicators(out dimensionVisualIndicatorLookup, out windowVisualIndicatorLookup, out windowSetVisualIndicatorLookup, windows, new MullList(), new MullList());

            // The Q&A parameters use the gathered IDs, the indicator lookups, the display
            // parameters and the application user, with empty collections for preferences and
            // mappings.
            var generateParams = new GenerateDecModeQandAParams(windowRecordIds, windows, configuration,
                new Dictionary<string, clsPreferences>(), new Dictionary<string, clsPreferences>(),
                new Dictionary<int, Guid>(), true, windowsetRecordIds, new Dictionary<Guid, Dictionary<int, Guid>>(), displayParms, new Dictionary<Guid, Dictionary<Guid, Guid>>(),

                new List<Guid>(), windowVisualIndicatorLookup, dimensionVisualIndicatorLookup,

                new MullList(), new MullList(), new Dictionary<int, Guid>(), new Dictionary<int, Guid>(),
                -1, new Dictionary<Guid, Dictionary<Guid, Guid>>(), new Dictionary<Guid, Dictionary<Guid, Guid>>(),

                m_oConfigApp.User, false, false, false, false, false, false);
            // The available steps come from the line's product ID. A null result means the product
            // has no step set.
            AvailableStepSetInformation availableStep = BusinessLogicDEC.GetStepsForConfiguration(configuration, null, configuredLine.TouchQuote.ProductId);

              // The Q&A is generated only when steps exist, then filtered to the active steps
              // before the grid is written.
              if (availableStep != null)
            {
                List<QuestionSectionInformation> allSections = BusinessLogicQandA.GenerateDECModeQandA(generateParams);
                StepSetInformation activeSteps = StepHelper.GetActiveStepsFromQandA(allSections, availableStep, true, null);
                SaveTouchQuoteGridToConfiguredLine(configuredLine, configuration, activeSteps, allSections);
            }
            else
            {
                // With no step set, the grid is cleared the same way as in the early return.
                SaveTouchQuoteGridToConfiguredLine(configuredLine, configuration, null, null);
            }
        }

        /// <summary>
        /// Saves question, answer and nomenclature names from a TQ unit onto a line item.
        /// </summary>
        /// <param name="configuredLine"></param>
        /// <param name="configuration"></param>
        /// <param name="activeSteps"></param>
        /// <param name="AllSections"></param>
        public void SaveTouchQuoteGridToConfiguredLine(clsLineItemMaster configuredLine, AWindowGroup configuration, StepSetInformation activeSteps, List<QuestionSectionInformation> AllSections)
        {
            // The nomenclature list configuration does not generate its own grid.
            if (configuration == null || configuration.DataAccess.IsNomenclatureBrand || activeSteps == null)
            {
                // A null grid means no grid. This writes to TouchQuote without a null check, so
                // callers must ensure TouchQuote exists.
                configuredLine.TouchQuote.AssessmentGrid = null;
            }
            else
            {
                // Any previous grid is replaced outright, never merged.
                configuredLine.TouchQuote.AssessmentGrid = new AssessmentGrid();
                // The product selection header always comes first and uses step ID 0.
                AssessmentGridHeader prodSelHeader = new AssessmentGridHeader(configuration.ParadigmPlusAppConfig.ProductSelectionHeaderName, 0);
                // One window set shows its own name; two or more show "Combo".
                if (configuration.WindowSets.Count == 1)
                {
                    prodSelHeader.Entries.Add(new AssessmentGridEntry(TouchQuoteConstants.Product_Selection_Guid, "Product", configuration.WindowSets[0].Name));
                }
                else
                {
                    prodSelHeader.Entries.Add(new AssessmentGridEntry(TouchQuoteConstants.Product_Selection_Guid, "Product", "Combo"));
                }
                configuredLine.TouchQuote.AssessmentGrid.Headers.Add(prodSelHeader);
                

                // Steps keep their order, and a step with ID 0 is skipped, which leaves 0 only on
                // the product selection header.
                foreach (StepInformation step in activeSteps.Steps)
                {
                    if (step.ID != 0)
                    {
                        AssessmentGridHeader stepHeader = new AssessmentGridHeader(step.DisplayName, step.ID);

                        foreach (QuestionInformation question in step.Questions)
                        {
                            // Each question becomes an entry of record ID, question text and
                            // answer. The configuration chooses whether the answer display string
                            // is used.
                            stepHeader.Entries.Add(new AssessmentGridEntry(question.GetQuestionRecordGuidID(), question.QuestionText, question.GetTouchQuoteAnswerDisplayString(configuration.ParadigmPlusAppConfig.UseAnswerStringForTouchQuoteDisplay)));
                        }
                        configuredLine.TouchQuote.AssessmentGrid.Headers.Add(stepHeader);
                    }
                }
            }
        }

        /// <summary>
        /// Folds every wall's stop type into the stricter of the two, starting from Off. A room
        /// with no walls returns Off.
        /// </summary>
        private ZALDETIA.CommonLibrary.StopTypeEnum GetStopType(ARoom oRoom)
        {
            StopTypeEnum stopType = StopTypeEnum.Off;
            foreach (AWindowGroup oWG in oRoom.Walls)
            {
                stopType = CommonFunctions.GetStricterStopType(stopType, oWG.GetStopType());
                if (stopType == StopTypeEnum.Soft)
                {
                    //Stop here because this will be the stricter allowing the window group to be added
                    break;
                }
            }
            return stopType;
        }

        /// <summary>
        /// Adds drawings for each extra drawing section. Room-level sections go onto the master,
        /// and each wall's sections go onto the line item of each of its mull window groups. The
        /// primary section's primes are then promoted to the owning item's main drawing.
        /// </summary>
        private void GenerateAdditionalRoomDrawings(ARoom oRoom, clsLineItemMaster oLIM, Dictionary<Guid, MullWindowGroupList> oMWGLLookup)
        {
            DrawingSectionList aDSL;
            clsLineItem aNFLI;
            LineItemDrawing aLID;
            DrawingSection aPrimaryDS;

            //Do line drawings first
            aDSL = GetAndValidateAdditionalDrawingsToSave(null, oRoom);
            // Room-level drawings, taken with a null wall, are saved on the master itself.
            if (aDSL != null && aDSL.Count > 0)
            {
                string strPrimes;
                int iCheck;
                // The primary is the section flagged primary on the line, or else section zero.
                aPrimaryDS = aDSL.FindPrimaryOnLine();
                if (aPrimaryDS == null) aPrimaryDS = aDSL.FindZero();

                foreach (DrawingSection aDS in aDSL)
                {
                    aLID = new LineItemDrawing();
                    aLID.Name = aDS.DisplayName;
                    aLID.DrawingSection = aDS.DrawMeNumber;
                    aLID.Primary = (aDS == aPrimaryDS);
                    aLID.Windows = aDS.WindowDisplayString;
                    // Section 0 reuses the master's already-computed primes and hash. Any other
                    // section is drawn from the room's prime containers, serialized, and hashed
                    // with the room's hash type and the quote's hash version, and the check digit
                    // comes back through iCheck.
                    if (aDS.DrawMeNumber == 0)
                    {
                        aLID.SerializedDrawingPrimes = oLIM.SerializedDrawingPrimes;
                        aLID.UnitDrawingHashCheckDigit = oLIM.UnitDrawingHashCheckDigit;
                        aLID.UnitDrawingHashCode = oLIM.UnitDrawingHashCode;
                    }
                    else
                    {
                        strPrimes = PrimeConverter.ConvertPrimeToString(oRoom.GetPrimeContainers(aDS, true));
                        aLID.SerializedDrawingPrimes = PrimeConverter.ConvertStringToMemoryStream(strPrimes);
                        aLID.UnitDrawingHashCode = DrawingHashing.GetHashCodeForDrawing(strPrimes, out iCheck, GetDrawingHashType(oRoom.ParadigmPlusAppConfig), clsQuotation.GetQuoteHashTypeVersion(oRoom.GetQuote()));
                        aLID.UnitDrawingHashCheckDigit = iCheck;
                    }
                    oLIM.AdditionalDrawings.Add(aLID);
                }
                //In case we skipped the primary, we're going to move it on top
                foreach (LineItemDrawing aLIDComp in oLIM.AdditionalDrawings)
                {
                    if (aLIDComp.Primary)
                    {
                        if (aLIDComp.DrawingSection == 0) break; //We don't need it, these primes are already saved as the primary one
                        // Only the first primary drawing found is copied onto the master's main
                        // primes, hash code and check digit.
                        oLIM.SerializedDrawingPrimes = aLIDComp.SerializedDrawingPrimes;
                        oLIM.UnitDrawingHashCheckDigit = aLIDComp.UnitDrawingHashCheckDigit;
                        oLIM.UnitDrawingHashCode = aLIDComp.UnitDrawingHashCode;
                        break;
                    }
                }
            }

            //Next, copy the LineItemList so we can run FindLineByName on it for better performance
            LineItemList aNFLIL = new LineItemList(oLIM.LineItems);

            // Each wall's ID must be a key in oMWGLLookup, because the indexer below throws on a
            // missing key.
            foreach (AWindowGroup oWG in oRoom.Walls)
            {
                aDSL = GetAndValidateAdditionalDrawingsToSave(oWG, null);
                if (aDSL != null && aDSL.Count > 0)
                {
                    string strPrimes;
                    int iCheck;
                    aPrimaryDS = aDSL.FindPrimaryOnLine();
                    if (aPrimaryDS == null) aPrimaryDS = aDSL.FindZero();
                    foreach (AMullWindowGroup aMWG in oMWGLLookup[oWG.ID])
                    {
                        // Mull window groups with no matching line item are skipped, and their
                        // drawings are not saved.
                        aNFLI = FindLineByID(aNFLIL, aMWG.ID);
                        if (aNFLI != null)
                        {
                            foreach (DrawingSection aDS in aDSL)
                            {
                                aLID = new LineItemDrawing();
                                aLID.Name = aDS.DisplayName;
                                aLID.DrawingSection = aDS.DrawMeNumber;
                                aLID.Primary = (aDS == aPrimaryDS);
                                aLID.Windows = aDS.WindowDisplayString;
                                // This is the same section-0 rule as above, but it reuses the line
                                // item's own primes.
                                if (aLID.DrawingSection == 0)
                                {
                                    aLID.SerializedDrawingPrimes = aNFLI.SerializedDrawingPrimes;
                                    aLID.UnitDrawingHashCheckDigit = aNFLI.UnitDrawingHashCheckDigit;
                                    aLID.UnitDrawingHashCode = aNFLI.UnitDrawingHashCode;
                                }
                                else
                                {
                                    // The wall is drawn for this section before its prime
                                    // containers are read.
                                    oWG.DrawMe(aDS);
                                    strPrimes = PrimeConverter.ConvertPrimeToString(aMWG.GetPrimeContainers(aDS));
                                    aLID.SerializedDrawingPrimes = PrimeConverter.ConvertStringToMemoryStream(strPrimes);
                                    aLID.UnitDrawingHashCode = DrawingHashing.GetHashCodeForDrawing(strPrimes, out iCheck, GetDrawingHashType(oRoom.ParadigmPlusAppConfig), clsQuotation.GetQuoteHashTypeVersion(oRoom.GetQuote()));
                                    aLID.UnitDrawingHashCheckDigit = iCheck;
                                }
                                aNFLI.AdditionalDrawings.Add(aLID);
                            }
                            //In case we skipped the primary, we're going to move it on top
                            foreach (LineItemDrawing aLIDComp in aNFLI.AdditionalDrawings)
                            {
                                // This is the same promotion as for the master, applied per line
                                // item.
                                if (aLIDComp.Primary)
                                {
                                    if (aLIDComp.DrawingSection == 0) break; //We don't need it, these primes are already saved as the primary one
                                    aNFLI.SerializedDrawingPrimes = aLIDComp.SerializedDrawingPrimes;
                                    aNFLI.UnitDrawingHashCheckDigit = aLIDComp.UnitDrawingHashCheckDigit;
                                    aNFLI.UnitDrawingHashCode = aLIDComp.UnitDrawingHashCode;
                                    break;
                                }
                            }

                        }
                    }
                }
            }
        }
        #endregion

        #region Shared methods
        /// <summary>
        /// When either string is null or empty, the other is returned unchanged; when both are,
        /// messages1 comes back. Otherwise every child node of the second root is deep-imported
        /// under the first root. For example, "&lt;m&gt;&lt;a/&gt;&lt;/m&gt;" and
        /// "&lt;m&gt;&lt;b/&gt;&lt;/m&gt;" give "&lt;m&gt;&lt;a/&gt;&lt;b/&gt;&lt;/m&gt;".
        /// Malformed input throws from LoadXml.
        /// </summary>
        public static string MergeMessagesXML(string messages1, string messages2)
        {
            if (string.IsNullOrEmpty(messages2)) return messages1;
            if (string.IsNullOrEmpty(messages1)) return messages2;

            System.Xml.XmlDocument message1Doc = new System.Xml.XmlDocument();
            // A null XmlResolver stops the document from resolving external resources while
            // loading.
            message1Doc.XmlResolver = null;
            message1Doc.LoadXml(messages1);
            System.Xml.XmlDocument message2Doc = new System.Xml.XmlDocument();
            message2Doc.XmlResolver = null;
            message2Doc.LoadXml(messages2);

            foreach (System.Xml.XmlNode element in message2Doc.DocumentElement.ChildNodes)
            {
                message1Doc.DocumentElement.AppendChild(message1Doc.ImportNode(element, true));
            }
            return message1Doc.OuterXml;
        }



        /// <summary>
        /// Clones a window group against the given data access and then finishes loading the clone.
        /// </summary>
        public static AWindowGroup CreateWindowGroupClone(AWindowGroup original, IDataAccess dataAccess, bool lookAtWrapUnitSeparately = false, bool wasLookingAtWrapUnitSeparately = false)
        {
            AWindowGroup newWG;

            // When the caller was already looking at the wrap unit separately, the clone is taken
            // without recalculating.
            if (wasLookingAtWrapUnitSeparately)
            {
                //Windows are already created, so make a clone
                newWG = original.Clone(0, dataAccess);
            }
            else
            {
                // The original's mull window groups are recalculated for the clone and
                // recalculated again with false afterwards, so the clone is taken between the two
                // calls.
                original.CalcMullWindowGroups();
                //Windows are already created, so make a clone
                newWG = original.Clone(0, dataAccess);
                original.CalcMullWindowGroups(false);
            }

            // The wrap-unit flag given for the new view is the one used to finish loading the
            // clone.
            FinishLoadingWindowGroup(newWG, lookAtWrapUnitSeparately);

            return newWG;

        }

        /// <summary>
        /// Builds the clone from a snapshot instead: a standard window group from the data access
        /// gets the snapshot applied and is then finished loading.
        /// </summary>
        public static AWindowGroup CreateWindowGroupClone(WindowGroupCloneSnapshot snapshot, IAppDataAccess dataAccess, bool lookAtWrapUnitSeparately)
        {
            AWindowGroup newWG = (AWindowGroup)dataAccess.GetWindowGroupStandardObject();
            newWG.ApplySnapshotForClone(snapshot);

            FinishLoadingWindowGroup(newWG, lookAtWrapUnitSeparately);

            return newWG;
        }

        private static void AfterConvertToWG(AWindowGroup windowGroup, ConvertLIMToWGParams convertParams)
        {
            // ID reset uses the tracked top-level mull window group IDs and their replacements
            // from the parameters.
            if (convertParams.ResetIDs)
            {
                windowGroup.ResetIDs(convertParams.TopLevelMullWindowGroupIDsToTrack, convertParams.NewTopLevelMullWindowGroupIDs);
            }
            if (convertParams.UpdateTheWorld)
            {
                //We want empty window groups to show up even if they're default configurations to show the zero width/height and the ?
                if (!(windowGroup.ParadigmPlusAppConfig.EmptyWindowGroupsAreCustomProcess && WindowGroup.IsWindowGroupEmpty(windowGroup)))
                {
                    // For example, a quote with XMLEDIImport set passes false, and any other quote
                    // or no quote passes true.
                    bool updateCurveDimsFromCurvature = true;
                    if (windowGroup.Quote != null && windowGroup.Quote.XMLEDIImport) updateCurveDimsFromCurvature = false;
                    FinishLoadingWindowGroup(windowGroup, updateCurveDimsFromCurvature);
                }
            }
        }

        /// <summary>
        /// Finishes loading the window group so that it's in a loaded state for attributes
        /// </summary>
        /// <param name="windowGroup"></param>
        /// <param name="lookAtWrapUnitSeparately"></param>
        private static void FinishLoadingWindowGroup(AWindowGroup windowGroup, bool lookAtWrapUnitSeparately)
        {
            // Pre-edit processing must run before RunUpdateTheWorld on the same group.
            BusinessLogicDEC.PerformPreEditProcessing(windowGroup, false, lookAtWrapUnitSeparately);

            BusinessLogicQandA.RunUpdateTheWorld(windowGroup, lookAtWrapUnitSeparately, false, false, true);
        }

        /// <summary>
        /// Stores the assessment on the configured line with its mismatch list. With no assessment,
        /// the line either records an association mismatch or drops its assessment configuration.
        /// Otherwise mismatches are determined, IDs are aligned to the line's items, and a
        /// serialized assessment master is copied onto the line.
        /// </summary>
        public void SaveAssessmentToConfiguredLine(clsLineItemMaster configuredLine, AWindowGroup assessment, ConfiguratorVersionInfo versionInfo, AWindowGroup configuration, bool updateAssessmentBasedOnConfiguration)
        {
            if (assessment == null)
            {
                // A line that still holds an assessment configuration, but for which none could be
                // built, gets a single association mismatch.
                if (configuredLine.TouchQuote.HasAssessmentUnitConfiguration())
                {
                    configuredLine.TouchQuote.AssessmentMismatches = new AssessmentMismatchQuestionList();
                    configuredLine.TouchQuote.AssessmentMismatches.Add(new AssessmentMismatchQuestion(AssessmentMismatchQuestion.AssessmentMismatchTypes.AssessmentLineAssociationMismatch, Guid.Empty, null));
                }
                else
                {
                    configuredLine.TouchQuote.RemoveAssessmentUnitConfiguration();
                }
            }
            else
            {
                AssessmentMismatchQuestionList mismatchList = null;
                clsLineItemMaster assessmentLine;

                // This reverse mapping runs only for lines with no product. It fails with a
                // configuration mismatch when the WSID or nomenclature version is not positive,
                // the assessment has no window sets, or its first window set's WSID differs. For
                // example, an nWSID of 0 yields a mismatch.
                if (updateAssessmentBasedOnConfiguration && configuredLine.TouchQuote.ProductId < 1)
                {
                    int nWSID, nNomenclatureVersion;
                    BusinessLogicNomenclature.GetNomenclatureVersionAndWSIDForReverseMapping(configuration, assessment, 0, NomenclatureRoles.Assessment, out nNomenclatureVersion, out nWSID);
                    if (nWSID <= 0 || nNomenclatureVersion <= 0 || assessment.WindowSets.Count == 0 || assessment.WindowSets[0].WSID != nWSID)
                    {
                        mismatchList = new AssessmentMismatchQuestionList();
                        mismatchList.Add(new AssessmentMismatchQuestion(AssessmentMismatchQuestion.AssessmentMismatchTypes.AssessmentLineConfigurationMismatch, Guid.Empty, null));
                    }
                    else
                    {
                        Dictionary<string, string[]> unmappedInputs;
                        // On a match, the nomenclature from the configuration updates the
                        // assessment, and no mismatches are recorded.
                        BusinessLogicNomenclature.UpdateSpecificNomenclatureVersionWindowGroup(configuration, assessment, null, nWSID, nNomenclatureVersion, false, out unmappedInputs, NomenclatureRoles.Assessment);
                        mismatchList = null;
                    }

                }
                else if (configuredLine.TouchQuote.ProductId < 1)
                {
                    // Without the update flag, a line with no product gets Q&A mismatches. Lines
                    // with a product keep a null mismatch list.
                    mismatchList = BusinessLogicNomenclature.DetermineAssessmentQAndAMismatches(configuration, assessment);

                    if (assessment != null && assessment.WindowSets.Count > 0 && assessment.WindowSets[0].Dimensions.VisibleDimensions.Count > 0)
                    {
                        var firstAssessmentDimension = assessment.WindowSets[0].Dimensions.VisibleDimensions[0];
                        // Give 'em a hard stop if the assessment could not accommodate the walls and it's first dimension was non-zero
                        foreach (Limitations limitation in configuration.CalcAllLimitations(true, false, false, false))
                        {
                            // Only the first DrawingTooBig hard stop adds a mismatch, and it is
                            // tied to the assessment's first visible dimension.
                            if (limitation.IsHardStop && limitation.LimitationSource == LimitationSources.DrawingTooBig)
                            {
                                if (mismatchList == null)
                                {
                                    mismatchList = new AssessmentMismatchQuestionList(1);
                                }
                                mismatchList.Add(new AssessmentMismatchQuestion(AssessmentMismatchQuestion.AssessmentMismatchTypes.AssessmentLineDimensionMismatch, firstAssessmentDimension.DimensionID, firstAssessmentDimension.BackendName));
                                break;
                            }
                        }

                    }

                }
                


                // Mull window groups are recalculated so their IDs can be matched to line items
                // below.
                assessment.CalcMullWindowGroups();

                // Assessments don't have spanning mulls so if they did they were removed when they were converted to a window group for the editor.
                if (configuredLine.LineItems.Count > 0)
                {
                    clsLineItem assessmentDisplayLine = (clsLineItem) configuredLine.LineItems[0];
                    object[] nflis;
                    // A first item numbered 0 acts as a display line. The assessment takes its ID
                    // and its child items supply the IDs; otherwise the top-level items do.
                    if (assessmentDisplayLine.Number == 0)
                    {
                        assessment.ID = assessmentDisplayLine.LineItemID;
                        nflis = assessmentDisplayLine.LineItems.ToArray();
                    }
                    else
                    {
                        nflis = configuredLine.LineItems.ToArray();
                    }
                    // IDs pair by index up to the shorter list. For example, 3 items and 2 mull
                    // window groups set the first two.
                    for (int n = 0; n < nflis.Length && n < assessment.aMullWindowGroups.Count; n++)
                    {
                        assessment.aMullWindowGroups[n].ID = ((clsLineItem)nflis[n]).LineItemID;
                    }
                }

                assessmentLine = new clsLineItemMaster(1);
                assessmentLine.BrandID = assessment.DataAccess.CurrentBrandID;
                assessmentLine.PKCultureID = System.Globalization.CultureInfo.CurrentCulture.LCID;
                // The unit configuration is the assessment serialized with its data access PK
                // version, in the current culture.
                assessmentLine.UnitConfiguration = assessment.GetSerialization(true, assessment.DataAccess.PKVersion);

                SetLineConfiguratorAndVersion(assessmentLine, versionInfo);

                // The assessment is copied after the configurator and version are stamped, so the
                // copy carries them.
                configuredLine.CopyAssessmentFromLine(assessmentLine);

                // The mismatch list is assigned even when null, which clears any earlier
                // mismatches.
                configuredLine.TouchQuote.AssessmentMismatches = mismatchList; 

                if (assessment.ParadigmPlusAppConfig.LetPKSetCommentRoomField)
                {
                    configuredLine.Room = assessment.CommentRoomField;
                    foreach (clsLineItem li in configuredLine.LineItems)
                    {
                        // Every line item takes the first mull window group's comment room field,
                        // so this needs at least one mull window group.
                        li.SetAllRoom(assessment.aMullWindowGroups[0].CommonDLL.CommentRoomField);
                    }
                }
                
            }
        }

        
        #endregion
    }
}
