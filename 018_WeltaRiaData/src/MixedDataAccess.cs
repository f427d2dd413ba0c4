/*
 * Serves a LocalDataAccess in the Mixed mode by handing each overridden lookup to the matching
 * RemoteDataAccess method, together with a SQL connection and the ParadigmPlusAppConfig.
 * GetSQLConnection picks the connection from the requested type. The audit, lead time, shipping
 * branch, deferred conversion and transformation lookups ask for the Centerpoint type. The bill of
 * materials lookups ask for the Scheduler type, which also depends on the environment check. A new
 * SqlServerRetry is built on each call, so no connection object is shared between lookups.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using FENMERO.ParadigmSqlRetry.Policy;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace WeltaRia.Data
{
	/// <summary>
	/// This is a mixed format of data access.  IE, we may want information from ParadigmPlus or our Centerpoint database.
	/// </summary>
	public class MixedDataAccess : LocalDataAccess
	{
	    /// <summary>
	    /// Holds the cached result of the Calnovio check, so the check runs once per instance.
	    /// </summary>
	    private bool? _isCalnovioEnvironment;

		public MixedDataAccess()
			: base()
		{
		}

		/// <summary>
		/// Returns another MixedDataAccess, so any instance the base class builds through this
		/// override keeps the Mixed mode.
		/// </summary>
		protected override LocalDataAccess ConstructDataAccess()
		{
			return new MixedDataAccess();
		}

		public override DataAccessModes DataAccessMode
		{
			get { return DataAccessModes.Mixed; }
		}

		/// <summary>
		/// Returns null when no Centerpoint connection string is set, and for the schema, scheduler
		/// and inventory types when the environment is not Calnovio; callers receive that null
		/// as it is.
		/// </summary>
		private SqlServerRetry GetSQLConnection(SQLConnectionTypes type)
		{
			// Each case either returns a retry wrapper around m_sCenterPointDB or breaks out to
			// the final null; only the ParadigmPlus type throws.
			switch (type)
			{
				case SQLConnectionTypes.ParadigmPlus:
					// Asking for the ParadigmPlus type in this mode ends the call with an
					// InvalidOperationException rather than returning null.
					throw new InvalidOperationException(); // Not Supported on the legacy Paradigm DB
				case SQLConnectionTypes.Centerpoint:
					if (!String.IsNullOrEmpty(m_sCenterPointDB))
						return new SqlServerRetry(m_sCenterPointDB);
					break;
				// These three cases fall through to one body. The string check runs first, so an
				// empty m_sCenterPointDB returns null without running the environment check.
				case SQLConnectionTypes.FENMEROSchema:
				case SQLConnectionTypes.Scheduler:
				case SQLConnectionTypes.Inventory:
					// These connection types share the Centerpoint connection string but are only
					// available in a Calnovio environment.
					if(!String.IsNullOrEmpty(m_sCenterPointDB) && ApplicationDatabaseSchema.IsCalnovioEnvironment(m_sCenterPointDB, ref _isCalnovioEnvironment))
						return new SqlServerRetry(m_sCenterPointDB);
					break;
			}

			return null;
		}

		public override void AddAuditRecord(string Message)
		{
			// Whatever GetSQLConnection returns, including null, is passed on unchanged.
			RemoteDataAccess.AddAuditRecord(GetSQLConnection(SQLConnectionTypes.Centerpoint), ParadigmPlusAppConfig, Message);
		}

		public override int GetLeadTimeCodeValue(string LeadTimeCode)
		{
			// The lead time code string is passed through as given, and the int result comes
			// straight from RemoteDataAccess.
			return RemoteDataAccess.GetLeadTimeCodeValue(GetSQLConnection(SQLConnectionTypes.Centerpoint), ParadigmPlusAppConfig, LeadTimeCode);
		}

		public override Guid GetShippingBranchID(string branchName)
		{
			// The two branch lookups mirror each other through the Centerpoint connection: name to
			// ID here, and ID to name below.
			return RemoteDataAccess.GetShippingBranchID(GetSQLConnection(SQLConnectionTypes.Centerpoint), ParadigmPlusAppConfig, branchName);
		}

		public override string GetShippingBranchName(Guid id)
		{
			return RemoteDataAccess.GetShippingBranchName(GetSQLConnection(SQLConnectionTypes.Centerpoint), ParadigmPlusAppConfig, id);
		}

        protected override List<DeferredConversionData> GetDeferredConversionData()
        {
            // The field is passed by ref, so whichever list the remote call leaves in
            // m_lDeferredConversionData is the one returned, and it stays on the instance for
            // later calls.
            RemoteDataAccess.GetDeferredConversionData(GetSQLConnection(SQLConnectionTypes.Centerpoint), ParadigmPlusAppConfig, ref m_lDeferredConversionData);
            return m_lDeferredConversionData;
        }

        public override TransformationPKInfoList GetTransformationPKInfo()
        {
            return RemoteDataAccess.GetTransformationPKInfo(GetSQLConnection(SQLConnectionTypes.Centerpoint), ParadigmPlusAppConfig);	
        }
			
		#region BOM Data Access Methods

		/// <summary>
		/// Every BOM lookup below uses the Scheduler connection, so each gets a null connection
		/// outside a Calnovio environment.
		/// </summary>
		public override Object GetWorkstationForMultiLevelBom(string WorkstationName)
		{
			// Three overloads narrow the workstation lookup: by name alone here, then by
			// department and name, then by branch, department and name.
			return RemoteDataAccess.GetWorkstationForMultiLevelBom(GetSQLConnection(SQLConnectionTypes.Scheduler), ParadigmPlusAppConfig, WorkstationName);
		}

		public override Object GetWorkstationForMultiLevelBom(string DeptName, string WorkstationName)
		{
			return RemoteDataAccess.GetWorkstationForMultiLevelBom(GetSQLConnection(SQLConnectionTypes.Scheduler), ParadigmPlusAppConfig, DeptName, WorkstationName);
		}

        /// <summary>
        /// Marked obsolete and returns a Guid; GetWorkStationBranchV2 takes the same ID but returns
        /// an Object.
        /// </summary>
        [Obsolete]
		public override Guid GetWorkStationBranch(Int32 WorkStationID)
		{
			return RemoteDataAccess.GetWorkStationBranch(GetSQLConnection(SQLConnectionTypes.Scheduler), ParadigmPlusAppConfig, WorkStationID);
		}

        public override Object GetWorkStationBranchV2(Int32 WorkStationID)
        {
            return RemoteDataAccess.GetWorkStationBranchV2(GetSQLConnection(SQLConnectionTypes.Scheduler), ParadigmPlusAppConfig, WorkStationID);
        }

		public override Object GetWorkstationForMultiLevelBom(string BranchName, string DeptName, string WorkstationName)
		{
			return RemoteDataAccess.GetWorkstationForMultiLevelBom(GetSQLConnection(SQLConnectionTypes.Scheduler), ParadigmPlusAppConfig, BranchName, DeptName, WorkstationName);
		}

		public override Object GetMachineAndGroup(string MachineName, string MachineGroupName)
		{
			return RemoteDataAccess.GetMachineAndGroup(GetSQLConnection(SQLConnectionTypes.Scheduler), ParadigmPlusAppConfig, MachineName, MachineGroupName);
		}

		public override System.Collections.ArrayList GetRouting(string RouteCode)
		{
			// Returns the untyped ArrayList that RemoteDataAccess produces for the route code, as
			// it is.
			return RemoteDataAccess.GetRouting(GetSQLConnection(SQLConnectionTypes.Scheduler), ParadigmPlusAppConfig, RouteCode);
		}

		public override Object GetWorkstation(String name)
		{
			return RemoteDataAccess.GetWorkstation(GetSQLConnection(SQLConnectionTypes.Scheduler), ParadigmPlusAppConfig, name);
		}

		public override Object GetMachineGroup(String GroupName)
		{
			return RemoteDataAccess.GetMachineGroup(GetSQLConnection(SQLConnectionTypes.Scheduler), ParadigmPlusAppConfig, GroupName);
		}

		public override Double GetItemMasterPartLeadTime(String Code)
		{
			return RemoteDataAccess.GetItemMasterPartLeadTime(GetSQLConnection(SQLConnectionTypes.Scheduler), ParadigmPlusAppConfig, Code);
		}

		public override Double GetItemMasterPartQtyOnHand(String Code)
		{
			return RemoteDataAccess.GetItemMasterPartQtyOnHand(GetSQLConnection(SQLConnectionTypes.Scheduler), ParadigmPlusAppConfig, Code);
		}

		public override Double GetItemMasterPartQtyOnHand(String Code, String LocationCode)
		{
			// Adds LocationCode to the quantity lookup; the one-argument overload above sends only
			// the part code.
			return RemoteDataAccess.GetItemMasterPartQtyOnHand(GetSQLConnection(SQLConnectionTypes.Scheduler), ParadigmPlusAppConfig, Code, LocationCode);
		}

		public override String GetItemMasterPartNextSize(String Code, Double StartingSize)
		{
			// StartingSize is forwarded unchanged, and choosing the next size is left to
			// RemoteDataAccess; the overload below also sends a LocationCode.
			return RemoteDataAccess.GetItemMasterPartNextSize(GetSQLConnection(SQLConnectionTypes.Scheduler), ParadigmPlusAppConfig, Code, StartingSize);
		}

		public override String GetItemMasterPartNextSize(String Code, Double StartingSize, String LocationCode)
		{
			return RemoteDataAccess.GetItemMasterPartNextSize(GetSQLConnection(SQLConnectionTypes.Scheduler), ParadigmPlusAppConfig, Code, StartingSize, LocationCode);
		}

		public override Double GetItemMasterPartWeight(String Code)
		{
			return RemoteDataAccess.GetItemMasterPartWeight(GetSQLConnection(SQLConnectionTypes.Scheduler), ParadigmPlusAppConfig, Code);
		}

		public override Double GetItemMasterPartCost(String Code)
		{
			return RemoteDataAccess.GetItemMasterPartCost(GetSQLConnection(SQLConnectionTypes.Scheduler), ParadigmPlusAppConfig, Code);
		}

		public override String GetItemMasterPartDescription(String Code)
		{
			return RemoteDataAccess.GetItemMasterPartDescription(GetSQLConnection(SQLConnectionTypes.Scheduler), ParadigmPlusAppConfig, Code);
		}

		public override Double GetItemMasterPartVolume(String Code)
		{
			return RemoteDataAccess.GetItemMasterPartVolume(GetSQLConnection(SQLConnectionTypes.Scheduler), ParadigmPlusAppConfig, Code);
		}

		/// <summary>
		/// The two additional-field lookups differ only in which RemoteDataAccess method they call.
		/// </summary>
		public override String GetItemMasterAdditionalField1(String Code)
		{
			return RemoteDataAccess.GetItemMasterAdditionalField1(GetSQLConnection(SQLConnectionTypes.Scheduler), ParadigmPlusAppConfig, Code);
		}

		public override String GetItemMasterAdditionalField2(String Code)
		{
			return RemoteDataAccess.GetItemMasterAdditionalField2(GetSQLConnection(SQLConnectionTypes.Scheduler), ParadigmPlusAppConfig, Code);
		}

		public override bool GetItemMasterSpecialOrder(String Code)
		{
			return RemoteDataAccess.GetItemMasterSpecialOrder(GetSQLConnection(SQLConnectionTypes.Scheduler), ParadigmPlusAppConfig, Code);
		}

		#endregion BOM Data Access Methods

	}
}
