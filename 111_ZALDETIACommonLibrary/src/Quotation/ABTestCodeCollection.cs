// The A/B test codes of a quote, at most one per code, with their XML and binary forms.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.ABTesting
{
    public class ABTestCodeCollection : List<ABTestCode>
    {
        private const short m_iBinarySerializeVersion = 1;

        public ABTestCodeCollection()
        {
        }

        public ABTestCodeCollection(SerializationReader reader)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new System.Exception(SerializationReader.GetVersionMismatchMessage());
            int count = reader.ReadOptimizedInt32();
            for (int i = 0; i < count; i++)
                AddTestCode(reader.ReadString(), reader.ReadString(),
                    (ABTestGroup)reader.ReadOptimizedInt32(), (ABTestGroupReason)reader.ReadOptimizedInt32());
        }

        public bool HasTestCode(string code)
        {
            return this.Any(c => c.Code == code);
        }

        /// <summary>True when a code is recorded in the Active group: only one test may be active at a time.</summary>
        public bool HasActiveCode
        {
            get { return this.Any(c => c.Group == ABTestGroup.Active); }
        }

        /// <summary>The group recorded for the test code; null when it has not been evaluated.</summary>
        public ABTestGroup? GetTestCodeGroup(string testCode)
        {
            ABTestCode found = this.FirstOrDefault(c => c.Code == testCode);
            return found == null ? (ABTestGroup?)null : found.Group;
        }

        /// <summary>Whether the action is active by the codes recorded for it: Active when one of them is, else the
        /// group of the first; null when no code of the action has been evaluated.</summary>
        public ABTestGroup? GetTestCodeGroupForActionCode(string actionCode)
        {
            List<ABTestCode> codes = this.Where(c => c.ActionCode == actionCode).ToList();
            if (codes.Count == 0)
                return null;
            return codes.Any(c => c.Group == ABTestGroup.Active) ? ABTestGroup.Active : codes[0].Group;
        }

        /// <summary>Adds the other collection's codes; a code already here is replaced.</summary>
        public void Merge(ABTestCodeCollection other)
        {
            foreach (ABTestCode code in other)
                AddTestCode(code);
        }

        /// <summary>Adds the codes of a binary form (GetBinarySerialization); a code already here is replaced.</summary>
        public void Merge(byte[] serializedCodes)
        {
            Merge(new ABTestCodeCollection(new SerializationReader(serializedCodes)));
        }

        /// <summary>
        /// A code already in the collection is replaced.
        /// </summary>
        public void AddTestCode(ABTestCode code)
        {
            RemoveAll(c => c.Code == code.Code);
            Add(code);
        }

        public void AddTestCode(string code, string actionCode, ABTestGroup group, ABTestGroupReason reason)
        {
            AddTestCode(new ABTestCode(code, actionCode, group, reason));
        }

        public ABTestCodeCollection Clone()
        {
            ABTestCodeCollection clone = new ABTestCodeCollection();
            clone.AddRange(this);
            return clone;
        }

        /// <summary>
        /// The same codes and groups, with Alternate as the reason for each.
        /// </summary>
        public ABTestCodeCollection CloneForAlternate()
        {
            return CloneWithReason(ABTestGroupReason.Alternate);
        }

        /// <summary>
        /// The same codes and groups, with Copy as the reason for each.
        /// </summary>
        public ABTestCodeCollection CloneForCopy()
        {
            return CloneWithReason(ABTestGroupReason.Copy);
        }

        private ABTestCodeCollection CloneWithReason(ABTestGroupReason reason)
        {
            ABTestCodeCollection clone = new ABTestCodeCollection();
            foreach (ABTestCode code in this)
                clone.AddTestCode(code.Code, code.ActionCode, code.Group, reason);
            return clone;
        }

        /// <summary>
        /// Writes one ABTestCodes element holding an ABTestCode element per code.
        /// </summary>
        public void WriteSerialization(XmlWriter w)
        {
            w.WriteStartElement("ABTestCodes");
            foreach (ABTestCode code in this)
            {
                w.WriteStartElement("ABTestCode");
                w.WriteAttributeString("Code", code.Code);
                w.WriteAttributeString("ActionCode", code.ActionCode);
                w.WriteAttributeString("Group", ((int)code.Group).ToString());
                w.WriteAttributeString("Reason", ((int)code.Reason).ToString());
                w.WriteEndElement();
            }
            w.WriteEndElement();
        }

        /// <summary>
        /// The ABTestCodes element as text (the invoice XML carries it).
        /// </summary>
        public string GetSerialization()
        {
            System.Text.StringBuilder sb = new System.Text.StringBuilder();
            using (XmlWriter w = XmlWriter.Create(sb, new XmlWriterSettings { OmitXmlDeclaration = true }))
                WriteSerialization(w);
            return sb.ToString();
        }

        /// <summary>
        /// Reads the ABTestCodes element that WriteSerialization wrote, replacing the codes held.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            Clear();
            foreach (XmlNode child in node.SelectNodes("ABTestCode"))
                AddTestCode(child.Attributes["Code"].Value, child.Attributes["ActionCode"].Value,
                    (ABTestGroup)int.Parse(child.Attributes["Group"].Value),
                    (ABTestGroupReason)int.Parse(child.Attributes["Reason"].Value));
        }

        public byte[] GetBinarySerialization()
        {
            SerializationWriter writer = new SerializationWriter();
            GetBinarySerialization(writer);
            return writer.ToArray();
        }

        public void GetBinarySerialization(SerializationWriter writer)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.WriteOptimized(Count);
            foreach (ABTestCode code in this)
            {
                writer.Write(code.Code);
                writer.Write(code.ActionCode);
                writer.WriteOptimized((int)code.Group);
                writer.WriteOptimized((int)code.Reason);
            }
        }
    }
}
