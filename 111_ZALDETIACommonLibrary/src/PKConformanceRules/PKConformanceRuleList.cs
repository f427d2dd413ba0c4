using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary.PKConformanceRules
{
    /// <summary>
    /// Conformance rules to run, or the results of a run. Written as a PKConformanceRuleList element
    /// holding one PKConformanceRule element per rule.
    /// </summary>
    public class PKConformanceRuleList : WELLERIABinarySerializationList<PKConformanceRule>
    {
        private const short m_iBinarySerializeVersion = 1;

        protected override Int16 BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(PKConformanceRule); }
        }

        /// <summary>
        /// A run over a sun room's walls (059's SunRoomConfigurator): the results name the walls they were found on, by
        /// the wall's window group ID.
        /// </summary>
        public bool RunAgainstWalls { get; set; }

        public System.Collections.Generic.Dictionary<Guid, string> Walls { get; } = new System.Collections.Generic.Dictionary<Guid, string>();

        /// <summary>
        /// True when any rule's last run failed.
        /// </summary>
        public bool HasFailedRule()
        {
            return this.Exists(rule => rule.RunStatus == RuleRunStatuses.Failed);
        }

        /// <summary>
        /// The rules whose last run failed.
        /// </summary>
        public System.Collections.Generic.List<PKConformanceRule> FailedRules()
        {
            return this.FindAll(rule => rule.RunStatus == RuleRunStatuses.Failed);
        }

        /// <summary>
        /// The rules' run results for a test report, under an element of the given name: one Rule element each with
        /// its name, run status, failed record count and output message.
        /// </summary>
        public string GetReportXML(string elementName)
        {
            StringBuilder sb = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(sb, new XmlWriterSettings { OmitXmlDeclaration = true, ConformanceLevel = ConformanceLevel.Fragment }))
            {
                writer.WriteStartElement(elementName);
                foreach (PKConformanceRule rule in this)
                {
                    writer.WriteStartElement("Rule");
                    writer.WriteElementString("Name", rule.Name ?? string.Empty);
                    writer.WriteElementString("RunStatus", rule.RunStatus.ToString());
                    writer.WriteElementString("FailedRecordCount", rule.FailedRecordCount.ToString());
                    writer.WriteElementString("RunOutputMessage", rule.RunOutputMessage ?? string.Empty);
                    writer.WriteEndElement();
                }
                writer.WriteEndElement();
            }
            return sb.ToString();
        }

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            using (XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
            {
                WriteSerialization(writer);
            }
            return sb.ToString();
        }

        public void WriteSerialization(XmlWriter writer)
        {
            writer.WriteStartElement("PKConformanceRuleList");
            foreach (PKConformanceRule rule in this)
                rule.WriteSerialization(writer);
            writer.WriteEndElement();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Adds the rules under rootNode after any already in the list.
        /// </summary>
        public void LoadSerialization(XmlNode rootNode)
        {
            foreach (XmlNode node in rootNode.SelectNodes("PKConformanceRule"))
            {
                PKConformanceRule rule = new PKConformanceRule();
                rule.LoadSerialization(node);
                this.Add(rule);
            }
        }
    }
}
