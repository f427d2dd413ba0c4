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
        /// True when any rule's last run failed.
        /// </summary>
        public bool HasFailedRule()
        {
            return this.Exists(rule => rule.RunStatus == RuleRunStatuses.Failed);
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
