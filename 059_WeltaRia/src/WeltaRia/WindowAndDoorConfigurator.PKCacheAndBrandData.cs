using ZALDETIA.CommonLibrary;
using WeltaRia.Data;
using ZALDETIA.User;
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using TraceTool;

namespace WeltaRia
{
    public partial class WindowAndDoorConfigurator : MarshalByRefObject , CommonLibrary.ABTesting.IABTestConsumer, CommonLibrary.ABTesting.IABTestConsumerInAppDomain, IConfigurator, IWindowAndDoorConfigurator, IConfiguratorNoDomain
    {
        /// <summary>
        ///     Handles displaying the product selection form for when a user is configuring a stained glass unit of measure. The product selector
        ///     on form load runs the UI.CurrentSelectionMRUNode.RunOK function which in turn calls alco.RunOK. alco.RunOK decides if this is a 
        ///     SG case or not based on a class level configurator only variable WindowAndDoorConfigurator.IsSGCase. alco.RunOK then assigns 
        ///     A references to it's DEC winow groups WindowSets to this DEC's WindowGroup
        ///     WindowSets. This class function then calls the UI.frmSG dialog box with this DEC's WindowGroup that holds the alco's WindowSets 
        ///     that holds it's various Windows.
        /// </summary>
        private void OnChooseNewShapeForSG(ref ArrayList Primes, ref Guid WindowID, ref WindowTypes WindowType, ref SGUnitTypeOption UnitType, Guid lineItemMasterID)
        {
            int iKey = 0;

            Cursor.Current = Cursors.WaitCursor;
            AWindowGroup oWindowGroup = (AWindowGroup)oDA.GetWindowGroupStandardObject();
            oWindowGroup.LineItemMasterID = lineItemMasterID;
            // The group starts with no window sets and no mull groups, so the selector fills it
            // from scratch.
            oWindowGroup.WindowSets.Clear();
            oWindowGroup.mullWindowGroups = null;

            UI.ProductSelectionForm oProductSelector = new UI.ProductSelectionForm(oWindowGroup, false, false
                , m_iToken, NumericDisplayParameters, m_ConfigAppObject, false, iconAppIcon, ParentWindowHandle);
            Cursor.Current = Cursors.Default;


            // ShowDialog returns a nullable bool. Both null and false lead to the
            // stained-glass-only window set in the else branch.
            bool? blnResult = oProductSelector.ShowDialog();
            if (blnResult != null && blnResult.Value)
            {
                Cursor.Current = Cursors.WaitCursor;

                // Apply price preferences.
                oDA.ApplyPreferences(oWindowGroup, ref iKey);

                CommonQAManagement.Interrogator2Q.UpdateLegacyCommonStructures(oWindowGroup, false, false);

                // Configure the unit.
                DEC.SGConfigureShape oSGConfigForm = new DEC.SGConfigureShape(ref oWindowGroup, oDA, oDA.ParadigmPlusAppConfig);
                if (oWindowGroup.LibraryObject != null)
                {
                    oSGConfigForm.AvailableUnitTypes = oWindowGroup.LibraryObject.GetStainedGlassUnitTypes(oWindowGroup);
                }
                Cursor.Current = Cursors.Default;

                oSGConfigForm.ShowDialog();
                // Primes is replaced only when the shape form returns OK. UnitType below is copied
                // whatever the result.
                if (oSGConfigForm.DialogResult == DialogResult.OK)
                {
                    Primes = oSGConfigForm.alPrimeContainers;
                }

                // Both counts are checked because either list can be empty. In that case
                // WindowType keeps its incoming value.
                if (oWindowGroup.WindowSets.Count > 0 && oWindowGroup.WindowSets[0].Windows.Count > 0)
                {
                    WindowType = oWindowGroup.WindowSets[0].Windows[0].WindowType;
                }

                UnitType = oSGConfigForm.SelectedUnitType;
            }
            else
            {
                // Get a stained glass window set instead of a series window set.
                AWindowset oWindowset = (AWindowset)oDA.GetWindowSet(oDA.ParadigmPlusAppConfig.RunStainedGlassOnlyUnit, false);

                // Set the frame type to "Without Existing Frame"
                foreach (Question oQuestion in oWindowset.LayoutQuestions)
                {
                    if (oQuestion.LayoutQuestionType == LayoutQuestionTypes.Frame)
                    {
                        foreach (Answer oAnswer in oQuestion.Answers)
                        {
                            // The first answer whose FloatValue is 1 is chosen. If none matches,
                            // the frame question keeps its current answer.
                            if (oAnswer.FloatValue == 1)
                            {
                                oQuestion.SetCurrentAnswerAndAnsweredBy(oAnswer, AnsweredBy.BusinessLogic);
                                break;
                            }
                        }
                    }
                }

                // The set is added to the group before layout changes are applied and windows are
                // filled.
                oWindowGroup.WindowSets.Add(oWindowset);

                oWindowset.ApplyLayoutChangesWrap();
                oWindowset.FillWindowsWrap();

                // WindowID is set only on this path and only when at least one window was
                // produced.
                if (oWindowset.Windows.Count > 0)
                {
                    WindowID = oWindowset.Windows[0].ID;
                    WindowType = oWindowset.Windows[0].WindowType;
                }
            }
        }

        /// <summary>
        /// A version of GetCache that takes a PKCacheMRU file path.  This version is used by TouchQuote
        /// </summary>
        /// <param name="pkCacheMRUInformationFilePath"></param>
        /// <param name="allowLimitedCache">Whether to load the older MRU file if there is no new one</param>
        /// <returns></returns>
        private PKDataCache GeneratePKCache(List<CommonLibrary.PKDLLTypes> PKCacheExclusions, string pkCacheMRUInformationFilePath, bool allowLimitedCache)
        {
            ParadigmPerformance performance = null;
            // A null exclusion list falls back to the app config list. The list actually used is
            // the one stored on the cache afterwards.
            if (PKCacheExclusions == null)
            {
                PKCacheExclusions = oDA.ParadigmPlusAppConfig.PKCacheExclusion;
            }

            // Any non-zero log setting turns on timing. Only the MRUContents bit turns on the
            // per-brand count log below.
            if (oDA.ParadigmPlusAppConfig.LogPKCacheUsage > 0)
            {
                performance = new ParadigmPerformance();
                performance.Start();
            }
            PKCacheMRUInformation oPKCacheMRUInformation = null;
            // MRU information is loaded only when a limited cache is allowed and the file exists.
            // In every other case null goes to the class factory.
            if (allowLimitedCache && pkCacheMRUInformationFilePath != null && File.Exists(pkCacheMRUInformationFilePath))
            {
                oPKCacheMRUInformation = new PKCacheMRUInformation();
                oPKCacheMRUInformation.LoadBinarySerializationFromFile(pkCacheMRUInformationFilePath, PKCacheExclusions);
            }

            // Filter out the brands that the current user is associated with if we're dealing with a stock unit in the worksheet
            CommonLibrary.Brands.BrandList lBrandsForPKCache;
            // A negative pkversionnum together with a loaded DLL list means the PK version history
            // is being walked, so the list is reloaded for that version here, before the cache
            // build and the per-brand pass below read it.
            if (this.pkversionnum < 0 && this.m_alPKDLLList != null)
            {// if we are traversing the PK version history we need to load the versioning information as well.
                string serializedPKDLLInfoByVersion = LoadTestHarnessPKDLLInfo.GetCurrentPKDLLList(oDA.PKPath, pkversionnum);
                m_alPKDLLList.LoadSerialization(serializedPKDLLInfoByVersion, true);
            }

            // If every brand is top level, all of them are cached. Otherwise only brands that some
            // data access uses as its current brand or references are kept. Example: current brand
            // 1 references brand 5, so brands 1 and 5 are cached and an unrelated brand 7 is left
            // out.
            if (this.m_lBrands.Find(delegate (CommonLibrary.Brands.Brand oItem) { return !oItem.IsTopLevel; }) == null)
            {
                // If none of the brands are not top level
                lBrandsForPKCache = m_lBrands;
            }
            else
            {
                List<int> referenceBrandIDs = new List<int>();
                foreach (IAppDataAccess oApp in this.m_dctDataAccess.All.Values)
                {
                    referenceBrandIDs.Add(oApp.CurrentBrandID);
                    referenceBrandIDs.AddRange(oApp.GetReferencedBrandIDs());
                }

                lBrandsForPKCache = new CommonLibrary.Brands.BrandList(this.m_lBrands.Count);
                foreach (CommonLibrary.Brands.Brand oBrand in this.m_lBrands)
                {
                    if (referenceBrandIDs.Contains(oBrand.BrandID))
                        lBrandsForPKCache.Add(oBrand);
                }
            }
            PrepareAppConfigCP();
            PKDataCache oPKData = this.moClassFactory.GeneratePKCache(PKCacheExclusions, lBrandsForPKCache, m_oAppConfigCP.PKCacheWindowLimit, m_oAppConfigCP.PKCacheGrilleAppLimit, m_oAppConfigCP.PKCacheGrillePatternLimit, m_oAppConfigCP.PKCachePKLibraryLimit,
                oPKCacheMRUInformation, allowLimitedCache);
            oPKData.PKCacheUsedExclusions = PKCacheExclusions;

            // The per-brand generation pass is skipped when there is no DLL list or the list is
            // empty. The cache from the class factory is then used as is.
            if (this.m_alPKDLLList != null && this.m_alPKDLLList.Count > 0)
            {
                // One list is shared by every data access in turn and starts empty. Each call can
                // see what earlier calls recorded in it.
                List<int> loadedBrandsForPKCache = new List<int>(lBrandsForPKCache.Count);
                foreach (IAppDataAccess app in this.m_dctDataAccess.All.Values)
                {
                    app.GeneratePKCache(oPKData, PKCacheExclusions, this.m_alPKDLLList, loadedBrandsForPKCache);
                }
            }

            // Unused MRU records are purged before the MRU numbers are calculated, so the numbers
            // cover only the records that remain. Class variables are cleared last.
            oPKData.PurgeUnUsedMRURecords();
            oPKData.CalculateMRUNumbers();
            oPKData.ClearClassVariables();
            if (((CommonLibrary.PKCacheLogLevels)oDA.ParadigmPlusAppConfig.LogPKCacheUsage & CommonLibrary.PKCacheLogLevels.MRUContents) == CommonLibrary.PKCacheLogLevels.MRUContents)
            {
                LogPKCacheCounts(oPKData);
            }

            if (performance != null)
            {
                performance.Stop();
                LogPKCacheFinished(performance.Time);
            }
            return oPKData;
        }

        /// <summary>
        /// This method is meant to mark the end of the PKcache loading section for GeneratePKCache.  This log entry will not be as verbose as the others,
        /// as it serves an important landmark in the PK Cache loading process.
        /// </summary>
        /// <param name="time"></param>
        private void LogPKCacheFinished(double time)
        {
            TTrace.Debug.Send("PK Cache has finished loading", time.ToString());
        }

        private void LogPKCacheCounts(PKDataCache cache)
        {
            foreach (int branchID in cache.BrandCache.Keys)
            {
                PKCachedData data = cache.BrandCache[branchID];
                CommonLibrary.Brands.Brand b = this.m_lBrands.Find(branchID);
                string countString;
                // Brand ID 0 is logged as the main PK. An ID not found in the brand list is logged
                // as "Brand" plus the ID, for example "Brand12".
                if (branchID == 0)
                    countString = "MainPK";
                else if (b == null)
                    countString = "Brand" + branchID.ToString();
                else
                    countString = b.BackendName;

                countString += "; Count=";

                foreach (CommonLibrary.PKDLLTypes pkdll in Enum.GetValues(typeof(CommonLibrary.PKDLLTypes)))
                {
                    bool calcDLL = true;
                    bool calcClass = false;
                    // MRU and MRUMapping types get no assembly count line. Glass, GrilleApp,
                    // MuntinGrid, Tube and Spacer get an extra class line as well.
                    switch (pkdll)
                    {
                        case CommonLibrary.PKDLLTypes.MRU:
                        case CommonLibrary.PKDLLTypes.MRUMapping:
                            calcDLL = false;
                            break;
                        case CommonLibrary.PKDLLTypes.Glass:
                        case CommonLibrary.PKDLLTypes.GrilleApp:
                        case CommonLibrary.PKDLLTypes.MuntinGrid:
                        case CommonLibrary.PKDLLTypes.Tube:
                        case CommonLibrary.PKDLLTypes.Spacer:
                            calcClass = true;
                            break;
                        default:
                            break;
                    }
                    if (calcDLL)
                    {
                        int assemblyCount = data.GetAssemblyCacheCount(pkdll);
                        TTrace.Debug.Send("PKCachedAssemblies: " + pkdll.ToString(), countString + assemblyCount.ToString());
                    }
                    if (calcClass)
                    {
                        // Only the top level PKDLL types have classes
                        int classCount = data.GetAssemblyCacheCount(pkdll);
                        TTrace.Debug.Send("PKCachedClasses: " + pkdll.ToString(), countString + classCount.ToString());
                    }
                }
            }
        }

        private void ViewBomMultiNew()
        {
            //Collecting the bom
            MullWindowGroupList oMWGList = windowgroup.GetMullWindowGroups(false);

            Cursor.Current = Cursors.WaitCursor;

            List<CommonLibrary.MultilevelBomWrapper> lBomWrappers = new List<CommonLibrary.MultilevelBomWrapper>();
            foreach (AMullWindowGroup mwg in oMWGList)
            {
                // Construct wrapper
                CommonLibrary.MultilevelBomWrapper wrapper = new ZALDETIA.CommonLibrary.MultilevelBomWrapper();
                wrapper.CommonAssemblies = new ZALDETIA.CommonLibrary.MultilevelBomList();
                wrapper.WindowAssemblies = new List<ZALDETIA.CommonLibrary.MultilevelBomList>();
                // The BOM is generated before MultiLevelBOM is read. Without this the common and
                // window lists would not reflect the current group.
                mwg.GenerateBOM();
                foreach (object item in mwg.CommonDLL.MultiLevelBOM)
                    wrapper.CommonAssemblies.Add(item);
                foreach (AWindow window in mwg.Windows)
                    wrapper.WindowAssemblies.Add(window.MultiLevelBOM);

                lBomWrappers.Add(wrapper);
            }

            // Create and show the graphical viewer
            CommonLibrary.MultilevelBomViewer viewer = new ZALDETIA.CommonLibrary.MultilevelBomViewer(new ZALDETIA.CommonLibrary.MultiLevelBomViewerParameters() { Wrappers = lBomWrappers, InternalUser = this.m_ConfigAppObject.User.Manufacturer});
            Cursor.Current = Cursors.Default;
            viewer.ShowDialog();
        }


        /// <summary>
        /// Translate a token into a DEC NodeID. This is used in Translating quote data in old system format into new DEC format
        /// </summary>
        /// <param name="Token"></param>
        /// <returns></returns>
        private int TranslateToken(string Token, IDataAccess oDA)
        {
            //converts token to an integer
            int o = oDA.GetTokenNodeID(Token);

            return o;
        }


        #region IConfigurator_Added
        /// <summary>
        /// Gets the assessment grid configuration for the given brands. Should you provide a brand ID that is not in the list, you will receive no data back. Caller is
        /// responsible for validating that the brand being passed in belongs to/has access to the swinging brand
        /// </summary>
        /// <param name="brands"></param>
        /// <returns></returns>
        public string GetAssessmentGridConfigurationSerialized(int[] brands)
        {
            throw new NotImplementedException("Touchquote does not support app domains");
        }

        /// <summary>
        /// Gets the assessment grid configuration based on the brands provided.
        /// </summary>
        /// <param name="brands"></param>
        /// <returns></returns>
        public List<AssessmentTQGridConfiguration> GetAssessmentGridConfiguration(List<int> brands)
        {
            List<AssessmentTQGridConfiguration> ret = null;
            // The nomenclature path is taken only when exactly one brand is passed and it equals
            // the nomenclature brand. The result then has one configuration holding every
            // nomenclature product.
            if (m_dctDataAccess.NomenclatureBrand != null && brands.Count == 1 && brands[0] == m_dctDataAccess.NomenclatureBrand.CurrentBrandID)
            {
                // Special condition where we only have one definition. We want to return the data from the special 
                // nomenclature definition
                ret = new List<AssessmentTQGridConfiguration>() { new AssessmentTQGridConfiguration(m_dctDataAccess.NomenclatureBrand.CurrentBrandID) };
                foreach (AssessmentTQProduct product in m_dctDataAccess.NomenclatureBrand.GetAssessmentNomenclatureProducts())
                {
                    AWindowGroup dummyWG;
                    AWindowset wndowSet;
                    ConstructAssessmentUnit(product.NomenclatureID, this.m_dctDataAccess.NomenclatureBrand.CurrentBrandID, out dummyWG, out wndowSet);

                    BusinessLogic.BusinessLogicQandA.GenerateAssessmentGridProductConfiguration(product, dummyWG, wndowSet
                        , this.m_oUser, this.NumericDisplayParameters);

                    ret[0].Products.Add(product);

                }
            }
            else
            {
                foreach (int brandID in brands)
                {
                    // Brand IDs without a data access are skipped silently.
                    if (this.m_dctDataAccess.All.ContainsKey(brandID))
                    {
                        AssessmentTQGridConfiguration aggc = null;
                        foreach (AssessmentTQProduct product in this.m_dctDataAccess.All[brandID].GetTouchQuoteProducts())
                        {
                            AvailableStepSetInformation stepSetInfo = this.m_dctDataAccess.All[brandID].GetStepSetInformation(product.StepSetID);
                            // Now generate the grid configuration itself
                            BusinessLogic.BusinessLogicQandA.GenerateTouchQuoteGridProductConfiguration(product, stepSetInfo, this.m_oUser, this.NumericDisplayParameters, this.m_dctDataAccess.All[brandID].ParadigmPlusAppConfig);

                            // The result stays null when no requested brand has products. A brand
                            // with no products gets no entry in the list.
                            if (ret == null)
                            {
                                ret = new List<AssessmentTQGridConfiguration>();
                            }

                            if (aggc == null)
                            {
                                aggc = new AssessmentTQGridConfiguration(brandID);
                                ret.Add(aggc);
                            }

                            aggc.Products.Add(product);
                        }
                    }
                }
            }

            return ret;
        }

        public string GetBrandsSerialized(string sBrandListSerialized, bool AllowPKModifications)
        {
            CommonLibrary.Brands.BrandList lBrands = new CommonLibrary.Brands.BrandList();
            // A null or empty input yields the serialization of an empty brand list.
            if (!string.IsNullOrEmpty(sBrandListSerialized))
            {
                lBrands.LoadSerialization(sBrandListSerialized);
                lBrands = this.GetBrands(lBrands, AllowPKModifications);
            }

            return lBrands.GetSerialization();
        }

        public CommonLibrary.Brands.BrandList GetBrands(CommonLibrary.Brands.BrandList lBrands, bool AllowPKModifications)
        {
            // When m_lBrands is null, the list passed in is returned unchanged.
            if (m_lBrands != null)
            {
                foreach (CommonLibrary.Brands.Brand oBrand in m_lBrands)
                {
                    // Only top-level brands are appended, as clones, so later changes to them do
                    // not reach m_lBrands.
                    if (oBrand.IsTopLevel)
                    {
                        lBrands.Add(oBrand.Clone());
                    }
                }

                if (AllowPKModifications)
                {
                    lBrands = ((MIREVELLibrary)this.oDA.GetLibrary()).ModifyBrandList(lBrands);
                }

            }
            return lBrands;
        }

        public Guid? GetQuestionGroupForWindowQuestion(Guid questionId, int brandId)
        {
            IAppDataAccess da;
            // An unknown brand returns null instead of throwing. The brand lookups below follow
            // the same rule.
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;

            return da.GetQuestionGroupForWindowQuestion(questionId);
        }

        /// <summary>
        /// Gets the window question groups from the configurator for a given brand
        /// </summary>
        /// <param name="brandId"></param>
        /// <returns></returns>
        public CommonLibrary.NameValue.NameGuidValueList GetWindowQuestionGroupsForBrand(int brandId)
        {
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;

            return da.GetWindowQuestionGroups();
        }

        /// <summary>
        /// Gets the window questions from the configurator for a given brand
        /// </summary>
        /// <param name="brandId"></param>
        /// <returns></returns>
        public CommonLibrary.NameValue.NameGuidValueList GetWindowQuestionsForBrand(Guid groupId, int brandId)
        {
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;

            return da.GetWindowQuestions(groupId);
        }

        /// <summary>
        /// Gets the window answers from the configurator for a given brand
        /// </summary>
        /// <param name="brandId"></param>
        /// <returns></returns>
        public CommonLibrary.NameValue.NameGuidValueList GetWindowAnswersForBrand(Guid questionId, int brandId)
        {
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;

            return da.GetWindowAnswers(questionId);
        }

        /// <summary>
        /// Gets the series from the configurator for a given brand
        /// </summary>
        /// <param name="brandId"></param>
        /// <returns></returns>
        public CommonLibrary.CentralizedProductFiltering.SeriesWindowSetInfoList GetSeriesForBrand(int brandId)
        {
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;

            return da.GetSeries();
        }

        /// <summary>
        /// Gets the wrapping question groups from the configurator for a given brand
        /// </summary>
        /// <param name="brandId"></param>
        /// <returns></returns>
        public CommonLibrary.NameValue.NameGuidValueList GetWrappingQuestionGroupsForBrand(int brandId)
        {
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;
            return da.GetWrappingQuestionGroups();
        }

        /// <summary>
        /// Gets the product categories for the brand
        /// </summary>
        /// <param name="brandId"></param>
        /// <returns></returns>
        public CommonLibrary.InTreeList GetProductCategoriesForBrand(int brandId)
        {
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;
            string sRetailCategoryTemplateID = da.LoadConfiguratorSettingsValue("RetailProductCategory");
            // A missing or empty setting becomes -1. A non-numeric value makes Convert.ToInt32
            // throw a FormatException.
            int iRetailCategoryTemplateID = string.IsNullOrEmpty(sRetailCategoryTemplateID) ? -1 : Convert.ToInt32(sRetailCategoryTemplateID);

            return da.GetProductCategories(iRetailCategoryTemplateID);
        }

        /// <summary>
        /// Gets the series families for the brand
        /// </summary>
        /// <param name="brandId"></param>
        /// <returns></returns>
        public CommonLibrary.InTreeList GetSeriesFamiliesForBrand(int brandId)
        {
            CommonLibrary.InTreeList ret = new CommonLibrary.InTreeList();
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;
            foreach (Template t in da.GetAllSeriesFamilies())
            {
                CommonLibrary.ImageOverlayTreeNode node = new CommonLibrary.ImageOverlayTreeNode() { ID = t.ID, Name = t.DisplayName };
                node.SetTreeType(CommonLibrary.InTreeTypes.Series);
                ret.Add(node);
            }

            return ret;
        }

        /// <summary>
        /// Gets the wrapping questions from the configurator for a given brand
        /// </summary>
        /// <param name="brandId"></param>
        /// <returns></returns>
        public CommonLibrary.NameValue.NameGuidValueList GetWrappingQuestionsForBrand(Guid groupId, int brandId)
        {
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;
            return da.GetWrappingQuestions(groupId);
        }

        /// <summary>
        /// Gets the wrapping answers from the configurator for a given brand
        /// </summary>
        /// <param name="brandId"></param>
        /// <returns></returns>
        public CommonLibrary.NameValue.NameGuidValueList GetWrappingAnswersForBrand(Guid wrappingQuestionId, int brandId)
        {
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;
            return da.GetWrappingAnswers(wrappingQuestionId);
        }

        /// <summary>
        /// Gets the question group for a given wrapping question for a brand
        /// </summary>
        /// <param name="brandId"></param>
        /// <returns></returns>
        public Guid? GetQuestionGroupForWrappingQuestion(Guid questionId, int brandId)
        {
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;
            return da.GetQuestionGroupForWrappingQuestion(questionId);
        }

        /// <summary>
        /// Gets the windowset questions from the configurator for a given brand
        /// </summary>
        /// <param name="brandId"></param>
        /// <returns></returns>
        public CommonLibrary.NameValue.NameGuidValueList GetWindowsetQuestionsForBrand(int brandId)
        {
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;
            return da.GetWindowsetQuestions();
        }

        /// <summary>
        /// Gets the windowset answers from the configurator for a given brand
        /// </summary>
        /// <param name="brandId"></param>
        /// <returns></returns>
        public CommonLibrary.NameValue.NameGuidValueList GetWindowsetAnswersForBrand(Guid questionId, int brandId)
        {
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;
            return da.GetWindowsetAnswers(questionId);
        }

        /// <summary>
        /// Gets the grille app questions from the configurator for a given brand
        /// </summary>
        /// <param name="brandId"></param>
        /// <returns></returns>
        public CommonLibrary.NameValue.NameGuidValueList GetGrilleAppQuestionsForBrand(int brandId)
        {
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;
            return da.GetGrilleAppQuestions();
        }

        /// <summary>
        /// Gets the grille app answers from the configurator for a given brand
        /// </summary>
        /// <param name="brandId"></param>
        /// <returns></returns>
        public CommonLibrary.NameValue.NameGuidValueList GetGrilleAppAnswersForBrand(Guid questionId, int brandId)
        {
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;
            return da.GetGrilleAppAnswers(questionId);
        }

        /// <summary>
        /// Gets the grille apps from the configurator for a given brand
        /// </summary>
        /// <param name="brandId"></param>
        /// <returns></returns>
        public CommonLibrary.NameValue.NameIDList GetGrilleAppsForBrand(int brandId)
        {
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;
            return da.GetGrilleApps();
        }

        /// <summary>
        /// Gets the grille patterns from the configurator for a given brand
        /// </summary>
        /// <param name="brandId"></param>
        /// <returns></returns>
        public CommonLibrary.NameValue.NameIDList GetGrillePatternsForBrand(int brandId)
        {
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;
            return da.GetGrillePatterns();
        }

        /// <summary>
        /// Gets the mulls for the given brand and orientation
        /// </summary>
        /// <param name="brandId"></param>
        /// <param name="orientation"></param>
        /// <returns></returns>
        public CommonLibrary.NameValue.NameIDList GetMullsForBrand(int brandId, int orientation)
        {
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;
            return da.GetMulls(orientation);
        }

        /// <summary>
        /// Gets the mull values for the given brand
        /// </summary>
        /// <param name="brandId"></param>
        /// <returns></returns>
        public CommonLibrary.NameValue.NameGuidValueList GetMullValuesForBrand(int brandId)
        {
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;
            return da.GetMullValues();
        }

        /// <summary>
        /// Gets the valid mull types
        /// </summary>
        /// <returns></returns>
        public CommonLibrary.NameValue.NameIDList GetMullTypes()
        {
            CommonLibrary.NameValue.NameIDList ret = new CommonLibrary.NameValue.NameIDList();
            // Each entry holds the enum's integer value as its ID and the member name as its Name.
            foreach (MullTypes value in Enum.GetValues(typeof(MullTypes)))
            {
                CommonLibrary.NameValue.NameID nameId = new CommonLibrary.NameValue.NameID() { ID = (int)value, Name = value.ToString() };
                ret.Add(nameId);
            }
            return ret;
        }

        /// <summary>
        /// Gets the mull extensible questions for the given brand
        /// </summary>
        /// <param name="brandId"></param>
        /// <returns></returns>
        public CommonLibrary.NameValue.NameIDList GetMullExtensibleQuestionsForBrand(int brandId)
        {
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;
            return da.GetMullExtensibleQuestions();
        }

        /// <summary>
        /// Gets the mull extensible answers for the given brand and question
        /// </summary>
        /// <param name="brandId"></param>
        /// <returns></returns>
        public CommonLibrary.NameValue.NameIDList GetMullExtensibleAnswersForBrand(int questionId, int brandId)
        {
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;
            return da.GetMullExtensibleAnswers(questionId);
        }

        /// <summary>
        /// Gets the window dimensions for the given brand
        /// </summary>
        /// <param name="brandId"></param>
        /// <returns></returns>
        public CommonLibrary.NameValue.NameGuidValueList GetWindowDimensionsForBrand(int brandId)
        {
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;
            return da.GetWindowDimensions();
        }

        /// <summary>
        /// Gets the window dimensions for the given brand and dimension
        /// </summary>
        /// <param name="brandId"></param>
        /// <returns></returns>
        public CommonLibrary.NameValue.NameGuidValueList GetWindowDimensionAnswersForBrand(Guid windowDimensionId, int brandId)
        {
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;
            return da.GetWindowDimensionAnswers(windowDimensionId);
        }

        /// <summary>
        /// Gets the windowset dimensions for the given brand
        /// </summary>
        /// <param name="brandId"></param>
        /// <returns></returns>
        public CommonLibrary.NameValue.NameGuidValueList GetWindowsetDimensionsForBrand(int brandId)
        {
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;
            return da.GetWindowsetDimensions();
        }

        /// <summary>
        /// Gets the windowset dimensions for the given brand and dimension
        /// </summary>
        /// <param name="brandId"></param>
        /// <param name="dimensionId"></param>
        /// <returns></returns>
        public CommonLibrary.NameValue.NameGuidValueList GetWindowsetDimensionAnswersForBrand(Guid dimensionId, int brandId)
        {
            IAppDataAccess da;
            if (!this.m_dctDataAccess.All.TryGetValue(brandId, out da))
                return null;
            return da.GetWindowsetDimensionAnswers(dimensionId);
        }

        private string GetBrandSqlConnectionString(CommonLibrary.Brands.Brand brand)
        {
            if (brand == null)
                throw new ArgumentNullException();

            if (this.oDA == null)
                throw new InvalidOperationException();

            // The connection string is filled in only when SQL Server may be used and none is set
            // yet, so the returned value can still be empty.
            if (this.MayUseSqlServer() && String.IsNullOrEmpty(brand.SqlConnectionString))
            {
                SetBrandSqlConnectionString(brand, this.oDA.ParadigmPlusAppConfig, false);
            }

            return brand.SqlConnectionString;
        }

        public List<int> RemoveValueAddBranchList(ref string lineItemMaster)
        {
            return null;
        }

        #region "Methods For Copying a Line Item Master"

        public bool NewLineItemMasterFromStockUnit(ref string sLIM)
        {

            // Create/hydrate a new line tiem
            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster newLineItemMaster = new ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster();
            newLineItemMaster.LoadSerialization(sLIM);

            // Make the call
            bool ret = NewLineItemMasterFromStockUnit(ref newLineItemMaster);
            // The ref call can replace the line item master, so it is serialized back only when it
            // is not null.
            if (newLineItemMaster != null)
            {
                // Write serialization if we have a valid result
                sLIM = newLineItemMaster.GetSerialization();
            }
            return ret;
        }

        public bool NewLineItemMasterFromStockUnit(ref CommonLibrary.Quotation.clsLineItemMaster oLIM)
        {
            CallConfiguratorCopyParams param = new CallConfiguratorCopyParams();
            param.LineItemMaster = oLIM;

            bool ret = UpdateLineItemMasterForCopy(param);

            // Set this back for the user
            oLIM = param.LineItemMaster;
            return ret;
        }

        public bool LoadNewLineItemMasterFromUnitConfig(ref string sLIM)
        {
            // Create/hydrate a new line tiem
            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster newLineItemMaster = new ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster();
            newLineItemMaster.LoadSerialization(sLIM);

            // Make the call
            bool ret = LoadNewLineItemMasterFromUnitConfig(ref newLineItemMaster);
            if (newLineItemMaster != null)
            {
                // Write serialization if we have a valid result
                sLIM = newLineItemMaster.GetSerialization();
            }
            return ret;
        }

        public bool LoadNewLineItemMasterFromUnitConfig(ref CommonLibrary.Quotation.clsLineItemMaster oLIM)
        {
            // Get a hydrated window group
            AWindowGroup oWindowGroup = GetNewWindowGroup(oLIM);

            // Hydrate the window
            if (this.m_lPreferences != null && oWindowGroup.ParadigmPlusAppConfig.ApplyPrefsToLostAnswersOnUpdate)
            {
                oWindowGroup.LoadSerialization(oLIM.UnitConfiguration, false, true, this.m_lPreferences);
            }
            else
            {
                oWindowGroup.LoadSerialization(oLIM.UnitConfiguration, false, true);
            }
            // The new line always starts at quantity 1, whatever the stored configuration held.
            oWindowGroup.Quantity = 1;

            // Build the new line item master
            oLIM = ConvertWGToLIMForNewLine(oLIM, oWindowGroup, CommonLibrary.ConfigurationStatus.SelectAll, false, true);

            return true;
        }

        public bool UpdateStockUnitProductKnowledge(ref string lom, ref string Changes, bool IgnoreChangedPKData, out string HashCodes, out string[] OverridePriceModsPerLine)
        {
            // Create a copy of the line item for editing purposes
            ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster lim = new ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster();
            lim.LoadSerialization(lom);

            CommonLibrary.StockUnits.StockUnitHashCodeList hashCodes;
            CommonLibrary.NameValue.clsNameValueVisibleList[] overridenPrices;
            bool bRet = UpdateStockUnitProductKnowledge(ref lim, ref Changes, IgnoreChangedPKData, false, out hashCodes, out overridenPrices);
            // Hash codes and overridden prices are serialized only when the line item survives the
            // update. Otherwise both out values are null.
            if (lim != null)
            {
                HashCodes = hashCodes.GetSerialization();
                lom = lim.GetSerialization();
                OverridePriceModsPerLine = CommonLibrary.NameValue.clsNameValueVisibleList.GetSerialization(overridenPrices, true);

                return bRet;
            }
            else
            {
                HashCodes = null;
                OverridePriceModsPerLine = null;
                return bRet;
            }
        }

        #endregion
        #endregion
    }
}
