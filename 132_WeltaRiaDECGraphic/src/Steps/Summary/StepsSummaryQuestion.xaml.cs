/*
 * Shows one question and its answer as a summary row, with an optional separator border, a
 * five-space indent and a hard-stop image. Callers create the row with the parent's dictionaries
 * and then call Initialize with the row's text and flags.
 */
using System.Collections.ObjectModel;
using System.Windows;
using System.Windows.Controls;

namespace WeltaRia.DECGraphic.Steps.Summary
{
    public partial class StepsSummaryQuestion : UserControl
    {
        #region Constructor
        public StepsSummaryQuestion()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Copies the caller's dictionaries so that styles from the parent resolve here. A null
        /// collection leaves only the control's own resources.
        /// </summary>
        public StepsSummaryQuestion(Collection<ResourceDictionary> mergedDictionary) : this()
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

        #region Public Methods
        /// <summary>
        /// A zero border thickness removes the separator. The indent is added before the colon
        /// check, so "Age" with indent set becomes "     Age:", while "Age:" gets no second colon.
        /// A null, empty or whitespace answer collapses the answer line. Any other answer gets the
        /// same indent.
        /// </summary>
        public void Initialize(string firstRowText, string secondRowText, bool hideSeparator, bool indent, bool showImage)
        {
            if (hideSeparator)
            {
                borderSummaryQuestion.BorderThickness = new Thickness(0);
            }

            // indent
            string indentString = "";
            if (indent)
            {
                indentString = "     ";
            }

            // main question
            this.textBlockSummaryQuestionName.Text = indentString + firstRowText;
            if (!this.textBlockSummaryQuestionName.Text.EndsWith(":"))
            {
                this.textBlockSummaryQuestionName.Text = this.textBlockSummaryQuestionName.Text + ":";
            }

            // answer
            if (string.IsNullOrWhiteSpace(secondRowText))
            {
                this.textBlockSummaryAnswer.Visibility = Visibility.Collapsed;
            }
            else
            {
                this.textBlockSummaryAnswer.Text = indentString + secondRowText;
            }

            // hard stop image
            if (showImage)
            {
                this.imageSummaryQuestionHardStop.Visibility = Visibility.Visible;
            }
            else
            {
                this.imageSummaryQuestionHardStop.Visibility = Visibility.Collapsed;
            }
        }
        #endregion
    }
}
