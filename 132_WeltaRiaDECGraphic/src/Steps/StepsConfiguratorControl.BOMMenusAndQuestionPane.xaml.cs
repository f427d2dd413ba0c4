using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Text.RegularExpressions;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.DEC;
using WeltaRia.DECGraphic.Steps.Pricing;
using WeltaRia.DECGraphic.Steps.Questions;

namespace WeltaRia.DECGraphic.Steps {
    /// <summary>
    /// Interaction logic for StepsConfiguratorControl.xaml
    /// </summary>
    public partial class StepsConfiguratorControl : UserControl {
        #region View Window Group information.

        private void DisplayViewBOMForm(string bom, string title) {
            using (ViewBom Bom = new ViewBom(bom, title)) {
                Bom.ShowInTaskbar = false;
                Bom.ShowDialog();
            }
        }
        #endregion View Window Group information.
        #region BOM & Hardware

        private void mnuMultiLevelBOMText_Click(object sender, RoutedEventArgs e) {
            DisplayMultiLevelBOMText();
        }

        /// <summary>
        /// Display the multi-level BOM in simple text format.
        /// </summary>
        private void DisplayMultiLevelBOMText() {
            // Display the wait cursor.
            Cursor currentCursor = Mouse.OverrideCursor;
            Mouse.OverrideCursor = Cursors.Wait;

            // The BOM is built while the wait cursor shows. The cursor is restored before the
            // modal viewer opens, so the viewer never shows a wait cursor.
            string bom = null;

            // The finally block puts the cursor back even if building the BOM throws.
            try {
                // Get the text multi-level bom.
                bom = BusinessLogicDEC.GetMultiLevelBOM(this.WindowGroup);
            }
            finally {
                // Make sure to restore the mouse cursor.
                Mouse.OverrideCursor = currentCursor;
            }

            // Display the multi-level bom in text format.
            DisplayViewBOMForm(bom, DecGraphicResources.Strings.ViewBOMTextCaption);
        }

        private void mnuMultiLevelBOMForm_Click(object sender, RoutedEventArgs e) {
            DECFormShared.DisplayMultiLevelBOMViewer(this.WindowGroup, this._configInfo.ConfiguratorAppConfig, _configInfo.ConfiguratorAppObject, true, this.SetMouseCursorToWait, this.RestoreMouseCursor);
        }

        /// <summary>
        /// This pair is passed to the shared display helpers so they can show a wait cursor while
        /// they work; the saved cursor comes back to RestoreMouseCursor as an object.
        /// </summary>
        private void SetMouseCursorToWait(out object MouseCursor) {
            MouseCursor = System.Windows.Input.Mouse.OverrideCursor;
            System.Windows.Input.Mouse.OverrideCursor = System.Windows.Input.Cursors.Wait;
        }
        private void RestoreMouseCursor(object MouseCursor) {
            System.Windows.Input.Mouse.OverrideCursor = (System.Windows.Input.Cursor)MouseCursor;
        }

        /// <summary>
        /// Allow the user to save the multi-level BOM to an xml file.
        /// </summary>
        /// <param name="sender">Object triggering the event.</param>
        /// <param name="e">Event arguments.</param>
        private void mnuMultiLevelBOMXML_Click(object sender, RoutedEventArgs e) {
            System.Windows.Forms.SaveFileDialog FileSave = new System.Windows.Forms.SaveFileDialog();
            FileSave.InitialDirectory = ".";
            FileSave.Filter = "All files (*.*)|*.*";
            FileSave.FilterIndex = 0;
            FileSave.OverwritePrompt = true;
            FileSave.RestoreDirectory = true;

            if (FileSave.ShowDialog() == System.Windows.Forms.DialogResult.OK) {
                System.IO.Stream Stream;

                // OpenFile can return null; in that case nothing is written.
                if ((Stream = FileSave.OpenFile()) != null) {
                    //Write the multi-level BOM in XML form.
                    System.IO.StreamWriter Writer = new System.IO.StreamWriter(Stream);

                    // The XML is written with StreamWriter's default encoding, UTF-8.
                    Writer.Write(BusinessLogicDEC.GetMultiBOMXML(this.WindowGroup));

                    Writer.Close();
                    Stream.Close();
                }
            }
        }

        /// <summary>
        /// Display the Pricing information in a form.
        /// </summary>
        /// <param name="sender">Object triggering the event.</param>
        /// <param name="e">Event arguments.</param>
        private void mnuPricingViewPrice_Click(object sender, RoutedEventArgs e) {
            DisplayPriceForm();
        }

        /// <summary>
        /// Display the price form with the current window group.
        /// </summary>
        private void DisplayPriceForm() {
            DECFormShared.DisplayViewPricingForm(this.WindowGroup, _configInfo.ConfiguratorAppConfig, _configInfo.ConfiguratorAppObject, true, this.SetMouseCursorToWait, this.RestoreMouseCursor);
        }

        /// <summary>
        /// Recalc Price Rules.
        /// </summary>
        /// <param name="sender">Object triggering the event.</param>
        /// <param name="e">Event arguments.</param>
        private void mnuSavePricingRule_Click(object sender, RoutedEventArgs e) {
            ConfigurationHelper.ReCalcPricingHistory(this.WindowGroup, _configInfo.ConfiguratorAppConfig, _configInfo.ConfiguratorAppObject, true);
        }

        /// <summary>
        /// Shows the DP Rating as calculated below in a message box.
        /// </summary>
        /// <param name="sender">Object triggering the event.</param>
        /// <param name="e">Event arguments.</param>
        private void mnuDPRating_Click(object sender, RoutedEventArgs e) {
            float DP = 0;
            float DPRating = 0;

            // Both values are filled by reference and shown as "rating/value", for example
            // "35/50".
            BusinessLogicDEC.GetDPValues(this.WindowGroup, ref DPRating, ref DP);

            MessageBox.Show(ParentWindow, DPRating.ToString() + "/" + DP.ToString());
        }

        /// <summary>
        /// Show the Performance Counters (if available)
        /// </summary>
        /// <param name="sender">Object triggering the event.</param>
        /// <param name="e">Event arguments.</param>
        private void mnuPerformanceCounters_Click(object sender, RoutedEventArgs e) {
            DisplayPerformanceCounters();
        }

        /// <summary>
        /// Show the Performance Counters (if available)
        /// </summary>
        private void DisplayPerformanceCounters() {
            // A null performance list means no counters were gathered, so the user is told how to
            // turn them on instead.
            if (this.WindowGroup.paradigmPerformanceList != null) {
                using (PerformanceListViewer Viewer = new ZALDETIA.CommonLibrary.PerformanceListViewer(this.WindowGroup.paradigmPerformanceList.GetSerialization())) {
                    Viewer.Icon = _configInfo.FormIcon;
                    Viewer.ShowInTaskbar = false;
                    Viewer.ShowDialog();
                }
            }
            else {
                MessageBox.Show(ParentWindow, DecGraphicResources.Strings.NoDataFoundMakeSureYouHaveOptionGeneratePerformanceCountersEnabledInTheConfigFile);
            }
        }

        /// <summary>
        /// Save NFRC rating history to csv file
        /// </summary>
        /// <param name="sender">Object triggering the event.</param>
        /// <param name="e">Event arguments.</param>
        private void mnuNFRCHistory_Click(object sender, RoutedEventArgs e) {
            ConfigurationHelper.SaveNFRCHistoryToCSV(this.WindowGroup);
        }

        /// <summary>
        /// mnuWindowGroupInformation_Click
        /// </summary>
        /// <param name="sender">Object triggering the event.</param>
        /// <param name="e">Event arguments.</param>
        private void mnuWindowGroupInformation_Click(object sender, RoutedEventArgs e) {
            DisplayWindowGroupInformation();
        }

        private void DisplayWindowGroupInformation() {
            //Show the window group information.
            using (fclsWindowInformation Info = new WeltaRia.DEC.fclsWindowInformation(this.WindowGroup)) {
                Info.Icon = _configInfo.FormIcon;
                Info.ShowInTaskbar = false;
                Info.ShowDialog();
            }
        }

        /// <summary>
        /// mnuSizingCalculations_Click - displays the sizing calculations generated by the product knowledge.
        /// </summary>
        /// <param name="sender">Object triggering the event.</param>
        /// <param name="e">Event arguments.</param>
        private void mnuSizingCalculations_Click(object sender, RoutedEventArgs e) {
            DisplaySizingCalculations();
        }

        private void DisplaySizingCalculations() {
            //Show information.
            List<List<NameValue>> SizingCalculationList = new List<List<NameValue>>();
            bool InformationToDisplay = false;

            // Every window's list is added, empty ones included, so each position in the list
            // stays matched to its window.
            foreach (AWindowset WindowSet in this.WindowGroup.WindowSets) {
                foreach (AWindow Window in WindowSet.Windows) {
                    // The form is shown if at least one window has sizing calculations.
                    if (Window.SizingCalculations.Count > 0) {
                        InformationToDisplay = true;
                    }
                    SizingCalculationList.Add(Window.SizingCalculations);
                }
            }

            if (!InformationToDisplay) {
                System.Windows.Forms.MessageBox.Show(DecGraphicResources.Strings.NoneOfTheUnitsInTheWindowGroupHaveSizingCalculationInfomormationGeneratedByTheProductKnowledge, DecGraphicResources.Strings.SizingCalculations, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Asterisk);
                return;
            }

            using (FormSizingCalculations SizingCalculationsForm = new FormSizingCalculations()) {
                SizingCalculationsForm.Initialize(_configInfo.FormIcon, SizingCalculationList);
                SizingCalculationsForm.ShowInTaskbar = false;
                SizingCalculationsForm.ShowDialog();
            }
        }

        /// <summary>
        /// mnuDescription_Click - displays the unit's description.
        /// </summary>
        /// <param name="sender">Object triggering the event.</param>
        /// <param name="e">Event arguments.</param>
        private void mnuDescription_Click(object sender, RoutedEventArgs e) {
            DisplayDescription();
        }

        private void DisplayDescription() {
            // Display the wait cursor.
            Cursor currentCursor = Mouse.OverrideCursor;
            Mouse.OverrideCursor = Cursors.Wait;

            try {
                // Display the description.
                DisplayViewBOMForm(BusinessLogicDEC.GetDescription(this.WindowGroup), DecGraphicResources.Strings.ViewDescriptionCaption);
            }
            finally {
                // Make sure to restore the mouse cursor.
                Mouse.OverrideCursor = currentCursor;
            }
        }

        /// <summary>
        /// mnuExportUnitToFile_Click - associated with the Export menu item.  Save the serialization of the window group to a file.  Includes the version number in the export.
        /// </summary>
        /// <param name="sender">Object triggering the event.</param>
        /// <param name="e">Event arguments.</param>
        private void mnuExportUnitToFile_Click(object sender, RoutedEventArgs e) {
            // The export carries the overall version number so an import can tell which version
            // produced it.
            DECFormShared.ExportConfigurationToFile(this.WindowGroup, this.SetMouseCursorToWait, this.RestoreMouseCursor, _configInfo.VersionInfo.OverallVerionNumber);
        }

        /// <summary>
        /// mnuExportUnitToClipboard_Click - associated with the Export Clipboard menu item.  Save the serialization of the window group to the clipboard.
        /// </summary>
        /// <param name="sender">Object triggering the event.</param>
        /// <param name="e">Event arguments.</param>
        private void mnuExportUnitToClipboard_Click(object sender, RoutedEventArgs e) {
            // Display the wait cursor.
            Cursor currentCursor = Mouse.OverrideCursor;
            Mouse.OverrideCursor = Cursors.Wait;
            try {
                // Save the info to the clipboard.
                System.Windows.Clipboard.SetDataObject(this.WindowGroup.GetSerialization(true, true, _configInfo.VersionInfo.OverallVerionNumber), true);

                //Recalculate mulls
                this.WindowGroup.CalcMullWindowGroups(false);
            }
            finally {
                // Make sure to restore the mouse cursor.
                Mouse.OverrideCursor = currentCursor;
            }
        }

        private void mnuImportUnitFromFile_Click(object sender, RoutedEventArgs e) {
            ImportUnit(true);
        }
        private void mnuImportUnitFromClipboard_Click(object sender, RoutedEventArgs e) {
            ImportUnit(false);
        }

        private void ImportUnit(bool fromFile) {
            // Any exception from clearing the selection, importing or refreshing is shown to the
            // user and then treated as a cancel of the configurator.
            try {
                // The selected-units view is closed before the import so the refresh that follows
                // works on the whole group.
                if (DisplayingQandAForSelectedUnits()) {
                    btnClearSelectedUnits_Click(null, null);
                }

                bool importSuccess;
                if (fromFile) {
                    importSuccess = DECFormShared.ImportUnitFromFile(this.WindowGroup, this.SetMouseCursorToWait, this.RestoreMouseCursor, _configInfo.VersionInfo.OverallVerionNumber);
                }
                else {
                    DECFormShared.ImportUnitFromClipboard(this.WindowGroup, _configInfo.VersionInfo.OverallVerionNumber);
                    importSuccess = true;
                }

                // The view is refreshed only after a successful file import. A declined file
                // import leaves the screen as it was.
                if (importSuccess) {
                    UpdateTheWorld(true, false, true, true);
                }
            }
            catch (Exception ex) {
                ZALDETIABox.Show(ex.Message, DecGraphicResources.Strings.ImportItem, System.Windows.Forms.MessageBoxButtons.OK, SystemIcons.Error);
                this.butCancel_Click(null, null);
            }
        }

        /// <summary>
        /// Combine or separate grille bars in one or more units.
        /// </summary>
        /// <param name="sender">Object triggering the event.</param>
        /// <param name="e">Event arguments.</param>
        private void mnuCombineGrilleBars_Click(object sender, RoutedEventArgs e) {
            DisplayCustomGrilleBars();
        }

        /// <summary>
        /// If user configurator or dealer had any changes to the grille bars, allow them to be combined on this form.
        /// </summary>
        private void DisplayCustomGrilleBars() {
            using (CustomGrilleBars CustomGrilleForm = new CustomGrilleBars()) {
                CustomGrilleForm.Icon = _configInfo.FormIcon;
                CustomGrilleForm.Initialize(this.WindowGroup);
                CustomGrilleForm.ShowInTaskbar = false;
                // The refresh runs only when the grille form closes with OK. The question pane is
                // not reset, so the user's place in the questions is kept.
                if (CustomGrilleForm.ShowDialog() == System.Windows.Forms.DialogResult.OK) {

                    //Update the world to refresh questions and drawings but do not reset question pane.
                    UpdateTheWorld(true, false, false, true);
                }
            }
        }

        private void mnuCopyMirrorGrilles_Click(object sender, RoutedEventArgs e) {
            DisplayCopyMirrorGrilles();
        }

        private void DisplayCopyMirrorGrilles() {
            string errorMessage;
            GrilleCopyMirrorForm.ShowCopyMirrorGrilleForm(this.WindowGroup, _configInfo.ConfiguratorAppConfig, ctrlDrawingContainer.SelectedImageID, true, out errorMessage);

            // The drawing is refreshed even when the copy or mirror fails, and any error is shown
            // after that.
            UpdateDrawing();

            if (!String.IsNullOrEmpty(errorMessage)) {
                System.Windows.Forms.MessageBox.Show(errorMessage, DecGraphicResources.Strings.GrilleCopyMirrorFailure, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
            }
        }

        private void UpdateDrawing() {
            // The drawing control is set up again first, so the highlight and update below work on
            // a fresh control.
            InitializeDrawingControl();

            // The drawing border may have been hidden; it is made visible so the new drawing can
            // be seen.
            if (brdUnitDrawing.Visibility == System.Windows.Visibility.Hidden) {
                brdUnitDrawing.Visibility = System.Windows.Visibility.Visible;
            }

            // If user is displaying window groups for specific units within the window group (the default normal scenario),
            // Keep track of the selected units in that pane that should be highlighted in the drawing.
            // Otherwise highlight all units.
            List<Guid> hilightUnits;
            // In the selected-units view only those units are highlighted. An empty list means the
            // whole group is highlighted.
            if (DisplayingQandAForSelectedUnits()) {
                hilightUnits = this.CurrentSelectedUnits;
            }
            else {
                hilightUnits = new List<Guid>();
            }

            // Highlight the selected units and update.
            ctrlDrawingContainer.SetSelectedImages(hilightUnits, true, false);
            ctrlDrawingContainer.UpdateDrawing(this.WindowGroup, Context, SubconfiguratorContextInformation, CurrentConfiguratorState);
        }

        private void mnuViewLastRuleAll_Click(object sender, RoutedEventArgs e) {
            // All question-and-answer history logs in the group are merged into one list. With no
            // window group, or no entries, a message is shown instead of the viewer.
            ZALDETIA.CommonLibrary.PkScriptHistoryList rulesList = new ZALDETIA.CommonLibrary.PkScriptHistoryList("QAHistory");

            if (_configInfo.WindowGroup != null) {
                foreach (ZALDETIA.CommonLibrary.PkScriptHistoryList groupLog in ConfigurationSessionHelper.GetAllQAHistoryLogs(_configInfo.WindowGroup, true, true)) {
                    rulesList.AddRange(groupLog);
                }
            }
            if (rulesList.Count > 0) {
                PkScriptHistoryViewer Viewer = new PkScriptHistoryViewer(_configInfo.FormIcon);
                Viewer.Initialize(rulesList);
                Viewer.ShowDialog();
            }
            else {
                MessageBox.Show(DecGraphicResources.Strings.NoRuleHistoryMessage, DecGraphicResources.Strings.NoRuleHistoryCaption, MessageBoxButton.OK, MessageBoxImage.None);
            }
        }
        #endregion Window Group

        /// <summary>
        /// The order matters: confirm first, leave the selected-units view, reset change tracking,
        /// and only then move back to product selection and clear from the chosen question.
        /// </summary>
        private void buttonClearAnswers_Click(object sender, RoutedEventArgs e) {
            if (this.CreateClearAnswersMessageBox()) {
                if (DisplayingQandAForSelectedUnits()) {
                    btnClearSelectedUnits_Click(null, null);
                }

                // Tracking for this clear is cancelled and any reset tracking is dropped, so the
                // clear itself is not recorded as a user change.
                if (_configInfo.UserConfigurationChanges != null) {
                    _configInfo.UserConfigurationChanges.CancelTracking(UserConfigurationChangeWorkflows.ClearAnswers);
                    _configInfo.UserConfigurationChanges.ClearTracking(UserConfigurationChangeWorkflows.ClearAnswers);
                }

                // Without product selection questions there is nothing to go back to, so only the
                // selection and tracking are reset.
                if (_productSelectionSection != null && _productSelectionSection.SubQuestions.Count > 0) {
                    int questionIndex = this.GetQuestionIndexToClearAnswers();

                    // Step 0 is the product selection step; it has to be selected before the
                    // answer at questionIndex can be cleared.
                    SelectStep(0, _configInfo.ConfiguratorAppConfig.ProductSelectionHeaderName, true);
                    // A null answer clears the chosen question. Questions after it are not touched
                    // here.
                    SelectAnswer(null, true, _productSelectionSection.SubQuestions[questionIndex]);
                }
            }
        }

        /// <summary>
        /// Returns 0, the first product selection question, unless clearing to brand level is on
        /// and a Brand node exists. In that case it returns the first Brand question, so the
        /// answers above the brand are kept.
        /// </summary>
        private int GetQuestionIndexToClearAnswers() {
            int questionIndex = 0;
            if (ClearAnswersUptoBrandLevel()) {
                foreach (QuestionInformation question in _productSelectionSection.SubQuestions) {
                    if (question.TreeNode != null && question.TreeNode.NodeType == TreeNodeType.Brand) {
                        // Only the first Brand question counts because the loop breaks here.
                        questionIndex = _productSelectionSection.SubQuestions.IndexOf(question);
                        break;
                    }
                }
            }

            return questionIndex;
        }

        /// <summary>
        /// Brand-level clearing is never used while adding a mullion; otherwise the application
        /// setting decides.
        /// </summary>
        private bool ClearAnswersUptoBrandLevel() {
            if (CurrentConfiguratorState == CurrentConfiguratorState.AddMullion) {
                return false;
            }

            return _configInfo.ConfiguratorAppConfig.ClearAnswersToBrand;
        }

        private bool CreateClearAnswersMessageBox() {
            bool clearAnswers = false;
            FENMEROMessageBox message = new FENMEROMessageBox();
            message.Caption = DecGraphicResources.Strings.ClearAnswersMessageBoxCaption;
            message.Text = DecGraphicResources.Strings.ClearAnswersMessageBoxText;
            FENMEROMessageBoxButton okButton = new FENMEROMessageBoxButton();
            okButton.Text = DecGraphicResources.Strings.ClearAnswersOkButtonText;
            okButton.Value = "Ok";
            okButton.HelpText = DecGraphicResources.Strings.ClearAnswersOkButtonHelpText;
            message.AddButton(okButton);

            FENMEROMessageBoxButton cancelButton = new FENMEROMessageBoxButton();
            cancelButton.Text = DecGraphicResources.Strings.ClearAnswersCancelButtonText;
            cancelButton.Value = "Cancel";
            cancelButton.HelpText = DecGraphicResources.Strings.ClearAnswersCancelButtonHelpText;
            message.AddButton(cancelButton);

            // Clearing goes ahead only when the returned value matches the OK button's value.
            // Closing the box in any other way counts as cancel.
            if (message.Show() == okButton.Value) {
                clearAnswers = true;
            }

            return clearAnswers;
        }

        #region Question Pane

        /// <summary>
        /// Scroll requests from child controls are swallowed unless auto advance set the flag, so
        /// focusing a question does not make the pane jump.
        /// </summary>
        private void stackPanelQuestions_RequestBringIntoView(object sender, RequestBringIntoViewEventArgs e) {
            // Prevent scrolling unless it is caused by auto advance.
            if (_scrollingFromAutoAdvance == false) {
                e.Handled = true;
            }
        }

        /// <summary>
        /// Only StepsQuestionWrapper children are yielded; any other child in the panel is skipped.
        /// </summary>
        private IEnumerable<StepsQuestionWrapper> EnumerateQuestionWrappers() {
            if (stackPanelQuestions.Children != null) {
                foreach (var child in stackPanelQuestions.Children) {
                    var result = child as StepsQuestionWrapper;
                    if (result != null) {
                        yield return result;
                    }
                }
            }
        }

        private void textBoxQuantity_LostFocus(object sender, RoutedEventArgs e) {
            HandleSaveTextEntryQuantity(true);
        }

        /// <summary>
        /// Update the quantity in the windowgroup upon exit of the quantity textbox.  Reject changes of less than zero.
        /// </summary>
        /// <param name="updateTheWorld">if true, recalculate the window group.</param>
        private void HandleSaveTextEntryQuantity(bool updateTheWorld) {
            // The quantity is only read or saved while its text box is shown, so a hidden box
            // never changes the window group's quantity.
            if (this.textBoxQuantity.Visibility == System.Windows.Visibility.Visible) {
                // oldQuantity holds the value that will end up stored. It starts as the current
                // quantity and is replaced only by an accepted entry.
                float oldQuantity = this.WindowGroup.Quantity;
                // This stays -1 when parsing fails, so the later check against oldQuantity still
                // differs and the text is rewritten.
                int newQuantity = -1;
                // Anything that is not a whole non-negative number, such as "abc", "2.5" or "-1",
                // is rejected and the box shows the stored quantity again.
                if (Int32.TryParse(this.textBoxQuantity.Text, out newQuantity) && newQuantity >= 0) {
                    // A positive entry always replaces the stored quantity, but zero is accepted
                    // only when the stored quantity is already zero. For example, with a stored 3,
                    // typing 5 stores 5 and typing 0 keeps 3; with a stored 0, typing 0 keeps 0.
                    if (newQuantity > 0 || oldQuantity == 0) {
                        oldQuantity = newQuantity;
                    }
                    // Maintain old quantity, <0 and 0 not allowed. 
                }
                else {
                    this.textBoxQuantity.Text = oldQuantity.ToString();
                }

                // The group and its dependent values are touched only when the stored quantity
                // really changes, so re-entering the same number does no recalculation.
                if (oldQuantity != this.WindowGroup.Quantity) {
                    this.WindowGroup.Quantity = oldQuantity;
                    // Only recalculate while configuring the unit.
                    if (updateTheWorld && this.CurrentConfiguratorState == CurrentConfiguratorState.Configuration) {
                        UpdateTheWorld(false, false, false, true);
                    }
                }
                else if (oldQuantity != newQuantity) {
                    // In case if user entered same number as current and text got resent maintain current quantity.
                    this.textBoxQuantity.Text = oldQuantity.ToString();
                }
            }
        }

        // Save the quantity when Enter is pressed.
        private void textBoxQuantity_PreviewKeyUp(object sender, KeyEventArgs e) {
            // Enter saves the quantity only in the Configuration state. In any other state the key
            // is left unhandled and the value is saved later on lost focus.
            if (this.textBoxQuantity.Visibility == System.Windows.Visibility.Visible) {
                if (e.Key == Key.Return || e.Key == System.Windows.Input.Key.Return) {
                    if (this.CurrentConfiguratorState == CurrentConfiguratorState.Configuration) {
                        HandleSaveTextEntryQuantity(true);
                        // Marking the key handled stops it from reaching other handlers once the
                        // quantity has been saved.
                        e.Handled = true;
                    }
                }
            }
        }
        #endregion

        #region Limitations
        private void ClearControlsForProductSelection() {
            // Clear messages.
            if (this.AllMessages != null) {
                this.AllMessages.Clear();
            }

            // Clear limitations.
            if (this.dockPanelLimitations != null && this.dockPanelLimitations.Children != null && this.dockPanelLimitations.Children.Count > 0) {
                // Limitation handlers are removed before the children are cleared, so the removed
                // controls no longer have handlers attached to them.
                this.ClearLimitationEventHanlders();
                this.dockPanelLimitations.Children.Clear();
            }
            if (_configInfo != null && _configInfo.WindowGroup != null) {
                // Customer pricing is shown only when it is enabled in the configuration and the
                // user lacks the security right that hides it. Otherwise the normal price is
                // updated for the product selection state.
                if (_configInfo.User != null && _configInfo.ConfiguratorAppConfig.ShowCustomerPricing &&
                    !(_configInfo.User.ValidateSecurity("HideCustomerPricingInWindowConfigurator"))) {
                        this.RefreshCustomerPricing(CurrentConfiguratorState.ProductSelection);
                } else {
                        this.stepsPricingControl.UpdatePrice(_configInfo.WindowGroup, _configInfo.ConfiguratorAppConfig, _configInfo.ConfiguratorAppObject, CurrentConfiguratorState.ProductSelection);
                }
            }

            this.ctrlDrawingContainer.ClearAdditionalDrawingButtons();
        }


        #endregion
    }
}
