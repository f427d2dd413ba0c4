/*
 * A WinForms dialog that lists the properties of a question, or of an answer within its question,
 * as name and value rows in a two-column details list. Each constructor builds the controls, takes
 * the window icon from the session parameters and then fills the list. LoadQuestion and LoadAnswer
 * clear the list, add a fixed set of rows through AddRow, and then append any extra fields from
 * BusinessLogicQandA for the current window group.
 */
using ZALDETIA.CommonLibrary;
using WeltaRia.BusinessLogic;
using System;
using System.Windows.Forms;


namespace WeltaRia.DECGraphic
{
    /// <summary>
    /// Shows the details of a question or an answer.
    /// </summary>
    public class FormQuestionAnswerViewer : Form
    {
        // Required designer variable. 
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// Details-view list whose first column holds the field name and whose second column holds
        /// the value.
        /// </summary>
        private System.Windows.Forms.ListView listViewData;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;

        /// <summary>
        /// Initializes a new instance of the FormQuestionAnswerViewer class.
        /// </summary>
        /// <param name="question">The question.</param>
        /// <param name="sessionParameters">The session parameters.</param>
        public FormQuestionAnswerViewer(QuestionInformation question, CombinedProductSelectionAndDECConfiguration sessionParameters)
        {
            // Must come first, because listViewData is created here and the Load methods fill it.
            this.InitializeComponent();

            // sessionParameters is dereferenced here and in the Load methods, so it must not be
            // null.
            this.Icon = sessionParameters.FormIcon;

            this.LoadQuestion(question, sessionParameters);
        }

        /// <summary>
        /// Initializes a new instance of the FormQuestionAnswerViewer class.
        /// </summary>
        /// <param name="answer">The answer.</param>
        /// <param name="question">The question.</param>
        /// <param name="sessionParameters">The session parameters.</param>
        public FormQuestionAnswerViewer(AnswerTag answer, QuestionInformation question, CombinedProductSelectionAndDECConfiguration sessionParameters)
        {
            this.InitializeComponent();

            this.Icon = sessionParameters.FormIcon;

            this.LoadAnswer(answer, question, sessionParameters);
        }

        /// <summary>
        /// Loads the question.
        /// </summary>
        /// <param name="question">The question.</param>
        /// <param name="sessionParameters">The session parameters.</param>
        private void LoadQuestion(QuestionInformation question, CombinedProductSelectionAndDECConfiguration sessionParameters)
        {
            // BeginUpdate and EndUpdate bracket the many row additions so the list redraws once
            // rather than once per row.
            this.listViewData.BeginUpdate();
            this.listViewData.Items.Clear();

            this.AddRow("Question Text", question.QuestionText);
            this.AddRow("Backend Name", question.BackendName);
            this.AddRow("Common Descriptor", question.CommonDescriptor);
            // The out value from the global-change lookup is discarded; only the returned name is
            // shown.
            this.AddRow("Global Change Name", question.GetQuestionNameForGlobalChanges(null, true, true, out _));
            this.AddRow("Answer Text", question.AnswerText);
            this.AddRow("Answer Override Display Text", question.AnswerOverrideDisplayText);
            this.AddRow("Brand ID", question.BrandID.ToString());
            // Shows both the enum name and its integer value joined by " | ", so the row reads as
            // the name followed by the underlying number.
            this.AddRow("Question Class", question.QuestionClass.ToString() + " | " + Convert.ToInt32(question.QuestionClass).ToString());
            this.AddRow("Record ID", question.GetQuestionRecordID());
            this.AddRow("Unique ID", question.UniqueIdentifier.ToString());
            this.AddRow("Is Differs Breakout Question", question.IsDiffersBreakoutQuestion.ToString());
            this.AddRow("Differs Breakout Index", question.DiffersBreakoutIndex.ToString());
            this.AddRow("Differs Visual Indicator", question.DiffersVisualIndicator);
            this.AddRow("Display Answers Differ", question.DisplayAnswersDiffer.ToString());
            this.AddRow("Has Differs Breakout Questions", question.HasDiffersBreakoutQuestions.ToString());
            this.AddRow("Entered Via Text Box", question.EnteredViaTextBox.ToString());
            // The null-conditional lets a missing question type show as an empty value instead of
            // throwing.
            this.AddRow("Question Type", question.QuestionType?.ToString());
            this.AddRow("Is Free Numeric", question.IsFreeNumeric.ToString());
            this.AddRow("Convert UOM", question.ConvertUOM.ToString());
            this.AddRow("Obscure Answer", question.ObscureAnswer.ToString());
            this.AddRow("Is Locked", question.IsLocked.ToString());
            this.AddRow("Matches Preference", question.MatchesPreference.ToString());
            this.AddRow("Does Not Match Preference", question.DoesNotMatchPreference.ToString());
            this.AddRow("Is Unanswered", question.IsUnanswered().ToString());
            this.AddRow("Stop Type", question.StopType.ToString());
            this.AddRow("Wrapping Index", question.WrappingIndex?.ToString());

            // Both info-link values come back through out parameters and are shown as separate
            // rows.
            question.GetInfoLinkInformation(out String infoLinkURL, out String infoLinkIconURL);
            this.AddRow("Info Link", infoLinkURL);
            this.AddRow("Info Link Icon", infoLinkIconURL);

            this.AddRow("Marketing Text", question.GetMarketingText());
            // The session's data-access table is indexed by the question's brand ID, and the entry
            // is cast to read its configurator image path.
            this.AddRow("Image Base Path", ((WeltaRia.Data.IDataAccess)sessionParameters.AllDataAccess.All[question.BrandID]).ConfiguratorImagesPath);

            var extraQuestionFields = BusinessLogicQandA.LoadExtraFieldsForQuestion(question, sessionParameters.AllDataAccess, sessionParameters.WindowGroup);

            // A null result means there are no extra fields; otherwise each key/value pair becomes
            // one row in its returned order.
            if (extraQuestionFields != null)
            {
                foreach (var pair in extraQuestionFields)
                {
                    this.AddRow(pair.Key, pair.Value);
                }
            }

            this.listViewData.EndUpdate();
        }

        /// <summary>
        /// Loads the answer.
        /// </summary>
        /// <param name="answer">The answer.</param>
        /// <param name="question">The question.</param>
        /// <param name="sessionParameters">The session parameters.</param>
        private void LoadAnswer(AnswerTag answer, QuestionInformation question, CombinedProductSelectionAndDECConfiguration sessionParameters)
        {
            this.listViewData.BeginUpdate();
            this.listViewData.Items.Clear();

            this.AddRow("Answer Text", answer.AnswerText);
            this.AddRow("Backend Name", answer.BackendName);
            // The answer's brand ID can be null while the question's cannot, so both are shown to
            // compare them.
            this.AddRow("Answer Brand ID", answer.BrandID?.ToString());
            this.AddRow("Question Brand ID", question.BrandID.ToString());
            this.AddRow("Info Link", answer.InfoLinkURLRespectingOverrides);
            this.AddRow("Info Link Icon", answer.InfoLinkIconURLRespectingOverrides);
            this.AddRow("Info Link Tool Tip Message", answer.InfoLinkToolTipMessageRespectingOverrides);
            this.AddRow("Hover Text", answer.HoverText);
            this.AddRow("Can Display Hover Info", answer.CanDisplayHover.ToString());

            // The selective-hover check combines the app configuration with this answer.
            this.AddRow("Is Selective Answer Hover Enabled", BusinessLogicDEC.IsSelectiveAnswerHoverEnabled(sessionParameters.ConfiguratorAppConfig, answer).ToString());
            this.AddRow("Is Info Link URL Image File", BusinessLogicDEC.IsInfoLinkURLImageFile(answer.InfoLinkIconURLRespectingOverrides).ToString());

            this.AddRow("Tool Tip", answer.AdditionalInfo);
            // A null marketing-text list is replaced by an empty one, so the row shows an empty
            // string instead of throwing.
            this.AddRow("Marketing Text", String.Join("; ", answer.MarketingTextRespectingOverrides ?? new System.Collections.Generic.List<String>()));
            this.AddRow("Help Image", answer.HelpImageRespectingOverrides);
            // The answer's image base path is resolved against the question's brand ID, not the
            // answer's.
            this.AddRow("Image Base Path", BusinessLogicQandA.GetAnswerImageBasePath(answer, sessionParameters.AllDataAccess, question.BrandID));

            // The extra answer fields need the question as well as the answer.
            var extraAnswerFields = BusinessLogicQandA.LoadExtraFieldsForAnswer(question, answer, sessionParameters.AllDataAccess, sessionParameters.WindowGroup);

            if (extraAnswerFields != null)
            {
                foreach (var pair in extraAnswerFields)
                {
                    this.AddRow(pair.Key, pair.Value);
                }
            }

            this.listViewData.EndUpdate();
        }

        /// <summary>
        /// Adds the row.
        /// </summary>
        /// <param name="name">The Name.</param>
        /// <param name="value">The Value.</param>
        private void AddRow(String name, String value)
        {
            // The name becomes the item's own text (first column) and the value its single
            // sub-item (second column).
            ListViewItem item = new ListViewItem(name);
            item.SubItems.Add(value);

            this.listViewData.Items.Add(item);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(Boolean disposing)
        {
            // Disposes the designer component container, if one was created, before the base form
            // cleans up its controls.
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormQuestionAnswerViewer));
            this.listViewData = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.SuspendLayout();
            // 
            // listViewData
            // 
            this.listViewData.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2});
            resources.ApplyResources(this.listViewData, "listViewData");
            this.listViewData.Name = "listViewData";
            this.listViewData.UseCompatibleStateImageBehavior = false;
            this.listViewData.View = System.Windows.Forms.View.Details;
            // 
            // columnHeader1
            // 
            resources.ApplyResources(this.columnHeader1, "columnHeader1");
            // 
            // columnHeader2
            // 
            resources.ApplyResources(this.columnHeader2, "columnHeader2");
            // 
            // FormQuestionAnswerViewer
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.listViewData);
            this.Name = "FormQuestionAnswerViewer";
            this.ResumeLayout(false);
        }
    }
}
