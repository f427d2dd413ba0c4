/*
 * Renders PK test cases, on their own or grouped, as plain text made of "Name = Value" lines.
 * ExportToText walks groups and cases into one StringBuilder. For each case it writes header
 * lines, parses the case's unit configuration XML through window sets, windows and wrappings, and
 * then writes the price and any nomenclature data. Several sections are rendered into their own
 * StringBuilder and appended only when that builder holds text, so a wrapping or question group
 * with no visible question leaves no heading. Blank lines separate items whenever the target
 * builder already holds text.
 */
using ZALDETIA.CommonLibrary;
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;
using System.Xml.Linq;

namespace ZALDETIA.PKTesting
{
    /// <summary>
    /// Named list type taken by ExportToText; it adds nothing to List.
    /// </summary>
    public class PKTestGroupWithCasesList : List<PKTestGroupWithCases>
    {
    }
    
    /// <summary>
    /// A test group together with its test cases, which ParseTestGroup writes after the group's own
    /// name and ID lines.
    /// </summary>
    public class PKTestGroupWithCases : PKTestGroup
    {
        
        /// <summary>
        /// Starts as an empty list, so Cases is not null unless a caller sets it to null.
        /// </summary>
        private PKTestList m_PKTestList = new PKTestList();
        public PKTestList Cases
        {
            get
            {
                return m_PKTestList;
            }
            set
            {
                m_PKTestList = value;
            }
        }
    }


    /// <summary>
    /// Provides helper functionality for exporting various testing data into text format.
    /// </summary>
    public static class ExportToTextHelper
    {
        /// <summary>
        /// Takes a list of test groups and dumps all of their data into text format
        /// </summary>
        /// <param name="PKTestGroups">The test groups.</param>
        /// <returns></returns>
        public static string ExportToText(PKTestGroupWithCasesList PKTestGroups)
        {
            StringBuilder sbDisplay = new StringBuilder();
            // Groups are written in list order; an empty list gives an empty string.
            foreach (var oGroup in PKTestGroups)
            {
                ParseTestGroup(oGroup, ref sbDisplay);
            }
            return sbDisplay.ToString();
        }

        /// <summary>
        /// Takes a list of test cases and dumps all of their data into text format
        /// </summary>
        /// <param name="PKTests">The test cases.</param>
        /// <returns></returns>
        public static string ExportToText(PKTestList PKTests)
        {
            StringBuilder sbDisplay = new StringBuilder();
            // Cases are written in list order; an empty list gives an empty string.
            foreach (var oCase in PKTests)
            {
                ParseTestCase(oCase, ref sbDisplay);
            }
            return sbDisplay.ToString();
        }

        /// <summary>
        /// Every data line has the form "Name = Value"; for example, ("ID", "12") gives "ID = 12".
        /// </summary>
        private static string CreateDisplayItem(string Name, string Value)
        {
            return Name + " = " + Value;
        }

        /// <summary>
        /// Returns the first attribute's value whatever its name, or an empty string when the
        /// element has no attributes.
        /// </summary>
        private static string GetFirstAttributeValue(System.Xml.XmlNode node)
        {
            if (node.Attributes.Count > 0)
            {
                return node.Attributes[0].Value;
            }
            return string.Empty;
        }

        private static void ParseTestGroup(PKTestGroupWithCases oGroup, ref StringBuilder sb)
        {
            IFormatProvider oFormat = CultureInfo.InvariantCulture;
            
            // A blank line goes before each group except when nothing has been written yet, so the
            // output never starts with a blank line.
            if (sb.Length > 0)
            {
                sb.AppendLine();
            }

            sb.AppendLine(CreateDisplayItem(@"Test Group", oGroup.Name));
            // The ID is formatted with the invariant culture so it reads the same on every
            // machine.
            sb.AppendLine(CreateDisplayItem(@"ID", oGroup.PKTestGroupID.ToString(oFormat)));

            foreach (var oCase in oGroup.Cases)
            {
                ParseTestCase(oCase, ref sb);
            }

        }

        private static void ParseTestCase(PKTest oCase, ref StringBuilder sb)
        {
            // Uses the same separator rule as ParseTestGroup, so a case inside a group follows the
            // group's ID line after one blank line.
            if (sb.Length > 0)
            {
                sb.AppendLine();
            }

            IFormatProvider oFormat = CultureInfo.InvariantCulture;

            sb.AppendLine(CreateDisplayItem("Test Case", oCase.Name));
            sb.AppendLine(CreateDisplayItem("ID", oCase.PKTestID.ToString(oFormat)));
            sb.AppendLine(CreateDisplayItem("Configurator context", EnumUIStaticLibrary.GetLocalizedName(oCase.ConfiguratorContext, CommonLibraryResources.Strings.ResourceManager)));


            System.Xml.XmlDocument oDoc = new System.Xml.XmlDocument();
            // UnitConfiguration must be well-formed XML. Otherwise LoadXml throws and the whole
            // export call ends without returning text.
            oDoc.LoadXml(oCase.UnitConfiguration);            
            ParseWindowGroup(oDoc.DocumentElement, ref sb);

            sb.AppendLine();
            sb.AppendLine(CreateDisplayItem("Price", oCase.Price.ToString(oFormat)));

            //Parse out Nomenclature Data
            if (oCase.NomenclaturePKTestData != null)
            {
                sb.AppendLine("Nomenclature Information");
                ParseNomenclature(oCase.NomenclaturePKTestData.GetSerialization(), ref sb);
            }
        }

        /// <summary>
        /// Parses the nomenclature.
        /// </summary>
        /// <param name="SerailizedNomenclature">The serailized nomenclature.</param>
        /// <param name="sb">The sb.</param>
        private static void ParseNomenclature(string SerailizedNomenclature, ref StringBuilder sb)
        {
            // Reads three lists under the root NomenclaturePKTestResultData and pairs them by
            // position: the i-th QuestionName with the i-th NomenclatureAnswerValue and
            // NomenclatureAnswerVersionValue. Each question therefore needs an answer and a
            // version at the same index. Labels are the element names, giving lines like
            // "QuestionName = Size, NomenclatureAnswerValue = L, NomenclatureAnswerVersionValue =
            // 2".
            XDocument doc = XDocument.Parse(SerailizedNomenclature);
            var QuestionValue = doc.Elements("NomenclaturePKTestResultData").Elements("Questions").Elements("QuestionName").ToArray();
            var AnswerValue = doc.Elements("NomenclaturePKTestResultData").Elements("NomenclatureAnswers").Elements("NomenclatureAnswerValue").ToArray();
            var AnswerVersionValue = doc.Elements("NomenclaturePKTestResultData").Elements("NomenclatureAnswerVersion").Elements("NomenclatureAnswerVersionValue").ToArray();

            int i = 0;
            foreach (var nom in QuestionValue)
            {
                sb.Append(CreateDisplayItem(nom.Name.ToString(),nom.Value.ToString()));
                sb.Append(", ");
                sb.Append(CreateDisplayItem(AnswerValue[i].Name.ToString(), AnswerValue[i].Value.ToString()));
                sb.Append(", ");
                sb.AppendLine(CreateDisplayItem(AnswerVersionValue[i].Name.ToString(), AnswerVersionValue[i].Value.ToString()));
                i++;
            }
        }

        private static void ParseWindowGroup(System.Xml.XmlNode oNode, ref StringBuilder sb)
        {
            // Only windowsets and windowgroupings children of the root produce output, and they
            // are written in document order.
            foreach (System.Xml.XmlNode oChildNode in oNode.ChildNodes)
            {
                switch (oChildNode.Name.ToLowerInvariant())
                {
                    case "windowsets":
                        ParseWindowSets(oChildNode, ref sb);
                        break;
                    case "windowgroupings":
                        ParseWrappings(oChildNode, ref sb);
                        break;
                }
            }
        }

        private static void ParseWrappings(System.Xml.XmlNode oNode, ref StringBuilder sb)
        {

            foreach (var oChildNode in oNode.ChildNodes)
            {
                ParseWrapping(oChildNode as System.Xml.XmlNode, ref sb);
            }
        }

        private static void ParseWrapping(System.Xml.XmlNode oNode, ref StringBuilder sb)
        {
            // Question groups are rendered into a separate builder, so the "Wrapping" heading is
            // written only when at least one visible question exists. No other child of the
            // wrapping is written.
            StringBuilder sbQuestionGroups = new StringBuilder();

            string sValue = string.Empty;
            foreach (System.Xml.XmlNode oChildNode in oNode.ChildNodes)
            {
                if (oChildNode.NodeType == System.Xml.XmlNodeType.Element)
                {
                    sValue = GetFirstAttributeValue(oChildNode);
                    switch (oChildNode.Name.ToLowerInvariant())
                    {
                        case "questiongroups":
                            ParseQuestionGroups(oChildNode, ref sbQuestionGroups);
                            break;
                    }
                }
            }

            if (sbQuestionGroups.Length > 0)
            {
                sb.AppendLine();
                sb.AppendLine("Wrapping");
                sb.Append(sbQuestionGroups.ToString());
            }

        }

        private static void ParseWindowSets(System.Xml.XmlNode oNode, ref StringBuilder sb)
        {
            foreach (var oChildNode in oNode.ChildNodes)
            {
                ParseWindowSet(oChildNode as System.Xml.XmlNode, ref sb);
            }
        }

        private static void ParseWindowSet(System.Xml.XmlNode oNode, ref StringBuilder sb)
        {
            // Unlike ParseWindow, this writes straight into sb, so WSID, WS Name, dimensions and
            // windows appear in the order of the XML. Each window set starts with a blank line.
            sb.AppendLine();
            string sValue;
            foreach (System.Xml.XmlNode oChildNode in oNode.ChildNodes)
            {
                if (oChildNode.NodeType == System.Xml.XmlNodeType.Element)
                {
                    sValue = GetFirstAttributeValue(oChildNode);

                    switch (oChildNode.Name.ToLowerInvariant())
                    {
                        case "wsid":
                            sb.AppendLine(CreateDisplayItem(@"WSID", sValue));
                            break;
                        case "wsname":
                            sb.AppendLine(CreateDisplayItem(@"WS Name", sValue));
                            break;
                        case "dimensions":
                            ParseDimensions(oChildNode, ref sb);
                            break;
                        case "windows":
                            ParseWindows(oChildNode, ref sb);
                            break;
                    }
                }
            }
        }

        private static void ParseWindows(System.Xml.XmlNode oNode, ref StringBuilder sb)
        {
            foreach (var oChildNode in oNode.ChildNodes)
            {
                ParseWindow(oChildNode as System.Xml.XmlNode, ref sb);
            }
        }

        private static void ParseWindow(System.Xml.XmlNode oNode, ref StringBuilder sb)
        {
            // Each kind of section is rendered into its own builder and then appended in a fixed
            // order: dimensions, question groups, grille app, grille pattern, whatever order the
            // XML uses. The window's ID is not written.
            StringBuilder sbDimensions = new StringBuilder();
            StringBuilder sbQuestionGroups = new StringBuilder();
            StringBuilder sbGrilleApp = new StringBuilder();
            StringBuilder sbGrillePattern = new StringBuilder();

            string sValue = string.Empty;

            sb.AppendLine();
            sb.AppendLine(@"Window");

            foreach (System.Xml.XmlNode oChildNode in oNode.ChildNodes)
            {
                if (oChildNode.NodeType == System.Xml.XmlNodeType.Element)
                {
                    sValue = GetFirstAttributeValue(oChildNode);
                    switch (oChildNode.Name.ToLowerInvariant())
                    {
                        case "questiongroups":
                            ParseQuestionGroups(oChildNode, ref sbQuestionGroups);
                            break;
                        case "grilleapp":
                            ParseGrilleApp(oChildNode, ref sbGrilleApp);
                            break;
                        case "grillepattern":
                            ParseGrillePattern(oChildNode, ref sbGrillePattern);
                            break;
                        case "dimensions":
                            ParseDimensions(oChildNode, ref sbDimensions);
                            break;
                    }
                }
            }

            if (sbDimensions.Length > 0)
            {
                sb.Append(sbDimensions.ToString());
            }

            if (sbQuestionGroups.Length > 0)
            {
                sb.Append(sbQuestionGroups.ToString());
            }

            if (sbGrilleApp.Length > 0)
            {
                sb.Append(sbGrilleApp.ToString());
            }

            if (sbGrillePattern.Length > 0)
            {
                sb.Append(sbGrillePattern.ToString());
            }

        }

        private static void ParseDimensions(System.Xml.XmlNode oNode, ref StringBuilder sb)
        {
            // The Dimensions heading is written before the children are examined, so it appears
            // even when no dimension is visible.
            sb.AppendLine();
            sb.AppendLine(@"Dimensions");

            foreach (var oChildNode in oNode.ChildNodes)
            {
                ParseDimension(oChildNode as System.Xml.XmlNode, ref sb);
            }
        }

        private static void ParseDimension(System.Xml.XmlNode oNode, ref StringBuilder sb)
        {
            string sValue = string.Empty;
            string sDisplayName = string.Empty;
            string sCurrentValue = string.Empty;
            string sVisible = string.Empty;
            string sEDIValue = string.Empty;
            string sBackEndName = string.Empty;

            foreach (System.Xml.XmlNode oChildNode in oNode.ChildNodes)
            {
                if (oChildNode.NodeType == System.Xml.XmlNodeType.Element)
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
                        case "value":
                            sCurrentValue = sValue;
                            break;
                        case "visible":
                            sVisible = sValue;
                            break;
                        case "edivalue":
                            sEDIValue = sValue;
                            break;
                    }
                }
            }

            // A dimension is visible when visible is "true" in any letter case, or is missing or
            // empty.
            if (sVisible.Equals("true", StringComparison.InvariantCultureIgnoreCase) || 
                string.IsNullOrEmpty(sVisible))
            {
                // A non-empty edivalue replaces value; for example, value="36" with edivalue="036"
                // prints "Width = 036".
                if(!string.IsNullOrEmpty(sEDIValue))
                {
                    sCurrentValue = sEDIValue;
                }

                // Falls back to the back-end name when there is no display name.
                if(string.IsNullOrEmpty(sDisplayName) && !string.IsNullOrEmpty(sBackEndName))
                {
                    sDisplayName = sBackEndName;
                }
                sb.AppendLine(CreateDisplayItem(sDisplayName, sCurrentValue));
            }
        }

        private static void ParseQuestionGroups(System.Xml.XmlNode oNode, ref StringBuilder sb)
        {
            // Each child of questiongroups is rendered as one group, in document order.
            foreach (var oChildNode in oNode.ChildNodes)
            {
                ParseQuestionGroup(oChildNode as System.Xml.XmlNode, ref sb);
            }
        }

        private static void ParseQuestionGroup(System.Xml.XmlNode oNode, ref StringBuilder sb)
        {

            // Questions go into their own builder so that the group's heading and name line appear
            // only when at least one visible question exists.
            StringBuilder sbQuestions = new StringBuilder();
            string sName = string.Empty;
            string sValue = string.Empty;

            foreach (System.Xml.XmlNode oChildNode in oNode.ChildNodes)
            {
                if (oChildNode.NodeType == System.Xml.XmlNodeType.Element)
                {
                    sValue = GetFirstAttributeValue(oChildNode);
                    switch (oChildNode.Name.ToLowerInvariant())
                    {
                        case "name":
                            sName = sValue;
                            break;
                        case "questions":
                            ParseQuestions(oChildNode, ref sbQuestions);
                            break;
                    }
                }
            }

            if (sbQuestions.Length > 0)
            {
                sb.AppendLine();
                // The name line is skipped when the group has no name or an empty one.
                if(!string.IsNullOrEmpty(sName))
                {
                    sb.AppendLine(sName);
                }
                sb.Append(sbQuestions.ToString());
            }
        }
        
        private static void ParseQuestions(System.Xml.XmlNode oNode, ref StringBuilder sb)
        {
            // Each child of questions is rendered as one question, in document order.
            foreach (var oChildNode in oNode.ChildNodes)
            {
                ParseQuestion(oChildNode as System.Xml.XmlNode, ref sb);
            }
        }

        private static void ParseQuestion(System.Xml.XmlNode oNode, ref StringBuilder sb)
        {
            string sBackEndName = string.Empty;
            string sDisplayName = string.Empty;
            string sVisible = string.Empty;
            string sCurrentStringValue = string.Empty;
            string sCurrentFloatValue = string.Empty;
            string sValue = string.Empty;
            string sEDIValue = string.Empty;

            foreach (System.Xml.XmlNode oChildNode in oNode.ChildNodes)
            {
                if (oChildNode.NodeType == System.Xml.XmlNodeType.Element)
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
                            sCurrentFloatValue = sValue;
                            break;
                        case "currentstringvalue":
                            sCurrentStringValue = sValue;
                            break;
                        case "edivalue":
                            sEDIValue = sValue;
                            break;                    
                    }
                }
            }

            // A question is visible when visible is "true" in any letter case, or is missing or
            // empty.
            if (sVisible.Equals("true", StringComparison.InvariantCultureIgnoreCase) ||
                string.IsNullOrEmpty(sVisible))
            {
                // Value precedence is edivalue, then currentstringvalue, then currentfloatvalue.
                // For example, an empty string value and float "2.5" give "2.5", and any non-empty
                // edivalue replaces both.
                sValue = !string.IsNullOrEmpty(sCurrentStringValue) ? sCurrentStringValue : sCurrentFloatValue;

                if (!string.IsNullOrEmpty(sEDIValue))
                {
                    sValue = sEDIValue;
                }

                if (string.IsNullOrEmpty(sDisplayName) && !string.IsNullOrEmpty(sBackEndName))
                {
                    sDisplayName = sBackEndName;
                }

                sb.AppendLine(CreateDisplayItem(sDisplayName, sValue));
            }
        }

        /// <summary>
        /// Writes one "Grille App = ..." line, preceded by a blank line, for each displayname
        /// child. Other children, including questions, produce no text.
        /// </summary>
        private static void ParseGrilleApp(System.Xml.XmlNode oNode, ref StringBuilder sb)
        {
            string sDisplayName = string.Empty;
            foreach (System.Xml.XmlNode oChildNode in oNode.ChildNodes)
            {
                if (oChildNode.NodeType == System.Xml.XmlNodeType.Element)
                {
                    sDisplayName = GetFirstAttributeValue(oChildNode);
                    switch (oChildNode.Name.ToLowerInvariant())
                    {
                        case "displayname":
                            sb.AppendLine();
                            sb.AppendLine(CreateDisplayItem(@"Grille App", sDisplayName));
                            break;
                    }
                }
            }
        }
		
        /// <summary>
        /// Writes one "Grille Pattern = ..." line, preceded by a blank line, for each displayname
        /// child; other children produce no text.
        /// </summary>
        private static void ParseGrillePattern(System.Xml.XmlNode oNode, ref StringBuilder sb)
        {
            string sDisplayName = string.Empty;
            foreach (System.Xml.XmlNode oChildNode in oNode.ChildNodes)
            {
                if (oChildNode.NodeType == System.Xml.XmlNodeType.Element)
                {
                    sDisplayName = GetFirstAttributeValue(oChildNode);
                    switch (oChildNode.Name.ToLowerInvariant())
                    {
                        case "displayname":
                            sb.AppendLine();
                            sb.AppendLine(CreateDisplayItem(@"Grille Pattern", sDisplayName));
                            break;
                    }
                }
            }
        }
    }
}
