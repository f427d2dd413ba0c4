/*
 * Describes a script file by short name, full name and reference type. It converts one reference,
 * or a whole List of them, to and from XML and to and from a versioned binary record. The string
 * list overload creates and closes its own writer. The writer overload only appends a
 * ScriptReferences element, so callers can embed the list in a larger document. Loading reparses a
 * string into an XmlDocument and walks the child nodes.
 */
using System;
using System.Text;
using System.Xml;
using System.IO;
using System.Globalization;
using System.Collections.Generic;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class ScriptReference : WELLERIABinarySerialization
    {
        #region Constants

        /// <summary>
        /// Written first in each binary record; LoadBinarySerialization throws when the leading
        /// number differs.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        #endregion Constants

        #region Properties

        public string FileName
        {
            get;
            set;
        }
        public string FullFileName
        {
            get;
            set;
        }
        public ScriptReferenceType ScriptReferenceType
        {
            get;
            set;
        }
        #endregion Properties

        /// <summary>
        /// Fields are written as FileName, FullFileName, then the type as an Int32; the reader
        /// takes them in the same order.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(ScriptReference.m_iBinarySerializeVersion);
            writer.Write(this.FileName);
            writer.Write(this.FullFileName);
            writer.WriteOptimized(Convert.ToInt32(this.ScriptReferenceType));
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            short ver = reader.ReadOptimizedInt16();
            if (ver != ScriptReference.m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            // The read order mirrors the write order, and the type is cast back from its stored
            // Int32.
            this.FileName = reader.ReadString();
            this.FullFileName = reader.ReadString();
            ScriptReferenceType = (ScriptReferenceType)reader.ReadOptimizedInt32();
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }
        #region XML Serialization
        /// <summary>
        /// Creates its own writer over a StringBuilder and closes it before taking the text, since
        /// output can stay buffered until a flush.
        /// </summary>
        public static string GetSerializationList(List<ScriptReference> data)
        {
            StringBuilder oSB;
            XmlWriter myXmlTextWriter;
            oSB = new StringBuilder();
            myXmlTextWriter = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());
            ScriptReference.GetSerializationList(data, myXmlTextWriter);
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return oSB.ToString();
        }

        /// <summary>   Get serialization list. </summary>
        /// <param name="data">                 The data. </param>
        /// <param name="myXmlTextWriter">      The my XML text writer. </param>
        public static void GetSerializationList(List<ScriptReference> data, XmlWriter myXmlTextWriter)
        {
            // Writes into the caller's writer without flushing or closing it; the caller owns the
            // writer.
            myXmlTextWriter.WriteStartElement("ScriptReferences");
            foreach (ScriptReference s in data)
            {
                s.GetSerialization(myXmlTextWriter);
            }
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>   Load serialization list. </summary>
        /// <param name="sXML"> The xml. </param>
        public static List<ScriptReference> LoadSerializationList(string sXML)
        {
            XmlDocument oDOM;
            oDOM = new XmlDocument();
            oDOM.LoadXml(sXML);
            return LoadSerializationList(oDOM.DocumentElement);
        }

        /// <summary>   Load serialization list. </summary>
        /// <param name="scriptReferenceNode">  The script reference node. </param>
        public static List<ScriptReference> LoadSerializationList(XmlNode scriptReferenceNode)
        {
            List<ScriptReference> oAnswer;
            ScriptReference oLI;
            oAnswer = new List<ScriptReference>();
            // Every child node of the root produces one entry, whatever its name;
            // LoadSerialization then picks out the known fields.
            foreach (XmlNode oChild in scriptReferenceNode.ChildNodes)
            {
                oLI = new ScriptReference();
                oLI.LoadSerialization(oChild);
                oAnswer.Add(oLI);
            }

            return oAnswer;
        }

        /// <summary>   Serializes this object. </summary>
        public string GetSerialization()
        {
            StringBuilder oSB;
            XmlWriter myXmlTextWriter;

            oSB = new StringBuilder();
            myXmlTextWriter = XmlWriter.Create(oSB, XmlSettingHelper.GetSettings());
            GetSerialization(myXmlTextWriter);
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();
            return oSB.ToString();
        }

        /// <summary>   Serializes this item into the given xml. </summary>
        /// <param name="myXmlTextWriter">  The my XML text writer. </param>
        public void GetSerialization(XmlWriter myXmlTextWriter)
        {
            // The type is written as its integer value in invariant culture, so stored XML
            // survives renaming enum members but not renumbering them.
            IFormatProvider oCultureInfo = CultureInfo.InvariantCulture;

            myXmlTextWriter.WriteStartElement("ScriptReference");

            myXmlTextWriter.WriteStartElement("FileName");
            myXmlTextWriter.WriteString(this.FileName);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("FullFileName");
            myXmlTextWriter.WriteString(this.FullFileName);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ScriptReferenceType");
            myXmlTextWriter.WriteString(Convert.ToInt32(this.ScriptReferenceType).ToString(oCultureInfo));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>   Load serialization. </summary>
        /// <param name="serialization">    The serialization. </param>
        public void LoadSerialization(string serialization)
        {
            XmlDocument oDOM;
            oDOM = new XmlDocument();
            oDOM.LoadXml(serialization);
            LoadSerialization(oDOM.DocumentElement);
        }

        /// <summary>   Load serialization. </summary>
        /// <param name="node"> The node. </param>
        public void LoadSerialization(XmlNode node)
        {
            IFormatProvider oCultureInfo = CultureInfo.InvariantCulture;
            // Fields are matched by element name, in any order. Unknown elements and non-element
            // nodes are skipped. Absent fields keep their current values, which on a fresh object
            // are null and the enum's zero value.
            foreach (XmlNode oNode in node.ChildNodes)
            {
                if (oNode.NodeType == XmlNodeType.Element)
                {
                    String sInnerText = oNode.InnerText;
                    switch (oNode.Name)
                    {
                        case "FileName": this.FileName = sInnerText; break;
                        case "FullFileName": this.FullFileName = sInnerText; break;
                        // int.Parse throws FormatException on non-numeric text, which stops the
                        // load with the earlier fields already set.
                        case "ScriptReferenceType": this.ScriptReferenceType = (ScriptReferenceType)int.Parse(sInnerText, oCultureInfo); break;
                    }
                }
            }
        }
        #endregion XML Serialization
    }
}
