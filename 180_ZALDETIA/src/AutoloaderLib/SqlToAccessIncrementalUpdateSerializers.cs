/*
 * Describes SQL-to-Access incremental update records and their list, serialized as
 * <IncrementalUpdate> elements inside an <IncrementalUpdateList> root. The list writes each item's
 * own XML raw. On load, it passes every child node of the root to a new item's node-level loader.
 * Item loading is strict: each of the five expected elements must exist and parse.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Xml;

namespace ZALDETIA.AutoloaderLib
{
    public class SqlToAccessIncrementalUpdate
    {
        /// <summary>
        /// Only UpdateID, Version, ChunkCount, TotalSize and Base64 are serialized.
        /// ZippedFileLocation and FileLocation are not written, so they keep their defaults after a
        /// load.
        /// </summary>
        public int UpdateID;
        public int Version;
        public int ChunkCount;
        public int TotalSize;
        public string ZippedFileLocation;
        public string FileLocation;
        public bool Base64;

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings xmlWriterSettings = new XmlWriterSettings();
            xmlWriterSettings.Indent = true;
            xmlWriterSettings.OmitXmlDeclaration = true;
            XmlWriter writer = XmlWriter.Create(sb, xmlWriterSettings);
            //Start Element
            writer.WriteStartElement("IncrementalUpdate");

            //UpdateID
            writer.WriteStartElement("UpdateID");
            writer.WriteString(UpdateID.ToString());
            writer.WriteEndElement();

            //ChunkCount
            writer.WriteStartElement("ChunkCount");
            writer.WriteString(ChunkCount.ToString());
            writer.WriteEndElement();

            //TotalSize
            writer.WriteStartElement("TotalSize");
            writer.WriteString(TotalSize.ToString());
            writer.WriteEndElement();

            //Version
            writer.WriteStartElement("Version");
            writer.WriteString(Version.ToString());
            writer.WriteEndElement();

            //Base64
            writer.WriteStartElement("Base64");
            // bool.ToString gives "True" or "False", which bool.Parse in the loader reads back.
            writer.WriteString(Base64.ToString());
            writer.WriteEndElement();

            //Close Element
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.XmlResolver = null;
            xmlDoc.LoadXml(serialization);
            LoadSerialization(xmlDoc.DocumentElement);
        }

        public void LoadSerialization(XmlNode node)
        {
            XmlNode oNode;

            //UpdateID
            oNode = node.SelectSingleNode("UpdateID");
            // A missing element leaves oNode null and throws NullReferenceException. Non-numeric
            // text throws FormatException, and text beyond the int range, for example a TotalSize
            // of 3000000000, throws OverflowException. Fields assigned before the failure keep
            // their new values.
            this.UpdateID = int.Parse(oNode.InnerText);

            //ChunkCount
            oNode = node.SelectSingleNode("ChunkCount");
            this.ChunkCount = int.Parse(oNode.InnerText);

            //TotalSize
            oNode = node.SelectSingleNode("TotalSize");
            this.TotalSize = int.Parse(oNode.InnerText);

            //Version
            oNode = node.SelectSingleNode("Version");
            this.Version = int.Parse(oNode.InnerText);

            //Base64
            oNode = node.SelectSingleNode("Base64");
            this.Base64 = bool.Parse(oNode.InnerText);
        }

    }

    public class SqlToAccessIncrementalUpdateList : List<SqlToAccessIncrementalUpdate>
    {
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            XmlWriterSettings xmlWriterSettings = new XmlWriterSettings();
            xmlWriterSettings.Indent = true;
            xmlWriterSettings.OmitXmlDeclaration = true;
            XmlWriter writer = XmlWriter.Create(sb, xmlWriterSettings);
            //Start Element
            writer.WriteStartElement("IncrementalUpdateList");

            foreach (SqlToAccessIncrementalUpdate oIncrementalUpdate in this)
            {
                // This works because each item string is one complete element with no XML
                // declaration; WriteRaw inserts it without escaping or re-indenting.
                writer.WriteRaw(oIncrementalUpdate.GetSerialization());
            }

            //Close Element
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        public void LoadSerialization(string sXML)
        {
            // There is no empty-input check here, unlike DotNetVersionDataList: null or empty XML
            // makes LoadXml throw.
            XmlDocument xmlDoc = new XmlDocument();
            xmlDoc.XmlResolver = null;
            xmlDoc.LoadXml(sXML);
            XmlNode xnRootNode = xmlDoc.DocumentElement;

            // Every child node is treated as an update, so a comment among them would make the
            // item load throw. Parsed items are appended to the existing list contents.
            foreach (XmlNode oNode in xnRootNode.ChildNodes)
            {
                SqlToAccessIncrementalUpdate oIncrementalUpdate = new SqlToAccessIncrementalUpdate();
                oIncrementalUpdate.LoadSerialization(oNode);
                this.Add(oIncrementalUpdate);
            }
        }
    }
}
