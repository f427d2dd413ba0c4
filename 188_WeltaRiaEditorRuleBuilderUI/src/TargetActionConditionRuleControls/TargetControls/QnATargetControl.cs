/*
 * Offers three linked drop-down lists for choosing a rule's target: a question group, a question
 * and an answer. It also moves that choice into and out of a SimpleRule. Callers fill the public
 * Available lists. Each Refresh method copies one of those lists into a private filtered list,
 * with an optional "N/A" entry whose value is empty, and the combo box is bound to that filtered
 * list. A change to an Available list raises a Modified event and, when auto refresh is on,
 * rebuilds the filtered list first. Loading selects entries by value, validation checks the
 * visible lists, and saving writes the selection back to the rule's Target.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.RuleBuilder.UI.TargetActionConditionRuleControls.TargetControls
{
    public partial class QnATargetControl : BaseControl
    {

        #region Constructors

        /// <summary>
        /// Binds each combo box to its filtered list, showing each pair's Key and using its Value
        /// as SelectedValue, so the lists stay empty until a Refresh method runs. The ListChanged
        /// subscriptions here are what connect later caller edits of the Available lists to the
        /// Modified events and the auto-refresh path.
        /// </summary>
        public QnATargetControl()
            : base() {
            InitializeComponent();
            this.cbxQuestionGroups.DisplayMember = "Key";
            this.cbxQuestionGroups.ValueMember = "Value";
            this.cbxQuestionGroups.DataSource = this.m_oFilteredAvailableQuestionGroups;
            this.cbxQuestions.DisplayMember = "Key";
            this.cbxQuestions.ValueMember = "Value";
            this.cbxQuestions.DataSource = this.m_oFilteredAvailableQuestions;
            this.cbxAnswers.DisplayMember = "Key";
            this.cbxAnswers.ValueMember = "Value";
            this.cbxAnswers.DataSource = this.m_oFilteredAvailableAnswers;
            this.AvailableQuestionGroups.ListChanged += new ListChangedEventHandler(AvailableQuestionGroups_ListChanged);
            this.AvailableQuestions.ListChanged += new ListChangedEventHandler(AvailableQuestions_ListChanged);
            this.AvailableAnswers.ListChanged += new ListChangedEventHandler(AvailableAnswers_ListChanged);
            // Leaves the group list with no selected entry, so SelectedQuestionGroup reports the
            // empty pair until something is chosen.
            this.cbxQuestionGroups.SelectedIndex = -1;
        }

        #endregion

        #region Variables

        /// <summary>
        /// Each flag is set by its Refresh method for the whole time that method clears and refills
        /// a filtered list. While a flag is true, the matching On...Changed method drops the
        /// selection event, so listeners do not see the selections the combo box passes through
        /// during the rebuild.
        /// </summary>
        private bool m_bReloadingFilteredAvailableQuestionGroups = false;
        private bool m_bReloadingFilteredAvailableQuestions = false;
        private bool m_bReloadingFilteredAvailableAnswers = false;

        #endregion

        #region Properties

        /// <summary>
        /// Source list of (display text, value) pairs supplied by callers. The combo box never
        /// reads it directly, only the filtered copy that RefreshAvailableQuestionGroups builds
        /// from it.
        /// </summary>
        private BindingList<KeyValuePair<string, string>> m_oAvailableQuestionGroups =
            new BindingList<KeyValuePair<string, string>>();
        public BindingList<KeyValuePair<string, string>> AvailableQuestionGroups { get { return this.m_oAvailableQuestionGroups; } }

        private BindingList<KeyValuePair<string, string>> m_oAvailableQuestions =
            new BindingList<KeyValuePair<string, string>>();
        public BindingList<KeyValuePair<string, string>> AvailableQuestions { get { return this.m_oAvailableQuestions; } }

        private BindingList<KeyValuePair<string, string>> m_oAvailableAnswers =
            new BindingList<KeyValuePair<string, string>>();
        public BindingList<KeyValuePair<string, string>> AvailableAnswers { get { return this.m_oAvailableAnswers; } }

        /// <summary>
        /// When true, every change to AvailableQuestionGroups rebuilds the filtered list at once;
        /// when false, the caller must call RefreshAvailableQuestionGroups. Toggling the flag does
        /// not refresh anything by itself.
        /// </summary>
        [DefaultValue(false)]
        public bool AutoRefreshAvailableQuestionGroups {
            get {
                return this.bAutoRefreshAvailableQuestionGroups;
            }
            set {
                if (this.bAutoRefreshAvailableQuestionGroups != value) {
                    this.bAutoRefreshAvailableQuestionGroups = value;
                }
            }
        }
        private bool bAutoRefreshAvailableQuestionGroups = false;

        [DefaultValue(false)]
        public bool AutoRefreshAvailableQuestions {
            get {
                return this.bAutoRefreshAvailableQuestions;
            }
            set {
                if (this.bAutoRefreshAvailableQuestions != value) {
                    this.bAutoRefreshAvailableQuestions = value;
                }
            }
        }
        private bool bAutoRefreshAvailableQuestions = false;

        [DefaultValue(false)]
        public bool AutoRefreshAvailableAnswers {
            get {
                return this.bAutoRefreshAvailableAnswers;
            }
            set {
                if (this.bAutoRefreshAvailableAnswers != value) {
                    this.bAutoRefreshAvailableAnswers = value;
                }
            }
        }
        private bool bAutoRefreshAvailableAnswers = false;

        /// <summary>
        /// These are the lists actually bound to the combo boxes. Each holds the source entries in
        /// their original order, preceded by an (N/A, empty) entry when the matching AllowBlank
        /// flag is set.
        /// </summary>
        private BindingList<KeyValuePair<string, string>> m_oFilteredAvailableQuestionGroups =
            new BindingList<KeyValuePair<string, string>>();

        private BindingList<KeyValuePair<string, string>> m_oFilteredAvailableQuestions =
            new BindingList<KeyValuePair<string, string>>();

        private BindingList<KeyValuePair<string, string>> m_oFilteredAvailableAnswers =
            new BindingList<KeyValuePair<string, string>>();

        /// <summary>
        /// Only the Refresh method reads this flag, so a change takes effect at the next refresh;
        /// the setter just raises AllowBlankQuestionGroupChanged. Question groups default to no
        /// blank entry, while questions and answers default to having one.
        /// </summary>
        private bool m_bAllowBlankQuestionGroup = false;
        [DefaultValue(false)]
        public bool AllowBlankQuestionGroup {
            get {
                return this.m_bAllowBlankQuestionGroup;
            }
            set {
                if (this.m_bAllowBlankQuestionGroup != value) {
                    this.m_bAllowBlankQuestionGroup = value;
                    OnAllowBlankQuestionGroupChanged();
                }
            }
        }

        private bool m_bAllowBlankQuestion = true;
        [DefaultValue(true)]
        public bool AllowBlankQuestion {
            get {
                return this.m_bAllowBlankQuestion;
            }
            set {
                if (this.m_bAllowBlankQuestion != value) {
                    this.m_bAllowBlankQuestion = value;
                    OnAllowBlankQuestionChanged();
                }
            }
        }

        private bool m_bAllowBlankAnswer = true;
        [DefaultValue(true)]
        public bool AllowBlankAnswer {
            get {
                return this.m_bAllowBlankAnswer;
            }
            set {
                if (this.m_bAllowBlankAnswer != value) {
                    this.m_bAllowBlankAnswer = value;
                    OnAllowBlankAnswerChanged();
                }
            }
        }

        /// <summary>
        /// Drives the panel's visibility through OnShowQuestionGroupsChanged. It also decides
        /// whether validation and saving look at the group list at all.
        /// </summary>
        private bool m_bShowQuestionGroups = true;
        [DefaultValue(true)]
        public bool ShowQuestionGroups {
            get {
                return this.m_bShowQuestionGroups;
            }
            set {
                if (this.m_bShowQuestionGroups != value) {
                    this.m_bShowQuestionGroups = value;
                    OnShowQuestionGroupsChanged();
                }
            }
        }

        private bool m_bShowQuestions = true;
        [DefaultValue(true)]
        public bool ShowQuestions {
            get {
                return this.m_bShowQuestions;
            }
            set {
                if (this.m_bShowQuestions != value) {
                    this.m_bShowQuestions = value;
                    OnShowQuestionsChanged();
                }
            }
        }

        private bool m_bShowAnswers = true;
        [DefaultValue(true)]
        public bool ShowAnswers {
            get {
                return this.m_bShowAnswers;
            }
            set {
                if (this.m_bShowAnswers != value) {
                    this.m_bShowAnswers = value;
                    OnShowAnswersChanged();
                }
            }
        }

        /// <summary>
        /// Returns the selected (display text, value) pair, or two empty strings when nothing is
        /// selected. A chosen N/A entry also has an empty value, so compare the Key ("N/A" versus
        /// empty) to tell the two cases apart. The setter hands the pair to the combo box as its
        /// SelectedItem.
        /// </summary>
        public KeyValuePair<string, string> SelectedQuestionGroup {
            get {
                if (this.cbxQuestionGroups.SelectedItem != null) {
                    return (
                        (KeyValuePair<string, string>)this.cbxQuestionGroups.SelectedItem
                    );
                }
                return new KeyValuePair<string, string>("", "");
            }
            set {
                this.cbxQuestionGroups.SelectedItem = value;
            }
        }

        public KeyValuePair<string, string> SelectedQuestion {
            get {
                if (this.cbxQuestions.SelectedItem != null) {
                    return (
                        (KeyValuePair<string, string>)this.cbxQuestions.SelectedItem
                    );
                }
                return new KeyValuePair<string, string>("", "");
            }
            set {
                this.cbxQuestions.SelectedItem = value;
            }
        }

        public KeyValuePair<string, string> SelectedAnswer {
            get {
                if (this.cbxAnswers.SelectedItem != null) {
                    return (
                        (KeyValuePair<string, string>)this.cbxAnswers.SelectedItem
                    );
                }
                return new KeyValuePair<string, string>("", "");
            }
            set {
                this.cbxAnswers.SelectedItem = value;
            }
        }

        #endregion

        #region Events

        /// <summary>
        /// Raised after the matching Available list changes, passing on the original
        /// ListChangedEventArgs. When auto refresh is on, the filtered list has already been
        /// rebuilt by the time handlers run.
        /// </summary>
        public event EventHandler<ListChangedEventArgs> AvailableQuestionGroupsModified;
        public event EventHandler<ListChangedEventArgs> AvailableQuestionsModified;
        public event EventHandler<ListChangedEventArgs> AvailableAnswersModified;

        public event EventHandler AllowBlankQuestionGroupChanged;
        public event EventHandler AllowBlankQuestionChanged;
        public event EventHandler AllowBlankAnswerChanged;

        /// <summary>
        /// Raised on selection changes and after refreshes that ask for it, but not while the
        /// matching filtered list is being rebuilt.
        /// </summary>
        public event EventHandler SelectedQuestionGroupChanged;
        public event EventHandler SelectedQuestionChanged;
        public event EventHandler SelectedAnswerChanged;

        public event EventHandler ShowQuestionGroupsChanged;
        public event EventHandler ShowQuestionsChanged;
        public event EventHandler ShowAnswersChanged;
        #endregion

        #region Methods

        #region Protected Methods

        /// <summary>
        /// The refresh runs before handlers are told, so they see the rebuilt list. The last check
        /// raises SelectedQuestionGroupChanged when the rebuilt list holds exactly one entry and
        /// that entry is selected. Any selection made during the rebuild was dropped because the
        /// reloading flag was set, so it is announced here once the flag is clear. Example: blank
        /// groups are off and one source group is added, so the list holds just that group; if the
        /// combo box has selected it, listeners hear about it here.
        /// </summary>
        protected virtual void OnAvailableQuestionGroupsModified(ListChangedEventArgs SourceArgs) {
            if (this.AutoRefreshAvailableQuestionGroups) {
                RefreshAvailableQuestionGroups(false);
            }
            if (this.AvailableQuestionGroupsModified != null) {
                this.AvailableQuestionGroupsModified(this, SourceArgs);
            }
            if (this.AutoRefreshAvailableQuestionGroups &&
                this.m_oFilteredAvailableQuestionGroups.Count == 1 &&
                this.cbxQuestionGroups.SelectedItem != null) {
                OnSelectedQuestionGroupChanged();
            }
        }

        /// <summary>
        /// Same sequence as OnAvailableQuestionGroupsModified, applied to the question lists, flag
        /// and event.
        /// </summary>
        protected virtual void OnAvailableQuestionsModified(ListChangedEventArgs SourceArgs) {
            if (this.AutoRefreshAvailableQuestions) {
                RefreshAvailableQuestions(false);
            }
            if (this.AvailableQuestionsModified != null) {
                this.AvailableQuestionsModified(this, SourceArgs);
            }
            if (this.AutoRefreshAvailableQuestions &&
                this.m_oFilteredAvailableQuestions.Count == 1 &&
                this.cbxQuestions.SelectedItem != null) {
                OnSelectedQuestionChanged();
            }
        }

        /// <summary>
        /// Same sequence as OnAvailableQuestionGroupsModified, applied to the answer lists, flag
        /// and event.
        /// </summary>
        protected virtual void OnAvailableAnswersModified(ListChangedEventArgs SourceArgs) {
            if (this.AutoRefreshAvailableAnswers) {
                RefreshAvailableAnswers(false);
            }
            if (this.AvailableAnswersModified != null) {
                this.AvailableAnswersModified(this, SourceArgs);
            }
            if (this.AutoRefreshAvailableAnswers &&
                this.m_oFilteredAvailableAnswers.Count == 1 &&
                this.cbxAnswers.SelectedItem != null) {
                OnSelectedAnswerChanged();
            }
        }

        /// <summary>
        /// Only announces the new flag value. The filtered list keeps or lacks its N/A entry until
        /// the next RefreshAvailableQuestionGroups.
        /// </summary>
        protected virtual void OnAllowBlankQuestionGroupChanged() {
            if (this.AllowBlankQuestionGroupChanged != null) {
                this.AllowBlankQuestionGroupChanged(this, new EventArgs());
            }
        }

        protected virtual void OnAllowBlankQuestionChanged() {
            if (this.AllowBlankQuestionChanged != null) {
                this.AllowBlankQuestionChanged(this, new EventArgs());
            }
        }

        protected virtual void OnAllowBlankAnswerChanged() {
            if (this.AllowBlankAnswerChanged != null) {
                this.AllowBlankAnswerChanged(this, new EventArgs());
            }
        }

        /// <summary>
        /// Every path that raises the event comes through here, including the combo box handler and
        /// the Refresh and Modified methods. The event is dropped while
        /// RefreshAvailableQuestionGroups is rebuilding the list.
        /// </summary>
        protected virtual void OnSelectedQuestionGroupChanged() {
            if (!this.m_bReloadingFilteredAvailableQuestionGroups) {
                if (this.SelectedQuestionGroupChanged != null) {
                    this.SelectedQuestionGroupChanged(this, new EventArgs());
                }
            }
        }

        protected virtual void OnSelectedQuestionChanged() {
            if (!this.m_bReloadingFilteredAvailableQuestions) {
                if (this.SelectedQuestionChanged != null) {
                    this.SelectedQuestionChanged(this, new EventArgs());
                }
            }
        }

        protected virtual void OnSelectedAnswerChanged() {
            if (!this.m_bReloadingFilteredAvailableAnswers) {
                if (this.SelectedAnswerChanged != null) {
                    this.SelectedAnswerChanged(this, new EventArgs());
                }
            }
        }

        /// <summary>
        /// Hides the whole row, label included. Because the panels are docked to the top, the rows
        /// below move up to fill the space.
        /// </summary>
        protected virtual void OnShowQuestionGroupsChanged() {
            if (this.ShowQuestionGroups) {
                this.pnlQuestionGroups.Visible = true;
            }
            else {
                this.pnlQuestionGroups.Visible = false;
            }
            if (this.ShowQuestionGroupsChanged != null) {
                this.ShowQuestionGroupsChanged(this, new EventArgs());
            }
        }

        protected virtual void OnShowQuestionsChanged() {
            if (this.ShowQuestions) {
                this.pnlQuestions.Visible = true;
            }
            else {
                this.pnlQuestions.Visible = false;
            }
            if (this.ShowQuestionsChanged != null) {
                this.ShowQuestionsChanged(this, new EventArgs());
            }
        }

        protected virtual void OnShowAnswersChanged() {
            if (this.ShowAnswers) {
                this.pnlAnswers.Visible = true;
            }
            else {
                this.pnlAnswers.Visible = false;
            }
            if (this.ShowAnswersChanged != null) {
                this.ShowAnswersChanged(this, new EventArgs());
            }
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Searches the filtered list, not the source list, and selects the first entry whose value
        /// equals the ID by exact, case-sensitive string comparison. If nothing matches, the
        /// current selection is left unchanged, so the list must be refreshed first. An empty ID
        /// picks the N/A entry when one is present.
        /// </summary>
        public void SetSelectedQuestionGroupByID(string QuestionGroupID) {
            foreach (KeyValuePair<string, string> ProspectiveSelectedQuestionGroup in this.m_oFilteredAvailableQuestionGroups) {
                if (ProspectiveSelectedQuestionGroup.Value == QuestionGroupID) {
                    this.cbxQuestionGroups.SelectedItem = ProspectiveSelectedQuestionGroup;
                    break;
                }
            }
        }

        /// <summary>
        /// Same exact-value search as SetSelectedQuestionGroupByID, run over the filtered question
        /// list.
        /// </summary>
        public void SetSelectedQuestionByID(string QuestionID) {
            foreach (KeyValuePair<string, string> ProspectiveSelectedQuestion in this.m_oFilteredAvailableQuestions) {
                if (ProspectiveSelectedQuestion.Value == QuestionID) {
                    this.cbxQuestions.SelectedItem = ProspectiveSelectedQuestion;
                    break;
                }
            }
        }

        /// <summary>
        /// Matches the answer's value, which is what SaveDetailsToRule stores as the answer name,
        /// against the filtered answer list.
        /// </summary>
        public void SetSelectedAnswerByBackendName(string AnswerBackendName) {
            foreach (KeyValuePair<string, string> ProspectiveSelectedAnswer in this.m_oFilteredAvailableAnswers) {
                if (ProspectiveSelectedAnswer.Value == AnswerBackendName) {
                    this.cbxAnswers.SelectedItem = ProspectiveSelectedAnswer;
                    break;
                }
            }
        }

        /// <summary>
        /// Rebuilds the bound list from AvailableQuestionGroups. The reloading flag is raised first
        /// so that selection changes caused by Clear and Add stay silent. The optional (N/A, empty)
        /// entry is added next, then every source pair in order. Example: with
        /// AllowBlankQuestionGroup true and two source groups, the combo box gets three entries
        /// with N/A first. If UpdateSelectedQuestionGroup is true and an entry ends up selected,
        /// one SelectedQuestionGroupChanged is raised after the flag is cleared.
        /// </summary>
        public void RefreshAvailableQuestionGroups(bool UpdateSelectedQuestionGroup) {
            this.m_bReloadingFilteredAvailableQuestionGroups = true;
            this.m_oFilteredAvailableQuestionGroups.Clear();
            if (AllowBlankQuestionGroup) {
                this.m_oFilteredAvailableQuestionGroups.Add(new KeyValuePair<string, string>("N/A", ""));
            }
            foreach (KeyValuePair<string, string> AvailableQuestionGroup in this.AvailableQuestionGroups) {
                this.m_oFilteredAvailableQuestionGroups.Add(AvailableQuestionGroup);
            }
            this.m_bReloadingFilteredAvailableQuestionGroups = false;
            if (UpdateSelectedQuestionGroup && this.cbxQuestionGroups.SelectedItem != null) {
                OnSelectedQuestionGroupChanged();
            }
        }

        /// <summary>
        /// Same rebuild as RefreshAvailableQuestionGroups for questions. The blank entry is on by
        /// default here, so two source questions give three entries.
        /// </summary>
        public void RefreshAvailableQuestions(bool UpdateSelectedQuestion) {
            this.m_bReloadingFilteredAvailableQuestions = true;
            this.m_oFilteredAvailableQuestions.Clear();
            if (AllowBlankQuestion) {
                this.m_oFilteredAvailableQuestions.Add(new KeyValuePair<string, string>("N/A", ""));
            }
            foreach (KeyValuePair<string, string> AvailableQuestion in this.AvailableQuestions) {
                this.m_oFilteredAvailableQuestions.Add(AvailableQuestion);
            }
            this.m_bReloadingFilteredAvailableQuestions = false;
            if (UpdateSelectedQuestion && this.cbxQuestions.SelectedItem != null) {
                OnSelectedQuestionChanged();
            }
        }

        /// <summary>
        /// Same rebuild as RefreshAvailableQuestionGroups for answers, using AllowBlankAnswer and
        /// the answer reloading flag.
        /// </summary>
        public void RefreshAvailableAnswers(bool UpdateSelectedAnswer) {
            this.m_bReloadingFilteredAvailableAnswers = true;
            this.m_oFilteredAvailableAnswers.Clear();
            if (AllowBlankAnswer) {
                this.m_oFilteredAvailableAnswers.Add(new KeyValuePair<string, string>("N/A", ""));
            }
            foreach (KeyValuePair<string, string> AvailableAnswer in this.AvailableAnswers) {
                this.m_oFilteredAvailableAnswers.Add(AvailableAnswer);
            }
            this.m_bReloadingFilteredAvailableAnswers = false;
            if (UpdateSelectedAnswer && this.cbxAnswers.SelectedItem != null) {
                OnSelectedAnswerChanged();
            }
        }

        #endregion

        #endregion

        #region Event Handlers

        /// <summary>
        /// Forward every change to a source list, whatever its ListChangedType, to the matching
        /// Modified method.
        /// </summary>
        private void AvailableQuestionGroups_ListChanged(object sender, ListChangedEventArgs e) {
            OnAvailableQuestionGroupsModified(e);
        }

        private void AvailableQuestions_ListChanged(object sender, ListChangedEventArgs e) {
            OnAvailableQuestionsModified(e);
        }

        private void AvailableAnswers_ListChanged(object sender, ListChangedEventArgs e) {
            OnAvailableAnswersModified(e);
        }

        /// <summary>
        /// Send combo box selection changes through the On...Changed methods so that the reloading
        /// flags also apply to them.
        /// </summary>
        private void cbxQuestionGroups_SelectedIndexChanged(object sender, EventArgs e) {
            OnSelectedQuestionGroupChanged();
        }

        private void cbxQuestions_SelectedIndexChanged(object sender, EventArgs e) {
            OnSelectedQuestionChanged();
        }

        private void cbxAnswers_SelectedIndexChanged(object sender, EventArgs e) {
            OnSelectedAnswerChanged();
        }

        #endregion

        /// <summary>
        /// Identifies this control as the one that handles the target part of a rule.
        /// </summary>
        public override RuleDetailControlTypes Type {
            get {
                return RuleDetailControlTypes.Target;
            }
        }

        /// <summary>
        /// Checks only visible lists, and only that SelectedValue is not null. A chosen N/A entry
        /// has an empty string value and therefore passes. Each failing check adds its own message,
        /// so up to three messages can result. Example: answers are hidden and no question is
        /// selected, so one message is added and false is returned.
        /// </summary>
        public override bool AreRuleDetailsValid(
            SimpleRule SourceRule
            , ref RuleDetailValidationErrorManager ValidationErrors
        ) {
            bool bIsRuleSuccessful = true;

            // check for filled in dropdowns
            if (this.ShowQuestionGroups && this.cbxQuestionGroups.SelectedValue == null) {
                ValidationErrors.AddMessage("No target question group is selected.");
                bIsRuleSuccessful = false;
            }
            if (this.ShowQuestions && this.cbxQuestions.SelectedValue == null) {
                ValidationErrors.AddMessage("No target question is selected.");
                bIsRuleSuccessful = false;
            }
            if (this.ShowAnswers && this.cbxAnswers.SelectedValue == null) {
                ValidationErrors.AddMessage("No target answer is selected.");
                bIsRuleSuccessful = false;
            }
            return bIsRuleSuccessful;
        }

        /// <summary>
        /// Selects the group, then the question, then the answer, each by value and in that order;
        /// each selection raises its own event when it changes. The IDs are turned into text and
        /// compared exactly with the list values, so those values must use the same text form. An
        /// entry missing from its filtered list is skipped silently and does not make the load
        /// fail.
        /// </summary>
        public override bool LoadRuleDetails(
            SimpleRule SourceRule,
            ref RuleDetailLoadErrorManager LoadErrors
        ) {
            bool bIsRuleSuccessful = true;

            if (SourceRule.Target != null) {
                SetSelectedQuestionGroupByID(SourceRule.Target.GroupID.ToString());
                SetSelectedQuestionByID(SourceRule.Target.QuestionID.ToString());
                SetSelectedAnswerByBackendName(SourceRule.Target.AnswerName);
            }
            else {
                // A missing target is an error only when the rule has no positive custom action
                // function ID. If it has one, the load succeeds with nothing selected.
                if (SourceRule.CustomActionFunctionID <= 0) {
                    bIsRuleSuccessful = false;
                    LoadErrors.AddMessage("The target of the rule is null.");
                }
            }
            return bIsRuleSuccessful;
        }

        /// <summary>
        /// Writes only the visible lists into the existing Target, so a hidden list leaves its
        /// fields as they were. An empty or missing value, from the N/A entry or from no selection,
        /// stores Guid.Empty and an empty name. Group and question values are parsed with new Guid,
        /// which throws FormatException for text that is not a valid GUID instead of adding a save
        /// error.
        /// </summary>
        public override bool SaveDetailsToRule(
            SimpleRule SourceRule,
            ref RuleDetailSaveErrorManager SaveErrors
        ) {
            bool bIsSaveSuccessful = true;

            // grab the dropdown values
            if (SourceRule.Target != null) {
                if (this.ShowQuestionGroups) {
                    if (this.cbxQuestionGroups.SelectedValue != null && this.cbxQuestionGroups.SelectedValue.ToString().Length > 0) {
                        // The value becomes the stored ID, while the display text on the next line
                        // becomes the stored group name.
                        SourceRule.Target.GroupID = new Guid(this.cbxQuestionGroups.SelectedValue.ToString());
                        SourceRule.Target.GroupName = ((KeyValuePair<string, string>)this.cbxQuestionGroups.SelectedItem).Key;
                    }
                    else {
                        SourceRule.Target.GroupID = Guid.Empty;
                        SourceRule.Target.GroupName = string.Empty;
                    }
                }
                if (this.ShowQuestions) {
                    if (this.cbxQuestions.SelectedValue != null && this.cbxQuestions.SelectedValue.ToString().Length > 0) {
                        SourceRule.Target.QuestionID = new Guid(this.cbxQuestions.SelectedValue.ToString());
                        SourceRule.Target.QuestionName = ((KeyValuePair<string, string>)this.cbxQuestions.SelectedItem).Key;
                    }
                    else {
                        SourceRule.Target.QuestionID = Guid.Empty;
                        SourceRule.Target.QuestionName = string.Empty;
                    }
                }
                if (this.ShowAnswers) {
                    if (this.cbxAnswers.SelectedValue != null && this.cbxAnswers.SelectedValue.ToString().Length > 0) {
                        // Unlike groups and questions, only the value is stored for the answer;
                        // its display text is not written.
                        SourceRule.Target.AnswerName = this.cbxAnswers.SelectedValue.ToString();
                    }
                    else {
                        SourceRule.Target.AnswerName = string.Empty;
                    }
                }
            }
            else {
                // With no Target there is nowhere to write, so the rule is left untouched and the
                // save fails with a message.
                bIsSaveSuccessful = false;
                SaveErrors.AddMessage("The target of the rule is null.");
            }
            return bIsSaveSuccessful;
        }

    }
}
