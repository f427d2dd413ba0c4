namespace WeltaRia
{
	using System.Collections;
	using ZALDETIA.CommonLibrary;

	/// <summary>
	/// Work center data holder: every member is a plain field or list behind a property, with no
	/// validation or derived values. Capacity here is float, while WorkStationMullGroup uses int
	/// for the same properties.
	/// </summary>
	public class WorkCenter : AWorkCenter
	{
		///<summary>
		///The id of the work center
		///</summary>
		private int m_iID;
		///<summary>
		///The name of the work center
		///</summary>
		private string m_sName;
		///<summary>
		///The collection of BOM's from the work center
		///</summary>
		private ArrayList m_alBoms;
		///<summary>
		///The collection of MBomParts in the work center
		///</summary>
		private ArrayList m_alMboms;
		///<summary>
		///The collection of WorkOrders from the work center
		///</summary>
		private ArrayList m_alWorkOrders;
		///<summary>
		///The collection of Instructions from the work center
		///</summary>
		private ArrayList instructions;
		///<summary>
		///The order number associated with this work center
		///</summary>
		private string m_sOrderNumber;
		///<summary>
		///The capacity currently being used by the work center
		///</summary>
		private float m_fCapacityUsed;
		///<summary>
		///The maximum capacity level for the work center
		///</summary>
		private float m_fMaxCapacity;
		///<summary>
		///The first report field on the work center
		///</summary>
		private string m_sReportField1;
		///<summary>
		///The second report field on the work center
		///</summary>
		private string m_sReportField2;
		///<summary>
		///The third report field on the work center
		///</summary>
		private string m_sReportField3;
		///<summary>
		///The fourth report field on the work center
		///</summary>
		private string m_sReportField4;
		///<summary>
		///The VSA library containing the Work center
		///</summary>
		private MIREVELLibrary libraryobject;
		///<summary>
		///The mull group that this work center is to being displayed in
		///</summary>
		private AMullWindowGroup mullgroup;
		///<summary>
		///The clientInfo that this work center is in
		///</summary>
		private ClientInfo oClientInfo;
		///<summary>
		///The sequence number of the work center
		///</summary>
		private string m_sSequence;
		///<summary>
		///The pieces per hour level of the work center
		///</summary>
		private string m_sPiecesPerHour;
		///<summary>
		///The department that the work center is located in
		///</summary>
		private string m_sDepartment;
		///<summary>
		///The center of the work center
		///</summary>
		private string m_sCenter;
		///<summary>
		///The machine of the work center
		///</summary>
		private string m_sMachine;
		///<summary>
		///The description of the work center
		///</summary>
		private string m_sDescription;
		///<summary>
		///The dictionary of the work center
		///</summary>
		private string m_sDictionary;
		///<summary>
		///The resource of the work center
		///</summary>
		private string m_sResource;
		///<summary>
		///The number of shifts level of the work center
		///</summary>
		private string m_sNumShifts;
		///<summary>
		///The setup hours level of the work center
		///</summary>
		private string m_sSetupHours;
		///<summary>
		///The optional field of the work center
		///</summary>
		private string m_sOptional;
		///<summary>
		///The lead time of the work center
		///</summary>
		private string m_sLeadTime;
		///<summary>
		///The crew number of the work center
		///</summary>
		private string m_sCrew;
		///<summary>
		///The warehouse number of the work center
		///</summary>
		private string m_sWarehouse;
		#region constructors
		///<summary>
		///The constructor for the WorkCenter
		///</summary>
		///<returns>N/A</returns>
		///<param name="N/A">This constructor takes no parameters</param>
		public WorkCenter()
		{
			// All four lists are created here so callers can add to BOM, MBomParts, Instructions
			// and WorkOrders without a null check on a new work center.
			this.m_alBoms = new ArrayList();
			this.m_alMboms = new ArrayList();
			this.instructions = new ArrayList();
			this.m_alWorkOrders = new ArrayList();
			// The routing text fields start as "" rather than null, so they can be compared or
			// concatenated at once. Name, OrderNumber and the four report fields are not set and
			// stay null until assigned.
			this.m_sSequence = "";
			this.m_sPiecesPerHour = "";
			this.m_sDepartment = "";
			this.m_sCenter = "";
			this.m_sMachine = "";
			this.m_sDescription = "";
			this.m_sDictionary = "";
			this.m_sResource = "";
			this.m_sNumShifts = "";
			this.m_sSetupHours = "";
			this.m_sOptional = "";
			this.m_sLeadTime = "";
			this.m_sCrew = "";
			this.m_sWarehouse = "";
		}
		#endregion constructors

		///<summary>
		///copies all of the current work estations values into a newly created work station
		///</summary>
		///<returns>a new work center</returns>
		///<param name="N/A">takes no parameters</param>
		public WorkCenter CloneMe()
		{
			// The clone starts from the constructor, so its BOM, MBomParts, Instructions and
			// WorkOrders lists are new and empty; none of the source's list contents are carried
			// over.
			WorkCenter oClone;
			oClone = new WorkCenter();
			oClone.ID = this.m_iID;
			// MullGroup is not assigned here, so the clone's MullGroup stays null until a caller
			// sets it.
			oClone.Name = this.m_sName;
			oClone.OrderNumber = this.m_sOrderNumber;
			// CapacityUsed is not checked against MaxCapacity, so a clone keeps whatever values
			// the source had, including a used value above the maximum.
			oClone.MaxCapacity = this.m_fMaxCapacity;
			oClone.CapacityUsed = this.m_fCapacityUsed;
			oClone.ReportField1 = this.m_sReportField1;
			oClone.ReportField2 = this.m_sReportField2;
			oClone.ReportField3 = this.m_sReportField3;
			oClone.ReportField4 = this.m_sReportField4;
			// clientInfo and LibraryObject are assigned by reference, so the clone and the source
			// share the same ClientInfo and library objects.
			oClone.clientInfo = this.oClientInfo;
			oClone.LibraryObject = this.libraryobject;
			// These properties read the same fields the constructor set to "", so they copy ""
			// rather than null unless a caller assigned null.
			oClone.Sequence = this.Sequence;
			oClone.PCSHR = this.PCSHR;
			oClone.Dept = this.Dept;
			oClone.Center = this.Center;
			oClone.Machine = this.Machine;
			oClone.Description = this.Description;
			oClone.Dict = this.Dict;
			oClone.Resource = this.Resource;
			oClone.NumberOfShifts = this.NumberOfShifts;
			oClone.SetupHours = this.SetupHours;
			oClone.Optional = this.Optional;
			oClone.LeadTime = this.LeadTime;
			oClone.Crew = this.Crew;
			oClone.Warehouse = this.Warehouse;
			return oClone;
		}

		#region Properties
		///<summary>
		///Property for the ID
		///</summary>
		///<returns>the ID for the work center</returns>
		///<param name="value">sets the ID for the work center</param>
		public override int ID
		{
			get
			{
				return this.m_iID;
			}
			set
			{
				this.m_iID = value;
			}
		}
		///<summary>
		///Property for the mbom
		///</summary>
		///<returns>The mbom for the parts of the work center</returns>
		///<param name="value">sets the mbom for the parts of the work center</param>
		public override ArrayList MBomParts
		{
			get
			{
				return this.m_alMboms;
			}
			set
			{
				// The setter keeps the caller's list itself rather than a copy, so later changes
				// through either reference are visible in both. Assigning null makes the getter
				// return null.
				this.m_alMboms = value;
			}
		}
		///<summary>
		///property for the instructions
		///</summary>
		///<returns>the collection of instructions of the work center</returns>
		///<param name="value">sets the collection of instructions for the work center</param>
		public override ArrayList Instructions
		{
			get
			{
				return this.instructions;
			}
			set
			{
				// As with MBomParts, this stores the given list or null as is, replacing the one
				// made by the constructor.
				this.instructions = value;
			}
		}
		///<summary>
		///property for the order number of the work center
		///</summary>
		///<returns>the order number of the work center</returns>
		///<param name="value">sets the order number of the work center</param>
		public override string OrderNumber
		{
			get
			{
				return this.m_sOrderNumber;
			}
			set
			{
				this.m_sOrderNumber = value;
			}
		}
		///<summary>
		///property for report field 1
		///</summary>
		///<returns>report field 1</returns>
		///<param name="value">sets the 1st report field</param>
		public override string ReportField1
		{
			get
			{
				return this.m_sReportField1;
			}
			set
			{
				this.m_sReportField1 = value;
			}
		}
		///<summary>
		///property for the workorder collection
		///</summary>
		///<returns>the collection of workorders from the work center</returns>
		///<param name="value">sets the collection of work orders for the work center</param>
		public override ArrayList WorkOrders
		{
			get
			{
				return this.m_alWorkOrders;
			}
			set
			{
				// The getter then returns exactly the list or null passed in, so code reading
				// WorkOrders must allow for null once this setter has been used.
				this.m_alWorkOrders = value;
			}
		}
		///<summary>
		///property for report field 2
		///</summary>
		///<returns>report field 2</returns>
		///<param name="value">sets the 2nd report field</param>
		public override string ReportField2
		{
			get
			{
				return this.m_sReportField2;
			}
			set
			{
				this.m_sReportField2 = value;
			}
		}
		///<summary>
		///property for report  field 3
		///</summary>
		///<returns>report field 3</returns>
		///<param name="value">sets the 3rd report field</param>
		public override string ReportField3
		{
			get
			{
				return this.m_sReportField3;
			}
			set
			{
				this.m_sReportField3 = value;
			}
		}
		///<summary>
		///property for report field 4
		///</summary>
		///<returns>report field 4</returns>
		///<param name="value">sets the 4th report field</param>
		public override string ReportField4
		{
			get
			{
				return this.m_sReportField4;
			}
			set
			{
				this.m_sReportField4 = value;
			}
		}
		///<summary>
		///property for the capacity currently being used by the work center
		///</summary>
		///<returns>the capacity currently being used by the work center</returns>
		///<param name="value">sets the capacity currently being used by the work center</param>
		public override float CapacityUsed
		{
			get
			{
				return this.m_fCapacityUsed;
			}
			set
			{
				this.m_fCapacityUsed = value;
			}
		}
		///<summary>
		///property for the maximum capacity level of the work center
		///</summary>
		///<returns>the maximum capacity level of the work center</returns>
		///<param name="value">sets the maximum capacity level of the work center</param>
		public override float MaxCapacity
		{
			get
			{
				return this.m_fMaxCapacity;
			}
			set
			{
				this.m_fMaxCapacity = value;
			}
		}
		///<summary>
		///property for the name of the work center
		///</summary>
		///<returns>the name of the work center</returns>
		///<param name="value">sets the name of the work center</param>
		public override string Name
		{
			get
			{
				return this.m_sName;
			}
			set
			{
				this.m_sName = value;
			}
		}
		///<summary>
		///property for the BOM collection
		///</summary>
		///<returns>the colection of BOM's of the work center</returns>
		///<param name="value">sets the collection of BOM's of the work center</param>
		public override ArrayList BOM
		{
			get
			{
				return this.m_alBoms;
			}
			set
			{
				// The caller's list is shared, not copied, and null is accepted.
				this.m_alBoms = value;
			}
		}
		///<summary>
		///property for the mull group of the work center
		///</summary>
		///<returns>the name of the mull group that the work center is a part of</returns>
		///<param name="value">sets the mull group of the work center</param>
		public override AMullWindowGroup MullGroup
		{
			get
			{
				return this.mullgroup;
			}
			set
			{
				this.mullgroup = value;
			}
		}
		///<summary> 
		///Property that represents the user's clientInfo
		///</summary>
		///<returns>user's clientInfo</returns>
		public override ClientInfo clientInfo
		{
			get
			{
				return this.oClientInfo;
			}
			set
			{
				this.oClientInfo = value;
			}
		}
		///<summary>
		///this property sets and gets the library object
		///</summary>
		///<returns>Gets the library object of the work center</returns>
		///<param name="value">sets the library object of the work center</param>
		public override MIREVELLibrary LibraryObject
		{
			get
			{
				return this.libraryobject;
			}
			set
			{
				this.libraryobject = value;
			}
		}
		///<summary>
		///this property sets and gets the Sequence
		///</summary>
		///<returns>the Sequence of the workcenter</returns>
		///<param name="">sets the Sequence of the work center</param>
		public override string Sequence
		{
			get
			{
				return this.m_sSequence;
			}
			set
			{
				this.m_sSequence = value;
			}
		}
		///<summary>
		///property that sets and gets the PCSHR
		///</summary>
		///<returns>the PCSHR of the workcenter</returns>
		///<param name="">sets the PCSHR of the work center</param>
		public override string PCSHR
		{
			// PCSHR is backed by the pieces-per-hour field. It is stored as text, so any numeric
			// parsing is left to the caller.
			get
			{
				return this.m_sPiecesPerHour;
			}
			set
			{
				this.m_sPiecesPerHour = value;
			}
		}
		///<summary>
		///property that sets and gets the Dept
		///</summary>
		///<returns>the Dept of the workcenter</returns>
		///<param name="">sets the Dept of the work center</param>
		public override string Dept
		{
			get
			{
				return this.m_sDepartment;
			}
			set
			{
				this.m_sDepartment = value;
			}
		}
		///<summary>
		///property that sets and gets the Center
		///</summary>
		///<returns>the Center of the work center</returns>
		///<param name="">sets the Center of the work center</param>
		public override string Center
		{
			get
			{
				return this.m_sCenter;
			}
			set
			{
				this.m_sCenter = value;
			}
		}
		///<summary>
		///property that sets and gets the Machine
		///</summary>
		///<returns>the Machine of the work center</returns>
		///<param name="">sets the Machine of the work center</param>
		public override string Machine
		{
			get
			{
				return this.m_sMachine;
			}
			set
			{
				this.m_sMachine = value;
			}
		}
		///<summary>
		///property that sets and gets the Description
		///</summary>
		///<returns>the Description of the work center</returns>
		///<param name="">sets the Description of the work center</param>
		public override string Description
		{
			get
			{
				return this.m_sDescription;
			}
			set
			{
				this.m_sDescription = value;
			}
		}
		///<summary>
		///property that sets the Dict
		///</summary>
		///<returns>the Dict of the workcenter</returns>
		///<param name="">sets the Dict of the work center</param>
		public override string Dict
		{
			get
			{
				return this.m_sDictionary;
			}
			set
			{
				this.m_sDictionary = value;
			}
		}
		///<summary>
		///property that sets and gets the Resource
		///</summary>
		///<returns>the Resource of the work center</returns>
		///<param name="">sets the Resource of the work center</param>
		public override string Resource
		{
			get
			{
				return this.m_sResource;
			}
			set
			{
				this.m_sResource = value;
			}
		}
		///<summary>
		///property that sets the Number of shifts
		///</summary>
		///<returns>N/A</returns>
		///<param name="">sets the Number of shifts for the work center</param>
		public override string NumberOfShifts
		{
			get
			{
				return this.m_sNumShifts;
			}
			set
			{
				// Shifts, setup hours and lead time are stored as strings, so their format is not
				// checked here.
				this.m_sNumShifts = value;
			}
		}
		///<summary>
		///property that sets and gets the Setup Hours
		///</summary>
		///<returns>the Setup Hours of the work center</returns>
		///<param name="">sets the Setup Hours of the work center</param>
		public override string SetupHours
		{
			get
			{
				return this.m_sSetupHours;
			}
			set
			{
				this.m_sSetupHours = value;
			}
		}
		///<summary>
		///property that sets and gets the Optional field
		///</summary>
		///<returns>the Optional field of the work center</returns>
		///<param name="">sets the Optional field of the work center</param>
		public override string Optional
		{
			get
			{
				return this.m_sOptional;
			}
			set
			{
				this.m_sOptional = value;
			}
		}
		///<summary>
		///proeprty that sets and gets the Lead Time
		///</summary>
		///<returns>the Lead time of the workcenter</returns>
		///<param name="">sets the Lead time of the work center</param>
		public override string LeadTime
		{
			get
			{
				return this.m_sLeadTime;
			}
			set
			{
				this.m_sLeadTime = value;
			}
		}
		///<summary>
		///property that sets and gets the Crew
		///</summary>
		///<returns>the Crew of the work center</returns>
		///<param name="">sets the Crew of the work center</param>
		public override string Crew
		{
			get
			{
				return this.m_sCrew;
			}
			set
			{
				this.m_sCrew = value;
			}
		}
		///<summary>
		///property that sets and gets the Warehouse number
		///</summary>
		///<returns>the Warehouse number of the work center</returns>
		///<param name="">sets the Warehouse number of the work center</param>
		public override string Warehouse
		{
			get
			{
				return this.m_sWarehouse;
			}
			set
			{
				this.m_sWarehouse = value;
			}
		}
		#endregion properties

		///<summary>
		///this method checks to see what of the work station needs to be ported into the mullwindow table
		///</summary>
		///<returns>N/A</returns>
		///<param name="N/A">no parameters</param>
		public override void TransferSortLogic()
		{
		}

		///<summary>
		///the workcenter overwrite of sort me method
		///</summary>
		///<returns>N/A</returns>
		///<param name="">no parameters</param>
		public override void SortMe()
		{
		}
	}
}
