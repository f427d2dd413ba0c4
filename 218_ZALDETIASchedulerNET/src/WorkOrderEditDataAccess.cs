/*
 * Handles data access for editing and reworking work orders. It reads bills of materials, rework
 * codes, assemblies and their instances, history entries and purchased parts, and it writes rework
 * changes. Each public method checks oConfig.UseFENMEROSchema and picks one of two private
 * overloads. The int-keyed overload mostly calls stored procedures on a connection from
 * GetFENMEROConn. The Guid-keyed overload mostly builds SQL text against sSchedulerConnection, and
 * uses database names that the constructor parses out of the connection strings. ReworkAssembly is
 * the longest flow: it opens one connection and one transaction and passes them down to the steps
 * that flag the old instances, create the new ones, write rework records, and copy parts, work
 * centers and schedules.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using ZALDETIA.SchedulerNET;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.ApplicationObject;
using ZALDETIA.Errorhandler;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.SchedulerNET
{
	/// <summary>
	/// Holds the configuration, the connection strings and the parsed database names, and keeps no
	/// connection open between calls. Each public entry point turns its string IDs into int or Guid
	/// keys according to UseFENMEROSchema and calls the matching private overload, so a change to
	/// one overload of a pair usually needs the same change in the other. Methods that take a conn
	/// and a trans run inside the caller's transaction. The other methods open and close their own
	/// connection.
	/// </summary>
	public class WorkOrderEditDataAccess
	{
		/// <summary>
		/// The constructor reads the four connection strings from this object. A rework also calls
		/// its AddAssemblySequenceHistory and AllocateInventory methods, which receive neither the
		/// rework connection nor its transaction. ExecuteRecord reads the scheduler connection
		/// string from here when it is given no connection.
		/// </summary>
		private BaseDataAccess oDataAccess;
		/// <summary>
		/// Read on nearly every call: UseFENMEROSchema picks the overload, CommandTimeOut sets each
		/// command's timeout, and FENMEROConnectionString is the string GetFENMEROConn opens. The
		/// constructor's last check reads the flag from DataAccess.SchedulerConfiguration, not from
		/// this object.
		/// </summary>
		private SchedulerConfiguration oConfig;

		/// <summary>
		/// The Guid-keyed paths open this connection string for rework codes, assembly sequences,
		/// work orders, history and purchased parts.
		/// </summary>
		private string sSchedulerConnection;	
		/// <summary>
		/// Only the Guid-keyed branch of GetMultiLevelBom uses this connection string. Its database
		/// name is parsed into sCenterPointDatabase.
		/// </summary>
		private string sCenterPointConnection;
		/// <summary>
		/// Item master lookups on the Guid-keyed path read oDataAccess.InventoryConnectionString
		/// directly. This copy is kept only so sInventoryDatabase can be parsed from it.
		/// </summary>
		private string sInventoryConnection;
		private string sInventoryDatabase;
		/// <summary>
		/// Prefixed to Users and Machines in the Guid-keyed history queries, giving three-part
		/// names. When the value is Cp, the join reads Cp.dbo.Users. That path therefore needs both
		/// databases to be reachable from the server behind the scheduler connection.
		/// </summary>
		private string sCenterPointDatabase;
		private string sSchedulerDatabase;
		/// <summary>
		/// Copied from DataAccess only so its database name can be parsed. GetFENMEROConn opens
		/// oConfig.FENMEROConnectionString instead of this field.
		/// </summary>
		private string m_sFENMEROConnectionString;
		/// <summary>
		/// Stays null when the connection string is empty or has no usable database key. The
		/// constructor throws about it only when the schema flag is on.
		/// </summary>
		private string m_sFENMERODatabase;
		
        /// <summary>
        /// Object passed through
        /// </summary>
        private clsApplicationObject m_clsAppObject;

		/// <summary>
		/// Chains to the main constructor with no application object. m_clsAppObject therefore
		/// stays null, and the ReworkAssemblyWithStoreProcedure overloads send empty user and
		/// machine GUIDs.
		/// </summary>
		public WorkOrderEditDataAccess(BaseDataAccess DataAccess, SchedulerConfiguration config):this(DataAccess, config, null)
		{
		}
	
        /// <summary>
        /// Stores the collaborators, copies four connection strings and pulls the "database=" value
        /// out of each. The three required names must be found or the constructor throws, so a bad
        /// string fails here rather than at the first cross-database query. Example:
        /// "Server=s;Database=Sched;Integrated Security=true" splits on ';' into three segments.
        /// The second segment lowercases to "database=sched" and splits on '=' into "Database" and
        /// "Sched", so sSchedulerDatabase becomes "Sched" with its original case kept.
        /// </summary>
        public WorkOrderEditDataAccess(BaseDataAccess DataAccess, SchedulerConfiguration config, clsApplicationObject oclsAppObject)
        {
            oConfig = config;
            oDataAccess = DataAccess;
            m_clsAppObject = oclsAppObject;

            sInventoryConnection = DataAccess.InventoryConnectionString;
            sSchedulerConnection = DataAccess.CalnovioConnectionString;
            sCenterPointConnection = DataAccess.CenterpointConnectionString;
            m_sFENMEROConnectionString = DataAccess.FENMEROConnectionString;

            // Each segment is tested in lowercased form, so the key matches in any case. A segment
            // with leading spaces, such as " Database=X", or a key spelled "Initial Catalog" is
            // not recognized and leads to the exception further down.
            string s = sCenterPointConnection;
            string[] ss = s.Split(';');
            string[] sss;
            foreach(string oneString in ss)
            {
                s = oneString;
                if (s.ToLower().StartsWith("database="))
                {
                    sss = s.Split('=');
                    // A value that itself contains '=' splits into more than two pieces and is
                    // skipped, and the name stays unset unless a later segment matches.
                    if (sss.Length == 2)
                    {
                        this.sCenterPointDatabase = sss[1];
                        // The first matching segment wins, and any later duplicate key is ignored.
                        break;
                    }
                }
            }

            // Null means no segment matched. Length zero means the value after '=' was empty, as
            // in "Database=;".
            if (sCenterPointDatabase == null || sCenterPointDatabase.Length == 0)
                throw new Exception("Could not parse Centerpoint database out of connection string");

            // Same parse for the scheduler string. Its database name is later sent as @MPDatabase.
            s=sSchedulerConnection;
            ss = s.Split(';');
            string[] sssSch;
            foreach(string oneString in ss)
            {
                s = oneString;
                if (s.ToLower().StartsWith("database="))
                {
                    sssSch = s.Split('=');
                    if (sssSch.Length == 2)
                    {
                        this.sSchedulerDatabase = sssSch[1];
                        break;
                    }
                }
            }
            // The scheduler database name is required on both schemas, because the Guid-keyed
            // rework procedures receive it.
            if (sSchedulerDatabase == null || sSchedulerDatabase.Length == 0)
                throw new Exception("Could not parse Calnovio database out of connection string");
            // Same parse for the inventory string. Its database name is later sent as @TPDatabase.
            s = sInventoryConnection;

            ss = s.Split(';');
            string[] sssInv;
            foreach(string oneString in ss)
            {
                s = oneString;
                if (s.ToLower().StartsWith("database="))
                {
                    sssInv = s.Split('=');
                    if (sssInv.Length == 2)
                    {
                        this.sInventoryDatabase = sssInv[1];
                        break;
                    }
                }
            }

            if (sInventoryDatabase == null || sInventoryDatabase.Length == 0)
                throw new Exception("Could not parse Inventory database out of connection string");

            // The FENMERO string is optional here. Its database name is only required when
            // UseFENMEROSchema is on.
            if (m_sFENMEROConnectionString != null && m_sFENMEROConnectionString.Length > 0)
            {
                s = m_sFENMEROConnectionString;
                ss = s.Split(';');
                string[] sssFENMERO;
                foreach(string oneString in ss)
                {
                    s = oneString;
                    if (s.ToLower().StartsWith("database="))
                    {
                        sssFENMERO = s.Split('=');
                        if (sssFENMERO.Length == 2)
                        {
                            this.m_sFENMERODatabase = sssFENMERO[1];
                            break;
                        }
                    }
                }
            }

            // This check runs after parsing, so a configuration with the flag off can leave that
            // connection string out entirely.
            if (DataAccess.SchedulerConfiguration.UseFENMEROSchema)
            {
                if (m_sFENMERODatabase == null || m_sFENMERODatabase.Length == 0)
                    throw new Exception("Could not parse FENMERO database out of connection string");
            }
        }

		/// <summary>
		/// Line items are keyed by GUID on both schemas, so this always parses a Guid. Text that is
		/// not a GUID throws FormatException before any database work.
		/// </summary>
		public ArrayList GetMultiLevelBom(string LineItemID)
		{
			return GetMultiLevelBom(new Guid(LineItemID));
		}

		private ArrayList GetMultiLevelBomV2(Guid LineItemID)
		{
            ArrayList alResult = null;
			return alResult;
		}

		/// <summary>
		/// Reads the line item's BOM XML, expands it into MultilevelBomWrapper objects and fills in
		/// part descriptions that came out empty. The descriptions are fixed in two passes around a
		/// single query: GetPartDescp collects every code with an empty description,
		/// GetPartDescriptionFromItemMaster fetches all of them at once, and ChangePartDescp writes
		/// them back. When there is no row, or both BOM columns are NULL, an empty ArrayList is
		/// returned.
		/// </summary>
		private ArrayList GetMultiLevelBom(Guid LineItemID)
		{
			ArrayList oArrayList = new ArrayList(); // contains ArrayList of Multilevel BOM
			string sBomXml = null;	
            SqlConnection oSqlConnection = null;
            SqlCommand   oSqlCommand;
            // GetFENMEROConn returns a connection that is already open, so only the other branch
            // opens one here.
            if (oConfig.UseFENMEROSchema)
            {
                oSqlConnection = GetFENMEROConn();
                // The Guid is written in its default hyphenated form inside quotes, and SQL Server
                // converts that text when it compares it with the key column.
                oSqlCommand = new SqlCommand("SELECT BomXmlComp FROM dbo.LineItems WITH(NOLOCK) WHERE LineItemID = '" + LineItemID.ToString() + "'", oSqlConnection);
            }
            else
            {
                oSqlConnection = new SqlConnection(sCenterPointConnection);
                oSqlConnection.Open();
                oSqlCommand = new SqlCommand("select bomxml, bomxmlcomp from lineitems With(NoLock) where lineitemid = '" + LineItemID.ToString() + "'", oSqlConnection);
            }
            // oConfig has already been read above, so this always applies the configured
            // CommandTimeOut.
            SetCommandTimeOut(ref oSqlCommand);

            SqlDataReader reader = oSqlCommand.ExecuteReader();
            if (reader.Read())
            {
                // On the FENMERO schema, only the compressed column is selected. Reading BOMXml here
                // would throw IndexOutOfRangeException.
                if (oConfig.UseFENMEROSchema)
                {
                    // to be available for fenmero schema
                    if(reader["BomXmlComp"] != System.DBNull.Value)
                    {
                        sBomXml = Zip.UnZipData((byte[])reader["BOMXMLComp"]);
                    }
                }
                else
                {
                    // On the older schema the compressed column is checked first. The plain XML
                    // column is read only when the compressed one is NULL.
                    if (reader["BomXmlComp"] != System.DBNull.Value)
                    {
                        // bomxmlcomp has higher priority than bomxml
                        sBomXml = Zip.UnZipData((byte[])reader["BOMXMLComp"]);                         
                    }
                    else if (!oConfig.SwitchToLatestCenterpointDBSchemaVersion && reader["BOMXml"] != System.DBNull.Value)
                    {
                        sBomXml = Convert.ToString(reader["BOMXml"]);
                    }
                    
                }
            }
			// The reader and connection are released before parsing, so the item master query
			// below opens its own connection while this one is no longer held.
			CloseDataReader(ref reader);
			CloseConnection(ref oSqlConnection);
            if ( sBomXml != null ) 
			{
				// Copied into a fresh ArrayList so the wrappers can be read by index in both
				// passes below.
				oArrayList = new ArrayList(MultilevelBom.GetMultilevelBillOfMaterialsForLine (sBomXml));
				// Change part description
                ArrayList PartCodeList = new ArrayList(); // contains part code
				// First pass: walk every common assembly and every window assembly list, and
				// gather the codes of parts with empty descriptions. Codes are not deduplicated,
				// so a code used in two assemblies adds two identical OR terms, and these match
				// the same rows.
				int loop;
				for (loop=0; loop<oArrayList.Count; loop++)
				{
					MultilevelBomWrapper oMultilevelBomWrapper = (MultilevelBomWrapper)oArrayList[loop];
					//GetPartCode
					for (int i=0; i<oMultilevelBomWrapper.CommonAssemblies.Count; i++)
					{
						MultilevelBom oMultilevelBom = oMultilevelBomWrapper.CommonAssemblies[i];
						GetPartDescp (oMultilevelBom, ref PartCodeList);
					}
					for (int i=0; i<oMultilevelBomWrapper.WindowAssemblies.Count; i++)
					{
						MultilevelBomList oMultilevelBomList = (MultilevelBomList)oMultilevelBomWrapper.WindowAssemblies[i];
						for (int j=0; j<oMultilevelBomList.Count; j++)
						{
							MultilevelBom oMultilevelBom = oMultilevelBomList[j];
							GetPartDescp (oMultilevelBom, ref PartCodeList);
						}
					}
				}
				// A null table means the query produced nothing usable. The second pass is then
				// skipped and the empty descriptions stay as they are.
				DataTable oDataTable = this.GetPartDescriptionFromItemMaster (PartCodeList);
				if (oDataTable != null)
				{
					// Second pass: walks the same structure in the same way as the first pass, so
					// that every collected code has a chance to be written back.
					for (int i=0; i<oArrayList.Count; i++)
					{
						MultilevelBomWrapper oMultilevelBomWrapper = (MultilevelBomWrapper)oArrayList[i];
						for (int j=0; j<oMultilevelBomWrapper.CommonAssemblies.Count; j++)
						{
							MultilevelBom oMultilevelBom = oMultilevelBomWrapper.CommonAssemblies[j];
							ChangePartDescp (ref oMultilevelBom, oDataTable);
						}
						for (int j=0; j<oMultilevelBomWrapper.WindowAssemblies.Count; j++)
						{
							MultilevelBomList oMultilevelBomList = (MultilevelBomList)oMultilevelBomWrapper.WindowAssemblies[j];
							for (int k=0; k<oMultilevelBomList.Count; k++)
							{
								MultilevelBom oMultilevelBom = oMultilevelBomList[k];
								ChangePartDescp (ref oMultilevelBom, oDataTable);
							}
						}
					}
				}
				// CloseDataTable ignores a null table, so this call also runs after the lookup
				// failed.
				CloseDataTable (ref oDataTable);
			}
			// Holds the expanded BOM with corrected descriptions, or the empty list created at the
			// top when no XML was found.
			return oArrayList;
		}
		/// <summary>
		/// Depth-first collector. It adds the ID of each part in this assembly whose Description
		/// equals String.Empty, then recurses into every child assembly through the indexer. A null
		/// Description does not equal String.Empty and is not collected.
		/// </summary>
		public void GetPartDescp (MultilevelBom oMultilevelBom, ref ArrayList oArrayList)
		{
			foreach (MultilevelBomPart oPart in oMultilevelBom.Parts)
			{
				if (oPart.Description == String.Empty)
					oArrayList.Add (oPart.ID);
			}
			// The recursion ends at assemblies with no children, because Count is then zero.
			for (int i=0; i<oMultilevelBom.Count; i++)
			{
				MultilevelBom oMultilevelBomInner = oMultilevelBom[i];
				GetPartDescp (oMultilevelBomInner, ref oArrayList);
			}
		}
		/// <summary>
		/// Mirror of GetPartDescp. For each part with an empty Description, it looks up the row
		/// whose Code equals the part ID and copies that row's Description, then recurses into the
		/// child assemblies. The ref parameter is never reassigned, so the changes land on the part
		/// objects themselves.
		/// </summary>
		public void ChangePartDescp (ref MultilevelBom oMultilevelBom, DataTable oDataTable)
		{
			DataRow[] rows;
			foreach (MultilevelBomPart oPart in oMultilevelBom.Parts)
			{
				if (oPart.Description == String.Empty)
				{
					// DataTable.Select takes a filter expression, not SQL. The part ID goes
					// through SQLHelper.MakeSQLStatementSafeQuotesAllowed before it is placed
					// between the quotes.
					rows = oDataTable.Select ("Code='" + SQLHelper.MakeSQLStatementSafeQuotesAllowed (oPart.ID) + "'");
					// With no matching row the description stays empty. With several matching
					// rows, the first row returned by Select is used.
					if (rows.Length>0)
						oPart.Description = Convert.ToString(rows[0]["Description"]);
				}
			}
			// Child assemblies are handled after this assembly's own parts, in the same order
			// GetPartDescp used.
			for (int i=0; i<oMultilevelBom.Count; i++)
			{
				MultilevelBom oMultilevelBomInner = oMultilevelBom[i];
				ChangePartDescp (ref oMultilevelBomInner, oDataTable);
			}
		}
        /// <summary>
        /// Builds one query returning Description and Code for all the given codes. The filter
        /// starts from "WHERE 1=0" so each code can simply be appended as an OR term. Example:
        /// codes A1 and B2 give "... WHERE 1=0  OR IM.Code='A1'  OR IM.Code='B2' ". An empty list
        /// leaves "WHERE 1=0", which returns a table with no rows.
        /// </summary>
        public DataTable GetPartDescriptionFromItemMaster(ArrayList PartCodeList)
        {
            if (oConfig.UseFENMEROSchema)
            {
                string WhereClause = string.Empty;

                foreach (string PartCode in PartCodeList)
                {
                    // Each code goes through SQLHelper.MakeSQLStatementSafeQuotesAllowed before it
                    // is quoted into the statement.
                    WhereClause += " OR IM.Code='" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(PartCode) + "' ";
                }

                // The FENMERO schema's table is ItemMasters, plural, while the older schema uses
                // ItemMaster.
                WhereClause = "SELECT IM.Description,IM.Code FROM ItemMasters IM WITH (NOLOCK) WHERE 1=0 " + WhereClause;
                
                // ExecuteRecord returns null when this connection string is null, and
                // GetMultiLevelBom then skips the second pass.
                return ExecuteRecord(oDataAccess.FENMEROConnectionString, WhereClause);
            }
            else
            {
                string WhereClause = string.Empty;

                foreach (string PartCode in PartCodeList)
                {
                    WhereClause += " OR IM.Code='" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(PartCode) + "' ";
                }

                // Same query against the singular ItemMaster table on the older schema.
                WhereClause = "SELECT IM.Description,IM.Code FROM ItemMaster IM WITH (NOLOCK) WHERE 1=0 " + WhereClause;

                // On the Guid-keyed path the item master is read from the inventory connection,
                // not from the scheduler connection.
                return ExecuteRecord(oDataAccess.InventoryConnectionString, WhereClause);
            }
        }

		/// <summary>
		/// Lists every rework code. On the int-keyed schema the GetAllReworkCodes procedure decides
		/// the order; an error is shown in a dialog, and the codes read so far are returned. On the
		/// other schema a text query orders the codes by name and has no try block, so an error
		/// reaches the caller.
		/// </summary>
		public ReworkCodeList GetAllReworkCodes()
		{
			ReworkCodeList oReworkCodeList = new ReworkCodeList();
            if (oConfig.UseFENMEROSchema)
            {
                SqlConnection oSqlConnection = null;
                SqlCommand oSqlCmd = null;
                SqlDataReader oSqlReader = null;

                try
                {
                    oSqlConnection = GetFENMEROConn();

                    // The procedure takes no parameters and returns ReworkID, Name and Description
                    // columns.
                    oSqlCmd = new SqlCommand("GetAllReworkCodes", oSqlConnection);
                    oSqlCmd.CommandType = CommandType.StoredProcedure;
                    SetCommandTimeOut(ref oSqlCmd);

                    oSqlReader = oSqlCmd.ExecuteReader();

                    while (oSqlReader.Read())
                    {
                        ReworkCode rc = new ReworkCode();
                        // Convert.ToInt32 accepts any numeric column type here. The other branch
                        // unboxes with (int) and so needs a column of type int.
                        rc.ID = Convert.ToInt32(oSqlReader["ReworkID"]);
                        rc.Name = Convert.ToString(oSqlReader["Name"]);
                        // A NULL description leaves the ReworkCode's default value in place.
                        if (oSqlReader["Description"] != System.DBNull.Value)
                            rc.Description = Convert.ToString(oSqlReader["Description"]);
                        oReworkCodeList.Add(rc);
                    }
                }
                catch (Exception ex)
                {
                    // Most int-keyed methods here handle errors the same way: the exception is
                    // shown in a modal ErrorHandler dialog and then swallowed. Callers therefore
                    // cannot tell a failed read from an empty one.
                    ErrorHandler oErrHandler = new ErrorHandler(ex);
                    oErrHandler.ShowDialog();
                    oErrHandler.Dispose();
                    oErrHandler = null;
                }
                finally
                {
                    // The reader is closed before its connection. Both are null-checked because
                    // either may be unset if GetFENMEROConn or ExecuteReader threw.
                    if (oSqlReader != null)
                    {
                        oSqlReader.Close();
                        oSqlReader.Dispose();
                    }
                    if (oSqlConnection != null)
                    {
                        oSqlConnection.Close();
                        oSqlConnection.Dispose();
                    }
                }
            }
            else
            {
                SqlConnection oSqlConnection = new SqlConnection(this.sSchedulerConnection);
                oSqlConnection.Open();
                // The whole table is read, and the rows are ordered by name on the server.
                SqlCommand oSqlCmd = new SqlCommand("select * from ReworkCodes With(NoLock) order by name", oSqlConnection);
                oSqlCmd.CommandTimeout = oConfig.CommandTimeOut;
                SqlDataReader oSqlReader = oSqlCmd.ExecuteReader();
                while (oSqlReader.Read())
                {
                    ReworkCode rc = new ReworkCode();
                    // Unboxing with (int) throws InvalidCastException if ReworkID is not an int
                    // column.
                    rc.ID = (int)oSqlReader["ReworkID"];
                    rc.Name = Convert.ToString(oSqlReader["Name"]);
                    if (oSqlReader["Description"] != System.DBNull.Value)
                        rc.Description = Convert.ToString(oSqlReader["Description"]);
                    oReworkCodeList.Add(rc);
                } 
                oSqlReader.Close();
                oSqlConnection.Close();
            }
			return oReworkCodeList;
		}

		/// <summary>
		/// Returns a ReworkCode filled from the matching row. When no row matches, it returns a new
		/// ReworkCode with default values, so callers cannot check for null to detect "not found".
		/// If the query returns several rows, the last row's values remain.
		/// </summary>
		public ReworkCode GetReworkCode(int reworkID)
		{
			ReworkCode rc = new ReworkCode();
            if (oConfig.UseFENMEROSchema)
            {
                SqlConnection oSqlConnection = null;
                SqlCommand oSqlCmd = null;
                SqlDataReader oSqlReader = null;

                try
                {
                    oSqlConnection = GetFENMEROConn();

                    oSqlCmd = new SqlCommand("GetReworkCode", oSqlConnection);
                    oSqlCmd.CommandType = CommandType.StoredProcedure;
                    // On this schema the ID is sent as a typed Int parameter. The other branch
                    // writes the integer's digits into the statement text.
                    CreateParams(ref oSqlCmd, "@ReworkID", SqlDbType.Int, reworkID);
                    SetCommandTimeOut(ref oSqlCmd);

                    oSqlReader = oSqlCmd.ExecuteReader();

                    while (oSqlReader.Read())
                    {
                        rc.ID = Convert.ToInt32(oSqlReader["ReworkID"]);
                        rc.Name = Convert.ToString(oSqlReader["Name"]);
                        if (oSqlReader["Description"] != System.DBNull.Value)
                            rc.Description = Convert.ToString(oSqlReader["Description"]);
                    }
                }
                catch (Exception ex)
                {
                    ErrorHandler oErrHandler = new ErrorHandler(ex);
                    oErrHandler.ShowDialog();
                    oErrHandler.Dispose();
                    oErrHandler = null;
                }
                finally
                {
                    if (oSqlReader != null)
                    {
                        oSqlReader.Close();
                        oSqlReader.Dispose();
                    }
                    if (oSqlConnection != null)
                    {
                        oSqlConnection.Close();
                        oSqlConnection.Dispose();
                    }
                }
            }
            else
            {
                SqlConnection oSqlConnection = new SqlConnection(this.sSchedulerConnection);
                oSqlConnection.Open();
                // reworkID.ToString() produces only digits and an optional minus sign, so the
                // statement text stays a plain comparison.
                SqlCommand oSqlCmd = new SqlCommand("select * from ReworkCodes With(NoLock) where ReworkID = " + reworkID.ToString(), oSqlConnection);
                oSqlCmd.CommandTimeout = oConfig.CommandTimeOut;
                SqlDataReader oSqlReader = oSqlCmd.ExecuteReader();
                while (oSqlReader.Read())
                {
                    rc.ID = (int)oSqlReader["ReworkID"];
                    rc.Name = Convert.ToString(oSqlReader["Name"]);
                    if (oSqlReader["Description"] != System.DBNull.Value)
                        rc.Description = Convert.ToString(oSqlReader["Description"]);
                }
                oSqlReader.Close();
                oSqlConnection.Close();
            }
			return rc;
		}

		//this function deals with Add or Update case, do not use it to delete. 
		public void SaveReworkCode(ReworkCode rc)
		{
			// A null code is ignored without any error.
			if(rc==null)
				return;
            // The int-keyed path sends ID, Name and Description to the SaveReworkCode procedure,
            // and the procedure decides whether to insert or update.
            if (oConfig.UseFENMEROSchema)
            {
                SqlConnection oSqlConnection = null;
                SqlCommand oSqlCmd = null;

                try
                {
                    oSqlConnection = GetFENMEROConn();

                    oSqlCmd = new SqlCommand("SaveReworkCode", oSqlConnection);
                    oSqlCmd.CommandType = CommandType.StoredProcedure;
                    CreateParams(ref oSqlCmd, "@ReworkID", SqlDbType.Int, rc.ID);
                    CreateParams(ref oSqlCmd, "@Name", SqlDbType.VarChar, rc.Name);
                    CreateParams(ref oSqlCmd, "@Description", SqlDbType.VarChar, rc.Description);
                    SetCommandTimeOut(ref oSqlCmd);

                    oSqlCmd.ExecuteNonQuery();
                }
                catch (Exception ex)
                {
                    ErrorHandler oErrHandler = new ErrorHandler(ex);
                    oErrHandler.ShowDialog();
                    oErrHandler.Dispose();
                    oErrHandler = null;
                }
                finally
                {
                    if (oSqlConnection != null)
                    {
                        oSqlConnection.Close();
                        oSqlConnection.Dispose();
                    }
                }
            }
            else
            {
                // The connection is never opened explicitly here. Fill and Update each open a
                // closed connection themselves and close it again afterwards.
                SqlConnection oSqlConnection = new SqlConnection(this.sSchedulerConnection);
                string sSqlStatement = "SELECT * FROM ReworkCodes WHERE ReworkID = " + rc.ID.ToString();
                SqlCommand oSqlCmd = new SqlCommand(sSqlStatement, oSqlConnection);
                oSqlCmd.CommandTimeout = oConfig.CommandTimeOut;
                SqlDataAdapter oSqlAdapter = new SqlDataAdapter(oSqlCmd);
                // The builder derives the INSERT and UPDATE statements from the SELECT, which
                // requires the table's key to be among the selected columns; SELECT * includes it.
                SqlCommandBuilder oSqlBuilder = new SqlCommandBuilder(oSqlAdapter);
                DataSet oDataSet = new DataSet();
                oSqlAdapter.Fill(oDataSet, "ReworkCodes");
                bool isNewRow = false;
                DataRow analysisRow;
                // An existing row is edited in place, and Update turns that into an UPDATE.
                // Otherwise a new row is created and added below, and Update turns that into an
                // INSERT.
                if (oDataSet.Tables["ReworkCodes"].Rows.Count > 0)
                {
                    analysisRow = oDataSet.Tables["ReworkCodes"].Rows[0];
                }
                else
                {
                    isNewRow = true;
                    // rc.ID is used only in the WHERE clause above; it is never written into the
                    // row.
                    analysisRow = oDataSet.Tables["ReworkCodes"].NewRow();
                }
			
                analysisRow["Name"] = rc.Name;
                analysisRow["Description"] = rc.Description;
			
                // The new row must be added to the table before Update runs, or the adapter sees
                // no change to send.
                if (isNewRow)
                {
                    oDataSet.Tables["ReworkCodes"].Rows.Add(analysisRow);
                }
                oSqlAdapter.Update(oDataSet, "ReworkCodes");
                // Clear only empties the local DataSet; the change has already been written by
                // Update.
                oDataSet.Clear();
                oSqlConnection.Close();
            }
		}
		
		/// <summary>
		/// Deletes the rework code whose ReworkID equals rc.ID. A null code or a missing row does
		/// nothing.
		/// </summary>
		public void DeleteReworkCode(ReworkCode rc)
		{			
			if(rc==null)
				return;

            if (oConfig.UseFENMEROSchema)
            {
                SqlConnection oSqlConnection = null;
                SqlCommand oSqlCmd = null;

                try
                {
                    oSqlConnection = GetFENMEROConn();

                    // The int-keyed path leaves the delete to the DeleteReworkCode procedure,
                    // keyed only by ReworkID.
                    oSqlCmd = new SqlCommand("DeleteReworkCode", oSqlConnection);
                    oSqlCmd.CommandType = CommandType.StoredProcedure;
                    CreateParams(ref oSqlCmd, "@ReworkID", SqlDbType.Int, rc.ID);
                    SetCommandTimeOut(ref oSqlCmd);

                    oSqlCmd.ExecuteNonQuery();
                }
                catch (Exception ex)
                {
                    ErrorHandler oErrHandler = new ErrorHandler(ex);
                    oErrHandler.ShowDialog();
                    oErrHandler.Dispose();
                    oErrHandler = null;
                }
                finally
                {
                    if (oSqlConnection != null)
                    {
                        oSqlConnection.Close();
                        oSqlConnection.Dispose();
                    }
                }
            }
            else
            {
                SqlConnection oSqlConnection = new SqlConnection(this.sSchedulerConnection);
                string sSqlStatement = "SELECT * FROM ReworkCodes WHERE ReworkID = " + rc.ID.ToString();
                SqlCommand oSqlCmd = new SqlCommand(sSqlStatement, oSqlConnection);
                oSqlCmd.CommandTimeout = oConfig.CommandTimeOut;
                SqlDataAdapter oSqlAdapter = new SqlDataAdapter(oSqlCmd);
                SqlCommandBuilder oSqlBuilder = new SqlCommandBuilder(oSqlAdapter);
                DataSet oDataSet = new DataSet();
                oSqlAdapter.Fill(oDataSet, "ReworkCodes");
                // Delete only marks the row as deleted. The DELETE statement is sent by the Update
                // that follows, through the builder's generated command.
                if (oDataSet.Tables["ReworkCodes"].Rows.Count > 0)
                {
                    oDataSet.Tables["ReworkCodes"].Rows[0].Delete();
                    oSqlAdapter.Update(oDataSet, "ReworkCodes");
                }
                oDataSet.Clear();
                oSqlConnection.Close();
            }
        }

		/// <summary>
		/// The three IDs arrive as strings and are converted for the active schema. Convert.ToInt32
		/// returns 0 for a null string and throws FormatException for text that is not a number.
		/// new Guid throws for null or malformed text.
		/// </summary>
		private  ReworkAssemblyDataList GetAllAssemblySeqID(string AssemblyID, string AssemblySeqID, string WorkOrderID, bool reusePart, AssemblyStatus Status)
		{
            if (oConfig.UseFENMEROSchema)
                return GetAllAssemblySeqID(System.Convert.ToInt32(AssemblyID), System.Convert.ToInt32(AssemblySeqID), System.Convert.ToInt32(WorkOrderID), reusePart, Status);
            else
                return GetAllAssemblySeqID(new Guid(AssemblyID), new Guid(AssemblySeqID), new Guid(WorkOrderID), reusePart, Status);
		}   

        /// <summary>
        /// Collects the assembly instances to rework: every descendant assembly of AssemblyID, each
        /// matched to its non-rejected instance in the work order, followed by one entry for the
        /// instance being reworked. Descendant entries get their instance ID, Status and highest
        /// schedule status from the query. The final entry uses Status for both status fields. On
        /// error the dialog is shown and the list is returned as built so far, which may lack the
        /// final entry.
        /// </summary>
        private ReworkAssemblyDataList GetAllAssemblySeqID(int AssemblyID, int AssemblySeqID, int WorkOrderID, bool reusePart, AssemblyStatus Status)
        {
            ReworkAssemblyDataList oReworkAssemblyDataList = new ReworkAssemblyDataList();
			SqlConnection oSqlConnection = null;
            SqlDataReader oSqlReader = null;

            try
            {
                oSqlConnection = GetFENMEROConn();

                // The child lookup opens its own connection through GetFENMEROConn while the one
                // above is still held. Its list returns deeper descendants before their parents.
                oReworkAssemblyDataList = GetAllChildAssemblyIDS(AssemblyID);
                // ScheduleStatus is the highest Status over all master-schedule links of the
                // instance. It is NULL when the instance has no links, since MAX over no rows is
                // NULL.
                string CommandText = "SELECT AssemblyID, AssemblyInstanceID, Status, (SELECT MAX(Status) FROM AssembliesToMasterSchedules With(NoLock) WHERE AssemblyInstanceID = AssemblyInstances.AssemblyInstanceID) AS ScheduleStatus FROM AssemblyInstances With(NoLock) WHERE AssemblyInstances.WorkorderID = " + WorkOrderID.ToString();
                // The IN list is added only when there are descendants. Example: children 12 and
                // 15 append " and AssemblyInstances.AssemblyID IN ( 12, 15) ". With no children,
                // the query returns every non-rejected instance of the work order, but none of
                // them can match an entry in the empty list, so only the final entry is returned.
                if (oReworkAssemblyDataList.Count > 0)
                    CommandText += " and AssemblyInstances.AssemblyID IN ( ";
                for (int i = 0; i < oReworkAssemblyDataList.Count; i++)
                {
                    // Converting each ID to int means only digits reach the statement text. A
                    // non-numeric ID throws FormatException, and the catch below shows it.
                    CommandText += System.Convert.ToInt32(oReworkAssemblyDataList[i].AssemblyID);
                    if (i != oReworkAssemblyDataList.Count - 1)
                        CommandText += ", ";
                }
                if (oReworkAssemblyDataList.Count > 0)
                    CommandText += ") ";
                // Rows with reject NULL or 0 count as live instances; rejected instances are left
                // out.
                CommandText += " and (AssemblyInstances.reject is null or AssemblyInstances.reject = CAST(0 AS BIT))";
                SqlCommand oSqlCommand = new SqlCommand(CommandText, oSqlConnection);
                oSqlCommand.CommandType = CommandType.Text;
                SetCommandTimeOut(ref oSqlCommand);

                oSqlReader = oSqlCommand.ExecuteReader();
                while (oSqlReader.Read())
                {
                    // Each row goes to the first entry with the same assembly ID. If the work
                    // order has two live instances of one assembly, the later row overwrites the
                    // earlier row's values on that entry.
                    foreach (ReworkAssemblyData oAsmSeqDtl in oReworkAssemblyDataList)
                    {
                        if (oAsmSeqDtl.AssemblyID == System.Convert.ToString(oSqlReader["AssemblyID"]))
                        {
                            oAsmSeqDtl.OldAssemblySeqID = System.Convert.ToString(oSqlReader["AssemblyInstanceID"]);
                            oAsmSeqDtl.ReusePart = reusePart;
                            oAsmSeqDtl.WorkorderID = WorkOrderID.ToString();
                            if (oSqlReader["Status"] != System.DBNull.Value)
                                oAsmSeqDtl.Status = (AssemblyStatus)System.Convert.ToByte(oSqlReader["Status"]);
                            else
                                oAsmSeqDtl.Status = AssemblyStatus.NotStarted;
                            if (oSqlReader["ScheduleStatus"] != System.DBNull.Value)
                                oAsmSeqDtl.MaximumStatusInSchedule = (AssemblyStatus)System.Convert.ToInt32(oSqlReader["ScheduleStatus"]);
                            else
                                oAsmSeqDtl.Status = AssemblyStatus.NotStarted;
                            break;
                        }
                    }
                }

                // The instance being reworked is appended last, after all its descendants.
                // ReworkAssembly processes the list in this order in each of its passes.
                ReworkAssemblyData oNewAsmSeqDtl = new ReworkAssemblyData();
                oNewAsmSeqDtl.AssemblyID = AssemblyID.ToString();
                oNewAsmSeqDtl.OldAssemblySeqID = AssemblySeqID.ToString();
                oNewAsmSeqDtl.ReusePart = reusePart;
                oNewAsmSeqDtl.Status = Status;
                oNewAsmSeqDtl.MaximumStatusInSchedule = Status;
                oNewAsmSeqDtl.WorkorderID = WorkOrderID.ToString();
                oReworkAssemblyDataList.Add(oNewAsmSeqDtl);

            }
            catch (Exception ex)
            {
                ErrorHandler oErrHandler = new ErrorHandler(ex);
                oErrHandler.ShowDialog();
                oErrHandler.Dispose();
                oErrHandler = null;
            }
            finally
            {
                if (oSqlReader != null)
                {
                    oSqlReader.Close();
                    oSqlReader.Dispose();
                }
                if (oSqlConnection != null)
                {
                    oSqlConnection.Close();
                    oSqlConnection.Dispose();
                }
            }
			return oReworkAssemblyDataList;
		}

		/// <summary>
		/// Guid-keyed version of the same collection, using text SQL on the scheduler connection.
		/// IDs are compared as strings, and both sides come from Guid.ToString, so they share the
		/// lowercase hyphenated format. A string written in any other format would never match.
		/// </summary>
		private ReworkAssemblyDataList GetAllAssemblySeqID(Guid AssemblyID, Guid AssemblySeqID, Guid WorkOrderID, bool reusePart, AssemblyStatus Status)
		{
			ReworkAssemblyDataList oReworkAssemblyDataList = new ReworkAssemblyDataList();
			SqlConnection oSqlConnection = new SqlConnection (this.sSchedulerConnection);
			oSqlConnection.Open();
			// The child lookup opens a second connection while this one is open, and closes it
			// before it returns.
			oReworkAssemblyDataList = GetAllChildAssemblyIDS (AssemblyID);
			string CommandText = "SELECT AssemblyID, AssemblySequenceID, Status, (SELECT MAX(Status) FROM AssemblyToMasterSchedule With(NoLock) WHERE AssemblySequenceID = AssemblySequence.AssemblySequenceID) AS ScheduleStatus FROM AssemblySequence With(NoLock) WHERE AssemblySequence.WorkorderID = '" + WorkOrderID.ToString() + "' ";
			if (oReworkAssemblyDataList.Count > 0)
				CommandText += " and AssemblySequence.AssemblyID IN ( ";
			for(int i=0;i<oReworkAssemblyDataList.Count;i++)
			{
				// Each child ID is quoted in the IN list. These strings come from Guid.ToString in
				// GetAllChildAssemblyIDS, so they contain only hex digits and hyphens.
				CommandText += "'" + oReworkAssemblyDataList[i].AssemblyID.ToString() + "'";
				if (i!=oReworkAssemblyDataList.Count-1)
					CommandText += ", ";
			}
			if (oReworkAssemblyDataList.Count > 0)
				CommandText += ") ";
			// Same live-instance rule as the int-keyed query, applied to the sequence table.
			CommandText += " and (assemblysequence.reject is null or assemblysequence.reject = 0)";
			SqlCommand oSqlCommand = new SqlCommand(CommandText, oSqlConnection);
			oSqlCommand.CommandTimeout = oConfig.CommandTimeOut;
			SqlDataReader oSqlReader = oSqlCommand.ExecuteReader();
			while (oSqlReader.Read())
			{
				foreach(ReworkAssemblyData oAsmSeqDtl in oReworkAssemblyDataList)
				{
					// GetGuid requires the first column to be a uniqueidentifier, and it throws
					// for NULL.
					if (oAsmSeqDtl.AssemblyID == System.Convert.ToString(oSqlReader.GetGuid(0)))
					{
						oAsmSeqDtl.OldAssemblySeqID = System.Convert.ToString(oSqlReader.GetGuid(1));
						oAsmSeqDtl.ReusePart = reusePart;
						oAsmSeqDtl.WorkorderID = WorkOrderID.ToString();
						if (oSqlReader["Status"] != System.DBNull.Value)
							oAsmSeqDtl.Status = (AssemblyStatus)oSqlReader["Status"];
						else
							oAsmSeqDtl.Status = AssemblyStatus.NotStarted;
						if (oSqlReader["ScheduleStatus"] != System.DBNull.Value)
							oAsmSeqDtl.MaximumStatusInSchedule = (AssemblyStatus)oSqlReader["ScheduleStatus"];
						else
							oAsmSeqDtl.Status = AssemblyStatus.NotStarted;
						break;
					}
				}
			}
			// The reader is closed before the final entry is built; the connection is closed just
			// before the method returns.
			oSqlReader.Close();
			ReworkAssemblyData oNewAsmSeqDtl = new ReworkAssemblyData();
			oNewAsmSeqDtl.AssemblyID = AssemblyID.ToString();
			oNewAsmSeqDtl.OldAssemblySeqID = AssemblySeqID.ToString();
			oNewAsmSeqDtl.ReusePart = reusePart;
			oNewAsmSeqDtl.Status = Status;
			oNewAsmSeqDtl.MaximumStatusInSchedule = Status;
			oNewAsmSeqDtl.WorkorderID = WorkOrderID.ToString();
			oReworkAssemblyDataList.Add(oNewAsmSeqDtl);

			oSqlConnection.Close();
			return oReworkAssemblyDataList;
		}
		
		private ArrayList GetChildAssemblySeq(string AssemblySeqID, string WorkOrderID)
		{
            if (oConfig.UseFENMEROSchema)
                return GetChildAssemblySeq(System.Convert.ToInt32(AssemblySeqID), System.Convert.ToInt32(WorkOrderID));
            else
                return GetChildAssemblySeq(new Guid(AssemblySeqID), new Guid(WorkOrderID));
		}
        /// <summary>
        /// Returns the instance IDs below AssemblySeqID as strings, deepest first. The
        /// GetChildAssemblyInstances procedure returns one level; each instance in that level is
        /// expanded recursively, and the level itself is appended afterwards. Example: children B
        /// and C, with D under B, give D, B, C. Each level's reader and connection stay open while
        /// its children are expanded.
        /// </summary>
        private ArrayList GetChildAssemblySeq(int AssemblySeqID, int WorkOrderID)
        {
            SqlConnection oSqlConnection = null;
            SqlCommand oSqlCmd = null;
            SqlDataReader oSqlReader = null;

            ArrayList oAssemblySeqIDList = new ArrayList();
            ArrayList  CommandText = new ArrayList();

            try
            {
                oSqlConnection = GetFENMEROConn();
                oSqlCmd = new SqlCommand("GetChildAssemblyInstances", oSqlConnection);
                oSqlCmd.CommandType = CommandType.StoredProcedure;
                CreateParams(ref oSqlCmd, "@AssemblyInstanceID", SqlDbType.Int, AssemblySeqID);
                CreateParams(ref oSqlCmd, "@WorkOrderID", SqlDbType.Int, WorkOrderID);
                SetCommandTimeOut(ref oSqlCmd);

                oSqlReader = oSqlCmd.ExecuteReader();
                while (oSqlReader.Read())
                {
                    CommandText.Add(System.Convert.ToString(oSqlReader["AssemblyInstanceID"]));
                }

                // All recursive results are added before this level's own IDs, which produces the
                // deepest-first order.
                foreach (string seqID in CommandText)
                {
                    oAssemblySeqIDList.AddRange(GetChildAssemblySeq(System.Convert.ToInt32(seqID), WorkOrderID));
                }
                foreach (string seqID in CommandText)
                {
                    oAssemblySeqIDList.Add(seqID);
                }
            }
            catch (Exception ex)
            {
                ErrorHandler oErrHandler = new ErrorHandler(ex);
                oErrHandler.ShowDialog();
                oErrHandler.Dispose();
                oErrHandler = null;
            }
            finally
            {
                if (oSqlReader != null)
                {
                    oSqlReader.Close();
                    oSqlReader.Dispose();
                }
                if (oSqlConnection != null)
                {
                    oSqlConnection.Close();
                    oSqlConnection.Dispose();
                }
            }

            return oAssemblySeqIDList;
        }

        /// <summary>
        /// Guid-keyed version. The query takes the distinct instances in the work order whose
        /// assembly is the parent of some assembly, other than AssemblySeqID itself. The reader and
        /// connection are closed before the recursion, which places deeper results ahead of each
        /// level.
        /// </summary>
        private ArrayList GetChildAssemblySeq(Guid AssemblySeqID, Guid WorkOrderID)
        {
            ArrayList oAssemblySeqIDList = new ArrayList();
            ArrayList CommandText = new ArrayList();

            SqlConnection conn = new SqlConnection(this.sSchedulerConnection);
            conn.Open();
            string CmdText = "select distinct AssemblySequenceID from AssemblySequence With(NoLock) inner join Assembly With(NoLock) on Assembly.ParentAssmID = AssemblySequence.AssemblyID where AssemblySequence.AssemblySequenceID <> '" + AssemblySeqID.ToString() + "' and AssemblySequence.WorkOrderID = '" + WorkOrderID.ToString() + "'";
            SqlCommand cmd = new SqlCommand(CmdText, conn);
            cmd.CommandTimeout = oConfig.CommandTimeOut;
            SqlDataReader reader = cmd.ExecuteReader();
            while (reader.Read())
            {
                CommandText.Add(reader.GetGuid(0).ToString());
            }
            reader.Close();
            conn.Close();
            foreach (string seqID in CommandText)
            {
                oAssemblySeqIDList.AddRange(GetChildAssemblySeq(new Guid(seqID), WorkOrderID));
            }
            foreach (string seqID in CommandText)
            {
                oAssemblySeqIDList.Add(seqID);
            }
            return oAssemblySeqIDList;
        }

      

		/// <summary>
		/// Converts the assembly ID for the active schema, with the same parse rules as the other
		/// dispatchers.
		/// </summary>
		private ReworkAssemblyDataList GetAllChildAssemblyIDS(string AssemblyID)
		{	
            if (oConfig.UseFENMEROSchema)
                return GetAllChildAssemblyIDS(System.Convert.ToInt32(AssemblyID));
            else
                return GetAllChildAssemblyIDS(new Guid(AssemblyID));
        }

        /// <summary>
        /// Returns every descendant of AssemblyID as ReworkAssemblyData entries holding only
        /// AssemblyID, in post-order: all of a child's descendants come before the child. Example:
        /// A with children B and C, and D under B, gives D, B, C. The assembly itself is not
        /// included; GetAllAssemblySeqID appends it.
        /// </summary>
        private ReworkAssemblyDataList GetAllChildAssemblyIDS(int AssemblyID)
        {
            SqlConnection oSqlConnection = null;
            SqlCommand oSqlCmd = null;
            SqlDataReader oSqlReader = null;

            ReworkAssemblyDataList oFinalAssemblyIDList = new ReworkAssemblyDataList();
            ReworkAssemblyDataList oAssemblyIDList = new ReworkAssemblyDataList();

            try
            {
                oSqlConnection = GetFENMEROConn();
                oSqlCmd = new SqlCommand("GetAllChildAssemblyIDS", oSqlConnection);
                oSqlCmd.CommandType = CommandType.StoredProcedure;
                CreateParams(ref oSqlCmd, "@AssemblyID", SqlDbType.Int, AssemblyID);
                SetCommandTimeOut(ref oSqlCmd);

                oSqlReader = oSqlCmd.ExecuteReader();

                // Only the direct children come back from the procedure; the deeper levels come
                // from the recursion below.
                while (oSqlReader.Read())
                {
                    ReworkAssemblyData rd = new ReworkAssemblyData();
                    rd.AssemblyID = System.Convert.ToString(oSqlReader["AssemblyID"]);
                    oAssemblyIDList.Add(rd);
                }
                // Each recursive call opens its own connection through GetFENMEROConn, so a deep tree
                // holds one connection per level while the recursion runs.
                foreach (ReworkAssemblyData rd in oAssemblyIDList)
                {
                    // This goes through the string overload, which checks UseFENMEROSchema again
                    // before converting back to int.
                    oFinalAssemblyIDList.AddRange(GetAllChildAssemblyIDS(rd.AssemblyID));
                }
                // Direct children are appended after all recursive results, which gives the
                // deepest-first order.
                foreach (ReworkAssemblyData rd in oAssemblyIDList)
                {
                    oFinalAssemblyIDList.Add(rd);
                }
            }
            catch (Exception ex)
            {
                ErrorHandler oErrHandler = new ErrorHandler(ex);
                oErrHandler.ShowDialog();
                oErrHandler.Dispose();
                oErrHandler = null;
            }
            finally
            {
                if (oSqlReader != null)
                {
                    oSqlReader.Close();
                    oSqlReader.Dispose();
                }
                if (oSqlConnection != null)
                {
                    oSqlConnection.Close();
                    oSqlConnection.Dispose();
                }
            }
            
            return oFinalAssemblyIDList;
        }

        /// <summary>
        /// Guid-keyed version. The reader and connection are closed before the recursion, so only
        /// one connection of this method is open at a time. The recursion stops only at assemblies
        /// with no children, so it depends on the ParentAssmID links forming a tree.
        /// </summary>
        private ReworkAssemblyDataList GetAllChildAssemblyIDS(Guid AssemblyID)
        {
            ReworkAssemblyDataList oFinalAssemblyIDList = new ReworkAssemblyDataList();
            ReworkAssemblyDataList oAssemblyIDList = new ReworkAssemblyDataList();

            SqlConnection conn = new SqlConnection(this.sSchedulerConnection);
            conn.Open();
            // Selects only the direct children of AssemblyID.
            string CmdText = "select AssmID from assembly With(NoLock) where ParentAssmID = '" + AssemblyID.ToString() + "'";
            SqlCommand cmd = new SqlCommand(CmdText, conn);
            cmd.CommandTimeout = oConfig.CommandTimeOut;
            SqlDataReader reader = cmd.ExecuteReader();
            while (reader.Read())
            {
                ReworkAssemblyData rd = new ReworkAssemblyData();
                rd.AssemblyID = reader.GetGuid(0).ToString();
                oAssemblyIDList.Add(rd);
            }
            reader.Close();
            conn.Close();
            foreach (ReworkAssemblyData rd in oAssemblyIDList)
            {
                oFinalAssemblyIDList.AddRange(GetAllChildAssemblyIDS(rd.AssemblyID));
            }
            foreach (ReworkAssemblyData rd in oAssemblyIDList)
            {
                oFinalAssemblyIDList.Add(rd);
            }
            return oFinalAssemblyIDList;
        }

		/// <summary>
		/// Returns the assembly's instructions as name/value pairs. The int path calls the
		/// GetAssemblyInstructions procedure; the other path orders the pairs by name in text SQL.
		/// </summary>
		public clsNameValueList GetAssemblyInstructions(string AssemblyID)
		{		
            if (oConfig.UseFENMEROSchema)
                return GetAssemblyInstructions(System.Convert.ToInt32(AssemblyID));
            else
                return GetAssemblyInstructions(new Guid(AssemblyID));           
		}

        /// <summary>
        /// Reads Name and InstructionValue from each row. On error the dialog is shown and the
        /// pairs read so far are returned.
        /// </summary>
        private clsNameValueList GetAssemblyInstructions(int AssemblyID)
        {
            SqlConnection oSqlConnection = null;
            SqlCommand oSqlCmd = null;
            SqlDataReader oSqlReader = null;
            clsNameValueList oNameValueList = new clsNameValueList();

            try
            {
                oSqlConnection = GetFENMEROConn();

                oSqlCmd = new SqlCommand("GetAssemblyInstructions", oSqlConnection);
                oSqlCmd.CommandType = CommandType.StoredProcedure;
                CreateParams(ref oSqlCmd, "@AssemblyID", SqlDbType.Int, AssemblyID);
                SetCommandTimeOut(ref oSqlCmd);

                oSqlReader = oSqlCmd.ExecuteReader();
                while (oSqlReader.Read())
                {
                    clsNameValue oNameValue = new clsNameValue();
                    oNameValue.Name = Convert.ToString(oSqlReader["Name"]);
                    oNameValue.Value = Convert.ToString(oSqlReader["InstructionValue"]);
                    oNameValueList.Add(oNameValue);
                }
            }
            catch (Exception ex)
            {
                ErrorHandler oErrHandler = new ErrorHandler(ex);
                oErrHandler.ShowDialog();
                oErrHandler.Dispose();
                oErrHandler = null;
            }
            finally
            {
                if (oSqlReader != null)
                {
                    oSqlReader.Close();
                    oSqlReader.Dispose();
                }
                if (oSqlConnection != null)
                {
                    oSqlConnection.Close();
                    oSqlConnection.Dispose();
                }
            }

            return oNameValueList;
        }

        /// <summary>
        /// No try block here, so a failure reaches the caller.
        /// </summary>
        private clsNameValueList GetAssemblyInstructions(Guid AssemblyID)
		{
			clsNameValueList oNameValueList = new clsNameValueList();
			SqlConnection oSqlConnection = new SqlConnection (this.sSchedulerConnection);
			oSqlConnection.Open();
			SqlCommand oSqlCommand = new SqlCommand("select * from AssemblyInstruction With(NoLock) where AssemblyID = '" + AssemblyID.ToString() + "' order by name", oSqlConnection);
			oSqlCommand.CommandTimeout = oConfig.CommandTimeOut;
			SqlDataReader oSqlReader = oSqlCommand.ExecuteReader();
			while (oSqlReader.Read())
			{
				clsNameValue oNameValue = new clsNameValue();
				oNameValue.Name = Convert.ToString(oSqlReader["Name"]);
				oNameValue.Value = Convert.ToString(oSqlReader["InstructionValue"]);
				oNameValueList.Add (oNameValue);
			}
			oSqlReader.Close();
			oSqlConnection.Close();
			return oNameValueList;
		}

		/// <summary>
		/// The IDs arrive as strings and are parsed for the active schema. On FENMERO, an empty-GUID
		/// work order is mapped to 0.
		/// </summary>
		public ZALDETIAAssemblySeqList GetAllAssemblySeqForEdit (string WorkOrderID, string AssemblyID)
		{
            if (oConfig.UseFENMEROSchema)
            {
                //if 1=0, don't have to execute. 
                if (WorkOrderID == Guid.Empty.ToString()) WorkOrderID = "0";
                // Convert.ToInt32 throws FormatException for any other GUID text; only the empty
                // GUID is mapped to 0.
                return GetAllAssemblySeqForEdit(System.Convert.ToInt32(WorkOrderID), System.Convert.ToInt32(AssemblyID));

            }
            else
                return GetAllAssemblySeqForEdit (new Guid(WorkOrderID), new Guid(AssemblyID));
		}

        /// <summary>
        /// Loads every instance of AssemblyID in the work order, with its rework fields, employee
        /// name, rework code name and highest schedule status. NULL columns leave the
        /// ZALDETIAAssemblySeq defaults in place, except Status, which becomes 999, and
        /// ReworkCodeName, which becomes "".
        /// </summary>
        private ZALDETIAAssemblySeqList GetAllAssemblySeqForEdit(int WorkOrderID, int AssemblyID)
        {
            ZALDETIAAssemblySeqList oAssemblySeqList = new ZALDETIAAssemblySeqList();
            SqlConnection oSqlConnection = null;
            SqlCommand oSqlCmd = null;
            SqlDataReader oSqlReader = null;

            try
            {
                oSqlConnection = GetFENMEROConn();

                oSqlCmd = new SqlCommand("GetAllAssemblyInstForEdit", oSqlConnection);
                oSqlCmd.CommandType = CommandType.StoredProcedure;
                CreateParams(ref oSqlCmd, "@AssemblyID", SqlDbType.Int, AssemblyID);
                CreateParams(ref oSqlCmd, "@WorkOrderID", SqlDbType.Int, WorkOrderID);
                SetCommandTimeOut(ref oSqlCmd);

                oSqlReader = oSqlCmd.ExecuteReader();
                while (oSqlReader.Read())
                {
                    ZALDETIAAssemblySeq asmSeq = new ZALDETIAAssemblySeq();

                    if (oSqlReader["ASMSEQReworkEmployeeID"] != System.DBNull.Value)
                        asmSeq.ReworkEmployeeID = System.Convert.ToString(oSqlReader["ASMSEQReworkEmployeeID"]);
                    asmSeq.AssemblyID = System.Convert.ToString(oSqlReader["AssemblyID"]);
                    // The int schema's AssemblyInstanceID and InstanceNumber columns fill the same
                    // AssemblySequenceID and SequenceNumber properties the Guid path fills, so
                    // callers can treat both results alike.
                    asmSeq.AssemblySequenceID = System.Convert.ToString(oSqlReader["AssemblyInstanceID"]);
                    asmSeq.SequenceNumber = System.Convert.ToInt32(oSqlReader["InstanceNumber"]);
                    asmSeq.WorkOrderID = System.Convert.ToString(oSqlReader["WorkOrderID"]);

                    // 999 marks a missing status. ReworkAssembly later casts seq.Status straight
                    // to AssemblyStatus, so 999 passes through as an enum value that may have no
                    // name.
                    if (oSqlReader["Status"] != System.DBNull.Value)
                        asmSeq.Status = System.Convert.ToInt32(oSqlReader["Status"]);
                    else
                        asmSeq.Status = 999;
                    // NULL here means the instance has no master-schedule link, and the property
                    // then keeps its default.
                    if (oSqlReader["ScheduleStatus"] != System.DBNull.Value)
                        asmSeq.MaximumStatusOnSchedules = System.Convert.ToInt32(oSqlReader["ScheduleStatus"]);
                    if (oSqlReader["ReusePart"] != System.DBNull.Value)
                        asmSeq.ReusePart = System.Convert.ToBoolean(oSqlReader["ReusePart"]);
                    // Name comes from the rework code joined by the procedure, and is NULL when
                    // the instance has no matching code.
                    if (oSqlReader["Name"] != System.DBNull.Value)
                        asmSeq.ReworkCodeName = System.Convert.ToString(oSqlReader["Name"]);
                    else
                        asmSeq.ReworkCodeName = "";
                    if (oSqlReader["EmployeeName"] != System.DBNull.Value)
                        asmSeq.EmployeeName = System.Convert.ToString(oSqlReader["EmployeeName"]);
                    if (oSqlReader["Reject"] != System.DBNull.Value)
                        asmSeq.Reject = System.Convert.ToBoolean(oSqlReader["Reject"]);
                    if (oSqlReader["Rework"] != System.DBNull.Value)
                        asmSeq.Rework = System.Convert.ToBoolean(oSqlReader["Rework"]);
                    if (oSqlReader["ReworkCode"] != System.DBNull.Value)
                        asmSeq.ReworkCode = System.Convert.ToInt32(oSqlReader["ReworkCode"]);
                    if (oSqlReader["ReworkComment"] != System.DBNull.Value)
                        asmSeq.ReworkComment = System.Convert.ToString(oSqlReader["ReworkComment"]);
                    if (oSqlReader["ReworkCause"] != System.DBNull.Value)
                        asmSeq.ReworkCause = System.Convert.ToString(oSqlReader["ReworkCause"]);
                    if (oSqlReader["Rush"] != System.DBNull.Value)
                        asmSeq.Rush = System.Convert.ToBoolean(oSqlReader["Rush"]);
                    if (oSqlReader["SpecialOrder"] != System.DBNull.Value)
                        asmSeq.SpecialOrder = System.Convert.ToBoolean(oSqlReader["SpecialOrder"]);
                    if (oSqlReader["ExtraData1"] != System.DBNull.Value)
                        asmSeq.Note1 = System.Convert.ToString(oSqlReader["ExtraData1"]);
                    if (oSqlReader["ExtraData2"] != System.DBNull.Value)
                        asmSeq.Note2 = System.Convert.ToString(oSqlReader["ExtraData2"]);

                    oAssemblySeqList.Add(asmSeq);
                }
            }
            catch (Exception ex)
            {
                ErrorHandler oErrHandler = new ErrorHandler(ex);
                oErrHandler.ShowDialog();
                oErrHandler.Dispose();
                oErrHandler = null;
            }
            finally
            {
                if (oSqlReader != null)
                {
                    oSqlReader.Close();
                    oSqlReader.Dispose();
                }
                if (oSqlConnection != null)
                {
                    oSqlConnection.Close();
                    oSqlConnection.Dispose();
                }
            }
            return oAssemblySeqList;
        }

        /// <summary>
        /// Guid-keyed load in text SQL. The ReworkCodes join is LEFT OUTER, so instances without a
        /// rework code still appear, with a NULL Name.
        /// </summary>
        private ZALDETIAAssemblySeqList GetAllAssemblySeqForEdit(Guid WorkOrderID, Guid AssemblyID)
		{
			ZALDETIAAssemblySeqList oAssemblySeqList = new ZALDETIAAssemblySeqList();
			SqlConnection oSqlConnection = new SqlConnection (this.sSchedulerConnection);
			oSqlConnection.Open();
			// EmployeeName is FirstName, a space and LastName. Under SQL Server's default NULL
			// handling, a NULL part makes the whole name NULL, and EmployeeName is then left
			// unset.
			string sSqlCmd = "SELECT ASMSEQ.*, RC.Name, ASMSEQ.ReworkEmployeeID AS ASMSEQReworkEmployeeID, (SELECT FirstName + ' ' + LastName FROM Employees WITH (NoLock) WHERE Employees.EmployeeID = ASMSEQ.ReworkEmployeeID) AS EmployeeName, (SELECT MAX(Status) FROM AssemblyToMasterSchedule With(NoLock) WHERE AssemblySequenceID = ASMSEQ.AssemblySequenceID) AS ScheduleStatus FROM AssemblySequence ASMSEQ With(NoLock) LEFT OUTER JOIN ReworkCodes RC With(NoLock) ON RC.ReworkID = ASMSEQ.ReworkCode WHERE WorkOrderID = '" + WorkOrderID.ToString() + "' AND AssemblyID = '" + AssemblyID.ToString() + "' ";
			SqlCommand oSqlCommand = new SqlCommand(sSqlCmd, oSqlConnection);
			oSqlCommand.CommandTimeout = oConfig.CommandTimeOut;
			SqlDataReader oSqlReader = oSqlCommand.ExecuteReader();
			while (oSqlReader.Read())
			{
				ZALDETIAAssemblySeq asmSeq = new ZALDETIAAssemblySeq();
				
				if (oSqlReader["ASMSEQReworkEmployeeID"] != System.DBNull.Value)
					asmSeq.ReworkEmployeeID = Convert.ToString((Guid)oSqlReader["ASMSEQReworkEmployeeID"]);
				asmSeq.AssemblyID = Convert.ToString((Guid)oSqlReader["AssemblyID"]);
				asmSeq.AssemblySequenceID = Convert.ToString((Guid)oSqlReader["AssemblySequenceID"]);
				asmSeq.SequenceNumber = (int)oSqlReader["SequenceNumber"];
				asmSeq.WorkOrderID = Convert.ToString((Guid)oSqlReader["WorkOrderID"]);
				
				if (oSqlReader["Status"] != System.DBNull.Value)
					asmSeq.Status = (int)oSqlReader["Status"];
				else
					asmSeq.Status = 999;
				if (oSqlReader["ScheduleStatus"] != System.DBNull.Value)
					asmSeq.MaximumStatusOnSchedules = (int)oSqlReader["ScheduleStatus"];
				if (oSqlReader["ReusePart"] != System.DBNull.Value)
					asmSeq.ReusePart = Convert.ToBoolean (oSqlReader["ReusePart"]);
				if (oSqlReader["Name"] != System.DBNull.Value)
					asmSeq.ReworkCodeName = Convert.ToString (oSqlReader["Name"]);
				else
					asmSeq.ReworkCodeName = "";
				if (oSqlReader["EmployeeName"] != System.DBNull.Value)
					asmSeq.EmployeeName = Convert.ToString(oSqlReader["EmployeeName"]);

				if (oSqlReader["Reject"] != System.DBNull.Value)
					asmSeq.Reject = Convert.ToBoolean (oSqlReader["Reject"]);
				if (oSqlReader["Rework"] != System.DBNull.Value)
					asmSeq.Rework = Convert.ToBoolean (oSqlReader["Rework"]);
				if (oSqlReader["ReworkCode"] != System.DBNull.Value)
					asmSeq.ReworkCode = (int)oSqlReader["ReworkCode"];
				if (oSqlReader["ReworkComment"] != System.DBNull.Value)
					asmSeq.ReworkComment = Convert.ToString (oSqlReader["ReworkComment"]);
				if (oSqlReader["ReworkCause"] != System.DBNull.Value)
					asmSeq.ReworkCause = Convert.ToString (oSqlReader["ReworkCause"]);
				if (oSqlReader["Rush"] != System.DBNull.Value)
					asmSeq.Rush = Convert.ToBoolean (oSqlReader["Rush"]);
				if (oSqlReader["Reject"] != System.DBNull.Value)
					asmSeq.Reject = Convert.ToBoolean (oSqlReader["Reject"]);
				if (oSqlReader["SpecialOrder"] != System.DBNull.Value)
					asmSeq.SpecialOrder = Convert.ToBoolean (oSqlReader["SpecialOrder"]);
				if (oSqlReader["ExtraData1"] != System.DBNull.Value)
					asmSeq.Note1 = Convert.ToString (oSqlReader["ExtraData1"]);
				if (oSqlReader["ExtraData2"] != System.DBNull.Value)
					asmSeq.Note2 = Convert.ToString (oSqlReader["ExtraData2"]);
				oAssemblySeqList.Add (asmSeq);
			}
			oSqlReader.Close();
			oSqlConnection.Close();
			return oAssemblySeqList;
		}

        /// <summary>
        /// Parses EmployeeID for the active schema and gives every item in the list the same rework
        /// code, comment, cause, notes and employee. Returns false when the chosen overload hits an
        /// error.
        /// </summary>
        public bool UpdateAssembly(ZALDETIAAssemblySeqList oZALDETIAAssemblySeqList, int ReworkCode, string Comment, string Cause, string note1, string note2, string EmployeeID)
        {
            
            if (oConfig.UseFENMEROSchema) 
                return UpdateAssembly(oZALDETIAAssemblySeqList, ReworkCode, Comment, Cause, note1, note2, System.Convert.ToInt32(EmployeeID));
            else             
                return UpdateAssembly(oZALDETIAAssemblySeqList, ReworkCode, Comment, Cause, note1, note2, new Guid(EmployeeID));
        }

        /// <summary>
        /// Calls UpdateAssemblyInstance once per item on one connection, with no transaction. If a
        /// call fails, the items before it stay updated, the rest are skipped, the dialog is shown
        /// and false is returned. An empty list makes no calls and returns true.
        /// </summary>
        private bool UpdateAssembly (ZALDETIAAssemblySeqList oZALDETIAAssemblySeqList, int ReworkCode, string Comment, string Cause, string note1, string note2, int EmployeeID)
        {
            bool bSuccess = true;
                  
            SqlConnection oSqlConnection = null;
            SqlCommand oSqlCommand = null;
            try
            {
                oSqlConnection = GetFENMEROConn();

                //GetSPRecords
                foreach (ZALDETIAAssemblySeq oZALDETIAAssemblySeq in oZALDETIAAssemblySeqList)
                {                        
                    // A new command is created for each item, since each call needs a fresh
                    // parameter set.
                    oSqlCommand = new SqlCommand("UpdateAssemblyInstance", oSqlConnection);
                    oSqlCommand.CommandType = CommandType.StoredProcedure;
                    // On this schema every item's AssemblySequenceID must be numeric text.
                    CreateParams(ref oSqlCommand, "@AssemblyInstanceID", SqlDbType.Int, System.Convert.ToInt32(oZALDETIAAssemblySeq.AssemblySequenceID));
                    CreateParams(ref oSqlCommand, "@ReworkCode", SqlDbType.Int, ReworkCode);
                    CreateParams(ref oSqlCommand, "@ReworkComment", SqlDbType.VarChar, Comment);
                    CreateParams(ref oSqlCommand, "@ReworkCause", SqlDbType.VarChar, Cause);
                    CreateParams(ref oSqlCommand, "@ExtraData1", SqlDbType.VarChar, note1);
                    CreateParams(ref oSqlCommand, "@ExtraData2", SqlDbType.VarChar, note2);
                    CreateParams(ref oSqlCommand, "@ReworkEmployeeID", SqlDbType.Int, EmployeeID);
                    SetCommandTimeOut(ref oSqlCommand);

                    oSqlCommand.ExecuteNonQuery();
                }
            }
            catch (Exception ex)
            {
                ErrorHandler oErrHandler = new ErrorHandler(ex);
                oErrHandler.ShowDialog();
                oErrHandler.Dispose();
                oErrHandler = null;
                bSuccess = false;
            }
            finally
            {                    
                if (oSqlConnection != null)
                {
                    oSqlConnection.Close();
                    oSqlConnection.Dispose();
                }
            }
			return bSuccess;
        }

		private bool UpdateAssembly (ZALDETIAAssemblySeqList oZALDETIAAssemblySeqList, int ReworkCode, string Comment, string Cause, string note1, string note2, Guid EmployeeID)
		{
			bool bSuccess = true;

			SqlConnection oSqlConnection = null;
			SqlTransaction oSqlTransaction = null;
			SqlCommand oSqlCommand = null;
			
			try
			{
				//GetRecords SQL
				string strSqlRecords = string.Empty;
				int iIndex = 0;
				strSqlRecords += "BEGIN \r\n";
				foreach (ZALDETIAAssemblySeq oZALDETIAAssemblySeq in oZALDETIAAssemblySeqList)
				{
					// Each statement sets the same five rework fields and the employee, and
					// differs only in its ID parameter name.
					strSqlRecords += " Update AssemblySequence set " +
						" ReworkCode=@ReworkCode, " +
						" ReworkComment=@ReworkComment, " +
						" ReworkCause=@ReworkCause, " +
						" ExtraData1=@ExtraData1, " +
						" ExtraData2=@ExtraData2, " +						
						" ReworkEmployeeID=@ReworkEmployeeID " +
						"   where AssemblySequenceID = @AssemblySequenceID" + iIndex.ToString() + " \r\n ";
					iIndex++;
				}
				strSqlRecords += "END \r\n";
				
				oSqlConnection = new SqlConnection (this.sSchedulerConnection);
				oSqlConnection.Open();
				// The transaction starts after the batch text is built, so the text-building work
				// is never inside an open transaction.
				oSqlTransaction = oSqlConnection.BeginTransaction();
				
                oSqlCommand = new SqlCommand(strSqlRecords, oSqlConnection, oSqlTransaction);
				CreateParams(ref oSqlCommand, "@ReworkCode", SqlDbType.Int, ReworkCode);
				CreateParams(ref oSqlCommand, "@ReworkComment", SqlDbType.VarChar, Comment);
				CreateParams(ref oSqlCommand, "@ReworkCause", SqlDbType.VarChar, Cause);
				CreateParams(ref oSqlCommand, "@ExtraData1", SqlDbType.VarChar, note1);
				CreateParams(ref oSqlCommand, "@ExtraData2", SqlDbType.VarChar, note2);
				CreateParams(ref oSqlCommand, "@ReworkEmployeeID", SqlDbType.UniqueIdentifier, EmployeeID);
				// The index restarts at 0 so the parameter names match the statement built above.
				// Both loops must walk the list in the same order.
				iIndex = 0;
				foreach (ZALDETIAAssemblySeq oZALDETIAAssemblySeq in oZALDETIAAssemblySeqList)
				{
					// IDs are bound as VarChar and converted by the server when compared with the
					// uniqueidentifier column.
					CreateParams(ref oSqlCommand, "@AssemblySequenceID" + iIndex.ToString(), SqlDbType.VarChar, oZALDETIAAssemblySeq.AssemblySequenceID);
					iIndex++;
				}
				oSqlCommand.ExecuteNonQuery();
				oSqlTransaction.Commit();
			}
			catch
			{
				// Any exception rolls back and returns false. The error itself is neither shown
				// nor rethrown here.
				oSqlTransaction.Rollback();
				bSuccess = false;
			}
			finally
			{
				// Cleanup disposes the command first, then the transaction, then the connection.
				if (oSqlCommand != null)
				{
					oSqlCommand.Dispose();
					oSqlCommand = null;
				}
				if (oSqlTransaction != null)
				{
					oSqlTransaction.Dispose();
					oSqlTransaction = null;
				}
				if (oSqlConnection != null)
				{
					oSqlConnection.Close();
					oSqlConnection.Dispose();
					oSqlConnection = null;
				}
			}
			return bSuccess;
		}

		//this function is used to rework a WO of this line
        public bool ReworkWorkOrder(string WorkOrderID, int ReworkCode, string Comment, string Cause, string LineItemID, bool reusePart, string EmployeeID, string UserID, string MachineID, bool BackOrder)
        {        
            // UserID, MachineID and LineItemID are GUIDs on both schemas. Only the work-order and
            // employee keys change type, to int on FENMERO.
            if (oConfig.UseFENMEROSchema)
                return ReworkWorkOrder(System.Convert.ToInt32(WorkOrderID), ReworkCode, Comment, Cause, new Guid(LineItemID), reusePart, System.Convert.ToInt32(EmployeeID), new Guid(UserID), new Guid(MachineID), BackOrder);
            else
                return ReworkWorkOrder(new Guid(WorkOrderID), ReworkCode, Comment, Cause, new Guid(LineItemID), reusePart, new Guid(EmployeeID), new Guid(UserID), new Guid(MachineID), BackOrder);
        }

        /// <summary>
        /// Leaves the whole work-order rework to the ReworkWorkOrder procedure on the int-keyed
        /// database. No client-side transaction is opened. On error the dialog is shown and false
        /// is returned.
        /// </summary>
        private bool ReworkWorkOrder(int WorkOrderID, int ReworkCode, string Comment, string Cause, Guid LineItemID, bool reusePart, int EmployeeID, Guid UserID, Guid MachineID, bool BackOrder)
        {
            bool bSuccess = true;

            SqlConnection oSqlConnection = null;
            SqlCommand oSqlCommand = null;

            try
            {
                
                oSqlConnection = GetFENMEROConn();
                oSqlCommand = new SqlCommand("ReworkWorkOrder", oSqlConnection);
                oSqlCommand.CommandType = CommandType.StoredProcedure;
                // UserID and MachineID are sent as GUIDs on this schema too, next to the int
                // work-order and employee keys.
                CreateParams(ref oSqlCommand, "@UserID", SqlDbType.UniqueIdentifier, UserID);
                CreateParams(ref oSqlCommand, "@MachineID", SqlDbType.UniqueIdentifier, MachineID);
                CreateParams(ref oSqlCommand, "@WorkOrderID", SqlDbType.Int, WorkOrderID);
                CreateParams(ref oSqlCommand, "@ReusePart", SqlDbType.Bit, reusePart);
                CreateParams(ref oSqlCommand, "@ReworkCode", SqlDbType.Int, ReworkCode); 
                CreateParams(ref oSqlCommand, "@Comment", SqlDbType.VarChar, Comment);
                CreateParams(ref oSqlCommand, "@Cause", SqlDbType.VarChar, Cause);
                CreateParams(ref oSqlCommand, "@EmployeeID", SqlDbType.Int, EmployeeID);
                CreateParams(ref oSqlCommand, "@BackOrder", SqlDbType.Bit, BackOrder); 
                SetCommandTimeOut(ref oSqlCommand);

                oSqlCommand.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                ErrorHandler oErrHandler = new ErrorHandler(ex);
                oErrHandler.ShowDialog();
                oErrHandler.Dispose();
                oErrHandler = null;
                bSuccess = false;
            }
            finally
            {
                if (oSqlConnection != null)
                {
                    oSqlConnection.Close();
                    oSqlConnection.Dispose();
                }
            }
            return bSuccess;
        }

        /// <summary>
        /// Guid-keyed variant. It runs ReworkWorkOrder inside a transaction on the scheduler
        /// connection and also sends both database names for the procedure to use. On error it
        /// rolls back, shows the message in ZALDETIABox and returns false.
        /// </summary>
        private bool ReworkWorkOrder(Guid WorkOrderID, int ReworkCode, string Comment, string Cause, Guid LineItemID, bool reusePart, Guid EmployeeID, Guid UserID, Guid MachineID, bool BackOrder)
		{
			bool bSuccess = true;

			SqlConnection oSqlConnection = null;
			SqlTransaction oSqlTransaction = null;
			SqlCommand oSqlCommand = null;
			
			try
			{
				// These helpers must run in this order: the command is created on the open
				// connection after the transaction has begun, so that it can carry that
				// transaction.
				OpenConnection(ref oSqlConnection, this.sSchedulerConnection);
				BeginTransaction(oSqlConnection, ref oSqlTransaction);
				CreateCommand (ref oSqlCommand, oSqlConnection, oSqlTransaction);
                SetCommandTimeOut(ref oSqlCommand);
				
				oSqlCommand.CommandType = CommandType.StoredProcedure;	
				oSqlCommand.CommandText = "ReworkWorkOrder";
				CreateParams (ref oSqlCommand, "@UserID", SqlDbType.UniqueIdentifier, UserID);
				CreateParams (ref oSqlCommand, "@MachineID", SqlDbType.UniqueIdentifier, MachineID);
				CreateParams (ref oSqlCommand, "@WorkOrderID", SqlDbType.UniqueIdentifier, WorkOrderID);
				CreateParams (ref oSqlCommand, "@TPDatabase", SqlDbType.VarChar, sInventoryDatabase);
				CreateParams (ref oSqlCommand, "@MPDatabase", SqlDbType.VarChar, sSchedulerDatabase);
				CreateParams (ref oSqlCommand, "@reusePart", SqlDbType.Bit, reusePart);
				// The rework code is sent as VarChar on this schema, while the FENMERO path sends it
				// as Int.
				CreateParams (ref oSqlCommand, "@ReworkCode", SqlDbType.VarChar, ReworkCode);
				CreateParams (ref oSqlCommand, "@Comment", SqlDbType.VarChar, Comment);
				CreateParams (ref oSqlCommand, "@Cause", SqlDbType.VarChar, Cause);
				CreateParams (ref oSqlCommand, "@EmployeeID", SqlDbType.UniqueIdentifier, EmployeeID);
				CreateParams (ref oSqlCommand, "@BackOrder", SqlDbType.Bit, BackOrder);

				oSqlCommand.ExecuteNonQuery();
				TransactionCommit(ref oSqlTransaction);
			}
			catch (Exception ex)
			{
				// TransactionRollback swallows its own failures, so the original exception's
				// message is still shown below.
				TransactionRollback(ref oSqlTransaction);

				bSuccess = false;
				ZALDETIABox.Show (ex.Message, "Error");
			}
			finally
			{
				// Each Close helper checks for null, so cleanup also runs when a failure came
				// before the object was created.
				CloseTransaction(ref oSqlTransaction);
				CloseCommand(ref oSqlCommand);
				CloseConnection(ref oSqlConnection);
			}
			return bSuccess;
        }
	
        /// <summary>
        /// Parses the keys for the active schema. AssemblyIDs stays a single string and is passed
        /// through unchanged as one VarChar parameter.
        /// </summary>
        public bool ReworkAssemblies(string AssemblyIDs, string WorkOrderID, int ReworkCode, string Comment, string Cause, string LineItemID, bool reusePart, string EmployeeID, string UserID, string MachineID, bool BackOrder)
        {            
            if (oConfig.UseFENMEROSchema)
                return ReworkAssemblies(AssemblyIDs, System.Convert.ToInt32(WorkOrderID), ReworkCode, Comment, Cause, new Guid(LineItemID), reusePart, System.Convert.ToInt32(EmployeeID), new Guid(UserID), new Guid(MachineID), BackOrder);
            else
                return ReworkAssemblies(AssemblyIDs, new Guid(WorkOrderID), ReworkCode, Comment, Cause, new Guid(LineItemID), reusePart, new Guid(EmployeeID), new Guid(UserID), new Guid(MachineID), BackOrder);
        }

        /// <summary>
        /// Int-keyed: one ReworkAssemblies procedure call, with no client-side transaction. Errors
        /// go to the dialog and the method returns false.
        /// </summary>
        private bool ReworkAssemblies(string AssemblyIDs, int WorkOrderID, int ReworkCode, string Comment, string Cause, Guid LineItemID, bool reusePart, int EmployeeID, Guid UserID, Guid MachineID, bool BackOrder)
        {
            bool bSuccess = true;

            SqlConnection oSqlConnection = null;
            SqlCommand oSqlCommand = null;

            try
            {

                oSqlConnection = GetFENMEROConn();
                oSqlCommand = new SqlCommand("ReworkAssemblies", oSqlConnection);
                oSqlCommand.CommandType = CommandType.StoredProcedure;
                CreateParams(ref oSqlCommand, "@UserID", SqlDbType.UniqueIdentifier, UserID);
                CreateParams(ref oSqlCommand, "@MachineID", SqlDbType.UniqueIdentifier, MachineID);
                // How the IDs inside AssemblyIDs are separated and parsed is up to the procedure;
                // this method does not look into the string.
                CreateParams(ref oSqlCommand, "@AssemblyIDs", SqlDbType.VarChar, AssemblyIDs);
                CreateParams(ref oSqlCommand, "@WorkOrderID", SqlDbType.Int, WorkOrderID);
                CreateParams(ref oSqlCommand, "@ReusePart", SqlDbType.Bit, reusePart);
                CreateParams(ref oSqlCommand, "@ReworkCode", SqlDbType.Int, ReworkCode);
                CreateParams(ref oSqlCommand, "@Comment", SqlDbType.VarChar, Comment);
                CreateParams(ref oSqlCommand, "@Cause", SqlDbType.VarChar, Cause);
                CreateParams(ref oSqlCommand, "@EmployeeID", SqlDbType.Int, EmployeeID);
                CreateParams(ref oSqlCommand, "@BackOrder", SqlDbType.Bit, BackOrder);
                SetCommandTimeOut(ref oSqlCommand);

                oSqlCommand.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                ErrorHandler oErrHandler = new ErrorHandler(ex);
                oErrHandler.ShowDialog();
                oErrHandler.Dispose();
                oErrHandler = null;
                bSuccess = false;
            }
            finally
            {
                if (oSqlConnection != null)
                {
                    oSqlConnection.Close();
                    oSqlConnection.Dispose();
                }
            }
            return bSuccess;
        }

        /// <summary>
        /// Guid-keyed: the same procedure name inside a transaction, plus the two database names.
        /// As in ReworkWorkOrder, the rework code is sent as VarChar here.
        /// </summary>
        private bool ReworkAssemblies(string AssemblyIDs, Guid WorkOrderID, int ReworkCode, string Comment, string Cause, Guid LineItemID, bool reusePart, Guid EmployeeID, Guid UserID, Guid MachineID, bool BackOrder)
		{
            bool bSuccess = true;

            SqlConnection oSqlConnection = null;
            SqlTransaction oSqlTransaction = null;
            SqlCommand oSqlCommand = null;

            try
            {
                OpenConnection(ref oSqlConnection, this.sSchedulerConnection);
                BeginTransaction(oSqlConnection, ref oSqlTransaction);
                CreateCommand(ref oSqlCommand, oSqlConnection, oSqlTransaction);
                SetCommandTimeOut(ref oSqlCommand);

                oSqlCommand.CommandType = CommandType.StoredProcedure;
                oSqlCommand.CommandText = "ReworkAssemblies";
                CreateParams(ref oSqlCommand, "@UserID", SqlDbType.UniqueIdentifier, UserID);
                CreateParams(ref oSqlCommand, "@MachineID", SqlDbType.UniqueIdentifier, MachineID);
                CreateParams(ref oSqlCommand, "@AssemblyIDs", SqlDbType.VarChar, AssemblyIDs);
				CreateParams (ref oSqlCommand, "@WorkOrderID", SqlDbType.UniqueIdentifier, WorkOrderID);
				CreateParams (ref oSqlCommand, "@TPDatabase", SqlDbType.VarChar, sInventoryDatabase);
				CreateParams (ref oSqlCommand, "@MPDatabase", SqlDbType.VarChar, sSchedulerDatabase);
				CreateParams (ref oSqlCommand, "@reusePart", SqlDbType.Bit, reusePart);
				CreateParams (ref oSqlCommand, "@ReworkCode", SqlDbType.VarChar, ReworkCode);
				CreateParams (ref oSqlCommand, "@Comment", SqlDbType.VarChar, Comment);
				CreateParams (ref oSqlCommand, "@Cause", SqlDbType.VarChar, Cause);
				CreateParams (ref oSqlCommand, "@EmployeeID", SqlDbType.UniqueIdentifier, EmployeeID);
				CreateParams (ref oSqlCommand, "@BackOrder", SqlDbType.Bit, BackOrder);

                oSqlCommand.ExecuteNonQuery();
                TransactionCommit(ref oSqlTransaction);
			}
			catch (Exception ex)
			{
                TransactionRollback(ref oSqlTransaction);

                bSuccess = false;
				ZALDETIABox.Show (ex.Message, "Error");
			}
			finally
			{
                CloseTransaction(ref oSqlTransaction);
                CloseCommand(ref oSqlCommand);
                CloseConnection(ref oSqlConnection);
			}

            return bSuccess;
		}

		//this function is used to rework one assembly of this WO.
		public bool ReworkAssemblyWithStoreProcedure(ZALDETIAAssemblySeq seq, int ReworkCode, string Comment, string Cause, bool ProcessChildAssemblies, string note1, string note2, string LineItemID, bool reusePart, string EmployeeID, string UserID, bool BackOrder)
		{
			// Parses EmployeeID for the active schema. UserID is parsed as a Guid and handed on,
			// while the procedures receive the user and machine from m_clsAppObject.
			if (oConfig.UseFENMEROSchema)
				return ReworkAssemblyWithStoreProcedure(seq, ReworkCode, Comment, Cause, ProcessChildAssemblies, note1, note2, new Guid (LineItemID), reusePart, System.Convert.ToInt32(EmployeeID), new Guid(UserID), BackOrder);
			else
				return ReworkAssemblyWithStoreProcedure(seq, ReworkCode, Comment, Cause, ProcessChildAssemblies, note1, note2, new Guid (LineItemID), reusePart, new Guid(EmployeeID), new Guid(UserID), BackOrder);
			
		}
		/// <summary>
		/// Leaves the whole rework of one instance to the ReworkAssembly procedure.
		/// ProcessChildAssemblies tells the procedure whether to include child assemblies. No
		/// client-side transaction is opened.
		/// </summary>
		private bool ReworkAssemblyWithStoreProcedure(ZALDETIAAssemblySeq seq, int ReworkCode, string Comment, string Cause, bool ProcessChildAssemblies, string note1, string note2, Guid LineItemID, bool reusePart, int EmployeeID, Guid UserID, bool BackOrder)
		{
			bool bSuccess = true;

			SqlConnection oSqlConnection = null;
			SqlCommand oSqlCommand = null;

			try
			{
				oSqlConnection = GetFENMEROConn();
				oSqlCommand = new SqlCommand("ReworkAssembly", oSqlConnection);
				oSqlCommand.CommandType = CommandType.StoredProcedure;

				//User and Machine should not be empty , but in the test part in application 
				//we can not Initialize application Object , so if it is null , we set them as empty 
				//value only for test , normal use it will not be null 

				Guid UID = Guid.Empty;
				Guid MID = Guid.Empty;

				if (this.m_clsAppObject!=null)
				{
					UID = m_clsAppObject.User.UserID;
					MID = m_clsAppObject.User.MachineID;
				}
				CreateParams(ref oSqlCommand, "@UserID", SqlDbType.UniqueIdentifier, UID);
				CreateParams(ref oSqlCommand, "@MachineID", SqlDbType.UniqueIdentifier, MID);
				// On this schema seq.AssemblySequenceID must be numeric text; otherwise
				// Convert.ToInt32 throws and the dialog shows the error.
				CreateParams(ref oSqlCommand, "@AssemblyInstanceID", SqlDbType.Int, System.Convert.ToInt32(seq.AssemblySequenceID));
				CreateParams(ref oSqlCommand, "@ReusePart", SqlDbType.Bit, reusePart);
				CreateParams(ref oSqlCommand, "@ProcessChildAssemblies", SqlDbType.Bit, ProcessChildAssemblies);
				CreateParams(ref oSqlCommand, "@ReworkCode", SqlDbType.Int, ReworkCode);
				CreateParams(ref oSqlCommand, "@Comment", SqlDbType.VarChar, Comment);
				CreateParams(ref oSqlCommand, "@Cause", SqlDbType.VarChar, Cause);
				CreateParams(ref oSqlCommand, "@note1", SqlDbType.VarChar, note1);
				CreateParams(ref oSqlCommand, "@note2", SqlDbType.VarChar, note2);
				CreateParams(ref oSqlCommand, "@EmployeeID", SqlDbType.Int, EmployeeID);
				CreateParams(ref oSqlCommand, "@BackOrder", SqlDbType.Bit, BackOrder);
                SetCommandTimeOut(ref oSqlCommand);

				oSqlCommand.ExecuteNonQuery();
			}
			catch (Exception ex)
			{
				ErrorHandler oErrHandler = new ErrorHandler(ex);
				oErrHandler.ShowDialog();
				oErrHandler.Dispose();
				oErrHandler = null;
				bSuccess = false;
			}
			finally
			{
				if (oSqlConnection != null)
				{
					oSqlConnection.Close();
					oSqlConnection.Dispose();
				}
			}
			return bSuccess;
		}

        private bool ReworkAssemblyWithStoreProcedure(ZALDETIAAssemblySeq seq, int ReworkCode, string Comment, string Cause, bool ProcessChildAssemblies, string note1, string note2, Guid LineItemID, bool reusePart, Guid EmployeeID, Guid UserID, bool BackOrder)
		{
			bool bSuccess = true;
		
			SqlConnection oSqlConnection = null;
			SqlTransaction oSqlTransaction = null;
			SqlCommand oSqlCommand = null;

			try
			{
				OpenConnection(ref oSqlConnection, this.sSchedulerConnection);
				BeginTransaction(oSqlConnection, ref oSqlTransaction);
				CreateCommand (ref oSqlCommand, oSqlConnection, oSqlTransaction);
                SetCommandTimeOut(ref oSqlCommand);
				
				oSqlCommand.CommandType = CommandType.StoredProcedure;
				oSqlCommand.CommandText = "ReworkAssembly";

				//User and Machine should not be empty , but in the test part in application 
				//we can not Initialize application Object , so if it is null , we set them as empty 
				//value only for test , normal use it will not be null 

				Guid UID = Guid.Empty;
				Guid MID = Guid.Empty;

				if (this.m_clsAppObject!=null)
				{
					UID = m_clsAppObject.User.UserID;
					MID = m_clsAppObject.User.MachineID;
				}
				CreateParams(ref oSqlCommand, "@UserID", SqlDbType.UniqueIdentifier, UID);
				CreateParams(ref oSqlCommand, "@MachineID", SqlDbType.UniqueIdentifier, MID);			
				// new Guid throws FormatException for text that is not a GUID. This happens inside
				// the try, so it rolls back and returns false.
				CreateParams(ref oSqlCommand, "@AssemblySequenceID", SqlDbType.UniqueIdentifier, new Guid(seq.AssemblySequenceID));
				CreateParams(ref oSqlCommand, "@TPDatabase", SqlDbType.VarChar, sInventoryDatabase);
				CreateParams(ref oSqlCommand, "@MPDatabase", SqlDbType.VarChar, sSchedulerDatabase);
				CreateParams(ref oSqlCommand, "@reusePart", SqlDbType.Bit, reusePart);
				CreateParams(ref oSqlCommand, "@ProcessChildAssemblies", SqlDbType.Bit, ProcessChildAssemblies);
				CreateParams(ref oSqlCommand, "@ReworkCode", SqlDbType.VarChar, ReworkCode);
				CreateParams(ref oSqlCommand, "@Comment", SqlDbType.VarChar, Comment);
				CreateParams(ref oSqlCommand, "@Cause", SqlDbType.VarChar, Cause);
				CreateParams(ref oSqlCommand, "@note1", SqlDbType.VarChar, note1);
				CreateParams(ref oSqlCommand, "@note2", SqlDbType.VarChar, note2);
				CreateParams(ref oSqlCommand, "@EmployeeID", SqlDbType.UniqueIdentifier, EmployeeID);
				CreateParams(ref oSqlCommand, "@BackOrder", SqlDbType.Bit, BackOrder);
				oSqlCommand.ExecuteNonQuery();
				TransactionCommit(ref oSqlTransaction);
			}
			catch (Exception ex)
			{
				TransactionRollback(ref oSqlTransaction);
				bSuccess = false;
				ZALDETIABox.Show (ex.Message, "Error");
			}
			finally
			{
				CloseTransaction(ref oSqlTransaction);
				CloseCommand(ref oSqlCommand);
				CloseConnection(ref oSqlConnection);
			}
			return bSuccess;
        }

		//this function is used to rework one assembly of this WO.
		public bool ReworkAssembly(ZALDETIAAssemblySeq seq, int ReworkCode, string Comment, string Cause, bool ProcessChildAssemblies, string note1, string note2, string LineItemID, bool reusePart, string EmployeeID, string UserID)
		{
			// Performs the rework in client code rather than in one procedure. It flags the
			// original instances as rejected, creates a replacement instance for each, writes a
			// rework record and a history line, then copies parts, work-center links and
			// master-schedule links. The steps that take conn and trans share one transaction.
			// GetAllAssemblySeqID, GetNextSequenceNumber and the oDataAccess calls open their own
			// connections. Any exception rolls back, closes the connection and is rethrown.
			bool bSuccess = true;
		
			int newSeqNumber = 0;
			SqlConnection conn = null;
			// The connection is chosen by schema, and the helpers below run their commands on it.
			if (oConfig.UseFENMEROSchema)
			{
				conn = GetFENMEROConn();
			}
			else
			{
				conn = new SqlConnection(this.sSchedulerConnection);
				conn.Open();
			}
			// The transaction begins before the try block, so a failure to begin reaches the
			// caller directly.
			SqlTransaction trans = conn.BeginTransaction();

			try
			{
			ReworkAssemblyDataList alOrigAssemblySeqID = new ReworkAssemblyDataList();
			// With children, the list holds every live descendant instance followed by the
			// reworked one. The last entry's statuses come from seq.MaximumStatusOnSchedules.
			if (ProcessChildAssemblies)
				alOrigAssemblySeqID = GetAllAssemblySeqID (seq.AssemblyID, seq.AssemblySequenceID, seq.WorkOrderID, reusePart, (AssemblyStatus)seq.MaximumStatusOnSchedules);
			else
			{
				// Without children, only the selected instance is reworked, using its own Status
				// and its highest schedule status.
				ReworkAssemblyData rd = new ReworkAssemblyData();
				rd.AssemblyID = seq.AssemblyID.ToString();
				rd.OldAssemblySeqID = seq.AssemblySequenceID.ToString();
				rd.ReusePart = reusePart;
				rd.Status = (AssemblyStatus)seq.Status;
                rd.MaximumStatusInSchedule = (AssemblyStatus)seq.MaximumStatusOnSchedules;
				rd.WorkorderID = seq.WorkOrderID.ToString();
				alOrigAssemblySeqID.Add (rd);
			}

			// All originals are flagged before any replacement exists. On the Guid path,
			// seq.SequenceNumber is written to each flagged original as its ParentSequenceNumber.
			UpdateAssemblySeqRejectFlag (alOrigAssemblySeqID, ReworkCode, Comment, Cause, note1, note2, reusePart, EmployeeID, seq.SequenceNumber, true, conn, trans);
			foreach (ReworkAssemblyData rd in alOrigAssemblySeqID)
			{
				// newSeqNumber is passed by ref and is set by the Guid-keyed insert, so the
				// history line below reports the number just assigned.
				rd.NewAssemblySeqID = Convert.ToString(AddNewAssemblySeq (seq, rd, ReworkCode, Comment, Cause, note1, note2, conn, trans, reusePart, EmployeeID, ref newSeqNumber));
				AddAssemblySeqToReworks (rd, conn, trans);
				// The note reads, for example, "Set Reject flag to True. New sequence # 1234",
				// since (true).ToString() gives "True".
				this.oDataAccess.AddAssemblySequenceHistory (rd.OldAssemblySeqID.ToString(), "ReworkAssembly", "Set Reject flag to " + (true).ToString() + ". New sequence # " + newSeqNumber.ToString());
			}
			// Parts, work centers and schedules are copied in separate passes, each starting only
			// after every replacement instance already exists.
			foreach (ReworkAssemblyData rd in alOrigAssemblySeqID)
			{
				CopyAssemblySeqParts (rd, conn, trans, UserID);
			}
			foreach (ReworkAssemblyData rd in alOrigAssemblySeqID)
			{
                AddAssemblyToWorkCenter(rd, conn, trans);
			}
			foreach (ReworkAssemblyData rd in alOrigAssemblySeqID)
			{
				// Besides the link itself, AddAssemblyToMasterSchedule copies the StartDate from
				// the old link to the new one.
				AddAssemblyToMasterSchedule(rd, conn, trans);
			}
			// bSuccess never changes in this method, so the commit always runs. An exception
			// rolls back the transaction and closes the connection before it escapes.
			if (bSuccess)
			{
				// The commit and close run only when the try block completes without an exception.
				trans.Commit();
				conn.Close();
			}
			}
			catch
			{
				// Unlike most methods here, no dialog is shown: the exception is rethrown to the
				// caller after the rollback and close.
				TransactionRollback(ref trans);
				CloseConnection(ref conn);
				throw;
			}
			return bSuccess;
		}

		/// <summary>
		/// Writes a Reworks row for the new instance, built from values stored on that instance and
		/// on its work order. The int path reads those values with GetAssemblyInstanceForRework and
		/// inserts through AddAssemblyInstanceToReworks. The Guid path uses a text query and an
		/// INSERT. The method always returns 0.
		/// </summary>
		private int AddAssemblySeqToReworks(ReworkAssemblyData inputAssemSeqID, SqlConnection connParam, SqlTransaction transParam)
		{
			//inserting reworks record
			if (this.oConfig.UseFENMEROSchema)
			{
				SqlDataReader oDR = null;
                SqlCommand oSP_SqlCmd = new SqlCommand("GetAssemblyInstanceForRework", connParam, transParam);
                oSP_SqlCmd.CommandType = CommandType.StoredProcedure;
                // The new instance's ID must be numeric text here; it was stored in
                // NewAssemblySeqID by ReworkAssembly just before this call.
                CreateParams(ref oSP_SqlCmd, "@AssemblyInstanceID", SqlDbType.Int, System.Convert.ToInt32(inputAssemSeqID.NewAssemblySeqID));
                SetCommandTimeOut(ref oSP_SqlCmd);
				// The reader stays open while the insert procedure runs on the same connection.
				// That requires MARS in the FENMERO connection string, or the insert throws.
				oDR = oSP_SqlCmd.ExecuteReader();

				while (oDR.Read())
				{
					int iReworkCode;
					// The ID stays null when the column is NULL. Convert.ToInt32 of a null string
					// is 0, so a missing employee is sent as 0.
					string sReworkEmployeeID = null;
					// A NULL rework code is recorded as 0.
					if (oDR["ReworkCode"] == System.DBNull.Value)
						iReworkCode = 0;
					else 
						iReworkCode = System.Convert.ToInt32(oDR["ReworkCode"]);
					if (oDR["ReworkEmployeeID"] != System.DBNull.Value)
						sReworkEmployeeID = System.Convert.ToString(oDR["ReworkEmployeeID"]);

                    SqlCommand oSP_SqlCmd2 = new SqlCommand("AddAssemblyInstanceToReworks", connParam, transParam);
                    oSP_SqlCmd2.CommandType = CommandType.StoredProcedure;
                    CreateParams(ref oSP_SqlCmd2, "@EmployeeID", SqlDbType.Int, System.Convert.ToInt32(sReworkEmployeeID));
                    CreateParams(ref oSP_SqlCmd2, "@WorkOrderNumber", SqlDbType.VarChar, System.Convert.ToString(oDR["WorkOrderNumber"]));
                    CreateParams(ref oSP_SqlCmd2, "@ReworkCause", SqlDbType.VarChar, System.Convert.ToString(oDR["ReworkCause"]));
                    // RemakeCode is a SmallInt, so a rework code above 32767 makes Convert.ToInt16
                    // throw OverflowException.
                    CreateParams(ref oSP_SqlCmd2, "@RemakeCode", SqlDbType.SmallInt, System.Convert.ToInt16(iReworkCode));
                    CreateParams(ref oSP_SqlCmd2, "@ExtraData1", SqlDbType.VarChar, System.Convert.ToString(oDR["ExtraData1"]));
                    CreateParams(ref oSP_SqlCmd2, "@ExtraData2", SqlDbType.VarChar, System.Convert.ToString(oDR["ExtraData2"]));
                    CreateParams(ref oSP_SqlCmd2, "@ReworkComment", SqlDbType.VarChar, System.Convert.ToString(oDR["ReworkComment"]));
                    SetCommandTimeOut(ref oSP_SqlCmd2);

					oSP_SqlCmd2.ExecuteNonQuery();
				}
			}
			else
			{
				// The GUID is wrapped in braces, a form SQL Server accepts when it converts text
				// to uniqueidentifier.
				string sqlQuery = "SELECT Aseq.ReworkEmployeeID, Aseq.AssemblySequenceID, WO.WorkOrderNumber, Aseq.ReworkCause, Aseq.ReworkCode, Aseq.ExtraData1, Aseq.ExtraData2, Aseq.ReworkComment FROM AssemblySequence ASeq With(NoLock) INNER JOIN WorkOrders WO With(NoLock) ON ASeq.WorkOrderID = WO.WorkOrderID WHERE Aseq.AssemblySequenceID ='{" + inputAssemSeqID.NewAssemblySeqID + "}'" + "Order by 1 ASC";
				SqlCommand oSqlCmd = new SqlCommand(sqlQuery, connParam, transParam);
				oSqlCmd.CommandTimeout = oConfig.CommandTimeOut;
				SqlDataAdapter oSqlAdapter = new SqlDataAdapter(oSqlCmd);
				DataSet oDataSet = new DataSet();
				oSqlAdapter.Fill(oDataSet, "AssemblySequence");
				// Each returned row yields one insert. The join to WorkOrders is an inner join, so
				// an instance without a work order gets no rework record.
				foreach (DataRow dr in oDataSet.Tables[0].Rows)
				{
					// Each rework record gets a fresh key, unrelated to any assembly sequence ID.
					Guid AssemblySeqID = Guid.NewGuid();
					// DBNull.Value is the default, so a missing employee is stored as NULL rather
					// than as a GUID.
					object oReworkEmployeeID = System.DBNull.Value;
					int iReworkCode;

					if (dr["ReworkCode"] == System.DBNull.Value)
						iReworkCode = 0;
					else 
						iReworkCode = (int)dr["ReworkCode"];
					if (dr["ReworkEmployeeID"] != System.DBNull.Value)
						oReworkEmployeeID = (Guid)dr["ReworkEmployeeID"];

					string sqlReworkInsert = "INSERT INTO Reworks(EmployeeID, ReworkID, WorkOrderNumber, ReworkCause, ";
					sqlReworkInsert += "RemakeCode, Quantity, ReworkDate, IntegrationStatus, ExtraData1, ExtraData2, ReworkComment) VALUES ";
					// Quantity is fixed at 1, ReworkDate is the server's current time, and
					// IntegrationStatus starts as NULL.
					sqlReworkInsert += "(@EmployeeID, @ReworkID, @WorkOrderNumber, @ReworkCause, @RemakeCode, 1, GetDate(), NULL, @ExtraData1, @ExtraData2, @ReworkComment)";
					
					SqlCommand oSQLCommandInserting = new SqlCommand(sqlReworkInsert, connParam, transParam);
					oSQLCommandInserting.CommandTimeout = oConfig.CommandTimeOut;
					CreateParams(ref oSQLCommandInserting, "@EmployeeID", SqlDbType.UniqueIdentifier, oReworkEmployeeID);
					CreateParams(ref oSQLCommandInserting, "@ReworkID", SqlDbType.UniqueIdentifier, AssemblySeqID);
					// ToString on a DBNull column gives "", so NULL text columns are written as
					// empty strings.
					CreateParams(ref oSQLCommandInserting, "@WorkOrderNumber", SqlDbType.VarChar, dr["WorkOrderNumber"].ToString());
					CreateParams(ref oSQLCommandInserting, "@ReworkCause", SqlDbType.VarChar, dr["ReworkCause"].ToString());
					CreateParams(ref oSQLCommandInserting, "@RemakeCode", SqlDbType.Int, iReworkCode);
					CreateParams(ref oSQLCommandInserting, "@ExtraData1", SqlDbType.VarChar, dr["ExtraData1"].ToString());
					CreateParams(ref oSQLCommandInserting, "@ExtraData2", SqlDbType.VarChar, dr["ExtraData2"].ToString());
					CreateParams(ref oSQLCommandInserting, "@ReworkComment", SqlDbType.VarChar, dr["ReworkComment"].ToString());
					oSQLCommandInserting.ExecuteNonQuery();
				}
			}
			
			return 0;
		}

		/// <summary>
		/// Parses UserID as a Guid on both schemas and calls the part copy for the active schema.
		/// </summary>
		private void CopyAssemblySeqParts(ReworkAssemblyData rd, SqlConnection conn, SqlTransaction trans, string UserID)
		{
            if (oConfig.UseFENMEROSchema)
            {
                CopyAssemblySeqPartsV2(rd, conn, trans, new Guid(UserID));                
            }
            else
            {
                CopyAssemblySeqParts(rd, conn, trans, new Guid(UserID));
            } 
		}
        /// <summary>
        /// Int-keyed copy. It reads the old instance's parts, creates a part sequence on the new
        /// instance for each one through SavePartSequence, then asks oDataAccess to allocate
        /// inventory for them. An instance without parts skips the allocation.
        /// </summary>
        void CopyAssemblySeqPartsV2(ReworkAssemblyData rd, SqlConnection conn, SqlTransaction trans, Guid UserID)
        {
            PartList alParts = GetAllParts(rd.OldAssemblySeqID, conn, trans);

            foreach (Part p in alParts)
            {
                SqlCommand oSP_SqlCmd = new SqlCommand("SavePartSequence", conn, trans);
                oSP_SqlCmd.CommandType = CommandType.StoredProcedure;
                CreateParams(ref oSP_SqlCmd, "@PartID", SqlDbType.Int, System.Convert.ToInt32(p.PartID));
                // NewAssemblySeqID is a string bound to an Int parameter, so it must hold numeric
                // text when the command runs.
                CreateParams(ref oSP_SqlCmd, "@AssemblyInstanceID", SqlDbType.Int, rd.NewAssemblySeqID);
                // GetNextSequenceNumber opens its own connection, so the numbers are taken outside
                // this transaction and are not given back on rollback.
                CreateParams(ref oSP_SqlCmd, "@SequenceNumber", SqlDbType.Int, this.GetNextSequenceNumber());
                SetCommandTimeOut(ref oSP_SqlCmd);

                oSP_SqlCmd.ExecuteNonQuery();
            }

            if(alParts.Count > 0)
                this.oDataAccess.AllocateInventory(rd.OldAssemblySeqID.ToString(), this.GetXmlForReuseParts(alParts), rd.MaximumStatusInSchedule, rd.ReusePart, UserID.ToString());
        }

        /// <summary>
        /// Guid-keyed copy: one new PartSequence row per part, each inserted through its own
        /// adapter, followed by the same inventory allocation.
        /// </summary>
        void CopyAssemblySeqParts(ReworkAssemblyData rd, SqlConnection conn, SqlTransaction trans, Guid UserID)
        {
            PartList alParts = GetAllParts(rd.OldAssemblySeqID, conn, trans);
			foreach (Part p in alParts)
			{
				DataSet oDataSet = new DataSet();
				// "where 1=0" returns no rows but gives the adapter the table's columns, so NewRow
				// has those columns and the builder can derive the INSERT.
				string sqlQuery = "SELECT * from PartSequence where 1=0";
				SqlCommand oSqlCmd = new SqlCommand(sqlQuery, conn, trans);
				oSqlCmd.CommandTimeout = oConfig.CommandTimeOut;
				SqlDataAdapter oSqlAdapter = new SqlDataAdapter(oSqlCmd);
				SqlCommandBuilder oSqlBuilder = new SqlCommandBuilder(oSqlAdapter);
				oSqlAdapter.Fill(oDataSet, "PartSequence");

				DataRow dr = oDataSet.Tables[0].NewRow();
				dr["PartSequenceID"] = Guid.NewGuid();
				dr["PartID"] = p.PartID;
				dr["AssemblySequenceID"] = rd.NewAssemblySeqID;
				dr["SequenceNumber"] = GetNextSequenceNumber();
				// New part sequences start with Status 0, and SpecialOrder is stored as 1 or 0
				// from the part's flag.
				dr["Status"] = 0;
				dr["SpecialOrder"] = System.Convert.ToInt32(p.SpecialOrder);
				dr["LastUpdated"] = DateTime.Now;
				oDataSet.Tables[0].Rows.Add(dr);
				oSqlAdapter.Update(oDataSet, "PartSequence");
			}
            // The allocation is keyed by the old instance ID. It receives the XML of the reused
            // parts, the highest schedule status and the reuse flag.
            if(alParts.Count > 0)
                this.oDataAccess.AllocateInventory(rd.OldAssemblySeqID.ToString(), this.GetXmlForReuseParts(alParts), rd.MaximumStatusInSchedule, rd.ReusePart, UserID.ToString());
        }

          /// <summary>
          /// Serializes parts into inventory XML: one InventoryContainer per part, with Code and
          /// Quantity taken from the part's Code and Value. Parts that share a code become separate
          /// containers. InventoryContainer.GetSerialization decides the XML layout.
          /// </summary>
          string GetXmlForReuseParts(PartList alParts)
        {
            string results = "";
            ArrayList alList = new ArrayList();
            foreach (Part p in alParts)
            {
                InventoryContainer container = new InventoryContainer();
                container.ID = Guid.Empty.ToString();
                container.Code = p.Code;
                container.Quantity = p.Value;
                alList.Add(container);
            }
            results = InventoryContainer.GetSerialization(alList);
            return results;
        }

		/// <summary>
		/// Converts the instance ID for the active schema, and passes the caller's connection and
		/// transaction through unchanged.
		/// </summary>
		private PartList GetAllParts (string assmSeqID, SqlConnection conn, SqlTransaction trans)
		{
            if (oConfig.UseFENMEROSchema)
                return GetAllParts (System.Convert.ToInt32(assmSeqID), conn, trans);
            else
                return GetAllParts (new Guid(assmSeqID), conn, trans);
		}
        /// <summary>
        /// Reads the parts of one instance through the GetAllParts procedure, on the caller's
        /// connection and transaction, and turns NULL columns into 0, "" or false. lock(this) stops
        /// two threads from running either overload on this instance at the same time.
        /// </summary>
        private PartList GetAllParts(int assmSeqID, SqlConnection conn, SqlTransaction trans)
        {
            lock (this)
            {
                PartList alParts = new PartList();
                SqlDataReader oDataReader = null;

                SqlCommand oSqlCommand = new SqlCommand("GetAllParts", conn, trans);
                oSqlCommand.CommandType = CommandType.StoredProcedure;
                CreateParams(ref oSqlCommand, "@AssemblyInstanceID", SqlDbType.Int, assmSeqID);
                SetCommandTimeOut(ref oSqlCommand);

                // The reader must be closed before the next command can run on the same
                // connection, and it is closed before the method returns.
                oDataReader = oSqlCommand.ExecuteReader();

                while (oDataReader.Read())
                {
                    Part p = new Part();
                    if (oDataReader["PartID"] != System.DBNull.Value)
                        p.PartID = System.Convert.ToInt32(oDataReader["PartID"]);
                    else p.PartID = 0;
                    if (oDataReader["ParentAssmID"] != System.DBNull.Value)
                        p.ParentAssmID = System.Convert.ToInt32(oDataReader["ParentAssmID"]);
                    else 
                        p.ParentAssmID = 0;
                    if (oDataReader["Code"] != System.DBNull.Value)
                        p.Code = Convert.ToString(oDataReader["Code"]);
                    else p.Code = "";
                    if (oDataReader["PartValue"] != System.DBNull.Value)
                        p.Value = System.Convert.ToDouble(oDataReader["PartValue"]);
                    else p.Value = 0.0;
                    if (oDataReader["SpecialOrder"] != System.DBNull.Value)
                        p.SpecialOrder = System.Convert.ToBoolean (oDataReader["SpecialOrder"]);
                    else
                        p.SpecialOrder = false;
                    if (oDataReader["PartSequenceID"] != System.DBNull.Value)
                        p.PartSequenceID = System.Convert.ToInt32(oDataReader["PartSequenceID"]);
                    else p.PartSequenceID = 0;
                    alParts.Add(p);
                }
                oDataReader.Close();
                return alParts;
            }
        }
        /// <summary>
        /// Guid-keyed: joins Part to PartSequence for the instance, reading inside the caller's
        /// transaction. The same lock is used.
        /// </summary>
        private PartList GetAllParts(Guid assmSeqID, SqlConnection conn, SqlTransaction trans)
        {
            lock (this)
            {
                PartList alParts = new PartList();
                string CommandText = "SELECT Part.*, PartSequence.AssemblySequenceID, PartSequence.PartSequenceID FROM PartSequence With(NoLock) INNER JOIN Part With(NoLock) ON PartSequence.PartID = Part.PartID WHERE AssemblySequenceID = '" + assmSeqID.ToString() + "'";
                SqlCommand oSqlCommand = new SqlCommand(CommandText, conn, trans);
                oSqlCommand.CommandTimeout = oConfig.CommandTimeOut;
                SqlDataReader oDataReader = oSqlCommand.ExecuteReader();
                while (oDataReader.Read())
                {
                    Part p = new Part();
                    // Guid keys: the scheduler's Part holds int keys (FENMERO's), so these parts keep only what their callers read.
                    if (oDataReader["Code"] != System.DBNull.Value)
                        p.Code = Convert.ToString(oDataReader["Code"]);
                    else p.Code = "";
                    if (oDataReader["PartValue"] != System.DBNull.Value)
                        p.Value = System.Convert.ToDouble(oDataReader["PartValue"]);
                    else p.Value = 0.0;
                    if (oDataReader["SpecialOrder"] != System.DBNull.Value)
                        p.SpecialOrder = System.Convert.ToBoolean (oDataReader["SpecialOrder"]);
                    else
                        p.SpecialOrder = false;
                    alParts.Add(p);
                }
                oDataReader.Close();
                return alParts;
            }
        }

		/// <summary>
		/// Links the new instance to every master schedule the old instance was on, then copies the
		/// StartDate across. The schedule IDs are read in full and their reader closed first,
		/// because inserts on the same connection cannot run while a reader is open on it.
		/// </summary>
		private void AddAssemblyToMasterSchedule(ReworkAssemblyData rd, SqlConnection conn, SqlTransaction trans)
		{
			ArrayList schedID_List = GetScheduleIDsForAssemblySeq(rd.OldAssemblySeqID, conn, trans);
			if (oConfig.UseFENMEROSchema)
            {
                foreach (string schedID in schedID_List)
                {
                    SqlCommand comm = new SqlCommand("SaveAssemblyToMasterSchedule", conn, trans);
                    comm.CommandType = CommandType.StoredProcedure;
                    CreateParams(ref comm, "@AssemblyInstanceID", SqlDbType.Int, System.Convert.ToInt32(rd.NewAssemblySeqID));
                    CreateParams(ref comm, "@MasterScheduleID", SqlDbType.Int, System.Convert.ToInt32(schedID));
                    SetCommandTimeOut(ref comm);

                    comm.ExecuteNonQuery();

                    // The start-date update runs after the insert because it changes the new
                    // instance's link row, which must already exist.
                    this.UpdateAssemblyToMasterScheduleStartDate(System.Convert.ToInt32(rd.OldAssemblySeqID), System.Convert.ToInt32(rd.NewAssemblySeqID), System.Convert.ToInt32(schedID), conn, trans);
                }

                // Returning here keeps the int-keyed schema out of the Guid-keyed code below.
                return;
            }
            foreach (string schedID in schedID_List)
			{
				// Guid path: each schedule link is inserted through its own schema-only adapter
				// and builder, as in the part copy.
				DataSet oDataSet = new DataSet();
				string sqlQuery = "SELECT * from AssemblyToMasterSchedule where 1=0";
				SqlCommand oSqlCmd = new SqlCommand(sqlQuery, conn, trans);
				oSqlCmd.CommandTimeout = oConfig.CommandTimeOut;
				SqlDataAdapter oSqlAdapter = new SqlDataAdapter(oSqlCmd);
				SqlCommandBuilder oSqlBuilder = new SqlCommandBuilder(oSqlAdapter);
				oSqlAdapter.Fill(oDataSet, "AssemblyToMasterSchedule");

				DataRow dr = oDataSet.Tables[0].NewRow();
				dr["AssemblySequenceID"] = rd.NewAssemblySeqID;
				dr["MasterScheduleID"] = schedID;
				dr["LastUpdated"] = DateTime.Now;
				oDataSet.Tables[0].Rows.Add (dr);
				oSqlAdapter.Update (oDataSet, "AssemblyToMasterSchedule");

				//Set StartDate of AssemblyToMasterSchedule
				this.UpdateAssemblyToMasterScheduleStartDate(new System.Guid(rd.OldAssemblySeqID), new System.Guid(rd.NewAssemblySeqID), new System.Guid(schedID), conn, trans);
			}
		}

		private void AddAssemblyToWorkCenter(ReworkAssemblyData rd, SqlConnection conn, SqlTransaction trans)
		{
			// The old instance's work-center links are read in full before any insert runs on the
			// shared connection.
			ReworkWorkcenterDataList wrkCtrList = GetWorkcenterIDsForAssemblySeq (rd.OldAssemblySeqID, conn, trans);
			if (oConfig.UseFENMEROSchema)
            {
                foreach (ReworkWorkcenterData wrkCtrData in wrkCtrList)
                {
                    SqlCommand comm = new SqlCommand("SaveAssemblyToMasterSchedule", conn, trans);
                    comm.CommandType = CommandType.StoredProcedure;
                    CreateParams(ref comm, "@AssemblyInstanceID", SqlDbType.Int, System.Convert.ToInt32(rd.NewAssemblySeqID));
                    CreateParams(ref comm, "@WorkcenterID", SqlDbType.Int, wrkCtrData.WorkCenterID);
                    CreateParams(ref comm, "@CapacityUsed", SqlDbType.Float, wrkCtrData.UsedCapacity);
                    SetCommandTimeOut(ref comm);

                    comm.ExecuteNonQuery();
                }

                return;
            }
            // Guid path: each new link copies the old CapacityUsed and gets the current time as
            // LastUpdated and Status 0.
            foreach (ReworkWorkcenterData wrkCtrData in wrkCtrList)
			{
			
				DataSet oDataSet = new DataSet();
				string sqlQuery = "SELECT * from AssemblyToWorkcenter where 1=0";
				SqlCommand oSqlCmd = new SqlCommand(sqlQuery, conn, trans);
				oSqlCmd.CommandTimeout = oConfig.CommandTimeOut;
				SqlDataAdapter oSqlAdapter = new SqlDataAdapter(oSqlCmd);
				SqlCommandBuilder oSqlBuilder = new SqlCommandBuilder(oSqlAdapter);
				oSqlAdapter.Fill(oDataSet, "AssemblyToWorkcenter");

				DataRow dr = oDataSet.Tables[0].NewRow();
				dr["AssemblySequenceID"] = rd.NewAssemblySeqID;
				dr["WorkcenterID"] = wrkCtrData.WorkCenterID;
				dr["CapacityUsed"] = wrkCtrData.UsedCapacity;
				dr["LastUpdated"] = DateTime.Now;
				dr["Status"] = 0;
				oDataSet.Tables[0].Rows.Add(dr);
				oSqlAdapter.Update(oDataSet, "AssemblyToWorkcenter");

			}
		}

		private ReworkWorkcenterDataList GetWorkcenterIDsForAssemblySeq(string AssemblySequenceID, SqlConnection conn, SqlTransaction trans)
		{
            if (oConfig.UseFENMEROSchema)
                return GetWorkcenterIDsForAssemblySeq(System.Convert.ToInt32(AssemblySequenceID), conn, trans);
            else
                return GetWorkcenterIDsForAssemblySeq (new Guid(AssemblySequenceID), conn, trans);
		}

        /// <summary>
        /// Calls GetWorkcenterIDsForAssemblyInstance and maps each row. GetInt32(0) requires an int
        /// first column, and a NULL CapacityUsed becomes 0.0.
        /// </summary>
        private ReworkWorkcenterDataList GetWorkcenterIDsForAssemblySeq(int AssemblySequenceID, SqlConnection conn, SqlTransaction trans)
        {
            ReworkWorkcenterDataList wrkCtrList = new ReworkWorkcenterDataList();
            SqlDataReader r = null;
            SqlCommand oSP_SqlCmd = new SqlCommand("GetWorkcenterIDsForAssemblyInstance", conn, trans);
            oSP_SqlCmd.CommandType = CommandType.StoredProcedure;
            CreateParams(ref oSP_SqlCmd, "@AssemblyInstanceID", SqlDbType.Int, AssemblySequenceID);
            SetCommandTimeOut(ref oSP_SqlCmd);

            r = oSP_SqlCmd.ExecuteReader();
            while (r.Read())
            {
                ReworkWorkcenterData wrkCtrData = new ReworkWorkcenterData();
                wrkCtrData.WorkCenterID = (int)r.GetInt32(0);
                if (r["CapacityUsed"] != System.DBNull.Value)
                    wrkCtrData.UsedCapacity = (double)Convert.ToDouble(r["CapacityUsed"]);
                else
                    wrkCtrData.UsedCapacity = 0.0;
                wrkCtrList.Add(wrkCtrData);
            }
            r.Close();
            return wrkCtrList;
        }

        /// <summary>
        /// Text query on the caller's connection and transaction. The Guid is placed in quotes
        /// through string concatenation, which uses its default format.
        /// </summary>
        private ReworkWorkcenterDataList GetWorkcenterIDsForAssemblySeq(Guid AssemblySequenceID, SqlConnection conn, SqlTransaction trans)
		{
			ReworkWorkcenterDataList wrkCtrList = new ReworkWorkcenterDataList();
			SqlCommand comm = new SqlCommand ("select WorkcenterID, CapacityUsed from AssemblyToWorkcenter With(NoLock) where AssemblySequenceID = '" + AssemblySequenceID + "'", conn, trans);
			comm.CommandTimeout = oConfig.CommandTimeOut;
			SqlDataReader r = comm.ExecuteReader();
			while (r.Read())
			{
				ReworkWorkcenterData wrkCtrData = new ReworkWorkcenterData();
				wrkCtrData.WorkCenterID = (int)r.GetInt32(0);
				if (r["CapacityUsed"] != System.DBNull.Value)
					wrkCtrData.UsedCapacity = (double)Convert.ToDouble(r["CapacityUsed"]);
				else
					wrkCtrData.UsedCapacity = 0.0;
				wrkCtrList.Add (wrkCtrData);
			}
			r.Close();
			return wrkCtrList;
		}

		private ArrayList GetScheduleIDsForAssemblySeq(string AssemblySequenceID, SqlConnection conn, SqlTransaction trans)
		{
            if (oConfig.UseFENMEROSchema)
                return GetScheduleIDsForAssemblySeq(System.Convert.ToInt32(AssemblySequenceID), conn, trans);
            else
		        return GetScheduleIDsForAssemblySeq (new Guid(AssemblySequenceID), conn, trans);
		}

        /// <summary>
        /// Collects MasterScheduleID values as strings, which the caller parses back for the active
        /// schema.
        /// </summary>
        private ArrayList GetScheduleIDsForAssemblySeq(int AssemblySequenceID, SqlConnection conn, SqlTransaction trans)
        {
            ArrayList schedID_List = new ArrayList();
            SqlDataReader r = null;

            SqlCommand oSP_SqlCmd = new SqlCommand("GetScheduleIDsForAssemblyInstance", conn, trans);
            oSP_SqlCmd.CommandType = CommandType.StoredProcedure;
            CreateParams(ref oSP_SqlCmd, "@AssemblyInstanceID", SqlDbType.Int, AssemblySequenceID);
            SetCommandTimeOut(ref oSP_SqlCmd);

            r = oSP_SqlCmd.ExecuteReader();
            while (r.Read())
            {
                schedID_List.Add(Convert.ToString(r["MasterScheduleID"]));
            }
            r.Close();
            return schedID_List;
        }

		/// <summary>
		/// GetGuid(0) requires a uniqueidentifier column. The IDs are stored in their default
		/// string form.
		/// </summary>
		private ArrayList GetScheduleIDsForAssemblySeq(Guid AssemblySequenceID, SqlConnection conn, SqlTransaction trans)
		{
			ArrayList schedID_List = new ArrayList();
			SqlCommand comm = new SqlCommand ("select MasterScheduleID from AssemblyToMasterSchedule With(NoLock) where AssemblySequenceID = '" + AssemblySequenceID + "'", conn, trans);
			comm.CommandTimeout = oConfig.CommandTimeOut;
			SqlDataReader r = comm.ExecuteReader();
			while (r.Read())
			{
				schedID_List.Add(((Guid)r.GetGuid(0)).ToString());
			}
			r.Close();
			return schedID_List;
		}

		/// <summary>
		/// Creates the replacement instance for one entry and returns its new ID as a string.
		/// ReworkAssembly stores that string in NewAssemblySeqID for the later steps.
		/// </summary>
		private string AddNewAssemblySeq(ZALDETIAAssemblySeq seq, ReworkAssemblyData rd, int ReworkCode, string Comment, string Cause, string note1, string note2, SqlConnection conn, SqlTransaction trans, bool reusePart, string EmployeeID, ref int SequenceNumber)
		{
			if (oConfig.UseFENMEROSchema)
				return Convert.ToString(AddNewAssemblySeq (seq, rd, ReworkCode, Comment, Cause, note1, note2, conn, trans, reusePart, System.Convert.ToInt32(EmployeeID), ref SequenceNumber));
			else
				return Convert.ToString(AddNewAssemblySeq (seq, rd, ReworkCode, Comment, Cause, note1, note2, conn, trans, reusePart, new Guid(EmployeeID), ref SequenceNumber));
		}
        /// <summary>
        /// Inserts the new instance through AddAssemblyInstance, passing the assembly, the work
        /// order, a new instance number, the SpecialOrder and Rush flags of the reworked instance,
        /// the reuse flag and the original instance ID.
        /// </summary>
        private int AddNewAssemblySeq(ZALDETIAAssemblySeq seq, ReworkAssemblyData rd, int ReworkCode, string Comment, string Cause, string note1, string note2, SqlConnection conn, SqlTransaction trans, bool reusePart, int EmployeeID, ref int SequenceNumber)
        {
            //use storaged procedure only. 
            SqlCommand oSP_SqlCmd = new SqlCommand("AddAssemblyInstance", conn, trans);
            oSP_SqlCmd.CommandType = CommandType.StoredProcedure;
            CreateParams(ref oSP_SqlCmd, "@AssemblyID", SqlDbType.Int, System.Convert.ToInt32(rd.AssemblyID));
            CreateParams(ref oSP_SqlCmd, "@WorkOrderID", SqlDbType.Int, System.Convert.ToInt32(seq.WorkOrderID));
            CreateParams(ref oSP_SqlCmd, "@InstanceNumber", SqlDbType.Int, GetNextSequenceNumber());
            CreateParams(ref oSP_SqlCmd, "@SpecialOrder", SqlDbType.Bit, seq.SpecialOrder);
            CreateParams(ref oSP_SqlCmd, "@Rush", SqlDbType.Bit, seq.Rush);
            CreateParams(ref oSP_SqlCmd, "@ReusePart", SqlDbType.Bit, reusePart);
            CreateParams(ref oSP_SqlCmd, "@OriginalAssemblyInstanceID", SqlDbType.Int, System.Convert.ToInt32(rd.OldAssemblySeqID)); 
            SetCommandTimeOut(ref oSP_SqlCmd);

            oSP_SqlCmd.ExecuteNonQuery();

            return 0;
        }

		/// <summary>
		/// Builds and inserts a new AssemblySequence row: a new GUID key, the entry's assembly, the
		/// work order, a fresh sequence number, cleared rework fields, Reject 0 and Rework 1, and
		/// OriginalAssemblySequenceID pointing at the old instance. Returns the new key.
		/// </summary>
		private Guid AddNewAssemblySeq(ZALDETIAAssemblySeq seq, ReworkAssemblyData rd, int ReworkCode, string Comment, string Cause, string note1, string note2, SqlConnection conn, SqlTransaction trans, bool reusePart, Guid EmployeeID, ref int SequenceNumber)
		{
			Guid AssemblySeqID = Guid.Empty;
			DataSet oDataSet = new DataSet();
			string sqlQuery = "SELECT * from AssemblySequence where 1=0";
			SqlCommand oSqlCmd = new SqlCommand(sqlQuery, conn, trans);
			oSqlCmd.CommandTimeout = oConfig.CommandTimeOut;
			SqlDataAdapter oSqlAdapter = new SqlDataAdapter(oSqlCmd);
			SqlCommandBuilder oSqlBuilder = new SqlCommandBuilder(oSqlAdapter);
			oSqlAdapter.Fill(oDataSet, "AssemblySequence");

			DataRow dr = oDataSet.Tables[0].NewRow();
			AssemblySeqID = Guid.NewGuid();
			dr["AssemblySequenceID"] = AssemblySeqID;
			dr["AssemblyID"] = rd.AssemblyID.ToString();
			dr["WorkOrderID"] = seq.WorkOrderID.ToString();
			dr["SequenceNumber"] = GetNextSequenceNumber();
			// The number is read back from the row, so the caller's ref argument holds exactly
			// what was stored. If GetNextSequenceNumber returned 1234, SequenceNumber becomes
			// 1234.
			SequenceNumber = Convert.ToInt32(dr["SequenceNumber"]);
			dr["SpecialOrder"] = System.Convert.ToInt32(seq.SpecialOrder);
			dr["Status"] = 0;
			dr["Rework"] = 1;
			// The rework details stay on the original rejected instance. The replacement starts
			// with no rework code, empty texts and Guid.Empty as ReworkEmployeeID.
			dr["ReworkCode"] = System.DBNull.Value;
			dr["ReworkComment"] = "";
			dr["ReworkCause"] = "";
			dr["Rush"] = seq.Rush;
			dr["Reject"] = 0;
			dr["ExtraData1"] = "";
			dr["ExtraData2"] = "";
			dr["ReworkEmployeeID"] = Guid.Empty;
			dr["ReusePart"] = reusePart;
			// This link lets the old and new instances be related later.
			dr["OriginalAssemblySequenceID"] = rd.OldAssemblySeqID;
			oDataSet.Tables[0].Rows.Add(dr);
			oSqlAdapter.Update(oDataSet, "AssemblySequence");
			return AssemblySeqID;
		}

		/// <summary>
		/// Returns a number from the database's sequence counter. The FENMERO path asks for the
		/// "NextPartSequenceNumber" key. On the older schema, the default of 9 is returned when the
		/// procedure gives no row.
		/// </summary>
		private int GetNextSequenceNumber()
		{
            // On the int-keyed schema each call opens and closes its own connection, outside any
            // caller's transaction.
            if (this.oConfig.UseFENMEROSchema)
            {
                SqlConnection conn;
                SqlCommand oSP_SqlCmd;
                conn = null;
				oSP_SqlCmd = null;

				try
				{
					conn = this.GetFENMEROConn();
					oSP_SqlCmd = new SqlCommand("GetNextSequenceNumber", conn);
					oSP_SqlCmd.CommandType = CommandType.StoredProcedure;

					// Selects which counter the GetNextSequenceNumber procedure advances. The
					// procedure returns the next value as a scalar.
					CreateParams(ref oSP_SqlCmd, "@IndexKey", SqlDbType.VarChar, "NextPartSequenceNumber");
                    SetCommandTimeOut(ref oSP_SqlCmd);
                    // ExecuteScalar returns null when there is no row, and Convert.ToInt32 turns
                    // null into 0. A DBNull result throws InvalidCastException instead and goes to
                    // the catch.
                    return Convert.ToInt32(oSP_SqlCmd.ExecuteScalar());
				}
				catch(Exception ex)
				{
					ErrorHandler oErrHandler = new ErrorHandler (ex);
					oErrHandler.ShowDialog();
					oErrHandler.Dispose();
					oErrHandler = null;
				}
				finally
				{
					if (conn != null)
					{
						conn.Close();
						conn.Dispose();
					}
				}
            }
            {
                // The block after the if has no else. It runs when UseFENMEROSchema is off, and
                // also after an error in the int-keyed block has been shown, because that block
                // returns only on success.
                int nextNum = 9;
                SqlConnection conn = new SqlConnection(this.sSchedulerConnection);
                conn.Open();
                string sProcedure = "ObtainNextSequenceNumber";
                SqlCommand oSqlCmd = new SqlCommand(sProcedure, conn);
                oSqlCmd.CommandType = CommandType.StoredProcedure;
                oSqlCmd.CommandTimeout = oConfig.CommandTimeOut;
                SqlDataAdapter oSqlAdapter = new SqlDataAdapter(oSqlCmd);

                DataSet oDataSet = new DataSet();
                // Fill runs the ObtainNextSequenceNumber procedure. Only the first column of the
                // first row is used, and the (int) unboxing needs an int column.
                oSqlAdapter.Fill(oDataSet, "SequenceNumber");
                if (oDataSet.Tables[0].Rows.Count > 0)
                {
                    nextNum = (int)oDataSet.Tables[0].Rows[0][0];					
                }
                conn.Close();
                return nextNum;
            }

        }

		/// <summary>
		/// Parses EmployeeID for the active schema and passes the remaining arguments through
		/// unchanged.
		/// </summary>
		private void UpdateAssemblySeqRejectFlag(ReworkAssemblyDataList alOrigAssemblySeqID, int ReworkCode, string Comment, string Cause, string note1, string note2, bool reusePart, string EmployeeID, int ParentSequenceNumber, bool Reject, SqlConnection conn, SqlTransaction trans)
		{
			if (oConfig.UseFENMEROSchema)
				UpdateAssemblySeqRejectFlag(alOrigAssemblySeqID, ReworkCode, Comment, Cause, note1, note2, reusePart, System.Convert.ToInt32(EmployeeID), ParentSequenceNumber, Reject, conn, trans);
			else
				UpdateAssemblySeqRejectFlag(alOrigAssemblySeqID, ReworkCode, Comment, Cause, note1, note2, reusePart, new Guid(EmployeeID), ParentSequenceNumber, Reject, conn, trans);
		}
        /// <summary>
        /// Calls UpdateAssemblyInstanceRejectFlag once per entry inside the caller's transaction.
        /// ParentSequenceNumber is not sent on this schema. An empty list does nothing.
        /// </summary>
        private void UpdateAssemblySeqRejectFlag(ReworkAssemblyDataList alOrigAssemblySeqID, int ReworkCode, string Comment, string Cause, string note1, string note2, bool reusePart, int EmployeeID, int ParentSequenceNumber, bool Reject, SqlConnection conn, SqlTransaction trans)
        {
            if (alOrigAssemblySeqID.Count > 0)
            {
                SqlCommand oSqlCommand = null;

                foreach (ReworkAssemblyData oASD in alOrigAssemblySeqID)
                {
                    oSqlCommand = new SqlCommand("UpdateAssemblyInstanceRejectFlag", conn, trans);
                    oSqlCommand.CommandType = CommandType.StoredProcedure;
                    CreateParams(ref oSqlCommand, "@AssemblyInstanceID", SqlDbType.Int, System.Convert.ToInt32(oASD.OldAssemblySeqID));
                    CreateParams(ref oSqlCommand, "@Reject", SqlDbType.Bit, Reject);
                    CreateParams(ref oSqlCommand, "@ReworkCode", SqlDbType.Int, ReworkCode);
                    CreateParams(ref oSqlCommand, "@ReworkComment", SqlDbType.VarChar, Comment);
                    CreateParams(ref oSqlCommand, "@ReworkCause", SqlDbType.VarChar, Cause);
                    CreateParams(ref oSqlCommand, "@ExtraData1", SqlDbType.VarChar, note1);
                    CreateParams(ref oSqlCommand, "@ExtraData2", SqlDbType.VarChar, note2);
                    CreateParams(ref oSqlCommand, "@ReusePart", SqlDbType.Bit, reusePart);
                    CreateParams(ref oSqlCommand, "@ReworkEmployeeID", SqlDbType.Int, EmployeeID);
                    SetCommandTimeOut(ref oSqlCommand);

                    oSqlCommand.ExecuteNonQuery();
                }
            }
        }
     
        private void UpdateAssemblySeqRejectFlag(ReworkAssemblyDataList alOrigAssemblySeqID, int ReworkCode, string Comment, string Cause, string note1, string note2, bool reusePart, Guid EmployeeID, int ParentSequenceNumber, bool Reject, SqlConnection conn, SqlTransaction trans)
		{
			string sqlUpdateStatement=string.Empty;	
			if (alOrigAssemblySeqID.Count > 0)
			{
                int iIndex = 0;
                sqlUpdateStatement += "BEGIN \r\n";
                foreach (ReworkAssemblyData oASD in alOrigAssemblySeqID)
				{
					sqlUpdateStatement += " Update AssemblySequence set " +
						" reject = @Reject" + 
						", Rework=1, " +
						" ReworkCode=@ReworkCode, " +
						" ReworkComment=@ReworkComment, " +
						" ReworkCause=@ReworkCause, " +
						" ExtraData1=@ExtraData1, " +
						" ExtraData2=@ExtraData2, " +
						" ReusePart=@ReusePart, " +
						" ReworkEmployeeID=@ReworkEmployeeID, " +
						" ParentSequenceNumber=@ParentSequenceNumber " +
						"   where AssemblySequenceID = @AssemblySequenceID" + iIndex.ToString() + " \r\n ";
					iIndex++;
				}
				sqlUpdateStatement += "END \r\n";
				
				SqlCommand oSqlCmd = new SqlCommand (sqlUpdateStatement, conn, trans);
				oSqlCmd.CommandTimeout = oConfig.CommandTimeOut;
				CreateParams(ref oSqlCmd, "@Reject", SqlDbType.Bit, Reject);
				CreateParams(ref oSqlCmd, "@ReworkCode", SqlDbType.Int, ReworkCode);
				CreateParams(ref oSqlCmd, "@ReworkComment", SqlDbType.VarChar, Comment);
				CreateParams(ref oSqlCmd, "@ReworkCause", SqlDbType.VarChar, Cause);
				CreateParams(ref oSqlCmd, "@ExtraData1", SqlDbType.VarChar, note1);
				CreateParams(ref oSqlCmd, "@ExtraData2", SqlDbType.VarChar, note2);
				CreateParams(ref oSqlCmd, "@ReusePart", SqlDbType.Bit, reusePart);
				CreateParams(ref oSqlCmd, "@ReworkEmployeeID", SqlDbType.UniqueIdentifier, EmployeeID);
				CreateParams(ref oSqlCmd, "@ParentSequenceNumber", SqlDbType.Int, ParentSequenceNumber);
				// The index restarts at 0 so the bound names match the statements above. Both
				// loops must walk the list in the same order.
				iIndex = 0;
				foreach (ReworkAssemblyData oASD in alOrigAssemblySeqID)
				{
					// IDs are bound as VarChar and converted by the server when they are compared
					// with the key column.
					CreateParams(ref oSqlCmd, "@AssemblySequenceID" + iIndex.ToString(), SqlDbType.VarChar, oASD.OldAssemblySeqID);
					iIndex++;
				}

				oSqlCmd.ExecuteNonQuery();
				if (oSqlCmd != null)
				{
					oSqlCmd.Dispose();
					oSqlCmd = null;
				}
			}
		}


		//this function is used to get one assmbly's all data.
		public ZALDETIAAssemblyList GetAllAssembliesForEdit(string LineItemID, WindowAssemblyDataList oWindowAssemblyDataList)
		{
			// Line items are Guid-keyed on both schemas, so only the choice of overload depends on
			// the flag.
			if (oConfig.UseFENMEROSchema)
				return GetAllAssembliesForEditV2(new Guid(LineItemID),oWindowAssemblyDataList);
			else
				return GetAllAssembliesForEdit (new Guid(LineItemID), oWindowAssemblyDataList);
		}
        /// <summary>
        /// Int-keyed: reads the line item's assemblies from GetAllAssembliesForLineItem into
        /// ZALDETIAAssembly objects. SpecialOrder is not read on this path, so it keeps its
        /// default.
        /// </summary>
        private ZALDETIAAssemblyList GetAllAssembliesForEditV2(Guid LineItemID, WindowAssemblyDataList oWindowAssemblyDataList)
        {
            ZALDETIAAssemblyList oAssemblyList = new ZALDETIAAssemblyList();
            SqlConnection oSqlConnection = null;
            SqlCommand oSqlCmd = null;
            SqlDataReader oSqlReader = null;

            try
            {
                oSqlConnection = GetFENMEROConn();
                oSqlCmd = new SqlCommand("GetAllAssembliesForLineItem", oSqlConnection);
                oSqlCmd.CommandType = CommandType.StoredProcedure;
                CreateParams(ref oSqlCmd, "@LineItemID", SqlDbType.UniqueIdentifier, LineItemID);
                SetCommandTimeOut(ref oSqlCmd);

                oSqlReader = oSqlCmd.ExecuteReader();

                while (oSqlReader.Read())
                {
                    ZALDETIAAssembly asm = new ZALDETIAAssembly();
                    asm.ID = Convert.ToString(oSqlReader["AssemblyID"]);
                    asm.Name = Convert.ToString(oSqlReader["Name"]);
                    Guid WindowID = Guid.Empty;
                    if (oSqlReader["WindowId"] != System.DBNull.Value)
                    {
                        WindowID = (Guid)oSqlReader["WindowId"];
                    }
                    // The window name is prefixed only when the list holds more than one window
                    // and the row has a non-empty WindowId. Example: window "Left" and assembly
                    // "Frame" give "Left - Frame". Because WindowID is a Guid, this calls
                    // GetWindowName's Guid overload directly.
                    if (oWindowAssemblyDataList != null && oWindowAssemblyDataList.Count > 1 && WindowID != Guid.Empty)
                    {
                        asm.Name = this.GetWindowName(oWindowAssemblyDataList, WindowID, asm.Name);
                    }

                    if (oSqlReader["Description"] != System.DBNull.Value)
                        asm.Description = Convert.ToString(oSqlReader["Description"]);
                    asm.LastUpdated = System.Convert.ToDateTime(oSqlReader["LastUpdated"]);
                    asm.Qty = Convert.ToDouble(oSqlReader["AssmValue"]);

                    oAssemblyList.Add(asm);
                }
            }
            catch (Exception ex)
            {
                ErrorHandler oErrHandler = new ErrorHandler(ex);
                oErrHandler.ShowDialog();
                oErrHandler.Dispose();
                oErrHandler = null;
            }
            finally
            {
                if (oSqlReader != null)
                {
                    oSqlReader.Close();
                    oSqlReader.Dispose();
                }
                if (oSqlConnection != null)
                {
                    oSqlConnection.Close();
                    oSqlConnection.Dispose();
                }
            }

            return oAssemblyList;
        }

        /// <summary>
        /// Guid-keyed: every assembly of the line item, ordered by name. WindowId must be a
        /// uniqueidentifier for the (Guid) cast to work.
        /// </summary>
        private ZALDETIAAssemblyList GetAllAssembliesForEdit(Guid LineItemID, WindowAssemblyDataList oWindowAssemblyDataList)
        {
            ZALDETIAAssemblyList oAssemblyList = new ZALDETIAAssemblyList();
            SqlConnection oSqlConnection = new SqlConnection(this.sSchedulerConnection);
            oSqlConnection.Open();
            SqlCommand oSqlCommand = new SqlCommand("select * from Assembly With(NoLock) where LineItemID = '" + LineItemID.ToString() + "' order by name", oSqlConnection);
            oSqlCommand.CommandTimeout = oConfig.CommandTimeOut;
            SqlDataReader oSqlReader = oSqlCommand.ExecuteReader();
            while (oSqlReader.Read())
            {
                ZALDETIAAssembly asm = new ZALDETIAAssembly();
                asm.ID = Convert.ToString(oSqlReader["AssmID"]);
                asm.Name = Convert.ToString(oSqlReader["Name"]);
                Guid WindowID = Guid.Empty;
                if (oSqlReader["WindowId"] != System.DBNull.Value)
                {
                    WindowID = (Guid)oSqlReader["WindowId"];
                }
                if (oWindowAssemblyDataList != null && oWindowAssemblyDataList.Count > 1 && WindowID != Guid.Empty)
                {
                    asm.Name = this.GetWindowName(oWindowAssemblyDataList, WindowID, asm.Name);
                }

                if (oSqlReader["Description"] != System.DBNull.Value)
                    asm.Description = Convert.ToString(oSqlReader["Description"]);
                // The direct unboxing here needs a datetime column with no NULL values.
                asm.LastUpdated = (DateTime)oSqlReader["LastUpdated"];
                asm.Qty = Convert.ToDouble(oSqlReader["AssmValue"]);
                if (oSqlReader["SpecialOrder"] != System.DBNull.Value)
                    asm.SpecialOrder = Convert.ToBoolean(oSqlReader["SpecialOrder"]);
                oAssemblyList.Add(asm);
            }
            oSqlReader.Close();
            oSqlConnection.Close();
            return oAssemblyList;
        }

		//this function is used to get all wo of the line, mainly used in editing an assembly.
		public object GetAllWorkOrders(string LineItemID)
		{
            // Returns a NameIntList on the int-keyed schema and a NameGUIDList otherwise, so
            // callers must test the type before casting.
            if (oConfig.UseFENMEROSchema)
                return GetAllWorkOrdersV2(new Guid(LineItemID));
            else
                return GetAllWorkOrders(new Guid(LineItemID));
		}
        /// <summary>
        /// Maps WorkOrderID and WorkOrderNumber from GetAllWorkOrdersForLineItem. On error the
        /// dialog is shown and the entries read so far are returned.
        /// </summary>
        private NameIntList GetAllWorkOrdersV2(Guid LineItemID)
        {
            NameIntList oNameValueGUIDList = new NameIntList();
            SqlConnection oSqlConnection = null;
            SqlCommand oSqlCmd = null;
            SqlDataReader oSqlReader = null;

            try
            {
                oSqlConnection = GetFENMEROConn();
                oSqlCmd = new SqlCommand("GetAllWorkOrdersForLineItem", oSqlConnection);
                oSqlCmd.CommandType = CommandType.StoredProcedure;
                CreateParams(ref oSqlCmd, "@LineItemID", SqlDbType.UniqueIdentifier, LineItemID);
                SetCommandTimeOut(ref oSqlCmd);

                oSqlReader = oSqlCmd.ExecuteReader();

                while (oSqlReader.Read())
                {
                    NameInt ntv = new NameInt();
                    ntv.ID = Convert.ToInt32(oSqlReader["WorkOrderID"]);
                    ntv.Name = Convert.ToString(oSqlReader["WorkOrderNumber"]);
                    oNameValueGUIDList.Add(ntv);
                }
            }
            catch (Exception ex)
            {
                ErrorHandler oErrHandler = new ErrorHandler(ex);
                oErrHandler.ShowDialog();
                oErrHandler.Dispose();
                oErrHandler = null;
            }
            finally
            {
                if (oSqlReader != null)
                {
                    oSqlReader.Close();
                    oSqlReader.Dispose();
                }
                if (oSqlConnection != null)
                {
                    oSqlConnection.Close();
                    oSqlConnection.Dispose();
                }
            }

            return oNameValueGUIDList;
        }

        /// <summary>
        /// Work orders are ordered by WOIndex. GetString(1) throws if a work order number is NULL.
        /// </summary>
        private NameGUIDList GetAllWorkOrders(Guid LineItemID)
        {
            NameGUIDList oNameValueGUIDList = new NameGUIDList();
            SqlConnection oSqlConnection = new SqlConnection(this.sSchedulerConnection);
            oSqlConnection.Open();
            SqlCommand oSqlCommand = new SqlCommand("select workorderid, workordernumber from workorders With(NoLock) where lineitemid = '" + LineItemID.ToString() + "' order by WOIndex", oSqlConnection);
            oSqlCommand.CommandTimeout = oConfig.CommandTimeOut;
            SqlDataReader oSqlReader = oSqlCommand.ExecuteReader();
            while (oSqlReader.Read())
            {
                NameGUID ntv = new NameGUID();
                ntv.ID = oSqlReader.GetGuid(0);
                ntv.Name = oSqlReader.GetString(1);
                oNameValueGUIDList.Add(ntv);
            }
            oSqlReader.Close();
            oSqlConnection.Close();
            return oNameValueGUIDList;
        }

		//this function rename getting multi-level bom window name
		private string GetWindowName(WindowAssemblyDataList oWindowAssemblyDataList, string WindowID, string Name)
		{
            if (oConfig.UseFENMEROSchema)
                return GetWindowNameV2(oWindowAssemblyDataList, new Guid(WindowID), Name);
            else
                return GetWindowName(oWindowAssemblyDataList, new Guid(WindowID), Name);
		}
        private string GetWindowNameV2(WindowAssemblyDataList oWindowAssemblyDataList, Guid WindowID, string Name)
        {
            string myName = "";
            return myName;
        }

        /// <summary>
        /// Finds the window whose WindowID string equals the Guid's default lowercase hyphenated
        /// form and returns "window name - Name". The first match wins, and with no match Name
        /// comes back unchanged. A WindowID stored in another case or format never matches.
        /// </summary>
        private string GetWindowName(WindowAssemblyDataList oWindowAssemblyDataList, Guid WindowID, string Name)
        {
            string myName = Name;
            for (int i = 0; i < oWindowAssemblyDataList.Count; i++)
            {
                WindowAssemblyData winData = oWindowAssemblyDataList[i];
                if (winData.WindowID == WindowID.ToString())
                {
                    myName = winData.Name + " - " + myName;
                    break;
                }
            }
            return myName;
        }

		/// <summary>
		/// Like GetAllWorkOrders, this returns a NameIntList or a NameGUIDList depending on the
		/// schema.
		/// </summary>
		public object GetAllAssemblies(string LineItemID, WindowAssemblyDataList oWindowAssemblyDataList)
		{
            if (oConfig.UseFENMEROSchema)
                return GetAllAssembliesV2(new Guid(LineItemID), oWindowAssemblyDataList);
            else
                return GetAllAssemblies(new Guid(LineItemID), oWindowAssemblyDataList);
		}
        /// <summary>
        /// Int-keyed list of assembly names and int IDs, with the same window-prefix rule as
        /// GetAllAssembliesForEditV2.
        /// </summary>
        private NameIntList GetAllAssembliesV2(Guid LineItemID, WindowAssemblyDataList oWindowAssemblyDataList)
        {
            NameIntList oNameValueGUIDList = new NameIntList();
            SqlConnection oSqlConnection = null;
            SqlCommand oSqlCmd = null;
            SqlDataReader oSqlReader = null;

            try
            {
                oSqlConnection = GetFENMEROConn();
                oSqlCmd = new SqlCommand("GetAllAssembliesForLineItem", oSqlConnection);
                oSqlCmd.CommandType = CommandType.StoredProcedure;
                CreateParams(ref oSqlCmd, "@LineItemID", SqlDbType.UniqueIdentifier, LineItemID);
                SetCommandTimeOut(ref oSqlCmd);

                oSqlReader = oSqlCmd.ExecuteReader();

                while (oSqlReader.Read())
                {
                    NameInt ntv = new NameInt();
                    ntv.Name = Convert.ToString(oSqlReader["Name"]);
                    Guid WindowID = Guid.Empty;
                    if (oSqlReader["WindowId"] != System.DBNull.Value)
                    {
                        WindowID = (Guid)oSqlReader["WindowId"];
                    }
                    if (oWindowAssemblyDataList != null && oWindowAssemblyDataList.Count > 1 && WindowID != Guid.Empty)
                    {
                        ntv.Name = this.GetWindowName(oWindowAssemblyDataList, WindowID, ntv.Name);
                    }
                    ntv.ID = Convert.ToInt32(oSqlReader["AssemblyID"]);
                    oNameValueGUIDList.Add(ntv);
                }

            }
            catch (Exception ex)
            {
                ErrorHandler oErrHandler = new ErrorHandler(ex);
                oErrHandler.ShowDialog();
                oErrHandler.Dispose();
                oErrHandler = null;
            }
            finally
            {
                if (oSqlReader != null)
                {
                    oSqlReader.Close();
                    oSqlReader.Dispose();
                }
                if (oSqlConnection != null)
                {
                    oSqlConnection.Close();
                    oSqlConnection.Dispose();
                }
            }
            return oNameValueGUIDList;
        }

        /// <summary>
        /// Guid-keyed list with no ORDER BY, so the order is whatever the server returns.
        /// </summary>
        private NameGUIDList GetAllAssemblies(Guid LineItemID, WindowAssemblyDataList oWindowAssemblyDataList)
		{
			NameGUIDList oNameValueGUIDList = new NameGUIDList();
			SqlConnection oSqlConnection = new SqlConnection (this.sSchedulerConnection);
			oSqlConnection.Open();
			SqlCommand oSqlCommand = new SqlCommand("select AssmID, Name,WindowId from Assembly With(NoLock) where LineItemID = '" + LineItemID.ToString() + "'", oSqlConnection);
			oSqlCommand.CommandTimeout = oConfig.CommandTimeOut;
			SqlDataReader oSqlReader = oSqlCommand.ExecuteReader();
			while (oSqlReader.Read())
			{
				NameGUID ntv = new NameGUID();
				ntv.Name = Convert.ToString(oSqlReader["Name"]);
				Guid WindowID = Guid.Empty;
				if (oSqlReader["WindowId"] != System.DBNull.Value)
				{
					WindowID = (Guid)oSqlReader["WindowId"];
				}
				if (oWindowAssemblyDataList != null && oWindowAssemblyDataList.Count > 1 && WindowID != Guid.Empty)
				{
					ntv.Name = this.GetWindowName(oWindowAssemblyDataList, WindowID, ntv.Name);
				}
				ntv.ID = (Guid)oSqlReader["AssmID"];
				oNameValueGUIDList.Add(ntv);
			}
			oSqlReader.Close();
			oSqlConnection.Close();
			return oNameValueGUIDList;
		}
    
        //this function is used to get wo history from workorder, workordertoworkcenter, workordertomasterschedule tables
		public HistoryEntryList GetHistoryForWorkOrder(string WorkOrderID, string AssemblyID)
		{
            // Converts both IDs for the active schema. Callers pass 0 or Guid.Empty in text form
            // as AssemblyID to ask for every assembly.
            if (oConfig.UseFENMEROSchema)
                return GetHistoryForWorkOrder(System.Convert.ToInt32(WorkOrderID), System.Convert.ToInt32(AssemblyID));
            else
                return GetHistoryForWorkOrder(new Guid(WorkOrderID), new Guid(AssemblyID));
		}
        /// <summary>
        /// Builds one UNION of parenthesized history selects and reads the result in a single pass.
        /// With AssemblyID 0 it adds the work order's own, schedule and work-center history, and
        /// the assembly selects cover every assembly. Otherwise only that assembly's history is
        /// read. Every select must return the same eight columns in the same order (Source,
        /// DateEntered, Title, Message, UserID, MachineID, UserName and the machine name), or the
        /// UNION fails.
        /// </summary>
        private HistoryEntryList GetHistoryForWorkOrder(int WorkOrderID, int AssemblyID)
        {
            HistoryEntryList oHistoryList = new HistoryEntryList();
            string sqlQuery = "";
            SqlConnection oSqlConnection = null;
            SqlCommand oSqlCmd = null;
            SqlDataReader oSqlReader = null;
            try
            {
                if (AssemblyID == 0)
                {
                    //"WorkOrder" query
                    sqlQuery += this.GetHistoryForWorkOrders(WorkOrderID);
                    // UNION, unlike UNION ALL, drops rows that are identical in every column.
                    sqlQuery += " Union ";

                    //"WorkOrderToMasterSchedule" query
                    sqlQuery += this.GetHistoryForWorkOrderToMasterSchedule(WorkOrderID);
                    sqlQuery += " Union ";

                    //"WorkOrderToWorkCenter" query
                    sqlQuery += this.GetHistoryForWorkOrderToWorkcenter(WorkOrderID);
                    sqlQuery += " Union ";
                }
                //"AssemblySequence" query
                sqlQuery += this.GetHistoryForAssemblySeq(WorkOrderID, AssemblyID);
                sqlQuery += " Union ";

                //"AssemblyToMasterSchedule" query
                sqlQuery += this.GetHistoryForAssemblyToMasterSchedule(WorkOrderID, AssemblyID);
                sqlQuery += " Union ";

                //"PartSequence" query
                sqlQuery += this.GetHistoryForPartsSequence(WorkOrderID, AssemblyID);
                sqlQuery += " Union ";

                //"PartToWorkCenter" query
                sqlQuery += this.GetHistoryForPartsToWorkCenters(WorkOrderID, AssemblyID);

                // The whole query text is built before the connection is opened.
                oSqlConnection = GetFENMEROConn();
                oSqlCmd = new SqlCommand(sqlQuery, oSqlConnection);
                oSqlCmd.CommandType = CommandType.Text;
                SetCommandTimeOut(ref oSqlCmd);

                oSqlReader = oSqlCmd.ExecuteReader();

                while (oSqlReader.Read())
                {
                    HistorySources source = HistorySources.Unknown;
                    string sSource = oSqlReader["Source"].ToString().ToLower();
                    // Source is matched after lowercasing. Any other text leaves
                    // HistorySources.Unknown.
                    switch (sSource)
                    {
                        case "assembly":
                            source = HistorySources.Assembly;
                            break;
                        case "part":
                            source = HistorySources.Part;
                            break;
                        case "workorder":
                            source = HistorySources.WorkOrder;
                            break;
                    }
                    oHistoryList.Add(this.CreateHistoryEntry(oSqlReader, source));
                }
                //sorting in List object
                oHistoryList.Sort();
            }
            catch (Exception ex)
            {
                ErrorHandler oErrHandler = new ErrorHandler(ex);
                oErrHandler.ShowDialog();
                oErrHandler.Dispose();
                oErrHandler = null;
            }
            finally
            {
                if (oSqlReader != null)
                {
                    oSqlReader.Close();
                    oSqlReader.Dispose();
                }
                if (oSqlConnection != null)
                {
                    oSqlConnection.Close();
                    oSqlConnection.Dispose();
                }
            }
            return oHistoryList;
        }

        /// <summary>
        /// Guid-keyed version. It also includes Assembly and Part history, which the int-keyed
        /// version leaves out. It reads through ExecuteDataReader, whose reader closes its
        /// connection when CloseDataReader closes the reader.
        /// </summary>
        private HistoryEntryList GetHistoryForWorkOrder(Guid WorkOrderID, Guid AssemblyID)
        {
            HistoryEntryList oHistoryList = new HistoryEntryList();

            string sqlQuery = "";
            if (AssemblyID == Guid.Empty)
            {
                //"WorkOrder" query
                sqlQuery += this.GetHistoryForWorkOrders(WorkOrderID);
                sqlQuery += " Union ";

                //"WorkOrderToMasterSchedule" query
                sqlQuery += this.GetHistoryForWorkOrderToMasterSchedule(WorkOrderID);
                sqlQuery += " Union ";

                //"WorkOrderToWorkCenter" query
                sqlQuery += this.GetHistoryForWorkOrderToWorkcenter(WorkOrderID);
                sqlQuery += " Union ";
            }
            //"Assembly" query
            sqlQuery += this.GetHistoryForAssembly(WorkOrderID, AssemblyID);
            sqlQuery += " Union ";

            //"AssemblySequence" query
            sqlQuery += this.GetHistoryForAssemblySeq(WorkOrderID, AssemblyID);
            sqlQuery += " Union ";

            //"AssemblyToMasterSchedule" query
            sqlQuery += this.GetHistoryForAssemblyToMasterSchedule(WorkOrderID, AssemblyID);
            sqlQuery += " Union ";

            //"Part" query
            sqlQuery += this.GetHistoryForParts(WorkOrderID, AssemblyID);
            sqlQuery += " Union ";

            //"PartSequence" query
            sqlQuery += this.GetHistoryForPartsSequence(WorkOrderID, AssemblyID);
            sqlQuery += " Union ";

            //"PartToWorkCenter" query
            sqlQuery += this.GetHistoryForPartsToWorkCenters(WorkOrderID, AssemblyID);

            SqlDataReader oSqlReader = this.ExecuteDataReader(this.sSchedulerConnection, sqlQuery);

            while (oSqlReader.Read())
            {
                HistorySources source = HistorySources.Unknown;
                string sSource = oSqlReader["Source"].ToString().ToLower();
                switch (sSource)
                {
                    case "assembly":
                        source = HistorySources.Assembly;
                        break;
                    case "part":
                        source = HistorySources.Part;
                        break;
                    case "workorder":
                        source = HistorySources.WorkOrder;
                        break;
                }
                oHistoryList.Add(this.CreateHistoryEntry(oSqlReader, source));
            }
            this.CloseDataReader(ref oSqlReader);
            //sorting in List object
            oHistoryList.Sort();
            return oHistoryList;
        }

        //this function is used to get wo history from workorder, workordertoworkcenter, workordertomasterschedule tables
        public HistoryEntryList GetHistoryForWorkOrder(string WorkOrderID)
        {
            if (oConfig.UseFENMEROSchema)
                return GetHistoryForWorkOrder(System.Convert.ToInt32(WorkOrderID));
            else
                return GetHistoryForWorkOrder(new Guid(WorkOrderID));
        }

        /// <summary>
        /// 0 means every assembly, which also brings in the work order's own history.
        /// </summary>
        private HistoryEntryList GetHistoryForWorkOrder(int WorkOrderID)
        {
            return this.GetHistoryForWorkOrder(WorkOrderID, 0);
        }

        /// <summary>
        /// Guid.Empty plays the same role as 0 in the int-keyed overload.
        /// </summary>
        private HistoryEntryList GetHistoryForWorkOrder(Guid WorkOrderID)
        {
            return this.GetHistoryForWorkOrder(WorkOrderID, Guid.Empty);
        }

        private string GetHistoryForPartsSequence(string WorkOrderID, string AssemblyID)
        {
            if (oConfig.UseFENMEROSchema)
                return GetHistoryForPartsSequence(System.Convert.ToInt32(WorkOrderID), System.Convert.ToInt32(AssemblyID));
            else
                return GetHistoryForPartsSequence(new Guid(WorkOrderID), new Guid(AssemblyID));
        }
        /// <summary>
        /// Part sequence history for the work order's line item. The Convert cuts Message to 500
        /// characters. History rows are inner-joined to PartSequences, Parts and Assemblies, so
        /// history of a part sequence whose part or assembly no longer exists is left out.
        /// </summary>
        private string GetHistoryForPartsSequence(int WorkOrderID, int AssemblyID)
        {
            string sqlQuery;
            sqlQuery = " ( " +
                            "select " +
                                "Source = 'Part', " +
                                "DateEntered," +
                                "Title," +
                                "Message = Convert(Varchar(500),Message)," +
                                "HistoricalPartSequences.UserID," +
                                "HistoricalPartSequences.MachineID, " +
                                "Users.UserName, " + this.MachineName() + " " +
                            "FROM HistoricalPartSequences With(NoLock) " +
                            this.MachineNameJoin("HistoricalPartSequences") +
                            "left outer join " +
                                "users With(NoLock) on HistoricalPartSequences.UserID = Users.UserID " +
                            "INNER JOIN PartSequences With(NoLock) " +
                                "ON PartSequences.PartSequenceID = HistoricalPartSequences.PartSequenceID " +
                            "inner join Parts With(NoLock) " +
                                "on Parts.PartID = PartSequences.PartID " +
                            "inner join Assemblies With(NoLock) " +
                                "on Assemblies.AssemblyID = Parts.ParentAssmID " +
                            "where " +
                                "Assemblies.LineItemID = (select TOP 1 lineitemid from workorders With(NoLock) " +
                                                        "where workorders.workorderid = " + WorkOrderID.ToString() +
                                                        ") ";
            // A nonzero AssemblyID restricts the rows to parts of that assembly.
            if (AssemblyID != 0)
            {
                sqlQuery += " AND Assemblies.AssemblyID = " + AssemblyID.ToString() + " ";
            }
            sqlQuery += " )";
            return sqlQuery;
        }

        /// <summary>
        /// Guid-keyed: same shape, with 8000-character messages and Users taken from
        /// sCenterPointDatabase.
        /// </summary>
        private string GetHistoryForPartsSequence(Guid WorkOrderID, Guid AssemblyID)
        {
            string sqlQuery;
            sqlQuery = " ( " +
                            "select " +
                                "Source = 'Part', " +
                                "DateEntered," +
                                "Title," +
                                "Message = Convert(Varchar(8000),Message)," +
                                "PartSequence_History.UserID," +
                                "PartSequence_History.MachineID, " +
                                "" + sCenterPointDatabase + ".dbo.Users.UserName, " + this.MachineName() + " " +
                            "from PartSequence_History With(NoLock) " +
                            this.MachineNameJoin("PartSequence_History") +
                            "left outer join " +
                                "" + sCenterPointDatabase + ".dbo.users With(NoLock) on PartSequence_History.UserID = " +
                                "" + sCenterPointDatabase + ".dbo.Users.UserID " +
                            "INNER JOIN PartSequence With(NoLock) " +
                                "ON PartSequence.PartSequenceID = PartSequence_History.PartSequenceID " +
                            "inner join Part With(NoLock) " +
                                "on Part.PartID = PartSequence.PartID " +
                            "inner join Assembly With(NoLock) " +
                                "on Assembly.AssmID = Part.ParentAssmID " +
                            "where " +
                                "Assembly.LineItemID = (select TOP 1 lineitemid from workorders With(NoLock) " +
                                                        "where workorders.workorderid = '" + WorkOrderID.ToString() +
                                                        "') ";
            // A non-empty AssemblyID restricts the rows to parts of that assembly.
            if (AssemblyID != Guid.Empty)
            {
                sqlQuery += " AND Assembly.AssmID = '" + AssemblyID.ToString() + "' ";
            }
            sqlQuery += " )";
            return sqlQuery;
        }

        //this function is used to get partsequence history
        private string GetHistoryForPartsSequence(string WorkOrderID)
        {
            if (oConfig.UseFENMEROSchema)
                return GetHistoryForPartsSequence(System.Convert.ToInt32(WorkOrderID));
            else
                return GetHistoryForPartsSequence(new Guid(WorkOrderID));
        }

        private string GetHistoryForPartsSequence(int WorkOrderID)
        {
            return this.GetHistoryForPartsSequence(WorkOrderID, 0);
        }

        private string GetHistoryForPartsSequence(Guid WorkOrderID)
        {
            return this.GetHistoryForPartsSequence(WorkOrderID, Guid.Empty);
        }

        private string GetHistoryForPartsToWorkCenters(string WorkOrderID, string AssemblyID)
        {
            if (oConfig.UseFENMEROSchema)
                return GetHistoryForPartsToWorkCenters(System.Convert.ToInt32(WorkOrderID), System.Convert.ToInt32(AssemblyID));
            else
                return GetHistoryForPartsToWorkCenters(new Guid(WorkOrderID), new Guid(AssemblyID));
        }
        /// <summary>
        /// Part-to-work-center history for the work order's line item, with Message cut to 100
        /// characters.
        /// </summary>
        private string GetHistoryForPartsToWorkCenters(int WorkOrderID, int AssemblyID)
        {
            string sqlQuery;
            sqlQuery = " ( " +
                            "select " +
                                "Source = 'Part', " +
                                "DateEntered," +
                                "Title," +
                                "Message = Convert(Varchar(100),Message)," +
                                "HistoricalPartsToWorkcenters.UserID," +
                                "HistoricalPartsToWorkcenters.MachineID, " +
                                "Users.UserName, " + this.MachineName() + " " +
                            "from HistoricalPartsToWorkcenters With(NoLock) " +
                            this.MachineNameJoin("HistoricalPartsToWorkcenters") +
                            "left outer join " +
                                "users With(NoLock) on HistoricalPartsToWorkcenters.UserID = Users.UserID " +
                            "inner join PartSequences With(NoLock) " +
                                "on PartSequences.PartSequenceID = HistoricalPartsToWorkcenters.PartSequenceID " +
                            "inner join Parts With(NoLock) " +
                                "on Parts.PartID = PartSequences.PartID " +
                            "inner join Assemblies With(NoLock) " +
                                "on Assemblies.AssemblyID = Parts.ParentAssmID " +
                            "where " +
                                "Assemblies.LineItemID = (select TOP 1 lineitemid from workorders With(NoLock) " +
                                                        "where workorders.workorderid = " + WorkOrderID.ToString() +
                                                        ") ";
            if (AssemblyID != 0)
            {
                sqlQuery += " AND Assemblies.AssemblyID = " + AssemblyID.ToString() + " ";
            }
            sqlQuery += " )";
            return sqlQuery;
        }

        /// <summary>
        /// Guid-keyed part-to-work-center history with 8000-character messages.
        /// </summary>
        private string GetHistoryForPartsToWorkCenters(Guid WorkOrderID, Guid AssemblyID)
        {
            string sqlQuery;
            sqlQuery = " ( " +
                            "select " +
                                "Source = 'Part', " +
                                "DateEntered," +
                                "Title," +
                                "Message = Convert(Varchar(8000),Message)," +
                                "PartToWorkcenter_History.UserID," +
                                "PartToWorkCenter_History.MachineID, " +
                                "" + sCenterPointDatabase + ".dbo.Users.UserName, " + this.MachineName() + " " +
                            "from PartToWorkcenter_History With(NoLock) " +
                            this.MachineNameJoin("PartToWorkcenter_History") +
                            "left outer join " +
                                "" + sCenterPointDatabase + ".dbo.users With(NoLock) on PartToWorkcenter_History.UserID = " +
                                "" + sCenterPointDatabase + ".dbo.Users.UserID " +
                            "inner join PartSequence With(NoLock) " +
                                "on PartSequence.PartSequenceID = PartToWorkcenter_History.PartSequenceID " +
                            "inner join Part With(NoLock) " +
                                "on Part.PartID = PartSequence.PartID " +
                            "inner join Assembly With(NoLock) " +
                                "on Assembly.AssmID = Part.ParentAssmID " +
                            "where " +
                                "Assembly.LineItemID = (select TOP 1 lineitemid from workorders With(NoLock) " +
                                                        "where workorders.workorderid = '" + WorkOrderID.ToString() +
                                                        "') ";

            if (AssemblyID != Guid.Empty)
            {
                sqlQuery += " AND Assembly.AssmID = '" + AssemblyID.ToString() + "' ";
            }
            sqlQuery += " )";
            return sqlQuery;
        }

        //this function is used to get partsequence to workcenter history
        private string GetHistoryForPartsToWorkCenters(string WorkOrderID)
        {
            if (oConfig.UseFENMEROSchema)
                return GetHistoryForPartsToWorkCenters(System.Convert.ToInt32(WorkOrderID));
            else
                return GetHistoryForPartsToWorkCenters(new Guid(WorkOrderID));
        }

        private string GetHistoryForPartsToWorkCenters(int WorkOrderID)
        {
            return this.GetHistoryForPartsToWorkCenters(WorkOrderID, 0);
        }

        private string GetHistoryForPartsToWorkCenters(Guid WorkOrderID)
        {
            return this.GetHistoryForPartsToWorkCenters(WorkOrderID, Guid.Empty);
        }
        //this function is used to get workorder to workcenter history
        private string GetHistoryForWorkOrderToWorkcenter(string WorkOrderID)
        {
            if (oConfig.UseFENMEROSchema)
                return GetHistoryForWorkOrderToWorkcenter(System.Convert.ToInt32(WorkOrderID));
            else
                return GetHistoryForWorkOrderToWorkcenter(new Guid(WorkOrderID));
        }
        /// <summary>
        /// History of the work order's work-center links, filtered only by the work order, with
        /// Message cut to 500 characters.
        /// </summary>
        private string GetHistoryForWorkOrderToWorkcenter(int WorkOrderID)
        {
            string sqlQuery;
            sqlQuery = " ( " +
                            "select " +
                                "Source = 'WorkOrder', " +
                                "DateEntered," +
                                "Title," +
                                "Message = Convert(Varchar(500),Message)," +
                                "HistoricalWorkOrdersToWorkcenters.UserID," +
                                "HistoricalWorkOrdersToWorkcenters.MachineID, " +
                                "Users.UserName, " + this.MachineName() + " " +
                            "from " +
                                "HistoricalWorkOrdersToWorkcenters With(NoLock) " +
                                this.MachineNameJoin("HistoricalWorkOrdersToWorkcenters") +
                                "left outer join " +
                                "users With(NoLock) on HistoricalWorkOrdersToWorkcenters.UserID = Users.UserID " +
                            "where " +
                                "workorderid = " + WorkOrderID.ToString() + " " +
                            ") ";
            return sqlQuery;
        }

        /// <summary>
        /// Guid-keyed work-order-to-work-center history. Users and Machines come from
        /// sCenterPointDatabase.
        /// </summary>
        private string GetHistoryForWorkOrderToWorkcenter(Guid WorkOrderID)
        {
            string sqlQuery;
            sqlQuery = " ( " +
                            "select " +
                                "Source = 'WorkOrder', " +
                                "DateEntered," +
                                "Title," +
                                "Message = Convert(Varchar(8000),Message)," +
                                "WorkOrderToWorkcenter_History.UserID," +
                                "WorkOrderToWorkCenter_History.MachineID, " +
                                "" + sCenterPointDatabase + ".dbo.Users.UserName, " + this.MachineName() + " " +
                            "from WorkOrderToWorkcenter_History With(NoLock) " +
                                this.MachineNameJoin("WorkOrderToWorkcenter_History") +
                            "left outer join " +
                                "" + sCenterPointDatabase + ".dbo.users With(NoLock) on WorkOrderToWorkcenter_History.UserID = " +
                                "" + sCenterPointDatabase + ".dbo.Users.UserID " +
                            "where " +
                                "workorderid = '" + WorkOrderID.ToString() + "' " +
                            ") ";
            return sqlQuery;
        }


        private string GetHistoryForWorkOrders(string WorkOrderID)
        {
            if (oConfig.UseFENMEROSchema)
                return GetHistoryForWorkOrders(System.Convert.ToInt32(WorkOrderID));
            else
                return GetHistoryForWorkOrders(new Guid(WorkOrderID));
        }
        /// <summary>
        /// The work order's own history, with Message cut to 200 characters. This select has no
        /// leading space before its parenthesis, unlike the others, which does not affect the
        /// UNION.
        /// </summary>
        private string GetHistoryForWorkOrders(int WorkOrderID)
        {
            string sqlQuery;
            sqlQuery = "( " +
                            "select " +
                                "Source = 'WorkOrder', " +
                                "DateEntered," +
                                "Title," +
                                "Message = Convert(Varchar(200),Message)," +
                                "HistoricalWorkOrders.UserID," +
                                "HistoricalWorkOrders.MachineID, Users.UserName, " + this.MachineName() + " " +
                            "from HistoricalWorkOrders With(NoLock) " +
                            this.MachineNameJoin("HistoricalWorkOrders") +
                            "left outer join " +
                                "users With(NoLock) on HistoricalWorkOrders.UserID = Users.UserID " +
                            "where " +
                                "workorderid = " + WorkOrderID.ToString() + " " +
                            ") ";
            return sqlQuery;
        }

        /// <summary>
        /// Guid-keyed work order history with 8000-character messages.
        /// </summary>
        private string GetHistoryForWorkOrders(Guid WorkOrderID)
        {
            string sqlQuery;
            sqlQuery = "( " +
                            "select " +
                                "Source = 'WorkOrder', " +
                                "DateEntered," +
                                "Title," +
                                "Message = Convert(Varchar(8000),Message)," +
                                "WorkOrders_History.UserID," +
                                "WorkOrders_History.MachineID, " +
                                "" + sCenterPointDatabase + ".dbo.Users.UserName, " + this.MachineName() + " " +
                            "from WorkOrders_History With(NoLock) " +
                                this.MachineNameJoin("WorkOrders_History") +
                            "left outer join " +
                                "" + sCenterPointDatabase + ".dbo.users With(NoLock) on WorkOrders_History.UserID = " +
                                "" + sCenterPointDatabase + ".dbo.Users.UserID " +
                            "where " +
                                "workorderid = '" + WorkOrderID.ToString() + "' " +
                            ") ";
            return sqlQuery;
        }

        //this function is used to get workorder to masterschedule history
        private string GetHistoryForWorkOrderToMasterSchedule(string WorkOrderID)
        {
            if (oConfig.UseFENMEROSchema)
                return GetHistoryForWorkOrderToMasterSchedule(System.Convert.ToInt32(WorkOrderID));
            else
                return GetHistoryForWorkOrderToMasterSchedule(new Guid(WorkOrderID));
        }
        /// <summary>
        /// History of the work order's master-schedule links, with Message cut to 500 characters.
        /// </summary>
        private string GetHistoryForWorkOrderToMasterSchedule(int WorkOrderID)
        {
            string sqlQuery;
            sqlQuery = " ( " +
                            "select " +
                                "Source = 'WorkOrder', " +
                                "DateEntered," +
                                "Title," +
                                "Message = Convert(Varchar(500),Message)," +
                                "HistoricalWorkOrdersToMasterSchedules.UserID," +
                                "HistoricalWorkOrdersToMasterSchedules.MachineID, " +
                                "Users.UserName, " + this.MachineName() + " " +
                            "from " +
                                "HistoricalWorkOrdersToMasterSchedules With(NoLock) " +
                                this.MachineNameJoin("HistoricalWorkOrdersToMasterSchedules") +
                            "left outer join " +
                                "users With(NoLock) on HistoricalWorkOrdersToMasterSchedules.UserID = Users.UserID " +
                            "where " +
                                "workorderid = " + WorkOrderID.ToString() + " " +
                            ") ";
            return sqlQuery;
        }

        /// <summary>
        /// Guid-keyed work-order-to-master-schedule history.
        /// </summary>
        private string GetHistoryForWorkOrderToMasterSchedule(Guid WorkOrderID)
        {
            string sqlQuery;
            sqlQuery = " ( " +
                            "select " +
                                "Source = 'WorkOrder', " +
                                "DateEntered," +
                                "Title," +
                                "Message = Convert(Varchar(8000),Message)," +
                                "WorkOrderToMasterSchedule_History.UserID," +
                                "WorkOrderToMasterSchedule_History.MachineID, " +
                                "" + sCenterPointDatabase + ".dbo.Users.UserName, " + this.MachineName() + " " +
                            "from WorkOrderToMasterSchedule_History With(NoLock) " +
                                this.MachineNameJoin("WorkOrderToMasterSchedule_History") +
                            "left outer join " +
                                "" + sCenterPointDatabase + ".dbo.users With(NoLock) on WorkOrderToMasterSchedule_History.UserID = " +
                                "" + sCenterPointDatabase + ".dbo.Users.UserID " +
                            "where " +
                                "workorderid = '" + WorkOrderID.ToString() + "' " +
                            ") ";
            return sqlQuery;
        }

        //this function is used to get assemblytomasterschedule history
        private string GetHistoryForAssemblyToMasterSchedule(string WorkOrderID)
        {
            return this.GetHistoryForAssemblyToMasterSchedule(WorkOrderID, string.Empty);
        }

        private string GetHistoryForAssemblyToMasterSchedule(string WorkOrderID, string AssemblyID)
        {
            if (oConfig.UseFENMEROSchema)
                return GetHistoryForAssemblyToMasterSchedule(System.Convert.ToInt32(WorkOrderID), System.Convert.ToInt32(AssemblyID));
            else
                return GetHistoryForAssemblyToMasterSchedule(new Guid(WorkOrderID), new Guid(AssemblyID));
        }
        /// <summary>
        /// Assembly-to-master-schedule history. The inner join to AssembliesToMasterSchedules on
        /// both IDs keeps only history for links that still exist. Machines and Users are joined
        /// here directly instead of through MachineNameJoin.
        /// </summary>
        private string GetHistoryForAssemblyToMasterSchedule(int WorkOrderID, int AssemblyID)
        {
            string sqlQuery = " ( " +
                                    "select " +
                                        "Source = 'Assembly', " +
                                        "DateEntered, " +
                                        "Title, " +
                                        "Message = Convert(Varchar(500),Message), " +
                                        "HistoricalAssembliesToMasterSchedules.UserID, " +
                                        "HistoricalAssembliesToMasterSchedules.MachineID, " +
                                        "Users.UserName, " + this.MachineName() + " " +
                                    "FROM dbo.HistoricalAssembliesToMasterSchedules With(NoLock) INNER JOIN " +
                                        "dbo.AssembliesToMasterSchedules With(NoLock) " +
                                        "ON dbo.AssembliesToMasterSchedules.AssemblyInstanceID = dbo.HistoricalAssembliesToMasterSchedules.AssemblyInstanceID AND " +
                                            "dbo.HistoricalAssembliesToMasterSchedules.MasterScheduleID = dbo.AssembliesToMasterSchedules.MasterScheduleID INNER JOIN " +
                                        "dbo.AssemblyInstances With(NoLock) ON " +
                                        "dbo.AssemblyInstances.AssemblyInstanceID = dbo.HistoricalAssembliesToMasterSchedules.AssemblyInstanceID LEFT OUTER JOIN Machines With(NoLock) " +
                                        "ON dbo.HistoricalAssembliesToMasterSchedules.MachineID = Machines.MachineID LEFT OUTER JOIN " +
                                        "Users With(NoLock) " +
                                        "ON dbo.HistoricalAssembliesToMasterSchedules.UserID = Users.userid " +
                                    "where " +
                                        "AssemblyInstances.WorkOrderID = " + WorkOrderID.ToString() + " ";
            // A nonzero AssemblyID limits the rows to instances of that assembly.
            if (AssemblyID != 0)
            {
                sqlQuery += " and AssemblyInstances.AssemblyID = " + AssemblyID.ToString();
            }
            sqlQuery += " )";
            return sqlQuery;
        }

        /// <summary>
        /// Guid-keyed version. Machines and Users come from sCenterPointDatabase, and only history
        /// for links that still exist is kept.
        /// </summary>
        private string GetHistoryForAssemblyToMasterSchedule(Guid WorkOrderID, Guid AssemblyID)
        {
            string sqlQuery = " ( " +
                                    "select " +
                                        "Source = 'Assembly', " +
                                        "DateEntered, " +
                                        "Title, " +
                                        "Message = Convert(Varchar(8000),Message), " +
                                        "AssemblyToMasterSchedule_History.UserID, " +
                                        "AssemblyToMasterSchedule_history.MachineID, " +
                                        "" + sCenterPointDatabase + ".dbo.Users.UserName, " + this.MachineName() + " " +
                                    "FROM dbo.AssemblyToMasterSchedule_History With(NoLock) INNER JOIN " +
                                            "dbo.AssemblyToMasterSchedule With(NoLock) " +
                                            "ON dbo.AssemblyToMasterSchedule.AssemblySequenceID = dbo.AssemblyToMasterSchedule_History.AssemblySequenceID AND " +
                                                "dbo.AssemblyToMasterSchedule_History.MasterScheduleID = dbo.AssemblyToMasterSchedule.MasterScheduleID INNER JOIN " +
                                            "dbo.AssemblySequence With(NoLock) ON " +
                                            "dbo.AssemblySequence.AssemblySequenceID = dbo.AssemblyToMasterSchedule_History.AssemblySequenceID LEFT OUTER JOIN " +
                                            sCenterPointDatabase + ".dbo.Machines With(NoLock) ON dbo.AssemblyToMasterSchedule_History.MachineID = " +
                                            "" + sCenterPointDatabase + ".dbo.Machines.MachineID LEFT OUTER JOIN " +
                                            "" + sCenterPointDatabase + ".dbo.Users With(NoLock) " +
                                            "ON dbo.AssemblyToMasterSchedule_History.UserID = " +
                                            "" + sCenterPointDatabase + ".dbo.Users.userid " +
                                            "where AssemblySequence.WorkOrderID = '" + WorkOrderID.ToString() + "' ";
            if (AssemblyID != Guid.Empty)
            {
                sqlQuery += " and AssemblySequence.AssemblyID = '" + AssemblyID.ToString() + "' ";
            }
            sqlQuery += " )";
            return sqlQuery;
        }

        //this function is used to get assemblysequence history
        private string GetHistoryForAssemblySeq(string WorkOrderID, string AssemblyID)
        {
            if (oConfig.UseFENMEROSchema)
                return GetHistoryForAssemblySeq(System.Convert.ToInt32(WorkOrderID), System.Convert.ToInt32(AssemblyID));
            else
                return GetHistoryForAssemblySeq(new Guid(WorkOrderID), new Guid(AssemblyID));
        }
        /// <summary>
        /// Assembly instance history for the work order, with Message cut to 200 characters.
        /// </summary>
        private string GetHistoryForAssemblySeq(int WorkOrderID, int AssemblyID)
        {
            string sqlQuery = " ( " +
                                    "select " +
                                        "Source = 'Assembly', " +
                                        "DateEntered," +
                                        "Title," +
                                        "Message = Convert(Varchar(200),Message)," +
                                        "HistoricalAssemblyInstances.UserID," +
                                        "HistoricalAssemblyInstances.MachineID, " +
                                        "Users.UserName, " + this.MachineName() + " " +
                                    "from HistoricalAssemblyInstances With(NoLock) " +
                                        this.MachineNameJoin("HistoricalAssemblyInstances") +
                                    "left outer join " +
                                        "users With(NoLock) on HistoricalAssemblyInstances.UserID = Users.UserID " +
                                    "inner join AssemblyInstances With(NoLock) on " +
                                        "AssemblyInstances.AssemblyInstanceID = HistoricalAssemblyInstances.AssemblyInstanceID " +
                                    "where AssemblyInstances.WorkOrderID = " + WorkOrderID.ToString() + " ";
            if (AssemblyID != 0)
            {
                sqlQuery += " and AssemblyInstances.AssemblyID = " + AssemblyID.ToString();
            }
            sqlQuery += " )";
            return sqlQuery;
        }

        /// <summary>
        /// Guid-keyed assembly sequence history, with an optional assembly filter.
        /// </summary>
        private string GetHistoryForAssemblySeq(Guid WorkOrderID, Guid AssemblyID)
        {
            string sqlQuery;
            sqlQuery = " ( " +
                            "select " +
                                "Source = 'Assembly', " +
                                "DateEntered," +
                                "Title," +
                                "Message = Convert(Varchar(8000),Message)," +
                                "AssemblySequence_History.UserID,AssemblySequence_History.MachineID, " +
                                "" + sCenterPointDatabase + ".dbo.Users.UserName, " + this.MachineName() + " " +
                            "from AssemblySequence_History With(NoLock) " +
                                this.MachineNameJoin("AssemblySequence_History") +
                            "left outer join " +
                                "" + sCenterPointDatabase + ".dbo.users With(NoLock) on AssemblySequence_History.UserID = " +
                                "" + sCenterPointDatabase + ".dbo.Users.UserID " +
                            "inner join AssemblySequence With(NoLock) on " +
                                "AssemblySequence.AssemblySequenceID = AssemblySequence_History.AssemblySequenceID " +
                            "where AssemblySequence.WorkOrderID = '" + WorkOrderID.ToString() + "' ";
            if (AssemblyID != Guid.Empty)
            {
                sqlQuery += " and AssemblySequence.AssemblyID = '" + AssemblyID.ToString() + "' ";
            }
            sqlQuery += " )";
            return sqlQuery;
        }

        //this function is used to get assemblysequence history
        private string GetHistoryForAssemblySeq(string WorkOrderID)
        {
            string sqlQuery;
            sqlQuery = GetHistoryForAssemblySeq(WorkOrderID, Guid.Empty.ToString());
            return sqlQuery;
        }

        //this function is used to get parts history
        private string GetHistoryForParts(string WorkOrderID, string AssemblyID)
        {
            if (oConfig.UseFENMEROSchema)
                return GetHistoryForParts(System.Convert.ToInt32(WorkOrderID), System.Convert.ToInt32(AssemblyID));
            else
                return GetHistoryForParts(new Guid(WorkOrderID), new Guid(AssemblyID));
        }
        /// <summary>
        /// Returns an empty string, so this part must not be added to the FENMERO UNION. The FENMERO
        /// history query leaves it out.
        /// </summary>
        private string GetHistoryForParts(int WorkOrderID, int AssemblyID)
        {
            string sqlQuery = "";
            /*
            No Part History in FENMERO DB and this section not necessary.
            */
            return sqlQuery;
        }

        /// <summary>
        /// Part definition history for the work order's line item, with an optional assembly
        /// filter.
        /// </summary>
        private string GetHistoryForParts(Guid WorkOrderID, Guid AssemblyID)
        {
            string sqlQuery;
            sqlQuery = " ( " +
                            "select " +
                                "Source = 'Part', " +
                                "DateEntered," +
                                "Title," +
                                "Message = Convert(Varchar(8000),Message)," +
                                "Part_History.UserID,part_history.MachineID, " +
                                "" + sCenterPointDatabase + ".dbo.Users.UserName, " + this.MachineName() + " " +
                            "from Part_History With(NoLock) " +
                                this.MachineNameJoin("Part_History") +
                            "left outer join " +
                                "" + sCenterPointDatabase + ".dbo.users With(NoLock) on Part_History.UserID = " +
                                "" + sCenterPointDatabase + ".dbo.Users.UserID " +
                            "inner join Part With(NoLock) on " +
                                "Part.PartID = Part_History.PartID " +
                            "inner join Assembly With(NoLock) on " +
                                "Assembly.AssmID = Part.ParentAssmID  " +
                            "where  " +
                                "Assembly.LineItemID = (select TOP 1 lineitemid from workorders With(NoLock) where workorders.workorderid = '" + WorkOrderID.ToString() + "') ";
            if (AssemblyID != Guid.Empty)
            {
                sqlQuery += " AND Assembly.AssmID = '" + AssemblyID.ToString() + "' ";
            }
            sqlQuery += " )";
            return sqlQuery;
        }

        private string GetHistoryForParts(string WorkOrderID)
        {
            string sqlQuery;
            sqlQuery = GetHistoryForParts(WorkOrderID, Guid.Empty.ToString());
            return sqlQuery;
        }

        /// <summary>
        /// Returns the LEFT OUTER JOIN to Machines for the given history table. Example:
        /// "Assembly_History" with sCenterPointDatabase Cp gives " left outer join Cp.dbo.Machines
        /// With(NoLock) on Assembly_History.MachineID = Cp.dbo.Machines.MachineID ". Because the
        /// join is outer, history without a known machine still appears, with a NULL machine name.
        /// </summary>
        private string MachineNameJoin(string DBName)
        {
            if (oConfig.UseFENMEROSchema)
                return " left outer join Machines With(NoLock) on " + DBName + ".MachineID = Machines.MachineID ";
            else
                return " left outer join " + "" + sCenterPointDatabase + ".dbo.Machines With(NoLock) on " + DBName + ".MachineID = " + "" + sCenterPointDatabase + ".dbo.Machines.MachineID ";
        }

        /// <summary>
        /// Must name the same Machines table that MachineNameJoin joins, because the column is
        /// qualified with that table's name.
        /// </summary>
        private string MachineName()
        {
            if (oConfig.UseFENMEROSchema)
                return "Machines.MachineName";
            else
                return "" + sCenterPointDatabase + ".dbo.Machines.MachineName";
        }

        //this function is used to get assembly history
        private string GetHistoryForAssembly(string WorkOrderID)
        {
            string sqlQuery;
            sqlQuery = GetHistoryForAssembly(WorkOrderID, Guid.Empty.ToString());
            return sqlQuery;
        }

        private string GetHistoryForAssembly(string WorkOrderID, string AssemblyID)
        {
            if (oConfig.UseFENMEROSchema)
                return GetHistoryForAssembly(System.Convert.ToInt32(WorkOrderID), System.Convert.ToInt32(AssemblyID));
            else
                return GetHistoryForAssembly(new Guid(WorkOrderID), new Guid(AssemblyID));
        }
        /// <summary>
        /// Returns an empty string, and the FENMERO history query doesn't use it.
        /// </summary>
        private string GetHistoryForAssembly(int WorkOrderID, int AssemblyID)
        {
            string query = "";
            return query;
        }

        /// <summary>
        /// Assembly definition history for every assembly of the work order's line item, or for one
        /// assembly when AssemblyID is non-empty.
        /// </summary>
        private string GetHistoryForAssembly(Guid WorkOrderID, Guid AssemblyID)
        {
            string sqlQuery;
            sqlQuery = " ( " +
                            "select " +
                                "Source = 'Assembly' ,DateEntered,Title,Message = Convert(Varchar(8000),Message),Assembly_History.UserID,Assembly_History.MachineID, " +
                                "" + sCenterPointDatabase + ".dbo.Users.UserName, " + this.MachineName() + " " +
                            "from Assembly_History With(NoLock) " +
                                this.MachineNameJoin("Assembly_History") +
                            "left outer join " +
                                "" + sCenterPointDatabase + ".dbo.users With(NoLock) on Assembly_History.UserID = " +
                                "" + sCenterPointDatabase + ".dbo.Users.UserID " +
                            "inner join Assembly With(NoLock) on " +
                                "Assembly.AssmID = Assembly_History.AssmID " +
                            "where  " +
                                "Assembly.LineItemID = (select TOP 1 lineitemid from workorders With(NoLock) where workorders.workorderid = '" + WorkOrderID.ToString() + "') ";
            if (AssemblyID != Guid.Empty)
            {
                sqlQuery += " AND Assembly.AssmID = '" + AssemblyID.ToString() + "' ";
            }
            sqlQuery += " )";
            return sqlQuery;
        }

        //this function is used to get lineiteam for a WO
        private string GetLineItemID(string WorkOrderID)
        {
            // Returns the line item ID as a string. When nothing is found, the string is
            // Guid.Empty in text form.
            if (oConfig.UseFENMEROSchema)
                return Convert.ToString(GetLineItemID(System.Convert.ToInt32(WorkOrderID)));
            else
                return Convert.ToString(GetLineItemID(new Guid(WorkOrderID)));

        }
        /// <summary>
        /// Reads the first column of the first row from GetLineItemIDForWorkOrder. On error the
        /// dialog is shown and Guid.Empty is returned.
        /// </summary>
        private Guid GetLineItemID(int WorkOrderID)
        {
            Guid LIID = Guid.Empty;

            SqlConnection oSqlConnection = null;
            SqlCommand oSqlCmd = null;
            SqlDataReader oSqlReader = null;

            try
            {
                oSqlConnection = GetFENMEROConn();
                oSqlCmd = new SqlCommand("GetLineItemIDForWorkOrder", oSqlConnection);
                oSqlCmd.CommandType = CommandType.StoredProcedure;
                CreateParams(ref oSqlCmd, "@WorkOrderID", SqlDbType.Int, WorkOrderID);
                SetCommandTimeOut(ref oSqlCmd);

                oSqlReader = oSqlCmd.ExecuteReader();

                if (oSqlReader.Read())
                {
                    LIID = (Guid)oSqlReader.GetGuid(0);
                }
            }
            catch (Exception ex)
            {
                ErrorHandler oErrHandler = new ErrorHandler(ex);
                oErrHandler.ShowDialog();
                oErrHandler.Dispose();
                oErrHandler = null;
            }
            finally
            {
                if (oSqlReader != null)
                {
                    oSqlReader.Close();
                    oSqlReader.Dispose();
                }
                if (oSqlConnection != null)
                {
                    oSqlConnection.Close();
                    oSqlConnection.Dispose();
                }
            }
            return LIID;
        }

        /// <summary>
        /// Guid-keyed lookup in the workorders table. Guid.Empty is returned when no row matches.
        /// </summary>
        private Guid GetLineItemID(Guid WorkOrderID)
        {
            Guid LIID = Guid.Empty;
            SqlConnection oSqlConnection = new SqlConnection(this.sSchedulerConnection);
            oSqlConnection.Open();
            SqlCommand oSqlCommand = new SqlCommand("select lineitemid from workorders With(NoLock) where workorderid = '" + WorkOrderID.ToString() + "'", oSqlConnection);
            oSqlCommand.CommandTimeout = oConfig.CommandTimeOut;
            SqlDataReader oSqlReader = oSqlCommand.ExecuteReader();
            if (oSqlReader.Read())
            {
                LIID = (Guid)oSqlReader.GetGuid(0);
            }
            oSqlReader.Close();
            oSqlConnection.Close();
            return LIID;
        }			
        //this function is used in all functions which get history from some history table.
        private HistoryEntry CreateHistoryEntry(SqlDataReader r, HistorySources source)
        {
            HistoryEntry oHE = new HistoryEntry();
            oHE.Source = source;
            oHE.DateEntered = (DateTime)r["DateEntered"];
            if (r["Title"] != System.DBNull.Value)
                oHE.Title = Convert.ToString(r["Title"]);
            if (r["Message"] != System.DBNull.Value)
                oHE.Message = Convert.ToString(r["Message"]);			
            if (r["UserID"] != System.DBNull.Value)
                oHE.UserID = (Guid)r["UserID"];
            if (r["MachineID"] != System.DBNull.Value)
                oHE.MachineID = (Guid)r["MachineID"];
            if (r["UserName"] != System.DBNull.Value)
                oHE.UserName = Convert.ToString(r["UserName"]);
            try
            {
                // A NULL machine name, produced by the outer join finding no machine, becomes "NOT
                // FOUND".
                if (r["MachineName"] != System.DBNull.Value)
                    oHE.MachineName = Convert.ToString(r["MachineName"]);
                else
                    oHE.MachineName = "NOT FOUND";
            }
            catch
            {
            }
            return oHE;
        }

		//this function is used to get history of a line.
		public HistoryEntryList GetHistoryForLineItem(string LineItemID)
		{
      
            // Line items are Guid-keyed on both schemas, so only the choice of overload depends on
            // the flag.
            if (oConfig.UseFENMEROSchema)
                return GetHistoryForLineItemV2(new Guid(LineItemID));
            else
                return GetHistoryForLineItem(new Guid(LineItemID));
        }
            /// <summary>
            /// Runs one history query per work order of the line item, each on its own connection.
            /// Each work order's entries are sorted on their own and then appended; the combined
            /// list is not sorted again.
            /// </summary>
            private HistoryEntryList GetHistoryForLineItemV2(Guid LineItemID)
        {
            HistoryEntryList alHistory = new HistoryEntryList();

            //first get all WO of this line.
            NameIntList alWOList = GetAllWorkOrdersV2(LineItemID);
            foreach (NameInt nv in alWOList)
            {
                alHistory.AddRange(GetHistoryForWorkOrder(nv.ID));
            }
            return alHistory;
        }
		/// <summary>
		/// Guid-keyed version with the same per-work-order sorting and appending.
		/// </summary>
		private HistoryEntryList GetHistoryForLineItem(Guid LineItemID)
		{
			HistoryEntryList alHistory = new HistoryEntryList();

			//first get all WO of this line.
			NameGUIDList alWOList = GetAllWorkOrders (LineItemID);
			foreach (NameGUID nv in alWOList)
			{
				alHistory.AddRange(GetHistoryForWorkOrder(nv.ID));
			}
			return alHistory;
		}

		/// <summary>
		/// LineItemID is always parsed as a Guid; AssemblyID is parsed for the active schema.
		/// </summary>
		public HistoryEntryList GetHistoryForLineItem(string LineItemID, string AssemblyID)
		{
			if (oConfig.UseFENMEROSchema)
				return GetHistoryForLineItem(new Guid(LineItemID), System.Convert.ToInt32(AssemblyID));
			else
				return GetHistoryForLineItem (new Guid(LineItemID), new Guid(AssemblyID));
		}
        /// <summary>
        /// Gathers the work-order history of every work order on the line item, restricted to one
        /// assembly when AssemblyID is nonzero.
        /// </summary>
        private HistoryEntryList GetHistoryForLineItem(Guid LineItemID, int AssemblyID)
        {
            HistoryEntryList alHistory = new HistoryEntryList();
            NameIntList alWOList =GetAllWorkOrdersV2(LineItemID);
            foreach (NameInt nv in alWOList)
            {
                alHistory.AddRange(GetHistoryForWorkOrder(nv.ID, AssemblyID));
            }
            return alHistory;
        }

        /// <summary>
        /// Guid-keyed counterpart that calls the Guid history overload for each work order.
        /// </summary>
        private HistoryEntryList GetHistoryForLineItem(Guid LineItemID, Guid AssemblyID)
        {
            HistoryEntryList alHistory = new HistoryEntryList();
            NameGUIDList alWOList = GetAllWorkOrders(LineItemID);
            foreach (NameGUID nv in alWOList)
            {
                alHistory.AddRange(GetHistoryForWorkOrder(nv.ID, AssemblyID));
            }
            return alHistory;
        }

        /// <summary>
        /// Passes "0" or the text of Guid.Empty as AssemblyID; both overloads then add no assembly
        /// filter.
        /// </summary>
        public PurchasePartViewList GetPurchasePartsForWorkOrder(string WorkOrderID)
        {
            if (oConfig.UseFENMEROSchema)
                return GetPurchasePartsForWorkOrder(WorkOrderID, "0");
            else
                return GetPurchasePartsForWorkOrder(WorkOrderID, Guid.Empty.ToString());
        }

        /// <summary>
        /// Runs the purchased-parts query for special-order part sequences, appending WhereClause
        /// after "WHERE PartSequence.SpecialOrder = 1 ", so the clause must start with AND or be
        /// empty. Each row becomes a PurchasePartView, and NULL columns keep their defaults. On the
        /// int-keyed schema the clause is handed to GetPurchasePartsWhereClauseV2 instead.
        /// </summary>
        public PurchasePartViewList GetPurchasePartsWhereClause(string WhereClause)
        {                    
            PurchasePartViewList oList = new PurchasePartViewList();

            SqlDataReader oSqlReader = null;
            try
            {
                // The FENMERO query is returned before the try block, so this method's error handling
                // doesn't cover it.
                if (oConfig.UseFENMEROSchema)
                    return GetPurchasePartsWhereClauseV2(WhereClause);

                StringBuilder cmdText = new StringBuilder();
                cmdText.Append("SELECT PO.PurchaseOrderNumber,PPG.Description,PPG.Cost,PP.Status,PPG.Comment,PP.ActualReceivedDate,");
                cmdText.Append("PP.ExpectedReceiveDate,P.Code,PartSequence.SequenceNumber,PP.LastReceivedDate,PO.PurchaseDate,");
                // Name is the name of the assembly whose instance holds the part sequence, read
                // through a correlated subquery.
                cmdText.Append("Name = (SELECT Assm.Name FROM dbo.Assembly Assm WITH(NOLOCK) ");
                cmdText.Append("INNER JOIN dbo.AssemblySequence ASeq WITH(NOLOCK) ON ASeq.AssemblyID = Assm.AssmID ");
                cmdText.Append("WHERE ASeq.AssemblySequenceID = PartSequence.AssemblySequenceID) ");
                cmdText.Append("FROM dbo.PartSequence PartSequence WITH(NOLOCK) ");
                // Purchase rows are left-joined, so a special-order part sequence that has not
                // been purchased still appears, with NULL order columns.
                cmdText.Append("LEFT OUTER JOIN dbo.PurchasedParts PP WITH(NOLOCK) ON PP.PartSequenceID = PartSequence.PartSequenceID ");
                cmdText.Append("LEFT OUTER JOIN dbo.PurchasedPartsGroups PPG WITH(NOLOCK) ON PPG.PurchasedPartsGroupsID = PP.PurchasedPartsGroupsID ");
                cmdText.Append("INNER JOIN dbo.Part P WITH(NOLOCK) ON P.PartID = PartSequence.PartID ");
                cmdText.Append("LEFT OUTER JOIN dbo.PurchaseOrder PO WITH(NOLOCK) ON PO.PurchaseOrderID = PPG.PurchaseOrderID ");
                cmdText.Append("WHERE PartSequence.SpecialOrder = 1 ");
                cmdText.Append(WhereClause);
                
                oSqlReader = ExecuteDataReader(sSchedulerConnection, cmdText.ToString());

                while (oSqlReader.Read())
                {
                    PurchasePartView item = new PurchasePartView();

                    if (oSqlReader["PurchaseOrderNumber"] != System.DBNull.Value)
                        item.PONum = Convert.ToString(oSqlReader["PurchaseOrderNumber"]);
                    // Convert.ToString gives "" when Name is NULL.
                    item.Assembly = Convert.ToString(oSqlReader["Name"]);
                    if (oSqlReader["Status"] != System.DBNull.Value)
                        item.Status = Convert.ToInt32(oSqlReader["Status"]);
                    if (oSqlReader["Comment"] != System.DBNull.Value)
                        item.Comment = Convert.ToString(oSqlReader["Comment"]);
                    if (oSqlReader["Cost"] != System.DBNull.Value)
                        item.Cost = Convert.ToDouble(oSqlReader["Cost"]);
                    if (oSqlReader["Description"] != System.DBNull.Value)
                        item.Description = Convert.ToString(oSqlReader["Description"]);
                    if (oSqlReader["ExpectedReceiveDate"] != System.DBNull.Value)
                        item.ExpectedDate = (DateTime)oSqlReader["ExpectedReceiveDate"];
                    // The lowercase "code" still finds the Code column, because the reader's name
                    // lookup falls back to a case-insensitive match.
                    if (oSqlReader["Code"] != System.DBNull.Value)
                        item.PartNumber = Convert.ToString(oSqlReader["code"]);
                    if (oSqlReader["SequenceNumber"] != System.DBNull.Value)
                        item.PartSequence = Convert.ToInt32(oSqlReader["SequenceNumber"]);
                    if (oSqlReader["PurchaseDate"] != System.DBNull.Value)
                        item.PurchaseDate = (DateTime)oSqlReader["PurchaseDate"];
                    if (oSqlReader["ActualReceivedDate"] != System.DBNull.Value)
                        item.ActualReceivedDate = (DateTime)oSqlReader["ActualReceivedDate"];
                    if (oSqlReader["LastReceivedDate"] != System.DBNull.Value)
                        item.LastReceivedDate = (DateTime)oSqlReader["LastReceivedDate"];

                    oList.Add(item);
                }
            }
            catch (Exception ex)
            {
                ErrorHandler oErrHandler = new ErrorHandler(ex);
                oErrHandler.ShowDialog();
                oErrHandler.Dispose();
                oErrHandler = null;
            }
            finally
            {
                // CloseDataReader closes the reader, and the CloseConnection behavior set in
                // ExecuteDataReader closes the connection along with it.
                CloseDataReader(ref oSqlReader);
            }

            return oList;
        }

        /// <summary>
        /// Int-keyed version of the same query on plural table names. WhereClause follows the same
        /// rules and must use the int-keyed column names, as the int overloads of
        /// GetPurchasePartsForWorkOrder and GetPurchasePartsForLineItem do.
        /// </summary>
        public PurchasePartViewList GetPurchasePartsWhereClauseV2(string WhereClause)
        {
            PurchasePartViewList oList = new PurchasePartViewList();
            SqlConnection oSqlConnection = null;
            SqlCommand oSqlCmd = null;
            SqlDataReader oSqlReader = null;

            StringBuilder cmdText = new StringBuilder();

            try
            {
                oSqlConnection = GetFENMEROConn();

                cmdText.Append("SELECT PO.PurchaseOrderNumber,PPG.Description,PPG.Cost,PP.Status,PPG.Comment,PP.ActualReceivedDate,");
                cmdText.Append("PP.ExpectedReceiveDate,P.Code,PartSequence.SequenceNumber,PP.LastReceivedDate,PO.PurchaseDate,");
                cmdText.Append("Name = (SELECT Assm.Name FROM dbo.Assemblies Assm WITH(NOLOCK) ");
                cmdText.Append("INNER JOIN dbo.AssemblyInstances AInstances WITH(NOLOCK) ON AInstances.AssemblyID = Assm.AssemblyID ");
                cmdText.Append("WHERE AInstances.AssemblyInstanceID = PartSequence.AssemblyInstanceID) ");
                cmdText.Append("FROM dbo.PartSequences PartSequence WITH(NOLOCK) ");
                cmdText.Append("LEFT OUTER JOIN dbo.PurchasedParts PP WITH(NOLOCK) ON PP.PartSequenceID = PartSequence.PartSequenceID ");
                cmdText.Append("LEFT OUTER JOIN dbo.PurchasedPartsGroups PPG WITH(NOLOCK) ON PPG.PurchasedPartsGroupsID = PP.PurchasedPartsGroupsID ");
                cmdText.Append("INNER JOIN dbo.Parts P WITH(NOLOCK) ON P.PartID = PartSequence.PartID ");
                cmdText.Append("LEFT OUTER JOIN dbo.PurchaseOrders PO WITH(NOLOCK) ON PO.PurchaseOrderID = PPG.PurchaseOrderID ");
                // The FENMERO filter tests SpecialOrder on the part, while the older schema tests it
                // on the part sequence.
                cmdText.Append("WHERE P.SpecialOrder = 1 ");
                cmdText.Append(WhereClause);

                // The statement text runs as plain text on the int-keyed connection, with the
                // configured timeout.
                oSqlCmd = new SqlCommand(cmdText.ToString(), oSqlConnection);
                oSqlCmd.CommandType = CommandType.Text;
                SetCommandTimeOut(ref oSqlCmd);

                oSqlReader = oSqlCmd.ExecuteReader();

                while (oSqlReader.Read())
                {
                    PurchasePartView item = new PurchasePartView();

                    if (oSqlReader["PurchaseOrderNumber"] != System.DBNull.Value)
                        item.PONum = Convert.ToString(oSqlReader["PurchaseOrderNumber"]);
                    item.Assembly = Convert.ToString(oSqlReader["Name"]);
                    if (oSqlReader["Status"] != System.DBNull.Value)
                        item.Status = Convert.ToInt32(oSqlReader["Status"]);
                    if (oSqlReader["Comment"] != System.DBNull.Value)
                        item.Comment = Convert.ToString(oSqlReader["Comment"]);
                    if (oSqlReader["Cost"] != System.DBNull.Value)
                        item.Cost = Convert.ToDouble(oSqlReader["Cost"]);
                    if (oSqlReader["Description"] != System.DBNull.Value)
                        item.Description = Convert.ToString(oSqlReader["Description"]);
                    if (oSqlReader["ExpectedReceiveDate"] != System.DBNull.Value)
                        item.ExpectedDate = (DateTime)oSqlReader["ExpectedReceiveDate"];
                    if (oSqlReader["Code"] != System.DBNull.Value)
                        item.PartNumber = Convert.ToString(oSqlReader["code"]);
                    if (oSqlReader["SequenceNumber"] != System.DBNull.Value)
                        item.PartSequence = Convert.ToInt32(oSqlReader["SequenceNumber"]);
                    if (oSqlReader["PurchaseDate"] != System.DBNull.Value)
                        item.PurchaseDate = (DateTime)oSqlReader["PurchaseDate"];
                    if (oSqlReader["ActualReceivedDate"] != System.DBNull.Value)
                        item.ActualReceivedDate = (DateTime)oSqlReader["ActualReceivedDate"];
                    if (oSqlReader["LastReceivedDate"] != System.DBNull.Value)
                        item.LastReceivedDate = (DateTime)oSqlReader["LastReceivedDate"];

                    oList.Add(item);
                }
            }
            catch (Exception ex)
            {
                ErrorHandler oErrHandler = new ErrorHandler(ex);
                oErrHandler.ShowDialog();
                oErrHandler.Dispose();
                oErrHandler = null;
            }
            finally
            {
                if (oSqlReader != null)
                {
                    oSqlReader.Close();
                    oSqlReader.Dispose();
                }
                if (oSqlConnection != null)
                {
                    oSqlConnection.Close();
                    oSqlConnection.Dispose();
                }
            }

            return oList;
        }

        /// <summary>
        /// Converts the three IDs for the active schema and copies the old instance's StartDate on
        /// one master schedule to the new instance.
        /// </summary>
        public void UpdateAssemblyToMasterScheduleStartDate(string OldAssemblySequenceID, string NewAssemblySequenceID, string MasterScheduleID, SqlConnection conn, SqlTransaction trans)
        {
            if (oConfig.UseFENMEROSchema)
                UpdateAssemblyToMasterScheduleStartDate(System.Convert.ToInt32(OldAssemblySequenceID), System.Convert.ToInt32(NewAssemblySequenceID), System.Convert.ToInt32(MasterScheduleID), conn, trans);
            else
                UpdateAssemblyToMasterScheduleStartDate(new Guid(OldAssemblySequenceID), new Guid(NewAssemblySequenceID), new Guid(MasterScheduleID), conn, trans);
        }
        /// <summary>
        /// Leaves the copy to the UpdateNewAssemblyToMasterScheduleStartDate procedure, inside the
        /// caller's transaction.
        /// </summary>
        private void UpdateAssemblyToMasterScheduleStartDate(int OldAssemblySequenceID, int NewAssemblySequenceID, int MasterScheduleID, SqlConnection conn, SqlTransaction trans)
        {
            SqlCommand oSP_SqlCmd = null;
            oSP_SqlCmd = new SqlCommand("UpdateNewAssemblyToMasterScheduleStartDate", conn, trans);
            oSP_SqlCmd.CommandType = CommandType.StoredProcedure;
            CreateParams(ref oSP_SqlCmd, "@NewAssemblyInstanceID", SqlDbType.Int, NewAssemblySequenceID);
            CreateParams(ref oSP_SqlCmd, "@OldAssemblyInstanceID", SqlDbType.Int, OldAssemblySequenceID);
            CreateParams(ref oSP_SqlCmd, "@MasterScheduleID", SqlDbType.Int, MasterScheduleID);
            SetCommandTimeOut(ref oSP_SqlCmd);

            oSP_SqlCmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Sets the new instance's StartDate on this master schedule to the old instance's
        /// StartDate on the same schedule. If the old link is missing, the subquery gives NULL and
        /// the new StartDate becomes NULL. If the subquery matches more than one row, the statement
        /// fails.
        /// </summary>
        private void UpdateAssemblyToMasterScheduleStartDate(Guid OldAssemblySequenceID, Guid NewAssemblySequenceID, Guid MasterScheduleID, SqlConnection conn, SqlTransaction trans)
        {

            string CommandText = "";
            CommandText = "Update AssemblyToMasterSchedule set StartDate =(SELECT AssemblyToMasterSchedule.StartDate  FROM AssemblyToMasterSchedule With(NoLock)  WHERE AssemblyToMasterSchedule.MasterScheduleid='" + MasterScheduleID.ToString() + "'  And AssemblyToMasterSchedule.AssemblySequenceId='" + OldAssemblySequenceID.ToString() + "')  WHERE AssemblyToMasterSchedule.MasterScheduleid='" + MasterScheduleID.ToString() + "'  And AssemblyToMasterSchedule.AssemblySequenceId='" + NewAssemblySequenceID.ToString() + "' ";
            SqlCommand cmd = new SqlCommand(CommandText, conn, trans);
            cmd.CommandTimeout = oConfig.CommandTimeOut;
            cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Converts the IDs for the active schema; 0 or the text of Guid.Empty as AssemblyID means
        /// every assembly of the work order.
        /// </summary>
        public PurchasePartViewList GetPurchasePartsForWorkOrder(string WorkOrderID, string AssemblyID)
        {
            if (oConfig.UseFENMEROSchema)
                return GetPurchasePartsForWorkOrder(System.Convert.ToInt32(WorkOrderID), System.Convert.ToInt32(AssemblyID));
            else
                return GetPurchasePartsForWorkOrder(new Guid(WorkOrderID), new Guid(AssemblyID));
        }
        /// <summary>
        /// Builds an AND ... IN filter over the work order's instances, optionally limited to one
        /// assembly, and hands it to GetPurchasePartsWhereClause. Example: work order 7 and
        /// assembly 3 give " AND PartSequence.AssemblyInstanceID IN ( SELECT AI.AssemblyInstanceID
        /// ... WHERE WorkOrders.WorkOrderID = 7 AND AI.AssemblyID = 3  )".
        /// </summary>
        private PurchasePartViewList GetPurchasePartsForWorkOrder(int WorkOrderID, int AssemblyID)
        {
            string sqlQuery = " AND PartSequence.AssemblyInstanceID IN (" +
                " SELECT     AI.AssemblyInstanceID " +
                " FROM         AssemblyInstances AI With(NoLock) INNER JOIN " +
                "                       WorkOrders With(NoLock) ON AI.WorkOrderID = WorkOrders.WorkOrderID " +
                " WHERE     WorkOrders.WorkOrderID = " + WorkOrderID.ToString();
            if (AssemblyID != 0)
            {
                sqlQuery += " AND AI.AssemblyID = " + AssemblyID.ToString();
            }
            sqlQuery += "  )";
            return this.GetPurchasePartsWhereClause(sqlQuery);
        }

        /// <summary>
        /// Guid-keyed filter over AssemblySequence, with the GUIDs quoted.
        /// </summary>
        private PurchasePartViewList GetPurchasePartsForWorkOrder(Guid WorkOrderID, Guid AssemblyID)
        {
            string sqlQuery = " AND PartSequence.AssemblySequenceID IN (" +
                            " SELECT     AssemblySequence.AssemblySequenceID " +
                            " FROM         AssemblySequence With(NoLock) INNER JOIN " +
                            "                       WorkOrders With(NoLock) ON AssemblySequence.WorkOrderID = WorkOrders.WorkOrderID " +
                            " WHERE     WorkOrders.WorkOrderID = '" + WorkOrderID.ToString() + "' ";
            if (AssemblyID != Guid.Empty)
            {
                sqlQuery += " AND AssemblySequence.AssemblyID = '" + AssemblyID.ToString() + "' ";
            }
            sqlQuery += "  )";
            return this.GetPurchasePartsWhereClause(sqlQuery);
        }

        /// <summary>
        /// LineItemID is always a Guid; AssemblyID is parsed for the active schema.
        /// </summary>
        public PurchasePartViewList GetPurchasePartsForLineItem(string LineItemID, string AssemblyID)
        {           
            if (oConfig.UseFENMEROSchema)
                return GetPurchasePartsForLineItem(new Guid(LineItemID), System.Convert.ToInt32(AssemblyID));
            else
                return GetPurchasePartsForLineItem(new Guid(LineItemID), new Guid(AssemblyID));
        }
        /// <summary>
        /// Filter over every instance of every work order on the line item, optionally limited to
        /// one assembly.
        /// </summary>
        private PurchasePartViewList GetPurchasePartsForLineItem(Guid LineItemID, int AssemblyID)
        {
            string sqlQuery = " AND PartSequence.AssemblyInstanceID IN (" +
                " SELECT     AI.AssemblyInstanceID " +
                " FROM         AssemblyInstances AI With(NoLock) INNER JOIN " +
                "                       WorkOrders With(NoLock) ON AI.WorkOrderID = WorkOrders.WorkOrderID " +
                " WHERE     WorkOrders.LineItemID = '" + LineItemID.ToString() + "' ";
            if (AssemblyID != 0)
            {
                sqlQuery += " AND AI.AssemblyID = " + AssemblyID.ToString();
            }
            sqlQuery += "  )";
            return this.GetPurchasePartsWhereClause(sqlQuery);
        }

        /// <summary>
        /// Guid-keyed line-item filter, with the GUIDs quoted.
        /// </summary>
        private PurchasePartViewList GetPurchasePartsForLineItem(Guid LineItemID, Guid AssemblyID)
        {
            string sqlQuery = " AND PartSequence.AssemblySequenceID IN (" +
                " SELECT     AssemblySequence.AssemblySequenceID " +
                " FROM         AssemblySequence With(NoLock) INNER JOIN " +
                "                       WorkOrders With(NoLock) ON AssemblySequence.WorkOrderID = WorkOrders.WorkOrderID " +
                " WHERE     WorkOrders.LineItemID = '" + LineItemID.ToString() + "' ";
            if (AssemblyID != Guid.Empty)
            {
                sqlQuery += " AND AssemblySequence.AssemblyID = '" + AssemblyID.ToString() + "' ";
            }
            sqlQuery += "  )";
            return this.GetPurchasePartsWhereClause(sqlQuery);
        }

        /// <summary>
        /// Passes "0" or the text of Guid.Empty as AssemblyID, so no assembly filter is added.
        /// </summary>
        public PurchasePartViewList GetPurchasePartsForLineItem(string LineItemID)
        {
            if (oConfig.UseFENMEROSchema)
                return GetPurchasePartsForLineItem(LineItemID, "0");
            else
                return GetPurchasePartsForLineItem(LineItemID, Guid.Empty.ToString());
        }

		/// <summary>
		/// Returns every employee, ordered by the concatenated first and last name, after one blank
		/// Employee at the front. The list therefore has one more entry than there are rows.
		/// </summary>
		public EmployeeList GetAllEmployees()
		{
            if (oConfig.UseFENMEROSchema)
                return GetAllEmployeesV2();
            
            EmployeeList EmpList = new EmployeeList();
			string CmdText = " SELECT * FROM Employees With(NoLock) ORDER BY FirstName + LastName";
			SqlDataReader oSqlReader = this.ExecuteDataReader(this.sSchedulerConnection, CmdText);
			Employee Emp = new Employee();
			EmpList.Add (Emp);
			while (oSqlReader.Read())
			{
				Emp = new Employee();
				// Guid keys: the scheduler's Employee holds int keys (FENMERO's), so these keep none.
				Emp.FirstName = Convert.ToString(oSqlReader["FirstName"]);
				Emp.LastName = Convert.ToString(oSqlReader["LastName"]);
				Emp.Badge = Convert.ToString(oSqlReader["Badge"]);
				EmpList.Add (Emp);
			}
			this.CloseDataReader (ref oSqlReader);
			return EmpList;
		}

        /// <summary>
        /// Int-keyed version. After an error the dialog is shown, and the list still holds at least
        /// the blank entry.
        /// </summary>
        public EmployeeList GetAllEmployeesV2()
        {
            EmployeeList EmpList = new EmployeeList();

            SqlConnection oSqlConnection = null;
            SqlCommand oSqlCmd = null;
            SqlDataReader oSqlReader = null;

            try
            {
                oSqlConnection = GetFENMEROConn();

                oSqlCmd = new SqlCommand("GetAllEmployees", oSqlConnection);
                oSqlCmd.CommandType = CommandType.StoredProcedure;
                SetCommandTimeOut(ref oSqlCmd);

                oSqlReader = oSqlCmd.ExecuteReader();
                Employee Emp = new Employee();
                // On FENMERO, the blank "none" entry has ID "0", matching the int keys of that schema.
                Emp.EmployeeID = 0;
                EmpList.Add(Emp);
                while (oSqlReader.Read())
                {
                    Emp = new Employee();
                    Emp.EmployeeID = Convert.ToInt32(oSqlReader["EmployeeID"]);
                    Emp.FirstName = Convert.ToString(oSqlReader["FirstName"]);
                    Emp.LastName = Convert.ToString(oSqlReader["LastName"]);
                    Emp.Badge = Convert.ToString(oSqlReader["Badge"]);
                    EmpList.Add(Emp);
                }
            }
            catch (Exception ex)
            {
                ErrorHandler oErrHandler = new ErrorHandler(ex);
                oErrHandler.ShowDialog();
                oErrHandler.Dispose();
                oErrHandler = null;
            }
            finally
            {
                if (oSqlReader != null)
                {
                    oSqlReader.Close();
                    oSqlReader.Dispose();
                }
                if (oSqlConnection != null)
                {
                    oSqlConnection.Close();
                    oSqlConnection.Dispose();
                }
            }
            return EmpList;
        }

        #region Database helper methods 
        /// <summary>
        /// CommandTimeout is in seconds, so the fallback of 600 is ten minutes.
        /// </summary>
        protected void SetCommandTimeOut(ref SqlCommand oSqlCommand)
        {
            //this is to support test script ,so if it is not null, set this
            if (oConfig != null)
                oSqlCommand.CommandTimeout = oConfig.CommandTimeOut;
            else
                oSqlCommand.CommandTimeout = 600;
        }

        /// <summary>
        /// Returns an open connection that the caller owns and must close; the callers here close
        /// it in a finally block or at the end of their transaction flow.
        /// </summary>
        protected SqlConnection GetFENMEROConn()
        {
            SqlConnection oConn = new SqlConnection();
            oConn.ConnectionString = oConfig.FENMEROConnectionString;
            oConn.Open();

            return oConn;
        }
		/// <summary>
		/// Exposes the configuration given to the constructor.
		/// </summary>
		public SchedulerConfiguration SchedulerConfiguration
		{
			get { return this.oConfig;}
		}

		/// <summary>
		/// Disposes the command and clears the caller's variable through ref, so a second call does
		/// nothing.
		/// </summary>
		private void CloseCommand(ref SqlCommand oSqlCommand)
		{
			if (oSqlCommand != null)
			{
				oSqlCommand.Dispose();
				oSqlCommand = null;
			}
		}
		
		/// <summary>
		/// Disposing a transaction that was neither committed nor rolled back leaves the outcome to
		/// the provider; the callers here commit or roll back first.
		/// </summary>
		private void CloseTransaction(ref SqlTransaction oSqlTransaction)
		{
			if (oSqlTransaction != null)
			{
				oSqlTransaction.Dispose();
				oSqlTransaction = null;
			}
		}
		
		/// <summary>
		/// A null transaction means there is nothing to commit.
		/// </summary>
		private void TransactionCommit(ref SqlTransaction oSqlTransaction)
		{
			if (oSqlTransaction != null)
				oSqlTransaction.Commit();
		}

		/// <summary>
		/// Errors from Rollback are swallowed, so a rollback on a broken connection does not hide
		/// the exception that led to it.
		/// </summary>
		private void TransactionRollback(ref SqlTransaction oSqlTransaction)
		{
			try
			{
				if (oSqlTransaction != null)
					oSqlTransaction.Rollback();
			}
			catch{}
		}

		/// <summary>
		/// The connection must already be open, or BeginTransaction throws.
		/// </summary>
		private void BeginTransaction(SqlConnection oSqlConnection, ref SqlTransaction oSqlTransaction)
		{
            oSqlTransaction = oSqlConnection.BeginTransaction();
		}

		/// <summary>
		/// The command gets the configured timeout, the connection and, when one is given, the
		/// transaction. SQL Server requires a command on a connection with an open transaction to
		/// be enlisted in that transaction.
		/// </summary>
		private void CreateCommand(ref SqlCommand oSqlCommand, SqlConnection oSqlConnection, SqlTransaction oSqlTransaction)
		{
			oSqlCommand = new SqlCommand();
            SetCommandTimeOut(ref oSqlCommand);
            oSqlCommand.Connection = oSqlConnection;
			if (oSqlTransaction != null)
				oSqlCommand.Transaction = oSqlTransaction;
		}

		private void CloseDataAdapter(ref SqlDataAdapter oSqlDataAdapter)
		{
			if (oSqlDataAdapter != null)
			{
				oSqlDataAdapter.Dispose();
				oSqlDataAdapter = null;
			}
		}

		private void CloseCommandBuilder(ref SqlCommandBuilder oSqlCommandBuilder)
		{
			if (oSqlCommandBuilder != null)
			{
				oSqlCommandBuilder.Dispose();
				oSqlCommandBuilder = null;
			}
		}

		/// <summary>
		/// A reader opened with CommandBehavior.CloseConnection also closes its connection when it
		/// is closed here.
		/// </summary>
		private void CloseDataReader(ref SqlDataReader oSqlDataReader)
		{
			if (oSqlDataReader != null) 
			{
				oSqlDataReader.Close();
				oSqlDataReader = null;
			}
		}

		/// <summary>
		/// Disposes the table and clears the caller's variable; a null table is ignored.
		/// </summary>
		private void CloseDataTable(ref DataTable oDataTable)
		{
			if (oDataTable != null)
			{
				oDataTable.Dispose();
				oDataTable = null;
			}
		}

		private void CloseDataSet(ref DataSet oDataSet)
		{
			if (oDataSet != null)
			{
				oDataSet.Dispose();
				oDataSet = null;
			}
		}

		/// <summary>
		/// Close is skipped for the Closed and Broken states. Dispose always runs, and the caller's
		/// variable is cleared.
		/// </summary>
		private void CloseConnection(ref SqlConnection oSqlConnection)
		{
			if (oSqlConnection != null)
			{
				if (oSqlConnection.State != ConnectionState.Closed && oSqlConnection.State != ConnectionState.Broken)
				{
					oSqlConnection.Close();
				}
				oSqlConnection.Dispose();
				oSqlConnection = null;
			}
		}

		/// <summary>
		/// Creates and opens a new connection. Open throws on failure, and the callers here do not
		/// catch that.
		/// </summary>
		private void OpenConnection(ref SqlConnection oSqlConnection, string ConnString)
		{
			oSqlConnection = new SqlConnection(ConnString);
			oSqlConnection.Open();
		}

		private Object ExecuteRecord(string ConnString, string CmdText, bool DataTable)
		{
			return this.ExecuteRecord (ConnString, CmdText, DataTable, string.Empty);
		}

		/// <summary>
		/// Opens a connection for the given string, runs the query and closes the connection. A
		/// null string returns null without touching the database.
		/// </summary>
		private Object ExecuteRecord(string ConnString, string CmdText, bool DataTable, string TableName)
		{
			Object oResult = null;
			if (ConnString != null)
			{
				SqlConnection oSqlConnection = null;
				this.OpenConnection(ref oSqlConnection,ConnString);
				oResult = this.ExecuteRecord(oSqlConnection, CmdText, DataTable, TableName);
				this.CloseConnection(ref oSqlConnection);
			}
			return oResult;
		}

		/// <summary>
		/// Shortcut that asks for a DataTable result and casts the returned object to it.
		/// </summary>
		private DataTable ExecuteRecord(string ConnString, string CmdText)
		{
			return (DataTable)ExecuteRecord(ConnString, CmdText, true);
		}

		/// <summary>
		/// Opens a connection and returns a reader that closes the connection when the reader is
		/// closed, so the caller must close the reader. Any exception during execution is swallowed
		/// and null is returned.
		/// </summary>
		private SqlDataReader ExecuteDataReader(string ConnString, string CmdText)
		{
			SqlConnection oSqlConnection = null;
			SqlCommand oSqlCommand = null;
			SqlDataReader oDataReader = null;

			try
			{
				this.OpenConnection(ref oSqlConnection,ConnString);
				if (oSqlConnection != null)
				{
					oSqlCommand = new SqlCommand(CmdText, oSqlConnection);
                    SetCommandTimeOut(ref oSqlCommand);
					oSqlCommand.CommandType = CommandType.Text;
					oDataReader = oSqlCommand.ExecuteReader(CommandBehavior.CloseConnection);
				}
			}
			catch{}
			finally
			{
				if (oSqlCommand != null)
				{
					oSqlCommand.Dispose();
					oSqlCommand = null;
				}
			}
			return oDataReader;
		}

		/// <summary>
		/// Runs CmdText on the given connection, or on the scheduler connection when the connection
		/// is null, and returns a DataTable.
		/// </summary>
		private DataTable ExecuteRecord(SqlConnection oSqlConnection, string CmdText)
		{
			return (DataTable)ExecuteRecord(oSqlConnection, CmdText, true, string.Empty);
		}
		/// <summary>
		/// A null connection means the Calnovio connection is used, and it is opened and closed
		/// here. A caller's connection is left open.
		/// </summary>
		private Object ExecuteRecord(SqlConnection oSqlConnection, string CmdText, bool DataTable, string TableName)
		{
			SqlConnection oTempConnection = null;
			SqlCommand oSqlCommand = null;
			SqlDataAdapter oSqlAdapter = null;
			DataTable oResultTable = null;
			DataSet oResultSet = null;
			try
			{
				if (oSqlConnection == null) 
				{
					OpenConnection(ref oTempConnection,this.oDataAccess.CalnovioConnectionString);
				}
				else
				{
					oTempConnection = oSqlConnection;
				}
			
				if (oTempConnection != null)
				{
					oSqlCommand = new SqlCommand(CmdText, oTempConnection);
					SetCommandTimeOut (ref oSqlCommand);
					oSqlCommand.CommandType = CommandType.Text;
					oSqlAdapter = new SqlDataAdapter (oSqlCommand);
					// true fills and returns a DataTable; false fills a DataSet with one table
					// named TableName and returns the DataSet. Errors are swallowed, so the result
					// may be empty, partly filled or null.
					if (DataTable)
					{
						oResultTable = new DataTable();
						oSqlAdapter.Fill(oResultTable);
					}
					else
					{
						oResultSet = new DataSet();
						string TableNameFinal = string.Empty;
						if (TableName.Length > 0) TableNameFinal = TableName;
						oSqlAdapter.Fill(oResultSet, TableNameFinal);
					}
				}
			}
			catch{}
			finally
			{
				CloseCommand (ref oSqlCommand);
				if (oSqlAdapter != null)
				{
					oSqlAdapter.Dispose();
					oSqlAdapter = null;
				}
				// Only the temporary connection is closed; a connection passed in by the caller
				// stays open for further use.
				if (oSqlConnection == null) 
				{
					CloseConnection (ref oTempConnection);
				}
			}

			if (DataTable)
				return oResultTable;
			
			return oResultSet;
		}


		/// <summary>
		/// Adds a typed parameter, then sets its value, direction and size by name.
		/// </summary>
		private void CreateParams( ref SqlCommand Command, string PropertyName, SqlDbType Type, object Value, ParameterDirection oParameterDirection, int Size)
		{
			Command.Parameters.Add(PropertyName, Type);
			Command.Parameters[PropertyName].Value = Value;
			Command.Parameters[PropertyName].Direction = oParameterDirection;
			Command.Parameters[PropertyName].Size = Size;
		}

		private void CreateParams( ref SqlCommand Command, string PropertyName, SqlDbType Type, object Value, ParameterDirection oParameterDirection)
		{
			Command.Parameters.Add(PropertyName, Type);
			Command.Parameters[PropertyName].Value = Value;
			Command.Parameters[PropertyName].Direction = oParameterDirection;
		}

		/// <summary>
		/// The most common form: the direction stays Input and the size is left to the provider.
		/// </summary>
		private void CreateParams( ref SqlCommand Command, string PropertyName, SqlDbType Type, object Value)
		{
			Command.Parameters.Add(PropertyName, Type);
			Command.Parameters[PropertyName].Value = Value;
		}

        /// <summary>
        /// A null connection makes ExecuteRecord use the scheduler connection string from
        /// oDataAccess and close that connection afterwards.
        /// </summary>
        private DataTable ExecuteRecord(string CmdText)
        {
            SqlConnection oSqlConnection = null;
            return this.ExecuteRecord(oSqlConnection, CmdText);
        }

        /// <summary>
        /// Opens a connection, runs one statement, closes the connection and returns true only when
        /// at least one row was affected. A null connection string returns false.
        /// </summary>
        private bool ExecuteNonQuery(string ConnString, string CmdText)
        {			
			bool Result=false;
            if (ConnString != null)
            {
                SqlConnection oSqlConnection = null;

                OpenConnection(ref oSqlConnection, ConnString);
                Result = ExecuteNonQuery(oSqlConnection, CmdText);
                CloseConnection(ref oSqlConnection);
            }
            return Result;
        }
		
		/// <summary>
		/// Opens one connection and runs each statement of the list in order through the ArrayList
		/// overload below.
		/// </summary>
		private bool ExecuteNonQuery (string ConnString, ArrayList CmdText)
		{			
			bool Result=false;
			if (ConnString != null)
			{
				SqlConnection oSqlConnection = null;
                OpenConnection(ref oSqlConnection, ConnString);
				Result = ExecuteNonQuery(oSqlConnection, CmdText);
				CloseConnection(ref oSqlConnection);
			}
			return Result;
		}

		/// <summary>
		/// Returns true only when the statement affected at least one row. A statement that changes
		/// nothing, and any exception, both give false.
		/// </summary>
		private bool ExecuteNonQuery(SqlConnection oSqlConnection, SqlTransaction oSqlTransaction, string CmdText)
		{
			SqlCommand oSqlCommand = null;
			bool Result=false;
			try
			{
				if (oSqlConnection != null)
				{
					CreateCommand(ref oSqlCommand, oSqlConnection, oSqlTransaction);
					oSqlCommand.CommandText = CmdText;
					oSqlCommand.CommandType = CommandType.Text;
					int i = oSqlCommand.ExecuteNonQuery();
					if (i >0)
						Result = true;
				}
			}
			catch
			{
				Result = false;
			}
			finally
			{
				CloseCommand (ref oSqlCommand);
			}
			return Result;
		}

		/// <summary>
		/// Same as the three-argument form with no transaction, so the statement commits on its
		/// own.
		/// </summary>
		private bool ExecuteNonQuery(SqlConnection oSqlConnection, string CmdText)
		{
            return this.ExecuteNonQuery(oSqlConnection, (SqlTransaction)null, CmdText);
		}

		/// <summary>
		/// Runs each statement in order on one command. The first failure stops the remaining
		/// statements and returns false, and the earlier statements stay applied because there is
		/// no transaction.
		/// </summary>
		private bool ExecuteNonQuery(SqlConnection oSqlConnection, ArrayList CmdText)
		{
			SqlCommand oSqlCommand = null;
			bool Result=true;
			try
			{
				if (oSqlConnection != null)
				{
					oSqlCommand = new SqlCommand();
					oSqlCommand.Connection = oSqlConnection;
					oSqlCommand.CommandType = CommandType.Text;
                    this.SetCommandTimeOut(ref oSqlCommand);
					for (int i=0; i<CmdText.Count; i++)
					{
						oSqlCommand.CommandText = CmdText[i].ToString();
						oSqlCommand.ExecuteNonQuery();
					}
				}
			}
			catch
			{
				Result = false;
			}
			finally
			{
				CloseCommand (ref oSqlCommand);
			}
			return Result;
		}
		#endregion
	}
}
