/*
 * Reads and writes window and window-set standard rows, EDI windowset rows, the base lead time,
 * the latest version number and limitation values in SQL Server for this part of RemoteDataAccess.
 * The writers follow one find-or-create pattern: a SqlDataAdapter fills a DataSet with rows
 * matching an id, one row is edited or created with a fresh Guid, and a SqlCommandBuilder turns
 * the change into the INSERT or UPDATE that Update sends. Most readers branch on
 * m_eCurrentSchemaVersion, calling a stored procedure with a typed parameter from version 44 on
 * and an ad-hoc text query before that. Most methods hold m_sLocker for their whole body and open
 * a connection from GetSQLConnection inside a using block. AddEDIWindowset and GetCustomInclusions
 * instead run their work through retry helpers, and limitation values are cached in m_LimValCache
 * under a key built from every query argument.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Data.Sql;
using System.Data.OleDb;
using System.Transactions;
using System.Drawing.Imaging;
using WeltaRia;
using ZALDETIA.CommonLibrary;

using ZALDETIA.User;
using FENMERO.ParadigmSqlRetry.SqlServer;
using CountType = System.UInt32;

namespace WeltaRia.Data
{
    #region RemoteDataAccess Class
  
    public partial class RemoteDataAccess : IInternalDataAccess, IAppDataAccess, IDataAccess, ICloneable, IDisposable
   {

        #region new data access


        /// <summary>
        /// Renames the first row in windowsetstandards whose standardid matches by loading it into
        /// a DataSet and writing it back; when nothing matches, no row changes and Update has
        /// nothing to send.
        /// </summary>
        public void RenameWindowSetStandard(Guid StandardID, string Name)
        {
            lock (m_sLocker)
            {
                string CmdString;
                CmdString = "Select * from windowsetstandards where standardid = '" + StandardID + "'";
                using (SqlConnection sqlConn = GetSQLConnection())
                {
                    SqlCommand mySqlCommand = new SqlCommand(CmdString, sqlConn);
                    mySqlCommand.CommandType = CommandType.Text;
                    SqlDataAdapter mySqlDataAdapter = new SqlDataAdapter(mySqlCommand);
                    DataSet dsData = new DataSet();
                    // The SqlCommandBuilder has to exist before Update runs, because it supplies
                    // the UPDATE and INSERT commands the adapter derives from the SELECT, and it
                    // relies on the selected columns including the table's key.
                    SqlCommandBuilder mySqlCommandBuilder = new SqlCommandBuilder(mySqlDataAdapter);
                    // AddWithKey gives the filled DataTable the primary key and column
                    // constraints, so edited rows can be matched back to their database rows by
                    // key.
                    mySqlDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    mySqlDataAdapter.Fill(dsData, "WindowsetStandards");
                    if (dsData.Tables[0].Rows.Count > 0)
                        dsData.Tables[0].Rows[0]["Name"] = Name;
                    mySqlDataAdapter.Update(dsData, "WindowsetStandards");
                }
            }
        }

        /// <summary>
        /// Same steps as RenameWindowSetStandard, run against windowstandards.
        /// </summary>
        public void RenameWindowStandard(Guid StandardID, string Name)
        {
            lock (m_sLocker)
            {
                string CmdString;
                CmdString = "Select * from windowstandards where standardid = '" + StandardID + "'";
                using (SqlConnection sqlConn = GetSQLConnection())
                {
                    SqlCommand mySqlCommand = new SqlCommand(CmdString, sqlConn);
                    mySqlCommand.CommandType = CommandType.Text;
                    SqlDataAdapter mySqlDataAdapter = new SqlDataAdapter(mySqlCommand);
                    DataSet dsData = new DataSet();
                    SqlCommandBuilder mySqlCommandBuilder = new SqlCommandBuilder(mySqlDataAdapter);
                    mySqlDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    mySqlDataAdapter.Fill(dsData, "WindowStandards");
                    if (dsData.Tables[0].Rows.Count > 0)
                        dsData.Tables[0].Rows[0]["Name"] = Name;
                    mySqlDataAdapter.Update(dsData, "WindowStandards");
                }
            }
        }

   

    

		/// <summary>
		/// Upserts one ParadigmEDI row on the database named by IntegrationDBConnectionString, not
		/// the main connection. A row with this id is overwritten; otherwise a new row is added
		/// under a freshly generated Guid, so a call with an unknown ID X inserts a row with some
		/// other Guid Y and returns Y, not X.
		/// </summary>
		public Guid AddEDIWindowset(Guid ID, string Desc, string Serialization, int WSID, string EDICode, string IntegrationDBConnectionString, string CustomerItemNumber, Guid ConfiguratorVersion)
        {
            lock (m_sLocker)
            {
                bool bupdate = false;
                // The command, DataSet and row are all built inside the lambda, and bupdate is set
                // on both branches, so each run of the lambda starts from the database as it is at
                // that moment.
                return CreateRetryModule(IntegrationDBConnectionString).ExecuteWithRetry(IntConnection =>
                {
                    string CmdString;
                    CmdString = "Select * from ParadigmEDI where id = '" + ID + "'";
                    SqlCommand mySqlCommand = new SqlCommand(CmdString, IntConnection);
                    mySqlCommand.CommandType = CommandType.Text;
                    SqlDataAdapter mySqlDataAdapter = new SqlDataAdapter(mySqlCommand);
                    DataSet dsData = new DataSet();
                    SqlCommandBuilder mySqlCommandBuilder = new SqlCommandBuilder(mySqlDataAdapter);
                    mySqlDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    mySqlDataAdapter.Fill(dsData, "ParadigmEDI");
                    DataRow myDataRow;
                    // A match loads the existing row for editing; no match creates a detached row
                    // with the table's columns, which joins the table only after its fields and ID
                    // are set.
                    if (dsData.Tables[0].Rows.Count > 0)
                    {
                        myDataRow = dsData.Tables[0].Rows[0];
                        bupdate = true;
                    }
                    else
                    {
                        myDataRow = dsData.Tables[0].NewRow();
                        bupdate = false;
                    }
                    myDataRow["Description"] = Desc;
                    myDataRow["XML"] = Serialization;
                    myDataRow["WSID"] = WSID;
                    myDataRow["EDICode"] = EDICode;
                    myDataRow["CustomerItemNum"] = CustomerItemNumber;
                    myDataRow["ConfiguratorVersion"] = ConfiguratorVersion;

                    // Only a new row gets an ID and is added; an existing row keeps its ID and
                    // goes out as an UPDATE because assigning its fields marked it Modified.
                    if (bupdate == false)
                    {
                        myDataRow["ID"] = Guid.NewGuid();
                        dsData.Tables[0].Rows.Add(myDataRow);
                    }

                    mySqlDataAdapter.Update(dsData, "ParadigmEDI");
                    // The row still holds its ID after Update, so reading it back returns the key
                    // of the record that was inserted or updated.
                    return (Guid)myDataRow["ID"];
                });
            }

        }

    
		/// <summary>
		/// Upserts a windowsetstandards row keyed by StandardID with the same find-or-create steps,
		/// and overwrites VisibleInConfigurator with 1 on every save, updates included. A
		/// StandardID with no row yields a new, different Guid, which is what gets returned.
		/// </summary>
		public Guid AddWindowSetStandard(Guid StandardID, string Name, float Height, float Width, string Serialization, int HashValue, int WSID, int NumberWide)
        {
            // Declared outside the lock so the value read inside it can be returned after the lock
            // is released.
            Guid gStandardID;
            lock (m_sLocker)
            {
                bool bupdate = false;
                string CmdString = "Select * from windowsetstandards where standardid = '" + StandardID + "'";
                DataRow myDataRow;
                using (SqlConnection sqlConn = GetSQLConnection())
                {
                    SqlCommand mySqlCommand = new SqlCommand(CmdString, sqlConn);
                    mySqlCommand.CommandType = CommandType.Text;
                    SqlDataAdapter mySqlDataAdapter = new SqlDataAdapter(mySqlCommand);
                    DataSet dsData = new DataSet();
                    SqlCommandBuilder mySqlCommandBuilder = new SqlCommandBuilder(mySqlDataAdapter);
                    mySqlDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                    mySqlDataAdapter.Fill(dsData, "WindowsetStandards");
                    if (dsData.Tables[0].Rows.Count > 0)
                    {
                        myDataRow = dsData.Tables[0].Rows[0];
                        bupdate = true;
                    }
                    else
                    {
                        myDataRow = dsData.Tables[0].NewRow();
                        bupdate = false;
                    }
                    myDataRow["Name"] = Name;
                    myDataRow["Width"] = Width;
                    myDataRow["Height"] = Height;
                    myDataRow["XML"] = Serialization;
                    myDataRow["WSID"] = WSID;
                    myDataRow["HashValue"] = HashValue;
                    myDataRow["NumberWide"] = NumberWide;
                    myDataRow["VisibleInConfigurator"] = 1;

                    if (bupdate == false)
                    {
                        myDataRow["StandardID"] = Guid.NewGuid();
                        dsData.Tables[0].Rows.Add(myDataRow);
                    }

                    mySqlDataAdapter.Update(dsData, "WindowSetStandards");

                }

                // Read after the connection is disposed, which works because myDataRow is an
                // in-memory DataRow that stays valid once the connection closes.
                gStandardID = (Guid)myDataRow["StandardID"];
            }
            return gStandardID;
        }

		/// <summary>
		/// Window counterpart of AddWindowSetStandard against windowstandards: it also writes WID
		/// and GroupID, has no NumberWide and leaves VisibleInConfigurator untouched.
		/// </summary>
		public Guid AddWindowStandard(Guid StandardID, string Name, float Height, float Width, string Serialization, int HashValue, int WID, int WSID, Guid GroupID)
        {
            Guid gStandardID;
				lock (m_sLocker)
				{
					bool bupdate = false;
					string CmdString = "Select * from windowstandards where standardid = '" + StandardID + "'";
					DataRow myDataRow;
					using (SqlConnection sqlConn = GetSQLConnection())
					{
						SqlCommand mySqlCommand = new SqlCommand(CmdString, sqlConn);
						mySqlCommand.CommandType = CommandType.Text;
						SqlDataAdapter mySqlDataAdapter = new SqlDataAdapter(mySqlCommand);
						DataSet dsData = new DataSet();
						SqlCommandBuilder mySqlCommandBuilder = new SqlCommandBuilder(mySqlDataAdapter);
						mySqlDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
						mySqlDataAdapter.Fill(dsData, "WindowStandards");
						if (dsData.Tables[0].Rows.Count > 0)
						{
							myDataRow = dsData.Tables[0].Rows[0];
							bupdate = true;
						}
						else
						{
							myDataRow = dsData.Tables[0].NewRow();
							bupdate = false;
						}
						myDataRow["Name"] = Name;
						myDataRow["Width"] = Width;
						myDataRow["Height"] = Height;
						myDataRow["XML"] = Serialization;
						myDataRow["WID"] = WID;
						myDataRow["WSID"] = WSID;
						myDataRow["HashValue"] = HashValue;
						myDataRow["GroupID"] = GroupID;

						if (bupdate == false)
						{
							myDataRow["StandardID"] = Guid.NewGuid();
							dsData.Tables[0].Rows.Add(myDataRow);
						}

						mySqlDataAdapter.Update(dsData, "WindowStandards");
					}

					gStandardID = (Guid)myDataRow["StandardID"];
					
				}
            return gStandardID;
        }



		/// <summary>
		/// Editing is the same upsert as adding. This method takes m_sLocker and
		/// AddWindowSetStandard then takes it again, which C# lock allows because a thread can
		/// re-enter a monitor it already holds.
		/// </summary>
		public Guid EditWindowSetStandard(Guid StandardID, string Name, float Height, float Width, string Serialization, int HashValue, int WSID, int NumberWide)
        {
            lock (m_sLocker)
            {
				return AddWindowSetStandard(StandardID, Name, Height, Width, Serialization, HashValue, WSID, NumberWide);
            }
        }

		/// <summary>
		/// Same delegation for window standards, re-entering m_sLocker inside AddWindowStandard.
		/// </summary>
		public Guid EditWindowStandard(Guid StandardID, string Name, float Height, float Width, string Serialization, int HashValue, int WID, int WSID, Guid GroupID)
        {
            lock (m_sLocker)
            {
				return AddWindowStandard(StandardID, Name, Height, Width, Serialization, HashValue, WID, WSID, GroupID);
            }
        }

		/// <summary>
		/// Takes no m_sLocker; it runs DataAccessStatic.GetCustomInclusions through m_Retry, which
		/// supplies the connection, and passes this instance along with it.
		/// </summary>
		public ArrayList GetCustomInclusions(int windowSetID, CustomLocation location)
		{
			return m_Retry.ExecuteWithRetry(pplusConn =>
				DataAccessStatic.GetCustomInclusions(windowSetID, location, this, pplusConn));
		}

		/// <summary>
		/// Upserts into windowsetstandards2 with the find-or-create steps. It writes no XML, stores
		/// the HashValue argument in the HashCode column and writes GroupID; a StandardID with no
		/// row again gets a fresh Guid.
		/// </summary>
		public Guid AddWindowSetStandard2(Guid StandardID, string Name, float Height, float Width, int HashValue, int WSID, int NumberWide, Guid GroupID)
		{
            Guid gStandardID;
                lock (m_sLocker)
                {
					bool bupdate = false;
					string CmdString = "Select * from windowsetstandards2 where standardid = '" + StandardID + "'";
					DataRow myDataRow;
					using (SqlConnection sqlConn = GetSQLConnection()) 
					{
						SqlCommand mySqlCommand = new SqlCommand(CmdString, sqlConn);
						mySqlCommand.CommandType = CommandType.Text;
						SqlDataAdapter mySqlDataAdapter = new SqlDataAdapter(mySqlCommand);
						DataSet dsData = new DataSet();
						SqlCommandBuilder mySqlCommandBuilder = new SqlCommandBuilder(mySqlDataAdapter);
						mySqlDataAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
						mySqlDataAdapter.Fill(dsData, "WindowsetStandards2");
						if (dsData.Tables[0].Rows.Count > 0)
						{
							myDataRow = dsData.Tables[0].Rows[0];
							bupdate = true;
						}
						else
						{
							myDataRow = dsData.Tables[0].NewRow();
							bupdate = false;
						}
						myDataRow["Name"] = Name;
						myDataRow["Width"] = Width;
						myDataRow["Height"] = Height;
						myDataRow["WSID"] = WSID;
						myDataRow["HashCode"] = HashValue;
						myDataRow["NumberWide"] = NumberWide;
						myDataRow["GroupID"] = GroupID;

						if (bupdate == false)
						{
							myDataRow["StandardID"] = Guid.NewGuid();
							dsData.Tables[0].Rows.Add(myDataRow);
						}

						mySqlDataAdapter.Update(dsData, "WindowSetStandards2");
					}

                    gStandardID = (Guid) myDataRow["StandardID"];
                }  
            return gStandardID;
        }

		/// <summary>
		/// Edit alias for AddWindowSetStandard2, re-entering m_sLocker on the same thread.
		/// </summary>
		public Guid EditWindowSetStandard2(Guid StandardID, string Name,
												float Height, float Width,
												int HashValue, int WSID, int NumberWide, Guid GroupID)
        {
            lock (m_sLocker)
            {
				return AddWindowSetStandard2(StandardID, Name, Height, Width, HashValue, WSID, NumberWide, GroupID);
            }
        }

		/// <summary>
		/// Returns the XML text of one window-set standard, or an empty string when no row matches
		/// or its xml is NULL.
		/// </summary>
		public string GetWindowSetStandard(Guid StandardID)
        {
            lock (m_sLocker)
            {
                string sXML = "";
                using (SqlConnection sqlConn = GetSQLConnection())
                {
                    SqlCommand cmd;
                    // From schema 44 on, the stored procedure takes StandardID as a
                    // UniqueIdentifier parameter; older schemas put the Guid into the SQL text in
                    // its default hyphenated string form.
                    if ((int)m_eCurrentSchemaVersion >= 44)
                    {

                        //Stored Procedure was added after schema version 44
                        cmd = new SqlCommand("GetWindowSetStandard", sqlConn);
                        cmd.CommandType = CommandType.StoredProcedure;

                        SqlParameter spVarPrm = new SqlParameter("@StandardID", SqlDbType.UniqueIdentifier);
                        spVarPrm.Direction = ParameterDirection.Input;
                        spVarPrm.Value = StandardID;
                        cmd.Parameters.Add(spVarPrm);

                    }
                    else
                    {
                        //Before schema version 44, this stored procedure didn't exist. make ad-hoc query
                        cmd = new SqlCommand("select xml from windowsetstandards where standardid = '" + StandardID + "'", sqlConn);
                        cmd.CommandType = CommandType.Text;
                    }

                    // ExecuteScalar returns the first column of the first row, null when there are
                    // no rows and DBNull.Value when the column is NULL; both cases leave sXML
                    // empty.
                    object o = cmd.ExecuteScalar();
                    if ((o != null) && (o != DBNull.Value))
                        sXML = Convert.ToString(o);
                }
				return sXML;
            }
        }

        [Obsolete]
        public string GetWindowSetStandard2(Guid StandardID)
        {
            // Always throws; GetWindowSetStandard2Class is the reader for windowsetstandards2.
            throw new NotSupportedException();
		}

		/// <summary>
		/// Builds a Standard from one windowsetstandards2 row and returns it typed as object, or
		/// null when no row matches.
		/// </summary>
		public object GetWindowSetStandard2Class(Guid StandardID)
		{
			lock (m_sLocker)
			{
				Standard s = null;
                using (SqlConnection sqlConn = GetSQLConnection())
                {
                    SqlCommand cmd;
                    if ((int)m_eCurrentSchemaVersion >= 44)
                    {

                        //Stored Procedure was added after schema version 44
                        cmd = new SqlCommand("GetWindowSetStandard2Class", sqlConn);
                        cmd.CommandType = CommandType.StoredProcedure;

                        SqlParameter spVarPrm = new SqlParameter("@StandardID", SqlDbType.UniqueIdentifier);
                        spVarPrm.Value = StandardID;
                        cmd.Parameters.Add(spVarPrm);

                    }
                    else
                    {
                        //Before schema version 44, this stored procedure didn't exist. make ad-hoc query
                        cmd = new SqlCommand("select standardid, width, height, name, hashcode, numberwide from windowsetstandards2 where standardid = '" + StandardID + "'", sqlConn);
                        cmd.CommandType = CommandType.Text;
                    }

                    // CloseConnection closes the connection when the reader closes, before the
                    // using block on sqlConn disposes it as well.
                    using (SqlDataReader rd = cmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        // Each row read replaces s, so if several rows share the StandardID the
                        // last one read is returned.
                        while (rd.Read())
                        {
                            s = new Standard();
                            if (rd["standardid"] != DBNull.Value)
                                s.ID = (Guid)rd["standardid"];

                            // Width and height go through double and then single instead of
                            // converting straight to float; a stored 36.5, for example, becomes
                            // 36.5 as double and then 36.5f.
                            double x = Convert.ToDouble(rd["width"]); //floats seem to cause conversion exception in some cases
                            s.Width = Convert.ToSingle(x);
                            x = Convert.ToDouble(rd["height"]);
                            s.Height = Convert.ToSingle(x);
                            s.Name = Convert.ToString(rd["name"]);
                            s.HashCode = Convert.ToInt32(rd["hashcode"]);
                            // Only this reader marks the result DimensionBased and takes its hash
                            // from hashcode; GetWindowSetStandardClass leaves standardType unset
                            // and reads hashvalue.
                            s.standardType = StandardTypes.DimensionBased;
                            s.NumberWide = Convert.ToInt32(rd["numberwide"]);
                            s.Visible = true;
                        }

                    }
                }
				return s;
            }
        }

        /// <summary>
        /// Same reader for windowsetstandards: null when no row matches, the last row read when
        /// several do.
        /// </summary>
        public object GetWindowSetStandardClass(Guid StandardID)
        {
            lock (m_sLocker)
            {
				Standard s = null;
                using (SqlConnection sqlConn = GetSQLConnection())
                {
                    SqlCommand cmd;
                    if ((int)m_eCurrentSchemaVersion >= 44)
                    {

                        //Stored Procedure was added after schema version 44
                        cmd = new SqlCommand("GetWindowSetStandardClass", sqlConn);
                        cmd.CommandType = CommandType.StoredProcedure;

                        SqlParameter spVarPrm = new SqlParameter("@StandardID", SqlDbType.UniqueIdentifier);
                        spVarPrm.Value = StandardID;
                        cmd.Parameters.Add(spVarPrm);

                    }
                    else
                    {
                        //Before schema version 44, this stored procedure didn't exist. make ad-hoc query
                        cmd = new SqlCommand("select standardid, width, height, name, hashvalue, numberwide from windowsetstandards where standardid = '" + StandardID + "'", sqlConn);
                        cmd.CommandType = CommandType.Text;
                    }

                    using (SqlDataReader rd = cmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        while (rd.Read())
                        {
                            s = new Standard();
                            if (rd["standardid"] != DBNull.Value)
                                s.ID = (Guid)rd["standardid"];

                            double x = Convert.ToDouble(rd["width"]); //floats seem to cause conversion exception in some cases
                            s.Width = Convert.ToSingle(x);
                            x = Convert.ToDouble(rd["height"]);
                            s.Height = Convert.ToSingle(x);
                            s.Name = Convert.ToString(rd["name"]);
                            s.HashCode = Convert.ToInt32(rd["hashvalue"]);
                            s.NumberWide = Convert.ToInt32(rd["numberwide"]);
                            s.Visible = true;
                        }
                    }
                }
				return s;
            }
        }

        /// <summary>
        /// Returns the GroupID of a window standard, or Guid.Empty when no row matches or GroupID
        /// is NULL; the direct cast expects a uniqueidentifier value.
        /// </summary>
        public Guid GetWindowStandardGroupID(Guid StandardID)
         {
            lock (m_sLocker)
            {
                Guid gGroupID = Guid.Empty;
                using (SqlConnection sqlConn = GetSQLConnection())
                {
                    SqlCommand cmd;
                    if ((int)m_eCurrentSchemaVersion >= 44)
                    {

                        //Stored Procedure was added after schema version 44
                        cmd = new SqlCommand("GetWindowStandardGroupID", sqlConn);
                        cmd.CommandType = CommandType.StoredProcedure;

                        SqlParameter spVarPrm = new SqlParameter("@StandardID", SqlDbType.UniqueIdentifier);
                        spVarPrm.Value = StandardID;
                        cmd.Parameters.Add(spVarPrm);

                    }
                    else
                    {
                        //Before schema version 44, this stored procedure didn't exist. make ad-hoc query
                        cmd = new SqlCommand("select GroupID from windowstandards where standardid = '" + StandardID + "'", sqlConn);
                        cmd.CommandType = CommandType.Text;
                    }

                    object o = cmd.ExecuteScalar();
                    if ((o != null) && (o != DBNull.Value))
                        gGroupID = (Guid)o;
                }
				return gGroupID;
            }
        }

        /// <summary>
        /// Window counterpart of GetWindowSetStandard: the XML from windowstandards, or an empty
        /// string when there is no row or the value is NULL.
        /// </summary>
        public string GetWindowStandard(Guid StandardID)
        {
            lock (m_sLocker)
            {
                string sXML = "";
                using (SqlConnection sqlConn = GetSQLConnection())
                {
                    SqlCommand cmd;
                    if ((int)m_eCurrentSchemaVersion >= 44)
                    {

                        //Stored Procedure was added after schema version 44
                        cmd = new SqlCommand("GetWindowStandard", sqlConn);
                        cmd.CommandType = CommandType.StoredProcedure;

                        SqlParameter spVarPrm = new SqlParameter("@StandardID", SqlDbType.UniqueIdentifier);
                        spVarPrm.Value = StandardID;
                        cmd.Parameters.Add(spVarPrm);

                    }
                    else
                    {
                        //Before schema version 44, this stored procedure didn't exist. make ad-hoc query
                        cmd = new SqlCommand("select xml from windowstandards where standardid = '" + StandardID + "'", sqlConn);
                        cmd.CommandType = CommandType.Text;
                    }

                    object o = cmd.ExecuteScalar();
                    if ((o != null) && (o != DBNull.Value))
                        sXML = Convert.ToString(o);
                }
				return sXML;
            }
        }

	

		/// <summary>
		/// Always uses a text query, whatever the schema version, and reads WSID from the first row
		/// and column. With no match it returns 0, so that case looks the same as a stored WSID of
		/// 0.
		/// </summary>
		public int GetWindowsetStandardWSID(Guid StandardID)
		{
			int iRetVal = 0;
            lock (m_sLocker)
            {
                string CmdString;
                CmdString = "select WSID from WindowSetStandards where StandardID = '" + StandardID + "'";
                using (SqlConnection sqlConn = GetSQLConnection())
                {
                    SqlCommand mySqlCommand = new SqlCommand(CmdString, sqlConn);
                    mySqlCommand.CommandType = CommandType.Text;
                    SqlDataAdapter mySqlDataAdapter = new SqlDataAdapter(mySqlCommand);
                    DataSet dsData = new DataSet();
                    // No command builder is needed because nothing is written back; Fill opens the
                    // connection itself if it is closed and then closes it again.
                    mySqlDataAdapter.Fill(dsData, "WindowSetStandards");
                    if (dsData.Tables[0].Rows.Count > 0)
                        iRetVal = Convert.ToInt32(dsData.Tables[0].Rows[0][0]);
                }
            }
            return iRetVal;
        }

		/// <summary>
		/// Reads WSID from WindowStandards, while GetWindowsetStandardWSID reads it from
		/// WindowSetStandards; it returns 0 when ExecuteScalar finds no row.
		/// </summary>
		public int GetStandardWSID(Guid StandardID)
        {
			int iRetVal = 0;
            lock (m_sLocker)
            {
                using (SqlConnection sqlConn = GetSQLConnection())
                {
                    SqlCommand cmd;
                    if ((int)m_eCurrentSchemaVersion >= 44)
                    {

                        //Stored Procedure was added after schema version 44
                        cmd = new SqlCommand("GetStandardWSID", sqlConn);
                        cmd.CommandType = CommandType.StoredProcedure;

                        SqlParameter spVarPrm = new SqlParameter("@StandardID", SqlDbType.UniqueIdentifier);
                        spVarPrm.Value = StandardID;
                        cmd.Parameters.Add(spVarPrm);

                    }
                    else
                    {
                        //Before schema version 44, this stored procedure didn't exist. make ad-hoc query
                        cmd = new SqlCommand("select WSID from WindowStandards where StandardID = '" + StandardID + "'", sqlConn);
                        cmd.CommandType = CommandType.Text;
                    }

                    object o = cmd.ExecuteScalar();
                    if (o != null)
                        iRetVal = Convert.ToInt32(o);
                }
			}
			return iRetVal;
        }

		/// <summary>
		/// Deletes every WindowSetStandards row with this StandardID. The command keeps the default
		/// Text type, and an id with no rows just affects none.
		/// </summary>
		public void DeleteWindowSetStandard(Guid StandardID)
        {
            lock (m_sLocker)
            {
				string CmdString;
				CmdString = "delete from WindowSetStandards where StandardID = '" + StandardID + "'";
				using (SqlConnection sqlConn = GetSQLConnection())
                {
					SqlCommand c = new SqlCommand(CmdString, sqlConn);
					c.ExecuteNonQuery();
				}
			}
		}

		/// <summary>
		/// Same delete, run against WindowStandards.
		/// </summary>
		public void DeleteWindowStandard(Guid StandardID)
        {
            lock(m_sLocker)
            {
				string CmdString;
				CmdString = "delete from WindowStandards where StandardID = '" + StandardID + "'";

				using(SqlConnection sqlConn = GetSQLConnection())
                {
					SqlCommand c = new SqlCommand(CmdString, sqlConn);
					c.ExecuteNonQuery();
				}
			}
		}






        /// <summary>
        /// The stored procedure's name depends on the schema: GetBaseLeadTime from version 16 on,
        /// sp_GetBaseLeadTime before that. Both are called as stored procedures with no parameters.
        /// </summary>
        public int GetBaseLeadTime()
        {
            lock (m_sLocker)
            {
                string CmdString;
                if ((int)m_eCurrentSchemaVersion >= 16)
                  CmdString = "GetBaseLeadTime";
                else
                  CmdString = "sp_GetBaseLeadTime";

                int iRetVal = 0;
                using (SqlConnection sqlConn = GetSQLConnection())
                {
                    SqlCommand mySqlCommand = new SqlCommand(CmdString, sqlConn);
                    mySqlCommand.CommandType = CommandType.StoredProcedure;
                    SqlDataAdapter mySqlDataAdapter = new SqlDataAdapter(mySqlCommand);
                    DataSet dsData = new DataSet();
                    mySqlDataAdapter.Fill(dsData, "leadtime");
                    if (dsData.Tables[0].Rows.Count > 0)
                        iRetVal = (int)dsData.Tables[0].Rows[0][LeadTimeSchema.LeadTime.ToString()];
                }
                return iRetVal;
            }
        }

	
	




        public int GetLatestPKVersionNumber()
        {
            lock (m_sLocker)
            {
                // Starts at 1, so a version table with no rows still yields 1; the ad-hoc query
                // reads currentversion from whichever row the server returns first.
                int iRetVal = 1;
                using (SqlConnection sqlConn = GetSQLConnection())
                {
                    SqlCommand cmd;
                    if ((int)m_eCurrentSchemaVersion >= 44)
                    {

                        //Stored Procedure was added after schema version 44
                        cmd = new SqlCommand("GetLatestPKVersionNumber", sqlConn);
                        cmd.CommandType = CommandType.StoredProcedure;

                    }
                    else
                    {
                        //Before schema version 44, this stored procedure didn't exist. make ad-hoc query
                        cmd = new SqlCommand("select currentversion from version ", sqlConn);
                        cmd.CommandType = CommandType.Text;
                    }


                    object o = cmd.ExecuteScalar();
                    if (o != null)
                        iRetVal = Convert.ToInt32(o);
                }

                return (iRetVal);
            }
        }

      



        public LimitationValueList GetLimitationValues(Int32 SeriesID, ProductTypes PType, WindowTypes Shape, ProductTypes BasePType, ProductConfigurations PConf)
        {

            // The caller counts as internal only when oUser is set, IsPKVendorDatabase is false
            // and oUser.Manufacturer is true. For example, a null oUser gives false, and
            // IsPKVendorDatabase true gives false whatever the user.
            bool bInternalUser = oUser != null ? !IsPKVendorDatabase && oUser.Manufacturer : false;
            return GetLimitationValues(SeriesID, PType, Shape, BasePType, PConf, bInternalUser);
        }

        /// <summary>
        /// Returns limitation values for a series, product type, shape, base product type and
        /// configuration, where stored rows holding 0 in a column match any requested value for it.
        /// Schemas before 6 get a new empty list before the lock is taken, with no query and no
        /// cache entry.
        /// </summary>
        public LimitationValueList GetLimitationValues(Int32 SeriesID, ProductTypes PType, WindowTypes Shape, ProductTypes BasePType, ProductConfigurations PConf, bool InternalUser)
        {
            if ((int)m_eCurrentSchemaVersion < 6) return new LimitationValueList();
            lock (m_sLocker)
            {
                // The key joins every argument with '|' and writes booleans as True or False.
                // SeriesID 12, PType 3, Shape 1, BasePType 0, PConf 2 and an internal user give
                // "12|3|1|0|2|True", so each combination is cached on its own.
                string CacheKey = SeriesID.ToString() + "|" + ((int)PType).ToString() + "|" + ((int)Shape).ToString() + "|" + Convert.ToInt32(BasePType).ToString() + "|" + Convert.ToInt32(PConf).ToString() + "|" + InternalUser.ToString();
                // Lookup, query and cache fill all happen under m_sLocker, so two threads missing
                // the same key run the query one after the other, not at once.
                LimitationValueList lvs = m_LimValCache.GetData(CacheKey);
                if (lvs == null)
                {
                    lvs = new LimitationValueList();

                    string SSeriesID = SeriesID.ToString();
                    string SProductTypeID = ((int)PType).ToString();
                    string SShapeID = ((int)Shape).ToString();
                    string SPConfID = ((int)PConf).ToString();
                    string SBaseProductTypeID = ((int)BasePType).ToString();

                    //Need to get null vals as well
                    string NSeriesID = Convert.ToInt32(0).ToString();
                    string NType = Convert.ToInt32(0).ToString();
                    string NShape = Convert.ToInt32(0).ToString();
                    string NPConfID = Convert.ToInt32(0).ToString();

            using (SqlConnection sqlConn = GetSQLConnection())
            {

                    SqlCommand c;
                    if ((int)m_eCurrentSchemaVersion >= 44)
                    {

                        //Stored Procedure was added after schema version 44
                        c = new SqlCommand("GetLimitationValues", sqlConn);
                        c.CommandType = CommandType.StoredProcedure;

                        // Every argument is passed as a string through AddWithValue, the same text
                        // the pre-44 branch writes into its WHERE clause.
                        c.Parameters.AddWithValue("@SeriesID", SSeriesID);
                        c.Parameters.AddWithValue("@ProductTypeID", SProductTypeID);
                        c.Parameters.AddWithValue("@ShapeID", SShapeID);
                        c.Parameters.AddWithValue("@PConfID", SPConfID);
                        c.Parameters.AddWithValue("@BaseProductTypeID", SBaseProductTypeID);
                        c.Parameters.AddWithValue("@NoSeriesID", NSeriesID);
                        c.Parameters.AddWithValue("@NoType", NType);
                        c.Parameters.AddWithValue("@NoShape", NShape);
                        c.Parameters.AddWithValue("@NoPConfID", NPConfID);
                        c.Parameters.AddWithValue("@NoPType", NType);
                        c.Parameters.AddWithValue("@UserType", InternalUser ? "1" : "0");

                    }
                    else
                    {
                        //Before schema version 44, this stored procedure didn't exist. make ad-hoc query
                        string CmdString = "SELECT lv.*, lim.BackendName, lim.LimitationType FROM LimitationValues as lv INNER JOIN Limitations as lim on lv.LimitationID = lim.ID WHERE ";
                        CmdString += " (SeriesID = " + SSeriesID + " OR SeriesID = " + NSeriesID + ")";
                        CmdString += " AND (ProductTypeID = " + SProductTypeID + " OR ProductTypeID = " + NType + ")";
                        CmdString += " AND (ShapeID = " + SShapeID + " OR ShapeID = " + NShape + ")";
                        CmdString += " AND (ProductConfigurationID = " + SPConfID + " OR ProductConfigurationID = " + NPConfID + ")";
                        CmdString += " AND (BaseProductTypeID = " + SBaseProductTypeID + " OR BaseProductTypeID = " + NType + ")";
                        CmdString += " AND lim.UserType = " + (InternalUser ? "1" : "0");
                        c = new SqlCommand(CmdString, sqlConn);
                        c.CommandType = CommandType.Text;
                    }

                        // The reader is closed explicitly after the loop instead of by a using
                        // block; the connection is released when the using on sqlConn ends.
                        SqlDataReader rd = c.ExecuteReader();
                        while (rd.Read())
                            {
                                // ID, LimitationID and BackendName use direct casts, so those
                                // columns must be non-NULL int, int and string. The other columns
                                // go through Convert and are cast to their enums by number.
                                LimitationValue aVal = new LimitationValue((int)rd["ID"], (int)rd["LimitationID"], (string)rd["BackendName"]);
                                aVal.SeriesID = Convert.ToInt32(rd["SeriesID"]);
                                aVal.Shape = (WindowTypes)Convert.ToInt32(rd["ShapeID"]);
                                aVal.ProductType = (ProductTypes)Convert.ToInt32(rd["ProductTypeID"]);
                                aVal.BaseProductType = (ProductTypes)Convert.ToInt32(rd["BaseProductTypeID"]);
                                aVal.ProductConfiguration = (ProductConfigurations)Convert.ToInt32(rd["ProductConfigurationID"]);
                                aVal.Value = Convert.ToString(rd["LimitationValue"]);
                                aVal.LimitationType = (LimitationTypes)Convert.ToInt32(rd["LimitationType"]);
                                lvs.Add(aVal);
                            }
                            rd.Close();

                }
                    // Reached only on a cache miss; lvs is never null here, so the list is handed
                    // to the cache even when the query returned no rows.
                    m_LimValCache.AddData(lvs, CacheKey);
                    }
                    return (lvs);
        }
	}
                #endregion
  }
  #endregion
  }
