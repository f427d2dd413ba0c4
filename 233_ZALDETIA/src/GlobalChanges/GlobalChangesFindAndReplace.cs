/*
 * Runs a find, or a find-and-replace, of one preference question's answer across the quote lines
 * handed to the form. The constructor wraps every group, header and visible question in option
 * objects, sorts them, and fills three linked combo boxes whose handlers keep the group, header
 * and question choices consistent. A shared m_bUserSettingUI flag stops those handlers from
 * reacting to their own programmatic changes. Choosing a question rebuilds the find and replace
 * inputs, as drop-downs for multiple-choice questions or as text boxes otherwise. Each button
 * validates, then DoFindAndReplace stores one GlobalChange in Changes and accepts the form only if
 * FillLinesAndPricingOnAccept returns true.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;

using PrefsGlobalChangesResources;
using QuestionTypes = WeltaRia.QuestionTypes;

namespace ZALDETIA.GlobalChanges
{
    public partial class GlobalChangesFindAndReplace : AGlobalChangesForm
    {
        /// <summary>
        /// Created in the constructor and bound to the form, so the help button and F1 open
        /// HELP_FILE_TOPIC inside HELP_FILE_NAME.
        /// </summary>
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = @"CenterPoint/Global_Changes/Global_Changes_Find_and_Replace_Form.htm";

        /// <summary>
        /// Placeholder entries with a null payload and empty text. Each is added first to its
        /// combo, and code compares against these exact instances to mean "nothing chosen".
        /// </summary>
        private GroupComboBoxOption m_oGroupBlankOption;
        private HeaderComboBoxOption m_oHeaderBlankOption;
        private QuestionComboBoxOption m_oQuestionBlankOption;
        /// <summary>
        /// One instance shared by both answer combos. SetQuestionFields puts it at index 0, which
        /// is why the checks treat SelectedIndex &lt;= 0 as no value.
        /// </summary>
        private AnswerComboBoxOption m_oAnswerBlankOption;

        /// <summary>
        /// The selection each combo handler last acted on. A handler compares it by reference with
        /// SelectedItem and returns early when the two match.
        /// </summary>
        private GroupComboBoxOption m_oCurrentGroupOption;
        private HeaderComboBoxOption m_oCurrentHeaderOption;
        private QuestionComboBoxOption m_oCurrentQuestionOption;

        /// <summary>
        /// While false, the combo and check-box handlers skip their cascading logic. It stays false
        /// (its default) through the constructor's setup and is set true only at the end. Each
        /// handler sets it false around its own changes so the events they raise do nothing.
        /// </summary>
        private bool m_bUserSettingUI;

        /// <summary>
        /// Every header and question option, sorted once in Initialize. The combos show these lists
        /// either whole or filtered by group or header, using the same instances, so reference
        /// comparisons keep working after a rebuild.
        /// </summary>
        private List<HeaderComboBoxOption> m_oAllHeaderOptions;
        private List<QuestionComboBoxOption> m_oAllQuestionOptions;

        /// <summary>
        /// True when there is exactly one group. The group panel is then hidden and that group is
        /// preselected.
        /// </summary>
        private bool m_bSingleGroup;

        /// <summary>
        /// Filled only through AddLineToList. Load cancels the form if the list is still empty, so
        /// lines must be added before the form is shown.
        /// </summary>
        private List<LineItem> m_oAllLineItems;

        public GlobalChangesFindAndReplace(clsApplicationObject appObj, clsQuotation Quote, ConfiguratorStruct CS, AProgrammingPoints programmingPoints)
        {
            // Builds the designer controls first, because the steps below resize and fill them.
            InitializeComponent();

            hpHelpProvider = new HelpProvider();
            HelpButton = true;

            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            Icon = appObj.AppConfig.ApplicationIconActual;

            m_oAllLineItems = new List<LineItem>();

            // The parameterless Initialize reads Groups, so it is called second.
            Initialize(appObj, Quote, CS, programmingPoints);
            Initialize();

            // Handlers start reacting only from here. The selections made during Initialize raised
            // events that returned at once.
            m_bUserSettingUI = true;
        }

        public override void AddLineToList(LineItem LI)
        {
            m_oAllLineItems.Add(LI);
        }

        /// <summary>
        /// Returns the stored list itself rather than a copy, containing every line added, with no
        /// filtering.
        /// </summary>
        protected override List<LineItem> GetChosenLines()
        {
            return m_oAllLineItems;
        }

        /// <summary>
        /// Builds the option objects and fills the group, header and question combos. With no
        /// groups it returns before creating any blank options, leaving the combos empty.
        /// </summary>
        private void Initialize()
        {
            if (Groups == null || Groups.Count == 0)
            {
                return;
            }

            m_oAnswerBlankOption = new AnswerComboBoxOption();

            // With a single group the group row is hidden. Everything below it is moved up by the
            // panel's height, and the form shrinks by the same amount.
            if (Groups.Count == 1)
            {
                int nDelta = pnlGroup.Height;
                pnlGroup.Visible = false;

                grpChooseQuestion.Height -= nDelta;
                grpFindAnswer.Top -= nDelta;
                grpReplacementValue.Top -= nDelta;
                butFindOnly.Top -= nDelta;
                butFindAndReplace.Top -= nDelta;
                butClose.Top -= nDelta;

                int nOldHeight = Height;

                using (Graphics g = CreateGraphics())
                {
                    // The limits are scaled from a 96 DPI baseline by DpiY/96. At 120 DPI, 366 *
                    // 120 / 96 = 457.5, which Convert.ToInt32 rounds to the even value 458. The
                    // panel height is subtracted after scaling.
                    MinimumSize = new Size(Convert.ToInt32(366 * g.DpiY / 96), Convert.ToInt32(343 * g.DpiY / 96) - nDelta);
                    MaximumSize = new Size(Convert.ToInt32(798 * g.DpiY / 96), Convert.ToInt32(343 * g.DpiY / 96) - nDelta);
                }

                // Uses the height saved before MinimumSize and MaximumSize were set, since setting
                // them can already change Height.
                Height = nOldHeight - nDelta;
                m_bSingleGroup = true;
            }

            m_oAllHeaderOptions = new List<HeaderComboBoxOption>();
            m_oAllQuestionOptions = new List<QuestionComboBoxOption>();

            m_oGroupBlankOption = new GroupComboBoxOption();
            cboGroup.Items.Add(m_oGroupBlankOption);

            m_oHeaderBlankOption = new HeaderComboBoxOption();
            cboHeader.Items.Add(m_oHeaderBlankOption);

            m_oQuestionBlankOption = new QuestionComboBoxOption();
            cboQuestion.Items.Add(m_oQuestionBlankOption);

            foreach (PreferenceGroup oPreferenceGroup in Groups)
            {
                GroupComboBoxOption oGroupOption = new GroupComboBoxOption(oPreferenceGroup);
                cboGroup.Items.Add(oGroupOption);

                // Null Headers or Questions collections are skipped, and hidden questions get no
                // option. Each header and question option keeps references to its parent options,
                // which the handlers use for filtering.
                if (oPreferenceGroup.Headers != null)
                {
                    foreach (clsPrefHeader oPrefHeader in oPreferenceGroup.Headers)
                    {
                        HeaderComboBoxOption oHeaderOption = new HeaderComboBoxOption(oGroupOption, oPrefHeader);
                        m_oAllHeaderOptions.Add(oHeaderOption);

                        if (oPrefHeader.Questions != null)
                        {
                            foreach (clsPrefQuestion oPrefQuestion in oPrefHeader.Questions)
                            {
                                if (oPrefQuestion.Visible)
                                {
                                    QuestionComboBoxOption oQuestionOption = new QuestionComboBoxOption(oGroupOption, oHeaderOption, oPrefQuestion);
                                    m_oAllQuestionOptions.Add(oQuestionOption);
                                }
                            }
                        }
                    }
                }
            }

            // List.Sort uses the CompareTo methods below, so both lists are ordered by display
            // text. Same-named headers from different groups stay as separate, adjacent entries.
            m_oAllHeaderOptions.Sort();
            m_oAllQuestionOptions.Sort();

            foreach (HeaderComboBoxOption oHO in m_oAllHeaderOptions)
            {
                cboHeader.Items.Add(oHO);
            }

            foreach (QuestionComboBoxOption oQO in m_oAllQuestionOptions)
            {
                cboQuestion.Items.Add(oQO);
            }

            // In the single-group case the combo shows the group at index 1, but
            // m_oCurrentGroupOption remains the blank option. The handlers therefore list headers
            // and questions unfiltered, which with one group gives the same items.
            cboGroup.SelectedIndex = m_bSingleGroup ? 1 : 0;
            cboHeader.SelectedIndex = 0;
            cboQuestion.SelectedIndex = 0;

            m_oCurrentGroupOption = m_oGroupBlankOption;
            m_oCurrentHeaderOption = m_oHeaderBlankOption;
            m_oCurrentQuestionOption = m_oQuestionBlankOption;

            // Puts the answer area into its disabled, no-question state.
            SetQuestionFields(m_oQuestionBlankOption);
        }

        /// <summary>
        /// Resets the find and replace inputs for a newly chosen question. It clears errors, items
        /// and text, then enables and shows the right controls. Every combo handler that changes
        /// the question calls it.
        /// </summary>
        private void SetQuestionFields(QuestionComboBoxOption NewQuestion)
        {
            errorProvider1.SetError(cboFind, "");
            errorProvider1.SetError(cboReplace, "");
            errorProvider1.SetError(txtFind, "");
            errorProvider1.SetError(txtReplace, "");

            cboFind.Items.Clear();
            cboReplace.Items.Clear();

            txtFind.Text = "";
            txtReplace.Text = "";

            // A reference check against the placeholder instance, not a check for a null question.
            bool bBlankQuestion = (NewQuestion == m_oQuestionBlankOption);

            grpFindAnswer.Enabled = !bBlankQuestion;
            grpReplacementValue.Enabled = !bBlankQuestion;
            butFindAndReplace.Enabled = !bBlankQuestion;
            butFindOnly.Enabled = !bBlankQuestion;

            // With no question chosen the combos stay visible but empty, and the group boxes and
            // both buttons are disabled.
            if (bBlankQuestion)
            {
                txtFind.Visible = false;
                txtReplace.Visible = false;
                cboFind.Visible = true;
                cboReplace.Visible = true;
                return;
            }

            clsPrefQuestion Question = NewQuestion.Question;
            QuestionTypes QuestionType = Question.QuestionType;

            // Only the two multiple-choice types get drop-down lists. Every other type is searched
            // and replaced with free text.
            bool bUseDropDowns = ((QuestionType == QuestionTypes.MultiChoiceNumeric) || (QuestionType == QuestionTypes.MultiChoiceText));

            cboReplace.Visible = bUseDropDowns;
            cboFind.Visible = bUseDropDowns;
            txtFind.Visible = !bUseDropDowns;
            txtReplace.Visible = !bUseDropDowns;

            if (bUseDropDowns)
            {
                // A static flag, so it changes the ordering rule of every AnswerComboBoxOption at
                // once. It is set for each question before the list is filled.
                AnswerComboBoxOption.m_bCompareNumerically = (QuestionType == QuestionTypes.MultiChoiceNumeric);

                cboFind.BeginUpdate();
                cboReplace.BeginUpdate();

                // Items are added unsorted and Sorted is switched on once at the end, so the list
                // is sorted a single time.
                cboFind.Sorted = false;
                cboReplace.Sorted = false;

                cboFind.Items.Add(m_oAnswerBlankOption);

                if (Question.Answers != null)
                {
                    foreach (clsPrefAnswer Answer in Question.Answers)
                    {
                        // Answers with empty text are left out. The blank option is then the only
                        // empty entry and sorts to index 0.
                        if (Answer.Visible && (string.IsNullOrEmpty(Answer.ToString()) == false))
                        {
                            cboFind.Items.Add(new AnswerComboBoxOption(Answer));
                        }
                    }
                }

                cboFind.Sorted = true;

                // cboReplace receives the same instances in the same sorted order. This lets
                // validation spot an identical find and replace choice by reference equality.
                foreach (object oAnswer in cboFind.Items)
                {
                    cboReplace.Items.Add(oAnswer);
                }

                cboFind.EndUpdate();
                cboReplace.EndUpdate();
            }
        }

        /// <summary>
        /// Shows an error icon next to each missing or conflicting input and returns false if any
        /// was found. With ValidateReplace false (find only), only the find value is checked.
        /// </summary>
        private bool ValidateFindAndReplacePresent(bool ValidateReplace)
        {
            bool bValid = true;

            errorProvider1.SetError(txtFind, "");
            errorProvider1.SetError(txtReplace, "");
            errorProvider1.SetError(cboFind, "");
            errorProvider1.SetError(cboReplace, "");

            // txtFind being visible means a free-text question; otherwise the drop-downs are in
            // use.
            if (txtFind.Visible)
            {
                // A find value is needed only when neither "any answer" nor "unanswered" is
                // checked. With either checked, an empty find box passes.
                if (!chkAnyAnswer.Checked && !chkUnanswered.Checked )
                {
                    if (txtFind.Text.Length == 0)
                    {
                        errorProvider1.SetError(txtFind, "No find value specified.");
                        bValid = false;
                    }
                    else if (txtFind.Text.Equals(txtReplace.Text))
                    {
                        if (ValidateReplace)
                        {
                            errorProvider1.SetError(txtFind, "Find value matches replace value.");
                            errorProvider1.SetError(txtReplace, "Find value matches replace value.");
                            bValid = false;
                        }
                    }
                }

                // The replacement is required even when a check box has made the find value
                // optional.
                if (ValidateReplace && (txtReplace.Text.Length == 0))
                {
                    errorProvider1.SetError(txtReplace, "No replace value specified.");
                    bValid = false;
                }
            }
            else
            {
                if (!chkAnyAnswer.Checked && !chkUnanswered.Checked)
                {
                    // Index 0 is the blank answer and -1 means nothing is selected, so both count
                    // as missing.
                    if (cboFind.SelectedIndex <= 0)
                    {
                        errorProvider1.SetError(cboFind, "No find value specified.");
                        bValid = false;
                    }
                    else if (cboFind.SelectedItem == cboReplace.SelectedItem)
                    {
                        if (ValidateReplace)
                        {
                            errorProvider1.SetError(cboFind, "Find value matches replace value.");
                            errorProvider1.SetError(cboReplace, "Find value matches replace value.");
                            bValid = false;
                        }
                    }
                }

                if (ValidateReplace && (cboReplace.SelectedIndex <= 0))
                {
                    errorProvider1.SetError(cboReplace, "No replace value specified.");
                    bValid = false;
                }
            }

            return bValid;
        }

        /// <summary>
        /// Builds a single GlobalChange from the current inputs and stores it, in a new dictionary,
        /// under the BrandID of the chosen question's group. It then asks
        /// FillLinesAndPricingOnAccept to apply the change to the lines.
        /// </summary>
        private void DoFindAndReplace(bool DoReplace)
        {
            Changes = new Dictionary<int, GlobalChangeList>();

            GlobalChangeList oGlobalChangeList = new GlobalChangeList();

            GlobalChange oGlobalChange = new GlobalChange();
            oGlobalChange.MatchUnanswered = chkUnanswered.Checked;

            if (chkAnyAnswer.Checked)
            {
                //  "Replace All" option
                oGlobalChange.MatchValues = null;
            }
            else
            {
                // Otherwise the user must have typed a specific search string or chosen one from the drop-down

                List<string> oFindValues = new List<string>();
                // The list is attached before it is filled. With only "unanswered" checked and no
                // find value it stays empty, while MatchUnanswered is true.
                oGlobalChange.MatchValues = oFindValues;
          
                if (txtFind.Visible)
                {
                    if (txtFind.Text.Length > 0)
                    {
                        oFindValues.Add(txtFind.Text);
                    }
                }
                else if (cboFind.SelectedIndex > 0)
                {
                    // Stores the answer's text, not the option object, matching the text-box path.
                    oFindValues.Add(((AnswerComboBoxOption)cboFind.SelectedItem).Answer.ToString());
                }
            }

            // The buttons are enabled only while a real question is chosen, and every real question
            // carries its own group, so Group is not null here even when the group combo is blank.
            oGlobalChange.GroupBackendName = m_oCurrentQuestionOption.GroupOption.Group.BackendName;
            // The question's display text, from QuestionComboBoxOption.ToString.
            oGlobalChange.Name = m_oCurrentQuestionOption.ToString();

            if (!DoReplace)
            {
                // Find only: the replacement is the empty string. DoSideEffects is also set false
                // below.
                oGlobalChange.ReplacementValue = string.Empty;
            }
            else if (txtReplace.Visible)
            {
                oGlobalChange.ReplacementValue = txtReplace.Text;
            }
            else
            {
                // Validation has required a non-blank replace choice, so SelectedItem is a real
                // answer here.
                oGlobalChange.ReplacementValue = ((AnswerComboBoxOption)cboReplace.SelectedItem).Answer.ToString();
            }

            oGlobalChangeList.Add(oGlobalChange);

            Changes[m_oCurrentQuestionOption.GroupOption.Group.BrandID] = oGlobalChangeList;

            // Only on success are DoSideEffects and DialogResult set, and setting DialogResult
            // closes a modal form. On failure the form stays open with its inputs unchanged.
            if (FillLinesAndPricingOnAccept())
            {
                DoSideEffects = DoReplace;
                DialogResult = DialogResult.OK;
            }
        }

        /// <summary>
        /// Wraps a PreferenceGroup for the group combo. A null Group is the blank entry.
        /// </summary>
        private class GroupComboBoxOption
        {
            public PreferenceGroup Group { get; set; }

            public GroupComboBoxOption()
                : this(null)
            {
                return;
            }

            public GroupComboBoxOption(PreferenceGroup Group)
            {
                this.Group = Group;
            }

            /// <summary>
            /// Null group gives empty text, and a group with a null or empty name shows as
            /// "Default".
            /// </summary>
            public override string ToString()
            {
                string sReturn = null;

                if (Group != null)
                {
                    sReturn = Group.GroupName;

                    if (string.IsNullOrEmpty(sReturn))
                    {
                        sReturn = "Default";
                    }
                }

                if (sReturn == null)
                {
                    sReturn = string.Empty;
                }

                return sReturn;
            }
        }

        /// <summary>
        /// Wraps a header together with its group's option object, so the handlers can filter
        /// headers by group through reference comparison.
        /// </summary>
        private class HeaderComboBoxOption : IComparable<HeaderComboBoxOption>
        {
            public GroupComboBoxOption GroupOption { get; set; }
            public clsPrefHeader Header { get; set; }

            public HeaderComboBoxOption()
                : this(null, null)
            {
                return;
            }

            public HeaderComboBoxOption(GroupComboBoxOption GroupOption, clsPrefHeader Header)
            {
                this.GroupOption = GroupOption;
                this.Header = Header;
            }

            public override string ToString()
            {
                string sReturn = string.Empty;

                if (Header != null)
                {
                    sReturn = Header.ToString();
                }

                return sReturn;
            }

            /// <summary>
            /// Orders by display text with culture-aware string comparison.
            /// </summary>
            public int CompareTo(HeaderComboBoxOption other)
            {
                return this.ToString().CompareTo(other.ToString());
            }
        }

        /// <summary>
        /// Wraps a visible question with references to both its group and header options. The
        /// handlers use these to move the other two combos to match a chosen question.
        /// </summary>
        private class QuestionComboBoxOption : IComparable<QuestionComboBoxOption>
        {
            public GroupComboBoxOption GroupOption { get; set; }
            public HeaderComboBoxOption HeaderOption { get; set; }
            public clsPrefQuestion Question { get; set; }

            public QuestionComboBoxOption()
                : this(null, null, null)
            {
                return;
            }

            public QuestionComboBoxOption(GroupComboBoxOption GroupOption, HeaderComboBoxOption HeaderOption, clsPrefQuestion Question)
            {
                this.GroupOption = GroupOption;
                this.HeaderOption = HeaderOption;
                this.Question = Question;
            }

            public override string ToString()
            {
                string sReturn = string.Empty;

                if (Question != null)
                {
                    sReturn = Question.ToString();
                }

                return sReturn;
            }

            /// <summary>
            /// Same text-based ordering as the header options.
            /// </summary>
            public int CompareTo(QuestionComboBoxOption other)
            {
                return this.ToString().CompareTo(other.ToString());
            }
        }

        /// <summary>
        /// Wraps one answer for the find and replace drop-downs. A null Answer is the shared blank
        /// entry.
        /// </summary>
        private class AnswerComboBoxOption : IComparable<AnswerComboBoxOption>
        {
            /// <summary>
            /// Static, so it applies to every instance. SetQuestionFields sets it from the question
            /// type.
            /// </summary>
            public static bool m_bCompareNumerically;
            public clsPrefAnswer Answer;

            public AnswerComboBoxOption()
                : this(null)
            {
                return;
            }

            public AnswerComboBoxOption(clsPrefAnswer Answer)
            {
                this.Answer = Answer;
            }

            public override string ToString()
            {
                // Also handles an answer whose ToString returns null, so the combo never shows
                // null text.
                string sReturn = (Answer == null) ? string.Empty : Answer.ToString();

                if (sReturn == null)
                {
                    sReturn = string.Empty;
                }

                return sReturn;
            }

            /// <summary>
            /// Null answers sort before everything else. In numeric mode both texts are parsed as
            /// doubles, and text that fails to parse counts as 0. Equal numbers fall back to text
            /// order: "2" vs "10" gives 2 &lt; 10, so -1; "abc" vs "0" are both 0, so their texts
            /// decide.
            /// </summary>
            public int CompareTo(AnswerComboBoxOption other)
            {
                int nResult;

                if (Answer == null)
                {
                    if (other.Answer == null)
                    {
                        nResult = 0;
                    }
                    else
                    {
                        nResult = -1;
                    }
                }
                else if (other.Answer == null)
                {
                    nResult = 1;
                }
                else
                {
                    string sAnswerText = Answer.ToString();
                    string sOtherText = other.Answer.ToString();

                    if (m_bCompareNumerically)
                    {
                        double dNum1 = 0;
                        double dNum2 = 0;

                        double.TryParse(sAnswerText, out dNum1);
                        double.TryParse(sOtherText, out dNum2);

                        nResult = dNum1.CompareTo(dNum2);

                        if (nResult == 0)
                        {
                            nResult = sAnswerText.CompareTo(sOtherText);
                        }
                    }
                    else
                    {
                        nResult = sAnswerText.CompareTo(sOtherText);
                    }
                }

                return nResult;
            }
        }

        /// <summary>
        /// Validates without the replace checks, then records a change whose replacement is empty.
        /// </summary>
        private void butFindOnly_Click(object sender, EventArgs e)
        {
            if (!ValidateFindAndReplacePresent(false))
            {
                return;
            }

            DoFindAndReplace(false);
        }

        /// <summary>
        /// Validates both values, then records the change with DoSideEffects set to true.
        /// </summary>
        private void butFindAndReplace_Click(object sender, EventArgs e)
        {
            if (!ValidateFindAndReplacePresent(true))
            {
                return;
            }

            DoFindAndReplace(true);
        }

        /// <summary>
        /// Checking this box makes the find value optional, so any "no find value" error on the
        /// find inputs is cleared. Unchecking it does not restore the error.
        /// </summary>
        private void chkUnanswered_CheckedChanged(object sender, EventArgs e)
        {
            if (chkUnanswered.Checked)
            {
                errorProvider1.SetError(cboFind, "");
                errorProvider1.SetError(txtFind, "");
            }
        }

        /// <summary>
        /// The error clearing runs even during programmatic changes. The cascade below runs only
        /// for a user's click.
        /// </summary>
        private void chkAnyAnswer_CheckedChanged(object sender, EventArgs e)
        {
            if (chkAnyAnswer.Checked)
            {
                errorProvider1.SetError(cboFind, "");
                errorProvider1.SetError(txtFind, "");
            }

            if (!m_bUserSettingUI)
            {
                return;
            }

            m_bUserSettingUI = false;

            // "Any answer" wipes the chosen find value and also checks "unanswered", so unanswered
            // lines are matched too. Resetting cboFind to index 0 raises its handler, which
            // returns early because the flag is false. Unchecking this box leaves "unanswered" as
            // it is.
            if (chkAnyAnswer.Checked)
            {
                if (cboFind.Visible)
                {
                    if (cboFind.SelectedIndex > 0)
                    {
                        cboFind.SelectedIndex = 0;
                    }
                }
                else
                {
                    txtFind.Text = "";
                }

                chkUnanswered.Checked = true;
            }

            m_bUserSettingUI = true;
        }

        /// <summary>
        /// Picking a group filters the header and question lists to it and resets both to blank.
        /// Picking the blank group relists everything and keeps the current header and question.
        /// </summary>
        private void cboGroup_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!m_bUserSettingUI)
            {
                return;
            }

            if (m_oCurrentGroupOption == cboGroup.SelectedItem)
            {
                return;
            }

            m_oCurrentGroupOption = (GroupComboBoxOption)cboGroup.SelectedItem;

            m_bUserSettingUI = false;

            // The blank group restores the full lists and reselects the current header and
            // question. The answer inputs are not touched, so an already chosen question keeps its
            // inputs.
            if (m_oCurrentGroupOption == m_oGroupBlankOption)
            {
                cboHeader.BeginUpdate();

                cboHeader.Items.Clear();
                cboHeader.Items.Add(m_oHeaderBlankOption);

                foreach (HeaderComboBoxOption oHO in m_oAllHeaderOptions)
                {
                    cboHeader.Items.Add(oHO);
                }

                cboHeader.SelectedItem = m_oCurrentHeaderOption;
                cboHeader.EndUpdate();

                cboQuestion.BeginUpdate();

                cboQuestion.Items.Clear();
                cboQuestion.Items.Add(m_oQuestionBlankOption);

                foreach (QuestionComboBoxOption oQO in m_oAllQuestionOptions)
                {
                    cboQuestion.Items.Add(oQO);
                }

                cboQuestion.SelectedItem = m_oCurrentQuestionOption;
                cboQuestion.EndUpdate();
            }
            else
            {
                cboHeader.BeginUpdate();

                cboHeader.Items.Clear();
                cboHeader.Items.Add(m_oHeaderBlankOption);

                foreach (HeaderComboBoxOption oHO in m_oAllHeaderOptions)
                {
                    if (oHO.GroupOption == m_oCurrentGroupOption)
                    {
                        cboHeader.Items.Add(oHO);
                    }
                }

                // In a specific group the header and question both return to blank, and
                // SetQuestionFields then disables the answer area.
                cboHeader.SelectedItem = m_oHeaderBlankOption;
                cboHeader.EndUpdate();

                m_oCurrentHeaderOption = m_oHeaderBlankOption;

                cboQuestion.BeginUpdate();

                cboQuestion.Items.Clear();
                cboQuestion.Items.Add(m_oQuestionBlankOption);

                foreach (QuestionComboBoxOption oQO in m_oAllQuestionOptions)
                {
                    if (oQO.GroupOption == m_oCurrentGroupOption)
                    {
                        cboQuestion.Items.Add(oQO);
                    }
                }

                cboQuestion.SelectedItem = m_oQuestionBlankOption;
                cboQuestion.EndUpdate();

                m_oCurrentQuestionOption = m_oQuestionBlankOption;

                SetQuestionFields(m_oCurrentQuestionOption);
            }

            m_bUserSettingUI = true;
        }

        /// <summary>
        /// Picking a header narrows the question list to that header and, when needed, switches the
        /// group to match. Picking the blank header relists the questions for the current group, or
        /// all of them when no group is chosen.
        /// </summary>
        private void cboHeader_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!m_bUserSettingUI)
            {
                return;
            }

            if (m_oCurrentHeaderOption == cboHeader.SelectedItem)
            {
                return;
            }

            m_oCurrentHeaderOption = (HeaderComboBoxOption)cboHeader.SelectedItem;

            m_bUserSettingUI = false;

            if (m_oCurrentHeaderOption == m_oHeaderBlankOption)
            {
                cboQuestion.BeginUpdate();

                cboQuestion.Items.Clear();
                cboQuestion.Items.Add(m_oQuestionBlankOption);

                foreach (QuestionComboBoxOption oQO in m_oAllQuestionOptions)
                {
                    if ((m_oCurrentGroupOption == m_oGroupBlankOption) || (oQO.GroupOption == m_oCurrentGroupOption))
                    {
                        cboQuestion.Items.Add(oQO);
                    }
                }

                // Keeps the current question selected. It always belongs to the current group,
                // because the question handler updates the group whenever a question is picked.
                cboQuestion.SelectedItem = m_oCurrentQuestionOption;
                cboQuestion.EndUpdate();
            }
            else
            {
                // This happens only while the header list is unfiltered, meaning the group is
                // blank. The header list is narrowed to the header's group and that group is
                // selected. The resulting group event is ignored because the flag is false.
                if (m_oCurrentHeaderOption.GroupOption != m_oCurrentGroupOption)
                {
                    cboHeader.BeginUpdate();

                    cboHeader.Items.Clear();
                    cboHeader.Items.Add(m_oHeaderBlankOption);

                    foreach (HeaderComboBoxOption oHO in m_oAllHeaderOptions)
                    {
                        if (oHO.GroupOption == m_oCurrentHeaderOption.GroupOption)
                        {
                            cboHeader.Items.Add(oHO);
                        }
                    }

                    cboHeader.SelectedItem = m_oCurrentHeaderOption;
                    cboHeader.EndUpdate();

                    m_oCurrentGroupOption = m_oCurrentHeaderOption.GroupOption;
                    cboGroup.SelectedItem = m_oCurrentGroupOption;
                }

                cboQuestion.BeginUpdate();

                cboQuestion.Items.Clear();
                cboQuestion.Items.Add(m_oQuestionBlankOption);

                foreach (QuestionComboBoxOption oQO in m_oAllQuestionOptions)
                {
                    if (oQO.HeaderOption == m_oCurrentHeaderOption)
                    {
                        cboQuestion.Items.Add(oQO);
                    }
                }

                // A new header always clears the question, so the answer area is reset and
                // disabled.
                cboQuestion.SelectedItem = m_oQuestionBlankOption;
                cboQuestion.EndUpdate();

                m_oCurrentQuestionOption = m_oQuestionBlankOption;

                SetQuestionFields(m_oCurrentQuestionOption);
            }

            m_bUserSettingUI = true;
        }

        /// <summary>
        /// Picking a question rebuilds the answer inputs and moves the group and header combos to
        /// that question's parents. For example, with group and header blank and question Q chosen
        /// under header H in group G, the header list becomes G's headers and the question list
        /// becomes H's questions. Q, H and G are then selected.
        /// </summary>
        private void cboQuestion_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!m_bUserSettingUI)
            {
                return;
            }

            if (m_oCurrentQuestionOption == cboQuestion.SelectedItem)
            {
                return;
            }

            m_oCurrentQuestionOption = (QuestionComboBoxOption)cboQuestion.SelectedItem;

            m_bUserSettingUI = false;

            SetQuestionFields(m_oCurrentQuestionOption);

            if (m_oCurrentQuestionOption != m_oQuestionBlankOption)
            {
                // The old group and header are read from the combos before any list is cleared.
                // Clearing would lose the current selections.
                GroupComboBoxOption oOldGroupOption = (GroupComboBoxOption)cboGroup.SelectedItem;

                GroupComboBoxOption oGroupOption = m_oCurrentQuestionOption.GroupOption;
                HeaderComboBoxOption oOldHeaderOption = (HeaderComboBoxOption)cboHeader.SelectedItem;
                HeaderComboBoxOption oHeaderOption = m_oCurrentQuestionOption.HeaderOption;

                if (oOldGroupOption != oGroupOption)
                {
                    cboHeader.BeginUpdate();

                    cboHeader.Items.Clear();
                    cboHeader.Items.Add(m_oHeaderBlankOption);

                    foreach (HeaderComboBoxOption oHO in m_oAllHeaderOptions)
                    {
                        if (oHO.GroupOption == oGroupOption)
                        {
                            cboHeader.Items.Add(oHO);
                        }
                    }

                    cboHeader.EndUpdate();
                }

                if (oOldHeaderOption != oHeaderOption)
                {
                    cboQuestion.BeginUpdate();

                    cboQuestion.Items.Clear();
                    cboQuestion.Items.Add(m_oQuestionBlankOption);

                    foreach (QuestionComboBoxOption oQO in m_oAllQuestionOptions)
                    {
                        if (oQO.HeaderOption == oHeaderOption)
                        {
                            cboQuestion.Items.Add(oQO);
                        }
                    }

                    cboQuestion.EndUpdate();
                }

                // Set after the rebuilds so each item is present in its list. The events raised
                // here return early because the flag is false.
                cboQuestion.SelectedItem = m_oCurrentQuestionOption;
                cboHeader.SelectedItem = oHeaderOption;
                cboGroup.SelectedItem = oGroupOption;

                m_oCurrentHeaderOption = oHeaderOption;
                m_oCurrentGroupOption = oGroupOption;
            }

            m_bUserSettingUI = true;
        }

        /// <summary>
        /// A real find answer clears its error and unchecks "any answer". Index 0, the blank,
        /// leaves the check box unchanged.
        /// </summary>
        private void cboFind_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (cboFind.SelectedIndex > 0)
            {
                errorProvider1.SetError(cboFind, "");
            }

            if (!m_bUserSettingUI)
            {
                return;
            }

            m_bUserSettingUI = false;

            if (cboFind.SelectedIndex > 0)
            {
                chkAnyAnswer.Checked = false;
            }

            m_bUserSettingUI = true;
        }

        /// <summary>
        /// Clears the missing-replacement error once a real answer is chosen.
        /// </summary>
        private void cboReplace_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (cboReplace.SelectedIndex > 0)
            {
                errorProvider1.SetError(cboReplace, "");
            }
        }

        private void txtFind_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (txtFind.Text.Length > 0)
            {
                errorProvider1.SetError(cboFind, "");
            }
        }

        private void txtReplace_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            if (txtReplace.Text.Length > 0)
            {
                errorProvider1.SetError(cboReplace, "");
            }
        }

        /// <summary>
        /// With no lines to change, the form shows a message and cancels itself before the user can
        /// act.
        /// </summary>
        private void GlobalChangesFindAndReplace_Load(object sender, EventArgs e)
        {
            if (m_oAllLineItems.Count < 1)
            {
                ZALDETIABox.Show( Strings.ThereAreNoLinesThatAllowGlobalChanges, Strings.GlobalChangesFindAndReplace);
                DialogResult = DialogResult.Cancel;
            }
        }
    }
}
