/*
 * Holds one quote's identifying and shipping details: quote and client IDs, lot, first address
 * line, client name and ship date. It also holds a flag saying whether releasing all its screens
 * needs a security check. These values move in and out of the WELLERIABinarySerialization binary
 * format. Each property is a plain wrapper over a private field, and the two serialization methods
 * work on the fields directly.
 */
using WeltaRia.WebCommon;
using System;

namespace ZALDETIA.CommonLibrary
{
    public class QuoteWithReleasableScreens : WELLERIABinarySerialization
    {
        #region Constants

        private const short m_iBinarySerializeVersion = 1;

        #endregion

        #region Properties

        #region QuoteID

        public Guid QuoteID
        {
            get
            {
                return m_gQuoteID;
            }
            set
            {
                m_gQuoteID = value;
            }
        }

        #endregion

        #region Lot

        public string Lot
        {
            get
            {
                return m_sLot;
            }
            set
            {
                m_sLot = value;
            }
        }

        #endregion

        #region Address1

        public string Address1
        {
            get
            {
                return m_sAddress1;
            }
            set
            {
                m_sAddress1 = value;
            }
        }

        #endregion

        #region ClientID

        public Guid ClientID
        {
            get
            {
                return m_gClientID;
            }
            set
            {
                m_gClientID = value;
            }
        }

        #endregion

        #region ClientName

        public string ClientName
        {
            get
            {
                return m_sClientName;
            }
            set
            {
                m_sClientName = value;
            }
        }

        #endregion

        #region RequireReleaseAllScreensSecurity

        /// <summary>
        /// This class only stores and serializes the flag; no check against it happens here.
        /// </summary>
        public bool RequireReleaseAllScreensSecurity
        {
            get
            {
                return m_bRequireReleaseAllScreensSecurity;
            }
            set
            {
                m_bRequireReleaseAllScreensSecurity = value;
            }
        }

        #endregion

        #region ShipDate

        public DateTime ShipDate
        {
            get
            {
                return m_dtShipDate;
            }
            set
            {
                m_dtShipDate = value;
            }
        }

        #endregion

        #endregion

        #region Variables

        /// <summary>
        /// These fields are the serialized state. Adding one means writing it in
        /// GetBinarySerialization and reading it at the same position in LoadBinarySerialization.
        /// </summary>
        private Guid m_gQuoteID;
        private string m_sLot;
        private string m_sAddress1;
        private Guid m_gClientID;
        private string m_sClientName;
        private bool m_bRequireReleaseAllScreensSecurity;
        private DateTime m_dtShipDate;

        #endregion

        #region Methods

        protected override byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
        {
            // Write order is version, quote ID, lot, address, client ID, client name, flag, then
            // ship date. The reader must consume the same sequence with matching calls, such as
            // ReadGuid where a Guid was written.
            writer.WriteOptimized(m_iBinarySerializeVersion);
            writer.Write(m_gQuoteID);
            writer.Write(m_sLot);
            writer.Write(m_sAddress1);
            writer.Write(m_gClientID);
            writer.Write(m_sClientName);
            writer.Write(m_bRequireReleaseAllScreensSecurity);
            writer.Write(m_dtShipDate);
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
        {
            // A version other than 1 throws before any field is assigned, so a rejected load
            // leaves the object unchanged.
            if (reader.ReadOptimizedInt16() != m_iBinarySerializeVersion)
                throw new Exception(SerializationReader.GetVersionMismatchMessage());

            m_gQuoteID = reader.ReadGuid();
            m_sLot = reader.ReadString();
            m_sAddress1 = reader.ReadString();
            m_gClientID = reader.ReadGuid();
            m_sClientName = reader.ReadString();
            m_bRequireReleaseAllScreensSecurity = reader.ReadBoolean();
            m_dtShipDate = reader.ReadDateTime();

            // Closing is left to the parent when this object is read as part of a larger stream.
            if (!CalledFromParent) reader.Close();
        }

        #endregion
    }
}
