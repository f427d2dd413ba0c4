using WeltaRia.BusinessLogic;
using System;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.DECGraphic.Steps.Header
{
    public partial class StepsHeaderBreadCrumb : UserControl
    {
        public event SelectStepEventHandler SelectStep;

        public StepsHeaderBreadCrumb()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Rebuilds the step buttons and marks the selected step.
        /// </summary>
        /// <param name="stepSet">The steps to display.</param>
        /// <param name="selectedStepID">The ID of the selected step; updated to the step actually selected.</param>
        /// <param name="selectedStepName">The name of the selected step; updated to the step actually selected.</param>
        /// <param name="mergedDictionary">Resource dictionaries to merge into this control.</param>
        public void RefreshSteps(StepSetInformation stepSet, ref int? selectedStepID, ref string selectedStepName, Collection<ResourceDictionary> mergedDictionary)
        {
            // Dictionaries are merged only on the first call that supplies some, so later sets are
            // ignored.
            if (mergedDictionary != null && mergedDictionary.Count > 0 &&
                this.Resources.MergedDictionaries.Count <= 0)
            {
                foreach (var dictionary in mergedDictionary)
                {
                    this.Resources.MergedDictionaries.Add(dictionary);
                }
            }

            mainStackPanel.Children.Clear();
            StepsHeaderButton selectedButton = null;
            string firstButtonName = null;
            int? firstButtonID = null;
            StepsHeaderButton firstButton = null;
            int stepID;
            // With no step set definition, step IDs may not stay stable, so the selection is found
            // again by name. Among steps with the same name, the one whose ID matches comes first,
            // because false sorts before true.
            if (stepSet.StepSetDefinition == null && !string.IsNullOrEmpty(selectedStepName))
            {
                // Copied into locals because ref parameters cannot be used inside the lambda.
                string nameToFind = selectedStepName;
                int? idToFind = selectedStepID;

                var stepAtName = stepSet.Steps.Where(x => x.DisplayName == nameToFind).OrderBy(x => x.ID != idToFind).FirstOrDefault();
                if(stepAtName == null)
                {
                    selectedStepID = null;
                    selectedStepName = null;
                }
                else
                {
                    selectedStepID = stepAtName.ID;
                }
            }
            foreach (StepInformation step in stepSet.Steps)
            {
                stepID = step.ID;
                string stepName = step.DisplayName;
                var button = new StepsHeaderButton(stepName, this.Resources.MergedDictionaries, step.StopType);
                button.Tag = step;

                // Only the first step with a matching ID is selected.
                if (selectedButton == null)
                {
                    if (stepID == selectedStepID)
                    {
                        selectedButton = button;
                        selectedStepID = stepID;
                        selectedStepName = stepName;
                    }
                }

                button.Checked += new EventHandler(StepButton_Checked);
                mainStackPanel.Children.Add(button);

                if (firstButton == null)
                {
                    firstButton = button;
                    firstButtonName = stepName;
                    firstButtonID = stepID;
                }
            }

            //If they did not select a current step and we have some steps, lets preselect the first one...
            if (selectedButton == null)
            {
                selectedButton = firstButton;
                selectedStepID = firstButtonID;
                selectedStepName = firstButtonName;
            }

            if (selectedButton != null)
            {
                selectedButton.IsSelectedStep = true;
                selectedButton.BringIntoView();

                //Mark all steps prior to this one as previous still so we can blur them in the UI.
                for (int i = 0; i < mainStackPanel.Children.Count; i++)
                {
                    StepsHeaderButton headButton = (StepsHeaderButton)mainStackPanel.Children[i];
                    if (headButton == selectedButton)
                        break; //Done

                    headButton.IsPreviousStep = true;
                }
            }
        }

        #region Private Methods

        /// <summary>
        /// Handles the Checked event of the HeadButton control.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.EventArgs"/> instance containing the event data.</param>
        private void StepButton_Checked(object sender, EventArgs e)
        {
            // Buttons are dropped on every refresh but keep this handler, so the Children check
            // ignores buttons that are no longer shown.
            if (SelectStep != null)
            {
                StepsHeaderButton button = (StepsHeaderButton)sender;

                //Only fire the event if the selection has changed, otherwise we would get an event if they just mouse over
                //the button and threw off the positioning until they really clicked.
                if (button.IsChecked.GetValueOrDefault(false) &&
                    mainStackPanel.Children.Contains(button))
                {
                    var stepInformation = (StepInformation)button.Tag;
                    SelectStep(this, new SelectStepEventArgs(stepInformation.ID, stepInformation.DisplayName));
                }
            }
        }
        #endregion

        #region Public Method

        /// <summary>
        /// Counts every step button, so this is false only when the step set had no steps.
        /// </summary>
        public bool HasAnyVisibleSteps
        {
            get
            {
                return (mainStackPanel.Children.Count > 0);
            }
        }
        #endregion
    }
}
