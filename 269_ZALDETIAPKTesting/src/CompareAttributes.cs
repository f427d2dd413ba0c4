/*
 * Reads a unit configuration XML string into in-memory collections of windows and wrappings.
 * CompareAttributesData loads the string with XmlDocument and walks the root element's windowsets
 * and windowgroupings children. It creates one CompareAttributesWindowData per child of each
 * windows element and one CompareAttributesWrappingData per child of windowgroupings. Each of
 * those classes walks its own node, takes every leaf value from an element's first attribute, and
 * matches element names without regard to case. Visible questions and dimensions end up in
 * dictionaries keyed by display name, each mapping to its answer values in document order.
 */
using System;
using System.Collections.Generic;

using System.Xml;
using System.Globalization;

namespace ZALDETIA.PKTesting
{
    /// <summary>
    /// Holds the data of one wrapping, which is one child of windowgroupings: its ID and the
    /// visible questions of all its question groups. WrapID stays "-1" and Questions stays empty
    /// when the node lacks the matching elements.
    /// </summary>
    public class CompareAttributesWrappingData
    {
        private const string DELIMITER = "-";
        /// <summary>
        /// The invariant culture makes default ID strings such as "-1" come out the same on every
        /// machine, whatever number format the current culture uses.
        /// </summary>
        private IFormatProvider m_oFormat = CultureInfo.InvariantCulture;
        
        /// <summary>
        /// Name of the question group being parsed. ParseQuestionGroup overwrites it whenever it
        /// meets a name element, and the last value carries over into later groups.
        /// </summary>
        private string m_sCurrentQG = string.Empty;

        /// <summary>
        /// Gets or sets the wrap ID.
        /// </summary>
        /// <value>The wrap ID.</value>
        public string WrapID { get; set; }

        /// <summary>
        /// Gets or sets the questions.
        /// </summary>
        /// <value>The questions.</value>
        public Dictionary<string, List<string>> Questions { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="CompareAttributesWrappingData"/> class.
        /// </summary>
        public CompareAttributesWrappingData()
        {
            Initialize();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="CompareAttributesWrappingData"/> class.
        /// </summary>
        /// <param name="oNode">The o node.</param>
        public CompareAttributesWrappingData(XmlNode oNode)
        {
            // Initialize must run before Parse so that Questions exists when ParseQuestion adds to
            // it.
            Initialize();
            Parse(oNode);
        }

        /// <summary>
        /// Parses the specified o node.
        /// </summary>
        /// <param name="oNode">The o node.</param>
        public void Parse(XmlNode oNode)
        {
            string sValue = string.Empty;
            // Only direct element children are examined, and names are lowercased with the
            // invariant culture, so WrapID, wrapid and WRAPID all match. Unknown elements are
            // ignored, and when wrapid is repeated the last value wins.
            foreach (XmlNode oChildNode in oNode.ChildNodes)
            {
                if (oChildNode.NodeType == XmlNodeType.Element)
                {
                    // The first-attribute value is read for every element before the switch, even
                    // for elements such as questiongroups that are used only for their children.
                    sValue = GetFirstAttributeValue(oChildNode);
                    switch (oChildNode.Name.ToLowerInvariant())
                    {
                        case "wrapid":
                            WrapID = sValue;
                            break;
                        case "questiongroups":
                            ParseQuestionGroups(oChildNode);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Sets the values that remain when the XML lacks the elements: WrapID "-1" and an empty
        /// Questions dictionary. Calling it again replaces the dictionary and drops anything
        /// already parsed.
        /// </summary>
        private void Initialize()
        {
            WrapID = (-1).ToString(m_oFormat);
            Questions = new Dictionary<string, List<string>>();
        }

        /// <summary>
        /// Leaf values sit in an element's first attribute, whatever that attribute is called. So
        /// &lt;WrapID Value="7"/&gt; yields "7", and an element with no attributes yields an empty
        /// string. Callers pass only element nodes, whose Attributes collection is present.
        /// </summary>
        private string GetFirstAttributeValue(XmlNode node)
        {
            if (node.Attributes.Count > 0)
            {
                return node.Attributes[0].Value;
            }
            return string.Empty;
        }

        /// <summary>
        /// Builds one readable line, such as "Question Group: G1 Question: Color Answer: Red",
        /// prefixing the group name held in m_sCurrentQG.
        /// </summary>
        private string CreateQuestionValue(string DisplayName, string Value)
        {
            return "Question Group: " + m_sCurrentQG + " Question: " + DisplayName + " Answer: " + Value;
        }

        /// <summary>
        /// Each child of questiongroups is treated as one group. There is no element-type check
        /// here, but a non-element child has no children of its own, so ParseQuestionGroup adds
        /// nothing for it.
        /// </summary>
        private void ParseQuestionGroups(XmlNode oNode)
        {
            foreach (XmlNode oChildNode in oNode.ChildNodes)
            {
                ParseQuestionGroup(oChildNode as XmlNode);
            }
        }

        /// <summary>
        /// A name element sets m_sCurrentQG, and each questions element is parsed into the shared
        /// Questions dictionary, so questions from all groups of the wrapping end up in one
        /// dictionary.
        /// </summary>
        private void ParseQuestionGroup(XmlNode oNode)
        {
            string sName = string.Empty;
            string sValue = string.Empty;

            foreach (XmlNode oChildNode in oNode.ChildNodes)
            {
                if (oChildNode.NodeType == XmlNodeType.Element)
                {
                    sValue = GetFirstAttributeValue(oChildNode);
                    switch (oChildNode.Name.ToLowerInvariant())
                    {
                        case "name":
                            m_sCurrentQG = sValue;
                            break;
                        case "questions":
                            ParseQuestions(oChildNode);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Every child node of questions is passed to ParseQuestion. A child with neither
        /// displayname nor backendname still passes the visibility test, because its visible value
        /// is empty, and is stored under an empty key.
        /// </summary>
        private void ParseQuestions(XmlNode oNode)
        {
            foreach (XmlNode oChildNode in oNode.ChildNodes)
            {
                ParseQuestion(oChildNode as XmlNode);
            }
        }

        /// <summary>
        /// Gathers one question's back-end name, display name, visibility flag and answer values,
        /// then adds it to Questions only if it is visible.
        /// </summary>
        private void ParseQuestion(XmlNode oNode)
        {
            List<string> values = new List<string>();
            string sBackEndName = string.Empty;
            string sDisplayName = string.Empty;
            string sVisible = string.Empty;

            string sValue = string.Empty;

            foreach (XmlNode oChildNode in oNode.ChildNodes)
            {
                if (oChildNode.NodeType == XmlNodeType.Element)
                {
                    sValue = GetFirstAttributeValue(oChildNode);

                    switch (oChildNode.Name.ToLowerInvariant())
                    {
                        case "backendname":
                            sBackEndName = sValue;
                            break;
                        case "displayname":
                            sDisplayName = sValue;
                            break;
                        case "visible":
                            sVisible = sValue;
                            break;
                        // All four value element names feed one list in document order. For
                        // example, currentfloatvalue="2.5" followed by edivalue="A2" gives ["2.5",
                        // "A2"]. Which element each entry came from is not kept.
                        case "currentfloatvalue":
                        case "currentstringvalue":
                        case "edivalue":
                        case "answername":
                            values.Add(sValue);
                            break;
                    }
                }
            }

            // A question counts as visible when visible is "true" in any letter case, or is
            // missing or empty. "false" or any other text drops the question entirely.
            if (sVisible.Equals("true", StringComparison.InvariantCultureIgnoreCase) || string.IsNullOrEmpty(sVisible))
            {
                // The display name falls back to the back-end name, so a question that has only
                // backendname="COLOR" is keyed "COLOR".
                if (string.IsNullOrEmpty(sDisplayName) && !string.IsNullOrEmpty(sBackEndName))
                {
                    sDisplayName = sBackEndName;
                }
                // Keys are unique: when two visible questions in this wrapping share a display
                // name, even in different groups, only the first one is kept.
                if (!Questions.ContainsKey(sDisplayName))
                {
                    Questions.Add(sDisplayName, values);
                }
            }
        }

    }

    /// <summary>
    /// Holds the data of one window: its ID, the grille app and grille pattern identifiers, and
    /// three dictionaries keyed by display name for visible dimensions, ordinary questions and
    /// grille-app questions.
    /// </summary>
    public class CompareAttributesWindowData
    {
        private const string DELIMITER = "-";
        private IFormatProvider m_oFormat = CultureInfo.InvariantCulture;
        
        /// <summary>
        /// Set from each question group's name element and kept across groups, as in the wrapping
        /// class.
        /// </summary>
        private string m_sCurrentQG = string.Empty;

        /// <summary>
        /// Gets or sets the window ID.
        /// </summary>
        /// <value>The window ID.</value>
        public string WindowID { get; set; }

        /// <summary>
        /// Gets or sets the GAI.
        /// </summary>
        /// <value>The GAI.</value>
        public string GAI { get; set; }

        /// <summary>
        /// Gets or sets the grille type questions.
        /// </summary>
        /// <value>The grille type questions.</value>
        public Dictionary<string, List<string>> GrilleTypeQuestions { get; set; }

        /// <summary>
        /// Gets or sets the GPI.
        /// </summary>
        /// <value>The GPI.</value>
        public string GPI { get; set; }

        /// <summary>
        /// Gets or sets the dimensions.
        /// </summary>
        /// <value>The dimensions.</value>
        public Dictionary<string, List<string>> Dimensions { get; set; }

        /// <summary>
        /// Gets or sets the questions.
        /// </summary>
        /// <value>The questions.</value>
        public Dictionary<string, List<string>> Questions { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="CompareAttributesWindowData"/> class.
        /// </summary>
        public CompareAttributesWindowData()
        {
            Initialize();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="CompareAttributesWindowData"/> class.
        /// </summary>
        /// <param name="oNode">The o node.</param>
        public CompareAttributesWindowData(XmlNode oNode)
        {
            Initialize();
            Parse(oNode);
        }

        /// <summary>
        /// Parses the specified node.
        /// </summary>
        /// <param name="oNode">The o node.</param>
        public void Parse(XmlNode oNode)
        {
            string sValue = string.Empty;
            // Dispatches each direct element child by its lowercased name. wid sets WindowID,
            // questiongroups fills Questions, grilleapp sets GAI and fills GrilleTypeQuestions,
            // grillepattern sets GPI, and dimensions fills Dimensions; any other element is
            // ignored.
            foreach (XmlNode oChildNode in oNode.ChildNodes)
            {
                if (oChildNode.NodeType == XmlNodeType.Element)
                {
                    sValue = GetFirstAttributeValue(oChildNode);
                    switch (oChildNode.Name.ToLowerInvariant())
                    {
                        case "wid":
                            WindowID = sValue;
                            break;
                        case "questiongroups":
                            ParseQuestionGroups(oChildNode);
                            break;
                        case "grilleapp":
                            ParseGrilleApp(oChildNode);
                            break;
                        case "grillepattern":
                            ParseGrillePattern(oChildNode);
                            break;
                        case "dimensions":
                            ParseDimensions(oChildNode);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Sets the values that remain when elements are missing: GAI and GPI "0", WindowID "-1",
        /// and three empty dictionaries. GPI takes the same "0" string as GAI.
        /// </summary>
        private void Initialize()
        {
            GAI = (0).ToString(m_oFormat);
            GPI = GAI;
            WindowID = (-1).ToString(m_oFormat);
            Dimensions = new Dictionary<string, List<string>>();
            Questions = new Dictionary<string, List<string>>();
            GrilleTypeQuestions = new Dictionary<string, List<string>>();
        }

        private string GetFirstAttributeValue(XmlNode node)
        {
            if (node.Attributes.Count > 0)
            {
                return node.Attributes[0].Value;
            }
            return string.Empty;
        }

        private string CreateQuestionValue(string DisplayName, string Value)
        {
            return "Question Group: " + m_sCurrentQG + " Question: " + DisplayName + " Answer: " + Value;
        }

        /// <summary>
        /// Formats a dimension line, e.g. "Dimension: Width Answer: 36".
        /// </summary>
        private string CreateDimensionValue(string DisplayName, string Value)
        {
            return "Dimension: " + DisplayName + " Answer: " + Value;
        }

        /// <summary>
        /// Each child of dimensions is parsed as one dimension, in document order.
        /// </summary>
        private void ParseDimensions(XmlNode oNode)
        {
            foreach (XmlNode oChildNode in oNode.ChildNodes)
            {
                ParseDimension(oChildNode as XmlNode);
            }
        }

        /// <summary>
        /// Follows the same visibility, name fallback and first-wins rules as ParseQuestion, but
        /// collects its own set of value elements and stores into Dimensions.
        /// </summary>
        private void ParseDimension(XmlNode oNode)
        {
            List<string> values = new List<string>();
            string sBackEndName = string.Empty;
            string sDisplayName = string.Empty;
            string sValue = string.Empty;
            string sVisible = string.Empty;

            foreach (XmlNode oChildNode in oNode.ChildNodes)
            {
                if (oChildNode.NodeType == XmlNodeType.Element)
                {
                    sValue = GetFirstAttributeValue(oChildNode);

                    switch (oChildNode.Name.ToLowerInvariant())
                    {
                        case "backendname":
                            sBackEndName = sValue;
                            break;
                        case "displayname":
                            sDisplayName = sValue;
                            break;
                        case "visible":
                            sVisible = sValue;
                            break;
                        // Five value element names are gathered into one list in document order.
                        // For example, value="36" followed by currentanswerdisplayname="36 in"
                        // gives ["36", "36 in"].
                        case "value":
                        case "edivalue":
                        case "edifloatvalue":
                        case "currentanswerdisplayname":
                        case "currentanswerbackendname":
                            values.Add(sValue);
                            break;
                    }
                }
            }

            if (sVisible.Equals("true", StringComparison.InvariantCultureIgnoreCase) || string.IsNullOrEmpty(sVisible))
            {
                if (string.IsNullOrEmpty(sDisplayName) && !string.IsNullOrEmpty(sBackEndName))
                {
                    sDisplayName = sBackEndName;
                }
                // A later visible dimension with a display name already present is ignored, so the
                // first one wins.
                if(!Dimensions.ContainsKey(sDisplayName))
                {
                    Dimensions.Add(sDisplayName, values);
                }
            }
        }

        private void ParseQuestionGroups(XmlNode oNode)
        {
            foreach (XmlNode oChildNode in oNode.ChildNodes)
            {
                ParseQuestionGroup(oChildNode as XmlNode);
            }
        }

        private void ParseQuestionGroup(XmlNode oNode)
        {
            string sName = string.Empty;
            string sValue = string.Empty;

            foreach (XmlNode oChildNode in oNode.ChildNodes)
            {
                if (oChildNode.NodeType == XmlNodeType.Element)
                {
                    sValue = GetFirstAttributeValue(oChildNode);
                    switch (oChildNode.Name.ToLowerInvariant())
                    {
                        case "name":
                            m_sCurrentQG = sValue;
                            break;
                        case "questions":
                            // Questions under questiongroups always go to Questions; only
                            // ParseGrilleApp passes true.
                            ParseQuestions(oChildNode, false);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// The flag goes unchanged to every child, so one call fills exactly one dictionary. Inside
        /// this method the name GrilleTypeQuestions means the bool parameter, not the dictionary
        /// property.
        /// </summary>
        private void ParseQuestions(XmlNode oNode, bool GrilleTypeQuestions)
        {
            foreach (XmlNode oChildNode in oNode.ChildNodes)
            {
                ParseQuestion(oChildNode as XmlNode, GrilleTypeQuestions);
            }
        }

        private void ParseQuestion(XmlNode oNode, bool IsGrilleTypeQuestion)
        {
            List<string> values = new List<string>();
            string sBackEndName = string.Empty;
            string sDisplayName = string.Empty;
            string sVisible = string.Empty;

            string sValue = string.Empty;

            foreach (XmlNode oChildNode in oNode.ChildNodes)
            {
                if (oChildNode.NodeType == XmlNodeType.Element)
                {
                    sValue = GetFirstAttributeValue(oChildNode);

                    switch (oChildNode.Name.ToLowerInvariant())
                    {
                        case "backendname":
                            sBackEndName = sValue;
                            break;
                        case "displayname":
                            sDisplayName = sValue;
                            break;
                        case "visible":
                            sVisible = sValue;
                            break;
                        case "currentfloatvalue":
                        case "currentstringvalue":
                        case "edivalue":
                        case "answername":
                            values.Add(sValue);
                            break;
                    }
                }
            }

            if (sVisible.Equals("true", StringComparison.InvariantCultureIgnoreCase) || string.IsNullOrEmpty(sVisible))
            {
                if (string.IsNullOrEmpty(sDisplayName) && !string.IsNullOrEmpty(sBackEndName))
                {
                    sDisplayName = sBackEndName;
                }

                // Picks the target dictionary. Duplicate checks are per dictionary, so the same
                // display name can appear once in Questions and once in GrilleTypeQuestions.
                Dictionary<string, List<string>> dictOfQuestions = IsGrilleTypeQuestion ? GrilleTypeQuestions : Questions;

                if (!dictOfQuestions.ContainsKey(sDisplayName))
                {
                    dictOfQuestions.Add(sDisplayName, values);
                }
            }
        }
        /// <summary>
        /// Parses the grille app.
        /// </summary>
        /// <param name="oNode">The o node.</param>
        private void ParseGrilleApp(XmlNode oNode)
        {
            string sValue = string.Empty;
            // gai sets GAI from its first attribute, and questions is parsed into
            // GrilleTypeQuestions. A grilleapp without a gai element leaves GAI at "0".
            foreach (XmlNode oChildNode in oNode.ChildNodes)
            {
                if (oChildNode.NodeType == XmlNodeType.Element)
                {
                    sValue = GetFirstAttributeValue(oChildNode);
                    switch (oChildNode.Name.ToLowerInvariant())
                    {
                        case "gai":
                            GAI = sValue;
                            break;
                        case "questions":
                            ParseQuestions(oChildNode, true);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Parses the grille pattern.
        /// </summary>
        /// <param name="oNode">The o node.</param>
        private void ParseGrillePattern(XmlNode oNode)
        {
            string sValue = string.Empty;
            // Only a gpi element is read; any other child of grillepattern is ignored.
            foreach (XmlNode oChildNode in oNode.ChildNodes)
            {
                if (oChildNode.NodeType == XmlNodeType.Element)
                {
                    sValue = GetFirstAttributeValue(oChildNode);
                    switch (oChildNode.Name.ToLowerInvariant())
                    {
                        case "gpi":
                            GPI = sValue;
                            break;
                    }
                }
            }
        }
    }


    /// <summary>
    /// Entry point that turns a whole unit configuration XML string into lists of window and
    /// wrapping data.
    /// </summary>
    public class CompareAttributesData
    {
        private IFormatProvider m_oFormat = CultureInfo.InvariantCulture;

        /// <summary>
        /// Gets or sets the window data.
        /// </summary>
        /// <value>The window data.</value>
        public List<CompareAttributesWindowData> WindowData { get; set; }

        /// <summary>
        /// Gets or sets the wrapping data.
        /// </summary>
        /// <value>The wrapping data.</value>
        public List<CompareAttributesWrappingData> WrappingData { get; set; }

        /// <summary>
        /// Initializes a new instance of the <see cref="CompareAttributesData"/> class.
        /// </summary>
        public CompareAttributesData()
        {
            Initialize();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="CompareAttributesData"/> class.
        /// </summary>
        /// <param name="UnitConfiguration">The unit configuration.</param>
        public CompareAttributesData(string UnitConfiguration)
        {
            Initialize();
            Parse(UnitConfiguration);
        }

        /// <summary>
        /// Parses the specified UNIT config.
        /// </summary>
        /// <param name="UnitConfig">The UNIT config.</param>
        public void Parse(string UnitConfig)
		{

            XmlDocument oDoc = new XmlDocument();
            // LoadXml throws an XmlException on malformed text. Parse does not reset the lists, so
            // calling it again appends to what an earlier call added.
            oDoc.LoadXml(UnitConfig);
            ParseWindowGroup(oDoc.DocumentElement);
        }

        private void Initialize()
        {
            WindowData = new List<CompareAttributesWindowData>();
            WrappingData = new List<CompareAttributesWrappingData>();
        }

        /// <summary>
        /// Looks only at direct children of the document element, matching names without regard to
        /// case. No node-type check is needed here, because non-element node names such as "#text"
        /// never match a case.
        /// </summary>
        private void ParseWindowGroup(XmlNode oNode)
        {
            foreach (XmlNode oChildNode in oNode.ChildNodes)
            {
                switch (oChildNode.Name.ToLowerInvariant())
                {
                    case "windowsets":
                        ParseWindowSets(oChildNode);
                        break;
                    case "windowgroupings":
                        ParseWrappings(oChildNode);
                        break;
                }
            }
        }

        private void ParseWrappings(XmlNode oNode)
        {
            // Every child of windowgroupings, element or not, yields one
            // CompareAttributesWrappingData, added in document order.
            foreach (var oChildNode in oNode.ChildNodes)
            {
                XmlNode oCurrentNode = oChildNode as XmlNode;
                WrappingData.Add(new CompareAttributesWrappingData(oCurrentNode));
            }
        }

        private void ParseWindowSets(XmlNode oNode)
        {
            foreach (var oChildNode in oNode.ChildNodes)
            {
                ParseWindowSet(oChildNode as XmlNode);
            }
        }

        private void ParseWindowSet(XmlNode oNode)
        {
            // A window set contributes only through its windows elements; other children, such as
            // dimensions, are skipped here. Several windows elements are all processed.
            foreach (XmlNode oChildNode in oNode.ChildNodes)
            {
                if (oChildNode.NodeType == XmlNodeType.Element && oChildNode.Name.ToLowerInvariant() == "windows")
                {
                    ParseWindows(oChildNode);
                }
            }
        }

        private void ParseWindows(XmlNode oNode)
        {
            // Adds one CompareAttributesWindowData per child of windows, in document order.
            foreach (var oChildNode in oNode.ChildNodes)
            {
                XmlNode oCurrentNode = oChildNode as XmlNode;
                WindowData.Add(new CompareAttributesWindowData(oCurrentNode));
            }
        }
    }
}
