namespace WeltaRia
{
	using System.Collections;
	using ZALDETIA.CommonLibrary;


	/// <summary>
	/// Mull group version of the work station data holder. Its capacities are ints, unlike
	/// WorkCenter's floats, and there is no WorkOrders list or clone method.
	/// </summary>
	public class WorkStationMullGroup : AWorkStationMullGroup
	{
		private string name;
		private ArrayList boms;
		private MIREVELLibrary libraryobject;
		private ArrayList mbomparts;
		private ArrayList instructions;
		private string ordernumber;
		private string reportField1;
		private string reportField2;
		private string reportField3;
		private string reportField4;
		private int capacityused;
		private int maxcapacity;
		private ClientInfo oClientInfo;
		private AMullWindowGroup mullgroup;

		///<summary>
		///Constructor for the WorkStationMullGroup class
		///</summary>
		///<returns>N/A</returns>
		///<param></param>"This function takes no parameters"</param>
		public WorkStationMullGroup()
		{
			// Only the BOM, MBomParts and Instructions lists are created. Name, order number and
			// the report fields start as null, and capacities start at 0.
			this.boms = new ArrayList();
			this.mbomparts = new ArrayList();
			this.instructions = new ArrayList();
		}

		///<summary>
		///property for the mbom parts
		///</summary>
		///<returns>the mbom parts of the work center</returns>
		///<param name="N/A">sets the mbom parts of the work center</param>
		public override ArrayList MBomParts
		{
			get
			{
				return this.mbomparts;
			}
			set
			{
				// The given list is stored by reference, and null is accepted and returned by the
				// getter.
				this.mbomparts = value;
			}
		}

		///<summary>
		///property for the Instructions of the work center
		///</summary>
		///<returns>the instructions of the work center</returns>
		///<param name="N/A">sets the instructions of the work center</param>
		public override ArrayList Instructions
		{
			get
			{
				return this.instructions;
			}
			set
			{
				// The given list is stored by reference, and null is accepted and returned by the
				// getter.
				this.instructions = value;
			}
		}

		///<summary>
		///Property for the ordernumber of the work center
		///</summary>
		///<returns>the order number of the work center</returns>
		///<param name="N/A">sets the ordernumber of the work center</param>
		public override string OrderNumber
		{
			get
			{
				return this.ordernumber;
			}
			set
			{
				this.ordernumber = value;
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
		///Property for the reportField1
		///</summary>
		///<returns>ReportField1 of the work station</returns>
		///<param name="N/A">sets the reportField1 of the work station</param>
		public override string ReportField1
		{
			get
			{
				return this.reportField1;
			}
			set
			{
				this.reportField1 = value;
			}
		}

		///<summary>
		///property for the reportfield2
		///</summary>
		///<returns>ReportField2 of the work center</returns>
		///<param name="N/A">sets the ReportField2 of the work center</param>
		public override string ReportField2
		{
			get
			{
				return this.reportField2;
			}
			set
			{
				this.reportField2 = value;
			}
		}

		///<summary>
		///property for the report field3
		///</summary>
		///<returns>ReportField3 for the work center</returns>
		///<param name="N/A">sets ReportField3 for the work center</param>
		public override string ReportField3
		{
			get
			{
				return this.reportField3;
			}
			set
			{
				this.reportField3 = value;
			}
		}

		///<summary>
		///property for the report field4
		///</summary>
		///<returns>ReportField4 of the work center</returns>
		///<param name="N/A">sets ReportField4 of the work center</param>
		public override string ReportField4
		{
			get
			{
				return this.reportField4;
			}
			set
			{
				this.reportField4 = value;
			}
		}

		///<summary>
		///property for the CapacityUsed of the work center
		///</summary>
		///<returns>the CapacityUsed of the work center</returns>
		///<param name="N/A">sets the CapacityUsed of the work center</param>
		public override int CapacityUsed
		{
			get
			{
				return this.capacityused;
			}
			set
			{
				// No range check is made, and the value is not compared with MaxCapacity.
				this.capacityused = value;
			}
		}

		///<summary>
		///property for the MaxCapacity of the work center
		///</summary>
		///<returns>the max capacity of the work center</returns>
		///<param name="N/A">sets the max capacity of the work center</param>
		public override int MaxCapacity
		{
			get
			{
				return this.maxcapacity;
			}
			set
			{
				this.maxcapacity = value;
			}
		}

		///<summary>
		///Property for the name of the work station
		///</summary>
		///<returns>name of the work station</returns>
		///<param name="N/A">sets the name of the work station</param>
		public override string Name
		{
			get
			{
				return this.name;
			}
			set
			{
				this.name = value;
			}
		}

		///<summary>
		///Property for the Bom of the work station
		///</summary>
		///<returns>boms of the work station</returns>
		///<param name="N/A">sets the boms of the workstation</param>
		public override System.Collections.ArrayList BOM
		{
			get
			{
				return this.boms;
			}
			set
			{
				// This replaces the list made in the constructor with the caller's list, shared
				// rather than copied.
				this.boms = value;
			}
		}
		///<summary>
		///property for the mull group of the work center
		///</summary>
		///<returns>the mull group of the workcenter</returns>
		///<param name="N/A">sets the mull group of the work center</param>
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
		///property for the library object
		///</summary>
		///<returns>gets the library object</returns>
		///<param name="N/A">sets the library object of the workcenter</param>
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
		///Determines what should be kept and what should be thrown away 
		///</summary>
		///<returns>N/A</returns>
		///<param name="N/A">this function takes no parameters</param>
		public override void TransferSortLogic()
		{
		}
	}
}
