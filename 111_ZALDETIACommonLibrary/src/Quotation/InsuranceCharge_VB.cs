/*
 * Models insurance charges on a quotation. A list type clones, recalculates, totals and serializes
 * a set of charges. The charge type extends Charge with an invoice link, an insurance type, an
 * applied flag and a PricingOptions object holding exclusion flags and excluded line item ids.
 * Prices are recomputed from an insurance total through UpdateInsuranceCharges and stored as
 * negative customer amounts. Each type round-trips through XML and a versioned binary form, and
 * charges also through a DataRow/DbDataReader pair. PricingOptions is nested in all of these
 * forms, but XML and DataRow write it only when it has exclusions, while binary always writes it.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Collections.Generic;
using System.Globalization;
using System.Text;
using System.Xml;
using System.ComponentModel;
using System.Runtime.Serialization.Json;
using Microsoft.VisualBasic;
using TraceTool;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
    /// <summary>
    /// Typed list of insurance charges. The base class handles binary serialization, using the
    /// version and child type supplied by the two overrides at the bottom.
    /// </summary>
    public class InsuranceChargeList : WELLERIABinarySerializationList<InsuranceCharge>
    {
        /// <summary>
        /// Version number the base class reads through BinarySerializeVersion.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;

        public InsuranceChargeList()
        {
        }

        /// <summary>
        /// Copies the list and keeps every charge's IDs.
        /// </summary>
        public InsuranceChargeList Clone()
        {
            return Clone(false);
        }

        /// <summary>
        /// Builds a new list from the result of each charge's Clone call, cast back to
        /// InsuranceCharge. The ResetIDs flag is passed through, so one flag controls every
        /// element.
        /// </summary>
        public InsuranceChargeList Clone(bool ResetIDs)
        {
            InsuranceChargeList list = new InsuranceChargeList();
            foreach (InsuranceCharge charge in this)
            {
                list.Add((InsuranceCharge)charge.Clone(ResetIDs));
            }
            return list;
        }

        /// <summary>
        /// True when GetPercentageBasedCharge finds a charge; this depends on that method returning
        /// null when there is no match.
        /// </summary>
        public bool HasPercentageBasedCharge()
        {
            return GetPercentageBasedCharge() != null;
        }

        /// <summary>
        /// Returns the first charge whose PriceType is pct. Later percentage charges in the list
        /// are not returned.
        /// </summary>
        public InsuranceCharge GetPercentageBasedCharge()
        {
            return Find(oCharge => oCharge.PriceType == ChargePriceType.pct);
        }

        /// <summary>
        /// The non-short-circuit |= makes every charge recalculate, even after one has already
        /// reported a change. The result is true if at least one charge changed, and false for an
        /// empty list.
        /// </summary>
        public bool UpdateInsuranceCharges(double InsuranceTotal)
        {
            bool changed = false;
            foreach (InsuranceCharge charge in this)
            {
                changed |= charge.UpdateInsuranceCharge(InsuranceTotal);
            }
            return changed;
        }

        /// <summary>
        /// Sums TotalCustomerPrice over all charges. UpdateInsuranceCharge stores negated prices,
        /// so after an update the sum is zero or negative: for example, -25 and -61.73 give -86.73.
        /// An empty list gives 0.
        /// </summary>
        public double CustomerInsuranceTotal()
        {
            double total = 0d;
            foreach (InsuranceCharge charge in this)
            {
                total += charge.TotalCustomerPrice;
            }
            return total;
        }

        public string GetSerialization()
        {
            return GetSerialization(false);
        }

        /// <summary>
        /// Wraps each charge's XML under one InsuranceChargeList element. WriteRaw inserts the
        /// charge strings unescaped, so each must already be a well-formed element. ForReporting
        /// chooses between the culture-formatted reporting shape and the invariant full shape.
        /// </summary>
        public string GetSerialization(bool ForReporting)
        {
            StringBuilder builder = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(builder, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("InsuranceChargeList");
            foreach (InsuranceCharge charge in this)
            {
                writer.WriteRaw(charge.GetSerialization(ForReporting));
            }
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return builder.ToString();
        }

        /// <summary>
        /// Appends to whatever the list already holds and does not clear it first. Every child node
        /// of the root element becomes one new charge, filled by InsuranceCharge.LoadSerialization.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            XmlDocument document = new XmlDocument();
            document.LoadXml(sXML);
            foreach (XmlNode node in document.DocumentElement.ChildNodes)
            {
                InsuranceCharge charge = new InsuranceCharge();
                charge.LoadSerialization(node);
                Add(charge);
            }
        }

        protected override short BinarySerializeVersion
        {
            get { return m_iBinarySerializeVersion; }
        }

        protected override Type ChildObjectType
        {
            get { return typeof(InsuranceCharge); }
        }
    }

    /// <summary>
    /// A charge whose price comes from an insurance total. It carries an invoice link and
    /// PricingOptions exclusions on top of the Charge base.
    /// </summary>
    public class InsuranceCharge : Charge
    {

	/// <summary>
	/// Creates PricingOptions here so the serialization, copy and data methods can call it without
	/// a null check. Quantity starts at 1.
	/// </summary>
	public InsuranceCharge()
	{
		PricingOptions = new PricingOptions();
		Quantity = 1;
	}

        public Guid InvoiceID { get; set; }

        public InsuranceChargeType InsuranceType { get; set; }

        public bool AppliedToInvoice { get; set; }

        public PricingOptions PricingOptions { get; set; }

        /// <summary>
        /// Base fields are copied onto a new InsuranceCharge. InvoiceID is kept only when IDs are
        /// not reset, so a reset copy is detached from its invoice. PricingOptions is cloned, so
        /// the copy's exclusion list can change independently.
        /// </summary>
        protected override Charge CopyTo(Charge TargetCharge, bool ResetID)
        {
            InsuranceCharge charge = (InsuranceCharge)base.CopyTo(new InsuranceCharge(), ResetID);
            if (!ResetID)
            {
                charge.InvoiceID = InvoiceID;
            }
            charge.InsuranceType = InsuranceType;
            charge.AppliedToInvoice = AppliedToInvoice;
            charge.PricingOptions = this.PricingOptions.Clone();
            return charge;
        }

        /// <summary>
        /// Percentage charges multiply ListPrice by the total and round to cents. Fixed charges use
        /// ListPrice as is. Example: ListPrice 0.05 with total 1234.56 gives 61.728, which rounds
        /// to 61.73 and is stored as -61.73. Math.Round rounds midpoints to even, so 0.125 becomes
        /// 0.12.
        /// </summary>
        public bool UpdateInsuranceCharge(double InsuranceTotal)
        {
            bool changed = false;
            double price;
            if (PriceType == ChargePriceType.pct)
            {
                price = Math.Round(ListPrice * InsuranceTotal, 2);
            }
            else
            {
                price = ListPrice;
            }
            // The amount is always stored with its sign flipped, so a positive ListPrice becomes a
            // negative customer price.
            price *= -1d;
            // Exact double comparison. The three customer price fields are written only on a real
            // difference, which is what makes the return value useful for change detection.
            if (TotalCustomerPrice != price)
            {
                CustomerPrice = price;
                CustomerExtendedPrice = price;
                TotalCustomerPrice = price;
                changed = true;
            }
            return changed;
        }

        /// <summary>
        /// The full form always uses the invariant culture, so numbers read back the same on any
        /// machine.
        /// </summary>
        public string GetSerialization(bool ForReporting)
        {
            if (ForReporting)
            {
                return GetSerializationForReporting();
            }
            return GetSerialization(CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Reporting shape: name, description, price type and formatted prices only, written with
        /// the current culture. Example: "C" could render 25 as $25.00, and "P" renders 0.05 as a
        /// percent of 5 (the spacing depends on the culture).
        /// </summary>
        public string GetSerializationForReporting()
        {
            StringBuilder builder = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(builder, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("InsuranceCharge");
            writer.WriteStartElement("ChargeName");
            writer.WriteString(ChargeName);
            writer.WriteEndElement();
            writer.WriteStartElement("Description");
            writer.WriteString(Description);
            writer.WriteEndElement();
            writer.WriteStartElement("PriceType");
            writer.WriteString(PriceType.ToString());
            writer.WriteEndElement();
            writer.WriteStartElement("Price");
            // The default PriceType is shown as currency, and any other value is shown as a
            // percent.
            if (PriceType == default(ChargePriceType))
            {
                writer.WriteString(ListPrice.ToString("C"));
            }
            else
            {
                writer.WriteString(ListPrice.ToString("P"));
            }
            writer.WriteEndElement();
            writer.WriteStartElement("TotalCustomerPrice");
            writer.WriteString(TotalCustomerPrice.ToString("C"));
            writer.WriteEndElement();
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return builder.ToString();
        }

        /// <summary>
        /// Writes the base fields followed by the insurance-specific fields inside one
        /// InsuranceCharge element. LoadSerialization reads them back in the same
        /// base-then-extended split.
        /// </summary>
        public override string GetSerialization(IFormatProvider oFormat)
        {
            StringBuilder builder = new StringBuilder();
            XmlWriter writer = XmlWriter.Create(builder, XmlSettingHelper.GetSettings());
            writer.WriteStartElement("InsuranceCharge");
            GetBaseSerialization(writer, oFormat);
            GetExtendedSerialization(writer, oFormat);
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return builder.ToString();
        }

        /// <summary>
        /// Skips default values: an empty Guid, the default type, false and no exclusions. The
        /// loader leaves properties untouched when an element is absent, so those defaults survive
        /// only on a freshly constructed object.
        /// </summary>
        private void GetExtendedSerialization(XmlWriter Writer, IFormatProvider oFormat)
        {
            if (InvoiceID != Guid.Empty)
            {
                Writer.WriteStartElement("InvoiceID");
                Writer.WriteString(InvoiceID.ToString());
                Writer.WriteEndElement();
            }
            if (InsuranceType != default(InsuranceChargeType))
            {
                Writer.WriteStartElement("InsuranceType");
                // The enum is written as its integer value, which LoadExtendedSerialization
                // converts back with Convert.ToInt32.
                Writer.WriteString(Convert.ToInt32(InsuranceType).ToString());
                Writer.WriteEndElement();
            }
            if (AppliedToInvoice)
            {
                Writer.WriteStartElement("AppliedToInvoice");
                Writer.WriteString(AppliedToInvoice.ToString());
                Writer.WriteEndElement();
            }
            if (this.PricingOptions.HasExclusions())
            {
                // PricingOptions XML is nested raw inside this charge's element.
                // PricingOptions.LoadSerialization later finds it as a PricingOptions child of the
                // charge node.
                Writer.WriteRaw(this.PricingOptions.GetSerialization());
            }
        }

        /// <summary>
        /// Base fields load first, then the extended ones, mirroring the write order.
        /// </summary>
        public override void LoadSerialization(XmlNode node)
        {
            base.LoadSerialization(node);
            LoadExtendedSerialization(node);
        }

        /// <summary>
        /// Each element is optional. A malformed InvoiceID text makes the Guid constructor throw.
        /// Convert.ToBoolean accepts the "True" text written by bool.ToString.
        /// </summary>
        private void LoadExtendedSerialization(XmlNode RootNode)
        {
            XmlNode node = RootNode.SelectSingleNode("InvoiceID");
            if (node != null)
            {
                InvoiceID = new Guid(node.InnerText);
            }
            node = RootNode.SelectSingleNode("InsuranceType");
            if (node != null)
            {
                InsuranceType = (InsuranceChargeType)Convert.ToInt32(node.InnerText);
            }
            node = RootNode.SelectSingleNode("AppliedToInvoice");
            if (node != null)
            {
                AppliedToInvoice = Convert.ToBoolean(node.InnerText);
            }
            // Passes the charge node itself. PricingOptions looks for a PricingOptions child and
            // falls back to this node if none is found.
            this.PricingOptions.LoadSerialization(RootNode);
        }

        /// <summary>
        /// The literal version 1 is written first and must match the check in
        /// LoadBinarySerialization. The base-then-extended order must mirror the loading side.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized((short)1);
            GetBaseBinarySerialization(writer);
            GetExtendedBinarySerialization(writer);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        private void GetExtendedBinarySerialization(SerializationWriter writer)
        {
            // Field order here is Guid, int, bool, then PricingOptions.
            // LoadExtendedBinarySerialization reads in exactly this order, so any change must be
            // made on both sides.
            writer.Write(InvoiceID);
            writer.WriteOptimized((int)InsuranceType);
            ((System.IO.BinaryWriter)writer).Write(AppliedToInvoice);
            this.PricingOptions.GetBinarySerialization(writer);
        }

        /// <summary>
        /// Checks the version before reading any field and throws on a mismatch. The reader is
        /// closed only for a top-level call; when a parent drives it, the parent keeps reading from
        /// it.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != 1)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            LoadBaseBinarySerialization(reader);
            LoadExtendedBinarySerialization(reader);
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }

        /// <summary>
        /// Reads exactly what GetExtendedBinarySerialization wrote, in the same order.
        /// </summary>
        private void LoadExtendedBinarySerialization(SerializationReader reader)
        {
            InvoiceID = reader.ReadGuid();
            InsuranceType = (InsuranceChargeType)reader.ReadOptimizedInt32();
            AppliedToInvoice = ((System.IO.BinaryReader)reader).ReadBoolean();
            this.PricingOptions.LoadBinarySerialization(reader);
        }

        /// <summary>
        /// Copies the charge into a row that must have every column named here. Zero IDs and
        /// prices, empty strings, DateTime.MinValue, an empty Guid and options without exclusions
        /// all become DBNull. PriceType and UserContext are always written.
        /// </summary>
        public void FillData(DataRow RowToUpdate)
        {
            if (ChargeID > 0)
                RowToUpdate["ChargeID"] = ChargeID;
            else
                RowToUpdate["ChargeID"] = DBNull.Value;

            if (InsuranceType != default(InsuranceChargeType))
                RowToUpdate["InsuranceType"] = Convert.ToInt32(InsuranceType);
            else
                RowToUpdate["InsuranceType"] = DBNull.Value;

            RowToUpdate["PriceType"] = Convert.ToInt32(PriceType);

            if (!string.IsNullOrEmpty(Description))
                RowToUpdate["Description"] = Description;
            else
                RowToUpdate["Description"] = DBNull.Value;

            if (!string.IsNullOrEmpty(ChargeName))
                RowToUpdate["Name"] = ChargeName;
            else
                RowToUpdate["Name"] = DBNull.Value;

            if (CreateDate != DateTime.MinValue)
                RowToUpdate["CreateDate"] = CreateDate;
            else
                RowToUpdate["CreateDate"] = DBNull.Value;

            if (LastEditDate != DateTime.MinValue)
                RowToUpdate["LastEditDate"] = LastEditDate;
            else
                RowToUpdate["LastEditDate"] = DBNull.Value;

            // A zero total is stored as null. LoadData skips null columns, so a fresh object reads
            // this back as 0.
            if (TotalCustomerPrice != 0d)
                RowToUpdate["TotalCustomerPrice"] = TotalCustomerPrice;
            else
                RowToUpdate["TotalCustomerPrice"] = DBNull.Value;

            if (ListPrice != 0d)
                RowToUpdate["Price"] = ListPrice;
            else
                RowToUpdate["Price"] = DBNull.Value;

            RowToUpdate["UserContext"] = Convert.ToInt32(UserContext);

            if (InvoiceID != Guid.Empty)
                RowToUpdate["InvoiceID"] = InvoiceID;
            else
                RowToUpdate["InvoiceID"] = DBNull.Value;

            // Pricing options are stored as their XML string, which LoadData parses back with
            // PricingOptions.LoadSerialization(string).
            if (this.PricingOptions.HasExclusions())
                RowToUpdate["PricingOptions"] = this.PricingOptions.GetSerialization();
            else
                RowToUpdate["PricingOptions"] = DBNull.Value;
        }

        /// <summary>
        /// Mirror of FillData. Null columns leave the matching property unchanged, so loading into
        /// a fresh charge keeps constructor defaults.
        /// </summary>
        public void LoadData(DbDataReader DbReader)
        {
            if (DbReader["ChargeID"] != DBNull.Value)
                ChargeID = Convert.ToInt32(DbReader["ChargeID"]);
            if (DbReader["InsuranceType"] != DBNull.Value)
                InsuranceType = (InsuranceChargeType)Convert.ToInt32(DbReader["InsuranceType"]);
            if (DbReader["PriceType"] != DBNull.Value)
                PriceType = (ChargePriceType)Convert.ToInt32(DbReader["PriceType"]);
            if (DbReader["Description"] != DBNull.Value)
                Description = Convert.ToString(DbReader["Description"]);
            if (DbReader["Name"] != DBNull.Value)
                ChargeName = Convert.ToString(DbReader["Name"]);
            if (DbReader["CreateDate"] != DBNull.Value)
                CreateDate = Convert.ToDateTime(DbReader["CreateDate"]);
            if (DbReader["LastEditDate"] != DBNull.Value)
                LastEditDate = Convert.ToDateTime(DbReader["LastEditDate"]);
            // One stored total fills all three customer price fields, the same way
            // UpdateInsuranceCharge sets them.
            if (DbReader["TotalCustomerPrice"] != DBNull.Value)
            {
                double total = Convert.ToDouble(DbReader["TotalCustomerPrice"]);
                CustomerPrice = total;
                CustomerExtendedPrice = total;
                TotalCustomerPrice = total;
            }
            if (DbReader["Price"] != DBNull.Value)
                ListPrice = Convert.ToDouble(DbReader["Price"]);
            if (DbReader["UserContext"] != DBNull.Value)
                UserContext = (UserContexts)Convert.ToInt32(DbReader["UserContext"]);
            // Converting through ToString lets the Guid constructor accept either a Guid or a
            // string column value.
            if (DbReader["InvoiceID"] != DBNull.Value)
                InvoiceID = new Guid(DbReader["InvoiceID"].ToString());
            // The parsed root element is PricingOptions itself. Because it has no PricingOptions
            // child, the loader falls back to that root element.
            if (DbReader["PricingOptions"] != DBNull.Value)
                this.PricingOptions.LoadSerialization(Convert.ToString(DbReader["PricingOptions"]));
        }
    }

    /// <summary>
    /// Exclusion settings attached to an insurance charge: six flags and a list of excluded line
    /// item master ids.
    /// </summary>
    public class PricingOptions : WELLERIABinarySerialization
    {
        /// <summary>
        /// The binary version is written first by GetBinarySerialization and checked by
        /// LoadBinarySerialization.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        public PricingOptions()
        {
            // The list starts empty, not null, so Count checks and binary writing can use it
            // directly.
            ExcludedLineItemMasters = new List<Guid>();
        }

        public bool ExcludeCustomerFreight { get; set; }

        public bool ExcludeCustomerLabor { get; set; }

        public bool ExcludeCustomerTaxes { get; set; }

        public bool ExcludeSetupCharges { get; set; }

        public bool ExcludeInstallationCharges { get; set; }

        public bool ExcludeValueAdd { get; set; }

        public List<Guid> ExcludedLineItemMasters { get; set; }
   
        /// <summary>
        /// True if any flag is set or the list has at least one id. Callers use this to decide
        /// whether the options are written at all in XML and database rows.
        /// </summary>
        public bool HasExclusions()
        {
            if (ExcludeCustomerFreight || ExcludeCustomerLabor || ExcludeCustomerTaxes || ExcludeSetupCharges || ExcludeInstallationCharges || ExcludeValueAdd || (ExcludedLineItemMasters != null && ExcludedLineItemMasters.Count > 0))
                return true;
            return false;
        }

        /// <summary>
        /// The id list is copied into a new list. Guids are values, so the clone's list is fully
        /// independent. A null source list leaves the clone with the empty list from its
        /// constructor.
        /// </summary>
        public PricingOptions Clone()
        {
            PricingOptions options = new PricingOptions();
            options.ExcludeCustomerFreight = ExcludeCustomerFreight;
            options.ExcludeCustomerLabor = ExcludeCustomerLabor;
            options.ExcludeCustomerTaxes = ExcludeCustomerTaxes;
            options.ExcludeSetupCharges = ExcludeSetupCharges;
            options.ExcludeInstallationCharges = ExcludeInstallationCharges;
            options.ExcludeValueAdd = ExcludeValueAdd;
            if (ExcludedLineItemMasters != null)
            {
                options.ExcludedLineItemMasters = new List<Guid>();
                options.ExcludedLineItemMasters.AddRange(ExcludedLineItemMasters);
            }
            return options;
        }

        /// <summary>
        /// Uses its own settings with no XML declaration, so the result can be inserted raw inside
        /// a charge element. Only flags that are true are written.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder builder = new StringBuilder();
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            settings.OmitXmlDeclaration = true;
            XmlWriter writer = XmlWriter.Create(builder, settings);
            writer.WriteStartElement("PricingOptions");
            if (ExcludeCustomerFreight)
            {
                writer.WriteStartElement("ExcludeCustomerFreight");
                writer.WriteString(ExcludeCustomerFreight.ToString());
                writer.WriteEndElement();
            }
            if (ExcludeCustomerLabor)
            {
                writer.WriteStartElement("ExcludeCustomerLabor");
                writer.WriteString(ExcludeCustomerLabor.ToString());
                writer.WriteEndElement();
            }
            if (ExcludeCustomerTaxes)
            {
                writer.WriteStartElement("ExcludeCustomerTaxes");
                writer.WriteString(ExcludeCustomerTaxes.ToString());
                writer.WriteEndElement();
            }
            if (ExcludeInstallationCharges)
            {
                writer.WriteStartElement("ExcludeInstallationCharges");
                writer.WriteString(ExcludeInstallationCharges.ToString());
                writer.WriteEndElement();
            }
            if (ExcludeSetupCharges)
            {
                writer.WriteStartElement("ExcludeSetupCharges");
                writer.WriteString(ExcludeSetupCharges.ToString());
                writer.WriteEndElement();
            }
            if (ExcludeValueAdd)
            {
                writer.WriteStartElement("ExcludeValueAdd");
                writer.WriteString(ExcludeValueAdd.ToString());
                writer.WriteEndElement();
            }
            // The ids are nested as LIMID elements under ExcludedLIMs. The loader parses every
            // child of ExcludedLIMs as a Guid.
            if (ExcludedLineItemMasters != null && ExcludedLineItemMasters.Count > 0)
            {
                writer.WriteStartElement("ExcludedLIMs");
                foreach (Guid limID in ExcludedLineItemMasters)
                {
                    writer.WriteStartElement("LIMID");
                    writer.WriteString(limID.ToString());
                    writer.WriteEndElement();
                }
                writer.WriteEndElement();
            }
            writer.WriteEndElement();
            writer.Flush();
            writer.Close();
            return builder.ToString();
        }

        public void LoadSerialization(string serialization)
        {
            XmlDocument document = new XmlDocument();
            document.LoadXml(serialization);
            LoadSerialization(document.DocumentElement);
        }

        /// <summary>
        /// A null node is ignored. The lookup accepts either a parent node that contains a
        /// PricingOptions element or the PricingOptions element itself.
        /// </summary>
        public void LoadSerialization(XmlNode Root)
        {
            if (Root == null)
                return;
            XmlNode optionsNode = Root.SelectSingleNode("PricingOptions") ?? Root;
            XmlNode node = optionsNode.SelectSingleNode("ExcludeCustomerFreight");
            if (node != null)
                ExcludeCustomerFreight = Convert.ToBoolean(node.InnerText);
            node = optionsNode.SelectSingleNode("ExcludeCustomerLabor");
            if (node != null)
                ExcludeCustomerLabor = Convert.ToBoolean(node.InnerText);
            node = optionsNode.SelectSingleNode("ExcludeCustomerTaxes");
            if (node != null)
                ExcludeCustomerTaxes = Convert.ToBoolean(node.InnerText);
            node = optionsNode.SelectSingleNode("ExcludeInstallationCharges");
            if (node != null)
                ExcludeInstallationCharges = Convert.ToBoolean(node.InnerText);
            node = optionsNode.SelectSingleNode("ExcludeSetupCharges");
            if (node != null)
                ExcludeSetupCharges = Convert.ToBoolean(node.InnerText);
            node = optionsNode.SelectSingleNode("ExcludeValueAdd");
            if (node != null)
                ExcludeValueAdd = Convert.ToBoolean(node.InnerText);
            // The list is replaced only when ExcludedLIMs exists, so loading XML without it keeps
            // the current ids.
            node = optionsNode.SelectSingleNode("ExcludedLIMs");
            if (node != null)
            {
                ExcludedLineItemMasters = new List<Guid>();
                foreach (XmlNode limNode in node.ChildNodes)
                {
                    ExcludedLineItemMasters.Add(new Guid(limNode.InnerText));
                }
            }
        }

        /// <summary>
        /// Unlike XML, the binary form always writes all six flags in a fixed order, followed by
        /// the id list encoded by the helper. LoadBinarySerialization reads them in the same order.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            ((System.IO.BinaryWriter)writer).Write(ExcludeCustomerFreight);
            ((System.IO.BinaryWriter)writer).Write(ExcludeCustomerLabor);
            ((System.IO.BinaryWriter)writer).Write(ExcludeCustomerTaxes);
            ((System.IO.BinaryWriter)writer).Write(ExcludeInstallationCharges);
            ((System.IO.BinaryWriter)writer).Write(ExcludeSetupCharges);
            ((System.IO.BinaryWriter)writer).Write(ExcludeValueAdd);
            ((System.IO.BinaryWriter)writer).Write(BaseSerializationHelper.GetBinarySerialization(ExcludedLineItemMasters));
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Rejects data from another version before reading any flags. The reader is closed only
        /// when this object is the top-level caller.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            ExcludeCustomerFreight = ((System.IO.BinaryReader)reader).ReadBoolean();
            ExcludeCustomerLabor = ((System.IO.BinaryReader)reader).ReadBoolean();
            ExcludeCustomerTaxes = ((System.IO.BinaryReader)reader).ReadBoolean();
            ExcludeInstallationCharges = ((System.IO.BinaryReader)reader).ReadBoolean();
            ExcludeSetupCharges = ((System.IO.BinaryReader)reader).ReadBoolean();
            ExcludeValueAdd = ((System.IO.BinaryReader)reader).ReadBoolean();
            // The id list is rebuilt from the byte array by the helper and replaces the existing
            // list.
            ExcludedLineItemMasters = BaseSerializationHelper.LoadBinarySerialization(reader.ReadByteArray());
            if (!CalledFromParent)
            {
                reader.Close();
            }
        }
    }
}
