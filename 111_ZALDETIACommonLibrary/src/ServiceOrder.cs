/*
 * Holds a service order line (client and quote GUIDs, ship hash, lot, ordered count, address and
 * quote number) and converts it only to and from the binary stream format of
 * WELLERIABinarySerialization. The writer puts a version first and the fields after it, and the
 * loader reads them in the identical sequence. There is no XML form.
 */
using System;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary
{
    public class ServiceOrder : WELLERIABinarySerialization
    {
        #region Private Member Variables
        private Guid m_gClientID;
        private string m_sShipHash;
        private string m_sLot;
        private int m_iOrdered;
        private Guid m_gQuoteID;
        /// <summary>
        /// Checked against the first value of the stream on load; a mismatch throws.
        /// </summary>
        const int m_iBinarySerializeVersion = 1;
        #endregion Private Member Variables

        #region Public Properties
        public Guid ClientID
        {
            get { return m_gClientID; }
            set { m_gClientID = value; }
        }

        public string ShipHash
        {
            get { return m_sShipHash; }
            set { m_sShipHash = value; }
        }

        public string Lot
        {
            get { return m_sLot; }
            set { m_sLot = value; }
        }

        public int Ordered
        {
            get { return m_iOrdered; }
            set { m_iOrdered = value; }
        }

        public Guid QuoteID
        {
            get { return m_gQuoteID; }
            set { m_gQuoteID = value; }
        }

        public string Address1 { get; set; }
        public string QuoteNumber { get; set; }

        #endregion Public Properties

        #region Other Overrides
        public override string ToString()
        {
            // A null Lot shows as an empty string.
            return Lot ?? string.Empty;
        }
        #endregion Other Overrides
   
        #region Binary Serialization
        protected override Byte[] GetBinarySerialization(SerializationWriter writer, Boolean CalledFromParent)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(m_gClientID);
            writer.Write(m_sShipHash);
            writer.Write(m_sLot);
            writer.Write(m_iOrdered);
            writer.Write(m_gQuoteID);
            // Lot is written a second time at this position, and the loader reads it again at the
            // same position, so both methods keep this two-slot layout.
            writer.Write(m_sLot);
            writer.Write(Address1);
            writer.Write(QuoteNumber);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, Boolean CalledFromParent)
        {
            short Version = reader.ReadOptimizedInt16();
            if (Version != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }
            m_gClientID = reader.ReadGuid();
            m_sShipHash = reader.ReadString();
            m_sLot = reader.ReadString();
            m_iOrdered = reader.ReadInt32();
            m_gQuoteID = reader.ReadGuid();
            m_sLot = reader.ReadString();
            Address1 = reader.ReadString();
            QuoteNumber = reader.ReadString();
            // The reader is closed only when this is a top-level load.
            if (!CalledFromParent)
                reader.Close();
        }
        #endregion Binary Serialization
    }
}
