/*
 * Represents a job site record as mutable properties over private fields: identifiers, address,
 * project and permit details, status, shipment dates, agent and party names, and notice tracking.
 * It serializes through the shared binary base, but unlike the group and security records it
 * writes its fields with plain Write calls and only the version with WriteOptimized.
 * LoadBinarySerialization reads them back with the matching plain Read calls. The 32 fields after
 * the version are written and read in one fixed order, so an added field must go into both methods
 * at the same position, with the version constant changed.
 */
using WeltaRia.WebCommon;
using System;

namespace ZALDETIA.CommonLibrary
{
	public class JobSite : WELLERIABinarySerialization
	{
		/// <summary>
		/// Being const, this is the same for every instance. It is the first value written and the
		/// only value LoadBinarySerialization accepts; anything else makes it throw.
		/// </summary>
		private const Int16 m_iBinarySerializeVersion = 1;

        /// <summary>
        /// JobSiteID is the first value after the version in the binary form and the first
        /// constructor parameter.
        /// </summary>
        private Guid m_oJobSiteID;
        /// <summary>
        /// Three separate integration identifiers, each serialized as its own string in this order.
        /// </summary>
        private String m_strIntegrationID;
        private String m_strIntegrationID2;
        private String m_strIntegrationID3;
        private String m_strDescription;
        private String m_strAddress1;
        private String m_strAddress2;
        private String m_strAddress3;
        private String m_strNotes;
        private String m_strCity;
        private String m_strState;
        private String m_strZip;
        private String m_strProjectID;
        private String m_strLotNumber;
        private String m_strBuilding;
        private String m_strHouseType;
        private String m_strJurisdictionCode;
        private String m_strPermitNumber;
        /// <summary>
        /// Status and NoticeStatusCode are enum fields. Serialization stores each as an Int32
        /// number and casts it back on load.
        /// </summary>
        private JobStatusTypes m_iStatus;
        /// <summary>
        /// The creation, first shipment and last shipment dates are written as DateTime values in
        /// that order. They stay DateTime.MinValue when never assigned.
        /// </summary>
        private DateTime m_dtCreationDate;
        private DateTime m_dtFirstShipmentDate;
        private DateTime m_dtLastShipmentDate;
        private String m_strAgentCode;
        private String m_strAgentName;
        private String m_strGeneralContractor;
        private String m_strPropertyOwner;
        private String m_strCounty;
        /// <summary>
        /// The second enum field, written as an Int32 between County and NoticeNumber.
        /// </summary>
        private JobNoticeStatusTypes m_iNoticeStatusCode;
        private String m_strNoticeNumber;
        /// <summary>
        /// The two notice dates are the last DateTime values in the binary form; only SalesTaxCode
        /// follows them.
        /// </summary>
        private DateTime m_dtNoticeDateSent;
        private DateTime m_dtNoticeDateReceived;
        /// <summary>
        /// This is the only field given an explicit initial value. Null is also what an unassigned
        /// string field holds, so it matches the other strings of a default instance.
        /// </summary>
        private String m_sSalesTaxCode = null;

		/// <summary>
		/// Leaves every field at its default: strings null, DateTime fields DateTime.MinValue, and
		/// both enums at the value 0.
		/// </summary>
		public JobSite()
		{
		}

        /// <summary>
        /// Takes 30 values, one for each field from JobSiteID through NoticeDateSent, in field
        /// order. NoticeDateReceived and SalesTaxCode are not parameters, so after this constructor
        /// they hold DateTime.MinValue and null until set through their properties.
        /// </summary>
        public JobSite(Guid JobSiteID, String IntegrationID, String IntegrationID2, String IntegrationID3,
            String Description, String Address1, String Address2, String Address3, String Notes, String City,
            String State, String Zip, String ProjectID, String LotNumber, String Building, String HouseType, 
            String JurisdictionCode, String PermitNumber, JobStatusTypes Status, DateTime CreationDate, 
            DateTime FirstShipmentDate, DateTime LastShipmentDate, String AgentCode, String AgentName, 
            String GeneralContractor, String PropertyOwner, String County, JobNoticeStatusTypes NoticeStatusCode,
            String NoticeNumber, DateTime NoticeDateSent)
        {
            m_oJobSiteID = JobSiteID;
            m_strIntegrationID = IntegrationID;
            m_strIntegrationID2 = IntegrationID2;
            m_strIntegrationID3 = IntegrationID3;
            m_strDescription = Description;
            m_strAddress1 = Address1;
            m_strAddress2 = Address2;
            m_strAddress3 = Address3;
            m_strNotes = Notes;
            m_strCity = City;
            m_strState = State;
            m_strZip = Zip;
            m_strProjectID = ProjectID;
            m_strLotNumber = LotNumber;
            m_strBuilding = Building;
            m_strHouseType = HouseType;
            m_strJurisdictionCode = JurisdictionCode;
            m_strPermitNumber = PermitNumber;
            m_iStatus = Status;
            m_dtCreationDate = CreationDate;
            m_dtFirstShipmentDate = FirstShipmentDate;
            m_dtLastShipmentDate = LastShipmentDate;
            m_strAgentCode = AgentCode;
            m_strAgentName = AgentName;
            m_strGeneralContractor = GeneralContractor;
            m_strPropertyOwner = PropertyOwner;
            m_strCounty = County;
            m_iNoticeStatusCode = NoticeStatusCode;
            m_strNoticeNumber = NoticeNumber;
            m_dtNoticeDateSent = NoticeDateSent;

        }

        #region Properties

        /// <summary>
        /// Properties are direct get/set pass-throughs with no validation, so null strings or any
        /// enum value can be assigned and are serialized as they are.
        /// </summary>
        public Guid JobSiteID
        {
            get { return m_oJobSiteID; }
            set { m_oJobSiteID = value; }
        }

        public String IntegrationID
        {
            get { return m_strIntegrationID; }
            set { m_strIntegrationID = value; }
        }

        public String IntegrationID2
        {
            get { return m_strIntegrationID2; }
            set { m_strIntegrationID2 = value; }
        }

        public String IntegrationID3
        {
            get { return m_strIntegrationID3; }
            set { m_strIntegrationID3 = value; }
        }

        public String Description
        {
            get { return m_strDescription; }
            set { m_strDescription = value; }
        }

        public String Address1
        {
            get { return m_strAddress1; }
            set { m_strAddress1 = value; }
        }

        public String Address2
        {
            get { return m_strAddress2; }
            set { m_strAddress2 = value; }
        }

        public String Address3
        {
            get { return m_strAddress3; }
            set { m_strAddress3 = value; }
        }

        public String Notes
        {
            get { return m_strNotes; }
            set { m_strNotes = value; }
        }

        public String City
        {
            get { return m_strCity; }
            set { m_strCity = value; }
        }

        public String State
        {
            get { return m_strState; }
            set { m_strState = value; }
        }

        public String Zip
        {
            get { return m_strZip; }
            set { m_strZip = value; }
        }

        public String ProjectID
        {
            get { return m_strProjectID; }
            set { m_strProjectID = value; }
        }

        public String LotNumber
        {
            get { return m_strLotNumber; }
            set { m_strLotNumber = value; }
        }

        public String Building
        {
            get { return m_strBuilding; }
            set { m_strBuilding = value; }
        }

        public String HouseType
        {
            get { return m_strHouseType; }
            set { m_strHouseType = value; }
        }

        public String JurisdictionCode
        {
            get { return m_strJurisdictionCode; }
            set { m_strJurisdictionCode = value; }
        }

        public String PermitNumber
        {
            get { return m_strPermitNumber; }
            set { m_strPermitNumber = value; }
        }

        /// <summary>
        /// Accepts any JobStatusTypes value, including numbers with no named member, because C#
        /// enum assignment is not range-checked.
        /// </summary>
        public JobStatusTypes Status
        {
            get { return m_iStatus; }
            set { m_iStatus = value; }
        }

        public DateTime CreationDate
        {
            get { return m_dtCreationDate; }
            set { m_dtCreationDate = value; }
        }

        public DateTime FirstShipmentDate
        {
            get { return m_dtFirstShipmentDate; }
            set { m_dtFirstShipmentDate = value; }
        }

        public DateTime LastShipmentDate
        {
            get { return m_dtLastShipmentDate; }
            set { m_dtLastShipmentDate = value; }
        }

        public String AgentCode
        {
            get { return m_strAgentCode; }
            set { m_strAgentCode = value; }
        }

        public String AgentName
        {
            get { return m_strAgentName; }
            set { m_strAgentName = value; }
        }

        public String GeneralContractor
        {
            get { return m_strGeneralContractor; }
            set { m_strGeneralContractor = value; }
        }

        public String PropertyOwner
        {
            get { return m_strPropertyOwner; }
            set { m_strPropertyOwner = value; }
        }

        public String County
        {
            get { return m_strCounty; }
            set { m_strCounty = value; }
        }

        public JobNoticeStatusTypes NoticeStatusCode
        {
            get { return m_iNoticeStatusCode; }
            set { m_iNoticeStatusCode = value; }
        }

        public String NoticeNumber
        {
            get { return m_strNoticeNumber; }
            set { m_strNoticeNumber = value; }
        }

        public DateTime NoticeDateSent
        {
            get { return m_dtNoticeDateSent; }
            set { m_dtNoticeDateSent = value; }
        }

        /// <summary>
        /// There is no constructor parameter for this field; only this setter or
        /// LoadBinarySerialization assigns it.
        /// </summary>
        public DateTime NoticeDateReceived
        {
            get { return m_dtNoticeDateReceived; }
            set { m_dtNoticeDateReceived = value; }
        }

        /// <summary>
        /// Null by default; it is serialized as the last field.
        /// </summary>
        public string SalesTaxCode
        {
            get { return m_sSalesTaxCode; }
            set { m_sSalesTaxCode = value; }
        }

        #endregion Properties

        /// <summary>
        /// Writes the version as an optimized Int16, then the Guid, strings and DateTimes with
        /// plain Write overloads. The matching reader calls are ReadGuid, ReadString and
        /// ReadDateTime, so switching any one field to an optimized write needs the same change in
        /// LoadBinarySerialization.
        /// </summary>
        protected override byte[] GetBinarySerialization(SerializationWriter writer, Boolean CalledFromParent)
        {
            // binary serialization
            writer.WriteOptimized(m_iBinarySerializeVersion);

            writer.Write(m_oJobSiteID);
            writer.Write(m_strIntegrationID);
            writer.Write(m_strIntegrationID2);
            writer.Write(m_strIntegrationID3);
            writer.Write(m_strDescription);
            writer.Write(m_strAddress1);
            writer.Write(m_strAddress2);
            writer.Write(m_strAddress3);
            writer.Write(m_strNotes);
            writer.Write(m_strCity);
            writer.Write(m_strState);
            writer.Write(m_strZip);
            writer.Write(m_strProjectID);
            writer.Write(m_strLotNumber);
            writer.Write(m_strBuilding);
            writer.Write(m_strHouseType);
            writer.Write(m_strJurisdictionCode);
            writer.Write(m_strPermitNumber);
            // Enums are written as their underlying Int32 number through Convert.ToInt32 and
            // restored by a cast on load. For example, a status whose value is 2 is written as 2
            // and cast back to the same member.
            writer.Write(Convert.ToInt32(m_iStatus));
            writer.Write(m_dtCreationDate);
            writer.Write(m_dtFirstShipmentDate);
            writer.Write(m_dtLastShipmentDate);
            writer.Write(m_strAgentCode);
            writer.Write(m_strAgentName);
            writer.Write(m_strGeneralContractor);
            writer.Write(m_strPropertyOwner);
            writer.Write(m_strCounty);
            writer.Write(Convert.ToInt32(m_iNoticeStatusCode));
            writer.Write(m_strNoticeNumber);
            writer.Write(m_dtNoticeDateSent);
            // NoticeDateReceived and SalesTaxCode are the last two values, and the reader takes
            // them in the same order after NoticeDateSent.
            writer.Write(m_dtNoticeDateReceived);
            writer.Write(m_sSalesTaxCode);
            // call this at the end of all serialization
            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        /// <summary>
        /// Reads the version first and throws on anything other than 1, leaving the fields
        /// untouched. Otherwise it overwrites all 32 fields in the exact order
        /// GetBinarySerialization wrote them.
        /// </summary>
        protected override void LoadBinarySerialization(SerializationReader reader, Boolean CalledFromParent)
        {
            Int16 iBinarySerializeVersion = reader.ReadOptimizedInt16();
            if (iBinarySerializeVersion != m_iBinarySerializeVersion)
            {
                throw new Exception(SerializationReader.GetVersionMismatchMessage());
            }

            m_oJobSiteID = reader.ReadGuid();
            m_strIntegrationID = reader.ReadString();
            m_strIntegrationID2 = reader.ReadString();
            m_strIntegrationID3 = reader.ReadString();
            m_strDescription = reader.ReadString();
            m_strAddress1 = reader.ReadString();
            m_strAddress2 = reader.ReadString();
            m_strAddress3 = reader.ReadString();
            m_strNotes = reader.ReadString();
            m_strCity = reader.ReadString();
            m_strState = reader.ReadString();
            m_strZip = reader.ReadString();
            m_strProjectID = reader.ReadString();
            m_strLotNumber = reader.ReadString();
            m_strBuilding = reader.ReadString();
            m_strHouseType = reader.ReadString();
            m_strJurisdictionCode = reader.ReadString();
            m_strPermitNumber = reader.ReadString();
            // The cast to JobStatusTypes does not check the number, so a stored value with no
            // matching member still loads as that raw number.
            m_iStatus = (JobStatusTypes)reader.ReadInt32();
            m_dtCreationDate = reader.ReadDateTime();
            m_dtFirstShipmentDate = reader.ReadDateTime();
            m_dtLastShipmentDate = reader.ReadDateTime();
            m_strAgentCode = reader.ReadString();
            m_strAgentName = reader.ReadString();
            m_strGeneralContractor = reader.ReadString();
            m_strPropertyOwner = reader.ReadString();
            m_strCounty = reader.ReadString();
            // Same unchecked cast as Status, here for the notice status.
            m_iNoticeStatusCode = (JobNoticeStatusTypes)reader.ReadInt32();
            m_strNoticeNumber = reader.ReadString();
            m_dtNoticeDateSent = reader.ReadDateTime();
            m_dtNoticeDateReceived = reader.ReadDateTime();
            m_sSalesTaxCode = reader.ReadString();

            if (!CalledFromParent)
            {
                // close this instance, otherwise wait for parent to close it (except for root level objects)
                reader.Close();
            }

        }

    }
}
