/*
 * Holds workstation instructions, each an integer field id plus an instruction type, and turns a
 * list of them into XML text. GetSerialization writes one PaperlessWorkstationInstruction element
 * per item, in list order, each with an AssmViewFieldID and an InstructionType child, and puts no
 * enclosing element around them.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Text;

namespace ZALDETIA.CommonLibrary.Scheduling
{
    public class PaperlessWorkstationInstruction
    {
        public int AssmViewFieldID { get; set; }
        public PaperlessWorkstationInstructionType InstructionType { get; set; }
    }

    public class PaperlessWorkstationInstructionList : List<PaperlessWorkstationInstruction>
    {
        public string GetSerialization()
        {
            StringBuilder sbTaskXml = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(sbTaskXml, XmlSettingHelper.GetSettings());

            foreach (PaperlessWorkstationInstruction inst in this)
            {
                myXmlTextWriter.WriteStartElement("PaperlessWorkstationInstruction");

                myXmlTextWriter.WriteStartElement("AssmViewFieldID", null);
                myXmlTextWriter.WriteString(inst.AssmViewFieldID.ToString());
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("InstructionType", null);
                // The enum is stored as its integer value rather than its name, so a type whose
                // value is 2 is written as "2".
                myXmlTextWriter.WriteString(Convert.ToInt32(inst.InstructionType).ToString());
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteEndElement();
            }

            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();

            return sbTaskXml.ToString();
        }
    }
}
