/*
 * Hosts three ProductSearchControl grids on tabs, for saved, PK1 and PK2 nomenclature results,
 * plus a read-only text box for error messages. LoadData fills each grid whose data is non-null;
 * the saved grid is filled only when the testing class asks to compare saved data. It also shows
 * the result's nomenclature error text when the result reports no match. The two public static
 * compare methods build error text from two result sets without touching the UI, and they return
 * false with a message headed by the two labels. The private Load...CompareErrors methods append
 * similar text straight to the error box.
 */
using ZALDETIA.CommonLibrary;
using System;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;

namespace ZALDETIA.PKTesting
{
    public class ProductSearchResultsControl : UserControl
    {
        private const string sTotalOption = "Total Options ";
        private const string sExactMatches = "Exact Matches ";
        private const string sCompareErrors = "Error: {0} contains {1} mapped answers; {2} contains {3} mapped answers.";

        private System.ComponentModel.IContainer components;
        private TabControl ProductSearchResultsTabControl;
        private TabPage tpErrorMessages;
        private TabPage tpSavedProductSearch;
        private TabPage tpPK1;
        private TabPage tpPK2ProductSearchControl;
        private ProductSearchControl SavedProductSearchControl;
        private ProductSearchControl PK1ProductSearchControl;
        private ProductSearchControl PK2ProductSearchControl;
        private TextBox tbErrorMessages;

        public ProductSearchResultsControl()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Both arguments are dereferenced, so neither may be null. Nothing is cleared first: each
        /// grid replaces its own rows inside ProductSearchControl.LoadData, but the error box is
        /// overwritten only when NomenclatureMatches is false. A matching result therefore leaves
        /// earlier error text in place unless Clear was called before.
        /// </summary>
        public void LoadData(ResultData resultData, PkTestingClass pkTestingClass)
        {
            // put data in the product search control
            if (resultData.SavedNomenclaturePKTestData != null && pkTestingClass.CompareSavedData)
            {
                SavedProductSearchControl.LoadData(resultData.SavedNomenclaturePKTestData);
            }

            if (resultData.PK1NomenclaturePKTestData != null)
            {
                PK1ProductSearchControl.LoadData(resultData.PK1NomenclaturePKTestData);
            }
            if (resultData.PK2NomenclaturePKTestData != null)
            {
                PK2ProductSearchControl.LoadData(resultData.PK2NomenclaturePKTestData);
            }
            if (!resultData.NomenclatureMatches)
            {
                tbErrorMessages.Text = resultData.NomenclatureErrors;
            }
        }

        /// <summary>
        /// Clear the data fields for the tabs in the ProductSearchResultsControl.
        /// </summary>
        public void Clear()
        {
            // Empties the error box and every grid; the data each grid stored in
            // NomenclaturePKTestData is not reset.
            tbErrorMessages.Text = string.Empty;
            SavedProductSearchControl.Clear();
            PK1ProductSearchControl.Clear();
            PK2ProductSearchControl.Clear();
        }

        /// <summary>
        /// Appends to the error box, so repeated calls accumulate text. Two blank lines are added
        /// even when the counts agree, which leaves a gap with no message.
        /// </summary>
        private void LoadTotalOptionsCompareErrors(NomenclaturePKTestResultData testData, NomenclaturePKTestResultData comparedTestData, string testDataLabel, string comparedTestDataLabel)
        {
            StringBuilder errorMessages = new StringBuilder();

            // 1. Check to ensure the product configurations have the same number of mapped answers
            if (testData.GetNumberOfMappedAnswers() != comparedTestData.GetNumberOfMappedAnswers())
            {
                errorMessages.AppendFormat("{0} vs. {1}" + Environment.NewLine, testDataLabel, comparedTestDataLabel);
                // This local string hides the class constant of the same name, so the text used
                // here carries the "Total Options Error" prefix.
                string sCompareErrors = "Total Options Error: {0} contains {1} mapped answers; {2} contains {3} mapped answers.";
                errorMessages.AppendFormat(sCompareErrors, testDataLabel, testData.GetNumberOfMappedAnswers(), comparedTestDataLabel, comparedTestData.GetNumberOfMappedAnswers());
            }
            errorMessages.AppendLine();
            errorMessages.AppendLine();
            tbErrorMessages.AppendText(errorMessages.ToString());
        }

        /// <summary>
        /// Compares only the total mapped-answer counts. For example, counts 12 and 10 with labels
        /// PK1 and PK2 return false and give "PK1 vs. PK2", a newline, then "Total Options Error:
        /// PK1 contains 12 mapped answers; PK2 contains 10 mapped answers." Equal counts return
        /// true with an empty string.
        /// </summary>
        public static bool TotalOptionsCompare(NomenclaturePKTestResultData testData, NomenclaturePKTestResultData comparedTestData, string testDataLabel, string comparedTestDataLabel, out string errorMessages)
        {
            bool bRetVal = true;
            StringBuilder errorMessageStringBuilder = new StringBuilder();
            errorMessages = string.Empty;

            // 1. Check to ensure the product configurations have the same number of mapped answers
            if (testData.GetNumberOfMappedAnswers() != comparedTestData.GetNumberOfMappedAnswers())
            {
                string sCompareErrors = "Total Options Error: {0} contains {1} mapped answers; {2} contains {3} mapped answers.";
                errorMessageStringBuilder.AppendFormat(sCompareErrors, testDataLabel, testData.GetNumberOfMappedAnswers(), comparedTestDataLabel, comparedTestData.GetNumberOfMappedAnswers());
            }
            // The builder gains text only when the counts differ, so a non-empty builder is what
            // makes the result false.
            if (errorMessageStringBuilder.ToString() != String.Empty)
            {
                errorMessages = string.Format("{0} vs. {1}" + Environment.NewLine + "{2}", testDataLabel, comparedTestDataLabel, errorMessageStringBuilder.ToString());
                bRetVal = false;
            }
            return bRetVal;
        }

        /// <summary>
        /// Like LoadTotalOptionsCompareErrors, this appends to the error box and always adds two
        /// blank lines, but it writes no "vs." header line.
        /// </summary>
        private void LoadExactMatchesCompareErrors(NomenclaturePKTestResultData testData, NomenclaturePKTestResultData comparedTestData, string testDataLabel, string comparedTestDataLabel)
        {
            StringBuilder errorMessages = new StringBuilder();
            // 1. Check to ensure the product configurations have the same number of mapped answers
            if (testData.GetNumberOfMappedAnswers() != comparedTestData.GetNumberOfMappedAnswers())
            {
                string sCompareErrors = "Exact Matches Error: {0} contains {1} mapped answers; {2} contains {3} mapped answers.";
                errorMessages.AppendFormat(sCompareErrors, testDataLabel, testData.GetNumberOfMappedAnswers(), comparedTestDataLabel, comparedTestData.GetNumberOfMappedAnswers());
            }
            errorMessages.AppendLine();
            errorMessages.AppendLine();
            tbErrorMessages.AppendText(errorMessages.ToString());
        }

        /// <summary>
        /// Walks the test data's versions in first-seen order and handles each distinct version
        /// once. For each version it checks that every question mapped in testData also appears in
        /// comparedTestData for that version, with the same answer. The check runs one way only:
        /// questions found only in comparedTestData raise no error. Each version that fails appends
        /// its own block to errorMessages, so several versions can produce several blocks.
        /// </summary>
        public static bool ExactMatchesCompare(NomenclaturePKTestResultData testData, NomenclaturePKTestResultData comparedTestData, string testDataLabel, string comparedTestDataLabel, out string errorMessages)
        {
            bool bRetVal = true;
            List<string> parsedVersions = new List<string>();
            errorMessages = string.Empty;

            for (int testDataIndex = 0; testDataIndex < testData.NomenclatureAnswerVersion.Count; testDataIndex++)
            {
                // parsedVersions stops a version from being checked again when it occurs at
                // several indexes.
                if (!parsedVersions.Contains(testData.NomenclatureAnswerVersion[testDataIndex]))
                {
                    string productVersion = testData.NomenclatureAnswerVersion[testDataIndex];
                    parsedVersions.Add(productVersion);
                    StringBuilder errorMessagesStringBuilder = new StringBuilder();
                    int numMappedAnswersInFirst = testData.GetNumberOfMappedAnswers(productVersion);
                    int numMappedAnswersInSecond = comparedTestData.GetNumberOfMappedAnswers(productVersion);
                    // 2. Check that every Answer mapped in the test data is also mapped in the compared data, in the same way
                    List<string> testDataMappedAnswers;
                    List<string> testDataAnswerQuestions;
                    List<string> comparedDataMappedAnswers;
                    List<string> comparedDataAnswerQuestions;
                    // Answers and questions come back per version and are paired by index; the
                    // inner comparison relies on that pairing.
                    testData.GetVersionSpecificMappedData(productVersion, out testDataMappedAnswers, out testDataAnswerQuestions);
                    comparedTestData.GetVersionSpecificMappedData(productVersion, out comparedDataMappedAnswers, out comparedDataAnswerQuestions);
                    for (int i = 0; i < testDataAnswerQuestions.Count; i++)
                    {
                        // 2a. Check that the Question exists in the compared data
                        if (comparedDataAnswerQuestions.Contains(testDataAnswerQuestions[i]))
                        {
                            // 2b. Check that answer mapping for each question is the same
                            for (int j = 0; j < comparedDataAnswerQuestions.Count; j++)
                            {
                                // Every compared entry with a matching question is checked, so a
                                // question listed twice in the compared data can add one message
                                // for each differing duplicate.
                                if (comparedDataAnswerQuestions[j] == testDataAnswerQuestions[i])
                                {
                                    // For example, if question Q maps to "A" in testData and to
                                    // "B" in the compared data, the message reports "A" as not
                                    // mapped in the compared label's version.
                                    if (comparedDataMappedAnswers[j] != testDataMappedAnswers[i])
                                    {
                                        errorMessagesStringBuilder.AppendFormat("'{0}' was not mapped in {1}'s {2}.", testDataMappedAnswers[i], comparedTestDataLabel, productVersion);
                                        errorMessagesStringBuilder.AppendLine();
                                    }
                                }
                            }
                        }
                        else
                        {
                            // A question mapped in testData but missing for this version in the
                            // compared data is reported once, by its question text.
                            errorMessagesStringBuilder.AppendFormat("Question '{0}' was not found in {1}'s {2}.", testDataAnswerQuestions[i], comparedTestDataLabel, productVersion);
                            errorMessagesStringBuilder.AppendLine();
                        }
                    }
                    // if errors were encountered, set the errorMessages string with the errors and return false
                    if (errorMessagesStringBuilder.ToString() != String.Empty)
                    {
                        bRetVal = false;
                        // The += keeps the blocks from earlier versions, and each block opens with
                        // the two labels on their own line.
                        errorMessages += string.Format("{0} vs. {1}" + Environment.NewLine + "{2}", testDataLabel, comparedTestDataLabel, errorMessagesStringBuilder.ToString());
                    }
                }
            }
            return bRetVal;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ProductSearchResultsControl));
            this.ProductSearchResultsTabControl = new System.Windows.Forms.TabControl();
            this.tpErrorMessages = new System.Windows.Forms.TabPage();
            this.tbErrorMessages = new System.Windows.Forms.TextBox();
            this.tpSavedProductSearch = new System.Windows.Forms.TabPage();
            this.SavedProductSearchControl = new ZALDETIA.PKTesting.ProductSearchControl();
            this.tpPK1 = new System.Windows.Forms.TabPage();
            this.PK1ProductSearchControl = new ZALDETIA.PKTesting.ProductSearchControl();
            this.tpPK2ProductSearchControl = new System.Windows.Forms.TabPage();
            this.PK2ProductSearchControl = new ZALDETIA.PKTesting.ProductSearchControl();
            this.ProductSearchResultsTabControl.SuspendLayout();
            this.tpErrorMessages.SuspendLayout();
            this.tpSavedProductSearch.SuspendLayout();
            this.tpPK1.SuspendLayout();
            this.tpPK2ProductSearchControl.SuspendLayout();
            this.SuspendLayout();
            // 
            // ProductSearchResultsTabControl
            // 
            this.ProductSearchResultsTabControl.Controls.Add(this.tpErrorMessages);
            this.ProductSearchResultsTabControl.Controls.Add(this.tpSavedProductSearch);
            this.ProductSearchResultsTabControl.Controls.Add(this.tpPK1);
            this.ProductSearchResultsTabControl.Controls.Add(this.tpPK2ProductSearchControl);
            resources.ApplyResources(this.ProductSearchResultsTabControl, "ProductSearchResultsTabControl");
            this.ProductSearchResultsTabControl.Name = "ProductSearchResultsTabControl";
            this.ProductSearchResultsTabControl.SelectedIndex = 0;
            // 
            // tpErrorMessages
            // 
            this.tpErrorMessages.Controls.Add(this.tbErrorMessages);
            resources.ApplyResources(this.tpErrorMessages, "tpErrorMessages");
            this.tpErrorMessages.Name = "tpErrorMessages";
            this.tpErrorMessages.UseVisualStyleBackColor = true;
            // 
            // tbErrorMessages
            // 
            resources.ApplyResources(this.tbErrorMessages, "tbErrorMessages");
            this.tbErrorMessages.Name = "tbErrorMessages";
            this.tbErrorMessages.ReadOnly = true;
            // 
            // tpSavedProductSearch
            // 
            this.tpSavedProductSearch.Controls.Add(this.SavedProductSearchControl);
            resources.ApplyResources(this.tpSavedProductSearch, "tpSavedProductSearch");
            this.tpSavedProductSearch.Name = "tpSavedProductSearch";
            this.tpSavedProductSearch.UseVisualStyleBackColor = true;
            // 
            // SavedProductSearchControl
            // 
            resources.ApplyResources(this.SavedProductSearchControl, "SavedProductSearchControl");
            this.SavedProductSearchControl.Name = "SavedProductSearchControl";
            // 
            // tpPK1
            // 
            this.tpPK1.Controls.Add(this.PK1ProductSearchControl);
            resources.ApplyResources(this.tpPK1, "tpPK1");
            this.tpPK1.Name = "tpPK1";
            this.tpPK1.UseVisualStyleBackColor = true;
            // 
            // PK1ProductSearchControl
            // 
            resources.ApplyResources(this.PK1ProductSearchControl, "PK1ProductSearchControl");
            this.PK1ProductSearchControl.Name = "PK1ProductSearchControl";
            // 
            // tpPK2ProductSearchControl
            // 
            this.tpPK2ProductSearchControl.Controls.Add(this.PK2ProductSearchControl);
            resources.ApplyResources(this.tpPK2ProductSearchControl, "tpPK2ProductSearchControl");
            this.tpPK2ProductSearchControl.Name = "tpPK2ProductSearchControl";
            this.tpPK2ProductSearchControl.UseVisualStyleBackColor = true;
            // 
            // PK2ProductSearchControl
            // 
            resources.ApplyResources(this.PK2ProductSearchControl, "PK2ProductSearchControl");
            this.PK2ProductSearchControl.Name = "PK2ProductSearchControl";
            // 
            // ProductSearchResultsControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.ProductSearchResultsTabControl);
            this.Name = "ProductSearchResultsControl";
            this.ProductSearchResultsTabControl.ResumeLayout(false);
            this.tpErrorMessages.ResumeLayout(false);
            this.tpErrorMessages.PerformLayout();
            this.tpSavedProductSearch.ResumeLayout(false);
            this.tpPK1.ResumeLayout(false);
            this.tpPK2ProductSearchControl.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
