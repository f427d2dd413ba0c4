/*
 * Sets up, runs and closes out one product-configuration session as a set of stateless static
 * helpers that work on a shared ConfigurationSessionParameters object and on the caller's out and
 * ref variables. At session start, InitializeNextLIM picks the line item for the session context.
 * InitializeAssessment can then turn that line's assessment data into a window group, and
 * InitializeWindowGroup needs that group in the BuildFromAssessment context. Product selection
 * builds product trees that are narrowed by windowset restrictions and product-list selections.
 * During editing, the helpers pair limitations with questions, replay layout answers when a unit
 * is stacked, and record edits for global changes. At finish, they narrow the quote's product
 * groups, take over the line's token, log metrics and advance the minor line number.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.PerformanceData;
using ZALDETIA.CommonLibrary.ProductGroups;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.BusinessLogic.Resources;
using WeltaRia.Data;
using WeltaRia.ProgrammingPoints;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Holds no fields of its own. All session state is read from or written to the
    /// ConfigurationSessionParameters passed in, or handed back through out and ref parameters, so
    /// calls that share one parameters object see each other's changes.
    /// </summary>
    public static class ConfigurationSessionHelper
    {
        /// <summary>
        /// Returns null unless four things hold: the context is an assessment context, the line
        /// carries an assessment configuration, the assessment brand has a data access entry, and
        /// the selection does not span several windows. When they all hold, the line is converted
        /// into a window group using the brand found by AssessmentBrandID.
        /// </summary>
        public static AWindowGroup InitializeAssessment(ConfigurationSessionParameters configInfo, ConfigurationSessionContexts context, clsLineItemMaster nextLIM, SubsessionContextInformation subconfiguratorContextInformation)
        {
            AWindowGroup assessmentWindowGroup = null;

            // True only for a subconfigurator context whose line has a stacked assessment
            // configuration and whose current group holds exactly one windowset. For example,
            // SubconfiguratorForSelected over a group with two windowsets gives false here, but it
            // still counts as an assessment context on the next line.
            var isSubconfiguratorForMulledUnit = (context == ConfigurationSessionContexts.SubconfiguratorForMulledUnit || context == ConfigurationSessionContexts.SubconfiguratorForSelected)
                && nextLIM != null && nextLIM.TouchQuote != null && nextLIM.TouchQuote.HasAssessmentStackedUnitConfiguration()
                && configInfo.WindowGroup.WindowSets.Count == 1;

            // EditLine, BuildFromAssessment and SubconfiguratorForSelected always qualify.
            // SubconfiguratorForMulledUnit qualifies only through the mulled-unit test above.
            // NewLine, ChangeToSimilarProduct and SubconfiguratorForMullWindowGroup never load an
            // assessment.
            var isAssessmentContext = isSubconfiguratorForMulledUnit || context == ConfigurationSessionContexts.EditLine || context == ConfigurationSessionContexts.BuildFromAssessment || context == ConfigurationSessionContexts.SubconfiguratorForSelected;
            // A stacked assessment configuration counts only in the mulled-unit case. In every
            // other context the line needs a unit assessment configuration.
            var hasAssessmentConfiguration = nextLIM.TouchQuote.HasAssessmentUnitConfiguration() || (isSubconfiguratorForMulledUnit && nextLIM.TouchQuote.HasAssessmentStackedUnitConfiguration());
            // Checking the key here means the dictionary indexer further down cannot miss when the
            // branch is entered.
            var hasAssessmentBrand = configInfo.AllDataAccess.All.ContainsKey(nextLIM.TouchQuote.AssessmentBrandID);

            if (isAssessmentContext && hasAssessmentConfiguration && hasAssessmentBrand)
            {
                // Unit is the default kind. A selection can replace it with a windowset's
                // SourceAssessment, or the mulled case with no selection can replace it with
                // Stacked.
                var loadAssessmentConfiguration = TQWinAssessmentTypes.Unit;
                // For each selected window ID, all windowsets are scanned. The break leaves only
                // the windows loop, so every windowset holding the ID adds one to the count. The
                // first match per ID sets the kind from that windowset's SourceAssessment.
                // Selected IDs that match no window leave the kind at Unit.
                if (subconfiguratorContextInformation != null && subconfiguratorContextInformation.SelectedUnits != null && subconfiguratorContextInformation.SelectedUnits.Count > 0)
                {
                    var selectedWindowCount = 0;
                    foreach (var guid in subconfiguratorContextInformation.SelectedUnits)
                    {
                        var found = false;
                        foreach (AWindowset ws in configInfo.WindowGroup.WindowSets)
                        {
                            foreach (AWindow w in ws.Windows)
                            {
                                if (w.ID == guid)
                                {
                                    if (!found)
                                    {
                                        loadAssessmentConfiguration = ws.SourceAssessment;
                                        found = true;
                                    }
                                    selectedWindowCount++;
                                    break;
                                }
                            }
                        }
                    }

                    // Example: two selected windows give a count of 2, so the kind becomes None
                    // and the method returns null. One selected window in a windowset whose
                    // SourceAssessment is Stacked gives Stacked.
                    if (selectedWindowCount > 1)
                    {
                        loadAssessmentConfiguration = TQWinAssessmentTypes.None;
                    }
                }
                else if (isSubconfiguratorForMulledUnit)
                {
                    // With no selection recorded, a mulled-unit subconfigurator loads the stacked
                    // assessment configuration.
                    loadAssessmentConfiguration = TQWinAssessmentTypes.Stacked;
                }
                if (loadAssessmentConfiguration != TQWinAssessmentTypes.None)
                {
                    var dataAccess = configInfo.AllDataAccess.All[nextLIM.TouchQuote.AssessmentBrandID];
                    // The brand's configuration file is loaded before the converter receives this
                    // data access.
                    dataAccess.LoadBrandConfigurationFile();
                    var convertor = new Convertor(configInfo.NoClientStockUnits, configInfo.ConfiguratorAppObject, true);

                    // The conversion runs in the edit context with UpdateTheWorld set.
                    // ConvertExistingLIMToWG converts with UpdateTheWorld cleared.
                    var oLPWG = new ConvertLIMToWGParams()
                    {
                        LoadAssessmentConfiguration = loadAssessmentConfiguration,
                        DataAccess = dataAccess,
                        ScreensRequired = configInfo.ScreensRequired,
                        Context = WindowGroupContexts.ConfiguratorForEditNewLine,
                        UpdateTheWorld = true
                    };
                    assessmentWindowGroup = convertor.ConvertLIMToWG(nextLIM, oLPWG);
                }
            }

            return assessmentWindowGroup;
        }

        /// <summary>
        /// All out values are reset first. A context that matches none of the branches therefore
        /// returns null, with both flags false and every out group null.
        /// </summary>
        public static AWindowGroup InitializeWindowGroup(ConfigurationSessionContexts context, ConfigurationSessionParameters configInfo,
            clsLineItemMaster nextLIM, AWindowGroup assessmentWindowGroup, out AnswerTag nomenclatureBrandIDFilterAnswer, out bool isNewLineWithStartingConfiguration,
            out bool isBuildWithoutConfiguration, out AWindowGroup originalWindowGroup, out AWindowGroup nomenclatureWindowGroup)
        {
            isNewLineWithStartingConfiguration = false;
            isBuildWithoutConfiguration = false;
            originalWindowGroup = null;
            nomenclatureBrandIDFilterAnswer = null;
            nomenclatureWindowGroup = null;

            AWindowGroup newWindowGroup = null;

            if (context == ConfigurationSessionContexts.NewLine)
            {
                // With no group supplied, a fresh group is built for the main brand. A supplied
                // group is kept as is and marked as a starting configuration.
                if (configInfo.WindowGroup == null)
                {
                    newWindowGroup = GetNewWindowGroup(configInfo, nextLIM, configInfo.MainDataAccess, context);
                }
                else
                {
                    isNewLineWithStartingConfiguration = true;
                    newWindowGroup = configInfo.WindowGroup;
                }
            }
            else if (context == ConfigurationSessionContexts.EditLine)
            {
                // The supplied group object is switched to the edit context and returned as both
                // the working and the original group. Both out values refer to the same object.
                configInfo.WindowGroup.Context = WindowGroupContexts.ConfiguratorForEditNewLine;
                newWindowGroup = configInfo.WindowGroup;
                originalWindowGroup = configInfo.WindowGroup;
            }
            else if (context == ConfigurationSessionContexts.SubconfiguratorForSelected || context == ConfigurationSessionContexts.SubconfiguratorForMulledUnit || context == ConfigurationSessionContexts.SubconfiguratorForMullWindowGroup)
            {
                // Subconfigurators work directly on the group they were given and leave its
                // context unchanged.
                newWindowGroup = configInfo.WindowGroup;
            }
            else if (context == ConfigurationSessionContexts.ChangeToSimilarProduct)
            {
                // All three groups must be present on configInfo for this context. Each one is
                // switched to the edit context before it is handed back.
                configInfo.WindowGroup.Context = WindowGroupContexts.ConfiguratorForEditNewLine;
                configInfo.ChangeProductOriginalWindowGroup.Context = WindowGroupContexts.ConfiguratorForEditNewLine;
                configInfo.ChangeProductNomenclatureWindowGroup.Context = WindowGroupContexts.ConfiguratorForEditNewLine;

                // A negative target brand ID, or an ID that the brand list cannot find, leaves the
                // nomenclature brand filter answer null.
                if (configInfo.ChangeProductTargetBrandID >= 0)
                {
                    Brand targetBrand = configInfo.ConfiguratorAppConfig.Brands.Find(configInfo.ChangeProductTargetBrandID);
                    if (targetBrand != null)
                    {
                        nomenclatureBrandIDFilterAnswer = new AnswerTag() { AnswerText = targetBrand.DisplayName, BrandID = targetBrand.BrandID };
                    }
                }

                newWindowGroup = configInfo.WindowGroup;
                originalWindowGroup = configInfo.ChangeProductOriginalWindowGroup;
                nomenclatureWindowGroup = configInfo.ChangeProductNomenclatureWindowGroup;
            }
            else if (context == ConfigurationSessionContexts.BuildFromAssessment)
            {
                // Lines whose assessment has no configuration get a fresh main-brand group. That
                // group takes the line item info of the assessment group, which
                // InitializeAssessment must have produced first, and the assessment group becomes
                // the original for comparison.
                if (nextLIM.HasAssessmentWithoutConfiguration())
                {
                    var newWG = GetNewWindowGroup(configInfo, nextLIM, configInfo.MainDataAccess, context);
                    newWG.Context = WindowGroupContexts.ConfiguratorForEditNewLine;
                    newWG.CopyLineItemInfoOnBrandChange(assessmentWindowGroup);
                    newWindowGroup = newWG;
                    originalWindowGroup = assessmentWindowGroup;
                    isBuildWithoutConfiguration = true;
                }
                else
                {
                    string copyFailureMessage;
                    // With forCopy false, no custom copy logic runs and the failure message stays
                    // null, so ignoring it here loses nothing. The converted group serves as both
                    // the working and the original group.
                    var convertedWG = ConvertExistingLIMToWG(configInfo, nextLIM, false, out copyFailureMessage);
                    convertedWG.Context = WindowGroupContexts.ConfiguratorForEditNewLine;
                    newWindowGroup = convertedWG;
                    originalWindowGroup = convertedWG;
                }
            }

            return newWindowGroup;
        }

        public static AWindowGroup GetNewWindowGroup(ConfigurationSessionParameters configInfo, clsLineItemMaster oLIM, IDataAccess brandDataAccess, ConfigurationSessionContexts context)
        {
            // Example: NewLine always uses the default quantity. EditLine with
            // DisableConfiguratorQty true does not, and with it false does.
            var useDefaultQuantity = context == ConfigurationSessionContexts.NewLine || !configInfo.ConfiguratorAppObject.DisableConfiguratorQty;
            return Convertor.GetNewWindowGroup(oLIM, brandDataAccess, configInfo.ScreensRequired, null, useDefaultQuantity);
        }

        /// <summary>
        /// Converts an existing line into a window group using the data access of the line's own
        /// brand. That brand must be present in AllDataAccess.All, or the indexer throws. With
        /// forCopy set, custom copy logic may run first, IDs are reset and the quantity may be
        /// reset.
        /// </summary>
        public static AWindowGroup ConvertExistingLIMToWG(ConfigurationSessionParameters configInfo, clsLineItemMaster line, bool forCopy, out string copyFailureMessage)
        {
            copyFailureMessage = null;

            // Custom copy logic runs only when copying and when both the programming points and
            // the application object are present. A false result only records the error message;
            // the conversion below still runs and the group is still returned.
            if (forCopy && configInfo.ProgrammingPoints != null && configInfo.CenterpointApplicationObject != null)
            {
                var oUCLIMFCParams = new ConfiguratorUpdateLineItemMasterForCopySettings(configInfo.CenterpointApplicationObject, configInfo.Quote, line)
                {
                    ErrorMessage = string.Empty,
                    KeepCustomerPrices = configInfo.KeepOverrideCustomerPricing,
                    KeepPrices = configInfo.KeepOverrideDealerPricing,
                    UseThreadedDialog = false
                };

                if (!configInfo.ProgrammingPoints.RunCustomLogicForConfiguratorUpdateLineItemMasterForCopy(oUCLIMFCParams))
                {
                    copyFailureMessage = oUCLIMFCParams.ErrorMessage;
                }
            }

            var convertor = new Convertor(configInfo.NoClientStockUnits, configInfo.ConfiguratorAppObject, true);

            // Copies convert in the add context with ResetIDs set, and edits convert in the edit
            // context. The parameter object's own ForCopy is false in both cases, and
            // UpdateTheWorld stays off.
            var oLPWG = new ConvertLIMToWGParams()
            {
                DataAccess = configInfo.AllDataAccess.All[line.BrandID],
                ScreensRequired = configInfo.ScreensRequired,
                Context = forCopy ? WindowGroupContexts.ConfiguratorForAdd : WindowGroupContexts.ConfiguratorForEditNewLine,
                ForCopy = false,
                UpdateTheWorld = false,
                ResetIDs = forCopy
            };
            var LW = convertor.ConvertLIMToWG(line, oLPWG);

            // With ResetQtyOnCopy set, a copied line starts at quantity 1 whatever quantity the
            // source line had.
            if (forCopy && configInfo.CenterpointAppConfig.ResetQtyOnCopy)
            {
                LW.Quantity = 1;
            }

            // Pre-edit processing runs on every converted group, whether it is a copy or an edit.
            BusinessLogicDEC.PerformPreEditProcessing(LW, true, false);

            return LW;
        }

        /// <summary>
        /// Picks the line item for the session. Subsession information takes precedence over the
        /// context. addNewIDs tells SetNextLIM whether to treat the line as new. Any context not
        /// handled here keeps the nextLIM passed in.
        /// </summary>
        public static clsLineItemMaster InitializeNextLIM(SubsessionContextInformation subConfigInfo, ConfigurationSessionContexts context, ConfigurationSessionParameters configInfo,
            clsLineItemMaster nextLIM, out bool wasBooked, out SpecialOrderStatus specialOrderStatus, string titlePrefix, out string title)
        {
            clsLineItemMaster newLIM = nextLIM;
            var addNewIDs = false;

            if (subConfigInfo != null)
            {
                newLIM = subConfigInfo.NextLIM;
                // A subsession counts as a new line only when the main configurator it belongs to
                // is itself in NewLine.
                addNewIDs = subConfigInfo.MainConfiguratorContext == ConfigurationSessionContexts.NewLine;
            }
            else if (context == ConfigurationSessionContexts.NewLine)
            {
                // New lines start as a copy built from BaseLIM, renumbered by
                // GetBaseNumberForNewLine, so each new line follows the numbers already produced
                // in this session.
                var newBaseLIM = new clsLineItemMaster(configInfo.BaseLIM);
                newBaseLIM.InitializeBaseNumber(GetBaseNumberForNewLine(configInfo));
                newLIM = newBaseLIM;
                addNewIDs = true;
            }
            else if (context == ConfigurationSessionContexts.EditLine || context == ConfigurationSessionContexts.ChangeToSimilarProduct)
            {
                newLIM = configInfo.EditedLIM;
                addNewIDs = false;
            }
            else if (context == ConfigurationSessionContexts.BuildFromAssessment)
            {
                // The count of finished output lines serves as the index, so each completed line
                // moves the session to the next line to build. Example: after two lines are
                // output, LinesToBuild[2] is used, which requires LinesToBuild to hold at least
                // three entries.
                newLIM = configInfo.LinesToBuild[configInfo.OutputLineItemMasters.Count];
                addNewIDs = false;
            }

            // Inside a subsession the title comes back null, because SetNextLIM builds a title
            // only for the main configurator.
            title = SetNextLIM(newLIM, addNewIDs, out wasBooked, out specialOrderStatus, subConfigInfo != null, titlePrefix);

            return newLIM;
        }

        /// <summary>
        /// Example with base number 100 and LineNumberSeed 10: no output lines gives 100. Outputs
        /// numbered 100 and 110 have a maximum of 110, which is not below 100, so the result is
        /// 120. Outputs whose highest number is 50 fall below the base, so the result is 100.
        /// </summary>
        public static int GetBaseNumberForNewLine(ConfigurationSessionParameters configInfo)
        {
            if (configInfo.OutputLineItemMasters.Count == 0)
            {
                return configInfo.BaseLIM.Number;
            }

            // Starting the maximum at 0 means output lines numbered 0 or below leave it at 0,
            // which then falls back to the base number whenever the base is positive.
            var nextLineNumber = 0;
            foreach (clsLineItemMaster l in configInfo.OutputLineItemMasters)
            {
                if (l.Number > nextLineNumber)
                {
                    nextLineNumber = l.Number;
                }
            }

            if (nextLineNumber < configInfo.BaseLIM.Number)
            {
                return configInfo.BaseLIM.Number;
            }

            return nextLineNumber + configInfo.CenterpointAppConfig.LineNumberSeed;
        }

        public static string SetNextLIM(clsLineItemMaster nextLIM, bool isNewLine, out bool wasBooked,
            out SpecialOrderStatus specialOrderStatus, bool inSubConfigurator, string titlePrefix)
        {
            var title = (string)null;

            // New lines are never booked and have no special order status. Existing lines have
            // both values read through Convertor.
            if (isNewLine)
            {
                wasBooked = false;
                specialOrderStatus = SpecialOrderStatus.None;
            }
            else
            {
                wasBooked = Convertor.LineItemWasBooked(nextLIM);
                specialOrderStatus = Convertor.GetSpecialStatus(nextLIM);
            }

            if (!inSubConfigurator)
            {
                // The title is the prefix, a " - " separator, and the display number formatted
                // through the LineItemMasterNumber resource string.
                title = titlePrefix + " - " + string.Format(Strings.LineItemMasterNumber, nextLIM.NumberForDisplay.ToString());
            }

            return title;
        }

        /// <summary>
        /// Returns a map from brand ID to the permitted windowset IDs, or null when nothing is
        /// restricted. Branches are checked in this order: BuildFromAssessment, then product-list
        /// selections, then the configured catalog, then attribute filters. The out flag is true
        /// for the first three and false for the attribute-filter path.
        /// </summary>
        public static Dictionary<int, HashSet<int>> GetRestrictToWindowSetsForTouchQuote(bool forInitialProductSelection,
            ConfigurationSessionParameters configInfo, ConfigurationSessionContexts context, AWindowGroup assessmentWindowGroup,
            bool forTouchQuoteConfiguredCatalog, int? productId, out bool ignoreBrandsWithNoPermissibleWindowSets)
        {
            Dictionary<int, HashSet<int>> restrictToWindowSets = null;

            if (context == ConfigurationSessionContexts.BuildFromAssessment)
            {
                ignoreBrandsWithNoPermissibleWindowSets = true;
                // Only the initial product selection is restricted here. Later calls in this
                // context return null but still set the ignore flag.
                if (forInitialProductSelection)
                {
                    restrictToWindowSets = ItemBusinessLogic.GetRestrictToWindowSetsPerNomenclature(configInfo.AllDataAccess, assessmentWindowGroup, true);
                }
            }
            else if (configInfo.ProductListSelections != null)
            {
                ignoreBrandsWithNoPermissibleWindowSets = true;
                restrictToWindowSets = BusinessLogicProductLists.GetAllowedWindowsets(configInfo.ProductListSelections, configInfo.AllDataAccess, true);
            }
            else if (forTouchQuoteConfiguredCatalog)
            {
                ignoreBrandsWithNoPermissibleWindowSets = true;
                if (forInitialProductSelection)
                {
                    // productId must have a value on this path, or Value throws. The calls in this
                    // file always pass false for the configured-catalog flag and so never reach
                    // this branch.
                    restrictToWindowSets = ItemBusinessLogic.GetRestrictToWindowSetsForConfiguredTouchquoteCatalog(configInfo.AllDataAccess, assessmentWindowGroup, productId.Value);
                }
            }
            else
            {
                // The initial selection filters by product type attributes together with the type
                // ID. Later selections filter by category attributes with the type ID cleared. In
                // both cases a missing or empty attribute map leaves the filter unset.
                ignoreBrandsWithNoPermissibleWindowSets = false;
                FromTouchQuoteFilterWindowsetsParameters oFTQFWSP = new FromTouchQuoteFilterWindowsetsParameters();
                Boolean filterParamsSet = false;
                if (configInfo.TouchQuoteParameters != null)
                {
                    oFTQFWSP.WBCProductCategoryID = configInfo.TouchQuoteParameters.WBCProductCategoryID;
                    if (forInitialProductSelection)
                    {
                        if (configInfo.TouchQuoteParameters.WBCProductTypeToPKAttributes != null && configInfo.TouchQuoteParameters.WBCProductTypeToPKAttributes.Count > 0)
                        {
                            oFTQFWSP.PKAttributeFilters = configInfo.TouchQuoteParameters.WBCProductTypeToPKAttributes;
                            oFTQFWSP.WBCProductTypeID = configInfo.TouchQuoteParameters.WBCProductTypeID;
                            filterParamsSet = true;
                        }
                    }
                    else
                    {
                        if (configInfo.TouchQuoteParameters.WBCProductCategoryToPKAttributes != null && configInfo.TouchQuoteParameters.WBCProductCategoryToPKAttributes.Count > 0)
                        {
                            oFTQFWSP.PKAttributeFilters = configInfo.TouchQuoteParameters.WBCProductCategoryToPKAttributes;
                            oFTQFWSP.WBCProductTypeID = null;
                            filterParamsSet = true;
                        }
                    }
                }
                // The library is queried only after a non-empty attribute map was found, and it
                // fills TargetWindowsets. A null result means no restriction. Otherwise the single
                // entry is keyed by the main data access's current brand.
                if (filterParamsSet)
                {
                    ((MIREVELLibrary)configInfo.MainDataAccess.GetLibrary()).FromTouchQuoteFilterWindowsets(oFTQFWSP);
                    if (oFTQFWSP.TargetWindowsets != null)
                    {
                        restrictToWindowSets = new Dictionary<int, HashSet<int>>();
                        restrictToWindowSets.Add(configInfo.MainDataAccess.CurrentBrandID, new HashSet<int>(oFTQFWSP.TargetWindowsets));
                    }
                }
            }

            return restrictToWindowSets;
        }

        public static void InitializeProductSelection(ConfigurationSessionParameters configInfo, ItemBusinessLogic itemBusinessLogic,
            ConfigurationSessionContexts context, AWindowGroup assessmentWindowGroup, bool quickCodesAvailable, bool disallowFavorites,
            SubsessionContextInformation subconfiguratorContextInformation, out ProductTreeInfo initialProductTreeInfo, out QuestionSectionInformation productSelectionSection)
        {
            // A product tree supplied by the subsession for stacking or mulling is reused as is.
            // The section at the end is built from whichever tree was chosen.
            if (subconfiguratorContextInformation != null && subconfiguratorContextInformation.ProductTreeForStackingOrMulling != null)
            {
                initialProductTreeInfo = subconfiguratorContextInformation.ProductTreeForStackingOrMulling;
            }
            else
            {
                var ignoreBrandsWithNoPermissibleWindowSets = false;
                var restrictToWindowSets = GetRestrictToWindowSetsForTouchQuote(true, configInfo, context, assessmentWindowGroup, false, null, out ignoreBrandsWithNoPermissibleWindowSets);
                // Quick codes are turned off whenever any windowset restriction applies, and also
                // when the caller reports none are available.
                var noQuickCodes = restrictToWindowSets != null || !quickCodesAvailable;

                // Favorites require that the caller allows them, that the application object
                // exists and that EnableMyFavorites is on. A restriction, a product list or an
                // unsupported web context then switches them off again.
                var includeMyFavorites = (!disallowFavorites && configInfo.CenterpointApplicationObject != null && configInfo.CenterpointApplicationObject.AppConfig.EnableMyFavorites);
                if (restrictToWindowSets != null)   // In this case, favorites does not work
                    includeMyFavorites = false;
                if (configInfo.UsingProductList)    // In this case, favorites does not work
                    includeMyFavorites = false;

                // Favorites stay on only in the config and api web contexts. Every other context
                // clears them.
                switch (configInfo.MainDataAccess.WebContext)
                {
                    case WebConfiguratorContext.config:
                    case WebConfiguratorContext.api:
                        break;
                    default:
                        includeMyFavorites = false;
                        break;
                }

                TreeNodeList resultsForProductTree = itemBusinessLogic.GetProductTree(configInfo.Token, false, noQuickCodes, false, restrictToWindowSets,
                    includeMyFavorites, ignoreBrandsWithNoPermissibleWindowSets, 0);

                // Unique identifiers are assigned in every context except config and api, which is
                // the opposite of the favorites rule above. MakeFullProductTree repeats the same
                // switch.
                switch (configInfo.MainDataAccess.WebContext)
                {
                    case WebConfiguratorContext.config:
                    case WebConfiguratorContext.api:
                        break;
                    default:
                        resultsForProductTree.AssignUniqueIdentifiers();
                        break;
                }

                initialProductTreeInfo = ProductTreeInfo.CreateForInitialProductSelection(resultsForProductTree, restrictToWindowSets);
            }

            productSelectionSection = BusinessLogicQandA.GetProductSelectionSection(initialProductTreeInfo.ProductTree, configInfo.AllDataAccess, configInfo.ConfiguratorAppConfig);
        }

        /// <summary>
        /// Traces: a null or locked question gives false. In the ProductSelectionForMulledUnit
        /// state, or in DEC with a restriction map, the question class decides. In DEC without a
        /// map, or in any other state, the result is false.
        /// </summary>
        public static bool ShouldSelectOnlyAnswerOnLoad(QuestionInformation question, CurrentConfiguratorState currentConfiguratorState, Dictionary<int, HashSet<int>> restrictToWindowsets)
        {
            if (question == null) return false;
            if (question.IsLocked) return false; // All questions/choices have been locked

            if (currentConfiguratorState != CurrentConfiguratorState.ProductSelectionForMulledUnit)
            {
                if (currentConfiguratorState == CurrentConfiguratorState.DEC)
                {
                    if (restrictToWindowsets == null) return false;
                }
                else
                {
                    return false;
                }
            }

            var questionClass = question.QuestionClass;
            // Only product type and product category questions can have their single answer picked
            // automatically.
            if (questionClass != QuestionClass.ProductTypeQuestion && questionClass != QuestionClass.ProductCategoryQuestion)
                return false; // only product selection questions

            return true;
        }

        public static bool IsNomenclatureBrand(ConfigurationSessionParameters configInfo, int brandID)
        {
            var brand = configInfo.ConfiguratorAppConfig.Brands.Find(brandID);
            // An unknown brand ID gives false rather than an error.
            return brand != null && brand.DefinesNomenclature;
        }

        /// <summary>
        /// Rebuilds the full tree through the ref parameter when there is no tree yet, when the
        /// product-list selection changed, or when the quote has or previously had associated
        /// product groups. Otherwise the existing tree is kept. Product-list selections are
        /// refreshed first because the restriction lookup below reads them.
        /// </summary>
        public static void MakeFullProductTree(ConfigurationSessionParameters configInfo, ItemBusinessLogic itemBusinessLogic, ConfigurationSessionContexts context,
            int selectedGuidedProductSelectionNodeID, bool forUnitConfigurator, ref ProductTreeInfo fullProductTreeInfo, ref int previousQuoteAssociatedProductGroupCount)
        {
            var needsRefresh = false;
            if (configInfo.UsingProductList)
            {
                needsRefresh = UpdateProductListSelections(configInfo);
            }

            // The previous count keeps the rebuild going for one more call after the groups
            // disappear. Example: a previous count of 3 with the quote now at 0 rebuilds and
            // records 0, and the next call keeps the tree if nothing else changed.
            if (fullProductTreeInfo == null || needsRefresh || previousQuoteAssociatedProductGroupCount > 0 || (configInfo.Quote != null && configInfo.Quote.AssociatedProductGroups != null && configInfo.Quote.AssociatedProductGroups.Count > 0))
            {
                var ignoreBrandsWithNoPermissibleWindowSets = false;
                // This call is not for initial selection and passes no assessment group, so in the
                // BuildFromAssessment context it returns null and the full tree is unrestricted.
                var restrictToWindowSets = GetRestrictToWindowSetsForTouchQuote(false, configInfo, context, null, false, null, out ignoreBrandsWithNoPermissibleWindowSets);

                var resultsForProductTree = itemBusinessLogic.GetProductTree(configInfo.Token, false, true, false, restrictToWindowSets, false, ignoreBrandsWithNoPermissibleWindowSets, selectedGuidedProductSelectionNodeID);

                switch (configInfo.MainDataAccess.WebContext)
                {
                    case WebConfiguratorContext.config:
                    case WebConfiguratorContext.api:
                        break;
                    default:
                        resultsForProductTree.AssignUniqueIdentifiers();
                        break;
                }

                // The count is stored only when the quote and its list exist, so the next call can
                // tell that groups were present before.
                if (configInfo.Quote != null && configInfo.Quote.AssociatedProductGroups != null)
                {
                    previousQuoteAssociatedProductGroupCount = configInfo.Quote.AssociatedProductGroups.Count;
                }

                // The unit-configurator tree is tied to the working group's current brand, while
                // the main configurator tree is not tied to a brand.
                if (forUnitConfigurator)
                {
                    fullProductTreeInfo = ProductTreeInfo.CreateForUnitConfiguratorDecMode(resultsForProductTree, restrictToWindowSets, configInfo.WindowGroup.DataAccess.CurrentBrandID);
                }
                else
                {
                    fullProductTreeInfo = ProductTreeInfo.CreateForMainConfiguratorDecMode(resultsForProductTree, restrictToWindowSets);
                }
            }
        }

        /// <summary>
        /// Returns whether the product tree needs rebuilding. A missing or incomplete current
        /// selection clears the stored selections and returns true only if some existed before. An
        /// unchanged tile returns false. Any other case reloads the selections and returns true if
        /// some existed before or some exist now.
        /// </summary>
        private static bool UpdateProductListSelections(ConfigurationSessionParameters configInfo)
        {
            var previousSelection = BusinessLogicProductLists.GetCurrentSelections(configInfo.WindowGroup);

            var hadProductListSelections = (configInfo.ProductListSelections != null);

            if (previousSelection == null || previousSelection.IsMissingRequiredData)
            {
                configInfo.ProductListSelections = null;
            }
            else
            {
                if (hadProductListSelections)
                {
                    // The stored tile is compared through its sub-tile for the working group's
                    // brand. A matching backend name means the selection has not changed and
                    // nothing is reloaded.
                    var subTile = configInfo.ProductListSelections.Tile.GetBrandSubTile(configInfo.WindowGroup.DataAccess.CurrentBrandID);
                    if (subTile != null && subTile.BackendName == previousSelection.ProductListTileBackendName)
                    {
                        return false;           // Nothing changed
                    }
                }

                configInfo.ProductListSelections = BusinessLogicProductLists.LoadProductListSelections(previousSelection, configInfo.AllDataAccess);
            }

            return (hadProductListSelections || configInfo.ProductListSelections != null);
        }

        /// <summary>
        /// Rebuilds the caller's list in place. Every limitation is paired with each question it
        /// came from. Conflict notifications are then paired with the question being answered, if
        /// it can be found again, and each pair is added only if it is not already present.
        /// </summary>
        public static void BuildQuestionLimitationList(List<Tuple<QuestionInformation, Limitations>> questionLimitationList,
            out QuestionInformationForReselection questionThatTriggeredConflictNotifications,
            QuestionInformationForReselection questionBeingAnswered, AWindowGroup windowGroup, 
            List<QuestionSectionInformation> questionSections, LimitationList allMessages, 
            LimitationList conflictNotificationMessages)
        {
            questionLimitationList.Clear();
            questionThatTriggeredConflictNotifications = null;

            foreach (Limitations lim in allMessages)
            {
                // A limitation whose source questions cannot be found adds no pair and so never
                // reaches the list.
                var sourceQuestions = BusinessLogicDEC.FindLimitationSourceQuestions(lim, windowGroup, questionSections);

                if (sourceQuestions != null && sourceQuestions.Count > 0)
                {
                    foreach (QuestionInformation Q in sourceQuestions)
                    {
                        questionLimitationList.Add(new Tuple<QuestionInformation, Limitations>(Q, lim));
                    }
                }
            }

            // If the question being answered cannot be found in the current sections, the out
            // question stays null and no conflict pairs are added.
            if (questionBeingAnswered != null && conflictNotificationMessages.Count != 0)
            {
                var trackQuestionThatTriggeredConflictNotifications =
                    QuestionSectionInformation.FindQuestionForReselect(questionBeingAnswered, questionSections);

                if (trackQuestionThatTriggeredConflictNotifications != null)
                {
                    questionThatTriggeredConflictNotifications = trackQuestionThatTriggeredConflictNotifications;

                    foreach (Limitations lim in conflictNotificationMessages)
                    {
                        // Add only if it does not already exist in the list
                        var found = questionLimitationList.Exists(x => x.Item1 == trackQuestionThatTriggeredConflictNotifications.SelectedQuestion && x.Item2 == lim);
                        if (!found)
                        {
                            questionLimitationList.Add(new Tuple<QuestionInformation, Limitations>(trackQuestionThatTriggeredConflictNotifications.SelectedQuestion, lim));
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Handles the pending add-unit flags on a window group. While the group is loading or
        /// cannot be drawn, nothing changes and the flags stay set for a later call. Otherwise
        /// every flag ends up cleared, and only a lone windowset that is flagged is stacked.
        /// </summary>
        public static void ProcessWindowsetAddWindow(AWindowGroup windowGroup, ConfigurationSessionParameters configInfo,
            AddFormBusinessLogic addFormBusinessLogic, NumericDisplayParameters numericDisplayParameters)
        {
            if (windowGroup.LoadingConfiguration || windowGroup.UnableToDrawMe())
            {
                return;
            }

            if (windowGroup.WindowSets.Count == 1 && windowGroup.WindowSets[0].AddWindowset.AddUnit)
            {
                var ws = windowGroup.WindowSets[0];
                BusinessLogicQandA.AttemptLayoutQuestionChangeUpdate(windowGroup, addFormBusinessLogic, configInfo.ConfiguratorAppObject, configInfo.ConfiguratorAppConfig);

                MullingSite existingSite;
                MullingSiteList hasSites;
                // Stacking happens only when an existing mulling site is found. Without one, the
                // layout update above still ran and the flag is still cleared below.
                BusinessLogicStacking.GetMullingSites(windowGroup, out hasSites, out existingSite);
                if (existingSite != null)
                {
                    // Stack with existing
                    var stackedWS = addFormBusinessLogic.RetrieveChosenWindowsetObject(ws.AddWindowset.WindowSetID, windowGroup.DataAccess.CurrentBrandID, windowGroup, false, true);
                    // A null result from retrieving the chosen windowset skips stacking and answer
                    // replay, but the add-unit flag is still cleared.
                    if (stackedWS != null)
                    {
                        // The stacked windowset is marked so the user cannot delete it.
                        stackedWS.AllowUserDelete = false;

                        // Make sure we are not tracking possible empty changes.  We do this side-by-side because
                        // we have already applied the changes during add window.  ANow we are rebuilding the whole unit.
                        if (configInfo.UserConfigurationChanges != null)
                        {
                            configInfo.UserConfigurationChanges.CancelTracking(UserConfigurationChangeWorkflows.GlobalChange);
                        }
                        // Stacking runs without the GUI, in Normal mode, with no replaced index
                        // (-1) and no copied windowset, against the single existing site.
                        PerformSideBySideStackingLogic(stackedWS, false, -1, new MullingSiteList(new[] { existingSite }), true, null,
                            BeforeStackingRulesDisplayedParameters.StackingRulesMode.Normal, addFormBusinessLogic, windowGroup, configInfo, numericDisplayParameters);

                        // Layout answers saved by the add form are matched by question name and
                        // queued in UpdateLayoutQuestionList rather than applied here. Questions
                        // that do not exist on the stacked windowset, and question types other
                        // than the four handled, are skipped.
                        foreach (clsNameValue old in ws.AddWindowset.LayoutQuestionAnswers)
                        {
                            var q = stackedWS.LayoutQuestions[old.Name];
                            if (q != null)
                            {
                                Answer answer = null;
                                switch (q.QuestionType)
                                {
                                    case QuestionTypes.TypeAnswerIntegerInput:
                                    case QuestionTypes.TypeAnswerList:
                                        answer = q.Answers[old.Value];
                                        break;
                                    case QuestionTypes.TypeAnswerDoubleInput:
                                        float f;
                                        // float.TryParse uses the current thread culture, so under
                                        // a culture whose decimal separator is a comma, "1.5"
                                        // fails and that answer is dropped.
                                        if (float.TryParse(old.Value, out f))
                                        {
                                            answer = new Answer(old.Value, true, f);
                                        }
                                        break;
                                    case QuestionTypes.TypeAnswerText:
                                        answer = new Answer(old.Value, true, old.Value);
                                        break;
                                }
                                if (answer != null)
                                {
                                    stackedWS.UpdateLayoutQuestionList.Add(new UpdateLayoutQuestion(q, answer));
                                }
                            }
                        }
                    }
                }

                // The flag is cleared after processing whether or not stacking took place.
                ws.AddWindowset.AddUnit = false;
            }
            else
            {
                // When there are several windowsets, or the only one is not flagged, every flag is
                // cleared with no stacking. For example, two windowsets that are both flagged are
                // simply reset.
                foreach (AWindowset ws in windowGroup.WindowSets)
                {
                    ws.AddWindowset.AddUnit = false;
                }
            }
        }

        /// <summary>
        /// Builds the side-by-side parameters, runs initial logic, applies the mode override, runs
        /// the before-start step when there are sites, copies layout answers, and checks for custom
        /// alignment. It ends by reporting a cancel and returning false, or by finishing and
        /// returning true.
        /// </summary>
        public static bool PerformSideBySideStackingLogic(AWindowset newWindowset, bool changeUnit, int indexOfReplacedWindowset,
            MullingSiteList mullingSites, bool skipGui, AWindowset copiedWindowset, BeforeStackingRulesDisplayedParameters.StackingRulesMode stackingRulesMode,
            AddFormBusinessLogic addFormBusinessLogic, AWindowGroup windowGroup, ConfigurationSessionParameters configInfo, NumericDisplayParameters numericDisplayParameters)
        {
            var sideBySideStackingParams = new SideBySideStackingParams(windowGroup, newWindowset, mullingSites, changeUnit)
            {
                CopiedWindowset = copiedWindowset,
                IndexOfReplacedWindowset = indexOfReplacedWindowset
            };
            addFormBusinessLogic.PerformSideBySideInitialLogic(sideBySideStackingParams);

            // Only UseExistingSettings replaces the mode set during initial logic. Normal leaves
            // that mode untouched.
            if (stackingRulesMode == BeforeStackingRulesDisplayedParameters.StackingRulesMode.UseExistingSettings)
            {
                sideBySideStackingParams.BeforeStackingRulesDisplayed.Mode = stackingRulesMode;
            }

            var notConfirmed = false;

            if (mullingSites.Count != 0)
            {
                addFormBusinessLogic.PerformBeforeSideBySideStackStart(sideBySideStackingParams);

                if (!configInfo.ConfiguratorAppConfig.HideStackingRules && !skipGui)
                {
                    throw new NotImplementedException();
                }
            }

            // Answers are copied only where the new windowset has a question with the same backend
            // name and the same type. List and integer answers are looked up by the old answer's
            // backend name, and the old AnsweredBy is kept.
            if (!notConfirmed && copiedWindowset != null)
            {
                // For Configure From Existing, Layout Questions for new Windowset come from copied Windowset
                foreach (Question oldq in copiedWindowset.LayoutQuestions)
                {
                    var newq = newWindowset.LayoutQuestions[oldq.BackendName];
                    if (newq != null && newq.QuestionType == oldq.QuestionType)
                    {
                        switch (oldq.QuestionType)
                        {
                            case QuestionTypes.TypeAnswerList:
                            case QuestionTypes.TypeAnswerIntegerInput:
                                newq.SetCurrentAnswerAndAnsweredBy(newq.Answers[oldq.CurrentAnswerBackendName], oldq.AnsweredBy);
                                break;
                            case QuestionTypes.TypeAnswerDoubleInput:
                                newq.SetCurrentFloatValueAndAnsweredBy(oldq.CurrentFloatValue, oldq.AnsweredBy);
                                break;
                            case QuestionTypes.TypeAnswerText:
                                newq.SetCurrentStringValueAndAnsweredBy(oldq.CurrentStringValue, oldq.AnsweredBy);
                                break;
                        }
                    }
                }
            }

            // The flag is reset before the check so that the finish step sees true only when
            // custom alignment ran in this call.
            sideBySideStackingParams.DidCustomAlignment = false;

            if (!notConfirmed && addFormBusinessLogic.PerformSideBySideStackCheckCustom(sideBySideStackingParams))
            {
                notConfirmed = !DoCustom(configInfo, addFormBusinessLogic, sideBySideStackingParams.BeforeStackingRulesDisplayed, numericDisplayParameters);
                sideBySideStackingParams.DidCustomAlignment = true;
            }

            // A cancel is reported to the add-form logic before returning false. The finish step
            // is then skipped, so the stack is not completed.
            if (notConfirmed)
            {
                // User cancel
                addFormBusinessLogic.PerformUserCanceledSideBySideStack(sideBySideStackingParams);
                return false;
            }

            addFormBusinessLogic.PerformBeforeSideBySideStackFinish(sideBySideStackingParams, true);
            return true;
        }

        public static bool DoCustom(ConfigurationSessionParameters configInfo, AddFormBusinessLogic addFormBusinessLogic, BeforeStackingRulesDisplayedParameters BSRDP, NumericDisplayParameters numericDisplayParameters)
        {
            throw new NotImplementedException("Custom alignment has not been implemented.");
        }

        /// <summary>
        /// Runs custom answer-selection logic only when programming points exist and the library's
        /// before-hook agrees. updateTheWorld can only be raised: for example, false becomes the
        /// after-hook's RefreshUI when that hook returns true, and true always stays true.
        /// </summary>
        public static void PerformCustomLogicForAnswerSelection(
            AnswerTag source, AWindowGroup windowGroup, QuestionInformation selectedQuestion, ConfigurationSessionParameters configInfo, ref bool updateTheWorld)
        {
            if (configInfo.ProgrammingPoints == null) return;

            var oBRCLFASParams = new BeforeRunCustomLogicForAnswerSelectionParameters(windowGroup, selectedQuestion.QuestionGroup,
                selectedQuestion.Question, source.Answer);

            if (windowGroup.LibraryObject.BeforeRunCustomLogicForAnswerSelection(oBRCLFASParams))
            {
                // The custom settings from the before-hook are passed to the programming point,
                // and its completion flag, error message and settings are passed on to the
                // after-hook.
                var oCASParams = new ConfiguratorAnswerSelectionSettings(configInfo.CenterpointApplicationObject,
                    configInfo.Quote, windowGroup.LineItemMasterID, windowGroup.ChildLineItemMasters, oBRCLFASParams.CustomSettings);

                configInfo.ProgrammingPoints.RunCustomLogicForConfiguratorAnswerSelection(oCASParams);

                var oARCLFASParams = new AfterRunCustomLogicForAnswerSelectionParameters(oBRCLFASParams)
                {
                    CustomLogicCompleted = oCASParams.CustomLogicCompleted,
                    ErrorMessage = oCASParams.ErrorMessage,
                    CustomSettings = oCASParams.CustomSettings
                };

                if (windowGroup.LibraryObject.AfterRunCustomLogicForAnswerSelection(oARCLFASParams))
                {
                    // Activate change triggering UI refresh
                    updateTheWorld = (updateTheWorld || oARCLFASParams.RefreshUI);
                }
            }
        }

        /// <summary>
        /// Narrows the quote's associated product groups to those the completed line also has.
        /// Example: a quote with {A,B,C} and a line with {B,C,D} leaves {B,C}. If either list is
        /// empty, nothing is narrowed. A line token is then taken over only when the session has
        /// none.
        /// </summary>
        public static void PerformUnitFinishFilteringUpdates(ConfigurationSessionParameters configInfo, clsLineItemMaster completedLIM, out bool clearFullProductTree)
        {
            clearFullProductTree = false;

            if (configInfo.Quote != null && configInfo.Quote.AssociatedProductGroups.Count > 0 && completedLIM.AssociatedProductGroups.Count > 0)
            {
                configInfo.Quote.AssociatedProductGroups = configInfo.Quote.AssociatedProductGroups.Intersect(completedLIM.AssociatedProductGroups).ToList();

                // Across every brand, the session's client is removed from any product group that
                // is no longer associated with the quote but still lists the client.
                foreach (var dataAccess in configInfo.AllDataAccess.All.Values)
                {
                    foreach (KeyValuePair<string, clsProductGroup> kvp in dataAccess.ProductGroupsByName)
                    {
                        // Delete this client from the list, if this client is included in the product group, but is no longer required
                        if (!configInfo.Quote.AssociatedProductGroups.Contains(kvp.Key) && kvp.Value.ClientList.Contains(configInfo.ClientInfo.ClientID))
                        {
                            kvp.Value.ClientList.Remove(configInfo.ClientInfo.ClientID);
                        }
                    }
                }
            }

            // Load the latest token if the completed line carries one and the session has none.
            if (string.IsNullOrEmpty(configInfo.Token) && !string.IsNullOrEmpty(completedLIM.Token))
            {
                configInfo.Token = completedLIM.Token;
                configInfo.TokenID = configInfo.MainDataAccess.GetTokenNodeID(configInfo.Token);
                // The token changes which product tree applies, so the caller is told to drop its
                // full tree and rebuild it.
                clearFullProductTree = true;
            }
        }

        public static void MakeQuotePreferencesAvailable(ConfigurationSessionParameters configInfo)
        {
            if (configInfo.Quote != null && configInfo.Quote.ConfiguratorPreferences != null && configInfo.Quote.ConfiguratorPreferences.Count > 0)
            {
                // Each product-selection brand receives only the quote preferences that apply to
                // its own brand ID.
                foreach (var dataAccess in configInfo.AllDataAccess.ProductSelectionBrands)
                {
                    dataAccess.SetPreferences(configInfo.Quote.ConfiguratorPreferences.FilterMe(dataAccess.CurrentBrandID));
                }
            }
        }

        /// <summary>
        /// Logs the finish operation for the finish type, the timed records and, for new lines, the
        /// per-windowset counters and input averages. Each usage flag passed by ref is reset once
        /// recorded, so the next line is not counted twice. Finishes that continue the session get
        /// a fresh session ID.
        /// </summary>
        public static void PerformUnitFinishMetrics(FinishTypes finishType, AWindowGroup windowGroup, DateTime configurationStartTime, ConfigurationSessionContexts context,
            ConfigurationSessionParameters configInfo, int numAnswerClicks, int numNavClicks, int numAnswerKeyStrokes, int numNavKeyStrokes,
            InitialConfigurationMethods completedInitialConfigurationMethod, ref bool useMyFavoriteToConfigureLine, ref bool pickingNomenclature,
            ref bool featureSearch, ref bool usedGuidedProductSelection)
        {
            int selectedBrandID = windowGroup.DataAccess.CurrentBrandID;

            switch (finishType)
            {
                case FinishTypes.FinishAndExit:
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.ConfigureFinish, true, ConfiguratorTypes.WindowAndDoor, 1, true, selectedBrandID);
                    break;
                case FinishTypes.FinishAndNew:
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.ConfigureFinishAndNew, true, ConfiguratorTypes.WindowAndDoor, 1, true, selectedBrandID);
                    break;
                case FinishTypes.FinishAndCopy:
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.ConfigureFinishAndCopy, true, ConfiguratorTypes.WindowAndDoor, 1, true, selectedBrandID);
                    break;
            }

            // DateTime.MinValue means no start time was recorded, so no timed records are written.
            // All timed records share one end time, and edits write an extra ConfigureEdit record.
            if (configurationStartTime != DateTime.MinValue)
            {
                var now = DateTime.Now;
                if (context == ConfigurationSessionContexts.EditLine)
                {
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(configurationStartTime,
                        now, TimedInfoOperation.ConfigureEdit, true, ConfiguratorTypes.WindowAndDoor,
                        Windowset.GetIdentifierForWindowSetList(windowGroup.WindowSets),
                        configInfo.ConfiguratorAppObject.ConfiguratorSessionID, true, selectedBrandID);
                }
                AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(configurationStartTime,
                    now, TimedInfoOperation.ConfigureTotal, true, ConfiguratorTypes.WindowAndDoor,
                    Windowset.GetIdentifierForWindowSetList(windowGroup.WindowSets),
                    configInfo.ConfiguratorAppObject.ConfiguratorSessionID, true, selectedBrandID);
                AddPerformanceDataStatic.AddPerformanceDataObject.InsertConfiguratorPerformanceRecordTimed(configurationStartTime,
                    now, TimedInfoOperation.ConfigureUntilFinishClick, true,
                    ConfiguratorTypes.WindowAndDoor, Windowset.GetIdentifierForWindowSetList(windowGroup.WindowSets),
                    configInfo.ConfiguratorAppObject.ConfiguratorSessionID, true, selectedBrandID);
            }

            if (context == ConfigurationSessionContexts.NewLine)
            {
                // Each windowset entered by overall size, or sized from a standard recommendation,
                // adds one to its own counter. Click and keystroke averages are recorded only for
                // new lines.
                foreach (AWindowset ws in windowGroup.WindowSets)
                {
                    if (BusinessLogicQandA.GetIfWindowsetEnteredByOverallSize(ws))
                    {
                        AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.WindowSizeCB, true, ConfiguratorTypes.WindowAndDoor, 1, true);
                    }
                    if (BusinessLogicQandA.GetIfWindowsetUsedStandardSizeRecommendation(ws))
                    {
                        AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.UsedStandardSizeRecommendationCB, true, ConfiguratorTypes.WindowAndDoor, 1, true);
                    }
                }
                AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceOperationAverage(numAnswerClicks, OperationAverageType.ClicksToAnswerQuestion, true, ConfiguratorTypes.WindowAndDoor, true, selectedBrandID);
                AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceOperationAverage(numNavClicks, OperationAverageType.ClicksToNavigateConfigurator, true, ConfiguratorTypes.WindowAndDoor, true, selectedBrandID);
                AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceOperationAverage(numAnswerKeyStrokes, OperationAverageType.KeyStrokesToAnswerQuestion, true, ConfiguratorTypes.WindowAndDoor, true, selectedBrandID);
                AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceOperationAverage(numNavKeyStrokes, OperationAverageType.KeyStrokesToNavigateConfigurator, true, ConfiguratorTypes.WindowAndDoor, true, selectedBrandID);
            }

            // Nomenclature picking is counted only when the line was completed by guided selection
            // or a picked nomenclature. Recording it also clears the feature-search flag.
            if (completedInitialConfigurationMethod == InitialConfigurationMethods.GuidedANCProductSelection || completedInitialConfigurationMethod == InitialConfigurationMethods.PickedNomenclature)
            {
                if (pickingNomenclature)
                {
                    AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.GuidedProductSelectionFindMenu, true, ConfiguratorTypes.NoConfigurator, 1, true);
                    pickingNomenclature = false;
                    featureSearch = false;
                }
            }
            if (usedGuidedProductSelection)
            {
                AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.GPSUseVIMProductionSelection, true, ConfiguratorTypes.NoConfigurator, 1, true);
                usedGuidedProductSelection = false;
            }
            if (useMyFavoriteToConfigureLine)
            {
                AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(OperationType.MyFavoritesUse, true, ConfiguratorTypes.NoConfigurator, 1, true);
                useMyFavoriteToConfigureLine = false;
            }

            if (finishType != FinishTypes.FinishAndExit)
            {
                // FinishAndNew and FinishAndCopy start a new session, so the same new ID is given
                // to both the application object and the performance info.
                configInfo.ConfiguratorAppObject.ConfiguratorSessionID = configInfo.ConfigurationSessionPerformanceInfo.ConfigurationSessionID = Guid.NewGuid();
                configurationStartTime = DateTime.Now;
            }
        }

        /// <summary>
        /// Main configurator: enabled parts are joined with " - " in a fixed order (quote number,
        /// quote name, then system user name or client integration ID, then client name), with
        /// ConfigureUnit as the fallback. Unit configurator: a fixed title per subconfigurator
        /// context, or an empty string for any other context.
        /// </summary>
        public static string GetTopInfoForConfiguration(bool inUnitConfigurator, ConfigurationSessionParameters configInfo, ConfigurationSessionContexts context)
        {
            string topInfoString = string.Empty;

            if (!inUnitConfigurator)
            {
                // Main Configurator
                if (configInfo.Quote != null)
                {
                    // Starting from null relies on string concatenation treating null as empty.
                    // Example: with the number and name options on, "Q-17" and "Kitchen" give
                    // "Q-17 - Kitchen".
                    topInfoString = null;
                    var appended = false;

                    if (((configInfo.ConfiguratorAppConfig.ConfiguratorTitleDisplayOptions & ConfiguratorTitleDisplayOptions.IncludeQuoteNumber) != 0) && (!string.IsNullOrEmpty(configInfo.Quote.QuoteNumber)))
                    {
                        topInfoString = configInfo.Quote.QuoteNumber;
                        appended = true;
                    }
                    if (((configInfo.ConfiguratorAppConfig.ConfiguratorTitleDisplayOptions & ConfiguratorTitleDisplayOptions.IncludeQuoteName) != 0) && (!string.IsNullOrEmpty(configInfo.Quote.QuotationName)))
                    {
                        if (appended)
                        {
                            topInfoString += " - ";
                        }
                        topInfoString += configInfo.Quote.QuotationName;
                        appended = true;
                    }

                    if (configInfo.CenterpointApplicationObject != null)
                    {
                        string value;
                        // The customer system user name and the client integration ID are
                        // alternatives: the integration ID is considered only when the user-name
                        // branch does not apply, and only for quotes with a client.
                        if (((configInfo.ConfiguratorAppConfig.ConfiguratorTitleDisplayOptions & ConfiguratorTitleDisplayOptions.IncludeCSUser) != 0) && configInfo.CenterpointApplicationObject.AppConfig.UseCustomerSystemUserID)
                        {
                            value = configInfo.CenterpointApplicationObject.User.CustomerSystemUserFirstName + " " + configInfo.CenterpointApplicationObject.User.CustomerSystemUserLastName;
                            if (!string.IsNullOrEmpty(value))
                            {
                                if (appended)
                                {
                                    topInfoString += " - ";
                                }
                                topInfoString += value;
                                appended = true;
                            }
                        }
                        else if (configInfo.Quote.ClientID != Guid.Empty)
                        {
                            // The integration ID appears when either the title option or the
                            // application setting asks for it.
                            if (((configInfo.ConfiguratorAppConfig.ConfiguratorTitleDisplayOptions & ConfiguratorTitleDisplayOptions.IncludeClientIntegrationID) != 0) || configInfo.CenterpointApplicationObject.AppConfig.ShowClientIntegrationIDOnQuoteTitleBar)
                            {
                                value = configInfo.CenterpointApplicationObject.DataAccess.GetClientIntegrationID(configInfo.Quote.ClientID);
                                if (!string.IsNullOrEmpty(value))
                                {
                                    if (appended)
                                    {
                                        topInfoString += " - ";
                                    }
                                    topInfoString += value;
                                    appended = true;
                                }
                            }
                        }

                        // The client name is checked separately from the two branches above, so it
                        // can follow either one.
                        if (((configInfo.ConfiguratorAppConfig.ConfiguratorTitleDisplayOptions & ConfiguratorTitleDisplayOptions.IncludeClientName) != 0) && configInfo.Quote.ClientID != Guid.Empty)
                        {
                            value = configInfo.CenterpointApplicationObject.DataAccess.GetClientName(configInfo.Quote.ClientID);
                            if (!string.IsNullOrEmpty(value))
                            {
                                if (appended)
                                {
                                    topInfoString += " - ";
                                }
                                topInfoString += value;
                                appended = true;
                            }
                        }
                    }
                }

                // Covers both a missing quote and a quote that contributed no parts.
                if (string.IsNullOrEmpty(topInfoString))
                {
                    topInfoString = Strings.ConfigureUnit;
                }
            }
            else if (context == ConfigurationSessionContexts.SubconfiguratorForMulledUnit)
            {
                topInfoString = Strings.SelectTheProductToMull;
            }
            else if (context == ConfigurationSessionContexts.SubconfiguratorForMullWindowGroup)
            {
                topInfoString = string.Format(Strings.ConfigureMullGroup, configInfo.ConfiguratorAppConfig.MullGroupDisplayText);
            }
            else if (context == ConfigurationSessionContexts.SubconfiguratorForSelected)
            {
                topInfoString = Strings.ConfigureSelectedUnits;
            }

            return topInfoString;
        }

        public static void SetWorkerThreadCultureInfo(ThreadCultureParameters oApplicationCulture)
        {
            // A null parameter leaves the thread unchanged. Each culture is assigned only when it
            // differs, and culture-sensitive parsing on this thread, such as the float.TryParse
            // used for layout answers, follows these settings.
            if (oApplicationCulture != null)
            {
                if (Thread.CurrentThread.CurrentCulture != oApplicationCulture.ThreadCulture)
                    Thread.CurrentThread.CurrentCulture = oApplicationCulture.ThreadCulture;

                if (Thread.CurrentThread.CurrentUICulture != oApplicationCulture.ThreadUICulture)
                    Thread.CurrentThread.CurrentUICulture = oApplicationCulture.ThreadUICulture;
            }
        }

        public static Favorites FilteringMyFavorites(Favorites favorites, ConfigurationSessionParameters configInfo)
        {
            Favorites retVal = null;

            // A null collection in gives null out. A null configInfo gives an empty collection.
            // Otherwise only favorites whose brand is one of the product-selection brands are
            // kept.
            if (favorites != null)
            {
                retVal = new Favorites();
                foreach (Favorite oF in favorites)
                {
                    if (configInfo != null)
                    {
                        if (configInfo.AllDataAccess.ProductSelectionBrands.Exists(x => x.CurrentBrandID == oF.BrandID))
                        {
                            retVal.Add(oF);
                        }
                    }
                }
            }

            return retVal;
        }

        /// <summary>
        /// Returns true only when a call-size grid was obtained. dimensionType is None whenever the
        /// result is false. The question must carry a width or height dimension and target a
        /// windowset or windows, and neither differs-breakout flag may be set.
        /// </summary>
        public static bool ShowDimensionGridForSelectedQuestion(QuestionInformation questionInformation, out AnswerGridDimensionTypes dimensionType, out AnswerGrid dimensionGrid,
            bool callWidthDimensionUsesDiffersBreakout, bool callHeightDimensionUsesDiffersBreakout, bool inUnitConfigurator, AWindowGroup windowGroup)
        {
            var returnValue = false;
            dimensionGrid = null;

            var retVal = AnswerGridDimensionTypes.None;

            AWindowset WS = null;

            if (questionInformation != null && questionInformation.Dimension != null)
            {
                if (questionInformation.Windowset != null || (questionInformation.TargetWindows != null && questionInformation.TargetWindows.Count > 0))
                {
                    if (questionInformation.Dimension.MeasurementKind == MeasurementTypes.Width || questionInformation.Dimension.MeasurementKind == MeasurementTypes.Height)
                    {
                        if (!(callWidthDimensionUsesDiffersBreakout || callHeightDimensionUsesDiffersBreakout))
                        {
                            var allowGrid = false;

                            // In the main configurator, a grid is allowed only when the group has
                            // exactly one windowset. In the unit configurator, differs-breakout
                            // questions never get one.
                            if (!inUnitConfigurator)
                            {
                                if (windowGroup.WindowSets.Count == 1)
                                {
                                    allowGrid = true;
                                }
                            }
                            else if (!questionInformation.IsDiffersBreakoutQuestion)
                            {
                                // Null targets allow a grid. Otherwise the targets must cover
                                // exactly the windows of the first target's windowset. Example: a
                                // windowset with three windows and all three targeted passes,
                                // while two of the three fails.
                                if (questionInformation.TargetWindows != null)
                                {
                                    // An empty TargetWindows list leaves no first set, so no grid
                                    // is allowed.
                                    var firstWS = questionInformation.TargetWindows.Count > 0 ? questionInformation.TargetWindows[0].ParentWindowset : null;

                                    if (firstWS != null && questionInformation.TargetWindows.Count == firstWS.Windows.Count)
                                    {
                                        allowGrid = true;

                                        foreach (AWindow W in questionInformation.TargetWindows)
                                        {
                                            if (!firstWS.Windows.Contains(W))
                                            {
                                                allowGrid = false;
                                                break;
                                            }
                                        }
                                    }
                                }
                                else
                                {
                                    allowGrid = true;
                                }
                            }

                            if (allowGrid)
                            {
                                // The windowset comes from the first target for window and common
                                // dimensions, and from the question for windowset dimensions. Any
                                // other class leaves it null and the type None.
                                if (questionInformation.QuestionClass == QuestionClass.WindowDimension && questionInformation.TargetWindows != null &&
                                    questionInformation.TargetWindows.Count > 0)
                                {
                                    WS = questionInformation.TargetWindows[0].ParentWindowset;
                                    retVal = AnswerGridDimensionTypes.WindowCallSize;
                                }
                                else if (questionInformation.QuestionClass == QuestionClass.WindowSetDimension && questionInformation.Windowset != null)
                                {
                                    WS = questionInformation.Windowset;
                                    retVal = AnswerGridDimensionTypes.WindowsetCallSize;
                                }
                                else if (questionInformation.QuestionClass == QuestionClass.CommonDimension && questionInformation.TargetWindows != null &&
                                    questionInformation.TargetWindows.Count > 0)
                                {
                                    // Common dimensions use the first target's set.
                                    WS = questionInformation.TargetWindows[0].ParentWindowset;
                                    retVal = AnswerGridDimensionTypes.WindowCallSize;
                                }

                                if (WS != null)
                                {
                                    dimensionGrid =
                                        WS.LibraryObject.GetCallSizeGrid(new GetCallSizeGridParameters(WS));

                                    // A library that returns no grid turns the type back to None,
                                    // so the result and the type always agree.
                                    if (dimensionGrid != null)
                                    {
                                        returnValue = true;
                                    }
                                    else
                                    {
                                        retVal = AnswerGridDimensionTypes.None;
                                    }
                                }
                            }
                        }
                    }
                }
            }

            dimensionType = retVal;

            return returnValue;
        }

        /// <summary>
        /// Records an answer edit so it can later be applied across lines (GlobalChange) and,
        /// outside subconfigurators, to future lines (LineDefaults). Each guard returns early, so
        /// nothing is tracked unless every condition passes and at least one workflow stays active.
        /// </summary>
        public static void TrackEditsForGlobalChanges(UserConfigurationChangeManager userConfigurationChanges, MultiBrandDataAccess allDataAccess,
            QuestionInformation selectedQuestionInformation, bool isTextQuestion, string textAnswerValue, bool answerWasSelected, AnswerTag answerTag,
            AWindowGroup trackingWindowGroup, bool inSubConfigurator, bool forAssessmentConfigurator = false)
        {
            if (userConfigurationChanges == null)
            {
                return;
            }
            if (selectedQuestionInformation == null)
            {
                return;
            }
            // Product-selection edits are tracked only when the app config enables tracking them.
            var isProductSelectionChange = BusinessLogicReconstruction.IsProductSelectionQuestion(selectedQuestionInformation.QuestionClass);
            if (isProductSelectionChange && (!trackingWindowGroup.ParadigmPlusAppConfig.TrackProductSelectionChangesForDec))
            {
                return;
            }
            var workflows = UserConfigurationChangeWorkflows.GlobalChange;
            // LineDefaults is only offered in the main configurator and never for
            // differs-breakout or product selection questions; those edits can only be tracked as
            // global changes.
            if (!inSubConfigurator && !selectedQuestionInformation.IsDiffersBreakoutQuestion && !isProductSelectionChange)
            {
                workflows |= UserConfigurationChangeWorkflows.LineDefaults;
            }
            // Returns before any name or order lookups when neither candidate workflow is being
            // tracked.
            if (!userConfigurationChanges.TrackingIsActive(workflows))
            {
                return;
            }

            var questionName = (string)null;
            var questionOrderIDName = (string)null;
            // A question with no name for global changes cannot be tracked and is skipped.
            questionName = selectedQuestionInformation.GetQuestionNameForGlobalChanges(answerTag, true, false, out questionOrderIDName);
            if (string.IsNullOrEmpty(questionName))
            {
                return;
            }

            var answerBrandID = BusinessLogicQandA.GetAnswerBrandID(selectedQuestionInformation, answerTag);
            // When the tracking group's brand defines nomenclature, the answer's brand must match
            // the assessment mode. Example: in the main configurator (false), an answer whose
            // brand defines nomenclature is skipped.
            if (trackingWindowGroup.DataAccess.IsNomenclatureBrand && forAssessmentConfigurator != ItemBusinessLogic.IsNomenclatureBrand(trackingWindowGroup.ParadigmPlusAppConfig.Brands, answerBrandID))
            {
                return;
            }

            var isObscureAnswer = selectedQuestionInformation.ObscureAnswer;
            var allowEditToChangeParam = new AllowEditToApplyGloballyParam(trackingWindowGroup, isObscureAnswer,
                QuestionClassStatic.TranslateQuestionClassToQAEffectType(selectedQuestionInformation.QuestionClass),
                selectedQuestionInformation.Question == null ? null : selectedQuestionInformation.Question.BackendName);
            // The library may veto either workflow. Vetoed bits are removed and tracking is
            // checked again, so nothing is added when only vetoed workflows were active.
            trackingWindowGroup.LibraryObject.AllowEditToApplyGlobally(allowEditToChangeParam);

            if (allowEditToChangeParam.DisallowGlobalChange)
            {
                workflows &= ~(UserConfigurationChangeWorkflows.GlobalChange);
            }
            if (allowEditToChangeParam.DisallowApplyingAsDefault)
            {
                workflows &= ~(UserConfigurationChangeWorkflows.LineDefaults);
            }
            if (!userConfigurationChanges.TrackingIsActive(workflows))
            {
                return;
            }

            // Sort keys for the tracked change. Grille classes use fixed pairs, such as type at
            // 600/10 and pattern at 800/30. Layout and tree-node questions keep the question
            // group's order. Window and common questions default to 300 but move to 1000 when
            // their group order exceeds the first target's grille group order, for example 50
            // against 40.
            var displayOrder = 0;
            var questionGroupOrder = 0;
            var questionOrder = 0;
            if (selectedQuestionInformation.QuestionGroup != null)
            {
                questionGroupOrder = selectedQuestionInformation.QuestionGroup.GroupOrder;
            }
            if (selectedQuestionInformation.Question != null)
            {
                questionOrder = selectedQuestionInformation.Question.QuestionOrder;
            }

            switch (selectedQuestionInformation.QuestionClass)
            {
                case QuestionClass.WindowGrilleType:
                case QuestionClass.CommonGrilleType:
                    {
                        displayOrder = 600;
                        questionGroupOrder = 10;
                        break;
                    }
                case QuestionClass.WindowGrilleTypeQuestion:
                case QuestionClass.CommonGrilleTypeQuestion:
                    {
                        displayOrder = 700;
                        questionGroupOrder = 20;
                        break;
                    }
                case QuestionClass.WindowGrillePattern:
                case QuestionClass.CommonGrillePattern:
                    {
                        displayOrder = 800;
                        questionGroupOrder = 30;
                        break;
                    }
                case QuestionClass.WindowGrillePatternQuestion:
                case QuestionClass.CommonGrillePatternQuestion:
                    {
                        displayOrder = 900;
                        questionGroupOrder = 40;
                        break;
                    }
                case QuestionClass.LayoutQuestion:
                    {
                        displayOrder = 299;
                        break;
                    }
                case QuestionClass.WindowTreeNode:
                    {
                        displayOrder = 298;
                        break;
                    }
                case QuestionClass.WindowQuestion:
                case QuestionClass.WindowCommonQuestion:
                case QuestionClass.CommonQuestion:
                    {
                        displayOrder = 300;
                        if (selectedQuestionInformation.TargetWindows != null && selectedQuestionInformation.TargetWindows.Count > 0 &&
                            selectedQuestionInformation.TargetWindows[0].GrilleQuestionGroup != null &&
                            questionGroupOrder > selectedQuestionInformation.TargetWindows[0].GrilleQuestionGroup.GroupOrder)
                        {
                            displayOrder = 1000;
                        }
                        break;
                    }
                case QuestionClass.WrappingQuestion:
                    {
                        displayOrder = 1200;
                        break;
                    }
            }

            var displayAnswer = string.Empty;
            var imagePath = string.Empty;
            var linkedObjectKey = string.Empty;
            var editMade = false;
            // Text answers count as an edit only when they differ from the current answer text, so
            // "A" over "A" is not tracked. Choice answers count when they were not already
            // selected, and product-selection answers always count.
            if (isTextQuestion)
            {
                displayAnswer = textAnswerValue;
                if (displayAnswer != selectedQuestionInformation.AnswerText)
                {
                    editMade = true;
                }
            }
            else if (!answerWasSelected || isProductSelectionChange)
            {
                editMade = true;
                displayAnswer = answerTag.AnswerText;
                // Tree-node images come either as a file path built from a base and relative path,
                // keyed by node ID, or as a web-token stream keyed by IntID, which must then have
                // a value.
                if (selectedQuestionInformation.QuestionClass == QuestionClass.WindowTreeNode)
                {
                    if (answerTag.ProductTreeImageKind == ProductTreeImageType.Image)
                    {
                        if (answerTag.TreeNode != null)
                        {
                            linkedObjectKey = answerTag.TreeNode.ID.ToString(CultureInfo.InvariantCulture);
                        }
                        imagePath = answerTag.ProductTreeImage.ImageBasePath + "\\" + answerTag.ProductTreeImage.ImageRelativePath;
                    }
                    else if (answerTag.ProductTreeImageKind == ProductTreeImageType.WebToken)
                    {
                        linkedObjectKey = answerTag.IntID.Value.ToString(CultureInfo.InvariantCulture);
                        // The stream is rewound and copied into a temp file. Any failure deletes
                        // the temp file and leaves the image path empty, and the edit is still
                        // tracked without an image.
                        if (answerTag.ProductTreeImage.ImageStream != null && answerTag.ProductTreeImage.ImageStream.Length > 0)
                        {
                            // Tracking expects an image path, so write it to file
                            string temp = null;
                            try
                            {
                                temp = Path.GetTempFileName();
                                using (FileStream destFile = File.Create(temp))
                                {
                                    answerTag.ProductTreeImage.ImageStream.Seek(0, SeekOrigin.Begin);
                                    answerTag.ProductTreeImage.ImageStream.CopyTo(destFile);
                                }
                                imagePath = temp;
                            }
                            catch
                            {
                                if (temp != null)
                                {
                                    try { File.Delete(temp); } catch { }
                                }
                            }
                        }

                        // For web-token nodes, a bracketed suffix is cut from the name and the
                        // answer at the first "[". Example: "Casement [12]" becomes "Casement".
                        if (questionName.Contains("[") && questionName.Contains("]"))
                        {
                            questionName = questionName.Substring(0, questionName.IndexOf("[")).TrimEnd();
                        }
                        if (displayAnswer.Contains("[") && displayAnswer.Contains("]"))
                        {
                            displayAnswer = displayAnswer.Substring(0, displayAnswer.IndexOf("[")).TrimEnd();
                        }
                    }
                }
                else
                {
                    // Other answers use their help image. Web API contexts keep its path as is,
                    // while other contexts prefix it with the answer brand's configurator images
                    // path, so that brand must be in AllDataAccess.All.
                    if (ItemBusinessLogic.ContextUsesWebCpApi(trackingWindowGroup.WebContext))
                    {
                        imagePath = answerTag.HelpImageRespectingOverrides;
                    }
                    else
                    {
                        imagePath = allDataAccess.All[answerBrandID].ConfiguratorImagesPath + "\\" + answerTag.HelpImageRespectingOverrides;
                    }
                }
            }

            if (editMade)
            {
                // Only the workflows that survived the library's vetoes are recorded.
                userConfigurationChanges.AddToTrackingList(workflows, answerBrandID, selectedQuestionInformation.AnswerText, displayAnswer,
                    questionName, questionOrderIDName, imagePath, displayOrder, questionGroupOrder, questionOrder, linkedObjectKey, isProductSelectionChange);
            }
        }

        /// <summary>
        /// A lazy iterator, so nothing runs until it is enumerated. A null group yields nothing.
        /// Window and subunit logs come before wrapping logs, and only non-empty lists are yielded.
        /// </summary>
        public static IEnumerable<PkScriptHistoryList> GetAllQAHistoryLogs(AWindowGroup windowGroup, bool includeWindowsAndSubunits, bool includeWrappings)
        {
            if (windowGroup != null)
            {
                if (includeWindowsAndSubunits)
                {
                    foreach (AWindow window in windowGroup.GetAllWindowsAndSubunits())
                    {
                        if (window.QAHistoryLogs != null && window.QAHistoryLogs.Count != 0)
                        {
                            yield return window.QAHistoryLogs;
                        }
                    }
                }

                if (includeWrappings && windowGroup.aMullWindowGroups != null)
                {
                    foreach (AMullWindowGroup mg in windowGroup.mullWindowGroups)
                    {
                        if (mg.WrappingDLL.QAHistoryLogs != null && mg.WrappingDLL.QAHistoryLogs.Count != 0)
                        {
                            yield return mg.WrappingDLL.QAHistoryLogs;
                        }
                    }
                }
            }
        }

        public static void ClearAllQAHistoryLogs(AWindowGroup windowGroup)
        {
            foreach (PkScriptHistoryList pshl in GetAllQAHistoryLogs(windowGroup, true, true))
            {
                // Each yielded list is emptied in place. Lists that are already empty are never
                // yielded, so they are not touched.
                pshl.Clear();
            }
        }

        public static void UpdateNextMinorLineNumber(ConfigurationSessionParameters configInfo, clsLineItemMaster completedLIM)
        {
            if (configInfo.CenterpointAppConfig.UniqueMinorLineNumber)
            {
                // The next number only grows. Example: a greatest minor number of 4 with a next
                // number of 3 gives 5, while a next number of 7 stays 7.
                configInfo.NextMinorLineNumber = Math.Max(completedLIM.GreatestMinorNumber + 1, configInfo.NextMinorLineNumber);
            }
        }

        public static bool IsQuantityVisible(ParadigmPlusAppConfig appConfig, clsQuotation quote, ConfiguratorAppObject appObject)
        {
            // Hidden when QtyVisible is off. Also hidden when both a quote and an application
            // object exist and either the configurator quantity is disabled or the quote started
            // as a PO. With no application object, only QtyVisible decides.
            if (!appConfig.QtyVisible || (quote != null && appObject != null && (appObject.DisableConfiguratorQty || quote.StartedAsPO)))
            {
                return false;
            }

            return true;
        }

        public static void FilterProductSelectionSection(ConfigurationSessionParameters configInfo, ConfigurationSessionContexts context, bool productSelectionIsForChangeWorkflow,
            CurrentConfiguratorState currentConfiguratorState, QuestionSectionInformation productSelectionSection,
            NumericDisplayParameters numericDisplayParameters, ProductTreeInfo productTree, List<QuickCode> quickCodes)
        {
            // Applies only with a product list, outside mulled-unit product selection, and when
            // locked selections are not shown. In that case SubQuestions is always replaced, and
            // it becomes empty when there are no selections or when DEC has several windowsets.
            if (configInfo.UsingProductList && currentConfiguratorState != CurrentConfiguratorState.ProductSelectionForMulledUnit && !configInfo.WindowGroup.ParadigmPlusAppConfig.ShowLockedProductSelections)
            {
                var largeQuestionsToShow = new List<QuestionInformation>();

                var largeQuestionsToHide = (currentConfiguratorState == CurrentConfiguratorState.DEC && configInfo.WindowGroup.WindowSets.Count > 1);

                if (configInfo.ProductListSelections != null && !largeQuestionsToHide)
                {
                    // Locked questions are always dropped. Text, double, favorite and part-tree
                    // questions are kept, as are unanswered ones. An answered question is kept
                    // only if it offers more than one answer.
                    foreach (QuestionInformation Q in productSelectionSection.SubQuestions)
                    {
                        if (!Q.IsLocked)
                        {
                            if (Q.QuestionType == QuestionTypes.TypeAnswerText || Q.QuestionType == QuestionTypes.TypeAnswerDoubleInput)
                            {
                                largeQuestionsToShow.Add(Q);
                            }
                            else if (Q.QuestionClass == QuestionClass.MyFavorite || Q.QuestionClass == QuestionClass.PartTreeNode)
                            {
                                largeQuestionsToShow.Add(Q);
                            }
                            else if (Q.IsUnanswered())
                            {
                                largeQuestionsToShow.Add(Q);
                            }
                            else
                            {
                                AnswerTag dummy;
                                // Example: an answered list question with exactly one answer tag
                                // is hidden. MyFavorite questions are kept by the branch above
                                // before they could reach this call.
                                if (GetAnswerTagsForQuestion(Q, false, false, out dummy, configInfo, context, productSelectionIsForChangeWorkflow, productSelectionSection, numericDisplayParameters, productTree, quickCodes).Count() > 1)
                                {
                                    largeQuestionsToShow.Add(Q);
                                }
                            }
                        }
                    }
                }

                productSelectionSection.SubQuestions = largeQuestionsToShow;
            }
        }

        public static IEnumerable<AnswerTag> GetAnswerTagsForQuestion(QuestionInformation questionInfo, bool displayUnansweredAnswer, bool includeInvisibleAnswers,
            out AnswerTag selectedAnswer, ConfigurationSessionParameters configInfo, ConfigurationSessionContexts context, bool productSelectionIsForChangeWorkflow,
            QuestionSectionInformation productSelectionSection, NumericDisplayParameters numericDisplayParameters, ProductTreeInfo productTree, List<QuickCode> quickCodes)
        {
            selectedAnswer = null;
            // Product-tree questions get their answers from the product tree and quick codes.
            // Other classes fall through to the general answer lookup, which also reports the
            // selected answer.
            if (BusinessLogicReconstruction.IsProductTreeQuestion(questionInfo.QuestionClass))
            {
                // In the selected-units subconfigurator, a change workflow over more than one
                // windowset offers no product answers. The result is then an empty list, and
                // selectedAnswer stays null.
                if (context == ConfigurationSessionContexts.SubconfiguratorForSelected && configInfo.WindowGroup.WindowSets.Count > 1
                    && productSelectionIsForChangeWorkflow)
                {
                    return new List<AnswerTag>();
                }
                return ItemBusinessLogic.GetAnswersForProductSelectionQuestion(questionInfo, out selectedAnswer, productTree, quickCodes, configInfo.AllDataAccess, productSelectionSection);
            }
            else if (questionInfo.QuestionClass == QuestionClass.MyFavorite)
            {
                throw new NotImplementedException();
            }

            return BusinessLogicQandA.GetAnswersForQuestion(questionInfo, out selectedAnswer, displayUnansweredAnswer, numericDisplayParameters, configInfo.WindowGroup, includeInvisibleAnswers, configInfo.AllDataAccess);
        }
    }
}
