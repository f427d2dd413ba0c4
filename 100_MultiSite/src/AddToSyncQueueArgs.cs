/*
 * Carries one multi-site sync request and converts it to and from a SyncData XML document. The
 * request holds its kind, the source and destination machines, the target table, the primary-key
 * values, an optional single field, custom SQL, a lock option and an embedded block of record XML.
 * Serialize writes the fields as child elements, and LoadSerialization reads them back by XPath,
 * so the two must agree on element names and on the Field/Value pairing. SyncDirection is not part
 * of the XML: it travels separately, and Clone copies it by hand after the round trip.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Xml;

namespace MultiSite
{
    /// <summary>
    /// Serialize and AddToQueue store these as their integer values, so renumbering them changes
    /// how already queued items are read.
    /// </summary>
    public enum SyncType { Normal = 1, SingleField = 2, SingleRecord = 3, DeleteSingleRecord = 4, ExecuteSql = 5 }
    /// <summary>
    /// AddToQueue stores this as a SQL bit, so only these two values fit.
    /// </summary>
    public enum SyncDirection { Outgoing = 0, Incoming = 1 }

    public class AddToSyncQueueArgs
    {
        private SyncType m_SyncType;

        /// <summary>
        /// Maps field name to value; created empty in the constructor and replaced by
        /// LoadSerialization.
        /// </summary>
        private Dictionary<string, string> m_PrimaryKeyValues;

        private string m_sField;

        private string m_sFieldValue;

        private string m_sTable;

        private string m_sSourceMachine;

        private string m_sDestinationMachine;

        private SyncDirection m_SyncDirection;

        /// <summary>
        /// An XML fragment that Serialize writes raw inside the SyncData element, so it must be
        /// well-formed XML on its own.
        /// </summary>
        private string m_sSerializedRecords;

        private string m_sCustomSqlStatement;

        /// <summary>
        /// Defaults to a Normal, outgoing request with no machines set; LockOption starts as
        /// NoChange.
        /// </summary>
        public AddToSyncQueueArgs() : this(SyncType.Normal, null, null, SyncDirection.Outgoing) { }

        private LockOptions m_LockOption = LockOptions.NoChange;
        public AddToSyncQueueArgs(
            SyncType st, string dest, string src, 
            SyncDirection direction)
        {
            this.m_SyncType = st;
            this.m_sDestinationMachine = dest;
            this.m_sSourceMachine = src;
            this.m_SyncDirection = direction;
            this.m_PrimaryKeyValues = new Dictionary<string, string>(); ;
        }

        /// <summary>
        /// Dictionary.Add throws on a field name that is already present, so each key field can be
        /// added only once.
        /// </summary>
        public void AddPrimaryKeyValue(string PKField, string PKValue)
        {
            this.m_PrimaryKeyValues.Add(PKField, PKValue);
        }

        public string SingleFieldName
        {
            get { return m_sField; }
            set { m_sField = value; }
        }
        public string CustomSqlStatement
        {
            get { return m_sCustomSqlStatement; }
            set { m_sCustomSqlStatement = value; }
        }
        public string SingleFieldValue
        {
            get { return m_sFieldValue; }
            set { m_sFieldValue = value; }
        }
        public SyncType SyncType
        {
            get { return m_SyncType; }
            set { m_SyncType = value; }
        }
        public string DestinationMachine
        {
            get { return m_sDestinationMachine; }
            set { m_sDestinationMachine = value; }
        }
        public string SourceMachine
        {
            get { return m_sSourceMachine; }
            set { m_sSourceMachine = value; }
        }
        public SyncDirection SyncDirection
        {
            get { return m_SyncDirection; }
            set { m_SyncDirection = value; }
        }
        public string Table
        {
            get { return m_sTable; }
            set { m_sTable = value; }
        }
        public LockOptions LockOption
        {
            get { return m_LockOption; }
            set { m_LockOption = value; }
        }
        public Dictionary<string, string> PrimaryKeyValues { get { return m_PrimaryKeyValues; } }
        public string SerializedRecords
        {
            get { return m_sSerializedRecords; }
            set { m_sSerializedRecords = value; }
        }
        /// <summary>
        /// Copies by round-tripping through Serialize and LoadSerialization rather than field by
        /// field, then restores SyncDirection, which the XML does not carry. Any exception in the
        /// round trip makes it return null instead of throwing. A null Destination, Source or Table
        /// is written as an empty element, so the copy holds an empty string there.
        /// </summary>
        public AddToSyncQueueArgs Clone()
        {
            try
            {
                string clone = this.Serialize();
                AddToSyncQueueArgs ret = new AddToSyncQueueArgs();
                ret.LoadSerialization(clone);
                ret.SyncDirection = this.m_SyncDirection;
                return ret;
            }
            catch { return null; }
        }


        /// <summary>
        /// Builds the XML in memory with no declaration. Type, Destination, Source, Table and
        /// LockOption are always written, while the single-field and SQL elements are written only
        /// when non-empty. Enums are written as their integer values, so SingleRecord becomes 3.
        /// </summary>
        public string Serialize()
        {
            MemoryStream ms = new MemoryStream();
            XmlWriterSettings xws = new XmlWriterSettings();
            xws.OmitXmlDeclaration = true;
            XmlWriter xw = XmlWriter.Create(ms, xws);

            xw.WriteStartElement("SyncData");

            xw.WriteElementString("Type", ((int)this.m_SyncType).ToString());

            xw.WriteElementString("Destination", this.m_sDestinationMachine);
            xw.WriteElementString("Source", this.m_sSourceMachine);
            xw.WriteElementString("Table", this.m_sTable);
            if (this.m_sField != null && this.m_sField.Length > 0) { xw.WriteElementString("SingleField", this.m_sField); }
            if (this.m_sFieldValue != null && this.m_sFieldValue.Length > 0) { xw.WriteElementString("SingleFieldValue", this.m_sFieldValue); }
            if (this.m_sCustomSqlStatement != null && this.m_sCustomSqlStatement.Length > 0) { xw.WriteElementString("CustomSqlStatement", this.m_sCustomSqlStatement); }
            xw.WriteElementString("LockOption", ((int)this.m_LockOption).ToString());

            // Each key becomes a Field element followed by its Value element, as flat siblings;
            // LoadSerialization pairs each Field with the next Value.
            xw.WriteStartElement("PKValues");
            foreach (string k in this.m_PrimaryKeyValues.Keys)
            {
                xw.WriteElementString("Field", k);
                xw.WriteElementString("Value", this.m_PrimaryKeyValues[k]);
            }
            xw.WriteEndElement();

            if (this.m_sSerializedRecords != null && this.m_sSerializedRecords.Length > 0)
            {
                xw.WriteStartElement("SerializedRecords");
                // WriteRaw copies the string unescaped, so the records appear as real child XML,
                // and LoadSerialization gets them back through InnerXml.
                xw.WriteRaw(this.m_sSerializedRecords);
                xw.WriteEndElement();
            }

            xw.WriteEndElement();
            xw.Flush();

            // The writer has been flushed, so rewinding lets the reader return the whole document
            // as one string.
            ms.Position = 0;
            using (StreamReader sr = new StreamReader(ms))
            {
                string ret = sr.ReadToEnd();
                ms.Close();
                return ret;
            }
        }

        /// <summary>
        /// Rebuilds the primary-key dictionary from scratch, but leaves any other field unchanged
        /// when its element is missing, so loading into a reused object keeps earlier values for
        /// absent elements. A non-numeric Type or LockOption makes Convert.ToInt32 throw; an
        /// out-of-range number is cast to the enum unchecked.
        /// </summary>
        public void LoadSerialization(string xml)
        {
            this.m_PrimaryKeyValues = new Dictionary<string, string>();

            XmlDocument dom = new XmlDocument();
            // With no resolver, external DTDs and entities referenced by the XML are not fetched.
            dom.XmlResolver = null;
            dom.LoadXml(xml);

            XmlNode sourceMachine = dom.SelectSingleNode("SyncData/Type");
            if (sourceMachine != null)
            {
                this.m_SyncType = (SyncType)Convert.ToInt32(sourceMachine.InnerText);
            }

            XmlNode destMachine = dom.SelectSingleNode("SyncData/Destination");
            if (destMachine != null)
            {
                this.m_sDestinationMachine = destMachine.InnerText;
            }

            XmlNode sourceMachineID = dom.SelectSingleNode("SyncData/Source");
            if (sourceMachineID != null)
            {
                this.m_sSourceMachine = sourceMachineID.InnerText;
            }

            XmlNode table = dom.SelectSingleNode("SyncData/Table");
            if (table != null)
            {
                this.m_sTable = table.InnerText;
            }

            XmlNode field = dom.SelectSingleNode("SyncData/SingleField");
            if (field != null)
            {
                this.m_sField = field.InnerText;
            }

            XmlNode XfieldValue = dom.SelectSingleNode("SyncData/SingleFieldValue");
            if (XfieldValue != null)
            {
                this.m_sFieldValue = XfieldValue.InnerText;
            }
            XmlNode customSqlStatement = dom.SelectSingleNode("SyncData/CustomSqlStatement");
            if (customSqlStatement != null)
            {
                this.m_sCustomSqlStatement = customSqlStatement.InnerText;
            }

            XmlNode lockOption = dom.SelectSingleNode("SyncData/LockOption");
            if (lockOption != null)
            {
                this.m_LockOption = (LockOptions)Convert.ToInt32(lockOption.InnerText);
            }
            XmlNodeList PKValues = dom.SelectNodes("SyncData/PKValues/Field");
            XmlNode value;
            foreach (XmlNode key in PKValues)
            {
                // Takes the first Value sibling after this Field. A Field with no following Value
                // is skipped, and a repeated field name makes Add throw.
                value = key.SelectSingleNode("following-sibling::Value[1]");
                if (value != null)
                {
                    this.m_PrimaryKeyValues.Add(key.InnerText, value.InnerText);
                }
            }

            {
                XmlNode serializedRecords = dom.SelectSingleNode("SyncData/SerializedRecords");
                if (serializedRecords != null)
                {
                    this.m_sSerializedRecords = serializedRecords.InnerXml;
                }
            }

        }
    }
}
