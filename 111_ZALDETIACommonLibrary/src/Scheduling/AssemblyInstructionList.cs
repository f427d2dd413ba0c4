/*
 * Serializes a list of instructions as one AssemblyInstructionList element wrapping each item's
 * own XML, and rebuilds the list from a node that holds that element as a direct child.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    public class AssemblyInstructionList : List<AssemblyInstruction>
    {
        public string GetSerialization()
        {
            StringBuilder builder = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(builder, XmlSettingHelper.GetSettings());

            writer.WriteStartElement("AssemblyInstructionList");
            // Each item's fragment is inserted as raw markup, not as escaped text.
            for (int i = 0; i < this.Count; i++)
                writer.WriteRaw(this[i].GetSerialization());
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();

            return builder.ToString();
        }

        public string LoadSerialization(XmlNode Node)
        {
            try
            {
                XmlNode xmlnode = Node.SelectSingleNode("AssemblyInstructionList");
                // The list is cleared before the child loop runs. If the wrapper element is
                // missing, the list ends up empty and the null-reference message is returned.
                // Every child node becomes an item whatever its name, and the string each item's
                // load returns is not checked.
                this.Clear();

                foreach (XmlNode node in xmlnode.ChildNodes)
                {
                    AssemblyInstruction instruction = new AssemblyInstruction();
                    instruction.LoadSerialization(node);
                    this.Add(instruction);
                }
            }
            catch (Exception ex)
            {
                return ex.ToString();
            }

            return "";
        }
    }
}
