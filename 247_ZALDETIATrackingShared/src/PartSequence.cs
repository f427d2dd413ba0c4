/*
 * Records one numbered part sequence inside an assembly sequence: its purchased-part status,
 * special-order flag, storage placement (location, sub-location, cart, bin, rack, slot), batch,
 * accounting code, the Part it refers to, receipt dates and purchase lot IDs. All state sits in
 * plain get/set properties with no checks or derived values, so the object holds only what a
 * caller assigns. ToString shows the sequence number.
 */
using System;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.TrackingShared
{
	public class PartSequence
	{
		private   int                       m_gPartSequenceID;
		private   int                       m_gAssemblySequenceID;
		private   int                       m_iSequenceNumber;
		private   PurchasedPartStatusEnum   m_eStatus;
		private   bool                      m_bSpecialOrder;
		private   string                    m_sLocation;
		private   string                    m_sSubLocation;
		private   string                    m_sCart;
		private   string                    m_sBin;
		private   int                       m_gBatchID;
		private   string                    m_sBatchName;
		private   string                    m_sAccountingCode;
		private   Part                      m_oPart;
		private   DateTime                  m_dtReceivedDate;

		/// <summary>
		/// Defaults mark each field as unset: IDs 0, status None, strings null and ReceivedDate
		/// DateTime.MinValue. Rack and Slot start as empty strings instead, so they are not null
		/// unless a caller sets null. LastReceivedDate, PurchaseLotIDs and IsReplacement are not
		/// touched here and keep their type defaults (MinValue, null, false).
		/// </summary>
		public PartSequence ()
		{
			m_gPartSequenceID     = 0;
			m_gAssemblySequenceID = 0;
			// Starts at -1 rather than 0, so an unnumbered sequence prints as "-1" through
			// ToString.
			m_iSequenceNumber     = -1;
			m_eStatus             = PurchasedPartStatusEnum.None;
			m_bSpecialOrder       = false;
			m_sLocation           = null;
			m_sSubLocation        = null;
			m_sCart               = null;
			m_sBin                = null;
			m_gBatchID            = 0;
			m_sBatchName          = null;
			m_sAccountingCode     = null;
			m_oPart               = null;
			m_dtReceivedDate      = DateTime.MinValue;
			Rack = string.Empty;
			Slot = string.Empty;
		}

		public override string ToString()
		{
			return m_iSequenceNumber.ToString();
		}

		///////////////////////////////////////////////////////////////////////
		// properties
		public int PartSequenceID
		{
			get { return m_gPartSequenceID; }
			set { m_gPartSequenceID = value; }
		}

		public int AssemblySequenceID
		{
			get { return m_gAssemblySequenceID; }
			set { m_gAssemblySequenceID = value; }
		}

		public int SequenceNumber
		{
			get { return m_iSequenceNumber; }
			set { m_iSequenceNumber = value; }
		}

		public PurchasedPartStatusEnum Status
		{
			get { return m_eStatus; }
			set { m_eStatus = value; }
		}

		public bool SpecialOrder
		{
			get { return m_bSpecialOrder; }
			set { m_bSpecialOrder = value; }
		}

		public string Location
		{
			get { return m_sLocation; }
			set { m_sLocation = value; }
		}

		public string SubLocation
		{
			get { return m_sSubLocation; }
			set { m_sSubLocation = value; }
		}

		public string Cart
		{
			get { return m_sCart; }
			set { m_sCart = value; }
		}

		public string Bin
		{
			get { return m_sBin; }
			set { m_sBin = value; }
		}

		public int BatchID
		{
			get { return m_gBatchID; }
			set { m_gBatchID = value; }
		}

		public string BatchName
		{
			get { return m_sBatchName; }
			set { m_sBatchName = value; }
		}

		public string AccountingCode
		{
			get { return m_sAccountingCode; }
			set { m_sAccountingCode = value; }
		}

		/// <summary>
		/// A reference to the Part object, null until assigned.
		/// </summary>
		public Part Part
		{
			get { return m_oPart; }
			set { m_oPart = value; }
		}

		public DateTime ReceivedDate
        {
			get { return m_dtReceivedDate; }
			set { m_dtReceivedDate = value; }
		}

		private DateTime dLastReceivedDate;

        public DateTime LastReceivedDate
        {
            get { return dLastReceivedDate; }
            set { dLastReceivedDate = value; }
        }

		/// <summary>
		/// Kept as one string; nothing here splits or parses it into separate IDs.
		/// </summary>
		private string m_sPurchaseLotIDs;
		public string PurchaseLotIDs
		{
			get { return m_sPurchaseLotIDs; }
			set { m_sPurchaseLotIDs = value; }
		}

		/// <summary>
		/// Auto-property that starts false, since the constructor never sets it.
		/// </summary>
		public bool IsReplacement
        {
			get;set;
        }

        public string Rack { get; set; }

        public string Slot { get; set; }
    }
}
