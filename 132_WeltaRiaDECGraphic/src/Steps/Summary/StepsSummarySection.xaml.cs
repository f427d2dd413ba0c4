/*
 * Builds one collapsible section of the summary: a header plus a stack of question rows.
 * RefreshSummarySection fills the section from a step and stores that step's ID and open state.
 * Questions with differs breakouts become nested sections, which LoadDiffersSection fills with
 * indented sub-question rows under a sub-section style. Both loaders clear the stack first, so
 * calling either one again replaces the rows rather than adding to them.
 */
using System.Collections.ObjectModel;
using System.Windows;
using WeltaRia.BusinessLogic;
using System.Windows.Controls;
namespace WeltaRia.DECGraphic.Steps.Summary
{
    public partial class StepsSummarySection : UserControl
    {
        #region Private Variables
        /// <summary>
        /// Set only by RefreshSummarySection. It stays 0 for nested differs sections.
        /// </summary>
        private int _stepID;
        #endregion
        #region Constructor
        public StepsSummarySection()
        {
            this.InitializeComponent();
        }

        public StepsSummarySection(Collection<ResourceDictionary> mergedDictionary) : this()
        {
            if (null != mergedDictionary)
            {
                foreach (ResourceDictionary dictionary in mergedDictionary)
                {
                    this.Resources.MergedDictionaries.Add(dictionary);
                }
            }
        }
        #endregion

        #region Public Properties
        /// <summary>
        /// Forwards to the expander, so the parent control reads and sets the open state directly
        /// on the UI.
        /// </summary>
        public bool IsExpanded
        {
            get { return this.expanderSummarySection.IsExpanded; }
            set { this.expanderSummarySection.IsExpanded = value; }
        }

        public int StepID
        {
            get { return this._stepID; }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// The header reads "question: answer". Each sub-question becomes an indented row labelled
        /// with its DiffersVisualIndicator text. The first row has no separator, and a row shows
        /// the hard-stop image when its stop type is HardStop.
        /// </summary>
        public void LoadDiffersSection(QuestionInformation commonQuestion)
        {
            ClearControls();

            // spacing
            this.expanderSummarySection.SetResourceReference(Expander.StyleProperty, "StepsDiffersExpander");

            //main text
            this.textBlockSummarySectionName.Text = commonQuestion.QuestionText + ": " + commonQuestion.AnswerText;
            this.textBlockSummarySectionName.SetResourceReference(TextBlock.StyleProperty, "StepsSummarySubSectionNameTextBlock");

            bool hideSeparator = true;
            foreach (var question in commonQuestion.SubQuestions)
            {
                StepsSummaryQuestion summaryQuestion = new StepsSummaryQuestion(this.Resources.MergedDictionaries);
                summaryQuestion.Initialize(question.DiffersVisualIndicator, question.AnswerText, hideSeparator, true, question.StopType == ZALDETIA.CommonLibrary.StopTypeEnum.HardStop);
                this.stackPanelSummarySection.Children.Add(summaryQuestion);

                // Only the first row lacks a border, so separators appear between rows and not
                // above the first one.
                hideSeparator = false;
            }
        }

        /// <summary>
        /// A null step leaves the section empty but keeps the previous ID, header and expanded
        /// state.
        /// </summary>
        public void RefreshSummarySection(StepInformation step, bool expanded)
        {
            // cleanup
            this.ClearControls();

            if (null != step)
            {
                this._stepID = step.ID;
                this.textBlockSummarySectionName.Text = step.DisplayName.ToUpper();
                this.expanderSummarySection.IsExpanded = expanded;

                // insert the questions
                if (null != step.Questions && step.Questions.Count > 0)
                {
                    // Only plain rows clear this flag, so a nested differs section does not use it
                    // up. If a differs question comes first and a plain one follows, the plain one
                    // still has no separator.
                    bool hideSeparator = true;
                    foreach (var question in step.Questions)
                    {
                        if (question.HasDiffersBreakoutQuestions)
                        {
                            // The nested section shares this section's dictionaries, so the
                            // StepsDiffersExpander and sub-section styles can be found.
                            StepsSummarySection section = new StepsSummarySection(this.Resources.MergedDictionaries);
                            section.LoadDiffersSection(question);
                            this.stackPanelSummarySection.Children.Add(section);
                        }
                        else
                        {
                             StepsSummaryQuestion summaryQuestion = new StepsSummaryQuestion(this.Resources.MergedDictionaries);
                            summaryQuestion.Initialize(question.QuestionText, question.AnswerText, hideSeparator, false, question.StopType == ZALDETIA.CommonLibrary.StopTypeEnum.HardStop);
                            this.stackPanelSummarySection.Children.Add(summaryQuestion);
                            hideSeparator = false;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Removes only the rows. The header text, step ID and expanded state stay as they were.
        /// </summary>
        public void ClearControls()
        {
            if (null != this.stackPanelSummarySection.Children && this.stackPanelSummarySection.Children.Count > 0)
            {
                this.stackPanelSummarySection.Children.Clear();
            }
        }
        #endregion
    }
}
