/*
 * Supports the add-unit steps of a window configurator. It builds the product tree's list of
 * windowset images and quick codes, turns favorites and quick codes into window groups, and adds
 * windowsets to a group. It also stacks windowsets on top of or beside one another, with mulls
 * between them. Instance methods share the per-brand data access, the configurator app object and
 * the combined-selection flag given to the constructor; the static helpers take their data access
 * as an argument. Tree images come from brand data access, may be replaced by the brand library,
 * are merged with quick codes by tree order and are cached on the ProductTreeInfo per brand and
 * tree. Stacking runs in a set order: a setup or initial-logic call creates mulls and the
 * BeforeStackingRulesDisplayed parameters, then DoMullXWide or PerformBeforeSideBySideStackFinish
 * positions, sizes and links them. The change-unit calls swap windowsets by index, with a matching
 * cancel that restores them.
 */
using System;
using System.Linq;
using System.Collections;
using System.Collections.Generic;

using WeltaRia.Data;


namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Stateful only through the three values captured at construction; none of them is reassigned
    /// afterwards, so one instance can serve repeated add operations against the same brands.
    /// </summary>
    public class AddFormBusinessLogic
    {
        #region Fields (3)

        /// <summary>
        /// Indexed through its All collection by brand ID, taken from a quick code, image, favorite
        /// or tree node, to reach that brand's data access object.
        /// </summary>
        private MultiBrandDataAccess m_dctDataAccess;
        /// <summary>
        /// Handed to every Convertor and BusinessLogicDEC built here; PerformQuickCode checks it
        /// for null before reading RecordPerformanceData, so a null value only turns off
        /// performance recording there.
        /// </summary>
        private ConfiguratorAppObject m_oConfigApp;
        /// <summary>
        /// Only forwarded to the Convertor constructor when a favorite or window-group quick code
        /// is converted into a window group.
        /// </summary>
        private Boolean m_bForCombinedProductSelectionAndDEC;

        #endregion //Fields

        #region Constructors (1)

        public AddFormBusinessLogic(MultiBrandDataAccess dctDataAccess, ConfiguratorAppObject configApp, Boolean forCombinedProductSelectionAndDEC)
        {
            m_dctDataAccess = dctDataAccess;
            m_oConfigApp = configApp;
            m_bForCombinedProductSelectionAndDEC = forCombinedProductSelectionAndDEC;
        }

        #endregion //Constructors

        #region Methods (43)

        /// <summary>
        /// Instance convenience overload that supplies the stored brand data access to the static
        /// version.
        /// </summary>
        public IEnumerable<IProductTreeImage> GetProductTreeImagesForTreeNode(TreeNodeData treeNodeData, ProductTreeInfo productTree, List<QuickCode> quickCodeItems)
        {
            return GetProductTreeImagesForTreeNode(treeNodeData, productTree, quickCodeItems, m_dctDataAccess);
        }

        /// <summary>
        /// Lazy iterator: nothing is fetched until the caller enumerates. It first yields the
        /// node's own images. Only when the product tree has no RequiredBrandID does it go on to
        /// each sibling node, so one tree position can list products from several brands. Each
        /// per-node list comes from the tree's cache when present, so enumerating twice does not
        /// query data access twice for the same brand and tree.
        /// </summary>
        public static IEnumerable<IProductTreeImage> GetProductTreeImagesForTreeNode(TreeNodeData treeNodeData, ProductTreeInfo productTree, List<QuickCode> quickCodeItems, MultiBrandDataAccess dataAccess)
        {
            foreach (IProductTreeImage item in GetProductTreeImagesForTreeNode(treeNodeData.BrandID, treeNodeData.ID, productTree, quickCodeItems, dataAccess))
                yield return item;

            if (!productTree.RequiredBrandID.HasValue)
            {
                foreach (TreeNodeData sibling in treeNodeData.Siblings)
                {
                    foreach (IProductTreeImage item in GetProductTreeImagesForTreeNode(sibling.BrandID, sibling.ID, productTree, quickCodeItems, dataAccess))
                        yield return item;
                }
            }
        }

        /// <summary>
        /// Cache-or-build for one brand/tree pair. A null cache result means the pair was never
        /// built; an empty cached list counts as built and is returned as is. On a miss it picks
        /// the windowset query by mulling workflow, lets the brand library replace the result,
        /// merges with the tree's quick codes and stores the merged list before returning it.
        /// </summary>
        private static List<IProductTreeImage> GetProductTreeImagesForTreeNode(int brandID, int treeID, ProductTreeInfo productTree, List<QuickCode> quickCodeItems, MultiBrandDataAccess dataAccess)
        {
            List<IProductTreeImage> results = productTree.GetCachedWindowsetsAndQuickCodes(brandID, treeID);
            if (results == null)
            {
                results = new List<IProductTreeImage>();
                // An unknown brandID fails here on the All lookup, before any workflow branch is
                // tried.
                IAppDataAccess dataAccessObj = dataAccess.All[brandID];

                WindowSetImagesList WindowSets;
                // -1 marks "no intermediate windowset". It stays -1 in the Standard workflow, and
                // in Stacking when the inclusion filter list is null or empty. It is passed to the
                // library's ModifyWindowSetImagesList in every case.
                int intermediateWSID = -1;
                if (productTree.MullingWorkflow == MullingWorkflows.Stacking)
                {
                    // Stacking restricts the images to those allowed by the selected mulling
                    // sites, and takes the first filter's ExistingWSID as the intermediate
                    // windowset.
                    StackingInclusionFilterList oFilterList = productTree.SelectedMullingSites.GetInclusionFilters();
                    WindowSets = dataAccessObj.GetWindowSetImages(treeID, oFilterList);
                    if (oFilterList != null && oFilterList.Count != 0)
                        intermediateWSID = oFilterList[0].ExistingWSID;
                }
                else if (productTree.MullingWorkflow == MullingWorkflows.MullingInTheTree)
                {
                    // In the MullingInTheTree workflow the lower windowset's WSID both narrows the
                    // image query and serves as the intermediate ID passed to the library.
                    intermediateWSID = productTree.LowerWindowset.WSID;
                    WindowSets = dataAccessObj.GetWindowSetImages(treeID, intermediateWSID);
                }
                else if (productTree.MullingWorkflow == MullingWorkflows.Standard)
                {
                    WindowSets = dataAccessObj.GetWindowSetImages(treeID);
                }
                else
                {
                    // Any workflow value other than the three handled ones throws, so a new
                    // MullingWorkflows member needs its own branch here.
                    throw new NotImplementedException();
                }

                //Modify the Window Set Images depending on the Library functionality when necessary.
                WindowSetImagesList modifiedWindowSets = ((MIREVELLibrary)dataAccessObj.GetLibrary()).ModifyWindowSetImagesList(WindowSets, intermediateWSID);
                // A null from the library means "no change"; only a non-null list replaces the one
                // from data access.
                if (modifiedWindowSets != null)
                    WindowSets = modifiedWindowSets;

                // Restricted to this brand and tree and sorted, because the merge below expects
                // quick codes in ascending TreeOrder.
                QuickCodeList QuickCodes = GetTreeOrderedQuickCodes(treeID, brandID, quickCodeItems);
                foreach (IProductTreeImage item in MergeWindowSetsAndQuickCodesByTreeOrder(WindowSets, QuickCodes, dataAccessObj.ConfiguratorImagesPath))
                    results.Add(item);

                // Stored even when the merge produced nothing, so a brand/tree with no products is
                // not queried again for this product tree.
                productTree.CacheWindowsetsAndQuickCodes(brandID, treeID, results);
            }

            return results;
        }

        /// <summary>
        /// Two-pointer merge of two ascending sequences, windowsets by Order and quick codes by
        /// TreeOrder. On equal values the windowset comes first because of the &lt;= test. Example:
        /// windowset orders 1 and 3 with quick code tree orders 2 and 3 yield WS1, QC2, WS3, QC3.
        /// When one side runs out, the rest of the other side is emitted unchanged.
        /// </summary>
        private static IEnumerable<IProductTreeImage> MergeWindowSetsAndQuickCodesByTreeOrder(WindowSetImagesList WindowSets, QuickCodeList QuickCodes, string sImageBasePath)
        {
            IEnumerator<WindowSetImages> oWSEnumerator = WindowSets.GetEnumerator();
            // The quick-code list is walked with a non-generic enumerator, so each Current is cast
            // to QuickCode below.
            IEnumerator oQuickCodeEnumerator = QuickCodes.GetEnumerator();

            //Initialize the enumerators
            WindowSetImages oNextWindowSet = null;
            QuickCode oNextQuickCode = null;
            if (oWSEnumerator.MoveNext())
                oNextWindowSet = oWSEnumerator.Current;
            if (oQuickCodeEnumerator.MoveNext())
                oNextQuickCode = (QuickCode)oQuickCodeEnumerator.Current;

            // Null in either look-ahead variable means that side is exhausted; the loop ends once
            // both are null.
            while (oNextWindowSet != null || oNextQuickCode != null)
            {
                // Take the windowset when there are no quick codes left, or when its Order is not
                // greater than the pending quick code's TreeOrder.
                if (oNextWindowSet != null && (oNextQuickCode == null || oNextWindowSet.Order <= oNextQuickCode.TreeOrder))
                {
                    yield return oNextWindowSet;
                    if (oWSEnumerator.MoveNext())
                        oNextWindowSet = oWSEnumerator.Current;
                    else //We've reached the end of the WS list so set it to null so we use up the QC list.
                        oNextWindowSet = null;
                }
                else
                {
                    // Each quick code is wrapped in a QuickCodeInTree so it can sit in the same
                    // list as windowset images.
                    QuickCodeInTree oTreeViewObject = new QuickCodeInTree();
                    oTreeViewObject.QuickCode = oNextQuickCode;
                    string sDisplayName = oNextQuickCode.ProductTreeDisplayName;
                    // Falls back to the raw Code when no tree display name is set (null or empty).
                    if (string.IsNullOrEmpty(sDisplayName))
                        sDisplayName = oNextQuickCode.Code;
                    oTreeViewObject.DisplayName = sDisplayName;
                    string sRelImagePath = oNextQuickCode.ProductTreeImageRelativePath;
                    // Image paths are set only when the quick code has a relative image path;
                    // otherwise both stay at their defaults and the item has no image.
                    if (!string.IsNullOrEmpty(sRelImagePath))
                    {
                        oTreeViewObject.ImageRelativePath = sRelImagePath;
                        oTreeViewObject.ImageBasePath = sImageBasePath;
                    }

                    yield return oTreeViewObject;
                    if (oQuickCodeEnumerator.MoveNext())
                        oNextQuickCode = (QuickCode)oQuickCodeEnumerator.Current;
                    else
                        oNextQuickCode = null;
                }
            }
        }

        /// <summary>
        /// Linear scan over every supplied quick code, keeping those whose BrandID and TreeID both
        /// match. The sort uses QuickCodeOrderComparer, and the merge that consumes this list
        /// compares TreeOrder, so that comparer's order has to agree with TreeOrder for the merge
        /// to interleave correctly.
        /// </summary>
        private static QuickCodeList GetTreeOrderedQuickCodes(int TreeID, int BrandID, List<QuickCode> quickCodeItems)
        {
            QuickCodeList SortedQuickCodeList = new QuickCodeList();
            foreach (QuickCode item in quickCodeItems)
            {
                if (item.BrandID == BrandID && item.TreeID == TreeID)
                    SortedQuickCodeList.Add(item);
            }
            SortedQuickCodeList.Sort(new QuickCodeOrderComparer());
            return SortedQuickCodeList;
        }

        /// <summary>
        /// Adds a chosen windowset to the group. First, VerifyWindowGroup may swap the group for a
        /// new one of the windowset's brand, reported through NewWGCreated and the ref parameter.
        /// Then one of three paths runs. A windowset-type standard applies its XML and class,
        /// recalculates the mull window groups and fills the windows. Any other standard type
        /// applies the Standard2 class as answered by the user. A non-standard unit only applies
        /// layout changes and fills the windows. selectedStandard is read only on the standard
        /// path.
        /// </summary>
        public void RunLogicForWindowSetAdd(out bool NewWGCreated, ref AWindowGroup windowGroup, AWindowset windowSet, EUnitType unitType, Standard selectedStandard, Guid standardID = default(Guid), AWindowGroup originalEditGroup = null)
        {
            NewWGCreated = false;

            // The brand check happens before the add, so the windowset always lands in a group of
            // its own brand. When an originalEditGroup is given, its line-item info moves to any
            // replacement group.
            VerifyWindowGroup(windowSet.DataAccess.CurrentBrandID, ref windowGroup, out NewWGCreated, originalEditGroup);

            if (unitType == EUnitType.Standard)
            {
                if (selectedStandard.standardType == StandardTypes.windowset)
                {
                    // The standard XML and its Standard class are both looked up by standardID,
                    // not by the windowset's WSID.
                    string XML = windowSet.DataAccess.GetWindowSetStandard(standardID);
                    windowGroup.WindowSets.Add(windowSet);
                    ApplyStandard LayoutQuestions = new ApplyStandard();
                    var WSStandardClass = (Standard)windowSet.DataAccess.GetWindowSetStandardClass(standardID);
                    LayoutQuestions.ApplyStandardToWindowSet(windowSet, XML, windowSet.DataAccess, false, true, WSStandardClass);
                    // Mull window groups are rebuilt after the standard changes the layout and
                    // before the windows are filled, so the fill sees the current grouping.
                    windowGroup.CalcMullWindowGroups(false);
                    windowSet.FillWindowsWrap();
                }
                else
                {
                    windowGroup.WindowSets.Add(windowSet);

                    ApplyStandard LayoutQuestions = new ApplyStandard();
                    var WSStandardClass = (Standard)windowSet.DataAccess.GetWindowSetStandard2Class(standardID);
                    LayoutQuestions.ApplyStandardToWindowSet(windowSet, windowSet.DataAccess, WSStandardClass, AnsweredBy.User);
                }
            }
            // Change in Legacy Logic
            else
            {
                windowGroup.WindowSets.Add(windowSet);
                windowSet.ApplyLayoutChangesWrap();
                windowSet.FillWindowsWrap();
            }
        }

        /// <summary>
        /// Runs MullHelper.EnsureValid(false) on each of the windowset's own mulls in turn; a
        /// windowset with no mulls is left untouched.
        /// </summary>
        public void PerformMullValidation(AWindowGroup windowGroup, AWindowset windowSet)
        {
            foreach (Mull mull in windowSet.mulls)
            {
                MullHelper helper = new MullHelper(mull, windowGroup, windowSet);
                helper.EnsureValid(false);
            }
        }

        /// <summary>
        /// Called after a stack completes: the group switches to the MullingInTheTree workflow.
        /// Start Ys are computed here only when the group's drawing does not already update them,
        /// and then all limitations are recalculated.
        /// </summary>
        public void RunPostStackingLogic(AWindowGroup windowGroup, AWindowset windowSet)
        {
            windowGroup.MullingWorkflow = MullingWorkflows.MullingInTheTree;
            if (!windowGroup.DrawMeUpdatesStartYs)
                windowGroup.CalculateStartYs();

            // Added logic similar to GroupMeasurements()
            windowGroup.CalcAllLimitations(false, true);
        }

        /// <summary>
        /// Maps the user's width choice onto StackingTypes and also stores it on the windowset. Any
        /// other WideType value returns NotSet and leaves the windowset's StackingType unchanged.
        /// </summary>
        public StackingTypes GetStackingLogicFlow(AWindowset windowSet, WideType userSelection)
        {
            // From CADTree's ProductSelectionCADTree class
            if (userSelection == WideType.Custom)
            {
                windowSet.StackingType = StackingTypes.Custom;
                return StackingTypes.Custom;
            }
            else if (userSelection == WideType.Match)
            {
                windowSet.StackingType = StackingTypes.Match; //Side-by-side
                return StackingTypes.Match;
            }
            else if (userSelection == WideType.OneWide)
            {
                windowSet.StackingType = StackingTypes.OneWide; //Mull-up
                return StackingTypes.OneWide;
            }

            return StackingTypes.NotSet;
        }

        /// <summary>
        /// First step of a vertical stack. The windowset is added to the group and a horizontal
        /// mull is fetched for its WSID. The library initialises the mull, which is then validated,
        /// and both BeforeStackingRulesDisplayed hooks run. The out mull and parameters are what
        /// DoMullXWide later consumes. The parameters are built with false and no upper windowset,
        /// unlike PerformChangeUnitStackingStart, which passes true and the real upper windowset.
        /// </summary>
        public void PerformStackingSetup(AWindowGroup windowGroup, AWindowset windowSet, AWindowset lowerWS, out Mull mull, out BeforeStackingRulesDisplayedParameters bSRDP)
        {
            windowGroup.WindowSets.Add(windowSet);

            // The new mull belongs to the windowset being added, not to the one below it.
            mull = (Mull)windowSet.DataAccess.GetWindowSetHMull(windowSet.WSID);
            windowGroup.LibraryObject.InitializeMull(mull, windowGroup, windowSet);
            MullHelper helper = new MullHelper(mull, windowGroup, windowSet);
            helper.EnsureValid(false);

            // Change in Legacy Logic
            windowGroup.LibraryObject.BeforeStackingRulesDisplayed(windowSet, mull);

            // From CADTree's CADTreeMullingPopup class
            bSRDP = new BeforeStackingRulesDisplayedParameters(windowSet, mull, windowGroup, lowerWS, false, null /* upperWS */);
            windowGroup.LibraryObject.BeforeStackingRulesDisplayed2(bSRDP);
        }

        /// <summary>
        /// Gathers the quick codes of each product-selection brand through the per-brand overload,
        /// then sorts the combined list once more with QuickCodeComparer so brands interleave by
        /// that comparer. Codes from different brands are kept even when they look alike.
        /// </summary>
        public static QuickCodeList GetQuickCodes(MultiBrandDataAccess DataAccessDictionary)
        {
            QuickCodeList SortedQuickCodeList = new QuickCodeList();
            foreach (int BrandID in DataAccessDictionary.ProductSelectionBrands.Select(x => x.CurrentBrandID))
            {
                SortedQuickCodeList.AddRange(GetQuickCodes(BrandID, DataAccessDictionary));
            }
            SortedQuickCodeList.Sort(new QuickCodeComparer());
            return SortedQuickCodeList;
        }

        /// <summary>
        /// Returns an empty, sorted list when the brand is not in All or is a nomenclature brand.
        /// Otherwise it returns every quick code the brand's data access reports, or the library's
        /// replacement list when that is non-null. The sort is in place on whichever list is
        /// returned.
        /// </summary>
        public static QuickCodeList GetQuickCodes(int BrandID, MultiBrandDataAccess DataAccessDictionary)
        {
            QuickCodeList SortedQuickCodeList = new QuickCodeList();

            if (DataAccessDictionary.All.ContainsKey(BrandID))
            {
                IDataAccess qcDataAccess = DataAccessDictionary.All[BrandID];
                if (!qcDataAccess.IsNomenclatureBrand)
                {
                    MIREVELLibrary library = (MIREVELLibrary)qcDataAccess.GetLibrary();
                    SortedQuickCodeList = (QuickCodeList)qcDataAccess.GetAllQuickCodes();

                    //Modify the Quick Code list depending on the Library functionality when necessary.
                    QuickCodeList modifiedQuickCodes = library.ModifyQuickCodeList(SortedQuickCodeList);
                    if (modifiedQuickCodes != null)
                        SortedQuickCodeList = modifiedQuickCodes;
                }
            }

            SortedQuickCodeList.Sort(new QuickCodeComparer());
            return SortedQuickCodeList;
        }

        /// <summary>
        /// Keeps only quick codes whose tree exists in the given product tree under the same brand;
        /// quick codes with TreeID -1 are never kept. The output is not re-sorted: it follows the
        /// flat tree order and, within one node, the order of the input list. Example: codes A
        /// (tree 5, brand 1) and B (tree 5, brand 2) against a single node with ID 5 and brand 1
        /// give only A.
        /// </summary>
        public static QuickCodeList FilterQuickCodesByTree(TreeNodeList currentProductTree, QuickCodeList currentQuickCodeList)
        {
            QuickCodeList SortedQuickCodeList = new QuickCodeList();

            // Groups the quick codes by TreeID first, so each tree node costs one dictionary
            // lookup instead of a scan of the whole quick-code list.
            Dictionary<int, ArrayList> treeIDLookup = new Dictionary<int, ArrayList>();
            foreach (QuickCode tmpQuickCode in currentQuickCodeList)
            {
                if (tmpQuickCode.TreeID != -1)
                {
                    if (treeIDLookup.ContainsKey(tmpQuickCode.TreeID))
                    {
                        treeIDLookup[tmpQuickCode.TreeID].Add(tmpQuickCode);
                    }
                    else
                    {
                        ArrayList newValue = new ArrayList();
                        newValue.Add(tmpQuickCode);
                        treeIDLookup[tmpQuickCode.TreeID] = newValue;
                    }
                }
            }

            foreach (TreeNode node in currentProductTree.GetFlatTreeList())
            {
                if (treeIDLookup.ContainsKey(node.ID))
                {
                    foreach (QuickCode tmpQuickCode in treeIDLookup[node.ID])
                    {
                        // Tree IDs can repeat across brands, so the brand must match as well as
                        // the tree ID.
                        if (tmpQuickCode.BrandID == node.BrandID)
                        {
                            SortedQuickCodeList.Add(tmpQuickCode);
                        }
                    }
                }
            }

            return SortedQuickCodeList;
        }

        /// <summary>
        /// Converts a favorite into a window group. 
        /// </summary>
        /// <returns>True if the favorite has filtered windowsets or materials. False if there is an error or no filtering.</returns>
        public bool ConvertMyFavoriteToWindowGroup(ZALDETIA.CommonLibrary.Favorite favorite, ref AWindowGroup windowGroup, ref string PKUpdateMessage, string Token)
        {
            // Returns true when the converted group shows any filtering, and also when conversion
            // throws one of the three catalogue exceptions caught below; any other exception
            // propagates to the caller. If the throw comes from the conversion itself, windowGroup
            // keeps its old value. If it comes later, the caller already holds the new group.
            bool DidFavoriteFilter = false;
            try
            {
                IDataAccess favoriteDataAccess = m_dctDataAccess.All[favorite.BrandID];
                var currentLIM = favorite.LineItemMaster;
                // The conversion is always run with a quantity of 1, whatever quantity the
                // favorite was saved with.
                currentLIM.Quantity = 1;
                Convertor convertor = new Convertor(false, m_oConfigApp, m_bForCombinedProductSelectionAndDEC);
                // ScreensRequired is carried over from the current group. CheckPKUpdate makes the
                // convertor collect messages into oParams.PKUpdateMessages, which is read right
                // after the conversion. ResetIDs gives the new group fresh IDs.
                var oParams = new ConvertLIMToWGParams { DataAccess = favoriteDataAccess, ScreensRequired = windowGroup.ScreensRequired, Context = WindowGroupContexts.Child, CheckPKUpdate = true, UpdateTheWorld = false, ResetIDs = true };
                windowGroup = convertor.ConvertLIMToWG(currentLIM, oParams);
                PKUpdateMessage = oParams.PKUpdateMessages;
                // The filtering check runs on the freshly converted group, before pre-edit
                // processing can alter its windowsets.
                DidFavoriteFilter = IsWindowsetFiltered(windowGroup, Token);
                BusinessLogicDEC.PerformPreEditProcessing(windowGroup, true, false);

                // Apply wrap preferences
                foreach (AMullWindowGroup mullGroup in windowGroup.mullWindowGroups)
                {
                    // The count that ApplyWrapPreferences returns through the ref argument is not
                    // used. Each mull group's own data access applies the preferences here,
                    // whereas PerformQuickCode uses the quick code brand's data access.
                    int iTmp = 0;
                    mullGroup.DataAccess.ApplyWrapPreferences(mullGroup, ref iTmp);
                }
            }
            catch (ZALDETIA.CommonLibrary.FilteredWindowsetException)
            {
                DidFavoriteFilter = true;
            }
            catch (ZALDETIA.CommonLibrary.MissingWindowsetException)
            {
                DidFavoriteFilter = true;
            }
            catch (ZALDETIA.CommonLibrary.MissingSeriesException)
            {
                DidFavoriteFilter = true;
            }
            return DidFavoriteFilter;
        }

        /// <summary>
        /// Reports filtering in two stages. First, any windowset with a family or windowset filter
        /// type gives true at once. Otherwise, when token filtering is enabled and a token string
        /// was passed, the token's node ID is looked up. A positive ID makes any windowset whose
        /// TokenID differs count as filtered; an ID of zero or below skips the token check.
        /// </summary>
        private bool IsWindowsetFiltered(AWindowGroup windowGroup, string Token)
        {
            bool DidFavoriteFilter = false;
            foreach (AWindowset windowSet in windowGroup.WindowSets)
            {
                ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes filterType = windowSet.FilterType;
                if (filterType == ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes.FamilyFilter || filterType == ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes.WindowsetFilter)
                {
                    DidFavoriteFilter = true;
                    break;
                }
            }

            if (!DidFavoriteFilter && windowGroup.ParadigmPlusAppConfig.UseTokenFiltering && Token != string.Empty)
            {
                int tokenID = windowGroup.DataAccess.GetTokenNodeID(Token);
                if (tokenID > 0)
                {
                    foreach (AWindowset windowSet in windowGroup.WindowSets)
                    {
                        // Equals on the boxed int, so the result depends on TokenID's type
                        // matching int; any windowset outside the token node marks the whole
                        // favorite as filtered.
                        if (!tokenID.Equals(windowSet.TokenID))
                        {
                            DidFavoriteFilter = true;
                            break;
                        }
                    }
                }
            }
            return DidFavoriteFilter;
        }

        /// <summary>
        /// The primary entry point for applying quick codes
        /// </summary>
        public PerformQuickCodeResult PerformQuickCode(QuickCode c, ref AWindowGroup windowGroup, out bool NewWGCreated)
        {
            // NewWGCreated starts false and is raised only by the branches that replace or
            // recreate the group.
            NewWGCreated = false;
            // Performance is recorded only when an app object exists, recording is switched on and
            // a static recorder has been registered.
            if (m_oConfigApp != null && m_oConfigApp.RecordPerformanceData && ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject != null)
            {
                ZALDETIA.CommonLibrary.PerformanceData.AddPerformanceDataStatic.AddPerformanceDataObject.InsertPerformanceRecordOperationTotals(ZALDETIA.CommonLibrary.PerformanceData.OperationType.ProductSelectionQuickCode, true, ZALDETIA.CommonLibrary.ConfiguratorTypes.Secondary, 1, true);
            }

            // Every quick-code type, including Normal, resolves its brand here, so an unknown
            // BrandID fails before the type is checked.
            IDataAccess qcDataAccess = m_dctDataAccess.All[c.BrandID];

            QuickCodeTypes qcType = c.QuickCodeType;
            if (qcType == QuickCodeTypes.WindowGroup)
            {
                // This branch swallows every exception as InvalidQuickCode; the WindowsetXML and
                // Standard2 branches let exceptions propagate.
                try
                {
                    string XML = qcDataAccess.GetQuickCodeXML(c);
                    // An empty XML string means the quick code holds no serialised line item and
                    // is reported as invalid.
                    if (XML.Length > 0)
                    {
                        var liTemp = new ZALDETIA.CommonLibrary.Quotation.clsLineItemMaster();
                        liTemp.LoadSerialization(XML);

                        Convertor convertor = new Convertor(false, m_oConfigApp, m_bForCombinedProductSelectionAndDEC);
                        var oParams = new ConvertLIMToWGParams { DataAccess = qcDataAccess, ScreensRequired = windowGroup.ScreensRequired, Context = WindowGroupContexts.Child, ForCopy = false, UpdateTheWorld = false, ResetIDs = true };
                        // The whole group is replaced by one deserialised from the quick code's
                        // line item, so VerifyWindowGroup is not needed; any windowsets in the
                        // previous group are not carried over.
                        windowGroup = convertor.ConvertLIMToWG(liTemp, oParams);
                        BusinessLogicDEC.PerformPreEditProcessing(windowGroup, true, false);
                        NewWGCreated = true;

                        // Apply wrap preferences
                        foreach (AMullWindowGroup mullGroup in windowGroup.mullWindowGroups)
                        {
                            int iTmp = 0;
                            // Unlike ConvertMyFavoriteToWindowGroup, the quick code brand's data
                            // access applies the wrap preferences to each mull group.
                            qcDataAccess.ApplyWrapPreferences(mullGroup, ref iTmp);
                        }

                        return PerformQuickCodeResult.OK;
                    }

                    return PerformQuickCodeResult.InvalidQuickCode;
                }
                catch
                {
                    return PerformQuickCodeResult.InvalidQuickCode;
                }
            }
            else if (qcType == QuickCodeTypes.WindowsetXML)
            {
                // The XML quick code needs both a non-empty XML string and a windowset for its
                // WSID; missing either gives InvalidQuickCode and leaves the group unchanged.
                int intWindowsetWSID = c.WSID;
                string XML = qcDataAccess.GetQuickCodeXML(c);
                if (XML.Length > 0)
                {
                    AWindowset oWS = (AWindowset)qcDataAccess.GetWindowSet(intWindowsetWSID);
                    if (oWS != null)
                    {
                        bool WGCreated = false;
                        // The group may be swapped for a new one of the quick code's brand before
                        // the windowset is added; NewWGCreated is only ever raised here, never
                        // lowered.
                        VerifyWindowGroup(c.BrandID, ref windowGroup, out WGCreated);
                        if (WGCreated)
                            NewWGCreated = WGCreated;
                        windowGroup.WindowSets.Add(oWS);
                        ApplyStandard LayoutQuestions = new ApplyStandard();
                        // The standard class is looked up by the quick code's own ID, while the
                        // windowset came from its WSID.
                        var WSStandardClass = (Standard)qcDataAccess.GetWindowSetStandardClass(c.ID);
                        LayoutQuestions.ApplyStandardToWindowSet(oWS, XML, qcDataAccess, false, true, WSStandardClass);
                        windowGroup.CalcMullWindowGroups(false);
                        oWS.FillWindowsWrap();
                        return PerformQuickCodeResult.OK;
                    }

                    return PerformQuickCodeResult.InvalidQuickCode;
                }

                return PerformQuickCodeResult.InvalidQuickCode;
            }
            else if (qcType == QuickCodeTypes.Standard2)
            {
                // Standard2 needs no XML; only the windowset must exist, and the Standard2 class
                // found by quick code ID supplies the answers, marked as answered by the user.
                int intWindowsetWSID = c.WSID;
                AWindowset oWS = (AWindowset)qcDataAccess.GetWindowSet(intWindowsetWSID);
                if (oWS != null)
                {
                    bool WGCreated = false;
                    VerifyWindowGroup(c.BrandID, ref windowGroup, out WGCreated);
                    if (WGCreated)
                        NewWGCreated = WGCreated;

                    windowGroup.WindowSets.Add(oWS);
                    ApplyStandard LayoutQuestions = new ApplyStandard();
                    var WSStandardClass = (Standard)qcDataAccess.GetWindowSetStandard2Class(c.ID);
                    LayoutQuestions.ApplyStandardToWindowSet(oWS, qcDataAccess, WSStandardClass, AnsweredBy.User);

                    return PerformQuickCodeResult.OK;
                }

                return PerformQuickCodeResult.InvalidQuickCode;
            }
            else if (qcType == QuickCodeTypes.Normal)
            {
                // Normal quick codes leave the group untouched here; the caller decides what to do
                // with the NormalQuickCode result.
                return PerformQuickCodeResult.NormalQuickCode;
            }

            return PerformQuickCodeResult.InvalidQuickCode;
        }

        /// <summary>
        /// The quick code supplies only its brand ID, used to check or replace the group. The given
        /// windowset is then appended, its layout changes applied and its windows filled.
        /// </summary>
        public void ApplyQuickCode(QuickCode c, ref AWindowGroup windowGroup, AWindowset windowSet, out bool NewWGCreated)
        {
            NewWGCreated = false;

            bool WGCreated = false;
            VerifyWindowGroup(c.BrandID, ref windowGroup, out WGCreated);
            if (WGCreated)
                NewWGCreated = WGCreated;

            windowGroup.WindowSets.Add(windowSet);
            windowSet.ApplyLayoutChangesWrap();
            windowSet.FillWindowsWrap();
        }
        /// <summary>
        /// Same group check as the other overload. A standard unit's state is loaded from the
        /// standard XML found by standardID, after the windowset has been added. Any other unit
        /// type gets the plain layout-and-fill treatment instead.
        /// </summary>
        public void ApplyQuickCode(QuickCode c, AWindowset windowSet, ref AWindowGroup windowGroup, EUnitType unitType, Guid standardID, out bool NewWGCreated)
        {
            NewWGCreated = false;
            IDataAccess qcDataAccess = m_dctDataAccess.All[c.BrandID];

            bool WGCreated = false;
            VerifyWindowGroup(c.BrandID, ref windowGroup, out WGCreated);
            if (WGCreated)
                NewWGCreated = WGCreated;

            if (unitType == EUnitType.Standard)
            {
                windowGroup.WindowSets.Add(windowSet);
                string XML = qcDataAccess.GetWindowSetStandard(standardID);
                windowSet.LoadSerialization(XML);
            }
            else
            {
                windowGroup.WindowSets.Add(windowSet);
                windowSet.ApplyLayoutChangesWrap();
                windowSet.FillWindowsWrap();
            }
        }

        /// <summary>
        /// Prepares a Normal quick code. It loads the windowset for the quick code's WSID and binds
        /// it to the quick code brand's data access. On every FramedWidth layout question it
        /// preselects, as answered by System, the first answer whose FloatValue equals NumberWide.
        /// It then returns the brand's standards for that windowset, leaving out its hidden
        /// standard groups. Example: NumberWide 3 selects the answer with FloatValue 3.0. When no
        /// windowset is found, it returns null and standards stays null.
        /// </summary>
        public AWindowset ApplyLayoutQuestionsForNormalQuickCode(QuickCode c, out StandardList standards)
        {
            standards = null;
            IDataAccess qcDataAccess = m_dctDataAccess.All[c.BrandID];

            AWindowset oWS = (AWindowset)qcDataAccess.GetWindowSet(c.WSID);
            if (oWS != null)
            {
                oWS.DataAccess = qcDataAccess;
                foreach (Question oQ in oWS.LayoutQuestions)
                {
                    if (oQ.LayoutQuestionType == LayoutQuestionTypes.FramedWidth)
                    {
                        foreach (Answer oA in oQ.Answers)
                        {
                            // Exact float-to-int comparison: a width answer matches only when its
                            // value is exactly the whole number.
                            if (oA.FloatValue == c.NumberWide)
                            {
                                oQ.SetCurrentAnswerAndAnsweredBy(oA, AnsweredBy.System);
                                break;
                            }
                        }
                    }
                }

                standards = (StandardList)qcDataAccess.GetAllWindowSetStandards(oWS.WSID, oWS.HiddenWindowsetStandardGroups);
            }

            return oWS;
        }

        /// <summary>
        /// Loads the brand's configuration file on every call, even when nothing else changes. The
        /// group is replaced when it has no data access or belongs to another brand. The
        /// replacement keeps only the few header fields that GetNewWindowGroupFromExistingGroup
        /// copies, so the old group's windowsets and mulls are dropped. When originalEditGroup is
        /// given, its line-item info is copied onto the replacement.
        /// </summary>
        public void VerifyWindowGroup(int iBrandID, ref AWindowGroup windowGroup, out bool NewWGCreated, AWindowGroup originalEditGroup = null)
        {
            IAppDataAccess quickCodeAppDataAccess = m_dctDataAccess.All[iBrandID];
            quickCodeAppDataAccess.LoadBrandConfigurationFile();
            NewWGCreated = false;

            if (windowGroup.DataAccess == null || windowGroup.DataAccess.CurrentBrandID != iBrandID)
            {
                // Recreate window group for the new brand.
                AWindowGroup newWG = GetNewWindowGroupFromExistingGroup(quickCodeAppDataAccess, windowGroup);
                NewWGCreated = true;
                windowGroup = newWG;
                if (originalEditGroup != null)
                {
                    windowGroup.CopyLineItemInfoOnBrandChange(originalEditGroup);
                }
            }
        }
        /// <summary>
        /// Recreate window group for the new brand.
        /// </summary>
        public static AWindowGroup GetNewWindowGroupFromExistingGroup(IAppDataAccess dataAccess, AWindowGroup existingGroup)
        {
            // Recreate window group for the new brand.
            AWindowGroup newWG = (AWindowGroup)dataAccess.GetWindowGroupStandardObject();
            // Starts from the brand's standard window group object and carries over only quantity,
            // the screens flag, the quantity-change flag, base number, line item master ID,
            // context and parent configurator type; everything else comes from the new brand's
            // standard object.
            newWG.Quantity = existingGroup.Quantity;
            newWG.ScreensRequired = existingGroup.ScreensRequired;
            newWG.CallConfiguratorOnQtyChange = existingGroup.CallConfiguratorOnQtyChange;
            newWG.BaseNumber = existingGroup.BaseNumber;
            newWG.LineItemMasterID = existingGroup.LineItemMasterID;
            newWG.Context = existingGroup.Context;
            newWG.ParentConfiguratorType = existingGroup.ParentConfiguratorType;
            return newWG;
        }

        public AWindowset RetrieveChosenWindowsetObject(WindowSetImages ChosenImage, AWindowGroup windowGroup, bool GatherWSIDOnly, bool AddingStackable)
        {
            // Unpacks the image's windowset ID and brand and defers to the ID-based overload.
            return RetrieveChosenWindowsetObject(ChosenImage.WindowSetID, ChosenImage.BrandID, windowGroup, GatherWSIDOnly, AddingStackable);
        }
        public AWindowset RetrieveChosenWindowsetObject(int WSID, int BrandID, AWindowGroup windowGroup, bool GatherWSIDOnly, bool AddingStackable)
        {
            // The windowset is fetched fresh from the brand's data access. When a stackable unit
            // is being added for real (not only gathering its WSID), the last mull window group
            // runs its pre-layout stacking script on it, so the group must have at least one mull
            // window group at that point.
            AWindowset oWS = (AWindowset)m_dctDataAccess.All[BrandID].GetWindowSet(WSID);
            if (AddingStackable && !GatherWSIDOnly)
            {
                //Temporary change until we can call the 2 statements at the end of the MDR logic call after swapping the windowsets.
                windowGroup.mullWindowGroups[windowGroup.mullWindowGroups.Count - 1].CommonDLL.StackingScriptBeforeLayout(oWS);
            }
            return oWS;
        }

        public IEnumerable<IProductTreeImage> GetProductTreeImages(IEnumerable<IProductTreeImage> Products, IEnumerable<TreeNodeInTree> TreeNodesInTree)
        {
            // Lazy concatenation: tree nodes come first, then products, and a null sequence on
            // either side is skipped rather than failing.
            if (TreeNodesInTree != null)
            {
                foreach (var item in TreeNodesInTree)
                    yield return item;
            }
            if (Products != null)
            {
                foreach (var item in Products)
                    yield return item;
            }
        }

        public void AddBottomMullReferences(AWindowset TopWS, Mull BottomMull)
        {
            // As in AttachHMull, grid row 0 is the row next to a mull below the windowset. Windows
            // in that row that overlap the mull's X span are linked to it in both directions, and
            // AddUnique keeps repeated calls from adding duplicates.
            foreach (AWindow oW in TopWS.Windows)
            {
                if (oW.GridPositions.HasRow(0) && oW.OverlapsX(BottomMull.StartX, BottomMull.EndX))
                {
                    oW.BottomMulls.AddUnique(BottomMull);
                    BottomMull.TopWindows.AddUnique(oW);
                }
            }
        }

        public void AddTopMullReferences(AWindowset BottomWS, Mull TopMull)
        {
            // Row NumberHigh - 1 is the row next to a mull above the windowset. Only windows in
            // that row whose X range overlaps the mull are linked, both ways.
            foreach (AWindow oW in BottomWS.Windows)
            {
                if (oW.GridPositions.HasRow(BottomWS.NumberHigh - 1) && oW.OverlapsX(TopMull.StartX, TopMull.EndX))
                {
                    oW.TopMulls.AddUnique(TopMull);
                    TopMull.BottomWindows.AddUnique(oW);
                }
            }
        }

        public void AddLeftMullReferences(AWindowset RightWS, Mull LeftMull)
        {
            // Column 0 faces a mull on the left. Windows in it that overlap the mull's Y span get
            // the mull in LeftMulls, and the mull gets them in RightWindows.
            foreach (AWindow oW in RightWS.Windows)
            {
                if (oW.GridPositions.HasColumn(0) && oW.OverlapsY(LeftMull.StartY, LeftMull.EndY))
                {
                    oW.LeftMulls.AddUnique(LeftMull);
                    LeftMull.RightWindows.AddUnique(oW);
                }
            }
        }

        public void AddRightMullReferences(AWindowset LeftWS, Mull RightMull)
        {
            // The last column, NumberWide - 1, faces a mull on the right; the overlap test is on Y
            // because the mull is vertical.
            foreach (AWindow oW in LeftWS.Windows)
            {
                if (oW.GridPositions.HasColumn(LeftWS.NumberWide - 1) && oW.OverlapsY(RightMull.StartY, RightMull.EndY))
                {
                    oW.RightMulls.AddUnique(RightMull);
                    RightMull.LeftWindows.AddUnique(oW);
                }
            }
        }

        public void AttachHMull(Mull oM, AWindowset oLowerWS, AWindowset oWS)
        {
            // Window links are cleared first, so calling this again after a stacking script
            // rebuilds them. The lower windowset's top-row windows and the upper windowset's row-0
            // windows are then linked. Unlike the Add*MullReferences helpers, this ignores X
            // overlap and sets the single TopMull/BottomMull property.
            oM.ClearWindowReferences();
            oM.TopWindowSets.Add(oWS);
            oM.BottomWindowSets.Add(oLowerWS);

            int bottomHmullsRow = oLowerWS.NumberHigh - 1;

            foreach (AWindow oW in oLowerWS.Windows)
            {
                foreach (GridPosition oGP in oW.GridPositions)
                {
                    // A window spanning several rows is linked once thanks to the break, as soon
                    // as any of its grid positions lies in the mull's row.
                    if (oGP.Row == bottomHmullsRow)
                    {
                        oW.TopMull = oM;
                        oM.BottomWindows.Add(oW);
                        break;
                    }
                }
            }
            foreach (AWindow oW in oWS.Windows)
            {
                foreach (GridPosition oGP in oW.GridPositions)
                {
                    if (oGP.Row == 0)
                    {
                        oW.BottomMull = oM;
                        oM.TopWindows.Add(oW);
                        break;
                    }
                }
            }
        }

        public static void CopyWindowQuestions(AWindowset SourceWindowset, AWindowset DestWindowset)
        {
            AWindow sourceWindow, destinationWindow;
            // Windows are paired by index only when both windowsets have the same grid and window
            // count; otherwise every destination window copies from source window 0. Example: a
            // 2-wide source into a 3-wide destination gives all three windows the first source
            // window's answers. Either way the source needs at least one window.
            bool startFromFirstWindow = (SourceWindowset.NumberWide != DestWindowset.NumberWide || SourceWindowset.NumberHigh != DestWindowset.NumberHigh || SourceWindowset.Windows.Count != DestWindowset.Windows.Count);
            for (int i = 0; i < DestWindowset.Windows.Count; i++)
            {
                if (startFromFirstWindow)
                    sourceWindow = SourceWindowset.Windows[0];
                else
                    sourceWindow = SourceWindowset.Windows[i];

                destinationWindow = DestWindowset.Windows[i];
                foreach (QuestionGroup sourceQuestionGroup in sourceWindow.QuestionGroups)
                {
                    // Only groups and questions present on both sides by backend name, and flagged
                    // SyncWhenStacking on the destination, are copied.
                    QuestionGroup destinationQuestionGroup = destinationWindow.QuestionGroups[sourceQuestionGroup.BackendName];
                    if (destinationQuestionGroup != null)
                    {
                        foreach (Question sourceQuestion in sourceQuestionGroup.Questions)
                        {
                            Question destinationQuestion = destinationQuestionGroup.Questions[sourceQuestion.BackendName];
                            if (destinationQuestion != null && destinationQuestion.SyncWhenStacking)
                            {
                                if (sourceQuestion.CurrentAnswer != null)
                                {
                                    // The answer is looked up by backend name among the
                                    // destination question's own answers, so the destination keeps
                                    // its own Answer instances. If no answer matches, the
                                    // destination's current answer is left alone.
                                    Answer oSourceAnswer = destinationQuestion.Answers[sourceQuestion.CurrentAnswer.BackendName];
                                    if (oSourceAnswer != null)
                                        destinationQuestion.CurrentAnswer = oSourceAnswer;
                                }
                                else
                                {
                                    // A free-form source value (no current answer) clears the
                                    // destination answer and copies both the float and string
                                    // values.
                                    destinationQuestion.CurrentAnswer = null;
                                    destinationQuestion.CurrentFloatValue = sourceQuestion.CurrentFloatValue;
                                    destinationQuestion.CurrentStringValue = sourceQuestion.CurrentStringValue;
                                }

                                //Options can have answered by even though there's no value in the layout question
                                destinationQuestion.AnsweredBy = sourceQuestion.AnsweredBy;
                            }
                        }
                    }
                }
                // Change tracking runs once per destination window, after all of its groups have
                // been copied.
                destinationWindow.TrackQuestionChange();
            }
        }

        public void SetNewWSRectangle(SideBySideStackingParams sideBySideParams)
        {
            // Sizes and places a new side-by-side windowset from its mulling sites. Top and bottom
            // sites give the X extent from their drawing rectangles, and left and right sites give
            // the Y extent. The far edges of neighbouring windowsets, or of new mulls next to
            // them, push the start edges out. Example: one Bottom site with a drawing X from 10 to
            // 50, a windowset ending at Y 40 and a new bottom mull ending at 42 gives StartY 42,
            // StartX 10 and width 40. Height stays unchanged because no opposite site bounds it.
            float reservedSpacePerSite;
            float endX;
            float furthestLeft = float.MaxValue;
            float furthestRight = float.MinValue;
            float furthestTop = float.MaxValue;
            float furthestBottom = float.MinValue;
            float maxBottomWSBottom = float.MinValue;
            float minTopWSTop = float.MaxValue;
            float maxLeftWSLeft = float.MinValue; // need to keep track for possible alignment (pursuant to bug 265)
            float minRightWSRight = float.MaxValue; // need to keep track for possible alignment (pursuant to bug 265)

            // Each bound starts at the opposite float extreme, so a bound no site touched stays at
            // its sentinel and is detected after the loop.
            foreach (MullingSite site in sideBySideParams.MullingSites)
            {
                switch (site.Side)
                {
                    case MullingSides.Bottom:
                        furthestLeft = Math.Min(furthestLeft, site.DrawingRectangle.StartX);
                        furthestRight = Math.Max(furthestRight, site.DrawingRectangle.EndX);
                        maxBottomWSBottom = Math.Max(maxBottomWSBottom, site.WindowSet.EndY);

                        // Update if necessary with any referenced bottom mull.
                        foreach (Mull newMull in sideBySideParams.NewBottomMulls)
                        {
                            if (newMull.BottomWindowSets.Contains(site.WindowSet))
                            {
                                maxBottomWSBottom = Math.Max(maxBottomWSBottom, newMull.EndY);
                            }
                        }
                        break;

                    case MullingSides.Top:
                        furthestLeft = Math.Min(furthestLeft, site.DrawingRectangle.StartX);
                        furthestRight = Math.Max(furthestRight, site.DrawingRectangle.EndX);
                        minTopWSTop = Math.Min(minTopWSTop, site.WindowSet.StartY);

                        // Update if necessary with any referenced top mull.
                        foreach (Mull newMull in sideBySideParams.NewTopMulls)
                        {
                            if (newMull.TopWindowSets.Contains(site.WindowSet))
                            {
                                minTopWSTop = Math.Min(minTopWSTop, newMull.StartY);
                            }
                        }
                        break;

                    case MullingSides.Left:
                        furthestTop = Math.Min(furthestTop, site.DrawingRectangle.StartY);
                        furthestBottom = Math.Max(furthestBottom, site.DrawingRectangle.EndY);

                        // For a Left site the right limit comes from that windowset's StartX, and
                        // from any new right mull placed against it.
                        minRightWSRight = Math.Min(minRightWSRight, site.WindowSet.StartX);

                        // Update if necessary with any referenced right mull.
                        foreach (Mull newMull in sideBySideParams.NewRightMulls)
                        {
                            if (newMull.RightWindowSets.Contains(site.WindowSet))
                            {
                                minRightWSRight = Math.Min(minRightWSRight, newMull.StartX);
                            }
                        }
                        break;

                    case MullingSides.Right:
                        furthestTop = Math.Min(furthestTop, site.DrawingRectangle.StartY);
                        furthestBottom = Math.Max(furthestBottom, site.DrawingRectangle.EndY);

                        maxLeftWSLeft = Math.Max(maxLeftWSLeft, site.WindowSet.EndX);

                        // Update if necessary with any referenced left mull.
                        foreach (Mull newMull in sideBySideParams.NewLeftMulls)
                        {
                            if (newMull.LeftWindowSets.Contains(site.WindowSet))
                            {
                                maxLeftWSLeft = Math.Max(maxLeftWSLeft, newMull.EndX);
                            }
                        }
                        break;
                }
            }

            // With no top or bottom site, the left edge comes only from the right-hand sites'
            // windowset ends; otherwise it is the larger of the two, so the new windowset never
            // starts inside a neighbour.
            if (furthestLeft == float.MaxValue)
                reservedSpacePerSite = maxLeftWSLeft;
            else
                reservedSpacePerSite = Math.Max(furthestLeft, maxLeftWSLeft);

            if (furthestRight == float.MinValue)
                endX = minRightWSRight;
            else
                endX = Math.Min(furthestRight, minRightWSRight);

            // furthestTop and furthestBottom are reused here to hold the final start and end Y.
            if (furthestTop == float.MaxValue)
                furthestTop = maxBottomWSBottom;
            else
                furthestTop = Math.Max(maxBottomWSBottom, furthestTop);

            if (furthestBottom == float.MinValue)
                furthestBottom = minTopWSTop;
            else
                furthestBottom = Math.Min(minTopWSTop, furthestBottom);

            // These tests are true only when every contributing bound kept its float sentinel,
            // meaning no site supplied that edge.
            bool noLeftOrRightSite = (reservedSpacePerSite == float.MinValue);
            bool noLeftAndRightSite = (endX == float.MaxValue);
            bool noBottomOrTopSite = (furthestTop == float.MinValue);
            bool noBottomAndTopSite = (furthestBottom == float.MaxValue);

            if (!noBottomOrTopSite)
            {
                sideBySideParams.NewWindowset.StartY = furthestTop;
            }

            if (!noLeftOrRightSite)
            {
                sideBySideParams.NewWindowset.StartX = reservedSpacePerSite;
            }

            //No bottom or a top site, so, adding above or below the site
            if (!noBottomOrTopSite && !noBottomAndTopSite)
            {
                // Height is set only when both a start and an end Y are known. It is recorded
                // through TrackDimensionChange when a height dimension exists, and the Height
                // property is then set directly as well.
                float newHeight = furthestBottom - furthestTop;

                Dimension dimHeight = sideBySideParams.NewWindowset.Dimensions.FindByType(MeasurementTypes.HeightMeasurement);
                if (dimHeight != null)
                    sideBySideParams.NewWindowset.TrackDimensionChange(dimHeight, newHeight, AnsweredBy.System);

                sideBySideParams.NewWindowset.Height = newHeight;
            }

            // No left or a right site, so, adding left or right to the site.
            if (!noLeftOrRightSite && !noLeftAndRightSite && !sideBySideParams.DidCustomAlignment)
            {
                // Width follows the same pattern but is skipped when the user already did a custom
                // alignment, so a manual width survives.
                float newWidth = endX - reservedSpacePerSite;

                Dimension dimWidth = sideBySideParams.NewWindowset.Dimensions.FindByType(MeasurementTypes.ActualWidthMeasurement);
                if (dimWidth != null)
                    sideBySideParams.NewWindowset.TrackDimensionChange(dimWidth, newWidth, AnsweredBy.System);

                sideBySideParams.NewWindowset.Width = newWidth;
            }

            // Make start x based on end x of the left WS
            if (noLeftOrRightSite && !noLeftAndRightSite)
            {
                // When only the end X is known, the windowset is placed so it ends there. A width
                // of zero or less places it starting at endX instead.
                if (sideBySideParams.NewWindowset.Width <= 0)
                    sideBySideParams.NewWindowset.StartX = endX;
                else
                    sideBySideParams.NewWindowset.StartX = endX - sideBySideParams.NewWindowset.Width;
            }

            // Make sure our window arrangement is right.
            if (noBottomOrTopSite && !noBottomAndTopSite)
            {
                // Same rule vertically: with only an end Y, the windowset sits just below it, or
                // starts at it when its height is not positive.
                if (sideBySideParams.NewWindowset.Height <= 0)
                    sideBySideParams.NewWindowset.StartY = furthestBottom;
                else
                    sideBySideParams.NewWindowset.StartY = furthestBottom - sideBySideParams.NewWindowset.Height;
            }
        }

        //copies the widths of other windows to the new window 
        public void CopyWindowWidths(AWindowset CopyFrom, AWindowset CopyTo, AWindowGroup windowGroup)
        {
            //can't copy if high is more than 1
            if (CopyTo.NumberHigh > 1 || CopyFrom.NumberHigh > 1)
                return;

            // Widths are copied only between single-row windowsets with equal NumberWide of at
            // least 2. Any other shape returns without change.
            if (CopyFrom.NumberWide != CopyTo.NumberWide) // copies only if NumberWide's are the same 
                return;

            // Doesn't make sense to copy widths if there's only 1 window.
            if (CopyTo.NumberWide < 2)
                return;

            // The overall width and GrowSize are saved so that, after individual window widths are
            // copied, the windowset's total width and growth mode can be put back.
            float fPreviousWidth = CopyTo.Width;
            bool previousGrowSize = CopyTo.GrowSize;
            // If there is no grow size, the previous framed width settings will restrict the width copies that could take place.
            if (!CopyTo.GrowSize)
            {
                CopyTo.FillWindowsWrap();
                CopyTo.GrowSize = true;
            }


            // Mulls are paired by index, so CopyFrom must have at least as many mulls as CopyTo;
            // only the type, option and answer are copied.
            for (int x = 0; x < CopyTo.mulls.Count; x++)
            {
                MullHelper helper = new MullHelper(CopyTo.mulls[x], windowGroup, CopyTo);
                helper.CopyTypeOptionAnswer(CopyFrom.mulls[x]);
            }

            // For each window whose width differs, it first tries a visible answer of the window's
            // width dimension within 0.00001 of the source width. It does so only when that
            // dimension syncs when stacking. Without a match it sets the raw width and records it
            // on the actual-width dimension. The answered-by value is taken from the source
            // windowset's dimension at the same index.
            for (int x = 0; x < CopyTo.Windows.Count; x++)
            {
                float fWidth = CopyFrom.Windows[x].Width;
                AWindow oW = CopyTo.Windows[x];
                if (oW.Width != fWidth)
                {
                    bool gotMatch = false;
                    Dimension dimWidth = oW.Dimensions.FindByType(MeasurementTypes.WidthMeasurement);
                    if (dimWidth != null && dimWidth.SyncWhenStacking)
                    {
                        var answers = dimWidth.Answers.FindAllByFloatValue(fWidth, 0.00001f);
                        foreach (Answer answer in answers)
                        {
                            if (answer.Visible)
                            {
                                CopyTo.SetWindowWidth(oW.ID, answer, false, true, false, CopyFrom.Dimensions[x].AnsweredBy);
                                oW.TrackDimensionChange(dimWidth, answer, CopyFrom.Dimensions[x].AnsweredBy);
                                gotMatch = true;
                                break;
                            }
                        }
                    }
                    //for some reason we were not setting the window width when a match was not found
                    //so we need to set it, this extra call sets the screen wideness value.
                    if (!gotMatch)
                    {
                        CopyTo.SetWindowWidth(oW.ID, fWidth, false, false, false, CopyFrom.Dimensions[x].AnsweredBy);
                        Dimension dimActualWidth = oW.Dimensions.FindByType(MeasurementTypes.ActualWidthMeasurement);
                        if (dimActualWidth != null)
                        {
                            oW.TrackDimensionChange(dimActualWidth, fWidth, CopyFrom.Dimensions[x].AnsweredBy);
                        }
                    }
                }
            }

            // Sticky flags are copied after the widths, so they do not affect how the widths above
            // were applied.
            for (int x = 0; x < CopyTo.Windows.Count; x++)
            {
                CopyTo.Windows[x].StickyWidth = CopyFrom.Windows[x].StickyWidth;
            }

            //fill windows wrap to reset grille widths which may have changed
            CopyTo.FillWindowsWrap();
            // If the windows' new widths changed the total, the saved total is restored with
            // GrowSize off, tracked through the actual-width dimension when there is one. Example:
            // GrowSize was on and the width moved from 72 to 74. GrowSize goes off and the width
            // back to 72, then the block below refills and turns GrowSize on again.
            if (CopyTo.Width != fPreviousWidth)
            {
                CopyTo.GrowSize = false;
                Dimension dimWS = CopyTo.Dimensions.FindByType(MeasurementTypes.ActualWidthMeasurement);
                if (dimWS == null)
                {
                    CopyTo.Width = fPreviousWidth;
                }
                else
                {
                    CopyTo.TrackDimensionChange(dimWS, fPreviousWidth, AnsweredBy.System);
                }
            }
            if (CopyTo.GrowSize != previousGrowSize)
            {
                CopyTo.FillWindowsWrap();
                CopyTo.GrowSize = previousGrowSize;
            }
        }

        /// <summary>
        /// Changing a unit outside stacking only reapplies the layout and refills the windows.
        /// </summary>
        public void PerformChangeUnitNotStacking(AWindowset windowSet)
        {
            windowSet.ApplyLayoutChangesWrap();
            windowSet.FillWindowsWrap();
        }

        public void PerformChangeUnitStackingStart(AWindowGroup windowGroup, int currentWS, AWindowset windowSet, AWindowset lowerWS, AWindowset upperWS, out Mull mull, out BeforeStackingRulesDisplayedParameters bSRDP)
        {
            // The mull at currentWS - 1 is the one under the windowset being changed and is reused
            // when present; currentWS is expected to be at least 1. Otherwise a new horizontal
            // mull is built for the new windowset and validated.
            if (windowGroup.mulls.Count > (currentWS - 1))
            {
                mull = windowGroup.mulls[currentWS - 1];
            }
            else
            {
                mull = (Mull)windowSet.DataAccess.GetWindowSetHMull(windowSet.WSID);
                windowGroup.LibraryObject.InitializeMull(mull, windowGroup, windowSet);
                MullHelper helper = new MullHelper(mull, windowGroup, windowSet);
                helper.EnsureValid(false);
            }
            // Change in Legacy Logic - Moved outside of the if block!
            windowGroup.LibraryObject.BeforeStackingRulesDisplayed(windowSet, mull);

            // From CADTree's ProductSelectionCADTree class
            bSRDP = new BeforeStackingRulesDisplayedParameters(windowSet, mull, windowGroup, lowerWS, true, upperWS);
            // Unlike PerformStackingSetup, the parameters carry true and the actual upper
            // windowset, since a unit already sits above in a change-unit.
            windowGroup.LibraryObject.BeforeStackingRulesDisplayed2(bSRDP);
        }

        public void PerformChangeUnitStart(AWindowGroup windowGroup, int currentWS, AWindowset windowSet, out AWindowset upperWS, out AWindowset oldWS)
        {
            // Captures the windowset above before the swap. Example: [A, B, C] with currentWS 1
            // and new N gives upperWS C; the list becomes [A, N, B, C], B is taken as oldWS and
            // removed, leaving [A, N, C].
            upperWS = null;
            if (windowGroup.WindowSets.Count > (currentWS + 1))
            {
                upperWS = windowGroup.WindowSets[currentWS + 1];
            }

            windowGroup.WindowSets.Insert(currentWS, windowSet);
            oldWS = windowGroup.WindowSets[currentWS + 1];
            windowGroup.WindowSets.RemoveAt(currentWS + 1);
        }

        public void PerformChangeUnitCancel(AWindowGroup windowGroup, int currentWS, AWindowset oldWS)
        {
            // Reverses PerformChangeUnitStart with the oldWS it returned: the old windowset goes
            // back at currentWS and the new one, pushed to currentWS + 1, is removed.
            windowGroup.WindowSets.Insert(currentWS, oldWS);
            windowGroup.WindowSets.RemoveAt(currentWS + 1);
        }

        public void PerformChangeUnitFinish(AWindowGroup windowGroup, AWindowset windowSet, int currentWS)
        {
            // Only needed when a windowset sits above the changed one. The mull at currentWS,
            // above the changed slot, is reused when present, else a new one is built.
            if (windowGroup.WindowSets.Count > (currentWS + 1))
            {
                Mull mull = null;
                if (windowGroup.mulls.Count > currentWS)
                {
                    mull = windowGroup.mulls[currentWS];
                }
                else
                {
                    mull = (Mull)windowSet.DataAccess.GetWindowSetHMull(windowSet.WSID);
                    windowGroup.LibraryObject.InitializeMull(mull, windowGroup, windowSet);
                    MullHelper helper = new MullHelper(mull, windowGroup, windowSet);
                    helper.EnsureValid(false);
                }
                // Only the mull's bottom side is rebuilt, and every window of the new windowset
                // gets it as TopMull, not just its top row; the upper side keeps its existing
                // links.
                mull.BottomWindows.Clear();
                mull.BottomWindowSets.Clear();
                mull.BottomWindowSets.Add(windowSet);
                foreach (AWindow oW in windowSet.Windows)
                {
                    oW.TopMull = mull;
                    mull.BottomWindows.Add(oW);
                }
            }
        }

        public void PerformUserCanceledSideBySideStack(SideBySideStackingParams sideBySideParams)
        {
            // Rolls back PerformSideBySideInitialLogic. The new windowset is removed, and in a
            // change-unit the replaced one is reinserted at its saved index. Mulls created for the
            // stack are not touched here.
            sideBySideParams.WindowGroup.WindowSets.Remove(sideBySideParams.NewWindowset);
            if (sideBySideParams.ReplacedWindowset != null)
            {
                sideBySideParams.WindowGroup.WindowSets.Insert(sideBySideParams.IndexOfReplacedWindowset, sideBySideParams.ReplacedWindowset);
            }
        }

        public void DoMullXWide(AWindowGroup oWG, AWindowset oLowerWS, int nWide, AWindowset oWS, Mull oM, BeforeStackingRulesDisplayedParameters BSRDP, bool forUX, AnsweredBy answeredBy)
        {
            // Completes a vertical stack. It picks the framed-width answer matching nWide and
            // applies the layout. The windowset is placed one mull thickness above the lower one:
            // lower StartY 0, Height 48 and mull Value 2 give StartY 50. Widths are synced from
            // the lower windowset and, for multi-wide units, its vertical mulls are copied. The
            // horizontal mull is then placed and linked, and the stacking script and library hook
            // run. Finally the questions are copied and preferences applied.
            int MullCopyStart = 0;
            Mull copyM;
            bool foundExactResult;
            foreach (Question oQ in oWS.LayoutQuestions)
            {
                if (oQ.LayoutQuestionType == LayoutQuestionTypes.FramedWidth)
                {
                    foreach (Answer oA in oQ.Answers)
                    {
                        if (oA.FloatValue == nWide)
                        {
                            oQ.SetCurrentAnswerAndAnsweredBy(oA, answeredBy);
                            break;
                        }
                    }
                }
            }
            oWS.ApplyLayoutChangesWrap();
            oWS.StartX = oLowerWS.StackRange.StartX;
            oWS.StartY = oLowerWS.StartY + oLowerWS.Height + oM.Value;
            // A one-wide upper unit takes matching windowset dimensions from the lower one. It
            // then sizes its single window to the lower windowset's full width. Where no answer
            // equals the wanted value, the first answer with a negative value is chosen instead.
            if (oWS.NumberWide == 1)
            {
                foreach (Dimension oWSD in oWS.Dimensions)
                {
                    foreach (Dimension lowerWSD in oLowerWS.Dimensions)
                    {
                        if (lowerWSD.BackendName == oWSD.BackendName && lowerWSD.MeasurementKind == MeasurementTypes.WidthMeasurement && oWSD.SyncWhenStacking)
                        {
                            foundExactResult = false;
                            foreach (Answer oA in oWSD.Answers)
                            {
                                if (lowerWSD.CurrentAnswer != null && lowerWSD.CurrentAnswer.FloatValue == oA.FloatValue)
                                {
                                    oWSD.SetCurrentAnswerAndAnsweredBy(oA, answeredBy);
                                    oWSD.Value = oA.FloatValue;
                                    foundExactResult = true;
                                    break;
                                }
                            }
                            if (!foundExactResult)
                            {
                                foreach (Answer oA in oWSD.Answers)
                                {
                                    if (oA.FloatValue < 0)
                                    {
                                        oWSD.SetCurrentAnswerAndAnsweredBy(oA, answeredBy);
                                        oWSD.Value = oA.FloatValue;
                                        break;
                                    }
                                }
                            }
                        }
                        if (lowerWSD.BackendName == oWSD.BackendName && lowerWSD.MeasurementKind == MeasurementTypes.ActualWidthMeasurement)
                            oWSD.SetValueAndAnsweredBy(lowerWSD.Value, answeredBy);
                    }
                }

                foreach (Dimension widthDim in oWS.Windows[0].Dimensions)
                {
                    if (widthDim.MeasurementKind == MeasurementTypes.WidthMeasurement && widthDim.SyncWhenStacking)
                    {
                        foundExactResult = false;
                        foreach (Answer oA in widthDim.Answers)
                        {
                            if (oLowerWS.Width == oA.FloatValue)
                            {
                                widthDim.SetCurrentAnswerAndAnsweredBy(oA, answeredBy);
                                widthDim.Value = oA.FloatValue;
                                foundExactResult = true;
                                break;
                            }
                        }
                        if (!foundExactResult)
                        {
                            foreach (Answer oA in widthDim.Answers)
                            {
                                if (oA.FloatValue < 0)
                                {
                                    widthDim.SetCurrentAnswerAndAnsweredBy(oA, answeredBy);
                                    widthDim.Value = oA.FloatValue;
                                    break;
                                }
                            }
                        }
                    }
                    if (widthDim.MeasurementKind == MeasurementTypes.ActualWidthMeasurement)
                        widthDim.SetValueAndAnsweredBy(oLowerWS.Width, answeredBy);
                }
            }
            else if (oWS.NumberWide == oLowerWS.NumberWide)
            {
                // Equal widths pair windows by position with a hand-driven enumerator. Windows
                // after the first become sticky so their copied widths hold when the windowset
                // refills.
                IEnumerator oUNumEnum = oWS.Windows.GetEnumerator();
                oUNumEnum.Reset();
                oUNumEnum.MoveNext();
                oWS.Width = oLowerWS.Width;
                int counter = 0;
                foreach (AWindow oLW in oLowerWS.Windows)
                {
                    AWindow oUW = (AWindow)oUNumEnum.Current;
                    if (oWS.NumberWide > 1 && counter != 0)
                        oUW.StickyWidth = true;
                    foreach (Dimension oUWD in oUW.Dimensions)
                    {
                        foreach (Dimension oLWD in oLW.Dimensions)
                        {
                            if (oLWD.BackendName == oUWD.BackendName && oLWD.MeasurementKind == MeasurementTypes.WidthMeasurement && oUWD.SyncWhenStacking)
                            {
                                foundExactResult = false;
                                foreach (Answer oA in oUWD.Answers)
                                {
                                    if (oLWD.CurrentAnswer != null && oLWD.CurrentAnswer.FloatValue == oA.FloatValue)
                                    {
                                        oUWD.SetCurrentAnswerAndAnsweredBy(oA, answeredBy);
                                        oUWD.Value = oA.FloatValue;
                                        foundExactResult = true;
                                        break;
                                    }
                                }
                                if (!foundExactResult)
                                {
                                    foreach (Answer oA in oUWD.Answers)
                                    {
                                        if (oA.FloatValue < 0)
                                        {
                                            oUWD.SetCurrentAnswerAndAnsweredBy(oA, answeredBy);
                                            oUWD.Value = oA.FloatValue;
                                            break;
                                        }
                                    }
                                }
                            }
                            if (oLWD.BackendName == oUWD.BackendName && oLWD.MeasurementKind == MeasurementTypes.ActualWidthMeasurement && oUWD.SyncWhenStacking)
                                oUWD.SetValueAndAnsweredBy(oLWD.Value, answeredBy);
                        }
                    }

                    counter++;
                    oUNumEnum.MoveNext();
                }
            }
            else  //user selects a Multi-Wide option so take the column witdths from the lower window and enforce on the upper window
            {
                // Here the names are reversed: oUW holds the lower windowset's first window and
                // oLW walks the upper windows. Every upper window takes that first window's width
                // settings.
                oWS.Width = oLowerWS.Width;
                AWindow oUW = oLowerWS.Windows[0];
                foreach (AWindow oLW in oWS.Windows)
                {
                    foreach (Dimension oUWD in oLW.Dimensions)
                    {
                        foreach (Dimension oLWD in oUW.Dimensions)
                        {
                            if (oLWD.BackendName == oUWD.BackendName && oLWD.MeasurementKind == MeasurementTypes.WidthMeasurement && oUWD.SyncWhenStacking)
                            {
                                foundExactResult = false;
                                foreach (Answer oA in oUWD.Answers)
                                {
                                    if (oLWD.CurrentAnswer != null && oLWD.CurrentAnswer.FloatValue == oA.FloatValue)
                                    {
                                        oUWD.SetCurrentAnswerAndAnsweredBy(oA, answeredBy);
                                        oUWD.Value = oA.FloatValue;
                                        foundExactResult = true;
                                        break;
                                    }
                                }
                                if (!foundExactResult)
                                {
                                    foreach (Answer oA in oUWD.Answers)
                                    {
                                        if (oA.FloatValue < 0)
                                        {
                                            oUWD.SetCurrentAnswerAndAnsweredBy(oA, answeredBy);
                                            oUWD.Value = oA.FloatValue;
                                            break;
                                        }
                                    }
                                }
                            }
                            if (oLWD.BackendName == oUWD.BackendName && oLWD.MeasurementKind == MeasurementTypes.ActualWidthMeasurement && oUWD.SyncWhenStacking)
                                oUWD.SetValueAndAnsweredBy(oLWD.Value, answeredBy);
                        }
                    }
                }
            }

            if (oWS.NumberWide != 1)
            {
                foreach (Mull mull in oLowerWS.mulls)
                {
                    // Lower mulls are copied by position. Any lower mull beyond the upper
                    // windowset's mull count is skipped, but MullCopyStart still advances.
                    if (MullCopyStart <= oWS.mulls.Count - 1)
                    {
                        copyM = oWS.mulls[MullCopyStart];
                        if (copyM != null)
                        {
                            if (mull.CurrentAnswer == null)
                            {
                                copyM.CurrentAnswer = null;
                            }
                            else
                            {
                                // The answer is matched by mull type plus backend name within the
                                // copy's own answers; a miss leaves CurrentAnswer null.
                                copyM.CurrentAnswer = copyM.Answers.FindByMullTypeBackendName(mull.MullType, mull.CurrentAnswer.BackendName);
                            }
                            if (mull.SelectedMullOption == null)
                            {
                                copyM.SelectedMullOption = null;
                            }
                            else
                            {
                                copyM.SelectedMullOption = copyM.FindOptionByBackendName(mull.SelectedMullOption.BackendName);
                            }
                            copyM.AnsweredBy = mull.AnsweredBy;
                            copyM.MullTypeAnsweredBy = mull.MullTypeAnsweredBy;
                            copyM.MullValueAnsweredBy = mull.MullValueAnsweredBy;
                            copyM.MullMirrorAnsweredBy = mull.MullMirrorAnsweredBy;
                            copyM.MullValueAnsweredBy = mull.MullValueAnsweredBy;
                            copyM.Height = mull.Height;

                            // Copied vertical mulls are locked unless the app configuration
                            // unlocks vertical mulls when stacked.
                            if (!oWS.ParadigmPlusAppConfig.UnlockVertMullsWhenStacked)
                            {
                                copyM.Locked = true;
                            }
                            copyM.MullType = mull.MullType;
                            copyM.StartX = mull.StartX;
                            copyM.StartY = mull.StartY;
                            copyM.Value = mull.Value;
                            copyM.Visible = mull.Visible;
                            copyM.Width = mull.Width;
                        }
                    }
                    MullCopyStart++;
                }
            }

            oWS.FillWindowsWrap();

            // The horizontal mull spans the lower windowset's width and sits on its top edge. Its
            // height equals its value, which is the same gap used to place the upper windowset
            // above.
            oM.StartX = oLowerWS.StackRange.StartX;
            oM.StartY = oLowerWS.StartY + oLowerWS.Height;
            oM.Height = oM.Value;
            oM.Width = oLowerWS.Width;
            // The mull is added only once, so rerunning the stack on the same mull does not
            // duplicate it in the group.
            if (!oWG.mulls.Contains(oM))
                oWG.mulls.Add(oM);

            AttachHMull(oM, oLowerWS, oWS);

            //Goes to WalkForward in GDATDLL.vb
            oWG.CalcMullWindowGroups(false);
            // CalcMullWindowGroups must leave at least one mull window group, since the last one
            // runs the stacking script.
            oWG.mullWindowGroups[oWG.mullWindowGroups.Count - 1].CommonDLL.StackingScript();

            // From CADTree's CADTreeMullingPopup class
            var BSRDP2 = new StackingBeforeCopyQuestionsParameters(BSRDP);
            oWG.LibraryObject.StackingBeforeCopyQuestions(BSRDP2);

            // The mull is linked again after the script and library hook, which may have changed
            // the windowsets, and only if it is still in the group.
            if (oWG.mulls.Contains(oM))
                AttachHMull(oM, oLowerWS, oWS);

            //Copy the questions and apply changes
            var dac = new BusinessLogicDEC(m_oConfigApp, true);
            int iWindowCount = 0;
            int iGrilleCount = 0;
            // The app setting decides whether window and grille preferences go on before the
            // question copy, so copied answers win, or after it, so preferences win. The counts
            // they return are not used.
            if (forUX && oWS.ParadigmPlusAppConfig.ApplyPreferencesBeforeCopyQuestions)
                dac.ApplyWindowAndGrillePreferencesToWindowset(oWS, ref iWindowCount, ref iGrilleCount, true); // Might need to verify excludes for grilles for the prefs
            CopyWindowQuestions(oLowerWS, oWS);
            foreach (Mull mull in oWS.mulls) // Might not need to do this after the below line but for the sake of Windowsgate, lets keep it
            {
                MullHelper helper = new MullHelper(mull, oWG, oWS);
                helper.EnsureValid(false);
            }
            oWS.FillWindowsWrap();
            if (forUX && !oWS.ParadigmPlusAppConfig.ApplyPreferencesBeforeCopyQuestions)
                dac.ApplyWindowAndGrillePreferencesToWindowset(oWS, ref iWindowCount, ref iGrilleCount, true);
        }

        public Mull CreateMullForStacking(AWindowGroup windowGroup, AWindowset oWSU)
        {
            // Builds a vertical mull for the given windowset, lets the library initialise it,
            // validates it and runs the first BeforeStackingRulesDisplayed hook. The second hook
            // is not called here.
            Mull oM = (Mull)oWSU.DataAccess.GetWindowSetVMull(oWSU.WSID);

            windowGroup.LibraryObject.InitializeMull(oM, windowGroup, oWSU);

            MullHelper helper = new MullHelper(oM, windowGroup, oWSU);
            helper.EnsureValid(false);

            windowGroup.LibraryObject.BeforeStackingRulesDisplayed(oWSU, oM);
            return oM;
        }

        public bool PerformSideBySideStackCheckCustom(SideBySideStackingParams sideBySideParams)
        {
            // True means the caller must handle a custom stack with a known lower windowset. In
            // every other case the new windowset's layout is applied here and false is returned.
            if (sideBySideParams.BeforeStackingRulesDisplayed.StackingType == StackingTypes.Custom && sideBySideParams.BeforeStackingRulesDisplayed.LowerWindowset != null)
            {
                return true;
            }
            else
            {
                sideBySideParams.NewWindowset.ApplyLayoutChangesWrap();
                return false;
            }
        }

        public void PerformBeforeSideBySideStackStart(SideBySideStackingParams sideBySideParams)
        {
            // The library sees the parameters before BusinessLogicStacking updates the
            // side-by-side stacking type from them.
            sideBySideParams.WindowGroup.LibraryObject.BeforeStackingRulesDisplayed2(sideBySideParams.BeforeStackingRulesDisplayed);
            BusinessLogicStacking.UpdateSideBySideStackingType(sideBySideParams);
        }

        public void PerformBeforeSideBySideStackFinish(SideBySideStackingParams sideBySideParams, bool forUX)
        {
            // Once the group holds more than one windowset, every windowset is switched to custom
            // mulling.
            if (sideBySideParams.WindowGroup.WindowSets.Count > 1)
            {
                foreach (AWindowset oWS in sideBySideParams.WindowGroup.WindowSets)
                {
                    oWS.CustomMulling = true;
                }
            }
            sideBySideParams.WindowGroup.MullingWorkflow = MullingWorkflows.Stacking;

            //changing facing's here since at the time of the mull face popup, this workflow hasn't been reached yet
            //and the changing at that time has an alignment side effect
            if (sideBySideParams.NewWindowset.Facing != FacingTypes.None)
            {
                // With a site on only one side, the facing is turned so it stays consistent with
                // that side: an inward unit with only a left site becomes outward, and an outward
                // one with only a right site becomes inward.
                if (sideBySideParams.HasLeftSite && !sideBySideParams.HasRightSite && sideBySideParams.NewWindowset.Facing == FacingTypes.Inward)
                {
                    sideBySideParams.NewWindowset.Facing = FacingTypes.Outward;
                }
                else if (sideBySideParams.HasRightSite && !sideBySideParams.HasLeftSite && sideBySideParams.NewWindowset.Facing == FacingTypes.Outward)
                {
                    sideBySideParams.NewWindowset.Facing = FacingTypes.Inward;
                }
            }

            // Initial logic placed top mulls at the site's StartY and right mulls at its StartX.
            // Shifting them back by their own thickness puts them just before that edge.
            foreach (Mull mull in sideBySideParams.NewTopMulls)
            {
                mull.StartY = mull.StartY - mull.Height;
            }

            foreach (Mull mull in sideBySideParams.NewRightMulls)
            {
                mull.StartX = mull.StartX - mull.Width;
            }

            bool matchWidthFromLowerWS = false;
            bool matchWidthFromUpperWS = false;
            if (!sideBySideParams.DidCustomAlignment)
            {
                // GrowSize is turned off (after a fill) while the rectangle is set, so the
                // assigned size fixes the windowset's overall dimensions; the saved value is put
                // back after the next fill.
                bool tempGrowSize = sideBySideParams.NewWindowset.GrowSize;
                if (sideBySideParams.NewWindowset.GrowSize)
                {
                    sideBySideParams.NewWindowset.FillWindowsWrap();
                    sideBySideParams.NewWindowset.GrowSize = false;
                }

                // A fresh add computes its rectangle from the sites. A replacement reuses the
                // replaced windowset's position, and its height and width when they are positive,
                // recorded as question defaults.
                if (sideBySideParams.ReplacedWindowset == null)
                    SetNewWSRectangle(sideBySideParams);
                else
                {
                    sideBySideParams.NewWindowset.StartY = sideBySideParams.ReplacedWindowset.StartY;
                    sideBySideParams.NewWindowset.StartX = sideBySideParams.ReplacedWindowset.StartX;

                    float height = sideBySideParams.ReplacedWindowset.Height;
                    float width = sideBySideParams.ReplacedWindowset.Width;

                    if (height > 0)
                    {
                        Dimension dimHeight = sideBySideParams.NewWindowset.Dimensions.FindByType(MeasurementTypes.HeightMeasurement);
                        if (dimHeight != null)
                            sideBySideParams.NewWindowset.TrackDimensionChange(dimHeight, height, AnsweredBy.QuestionDefault);

                        sideBySideParams.NewWindowset.Height = height;
                    }

                    if (width > 0)
                    {
                        Dimension dimWidth = sideBySideParams.NewWindowset.Dimensions.FindByType(MeasurementTypes.ActualWidthMeasurement);
                        if (dimWidth != null)
                            sideBySideParams.NewWindowset.TrackDimensionChange(dimWidth, width, AnsweredBy.QuestionDefault);

                        sideBySideParams.NewWindowset.Width = width;
                    }
                }

                sideBySideParams.NewWindowset.FillWindowsWrap();
                if (tempGrowSize != sideBySideParams.NewWindowset.GrowSize)
                {
                    sideBySideParams.NewWindowset.GrowSize = tempGrowSize;
                }

                // Handles Match Width from Lower or Match Width from Upper
                if (sideBySideParams.BeforeStackingRulesDisplayed.EnableMatchLowerStacking && sideBySideParams.BeforeStackingRulesDisplayed.LowerWindowset != null && sideBySideParams.BeforeStackingRulesDisplayed.LowerWindowset.NumberWide == sideBySideParams.NewWindowset.NumberWide)
                {
                    CopyWindowWidths(sideBySideParams.BeforeStackingRulesDisplayed.LowerWindowset, sideBySideParams.NewWindowset, sideBySideParams.WindowGroup);
                    matchWidthFromLowerWS = true;
                }
                else if (sideBySideParams.BeforeStackingRulesDisplayed.EnableMatchUpperStacking && sideBySideParams.BeforeStackingRulesDisplayed.UpperWindowset != null && sideBySideParams.BeforeStackingRulesDisplayed.UpperWindowset.NumberWide == sideBySideParams.NewWindowset.NumberWide)
                {
                    CopyWindowWidths(sideBySideParams.BeforeStackingRulesDisplayed.UpperWindowset, sideBySideParams.NewWindowset, sideBySideParams.WindowGroup);
                    matchWidthFromUpperWS = true;
                }
            }
            else
            {
                sideBySideParams.NewWindowset.FillWindowsWrap();
            }

            // All new mulls join the group before any window links are built.
            sideBySideParams.WindowGroup.mulls.AddRange(sideBySideParams.AllNewMulls);

            // Each new mull is linked both to the new windowset and to every windowset on its
            // other side. Vertical mulls are also added to the windowsets' own LeftMulls and
            // RightMulls lists; horizontal ones are linked only at window level.
            foreach (Mull mull in sideBySideParams.NewBottomMulls)
            {
                AddBottomMullReferences(sideBySideParams.NewWindowset, mull);
                foreach (AWindowset bottomWindowset in mull.BottomWindowSets)
                {
                    AddTopMullReferences(bottomWindowset, mull);
                }
            }

            foreach (Mull mull in sideBySideParams.NewTopMulls)
            {
                AddTopMullReferences(sideBySideParams.NewWindowset, mull);
                foreach (AWindowset topWindowset in mull.TopWindowSets)
                {
                    AddBottomMullReferences(topWindowset, mull);
                }
            }

            foreach (Mull mull in sideBySideParams.NewLeftMulls)
            {
                AddLeftMullReferences(sideBySideParams.NewWindowset, mull);
                sideBySideParams.NewWindowset.LeftMulls.AddUnique(mull);
                foreach (AWindowset leftWindowset in mull.LeftWindowSets)
                {
                    AddRightMullReferences(leftWindowset, mull);
                    leftWindowset.RightMulls.AddUnique(mull);
                }
            }

            foreach (Mull mull in sideBySideParams.NewRightMulls)
            {
                AddRightMullReferences(sideBySideParams.NewWindowset, mull);
                sideBySideParams.NewWindowset.RightMulls.AddUnique(mull);
                foreach (AWindowset rightWindowset in mull.RightWindowSets)
                {
                    AddLeftMullReferences(rightWindowset, mull);
                    rightWindowset.LeftMulls.AddUnique(mull);
                }
            }

            // When we're doing custom side by side stacking, we're replacing the intermediate
            // window set.  Any mulls previously referencing the cut window set should now go.
            if (sideBySideParams.ReplacedWindowset != null && sideBySideParams.WindowGroup.CalculateStartYsVersion == CalculateStartYsVersions.Original)
            {
                // Runs backwards so RemoveAt does not skip entries. A mull is dropped only when
                // one of its sides held the replaced windowset alone, and only in the Original
                // CalculateStartYs version.
                for (int i = sideBySideParams.WindowGroup.mulls.Count - 1; i >= 0; i--)
                {
                    Mull oCheckMull = sideBySideParams.WindowGroup.mulls[i];
                    if (oCheckMull.MullOrientation == MullOrientations.Horizonal)
                    {
                        if (oCheckMull.TopWindowSets.Count == 1 && oCheckMull.TopWindowSets.Contains(sideBySideParams.ReplacedWindowset))
                        {
                            sideBySideParams.WindowGroup.mulls.RemoveAt(i);
                        }
                        else if (oCheckMull.BottomWindowSets.Count == 1 && oCheckMull.BottomWindowSets.Contains(sideBySideParams.ReplacedWindowset))
                        {
                            sideBySideParams.WindowGroup.mulls.RemoveAt(i);
                        }
                    }
                    else
                    {
                        if (oCheckMull.LeftWindowSets.Count == 1 && oCheckMull.LeftWindowSets.Contains(sideBySideParams.ReplacedWindowset))
                        {
                            sideBySideParams.WindowGroup.mulls.RemoveAt(i);
                        }
                        else if (oCheckMull.RightWindowSets.Count == 1 && oCheckMull.RightWindowSets.Contains(sideBySideParams.ReplacedWindowset))
                        {
                            sideBySideParams.WindowGroup.mulls.RemoveAt(i);
                        }
                    }
                }
            }

            var BSRDP2 = new StackingBeforeCopyQuestionsParameters(sideBySideParams.BeforeStackingRulesDisplayed);
            sideBySideParams.WindowGroup.LibraryObject.StackingBeforeCopyQuestions(BSRDP2);

            // Copy the questions and apply changes.
            AWindowset copyFromWindowSet = null;
            // Source for the question copy, in order: the lower or upper windowset whose widths
            // were matched; a mulling site with the new windowset's WSID; the replaced windowset;
            // the first site's windowset; then any other windowset in the group. The first-site
            // fallback reads MullingSites[0], so it needs at least one site.
            if (sideBySideParams.ReplacedWindowset != null)
                copyFromWindowSet = sideBySideParams.ReplacedWindowset;

            // Handles Match Width from Lower or Match Width from Upper
            if (matchWidthFromLowerWS)
                copyFromWindowSet = sideBySideParams.BeforeStackingRulesDisplayed.LowerWindowset;
            else if (matchWidthFromUpperWS)
                copyFromWindowSet = sideBySideParams.BeforeStackingRulesDisplayed.UpperWindowset;
            else
            {
                // Look for the first WindowSet.
                foreach (MullingSite mullingSite in sideBySideParams.MullingSites)
                {
                    if (mullingSite.WindowSet.WSID == sideBySideParams.NewWindowset.WSID)
                    {
                        copyFromWindowSet = mullingSite.WindowSet;
                        break;
                    }
                }

                if (copyFromWindowSet == null)
                {
                    copyFromWindowSet = sideBySideParams.MullingSites[0].WindowSet;
                }

                if (copyFromWindowSet == null)
                {
                    foreach (AWindowset ws in sideBySideParams.WindowGroup.WindowSets)
                    {
                        if (ws != sideBySideParams.NewWindowset)
                        {
                            copyFromWindowSet = ws;
                            break;
                        }
                    }
                }
            }

            // Same preference-before-or-after rule as DoMullXWide, applied to the new side-by-side
            // windowset.
            var dac = new BusinessLogicDEC(m_oConfigApp, true);
            int iWindowCount = 0;
            int iGrilleCount = 0;
            if (forUX && sideBySideParams.NewWindowset.ParadigmPlusAppConfig.ApplyPreferencesBeforeCopyQuestions)
                dac.ApplyWindowAndGrillePreferencesToWindowset(sideBySideParams.NewWindowset, ref iWindowCount, ref iGrilleCount, true); // Might need to verify excludes for grilles for the prefs
            CopyWindowQuestions(copyFromWindowSet, sideBySideParams.NewWindowset);
            sideBySideParams.NewWindowset.FillWindowsWrap();
            if (forUX && !sideBySideParams.NewWindowset.ParadigmPlusAppConfig.ApplyPreferencesBeforeCopyQuestions)
                dac.ApplyWindowAndGrillePreferencesToWindowset(sideBySideParams.NewWindowset, ref iWindowCount, ref iGrilleCount, true);

            // Ends like RunPostStackingLogic but keeps the Stacking workflow set above, instead of
            // switching to MullingInTheTree.
            if (!sideBySideParams.WindowGroup.DrawMeUpdatesStartYs)
            {
                sideBySideParams.WindowGroup.CalculateStartYs();
            }

            // Added logic similar to GroupMeasurements()
            sideBySideParams.WindowGroup.CalcAllLimitations(false, true);
        }

        public void PerformSideBySideInitialLogic(SideBySideStackingParams sideBySideParams)
        {
            // Puts the new windowset in the group, replacing the one at IndexOfReplacedWindowset
            // in a change-unit or appended otherwise. It then builds one mull per mulling site and
            // records it in the matching New*Mulls list and in AllNewMulls. Last, it builds the
            // BeforeStackingRulesDisplayed parameters for the later steps.
            sideBySideParams.ReplacedWindowset = null;
            if (sideBySideParams.ChangeUnit)
            {
                sideBySideParams.ReplacedWindowset = sideBySideParams.WindowGroup.WindowSets[sideBySideParams.IndexOfReplacedWindowset];
                sideBySideParams.WindowGroup.WindowSets.RemoveAt(sideBySideParams.IndexOfReplacedWindowset);
                sideBySideParams.WindowGroup.WindowSets.Insert(sideBySideParams.IndexOfReplacedWindowset, sideBySideParams.NewWindowset);
            }
            else
                sideBySideParams.WindowGroup.WindowSets.Add(sideBySideParams.NewWindowset);

            foreach (MullingSite site in sideBySideParams.MullingSites)
            {
                Mull mull = null;
                MullingSides side = site.Side;
                MulledList siteWindowSetsList = null;
                MulledList referencingWindowSetsList = null;
                MullList mullList = null;

                // Top and bottom sites get a horizontal mull spanning the site's drawing width. A
                // Bottom site puts the mull at its windowset's EndY, with the new windowset on the
                // mull's top side and HasTopSite raised. A Top site puts it at its StartY, with
                // the new windowset on the bottom side and HasBottomSite raised.
                if (side == MullingSides.Bottom || side == MullingSides.Top)
                {
                    mull = (Mull)sideBySideParams.NewWindowset.DataAccess.GetWindowSetHMull(sideBySideParams.NewWindowset.WSID);
                    mull.StartX = site.DrawingRectangle.StartX;
                    mull.Width = site.DrawingRectangle.Width;

                    if (side == MullingSides.Bottom)
                    {
                        sideBySideParams.HasTopSite = true;
                        mull.StartY = site.WindowSet.EndY;
                        siteWindowSetsList = mull.TopWindowSets;
                        referencingWindowSetsList = mull.BottomWindowSets;
                        mullList = sideBySideParams.NewBottomMulls;
                    }
                    else
                    {
                        sideBySideParams.HasBottomSite = true;
                        mull.StartY = site.WindowSet.StartY;
                        siteWindowSetsList = mull.BottomWindowSets;
                        referencingWindowSetsList = mull.TopWindowSets;
                        mullList = sideBySideParams.NewTopMulls;
                    }
                }
                else if (side == MullingSides.Left || side == MullingSides.Right)
                {
                    // Left and right sites get a vertical mull spanning the drawing height. A Left
                    // site puts it at its windowset's StartX and files it under NewRightMulls. A
                    // Right site puts it at EndX and files it under NewLeftMulls.
                    mull = (Mull)sideBySideParams.NewWindowset.DataAccess.GetWindowSetVMull(sideBySideParams.NewWindowset.WSID);
                    mull.StartY = site.DrawingRectangle.StartY;
                    mull.Height = site.DrawingRectangle.Height;

                    if (side == MullingSides.Left)
                    {
                        sideBySideParams.HasLeftSite = true;
                        mull.StartX = site.WindowSet.StartX;
                        siteWindowSetsList = mull.LeftWindowSets;
                        referencingWindowSetsList = mull.RightWindowSets;
                        mullList = sideBySideParams.NewRightMulls;
                    }
                    else
                    {
                        sideBySideParams.HasRightSite = true;
                        mull.StartX = site.WindowSet.EndX;
                        siteWindowSetsList = mull.RightWindowSets;
                        referencingWindowSetsList = mull.LeftWindowSets;
                        mullList = sideBySideParams.NewLeftMulls;
                    }
                }

                sideBySideParams.WindowGroup.LibraryObject.InitializeMull(mull, sideBySideParams.WindowGroup, sideBySideParams.NewWindowset);
                // From CADTree's ProductSelectionCADTree class
                siteWindowSetsList.Add(sideBySideParams.NewWindowset);
                referencingWindowSetsList.Add(site.WindowSet);
                mullList.Add(mull);

                MullHelper helper = new MullHelper(mull, sideBySideParams.WindowGroup, sideBySideParams.NewWindowset);
                // The helper picks an existing group mull to copy from. A Default-type source is
                // copied unless the new windowset already has sites on both opposite sides. The
                // flags are set as the loop runs, so the first of two opposing sites still copies
                // it and the second does not.
                Mull mullToCopyFrom = helper.ChooseMullToCopyFrom(sideBySideParams.WindowGroup.mulls);
                if (mullToCopyFrom != null)
                {
                    bool performMullCopy = true;
                    // A null from the standard list means the user selected Default.  We can't copy
                    // Defaults to a new WindowSet. Also, we don't want to copy defaults value too which are choosen by default in standard hmull/vmull when placed between another WS.
                    if ((mullToCopyFrom.MullType == MullTypes.Default))
                    {
                        if (mull.MullOrientation == MullOrientations.Horizonal)
                        {
                            performMullCopy = (!sideBySideParams.HasTopSite || !sideBySideParams.HasBottomSite);
                        }
                        else
                        {

                            performMullCopy = (!sideBySideParams.HasLeftSite || !sideBySideParams.HasRightSite);
                        }
                    }

                    if (performMullCopy)
                    {
                        helper.CopyTypeOptionAnswer(mullToCopyFrom);
                    }
                }
                // Each mull is validated whether or not anything was copied, and only then joins
                // AllNewMulls.
                helper.EnsureValid(false);
                sideBySideParams.AllNewMulls.Add(mull);
            }

            // From CADTree's CADTreeMullingPopup class
            sideBySideParams.BeforeStackingRulesDisplayed = new BeforeStackingRulesDisplayedParameters(sideBySideParams.NewWindowset, sideBySideParams.AllNewMulls, sideBySideParams.MullingSites, sideBySideParams.WindowGroup, false, sideBySideParams.CopiedWindowset);
        }

        #endregion //Methods
    }
}
