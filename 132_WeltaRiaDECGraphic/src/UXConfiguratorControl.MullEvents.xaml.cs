/*
 * Runs the configurator control's mull, delete, grille, context-menu, change-unit and restore
 * actions. MullUnitLogic checks which mulling actions are allowed. It then runs either the
 * side-by-side dialog workflow or standard stacking, and builds a product tree that it passes to
 * the unit subconfigurator. While it works it shares state with the rest of the control: the
 * WindowGroup.StackingInProgress flag and the paused user-change tracking. Finally blocks and a
 * catch restore that state. Action handlers such as delete and the grille dialogs first call
 * RevertControlClickMode and HandleSaveTextEntryWhenTryPerformAction, and refresh through
 * UpdateTheWorld after a change. PerformChangeLogicForStandardStackingCase wraps a change-unit
 * start, stacking-rules and finish-or-cancel sequence in a wait cursor.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using WeltaRia.BusinessLogic;
using WeltaRia.UI;
using c = System.Windows.Controls;
using c4 = System.Windows.Forms;
using d = System.Drawing;
using System.Windows.Controls.Primitives;
using WeltaRia.Data;
using DecGraphicResources = WeltaRia.DECGraphic.DecGraphicResources;

namespace WeltaRia.DECGraphic
{
    public partial class UXConfiguratorControl : IUnitIsCompleteDisplayHost
    {
        #region Private Function Definitions

        #region Events

        #region Mull Events

        /// <summary>
        /// Starts adding a mulled or stacked unit; mullAndCopy asks for a copy-and-mull seeded from
        /// the current selection, and forMullAssessment builds the side-by-side product tree from
        /// assessment data instead of the normal data.
        /// </summary>
        private void MullUnitLogic(bool mullAndCopy, bool forMullAssessment)
        {
            AWindow windowToCopy = null;
            AWindowset windowSetToCopy = null;

            if (mullAndCopy)
            {
                BusinessLogicDEC.GetUnitToCopyFromCurrentSelection(_selectedWindowset, SelectedWindowIDs, WindowGroup, out windowSetToCopy, out windowToCopy);
            }

            // Only the side-by-side and standard stacking workflows are offered; the resulting
            // list decides whether mulling can proceed at all or the mull button is disabled.
            var allowedActions = BusinessLogicDEC.DetermineAllowedMullingActions(WindowGroup, WasBooked, Configuration.AddingStandard,
                                                                                 Configuration.AddingWindowSetStandard, false, true,
                                                                                 new List<MullingWorkflows>() { MullingWorkflows.SideBySideStacking, MullingWorkflows.StandardStacking}, Configuration.TokenID);
            // A null or empty list, or one holding none of the four supported actions, goes to the
            // else branch, which warns and disables mulling.
            if (MullingActionsContainsSupportedAction(allowedActions))
            {
                // The click mode is reverted and pending text entry is saved before the dialog or
                // subconfigurator opens, so neither acts on a half-entered answer.
                RevertControlClickMode();
                HandleSaveTextEntryWhenTryPerformAction(); 

                // Takes the TokenID of the first window set with a positive TokenID; with no such
                // window set it stays 0. For example, TokenIDs 0, 7, 9 give 7.
                int wgBrandId = 0;

                foreach (AWindowset ws in WindowGroup.WindowSets)
                {
                    if (ws.TokenID > 0)
                    {
                        wgBrandId = ws.TokenID;
                        break;
                    }
                }

                // Each branch below may fill ProductTreeForStackingOrMulling; when none does, the
                // check after the branches stops the method with a warning.
                SubconfiguratorContextInformation subconfiguratorContextInformation = new SubconfiguratorContextInformation();

                // The workflow chosen here, not the mullAndCopy flag, picks the branch; a
                // standard-stacking workflow with mullAndCopy true fills no tree and ends at the
                // empty-tree warning.
                if (BusinessLogicDEC.GetMullingWorkflow(WindowGroup, Configuration.User, Configuration.Debug) == MullingWorkflows.SideBySideStacking)
                {
                    // The flag stays set while the dialog runs; the finally block clears it unless
                    // the workflow continues into the subconfigurator.
                    WindowGroup.StackingInProgress = true;
                    bool addMullAndGoToComplete = false;
                    bool complexMullWorkflow = false;
                    MullingSiteList selectedMullingSites = null;
                    try
                    {
                        // Change tracking is paused for the whole dialog and resumed in the
                        // finally block, including on early returns and exceptions.
                        if (Configuration.UserConfigurationChanges != null)
                        {
                            Configuration.UserConfigurationChanges.PauseTracking();
                        }
                        bool fromScratch = true;
                        List<Guid> defaultSelectedWindowIDs = null;

                        //450891 - If the user has Right Clicked on a control, then we need to default the Window selected.
                        //The default Window selected is the SelectedWindowID.  FormChooseMullingOptions will do this.
                        //We just need to clear the "fromScratch" indicator.  FromScratch means don't presume it's a Copy and Mull.
                        if (SelectedWindowIDs != null && SelectedWindowIDs.Count > 0 && mullAndCopy)
                        {
                            fromScratch = false;
                            defaultSelectedWindowIDs = SelectedWindowIDs;
                        }

                        // The dialog is created in a using block so it is disposed once its choice
                        // and sites have been read.
                        using (FormChooseMullingOptions dlg = new FormChooseMullingOptions(WindowGroup, Configuration.ConfiguratorAppConfig, true, Configuration.FormIcon,
                                                                ParentForm.Title, fromScratch, defaultSelectedWindowIDs, false, forMullAssessment,
                                                                Configuration.Quote, Configuration.CenterpointApplicationObject, true, allowedActions, CurrentStyles))
                        {
                            // The dialog calls back into CanMullThisUnit to test candidate units
                            // against this window group and token.
                            dlg.CanMullUnitCheckEvent += CanMullThisUnit;
                            // Owning the dialog by the WPF window that hosts this control keeps it
                            // modal over that window.
                            dlg.Owner = System.Windows.Window.GetWindow(this);
                            bool? resultDialog = dlg.ShowDialog();
                            // The selected sites are read even when the dialog is cancelled; only
                            // the TryStandardMulling path uses them later.
                            selectedMullingSites = dlg.SelectedSites;

                            if (resultDialog.HasValue && resultDialog.Value)
                            {
                                // Only TryStandardMulling sets addMullAndGoToComplete, so it is
                                // the one choice that reaches the product-tree code; every other
                                // case finishes here and leaves through the early return after the
                                // finally block.
                                switch (dlg.ChosenMullingAction)
                                {

                                    case MullingActions.TryStandardMulling:
                                        addMullAndGoToComplete = true;
                                        mullAndCopy = false;
                                        break;

                                    case MullingActions.TrySideBySideStacking:
                                        // Loads the window set picked in the dialog by its WSID
                                        // under the current configuration brand.
                                        AWindowset wsToUse = AddFormBusinessLogic.RetrieveChosenWindowsetObject(dlg.SelectedWindowSet.WSID, CurrentConfigurationBrandID, WindowGroup, false, true);
                                        complexMullWorkflow = ConfigurationHelper.PerformSideBySideStackingLogic(wsToUse, false, -1, dlg.SelectedSites, false, dlg.SelectedWindowSet, BeforeStackingRulesDisplayedParameters.StackingRulesMode.Default,
                                                                            AddFormBusinessLogic, WindowGroup, Configuration, NumericDisplayParameters);
                                        // When the stacking helper reports a complex workflow, the
                                        // chosen set is synced, the library sets up the copy,
                                        // stacking ends and the control returns to DEC mode; the
                                        // finally block then cancels tracking of ChangeMull
                                        // instead of resuming it.
                                        if (complexMullWorkflow)
                                        {
                                            SyncWindowSetObjects.SyncWindowSetData(WindowGroup, dlg.SelectedWindowSet, ref wsToUse, false, WindowGroup.ParadigmPlusAppConfig.CustomDimensionNameWidth,
                                                                                        WindowGroup.ParadigmPlusAppConfig.CustomDimensionNameHeight, true, true, SynchronizationContext.DEC, true);
                                            MullCopyWindowsetParameters mullCopyWindowsetParameters = new MullCopyWindowsetParameters(WindowGroup, dlg.SelectedSites, dlg.SelectedWindowSet, wsToUse);
                                            WindowGroup.LibraryObject.MullCopyWindowsetSetup(mullCopyWindowsetParameters);
                                            WindowGroup.StackingInProgress = false;
                                            SetInDECMode(false, null);
                                        }
                                        break;

                                    case MullingActions.TryCopyWindowAndSingleMull:
                                        GetWindowsetIDForCopyAndMullSingleUnitParams parameters = new GetWindowsetIDForCopyAndMullSingleUnitParams
                                        {SelectedWindow = dlg.SelectedWindow};
                                        // The library fills WindowsetIDToUse; 0 means no window
                                        // set could be found, and the return still runs the
                                        // finally block, which clears StackingInProgress and
                                        // resumes tracking.
                                        WindowGroup.LibraryObject.GetWindowsetIDForCopyAndMullSingleUnit(parameters);
                                        if(parameters.WindowsetIDToUse == 0)
                                        {
                                            return;
                                        }
                                        var singleMullWS = AddFormBusinessLogic.RetrieveChosenWindowsetObject(parameters.WindowsetIDToUse, CurrentConfigurationBrandID, WindowGroup, false, true);
                                        // Uses the CopyMullDefaultOnly stacking-rules mode and
                                        // passes no selected window set, unlike the side-by-side
                                        // case.
                                        complexMullWorkflow = ConfigurationHelper.PerformSideBySideStackingLogic(singleMullWS, false, -1, dlg.SelectedSites, false, null, BeforeStackingRulesDisplayedParameters.StackingRulesMode.CopyMullDefaultOnly,
                                                                                                                AddFormBusinessLogic, WindowGroup, Configuration, NumericDisplayParameters);
                                        if (complexMullWorkflow)
                                        {
                                            // The copy is set up against the first window of the
                                            // retrieved window set.
                                            MullCopyWindowParameters mullCopyWindowParameters = new MullCopyWindowParameters(WindowGroup, dlg.SelectedSites, dlg.SelectedWindow, singleMullWS.Windows[0]);
                                            WindowGroup.LibraryObject.MullCopyWindowSetup(mullCopyWindowParameters);
                                            WindowGroup.StackingInProgress = false;
                                            // A subconfigurator passes the new window's ID to
                                            // SetInDECMode; otherwise no window IDs are passed.
                                            if (IsSubconfigurator)
                                            {
                                                SetInDECMode(false, new List<Guid>() { singleMullWS.Windows[0].ID });
                                            }
                                            else
                                            {
                                                SetInDECMode(false, null);
                                            }
                                        }
                                        break;

                                    case MullingActions.FinishConfiguration:
                                        // Finishing refreshes the whole configuration and leaves
                                        // addMullAndGoToComplete false, so the method returns
                                        // after the finally block.
                                        UpdateTheWorld(true, false, null, false, true);
                                        addMullAndGoToComplete = false;
                                        break;
                                }
                                dlg.CanMullUnitCheckEvent -= CanMullThisUnit;
                            }
                        }
                    }
                    finally
                    {
                        // When the workflow continues to the subconfigurator, StackingInProgress
                        // stays set; the catch around DisplayUnitConfigurator clears it if that
                        // call throws.
                        if (!addMullAndGoToComplete)
                        {
                            WindowGroup.StackingInProgress = false;
                        }
                        if (Configuration.UserConfigurationChanges != null)
                        {
                            // AddMullPanel tracking always resumes; ChangeMull is cancelled after
                            // a complex workflow and resumed otherwise.
                            Configuration.UserConfigurationChanges.ResumeTracking(ZALDETIA.CommonLibrary.UserConfigurationChangeWorkflows.AddMullPanel);
                            if (complexMullWorkflow)
                            {
                                Configuration.UserConfigurationChanges.CancelTracking(ZALDETIA.CommonLibrary.UserConfigurationChangeWorkflows.ChangeMull);
                            }
                            else
                            {
                                Configuration.UserConfigurationChanges.ResumeTracking(ZALDETIA.CommonLibrary.UserConfigurationChangeWorkflows.ChangeMull);
                            }
                        }
                    }

                    // Only the TryStandardMulling choice gets here with true; any cancelled dialog
                    // or other choice takes the else branch and returns.
                    if (addMullAndGoToComplete)
                    {
                        if (forMullAssessment)
                        {
                            //For Assessment, include the Restrict to WindowSets that you can only apply.
                            //Get the proper Data Access. We want to use the Assessment BrandID data access object
                            //rather that then the normal ones. The whole idea with complete calculations
                            //with Assessment is to be able to calculate the pricing based upon a different
                            //set of rules.
                            Dictionary<int, HashSet<int>> restrictToWindowSetsPerNomenclature =
                            ItemBusinessLogic.GetRestrictToWindowSetsPerNomenclature(Configuration.AllDataAccess, this.GetAssessmentWindowGroup(TQWinAssessmentTypes.MirrorMullAssessment), true);

                            // validWindowSets stays null when no restriction dictionary is
                            // returned or it has no entry for the current brand, and then an
                            // unfiltered tree is built.
                            HashSet<int> validWindowSets = null;
                            if (restrictToWindowSetsPerNomenclature != null)
                            {
                                //Perform the TryGet to see if there are any filters for the current Brand.
                                restrictToWindowSetsPerNomenclature.TryGetValue(this.WindowGroup.DataAccess.CurrentBrandID, out validWindowSets);
                            }
                            if (validWindowSets == null)
                            {
                                // The tree is built from the inclusion filters of the sites chosen
                                // in the dialog and the brand found above.
                                TreeNodeList mullProductTree = ItemBusinessLogic.GetProductTreeFromInclusionFilters(this.WindowGroup.DataAccess, selectedMullingSites.GetInclusionFilters()
                                                                                                                    , false, wgBrandId, null);

                                subconfiguratorContextInformation.ProductTreeForStackingOrMulling = ProductTreeInfo.CreateForAddingSideBySide(mullProductTree, null, selectedMullingSites);
                            }
                            else
                            {
                                // With a filter for the brand, only those window sets enter the
                                // tree, and the full restriction dictionary travels with the tree
                                // info.
                                TreeNodeList mullProductTree = ItemBusinessLogic.GetProductTreeFromInclusionFilters(this.WindowGroup.DataAccess, selectedMullingSites.GetInclusionFilters()
                                                                                                                    , false, wgBrandId, validWindowSets.ToList());
                                subconfiguratorContextInformation.ProductTreeForStackingOrMulling = ProductTreeInfo.CreateForAddingSideBySide(mullProductTree, restrictToWindowSetsPerNomenclature, selectedMullingSites);
                            }
                        }
                        else
                        {
                            // Without assessment, the tree uses the normal data access and carries
                            // no window-set restrictions.
                            TreeNodeList mullProductTree = ItemBusinessLogic.GetProductTreeFromInclusionFilters(this.WindowGroup.DataAccess, selectedMullingSites.GetInclusionFilters()
                                                                                                                , false, wgBrandId, null);

                            subconfiguratorContextInformation.ProductTreeForStackingOrMulling = ProductTreeInfo.CreateForAddingSideBySide(mullProductTree, null, selectedMullingSites);
                        }
                    }
                    else
                    {
                        //Nothing to be done.
                        return;
                    }

                }
                else if (!mullAndCopy) 
                {
                    //Perform Standard Stacking

                    var stackWS = this.WindowGroup.WindowSets[this.WindowGroup.WindowSets.Count - 1];

                    // The last window set is the base for the stacking tree; if that entry is
                    // null, -1 is passed as its WSID.
                    TreeNodeList stackProductTree = ItemBusinessLogic.GetProductTreeInitializeFromLowerWSID(WindowGroup.DataAccess, stackWS?.WSID ?? -1, false, wgBrandId);

                    subconfiguratorContextInformation.ProductTreeForStackingOrMulling = ProductTreeInfo.CreateForStandardStacking(stackProductTree, null, stackWS);
                }

                // Covers both a tree that was never assigned and a tree with no nodes; for
                // example, a standard-stacking workflow called with mullAndCopy true assigns
                // nothing and ends here.
                if (subconfiguratorContextInformation.ProductTreeForStackingOrMulling?.ProductTree == null || subconfiguratorContextInformation.ProductTreeForStackingOrMulling.ProductTree.Count == 0)
                {
                    MessageBox.Show(DecGraphicResources.Strings.NoAdditionalUnitsCanBeMulledAtThisLocation, ParentForm.Title, MessageBoxButton.OK, MessageBoxImage.Warning);
                    return;
                }

                try
                {
                    // Opens the unit subconfigurator in the AddingMull context with the prepared
                    // product tree.
                    DisplayUnitConfigurator(ConfigurationSessionContexts.AddingMull, subconfiguratorContextInformation);
                }
                catch
                {
                    // The flag is cleared before rethrowing so a failed subconfigurator does not
                    // leave the group marked as stacking.
                    WindowGroup.StackingInProgress = false;
                    throw;
                }
                if (UnitIsCompleteDisplayControl != null)
                {
                    // After the subconfigurator opens, the complete-unit display shows its mull
                    // controls, with assessment mulling enabled or not.
                    UnitIsCompleteDisplayControl.SetMullVisibility(true, EnableAssessmentMulling);
                }

            }
            else
            {
                // The button is disabled and given an explanatory tooltip so the user is not
                // offered the action again.
                MessageBox.Show(DecGraphicResources.Strings.NoAdditionalUnitsCanBeMulled, ParentForm.Title, MessageBoxButton.OK,
                                    MessageBoxImage.Warning);

                this.butMullUnit.IsEnabled = false;
                this.butMullUnit.ToolTip = DecGraphicResources.Strings.DisabledMullButtonMessage;
                
                if (UnitIsCompleteDisplayControl != null)
                {
                    UnitIsCompleteDisplayControl.SetMullVisibility(false, EnableAssessmentMulling);
                }
                return;
            }
        }

        /// <summary>
        /// Returns true when the list is non-null and contains at least one of
        /// TryCopyWindowAndSingleMull, TrySideBySideStacking, TryStandardMulling or
        /// FinishConfiguration; a list with only other actions gives false.
        /// </summary>
        private bool MullingActionsContainsSupportedAction(List<MullingActions> allowedActions)
        {
            return allowedActions != null && allowedActions.Count > 0 && (allowedActions.Contains(MullingActions.TryCopyWindowAndSingleMull)
                || allowedActions.Contains(MullingActions.TrySideBySideStacking)
                || allowedActions.Contains(MullingActions.TryStandardMulling)
                || allowedActions.Contains(MullingActions.FinishConfiguration));
        }

        /// <summary>
        /// Builds a separate window group from NextLIM using the assessment brand's data access, so
        /// rules evaluated on it use the assessment data.
        /// </summary>
        private AWindowGroup GetAssessmentWindowGroup(TQWinAssessmentTypes type)
        {
            //Need to get the AWindowGroup object for the Assessment Data.
            //NOTE: You must use the Assessment Data to create the actual object so that the underlying code uses it.

            IAppDataAccess assessmentData = Configuration.AllDataAccess.All[NextLIM.TouchQuote.AssessmentBrandID];

            // Ensure correct config for the mapped brand
            assessmentData.LoadBrandConfigurationFile();

            // The converter is asked for a DEC-context window group with UpdateTheWorld set, the
            // requested assessment type and the current screens setting.
            Convertor convertor = GetConvertor();
            ConvertLIMToWGParams parameters = new ConvertLIMToWGParams
            {
                LoadAssessmentConfiguration = type, DataAccess = assessmentData, ScreensRequired = Configuration.ScreensRequired, Context = WindowGroupContexts.DEC, UpdateTheWorld = true
            };
            return convertor.ConvertLIMToWG(NextLIM, parameters);
        }

        /// <summary>
        /// Dialog callback that forwards to the business-logic check, adding this control's window
        /// group and the configuration token.
        /// </summary>
        private bool CanMullThisUnit(bool longCheck, bool mullAndCopy, AWindowset windowSetToCopy, AWindow windowToCopy, MullingSiteList selectedMullingSites)
        {
            return WeltaRia.BusinessLogic.BusinessLogicDEC.CanMullThisUnit(longCheck, mullAndCopy, windowSetToCopy, windowToCopy, selectedMullingSites, WindowGroup, Configuration.TokenID);
        }

        #endregion

        // Delete click
        private void butDeleteUnit_Click(object sender, RoutedEventArgs e)
        {
            // The order matters: click mode is reset and text entry saved before the selected
            // window set is tested and removed.
            RevertControlClickMode();
            HandleSaveTextEntryWhenTryPerformAction();
            if (_selectedWindowset != null)
            {
                string message = null;
                // When deletion is refused, the reason comes back in message and is shown in a
                // warning box instead.
                if (BusinessLogicDEC.CanDeleteWindowset(WindowGroup, _selectedWindowset, out message))
                {
                    // The previous override cursor is kept so the finally block can restore it
                    // even if deletion throws.
                    Cursor cursor = System.Windows.Input.Mouse.OverrideCursor;

                    System.Windows.Input.Mouse.OverrideCursor = System.Windows.Input.Cursors.Wait;

                    try
                    {
                        BusinessLogicDEC.DeleteUnit(WindowGroup, _selectedWindowset);
                    }
                    finally
                    {
                        // DeletingUnit is cleared in the finally block whether or not DeleteUnit
                        // completes.
                        WindowGroup.DeletingUnit = false;
                        System.Windows.Input.Mouse.OverrideCursor = cursor;
                    }
                    
                    // After deletion the configuration is refreshed and the first auto-advance
                    // question is selected and scrolled to the middle.
                    this.UpdateTheWorld(true, false, null, false, true);
                    bool dummy;
                    this.SelectQuestion(this.GetFirstAutoAdvanceQuestion(out dummy), true, QuestionSelectedScrollBehavior.ScrollToMiddle);
                }
                else
                {
                    c4.MessageBox.Show(message, DecGraphicResources.Strings.DeleteUnit, c4.MessageBoxButtons.OK, c4.MessageBoxIcon.Warning);
                }
            }
        }

        //Combine Grille Bars Event
        private void mnuCombineGrilleBars_Click(object sender, RoutedEventArgs e)
        {
            // Delegates to the shared routine that shows the custom grille bars dialog.
            this.DisplayCustomGrilleBars();
        }

        /// <summary>
        /// The grille dialog edits the window group directly; only an OK result triggers the
        /// refresh and question reselection.
        /// </summary>
        private void DisplayCustomGrilleBars()
        {
            this.RevertControlClickMode();
            this.HandleSaveTextEntryWhenTryPerformAction();
            WeltaRia.DEC.CustomGrilleBars customGrilleBars = new WeltaRia.DEC.CustomGrilleBars();
            customGrilleBars.Icon = this.Configuration.FormIcon;
            customGrilleBars.Initialize(this.WindowGroup);
            customGrilleBars.ShowInTaskbar = false;
            if (customGrilleBars.ShowDialog() == c4.DialogResult.OK)
            {
                this.UpdateTheWorld(true, false, null, false, true);
                bool dummy;
                this.SelectQuestion(this.GetFirstAutoAdvanceQuestion(out dummy), true, QuestionSelectedScrollBehavior.ScrollToMiddle);
            }
        }       

        //Copy Mirror Grilles Event
        private void mnuCopyMirrorGrilles_Click(object sender, RoutedEventArgs e)
        {
            // Delegates to the shared routine that shows the copy/mirror grille form.
            this.DisplayCopyMirrorGrilles();
        }

        /// <summary>
        /// Shows the copy/mirror form for the image selected in the drawing; result receives an
        /// error text, and a non-empty text is shown as an error.
        /// </summary>
        private void DisplayCopyMirrorGrilles()
        {
            string result;
            this.RevertControlClickMode();
            this.HandleSaveTextEntryWhenTryPerformAction();

            #region Pass in the correct Image Guids

            //Try to figure out which Image of the control is selected.
            WeltaRia.DEC.GrilleCopyMirrorForm.ShowCopyMirrorGrilleForm(this.WindowGroup, this.Configuration.ConfiguratorAppConfig, this.ctrlDrawingContainer.SelectedImageID, true
                , out result);

            //Needed to reload the current drawing so that the copied Grille is applied.
            ctrlDrawingContainer.UpdateDrawing(this.WindowGroup, this.Context, this.SubconfiguratorContextInformation, this.CurrentConfiguratorState);

            #endregion Pass in the correct Image Guids

            #region Show errors
            // The drawing is refreshed before this check, so it is reloaded whether or not the
            // copy reported an error.
            if (!string.IsNullOrEmpty(result))
            {
                c4.MessageBox.Show(result, DecGraphicResources.Strings.GrilleCopyMirrorFailure, c4.MessageBoxButtons.OK, c4.MessageBoxIcon.Error);
            }
            #endregion Show errors
        }

        /// <summary>
        /// Computes menu visibility each time the menu opens: most items need the DEC configurator
        /// state, app config flags and no hiding security right, and Debug overrides several of
        /// those tests.
        /// </summary>
        private void butAdditionalContextMenu_ContextMenuOpening(object sender, ContextMenuEventArgs e)
        {
            // Every item except mnuConfiguratorOptions needs this state, so outside DEC nearly the
            // whole menu is collapsed.
            bool showElement = this.CurrentConfiguratorState == CurrentConfiguratorState.DEC;

            this.mnuSizingCalculations.Visibility = (showElement && this.Configuration.ConfiguratorAppConfig.ViewSizingCalculations && !this.Configuration.User.ValidateSecurity("HideSizingCalculationsInWindowConfigurator")) ? Visibility.Visible : Visibility.Collapsed;
            this.mnuBOM.Visibility = (showElement && (this.Configuration.Debug || (this.Configuration.ConfiguratorAppConfig.ViewBOM && !this.Configuration.User.ValidateSecurity("HideBOMInWindowConfigurator")))) ? Visibility.Visible : Visibility.Collapsed;
            this.mnuViewAllQAHistoryRules.Visibility = (showElement && this.Configuration.ConfiguratorAppConfig.CanViewQAScriptHistory) ? Visibility.Visible : Visibility.Collapsed;
            this.mnuPricing.Visibility = (showElement && (this.Configuration.Debug || (this.Configuration.ConfiguratorAppConfig.ViewBOM && this.Configuration.User != null && !this.Configuration.User.ValidateSecurity("HidePricingInWindowConfigurator")))) ? Visibility.Visible : Visibility.Collapsed;
            this.mnuExportUnit.Visibility = (showElement && (this.Configuration.Debug || (!this.Configuration.ConfiguratorAppConfig.HideImportExportButton && !this.Configuration.User.ValidateSecurity("HideExportUnitInWindowConfigurator")))) ? Visibility.Visible : Visibility.Collapsed;
            this.mnuImportUnit.Visibility = (showElement
                                        && this.Context == ConfigurationSessionContexts.DEC && this.SubconfiguratorContextInformation == null
                                        && (Configuration.Debug || (!this.Configuration.ConfiguratorAppConfig.HideImportExportButton && this.Configuration.ConfiguratorAppConfig.ImportUnit && !this.Configuration.User.ValidateSecurity("HideImportUnitInWindowConfigurator"))))
                                        ? Visibility.Visible : Visibility.Collapsed;
            this.mnuPerformanceCounters.Visibility = (showElement && (Configuration.Debug || Configuration.ParadigmPerformanceList != null)) ? Visibility.Visible : Visibility.Collapsed;
            this.mnuDPRating.Visibility = (showElement && Configuration.Debug) ? Visibility.Visible : Visibility.Collapsed;
            this.mnuDescription.Visibility = (showElement && !this.Configuration.User.ValidateSecurity("HideDescriptionInWindowConfigurator")) ? Visibility.Visible : Visibility.Collapsed;
            this.mnuWindowGroupInformation.Visibility = (showElement && !this.Configuration.User.ValidateSecurity("HideWindowGroupInformationInWindowConfigurator")) ? Visibility.Visible : Visibility.Collapsed;
            // Configurator options depend only on the security right, not on the DEC state.
            this.mnuConfiguratorOptions.Visibility = !this.Configuration.User.ValidateSecurity("HideConfiguratorOptionsInWindowConfigurator") ? Visibility.Visible : Visibility.Collapsed;
            this.mnuSavePricingRule.Visibility = showElement ? Visibility.Visible : Visibility.Collapsed;
            // These overrides run after the per-item settings, so each can only collapse items set
            // visible above; Debug skips them.
            if (!this.Configuration.Debug && this.Configuration.User.ValidateSecurity("HideConfiguratorOtherButton"))
            {
                this.mnuExportUnit.Visibility = Visibility.Collapsed;
                this.mnuImportUnit.Visibility = Visibility.Collapsed;
                this.mnuConfiguratorOptions.Visibility = Visibility.Collapsed;
            }
            if (!this.Configuration.Debug && this.Configuration.User.ValidateSecurity("HideConfiguratorViewDataButton"))
            {
                this.mnuBOM.Visibility = Visibility.Collapsed;
                this.mnuPricing.Visibility = Visibility.Collapsed;
                this.mnuSizingCalculations.Visibility = Visibility.Collapsed;
                this.mnuPerformanceCounters.Visibility = Visibility.Collapsed;
                this.mnuDPRating.Visibility = Visibility.Collapsed;
                this.mnuWindowGroupInformation.Visibility = Visibility.Collapsed;
                this.mnuDescription.Visibility = Visibility.Collapsed;
            }
            // Outside Debug the save-pricing-rule item is collapsed, so it shows only in Debug
            // while in DEC state.
            if (!this.Configuration.Debug)
            {
                this.mnuSavePricingRule.Visibility = Visibility.Collapsed;
            }

            // Combine grille bars needs truncation allowed, the more button shown and no hiding
            // right, or Debug, plus the DEC state.
            this.mnuCombineGrilleBars.Visibility = showElement && ((this.Configuration.ConfiguratorAppConfig.AllowGrilleBarTruncation && this.Configuration.ConfiguratorAppConfig.ShowMoreButton && !this.Configuration.User.ValidateSecurity("HideCombineGrilleBarsInWindowConfigurator")) || this.Configuration.Debug) ? Visibility.Visible : Visibility.Collapsed;

            #region Copy Mirror Grille
            //Only visible when there is a single window image selected.
            Visibility showCopyMirrorMenu = Visibility.Collapsed;

            //Must be in EDIT WINDOW Context!
            bool showIt = showElement && (this.SubconfiguratorContextInformation != null && this.Configuration.ConfiguratorAppConfig.EnableGrilleCopyMirror
                            && this.WindowGroup.GrilleEngine != null && this.Context != ConfigurationSessionContexts.DECUnitCompleteView
                            && !this.Configuration.User.ValidateSecurity("HideCopyMirrorGrillesInWindowConfigurator"));

            // Any failed precondition, such as no subconfigurator context or no grille engine,
            // collapses the copy/mirror item.
            if (!showIt)
            {
                showCopyMirrorMenu = Visibility.Collapsed;
            }
            else
            {
                //Only want to show when the image is selected.
                List<Guid> selectedItems = (!ctrlDrawingContainer.DrawingContainerInitialized) ? null : this.CurrentImageItems;

                //Only want to show when exactly one item is selected.
                if (selectedItems == null || selectedItems.Count != 1)
                {
                    // No initialized drawing, nothing selected, or two or more selected items all
                    // collapse it; for example, two selected images give Collapsed.
                    showCopyMirrorMenu = Visibility.Collapsed;
                }
                else
                {
                    //ONLY want the menu visible if you are on a WINDOW.
                    Guid imageGuid = selectedItems[0];

                    //Figure out if this Item is a Window.
                    foreach (AWindow window in this.WindowGroup.GetAllWindows())
                    {
                        //We found the selected Image Guid.
                        if (window.ID == imageGuid)
                        {
                            // The single selected ID must match a window in the group; an ID of
                            // any other image leaves the item collapsed.
                            showCopyMirrorMenu = Visibility.Visible;
                            break;
                        }
                    }
                }
            }

            mnuCopyMirrorGrilles.Visibility = showCopyMirrorMenu;

            #endregion Copy Mirror Grille

            // NFRC history appears only in Debug while in the DEC state.
            this.mnuNFRCHistory.Visibility = (showElement && Configuration.Debug) ? Visibility.Visible : Visibility.Collapsed;
        }

        private void mnuNFRCHistory_Click(object sender, RoutedEventArgs e)
        {
            // Writes the window group's NFRC history to a CSV file through the configuration
            // helper.
            ConfigurationHelper.SaveNFRCHistoryToCSV(this.WindowGroup);
        }

        /// <summary>
        /// Replaces the selected window set with ProductSelectionWindowset, running stacking rules
        /// when it sits above another set; returns true when the change is committed and false when
        /// it is reverted.
        /// </summary>
        private bool PerformChangeLogicForStandardStackingCase()
        {
            Cursor previousCursor = System.Windows.Input.Mouse.OverrideCursor;
            System.Windows.Input.Mouse.OverrideCursor = System.Windows.Input.Cursors.Wait;

            try
            {
                bool confirmResult = true;
                //Make sure we revert to the old one.
                AWindowset oldWindowSet = null;
                AWindowset originalWindowSet = null;
                // The start call hands back the previous and original window sets; the original is
                // what a cancel restores.
                AddFormBusinessLogic.PerformChangeUnitStart(this.WindowGroup, _selectedWindowsetIndex, ProductSelectionWindowset, out oldWindowSet, out originalWindowSet);
                Mull mullForSelection = null;
                // Index 0 is the bottom set with nothing beneath it, so only higher indexes go
                // through stacking.
                if (_selectedWindowsetIndex > 0)
                {
                    // The window set directly below the selected one is the base the new unit
                    // stacks on.
                    AWindowset firstWindowSet = WindowGroup.WindowSets[_selectedWindowsetIndex - 1];

                    BeforeStackingRulesDisplayedParameters beforeStackingRulesDisplayedParameters = null;
                    AddFormBusinessLogic.PerformChangeUnitStackingStart(this.WindowGroup, _selectedWindowsetIndex, ProductSelectionWindowset, firstWindowSet, oldWindowSet, out mullForSelection,
                                                                            out beforeStackingRulesDisplayedParameters);
                    #region DIALOG - Stacking Rules
                    StackingRules sr = new StackingRules(ProductSelectionWindowset, mullForSelection, this.Configuration.ConfiguratorAppConfig, new WeltaRia.BusinessLogic.NumericDisplayParameters(Configuration.DisplayMeasurementType, this.NumericDisplayParameters.BackendMeasurementType, CommonFunctions.GetTolerance(ZALDETIA.CommonLibrary.MeasurementTypesFractionTolerance.Sixteen))
                                                            , beforeStackingRulesDisplayedParameters);
                    // The rules dialog opens only when not hidden by config and the user has a
                    // choice; while it is open the Windows Forms cursor switches to default and
                    // back to waiting afterwards.
                    if (!this.Configuration.ConfiguratorAppConfig.HideStackingRules && sr.UserHasChoices())
                    {
                        c4.Cursor.Current = c4.Cursors.Default;
                        sr.ShowInTaskbar = false;
                        sr.ShowDialog();
                        c4.Cursor.Current = c4.Cursors.WaitCursor;
                    }
                    // A skipped dialog is not treated as cancelled unless its DialogResult is
                    // Cancel, so the change normally proceeds with the rules' default choice.
                    if (sr.DialogResult != System.Windows.Forms.DialogResult.Cancel)
                    {
                        StackingTypes flow = AddFormBusinessLogic.GetStackingLogicFlow(ProductSelectionWindowset, sr.eWideType);
                        if (flow == StackingTypes.Stack || flow == StackingTypes.TopSash)
                        {
                            // TopSash mulls one wide; Stack uses the lower set's NumberWide. For
                            // example, a base with NumberWide 3 gives 3 for Stack and 1 for
                            // TopSash.
                            AddFormBusinessLogic.DoMullXWide(this.WindowGroup, firstWindowSet, flow == StackingTypes.TopSash ? 1 : firstWindowSet.NumberWide, ProductSelectionWindowset,
                                                                mullForSelection, beforeStackingRulesDisplayedParameters, true, AnsweredBy.NA);
                        }
                        else if (flow == StackingTypes.Custom)
                        {
                            // A custom flow that the helper does not complete counts as a cancel
                            // and reverts the change.
                            if (!ConfigurationHelper.DoCustom(this.Configuration, this.AddFormBusinessLogic, beforeStackingRulesDisplayedParameters, NumericDisplayParameters, false))
                            {
                                confirmResult = false;
                            }
                        }
                    }
                    else
                    {
                        confirmResult = false;
                    }
                    #endregion 
                }
                else
                {
                    // The bottom position needs no stacking logic, so the change is only prepared
                    // and then finished below.
                    AddFormBusinessLogic.PerformChangeUnitNotStacking(ProductSelectionWindowset);
                }
                //cancelled out of stacking, so revert to original as if nothing happened.
                if (!confirmResult)
                {
                    // The original window set is put back at the same index, as if no change had
                    // started.
                    AddFormBusinessLogic.PerformChangeUnitCancel(this.WindowGroup, _selectedWindowsetIndex, originalWindowSet);
                    return false;
                }
                //confirm the stacking changes.
                AddFormBusinessLogic.PerformChangeUnitFinish(this.WindowGroup, ProductSelectionWindowset, _selectedWindowsetIndex);
                return true;
            }
            finally
            {
                // The cursor saved on entry is restored on every return path, including
                // exceptions.
                System.Windows.Input.Mouse.OverrideCursor = previousCursor;
            }
        }
        /// <summary>
        /// Abandons the change workflow: hides the accept/cancel bar, clears the change flags and
        /// returns to nomenclature mode for nomenclature brands or to DEC mode for others.
        /// </summary>
        private void butSecondaryRestore_Click(object sender, RoutedEventArgs e)
        {
            this.RevertControlClickMode();
            this.gridSecondaryAcceptCancel.Visibility = Visibility.Collapsed;
            this.WindowGroup.ChangingUnit = false;
            this.ChangeWorkflowIsForClearAnswers = false;
            if (WeltaRia.BusinessLogic.ConfigurationSessionHelper.IsNomenclatureBrand(this.Configuration, this.CurrentConfigurationBrandID))
            {
                this.SetInNomenclatureMode(true, false);
            }
            else
            {
                this.SetInDECMode(false, null);
            }
        }
        #endregion

        #endregion

    }
}
