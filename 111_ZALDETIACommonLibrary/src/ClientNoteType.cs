/*
 * Represents a client note type, made of an ID, a name and a ClientNoteTypes value, plus a plain
 * list of such types. It supports a binary round trip through SerializationWriter and
 * SerializationReader, and an XML round trip through standalone strings. Each item builds its own
 * XML string. The list embeds those strings verbatim inside a ClientNoteTypeList root, and on load
 * it hands each child node to the item's node-based loader.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary
{
    [Serializable()]
    public class ClientNoteType : WELLERIABinarySerialization
    {
        private ClientNoteTypes m_eClientNoteType;
        private string m_sName;
        private int m_iID;
        private const short m_iBinarySerializeVersion = 1;

        #region ** Compression
        protected override byte[] GetBinarySerialization(ParadigmPlus.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {
            //FOR ANY NEW FIELD, ADD THIS ROW IF IT IS NOT ALREADY THERE:
            writer.WriteOptimized(m_iBinarySerializeVersion); // ** version

            // After the version, the enum is stored as its Int32 value, then ID, then Name; the
            // loader reads the same order.
            writer.Write(Convert.ToInt32(m_eClientNoteType)); //NoteType As Integer
            writer.Write(m_iID); //ID As Integer
            writer.Write(m_sName); //Name As String

            return ParadigmPlus.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(ParadigmPlus.WebCommon.SerializationReader reader, bool CalledFromParent)
        {
            long iStreamVersion = reader.ReadOptimizedInt16();

            if (iStreamVersion != m_iBinarySerializeVersion)
                throw new Exception(ParadigmPlus.WebCommon.SerializationReader.GetVersionMismatchMessage());

            // The cast accepts any integer, so a value outside ClientNoteTypes loads without
            // error.
            m_eClientNoteType = (ClientNoteTypes)reader.ReadInt32(); //NoteType As Integer
            m_iID = reader.ReadInt32(); //ID As Integer
            m_sName = reader.ReadString(); //Name As String
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion

        public ClientNoteType()
        {
            // Defaults are ID 0, an empty Name and NoteType Normal.
            ID = 0;
            Name = "";
            NoteType = ClientNoteTypes.Normal;
        }

        public ClientNoteType(int id, string name, ClientNoteTypes type)
        {
            ID = id;
            Name = name;
            NoteType = type;
        }

        public int ID
        {
            get { return m_iID; }
            set { m_iID = value; }
        }

        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }

        public ClientNoteTypes NoteType
        {
            get { return m_eClientNoteType; }
            set { m_eClientNoteType = value; }
        }

        public override string ToString()
        {
            return Name;
        }

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb,XmlSettingHelper.GetSettings());
            writer.WriteStartElement("ClientNoteType");

            writer.WriteStartElement("ID");
            writer.WriteString(ID.ToString());
            writer.WriteEndElement();

            writer.WriteStartElement("Name");
            writer.WriteString(Name);
            writer.WriteEndElement();

            writer.WriteStartElement("NoteType");
            // NoteType is written as its underlying integer, which LoadSerialization parses and
            // casts back.
            writer.WriteString(Convert.ToInt32(NoteType).ToString());
            writer.WriteEndElement();

            writer.WriteEndElement();

            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        public void LoadSerialization(string serializedData)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serializedData);
            XmlNode node = doc.DocumentElement;
            LoadSerialization(node);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            // ID, Name and NoteType must each be present as a direct child. SelectSingleNode
            // returns null for a missing one, and the InnerText access then throws. Non-numeric ID
            // or NoteType text makes int.Parse throw.
            ID = int.Parse(rootNode.SelectSingleNode("ID").InnerText);
            Name = rootNode.SelectSingleNode("Name").InnerText;
            NoteType = (ClientNoteTypes)int.Parse(rootNode.SelectSingleNode("NoteType").InnerText);
        }
    }

    [Serializable()]
   public class ClientNoteTypeList : List<ClientNoteType>
   {
       public string GetSerialization()
       {
           StringBuilder sb = new StringBuilder();
           XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

           writer.WriteStartElement("ClientNoteTypeList");

           foreach(ClientNoteType type in this)
           {
               // WriteRaw inserts each item's string without checking it, so the combined text is
               // only as well formed as each item's own output.
               writer.WriteRaw(type.GetSerialization());
           }
           writer.WriteEndElement();
           writer.Flush();
           writer.Close();
           return sb.ToString();
       }

       public void LoadSerialization(string sXML)
       {
           XmlDocument xDoc = new XmlDocument();
           xDoc.LoadXml(sXML);
           // Every child node of the root is parsed as a ClientNoteType and appended after any
           // items already in the list.
           foreach (XmlNode node in xDoc.DocumentElement.ChildNodes)
           {
               ClientNoteType cnType = new ClientNoteType();
               cnType.LoadSerialization(node);
               Add(cnType);
           }
       }
   }
}
