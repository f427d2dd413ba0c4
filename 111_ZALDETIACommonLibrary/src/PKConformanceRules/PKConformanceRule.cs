/*
 * Holds one conformance rule's definition and its latest run result, and moves it between four
 * forms: database rows, an XML document, a versioned binary stream and display text.
 * FillFromDataReader loads the definition columns, and FillResultInfoFromDataReader adds the run
 * results, so a row that carries both can feed both calls. WriteSerialization and
 * LoadSerialization mirror each other by element name. GetBinarySerialization and
 * LoadBinarySerialization mirror each other by field order, so a field added to one side of either
 * pair must also be added to the other. TestSessionID is set only from the reader, and neither
 * serialization writes it.
 */
using System;
using System.Data;
using System.Globalization;
using System.IO;
using System.Text;
using System.Xml;

namespace ZALDETIA.CommonLibrary.PKConformanceRules
{
    /// <summary>
    /// A data-conformance rule. It is persisted to the database and to XML, and to binary through
    /// WELLERIABinarySerialization.
    /// </summary>
    public class PKConformanceRule : WELLERIABinarySerialization
    {
        /// <summary>
        /// Stream Binary Version
        /// </summary>
        private const Int16 m_iBinarySerializeVersion = 1; //Version 1, Initial Version
        /// <summary>
        /// ID is null until the rule has a database identity. While it is null, the XML form leaves
        /// out the ID element and the binary form writes an empty string.
        /// </summary>
        public int? ID { get; set; }
        public string Name { get; set; }
        public string Description { get; set; }
        public string Assembly { get; set; }
        public string Class { get; set; }
        public RuleTypes Type { get; set; }
        public RecordStatuses Status { get; set; }
        public PKConformanceRuleParameterList Parameters { get; set; }
        public bool AvailableForPKTests { get; set; }
        public bool AvailableForUnitTests { get; set; }
        public bool AvailableForPKDatabase { get; set; }
        public string RunOutputMessage { get; set; }
        public RuleRunStatuses RunStatus { get; set; }
        public int FailedRecordCount { get; set; }
        public Guid WindowGroupID { get; set; }
        /// <summary>
        /// ResultID gets the same null handling as ID in both serializations.
        /// </summary>
        public long? ResultID { get; set; }
        public int? TestSessionID { get; set; }

        /// <summary>
        /// Constructor
        /// </summary>
        public PKConformanceRule()
        {
            // Strings start empty rather than null, and Parameters starts as an empty list, so the
            // description properties can enumerate it on a fresh instance.
            this.ID = null;
            this.Type = RuleTypes.NotSpecified;
            this.Status = RecordStatuses.Active;
            this.Name = String.Empty;
            this.Description = String.Empty;
            this.Class = String.Empty;
            this.Assembly = String.Empty;
            this.Parameters = new PKConformanceRuleParameterList();
            this.RunStatus = RuleRunStatuses.Waiting;
            this.RunOutputMessage = string.Empty;
            this.FailedRecordCount = 0;
            this.WindowGroupID = Guid.Empty;
            this.AvailableForPKTests = false;
            this.AvailableForUnitTests = false;
            this.AvailableForPKDatabase = false;
            this.ResultID = null;
        }

        public void FillFromDataReader(IDataReader reader)
        {
            // Name and ID have no DBNull check, so the row must hold values for both. Every other
            // column keeps the constructor default when it is NULL.
            this.ID = ((int?) reader["ID"]);
            this.Name = (string) reader["Name"];
            if (reader["RuleDescription"] != DBNull.Value)
                this.Description = (string) reader["RuleDescription"];
            if (reader["AssemblyName"] != DBNull.Value)
                this.Assembly = (string) reader["AssemblyName"];
            if (reader["ClassName"] != DBNull.Value)
                this.Class = (string) reader["ClassName"];
            // Status and type go through Convert.ToInt32, so any numeric column type is accepted
            // before the cast to the enum.
            if (reader["RuleStatus"] != DBNull.Value)
                this.Status = (RecordStatuses) Convert.ToInt32(reader["RuleStatus"]);
            if (reader["RuleType"] != DBNull.Value)
                this.Type = (RuleTypes) Convert.ToInt32(reader["RuleType"]);
            if (reader["AvailableForPKTests"] != DBNull.Value)
                this.AvailableForPKTests = (bool) reader["AvailableForPKTests"];
            if (reader["AvailableForUnitTests"] != DBNull.Value)
                this.AvailableForUnitTests = (bool) reader["AvailableForUnitTests"];
            if (reader["AvailableForPKDatabase"] != DBNull.Value)
                this.AvailableForPKDatabase = (bool) reader["AvailableForPKDatabase"];
            // The test-session column is optional. ColumnExists is checked first because indexing
            // a reader by a name it lacks throws, and this lets queries without that column still
            // use this method.
            if (ColumnExists(reader,"PKConformanceRuleTestSessionID") && reader["PKConformanceRuleTestSessionID"] != DBNull.Value)
                this.TestSessionID = (int)reader["PKConformanceRuleTestSessionID"];

        }

        public bool ColumnExists(IDataReader reader, string columnName)
        {
            // Scans the reader's column names in order using an ordinal, case-sensitive match. A
            // reader with no fields returns false.
            for (int i = 0; i < reader.FieldCount; i++)
            {
                if (reader.GetName(i) == columnName)
                    return true;
            }
            return false;
        }

        public void FillResultInfoFromDataReader(IDataReader reader)
        {
            // RunStatus has no DBNull check, so the row must hold it. A NULL FailedRecordCount or
            // OutputMessage leaves the current value, which is 0 or empty from the constructor.
            this.RunStatus = (RuleRunStatuses) Convert.ToInt32(reader["RunStatus"]);
            if (reader["FailedRecordCount"] != DBNull.Value)
                this.FailedRecordCount = (int) reader["FailedRecordCount"];
            if (reader["OutputMessage"] != DBNull.Value)
                this.RunOutputMessage = (string) reader["OutputMessage"];
        }

        public override string ToString()
        {
            return this.Name;
        }

        /// <summary>
        /// Get the Parameter description to display on the single line output
        /// </summary>
        public string ParameterDescriptionSingleLine
        {
            get
            {
                StringBuilder sbDescription = new StringBuilder();
                // For parameters A=1 and B=2 this yields "A: 1, B: 2", and an empty list yields an
                // empty string. The length test puts the separator only between entries.
                foreach (PKConformanceRuleParameter parameter in this.Parameters)
                {
                    if (sbDescription.Length > 0)
                        sbDescription.Append(", ");
                    sbDescription.Append(parameter.Name + ": " + parameter.Value);
                }
                return sbDescription.ToString();
            }
        }

        /// <summary>
        /// Get the parameter description to display on a multi-line output
        /// </summary>
        public string ParameterDescriptionMultiLine
        {
            get
            {
                StringBuilder sbDescription = new StringBuilder();
                foreach (PKConformanceRuleParameter parameter in this.Parameters)
                {
                    // Works like the single-line form but puts a line break between entries, with
                    // none after the last.
                    if (sbDescription.Length > 0)
                        sbDescription.AppendLine();
                    sbDescription.Append(parameter.Name + ": " + parameter.Value);
                }
                return sbDescription.ToString();
            }
        }

        #region Serialization

        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            var settings = XmlSettingHelper.GetSettings();
            // Disposing the writer at the end of the using block flushes its buffered output into
            // sb, which is why the string is read only after the block.
            using (XmlWriter writer = XmlWriter.Create(sb, settings))
            {
                WriteSerialization(writer);
            }
            return sb.ToString();
        }

        public void WriteSerialization(XmlWriter writer)
        {
            // Invariant culture keeps numbers and booleans in one text form on any machine,
            // matching the invariant parsing in LoadSerialization.
            IFormatProvider culture = CultureInfo.InvariantCulture;

            writer.WriteStartElement("PKConformanceRule");
            if (this.ID != null)
                writer.WriteElementString("ID", ((int) this.ID).ToString(culture));
            writer.WriteElementString("Name", this.Name);
            writer.WriteElementString("Description", this.Description);
            writer.WriteElementString("Assembly", this.Assembly);
            writer.WriteElementString("Class", this.Class);
            // Enums are stored as integers, which LoadSerialization reads back. The DisplayString
            // elements carry the enum names for anyone reading the XML and are never loaded.
            writer.WriteElementString("Status", Convert.ToInt32(this.Status).ToString());
            writer.WriteElementString("StatusDisplayString", this.Status.ToString());
            writer.WriteElementString("Type", Convert.ToInt32(this.Type).ToString());
            writer.WriteElementString("TypeDisplayString", this.Type.ToString());
            writer.WriteElementString("AvailableForPKDatabase", this.AvailableForPKDatabase.ToString(culture));
            writer.WriteElementString("AvailableForPKTests", this.AvailableForPKTests.ToString(culture));
            writer.WriteElementString("AvailableForUnitTests", this.AvailableForUnitTests.ToString(culture));
            writer.WriteElementString("RunStatus", Convert.ToInt32(this.RunStatus).ToString());
            writer.WriteElementString("RunStatusDisplayString", this.RunStatus.ToString());
            writer.WriteElementString("RunOutputMessage", this.RunOutputMessage);
            writer.WriteElementString("FailedRecordCount", this.FailedRecordCount.ToString(culture));
            writer.WriteElementString("WindowGroupID", this.WindowGroupID.ToString());
            // The parameter list produces its own XML, which is inserted here unescaped inside
            // this element.
            writer.WriteRaw(this.Parameters.GetSerialization());
            if (ResultID != null)
                writer.WriteElementString("ResultID", ((long) this.ResultID).ToString(culture));
            writer.WriteEndElement();
        }

        /// <summary>
        /// The string must be one well-formed XML document whose root is the rule element, or
        /// LoadXml throws.
        /// </summary>
        public void LoadSerialization(string serialization)
        {
            XmlDocument doc = new XmlDocument();
            doc.LoadXml(serialization);
            LoadSerialization(doc.DocumentElement);
        }

        public void LoadSerialization(XmlNode rootNode)
        {
            IFormatProvider culture = CultureInfo.InvariantCulture;

            // Every element is optional. A missing one leaves the property as it was, so loading
            // into a fresh instance keeps the constructor defaults.
            XmlNode node = rootNode.SelectSingleNode("ID");
            if (node != null)
                this.ID = Convert.ToInt32(node.InnerText, culture);
            node = rootNode.SelectSingleNode("Name");
            if (node != null)
                this.Name = node.InnerText;
            node = rootNode.SelectSingleNode("Description");
            if (node != null)
                this.Description = node.InnerText;
            node = rootNode.SelectSingleNode("Assembly");
            if (node != null)
                this.Assembly = node.InnerText;
            node = rootNode.SelectSingleNode("Class");
            if (node != null)
                this.Class = node.InnerText;
            node = rootNode.SelectSingleNode("Status");
            if (node != null)
                this.Status = (RecordStatuses) Convert.ToInt32(node.InnerText);
            node = rootNode.SelectSingleNode("Type");
            if (node != null)
                this.Type = (RuleTypes) Convert.ToInt32(node.InnerText);
            node = rootNode.SelectSingleNode("AvailableForPKDatabase");
            // Booleans were written as True or False, which Convert.ToBoolean parses regardless of
            // case.
            if (node != null)
                this.AvailableForPKDatabase = Convert.ToBoolean(node.InnerText);
            node = rootNode.SelectSingleNode("AvailableForPKTests");
            if (node != null)
                this.AvailableForPKTests = Convert.ToBoolean(node.InnerText);
            node = rootNode.SelectSingleNode("AvailableForUnitTests");
            if (node != null)
                this.AvailableForUnitTests = Convert.ToBoolean(node.InnerText);
            node = rootNode.SelectSingleNode("RunStatus");
            if (node != null)
                this.RunStatus = (RuleRunStatuses) Convert.ToInt32(node.InnerText);
            node = rootNode.SelectSingleNode("RunOutputMessage");
            if (node != null)
                this.RunOutputMessage = node.InnerText;
            node = rootNode.SelectSingleNode("FailedRecordCount");
            if (node != null)
                this.FailedRecordCount = Convert.ToInt32(node.InnerText, culture);
            node = rootNode.SelectSingleNode("WindowGroupID");
            // The Guid constructor parses the text form that Guid.ToString wrote.
            if (node != null)
                this.WindowGroupID = new Guid(node.InnerText);
            node = rootNode.SelectSingleNode("ResultID");
            if (node != null)
                this.ResultID = Convert.ToInt64(node.InnerText, culture);
            node = rootNode.SelectSingleNode("PKConformanceRuleParameterList");
            if (node != null)
            {
                XmlNodeList nodeListParameters = node.SelectNodes("PKConformanceRuleParameter");
                // Parsed parameters are appended to the existing Parameters rather than replacing
                // them, so loading into a rule that already has parameters keeps the old ones as
                // well.
                foreach (XmlNode nodeParameter in nodeListParameters)
                {
                    PKConformanceRuleParameter parameter = new PKConformanceRuleParameter();
                    parameter.LoadSerialization(nodeParameter);
                    this.Parameters.Add(parameter);
                }
            }
        }

        #endregion

        /// <summary>
        /// The version number goes first, and LoadBinarySerialization checks it before anything
        /// else. Everything after it is positional, so this write order must match the read order
        /// exactly.
        /// </summary>
        protected override byte[] GetBinarySerialization(ParadigmPlus.WebCommon.SerializationWriter writer, bool CalledFromParent)
        {

            //Write out the Stream Binary Version First
            writer.WriteOptimized(m_iBinarySerializeVersion);
            // Nullable IDs are written as strings. Null becomes an empty string and 42 becomes
            // "42", which lets the reader tell a missing ID from a number.
            writer.Write(Convert.ToString(this.ID));
            writer.Write(Name);
            writer.Write(Description);
            writer.Write(Assembly);
            writer.Write(Class);
            writer.WriteOptimized(Convert.ToInt32(Status));
            writer.WriteOptimized(Convert.ToInt32(Type));
            writer.Write(this.AvailableForPKDatabase);
            writer.Write(this.AvailableForPKTests);
            writer.Write(this.AvailableForUnitTests);
            writer.WriteOptimized(Convert.ToInt32(this.RunStatus));
            writer.Write(RunOutputMessage);
            writer.WriteOptimized(FailedRecordCount);
            writer.WriteOptimized(WindowGroupID);
            // The parameter list writes its own fields into the same stream at this point, between
            // WindowGroupID and ResultID.
            Parameters.GetBinarySerialization(writer);
            writer.Write(Convert.ToString(ResultID));

            return ParadigmPlus.WebCommon.SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(ParadigmPlus.WebCommon.SerializationReader reader, bool CalledFromParent)
        {

            //First Read the version
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(ParadigmPlus.WebCommon.SerializationReader.GetVersionMismatchMessage());

            // An empty string means no ID was stored, so ID keeps its current value; "42" becomes
            // 42.
            string strID = reader.ReadString();
            if (!string.IsNullOrEmpty(strID))
                this.ID = Convert.ToInt32(strID);
            Name = reader.ReadString();
            Description = reader.ReadString();
            Assembly = reader.ReadString();
            Class = reader.ReadString();
            Status = (RecordStatuses)reader.ReadOptimizedInt32();
            Type = (RuleTypes) reader.ReadOptimizedInt32();
            this.AvailableForPKDatabase = reader.ReadBoolean();
            this.AvailableForPKTests = reader.ReadBoolean();
            this.AvailableForUnitTests = reader.ReadBoolean();
            this.RunStatus = (RuleRunStatuses) reader.ReadOptimizedInt32();
            this.RunOutputMessage = reader.ReadString();
            this.FailedRecordCount = reader.ReadOptimizedInt32();
            this.WindowGroupID = reader.ReadOptimizedGuid();
            // Reads the parameters from the position they were written at. The list's reader must
            // consume exactly what its writer produced, or every later field is misread.
            this.Parameters.LoadBinarySerialization(reader);
            string strResultID = reader.ReadString();
            if (!string.IsNullOrEmpty(strResultID))
                this.ResultID = Convert.ToInt64(strResultID);

            // A nested load leaves the reader open so the parent can keep reading, and only the
            // outermost call closes it.
            if (!CalledFromParent)
                reader.Close();
        }

        /// <summary>
        /// Clone
        /// </summary>
        public PKConformanceRule Clone()
        {
            // MemberwiseClone makes a shallow copy. The copy shares the same Parameters list
            // object, so adding or removing parameters on either rule shows up in both.
            return (PKConformanceRule) this.MemberwiseClone();
        }
    }
}
