/*
 * Shows one mull group's wrapping questions in a property control and sends edits back through a
 * wrapping business-logic object. Initialize stores the window group, mull index and display
 * settings, clears the control, then adds one category per question group and an optional line
 * item comment category, tagging every row with a WrapQuestionTag. OnPropChanged reads that tag
 * back to choose the setter, using the stored group and index, so Initialize must run before edits
 * arrive. The other members hand navigation, selection and keys to the property control and
 * re-raise its events, while ClearWindowGroup nulls the group so later edits are dropped.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using DorroTo.PropControl;
using WeltaRia;
using WeltaRia.BusinessLogic;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.Wrap
{
    /// <summary>
    /// The wrapping questions of one mull group of a window group in a property control, with the line item comment
    /// (used by WeltaRia.DEC and DECGraphic; its rows answer as the wrapping rows of WindowQuestionControlB do). An
    /// answer goes to the wrapping business logic, which raises PropertyChanged when it takes it.
    /// </summary>
    public class WrapQuestionControlB : UserControl
    {
        /// <summary>
        /// What a wrapping row answers: a question of a question group of one mull group, or that mull group's
        /// line item comment.
        /// </summary>
        public class WrapQuestionTag
        {
            public Guid gMullWindowGroupID;
            public Question oQ;
            public QuestionGroup oQG;
            /// <summary>
            /// When true, only gMullWindowGroupID is set as well, and oQ and oQG stay null, so code
            /// must check this flag before reading oQ.
            /// </summary>
            public bool IsRoomComment;
        }

        public delegate void OnPropertyChangeHandler();
        public event OnPropertyChangeHandler PropertyChanged;
        public delegate void OnPropertySelectedHandler(PropChangeEventArgs e);
        public event OnPropertySelectedHandler PropertySelected;
        public delegate void NoNextAutoAdvanceControlHandler();
        public event NoNextAutoAdvanceControlHandler NoNextAutoAdvanceControl;
        public delegate void FoundNextAutoAdvanceControllHandler();
        public event FoundNextAutoAdvanceControllHandler FoundNextAutoAdvanceControl;
        public delegate bool ProcessPropControlTabHandler(bool Forward, bool HasNextControl);
        /// <summary>
        /// The wrapper attached in the constructor returns false when no handler is attached, so
        /// the property control then gets false for a tab.
        /// </summary>
        public event ProcessPropControlTabHandler ProcessPropControlTab;

        private PropControl propControl1;
        private AWindowGroup m_oWG;
        private int m_iMullIndex;
        private NumericDisplayParameters m_oNumericDisplayParameters;
        private ParadigmPlusAppConfig m_oAppConfig;
        /// <summary>
        /// Replaced with a new instance on every Initialize call, so it never outlives one mull
        /// group selection.
        /// </summary>
        private BusinessLogicWrapping m_oBusinessLogicWrapping;

        public WrapQuestionControlB()
        {
            propControl1 = new PropControl();
            propControl1.Dock = DockStyle.Fill;
            // OnPropChanged is the only path from a user edit to the business logic, and the only
            // place PropertyChanged is raised.
            propControl1.PropertyChanged += new PropControl.OnPropertyChangeHandler(OnPropChanged);
            propControl1.PropertySelected += new PropControl.OnPropertyChangeHandler(delegate(object o, PropChangeEventArgs e) { if (PropertySelected != null) PropertySelected(e); });
            propControl1.ProcessTab += new PropControl.ProcessTabHandler(delegate(bool Forward, bool HasNextControl) { return ProcessPropControlTab != null && ProcessPropControlTab(Forward, HasNextControl); });
            propControl1.NoNextAutoAdvanceControl += new PropControl.NoNextAutoAdvanceControlHandler(delegate() { if (NoNextAutoAdvanceControl != null) NoNextAutoAdvanceControl(); });
            propControl1.FoundNextAutoAdvanceControl += new PropControl.FoundNextAutoAdvanceControllHandler(delegate() { if (FoundNextAutoAdvanceControl != null) FoundNextAutoAdvanceControl(); });
            Controls.Add(propControl1);
        }

        /// <summary>Shows the wrapping questions of the window group's mull group at mullGroupIndex.</summary>
        public void Initialize(AWindowGroup windowGroup, int mullGroupIndex, NumericDisplayParameters numericDisplayParameters, ParadigmPlusAppConfig appConfig, ConfiguratorAppObject configApp)
        {
            m_oWG = windowGroup;
            m_iMullIndex = mullGroupIndex;
            m_oNumericDisplayParameters = numericDisplayParameters;
            m_oAppConfig = appConfig;
            // Created before the range check, so even a call with an invalid index replaces the
            // business logic object.
            m_oBusinessLogicWrapping = new BusinessLogicWrapping(configApp, false);
            // Clearing comes before the check, so an invalid group or index leaves an empty
            // control rather than the rows of the previous mull group.
            propControl1.ClearMe();
            // With two mull groups, an index of -1 or 2 returns here with nothing shown, though
            // m_oWG and m_iMullIndex keep the values passed in.
            if (m_oWG == null || mullGroupIndex < 0 || mullGroupIndex >= m_oWG.mullWindowGroups.Count)
            {
                return;
            }
            AMullWindowGroup oMWG = m_oWG.mullWindowGroups[mullGroupIndex];
            foreach (QuestionGroup oQG in oMWG.WrappingDLL.QuestionGroups)
            {
                PropCategoryItem oPCI = new PropCategoryItem(oQG.Name);
                foreach (Question oQ in oQG.Questions.VisibleQuestions)
                {
                    WrapQuestionTag oWQT = new WrapQuestionTag();
                    oWQT.gMullWindowGroupID = oMWG.ID;
                    oWQT.oQ = oQ;
                    oWQT.oQG = oQG;
                    AddWrapQuestion(oQ, oWQT, oPCI);
                }
                // A question group whose questions are all hidden, or all of unsupported types,
                // adds no category.
                if (oPCI.AttributePropItems.Count != 0)
                {
                    propControl1.AddCategory(oPCI);
                }
            }
            // The comment row appears only when LetPKSetCommentRoomField and HideCommentRoomField
            // are both false.
            if (!m_oAppConfig.LetPKSetCommentRoomField && !m_oAppConfig.HideCommentRoomField)
            {
                PropCategoryItem oPCI = new PropCategoryItem("Line Item");
                PropAttributeItem oPAI_Room = new PropAttributeItem(m_oAppConfig.CommentRoomFieldTitle, oMWG.CommonDLL.CommentRoomField);
                // This row's ID is the mull group's ID, not a question ID as on the other rows.
                oPAI_Room.ID = oMWG.ID;
                oPAI_Room.DataType = PropDataType.Character;
                oPAI_Room.Type = PropAttributeType.EditText;
                oPAI_Room.MaxLength = m_oAppConfig.CommentRoomFieldLength;
                WrapQuestionTag oWQT = new WrapQuestionTag();
                oWQT.gMullWindowGroupID = oMWG.ID;
                oWQT.IsRoomComment = true;
                oPAI_Room.Tag = oWQT;
                oPCI.AttributePropItems.Add(oPAI_Room);
                propControl1.AddCategory(oPCI);
            }
        }

        private void AddWrapQuestion(Question oQ, WrapQuestionTag oWQT, PropCategoryItem oPCI)
        {
            string sAnswer;
            // Free numeric and free text questions keep EditText and an empty oValues list; only
            // the two multi-choice types switch to a drop list.
            PropAttributeType oType = PropAttributeType.EditText;
            ArrayList oValues = new ArrayList();
            switch (oQ.QuestionType)
            {
                case QuestionTypes.MultiChoiceNumeric:
                case QuestionTypes.MultiChoiceText:
                    oType = PropAttributeType.DropList;
                    // With no current answer the drop list starts blank, and only visible answers
                    // become choices.
                    sAnswer = oQ.CurrentAnswer == null ? string.Empty : oQ.CurrentAnswer.DisplayName;
                    foreach (Answer a in oQ.Answers.GetVisibleAnswers())
                    {
                        PropListAnswer oPLA = new PropListAnswer();
                        oPLA.DisplayName = a.DisplayName;
                        oPLA.ID = a.ID;
                        oValues.Add(oPLA);
                    }
                    break;
                case QuestionTypes.FreeNumeric:
                    // A stored value of -1 counts as unanswered and shows an empty cell; 2.5 would
                    // show as "2.5".
                    sAnswer = oQ.CurrentFloatValue == -1 ? string.Empty : oQ.CurrentFloatValue.ToString();
                    break;
                case QuestionTypes.FreeText:
                    sAnswer = oQ.CurrentStringValue;
                    break;
                default:
                    // Any other question type adds no row at all.
                    return;
            }
            PropAttributeItem oQuestionItem = new PropAttributeItem(oQ.DisplayName, sAnswer);
            oQuestionItem.Tag = oWQT;
            oQuestionItem.Type = oType;
            oQuestionItem.Locked = oQ.Locked;
            oQuestionItem.Values = oValues;
            oQuestionItem.ID = oQ.QuestionID;
            // Gray background is requested only when the config flag is set and the question is
            // locked; otherwise the color follows the stop type alone.
            oQuestionItem.BackGroundColor = CommonFunctions.GetBackgroundColorForStopType(oQ.StopType, m_oAppConfig.UseGrayBackgroundForLockedFields && oQuestionItem.Locked);
            oPCI.AttributePropItems.Add(oQuestionItem);
        }

        private void OnPropChanged(object o, PropChangeEventArgs e)
        {
            // Rows with no WrapQuestionTag, and edits after ClearWindowGroup, fall out here
            // without touching the business logic.
            WrapQuestionTag oWrapTag = e == null || e.Attribute == null ? null : e.Attribute.Tag as WrapQuestionTag;
            if (oWrapTag == null || m_oWG == null)
            {
                return;
            }
            bool bTriggerChange = false;
            if (oWrapTag.IsRoomComment)
            {
                string sComment;
                // The business logic returns the comment it kept through sComment; on success that
                // value replaces e.Answer, so the row shows what was actually stored.
                bTriggerChange = m_oBusinessLogicWrapping.SetLineItemComment(m_oWG, m_iMullIndex, Convert.ToString(e.Answer), out sComment);
                if (bTriggerChange)
                {
                    e.Answer = sComment;
                }
            }
            else if (oWrapTag.oQ.QuestionType == QuestionTypes.FreeNumeric || oWrapTag.oQ.QuestionType == QuestionTypes.FreeText)
            {
                // Free answers go over as text, along with the measurement conversion settings, so
                // the business logic can convert a displayed value to the backend unit.
                bTriggerChange = m_oBusinessLogicWrapping.SetAnswer(m_oWG, m_iMullIndex, oWrapTag.oQ, Convert.ToString(e.Answer), m_oNumericDisplayParameters.ConvertMeasurementValues,
                    m_oNumericDisplayParameters.BackendMeasurementType, m_oNumericDisplayParameters.DisplayMeasurementType, AnsweredBy.User);
            }
            else if (e.ListAnswer != null)
            {
                // A list question is answered by the chosen answer's ID; a null ListAnswer makes
                // no call and raises no event.
                bTriggerChange = m_oBusinessLogicWrapping.SetAnswer(m_oWG, m_iMullIndex, oWrapTag.oQ, e.ListAnswer.ID, AnsweredBy.User);
            }
            // Raised only when the setter reports that it took the answer, so rejected edits stay
            // silent.
            if (bTriggerChange && PropertyChanged != null)
            {
                PropertyChanged();
            }
        }

        public void ClearWindowGroup()
        {
            // Setting the group to null makes OnPropChanged ignore any edit that arrives after
            // this.
            m_oWG = null;
            propControl1.ClearMe();
        }

        public void ClearPropControlSelection()
        {
            propControl1.ClearSelections();
        }

        public void SelectFirstAutoAdvanceControl(bool DoNotThrowEvent)
        {
            propControl1.SelectFirstAutoAdvanceControl(DoNotThrowEvent);
        }

        public void GotoPrevControl()
        {
            propControl1.GotoPrevControl();
        }

        public void GotoNextControl()
        {
            propControl1.GotoNextControl();
        }

        public void UserKey(Keys key, bool DoNotThrowEvent, bool DoNotLoopSearch)
        {
            // F6 moves back, F7 forward and F8 to the next auto-advance control; any other key
            // does nothing.
            switch (key)
            {
                case Keys.F6:
                    propControl1.GotoPrevControl();
                    break;
                case Keys.F7:
                    propControl1.GotoNextControl();
                    break;
                case Keys.F8:
                    propControl1.GotoNextAutoAdvanceControl(DoNotThrowEvent, DoNotLoopSearch);
                    break;
            }
        }

        public bool TrySelectNextControl()
        {
            // Checks first, so the return value tells the caller whether focus moved or whether it
            // should move on to another control.
            if (propControl1.HasNextControl())
            {
                propControl1.GotoNextControl();
                return true;
            }
            return false;
        }

        public bool SelectUnansweredInCurrentPropList()
        {
            return propControl1.GoToFirstUnansweredControl(false);
        }

        /// <summary>The selected row's ID, or the hidden selection's while HideSelection hides it.</summary>
        public Guid SelectedID
        {
            get
            {
                Guid id = propControl1.SelectedID;
                return id == Guid.Empty ? propControl1.HiddenSelectedID : id;
            }
        }

        public bool HideSelection
        {
            get { return propControl1.HideSelection; }
            set { propControl1.HideSelection = value; }
        }
    }
}
