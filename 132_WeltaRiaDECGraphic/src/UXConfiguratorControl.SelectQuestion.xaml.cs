/*
 * Rebuilds the configurator's answer area whenever a question is chosen, or clears it when the
 * chosen question is null. SelectQuestion first stops background work started for the previous
 * question and resets the shared UI. It then picks one of several entry modes: parts selection,
 * free text, product-tree answers, favorites filtering, an ordinary answer list, or a
 * width-by-height size grid. The fields m_oImageLoadingBackgroundWorker, m_recommendations,
 * m_oAnswerPredictionParamsForSelectedQuestion and the window group snapshot carry state between
 * calls and the background workers. After that it adjusts the drawing and tabs layout, starts
 * answer predictions, records the selection through SetSelectedQuestion, and for vent groups runs
 * a modal connection-point dialog loop.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using WpfControls = System.Windows.Controls;
using Wpf = System.Windows.Media;
using Paradigm = WeltaRia.UI;
using ParaData = WeltaRia.Data;
using System.ComponentModel;
using WinFormsControls = System.Windows.Forms.Control;
using PP = WeltaRia.DECGraphic;
using PC = ZALDETIA.PartsConfigurator;
using WeltaRia.BusinessLogic;
using WeltaRia.UI;
using System.Windows.Controls;
using TenTec.Windows.iGridLib;
using System.Linq.Expressions;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for UXConfiguratorControl.xaml
    /// </summary>



    public partial class UXConfiguratorControl : System.Windows.Controls.UserControl, IUnitIsCompleteDisplayHost
    {
        private void SelectQuestion(QuestionControlWPF QuestionInformation, bool SetFocusToAnswerSection, QuestionSelectedScrollBehavior ScrollBehavior)
        {
            //Step 1) reset the UI
            //Step 2) Put in the new data from the selected question
            //Step 3) Finally, deselect the current question and update the Selected question

            WeltaRia.BusinessLogic.QuestionInformation qiData = null;

            // A null control stands for "no question selected"; qiData stays null, and every later
            // use of the question is guarded by the null checks further down.
            if (QuestionInformation != null)
                qiData = QuestionInformation.QuestionInfo;

            // Both values are filled by ShowDimensionGridForSelectedQuestion. They are read only
            // in the size-question branch further down, where g chooses which dimension list to
            // use and eg supplies the grid layout and the enter-by-look dimension name.
            AnswerGridDimensionTypes g;
            AnswerGrid eg;

            // The dimension grid's visibility is decided here, before the reset below. The call is
            // made even when QuestionInformation is null.
            bool SizeQuestion = ShowDimensionGridForSelectedQuestion(QuestionInformation, out g, out eg);

            if (SizeQuestion)
                gridDimensionAnswers.Visibility = System.Windows.Visibility.Visible;
            else
                gridDimensionAnswers.Visibility = System.Windows.Visibility.Collapsed;

            // This flag is set only for standard-size dimension questions. Such a question is then
            // kept out of the wrap-panel answer list and the image loader, and its recommendations
            // are applied near the end through SetAnswersForStandardSizeRecommendations.
            bool UseSSEnterByLooksTable = false;

            // qiData is non-null only when QuestionInformation is non-null, so reading
            // QuestionInformation.QuestionInfo inside this block cannot hit a null control.
            if (qiData != null && qiData.Dimension != null && qiData.Dimension.MeasurementKind == MeasurementTypes.StandardSizes)
            {
                // The collection is stored in the field so that the later
                // SetAnswersForStandardSizeRecommendations call can use the same instance. The
                // answers control's Dispatcher is passed into the helper along with the windowset.
                m_recommendations = ConfigurationHelper.GetStandardSizeRecommendationCollection(QuestionInformation.QuestionInfo.Windowset, StandardSizeRecommendationAnswers.Dispatcher);

                UseSSEnterByLooksTable = true;
            }

            //Step 1
            if (m_oImageLoadingBackgroundWorker != null && m_oImageLoadingBackgroundWorker.IsBusy)
                m_oImageLoadingBackgroundWorker.CancelAsync();

            // Predictions and size recommendations started for the previous question are stopped
            // here, before its answer controls are removed by ResetUI.
            AbortAnswerPredictions();

            AbortSizeRecommendations();

            //put the render control back into it's default viewable images view before removing all the answer controls
            //that might be parents or children of that ImageItem's UIImageContainer
            if (m_oAnswerShowingPreview != null) { RedrawDefaultRenderControl(null, null); }

            // The previous question is deselected before the UI reset. SelectedQuestion itself is
            // reassigned only later, by SetSelectedQuestion or in parts mode.
            if (this.SelectedQuestion != null)
                this.SelectedQuestion.Selected = false;

            // ShowAnswersSection is called with false only when the answer entry border is not
            // already visible.
            if (brdAnswerEntry.Visibility != Visibility.Visible)
                ShowAnswersSection(false);

            ResetUI();

            // Passing an empty list clears any min/max messages left over from the previous
            // question. This is done only while the messages control is showing.
            if (ctrlMinMaxPreviewMsgs.Visibility == Visibility.Visible)
                ctrlMinMaxPreviewMsgs.RefreshMessages(new System.Collections.ArrayList());

            // The focus, mouse-down and auto-complete state belongs to the old answer controls. It
            // is dropped so that keyboard and mouse handling does not act on controls that are
            // being discarded.
            this.m_oCurrentlyFocusedImage = null;
            this.m_oMouseDownImage = null;
            this.CurrentAnswerAutoCompleteString = null; //so the auto-complete text box starts fresh
            this.LastAnswerAutoCompleteDate = DateTime.MinValue;
            // This list collects every answer control built for the question. Its Count later
            // decides whether images are loaded, where focus goes and whether predictions start.
            List<BaseAnswerControlWPF> lstAnswerControls = new List<BaseAnswerControlWPF>();

            DimensionList dimForPreview = null;

            // The unit-complete display is hidden for every selection, including a null one.
            if (UnitIsCompleteDisplayControl != null)
            {
                UnitIsCompleteDisplayControl.Visibility = Visibility.Collapsed;
            }

            gridAnswersHeader.Visibility = Visibility.Visible;

            // Hide the drawing section toggle button initially
            butShowOrCollapseDrawing.Visibility = Visibility.Hidden;

            // Make sure the drawing section toggle button starts off unchecked
            butShowOrCollapseDrawing.IsChecked = false;

            // Reset the answers scroll viewer to never let the wrap panel scroll horizontally
            scrollWrapPanel.HorizontalScrollBarVisibility = WpfControls.ScrollBarVisibility.Disabled;

            if (!(QuestionInformation == null))
            {
                // Choosing a question while the bill of materials is shown leaves that view. The
                // right side and top info come back, Finish is disabled, and the state returns to
                // whatever PreviousConfiguratorState holds.
                if (CurrentConfiguratorState == WeltaRia.BusinessLogic.CurrentConfiguratorState.BillOfMaterials)
                {
                    gridRightSideDisplay.Visibility = Visibility.Visible;
                    this.PartsSelectionControl.Visibility = Visibility.Collapsed;
                    brdTopInfo.Visibility = Visibility.Visible;
                    this.butFinish.IsEnabled = false;
                    this.CurrentConfiguratorState = this.PreviousConfiguratorState;
                }

                // Parts-mode questions return right here. They skip the answer building, the
                // drawing updates, SetSelectedQuestion and the vent-group handling, so
                // SelectedQuestion is assigned directly instead.
                if (QuestionUsesSelectPartMode(QuestionInformation))
                {
                    QuestionInformation.UpdateAnswerText(this.Configuration.ConfiguratorAppConfig.PartsAnswerImageDisplayName, string.Empty);
                    QuestionInformation.Selected = true;
                    this.SelectedQuestion = QuestionInformation;
                    SetInSelectPartMode();
                    return;
                }

                //Step 2
                //put the old image item in the stack panel or re-populate it with that question's selected answer images
                QuestionInformation.CopyImagesToStackPanel(this.stackPanelSelectedAnswerImages, this.QuestionIcon_MouseLeftButtonDown, QuestionImageAboveAnswerStyle);
                // The stack panel is shown only when it has children and its first child is
                // visible. With an empty panel, or a hidden first image, it collapses.
                this.stackPanelSelectedAnswerImages.Visibility = (this.stackPanelSelectedAnswerImages.Children.Count > 0 && this.stackPanelSelectedAnswerImages.Children[0].Visibility == Visibility.Visible) ? Visibility.Visible : Visibility.Collapsed;

                // Each ancestor header is expanded in turn, walking ParentSection links upward
                // until one returns null, so the selected question is never hidden inside a
                // collapsed section.
                QuestionHeaderControlWPF oParentSection = QuestionInformation.ParentSection;

                do
                {
                    //expand any collapsed sections
                    oParentSection.IsActuallyExpanded = true;

                    oParentSection = oParentSection.ParentSection;
                } while (oParentSection != null);

                QuestionInformation.Selected = true;

                tbAnswersHeader.Text = QuestionInformation.QuestionInfo.QuestionText;

                // The brand ID is used below in three places: to test for a nomenclature brand, to
                // set up the size grid, and as the second item passed to the image-loading worker.
                int nBrandIDForQuestion = QuestionInformation.QuestionInfo.BrandID;

                bool bIsNomenclatureBrand = ConfigurationSessionHelper.IsNomenclatureBrand(this.Configuration, nBrandIDForQuestion);

                // Nomenclature brands always show the unanswered answer. For other brands the app
                // config setting decides.
                bool bDisplayUnanswerdAnswer = this.Configuration.ConfiguratorAppConfig.DisplayUnansweredAnswer | bIsNomenclatureBrand;

                // SetEnableDrawingPreview is called only for non-nomenclature brands. For a
                // nomenclature brand, EnableDrawingPreview keeps whatever value the question info
                // already holds, and the preview hint and drawing-preview prediction below use
                // that value.
                if (!bIsNomenclatureBrand)
                {
                    //let the question figure out the config value of showing drawing or not now we now the question is not nomenclature and we got the Configuration.
                    QuestionInformation.QuestionInfo.SetEnableDrawingPreview(this.Configuration.ConfiguratorAppConfig);
                }

                if (QuestionInformation.QuestionInfo.EnableDrawingPreview)
                {
                    tbPreviewInfo.Visibility = Visibility.Visible;
                }
                else
                {
                    tbPreviewInfo.Visibility = Visibility.Collapsed;
                }

                this.scrollWrapPanel.ScrollToTop();

                this.butDiffers.Visibility = QuestionInformation.QuestionInfo.DisplayAnswersDiffer ? Visibility.Visible : Visibility.Collapsed;

                // The locked flag is passed to the answer-entry border for every question mode.
                // The text-entry and list branches also read IsLocked themselves, to disable
                // fields or move focus.
                brdAnswerEntry.IsQuestionLocked = QuestionInformation.QuestionInfo.IsLocked;

                // Text-entry questions use the text box and its two buttons instead of the wrap
                // panel of answer controls.
                if (QuestionInformation.QuestionInfo.EnteredViaTextBox)
                {
                    gridTextEntry.Visibility = Visibility.Visible;

                    bool bGrilleQuestion = (QuestionInformation.QuestionInfo.QuestionClass == BusinessLogic.QuestionClass.LegacyGrille);

                    string sAcceptButtonText;

                    string sAcceptButtonToolTip;

                    string sRestoreAnswerButtonText;

                    string sRestoreAnswerButtonToolTip;

                    // Legacy grille questions reuse the same two buttons, but as Browse and Remove
                    // instead of Accept and Restore. Their text box is disabled further down, so
                    // the buttons are the only way to change the answer.
                    if (bGrilleQuestion)
                    {
                        sAcceptButtonText = PP.DecGraphicResources.Strings.TextEntryBrowseButtonText;
                        sAcceptButtonToolTip = PP.DecGraphicResources.Strings.TextEntryBrowseButtonToolTip;
                        sRestoreAnswerButtonText = PP.DecGraphicResources.Strings.TextEntryRemoveButtonText;
                        sRestoreAnswerButtonToolTip = PP.DecGraphicResources.Strings.TextEntryRemoveButtonToolTip;
                    }
                    else
                    {
                        sAcceptButtonText = PP.DecGraphicResources.Strings.TextEntryAcceptButtonText;
                        sAcceptButtonToolTip = PP.DecGraphicResources.Strings.TextEntryAcceptButtonToolTip;
                        sRestoreAnswerButtonText = PP.DecGraphicResources.Strings.TextEntryRestoreButtonText;
                        sRestoreAnswerButtonToolTip = PP.DecGraphicResources.Strings.TextEntryRestoreButtonToolTip;
                    }

                    this.butAcceptTextEntry.Content = sAcceptButtonText;

                    this.butAcceptTextEntry.ToolTip = sAcceptButtonToolTip;

                    this.butRestoreTextEntry.Content = sRestoreAnswerButtonText;

                    this.butRestoreTextEntry.ToolTip = sRestoreAnswerButtonToolTip;

                    wrapPanelItems.Visibility = Visibility.Collapsed;

                    brdHitEnter.Visibility = Visibility.Collapsed;

                    // Masking comes from the underlying Question. When there is none, masking is
                    // turned off; the masking character is then left as it was.
                    if (QuestionInformation.QuestionInfo.Question != null)
                    {
                        this.txtTextEntry.ObscureAnswer = QuestionInformation.QuestionInfo.Question.ObscureAnswer;
                        this.txtTextEntry.ObscureAnswerCharacter = QuestionInformation.QuestionInfo.Question.ObscureAnswerCharacter;
                    }
                    else
                    {
                        this.txtTextEntry.ObscureAnswer = false;
                    }

                    // When several units have different answers, the AnswersDiffer text is shown
                    // as the answer. It is swapped for an empty box so that it is never edited or
                    // accepted as a real value.
                    this.txtTextEntry.ClearText = (QuestionInformation.QuestionInfo.AnswerText == PP.DecGraphicResources.Strings.AnswersDiffer) ? string.Empty : QuestionInformation.QuestionInfo.AnswerText;

                    // Only room comments are limited, and only by a positive configured length.
                    // For example, CommentRoomFieldLength 200 gives MaxLength 200, while 0, or any
                    // other question class, leaves int.MaxValue.
                    int nMaxLength = int.MaxValue;

                    if ((QuestionInformation.QuestionInfo.QuestionClass == BusinessLogic.QuestionClass.RoomComment)
                        && (this.Configuration.ConfiguratorAppConfig.CommentRoomFieldLength > 0))
                    {
                        nMaxLength = this.Configuration.ConfiguratorAppConfig.CommentRoomFieldLength;
                    }

                    this.txtTextEntry.MaxLength = nMaxLength;

                    bool bFieldEnabled = !QuestionInformation.QuestionInfo.IsLocked;

                    // A locked question disables all three controls. A grille question that is not
                    // locked keeps its buttons enabled but its text box disabled.
                    this.txtTextEntry.IsEnabled = bFieldEnabled && !bGrilleQuestion;

                    this.butAcceptTextEntry.IsEnabled = bFieldEnabled;

                    this.butRestoreTextEntry.IsEnabled = bFieldEnabled;

                    // Focus moves to the text box only when the caller asked for it and the field
                    // is editable.
                    if (SetFocusToAnswerSection && bFieldEnabled)
                        this.SetFocusToTextEntryField();
                }
                else
                {
                    // This holds the control to preselect and focus. Each answer-building branch
                    // below may set it, and the first control to match keeps the selection.
                    BaseAnswerControlWPF answerControlToSelect = null;

                    //this is a group with more than 1 window set
                    bool bMultiWindowSetGroup = this.WindowGroup != null && this.WindowGroup.WindowSets.Count > 1;

                    // In the product section of a change workflow for a group with several
                    // windowsets, the product tree is built once here, when
                    // ChangeWorkflowProductTree is still null, and the question is re-matched
                    // against the rebuilt section. Group brand-and-style questions are left out.
                    if ((QuestionInformation.ParentSection == this.ProductSelectionSection) && this.ProductSelectionIsForChangeWorkflow && this.ChangeWorkflowProductTree == null && QuestionInformation.QuestionInfo.QuestionClass != WeltaRia.BusinessLogic.QuestionClass.GroupBrandAndStyle && bMultiWindowSetGroup)
                    {
                        //need to find the top window set in the group
                        int nTokenID = 0;
                        // The token comes from the first windowset in group order that has a
                        // positive TokenID. If no windowset has one, 0 is passed.
                        foreach (AWindowset oWS in this.WindowGroup.WindowSets)
                        {
                            if (oWS.TokenID > 0)
                            {
                                nTokenID = oWS.TokenID;
                                break;
                            }
                        }

                        // ChangingUnit is true only while the product tree is computed. The
                        // finally block clears it even if one of these calls throws.
                        this.WindowGroup.ChangingUnit = true;

                        try
                        {
                            // Mulled core-change groups build the tree from the mulling sites'
                            // inclusion filters. Other groups build it from the windowset below
                            // the selected one, or from the full tree when the selected one is at
                            // the bottom.
                            if (this.WindowGroup.MullingWorkflow == MullingWorkflows.MulledWithCoreChangeWorkflow)
                            {
                                MullingSiteList mullingSites =
                                                BusinessLogicStacking.GetMullingSitesForChangeWorkflow(WindowGroup, this._selectedWindowset);

                                var lowerProductTree = ItemBusinessLogic.GetProductTreeFromInclusionFilters(this._selectedWindowset.DataAccess,
                                                                                                                mullingSites.GetInclusionFilters(), false, nTokenID, null);

                                this.ChangeWorkflowProductTree = ProductTreeInfo.CreateForReplacingSideBySideMulledWindowset(lowerProductTree,
                                                                                                        null /*no unit production state*/,  _selectedWindowset, mullingSites);
                            }
                            else
                            {
                                // The loop counts the windowsets before the selected one, matched
                                // by ID. For example, if the selected windowset is third in the
                                // list, the index is 2 and WindowSets[1] becomes the lower
                                // windowset. If it is first, the index is 0 and the
                                // bottom-windowset case applies.
                                int selectedWindowsetIndex = 0;

                                foreach (AWindowset currentWindowset in this.WindowGroup.WindowSets)
                                {
                                    if (currentWindowset.ID == this._selectedWindowset.ID)
                                        break;

                                    selectedWindowsetIndex++;
                                }

                                if (selectedWindowsetIndex > 0)
                                {
                                    AWindowset lowerWindowset = null;

                                    lowerWindowset = this.WindowGroup.WindowSets[selectedWindowsetIndex - 1];

                                    var lowerProductTree = ItemBusinessLogic.GetProductTreeInitializeFromLowerWSID(this.WindowGroup.DataAccess, lowerWindowset.WSID, false, nTokenID);

                                    this.ChangeWorkflowProductTree = ProductTreeInfo.CreateForReplacingUpperWindowset(lowerProductTree,
                                                                                                            null /*no unit production state*/, _selectedWindowset, lowerWindowset);
                                }
                                else
                                {
                                    // With nothing below the selected windowset, the tree comes
                                    // from the configuration token instead of from a lower
                                    // windowset.
                                    var productTree = ItemBusinessLogic.GetProductTree(this.Configuration.Token, false, true, false, null, false, false);

                                    this.ChangeWorkflowProductTree = ProductTreeInfo.CreateForReplacingBottomWindowset(productTree,
                                                                                                            null /*no unit production state*/, this._selectedWindowset);
                                }
                            }
                        }
                        finally
                        {
                            this.WindowGroup.ChangingUnit = false;
                        }

                        // The current question info is kept before the section is refreshed. The
                        // refreshed section's controls are then searched for the one that stands
                        // for the same question.
                        WeltaRia.BusinessLogic.QuestionInformation localBackupQuestion = QuestionInformation.QuestionInfo;

                        RefreshProductSelectionSection(this.ChangeWorkflowProductTree, false);

                        QuestionControlWPF firstQuestionControl = null;

                        bool bFound = false;

                        // Matching rules, in order: when the original has a Question, match on
                        // QuestionID. When it has neither a Question nor a TreeNode, the first
                        // control matches. Otherwise, compare the brand ID and node ID of the
                        // original tree node against the new control's node, then each sibling of
                        // the original against the new node, then against the new node's siblings.
                        foreach (QuestionControlWPF tempQuestionControlWPF in ProductSelectionSection.GetQuestionControls())
                        {
                            if (firstQuestionControl == null)
                            {
                                firstQuestionControl = tempQuestionControlWPF;
                            }

                            if (localBackupQuestion.Question != null)
                            {
                                if (tempQuestionControlWPF.QuestionInfo.Question?.QuestionID == localBackupQuestion.Question.QuestionID)
                                {
                                    QuestionInformation = tempQuestionControlWPF;
                                    bFound = true;
                                    break;
                                }
                            }
                            else if (localBackupQuestion.TreeNode == null)
                            {
                                QuestionInformation = tempQuestionControlWPF;
                                bFound = true;
                                break;
                            }
                            else if (tempQuestionControlWPF.QuestionInfo.TreeNode != null)
                            {
                                // Both tree nodes are cast with as to NormalTreeNode, and brand ID
                                // plus node ID together identify a node. For example, two nodes
                                // with ID 12 but different brands do not match.
                                var orgQuestionTN = localBackupQuestion.TreeNode as ParaData.NormalTreeNode;

                                var subQuestionTN = tempQuestionControlWPF.QuestionInfo.TreeNode as ParaData.NormalTreeNode;

                                if (orgQuestionTN.BrandID == subQuestionTN.BrandID && orgQuestionTN.ID == subQuestionTN.ID)
                                {
                                    QuestionInformation = tempQuestionControlWPF;
                                    bFound = true;
                                    break;
                                }
                                else if (orgQuestionTN.Siblings != null)
                                {
                                    foreach (ParaData.NormalTreeNode orgSiblingTN in orgQuestionTN.Siblings)
                                    {
                                        if (orgSiblingTN.BrandID == subQuestionTN.BrandID && orgSiblingTN.ID == subQuestionTN.ID)
                                        {
                                            QuestionInformation = tempQuestionControlWPF;
                                            bFound = true;
                                            break;
                                        }
                                        else if (subQuestionTN.Siblings != null)
                                        {
                                            foreach (ParaData.NormalTreeNode subCSiblingTN in subQuestionTN.Siblings)
                                            {
                                                if (orgSiblingTN.BrandID == subCSiblingTN.BrandID && orgSiblingTN.ID == subCSiblingTN.ID)
                                                {
                                                    QuestionInformation = tempQuestionControlWPF;
                                                    bFound = true;
                                                    break;
                                                }
                                            }
                                        }
                                    }
                                }

                                // The sibling loops only leave their own loop when they find a
                                // match. This check ends the scan over the question controls once
                                // any level has found one.
                                if (bFound)
                                    break;
                            }
                        }

                        // When nothing matches, the first control of the refreshed section becomes
                        // the selected question.
                        if (!bFound)
                            QuestionInformation = firstQuestionControl;

                        QuestionInformation.Selected = true;
                    }
                    else if (NomenclatureSection != null && QuestionInformation.ParentSection == NomenclatureSection && ChangeWorkflowProductTree != null)
                    {
                        this.ChangeWorkflowProductTree = null;
                        this.CurrentProductTree = this.FullProductTree;
                    }

                    if (BusinessLogicReconstruction.IsProductTreeQuestion(QuestionInformation.QuestionInfo.QuestionClass))
                    {
                        // The helper fills lstAnswerControls and may set answerControlToSelect
                        // through ref. The parts answers added below do not replace a selection it
                        // has already made.
                        AddTreeNodesWindowSetsQuickCodes(QuestionInformation, ref answerControlToSelect, lstAnswerControls);

                        // Parts tree nodes are added as extra answers only outside a
                        // subconfigurator context.
                        if ((QuestionInformation.QuestionInfo.PartsTreeNodeAnswers != null) && (this.SubconfiguratorContextInformation == null))
                        {
                            foreach (ParaData.NormalTreeNode parts_node in QuestionInformation.QuestionInfo.PartsTreeNodeAnswers)
                            {
                                int nSourceBrandId = parts_node.BrandID;

                                BusinessLogic.TreeNodeInTree product_tree_image_data = new BusinessLogic.TreeNodeInTree();

                                product_tree_image_data.DisplayName = parts_node.DisplayName;

                                // The image base path is built from the brand whose BrandID
                                // matches the node. String.Replace swaps every "Images\" in
                                // PartsImagesPath for that brand's BackendName followed by
                                // CENTERPOINT_IMAGES_FOLDER. If no brand matches, ImageBasePath is
                                // not set.
                                foreach (ZALDETIA.CommonLibrary.Brands.Brand b in this.Configuration.Brands)
                                    if (b.BrandID == nSourceBrandId)
                                    {
                                        product_tree_image_data.ImageBasePath = this.Configuration.PartsImagesPath.Replace("Images\\",
                                                                                    b.BackendName + CENTERPOINT_IMAGES_FOLDER);
                                        break;
                                    }
                                product_tree_image_data.ImageRelativePath = parts_node.ImageRelativePath;

                                product_tree_image_data.Type = ParaData.ProductTreeImageType.PartTreeNode;

                                AnswerControlWPF oAnswerCtrlWPF = CreateAnswerControl(QuestionInformation, false);

                                BusinessLogic.AnswerTag oProductTreeAnswer = new BusinessLogic.AnswerTag();

                                oProductTreeAnswer.AnswerText = parts_node.DisplayName;

                                // The node's Tag is cast directly to PC.PartTreeNode, and its
                                // ToolTip becomes the answer's additional info.
                                var oTreeNode = (PC.PartTreeNode)parts_node.Tag;

                                oProductTreeAnswer.AdditionalInfo = oTreeNode.ToolTip;

                                oProductTreeAnswer.TreeNode = parts_node;

                                oProductTreeAnswer.ProductTreeImageKind = product_tree_image_data.Type;

                                // Parts answers have no IntID, and hover is turned off for them.
                                // Their BrandID is taken from the tree node itself.
                                oProductTreeAnswer.IntID = null;

                                oProductTreeAnswer.BrandID = oProductTreeAnswer.TreeNode.BrandID;

                                oProductTreeAnswer.ProductTreeImage = product_tree_image_data;

                                oProductTreeAnswer.CanDisplayHover = false;

                                oAnswerCtrlWPF.AnswerTag = oProductTreeAnswer;

                                oAnswerCtrlWPF.SetOverallSize(this.Configuration.ConfiguratorAppConfig.ProductTreeImageSize, false);

                                //if there is already a selected answer, do NOT use this auto select mechanism
                                if (answerControlToSelect == null)
                                {
                                    // Only the first parts answer that matches the question's
                                    // current answer is selected, and only when no earlier control
                                    // was already chosen.
                                    if (BusinessLogicQandA.ProductTreeQuestionAnswerMatches(QuestionInformation.QuestionInfo, oProductTreeAnswer) == true)
                                    {
                                        oAnswerCtrlWPF.Selected = true;
                                        answerControlToSelect = oAnswerCtrlWPF;
                                    }
                                }

                                lstAnswerControls.Add(oAnswerCtrlWPF);
                            }
                        }
                    }
                    else if (QuestionInformation.QuestionInfo.QuestionClass == BusinessLogic.QuestionClass.FilterFavorite)
                    {
                        if (this.Configuration.CenterpointApplicationObject != null)
                        {
                            ZALDETIA.CommonLibrary.Favorites currentWindowSetFavorites = null;

                            // The user's favorites are fetched once and kept in m_MyFavorite. Each
                            // selection after that only filters the cached set for the current
                            // configuration.
                            if (this.m_MyFavorite == null)
                                this.m_MyFavorite = this.Configuration.CenterpointApplicationObject.DataAccess.GetAllUserFavorites(this.Configuration.CenterpointApplicationObject.User.UserID,
                                                                                                                                false /*do not include duplicates*/,
                                                                                                                                true /*get data one layer below*/);
                            currentWindowSetFavorites = ConfigurationSessionHelper.FilteringMyFavorites(this.m_MyFavorite, this.Configuration);

                            // The filter control is added only when at least one favorite survives
                            // the filtering. Otherwise this question shows no answer controls.
                            if (currentWindowSetFavorites != null && (currentWindowSetFavorites.Count > 0))
                            {
                                FilterMyFavoriteUserControl filter = new FilterMyFavoriteUserControl();
                                filter.SetStyles(CurrentStyles);
                                filter.InitializedFiteringControl(currentWindowSetFavorites, this.Configuration.CenterpointApplicationObject.AppConfig.SystemNameClientSingular);
                                lstAnswerControls.Add(filter);
                            }
                        }
                    }
                    else if (SizeQuestion == false && UseSSEnterByLooksTable == false)
                    {
                        scrollWrapPanel.HorizontalScrollBarVisibility = WpfControls.ScrollBarVisibility.Disabled;
                        scrollWrapPanel.VerticalScrollBarVisibility = WpfControls.ScrollBarVisibility.Auto;

                        BusinessLogic.AnswerTag txt_ctrl_answer;

                        // GetAnswersForQuestion also returns, through txt_ctrl_answer, the answer
                        // tag matching the current answer. The reference comparison inside the
                        // loop selects the control holding that exact instance.
                        foreach (WeltaRia.BusinessLogic.AnswerTag answer in BusinessLogicQandA.GetAnswersForQuestion(
                            QuestionInformation.QuestionInfo, out txt_ctrl_answer, bDisplayUnanswerdAnswer, this.NumericDisplayParameters, this.WindowGroup, bIsNomenclatureBrand, this.Configuration.AllDataAccess))
                        {
                            AnswerControlWPF oCurrent = CreateAnswerControl(QuestionInformation);
                            oCurrent.SetOverallSize(this.Configuration.ConfiguratorAppConfig.AnswerImageSize, false);
                            oCurrent.AnswerTag = answer;

                            if (answer == txt_ctrl_answer)
                            {
                                oCurrent.Selected = true;
                                answerControlToSelect = oCurrent;
                            }

                            // Brand-filter answers get a result count. When publish versions are
                            // shown and the answer's brand is in AllDataAccess, a version line is
                            // added above the price text. For example, version 3 gives the Version
                            // resource text, then "3", a line break, and the old price text. A
                            // version of 0 or less adds nothing.
                            if (QuestionInformation.QuestionInfo.QuestionClass == WeltaRia.BusinessLogic.QuestionClass.NonemclatureBrandFilter)
                            {
                                this.SetNomenclatureBrandResultCount(QuestionInformation.QuestionInfo, oCurrent);

                                if (this.Configuration.CenterpointAppConfig.ShowPublishVersion)
                                    if (oCurrent.AnswerTag.BrandID.HasValue && answer.BrandID.HasValue)
                                        if (this.Configuration.AllDataAccess.All.ContainsKey(answer.BrandID.Value))
                                        {
                                            int iPublishVersion = this.Configuration.AllDataAccess.All[answer.BrandID.Value].GetPublishVersion();

                                            if (iPublishVersion > 0)
                                            {
                                                string oTempPriceText = oCurrent.AnswerPriceText;
                                                oCurrent.AnswerPriceText = PP.DecGraphicResources.Strings.Version + iPublishVersion.ToString() + "\r\n" + oTempPriceText;
                                            }
                                        }
                                
                            }
                            else if (bIsNomenclatureBrand)
                            {
                                //returns 0 if question is not a nomenclature question.
                                //returns count of product for a specific answer, if question is a nomenclature question.
                                if (answer.Answer != null)
                                    if (QuestionInformation.QuestionInfo.Question != null)
                                    {
                                        if (answer.Answer.Visible)
                                        {
                                            bool bHasError;
                                            string strCustomAnswerText;
                                            SetNomenclatureResultCount(QuestionInformation.QuestionInfo, answer, this.GetNomenclatureWindowGroup(), this._nomenclatureBrandIDFilterAnswer, this.Configuration.AllDataAccess, NomenclatureRoles.SearchOrAccessories, out bHasError, out strCustomAnswerText);
                                            if (bHasError)
                                                oCurrent.IsEnabled = false;
                                            if (strCustomAnswerText != null)
                                                oCurrent.AnswerPriceText = strCustomAnswerText;
                                        }
                                        else
                                        {
                                            // Hidden nomenclature answers stay in the list, but
                                            // disabled and labelled with the zero-matches text.
                                            oCurrent.IsEnabled = false;
                                            oCurrent.AnswerPriceText = PP.DecGraphicResources.Strings.ZeroMatches;
                                        }
                                    }
                            }

                            lstAnswerControls.Add(oCurrent);
                        }
                    }
                    else if (SizeQuestion == true)
                    {
                        //set the answers scroll viewer to always allow horizontal scrolling
                        scrollWrapPanel.HorizontalScrollBarVisibility = WpfControls.ScrollBarVisibility.Auto;

                        //show the drawing section toggle button for size questions
                        butShowOrCollapseDrawing.Visibility = Visibility.Visible;

                        DimensionList dimensions = null;
                        // Only the QuestionWindow and QuestionWindowset grid types supply
                        // dimensions. QuestionWindow uses the first target window. Any other value
                        // leaves dimensions null, and no grid is built.
                        switch (g)
                        {
                            case AnswerGridDimensionTypes.QuestionWindow:
                                dimensions = QuestionInformation.QuestionInfo.TargetWindows[0].Dimensions;
                                break;
                            case AnswerGridDimensionTypes.QuestionWindowset:
                                dimensions = QuestionInformation.QuestionInfo.Windowset.Dimensions;
                                break;
                        }

                        if (dimensions != null)
                        {
                            // The enter-by-look dimension is set up before BuildCallSizeGrid
                            // creates the grid's answer controls.
                            SetupStandardSizeGridEnterByLookDimensionsDimension(QuestionInformation, eg.EnterByLookDimensionsDimensionName, nBrandIDForQuestion);

                            lstAnswerControls.AddRange(this.BuildCallSizeGrid(QuestionInformation, eg));

                            // Guid.Empty means "no current answer". The loop stops early once both
                            // the width ID and the height ID are found.
                            Guid currentWidthDimAnswer = Guid.Empty;
                            Guid currentHeightDimAnswer = Guid.Empty;

                            foreach (Dimension dim in dimensions)
                            {
                                if (dim.MeasurementKind == MeasurementTypes.Width)
                                {
                                    if (dim.CurrentAnswer != null)
                                        currentWidthDimAnswer = dim.CurrentAnswer.ID;
                                }
                                else if (dim.MeasurementKind == MeasurementTypes.Height)
                                {
                                    if (dim.CurrentAnswer != null)
                                        currentHeightDimAnswer = dim.CurrentAnswer.ID;
                                }

                                if (currentWidthDimAnswer != Guid.Empty && currentHeightDimAnswer != Guid.Empty)
                                    break;
                            }

                            // The first call-size control whose width and height answer IDs both
                            // equal the current ones is selected. If a dimension has no current
                            // answer, its ID stays Guid.Empty and is compared as such.
                            foreach (BaseAnswerControlWPF current in lstAnswerControls)
                            {
                                if (current.AnswerTag.CallSizeAnswer.WidthAnswer.ID == currentWidthDimAnswer && current.AnswerTag.CallSizeAnswer.HeightAnswer.ID == currentHeightDimAnswer)
                                {
                                    current.Selected = true;
                                    answerControlToSelect = current;
                                    break;
                                }
                            }
                        }
                    }

                    // Only list-style answers go into the wrap panel. The grid header and scroll
                    // bars are hidden, and AfterAddedToUI is called only after each control has
                    // been added.
                    if (SizeQuestion == false && UseSSEnterByLooksTable == false)
                    {
                        GridAnswerScroll.Visibility = Visibility.Hidden;
                        grdHeaderDefinitions.Visibility = Visibility.Hidden;
                        GridWidthHeaderScrollBar.Visibility = System.Windows.Visibility.Hidden;
                        GridHeightHeaderScrollBar.Visibility = System.Windows.Visibility.Hidden;

                        foreach (BaseAnswerControlWPF current in lstAnswerControls)
                        {
                            wrapPanelItems.Children.Add(current);
                            current.AfterAddedToUI(ComputedSizeInformation);
                        }

                        //Step 3
                        scrollWrapPanel.Visibility = Visibility.Visible;
                        wrapPanelItems.Visibility = Visibility.Visible;
                        gridDimensionAnswers.Visibility = Visibility.Hidden;
                    }

                    gridTextEntry.Visibility = Visibility.Collapsed;
                    brdHitEnter.Visibility = Visibility.Hidden;

                    // Answer images load in the background only for wrap-panel answers. Size grids
                    // and standard-size tables never start the worker.
                    if (lstAnswerControls.Count > 0 && SizeQuestion == false && UseSSEnterByLooksTable == false)
                    {
                        bool bCreateBackgroundWorker = false;
                        // A worker that is still busy is not reused. Its DoWork handler is
                        // detached and a new cancellable worker replaces it in the field, so any
                        // cancellation requested at the start of this method applies to the old
                        // worker only.
                        if (m_oImageLoadingBackgroundWorker == null)
                        {
                            //we have yet to create this thread before, so create it now
                            bCreateBackgroundWorker = true;
                        }
                        else if (m_oImageLoadingBackgroundWorker.IsBusy == true)
                        {
                            //doing dispose on BackgroundWorker is no longer part of our pattern but just do this just in case.
                            m_oImageLoadingBackgroundWorker.DoWork -= new DoWorkEventHandler(m_oBackgroundWorker_DoWork);

                            //the other thread is still busy running, so create a new one
                            bCreateBackgroundWorker = true;
                        }

                        if (bCreateBackgroundWorker == true)
                        {
                            m_oImageLoadingBackgroundWorker = new BackgroundWorker();
                            m_oImageLoadingBackgroundWorker.WorkerSupportsCancellation = true;
                            m_oImageLoadingBackgroundWorker.DoWork += new DoWorkEventHandler(m_oBackgroundWorker_DoWork);
                        }

                        //determine what the current culture and ui culture is so it can be passed to the background thread
                        ZALDETIA.CommonLibrary.ThreadCultureParameters oCultureParameters = new ZALDETIA.CommonLibrary.ThreadCultureParameters();
                        oCultureParameters.ThreadCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
                        oCultureParameters.ThreadUICulture = System.Threading.Thread.CurrentThread.CurrentUICulture;

                        //begin work on the background worker, since each question might have so many answers we
                        //need to do something to keep the answer images from taking so long to display
                        m_oImageLoadingBackgroundWorker.RunWorkerAsync(
                            new object[]{lstAnswerControls,
							nBrandIDForQuestion,
							oCultureParameters,
                            this.Configuration.ProdNodeImageOverlayRepository});
                    }

                    // Focus is set only when requested and when controls exist. A locked question
                    // sends it to Next. A size grid focuses only its matched cell. Other lists
                    // focus the selected control, or the first one when none is selected.
                    if (SetFocusToAnswerSection && lstAnswerControls.Count > 0)
                    {
                        if (QuestionInformation.QuestionInfo.IsLocked)
                            butNext.Focus();
                        else
                        {
                            if (SizeQuestion)
                            {
                                if (answerControlToSelect != null)
                                {
                                    this.SetFocusToAnswerBeforeRendered(answerControlToSelect);
                                }
                            }
                            else
                            {
                                this.SetFocusToAnswerBeforeRendered(answerControlToSelect == null ? lstAnswerControls[0] : answerControlToSelect);
                            }
                        }
                    }
                }

                //Step 3
                butBack.Visibility = Visibility.Visible;
                butNext.Visibility = Visibility.Visible;

                // Back and Next are enabled only when a previous or next question exists. The
                // error-dialog flag from GetNextQuestion is not used here.
                butBack.IsEnabled = GetPreviousQuestion(QuestionInformation, false) != null;

                bool bShowErrorDialog;

                butNext.IsEnabled = (GetNextQuestion(QuestionInformation, false, out bShowErrorDialog, false) != null);
            }
            else
            {
                // With no question, the header, text entry, navigation and preview hint are
                // cleared or collapsed, while the wrap panel is kept visible.
                tbAnswersHeader.Text = string.Empty;
                gridTextEntry.Visibility = Visibility.Collapsed;
                scrollWrapPanel.Visibility = Visibility.Visible;
                brdHitEnter.Visibility = Visibility.Collapsed;
                butDiffers.Visibility = Visibility.Collapsed;
                butNext.Visibility = Visibility.Collapsed;
                butBack.Visibility = Visibility.Collapsed;
                butNext.IsEnabled = false;
                butBack.IsEnabled = false;
                stackPanelSelectedAnswerImages.Visibility = Visibility.Collapsed;
                brdAnswerEntry.IsQuestionLocked = false;
                tbPreviewInfo.Visibility = Visibility.Collapsed;
            }

            // Drawing highlights are refreshed only outside a subconfigurator, and only when the
            // drawing container is visible and initialized. A null question passes null
            // identifiers.
            if (this.SubconfiguratorContextInformation == null && brdUnitDrawing.Visibility == Visibility.Visible
                && ctrlDrawingContainer.Visibility == Visibility.Visible && ctrlDrawingContainer.DrawingContainerInitialized)
            {
                System.Collections.Generic.List<Guid> identifiers = null;

                if (QuestionInformation != null)
                {
                    //the image items still need to be passed since they can still affect the loading and highlighted drawing elements
                    identifiers = BusinessLogicQandA.GetUnitIDsForQuestionInformation(QuestionInformation.QuestionInfo, this.WindowGroup, this.SelectedHorizontalMullIDs, this.SelectedVerticalMullIDs, this.SelectedWindowIDs.Count);
                }

                this.SetActiveImageItems(identifiers, false);
            }

            // The drawing and tabs layout is managed only in the unit configurator, or whenever a
            // nomenclature section exists.
            if (this.CurrentConfiguratorState == BusinessLogic.CurrentConfiguratorState.UnitConfigurator || this.NomenclatureSection != null)
            {
                var drawingPrimeQuestion = (QuestionInformation != null) && QuestionInformation.ParentSection == ProductSelectionSection;
                bool isNomenclatureQuestion = false;
                // Product-section questions skip the ancestor search. DoesAnyParentMatch sets
                // isNomenclatureQuestion through ref when the question's parent chain reaches
                // NomenclatureSection.
                if (!drawingPrimeQuestion && QuestionInformation != null)
                {
                    DoesAnyParentMatch(QuestionInformation.ParentSection, NomenclatureSection, ref isNomenclatureQuestion);
                }



                // Product-selection and nomenclature questions hide the drawing section; all
                // others show it. Layout is reapplied only when this visibility actually changes.
                Visibility newDrawingSectionVisibility = drawingPrimeQuestion || isNomenclatureQuestion ? Visibility.Collapsed : Visibility.Visible;

                //if we switched the drawing section visibility, then we need to update it (but don't update the drawing image, it is just a visibility change)
                if (newDrawingSectionVisibility != brdUnitDrawing.Visibility)
                {
                    if (newDrawingSectionVisibility == Visibility.Visible)
                    {
                       
                        SetDrawingAnswersTabsSectionsVisibility();
                    }
                    else
                    {
                        //Hide the drawing section if it is shown
                        CollapseDrawingSection();
                        //this is now referring to the Drawing Options and Comment tabs, not the toggle button
                        CollapseTabs();
                    }
                }


                // For size questions, the layout is saved only while both the tabs and the drawing
                // are visible with a nonzero height. This records the user's sizes before the tabs
                // are collapsed below.
                if (SizeQuestion || UseSSEnterByLooksTable)
                {
                    // once a user has collapsed the drawing section we need to save that preference (update the configurator preference value now instead of when we save against the xml)
                    if (TabsAndMessagesControl.Visibility == Visibility.Visible && TabsAndMessagesControl.ActualHeight != 0 && newDrawingSectionVisibility == Visibility.Visible && gridUnitDrawing.ActualHeight != 0)
                        SaveLayoutPreferencesToConfiguratorPreferencesObject();

                    butShowOrCollapseDrawing.IsChecked = true;
                }

                // Standard-size tables always collapse the tabs, and so do size grids on an
                // initialized drawing that has no drawing primes. Otherwise, a visible drawing
                // section restores collapsed tabs for non-size questions and collapses them for
                // size questions.
                if (UseSSEnterByLooksTable || ((SizeQuestion && this.ctrlDrawingContainer.DrawingContainerInitialized && !this.ctrlDrawingContainer.HasDrawingPrimes())))
                    CollapseTabs();
                else if (TabsAndMessagesControl != null && newDrawingSectionVisibility == Visibility.Visible)
                {
                    //we are trying to un-collapse the area that was originally collapsed, so show the stored position if it is available
                    if (TabsAndMessagesControl.Visibility == Visibility.Collapsed && !(SizeQuestion || UseSSEnterByLooksTable))
                    {
                        SetDrawingAnswersTabsSectionsVisibility();
                    }
                    else if (SizeQuestion || UseSSEnterByLooksTable)
                        CollapseTabs();
                }

                // The advanced answer section is shown for nomenclature questions and hidden for
                // others. Its results are refreshed only when they are marked stale.
                if (isNomenclatureQuestion)
                {
                    if (brdAdvancedAnswerEntry.Visibility != Visibility.Visible)
                    {
                        ShowAnswersSection(true);
                    }
                    if (this.m_bNomenclatureResultsAreStale)
                    {
                        RefreshAdvancedAnswerSection();
                    }
                }
                else
                {
                    if (brdAdvancedAnswerEntry.Visibility == Visibility.Visible)
                    {
                        HideAnswersSection(true);
                    }
                }

                // Predictions run only for unlocked questions outside the product and nomenclature
                // sections, and only when there are answer controls or the question is free
                // numeric.
                if (isNomenclatureQuestion == false && drawingPrimeQuestion == false && QuestionInformation != null && !QuestionInformation.QuestionInfo.IsLocked)
                {
                    if (lstAnswerControls.Count > 0 || QuestionInformation.QuestionInfo.IsFreeNumeric)
                    {
                        // Customer pricing, conflict and drawing previews need answer controls.
                        // The min/max preview instead needs a free-numeric question and the
                        // size-limitation setting.
                        bool doCustomerPricingDifferences = lstAnswerControls.Count > 0 && this.ShowCustomerPriceDifferenceOnAnswers && (this.TabsAndMessagesControl != null) && this.TabsAndMessagesControl.IsUsingCustomerPricing;

                        bool doQADifferences = lstAnswerControls.Count > 0 && Configuration.ConfiguratorAppConfig.ShowConflictNotificationMessages && Configuration.ConfiguratorAppConfig.PredictConflictNotificationMessages;

                        bool doDrawingPreview = lstAnswerControls.Count > 0 && QuestionInformation.QuestionInfo.EnableDrawingPreview;

                        bool doMinMaxPreview = QuestionInformation.QuestionInfo.IsFreeNumeric && Configuration.ConfiguratorAppConfig.EnableSizeLimitationsPrediction;

                        System.Collections.Generic.List<BusinessLogic.AnswerTag> newList = new List<BusinessLogic.AnswerTag>();

                        // Only unselected answers are sent for prediction. For example, five
                        // controls with one selected give four tags. With customer pricing on,
                        // each of those shows the loading text until its price arrives.
                        foreach (BaseAnswerControlWPF current in lstAnswerControls)
                        {
                            if (current.Selected == false)
                            {
                                if (doCustomerPricingDifferences)
                                    current.AnswerPriceText = this.WindowGroup.ParadigmPlusAppConfig.LoadingCustomerPriceMessageForAnswers;

                                newList.Add(current.AnswerTag);
                            }
                        }

                        // A placeholder message is shown at once while the min/max limits are
                        // worked out.
                        if (doMinMaxPreview)
                        {
                            LimitationList ll = new LimitationList();
                            ll.Add(new Limitations() { Message = PP.DecGraphicResources.Strings.DeterminingMinMax });
                            this.ctrlMinMaxPreviewMsgs.RefreshMessages(ll);
                        }

                        if (doCustomerPricingDifferences || doQADifferences || doDrawingPreview || doMinMaxPreview)
                        {
                            // Width and height inputs send a clone of the tip-to-tip dimension
                            // list. The prediction can change that copy without touching the list
                            // returned by GetTipToTipDimensionList.
                            if (QuestionInformation.QuestionInfo.QuestionClass == BusinessLogic.QuestionClass.WidthInput || QuestionInformation.QuestionInfo.QuestionClass == BusinessLogic.QuestionClass.HeightInput)
                            {
                                //min/max works it's way down from the upper windowset, so we should pass on the data
                                //so that the answer predictions are based off the "modified" parent window set
                                dimForPreview = (DimensionList)GetTipToTipDimensionList(QuestionInformation).Clone();
                            }

                            //take a snapshot of the current window group so that each answer prediction will clone this snapshot for
                            //itself (that way all background threads don't work with the same window group instance)
                            if (m_oCurrentWindowGroupCloneSnapshot == null)
                                m_oCurrentWindowGroupCloneSnapshot = this.WindowGroup.GetSnapshotForClone();


                            // The parameters are stored in a field so that
                            // RefreshAnswerPredictions can read them. DataAccess is cloned, and
                            // selected image IDs are passed only in a subconfigurator with an
                            // initialized drawing outside the integrated driver context.
                            m_oAnswerPredictionParamsForSelectedQuestion = new BusinessLogic.AnswerPredictionParameters
                            {
                                AnswerList = newList,
                                CurrentAnswerPricing = m_oCurrentCustomerPricing,
                                Question = QuestionInformation.QuestionInfo,
                                QuestionSection = QuestionInformation.ParentSection.QuestionSectionInformation,//we need to pass the sectioninformation back to answer prediction, so we can repaint the wrappanel there
                                TipToTipDimensions = dimForPreview,
                                WindowGroupSnapShot = m_oCurrentWindowGroupCloneSnapshot,
                                DataAccess = (ParaData.IAppDataAccess)this.WindowGroup.DataAccess.Clone(),
                                DoCustomerPricingDifferences = doCustomerPricingDifferences,
                                DoQADifferences = doQADifferences,
                                DoDrawingPreview = doDrawingPreview,
                                DoMinMaxPreview = doMinMaxPreview,
                                SelectedImageIDs = (this.SubconfiguratorContextInformation != null && ctrlDrawingContainer.DrawingContainerInitialized && this.Context != ConfigurationSessionContexts.IntegratedDriverContext) ? CurrentImageItems : null
                            };

                            RefreshAnswerPredictions(true);
                        }
                    }

                    // Standard-size recommendations, loaded at the start of this method, are
                    // applied to the question here.
                    if (UseSSEnterByLooksTable == true)
                    {
                        SetAnswersForStandardSizeRecommendations(m_recommendations, QuestionInformation);
                    }
                }
            }

            if (!(QuestionInformation == null))
            {
                // Subconfigurator questions hide the answers section after all the layout work
                // above.
                if (QuestionInformation.QuestionInfo.QuestionClass == BusinessLogic.QuestionClass.SubConfigurator)
                {
                    this.HideAnswersSection(false);
                }
            }

            // Feature-search tips depend on the question's backend name and on the configuration's
            // current brand ID, not on the question's own brand.
            if (QuestionInformation != null
                && QuestionInformation.QuestionInfo.Question != null
                && QuestionInformation.QuestionInfo.Question.BackendName == FEATURE_SEARCH_BACKEND_NAME
                && ConfigurationSessionHelper.IsNomenclatureBrand(this.Configuration, this.CurrentConfigurationBrandID))
            {
                this.wrapPanelFeatureSearchTips.Visibility = Visibility.Visible;
            }
            else
            {
                this.wrapPanelFeatureSearchTips.Visibility = Visibility.Collapsed;
            }

            // SetSelectedQuestion receives QuestionInformation, which in the change workflow may
            // by now be the re-matched control from the refreshed section.
            SetSelectedQuestion(QuestionInformation, ScrollBehavior);

            //if this is a vent group, launch the vent connection editor immediately
            //after the main window is displayed
            if ((this.SelectedQuestion != null) && (this.SelectedQuestion.QuestionInfo.QuestionClass == BusinessLogic.QuestionClass.VentGroup)
                && !ModalQuestionInProcess)
            {
                ModalQuestionInProcess = true;

                PointList alreadySelectedPoints = new PointList();
                PointList alPostLightsPoints = new PointList();
                AWindow oWindowQ = QuestionInformation.QuestionInfo.TargetWindows[0];
                oWindowQ.GrilleEngine.SetupSteps();
                // The available connection points are computed once, after SetupSteps. Each pass
                // of the dialog below is offered the same list, along with the points chosen so
                // far.
                alPostLightsPoints = oWindowQ.GrilleEngine.GetConnectionPointsWindow(oWindowQ);

                GrilleConnectionPoints points4;
                bool userCancelled = false;
                bool doContinue = true;
                // Each pass opens a new modal dialog. A confirmed point is added to the chosen
                // list, and the loop ends on Finish or once every point is chosen. For example,
                // with 3 points and no Finish, the third pick makes the count 3 and stops the
                // loop. Cancel clears all picks and ends it.
                do
                {
                    points4 = new GrilleConnectionPoints(oWindowQ, null, alPostLightsPoints, alreadySelectedPoints,
                        this.WindowGroup.ParadigmPlusAppConfig, true);


                    points4.Description = PP.DecGraphicResources.Strings.PleaseSelectAConnectionPoint;

                    // Before any point is picked, the count is sent as -1 and Finish is disabled,
                    // so at least one point must be chosen to finish.
                    if (alreadySelectedPoints.Count == 0)
                    {
                        points4.CurrentSelectedCount = -1;
                        points4.FinishEnable = false; //don't currently have a way of turning off the FINISH button if only 1 connection exists
                    }
                    else
                    {
                        points4.CurrentSelectedCount = alreadySelectedPoints.Count;
                    }

                    //doesn't show on task bar now
                    points4.ShowInTaskbar = false;
                    //show the gui now that the data has been assigned
                    points4.ShowDialog();
                    if (points4.DialogResult != System.Windows.Forms.DialogResult.Cancel)
                    {
                        if (points4.SelectedPoint != null)
                            alreadySelectedPoints.Add(points4.SelectedPoint);

                        if (points4.PressedFinish || (alreadySelectedPoints.Count == alPostLightsPoints.Count))
                            doContinue = false;

                    }
                    else
                    {
                        alreadySelectedPoints.Clear();
                        userCancelled = true;
                        doContinue = false;
                    }

                    // Each pass disposes of its own dialog before the next one is created.
                    points4.Dispose();
                } while (doContinue);

                // Points are applied to the window, and the world is updated, only when the user
                // did not cancel and at least one point was chosen.
                if (!userCancelled)
                {
                    if (alreadySelectedPoints.Count > 0)
                    {
                        oWindowQ.GrilleEngine.ApplyConnectionPointsToWindow(oWindowQ, alreadySelectedPoints);

                        UpdateTheWorld(false, true, null, false, true);
                    }
                }

                ModalQuestionInProcess = false;
            }
        }
    }
}
