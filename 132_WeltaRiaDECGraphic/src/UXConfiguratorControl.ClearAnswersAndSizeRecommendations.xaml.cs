using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Data;
using System.Windows.Documents;
using System.Windows.Input;
using System.Threading;
using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic;
using WeltaRia.Data;
using WeltaRia.DECGraphic.DecGraphicResources;
using System.Windows.Forms.Integration;
using System.Windows.Markup;

namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Interaction logic for UXConfiguratorControl.xaml
    /// </summary>
    public partial class UXConfiguratorControl : UserControl, IUnitIsCompleteDisplayHost
    {
        #region Event Handlers
        #region Application Level Event Handlers
        /// <summary>
        /// Opens up the PkScriptHistoryViewer window and shows everything we know from QAHistoryLog.
        /// </summary>
        /// <param name="sender">Object that sent the event.</param>
        /// <param name="e">EventArgs.</param>
        private void mnuViewLastRuleAll_Click(object sender, RoutedEventArgs e)
        {
            PkScriptHistoryList list = new PkScriptHistoryList("QAHistory");
            if (Configuration.WindowGroup != null)
            {
                // All history logs of the window group are merged into one list. Without a window
                // group, the empty list leads to the no-history message.
                foreach (PkScriptHistoryList historyList in ConfigurationSessionHelper.GetAllQAHistoryLogs(Configuration.WindowGroup, true, true))
                    list.AddRange(historyList);
            }

            if (list.Count > 0)
            {
                PkScriptHistoryViewer viewer = new PkScriptHistoryViewer(Configuration.FormIcon);
                viewer.Initialize(list);
                viewer.ShowDialog();
            }
            else
            {
                MessageBox.Show(DecGraphicResources.Strings.NoRuleHistoryMessage, DecGraphicResources.Strings.NoRuleHistoryCaption);
            }
        }

        /// <summary>
        /// Occurs when the user control has loaded.
        /// </summary>
        /// <param name="sender">Control that sent the event.</param>
        /// <param name="e">EventArgs.</param>
        private void UserControl_Loaded(object sender, RoutedEventArgs e)
        {
            // The history menus are added only when the configuration allows viewing script
            // history.
            if (Configuration != null && Configuration.ConfiguratorAppConfig.CanViewQAScriptHistory)
            {
                ContextMenuHelper contextHelper = new ContextMenuHelper(Configuration);
                contextHelper.AddContextMenu(imgLogo, mnuViewLastRule_Click, DecGraphicResources.Strings.ViewRulesToHideQuestionGroups);
                contextHelper.AddContextMenu(tbAnswersHeader, mnuViewLastRuleAnswerHeader_Click, DecGraphicResources.Strings.ViewRulesToHideAnswersInThisQuestion);
            }
            if (assessmentStrip != null)
            {//hides the image for compactness if the browser window size is too small.
                assessmentStrip.HideImagesIfNeeded();
            }
        }
        #endregion

        #region Clear Answers Event Handlers

        /// <summary>
        /// Occurs to determine whether or not the standard context menu should be shown.
        /// </summary>
        /// <param name="sender">Control that sent the event.</param>
        /// <param name="e">EventArgs.</param>
        private void tbAnswersHeader_ContextMenuOpening(object sender, ContextMenuEventArgs e)
        {
            // The menu may open only when a question is selected whose section is not Style,
            // Other, Frame or Product. Setting Handled to true stops the menu from opening.
            if (SelectedQuestion != null
                && SelectedQuestion.ParentSection.QuestionSectionInformation.SectionType != QuestionSectionType.Style
                && SelectedQuestion.ParentSection.QuestionSectionInformation.SectionType != QuestionSectionType.Other
                && SelectedQuestion.ParentSection.QuestionSectionInformation.SectionType != QuestionSectionType.Frame
                && SelectedQuestion.ParentSection.QuestionSectionInformation.SectionType != QuestionSectionType.Product)
            {
                //Override the context menu if we have a proper selected question that isn't in the situation where we won't show the prescribed warning
                e.Handled = false;
            }
            else
            {
                //Otherwise we don't want it to open
                e.Handled = true;
            }
        }

        /// <summary>
        /// Clears all answers in the product selection section and stays on the current style.
        /// </summary>
        /// <param name="sender">Control that sent the event.</param>
        /// <param name="e">EventArgs.</param>
        private void butClearAnswers_Click(Object sender, RoutedEventArgs e)
        {
            // Nothing is changed unless the user confirms with OK.
            if (CreateClearAnswersMessageBox())
            {
                // Cancel changes to balancer and window set options and clear tracking
                if (Configuration.UserConfigurationChanges != null)
                {
                    // Balancer changes are cancelled and the clear-answers tracking is reset
                    // before the answers are cleared.
                    Configuration.UserConfigurationChanges.CancelTracking(UserConfigurationChangeWorkflows.ConfiguratorBalancerClicked);
                    Configuration.UserConfigurationChanges.ClearTracking(UserConfigurationChangeWorkflows.ClearAnswers);
                }
                QuestionHeaderControlWPF section = ProductSelectionSection;

                // The method stops quietly when there is no section or no questions, so the
                // Children indexer below is never reached with an empty section.
                if (section == null || section.QuestionSectionInformation == null || section.QuestionSectionInformation.SubQuestions.Count == 0)
                    return;

                //The option is enabled based upon the ability to actually clear the answers. This just selects the proper question and fires the
                //clear answers event.
                int index = GetQuestionIndexToClearAnswers(section);
                // The chosen question is selected first. A null answer from the clear-answers
                // command then clears from that question on.
                SelectQuestion((QuestionControlWPF)ProductSelectionSection.stackPanelQuestions.Children[index], false, QuestionSelectedScrollBehavior.BringIntoView);
                SelectAnswer(null, true, AnsweredBy.ClearAnswersCommand);
                gridSecondaryAcceptCancel.Visibility = Visibility.Collapsed;
            }
        }

        /// <summary>
        /// Gets the question index that can have its answers cleared. This considers application configuration options.
        /// </summary>
        /// <param name="section">Section that holds the questions to check.</param>
        /// <returns>Index that can have its answers cleared.</returns>
        private int GetQuestionIndexToClearAnswers(QuestionHeaderControlWPF section)
        {
            // Check whether to clear answers until brand is found
            int index = 0;
            // The default is index 0. When brand-level clearing applies but no branch question
            // exists, the index stays 0.
            if (ClearAnswersUptoBrandLevel())
            {
                // Find the first branch question information (brand)
                foreach (QuestionInformation information in section.QuestionSectionInformation.SubQuestions)
                {
                    if (information.TreeNode != null && information.TreeNode.NodeType == Data.TreeNodeType.BranchQuestion)
                    {
                        index = section.QuestionSectionInformation.SubQuestions.IndexOf(information);
                        break;
                    }
                }
            }
            return index;
        }

        /// <summary>
        /// Determines whether or not the Clear Answers option should work from the beginning, or from the index of the brand level answer.
        /// </summary>
        /// <returns>Boolean if we start at the brand or index 0.</returns>
        private bool ClearAnswersUptoBrandLevel()
        {
            // If Starting Point is product and clear answers is selected, 
            // nothing needs to be done
            if (CurrentConfiguratorState == CurrentConfiguratorState.ConfiguratorType)
                return false;

            return Configuration.ConfiguratorAppConfig.ClearAnswersToBrand;
        }

        #endregion

        #region Alt Key Event Handlers

        /// <summary>
        /// Enables an access key to become triggered only when the ALT key is held down.
        /// </summary>
        /// <param name="sender">Sender that fired the event.</param>
        /// <param name="e">Contains event data.</param>
        private void RequireAltKey(object sender, AccessKeyPressedEventArgs e)
        {
            if (!e.Handled && e.Scope == null || e.Target == null)
            {
                // Without Alt held down, the target is cleared and the key is marked handled, so
                // an access key does not fire on a plain keypress.
                if (!Keyboard.IsKeyDown(Key.LeftAlt) && !Keyboard.IsKeyDown(Key.RightAlt))
                {
                    e.Target = null;
                    e.Handled = true;
                }
            }
        }
        #endregion

        #region View prompt and Clear Answers event handlers

        /// <summary>
        /// Checks to see if the application configuration is valid.
        /// </summary>
        /// <returns>Boolean if the configuration is valid.</returns>
        private bool hasConfiguratorAppConfig()
        {
            return Configuration != null && Configuration.ConfiguratorAppConfig != null;
        }

        /// <summary>
        /// Creates the message box to ask the user if they want to clear answers.
        /// </summary>
        /// <returns>Boolean if they proceed to clear answers.</returns>
        private bool CreateClearAnswersMessageBox()
        {
            bool result = false;
            FENMEROMessageBox messageDialog = new FENMEROMessageBox();
            messageDialog.Caption = DecGraphicResources.Strings.ClearAnswersMessageBoxCaption;
            messageDialog.Text = DecGraphicResources.Strings.ClearAnswersMessageBoxText;

            // Create the OK button
            FENMEROMessageBoxButton buttonOk = new FENMEROMessageBoxButton();
            buttonOk.Text = DecGraphicResources.Strings.ClearAnswersOkButtonText;
            buttonOk.Value = "Ok";
            buttonOk.HelpText = DecGraphicResources.Strings.ClearAnswersOkButtonHelpText;
            messageDialog.AddButton(buttonOk);

            // Create the cancel button
            FENMEROMessageBoxButton buttonCancel = new FENMEROMessageBoxButton();
            buttonCancel.Text = DecGraphicResources.Strings.ClearAnswersCancelButtonText;
            buttonCancel.Value = "Cancel";
            buttonCancel.HelpText = DecGraphicResources.Strings.ClearAnswersCancelButtonHelpText;
            messageDialog.AddButton(buttonCancel);

            // Decide if the action should continue
            if (messageDialog.Show() == buttonOk.Value)
            {
                result = true;
            }
            return result;
        }
        #endregion
        #endregion

        #region Size Recommendations

        #region Borderless Grid Event Handlers
        /// <summary>
        /// Handles the ScrollChanged event of the GridAnswerScroll control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.Windows.Controls.ScrollChangedEventArgs"/> instance containing the event data.</param>
        private void GridAnswerScroll_ScrollChanged(object sender, System.Windows.Controls.ScrollChangedEventArgs e)
        {
            Visibility childVisibilityHorizontal = GridAnswerScroll.ComputedHorizontalScrollBarVisibility;
            Visibility childVisibilityVertical = GridAnswerScroll.ComputedVerticalScrollBarVisibility;
            //Keep the scrolling synchronized
            if (GridWidthHeaderScrollBar.HorizontalOffset != GridAnswerScroll.HorizontalOffset)
            {
                GridWidthHeaderScrollBar.ScrollToHorizontalOffset(GridAnswerScroll.HorizontalOffset);
                // At the far right, with both scroll bars visible, a column as wide as the
                // vertical bar is added to the header grid. This is done on each such scroll
                // event, so columns pile up.
                if (childVisibilityHorizontal == Visibility.Visible && childVisibilityVertical == Visibility.Visible && GridAnswerScroll.HorizontalOffset == GridAnswerScroll.ScrollableWidth)
                {
                    //If there is a vscroll visible add a column to the header grid to make room for it on the bottom
                    ColumnDefinition horizontalScrollBarFix = new ColumnDefinition();
                    horizontalScrollBarFix.Width = new GridLength(SystemParameters.VerticalScrollBarWidth);
                    grdWidthHeaders.ColumnDefinitions.Add(horizontalScrollBarFix);
                }
            }
            if (GridHeightHeaderScrollBar.HorizontalOffset != GridAnswerScroll.VerticalOffset || GridAnswerScroll.VerticalOffset == 0)
            {
                GridHeightHeaderScrollBar.ScrollToVerticalOffset(GridAnswerScroll.VerticalOffset);
                // At the bottom, with both bars visible, a row as tall as the horizontal bar is
                // added to the header grid, again on each such event.
                if (childVisibilityHorizontal == Visibility.Visible && childVisibilityVertical == Visibility.Visible && GridAnswerScroll.VerticalOffset == GridAnswerScroll.ScrollableHeight)
                {
                    //If there is an hscroll visible add a row to the header grid to make room for it on the right side
                    RowDefinition verticalScrollBarFix = new RowDefinition();
                    verticalScrollBarFix.Height = new GridLength(SystemParameters.HorizontalScrollBarHeight);
                    grdHeightHeaders.RowDefinitions.Add(verticalScrollBarFix);
                }
            }
        }
        #endregion

        #region Standard Size Recommendations Top Header Methods
        /// <summary>
        /// Adds an answer to the first row.
        /// When the question info index has grown past the collection, add empty objects to the collection so that the object
        /// can be added into the proper index.
        /// </summary>
        /// <param name="collection">Collection to add the item to.</param>
        /// <param name="item">Item to be added to the collection.</param>
        /// <param name="index">Index in the collection to place the item.</param>
        private void AddAnswerToFirstCollection(List<GridAnswerControlWPF> collection, GridAnswerControlWPF item, int index)
        {
            // The slot is filled only when it lies past the end or holds null, so an item already
            // placed at that index is never replaced; the first control added for a position wins.
            if (collection.Count <= index || collection[index] == null)
            {
                if (collection.Count == index)
                {
                    //Add the item to the end of the collection
                    collection.Add(item);
                }
                else if (collection.Count < index)
                {
                    //Add null values until we get to the correct index, then add
                    for (int i = collection.Count; i < index; i++)
                    {
                        collection.Add(null);
                    }
                    collection.Add(item);
                }
                else
                {
                    //The slot at that index is empty, place the item there
                    collection[index] = item;
                }
            }
        }

        /// <summary>
        /// Adds the max text size to a collection. Only replacing it if the current size is larger.
        /// </summary>
        /// <param name="collection">Collection to add the size to.</param>
        /// <param name="size">Size to be added to the collection.</param>
        /// <param name="index">Index in the collection to place the size.</param>
        private void AddMaxTextSizeToCollection(List<double> collection, double size, int index)
        {
            // This keeps the widest text size per position. Gaps are padded with zero, so a later
            // call for that index always wins against the padding, since any positive size is
            // larger than zero.
            if (collection.Count == index)
            {
                //Add the item to the end of the collection
                collection.Add(size);
            }
            else if (collection.Count < index)
            {
                //Add zero values until we get to the correct index, then add
                for (int i = collection.Count; i < index; i++)
                {
                    collection.Add(0);
                }
                collection.Add(size);
            }
            else if (size > collection[index])
            {
                //It already exists at that index, replace it with the size, because it is larger
                collection[index] = size;
            }
        }
        #endregion

        #region Size Recommendation Helpers

        /// <summary>
        /// Prepares for spinning off a thread. Packs information for all threading.
        /// For non-in place editing,
        /// a clone of the window group is created and kept on hand.  This clone
        /// gets regenerated for each highlight change and stays modified
        /// with the changes.  For validating size recommendations also,
        /// a clone of the window group is created, kept on hand, regenerated
        /// for each highlight change and stays modified. </summary>
        /// <param name="recommendations">The standard size recommendations.</param>
        private void PrepareSizeRecommendationThreading(IStandardSizeRecommendationCollection recommendations)
        {
            // The snapshot is taken once and then reused by both workers. Both parameter objects
            // below point at this same snapshot, so each worker builds its own window group clone
            // from one shared starting state.
            if (m_oCurrentWindowGroupCloneSnapshot == null)
            {
                m_oCurrentWindowGroupCloneSnapshot = WindowGroup.GetSnapshotForClone();    
            }

            // create object which holds thread data
            m_oSizeRecommendationParams = new SizeRecommendationParams();

            m_oSizeRecommendationParams.WindowGroupSnapShot = m_oCurrentWindowGroupCloneSnapshot;

            // clone DataAccess because pk is not thread safe
            m_oSizeRecommendationParams.DataAccess = (IAppDataAccess)WindowGroup.DataAccess.Clone();
            // The generated set starts empty. The validation parameters below take this very
            // instance as the set to validate, so both workers work on the same collection object.
            m_oSizeRecommendationParams.SizeRecommendations = ConfigurationHelper.GetStandardSizeRecommendationCollection(null, null);
            m_oSizeRecommendationParams.PrevRecs = new ObservableCollectionAsync<IStandardSizeRecommendation>();
            // add previously generated SizeRecs
            foreach (IStandardSizeRecommendation temp in recommendations.Recommendations)
            {
                m_oSizeRecommendationParams.PrevRecs.Add(temp);
            }

            // create object which holds thread data
            m_oSizeRecommendationValidationParams = new SizeRecommendationValidationParams();

            m_oSizeRecommendationValidationParams.WindowGroupSnapShot = m_oCurrentWindowGroupCloneSnapshot;

            // clone DataAccess because pk is not thread safe
            m_oSizeRecommendationValidationParams.DataAccess = (IAppDataAccess)WindowGroup.DataAccess.Clone();
            m_oSizeRecommendationValidationParams.SizeRecommendationsToValidate = m_oSizeRecommendationParams.SizeRecommendations;
            // The caller's collection is the validation target. It is the same collection that the
            // answer list is bound to, so results written here become visible in the view.
            m_oSizeRecommendationValidationParams.ValidatedRecommendations = recommendations;

            // spin off a new thread
            if (m_oGenerateRecommendedSizesWorker == null)
            {
                m_oGenerateRecommendedSizesWorker = new BackgroundWorker();

                //Required to be able to cancel the 2 worker threads.
                m_oGenerateRecommendedSizesWorker.WorkerSupportsCancellation = true;

                m_oGenerateRecommendedSizesWorker.DoWork += new DoWorkEventHandler(m_oGenerateRecommendedSizesWorker_DoWork);
                m_oGenerateRecommendedSizesWorker.RunWorkerCompleted += new RunWorkerCompletedEventHandler(m_oGenerateRecommendedSizesWorker_RunWorkerCompleted);
            }
            if (m_oValidateRecommendedSizesWorker == null)
            {
                m_oValidateRecommendedSizesWorker = new BackgroundWorker();

                //Required to be able to cancel the 2 worker threads.
                m_oValidateRecommendedSizesWorker.WorkerSupportsCancellation = true;

                // Spinning off a new thread
                m_oValidateRecommendedSizesWorker.DoWork += new DoWorkEventHandler(m_oValidateRecommendedSizesWorker_DoWork);
                m_oValidateRecommendedSizesWorker.RunWorkerCompleted += new RunWorkerCompletedEventHandler(m_oValidateRecommendedSizesWorker_RunWorkerCompleted);
            }
        }

        /// <summary>
        /// Starts the generate and validate recommended size workers.
        /// </summary>
        /// <param name="TargetWindowset">The windowset to clone.</param>
        private void StartSizeRecommendationWorkers(AWindowset TargetWindowset)
        {
            StartGenerateRecommendedSizeWorker(TargetWindowset);
            StartValidateRecommendedSizeWorker(TargetWindowset);
        }

        /// <summary>
        /// Starts the generate recommended size worker.
        /// </summary>
        /// <param name="TargetWindowset">The windowset to clone.</param>
        private void StartGenerateRecommendedSizeWorker(AWindowset TargetWindowset)
        {
            // start thread if needed
            if (m_oGenerateRecommendedSizesWorker.IsBusy != true)
            {
                // The caller's culture and UI culture are passed along so that the worker formats
                // and reads numbers and text the same way as the UI thread.
                ThreadCultureParameters ps = new ThreadCultureParameters();
                ps.ThreadCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
                ps.ThreadUICulture = System.Threading.Thread.CurrentThread.CurrentUICulture;

                // The argument array order is fixed: parameters at 0, culture at 1 and target
                // windowset at 2. The DoWork handler unpacks it by these positions.
                object[] obj = new object[3];
                obj[0] = m_oSizeRecommendationParams;
                obj[1] = ps;
                obj[2] = TargetWindowset;
                // Start the asynchronous operation.
                m_oGenerateRecommendedSizesWorker.RunWorkerAsync(obj);
            }
            else
            {
                // This flag is read and cleared only in the completed handler.
                // AbortSizeRecommendations also clears it, so a rerun requested before an abort
                // does not fire.
                m_bRestartGetRecSize = true;
            }
        }

        /// <summary>
        /// Starts the validate recommended size worker.
        /// </summary>
        /// <param name="TargetWindowset">The windowset to clone.</param>
        private void StartValidateRecommendedSizeWorker(AWindowset TargetWindowset)
        {
            if (m_oValidateRecommendedSizesWorker.IsBusy != true)
            {
                // The progress bar shows activity only for the validation run. The validation
                // completed handler turns it off again.
                pbLooksSearchProgressBar.IsIndeterminate = true;

                ThreadCultureParameters ps = new ThreadCultureParameters();
                ps.ThreadCulture = System.Threading.Thread.CurrentThread.CurrentCulture;
                ps.ThreadUICulture = System.Threading.Thread.CurrentThread.CurrentUICulture;

                object[] obj = new object[3];
                obj[0] = m_oSizeRecommendationValidationParams;
                obj[1] = ps;
                obj[2] = TargetWindowset;
                // Start the asynchronous operation.
                m_oValidateRecommendedSizesWorker.RunWorkerAsync(obj);
            }
            else
            {
                m_bRestartApplySize = true;
            }
        }

        /// <summary>
        /// Spins off the generated recommended sizes worker thread.
        /// </summary>
        /// <param name="sender">The worker sending the event.</param>
        /// <param name="e">The DoWork event arguments.</param>
        private void m_oGenerateRecommendedSizesWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            // call business layer
            if (m_oGenerateRecommendedSizesWorker == null || m_oGenerateRecommendedSizesWorker.CancellationPending == false)
            {
                object[] obj = (object[])e.Argument;
                SizeRecommendationParams param = (SizeRecommendationParams)obj[0];
                ThreadCultureParameters ps = (ThreadCultureParameters)obj[1];
                AWindowset targetWindowset = obj[2] as AWindowset;

                // The culture must be set before the clone is built and the business layer is
                // called, so that everything created on this thread uses the caller's culture.
                ConfigurationSessionHelper.SetWorkerThreadCultureInfo(ps);

                // The business layer works on a clone built from the snapshot, never on the live
                // window group that the UI is editing.
                AWindowGroup windowgroup = Convertor.CreateWindowGroupClone(param.WindowGroupSnapShot, param.DataAccess, false);

                //Only create the parameters once, threads before were coming in and creating a copy, leaving it
                //null when a thread was still processing. Adding the parameters for a check to each thread creates
                //unnecessary copies. We must use the same thread, since we have multiple threads running at once
                //we need them to all access the same parametres, by using the same parameter there will not be conflicts
                //in the logic not knowing which thread wrote the answers.
                if (m_oGetSizeRecThreadParams == null)
                {
                    m_oGetSizeRecThreadParams = new GetRecommendedSizesParams();
                }

                m_oGetSizeRecThreadParams.StandardSizeRecommendations = param.SizeRecommendations;

                AWindowset clonedWindowset = null;

                // Every windowset is filled, but only the one whose ID matches the target becomes
                // the cloned windowset. When the target is null, as on a restart, none matches and
                // ClonedWS keeps the value from an earlier run.
                foreach (AWindowset ws in windowgroup.WindowSets)
                {
                    ws.FillWindowsWrap();

                    if (targetWindowset != null && ws.ID == targetWindowset.ID)
                    {
                        m_oGetSizeRecThreadParams.ClonedWS = clonedWindowset = ws;
                    }
                }

                // Previously generated recommendations are attached only when the target windowset
                // was found in the clone.
                if (clonedWindowset != null)
                {
                    m_oGetSizeRecThreadParams.PreviouslyGeneratedRecs = param.PrevRecs;
                }

                windowgroup.LibraryObject.GetRecommendedSizes(m_oGetSizeRecThreadParams);
            }
            else
            {
                // Setting Cancel marks the run as cancelled for the completed handler. The handler
                // does not check it, so restart handling still happens.
                e.Cancel = true;
            }
        }

        /// <summary>
        /// Spins off the validated recommended sizes worker thread.
        /// </summary>
        /// <param name="sender">The worker sending the event.</param>
        /// <param name="e">The DoWork event arguments.</param>
        private void m_oValidateRecommendedSizesWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            // call business layer
            if (m_oValidateRecommendedSizesWorker == null || m_oValidateRecommendedSizesWorker.CancellationPending == false)
            {
                object[] obj = (object[])e.Argument;
                SizeRecommendationValidationParams param = (SizeRecommendationValidationParams)obj[0];
                ThreadCultureParameters ps = (ThreadCultureParameters)obj[1];
                AWindowset targetWindowset = obj[2] as AWindowset;

                ConfigurationSessionHelper.SetWorkerThreadCultureInfo(ps);

                AWindowGroup windowgroup = Convertor.CreateWindowGroupClone(param.WindowGroupSnapShot, param.DataAccess, false);
                //Only create the parameters once, threads before were coming in and creating a copy, leaving it
                //null when a thread was still processing. Adding the parameters for a check to each thread creates
                //unnecessary copies. We must use the same thread, since we have multiple threads running at once
                //we need them to all access the same parametres, by using the same parameter there will not be conflicts
                //in the logic not knowing which thread wrote the answers.
                if (m_oApplySizeRecThreadParams == null)
                {
                    m_oApplySizeRecThreadParams = new ApplySizeRecommendationsParams();
                }

                foreach (AWindowset ws in windowgroup.WindowSets)
                {
                    ws.FillWindowsWrap();
                    if (targetWindowset != null && ws.ID == targetWindowset.ID)
                    {
                        m_oApplySizeRecThreadParams.ClonedWS = ws;
                    }
                }

                m_oApplySizeRecThreadParams.StandardSizeRecommendations = param.SizeRecommendationsToValidate;
                m_oApplySizeRecThreadParams.ValidatedRecommendations = param.ValidatedRecommendations;
                m_oApplySizeRecThreadParams.WindowGroupSnapShot = param.WindowGroupSnapShot;

                windowgroup.LibraryObject.ApplySizeRecommendation(m_oApplySizeRecThreadParams);
                // Awards are applied to the validated collection after ApplySizeRecommendation has
                // finished. Note that they use the original target windowset, not the cloned one.
                BusinessLogicQandA.RunSizeRecommendationEngineAwardApplication(param.ValidatedRecommendations, targetWindowset);
            }
            else
            {
                e.Cancel = true;
            }
        }

        /// <summary>
        /// Worker thread for generating the recommended size completed.
        /// </summary>
        /// <param name="sender">The worker sending the event.</param>
        /// <param name="e">RunWorkerCompleted event arguments.</param>
        private void m_oGenerateRecommendedSizesWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // The cancel flag is cleared once a run ends. Because the parameter object is reused,
            // a cancel left set by an abort would otherwise stop the next run at once.
            if (m_oGetSizeRecThreadParams != null)
            {
                //We handled this based on this bool inside the generate recommended sizes method
                //Basically we are memoizing to save processing time
                m_oGetSizeRecThreadParams.CancelPending = false;
            }

            if (m_bRestartGetRecSize)
            {
                m_bRestartGetRecSize = false;
                // A restart passes a null target. The worker then uses the stored parameters and
                // keeps whatever windowset was set before.
                StartGenerateRecommendedSizeWorker(null);
            }
            else
            {
                // Clearing the field makes PrepareSizeRecommendationThreading build a new worker
                // the next time round.
                m_oGenerateRecommendedSizesWorker = null;
            }
        }

        /// <summary>
        /// Worker thread for validating the recommended size completed.
        /// </summary>
        /// <param name="sender">The worker sending the event.</param>
        /// <param name="e">RunWorkerCompleted event arguments.</param>
        private void m_oValidateRecommendedSizesWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            pbLooksSearchProgressBar.IsIndeterminate = false;

            //Since the param objects are the same for all items and apply just goes by reference and processes slow than the
            //regen, the UI will get behind. If the validation is running, display this we have stopped
            CollectionViewSource.GetDefaultView(StandardSizeRecommendationAnswers.ItemsSource).Refresh();

            if (m_oApplySizeRecThreadParams != null)
            {
                //We handled this based on this bool inside the apply size recommendations method
                //Basically we are memoizing to save processing time
                m_oApplySizeRecThreadParams.CancelPending = false;
            }


            if (m_bRestartApplySize)
            {
                m_bRestartApplySize = false;
                // The restart uses a null target, just as the generate restart does.
                StartValidateRecommendedSizeWorker(null);
            }
            else
            {
                m_oValidateRecommendedSizesWorker = null;
            }
        }

        /// <summary>
        /// This aborts the size recommendation thread.
        /// It sets some member variables to null, cancels the threads, and sets
        /// some private members to null.
        /// </summary>
        private void AbortSizeRecommendations()
        {
            // The parameters are dropped and the restart flags are cleared before cancelling. This
            // way a completed handler that fires afterwards does not start another run.
            m_oSizeRecommendationParams = null;
            m_bRestartGetRecSize = false;
            if (m_oGenerateRecommendedSizesWorker != null)
            {
                // CancelAsync only sets CancellationPending, which DoWork checks once at its
                // start. A call that is already in the business layer sees only the CancelPending
                // flag set next.
                m_oGenerateRecommendedSizesWorker.CancelAsync();

                if (m_oGetSizeRecThreadParams != null)
                {
                    //We handled this based on this bool inside the generate recommended sizes method
                    //Basically we are memoizing to save processing time
                    m_oGetSizeRecThreadParams.CancelPending = true;
                }
            }

            m_oSizeRecommendationValidationParams = null;
            m_bRestartApplySize = false;
            if (m_oValidateRecommendedSizesWorker != null)
            {
                m_oValidateRecommendedSizesWorker.CancelAsync();

                if (m_oApplySizeRecThreadParams != null)
                {
                    //We handled this based on this bool inside the apply size recommendations method
                    //Basically we are memoizing to save processing time
                    m_oApplySizeRecThreadParams.CancelPending = true;
                }
            }
        }

        /// <summary>
        /// Sets the recommended sizes as the current answer set for the control.
        /// </summary>
        /// <param name="recommendations">The standard size recommendations.</param>
        /// <param name="CurrentQuestionInfo">The current question.</param>
        private void SetAnswersForStandardSizeRecommendations(IStandardSizeRecommendationCollection recommendations, QuestionControlWPF CurrentQuestionInfo)
        {
            // The plain answer panels are hidden, not collapsed, so they keep their layout space
            // while the recommendation view is shown.
            wrapPanelItems.Visibility = Visibility.Hidden;
            scrollWrapPanel.Visibility = Visibility.Hidden;
            StandardSizeRecommendations.Visibility = Visibility.Visible;
            // The answer list is bound to the default view of the collection. The filter and sort
            // settings further down act on that same view.
            StandardSizeRecommendationAnswers.ItemsSource = CollectionViewSource.GetDefaultView(recommendations.Recommendations);
            // Style swaps replace the resource in the first merged dictionary that contains the
            // key. They must happen before the tiles are shown, or the tiles pick up the old
            // style.
            SwapStyles(Resources.MergedDictionaries, m_sizeRecommendationTileStyle,"SizeRecommendationTileBorderStyle");
            SwapStyles(Resources.MergedDictionaries, m_sizeRecommendationBulletStyle,"SizeRecommendationMissingDimensionBulletStyle");
            // The converters are looked up by fixed dictionary position, 0 and 1. When the key is
            // absent or has another type, the lookup is null and the setting is skipped.
            SizeDifferenceConverter temp = Resources.MergedDictionaries[0]["SizeDifferenceConverter"] as SizeDifferenceConverter;
            if (temp != null)
            {
                temp.DisplayParams = NumericDisplayParameters;
            }
            QuestionValueConverter temp2 = Resources.MergedDictionaries[1]["QuestionValueConverter"] as QuestionValueConverter;
            if (temp2 != null)
            {
                temp2.DisplayParams = NumericDisplayParameters;
            }
            // The message shown while nothing has arrived yet is set before the workers start, and
            // the missing dimension list from any earlier run is cleared.
            recommendations.NoRecommendationsMessage = DecGraphicResources.Strings.SizeRecommendationGeneratingRecommendationsMessage;
            recommendations.MissingDimensions.ClearCollection();
            // The filter and sort choices are loaded only once. Later calls keep whatever the user
            // has selected.
            if (FilterTolerances.Items.IsEmpty == true)
            {
                FilterTolerances.ItemsSource = BusinessLogicQandA.GetStandardSizeRecommendationFilterTolerances(CurrentQuestionInfo.QuestionInfo.Windowset);
                if (FilterTolerances.Items.Count > 0)
                {
                    // The first tolerance is selected, so FilterRecommendation has a tolerance to
                    // apply from the start.
                    FilterTolerances.SelectedIndex = 0;
                }
            }
            if (SortMethod.Items.IsEmpty == true)
            {
                SortMethod.ItemsSource = BusinessLogicQandA.GetStandardSizeRecommendationSortMethods();
            }

            // The filter is set before the workers start, so results that arrive are filtered
            // right away.
            StandardSizeRecommendationAnswers.Items.Filter = FilterRecommendation;
            // Threading is prepared before DataContext is set and before the workers start,
            // because the start methods read the parameter fields created there.
            PrepareSizeRecommendationThreading(recommendations);
            // Awards are loaded only when the collection has none. A collection shown again from
            // cache keeps the awards it already has.
            if (recommendations.Awards == null) // check done for GV 3.2 release. Done only when entering dimensions step but not when cached is displayed
            {
                recommendations.Awards = BusinessLogicQandA.LoadAwards(CurrentQuestionInfo.QuestionInfo.Windowset);
            }

            StandardSizeRecommendations.DataContext = recommendations;
            StartSizeRecommendationWorkers(CurrentQuestionInfo.QuestionInfo.Windowset);
        }

        /// <summary>
        /// This applies the selected standard size recommendation.
        /// </summary>
        /// <param name="SelectedRecommendation">The selected standard
        /// size recommendation.</param>
        /// <param name="CurrentQuestionInfo">The current question
        /// information.</param>
        private void SelectStandardSizeRecommendation(
           IStandardSizeRecommendation SelectedRecommendation, QuestionInformation CurrentQuestionInfo)
        {
            // The previous override cursor is saved and restored after the call. No try/finally is
            // used, so an exception here leaves the wait cursor in place.
            Cursor currentCursor = Mouse.OverrideCursor;
            Mouse.OverrideCursor = Cursors.Wait;

            BusinessLogicQandA.ApplyStandardSizeRecommendation(CurrentQuestionInfo.Windowset, SelectedRecommendation);

            Mouse.OverrideCursor = currentCursor;
            // The wider refresh runs after the cursor has been restored.
            UpdateTheWorld(false, true, null, false, true, string.Empty, null);
        }

        /// <summary>
        /// Swaps the merged resources for the standard size recommendation styles
        /// Should this work be done elsewhere?  I argue no, given that there are several tiles that all are 
        /// represented of the same StandardSizeRecommendations XAML, including the ones for the existing window styles.
        /// </summary>
        /// <param name="MergedDictionaries">The resource dictionary Collection.</param>
        /// <param name="newStyle">The new style to use.</param>
        /// <param name="Key">The resource key.</param>
        private void SwapStyles(Collection<ResourceDictionary> MergedDictionaries, Style newStyle, string Key)
        {
            // Only the first dictionary that holds the key is changed. When no dictionary has it,
            // nothing is changed.
            foreach (ResourceDictionary MergedDictionary in MergedDictionaries)
            {
                if (MergedDictionary.Contains(Key))
                {
                    MergedDictionary[Key] = newStyle;
                    break;
                }
            }
        }

        /// <summary>
        /// This filters the item displayed in the filtered recommendation control.
        /// </summary>
        /// <param name="item">The filtered recommendation.</param>
        /// <returns>True if it should be displayed, false otherwise.</returns>
        private bool FilterRecommendation(object item)
        {
            bool show = true;
            IStandardSizeRecommendation recommendation = item as IStandardSizeRecommendation;
            // Items that are not recommendations are always shown.
            if (recommendation != null)
            {
                // A checkbox that is unchecked or indeterminate compares false to false, so it
                // passes everything. Only a checked box excludes recommendations.
                show = ExcludeLargerThan.IsChecked == false || recommendation.IsLargerThanIdeal == false;
                if (show == true)
                {
                    show = ExcludeCustomSizes.IsChecked == false || recommendation.ContainsCustomSizes == false;
                }
                // The tolerance applies even after the checkboxes have already hidden an item.
                // With no tolerance selected, no size limit is applied.
                IStandardSizeRecommendationFilterTolerance item2 = FilterTolerances.SelectedItem as IStandardSizeRecommendationFilterTolerance;
                if (item2 != null)
                {
                    show = show && recommendation.LargestDifference <= item2.Tolerance;
                }
            }
            return show;
        }

        /// <summary>
        /// This is called when the user presses the left mouse button to record this tile which the press was made on.
        /// </summary>
        /// <param name="sender">The control that sent the event.</param>
        /// <param name="e">MouseButton event data.</param>
        private void RecommendationTile_MouseDown(object sender, MouseButtonEventArgs e)
        {
            if (e.ChangedButton == MouseButton.Left)
            {
                BaseAnswerControlWPF control = e.Source as BaseAnswerControlWPF;
                if (control != null)
                {
                    IStandardSizeRecommendation recommendation = control.DataContext as IStandardSizeRecommendation;
                    if (recommendation != null)
                    {
                        m_selectedRec = recommendation;
                    }
                }
            }
        }

        /// <summary>
        /// This is called when the user releases the left mouse button.  
        /// If it is the same recommendation as the one originally pressed, there is a selected question
        /// and the question is not locked, the recommendation is selected.
        /// </summary>
        /// <param name="sender">The control that sent the event.</param>
        /// <param name="e">The event data.</param>
        private void RecommendationTile_MouseUp(object sender, MouseButtonEventArgs e)
        {
            if (e.ChangedButton == MouseButton.Left)
            {
                BaseAnswerControlWPF control = e.Source as BaseAnswerControlWPF;
                if (control != null)
                {
                    IStandardSizeRecommendation recommendation = control.DataContext as IStandardSizeRecommendation;
                    // The tile is selected only when the press and the release hit the same
                    // recommendation. A drag from one tile to another does nothing, and a release
                    // with no earlier press compares the tile against a null or stale value.
                    if (recommendation == m_selectedRec)
                    {
                        if (SelectedQuestion != null && SelectedQuestion.QuestionInfo.IsLocked == false)
                        {
                            SelectStandardSizeRecommendation(recommendation, SelectedQuestion.QuestionInfo);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// This is when the sort method selection is changed.  It will
        /// resort the displayed recommendations based upon the method selected
        /// either through the filter itself or through the comparer.
        /// </summary>
        /// <param name="sender">The control that caused the event (combo box).</param>
        /// <param name="e">The event data.</param>
        private void SortMethod_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Sort descriptions come first. The custom comparer is used only when the method lists
            // no properties. IsAscending is read by the same index as Properties, so it needs at
            // least as many entries.
            if (e.AddedItems.Count > 0)
            {
                IStandardSizeRecommendationSortMethod selectedMethod = e.AddedItems[0] as IStandardSizeRecommendationSortMethod;
                if (selectedMethod != null)
                {
                    // Old descriptions are cleared first, because they would otherwise take part
                    // in the new sort.
                    StandardSizeRecommendationAnswers.Items.SortDescriptions.Clear();
                    List<string> sortProperties = selectedMethod.Properties;

                    int propertyCount = sortProperties.Count;
                    if (propertyCount > 0)
                    {
                        for (int i = 0; i < propertyCount; i++)
                        {
                            StandardSizeRecommendationAnswers.Items.SortDescriptions.Add(new SortDescription(sortProperties[i], selectedMethod.IsAscending[i] ? ListSortDirection.Ascending : ListSortDirection.Descending));
                        }
                    }
                    else
                    {
                        IComparer comparer = selectedMethod.CustomComparer;
                        if (comparer != null)
                        {
                            ((ListCollectionView)CollectionViewSource.GetDefaultView(StandardSizeRecommendationAnswers.Items).SourceCollection).CustomSort = comparer;
                        }
                    }
                    CollectionViewSource.GetDefaultView(StandardSizeRecommendationAnswers.ItemsSource).Refresh();
                }
            }
        }

        /// <summary>
        /// This catches when the filter tolerance selection is changed
        /// and updates the displayed recommendations accordingly.
        /// </summary>
        /// <param name="sender">The control that caused the event.</param>
        /// <param name="e">The event data.</param>
        private void FilterTolerances_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            CollectionViewSource.GetDefaultView(StandardSizeRecommendationAnswers.ItemsSource).Refresh();
        }

        /// <summary>
        /// This catches when the larger than recommendation option is unchecked
        /// and update the displayed recommendations accordingly.
        /// </summary>
        /// <param name="sender">The control that caused the event.</param>
        /// <param name="e">The event data.</param>
        private void ExcludeLargerThan_Unchecked(object sender, RoutedEventArgs e)
        {
            CollectionViewSource.GetDefaultView(StandardSizeRecommendationAnswers.ItemsSource).Refresh();
        }

        /// <summary>
        /// This catches when the larger than recommendation option is checked
        /// and update the displayed recommendations accordingly.
        /// </summary>
        /// <param name="sender">The control that caused the event.</param>
        /// <param name="e">The event data.</param>
        private void ExcludeLargerThan_Checked(object sender, RoutedEventArgs e)
        {
            CollectionViewSource.GetDefaultView(StandardSizeRecommendationAnswers.ItemsSource).Refresh();
        }

        /// <summary>
        /// This oatches when the custom sizes option is checked and updates
        /// the displayed recommendations accordingly.
        /// </summary>
        /// <param name="sender">The control that caused the event (check box).</param>
        /// <param name="e">The event data.</param>
        private void ExcludeCustomSizes_Checked(object sender, RoutedEventArgs e)
        {
            CollectionViewSource.GetDefaultView(StandardSizeRecommendationAnswers.ItemsSource).Refresh();
        }

        /// <summary>
        /// This oatches when the custom sizes option is unchecked and updates
        /// the displayed recommendations accordingly.
        /// </summary>
        /// <param name="sender">The control that caused the event (check box).</param>
        /// <param name="e">The event data.</param>
        private void ExcludeCustomSizes_Unchecked(object sender, RoutedEventArgs e)
        {
            CollectionViewSource.GetDefaultView(StandardSizeRecommendationAnswers.ItemsSource).Refresh();
        }

        /// <summary>
        /// when the UXConfigurator control's grdAnswrCell grid (always BorderlessGridControl but hopefully it stays a Grid) Changes its size, 
        /// size of the cells for the answers needs to be changed.  
        /// </summary>
        /// <param name="sender">grdAnswrCell</param>
        /// <param name="e">Information about the size change.</param>
        private void grdAnswerCells_SizeChanged(object sender, SizeChangedEventArgs e)
        {
            ReSizeAnswerControlsForGrid();
        }
        #endregion

        #endregion
    }
}
