/*
 * Builds a vertical list of collapsible step sections from a step set and keeps each step's open
 * or closed state across rebuilds. RefreshSummaryControl merges the given resource dictionaries
 * once, records which step IDs are expanded, empties the panel, and then creates one section per
 * step, reopening those whose ID was recorded. ExpandSectionForStep opens the sections for one
 * step ID, collapses all the others and scrolls to the match. The step ID on each section is the
 * key shared by the refresh and expand paths.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Windows;
using WeltaRia.BusinessLogic;
using System.Windows.Controls;

namespace WeltaRia.DECGraphic.Steps.Summary
{
    public partial class StepsSummaryControl : UserControl
    {
        #region Constructor
        public StepsSummaryControl()
        {
            this.InitializeComponent();
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Sections are rebuilt from scratch, not updated in place, so expanded state survives only
        /// through the ID set. For example, if steps 3 and 7 were open and the new summary holds
        /// steps 3, 5 and 7, then 3 and 7 come back expanded and 5 comes back collapsed. A null or
        /// empty summary leaves the panel empty.
        /// </summary>
        public void RefreshSummaryControl(StepSetInformation summary, Collection<ResourceDictionary> mergedDictionary)
        {
            // do not add any resources here if they already exist in the ResourceDictionary of the parent control ie StepsControl
            if (null != mergedDictionary && this.Resources.MergedDictionaries.Count <= 0)
            {
                foreach (ResourceDictionary dictionary in mergedDictionary)
                {
                    this.Resources.MergedDictionaries.Add(dictionary);
                }
            }

            // This must run before ClearControls, because it reads the sections that ClearControls
            // removes.
            HashSet<int> expandedSteps = this.GetExpandedSteps();
            this.ClearControls();

            // create controls for the steps
            if (null != summary && null != summary.Steps && summary.Steps.Count > 0)
            {
                foreach (var step in summary.Steps)
                {
                    // Each new section gets this control's merged dictionaries so that its styles
                    // resolve the same way.
                    StepsSummarySection section = new StepsSummarySection(this.Resources.MergedDictionaries);
                    section.RefreshSummarySection(step, expandedSteps.Contains(step.ID));
                    this.stackPanelSummaryMain.Children.Add(section);
                }
            }
        }

        /// <summary>
        /// Every section whose ID matches is expanded and brought into view, and all other sections
        /// are collapsed. An ID that no section has collapses them all.
        /// </summary>
        public void ExpandSectionForStep(int stepID)
        {
            if (null != this.stackPanelSummaryMain.Children && this.stackPanelSummaryMain.Children.Count > 0)
            {
                foreach (UIElement element in this.stackPanelSummaryMain.Children)
                {
                    StepsSummarySection section = (StepsSummarySection)element;
                    if (section.StepID == stepID)
                    {
                        if (!section.IsExpanded)
                        {
                            section.IsExpanded = true;
                        }
                        // BringIntoView asks an enclosing scroll host, if there is one, to scroll
                        // this section into sight.
                        section.BringIntoView();
                    }
                    else
                    {
                        section.IsExpanded = false;
                    }
                }
            }
        }

        /// <summary>
        /// Each section empties its own rows before the panel drops the sections.
        /// </summary>
        public void ClearControls()
        {
            if (null != this.stackPanelSummaryMain.Children && this.stackPanelSummaryMain.Children.Count > 0)
            {
                foreach (UIElement element in this.stackPanelSummaryMain.Children)
                {
                    // clean out the old data
                    if (element is StepsSummarySection)
                    {
                        ((StepsSummarySection)element).ClearControls();
                    }
                }

                this.stackPanelSummaryMain.Children.Clear();
            }
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// Returns an empty set when the panel has no sections, so the first refresh opens nothing.
        /// </summary>
        private HashSet<int> GetExpandedSteps()
        {
            HashSet<int> expandedSteps = new HashSet<int>();

            if (null != this.stackPanelSummaryMain.Children && this.stackPanelSummaryMain.Children.Count > 0)
            {
                foreach (UIElement element in this.stackPanelSummaryMain.Children)
                {
                    StepsSummarySection section = (StepsSummarySection)element;
                    if (section.IsExpanded)
                    {
                        expandedSteps.Add(section.StepID);
                    }
                }
            }

            return expandedSteps;
        }
        #endregion
    }
}
