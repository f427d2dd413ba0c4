/*
 * Builds question-and-answer content for a window group and works out which units a question
 * applies to. Product-tree answers are built from a question's child tree nodes and may be
 * reordered by a library call, and difference messages are built from snapshots taken before and
 * after a change. The dimension helpers fill a section with dimension, sizing, measurement-type
 * and tip-to-tip questions. They share a Hashtable of used IDs so each question gets a distinct
 * identifier, and their call order decides where the sizing question lands and when the tip-to-tip
 * type is reset. A set of recursive iterators walks windowsets, windows, subunits and mulls, and
 * the ID and selectable-unit methods build their lists in that walk order.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Linq;
using System.Security;
using System.Xml.Schema;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Security;
using WeltaRia.BusinessLogic.Resources;
using WeltaRia.CommonQAManagement;
using WeltaRia.Data;

namespace WeltaRia.BusinessLogic
{
    #region Types

    public partial class BusinessLogicQandA
    {
        /// <summary>
        /// Gets the difference messages from before and after the product match refinement process.
        /// </summary>
        /// <param name="windowGroup">The current window group.</param>
        /// <param name="oldSnapshots">A list of snapshots taken before product match refinement.</param>
        /// <param name="newSnapshots">THe snapshots taken after product match refinement.</param>
        /// <param name="isPrediction">Indicates whether the snapshots are before and after predicting.</param>
        /// <returns>A list of limitations representing all differences.</returns>
        public static LimitationList GetQADifferenceMessages(AWindowGroup windowGroup, List<QASnapshot> oldSnapshots, List<QASnapshot> newSnapshots, bool isPrediction)
        {
            // Differences are built first, then the window group's library object may filter the
            // list, and only after that are duplicate messages suppressed, so suppression sees
            // only the differences that survived filtering.
            var differencesList = new QADifferencesList();
            differencesList.Build(oldSnapshots, newSnapshots, isPrediction);

            windowGroup.LibraryObject.FilterQADifferencesList(differencesList);
            differencesList.SupressDuplicateMessages();

            var limitationList = new LimitationList();

            // Only triggered changes become limitations, and a change whose SuppressMessage flag
            // is set contributes nothing.
            foreach (QADifferences differences in differencesList.TriggeredChanges)
            {
                if (!differences.SuppressMessage)
                {
                    // Inserting at index 0 rather than appending means, with ordinary list insert
                    // semantics, that the result runs in reverse of TriggeredChanges order:
                    // changes A, B, C come out as C, B, A.
                    limitationList.Insert(0, differences.Limitation);
                }
            }

            return limitationList;
        }

        /// <summary>
        /// Turns the child tree nodes of a question into answer tags. Each NormalTreeNode child
        /// gets a display image and marketing text, while children of any other node type are
        /// skipped. When the parent node's type calls for it, the method also gathers ordering
        /// entries and hands them to ReOrderAnswerTagsIfRequired before returning.
        /// </summary>
        public static IEnumerable<AnswerTag> GetTreeNodeChildrenAnswers(QuestionInformation questionInfo, MultiBrandDataAccess DataAccessDictionary, ParadigmPlusAppConfig ConfiguratorConfig, bool CannotChangeBrand, int ConfigurationBrandID)
        {
            List<AnswerTag> answers = new List<AnswerTag>();
            
            //Determine if answers should be reordered.
            //Based on the element that holds the next level of answers.
            bool? ShouldReOrder = ShouldReOrderAnswers(questionInfo);

            var reorderProductTreeNodesParams = new OrderProductTreeNodesParams();

            // Iteration is deferred, and a null or unrecognised TreeNodeAnswers object produces no
            // answers at all.
            foreach (WeltaRia.Data.TreeNode child in GetTreeNodeChildren(questionInfo.TreeNodeAnswers))
            {
                if (child is WeltaRia.Data.NormalTreeNode)
                {
                    var child2 = (WeltaRia.Data.NormalTreeNode)child;
                    Debug.Assert(child2 != null);
                    var nodeId = child.ID;
                    var productCategoryBrand = child.BrandID;

                    // In brand-ordering mode every normal child is recorded, keyed by the parent
                    // node's ID. This happens before the brand check below, so a brand node
                    // skipped by that check still gets an entry, but it later finds no matching
                    // answer and drops out of the ordered result.
                    if (ShouldReOrder.HasValue && ShouldReOrder.Value && questionInfo.TreeNode != null)
                    {
                        reorderProductTreeNodesParams.ProductNodeInfos.Add(new ProductNodeInfo
                        {
                            BrandId = productCategoryBrand,
                            BrandBackendName = GetBrandBackendnameById(ConfiguratorConfig.Brands, productCategoryBrand),
                            RetailProductCategoryId = questionInfo.TreeNode.ID,
                            DisplayName = child2.DisplayName
                        });
                    }

                    var productTreeImage = new TreeNodeInTree
                    {
                        DisplayName = child2.DisplayName,
                        ImageBasePath = DataAccessDictionary.All[productCategoryBrand].ConfiguratorImagesPath
                    };

                    // if brand product category, set image path to the brand logo path...
                    if (child.NodeType == TreeNodeType.ConUnitNode)
                    {
                        //Skip if current user's selected brand is limited and the product category is not the same brand.
                        if (CannotChangeBrand && productCategoryBrand != ConfigurationBrandID)
                        {
                            continue;
                        }

                        var brand = ConfiguratorConfig.Brands.Find(productCategoryBrand);
                        // A brand missing from the configured brand list leaves the relative image
                        // path null instead of failing.
                        productTreeImage.ImageRelativePath = brand == null ? null : brand.ProductTreeImageLocation;
                    }
                    else
                    {
                        productTreeImage.ImageRelativePath = child2.ImageRelativePath;
                    }

                    switch (child.NodeType)
                    {
                        case TreeNodeType.ConUnitNode:
                            productTreeImage.Type = ProductTreeImageType.BrandImage;
                            break;
                        case TreeNodeType.PartNode:
                            productTreeImage.Type = ProductTreeImageType.ModelPart;
                            break;
                        case TreeNodeType.ProductSeriesCategory:
                            productTreeImage.Type = ProductTreeImageType.GlobalProductSeries;

                            // A series category node must carry GpsSeriesFamilyNodeData in its
                            // Tag, otherwise this cast throws InvalidCastException.
                            var tag = (GpsSeriesFamilyNodeData)child2.Tag;

                            // The series family ID replaces the node ID as the key for the
                            // marketing-text lookup below.
                            nodeId = tag.SeriesFamilyID;

                            // Series-family ordering entries are collected only in the false
                            // (CustomCategory) mode, keyed by brand and series family rather than
                            // by parent category.
                            if (ShouldReOrder.HasValue && !ShouldReOrder.Value)
                            {
                                reorderProductTreeNodesParams.ProductNodeInfos.Add(new ProductNodeInfo
                                                                                       {
                                                                                           BrandId =
                                                                                               productCategoryBrand,
                                                                                           BrandBackendName =
                                                                                               GetBrandBackendnameById(
                                                                                                   ConfiguratorConfig.Brands,
                                                                                                   productCategoryBrand),
                                                                                           SeriesFamilyId =
                                                                                               tag.SeriesFamilyID,
                                                                                           SeriesFamilyBackendName =
                                                                                               tag.SeriesFamilyBackendName,
                                                                                           DisplayName =
                                                                                               child2.DisplayName
                                                                                       });
                            }

                            break;
                        default:
                            productTreeImage.Type = ProductTreeImageType.ModelPart;
                            break;
                    }

                    var answer = new AnswerTag
                    {
                        AnswerText = child.DisplayName,
                        TreeNode = child,
                        ProductTreeImageKind = productTreeImage.Type,
                        IntID = (child.NodeType == TreeNodeType.ConUnitNode ||
                                 child.NodeType == TreeNodeType.ProductSeriesCategory)
                            ? (int?) productCategoryBrand
                            : null,
                        BrandID = child.BrandID,
                        ProductTreeImage = productTreeImage
                    };

                    // The tooltip text is appended to any AdditionalInfo already on the new tag.
                    answer.AdditionalInfo += child.AnswerInfoLink.InfoLinkToolTipMessage;

                    // Marketing text is loaded through the data access of the child's own brand,
                    // using nodeId, which for series categories is the series family ID.
                    answer.OriginalMarketingText =
                        DataAccessDictionary.All[child2.BrandID].LoadMarketingTextForNode(nodeId,
                                                                                          child.GetInTreeType());

                    child.AnswerInfoLink.CopyTo(productTreeImage);

                    answers.Add(answer);
                }
            }

            // The answer list may be replaced by a reordered list that holds only the answers
            // matched by the ordering entries.
            answers = ReOrderAnswerTagsIfRequired(DataAccessDictionary, answers, reorderProductTreeNodesParams);

            return answers;
        }

        /// <summary>
        /// Looks up a brand's backend name by ID and returns string.Empty when no brand in the list
        /// has that ID.
        /// </summary>
        private static string GetBrandBackendnameById(BrandList brands, int brandId)
        {
            var brand = brands.FirstOrDefault(brand1 => brand1.BrandID == brandId);
            return brand == null ? string.Empty : brand.BackendName;
        }

        /// <summary>
        /// Asks the library behind the data access stored under key 0 to define an order for the
        /// collected entries. The answers are returned unchanged when there are no entries, that
        /// data access is missing or null, the library is null, or the library reports the result
        /// as not ordered.
        /// </summary>
        private static List<AnswerTag> ReOrderAnswerTagsIfRequired(MultiBrandDataAccess dataAccessDictionary, List<AnswerTag> answerTags,
            OrderProductTreeNodesParams reorderProductTreeNodesParams)
        {
            if (reorderProductTreeNodesParams != null && reorderProductTreeNodesParams.ProductNodeInfos.Any())
            {
                IAppDataAccess dataAccess;
                if (!dataAccessDictionary.All.TryGetValue(0, out dataAccess))
                {
                    return answerTags;
                }

                if (dataAccess == null)
                {
                    return answerTags;
                }
                // The library is cast directly to MIREVELLibrary, so a library of another type
                // throws InvalidCastException here.
                var pkLibrary = (MIREVELLibrary)dataAccess.GetLibrary();
                if (pkLibrary != null)
                {
                    // The returned parameters replace the local ones, and their ProductNodeInfos
                    // carry the Order values used for sorting.
                    reorderProductTreeNodesParams =pkLibrary.DefineOrderOfProductTreeNodes(reorderProductTreeNodesParams);

                    if(reorderProductTreeNodesParams.IsOrdered)
                        answerTags = ReOrderAnswerTagsBasedOnPKOrdering(answerTags, reorderProductTreeNodesParams.ProductNodeInfos);
                }
            }

            return answerTags;
        }

        /// <summary>
        /// Builds a new list by walking the entries in ascending Order and adding the first answer
        /// that matches each one. Answers that no entry matches are left out. For example, entries
        /// brand 5 with Order 2 and brand 3 with Order 1 give the brand 3 answer first, then the
        /// brand 5 answer.
        /// </summary>
        private static List<AnswerTag> ReOrderAnswerTagsBasedOnPKOrdering(List<AnswerTag> unorderedAnswers, List<ProductNodeInfo> orderDefinedByPK)
        {
            var orderedAnswers = new List<AnswerTag>();

            foreach (var productNodeInfo in orderDefinedByPK.OrderBy(o => o.Order).ToList())
            {
                // Entries with a retail product category came from brand-level ordering and match
                // on the tree node's brand only.
                if (productNodeInfo.RetailProductCategoryId != null)
                {
                    var unorderedProductTreeNode =
                        unorderedAnswers.FirstOrDefault(
                            answer => answer.TreeNode.BrandID == productNodeInfo.BrandId);

                    if (unorderedProductTreeNode != null)
                    {
                        orderedAnswers.Add(unorderedProductTreeNode);
                    }
                }
                else
                {
                    // Series-family entries match on both series family and brand. The casts
                    // assume that each answer tested before a match is a NormalTreeNode with a
                    // GpsSeriesFamilyNodeData tag, otherwise an InvalidCastException is thrown.
                    var unorderedProductTreeNode =
                        unorderedAnswers.FirstOrDefault(
                            answer =>
                            ((GpsSeriesFamilyNodeData)((NormalTreeNode)answer.TreeNode).Tag).SeriesFamilyID ==
                            productNodeInfo.SeriesFamilyId && answer.BrandID == productNodeInfo.BrandId);

                    if (unorderedProductTreeNode != null)
                    {
                        orderedAnswers.Add(unorderedProductTreeNode);
                    }
                }
            }
            
            return orderedAnswers;
        }

        /// <summary>
        /// Returns a three-state result: null means no reordering, true means order by brand, and
        /// false means order series families.
        /// </summary>
        private static bool? ShouldReOrderAnswers(QuestionInformation questionInfo)
        {
            if (questionInfo.TreeNode == null)
            {
                return null;
            }

            if (questionInfo.TreeNode.NodeType == TreeNodeType.CategoryFolderNode)
            {
                return true;
            }

            if (questionInfo.TreeNode.NodeType == TreeNodeType.CustomCategory)
            {
                return false;
            }

            return null;
        }

        /// <summary>
        /// Returns a sequence of TreeNodes where the passed object had all children as TreeNodes.
        /// Otherwise null will be returned.
        /// </summary>
        /// <param name="TreeNodeAnswers"></param>
        /// <returns></returns>
        public static IEnumerable<TreeNode> GetTreeNodeChildren(object TreeNodeAnswers)
        {
            if (TreeNodeAnswers != null)
            { 
                if (TreeNodeAnswers is TreeNodeList)
                {
                    foreach (TreeNode LoopNode in (List<TreeNode>)(TreeNodeList)TreeNodeAnswers)
                    {
                        yield return LoopNode;
                    }
                }
                else if (TreeNodeAnswers is ArrayList)
                {
                    // Each ArrayList element is cast to TreeNode while it is enumerated, so a
                    // non-TreeNode element throws InvalidCastException only when the caller
                    // reaches it.
                    foreach (TreeNode LoopNode in (ArrayList)TreeNodeAnswers)
                    {
                        yield return LoopNode;
                    }
                }
            }
        }

        /// <summary>
        /// Adds the measurement-type question only when tip-to-tip is enabled in config, visible on
        /// the group, and the group is not aligned with mulls. In every other case it resets the
        /// group's TipToTipType to None, which changes what AddWindowGroupTipToTipDimensions does
        /// if that runs afterwards.
        /// </summary>
        private static void AddWindowGroupTipToTipMeasurementType(QuestionSectionInformation WindowGroupSubheader, ParadigmPlusAppConfig ConfiguratorConfig, AWindowGroup WindowGroup)
        {
            if (ConfiguratorConfig.TipToTip && WindowGroup.TipToTipVisible && !WindowGroup.HasAlignedWithMulls(false))
            {
                QuestionInformation WindowGroupMeasurementType = new QuestionInformation();
                WindowGroupMeasurementType.BrandID = WindowGroup.DataAccess.CurrentBrandID;
                WindowGroupMeasurementType.QuestionClass = QuestionClass.WindowGroupTipToTipMeasurementEntryType;
                WindowGroupMeasurementType.IsLocked = false;
                WindowGroupMeasurementType.QuestionText = Strings.MeasurementType;
                WindowGroupMeasurementType.AnswerText = ConfiguratorConfig.TipToTipTypesWrapper.GetName(WindowGroup.TipToTipType);
                WindowGroupMeasurementType.UniqueIdentifier = WINDOW_GROUP_TIP_TO_TIP_ID;
                // The StopType marks this question as flagged by the configurator.
                WindowGroupMeasurementType.StopType = StopTypeEnum.ConfiguratorFlagged;
                WindowGroupSubheader.AddSubQuestion(WindowGroupMeasurementType);
            }
            else
            {
                WindowGroup.TipToTipType = TipToTipTypes.None;
            }
        }

        private static void AddWindowGroupSizingQuestion(QuestionSectionInformation WindowGroupSubheader, ParadigmPlusAppConfig ConfiguratorConfig, AWindowGroup WindowGroup)
        {
            QuestionInformation WindowGroupSizing = new QuestionInformation();
            WindowGroupSizing.BrandID = WindowGroup.DataAccess.CurrentBrandID;
            // A configured sizing question name takes precedence, and the default resource string
            // is used when the name is null or empty.
            WindowGroupSizing.QuestionText = !string.IsNullOrEmpty(ConfiguratorConfig.SizingQuestionName) ? ConfiguratorConfig.SizingQuestionName : Strings.Sizing;
            // Grow-size groups show the configured grow-as-needed label and other groups show the
            // keep-size label, and each falls back to its resource string when the configured
            // label is empty.
            WindowGroupSizing.AnswerText = WindowGroup.GrowSize ? !string.IsNullOrEmpty(ConfiguratorConfig.SizingGrowAsNeededAnswerName) ? ConfiguratorConfig.SizingGrowAsNeededAnswerName : Strings.GrowAsNeeded : !string.IsNullOrEmpty(ConfiguratorConfig.SizingKeepSizeAnswerName) ? ConfiguratorConfig.SizingKeepSizeAnswerName : Strings.KeepSize;
            WindowGroupSizing.QuestionClass = QuestionClass.WindowGroupSizing;
            WindowGroupSizing.UniqueIdentifier = WINDOW_GROUP_KEEP_GROW_ID;
            WindowGroupSubheader.AddSubQuestion(WindowGroupSizing);
        }

        /// <summary>
        /// Adds one dimension question, but only when all of the dimension's answers agree. When
        /// GetDimensionAnswerString reports through the ref flag that they differ, nothing is
        /// added. The question's ID comes from the shared UsedDimensionIDs table, and its
        /// preference flags come from a lookup by display name.
        /// </summary>
        private static void AddWindowGroupDimension(Dimension Dimension, QuestionClass QuestionClass, QuestionSectionInformation WindowGroupSubheader, ParadigmPlusAppConfig ConfiguratorConfig, AWindowGroup WindowGroup, NumericDisplayParameters NumericDisplayParameters, System.Collections.Hashtable UsedDimensionIDs, IDictionary<string, clsPreferences> DimensionPreferences)
        {
            bool DimAnswersDiffer = false;

            string anstext = GetDimensionAnswerString(Dimension, Strings.AnswersDiffer, false, ref DimAnswersDiffer, NumericDisplayParameters);

            if (!DimAnswersDiffer)
            {
                QuestionInformation WindowGroupDimension = new QuestionInformation();
                string questionTextAndDimensionDisplayName = Dimension.DisplayName;
                WindowGroupDimension.QuestionText = questionTextAndDimensionDisplayName;

                WindowGroupDimension.BrandID = WindowGroup.DataAccess.CurrentBrandID;
                WindowGroupDimension.AnswerText = anstext;
                // The alternate display value is requested from the library object only when
                // alternate values are enabled, otherwise the override text is empty.
                WindowGroupDimension.AnswerOverrideDisplayText = ConfiguratorConfig.AlternateValuesEnabled ? WindowGroup.LibraryObject.GetWindowGroupDimensionAttributeValue(anstext, WindowGroup, Dimension) : string.Empty;
                WindowGroupDimension.QuestionClass = QuestionClass;
                WindowGroupDimension.Dimension = Dimension;
                // The question is locked for any of the five listed tip-to-tip measurement types,
                // or when the dimension itself is locked.
                WindowGroupDimension.IsLocked = ((WindowGroup.TipToTipType == TipToTipTypes.FrameToRO) ||
                                                 (WindowGroup.TipToTipType == TipToTipTypes.ROToFrame) ||
                                                 (WindowGroup.TipToTipType == TipToTipTypes.FrameNTipToRO) ||
                                                 (WindowGroup.TipToTipType == TipToTipTypes.ROToFrameNT) ||
                                                 (WindowGroup.TipToTipType == TipToTipTypes.Per40984) ||
                                                 Dimension.Locked);

                // The first question using a dimension ID keeps it as its identifier, and a later
                // question with the same ID gets a generated one instead. Both IDs are recorded,
                // because Hashtable.Add throws ArgumentException for a key that is already
                // present.
                if (!UsedDimensionIDs.ContainsKey(Dimension.DimensionID))
                {
                    WindowGroupDimension.UniqueIdentifier = Dimension.DimensionID;
                    UsedDimensionIDs.Add(Dimension.DimensionID, null);
                }
                else if (NeedToGenerateUniqueGuidFromSource(WindowGroup.WebContext))
                {
                    // Source is one of the specified sources.
                    WindowGroupDimension.UniqueIdentifier = CreateNewGuidFromSource(Dimension.DimensionID, UsedDimensionIDs);
                    UsedDimensionIDs.Add(WindowGroupDimension.UniqueIdentifier, null);
                }

                clsPreferences preference;
                // Preference keys are matched on the trimmed, upper-cased display name, so " Width
                // " looks up "WIDTH".
                if (DimensionPreferences.TryGetValue(questionTextAndDimensionDisplayName.Trim().ToUpper(), out preference))
                {
                    var matchesPreference = Dimension.MatchesPreference(preference);
                    // A null match result leaves both MatchesPreference and DoesNotMatchPreference
                    // unset, and only a definite true or false sets one of them.
                    if (matchesPreference.HasValue)
                    {
                        if (matchesPreference.Value)
                        {
                            WindowGroupDimension.MatchesPreference = true;
                        }
                        else
                        {
                            WindowGroupDimension.DoesNotMatchPreference = true;
                        }
                    }
                }

                WindowGroupDimension.StopType = Dimension.StopType;
                WindowGroupSubheader.AddSubQuestion(WindowGroupDimension);
            }
        }

        /// <summary>
        /// Returns true for every context, so a duplicate dimension ID is always given a generated
        /// identifier.
        /// </summary>
        private static bool NeedToGenerateUniqueGuidFromSource(WebConfiguratorContext context)
        {
            // The logic was overly tortured and unreadable, and based on the current set of handled Sources, we should always be returning true.
            // Still leaving the context variable in case we decide to implement some logic to decide in the future.
            return true;
        }

        /// <summary>
        /// Builds tip-to-tip versions of the group's visible Dimension-type dimensions. Each clone
        /// gets a tip-to-tip ID, empty answers and a display name prefixed with the type's name.
        /// The group then computes the clones' values from the originals, and each clone is added
        /// as a dimension question.
        /// </summary>
        private static void AddWindowGroupTipToTipDimension(TipToTipTypes TipToTipType, bool DisplayOnly, QuestionSectionInformation WindowGroupSubheader, ParadigmPlusAppConfig ConfiguratorConfig, AWindowGroup WindowGroup, NumericDisplayParameters NumericDisplayParameters, System.Collections.Hashtable UsedDimensionIDs, IDictionary<string, clsPreferences> DimensionPreferences, Dictionary<int, Guid> WindowGroupTipToTipDimensionIDs)
        {
            DimensionList TempDimensions = new DimensionList();
            foreach (Dimension LoopDimension in WindowGroup.Dimensions)
            {
                if (LoopDimension.Visible && (LoopDimension.QuestionType == QuestionTypes.Dimension))
                    TempDimensions.Add(LoopDimension);
            }

            DimensionList BaseDimensions = new DimensionList();
            int VisibleDimensionIndex = 0;
            foreach (Dimension LoopDimension in TempDimensions)
            {
                Dimension CloneDimension = (Dimension)LoopDimension.Clone();
                // The index counts visible dimensions only, so the first visible dimension uses
                // index 0 even when hidden dimensions come before it in the list.
                CloneDimension.DimensionID = GetMyDimensionID(VisibleDimensionIndex, WindowGroupTipToTipDimensionIDs);
                CloneDimension.QuestionType = QuestionTypes.Dimension;
                CloneDimension.Answers.Clear();
                // The display name becomes the type name, a space and the original name, for
                // example "<type name> Width".
                CloneDimension.DisplayName = ConfiguratorConfig.TipToTipTypesWrapper.GetName(TipToTipType) + " " + CloneDimension.DisplayName;
                // Display-only clones take a new Guid in place of the tip-to-tip ID and are
                // locked, so they are shown but cannot be edited.
                if (DisplayOnly)
                {
                    CloneDimension.DimensionID = new Guid();
                    CloneDimension.Locked = true;
                }
                BaseDimensions.Add(CloneDimension);
                VisibleDimensionIndex++;
            }
            // Both the visible originals and the clones, whose answers were cleared above, are
            // passed to the group, which receives the tip-to-tip type to compute.
            WindowGroup.GetTipToTipFromFrame(TempDimensions, BaseDimensions, TipToTipType);
            foreach (Dimension LoopDimension in BaseDimensions)
            {
                // Display-only clones get the modified tip-to-tip question class so they can be
                // told apart from the editable set.
                AddWindowGroupDimension(LoopDimension, DisplayOnly ? QuestionClass.WindowGroupModifiedTipToTipDimension : QuestionClass.WindowGroupTipToTipDimension, WindowGroupSubheader, ConfiguratorConfig, WindowGroup, NumericDisplayParameters, UsedDimensionIDs, DimensionPreferences);
            }
        }

        /// <summary>
        /// Adds up to two tip-to-tip dimension sets. The first is the group's current type,
        /// editable, when the type is not None, is visible and the group is not aligned with mulls.
        /// The second is a display-only FrameToRO set when configuration asks to always show RO
        /// dimensions, and it is skipped if the current type is already FrameToRO so that set never
        /// appears twice.
        /// </summary>
        private static void AddWindowGroupTipToTipDimensions(QuestionSectionInformation WindowGroupSubheader, ParadigmPlusAppConfig ConfiguratorConfig, AWindowGroup WindowGroup, NumericDisplayParameters NumericDisplayParameters, System.Collections.Hashtable UsedDimensionIDs, IDictionary<string, clsPreferences> DimensionPreferences, Dictionary<int, Guid> WindowGroupTipToTipDimensionIDs)
        {
            if (WindowGroup.TipToTipType != TipToTipTypes.None && WindowGroup.TipToTipVisible && !WindowGroup.HasAlignedWithMulls(false))
            {
                AddWindowGroupTipToTipDimension(WindowGroup.TipToTipType, false, WindowGroupSubheader, ConfiguratorConfig, WindowGroup, NumericDisplayParameters, UsedDimensionIDs, DimensionPreferences, WindowGroupTipToTipDimensionIDs);
            }
            if (WindowGroup.TipToTipType != TipToTipTypes.FrameToRO && ConfiguratorConfig.AlwaysShowRODimensions)
            {
                AddWindowGroupTipToTipDimension(TipToTipTypes.FrameToRO, true, WindowGroupSubheader, ConfiguratorConfig, WindowGroup, NumericDisplayParameters, UsedDimensionIDs, DimensionPreferences, WindowGroupTipToTipDimensionIDs);
            }
        }

        /// <summary>
        /// Fills the section in this order: the measurement type (when moved up), the
        /// interrogator's dimensions with the sizing question slotted in by order, the tip-to-tip
        /// dimensions, then the measurement type (when not moved up). Calling the measurement-type
        /// method first can reset TipToTipType to None before the tip-to-tip dimensions are built.
        /// </summary>
        private static void AddWindowGroupDimensions(QuestionSectionInformation WindowGroupSubheader, ParadigmPlusAppConfig ConfiguratorConfig, AWindowGroup WindowGroup, Interrogator2D InterrogatorDimensions, NumericDisplayParameters NumericDisplayParameters, System.Collections.Hashtable UsedDimensionIDs, IDictionary<string, clsPreferences> DimensionPreferences, Dictionary<int, Guid> WindowGroupTipToTipDimensionIDs)
        {
            if (ConfiguratorConfig.MeasurementTypeMovedUp)
            {
                AddWindowGroupTipToTipMeasurementType(WindowGroupSubheader, ConfiguratorConfig, WindowGroup);
            }

            var isSizingDimensionsVisible = WindowGroup.KeepGrowVisible;
            var isSizingQuestionAdded = false;
            // Starting at int.MaxValue means no dimension order can exceed it, so the sizing
            // question is never slotted in when it is not visible.
            int sizingOrder = int.MaxValue;

            if (isSizingDimensionsVisible)
            {
                sizingOrder = WindowGroup.LibraryObject.GetSizingDimensionOrder(WindowGroup);
            }

            int dimensionOrder;
            foreach (Dimension Dimension in InterrogatorDimensions.MakeDimensions(WindowGroup))
            {
                dimensionOrder = Dimension.Order;

                // The sizing question goes just before the first dimension whose Order exceeds
                // sizingOrder, and invisible dimensions count too. For example, with sizingOrder 2
                // and dimension orders 1 and 3, the questions come out as dimension 1, sizing,
                // dimension 3.
                if (isSizingDimensionsVisible && isSizingQuestionAdded == false && sizingOrder < dimensionOrder)
                {
                    AddWindowGroupSizingQuestion(WindowGroupSubheader, ConfiguratorConfig, WindowGroup);
                    isSizingQuestionAdded = true;
                }

                if (Dimension.Visible)
                {
                    AddWindowGroupDimension(Dimension, QuestionClass.WindowGroupDimension, WindowGroupSubheader, ConfiguratorConfig, WindowGroup, NumericDisplayParameters, UsedDimensionIDs, DimensionPreferences);
                }
            }

            AddWindowGroupTipToTipDimensions(WindowGroupSubheader, ConfiguratorConfig, WindowGroup, NumericDisplayParameters, UsedDimensionIDs, DimensionPreferences, WindowGroupTipToTipDimensionIDs);
            if (ConfiguratorConfig.MeasurementTypeMovedUp == false)
            {
                AddWindowGroupTipToTipMeasurementType(WindowGroupSubheader, ConfiguratorConfig, WindowGroup);
            }

            // If no dimension order exceeded sizingOrder, the sizing question is appended last,
            // after the tip-to-tip and measurement-type questions.
            if (isSizingDimensionsVisible && isSizingQuestionAdded == false)
            {
                AddWindowGroupSizingQuestion(WindowGroupSubheader, ConfiguratorConfig, WindowGroup);
            }
        }

        /// <summary>
        /// Returns false for the listed question classes and true for every other class, including
        /// any class added to the enum later.
        /// </summary>
        public static bool QuestionClassSupportsUpdateDrawing(QuestionClass classToCheck)
        {
            return !(classToCheck == QuestionClass.ApplyLineDefaults ||
                     classToCheck == QuestionClass.Brand ||
                     classToCheck == QuestionClass.CenterStacked ||
                     classToCheck == QuestionClass.IsSpecialOrder ||
                     classToCheck == QuestionClass.IsSpecialOrderNotes ||
                     classToCheck == QuestionClass.LayoutQuestion ||
                     classToCheck == QuestionClass.MyFavorite ||
                     classToCheck == QuestionClass.NomenclatureOrBrands ||
                     classToCheck == QuestionClass.NonemclatureBrandFilter ||
                     classToCheck == QuestionClass.None ||
                     classToCheck == QuestionClass.PartTreeNode ||
                     classToCheck == QuestionClass.ProductMatches ||
                     classToCheck == QuestionClass.RoomComment ||
                     classToCheck == QuestionClass.StackingType);
        }
        
        /// <summary>
        /// Chooses the unit IDs a question applies to, checking the question's wrapping index
        /// first, then its windowset, then its source mulls, then its source window GUIDs. Whenever
        /// no narrower set is found the result is an empty list, never null, and an empty list
        /// stands for all windows.
        /// </summary>
        public static List<Guid> GetUnitIDsForQuestionInformation(QuestionInformation question, AWindowGroup windowGroup, List<Guid> selectedHorizontalMullIDs, List<Guid> selectedVerticalMullIDs, int selectedWindowsCount)
        {
            List<Guid> unitIDs = null;
            if (question != null)
            {
                if (question.WrappingIndex != null)
                {
                    // A negative wrapping index falls back to the first wrapping, so
                    // mullWindowGroups must not be empty.
                    if (question.WrappingIndex >= 0)
                        unitIDs = GetWindowsForWrapping(windowGroup.mullWindowGroups[(int)question.WrappingIndex]);
                    else
                        unitIDs = GetWindowsForWrapping(windowGroup.mullWindowGroups[0]);
                }
                else if (question.Windowset != null)
                {
                    // With only one windowset in the group, the windowset already covers every
                    // unit, so unitIDs stays null and becomes the empty all-windows list.
                    if (windowGroup.WindowSets.Count > 1)
                        unitIDs = GetWindowIDsForWindowset(question.Windowset);
                }
                else if (question.SourceMulls != null)
                {
                    if (question.SourceMulls.Count > 0)
                    {
                        // Only the first mull's orientation picks the selected list to compare
                        // against. If, say, three vertical mulls are selected and the question has
                        // two, the two mull IDs are returned. If the counts are equal, the empty
                        // all-units list is used instead.
                        if (((question.SourceMulls[0].MullOrientation == MullOrientations.Horizontal) ? selectedHorizontalMullIDs : selectedVerticalMullIDs).Count != question.SourceMulls.Count)
                        {
                            // define unitIDs, otherwise we'll try to select ALL units, see below
                            unitIDs = new List<Guid>();

                            foreach (Mull mull in question.SourceMulls)
                            {
                                unitIDs.Add(mull.MullID);
                            }
                        }
                    }
                }
                // I don't think this is ever used... but just in case, ensure that not ALL are selected...
                else if (question.SourceWindowGuids != null && question.SourceWindowGuids.Count > 0 && question.SourceWindowGuids.Count != selectedWindowsCount)
                {
                    // The question's own list is returned as is, so changes the caller makes to
                    // the result also change question.SourceWindowGuids.
                    unitIDs = question.SourceWindowGuids;
                }
            }

            if (unitIDs == null)
                // pass an empty list, which will trigger an update on all windows (not just what is selected)
                unitIDs = new List<Guid>();

            return unitIDs;
        }

        /// <summary>
        /// Collects the IDs of a wrapping's windows and of their subunits that are shown
        /// separately, in walk order.
        /// </summary>
        private static List<Guid> GetWindowsForWrapping(AMullWindowGroup wrapping)
        {
            var parentIDs = new List<Guid>();
            foreach (AWindow window in EnumerateThroughUnits(wrapping.Windows, allSubUnits: false))
                parentIDs.Add(window.ID);

            return parentIDs;
        }

        /// <summary>
        /// Collects the IDs of a windowset's subunits and windows, including subunits shown
        /// separately, in walk order.
        /// </summary>
        public static List<Guid> GetWindowIDsForWindowset(AWindowset oWS)
        {
            var parentIDs = new List<Guid>();
            foreach (AWindow window in EnumerateThroughUnits(oWS, allSubUnits: false))
                parentIDs.Add(window.ID);

            return parentIDs;
        }

        // Searching: Parent loops (eg, window group, windowset, wrapping) call parent orig.
        private static IEnumerable<AWindow> EnumerateThroughUnits(AWindowGroup wg, bool allSubUnits)
        {
            // begin wg orig
            foreach (AWindowset ws in wg.WindowSets)
            {
                foreach (AWindow w in EnumerateThroughUnits(ws, allSubUnits))
                {
                    yield return w;
                }
            }
            // end wg orig
        }

        /// <summary>
        /// Yields the windowset's own subunits before its windows, so those subunits come ahead of
        /// any window in the walk.
        /// </summary>
        private static IEnumerable<AWindow> EnumerateThroughUnits(AWindowset ws, bool allSubUnits)
        {
            // begin ws orig
            foreach (var w in EnumerateThroughSubUnits(ws.SubUnits, allSubUnits))
            {
                yield return w;
            }
            // end ws orig
            // begin wrapping orig
            foreach (var w in EnumerateThroughUnits(ws.Windows, allSubUnits))
            {
                yield return w;
            }
            // end wrapping orig
        }

        /// <summary>
        /// Yields each window before its subunits, depth first. A parent therefore always comes
        /// before its subunits, which the reverse pass in GetSelectableUnits relies on.
        /// </summary>
        private static IEnumerable<AWindow> EnumerateThroughUnits(WindowList windows, bool allSubUnits)
        {
            // begin wrapping orig
            foreach (AWindow item in windows)
            {
                AWindow nextWindow = item;
                yield return nextWindow;

                // nextWindow/Window orig
                foreach (var w in EnumerateThroughSubUnits(nextWindow.SubUnits, allSubUnits))
                {
                    yield return w;
                }
            }
            // end wrapping orig
        }

        /// <summary>
        /// When allSubUnits is false, only subunits shown separately are yielded, but the recursion
        /// goes into every subunit. A hidden subunit's shown children are therefore still yielded.
        /// A null list yields nothing.
        /// </summary>
        private static IEnumerable<AWindow> EnumerateThroughSubUnits(SubUnitList subUnits, bool allSubUnits)
        {
            if (subUnits != null) // only exists for window
            {
                // begin window orig
                foreach (AWindow subunit in subUnits)
                {
                    if (allSubUnits || subunit.SubUnitShownSeparate)
                        yield return subunit;

                    foreach (var w in EnumerateThroughSubUnits(subunit.SubUnits, allSubUnits))
                    {
                        yield return w;
                    }
                }
                // end window orig
            }
        }

        /// <summary>
        /// Yields the group's own mulls, then each windowset's mulls unless WSMullsInWindowGroup is
        /// set, in which case only the group list is walked.
        /// </summary>
        private static IEnumerable<Mull> EnumerateThroughMulls(AWindowGroup wg)
        {
            // begin window group orig
            foreach (Mull mull in wg.mulls)
            {
                yield return mull;
            }

            if (!wg.WSMullsInWindowGroup)
            {
                // begin windowset orig
                foreach (AWindowset ws in wg.WindowSets)
                {
                    foreach (Mull mull in ws.mulls)
                    {
                        yield return mull;
                    }
                }
                // end windowset
            }
            // end window group orig
        }

        /// <summary>
        /// Returns unit IDs first and mull IDs after them, both in walk order, with subunits
        /// included only when shown separately.
        /// </summary>
        public static List<Guid> GetUnitAndMullIDs(AWindowGroup WG)
        {
            var unitAndMullIDs = new List<Guid>();

            foreach (AWindow window in EnumerateThroughUnits(WG, allSubUnits: false)) // false -> don't go to subunits
                unitAndMullIDs.Add(window.ID);

            foreach (Mull mull in EnumerateThroughMulls(WG))
                unitAndMullIDs.Add(mull.MullID);

            return unitAndMullIDs;
        }

        /// <summary>
        /// Builds one selectable entry per walked window, then one per mull. Unlabeled items get
        /// numbered default labels when indicators are requested. When SelectedUnits is non-null,
        /// each entry also gets IsSelected and IsFullySelected flags, where a window counts as
        /// fully selected only if it and all of its separately shown subunits are fully selected.
        /// </summary>
        public static List<SelectableUnitInformation> GetSelectableUnits(AWindowGroup WG, List<Guid> SelectedUnits, bool ComputeVisualIndicators)
        {
            var selectableUnits = new List<SelectableUnitInformation>();

            int unlabeledWindowIndex = 0;
            int unlabeledHorizontalMullIndex = 0;
            int unlabeledVerticalMullIndex = 0;
            string visualIndicatorString = null;
            bool isVisualIndicatorUnlabeled = false;
            // When visual indicators are not computed, this stays null and every entry is built
            // with a null indicator.
            VisualIndicator visualIndicator = null;

            bool mustCheckSubunits = SelectedUnits != null;
            // The window-to-entry map exists only when selection flags are needed, and it is used
            // to look up subunit entries during the reverse pass.
            Dictionary<AWindow, SelectableUnitInformation> windowToSelectableUnit = mustCheckSubunits ? new Dictionary<AWindow, SelectableUnitInformation>() : null;

            foreach (AWindow window in EnumerateThroughUnits(WG, allSubUnits: false)) // don't go past subunits
            {
                if (ComputeVisualIndicators)
                {
                    visualIndicatorString = window.VisualIndicator;
                    isVisualIndicatorUnlabeled = string.IsNullOrEmpty(visualIndicatorString);
                    if (isVisualIndicatorUnlabeled)
                    {
                        // Only unlabeled windows advance the counter. Windows labelled "A", "" and
                        // "" become A, then default label 1, then default label 2.
                        unlabeledWindowIndex++;
                        visualIndicatorString = string.Format(Resources.Strings.DefaultVisualIndicatorWindow, unlabeledWindowIndex.ToString());
                    }
                    visualIndicator = new VisualIndicator(visualIndicatorString, isVisualIndicatorUnlabeled);
                }

                // initially isSelected and isFullySelected are the same; isSelected is not accounting
                //   for  subunits.  After the subunit pass we need to adjust isFullySelected for
                //   windows with shown subunits.  If we're not checking selections, they're both false.
                var selectableUnit = new SelectableUnitInformation(window, visualIndicator);

                if (mustCheckSubunits)
                {
                    windowToSelectableUnit[window] = selectableUnit;
                }

                selectableUnits.Add(selectableUnit);
            }

            if (mustCheckSubunits)
            {
                // Walk in reverse order.  By the time we've reached a parent, any of its shown subunits
                // will have already been processed, so we'll be able to determine if all of those are
                // selected... that's needed for parent windows to be "fully selected".
                for (int eachSelectableUnit = selectableUnits.Count - 1; eachSelectableUnit >= 0; --eachSelectableUnit)
                {
                    SelectableUnitInformation selectableUnit = selectableUnits[eachSelectableUnit];
                    AWindow window = selectableUnit.Window;

                    bool isSelected = SelectedUnits.Contains(selectableUnit.ID);
                    bool isFullySelected = isSelected;

                    if (isSelected && window.SubUnits != null)
                    {
                        foreach (AWindow subunit in window.SubUnits)
                        {
                            // Every shown subunit must have been walked, or the dictionary lookup
                            // throws KeyNotFoundException. Only direct subunits are checked, since
                            // their own IsFullySelected already covers deeper levels.
                            if (subunit.SubUnitShownSeparate && !windowToSelectableUnit[subunit].IsFullySelected)
                            {
                                isFullySelected = false;
                                break;
                            }
                        }
                    }

                    selectableUnit.IsSelected = isSelected;
                    selectableUnit.IsFullySelected = isFullySelected;
                }
            }

            foreach (Mull mull in EnumerateThroughMulls(WG))
            {
                if (ComputeVisualIndicators)
                {
                    visualIndicatorString = mull.VisualIndicator;
                    isVisualIndicatorUnlabeled = string.IsNullOrEmpty(visualIndicatorString);
                    if (isVisualIndicatorUnlabeled)
                    {
                        int unlabeledIndex;
                        string defaultVisualIndicator;
                        // Horizontal and vertical mulls are numbered separately, so an unlabeled
                        // horizontal and an unlabeled vertical mull can each get default label 1.
                        if (mull.MullOrientation == MullOrientations.Horizontal)
                        {
                            unlabeledHorizontalMullIndex++;
                            unlabeledIndex = unlabeledHorizontalMullIndex;
                            defaultVisualIndicator = Resources.Strings.DefaultVisualIndicatorHorizontalMull;
                        }
                        else
                        {
                            unlabeledVerticalMullIndex++;
                            unlabeledIndex = unlabeledVerticalMullIndex;
                            defaultVisualIndicator = Resources.Strings.DefaultVisualIndicatorVerticalMull;
                        }

                        visualIndicatorString = string.Format(defaultVisualIndicator, unlabeledIndex);
                    }

                    visualIndicator = new VisualIndicator(visualIndicatorString, isVisualIndicatorUnlabeled);
                }

                var selectableUnit = new SelectableUnitInformation(mull, visualIndicator);
                if (mustCheckSubunits)
                {
                    // A mull has no subunits, so it is fully selected exactly when it is selected.
                    selectableUnit.IsSelected = selectableUnit.IsFullySelected = SelectedUnits.Contains(mull.MullID);
                }

                selectableUnits.Add(selectableUnit);
            }

            return selectableUnits;
        }
    }
    #endregion
}
