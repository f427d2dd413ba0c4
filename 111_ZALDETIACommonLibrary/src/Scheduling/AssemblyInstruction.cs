/*
 * Turns a name/value pair into a small XML fragment and reads it back from an XML node, reporting
 * load failures as text instead of throwing.
 */
using System;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    public class AssemblyInstruction
    {
        public string Name { get; set; } = string.Empty;

        public string Value { get; set; } = string.Empty;

        /// <summary>
        /// Writes into a fresh StringBuilder through its own writer, so the result is a standalone
        /// string that AssemblyInstructionList inserts with WriteRaw. The writer must be flushed
        /// and closed before the builder is read.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder builder = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(builder, XmlSettingHelper.GetSettings());

            writer.WriteStartElement("AssemblyInstruction");
            writer.WriteStartElement("Name");
            writer.WriteString(this.Name);
            writer.WriteEndElement();
            writer.WriteStartElement("Value");
            writer.WriteString(this.Value);
            writer.WriteEndElement();
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return builder.ToString();
        }

        /// <summary>
        /// Looks up direct children named Name and Value. A missing child makes SelectSingleNode
        /// return null and InnerText throw, which is caught and returned as the exception text,
        /// possibly after Name was already set. An empty string means success.
        /// </summary>
        public string LoadSerialization(XmlNode Node)
        {
            try
            {
                XmlNode n = Node.SelectSingleNode("Name");
                this.Name = n.InnerText;
                n = Node.SelectSingleNode("Value");
                this.Value = n.InnerText;
            }
            catch (Exception ex)
            {
                return ex.ToString();
            }

            return "";
        }
    }
}
