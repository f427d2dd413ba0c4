namespace WeltaRia.DECGraphic
{
    using System;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Input;
    using DecGraphicResources;
    using System.Collections.Generic;
    using ZALDETIA.CommonLibrary;
    using WeltaRia.BusinessLogic;
    using WeltaRia.Data;
    using WeltaRia.DEC;
    using System.Collections;
    using DorroTo.RenderControl;
    using System.Linq;
    using System.Text;
    using ZALDETIA.CommonLibrary.Quotation;
    using WeltaRia.DECGraphic.CustomUIEvents;
    using ZALDETIA.CustomUIFramework.Regions;

    /// <summary>
    /// Interaction logic for UXConfiguratorControl.xaml
    /// </summary>
    public partial class UXConfiguratorControl : UserControl, IUnitIsCompleteDisplayHost
    {
        /// <summary>
        /// Display the Window Group Information
        /// </summary>
        private void DisplayWindowGroupInformation()
        {
            RevertControlClickMode();

            WeltaRia.DEC.fclsWindowInformation WindowInformation = new WeltaRia.DEC.fclsWindowInformation(WindowGroup);
            WindowInformation.Icon = Configuration.FormIcon;
            WindowInformation.ShowInTaskbar = false;
            WindowInformation.ShowDialog();
        }

        private void mnuPerformanceCounters_Click(object sender, RoutedEventArgs e)
        {
            DisplayPerformanceCounters();
        }

        private void DisplayPerformanceCounters()
        {
            RevertControlClickMode();

            if (WindowGroup.paradigmPerformanceList != null)
            {
                // The viewer is disposed when the dialog closes. A null performance list shows a
                // message instead of an empty viewer.
                using (ZALDETIA.CommonLibrary.PerformanceListViewer paradigmPerfomanceListDisplayForm = new ZALDETIA.CommonLibrary.PerformanceListViewer(WindowGroup.paradigmPerformanceList.GetSerialization()))
                {
                    paradigmPerfomanceListDisplayForm.Icon = Configuration.FormIcon;
                    paradigmPerfomanceListDisplayForm.ShowInTaskbar = false;
                    paradigmPerfomanceListDisplayForm.ShowDialog();
                }
            }
            else
            {
                MessageBox.Show(ParentForm, Strings.NoDataFoundMakeSureYouHaveOptionGeneratePerformanceCountersEnabledInTheConfigFile);
            }
        }

        private void mnuSizingCalculations_Click(object sender, RoutedEventArgs e)
        {
            DisplaySizingCalculations();
        }

        private void DisplaySizingCalculations()
        {
            RevertControlClickMode();

            List<List<NameValue>> allItems = new List<List<NameValue>>();

            bool bFoundOne = false;
            foreach (AWindowset ws in WindowGroup.WindowSets)
            {
                foreach (AWindow win in ws.Windows)
                {
                    // Every window's list is added, including empty ones, so allItems holds one
                    // entry per window in windowset order. The flag only decides whether any data
                    // exists to show.
                    if (win.SizingCalculations.Count > 0)
                    {
                        bFoundOne = true;
                    }

                    allItems.Add(win.SizingCalculations);
                }
            }

            // The dialog is opened only if at least one window has sizing data. A group with no
            // windows also ends here.
            if (!bFoundOne)
            {
                System.Windows.Forms.MessageBox.Show(Strings.NoneOfTheUnitsInTheWindowGroupHaveSizingCalculationInfomormationGeneratedByTheProductKnowledge,
                    Strings.SizingCalculations,
                    System.Windows.Forms.MessageBoxButtons.OK,
                    System.Windows.Forms.MessageBoxIcon.Asterisk);
                return;
            }

            WeltaRia.DEC.FormSizingCalculations forSizink = new WeltaRia.DEC.FormSizingCalculations();
            if (forSizink != null)
            {
                forSizink.Initialize(Configuration.FormIcon, allItems);
                forSizink.ShowInTaskbar = false;
                forSizink.ShowDialog();
                forSizink = null;
            }
        }

        private void mnuSavePricingRule_Click(object sender, RoutedEventArgs e)
        {
            ConfigurationHelper.ReCalcPricingHistory
            (
                windowGroup: this.WindowGroup,
                ConfiguratorConfig: this.Configuration.ConfiguratorAppConfig,
                ConfiguratorAppObject: this.Configuration.ConfiguratorAppObject,
                ForUXConfigurator: true
            );
        }

        private void mnuDescription_Click(object sender, RoutedEventArgs e)
        {
            DisplayDescription();
        }

        private void DisplayDescription()
        {
            RevertControlClickMode();

            System.Windows.Input.Cursor PreviousCursor = Mouse.OverrideCursor;
            // The previous override cursor is saved and restored in finally rather than reset to
            // null. This keeps an outer wait cursor in place and restores the cursor even if
            // building the description throws.
            Mouse.OverrideCursor = System.Windows.Input.Cursors.Wait;
            ViewBom description;
            try
            {
                description = new WeltaRia.DEC.ViewBom(BusinessLogicDEC.GetDescription(WindowGroup), Strings.ViewDescriptionCaption);
            }
            finally
            {
                Mouse.OverrideCursor = PreviousCursor;
            }

            if (description != null)
            {
                description.ShowInTaskbar = false;
                description.ShowDialog();
            }
        }

        private void mnuImportUnitFromFile_Click(object sender, RoutedEventArgs e)
        {
            RevertControlClickMode();

            try
            {
                // The screen is refreshed only when the import reports success. A false result,
                // such as a cancelled import, leaves the screen unchanged.
                if (WeltaRia.DEC.DECFormShared.ImportUnitFromFile(WindowGroup, SetMouseCursorToWait, RestoreMouseCursor, Configuration.VersionInfo.OverallVerionNumber))
                {
                    UpdateTheWorld(true, false, null, true, true);

                    bool _OnCloseQuote = false;
                    // The out flag is not needed here. Only the first auto-advance question is
                    // selected, scrolled to the middle.
                    QuestionControlWPF FirstAutoAdvanceQuestion = GetFirstAutoAdvanceQuestion(out _OnCloseQuote);
                    SelectQuestion(FirstAutoAdvanceQuestion, true, QuestionSelectedScrollBehavior.ScrollToMiddle);
                }
            }
            catch (Exception ex)
            {
                ZALDETIABox.Show(ex.Message, Strings.ImportItem, System.Windows.Forms.MessageBoxButtons.OK, System.Drawing.SystemIcons.Error);
                // On a failed import, the same path as the cancel button runs, closing the
                // configuration rather than keeping a partly imported group.
                butCancel_Click(null, null);
            }
        }

        private void mnuImportUnitFromClipboard_Click(object sender, RoutedEventArgs e)
        {
            RevertControlClickMode();

            try
            {
                // The clipboard import returns no result, so a refresh always follows unless it
                // throws.
                WeltaRia.DEC.DECFormShared.ImportUnitFromClipboard(WindowGroup, Configuration.VersionInfo.OverallVerionNumber);
                UpdateTheWorld(true, false, null, true, true);
                
                bool _OnCloseQuote = false;
                QuestionControlWPF FirstAutoAdvanceQuestion = GetFirstAutoAdvanceQuestion(out _OnCloseQuote);
                SelectQuestion(FirstAutoAdvanceQuestion, true, QuestionSelectedScrollBehavior.ScrollToMiddle);
            }
            catch (Exception ex)
            {
                ZALDETIABox.Show(ex.Message, Strings.ImportItem, System.Windows.Forms.MessageBoxButtons.OK, System.Drawing.SystemIcons.Error);
                butCancel_Click(null, null);
            }
        }

        private void mnuExportUnitToClipboard_Click(object sender, RoutedEventArgs e)
        {
            RevertControlClickMode();

            System.Windows.Input.Cursor PreviousCursor = Mouse.OverrideCursor;
            Mouse.OverrideCursor = System.Windows.Input.Cursors.Wait;
            try
            {
                // The second argument true asks the clipboard to keep the data after this
                // application exits, so a later session can import it.
                Clipboard.SetDataObject(WindowGroup.GetSerialization(true, true, Configuration.VersionInfo.OverallVerionNumber), true);

                // Now that we have a copy, strip the mulls off the copy of the window group that we have locally
                WindowGroup.CalcMullWindowGroups(false);
            }
            finally
            {
                Mouse.OverrideCursor = PreviousCursor;
            }
        }

        private void mnuExportUnitToFile_Click(object sender, RoutedEventArgs e)
        {
            RevertControlClickMode();

            WeltaRia.DEC.DECFormShared.ExportConfigurationToFile(WindowGroup, SetMouseCursorToWait, RestoreMouseCursor, Configuration.VersionInfo.OverallVerionNumber);
        }

        private void mnuConfiguratorOptions_Click(object sender, RoutedEventArgs e)
        {
            DisplayConfiguratorOptions();
        }

        private void DisplayConfiguratorOptions()
        {
            RevertControlClickMode();

            // This is always passed as false, and the dialog's value for it is never read back.
            bool bShowUnapprovedBFProducts = false;
            using (WeltaRia.DEC.FormConfiguratorOptions forConfigOptions = new WeltaRia.DEC.FormConfiguratorOptions(
                ApplicationPrefs.DECAcceptActions.AutoNone,
                false, //  UserCanChangeAcceptWithErrorsOption,
                ctrlDrawingContainer.ShowSimpleUnitDimensions, //  bShowSimpleUnitDimensions,
                this.Configuration.ConfiguratorAppConfig.AlwaysMaximizeConfigurator,
                this.ParentForm.ConfiguratorPreferences.PreserveConfiguratorSize,
                true,
                this.ParentForm.ConfiguratorPreferences.UpdatePreferencesOnAccept,
                bShowUnapprovedBFProducts))
            {
                forConfigOptions.ShowInTaskbar = false;
                // Preferences change only on OK. Cancel leaves every setting as it was.
                if (forConfigOptions.ShowDialog() == System.Windows.Forms.DialogResult.OK)
                {
                    ParentForm.ConfiguratorPreferences.PreserveConfiguratorSize = forConfigOptions.PreserveConfiguratorSize;
                    ParentForm.ConfiguratorPreferences.UpdatePreferencesOnAccept = forConfigOptions.UpdatePreferencesOnFinish;

                    bool bShowSimpleUnitDimensions = forConfigOptions.ShowSimpleUnitDimensions;
                    // A redraw happens only when the setting actually changed and the drawing is
                    // on screen. A hidden drawing picks up the new setting on its next display.
                    if (bShowSimpleUnitDimensions != ctrlDrawingContainer.ShowSimpleUnitDimensions)
                    {
                        ctrlDrawingContainer.ShowSimpleUnitDimensions = bShowSimpleUnitDimensions;
                        if (brdUnitDrawing.Visibility == Visibility.Visible)
                        {
                            // force re-display of drawing
                            UpdateTheWorld(false, false, null, false, true);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Handler for the Assessment Strip Control (identified by TQ) being minimized or expanded.
        /// </summary>
        private void assessmentStrip_MinimizeChanged(object sender, EventArgs e)
        {
            RevertControlClickMode();

            // m_bAutoMinimizedTabsMessagesWhenExpandedTQ records that expanding the strip
            // collapsed the tabs. Minimizing toggles the tabs back only when this code hid them.
            if (assessmentStrip.IsMinimized)
            {
                // user minimized the assessment area

                // IGNORE when m_bAutoMinimizedTabsMessagesWhenExpandedTQ == false -- just do existing behavior
                if (this.m_bAutoMinimizedTabsMessagesWhenExpandedTQ)
                {
                    ToggleWhetherTabControlDisplays();
                }
            }
            else
            {
                // Expanding 
                // Ignore if there is no tab control (nothing to collapse)
                // Ignore if the tab control is already hidden (not much to do)

                if (this.TabsAndMessagesControl == null || this.m_bTabControlCollapsed)
                {
                    // The flag is cleared when nothing was collapsed. A later minimize must not
                    // toggle open a tab control the user hid.
                    this.m_bAutoMinimizedTabsMessagesWhenExpandedTQ = false;
                    return;
                }

                // must be expanding to TQ false and tabs and messages are available and open
                this.m_bAutoMinimizedTabsMessagesWhenExpandedTQ = true;
                // The flag is set before the toggle, so the next minimize restores the tabs.
                ToggleWhetherTabControlDisplays();
            }
        }

        /// <summary>
        /// added TechQ window group that also performs assessment functions
        /// </summary>
        private AWindowGroup AssessmentWindowGroup
        {
            get;
            set;
        }

        private void InitializeAssessment()
        {
            // The cursor is restored in finally on every path. That includes the early return when
            // the strip is hidden and any exception from InitializeAssessment or LoadData.
            System.Windows.Input.Cursor PreviousCursor = Mouse.OverrideCursor;
            Mouse.OverrideCursor = System.Windows.Input.Cursors.Wait;
            try
            {
                this.AssessmentWindowGroup = WeltaRia.BusinessLogic.ConfigurationSessionHelper.InitializeAssessment(
                    configInfo: Configuration,
                    context: this.Context,
                    nextLIM: NextLIM,
                    subconfiguratorContextInformation: this.SubconfiguratorContextInformation);

                // If there is no TQ or if the TQ is associated with a product
                if (this.AssessmentWindowGroup == null || (NextLIM != null && NextLIM.TouchQuote != null && NextLIM.TouchQuote.ProductId > 0))
                {
                    this.assessmentStrip.Visibility = Visibility.Collapsed;
                    return;
                }

                // Select the viewmodel should be derived from the TQ.
                assessmentStrip.LoadData(
                    tileData: this.LoadAssessmentViewModel(),
                    LIM: NextLIM,
                    LI: NextLIM != null && NextLIM.LineItemCount() > 0 ? NextLIM.LineItems[0] as ZALDETIA.CommonLibrary.Quotation.clsLineItem : null,
                    Configuration: this.Configuration,
                    ParentWindow: this.ParentForm);
                assessmentStrip.Visibility = Visibility.Visible;
            }
            finally
            {
                Mouse.OverrideCursor = PreviousCursor;
            }
        }

        /// <summary>
        /// Reads the AssessmentWindowgroup, and loads the Assessment Strip tile collection. Each tile contains Header text,
        /// Answer text, an optional Answer image, an optional image indicating an assessment mismatch, and the QuestionSectionInformation
        /// itself, so that clicks may still display the section.
        /// </summary>
        private List<AssessmentTileViewModel> LoadAssessmentViewModel()
        {
            List<AssessmentTileViewModel> TileCollection = new List<AssessmentTileViewModel>();

            // With no assessment group, an empty tile list is returned rather than null. Callers
            // can enumerate it without checking.
            if (this.AssessmentWindowGroup == null)
            {
                return TileCollection;
            }

            List<Guid> SelectedWindowIDs;
            List<Guid> SelectedHorizontalMullIDs;
            WindowList SelectedWindows;
            List<Guid> SelectedVerticalMullIDs;
            MullList SelectedHorizontalMulls;
            List<Guid> SelectedOtherIDs;
            MullList SelectedVerticalMulls;
            BusinessLogicQandA.DetermineSelectedObjects(false, this.AssessmentWindowGroup, null, out SelectedWindowIDs, out SelectedHorizontalMullIDs, out SelectedWindows, out SelectedVerticalMullIDs, out SelectedHorizontalMulls, out SelectedOtherIDs, out SelectedVerticalMulls);

            // figure out where to display visual indications
            Dictionary<Guid, VisualIndicator> dWindows;
            Dictionary<AWindow, VisualIndicator> dWindowWindows;
            Dictionary<AWindowset, VisualIndicator> dWindowsets;
            BusinessLogicQandA.DetermineVisualIndicators(out dWindows, out dWindowWindows, out dWindowsets, SelectedWindows, SelectedHorizontalMulls, SelectedVerticalMulls);

            // Display type and fraction tolerance come from the shared NumericDisplayParameters.
            // The backend measurement type comes from the assessment group's data access, so its
            // values are converted from that group's units.
            NumericDisplayParameters modifiedParameters = new NumericDisplayParameters(NumericDisplayParameters.DisplayMeasurementType,
                                                                                      this.AssessmentWindowGroup.DataAccess.BackendMeasurementType,
                                                                                      NumericDisplayParameters.FractionTolerance);

            // Pull the question data from the Window Group, paying attention to sectioning information
            List<QuestionSectionInformation> TechQuestions = BusinessLogicQandA.GenerateDECModeQandA(
                new GenerateDecModeQandAParams(
                    SelectedWindowIDs,
                    SelectedWindows,
                    this.AssessmentWindowGroup,
                    new Dictionary<string, ZALDETIA.CommonLibrary.Preferences.clsPreferences>(),
                    new Dictionary<string, ZALDETIA.CommonLibrary.Preferences.clsPreferences>(),
                    new Dictionary<int, Guid>(),
                    false,
                    SelectedHorizontalMullIDs,
                    new Dictionary<Guid, Dictionary<int, Guid>>(),
                    modifiedParameters,
                    new Dictionary<Guid, Dictionary<Guid, Guid>>(),
                    new List<Guid>(),
                    dWindowWindows,
                    dWindows,
                    SelectedHorizontalMulls,
                    SelectedVerticalMulls,
                    new Dictionary<int, Guid>(),
                    new Dictionary<int, Guid>(),
                    -1,
                    new Dictionary<Guid, Dictionary<Guid, Guid>>(),
                    new Dictionary<Guid, Dictionary<Guid, Guid>>(),
                    Configuration.User,
                    false, //Don't process questions in neighboring window sets
                    false, false, false, false, false));


            // Review all of these sections. Any that either belong to the attribute group or in the case of the 'Additional Questions' section,
            // houses some questions.
            foreach (QuestionSectionInformation currentsection in TechQuestions)
            {
                // Only AttributeGroup and Additional sections become tiles. Every such section
                // gets a tile, even if no answer text was collected, in which case the tile shows
                // empty text.
                if (currentsection.SectionType == WeltaRia.BusinessLogic.QuestionSectionType.AttributeGroup || currentsection.SectionType == WeltaRia.BusinessLogic.QuestionSectionType.Additional)
                {
                    // In order to avoid confusion for the user, the Assessment Strip will omit locked questions in the additional section,
                    // because Locked Questions assume that any answers they provide initially will be automatically applied,
                    // and that the user will not have any additional information available about those questions.
                    bool IncludeLockedQuestions = !(currentsection.SectionType == WeltaRia.BusinessLogic.QuestionSectionType.Additional);
                    
                    // Each tile displays the combined answer text to all of the visible questions that have answers.
                    StringBuilder answertextbuilder = new StringBuilder();

                    // As a small courtesy, the tile will also house the image to the first answer in visual order, if it has one. Other images will not be displayed,
                    // since the space isn't available.
                    string imageuri = null;
                    foreach (QuestionInformation currentquestion in currentsection.EnumerateQuestions())
                    {
                        // Skip questions that have no answer text, are unanswered or are locked if appropriate
                        if (String.IsNullOrEmpty(currentquestion.AnswerText) || (currentquestion.IsLocked && !IncludeLockedQuestions) || currentquestion.IsDiffersBreakoutQuestion || currentquestion.IsUnanswered())
                        {
                            continue;
                        }

                        //Try using the current value of the question to get the text to display (normal case for user question).
                        string questiontext = null;
                        Question question = currentquestion.Question;
                        bool questionexists = (question != null);
                        if (questionexists)
                        {
                            string currentStringValue = question.CurrentStringValue;
                            if (!String.IsNullOrEmpty(currentStringValue))
                            {
                                // A value that is only whitespace, or the literal "Unanswered",
                                // skips the question entirely. It does not fall back to
                                // AnswerText.
                                if (currentStringValue == "Unanswered" || String.IsNullOrEmpty(currentStringValue.Trim()))
                                {
                                    //Skip this question if the current value is the UnansweredQuestionAnswer or a blank, don't
                                    //go through normal flow and try to find the answer text -- just skip it.
                                    continue;
                                }

                                questiontext = currentStringValue.Trim();
                            }
                        }

                        //If the current question value didn't produce text, check the AnswerText (some non-user
                        //dimension, so far).  AnswerText does not consider the UnansweredQuestionAnswer or "", so if it
                        //exists, it is useful.
                        if (questiontext == null)
                        {
                            // This is reached when the question is null or its CurrentStringValue
                            // is empty. Whitespace-only AnswerText trims to empty and adds
                            // nothing.
                            string answertext = currentquestion.AnswerText.Trim();
                            if (!String.IsNullOrEmpty(answertext))
                            {
                                questiontext = answertext;
                            }
                        }

                        //Now that we have the single answer text to be displayed...
                        if (questiontext != null && !String.IsNullOrEmpty(questiontext))
                        {
                            // Increment the string by a newline first, if there has been any text yet.
                            if (answertextbuilder.Length != 0)
                            {
                                answertextbuilder.AppendLine();
                            }

                            // Append the String
                            answertextbuilder.Append(questiontext);

                            // If we still don't have an image, and the current question has one, select it
                            if (imageuri == null && questionexists && question.CurrentAnswer != null && !String.IsNullOrEmpty(question.CurrentAnswer.HelpImage))
                            {
                                // The path is the images folder plus a backslash plus the file
                                // name. For "C:\img" and "a.png" this gives "C:\img\a.png".
                                imageuri = this.AssessmentWindowGroup.DataAccess.ConfiguratorImagesPath + "\\" + question.CurrentAnswer.HelpImage;
                            }
                        }
                    }

                    // After loading the owner, header, answers and image of this section, build new viewmodel object and add it to the collection
                    AssessmentTileViewModel NewTile = new AssessmentTileViewModel()
                    {
                        HeaderText = currentsection.SectionName,
                        AnswerText = answertextbuilder.ToString(),
                        AnswerImageURI = imageuri,
                        MismatchURI = null,
                        Section = currentsection
                    };
                    TileCollection.Add(NewTile);
                }
            }

            return TileCollection;
        }

        /// <summary>
        /// Update the layout of the assessment strip to note where mismatches appear.
        /// </summary>
        private void UpdateAssessmentMismatches()
        {
            // If the Assessment Window group is null, then there is nothing to do, since no tiles can display.
            // Also if they are currently editing a turn in an assessment, do not display the indicator
            if (this.AssessmentWindowGroup != null && this.NextLIM != null && this.NextLIM.TouchQuote != null && this.NextLIM.TouchQuote.ProductId < 1)
            {
                // Make sure the brand configuration settings are loaded at the assessment level
                ((WeltaRia.Data.IAppDataAccess)AssessmentWindowGroup.DataAccess).LoadBrandConfigurationFile();

                //There may be a selected windowset -- get its index if it's available, otherwise null
                int? OwnerIndex = null;
                // OwnerIndex is passed only when a windowset is selected. Otherwise it stays null,
                // and the index field is not consulted.
                if(_selectedWindowset!=null)
                {
                    OwnerIndex = _selectedWindowsetIndex;
                }

                // Consult a Business Logic method to determine the mismatches
                List<Tuple<QuestionGroup, Question>> determinedMismatches;
                List<Dimension> DimensionMismatches;
                AssessmentWindowSetMismatchType windowSetMismatchType;
                BusinessLogicNomenclature.DetermineAssessmentQAndAMismatches(
                    WindowGroup: this.WindowGroup, 
                    AssessmentWindowGroup: this.AssessmentWindowGroup, 
                    Mismatches: out determinedMismatches, 
                    DimensionMismatches: out DimensionMismatches, 
                    WindowSetMismatchType: out windowSetMismatchType,
                    OwnerIndex: OwnerIndex);
                    
                // Also pull the assessment column information
                List<AssessmentTQColumn> AssessmentColumns = null;

                // Notes are read from the first line item of the edited LIM. With no edited LIM,
                // or no line items, AssessmentColumns stays null and no tile gets a notes icon.
                if (Configuration.EditedLIM != null && Configuration.EditedLIM.LineItemCount() > 0)
                {
                    string notes = ((clsLineItem)Configuration.EditedLIM.LineItems[0]).LINotes;
                    
                    // Convert the notes property to an XmlDocument
                    if (!String.IsNullOrEmpty(notes))
                    {
                        // Exceptions may be thrown when loading improperly formatted content.
                        // To keep things alive, discard the document
                        System.Xml.XmlDocument NoteDocument = new System.Xml.XmlDocument();
                        // A malformed notes string only turns off the notes icons. Mismatch icons
                        // are still worked out from the business logic results above.
                        try
                        {
                            NoteDocument.LoadXml(notes);
                        }
                        catch
                        {
                            NoteDocument = null;
                        }

                        if (NoteDocument != null)
                        {
                            AssessmentColumns = NotesHelper.GetAssessmentColumnsFromXML(NoteDocument);
                        }
                    }
                }

                // After obtaining this data, List the expected mismatch symbol for each tile in the viewmodel,
                // using one of the URIs already loaded for the images. In this case, the images ignore mismatch data
                // for accessories.
                foreach (AssessmentTileViewModel currenttile in this.assessmentStrip.TileData)
                {
                    bool bMismatch = false;
                    bool bNotes = false;
                    // Additional tiles depend only on dimension mismatches, and any non-zero count
                    // marks them. Other tiles ignore dimension mismatches and match on the exact
                    // QuestionGroup instance.
                    if (currenttile.Section.SectionType == QuestionSectionType.Additional)
                    {
                        // In the Additional group, the accessories group decides to display an indicator
                        // by observing the list of conflicting dimensions (If any exist, display the indicator), ignoring
                        // the determinedMismatches list.
                        bMismatch = (DimensionMismatches.Count > 0);
                    }
                    else
                    {
                        // In other cases, the programmers should cycle through the determinedmismatches list, 
                        // looking for a list of question groups that houses the question group that owns the
                        // corresponding section. So far in practice this always means a one for one comparison, 
                        // with no need to compare the group hierarchy, but the possibility exists to build that out, later.
                        foreach (Tuple<QuestionGroup, Question> mismatch in determinedMismatches)
                        {
                            // There is no break, so the loop scans every mismatch. The result can
                            // only move from false to true, so the order of the mismatches does
                            // not matter.
                            if (mismatch.Item1 == currenttile.Section.QuestionGroup)
                            {
                                bMismatch = true;
                            }
                        }
                    }
                    // Also determine whether to show the Notes image for the current section.
                    if (AssessmentColumns != null)
                    {
                        // bNotes is overwritten for each column, so the break is what keeps a
                        // match. Without it, a later non-matching column would reset the flag to
                        // false. For an Additional tile, any one column of type Accessories is
                        // enough.
                        foreach (AssessmentTQColumn currentAssessmentColumn in AssessmentColumns)
                        {
                            if (currenttile.Section.SectionType == QuestionSectionType.Additional)
                            {
                                bNotes = currentAssessmentColumn.SpecialColumnType == AssessmentTQSpecialColumnType.Accessories;
                            }
                            else if(currenttile.Section.UniqueIdentifier == Guid.Empty || currentAssessmentColumn.ColumnID == Guid.Empty)
                            {
                                //If for whatever reason either of the id's from the current section or column are empty,
                                //fall back to previous behavior
                                bNotes = String.Equals(currentAssessmentColumn.Header, currenttile.Section.SectionName);
                            }
                            else
                            {
                                //Otherwise, compare the two id's directly
                                bNotes = currentAssessmentColumn.ColumnID == currenttile.Section.UniqueIdentifier;
                            }

                            if (bNotes)
                            {
                                break;
                            }
                        }
                    }

                    // Each call writes both URIs for every tile. A tile whose mismatch or note has
                    // gone away gets null, which clears any icon shown earlier.
                    currenttile.MismatchURI = bMismatch ? "pack://application:,,,/GeneralUI;component/resources/XPLimitationSoftStop50.png" : null;
                    currenttile.NotesURI = bNotes ? "pack://application:,,,/GeneralUI;component/resources/Notes.png" : null;
                }
            }
        }

        /// <summary>
        /// Sets the visibility and enabled state for the delete unit button. Visibility
        /// will be off unless we are running as a sub configurator, and also while saving a pattern.
        /// Enabled state is determined by the business logic from the state of the selections
        /// on the form.
        /// </summary>
        private void SetDeleteButtonEnabledAndVisibility(AWindowset SelectedWindowSet, bool AnyMullsSelected)
        {
            // Hide the delete unit button when it is not allowed in the current mode.
            if (this.SubconfiguratorContextInformation == null || Context == WeltaRia.BusinessLogic.ConfigurationSessionContexts.GeniusPatternSaving)
            {
                this.butDeleteUnit.Visibility = Visibility.Collapsed;
            }
            else
            {
                this.butDeleteUnit.Visibility = Visibility.Visible;
            }
            
            //Default to "delete unit" label
            this.butDeleteUnit.Content = Strings.RemoveUnit;
            this.butDeleteUnit.ToolTip = Strings.RemoveUnitTooltip;

            // Use the business logic infrastructure to determine whether or not to enable deletions
            this.butDeleteUnit.IsEnabled = WeltaRia.BusinessLogic.BusinessLogicDEC.CanWindowsetBeDeleted(
                        windowGroup: this.WindowGroup,
                        SelectedWindowSet: _selectedWindowset,
                        SelectedVerticalMullIDs: SelectedVerticalMullIDs,
                        SelectedHorizontalMullIDs: SelectedHorizontalMullIDs,
                        AnyMullsSelected: AnyMullsSelected,
                        wasBooked: WasBooked,
                        inSubConfigurator: this.SubconfiguratorContextInformation != null
                        );
        }

        /// <summary>
        /// Sets the enabled state and visibility for the MullUnitCopy button
        /// </summary>
        private void SetMullUnitCopyButtonEnabledAndVisibility()
        {
            this.butMullUnitCopy.Content = Strings.MullUnitCopy;

            // The copy-and-mull button needs a subconfigurator context. The plain mull button
            // below needs its absence. So the two buttons are never visible at the same time.
            if (this.SubconfiguratorContextInformation == null || 
                !ConfigurationHelper.CanMullUnit(this.WindowGroup, WasBooked, Configuration, ctrlDrawingContainer) || 
                MullingWorkflows.MullingWorkflow_CopyMull != WeltaRia.BusinessLogic.BusinessLogicDEC.GetMullingWorkflow(this.WindowGroup, Configuration.User, Configuration.Debug) || 
                !Configuration.ConfiguratorAppConfig.AllowCopyAndMull)
            {
                butMullUnitCopy.Visibility = Visibility.Collapsed;
            }
            else
            {
                butMullUnitCopy.Visibility = Visibility.Visible;
                // check this.WindowGroup to make sure that the window group can be drawn
                if (this.WindowGroup.UnableToDrawMe())
                {
                    // A group that cannot be drawn disables the button without running the copy
                    // analysis.
                    butMullUnitCopy.IsEnabled = false;
                }
                else
                {
                    // Check for whether or not the current selection produces a suggested unit/window to
                    // copy from. If so, run the all copy mull analysis and if that passes, enable the button.
                    AWindow windowToCopy = null;
                    AWindowset windowsetToCopy = null;
                    WeltaRia.BusinessLogic.BusinessLogicDEC.GetUnitToCopyFromCurrentSelection(_selectedWindowset, SelectedWindowIDs, this.WindowGroup, out windowsetToCopy, out windowToCopy);

                    bool bEnableButton = false;
                    // With no unit or window suggested by the current selection, the button stays
                    // disabled and the analysis is skipped.
                    if (windowsetToCopy != null || windowToCopy != null)
                    {
                        // Errors are suppressed because this only works out the button state. No
                        // message should appear while the selection changes.
                        bEnableButton = CanMullThisUnit(false, true, windowsetToCopy, windowToCopy, null);  //bSupressError = true
                    }

                    butMullUnitCopy.IsEnabled = bEnableButton;
                }

                // The tooltip is chosen after IsEnabled is final, so a disabled button explains
                // why it cannot be used.
                if (butMullUnitCopy.IsEnabled)
                {
                    butMullUnitCopy.ToolTip = Strings.MullUnitCopyToolTip;
                }
                else
                {
                    butMullUnitCopy.ToolTip = Strings.DisabledMullButtonMessage;
                }
            }
        }

        /// <summary>
        /// Sets the enabled state and visibility for the button responsible for Mulling mulled units (MullUnit)
        /// </summary>
        private void SetMullUnitButtonEnabledAndVisibility()
        {
            this.butMullUnit.Content = Strings.MullUnit;

            if (this.SubconfiguratorContextInformation != null || !ConfigurationHelper.CanMullUnit(this.WindowGroup, WasBooked, Configuration, ctrlDrawingContainer))
            {
                butMullUnit.Visibility = Visibility.Collapsed;
            }
            else
            {
                butMullUnit.Visibility = Visibility.Visible;
                // Only the Normal and MullMull workflows are considered. Copy-mull is handled by
                // the separate copy button.
                List<MullingActions> allowedMullingActions = WeltaRia.BusinessLogic.BusinessLogicDEC.DetermineAllowedMullingActions(
                                                                this.WindowGroup,
                                                                WasBooked,
                                                                Configuration.AddingStandard, //bool AddingStandard
                                                                Configuration.AddingWindowSetStandard, //bool AddingWindowSetStandard
                                                                false, //bool AddingSubconfigOption
                                                                false, //bool SubconfiguratorDisplaysBOM
                                                                new List<MullingWorkflows>() { MullingWorkflows.MullingWorkflow_Normal, MullingWorkflows.MullingWorkflow_MullMull }, //ICollection<MullingWorkflows> allowedWorkflows
                                                                Configuration.TokenID);

                butMullUnit.IsEnabled = MullingActionsContainsSupportedAction(allowedMullingActions);

                if (butMullUnit.IsEnabled == false)
                {
                    butMullUnit.ToolTip = Strings.DisabledMullButtonMessage;
                }
                else
                {
                    butMullUnit.ToolTip = Strings.MullButtonMessage;
                }
            }
        }

        private void SetCustomMullRegionEnabledAndVisibility()
        {
            // With no custom mull region, nothing is refreshed. When one exists, it receives the
            // current parameters through its event aggregator.
            if (m_CustomMullRegion != null)
            {
                m_CustomMullRegion.RegionEventAggregator.GetEvent<CustomMullRegionRefreshEvent>().Publish(GetCurrentCustomMullRegionParameters());
            }
        }

        /// <summary>
        /// displays the selected unit as it will appear in the estimate
        /// </summary>
        private void butViewImageLarge_Click(object sender, RoutedEventArgs e)
        {
            RenderControlConstructionParameters RenderControlParams = GetRenderControlConstructionParams(this.Configuration, false, Context, this.SubconfiguratorContextInformation);

            // The large drawing dialog is disposed when it closes. It is built from the current
            // prime containers and styles, so it shows the drawing as it is now.
            using (DisplayDrawingLarge ddLarge = new DisplayDrawingLarge(this.Configuration, RenderControlParams, ctrlDrawingContainer.PrimeContainers, CurrentStyles))
            {
                ddLarge.ShowDialog();
            }
        }

        /// <summary>
        /// copy and mull the current unit within the same window set
        /// </summary>
        private void butMullUnitCopy_Click(object sender, RoutedEventArgs e)
        {
            // The first argument true selects the copy-and-mull path. Assessment mulling is never
            // passed for copies.
            MullUnitLogic(true, false);
        }

        /// <summary>
        /// when the mull unit button is clicked
        /// </summary>
        private void butMullUnit_Click(object sender, RoutedEventArgs e)
        {
            // The plain mull path passes EnableAssessmentMulling through unchanged.
            MullUnitLogic(false, EnableAssessmentMulling);
        }
    }
}
