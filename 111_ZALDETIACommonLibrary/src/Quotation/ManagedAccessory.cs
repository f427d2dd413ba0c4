/*
 * Holds one accessory-management entry on a quote: an ID, a code, a customer date, a manufacturer
 * date, a description and two flags. The entry moves through three formats. It can be an XML
 * string (GetSerialization and LoadSerialization), database rows (the static command strings,
 * FillQuoteDataRow writing into a DataRow and LoadQuoteDataRow reading a SqlDataReader), or a
 * versioned binary stream through the base class overrides and the static list helpers. In each
 * format the write side and the read side must use the same element names, columns or field order.
 * Equality and hashing look only at ID.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data;
using System.Data.SqlClient;
using System.Xml;
using System.Xml.XPath;
using WeltaRia.WebCommon;
using System.IO;
using TraceTool;
using System.Globalization;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public class ManagedAccessory : WELLERIABinarySerialization
    {
        public ManagedAccessory()
        {
        }
        /// <summary>
        /// Copies every value from oMaster into a new instance. oMaster must not be null.
        /// </summary>
        public ManagedAccessory(ManagedAccessory oMaster)
        {
            this.ID = oMaster.ID;
            this.Code = oMaster.Code;
            this.CustomerDate = oMaster.CustomerDate;
            this.ManufacturerDate = oMaster.ManufacturerDate;
            this.Description = oMaster.Description;
            this.m_bPackageSeparate = oMaster.PackageSeparate;
            this.m_bLockOutService = oMaster.LockOutServiceFlag;
        }

        /// <summary>
        /// Starts at -1 until a load or a caller sets it, and FillQuoteDataRow writes it to the row
        /// as-is.
        /// </summary>
        private int m_iAccessoryManagementID = -1;
        private string m_sCode = "";
        /// <summary>
        /// DateTime.MinValue stands for "no date": FillQuoteDataRow leaves the matching date column
        /// untouched while a date is still MinValue.
        /// </summary>
        private DateTime m_dtCustDate = DateTime.MinValue;
        private DateTime m_dtMfgDate = DateTime.MinValue;
        private string m_sDescription = "";
        private bool m_bPackageSeparate = false;
        private bool m_bLockOutService = false;

        public bool LockOutServiceFlag
        {
            get { return m_bLockOutService; }
            set { m_bLockOutService = value; }
        }

        public bool PackageSeparate
        {
            get { return m_bPackageSeparate; }
            set { m_bPackageSeparate = value; }
        }

        public int ID
        {
            get { return m_iAccessoryManagementID; }
            set { m_iAccessoryManagementID = value; }
        }
        public string Code
        {
            get { return m_sCode; }
            set { m_sCode = value; }
        }
        public DateTime CustomerDate
        {
            get { return m_dtCustDate; }
            set { m_dtCustDate = value; }
        }
        public DateTime ManufacturerDate
        {
            get { return m_dtMfgDate; }
            set { m_dtMfgDate = value; }
        }
        public string Description
        {
            get { return m_sDescription; }
            set { m_sDescription = value; }
        }

        #region Xml Serialization
        /// <summary>
        /// Writes each value as a "Value" attribute on its own child element under a
        /// QuotesAccessoryManagement root. Dates use yyyy-MM-dd with the invariant culture, so any
        /// time of day is dropped. Booleans use bool.ToString, which gives "True" or "False";
        /// LoadSerialization expects exactly these forms.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder sbBuff = new StringBuilder();
            XmlWriter xWriter = XmlWriter.Create(sbBuff, XmlSettingHelper.GetSettings());
            xWriter.WriteStartElement("QuotesAccessoryManagement");
            xWriter.WriteStartElement("ID");
            xWriter.WriteAttributeString("Value", this.ID.ToString());
            xWriter.WriteEndElement();
            xWriter.WriteStartElement("Code");
            xWriter.WriteAttributeString("Value", this.Code);
            xWriter.WriteEndElement();
            // LoadSerialization reads this element with an exact yyyy-MM-dd parse and falls back
            // to a CustDate element only when this one is absent.
            xWriter.WriteStartElement("CustDateNew");
            xWriter.WriteAttributeString("Value", this.CustomerDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture));
            xWriter.WriteEndElement();
            xWriter.WriteStartElement("MfgDateNew");
            xWriter.WriteAttributeString("Value", this.ManufacturerDate.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture));
            xWriter.WriteEndElement();
            xWriter.WriteStartElement("Description");
            xWriter.WriteAttributeString("Value", this.Description);
            xWriter.WriteEndElement();
            xWriter.WriteStartElement("PackageSeparate");
            xWriter.WriteAttributeString("Value", this.PackageSeparate.ToString());
            xWriter.WriteEndElement();
            xWriter.WriteStartElement("LockOutServiceFlag");
            xWriter.WriteAttributeString("Value", this.LockOutServiceFlag.ToString());
            xWriter.WriteEndElement();
            xWriter.WriteEndElement();
            // Flushes and closes the writer before reading the builder, so all of the written XML
            // is in the returned text.
            xWriter.Flush();
            xWriter.Close();
            return sbBuff.ToString();
        }

        /// <summary>
        /// Fills this instance from XML made by GetSerialization. An element that is absent leaves
        /// the current value unchanged. Malformed XML or a value that cannot be parsed throws
        /// (XmlException or FormatException). Otherwise the method returns true.
        /// </summary>
        public bool LoadSerialization(string Serialization)
        {
            IFormatProvider format = CultureInfo.InvariantCulture;
            XmlDocument xDoc = new XmlDocument();
            xDoc.LoadXml(Serialization);
            XmlNode xNode = xDoc.DocumentElement;

            XmlNode xAMNode = xNode.SelectSingleNode("ID");
            if (xAMNode != null)
            {
                string ValueString = GetAttrValue(xAMNode, 0);
                // The ID is only replaced when the attribute text is non-empty, so an empty value
                // keeps the existing ID.
                if (ValueString.Length > 0)
                {
                    this.ID = int.Parse(ValueString);
                }
            }
            xAMNode = xNode.SelectSingleNode("Code");
            if (xAMNode != null)
            {
                this.Code = GetAttrValue(xAMNode, 0);
            }
            xAMNode = xNode.SelectSingleNode("CustDateNew");
            if (xAMNode != null)
            {
                // ParseExact needs exactly the four-digit year, two-digit month and two-digit day
                // pattern that GetSerialization writes; any other shape throws FormatException.
                this.CustomerDate = DateTime.ParseExact(GetAttrValue(xAMNode, 0), "yyyy-MM-dd", format);
            }
            else
            {
                xAMNode = xNode.SelectSingleNode("CustDate");
                if (xAMNode != null)
                {
                    // The older element is parsed loosely with DateTime.Parse under the invariant
                    // culture, so it accepts any date text that culture understands.
                    this.CustomerDate = DateTime.Parse(GetAttrValue(xAMNode, 0), format);
                }
            }

            xAMNode = xNode.SelectSingleNode("MfgDateNew");
            if (xAMNode != null)
            {
                this.ManufacturerDate = DateTime.ParseExact(GetAttrValue(xAMNode, 0), "yyyy-MM-dd", format);
            }
            else
            {
                xAMNode = xNode.SelectSingleNode("MfgDate");
                if (xAMNode != null)
                {
                    this.ManufacturerDate = DateTime.Parse(GetAttrValue(xAMNode, 0), format);
                }
            }
            xAMNode = xNode.SelectSingleNode("Description");
            if (xAMNode != null)
            {
                this.Description = GetAttrValue(xAMNode, 0);
            }

            xAMNode = xNode.SelectSingleNode("PackageSeparate");
            if (xAMNode != null)
            {
                // bool.Parse accepts "True" or "False" in any letter case; any other text throws
                // FormatException.
                this.PackageSeparate = bool.Parse(GetAttrValue(xAMNode, 0));
            }

            xAMNode = xNode.SelectSingleNode("LockOutServiceFlag");
            if (xAMNode != null)
            {
                this.LockOutServiceFlag = bool.Parse(GetAttrValue(xAMNode, 0));
            }

            return true;
        }
        
        /// <summary>
        /// Count is an index: the method returns the value of the attribute at that position, or
        /// null when the node has no attributes. Every caller passes 0, so the first attribute is
        /// read whatever its name.
        /// </summary>
        private string GetAttrValue(XmlNode node, int Count)
        {
            XmlNamedNodeMap attrColl = node.Attributes;
            if (attrColl.Count > 0)
            {
                return attrColl.Item(Count).Value;
            }
            else
            {
                return null;
            }
        }
        #endregion

        #region SQL 

        public static string CommandString(bool ForSpecificQuote)
        {
            string sCommand = "";
            sCommand = "Select QuoteID, AccessoryManagementID, CustomerNeedDate, ManufacturerShipDate, PackageSeparate, LockOutServiceFlag ";
            sCommand += " from QuotesAccessoryManagement ";
            if (ForSpecificQuote == true)
            {
                sCommand += " where QuoteID = @QuoteID";
            }
            else
            {
                sCommand += " where 1=0 ";
            }
            return (sCommand);
        }

        public static string DeleteCommandString()
        {
            return ("Delete from QuotesAccessoryManagement where QuoteID = @QuoteID");
        }

        /// <summary>
        /// Same filtering as CommandString, with a left outer join to AccessoryManagement that adds
        /// Code and Description. A quote row whose AccessoryManagementID has no match still comes
        /// back, with those two columns null. LoadQuoteDataRow skips nulls, so such an entry keeps
        /// its default code and description.
        /// </summary>
        public static string LoadCommandString(bool ForSpecificQuote)
        {
            string sCommand = "";
            sCommand = "Select QuoteID, QuotesAccessoryManagement.AccessoryManagementID, AccessoryManagement.Description, CustomerNeedDate, ManufacturerShipDate, Code, PackageSeparate, LockOutServiceFlag ";
            sCommand += " from QuotesAccessoryManagement ";
            sCommand += " left outer join AccessoryManagement on AccessoryManagement.AccessoryManagementID = QuotesAccessoryManagement.AccessoryManagementID ";
            if (ForSpecificQuote == true)
            {
                sCommand += " where QuoteID = @QuoteID";
            }
            else
            {
                sCommand += " where 1=0 ";
            }
            return (sCommand);
        }

        /// <summary>
        /// Writes ID and both flags always. Each date is written only when it is later than
        /// MinValue, so an unset date leaves whatever the row already held, for example DBNull in a
        /// new row. Code and Description are not written, because they come from the joined
        /// AccessoryManagement table. The row's QuoteID is not set here.
        /// </summary>
        public void FillQuoteDataRow(ref DataRow QuoteDataRow)
        {
            QuoteDataRow["AccessoryManagementID"] = ID;
            if (CustomerDate > DateTime.MinValue)
            {
                QuoteDataRow["CustomerNeedDate"] = CustomerDate;
            }
            if (ManufacturerDate > DateTime.MinValue)
            {
                QuoteDataRow["ManufacturerShipDate"] = ManufacturerDate;
            }
            QuoteDataRow["PackageSeparate"] = PackageSeparate;
            QuoteDataRow["LockOutServiceFlag"] = LockOutServiceFlag;
        }

        /// <summary>
        /// Reads a row from a LoadCommandString query. A column is only applied when it is not
        /// DBNull, and each value is turned into text and then parsed back. For example, an
        /// AccessoryManagementID of 7 becomes "7" and then int.Parse gives 7.
        /// </summary>
        public void LoadQuoteDataRow(SqlDataReader myReader)
        {
            string sValue = "";
            //Load data from reader
            if (myReader["AccessoryManagementID"] != DBNull.Value)
            {
                this.ID = int.Parse(myReader["AccessoryManagementID"].ToString());
            }
            if (myReader["Code"] != DBNull.Value)
            {
                this.Code = myReader["Code"].ToString();
            }
            if (myReader["CustomerNeedDate"] != DBNull.Value)
            {
                // Blank date text after trimming leaves the date unchanged. DateTime.Parse here
                // uses the current culture, the same culture ToString used.
                sValue = myReader["CustomerNeedDate"].ToString().Trim();
                if (sValue.Length > 0)
                {
                    this.CustomerDate = DateTime.Parse(sValue);
                }
            }
            if (myReader["ManufacturerShipDate"] != DBNull.Value)
            {
                sValue = myReader["ManufacturerShipDate"].ToString().Trim();
                if (sValue.Length > 0)
                {
                    this.ManufacturerDate = DateTime.Parse(sValue);
                }
            }
            if (myReader["PackageSeparate"] != DBNull.Value)
            {
                this.PackageSeparate = bool.Parse(myReader["PackageSeparate"].ToString());
            }
            if (myReader["LockOutServiceFlag"] != DBNull.Value)
            {
                this.LockOutServiceFlag = bool.Parse(myReader["LockOutServiceFlag"].ToString());
            }

            if (myReader["Description"] != DBNull.Value)
            {
                this.Description = myReader["Description"].ToString();
            }
        }
        #endregion

        /// <summary>
        /// Returns Code for display, which is an empty string until a code is set.
        /// </summary>
        public override string ToString()
        {
            return (Code);
        }

        /// <summary>
        /// Equality is by ID only, and GetHashCode uses the ID hash, so equal objects hash alike
        /// in hashed collections.
        /// </summary>
        public override bool Equals(object obj)
        {
            // Matches on ID alone. Two entries with different codes but ID 5 are equal, and two
            // new instances that both still have ID -1 are also equal.
            if (!(obj is ManagedAccessory))
                return false;
            return ((ManagedAccessory)obj).ID == this.ID;
        }
        public override int GetHashCode()
        {
            return this.ID.GetHashCode();
        }

        #region BinarySerialization
        /// <summary>
        /// Written first in every binary stream. Each load rejects any other number with an
        /// exception.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        /// <summary>
        /// Writes the version, then the seven values in alphabetical order of their property names.
        /// LoadBinarySerialization reads them back in exactly this order, so adding or reordering a
        /// value means changing both methods and the version.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            //method version
            writer.WriteOptimized(m_iBinarySerializeVersion);

            //start binary serialization
            writer.Write(Code);
            writer.Write(CustomerDate);
            writer.Write(Description);
            writer.Write(ID);
            writer.Write(LockOutServiceFlag);
            writer.Write(ManufacturerDate);
            writer.Write(PackageSeparate);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // A version mismatch throws before any value is read, so the instance is not partly
            // loaded.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            Code = reader.ReadString();
            CustomerDate = reader.ReadDateTime();
            Description = reader.ReadString();
            ID = reader.ReadInt32();
            LockOutServiceFlag = reader.ReadBoolean();
            ManufacturerDate = reader.ReadDateTime();
            PackageSeparate = reader.ReadBoolean();

            // The reader is closed only for a standalone load. When a parent is reading several
            // objects from one stream, the parent owns the reader.
            if (!CalledFromParent)
                reader.Close();
        }

        /// <summary>
        /// Writes the version, the item count, then each item into the same writer. An empty list
        /// gives just the version and a zero count. A null item throws and ends serialization.
        /// </summary>
        public static byte[] GetBinarySerialization(List<ManagedAccessory> data)
        {
            SerializationWriter writer = new SerializationWriter();

            //method version
            writer.WriteOptimized((int)m_iBinarySerializeVersion);

            //start binary serialization
            writer.WriteOptimized(data.Count);
            foreach (ManagedAccessory obj in data)
            {
                if (obj != null)
                {
                    ((IWTSBinarySerialization)obj).GetBinarySerialization(writer);
                }
                else
                    throw new Exception("objects in this collection must inherit from IWTSBinarySerialization");
            }
            return SerializationWriter.ReturnData(writer, false);
        }

        /// <summary>
        /// Reads the version and count, then loads that many items from the shared reader one after
        /// another, and closes the reader once all items are read.
        /// </summary>
        public static List<ManagedAccessory> LoadBinarySerialization(byte[] data)
        {
            SerializationReader reader = new SerializationReader(data);
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            int iCount = reader.ReadOptimizedInt32();
            List<ManagedAccessory> returnList = new List<ManagedAccessory>(iCount);

            for (int i = 0; i < iCount; i++)
            {
                ManagedAccessory obj = new ManagedAccessory();
                obj.LoadBinarySerialization(reader);
                returnList.Add(obj);
            }
            reader.Close();
            return returnList;
        }
        #endregion
    }
}
