/*
 * Holds a client's ID, name, integration ID, bill-to value and one extra field, joins them into
 * one display line, and writes and reads them as a versioned binary record through the base
 * serialization class. The binary writer and reader handle the fields in the same order, ClientID
 * first, after a leading version number.
 */
using System;
using System.Linq;
using System.Text;

using ZALDETIA.CommonLibrary.StockUnits;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.StockUnits
{
	public class ClientSearchInformation : WELLERIABinarySerialization
	{
		/// <summary>
		/// Written first into every binary record; LoadBinarySerialization rejects any record whose
		/// leading number differs.
		/// </summary>
		private const short m_iBinarySerializeVersion = 1;

		public Guid ClientID { get; set; }
		public string ClientName { get; set; }
		public string IntegrationID { get; set; }
		public string BillTo { get; set; }
		public string ExtraField4 { get; set; }

		/// <summary>
		/// Each non-empty field is appended, with " - " after each of the first three; e.g. name
		/// "North", empty integration ID, bill-to "B1" and no extra field give "North - B1 - ".
		/// </summary>
		public override string ToString()
		{
			StringBuilder displayString = new StringBuilder();
			if (!String.IsNullOrEmpty(this.ClientName))
			{
				displayString.Append(this.ClientName + " - ");
			}
			if (!String.IsNullOrEmpty(this.IntegrationID))
			{
				displayString.Append(this.IntegrationID + " - ");
			}
			if (!String.IsNullOrEmpty(this.BillTo))
			{
				displayString.Append(this.BillTo + " - ");
			}
			if (!String.IsNullOrEmpty(this.ExtraField4))
			{
				displayString.Append(this.ExtraField4);
			}
			return displayString.ToString();
		}

		protected override byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(m_iBinarySerializeVersion);

			writer.Write(this.ClientID);
			writer.Write(this.ClientName);
			writer.Write(this.IntegrationID);
			writer.Write(this.BillTo);
			writer.Write(this.ExtraField4);

			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}// end of GetBinarySerialization( SerializationWriter writer, bool CalledFromParent )

		protected override void LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent)
		{
			// Field reads below must mirror the write order in GetBinarySerialization exactly; a
			// change to one needs the same change to the other and a new version number.
			if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
				throw new Exception(SerializationReader.GetVersionMismatchMessage());

			this.ClientID = reader.ReadGuid();
			this.ClientName = reader.ReadString();
			this.IntegrationID = reader.ReadString();
			this.BillTo = reader.ReadString();
			this.ExtraField4 = reader.ReadString();

			// The reader is left open when CalledFromParent is true, so a calling parent can go on
			// reading from it.
			if (!CalledFromParent)
				reader.Close();
		}// end of LoadBinarySerialization( SerializationReader reader, bool CalledFromParent )
	}
}
