/*
 * Turns the configured quote questions into rows of caption label plus input on this control,
 * stacked in one column, and converts the answers to and from an XML string. LoadNewQuoteQuestions
 * builds one input per question through AddDate, AddDropDown or AddTextBox. It records each row in
 * m_lstQuestionsToControls and then lays the rows out through the resize handler. That list is the
 * shared state: validation, clearing, answer loading, answer writing and layout all walk it in
 * configuration order. LoadNewQuoteQuestions has to run first, because before it the list is
 * empty, the other methods change nothing, and the written XML is a bare root element.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.ApplicationConfiguration;
using DorroTo.ZALDETIACalendarControl;


namespace DorroTo.NewQuoteQuestions
{
	/// <summary>
	/// Owns its child controls: each load empties Controls and fills it again from the
	/// configuration.
	/// </summary>
	public class NewQuoteQuestionsControl
        :UserControl
	{
        /// <summary>
        /// Pixel constants used by the resize handler: left margin, gap between the label column
        /// and the input column, and gap between rows.
        /// </summary>
        private const int FORM_INDENT = 8;
        private const int HORIZONTAL_SPACING = 8;
        private const int VERTICAL_SPACING = 8;
        /// <summary>
        /// Kept free at the right edge while the vertical scroll bar shows, so inputs end before
        /// it.
        /// </summary>
        private const int VSCROLL_WIDTH = 17;
        private const int FONT_SIZE = 8;
        private const string FONT_NAME = "MS Sans Serif";
        /// <summary>
        /// Floor for the label column width; the column is this wide even when every caption is
        /// shorter.
        /// </summary>
        private const int MIN_LABEL_WIDTH = 72;

        private clsApplicationConfiguration m_oAppConfig = null;
        
        /// <summary>
        /// One entry per built row, in configuration order, matching the labels and inputs added to
        /// Controls.
        /// </summary>
        private List<QuestionToControls> m_lstQuestionsToControls = null;
        /// <summary>
        /// Width of the widest autosized caption from the last load, at least MIN_LABEL_WIDTH;
        /// every label is set to it so all inputs start at the same x.
        /// </summary>
        private int m_iMaxLabelWidth;

        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Pairs one question's input and label with its definition; QuestionObject.ControlType
        /// decides which concrete type QuestionControl is cast to in the methods below.
        /// </summary>
        private class QuestionToControls
        {
            private Control m_ctlQuestion = null;
            private Label m_lblLabel = null;
            private NewQuoteQuestion m_oQuestion = null;

            public Control QuestionControl
            {
                get
                {
                    return m_ctlQuestion;
                }
                set
                {
                    m_ctlQuestion = value;
                }
            }

            public Label QuestionLabel
            {
                get
                {
                    return m_lblLabel;
                }
                set
                {
                    m_lblLabel = value;
                }
            }

            public NewQuoteQuestion QuestionObject
            {
                get
                {
                    return m_oQuestion;
                }
                set
                {
                    m_oQuestion = value;
                }
            }
        }

        public NewQuoteQuestionsControl()
        {
            InitializeComponent();

            // The resize handler returns early while this list is null.
            m_lstQuestionsToControls = new List<QuestionToControls>();
        }

        /// <summary>
        /// Used by LoadNewQuoteQuestions when it is called with null.
        /// </summary>
        public clsApplicationConfiguration AppConfig
        {
            get
            {
                return m_oAppConfig;
            }
            set
            {
                m_oAppConfig = value;
            }
        }

        /// <summary>
        /// Builds the controls and loads them with the quote questions default answer
        /// returns true if quote questions exist
        /// </summary>
        public bool LoadNewQuoteQuestions(clsApplicationConfiguration AppConfig)
        {
            Control oControl = null;
            Label oLabel = null;
            bool bQuesFound = false;

            //don't do anything on bad data
            if (AppConfig == null && m_oAppConfig == null)
                return bQuesFound;

            //grab config info
            if (AppConfig != null)
                m_oAppConfig = AppConfig;

            // Both the visible controls and the row list are reset, so a reload replaces every row
            // rather than adding to it.
            this.Controls.Clear();
            m_lstQuestionsToControls.Clear();

            //clear max value
            m_iMaxLabelWidth = MIN_LABEL_WIDTH;

            // One Font instance is shared by every label and input built in this pass.
            Font oFont = new Font(FONT_NAME, FONT_SIZE);
            //create controls
            if (m_oAppConfig.NewQuoteQuestions != null)
            {
                foreach (NewQuoteQuestion oQuestion in m_oAppConfig.NewQuoteQuestions.Questions)
                {
                    oControl = null;
                    switch (oQuestion.ControlType)
                    {
                        case NewQuoteQuestionControlType.Date:
                            oControl = AddDate(oQuestion);
                            break;

                        case NewQuoteQuestionControlType.DropDown:
                            oControl = AddDropDown(oQuestion);
                            break;

                        case NewQuoteQuestionControlType.TextBox:
                            oControl = AddTextBox(oQuestion);
                            break;

                        // A question whose type is none of the three handled ones gets no row and
                        // does not count toward the return value.
                        default:
                            break;
                    }

                    if (oControl != null)
                    {
                        bQuesFound = true;

                        oLabel = new Label();
                        oLabel.Text = oQuestion.Caption;
                        oLabel.AutoSize = true;
                        oLabel.Font = oFont;
                        oControl.Font = oFont;
                        
                        // The label is added before its Width is compared, so with AutoSize on the
                        // width reflects its caption; a caption wider than 72 pixels widens the
                        // whole label column.
                        this.Controls.Add(oLabel);
                        this.Controls.Add(oControl);

                        if (oLabel.Width > m_iMaxLabelWidth)
                        {
                            m_iMaxLabelWidth = oLabel.Width;
                        }

                        QuestionToControls oQuesToControls = new QuestionToControls();
                        oQuesToControls.QuestionControl = oControl;
                        oQuesToControls.QuestionLabel = oLabel;
                        oQuesToControls.QuestionObject = oQuestion;

                        m_lstQuestionsToControls.Add(oQuesToControls);
                    }
                }
            }
            
            // Runs the layout now with null arguments, which the handler never reads, so rows are
            // placed without waiting for a resize.
            NewQuoteQuestionsControl_Resize(null, null);

            // True once any question produced a row; false when NewQuoteQuestions is null or no
            // question has a handled type.
            return bQuesFound;
        }

        /// <summary>
        /// Validates that the required questions have been answered
        /// </summary>
        /// <param name="ErrorMsg"></param>
        /// <returns>false - if a required question has not been answered</returns>
        public bool ValidateNewQuoteQuestions(ref string ErrorMsg)
        {
            bool bReturn = true;

            // Checks required rows in list order and stops at the first that fails
            // ValidateControl: that input gets focus and ErrorMsg names its caption. If all pass,
            // ErrorMsg keeps whatever the caller passed in.
            foreach (QuestionToControls oQuestToControl in m_lstQuestionsToControls)
            {
                if (oQuestToControl.QuestionObject.Required)
                {
                    if (ValidateControl(oQuestToControl) == false)
                    {
                        oQuestToControl.QuestionControl.Focus();
                        bReturn = false;
                        ErrorMsg = "Required question: " + oQuestToControl.QuestionObject.Caption + " not answered";
                        break;
                    }
                }
            }

            return bReturn;
        }

        /// <summary>
        /// Loads the answer based on the Quote Question answer XML
        /// </summary>
        /// <param name="AnswerXML"></param>
        public void LoadNewQuoteQuestionAnswers(string AnswerXML)
        {
            // A null or empty string puts every row back to its unanswered state instead of
            // parsing.
            if (AnswerXML == null || AnswerXML == string.Empty)
            {
                ClearQuestions();
                return;
            }
            
            XmlDocument oXMLDoc = new XmlDocument();
            // Malformed XML is not caught here; LoadXml throws to the caller.
            oXMLDoc.LoadXml(AnswerXML);
            
            // Only direct children of the root named Question are used and the root's name is not
            // checked. Rows whose key is absent keep their current value. Example:
            // <NewQuoteQuestionValues><Question><Key>k</Key><Answer>a</Answer></Question></NewQuoteQuestionValues>
            // sets only the row keyed k.
            foreach (XmlNode oNode in oXMLDoc.DocumentElement.ChildNodes)
            {
                if (oNode.Name == "Question")
                {
                    // Each Question element is passed on as its own XML text and parsed again by
                    // SetQuestionAnswer.
                    SetQuestionAnswer(oNode.OuterXml);
                }
            }
        }

        /// <summary>
        /// Creates the Quote Question Answer XML for all populated questions
        /// </summary>
        /// <returns>XML String</returns>
        public String GetNewQuoteQuestionAnswers()
        {
            String strAnswer;
            System.Text.StringBuilder oSB = new System.Text.StringBuilder();
            // The writer fills oSB. No XML declaration is written because WriteStartDocument is
            // never called.
            XmlTextWriter oWriter = new XmlTextWriter(new System.IO.StringWriter(oSB));
            oWriter.Formatting = Formatting.Indented;

            oWriter.WriteStartElement("NewQuoteQuestionValues");
            // Every row is written, including those with empty answers, as a Question holding Key
            // then Answer, which is the shape LoadNewQuoteQuestionAnswers reads back.
            foreach (QuestionToControls oQuestToControl in m_lstQuestionsToControls)
            {
                strAnswer = GetQuestionControlAnswer(oQuestToControl);
                
                //write answer
                oWriter.WriteStartElement("Question");

                //write key
                oWriter.WriteStartElement("Key");
                oWriter.WriteString(oQuestToControl.QuestionObject.Key);
                oWriter.WriteEndElement();
                
                //write answer
                oWriter.WriteStartElement("Answer");
                oWriter.WriteString(strAnswer);
                oWriter.WriteEndElement();

                oWriter.WriteEndElement();
            }
                
            oWriter.WriteEndElement();
            // Flushed before oSB is read so buffered output reaches the builder.
            oWriter.Flush();
            oWriter.Close();
            
            return oSB.ToString();
        }

        /// <summary>
        /// Treats a row as answered unless its input is in the empty state that the Add methods
        /// start from and ClearQuestions restores.
        /// </summary>
        private bool ValidateControl(QuestionToControls QuestToControl)
        {
            bool bReturn = true;
            
            if (QuestToControl.QuestionObject.ControlType == NewQuoteQuestionControlType.Date)
            {
                // DateTime.MinValue is the unanswered marker; AddDate starts every picker there.
                if (((DatePicker)QuestToControl.QuestionControl).Value == DateTime.MinValue)
                {
                    bReturn = false;
                }
            }
            else if (QuestToControl.QuestionObject.ControlType == NewQuoteQuestionControlType.DropDown)
            {
                // Index 0 is the blank first item and -1 is no selection, so both fail.
                if (((ComboBox)QuestToControl.QuestionControl).SelectedIndex < 1)
                {
                    bReturn = false;
                }
            }
            else if (QuestToControl.QuestionObject.ControlType == NewQuoteQuestionControlType.TextBox)
            {
                // Only a completely empty text fails; whitespace counts as an answer.
                if (((TextBox)QuestToControl.QuestionControl).Text == string.Empty)
                {
                    bReturn = false;
                }
            }

            return bReturn;
        }

        private Control AddDropDown(NewQuoteQuestion Question)
        {
            ComboBox oComBox = new ComboBox();
            oComBox.DropDownStyle = ComboBoxStyle.DropDownList;
            // Blank first item standing for no answer; ValidateControl and ClearQuestions rely on
            // it being index 0.
            oComBox.Items.Add(string.Empty);
            
            foreach (string strItem in Question.Values)
            {
                // Empty strings in Values are skipped so the blank item appears only at index 0.
                if (strItem != string.Empty)
                {
                    oComBox.Items.Add(strItem);
                }
            }

            if (Question.DefaultAnswer != String.Empty)
            {
                try
                {
                    // DefaultAnswer is an index into Items, counting the blank item. Example:
                    // Values {"Yes","","No"} gives Items {"","Yes","No"}, so "2" selects No. A
                    // non-numeric or out-of-range default throws and is swallowed, so nothing is
                    // selected.
                    oComBox.SelectedIndex = Convert.ToInt32(Question.DefaultAnswer);
                }
                catch
                {
                }
            }

            return oComBox;
        }

        private Control AddDate(NewQuoteQuestion Question)
        {
            DatePicker oDatePicker = new DatePicker();
            oDatePicker.EnableNoneButton(true);
            // Starts unanswered. The Min/Max range is set next, before the default is checked
            // against it.
            oDatePicker.Value = DateTime.MinValue;

            // If both settings are present, FutureOnly wins.
            if (Question.ControlSettings.Contains(NewQuoteQuestionControlSettings.FutureOnly))
            {
                // FutureOnly allows tomorrow onward and PastOnly allows up to yesterday, so today
                // falls outside both.
                oDatePicker.ExcludedDays.MinDate = DateTime.Today.AddDays(1);
                oDatePicker.ExcludedDays.MaxDate = DateTime.MaxValue;
            }
            else if (Question.ControlSettings.Contains(NewQuoteQuestionControlSettings.PastOnly))
            {
                oDatePicker.ExcludedDays.MinDate = DateTime.MinValue;
                oDatePicker.ExcludedDays.MaxDate = DateTime.Today.AddDays(-1);
            }

            if (Question.DefaultAnswer != String.Empty)
            {
                try
                {
                    // A default that Convert.ToDateTime cannot parse throws and is swallowed,
                    // leaving the picker at DateTime.MinValue.
                    DateTime dtDefault = Convert.ToDateTime(Question.DefaultAnswer);
                    // A default outside ExcludedDays.MinDate..MaxDate is ignored. For example,
                    // with FutureOnly a default of today or earlier is dropped.
                    if (dtDefault >= oDatePicker.ExcludedDays.MinDate && dtDefault <= oDatePicker.ExcludedDays.MaxDate)
                            oDatePicker.Value = Convert.ToDateTime(Question.DefaultAnswer);
                }
                catch
                {
                }
            }

            return oDatePicker;
        }

        private Control AddTextBox(NewQuoteQuestion Question)
        {
            TextBox oTextBox = new TextBox();
            // An empty default leaves the new box empty, which ValidateControl treats as
            // unanswered.
            if (Question.DefaultAnswer != string.Empty)
            {
                oTextBox.Text = Question.DefaultAnswer;
            }
            return oTextBox;
        }

        private string GetQuestionControlAnswer(QuestionToControls QuestionToControl)
        {
            string strAnswer = string.Empty;
            if (QuestionToControl.QuestionObject.ControlType == NewQuoteQuestionControlType.Date)
            {
                // Formatted with the current culture's short date pattern, and read back by
                // Convert.ToDateTime under the current culture. An unanswered picker gives the
                // short-date text of DateTime.MinValue, not an empty string.
                strAnswer = ((DatePicker)QuestionToControl.QuestionControl).Value.ToShortDateString();
            }
            else if (QuestionToControl.QuestionObject.ControlType == NewQuoteQuestionControlType.DropDown)
            {
                // Text of the selected item, so the blank first item gives an empty answer.
                strAnswer = ((ComboBox)(QuestionToControl.QuestionControl)).Text;
            }
            else if (QuestionToControl.QuestionObject.ControlType == NewQuoteQuestionControlType.TextBox)
            {
                strAnswer = ((TextBox)QuestionToControl.QuestionControl).Text;
            }

            return strAnswer;
        }

        private void SetQuestionAnswer(string XML)
        {
            //load XML
            String strAnswer = string.Empty;
            string strKey = string.Empty;
            XmlDocument oXML = new XmlDocument();
            oXML.LoadXml(XML);
            
            // Reads the Key and Answer children of one Question element. If either appears twice
            // the later one wins, and any other child is skipped.
            foreach (XmlNode oNode in oXML.DocumentElement.ChildNodes)
            {
                switch (oNode.Name)
                {
                    case "Answer":
                        strAnswer = oNode.InnerText;
                        break;
                    case "Key":
                        strKey = oNode.InnerText;
                        break;
                    default:
                        continue;
                }
            }
            
            //set the answer
            if (strAnswer != string.Empty && strKey != string.Empty)
            {
                // Keys match case-insensitively because both sides are upper-cased, and only the
                // first matching row is set. An empty Answer or Key leaves every row unchanged.
                strKey = strKey.ToUpper();
                foreach (QuestionToControls oQuestToControl in m_lstQuestionsToControls)
                {
                    if (strKey == oQuestToControl.QuestionObject.Key.ToUpper())
                    {
                        SetQuestionControlAnswer(oQuestToControl, strAnswer);
                        break;
                    }
                }
            }
        }

        private void ClearQuestions()
        {
            // Puts each row back to the state ValidateControl treats as unanswered; index 0 always
            // exists because AddDropDown adds the blank item first.
            foreach (QuestionToControls oQuestToControl in m_lstQuestionsToControls)
            {
                NewQuoteQuestionControlType eType = oQuestToControl.QuestionObject.ControlType;

                if (eType == NewQuoteQuestionControlType.Date)
                {
                    ((DatePicker)oQuestToControl.QuestionControl).Value = DateTime.MinValue;
                }
                else if (eType == NewQuoteQuestionControlType.DropDown)
                {
                    ((ComboBox)oQuestToControl.QuestionControl).SelectedIndex = 0;
                }
                else if (eType == NewQuoteQuestionControlType.TextBox)
                {
                    ((TextBox)oQuestToControl.QuestionControl).Text = "";
                }
            }
        }

        private void SetQuestionControlAnswer(QuestionToControls oQuesToControl, String Answer)
        {
            NewQuoteQuestionControlType eType = oQuesToControl.QuestionObject.ControlType;

            // A date answer must parse with Convert.ToDateTime; a failure is not caught here and
            // reaches the caller of LoadNewQuoteQuestionAnswers.
            if (eType == NewQuoteQuestionControlType.Date)
            {
                ((DatePicker)oQuesToControl.QuestionControl).Value = Convert.ToDateTime(Answer);
            }
            else if (eType == NewQuoteQuestionControlType.DropDown)
            {
                ComboBox oCBox = (ComboBox)oQuesToControl.QuestionControl;
                // Drop-down answers match item text case-insensitively. If no item matches, the
                // current selection stays.
                Answer = Answer.ToUpper();

                foreach (String strItem in oCBox.Items)
                {
                    if (strItem.ToUpper() == Answer)
                    {
                        oCBox.SelectedItem = strItem;
                        break;
                    }
                }
            }
            else if (eType == NewQuoteQuestionControlType.TextBox)
            {
                ((TextBox)oQuesToControl.QuestionControl).Text = Answer;
            }
        }

        #region Resize

        private void NewQuoteQuestionsControl_Resize(object sender, EventArgs e)
        {
            // Skips layout while the row list does not exist yet, or the control has no width.
            if (m_lstQuestionsToControls == null)
                return;

            Control oControl;
            Label oLabel;
            int iBottom = 0;

            if (this.Width == 0)
                return;

            int iOffSet;
            // Width includes the scroll bar, so its width is taken off the input column while it
            // shows.
            if (this.VerticalScroll.Visible)
                iOffSet = VSCROLL_WIDTH;
            else
                iOffSet = 0;

            // Rows stack in list order. The first label sits at Top 0 and each later one
            // VERTICAL_SPACING below the previous label's bottom, and each input shares its
            // label's Top.
            for (int i = 0; i < m_lstQuestionsToControls.Count; i++)
            {
                oControl = m_lstQuestionsToControls[i].QuestionControl;
                oLabel = m_lstQuestionsToControls[i].QuestionLabel;

                oLabel.Left = FORM_INDENT;
                if (i == 0)
                {
                    oLabel.Top = 0;
                }
                else
                {
                    oLabel.Top = iBottom + VERTICAL_SPACING;
                }
                
                //resize label
                oLabel.Width = m_iMaxLabelWidth;
                
                //resize question
                oControl.Top = oLabel.Top;
                oControl.Left = oLabel.Left + m_iMaxLabelWidth + HORIZONTAL_SPACING;
                // Example: Width 400 with a 100-pixel label column gives Left 8+100+8 = 116 and
                // Width 400-116-8 = 276, or 259 while the scroll bar shows.
                oControl.Width = this.Width - oControl.Left - FORM_INDENT - iOffSet;

                // The next row is spaced from this label's bottom, not from its input's.
                iBottom = oLabel.Bottom;
            }
        }

        #endregion

        #region Component Designer generated code

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Applies the resource settings and hooks Resize to the layout handler, so rows are placed
        /// again whenever the control changes size.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(NewQuoteQuestionsControl));
            this.SuspendLayout();
            // 
            // NewQuoteQuestionsControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Name = "NewQuoteQuestionsControl";
            this.Resize += new System.EventHandler(this.NewQuoteQuestionsControl_Resize);
            this.ResumeLayout(false);
        }

        #endregion
    }
}
