using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Constants;
using WeltaRia.BusinessLogic.Resources;
using WeltaRia.Data;
using ZALDETIA.User;

namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Contains methods that are used by the different forms of Paradigm.NET for displaying Q&A.
    /// </summary>
    public partial class BusinessLogicQandA
    {
        /// <summary>
        /// Determines visual indicator objects for all mulls and windows in the structure.
        /// </summary>
        /// <param name="oMullVisualIndicators">The visual indicator objects (value) for each applicable mull id (key).</param>
        /// <param name="oWindowVisualIndicators">The visual indicator objects (value) for each applicable window (key).</param>
        /// <param name="oWindowsetVisualIndicators">The visual indicator objects (value) for each applicable windowset (key)</param>
        /// <param name="SelectedWindows">Window objects applicable to the current mode.</param>
        /// <param name="SelectedVerticalMulls">Mulls used by the windows in SelectedWindows.</param>
        /// <param name="SelectedHorizontalMulls">Mulls used by the windows in SelectedWindows.</param>
        public static void DetermineVisualIndicators(
            out Dictionary<Guid, VisualIndicator> oMullVisualIndicators,
            out Dictionary<AWindow, VisualIndicator> oWindowVisualIndicators,
            out Dictionary<AWindowset, VisualIndicator> oWindowsetVisualIndicators,
            WindowList SelectedWindows,
            MullList SelectedVerticalMulls,
            MullList SelectedHorizontalMulls)
        {
            oMullVisualIndicators = new Dictionary<Guid, VisualIndicator>();
            oWindowVisualIndicators = new Dictionary<AWindow, VisualIndicator>();
            oWindowsetVisualIndicators = new Dictionary<AWindowset, VisualIndicator>();
            WindowSetList oSelectedWindowsets = new WindowSetList();
            int Counter = 0;
            string VisualIndicatorValue;

            //Fill visual indicators for mulls.
            foreach (Mull oMull in SelectedHorizontalMulls)
            {
                VisualIndicatorValue = oMull.VisualIndicator;
                // Only unlabeled items get a generated label, flagged by the true argument. The
                // counter advances only for those items, so the generated numbers run 1, 2, 3 even
                // when labeled items are interleaved: labeled, blank, blank gives numbers 1 and 2.
                if (String.IsNullOrEmpty(VisualIndicatorValue))
                {
                    Counter++;
                    VisualIndicatorValue = string.Format(BusinessLogic.Resources.Strings.DefaultVisualIndicatorHorizontalMull,
                        Counter.ToString());
                    oMullVisualIndicators[oMull.MullID] = new VisualIndicator(VisualIndicatorValue, true);
                }
                else
                {
                    oMullVisualIndicators[oMull.MullID] = new VisualIndicator(VisualIndicatorValue);
                }
            }

            // Each object kind is numbered from 1 independently.
            Counter = 0;
            foreach (Mull oMull in SelectedVerticalMulls)
            {
                VisualIndicatorValue = oMull.VisualIndicator;
                if (String.IsNullOrEmpty(VisualIndicatorValue))
                {
                    Counter++;
                    VisualIndicatorValue = string.Format(BusinessLogic.Resources.Strings.DefaultVisualIndicatorVerticalMull,
                        Counter.ToString());
                    oMullVisualIndicators[oMull.MullID] = new VisualIndicator(VisualIndicatorValue, true);
                }
                else
                {
                    oMullVisualIndicators[oMull.MullID] = new VisualIndicator(VisualIndicatorValue);
                }
            }

            //Fill visual indicators for windows (this is also where we determine the applicable window sets and their visual indicators).
            Counter = 0;
            foreach (AWindow oWindow in SelectedWindows)
            {
                VisualIndicatorValue = oWindow.VisualIndicator;
                if (String.IsNullOrEmpty(VisualIndicatorValue))
                {
                    Counter++;
                    VisualIndicatorValue = string.Format(BusinessLogic.Resources.Strings.DefaultVisualIndicatorWindow,
                        Counter.ToString());
                    oWindowVisualIndicators[oWindow] = new VisualIndicator(VisualIndicatorValue, true);
                }
                else
                {
                    oWindowVisualIndicators[oWindow] = new VisualIndicator(VisualIndicatorValue);
                }

                // Windowsets are collected in the order their windows first appear, without
                // duplicates, so their numbering follows window order.
                if ((oWindow.ParentWindowset != null) && (!oSelectedWindowsets.Contains(oWindow.ParentWindowset)))
                    oSelectedWindowsets.Add(oWindow.ParentWindowset);
            }

            //Fill visual indicators for window sets.
            Counter = 0;
            foreach (AWindowset oWindowSet in oSelectedWindowsets)
            {
                VisualIndicatorValue = oWindowSet.VisualIndicator;
                if (String.IsNullOrEmpty(VisualIndicatorValue))
                {
                    Counter++;
                    VisualIndicatorValue = string.Format(BusinessLogic.Resources.Strings.DefaultVisualIndicatorWindowset,
                        Counter.ToString());
                    oWindowsetVisualIndicators[oWindowSet] = new VisualIndicator(VisualIndicatorValue, true);
                }
                else
                {
                    oWindowsetVisualIndicators[oWindowSet] = new VisualIndicator(VisualIndicatorValue);
                }
            }
        }

        /// <summary>
        /// Determines what object IDs are selected for a specific mode (ancillary, unit, or the full KBU).  For Ancillary and Unit modes, the selection
        /// is based off of selected images in the visual display (i.e. windows, horizontal mulls, or vertical mulls). For full KBU mode, the selection
        /// is based off of whether or not the KBU has 1 or multiple windows in it (which determines whether the answers differ or match). 
        /// </summary>
        /// <param name="InSelectedUnitMode">Flags that the dataset is being displayed for unit mode, not full KBU or Ancillary mode.</param>
        /// <param name="WindowGroup">The current window group.</param>
        /// <param name="SelectedImageIDs">The IDs of those objects  that are selected (applies to Ancillary and Unit modes).</param>
        /// <param name="SelectedWindowIDs">Out: the IDs of those windows that are evaluated at the selected mode.</param>
        /// <param name="oSelectedWindowSetIDs">Out: the IDs of those windowsets that are evaluated at the selected mode.</param>
        /// <param name="SelectedWindows">Out: The window objects evaluated at the selected mode.</param>
        /// <param name="SelectedVerticalMullIDs">Out: the IDs of vertical mulls evaluated by those windows at the selected mode.</param>
        /// <param name="SelectedVerticalMulls">Out: the vertical mulls evaluated by those windows at the selected mode.</param>
        /// <param name="SelectedHorizontalMullIDs">Out: the IDs of horizontal mulls evaluated by those windows at the selected mode.</param>
        /// <param name="SelectedHorizontalMulls">Out: the horizontal mulls evaluated by those windows at the selected mode.</param>
        public static void DetermineSelectedObjects(bool InSelectedUnitMode,
            AWindowGroup WindowGroup, List<Guid> SelectedImageIDs,
            out List<Guid> SelectedWindowIDs,
            out List<Guid> oSelectedWindowSetIDs,
            out WindowList SelectedWindows,
            out List<Guid> SelectedVerticalMullIDs,
            out MullList SelectedVerticalMulls,
            out List<Guid> SelectedHorizontalMullIDs,
            out MullList SelectedHorizontalMulls)
        {
            SelectedWindowIDs = new List<Guid>();
            // This list is only ever returned empty.
            oSelectedWindowSetIDs = new List<Guid>();
            SelectedVerticalMullIDs = new List<Guid>();
            SelectedVerticalMulls = new MullList();
            SelectedHorizontalMullIDs = new List<Guid>();
            SelectedHorizontalMulls = new MullList();

            //Determine IDs of the windows and mulls involved at the current mode.
            AWindowset oWindowset = null; // not used
            // Outside unit mode the selection is always the whole window group, and
            // SelectedImageIDs is ignored.
            if (!InSelectedUnitMode)
            {
                //Ancillary or KBU mode.
                SelectedWindows = GetWindowObjectsForWindowGroup(WindowGroup);

                foreach (AWindow oWindow in SelectedWindows)
                {
                    SelectedWindowIDs.Add(oWindow.ID);
                }

                // A mull can be reached more than once during enumeration, so its ID is checked to
                // keep each mull only once.
                foreach (Mull oMull in EnumerateThroughMulls(WindowGroup))
                {
                    // Any orientation other than horizontal is treated as vertical.
                    if (oMull.MullOrientation == MullOrientations.Horizontal)
                    {
                        if (!SelectedHorizontalMullIDs.Contains(oMull.MullID))
                        {
                            SelectedHorizontalMullIDs.Add(oMull.MullID);
                            SelectedHorizontalMulls.Add(oMull);
                        }
                    }
                    else
                    {
                        if (!SelectedVerticalMullIDs.Contains(oMull.MullID))
                        {
                            SelectedVerticalMullIDs.Add(oMull.MullID);
                            SelectedVerticalMulls.Add(oMull);
                        }
                    }
                }
            }
            else
            {
                //Unit Mode
                SelectedWindows = new WindowList();
                if (SelectedImageIDs != null)
                    foreach (Guid oImageID in SelectedImageIDs)
                    {
                        // An ID is first looked up as a window and only then as a mull. IDs that
                        // match neither are silently ignored.
                        AWindow oWindow = WindowGroup.FindWindowByID(oImageID, out oWindowset);
                        if (oWindow != null)
                        {
                            if (!SelectedWindowIDs.Contains(oImageID))
                            {
                                SelectedWindowIDs.Add(oImageID);
                                SelectedWindows.Add(oWindow);
                            }
                        }
                        else
                        {
                            Mull oMull = WindowGroup.FindMullByID(oImageID, out oWindowset);
                            if (oMull != null)
                            {
                                if (oMull.MullOrientation == MullOrientations.Horizontal)
                                {
                                    if (!SelectedHorizontalMullIDs.Contains(oImageID))
                                    {
                                        SelectedHorizontalMulls.Add(oMull);
                                        SelectedHorizontalMullIDs.Add(oImageID);
                                    }
                                }
                                else
                                {
                                    if (!SelectedVerticalMullIDs.Contains(oImageID))
                                    {
                                        SelectedVerticalMulls.Add(oMull);
                                        SelectedVerticalMullIDs.Add(oImageID);
                                    }
                                }
                            }
                        }
                    }
            }
        }

        /// <summary>
        /// Gets the (flattened) window objects for a (potentially) nested window group.
        /// </summary>
        /// <param name="oWG">The window group to use.</param>
        /// <returns>Window objects grouped by their parent windowsets.</returns>
        public static WindowList GetWindowObjectsForWindowGroup(AWindowGroup oWG)
        {
            WindowList Windows = new WindowList();
            foreach (AWindow oWindow in EnumerateThroughUnits(oWG, false))
            {
                Windows.Add(oWindow);
            }
            return Windows;
        }

        /// <summary>
        /// Gets the window IDs in a (potentially) nested window group.
        /// </summary>
        /// <param name="WindowGroup">The window group to use.</param>
        /// <returns>Window IDs for a window group.</returns>
        public static List<Guid> GetWindowIDsForWindowGroup(AWindowGroup WindowGroup)
        {
            List<Guid> oWindowIDs = new List<Guid>();

            foreach (AWindow oWindow in GetWindowObjectsForWindowGroup(WindowGroup))
            {
                Guid oWindowID = oWindow.ID;
                if (!oWindowIDs.Contains(oWindowID))
                    oWindowIDs.Add(oWindowID);
            }

            return oWindowIDs;
        }

        /// <summary>
        /// Determines whether or not the window group (at the input mode) has multiple windows.
        /// </summary>
        /// <param name="WindowGroup">The window group to use.</param>
        /// <returns>True if there are multiple windows in, false if not or something other than a window group was sent in.</returns>
        public static bool HasMultipleWindows(AWindowGroup WindowGroup)
        {
            // Returns false for an empty group or a group with a single window.
            return GetWindowObjectsForWindowGroup(WindowGroup).Count > 1;
        }

        /// <summary>
        /// Determines whether an answer of the product tree matches the current answer of a question.
        /// </summary>
        /// <param name="QuestionInfo">The question to compare against.</param>
        /// <param name="AnswerInfo">The answer to check.</param>
        /// <returns>True if the answer matches the question's current answer.</returns>
        public static bool ProductTreeQuestionAnswerMatches(QuestionInformation QuestionInfo, AnswerTag AnswerInfo)
        {
            bool bMatches = false;
            // Value throws InvalidOperationException if ProductTreeImageKind is null. Kinds that
            // are not listed leave the result false.
            switch (AnswerInfo.ProductTreeImageKind.Value)
            {
                case ProductTreeImageType.Category:
                    bMatches = AnswerInfo.IntID == QuestionInfo.AnswerIntID;
                    break;
                case ProductTreeImageType.WindowSet:
                    bMatches = (AnswerInfo.IntID == QuestionInfo.AnswerIntID) &&
                        (AnswerInfo.BrandID == QuestionInfo.AnswerBrandID);
                    break;
                case ProductTreeImageType.Branch:
                case ProductTreeImageType.Question:
                    // Branch and question answers are compared by display name only, so two
                    // distinct nodes with the same name count as a match.
                    bMatches = (QuestionInfo.AnswerTreeNode != null) &&
                        (AnswerInfo.TreeNode.DisplayName == QuestionInfo.AnswerTreeNode.DisplayName);
                    break;
                case ProductTreeImageType.Nomenclature:
                    bMatches = (QuestionInfo.AnswerTreeNode != null) &&
                        (AnswerInfo.TreeNode.DisplayName == QuestionInfo.AnswerTreeNode.DisplayName) &&
                        (AnswerInfo.BrandID == QuestionInfo.AnswerTreeNode.BrandID);
                    break;
            }
            return bMatches;
        }

        /// <summary>
        /// Determines if a window group is eligible for the change workflow (check for MullingWorkflows, KBU or unit).
        /// </summary>
        /// <param name="WindowGroup">Window group to use.</param>
        /// <param name="SelectedWindowset">Selected windowset to use.</param>
        /// <param name="InUnitConfigurator">True if unit mode.</param>
        /// <param name="DisplayingQandAForSelectedUnits">True if displaying answers for units.</param>
        /// <param name="ProductSelectionIsForChangeWorkflow">Out:  whether or not product selection q&a is for the change workflow.</param>
        /// <param name="CustomMullingAllowed">Out:  whether custom mulling Q&A is allowed.</param>
        public static void DetermineIfChangeWorkflowPermitted(
            AWindowGroup WindowGroup,
            AWindowset SelectedWindowset,
            bool InUnitConfigurator,
            bool DisplayingQandAForSelectedUnits,
            out bool ProductSelectionIsForChangeWorkflow,
            out bool CustomMullingAllowed)
        {
            // In unit configurator the change workflow and custom mull designer is not allowed.
            if (DisplayingQandAForSelectedUnits)
            {
                CustomMullingAllowed = false;
                ProductSelectionIsForChangeWorkflow = false;
                return;
            }

            // If the object cannot have the change workflow, then neither of the custom mull designer or change workflow are allowed.
            if (!BusinessLogicDEC.AllowChangeWorkflow(WindowGroup))
            {
                CustomMullingAllowed = false;
                ProductSelectionIsForChangeWorkflow = false;
                return;
            }

            // Check for the custom mulling workflow.  We're at the unit level by this point.
            if (WindowGroup.MullingWorkflow == MullingWorkflows.CustomMulling)
            {
                // Custom mulling is always allowed (until they handle the exception case of no mulling rules).
                CustomMullingAllowed = !InUnitConfigurator;
                // In the custom mulling workflow the product selection is never for the change
                // workflow, and the custom designer is offered only outside the unit configurator.
                ProductSelectionIsForChangeWorkflow = false;
                return;
            }

            // Else, we must be on the window, window set, or KBU level.
            CustomMullingAllowed = false;
            // Outside the unit configurator, a KBU with more than one windowset cannot switch to a
            // stacking setup.
            if ((!InUnitConfigurator) && (WindowGroup.WindowSets.Count > 1))
            {
                // If this is a KBU with more than one window set, there can be no change to a stacking setup.
                ProductSelectionIsForChangeWorkflow = false;
                return;
            }

            // If you've made it this far, then the change workflow IS allowed, and we can set "ProductSelectionIsForChangeWorkflow"
            // to true or false, depending on if SelectedWindowset was set or not.
            ProductSelectionIsForChangeWorkflow = (SelectedWindowset != null);
        }

        /// <summary>
        /// Regenerates the product selection section question set.
        /// </summary>
        /// <param name="ExistingProductSelectionSection">The existing section.</param>
        /// <param name="ProductTreeToUse">The product tree.</param>
        /// <param name="ProductSelectionIsForChangeWorkflow">Whether or not it is for the change workflow.</param>
        /// <param name="InUnitConfigurator">Whether or not it is for unit configurator.</param>
        /// <param name="SelectedWindowset">The selected window set.</param>
        /// <param name="SelectedWindowsetIndex">Index of selected window set.</param>
        /// <param name="WindowGroup">The window group being evaluated.</param>
        /// <param name="DataAccessDictionary">The multibrand dictionary being used.</param>
        /// <returns>The product selection frames set.</returns>
        public static QuestionSectionInformation RefreshProductSelectionQuestions(QuestionSectionInformation ExistingProductSelectionSection,
            TreeNodeList ProductTreeToUse,
            bool ProductSelectionIsForChangeWorkflow,
            bool InUnitConfigurator,
            AWindowset SelectedWindowset,
            int SelectedWindowsetIndex,
            AWindowGroup WindowGroup,
            MultiBrandDataAccess DataAccessDictionary, 
            bool disallowNomenclature = false,
            int preferredProductCategoryID = 0,
            int guidedProductSelectionNodeID = 0)
        {
            QuestionSectionInformation oNewSection;
            List<QuestionInformation> oLayoutQuestions = null;

            bool bCreatingNew = (ExistingProductSelectionSection == null);

            // If the users brand list contains nomenclature, they may not be allowed to view nomenclature info.  If they aren't
            // allowed, strip the tree data down to the information contained within the nomenclature group node.
            TreeNode nomenclatureNode = null;
            if (disallowNomenclature && DoesTreeStartWithNomenclatureVsBrands(ProductTreeToUse))
            {
                foreach (NormalTreeNode node in ProductTreeToUse)
                {
                    if (node.NodeType == TreeNodeType.NomenclatureGroup)
                    {
                        nomenclatureNode = node;
                        // The local tree is replaced only for this call; the caller's list is not
                        // modified, but the children's Parent links are, which is why the finally
                        // block puts them back.
                        ProductTreeToUse = new TreeNodeList(node.Children.Count);
                        foreach (TreeNode child in node.Children)
                        {
                            ProductTreeToUse.Add(child);
                            // Clearing Parent makes each child a root, so the answer stack built
                            // later by walking Parent links stops at the category level instead of
                            // climbing into the hidden nomenclature group.
                            child.Parent = null;
                        }
                        break;
                    }
                }
            }

            try
            {

                if (bCreatingNew)
                {
                    oNewSection = GetProductSelectionSection(null, DataAccessDictionary, WindowGroup.ParadigmPlusAppConfig);
                }
                else
                {
                    oNewSection = ExistingProductSelectionSection;
                    // When an existing section is refreshed, its layout questions are kept aside
                    // before SubQuestions is cleared. They are added back unchanged at the end for
                    // the change workflow instead of being regenerated.
                    oLayoutQuestions = new List<QuestionInformation>();
                    if (ExistingProductSelectionSection.SubQuestions != null)
                    {
                        foreach (QuestionInformation oQuestion in ExistingProductSelectionSection.SubQuestions)
                        {
                            if (oQuestion.QuestionClass == QuestionClass.LayoutQuestion)
                            {
                                oLayoutQuestions.Add(oQuestion);
                            }
                        }
                    }
                    oNewSection.SubQuestions = new List<QuestionInformation>();
                }

                // Brave navigation is off for the change workflow. Otherwise it is on in the unit
                // or sunroom configurator.
                bool bEnableBraveNavigation =
                    (!ProductSelectionIsForChangeWorkflow) &&
                    (InUnitConfigurator || WindowGroup.DataAccess.InSunRoomConfigurator);

                // Build a list of windowset(s) to evaluate the question for, either the KBU or selected windowset.
                List<AWindowset> oSelectedWindowsets = new List<AWindowset>();
                if (SelectedWindowset != null)
                {
                    oSelectedWindowsets.Add(SelectedWindowset);
                }
                else
                {
                    foreach (AWindowset oWindowset in WindowGroup.WindowSets)
                    {
                        oSelectedWindowsets.Add(oWindowset);
                    }
                }

                // Don't allow preferred proudct category if we're in KBU mode with multiple windowsets.
                if (oSelectedWindowsets.Count > 1)
                {
                    // A guided selection node applies to a single windowset only, so with several
                    // windowsets the search falls back to the ordinary category search.
                    guidedProductSelectionNodeID = 0;
                }

                // Get the product category mappings (if any).
                Dictionary<int, List<RetailProductCategoryMapping>> oMappings = null;
                // Mappings are loaded only when retail categories are enabled and no
                // RetailProductCategory setting is stored.
                if (WindowGroup.ParadigmPlusAppConfig.UseRetailProductCategory &&
                    string.IsNullOrEmpty(((IAppDataAccess)WindowGroup.DataAccess).LoadConfiguratorSettingsValue("RetailProductCategory")))
                {
                    oMappings = ((IAppDataAccess)WindowGroup.DataAccess).GetRetailProductCategoryMappings();
                }

                // Build a product selection path for each selected window set.
                TreeNode oCommonAnswerNode = null;
                foreach (AWindowset oWS in oSelectedWindowsets)
                {
                    List<int> oProductCategoriesToSearch = null;
                    if (oMappings != null)
                    {
                        // A preferred category is used alone only when it is greater than 1,
                        // exists in the mappings and maps this windowset. Otherwise every category
                        // mapped to this windowset is searched, and the list stays null when none
                        // is mapped, which disables category filtering.
                        if (preferredProductCategoryID > 1 &&
                            oMappings.ContainsKey(preferredProductCategoryID) &&
                            oMappings[preferredProductCategoryID].Any(x => x.WindowSetID == oWS.WSID))
                        {
                            oProductCategoriesToSearch = new List<int> { preferredProductCategoryID };
                        }
                        else
                        {
                            foreach (List<RetailProductCategoryMapping> oCategoryMappings in oMappings.Values)
                            {
                                foreach (RetailProductCategoryMapping oMapping in oCategoryMappings)
                                {
                                    if (oMapping.WindowSetID == oWS.WSID)
                                    {
                                        if (oProductCategoriesToSearch == null)
                                            oProductCategoriesToSearch = new List<int>();
                                        oProductCategoriesToSearch.Add(oMapping.CategoryID);
                                    }
                                }
                            }
                        }
                    }

                    TreeNode oSolutionNode = null;
                    // A negative TreeID skips the search entirely, which leaves the solution node
                    // null and drops the common path.
                    if (oWS.TreeID >= 0)
                    {
                        if (guidedProductSelectionNodeID != 0)
                        {
                            // The guided search is tried first. If it finds nothing, the general
                            // search below runs without the guided node.
                            oSolutionNode = FindTreeNodeInTreeNodeList(new ArrayList(ProductTreeToUse), oWS, null, guidedProductSelectionNodeID, guidedProductSelectionNodeID != 0, (IAppDataAccess)oWS.DataAccess);
                        }
                        if (oSolutionNode == null)
                        {
                            oSolutionNode = FindTreeNodeInTreeNodeList(new ArrayList(ProductTreeToUse), oWS, oProductCategoriesToSearch, 0, false, (IAppDataAccess)oWS.DataAccess);
                        }
                    }
                    // If any windowset cannot be located in the tree, the whole common path is
                    // dropped, and the top question falls back to the windowset answer or the
                    // answers-differ text.
                    if (oSolutionNode == null)
                    {
                        oCommonAnswerNode = null;
                        break;
                    }
                    if (oCommonAnswerNode == null)
                    {
                        oCommonAnswerNode = oSolutionNode;
                    }
                    else
                    {
                        // With several windowsets the shown path is narrowed to the deepest node
                        // they all share. If they share no ancestor, the result is null and no
                        // path is shown.
                        oCommonAnswerNode = FindHighestCommonTreeNodeInHierarchy(oCommonAnswerNode, oSolutionNode);
                        if (oCommonAnswerNode == null)
                            break;
                    }
                }

                // Build the answer stack plus any sub-question.
                List<TreeNode> oAnswerStack = null;
                if (oCommonAnswerNode != null)
                {
                    oAnswerStack = new List<TreeNode>();
                    // The stack is filled from the common node up to its root, so index 0 is the
                    // deepest node and the last index is the top-level answer. The loops below
                    // read it in reverse to emit questions from the top down.
                    for (TreeNode oCurrentNode = oCommonAnswerNode; oCurrentNode != null; oCurrentNode = oCurrentNode.Parent)
                    {
                        oAnswerStack.Add(oCurrentNode);
                    }
                }

                QuestionInformation oProductSelectionQuestion = AddProductSelectionQuestion(null, ProductTreeToUse, bEnableBraveNavigation, DataAccessDictionary, WindowGroup.ParadigmPlusAppConfig);
                oProductSelectionQuestion.UniqueIdentifier = BusinessLogicQandA.TOP_LEVEL_PRODUCT_SELECTION_QUESTION_ID;
                oNewSection.AddSubQuestion(oProductSelectionQuestion);
                if (oAnswerStack == null)
                {
                    // We're fairly confident from the fetch stage that the answer must be set at this point.
                    if (SelectedWindowset != null)
                    {
                        FillAnswerProperties(oProductSelectionQuestion, SelectedWindowset);
                    }
                    else
                    {
                        oProductSelectionQuestion.AnswerText = WeltaRia.BusinessLogic.Resources.Strings.AnswersDiffer;
                    }
                }
                else
                {
                    // The top-level question is answered by the root of the path, the last element
                    // of the stack.
                    FillAnswerProperties(oProductSelectionQuestion, oAnswerStack[oAnswerStack.Count - 1]);
                }
                // This will check if Step 2 is numeric and, if so, will allow proper editing of it without it going to Step 3.
                ItemBusinessLogic.ResetProductSelectionQuestionStopType(oProductSelectionQuestion);

                if (oAnswerStack != null)
                {
                    // Add all the sub-frames.
                    for (int i = oAnswerStack.Count - 1; i >= 0; i--)
                    {
                        TreeNode oNode = oAnswerStack[i];

                        QuestionInformation oSubQuestion = AddProductSelectionQuestion(oNode, ProductTreeToUse, bEnableBraveNavigation, DataAccessDictionary, WindowGroup.ParadigmPlusAppConfig);
                        oSubQuestion.UniqueIdentifier = oNode.UniqueID;
                        // The deepest node has no further tree node below it, so its question is
                        // answered from the selected windowset itself, or marked as differing when
                        // several windowsets are evaluated.
                        if (i == 0)
                        {
                            // We're fairly confident from the fetch stage that the answer must be set at this point.
                            if (SelectedWindowset != null)
                            {
                                FillAnswerProperties(oSubQuestion, SelectedWindowset);
                            }
                            else
                            {
                                oSubQuestion.AnswerText = WeltaRia.BusinessLogic.Resources.Strings.AnswersDiffer;
                            }
                        }
                        else
                        {
                            // Each sub-question under node i is answered by the next node down the
                            // path, i - 1. For a path Category > Brand > Solution the stack is
                            // [Solution, Brand, Category], so the question under Category shows
                            // Brand and the question under Brand shows Solution.
                            FillAnswerProperties(oSubQuestion, oAnswerStack[i - 1]);
                        }
                        // This resets the top-level question again, not oSubQuestion, so the
                        // sub-questions themselves are never reset here.
                        ItemBusinessLogic.ResetProductSelectionQuestionStopType(oProductSelectionQuestion);

                        oNewSection.AddSubQuestion(oSubQuestion);
                    }
                }

                // A non-short-circuit & is used, but both operands are plain bools with no side
                // effects, so the result is the same as &&.
                if ((SelectedWindowset != null) & ProductSelectionIsForChangeWorkflow)
                {
                    // If this is the change workflow, then add the layout question(s), too.
                    if (bCreatingNew)
                    {
                        // JIRA-12157
                        bool bInKnockedOutState;
                        // Whether the windowset is knocked out depends on the workflow. For
                        // stacking it is whether any mulling sites exist for the change workflow;
                        // otherwise it is whether the windowset is not the first one (index > 0).
                        if (WindowGroup.MullingWorkflow == MullingWorkflows.StackingMulling)
                        {
                            bInKnockedOutState = BusinessLogicStacking.GetMullingSitesForChangeWorkflow(WindowGroup, SelectedWindowset).Count > 0;
                        }
                        else
                        {
                            bInKnockedOutState = SelectedWindowsetIndex > 0;
                        }

                        foreach (QuestionInformation oLayoutQuestion in BusinessLogicQandA.GetLayoutQuestions(SelectedWindowset, bInKnockedOutState, bEnableBraveNavigation))
                        {
                            oNewSection.AddSubQuestion(oLayoutQuestion);
                        }
                    }
                    else
                    {
                        foreach (QuestionInformation oQuestion in oLayoutQuestions)
                        {
                            oNewSection.AddSubQuestion(oQuestion);
                        }
                    }
                }
                return oNewSection;
            }
            finally
            {
                // The tree was flattened above by detaching the nomenclature group's children
                // (Parent set to null). Their parent link is restored here, on every exit path
                // including exceptions, so the shared product tree is left as it was found.
                if (nomenclatureNode != null)
                {
                    foreach (TreeNode child in ProductTreeToUse)
                    {
                        child.Parent = nomenclatureNode;
                    }
                }
            }
        }

        private static void FillAnswerProperties(QuestionInformation question, TreeNode answer)
        {
            question.AnswerTreeNode = answer;
            question.AnswerText = answer.DisplayName;
            // The ID fields are set only for brand and GPS series family nodes. For other nodes
            // they keep their prior values.
            if ((answer.NodeType == TreeNodeType.Brand) ||
                (answer.NodeType == TreeNodeType.GpsSeriesFamily))
            {
                question.AnswerIntID = answer.BrandID;
                question.AnswerBrandID = answer.BrandID;
            }
        }

        private static void FillAnswerProperties(QuestionInformation question, AWindowset answer)
        {
            question.AnswerIntID = answer.WSID;
            question.AnswerBrandID = answer.DataAccess.CurrentBrandID;
            question.AnswerText = answer.Name;
        }

        /// <summary>
        /// Finds the highest common tree node in hierarchy of two input tree nodes.
        /// </summary>
        /// <param name="TreeNodeA">First tree node.</param>
        /// <param name="TreeNodeB">Second tree node.</param>
        /// <returns>The common ancestor in both trees.</returns>
        private static TreeNode FindHighestCommonTreeNodeInHierarchy(TreeNode TreeNodeA, TreeNode TreeNodeB)
        {
            // Get list of parents of first tree node, then search for tree node B in this list
            List<TreeNode> oValuesSearched = new List<TreeNode>();
            // All ancestors of A, including A, are collected first. B then walks upward and the
            // first of its ancestors found in that set is the deepest shared node. This costs
            // O(depth²) because List.Contains is a linear scan.
            while (TreeNodeA != null)
            {
                oValuesSearched.Add(TreeNodeA);
                TreeNodeA = TreeNodeA.Parent;
            }

            while (TreeNodeB != null)
            {
                // Nodes are compared by reference, so only nodes from the same tree instance can
                // match.
                if (oValuesSearched.Contains(TreeNodeB))
                    return TreeNodeB;
                TreeNodeB = TreeNodeB.Parent;
            }
            return null;
        }

        /// <summary>
        /// Finds a tree node corresponding to a windowset within a tree node list.
        /// </summary>
        /// <param name="allTreeNodes">All available tree nodes.</param>
        /// <param name="windowSet">Window set.</param>
        /// <param name="productCategoriesToSearch">Product categories ID's to search.</param>
        /// <param name="guidedProductSelectionNodeID">Product Selection parent node ID for Guided Product Selection, if any. If this is supplied and such a node exists, no other node will be considered.</param>
        /// <param name="needToFindGpsNode">Whether the Guided Product Selection node still has to be found before matching.</param>
        /// <param name="dataAccess">Data access passed on to the nested searches.</param>
        /// <returns>The matching tree node.</returns>
        private static TreeNode FindTreeNodeInTreeNodeList(
            ArrayList allTreeNodes,
            AWindowset windowSet,
            List<int> productCategoriesToSearch,
            int guidedProductSelectionNodeID, 
            bool needToFindGpsNode,
            IAppDataAccess dataAccess)
        {
            foreach (TreeNode node in allTreeNodes)
            {
                // The guided-node requirement is switched off only for the subtree under the
                // matching group node. Sibling nodes keep the caller's value.
                bool searchingForGpsNode = needToFindGpsNode;

                if (node.NodeType == TreeNodeType.GroupNode)
                {
                    // Group nodes are skipped along with their entire subtree unless they are the
                    // requested guided node. When no guided node is requested (ID 0), every group
                    // node is therefore excluded.
                    if (guidedProductSelectionNodeID == 0 || guidedProductSelectionNodeID != node.ID)
                    {
                        continue;
                    }
                    searchingForGpsNode = false;
                }

                // While the guided node has not yet been found, nodes are not matched, only
                // descended into, so a match can come only from inside the guided group.
                if (!needToFindGpsNode)
                {
                    if (node.NodeType == TreeNodeType.GpsSeriesFamily)
                    {
                        GpsSeriesFamilyNodeData gpsNodeData = (GpsSeriesFamilyNodeData)(node as NormalTreeNode).Tag;
                        if (node.BrandID != windowSet.DataAccess.CurrentBrandID ||
                            !gpsNodeData.WindowSetIDs.Contains(windowSet.WSID))
                        {
                            continue;
                        }
                        // A GPS series family node counts as the answer only when the windowset
                        // has no specific tree node (TreeID 0). Otherwise the search continues
                        // into its children.
                        if (windowSet.TreeID == 0)
                        {
                            return node;
                        }
                    }

                    if (productCategoriesToSearch != null && productCategoriesToSearch.Count > 0)
                    {
                        // MSINTERNAL-326: Category filtering needs to be bypassed when there is an error with the product tree being invalid or such. With this setup, we're sure
                        // that the product tree is valid up to the first level, which is the category level, because of earlier checks.
                        if (node.NodeType == TreeNodeType.Category && !productCategoriesToSearch.Contains(node.ID))
                        {
                            continue;
                        }
                    }

                    // Matching is tried in this order: an exact solution by tree ID and brand,
                    // then a brand node when TreeID is 0, then a nomenclature group when brands do
                    // not get separate nodes.
                    if ((windowSet.TreeID != 0) && (node.ID == windowSet.TreeID) &&
                        (node.BrandID == windowSet.DataAccess.CurrentBrandID) &&
                        (node.NodeType == TreeNodeType.Solution))
                    {
                        return node;
                    }
                    else if ((windowSet.TreeID == 0) && (node.BrandID == windowSet.DataAccess.CurrentBrandID) &&
                        (node.NodeType == TreeNodeType.Brand))
                    {
                        return node;
                    }
                    else if ((windowSet.TreeID == 0) && !windowSet.ParadigmPlusAppConfig.EachBrandUsesSeparateNodeInProductTree &&
                        (node.NodeType == TreeNodeType.NomenclatureGroup))
                    {
                        return node;
                    }

                    else if (node.Siblings != null)
                    {
                        foreach (TreeNode siblingNode in node.Siblings)
                        {
                            if ((siblingNode.ID == windowSet.TreeID) && (siblingNode.BrandID == windowSet.DataAccess.CurrentBrandID))
                            {
                                // A sibling match returns this node, not the sibling itself.
                                return node;
                            }
                        }
                    }
                }

                NormalTreeNode normalNode = node as NormalTreeNode;
                if ((normalNode != null) && (normalNode.Children != null))
                {
                    // The search is depth-first in list order, so the first match in tree order
                    // wins.
                    TreeNode matchingNode = FindTreeNodeInTreeNodeList(normalNode.Children, windowSet, productCategoriesToSearch, guidedProductSelectionNodeID, searchingForGpsNode, dataAccess);
                    if (matchingNode != null)
                    {
                        return matchingNode;
                    }
                }
            }

            return null;
        }

        /// <summary>
        /// Generates the question information objects for Assessment mode.
        /// </summary>
        /// <param name="Params">The GenerateDecModeQandAParams that use passes as parameters</param>
        /// <returns>All structured question/answer objects ready to send to the UI.</returns>
        public static List<QuestionSectionInformation> GenerateAssessmentQandA(GenerateDecModeQandAParams Params)
        {
            List<QuestionSectionInformation> RetVal = new List<QuestionSectionInformation>();

            // Only the first selected window supplies the question groups, and only the first
            // windowset supplies the dimensions. Both lists must be non-empty or an index
            // exception is thrown.
            AWindow WindowObject = Params.SelectedWindows[0];
            Hashtable Results = new Hashtable();

            foreach (QuestionGroup QuestionToUse in (ZALDETIAArrayList3)WindowObject.QuestionGroups)
            {
                QuestionSectionInformation Section = new QuestionSectionInformation();
                Section.QuestionGroup = QuestionToUse;
                Section.GroupOrder = QuestionToUse.GroupOrder;
                Section.SectionName = QuestionToUse.Name;
                Section.SectionType = QuestionSectionType.Questions;
                Section.UniqueIdentifier = QuestionToUse.ID;
                Section.ExpandedByDefault = true;

                bool bAddSectionToList = false;

                foreach (Question CurrentQuestion in (ZALDETIAArrayList3)QuestionToUse.Questions)
                {
                    // Hidden questions are included when the grid is being configured, so the
                    // configuration covers every column.
                    if (CurrentQuestion.Visible || Params.ForAssessmentConfiguratorGridConfiguration)
                    {
                        QuestionInformation Frame = AddWindowQuestion(WindowObject,
                            Params.SelectedWindowIDs, Params.SelectedWindows,
                            CurrentQuestion, QuestionToUse, QuestionClass.WindowQuestion, null, false, Results,
                            Params);
                        if (Frame != null)
                        {
                            Section.AddSubQuestion(Frame);
                            bAddSectionToList = true;
                        }
                    }
                }

                if (bAddSectionToList)
                {
                    RetVal.Add(Section);
                }
            }

            AWindowset SelectedWindowset = Params.WindowGroup.WindowSets[0];

            QuestionSectionInformation DimensionSection = new QuestionSectionInformation();
            DimensionGroup Grp = WindowObject.DimensionGroup;
            string SectionName = Grp.DisplayName;
            if (string.IsNullOrEmpty(SectionName))
            {
                SectionName = WeltaRia.BusinessLogic.Resources.Strings.DimensionsSection;
            }
            DimensionSection.SectionName = SectionName;
            DimensionSection.SectionType = QuestionSectionType.Dimensions;
            DimensionSection.ExpandedByDefault = true;
            DimensionSection.UniqueIdentifier = SelectedWindowset.ID;
            // A group order of 0 is treated as unset and moved to int.MinValue, which sorts the
            // dimension section first.
            DimensionSection.GroupOrder = (Grp.GroupOrder == 0) ? int.MinValue : Grp.GroupOrder;

            foreach (Dimension CurrentDimension in (ZALDETIAArrayList3)SelectedWindowset.Dimensions)
            {
                // When configuring the grid in DEC, the configurator will ignore dimensioning restrictions based on what is visible in the
                // Dimensions tab ONLY FOR THIS SCENARIO. Doing that will allow this configuration to carry onto QE.
                if ((CurrentDimension.Visible && !CurrentDimension.Locked) || Params.ForAssessmentConfiguratorGridConfiguration)
                {
                    AddWindowSetDimension(SelectedWindowset, CurrentDimension, QuestionClass.WindowSetDimension, DimensionSection, Params, string.Empty);
                }
            }

            if (DimensionSection.HasSubStructure())
            {
                RetVal.Add(DimensionSection);
            }

            // Add a stable sort value based on the list order in the first pass.
            for (int i = 0; i < RetVal.Count; i++)
            {
                RetVal[i].StableSortValue = i;
            }

            // This overload sorts by GroupOrder then StableSortValue.
            RetVal.Sort(new QuestionSectionInformation.SectionComparerByGroupOrder());

            return RetVal;
        }

        /// <summary>
        /// Converts a steps collection from QE to a TQProductConfiguration
        /// </summary>
        /// <param name="product">product with columns to populate</param>
        /// <param name="steps">steps information for columns</param>
        /// <param name="User">user to pull data from</param>
        /// <param name="NumericDisplayParameters">number display parameters for decimal places based on in/out of app</param>
        /// <param name="config">config to pull user based rounding from</param>
        public static void GenerateTouchQuoteGridProductConfiguration(AssessmentTQProduct product, AvailableStepSetInformation steps, clsUser User, NumericDisplayParameters NumericDisplayParameters, ParadigmPlusAppConfig config)
        {
            AssessmentTQColumn productSelection = new AssessmentTQColumn();
            // The product-selection column is always added first, ahead of the step columns.
            productSelection.ColumnID = TouchQuoteConstants.Product_Selection_Guid;
            productSelection.Header = config.ProductSelectionHeaderName;
            product.Columns.Add(productSelection);
            foreach (KeyValuePair<int, AvailableStepInformation> step in steps.Steps)
            {
                AvailableStepInformation stepInfo = step.Value;

                AssessmentTQColumn column = new AssessmentTQColumn();
                column.ColumnID = ToGuid(step.Key);
                column.Header = stepInfo.DisplayName;
                column.SpecialColumnType = HasAnyDimensionQuestions(stepInfo.Questions) ? AssessmentTQSpecialColumnType.Dimension : AssessmentTQSpecialColumnType.Normal;

                foreach (KeyValuePair<AvailableStepQuestionTypes, Dictionary<string, AvailableStepQuestion>> stepQuestionInfo in stepInfo.Questions)
                {
                    foreach (KeyValuePair<string, AvailableStepQuestion> stepQuestion in stepQuestionInfo.Value)
                    {
                        AssessmentTQQuestion question = new AssessmentTQQuestion();
                        Guid questionGUIDValue;
                        // Question IDs are taken as a GUID if they parse as one, otherwise as an
                        // integer packed into a GUID. Anything else gets a random GUID, which
                        // differs on every call.
                        if (Guid.TryParse(stepQuestion.Value.QuestionID, out questionGUIDValue))
                        {
                            question.QuestionID = questionGUIDValue;
                        }
                        else
                        {
                            int questionIntValue;
                            if (int.TryParse(stepQuestion.Value.QuestionID, out questionIntValue))
                            {
                                question.QuestionID = ToGuid(questionIntValue);
                            }
                            else
                            {
                                question.QuestionID = Guid.NewGuid();
                            }
                        }

                        question.QuestionName = stepQuestion.Value.DisplayName;
                        column.Questions.Add(question);
                    }
                }

                product.Columns.Add(column);
            }
        }

        private static Guid ToGuid(int value)
        {
            // The integer's bytes fill the first four of sixteen and the rest stay zero. On
            // little-endian hosts, 1 becomes 00000001-0000-0000-0000-000000000000. Equal integers
            // always give equal GUIDs, matching step keys.
            var bytes = new byte[16];
            BitConverter.GetBytes(value).CopyTo(bytes, 0);
            return new Guid(bytes);
        }

        private static bool HasAnyDimensionQuestions(Dictionary<AvailableStepQuestionTypes, Dictionary<string, AvailableStepQuestion>> questions)
        {
            return false;
        }
    }
}
