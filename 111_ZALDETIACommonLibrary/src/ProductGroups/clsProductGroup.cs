/*
 * Holds one product group: an ID and name, start and stop dates for the quote, order and ship
 * stages, a client list read as include or exclude, a type, and the business-segment codes it is
 * limited to. Every date passes through DateOnly, in the setters and in Initialize, so the
 * IsAvailableFor checks compare whole days, and DateTime.MinValue stays the marker for an unset
 * date. AffectsClient and AppliesToBusinessSegment answer whether the group concerns a given
 * client or segment, and Matches compares two groups field by field.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CommonLibrary.ProductGroups
{
    public class clsProductGroup
    {
        private int m_iProductGroupID;
        private string m_sName;
        private DateTime m_dtStartQuoteDate;
        private DateTime m_dtStartOrderDate;
        private DateTime m_dtStartShipDate;
        private DateTime m_dtStopQuoteDate;
        private DateTime m_dtStopOrderDate;
        private DateTime m_dtStopShipDate;
        /// <summary>
        /// Read together with m_IsInclude. When it is true, the listed clients are the affected
        /// ones; when it is false, every client except the listed ones is affected.
        /// </summary>
        private List<Guid> m_ClientsList;
        /// <summary>
        /// An empty list means the group applies to every business segment, as
        /// AppliesToAllBusinessSegments reports.
        /// </summary>
        private List<string> m_oBusinessSegmentCodes;
        private bool m_IsInclude;
        private ProductGroupTypes m_eProductGroupType;

        public clsProductGroup()
        {
            // These defaults make a group open on every date (MinValue start, no stop). It is in
            // exclude mode with no clients, so it affects every client. It has no segment codes,
            // so it applies to every segment, and its type is Normal.
            Initialize(-1, string.Empty, DateTime.MinValue, DateTime.MinValue, DateTime.MinValue, DateTime.MinValue, DateTime.MinValue, DateTime.MinValue, false, ProductGroupTypes.Normal, new List<Guid>(), new List<string>());
        }

        public clsProductGroup(int ID, string Name, DateTime StartQuoteDate, DateTime StartOrderDate, DateTime StartShipDate, DateTime StopQuoteDate, DateTime StopOrderDate, DateTime StopShipDate, bool IsInclude, ProductGroupTypes type, List<Guid> ClientList, List<string> businessSegments)
        {
            // The two lists are kept by reference, so later changes to the caller's lists show in
            // this group.
            Initialize(ID, Name, StartQuoteDate, StartOrderDate, StartShipDate, StopQuoteDate, StopOrderDate, StopShipDate, IsInclude, type, ClientList, businessSegments);
        }

        public ProductGroupTypes ProductGroupType
        {
            get { return m_eProductGroupType; }
            set { m_eProductGroupType = value; }
        }

        public int ID
        {
            get { return m_iProductGroupID; }
            set { m_iProductGroupID = value; }
        }

        public string Name
        {
            get { return m_sName; }
            set { m_sName = value; }
        }

        public DateTime StartQuoteDate
        {
            get { return m_dtStartQuoteDate; }
            set { m_dtStartQuoteDate = DateOnly(value); }
        }

        public DateTime StartOrderDate
        {
            get { return m_dtStartOrderDate; }
            set { m_dtStartOrderDate = DateOnly(value); }
        }

        public DateTime StartShipDate
        {
            get { return m_dtStartShipDate; }
            set { m_dtStartShipDate = DateOnly(value); }
        }

        public DateTime StopQuoteDate
        {
            get { return m_dtStopQuoteDate; }
            set { m_dtStopQuoteDate = DateOnly(value); }
        }

        public DateTime StopOrderDate
        {
            get { return m_dtStopOrderDate; }
            set { m_dtStopOrderDate = DateOnly(value); }
        }

        public DateTime StopShipDate
        {
            get { return m_dtStopShipDate; }
            set { m_dtStopShipDate = DateOnly(value); }
        }

        public bool IsInclude
        {
            get { return m_IsInclude; }
            set { m_IsInclude = value; }
        }

        public List<Guid> ClientList
        {
            get { return m_ClientsList; }
            set { m_ClientsList = value; }
        }

        public List<string> BusinessSegmentsThisAppliesTo
        {
            get { return m_oBusinessSegmentCodes; }
            set { m_oBusinessSegmentCodes = value; }
        }

        /// <summary>
        /// The scalar fields and all six dates must be equal. For the lists, it only checks that
        /// every segment code and client of oPG is also in this group. For example, this group with
        /// codes {A,B} against oPG with {A} gives true, but the reverse gives false.
        /// </summary>
        public bool Matches(clsProductGroup oPG)
        {
            if (oPG.ID != ID || oPG.IsInclude != IsInclude || oPG.Name != Name || oPG.ProductGroupType != ProductGroupType)
            {
                return false;
            }
            if (oPG.StartOrderDate != StartOrderDate || oPG.StartQuoteDate != StartQuoteDate || oPG.StartShipDate != StartShipDate)
            {
                return false;
            }
            if (oPG.StopOrderDate != StopOrderDate || oPG.StopQuoteDate != StopQuoteDate || oPG.StopShipDate != StopShipDate)
            {
                return false;
            }
            foreach (string sCode in oPG.BusinessSegmentsThisAppliesTo)
            {
                if (!BusinessSegmentsThisAppliesTo.Contains(sCode))
                {
                    return false;
                }
            }
            foreach (Guid g in oPG.ClientList)
            {
                if (!ClientList.Contains(g))
                {
                    return false;
                }
            }
            return true;
        }

        public bool AppliesToBusinessSegment(BusinessSegment segment)
        {
            // A segment passes when the group has no codes at all or lists segment.Code exactly;
            // List.Contains compares strings case-sensitively.
            return AppliesToAllBusinessSegments() || BusinessSegmentsThisAppliesTo.Contains(segment.Code);
        }

        public bool AppliesToAllBusinessSegments()
        {
            return m_oBusinessSegmentCodes.Count < 1;
        }

        public bool AffectsClient(Guid ClientID)
        {
            // True when membership agrees with the mode: include with the client listed, or
            // exclude with the client absent. For example, IsInclude false with an empty list
            // gives false == false, so every client is affected.
            return m_IsInclude == m_ClientsList.Contains(ClientID);
        }

        public bool IsAvailableForQuote(DateTime dtDate)
        {
            // Both bounds are inclusive, and a MinValue stop means no end. Stored dates are at
            // midnight, so a dtDate carrying a time on the stop day is later than the stop and
            // fails. A MinValue start lets every date pass.
            return dtDate >= m_dtStartQuoteDate && (dtDate <= m_dtStopQuoteDate || m_dtStopQuoteDate == DateTime.MinValue);
        }

        public bool IsAvailableForOrder(DateTime dtDate)
        {
            return dtDate >= m_dtStartOrderDate && (dtDate <= m_dtStopOrderDate || m_dtStopOrderDate == DateTime.MinValue);
        }

        public bool IsAvailableForShip(DateTime dtDate)
        {
            return dtDate >= m_dtStartShipDate && (dtDate <= m_dtStopShipDate || m_dtStopShipDate == DateTime.MinValue);
        }

        private static DateTime DateOnly(DateTime dtValue)
        {
            // Keeps MinValue as it is and drops the time of any other value, so a stop set to a
            // day at 17:30 is stored as that day at 00:00.
            return (dtValue == DateTime.MinValue) ? dtValue : dtValue.Date;
        }

        private void Initialize(int ID, string Name, DateTime StartQuoteDate, DateTime StartOrderDate, DateTime StartShipDate, DateTime StopQuoteDate, DateTime StopOrderDate, DateTime StopShipDate, bool IsInclude, ProductGroupTypes type, List<Guid> ClientList, List<string> businessSegments)
        {
            m_iProductGroupID = ID;
            m_sName = Name;
            m_dtStartQuoteDate = DateOnly(StartQuoteDate);
            m_dtStartOrderDate = DateOnly(StartOrderDate);
            m_dtStartShipDate = DateOnly(StartShipDate);
            m_dtStopQuoteDate = DateOnly(StopQuoteDate);
            m_dtStopOrderDate = DateOnly(StopOrderDate);
            m_dtStopShipDate = DateOnly(StopShipDate);
            m_IsInclude = IsInclude;
            m_ClientsList = ClientList;
            m_eProductGroupType = type;
            m_oBusinessSegmentCodes = businessSegments;
        }
    }
}
