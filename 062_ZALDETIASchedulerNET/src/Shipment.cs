/*
 * Models delivery shipments and the trucks that carry them, with XML round-tripping and deep
 * cloning. Shipment keeps scalar scheduling data that BaseSerialization writes and restores by
 * reflection. Its work order groups and truck are written by hand as nested elements and rebuilt
 * from them on load. Several Shipment getters recompute totals from the current work order groups
 * on each read, so stored values can change just by being read. ShipmentList and TruckList clone
 * or serialize whole collections, WeeklyShipment holds a recurring plan by day numbers instead of
 * dates, and the remaining classes are plain data holders.
 */
using System;
using System.Text;
using System.Collections;
using System.Collections.Generic;
using System.Xml;
using System.Reflection;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET
{
	/// <summary>
	/// TruckObj and WorkOrderGroups carry SerializationAttribute(false) and are written as their
	/// own child elements by GetSerialization, while every other public property goes through the
	/// base reflection pass.
	/// </summary>
	public class Shipment : BaseSerialization
	{
		#region Data Members

		private bool		m_bStatusAction;

		private int			m_iShipmentID;
		private int			m_nShipmentNumber;
		private string		m_sName;
		private string		m_sNotes;
		private ShipmentStatus	m_eStatus;
		private DateTime	m_dtCreationDate;
		private DateTime	m_dtShipDate;
		private DateTime	m_dtLoadDate;
		private DateTime	m_dtReturnDate;

		private Guid		m_gShippingMethodID;
		private string		m_sShippingMethod;

		private Guid		m_gShippingZoneID;
		private string		m_sShippingZone;

        private string      m_sTrackingNumber;

		private WeightType	m_eWeightType;

		/// <summary>
		/// Backing values for the totals; the TotalWOWeight, TotalWOCount and TotalWindowCount
		/// getters refresh these from the groups or capacity fields, so a value assigned through a
		/// setter can be replaced on the next read.
		/// </summary>
		private double		m_fTotalWOWeight;
		private double		m_fTotalWOCapacity;
		private double      m_fTotalWOCount;
		private int         m_fTotalWindowCount;

		private bool		m_bIsFinishPlanning;

		private int			m_iTruckingID;
		private string		m_sTrailerType;
		private double		m_fTrailerCapacity;
        private double      m_fActualTrailerCapacity;
        /// <summary>
        /// Read by OverCapacity only when the work order group list exists but is empty; otherwise
        /// the flag is computed and this field is ignored.
        /// </summary>
        private bool		m_OverCapacity;
        private DateTime	m_dtLastUpdated;

        private decimal     m_dTrailerAreaCapacity;
        private decimal     m_dActualTrailerAreaCapacity;

		private int			m_iBranchID;
        private int         m_iReceivingBranchID;

		private Truck		m_oTruck;

		private WorkOrderGroupList		m_alWOGroups;

        private InternalShipmentStatus m_eInternalShipmentStatus;

        /// <summary>
        /// Hook the base restore pass calls per property, used here to turn integer text back into
        /// the two enum types; Value "2" becomes (ShipmentStatus)2. A non-numeric Value makes
        /// Convert.ToInt32 throw FormatException, and other property types or non-restore passes do
        /// nothing here.
        /// </summary>
        protected override void OnEventLoadSerialization(Object Object, Type ClassName, string PropertyType, string PropertyName, SerializationType eSerializationType, string Value)
        {
            if (eSerializationType == SerializationType.Restore)
            {
                switch (PropertyType)
                {
                    case ("ZALDETIA.SchedulerNET.ShipmentStatus"):
                        ClassName.GetProperty(PropertyName).SetValue(Object, (ShipmentStatus)Convert.ToInt32(Value), null);
                        break;
                    case ("ZALDETIA.SchedulerNET.WeightType"):
                        ClassName.GetProperty(PropertyName).SetValue(Object, (WeightType)Convert.ToInt32(Value), null);
                        break;
                }
            }
        }

        /// <summary>
        /// The base pass restores scalar properties first; only if it reports success is the same
        /// XML parsed again to rebuild the nested groups and truck. If the document holds several
        /// matching nodes, each loop iteration replaces the property, so the last node wins; with
        /// none, the current groups and truck are left as they were.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            PropertyInfo[] arrProperties = this.GetType().GetProperties();

            if (base.LoadSerialization(sXML, this.GetType(), this, arrProperties))
            {
                XmlDocument oDomDoc = new XmlDocument();
                // A null resolver stops the parser from fetching external DTDs or entities
                // referenced by the input.
                oDomDoc.XmlResolver = null;
                XmlNode oNode = null;

                oDomDoc.LoadXml(sXML);
                XmlNodeList oElemList;

                // workorder groups
                oElemList = oDomDoc.SelectNodes("//shipment/shipmentworkordergroups");
                for (int t = 0; t < oElemList.Count; t++)
                {
                    oNode = oElemList[t];
                    WorkOrderGroupList oWorkOrderGroupList =new  WorkOrderGroupList();
                    // InnerXml is passed because GetSerialization wraps the group list's own XML
                    // inside this shipmentworkordergroups element.
                    oWorkOrderGroupList.LoadSerialization(oNode.InnerXml);
                    WorkOrderGroups = oWorkOrderGroupList;
                }
                // shipment truck record info
                oElemList = oDomDoc.SelectNodes("//shipment/truck");
                for (int t = 0; t < oElemList.Count; t++)
                {
                    oNode = oElemList[t];
                    Truck oTruck = new Truck();
                    // OuterXml is passed because Truck.GetSerialization writes the truck element
                    // itself, and Truck.LoadSerialization expects that element, not only its
                    // children.
                    oTruck.LoadSerialization(oNode.OuterXml);
                    this.TruckObj = oTruck;
                }

                oElemList = null;
                oDomDoc = null;
            }

        }


        /// <summary>
        /// Output order is the shipment element with its Version attribute, the reflected scalar
        /// properties, the group wrapper, then the optional truck element, which LoadSerialization
        /// reads back by those element names. WorkOrderGroups must not be null here, or the call on
        /// it throws NullReferenceException.
        /// </summary>
        public string GetSerialization()
        {
            StringBuilder oStringBuilder = new StringBuilder();
            XmlWriter oXmlTextWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());

            oXmlTextWriter.WriteStartElement("shipment");
            oXmlTextWriter.WriteAttributeString("Version", this.Version.ToString());

            PropertyInfo[] arrProperties = this.GetType().GetProperties();
            base.GetSerialization(oXmlTextWriter, this.GetType(), this, arrProperties);

            // workorder structure
            oXmlTextWriter.WriteStartElement("shipmentworkordergroups", null);
            // WriteRaw inserts the group list's string unescaped, so that string must be a
            // well-formed XML fragment or the resulting document will not parse on load.
            oXmlTextWriter.WriteRaw(this.WorkOrderGroups.GetSerialization());
            oXmlTextWriter.WriteEndElement();

            // the shipment's truck
            if(this.TruckObj != null)
            {
                this.TruckObj.GetSerialization(oXmlTextWriter);
            }

            oXmlTextWriter.WriteEndElement();
            // Flushing and closing before reading the builder makes sure every buffered element,
            // including the closing shipment tag, is in the returned string.
            oXmlTextWriter.Flush();
            oXmlTextWriter.Close();

            return oStringBuilder.ToString();
        }
		#endregion

		#region constructor
		/// <summary>
		/// A new shipment starts with an empty group list rather than null, so the totals getters
		/// and GetSerialization work on it straight away. Dates start at DateTime.MinValue, GUIDs
		/// at Guid.Empty and Name at "Unassigned". Fields not assigned here keep the language
		/// defaults of 0 or false.
		/// </summary>
		public Shipment()
		{
			m_bStatusAction = false;

			m_iShipmentID = 0;
			m_nShipmentNumber = 0;
			m_sName = "Unassigned";
			m_sNotes = "";
			m_eStatus = ShipmentStatus.NotLoaded;
			m_dtCreationDate = DateTime.MinValue;
			m_dtShipDate = DateTime.MinValue;
			m_dtLoadDate = DateTime.MinValue;
			m_dtReturnDate = DateTime.MinValue;

			m_gShippingMethodID = Guid.Empty;
			m_sShippingMethod = "";

			m_gShippingZoneID = Guid.Empty;
			m_sShippingZone = "";

            m_sTrackingNumber = "";

			m_eWeightType = WeightType.lb;

			m_fTotalWOWeight = 0;
			m_fTotalWOCount = 0;
			m_fTotalWindowCount = 0;

			m_bIsFinishPlanning = false;

			m_iTruckingID = 0;
			m_sTrailerType = "";
			m_fTrailerCapacity = 0;
			m_iBranchID = 0;
            m_iReceivingBranchID = 0;
			m_oTruck = null;

			m_alWOGroups = new WorkOrderGroupList();
            m_dtLastUpdated = DateTime.MinValue;
            m_fActualTrailerCapacity = 0;
            m_dActualTrailerAreaCapacity = 0;
            m_dTrailerAreaCapacity = 0;
            m_eInternalShipmentStatus = ZALDETIA.SchedulerNET.InternalShipmentStatus.NotInternal;
		}


        /// <summary>
        /// Copies through the public properties, so derived getters run on the source.
        /// TotalWOWeight yields ActualTrailerCapacity, TotalWOCount is recomputed from the groups,
        /// and the computed OverCapacity value is stored as the clone's flag.
        /// </summary>
        public Shipment CloneMe()
        {
            Shipment oShipment = new Shipment();
            oShipment.ID = this.ID;
            oShipment.ShipmentNumber = this.ShipmentNumber;
            oShipment.Name = this.Name;
            oShipment.Notes = this.Notes;
            oShipment.Status = this.Status;
            oShipment.CreationDate = this.CreationDate;
            oShipment.ShipDate = this.ShipDate;
            oShipment.LoadDate = this.LoadDate;
            oShipment.ReturnDate = this.ReturnDate;
            oShipment.ShippingMethodID = this.ShippingMethodID;
            oShipment.ShippingMethod = this.ShippingMethod;
            oShipment.ShippingZoneID = this.ShippingZoneID;
            oShipment.ShippingZone = this.ShippingZone;
            oShipment.TrackingNumber = this.TrackingNumber;
            oShipment.WeightType = this.WeightType;
            oShipment.TotalWOWeight = this.TotalWOWeight;
            oShipment.TotalWOCapacity = this.TotalWOCapacity;
            oShipment.TotalWOCount = this.TotalWOCount;
            oShipment.IsFinishPlanning = this.IsFinishPlanning;
            oShipment.TotalWindowCount = this.TotalWindowCount;
            oShipment.TruckingID = this.TruckingID;
            oShipment.TrailerType = this.TrailerType;
            oShipment.TrailerCapacity = this.TrailerCapacity;
            oShipment.BranchID = this.BranchID;
            // Groups and truck are cloned instead of shared, so editing the copy's work orders or
            // truck does not touch the original; a null group list on the source throws here.
            oShipment.WorkOrderGroups = this.WorkOrderGroups.CloneMe();
            if(this.TruckObj != null)
            {
                oShipment.TruckObj = this.TruckObj.CloneMe();
            }
            oShipment.LastUpdated = this.LastUpdated;
            oShipment.ActualTrailerCapacity = this.ActualTrailerCapacity;
            oShipment.OverCapacity = this.OverCapacity;
            oShipment.ActualTrailerAreaCapacity = this.ActualTrailerAreaCapacity;
            oShipment.TrailerAreaCapacity = this.TrailerAreaCapacity;
            oShipment.InternalShipmentStatus = this.InternalShipmentStatus;
            oShipment.ReceivingBranchID = this.ReceivingBranchID;
            return oShipment;
        }
		#endregion

		#region Data Properties

        private string m_sShippingBranchName = string.Empty;
        public string ShippingBranchName { get { return m_sShippingBranchName; } set { m_sShippingBranchName = value; } }

        private string m_sReceivingBranchName = string.Empty;
        public string ReceivingBranchName { get { return m_sReceivingBranchName; } set { m_sReceivingBranchName = value; } }

        public InternalShipmentStatus InternalShipmentStatus { get { return m_eInternalShipmentStatus; } set { m_eInternalShipmentStatus = value; } }

        /// <summary>
        /// True for every status other than NotInternal.
        /// </summary>
        public bool IsInternal { get { return (m_eInternalShipmentStatus == InternalShipmentStatus.NotInternal ? false : true); } }

        public int ReceivingBranchID { get { return m_iReceivingBranchID; } set { m_iReceivingBranchID = value; } }

        public decimal ActualTrailerAreaCapacity { get { return m_dActualTrailerAreaCapacity; } set { m_dActualTrailerAreaCapacity = value; } }

        public decimal TrailerAreaCapacity { get { return m_dTrailerAreaCapacity; } set { m_dTrailerAreaCapacity = value; } }

        /// <summary>
        /// With groups present the result is computed, for example capacity 1000 and actual 1200
        /// gives true, but capacity 0 and actual 1200 gives false because a zero capacity never
        /// counts as exceeded. With an empty list the stored flag is returned, and with a null list
        /// the result is false. ActualTrailerCapacity is not refreshed here, so call
        /// SetActualTrailerCapacity after changing work orders.
        /// </summary>
        public bool OverCapacity
        {
            get
            {
                bool OverCap=false;
                if (this.WorkOrderGroups != null)
                {
                    if(this.WorkOrderGroups.Count > 0 )
                    {
                        if (this.ActualTrailerCapacity > this.TrailerCapacity && this.TrailerCapacity > 0)
                        {
                            OverCap = true;
                        }
                    }
                    else
                    {
                        OverCap = m_OverCapacity;
                    }
                }

                return OverCap;
            }
            set { m_OverCapacity = value; }
        }


		/// <summary>
		/// Lists and displays show the shipment number, so a new instance shows "0".
		/// </summary>
		public override string ToString()
		{
			return m_nShipmentNumber.ToString();
		}

		/// <summary>
		/// Returns the sum of each group's TotalWindowCount without storing it, for example groups
		/// with 3 and 5 windows give 8; a null list gives 0.
		/// </summary>
		private int SetTotalWindowCount()
		{
			int iWindowEntries = 0;

			if (this.WorkOrderGroups != null)
			{
				for (int j = 0; j < this.WorkOrderGroups.Count; j++)
				{
					WorkOrderGroup oGroup = this.WorkOrderGroups[j];
					iWindowEntries += oGroup.TotalWindowCount;
				}
			}

			return iWindowEntries;
		}
        /// <summary>
        /// Adds TotalWeight over every work order in every group and stores it as
        /// ActualTrailerCapacity, for example orders of 200, 300 and 150 give 650. OverCapacity and
        /// TotalWOWeight read the stored value, so this must run after the groups change. A null
        /// group list stores 0.
        /// </summary>
        public void SetActualTrailerCapacity()
        {
            double dWeight = 0;
            if (this.WorkOrderGroups != null)
            {
                for (int j = 0; j < this.WorkOrderGroups.Count; j++)
                {
                    WorkOrderGroup oGroup = this.WorkOrderGroups[j];
                    for(int i = 0; i < oGroup.WorkOrders.Count;i++)
                    {
                        WorkOrder oWO = oGroup.WorkOrders[i];
                        dWeight += oWO.TotalWeight;
                    }
                    
                }
            }
            this.ActualTrailerCapacity = dWeight;
        }
		/// <summary>
		/// Stores the sum of the groups' Quantity through the TotalWOCount setter, for example
		/// quantities 2 and 4 give 6; a null group list stores 0.
		/// </summary>
		private void SetTotalWOCount()
		{
			double iWOCount = 0;

			if (this.WorkOrderGroups != null)
			{
				for (int j = 0; j < this.WorkOrderGroups.Count; j++)
				{
					WorkOrderGroup oGroup = this.WorkOrderGroups[j];
					iWOCount += oGroup.Quantity;
				}
			}

			TotalWOCount = iWOCount;
		}

		/// <summary>
		/// With at least one group the count is recomputed and cached on each read, so a value
		/// assigned while groups exist is lost. With an empty or null list the last assigned or
		/// restored value is returned unchanged.
		/// </summary>
		public int TotalWindowCount
		{
			get
			{
				if (this.WorkOrderGroups != null && this.WorkOrderGroups.Count > 0)
				{
					int i = SetTotalWindowCount();
					if (i != m_fTotalWindowCount)
					{
						m_fTotalWindowCount = i;
					}
				}

				return m_fTotalWindowCount;
			}

			set
            {
                m_fTotalWindowCount = value;
            }
		}

		public int ID
		{
			get{return m_iShipmentID;}
			set{m_iShipmentID = value;}
		}

		public bool StatusAction
		{
			get {return m_bStatusAction;}
			set {m_bStatusAction = value;}
		}

		public int ShipmentNumber
		{
			get{return m_nShipmentNumber;}
			set{m_nShipmentNumber = value;}
		}
    
		public string Name
		{
			get{return m_sName;}
			set{m_sName = value;}
		}
    
		public string Notes
		{
			get{return m_sNotes;}
			set{m_sNotes = value;}
		}
    
		public ShipmentStatus Status
		{
			get{return m_eStatus;}
			set{m_eStatus = value;}
		}
    
		public DateTime CreationDate
		{
			get{return m_dtCreationDate;}
			set{m_dtCreationDate = value;}
		}
    
		public DateTime ShipDate
		{
			get{return m_dtShipDate;}
			set{m_dtShipDate = value;}
		}
    
		public DateTime LoadDate
		{
			get{return m_dtLoadDate;}
			set{m_dtLoadDate = value;}
		}
    
		public DateTime ReturnDate
		{
			get{return m_dtReturnDate;}
			set{m_dtReturnDate = value;}
		}
    
		public Guid ShippingMethodID
		{
			get{return m_gShippingMethodID;}
			set{m_gShippingMethodID = value;}
		}
    
		public string ShippingMethod
		{
			get{return m_sShippingMethod;}
			set{m_sShippingMethod = value;}
		}
    
		public Guid ShippingZoneID
		{
			get{return m_gShippingZoneID;}
			set{m_gShippingZoneID = value;}
		}
    
		public string ShippingZone
		{
			get{return m_sShippingZone;}
			set{m_sShippingZone = value;}
		}

        public string TrackingNumber
        {
            get { return m_sTrackingNumber; }
            set { m_sTrackingNumber = value; }
        }
    
		public WeightType WeightType
		{
			get{return m_eWeightType;}
			set{m_eWeightType = value;}
		}
    
		/// <summary>
		/// The getter first copies ActualTrailerCapacity into the backing field, so reads report
		/// the last SetActualTrailerCapacity result, not the value last assigned here.
		/// </summary>
		public double TotalWOWeight
		{
			get{m_fTotalWOWeight = m_fActualTrailerCapacity; return m_fTotalWOWeight;}
			set{m_fTotalWOWeight = value;}
		}
    
		/// <summary>
		/// Reads report the current TrailerCapacity, for example 1000 for a 1000 capacity trailer,
		/// whatever was last assigned through this property.
		/// </summary>
		public double TotalWOCapacity
		{
			get{m_fTotalWOWeight = this.TrailerCapacity; return m_fTotalWOWeight;}
			set{m_fTotalWOCapacity = value;}
		}
    
		/// <summary>
		/// Every read recomputes from the groups, so a null group list reads as 0 even after a
		/// non-zero value was assigned.
		/// </summary>
		public double TotalWOCount
		{
			get{SetTotalWOCount();return m_fTotalWOCount;}
			set{m_fTotalWOCount = value;}
		}
    
		public bool IsFinishPlanning
		{
			get{return m_bIsFinishPlanning;}
			set{m_bIsFinishPlanning = value;}
		}

		public int BranchID
		{
			get{return m_iBranchID;}
			set{m_iBranchID = value;}
		}

		/// <summary>
		/// Excluded from the reflected properties here; GetSerialization writes it as a truck child
		/// element only when it is not null.
		/// </summary>
		[SerializationAttribute(false)]
		public Truck TruckObj
		{
			get{return m_oTruck;}
			set{m_oTruck = value;}
		}

		/// <summary>
		/// Excluded from the reflected properties here and written inside the
		/// shipmentworkordergroups wrapper instead.
		/// </summary>
		[SerializationAttribute(false)]
		public WorkOrderGroupList WorkOrderGroups
		{
			get{return m_alWOGroups;}
			set{m_alWOGroups = value;}
		}
    
		public int TruckingID
		{
			get{return m_iTruckingID;}
			set{m_iTruckingID = value;}
		}
    
		public string TrailerType
		{
			get{return m_sTrailerType;}
			set{m_sTrailerType = value;}
		}
    
		public double TrailerCapacity
		{
			get{return m_fTrailerCapacity;}
			set{m_fTrailerCapacity = value;}
		}
        public double ActualTrailerCapacity
        {
            get { return m_fActualTrailerCapacity; }
            set { m_fActualTrailerCapacity = value; }
        }
    
		public DateTime LastUpdated { get { return m_dtLastUpdated; } set { m_dtLastUpdated = value; } }

        private bool m_bHasReturns;
        public bool HasReturns
        {
            get
            {
                return m_bHasReturns;
            }
            set
            {
                m_bHasReturns = value;
            }
        }
		#endregion
	}

	
	/// <summary>
	/// Clones each shipment in order into a new list, so the two lists share no Shipment objects; a
	/// null entry would throw on CloneMe.
	/// </summary>
	public class ShipmentList : System.Collections.Generic.List<Shipment>
	{
        public ShipmentList CloneMe()
        {
            ShipmentList cl_ShipmentList = new ShipmentList();
            
            foreach(Shipment cl_Shipment in this)
            {
                cl_ShipmentList.Add(cl_Shipment.CloneMe());
            }

            return cl_ShipmentList;
        }
	}


	/// <summary>
	/// Recurring shipment plan that stores ship, load and return as day numbers instead of dates,
	/// and holds shipping method and zone objects instead of ID and name pairs. It has no
	/// serialization or clone support, and its strings start as null, not empty.
	/// </summary>
	public class WeeklyShipment
	{
		#region Data Members
		private int			m_iShipmentNumber;
		private string		m_sName;
		private string		m_sNotes;
		private ShipmentStatus	m_eStatus;
		private DateTime	m_dtCreationDate;
		private int         m_iShipDay;
		private int			m_iLoadDay;
		private int			m_iReturnDay;
		private ZALDETIA.CommonLibrary.Scheduling.ShippingMethod   m_oShippingMethod;
		private ZALDETIA.CommonLibrary.Scheduling.ShippingZone     m_oShippingZone;
		private WeightType	m_eWeightType;
		private int			m_iTruckingID;
		private string		m_sTrailerType;
		private double		m_fTrailerCapacity;
		private int			m_iBranchID;
		private Truck		m_oTruck;
        private DateTime	m_dtLastUpdated;

        public int ReceivingBranchID { get; set; }

        public InternalShipmentStatus InternalShipmentStatus { get; set; }

		#endregion

		#region Constructor
		public WeeklyShipment()
		{
			m_iShipmentNumber = 0;
			m_sName = null;
			m_sNotes = null;
			m_eStatus = ShipmentStatus.NotLoaded ;
			m_dtCreationDate = DateTime.MinValue;
			// Day numbers start at -1 rather than 0.
			m_iShipDay = -1;
			m_iLoadDay = -1;
			m_iReturnDay = -1;
			m_oShippingMethod = null;
			m_oShippingZone = null;
			// Weight unit starts as Other here, while a new Shipment starts with lb.
			m_eWeightType = WeightType.Other;
			m_iTruckingID = 0;
			m_sTrailerType = null;
			m_fTrailerCapacity = 0;
			m_iBranchID = 0;
			m_oTruck = null;
            m_dtLastUpdated = DateTime.MinValue;
            ReceivingBranchID = 0;
            this.InternalShipmentStatus = ZALDETIA.SchedulerNET.InternalShipmentStatus.NotInternal;
		}
		#endregion

		#region Data Properties
		public int ShipmentNumber
		{
			get{return m_iShipmentNumber;}
			set{m_iShipmentNumber = value;}
		}
    
		public string Name
		{
			get{return m_sName;}
			set{m_sName = value;}
		}
    
		public string Notes
		{
			get{return m_sNotes;}
			set{m_sNotes = value;}
		}
    
		public ShipmentStatus Status
		{
			get{return m_eStatus;}
			set{m_eStatus = value;}
		}
    
		public DateTime CreationDate
		{
			get{return m_dtCreationDate;}
			set{m_dtCreationDate = value;}
		}
    
		public int ShipDay
		{
			get{return m_iShipDay;}
			set{m_iShipDay = value;}
		}
    
		public int LoadDay
		{
			get{return m_iLoadDay;}
			set{m_iLoadDay = value;}
		}
    
		public int ReturnDay
		{
			get{return m_iReturnDay;}
			set{m_iReturnDay = value;}
		}
    
		public ZALDETIA.CommonLibrary.Scheduling.ShippingMethod ShippingMethod
		{
			get{return m_oShippingMethod;}
			set{m_oShippingMethod = value;}
		}
    
		public ZALDETIA.CommonLibrary.Scheduling.ShippingZone ShippingZone
		{
			get{return m_oShippingZone;}
			set{m_oShippingZone = value;}
		}

		public WeightType WeightType
		{
			get{return m_eWeightType;}
			set{m_eWeightType = value;}
		}

		public int BranchID
		{
			get{return m_iBranchID;}
			set{m_iBranchID = value;}
		}

		public Truck TruckObj
		{
			get{return m_oTruck;}
			set{m_oTruck = value;}
		}

		public int TruckingID
		{
			get{return m_iTruckingID;}
			set{m_iTruckingID = value;}
		}
    
		public string TrailerType
		{
			get{return m_sTrailerType;}
			set{m_sTrailerType = value;}
		}
    
		public double TrailerCapacity
		{
			get{return m_fTrailerCapacity;}
			set{m_fTrailerCapacity = value;}
		}
    
		public DateTime LastUpdated { get { return m_dtLastUpdated; } set { m_dtLastUpdated = value; } }
		#endregion
    }

	#region 3.3 Classes

	/// <summary>
	/// ToString returns Name, so a packaging entry displays by name and shows an empty string until
	/// one is set.
	/// </summary>
	public class Packaging
	{
		private int m_PackagingID;
		private string m_Name = string.Empty;
		private double m_Weight;

		public Packaging() { }

		public override string ToString()
		{
			return this.m_Name;
		}

		public int PackagingID
		{
			get{return m_PackagingID;}
			set{m_PackagingID = value;}
		    
		}

		public string Name
		{
			get{return m_Name;}
			set{m_Name = value;}
		}

		public double Weight
		{
			get{return m_Weight;}
			set{m_Weight = value;}
		}
	}

	/// <summary>
	/// The constructor creates empty step, BOM and MBOM collections, so callers can add to them
	/// without null checks; the four report fields stay null until set.
	/// </summary>
	public class SubAssembly
	{
		private string m_sAssemblyName;
		private WorkstationList m_oWorkCenterSteps;
        private BOMItemList m_oBOMs;
		private List<MBOMItem> m_oMBOMs;

		private string m_sReportField1;
		private string m_sReportField2;
		private string m_sReportField3;
		private string m_sReportField4;

		public string Name
		{
			get{return m_sAssemblyName;}
			set{m_sAssemblyName = value;}
		}

		public WorkstationList WorkCenterSteps
		{
			get{return m_oWorkCenterSteps;}
			set{m_oWorkCenterSteps = value;}
		}

        public BOMItemList BOM
		{
			get{return m_oBOMs;}
			set{m_oBOMs = value;}
		}

		public List<MBOMItem> MBOM
		{
			get{return m_oMBOMs;}
			set{m_oMBOMs = value;}
		}

		public string ReportField1
		{
			get{return m_sReportField1;}
            set{m_sReportField1 = value;}
		}

		public string ReportField2
		{
			get{return m_sReportField2;}
			set{m_sReportField2 = value;}
		}

		public string ReportField3
		{
			get{return m_sReportField3;}
			set{m_sReportField3 = value;}
		}

		public string ReportField4
		{
			get{return m_sReportField4;}
			set{m_sReportField4 = value;}
		}

		public SubAssembly()
		{
			m_sAssemblyName = "";
			m_oWorkCenterSteps = new WorkstationList();
			m_oBOMs = new BOMItemList();
		    m_oMBOMs = new List<MBOMItem>();
        }
	}

	/// <summary>
	/// The parameterless constructor gives each instance a fresh GUID string as its ID, while the
	/// two-argument constructor takes the caller's ID as-is; TableSortTables is an untyped
	/// ArrayList, so callers must cast its items.
	/// </summary>
	public class TableSort
	{
		private string	m_gTableSortID;
		private string	m_sTableSortName;
		private ArrayList m_oTableSortTables;

		public TableSort()
		{
			m_gTableSortID = Guid.NewGuid().ToString();
			m_sTableSortName = "";
			m_oTableSortTables = new ArrayList();
		}

		public TableSort(string TableSortID, string Name)
		{
			m_gTableSortID = TableSortID;
			m_sTableSortName = Name;
			m_oTableSortTables = new ArrayList();
		}

		public string ID
		{
			get{return m_gTableSortID;}
			set{m_gTableSortID = value;}
		}

		public string Name
		{
			get{return m_sTableSortName;}
			set{m_sTableSortName = value;}
		}

		public ArrayList TableSortTables
		{
			get{return m_oTableSortTables;}
			set{m_oTableSortTables = value;}
		}

	}

	/// <summary>
	/// Each new instance gets a fresh GUID string as TableID, and LineItems is an untyped
	/// ArrayList.
	/// </summary>
	public class TableSortTable
	{
		private string		m_gTableID;
		private string		m_sTableName;
		private ArrayList	m_oLineItems;

		public TableSortTable()
		{
			m_gTableID = Guid.NewGuid().ToString();
			m_sTableName = "";
			m_oLineItems = new ArrayList();
		}

		public string TableID
		{
			get{return m_gTableID;}
			set{m_gTableID = value;}
		}

		public string Name
		{
			get{return m_sTableName;}
			set{m_sTableName = value;}
		}

		public ArrayList LineItems
		{
			get{return m_oLineItems;}
			set{m_oLineItems = value;}
		}
	}

	public class Truck:BaseSerialization
	{
        #region Methods
        /// <summary>
        /// Writes into the caller's writer inside a truck element, so a shipment or truck list can
        /// nest it directly; the caller owns flushing and closing the writer.
        /// </summary>
        public void GetSerialization(XmlWriter oXmlTextWriter)
        {
            oXmlTextWriter.WriteStartElement("truck");

            PropertyInfo[] arrProperties = this.GetType().GetProperties();
            base.GetSerialization(oXmlTextWriter, this.GetType(), this, arrProperties);

            oXmlTextWriter.WriteEndElement();
            
        }

        /// <summary>
        /// Expects the truck element as produced by GetSerialization; the base method's success
        /// result is ignored, so a failed load leaves the constructor defaults in place.
        /// </summary>
        public void LoadSerialization(string sXml)
        {
            PropertyInfo[] arrProperties = this.GetType().GetProperties();
            base.LoadSerialization(sXml, this.GetType(), this, arrProperties);
        }
        #endregion


        #region constructor
        /// <summary>
        /// Text fields start with placeholder values, and both Capacity and AreaCapacity start at
        /// 0; BranchID starts at 0 and BranchName at null.
        /// </summary>
        public Truck()
		{
			m_iID = 0;
			m_sName = "TruckName";
			m_sVinNumber = "####-####-####-####-#";
			m_sPlateNumber = "###-###";
			m_sSize = "500 lb";
			m_sType = "30 ft";
			m_fCapacity = 0;
			m_bIsDeleted = false;
			m_AreaCapacity = 0;
		}

        /// <summary>
        /// Builds an independent copy by assigning each public property; all are value types or
        /// strings, so nothing is shared between the copies.
        /// </summary>
        public Truck CloneMe()
        {
            Truck oTruck = new Truck();
            oTruck.ID = this.ID;
            oTruck.Name = this.Name;
            oTruck.VinNumber = this.VinNumber;
            oTruck.PlateNumber = this.PlateNumber;
            oTruck.Size = this.Size;
            oTruck.Type = this.Type;
            oTruck.Capacity = this.Capacity;
            oTruck.IsDeleted = this.IsDeleted;
            oTruck.AreaCapacity = this.AreaCapacity;
            oTruck.BranchID = this.BranchID;
            oTruck.BranchName = this.BranchName;
            return oTruck;
        }
        #endregion
        #region Data Properties
        private string m_sBranchName;
        public string BranchName
        {
            get { return m_sBranchName; }
            set { m_sBranchName = value; }
        }

        private int m_iBranchID;
        public int BranchID
        {
            get { return m_iBranchID; }
            set { m_iBranchID = value; }
        }

        private decimal m_AreaCapacity;
        public decimal AreaCapacity
        {
            get { return m_AreaCapacity; }
            set { m_AreaCapacity = value; }
        }
		#endregion



		private int m_iID;

		public int ID
		{
			get{return m_iID;}
			set{m_iID = value;}
		}

		private string m_sName;

		public string Name
		{
			get{return m_sName;}
			set{m_sName = value;}
		}
    
		private string m_sVinNumber;

		public string VinNumber
		{
			get{return m_sVinNumber;}				
			set{m_sVinNumber = value;}
		}
    
		private string m_sPlateNumber;

		public string PlateNumber
		{
			get{return m_sPlateNumber;}
			set{m_sPlateNumber = value;}
		}
    
		private string m_sSize;
		public string Size
		{
			get{return m_sSize;}
			set{m_sSize = value;}
		}
    
		private string m_sType;

		public string Type
		{
			get{return m_sType;}
			set{m_sType = value;}
		}
    
		private double m_fCapacity;

		public double Capacity
		{
			get{return m_fCapacity;}
			set{m_fCapacity = value;}
		}
    
		private bool m_bIsDeleted;
		public bool IsDeleted
		{
			get{return m_bIsDeleted;}
			set{m_bIsDeleted = value;}
		}
	}

	/// <summary>
	/// Serializes as a trucklist element with a Version attribute, the list's reflected properties
	/// and a trucks element holding one truck element per entry. A BaseSerialization helper is
	/// created at the start of each call and dropped at its end.
	/// </summary>
	public class TruckList:List<Truck>
	{
		private const int m_iSerializationVersion = 1;
		private BaseSerialization m_oBaseSerialization;
        /// <summary>
        /// Trucks found in the XML are appended to whatever the list already holds, so loading
        /// twice without clearing duplicates them; nothing is added when the base pass reports
        /// failure.
        /// </summary>
        public void LoadSerialization(string sXML)
        {
            if (m_oBaseSerialization == null)
            {
                m_oBaseSerialization = new BaseSerialization();
            }
            PropertyInfo[] arrProperties = this.GetType().GetProperties();

            if (m_oBaseSerialization.LoadSerialization(sXML, this.GetType(), this, arrProperties))
            {
                XmlDocument oDomDoc = new XmlDocument();
                oDomDoc.XmlResolver = null;

                oDomDoc.LoadXml(sXML);
                XmlNodeList oElemList;

                //trucks
                oElemList = oDomDoc.SelectNodes("//trucklist/trucks/truck");
                for (int t = 0; t < oElemList.Count; t++)
                {
                    XmlNode oNode = oElemList[t];
                    Truck oTruck = new Truck();
                    oTruck.LoadSerialization(oNode.OuterXml);
                    this.Add(oTruck);
                }
                oElemList = null;
                oDomDoc = null;
            }

            // The helper is released whether or not the load succeeded, so each call starts with a
            // fresh instance.
            m_oBaseSerialization = null;
        }


        /// <summary>
        /// An empty list still writes an empty trucks element, which LoadSerialization reads back
        /// as no trucks.
        /// </summary>
        public string GetSerialization()
        {
            if (m_oBaseSerialization == null)
            {
                m_oBaseSerialization = new BaseSerialization();
            }

            StringBuilder oStringBuilder = new StringBuilder();
            XmlWriter oXmlTextWriter = XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());

            oXmlTextWriter.WriteStartElement("trucklist");
            oXmlTextWriter.WriteAttributeString("Version", m_iSerializationVersion.ToString());

            PropertyInfo[] arrProperties = this.GetType().GetProperties();
            m_oBaseSerialization.GetSerialization(oXmlTextWriter, this.GetType(), this, arrProperties);

            oXmlTextWriter.WriteStartElement("trucks", null);
            foreach (Truck oTruck in this)
            {
                oTruck.GetSerialization(oXmlTextWriter);
            }
            oXmlTextWriter.WriteEndElement();

            oXmlTextWriter.WriteEndElement();
            oXmlTextWriter.Flush();
            oXmlTextWriter.Close();

            m_oBaseSerialization = null;

            return oStringBuilder.ToString();
        }
    }
	#endregion
}
