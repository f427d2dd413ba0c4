/*
 * Describes one numbered run of an Assembly, carrying work order, line item, sales order and quote
 * identifiers alongside location, rush, rework and reject flags and a start date. The Assembly is
 * held by reference, so a change made through one sequence is seen by every other holder of the
 * same object. Nothing here checks that the identifiers agree with each other or with the
 * Assembly.
 */
using System;

namespace ZALDETIA.TrackingShared
{
	/// <summary>
	/// Summary description for AssemblySequence.
	/// </summary>
	public class AssemblySequence
	{
		private int m_gAssemblySequenceID;
		private int m_iSequenceNumber;
		private Assembly m_oAssembly;
		private int m_sWorkOrderID;
		private string m_sWorkOrderNumber;
		private string m_sLineItemNumber;
		private Guid m_gLineItemID;
		private string m_sSalesOrderNumber;
		private Guid m_gQuoteID;
		private string m_sLocation;
		private string m_sSubLocation;
		private bool m_RushOrder;
		private bool m_Rework;
		private bool m_Reject;
        private DateTime m_dtStartDate;

        /// <summary>
        /// Guid fields begin as Guid.Empty, and the two location strings begin as empty strings
        /// rather than null. Location and SubLocation can therefore be read without a null check
        /// until a caller assigns null.
        /// </summary>
        public AssemblySequence()
        {
            m_gAssemblySequenceID = 0;
            m_iSequenceNumber = 0;
            m_oAssembly = null;
            m_sWorkOrderID = 0;
            m_sWorkOrderNumber = null;
            m_sLineItemNumber = null;
            m_gLineItemID = Guid.Empty;
            m_sSalesOrderNumber = null;
            m_gQuoteID = Guid.Empty;
            m_sLocation = string.Empty;
            m_sSubLocation = string.Empty;
            m_RushOrder = false;
            m_Rework = false;
            m_Reject = false;
            // StartDate begins at DateTime.MinValue, the earliest DateTime, rather than a real
            // date.
            m_dtStartDate = DateTime.MinValue;
        }

		public bool Rush
		{
			get{ return m_RushOrder; }
			set{ m_RushOrder = value; }
		}

		public bool Rework
		{
			get{ return m_Rework; }
			set{ m_Rework = value; }
		}

		public bool Reject
		{
			get{ return m_Reject; }
			set{ m_Reject = value; }
		}

		/// <summary>
		/// ReworkCause is an auto-property the constructor does not touch, so it stays null until
		/// set, while the Rework flag is set false explicitly.
		/// </summary>
		public string ReworkCause { get; set; }

		public string Location
		{
			get{ return m_sLocation; }
			set{ m_sLocation = value; }
		}

		public string SubLocation
		{
			get{ return m_sSubLocation; }
			set{ m_sSubLocation = value; }
		}

		public int AssemblySequenceID
		{
  			get{ return m_gAssemblySequenceID; }
  			set{ m_gAssemblySequenceID = value; }
		}

		public int SequenceNumber
		{
			get{ return m_iSequenceNumber; }
			set{ m_iSequenceNumber = value; }
		}
    
		public Assembly Assembly
		{
			get{ return m_oAssembly; }
			set{ m_oAssembly = value; }
		}

		public int WorkOrderID
		{
      		get{ return m_sWorkOrderID; }
      		set{ m_sWorkOrderID=value; }
		}

		public string WorkOrderNumber
		{
      		get{ return m_sWorkOrderNumber; }
      		set{ m_sWorkOrderNumber=value; }
		}

		public string LineItemNumber
		{
      		get{ return m_sLineItemNumber; }
      		set{ m_sLineItemNumber=value; }
		}

		public Guid LineItemID
		{
      		get{ return m_gLineItemID; }
      		set{ m_gLineItemID=value; }
		}

		public string SalesOrderNumber
		{
      		get{ return m_sSalesOrderNumber; }
      		set{ m_sSalesOrderNumber=value; }
		}

		public Guid QuoteID
		{
      		get{ return m_gQuoteID; }
      		set{ m_gQuoteID=value; }
		}

        public DateTime StartDate
        {
            get { return m_dtStartDate; }
            set { m_dtStartDate = value; }
        }

		public override string ToString()
		{
			// Displays only the sequence number, e.g. "0" for a fresh sequence or "7" after
			// SequenceNumber = 7, so two sequences with the same number show the same text.
			return m_iSequenceNumber.ToString();
		}
	}//eof class
}
