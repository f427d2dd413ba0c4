using System.Collections.Generic;
using System.Xml;

namespace ZALDETIA.ApplicationConfiguration
{
    /// <summary>
    /// NewQuoteQuestion class.
    /// </summary>
    public class NewQuoteQuestion
    {
        #region NewQuoteQuestion XML Element Constants

        /// <summary>
        /// Constant for the key node.
        /// </summary>
        public const string KEY_NODE = "Key";

        /// <summary>
        /// Constant for the ControlType node.
        /// </summary>
        public const string CONTROL_TYPE_NODE = "ControlType";

        /// <summary>
        /// Constant for the Caption node.
        /// </summary>
        public const string CAPTION_NODE = "Caption";

        /// <summary>
        /// Constant for the Values root node.
        /// </summary>
        public const string VALUES_ROOT = "Values";

        /// <summary>
        /// Constant for the Value node.
        /// </summary>
        public const string VALUE_NODE = "Value";

       /// <summary>
        /// Constant for the Required node.
        /// </summary>
        public const string REQUIRED_NODE = "Required";

        /// <summary>
        /// Constant for the Answer node.
        /// </summary>
        public const string ANSWER_NODE = "Answer";

        /// <summary>
        /// Constant for the ControSettings root node.
        /// </summary>
        public const string CONTROL_SETTINGS_ROOT = "ControlSettings";

        /// <summary>
        /// Constant for the ControlSetting node.
        /// </summary>
        public const string CONTROL_SETTING_NODE = "ControlSetting";

        /// <summary>
        /// Constant for the default ansewr node.
        /// </summary>
        public const string DEFAULT_ANSWER_NODE = "DefaultAnswer";

        #endregion

        #region NewQuoteQuestion Fields

        /// <summary>
        /// Control settings.
        /// </summary>
        private List<string> m_lstValues;

        /// <summary>
        /// Control setting list.
        /// </summary>
        private List<NewQuoteQuestionControlSettings> m_lstControlSettings;

        #endregion

        #region NewQuoteQuestion Constructors

        /// <summary>
        /// NewQuoteQuestion constructor.
        /// </summary>
        /// <param name="XML">Question XML.</param>
        public NewQuoteQuestion(string XML)
        {
            // Lists and defaults are set before LoadXML so that elements missing from the XML
            // leave an empty list, Required false and an empty DefaultAnswer rather than nulls.
            m_lstValues = new List<string>();
            m_lstControlSettings = new List<NewQuoteQuestionControlSettings>();
            Required = false;
            DefaultAnswer = string.Empty;

            // Parsing runs in the constructor, so malformed XML or an unparsable Required value
            // throws here and no object is produced.
            LoadXML(XML);
        }
        #endregion

        #region NewQuoteQuestion Properties

        /// <summary>
        /// Question key.
        /// </summary>
        public string Key { get; private set; }

        /// <summary>
        /// Question caption.
        /// </summary>
        public string Caption { get; private set; }

        /// <summary>
        /// Question values.
        /// </summary>
        public IReadOnlyList<string> Values
        {
            // The backing list is handed out as IReadOnlyList, so callers cannot add values
            // without a cast; the list itself is not copied.
            get { return m_lstValues; }
        }

        /// <summary>
        /// Type of control to use.
        /// </summary>
        public NewQuoteQuestionControlType ControlType { get; private set; }

        /// <summary>
        /// Indicator of the required status of the question.
        /// </summary>
        public bool Required { get; private set; }

        /// <summary>
        /// Control settings.
        /// </summary>
        public IReadOnlyList<NewQuoteQuestionControlSettings> ControlSettings
        {
            get { return m_lstControlSettings; }
        }

        /// <summary>
        /// Default answer to use if nothing is in a restore file.
        /// </summary>
        public string DefaultAnswer { get; private set; }

        #endregion

        #region NewQuoteQuestion Methods

        /// <summary>
        /// Load NewQuoteQuestion based on XML structure.
        /// </summary>
        /// <param name="XML">NewQuoteQuestion XML structure.</param>
        private void LoadXML(string XML)
        {
            // Only the direct children of the document element are examined; elements nested
            // deeper, other than inside Values and ControlSettings, are ignored.
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(XML);

            // If an element appears more than once, scalar fields keep the last occurrence, while
            // repeated Values or ControlSettings blocks append to the same list.
            foreach (XmlNode node in xmlDoc.DocumentElement.ChildNodes)
            {
                switch (node.Name)
                {
                    case KEY_NODE:
                        Key = node.InnerText;
                        break;
                    case CONTROL_TYPE_NODE:
                        // Key and Caption stay null when their elements are absent, because the
                        // constructor gives them no default.
                        ControlType = GetQuestionControlType(node.InnerText);
                        break;
                    case CAPTION_NODE:
                        Caption = node.InnerText;
                        break;
                    case VALUES_ROOT:
                        // The whole Values element is passed on as OuterXml and parsed a second
                        // time as its own document.
                        GetQuestionValues(node.OuterXml);
                        break;
                    case REQUIRED_NODE:
                        // bool.Parse accepts only "true" or "false" in any case, with surrounding
                        // whitespace; anything else, including an empty element, throws
                        // FormatException.
                        Required = bool.Parse(node.InnerText);
                        break;
                    case CONTROL_SETTINGS_ROOT:
                        GetControlSettingsValues(node.OuterXml);
                        break;
                    case DEFAULT_ANSWER_NODE:
                        DefaultAnswer = node.InnerText;
                        break;
                    default:
                        break;
                }
            }
        }

        /// <summary>
        /// Convert the string passed to the matching enum type.
        /// </summary>
        /// <param name="Type">Control type to convert.</param>
        /// <returns>Control type assigned to the string passed.</returns>
        private NewQuoteQuestionControlType GetQuestionControlType(string Type)
        {
            NewQuoteQuestionControlType qctReturn;
            // The comparison ignores case, so "dropdown" and "DROPDOWN" both map to DropDown.
            // ToUpper uses the current culture, so results can differ under cultures with special
            // casing rules.
            string stringType = Type.ToUpper();

            if (stringType == NewQuoteQuestionControlType.Date.ToString().ToUpper())
            {
                qctReturn = NewQuoteQuestionControlType.Date;
            }
            else if (stringType == NewQuoteQuestionControlType.DropDown.ToString().ToUpper())
            {
                qctReturn = NewQuoteQuestionControlType.DropDown;
            }
            else if (stringType == NewQuoteQuestionControlType.TextBox.ToString().ToUpper())
            {
                qctReturn = NewQuoteQuestionControlType.TextBox;
            }
            else
            {
                // Unknown or empty text falls back to NoControl instead of throwing, unlike the
                // Required element.
                qctReturn = NewQuoteQuestionControlType.NoControl;
            }

            return qctReturn;
        }

        /// <summary>
        /// Convert the string passed to the matching enum type.
        /// </summary>
        /// <param name="ControlSetting">Control SEtting to convert.</param>
        /// <returns>NewQuoteQuestionControlSettings for the passed string.</returns>
        private NewQuoteQuestionControlSettings GetControlSetting(string ControlSetting)
        {
            NewQuoteQuestionControlSettings qcsReturn;
            string stringQCS = ControlSetting.ToUpper();

            if (stringQCS == NewQuoteQuestionControlSettings.FutureOnly.ToString().ToUpper())
            {
                qcsReturn = NewQuoteQuestionControlSettings.FutureOnly;
            }
            else if (stringQCS == NewQuoteQuestionControlSettings.PastOnly.ToString().ToUpper())
            {
                qcsReturn = NewQuoteQuestionControlSettings.PastOnly;
            }
            else
            {
                // Unrecognised setting names become NoSetting, which GetControlSettingsValues then
                // discards.
                qcsReturn = NewQuoteQuestionControlSettings.NoSetting;
            }

            return qcsReturn;
        }

        /// <summary>
        /// Load the NewQuoteQuestion values from the passed in XML.
        /// </summary>
        /// <param name="XML">Main question XML node.</param>
        private void GetQuestionValues(string XML)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(XML);

            foreach (XmlNode node in xmlDoc.DocumentElement.ChildNodes)
            {
                if (node.Name == VALUE_NODE)
                {
                    // Empty Value elements are skipped so the list never holds empty strings.
                    // Whitespace-only text is still added, and duplicates are kept in document
                    // order.
                    if (node.InnerText != string.Empty)
                    {
                        m_lstValues.Add(node.InnerText);
                    }
                }
            }
        }

        /// <summary>
        /// Load the NewQuoteQuestion values from the passed in XML.
        /// </summary>
        /// <param name="XML">Main question XML node.</param>
        private void GetControlSettingsValues(string XML)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.LoadXml(XML);

            NewQuoteQuestionControlSettings qcs;

            foreach (XmlNode node in xmlDoc.DocumentElement.ChildNodes)
            {
                if (node.Name == CONTROL_SETTING_NODE)
                {
                    if (node.InnerText != string.Empty)
                    {
                        qcs = GetControlSetting(node.InnerText);
                        // Only recognised settings are stored, so the list holds FutureOnly and
                        // PastOnly entries, possibly repeated.
                        if (qcs != NewQuoteQuestionControlSettings.NoSetting)
                        {
                            m_lstControlSettings.Add(qcs);
                        }
                    }
                }
            }
        }
        #endregion
    }
}
