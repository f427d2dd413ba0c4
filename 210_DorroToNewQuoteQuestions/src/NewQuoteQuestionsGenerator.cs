/*
 * Builds the same label-and-input question rows as the user control, but wraps each row in a
 * fixed-size Panel and hands the panels to a caller through QuestionsToControls instead of placing
 * them itself. LoadNewQuoteQuestions creates one input per handled question through the Add
 * methods and records it in m_lstQuestionsToControls, then a second pass makes one panel per
 * recorded row. Validation, clearing and XML reading and writing walk that row list with the same
 * rules as the control. Answers travel as a NewQuoteQuestionValues root holding one Question with
 * Key and Answer per row. LoadNewQuoteQuestions has to run first; until then both lists are empty.
 */
using System;
using System.Collections.Generic;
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
    /// Has no window of its own; every control it builds ends up inside one of the panels in
    /// m_lstControls.
    /// </summary>
    public class NewQuoteQuestionsGenerator
    {
        /// <summary>
        /// Positions inside each panel: caption near the top-left and input below it at y 21. Point
        /// and Padding are structs, so each assignment from these fields copies the value.
        /// </summary>
        private static Point LABEL_LOCATION = new Point(3, 3);
        private static Point CONTROL_LOCATION = new Point(6, 21);
        private static Padding PANEL_MARGIN = new Padding(3, 0, 3, 0);

        private const int FORM_INDENT = 8;
        /// <summary>
        /// An input at x 6 that is 366 wide ends at 372, which leaves 10 pixels inside the 382-wide
        /// panel.
        /// </summary>
        private const int CONTROL_WIDTH = 366;
        private const int PANEL_WIDTH = 382;
        private const int PANEL_HEIGHT = 46;

        private const int FONT_SIZE = 8;
        private const string FONT_NAME = "MS Sans Serif";

        private clsApplicationConfiguration m_oAppConfig = null;

        /// <summary>
        /// One row per built question in configuration order; the validation and XML methods read
        /// it.
        /// </summary>
        private List<QuestionToControls> m_lstQuestionsToControls = null;
        /// <summary>
        /// Panels in the same order as m_lstQuestionsToControls, one per row.
        /// </summary>
        private List<Control> m_lstControls = null;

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
        /// Returns the list itself, not a copy, holding Panel objects; a caller keeping this
        /// reference sees it cleared and refilled by the next LoadNewQuoteQuestions.
        /// </summary>
        public List<Control> QuestionsToControls
        {
            get
            {
                return m_lstControls;
            }
        }

        public NewQuoteQuestionsGenerator()
        {
            m_lstQuestionsToControls = new List<QuestionToControls>();
            m_lstControls = new List<Control>();
        }

        /// <summary>
        /// Builds the controls and loads them with the quote questions default answer
        /// returns true if quote questions exist
        /// </summary>
        public bool LoadNewQuoteQuestions(clsApplicationConfiguration appConfig)
        {
            bool questionsFound = false;

            //don't do anything on bad data
            if (appConfig == null && m_oAppConfig == null)
                return questionsFound;

            //grab config info
            if (appConfig != null)
                m_oAppConfig = appConfig;

            // Both lists are emptied on each load; panels from an earlier load are only dropped
            // from the list, and any parent already holding them is not touched here.
            m_lstQuestionsToControls.Clear();
            m_lstControls.Clear();

            //Build our font
            Font font = new Font(FONT_NAME, FONT_SIZE);

            //create controls
            if (m_oAppConfig.NewQuoteQuestions != null)
            {
                Control control;
                Label label;

                // A question of an unhandled type produces no row and no panel and does not set
                // questionsFound.
                foreach (NewQuoteQuestion oQuestion in m_oAppConfig.NewQuoteQuestions.Questions)
                {
                    control = null;

                    switch (oQuestion.ControlType)
                    {
                        case NewQuoteQuestionControlType.Date:
                            control = AddDate(oQuestion);
                            break;

                        case NewQuoteQuestionControlType.DropDown:
                            control = AddDropDown(oQuestion);
                            break;

                        case NewQuoteQuestionControlType.TextBox:
                            control = AddTextBox(oQuestion);
                            break;

                        default:
                            break;
                    }

                    if (control != null)
                    {
                        questionsFound = true;

                        //Create a cool label
                        label = new Label();
                        label.Text = oQuestion.Caption;
                        label.AutoSize = true;
                        // Positions are relative to the panel the label and input are added to
                        // below.
                        label.Location = LABEL_LOCATION;
                        label.Font = font;

                        //Restyle control
                        control.Font = font;
                        control.Location = CONTROL_LOCATION;
                        control.Width = CONTROL_WIDTH;
                        // Anchored left and right, the input stretches with its panel if the panel
                        // is widened.
                        control.Anchor = AnchorStyles.Top | AnchorStyles.Left | AnchorStyles.Right;

                        //Add the question to our list
                        QuestionToControls quesToControls = new QuestionToControls()
                        {
                            QuestionControl = control,
                            QuestionLabel = label,
                            QuestionObject = oQuestion
                        };

                        m_lstQuestionsToControls.Add(quesToControls);
                    }
                }

                //Add our questions to the form
                foreach (QuestionToControls questionToControl in m_lstQuestionsToControls)
                {
                    //Create our panel to display the question on
                    Panel panel = new Panel();
                    // Fixed size with no layout of its own; the label and input keep the positions
                    // set in the first loop.
                    panel.Width = PANEL_WIDTH;
                    panel.Height = PANEL_HEIGHT;
                    // Horizontal margin only; Margin takes effect in a parent with a layout
                    // engine, such as a FlowLayoutPanel.
                    panel.Margin = PANEL_MARGIN;

                    //Add the controls to the panel
                    panel.Controls.Add(questionToControl.QuestionLabel);
                    // Label goes in before the input, giving both panels the same child order.
                    panel.Controls.Add(questionToControl.QuestionControl);
                
                    m_lstControls.Add(panel);
                }
            }

            // True when at least one question produced a row and so a panel.
            return questionsFound;
        }

        /// <summary>
        /// Validates that the required questions have been answered
        /// </summary>
        /// <param name="errorMsg"></param>
        /// <returns>false - if a required question has not been answered</returns>
        public bool ValidateNewQuoteQuestions(ref string errorMsg)
        {
            bool bReturn = true;

            // Required rows are checked in list order. The first that fails gets focus, is named
            // in errorMsg, and ends the loop; when all pass errorMsg is left unchanged.
            foreach (var questionToControl in m_lstQuestionsToControls)
            {
                if (questionToControl.QuestionObject.Required)
                {
                    if (ValidateControl(questionToControl) == false)
                    {
                        questionToControl.QuestionControl.Focus();
                        bReturn = false;
                        errorMsg = "Required question: " + questionToControl.QuestionObject.Caption + " not answered";
                        break;
                    }
                }
            }

            return bReturn;
        }

        /// <summary>
        /// Loads the answer based on the Quote Question answer XML
        /// </summary>
        /// <param name="answerXML"></param>
        public void LoadNewQuoteQuestionAnswers(string answerXML)
        {
            // A null or empty string resets every row to unanswered instead of parsing.
            if (answerXML == null || answerXML == string.Empty)
            {
                ClearQuestions();
                return;
            }

            XmlDocument xmlDoc = new XmlDocument();
            // Malformed XML is not caught; LoadXml throws to the caller.
            xmlDoc.LoadXml(answerXML);

            // Only root children named Question are used and the root name is not checked. Rows
            // absent from the XML keep their current answer.
            foreach (XmlNode node in xmlDoc.DocumentElement.ChildNodes)
            {
                if (node.Name == "Question")
                {
                    SetQuestionAnswer(node.OuterXml);
                }
            }
        }

        /// <summary>
        /// Creates the Quote Question Answer XML for all populated questions
        /// </summary>
        /// <returns>XML String</returns>
        public String GetNewQuoteQuestionAnswers()
        {
            StringBuilder sb = new StringBuilder();
            string answer;
            // The writer fills sb, and the using block disposes it even if writing throws; sb is
            // read only after the block ends.
            using (XmlTextWriter writer = new XmlTextWriter(new System.IO.StringWriter(sb)))
            {
                writer.Formatting = Formatting.Indented;

                writer.WriteStartElement("NewQuoteQuestionValues");
                // Every row is written, including empty answers. Example for one text row keyed k
                // with answer a:
                // <NewQuoteQuestionValues><Question><Key>k</Key><Answer>a</Answer></Question></NewQuoteQuestionValues>,
                // indented.
                foreach (QuestionToControls questionToControl in m_lstQuestionsToControls)
                {
                    answer = GetQuestionControlAnswer(questionToControl);

                    //write answer
                    writer.WriteStartElement("Question");

                    //write key
                    writer.WriteStartElement("Key");
                    writer.WriteString(questionToControl.QuestionObject.Key);
                    writer.WriteEndElement();

                    //write answer
                    writer.WriteStartElement("Answer");
                    writer.WriteString(answer);
                    writer.WriteEndElement();

                    writer.WriteEndElement();
                }

                writer.WriteEndElement();
                writer.Flush();
                writer.Close();
            }

            return sb.ToString();
        }

        /// <summary>
        /// A row counts as unanswered only in the empty state the Add methods start from and
        /// ClearQuestions restores.
        /// </summary>
        private bool ValidateControl(QuestionToControls questionToControl)
        {
            bool bReturn = true;

            if (questionToControl.QuestionObject.ControlType == NewQuoteQuestionControlType.Date)
            {
                if (((DatePicker)questionToControl.QuestionControl).Value == DateTime.MinValue)
                {
                    bReturn = false;
                }
            }
            else if (questionToControl.QuestionObject.ControlType == NewQuoteQuestionControlType.DropDown)
            {
                // Fails on the blank item at index 0 and on no selection at -1.
                if (((ComboBox)questionToControl.QuestionControl).SelectedIndex < 1)
                {
                    bReturn = false;
                }
            }
            else if (questionToControl.QuestionObject.ControlType == NewQuoteQuestionControlType.TextBox)
            {
                // Only a completely empty text fails; whitespace counts as answered.
                if (((TextBox)questionToControl.QuestionControl).Text == string.Empty)
                {
                    bReturn = false;
                }
            }

            return bReturn;
        }

        private Control AddDropDown(NewQuoteQuestion quoteQuestion)
        {
            ComboBox comboBox = new ComboBox();
            comboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            // Blank first item means no answer, and it is the index ClearQuestions selects.
            comboBox.Items.Add(string.Empty);

            foreach (string strItem in quoteQuestion.Values)
            {
                // Empty strings in Values are skipped so only index 0 is blank.
                if (strItem != string.Empty)
                {
                    comboBox.Items.Add(strItem);
                }
            }

            if (quoteQuestion.DefaultAnswer != String.Empty)
            {
                try
                {
                    // DefaultAnswer is an index that counts the blank item. Example: Values
                    // {"Red","Blue"} give Items {"","Red","Blue"}, so "1" selects Red; "5" or
                    // "Red" throws, the exception is swallowed and nothing is selected.
                    comboBox.SelectedIndex = Convert.ToInt32(quoteQuestion.DefaultAnswer);
                }
                catch { }
            }

            return comboBox;
        }

        private Control AddDate(NewQuoteQuestion quoteQuestion)
        {
            DatePicker oDatePicker = new DatePicker();
            oDatePicker.EnableNoneButton(true);
            // Unanswered marker checked by ValidateControl; set before the range so a dropped
            // default leaves it here.
            oDatePicker.Value = DateTime.MinValue;

            // If both settings are present, FutureOnly wins.
            if (quoteQuestion.ControlSettings.Contains(NewQuoteQuestionControlSettings.FutureOnly))
            {
                // FutureOnly permits tomorrow onward, PastOnly up to yesterday; today is outside
                // both.
                oDatePicker.ExcludedDays.MinDate = DateTime.Today.AddDays(1);
                oDatePicker.ExcludedDays.MaxDate = DateTime.MaxValue;
            }
            else if (quoteQuestion.ControlSettings.Contains(NewQuoteQuestionControlSettings.PastOnly))
            {
                oDatePicker.ExcludedDays.MinDate = DateTime.MinValue;
                oDatePicker.ExcludedDays.MaxDate = DateTime.Today.AddDays(-1);
            }

            if (quoteQuestion.DefaultAnswer != String.Empty)
            {
                try
                {
                    DateTime dtDefault = Convert.ToDateTime(quoteQuestion.DefaultAnswer);
                    // A default outside ExcludedDays.MinDate..MaxDate is ignored. With
                    // PastOnly, a default of today or later is dropped.
                    if (dtDefault >= oDatePicker.ExcludedDays.MinDate && dtDefault <= oDatePicker.ExcludedDays.MaxDate)
                        oDatePicker.Value = Convert.ToDateTime(quoteQuestion.DefaultAnswer);
                }
                catch
                {
                    //Do nothing to keep it with defaults.
                }
            }

            return oDatePicker;
        }

        private Control AddTextBox(NewQuoteQuestion quoteQuestion)
        {
            TextBox textBox = new TextBox();
            if (quoteQuestion.DefaultAnswer != string.Empty)
            {
                textBox.Text = quoteQuestion.DefaultAnswer;
            }
            return textBox;
        }

        private string GetQuestionControlAnswer(QuestionToControls questionToControl)
        {
            string strAnswer = string.Empty;
            if (questionToControl.QuestionObject.ControlType == NewQuoteQuestionControlType.Date)
            {
                // Short date text in the current culture, read back by Convert.ToDateTime; an
                // unanswered picker writes the short-date text of DateTime.MinValue, not an empty
                // string.
                strAnswer = ((DatePicker)questionToControl.QuestionControl).Value.ToShortDateString();
            }
            else if (questionToControl.QuestionObject.ControlType == NewQuoteQuestionControlType.DropDown)
            {
                // Text of the selected item, empty for the blank item.
                strAnswer = ((ComboBox)(questionToControl.QuestionControl)).Text;
            }
            else if (questionToControl.QuestionObject.ControlType == NewQuoteQuestionControlType.TextBox)
            {
                strAnswer = ((TextBox)questionToControl.QuestionControl).Text;
            }

            return strAnswer;
        }

        private void SetQuestionAnswer(string xml)
        {
            //load XML
            string strAnswer = string.Empty;
            string strKey = string.Empty;

            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(xml);

            // Takes Key and Answer from one Question element, the later one winning if either
            // repeats; other children are skipped.
            foreach (XmlNode oNode in xmlDoc.DocumentElement.ChildNodes)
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
                // Keys match case-insensitively by upper-casing both sides, and only the first
                // matching row is set. An empty Key or Answer changes nothing.
                strKey = strKey.ToUpper();
                foreach (var questionToControl in m_lstQuestionsToControls)
                {
                    if (strKey == questionToControl.QuestionObject.Key.ToUpper())
                    {
                        SetQuestionControlAnswer(questionToControl, strAnswer);
                        break;
                    }
                }
            }
        }

        private void ClearQuestions()
        {
            // Resets each row to its unanswered state: MinValue date, blank item, empty text.
            foreach (var questionToControl in m_lstQuestionsToControls)
            {
                NewQuoteQuestionControlType controlType = questionToControl.QuestionObject.ControlType;

                if (controlType == NewQuoteQuestionControlType.Date)
                {
                    ((DatePicker)questionToControl.QuestionControl).Value = DateTime.MinValue;
                }
                else if (controlType == NewQuoteQuestionControlType.DropDown)
                {
                    ((ComboBox)questionToControl.QuestionControl).SelectedIndex = 0;
                }
                else if (controlType == NewQuoteQuestionControlType.TextBox)
                {
                    ((TextBox)questionToControl.QuestionControl).Text = string.Empty;
                }
            }
        }

        private void SetQuestionControlAnswer(QuestionToControls oQuesToControl, String answer)
        {
            NewQuoteQuestionControlType controlType = oQuesToControl.QuestionObject.ControlType;

            // A date answer must parse with Convert.ToDateTime; a failure propagates to the caller
            // of LoadNewQuoteQuestionAnswers.
            if (controlType == NewQuoteQuestionControlType.Date)
            {
                ((DatePicker)oQuesToControl.QuestionControl).Value = Convert.ToDateTime(answer);
            }
            else if (controlType == NewQuoteQuestionControlType.DropDown)
            {
                ComboBox comboBox = (ComboBox)oQuesToControl.QuestionControl;
                // Matches item text case-insensitively. With no match, the current selection is
                // kept.
                answer = answer.ToUpper();

                foreach (String item in comboBox.Items)
                {
                    if (item.ToUpper() == answer)
                    {
                        comboBox.SelectedItem = item;
                        break;
                    }
                }
            }
            else if (controlType == NewQuoteQuestionControlType.TextBox)
            {
                ((TextBox)oQuesToControl.QuestionControl).Text = answer;
            }
        }
    }
}
