// ShippingBranch: a branch that orders ship from (121 reads them from the ShippingBranch table); QuoteSaveContainer
// (ClientInformationPassedToConfigurator for DiscountInfo) writes and reads it inside its own XML and binary forms.
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.Xml;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class ShippingBranch : WELLERIABinarySerialization
    {
        /// <summary>
        /// Written first by GetBinarySerialization; LoadBinarySerialization throws on any other
        /// value, so raise it whenever the fields written there change.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        public ShippingBranch() { }

        /// <summary>
        /// From a row of the ShippingBranch table (the local data access reads them so); NULL columns stay unset.
        /// </summary>
        public ShippingBranch(DataRow row)
        {
            // The ShippingBranchID column must hold a Guid: the direct cast throws on DBNull,
            // while the string columns below read NULL as null through as.
            ShippingBranchID = (Guid)row["ShippingBranchID"];
            Name = row["Name"] as string;
            Address1 = row["Address1"] as string;
            Address2 = row["Address2"] as string;
            City = row["City"] as string;
            State = row["State"] as string;
            Zip = row["Zip"] as string;
            Email = row["Email"] as string;
            Fax = row["Fax"] as string;
            Phone = row["Phone"] as string;
            // For a NULL CountryID, IsActive or ParentBranchID the property keeps its default of
            // 0, false or Guid.Empty; Default and ProductGroups are never set from the row.
            if (row["CountryID"] != DBNull.Value)
                CountryID = Convert.ToInt32(row["CountryID"]);
            if (row["IsActive"] != DBNull.Value)
                IsActive = Convert.ToBoolean(row["IsActive"]);
            if (row["ParentBranchID"] != DBNull.Value)
                ParentBranchID = (Guid)row["ParentBranchID"];
        }

        public Guid ShippingBranchID { get; set; }
        public string Name { get; set; }
        public string Address1 { get; set; }
        public string Address2 { get; set; }
        public string City { get; set; }
        public string State { get; set; }
        public string Zip { get; set; }
        public int CountryID { get; set; }
        public string Email { get; set; }
        public string Fax { get; set; }
        public string Phone { get; set; }
        public bool IsActive { get; set; }
        /// <summary>The branch a new ship address starts with.</summary>
        public bool Default { get; set; }
        public Guid ParentBranchID { get; set; }
        /// <summary>The names of the product groups that ship from the branch (ProductGroupsToShippingBranches).</summary>
        public List<string> ProductGroups { get; set; } = new List<string>();

        /// <summary>
        /// Writes a ShippingBranch element with only ShippingBranchID and Name, so address,
        /// contact, country, status, parent and product groups do not survive an XML round trip
        /// through LoadSerialization.
        /// </summary>
        public string GetSerialization()
        {
            var sb = new System.Text.StringBuilder();
            XmlWriter writer = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("ShippingBranch");
            writer.WriteElementString("ShippingBranchID", ShippingBranchID.ToString());
            // A null Name is written as an empty element and so reads back as an empty string.
            writer.WriteElementString("Name", Name ?? string.Empty);
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return sb.ToString();
        }

        /// <summary>
        /// Reads the two elements GetSerialization writes; a missing element leaves its property
        /// unchanged, and text that is not a Guid makes the Guid constructor throw.
        /// </summary>
        public void LoadSerialization(XmlNode node)
        {
            XmlNode child;
            child = node.SelectSingleNode("ShippingBranchID");
            if (child != null) ShippingBranchID = new Guid(child.InnerText);
            child = node.SelectSingleNode("Name");
            if (child != null) Name = child.InnerText;
        }

        /// <summary>
        /// The order here (version, ID, Name) must match LoadBinarySerialization read for read.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(ShippingBranchID);
            writer.WriteOptimized(Name);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            ShippingBranchID = reader.ReadGuid();
            Name = reader.ReadOptimizedString();
            // Only a top-level load closes the reader; when called from a parent, the reader is
            // left open for the parent's further reads.
            if (!CalledFromParent) reader.Close();
        }
    }
}
