/*
 * Reads and writes the stained-glass tables of a SQL Server database: lookup lists for clusters,
 * glass, dimensions, unit types and bevel widths, plus a tree of SG_Database rows whose ID is a
 * backslash-joined path and whose Entries column lists child names. The SG methods hold the shared
 * m_sLocker, open connections through GetSQLConnection and mostly swallow errors, returning empty
 * lists, zero, false or null. Compressed columns pass through Zip before parsing or becoming
 * Bitmaps. GetSGEntries caches tree nodes per path; the add, remove and rename methods drop that
 * cache before writing, and renaming is an add followed by a remove.
 */
using System;
using System.Collections;
using System.Configuration;
using System.Data;
using System.Security.Cryptography;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary;
using WeltaRia;
using System.Collections.Generic;
using System.Linq;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace WeltaRia.Data
{
    public partial class RemoteDataAccess: IInternalDataAccess
	{
        #region StainGlass Methods
        /// <summary>
        /// Builds a ClusterPiece per SG_Clusters row, sorted by Name. An empty sClusterType skips
        /// the WHERE clause and returns every cluster; otherwise only rows whose Type matches come
        /// back. A failure anywhere in the outer try, including a null sClusterType at the Length
        /// check, is swallowed and the list built so far is returned.
        /// </summary>
        public ArrayList GetSGClusterList(string sClusterType)
        {
            ArrayList oReturned = new ArrayList();
            // Taken around the whole query and row conversion, so the SG methods sharing m_sLocker
            // run one at a time.
            lock (m_sLocker)
            {
                try
                {
                    string query = "select * from SG_Clusters ";
                    // The same Length test guards both the WHERE text and the parameter below, so
                    // the @Type placeholder and its value are always added together.
                    if (sClusterType.Length > 0)
                    {
                        query += " where Type = @Type";
                    }
                    query += " order by Name";
                    using (SqlConnection conn = GetSQLConnection())
                    {
                        SqlCommand command = new SqlCommand(query, conn) { CommandType = CommandType.Text };
                        if (sClusterType.Length > 0)
                        {
                            command.Parameters.AddWithValue("@Type", sClusterType);
                        }
                        SqlDataAdapter adapter = new SqlDataAdapter(command);
                        DataSet data = new DataSet();

                        adapter.Fill(data, "SG_Clusters");

                        if (data.Tables[0].Rows.Count > 0)
                        {
                            foreach (DataRow dr in data.Tables[0].Rows)
                            {
                                ClusterPiece newPiece = new ClusterPiece();
                                // ID is parsed outside any inner try, so a row with a missing or
                                // non-numeric ID ends the loop through the outer catch, and only
                                // the rows before it are returned.
                                newPiece.FriendlyID = int.Parse(dr["ID"].ToString());

                                // Each optional column sits in its own try so a missing column or
                                // bad value only resets that one property: Name keeps its default,
                                // text fields fall back to empty string and numbers to 0 or false.
                                try { newPiece.Name = dr["Name"].ToString(); }
                                catch { }
                                try { newPiece.PartNumber = dr["PartNumber"].ToString(); }
                                catch { newPiece.PartNumber = ""; }
                                try { newPiece.Description = dr["Description"].ToString(); }
                                catch { newPiece.Description = ""; }
                                try { newPiece.HasBevel = bool.Parse(dr["HasBevel"].ToString()); }
                                catch { newPiece.HasBevel = false; }
                                try
                                {
                                    // int.Parse rejects decimals, so a stored value such as 12.5
                                    // for any of these counts falls into the catch and becomes 0.
                                    newPiece.SolderCount = int.Parse(dr["SolderCount"].ToString());
                                }
                                catch { newPiece.SolderCount = 0; }
                                try
                                {
                                    newPiece.GlassPieces = int.Parse(dr["GlassPieces"].ToString());
                                }
                                catch { newPiece.GlassPieces = 0; }

                                try
                                {
                                    newPiece.CamingTotalLength = int.Parse(dr["CamingTotalLength"].ToString());
                                }
                                catch { newPiece.CamingTotalLength = 0; }

                                try
                                {
                                    newPiece.CamingArchedPieces = int.Parse(dr["CamingArchedPieces"].ToString());
                                }
                                catch { newPiece.CamingArchedPieces = 0; }

                                try
                                {
                                    newPiece.CamingPieces = int.Parse(dr["CamingPieces"].ToString());
                                }
                                catch { newPiece.CamingPieces = 0; }

                                try
                                {
                                    // DXF is stored compressed; a NULL column fails the byte[]
                                    // cast and leaves DXF at its default.
                                    newPiece.DXF = Zip.UnZipDataByte(((byte[])dr["DXF"]));
                                }
                                catch
                                {
                                    
                                }
                                try
                                {
                                    //Load the cluster image from memory.
                                    byte[] memImage = Zip.UnZipDataByte(((byte[])dr["DXFImage"]));
                                    if (memImage.Length > 0)
                                    {
                                        // The writable MemoryStream wraps the buffer and Write
                                        // copies the bytes onto themselves, so the content is
                                        // unchanged and the position ends at the length; the
                                        // stream is not disposed because a Bitmap built from a
                                        // stream needs that stream for its lifetime.
                                        System.IO.MemoryStream ms = new System.IO.MemoryStream(memImage, true);
                                        ms.Write(memImage, 0, memImage.Length);
                                        newPiece.Image = new System.Drawing.Bitmap(ms);
                                    }
                                }
                                catch { }

                                oReturned.Add(newPiece);
                            }
                        }
                    }
                }
                catch
                {
                }
            }
            return oReturned;
        }

        /// <summary>
        /// Returns the ClusterTypes column of every SG_ClusterTypes row as strings, in whatever
        /// order the server returns them since the query has no ORDER BY; any error yields an empty
        /// list.
        /// </summary>
        public ArrayList GetSGClusterTypes()
        {
            ArrayList oReturned = new ArrayList();
            
            lock (m_sLocker)
            {
                try
                {
                    string query = "select * from SG_ClusterTypes ";
                    using (SqlConnection conn = GetSQLConnection())
                    {
                        SqlDataAdapter adapter = new SqlDataAdapter(new SqlCommand(query, conn) { CommandType = CommandType.Text });
                        DataSet data = new DataSet();

                        adapter.Fill(data, "SG_ClusterTypes");

                        if (data.Tables[0].Rows.Count > 0)
                        {
                            foreach (DataRow dr in data.Tables[0].Rows)
                            {
                                oReturned.Add(dr["ClusterTypes"].ToString());
                            }
                        }
                    }
                }
                catch
                {
                }
            }
            return oReturned;
        }


        /// <summary>
        /// Builds an SGPiece per SG_Glass row ordered by GlassID. GlassID, PartNumber and Name are
        /// read outside the inner try blocks, so a missing column or an unparsable GlassID stops
        /// the loop and returns only the rows already added; every other column is optional and is
        /// only assigned when non-NULL and valid.
        /// </summary>
        public ArrayList GetStainedGlassList()
        {
            ArrayList oReturned = new ArrayList();
            lock (m_sLocker)
            {
                try
                {
                    string query = @"select * from SG_Glass order by GlassID";
                    using (SqlConnection conn = GetSQLConnection())
                    {
                        SqlDataAdapter adapter = new SqlDataAdapter(new SqlCommand(query, conn) { CommandType = CommandType.Text });
                        DataSet data = new DataSet();

                        adapter.Fill(data, "SG_Glass");

                        if (data.Tables[0].Rows.Count > 0)
                        {
                            foreach (DataRow dr in data.Tables[0].Rows)
                            {
                                float temp = 0;
                                SGPiece newGlass = new SGPiece();
                                newGlass.FriendlyID = int.Parse(dr["GlassID"].ToString());
                                // A NULL PartNumber becomes an empty string here, since DBNull
                                // converts to empty text.
                                newGlass.PartNumber = dr["PartNumber"].ToString();
                                
                                try
                                {
                                    if (dr["Thickness"] != DBNull.Value)
                                    {
                                        newGlass.Thickness = dr["Thickness"].ToString();
                                    }
                                }
                                catch{}

                                try
                                {
                                    if (dr["GlassImage"] != DBNull.Value)
                                    {
                                        //Load the glass image from memory.
                                        byte[] memImage = Zip.UnZipDataByte(((byte[])dr["GlassImage"]));
                                        if (memImage.Length > 0)
                                        {
                                            System.IO.MemoryStream ms = new System.IO.MemoryStream(memImage, true);
                                            ms.Write(memImage, 0, memImage.Length);
                                            newGlass.Image = new System.Drawing.Bitmap(ms);
                                        }
                                    }
                                }
                                catch { }
                                try
                                {
                                    bool canBevel;
                                    // TryParse accepts only True or False in any letter case, so a
                                    // bit column read back as text parses, while values like 1 or
                                    // yes leave CanBevel unchanged.
                                    if ((dr["HasBevel"] != DBNull.Value) && Boolean.TryParse(dr["HasBevel"].ToString(), out canBevel))
                                        newGlass.CanBevel = canBevel;
                                }
                                catch { }
                                try
                                {
                                    bool hasGrain;
                                    if ((dr["HasGrain"] != DBNull.Value) && Boolean.TryParse(dr["HasGrain"].ToString(), out hasGrain))
                                        newGlass.HasGrain = hasGrain;
                                }
                                catch { }
                               
                                try
                                {
                                    if (dr["GrainDirection"] != DBNull.Value)
                                    {
                                        // Seeding temp with the current value does not survive a
                                        // failed parse, because TryParse sets its out argument to
                                        // 0 on failure; the property is kept only because the
                                        // assignment sits inside the if. For example abc leaves
                                        // GrainDirection as it was, while 45 sets it to 45.
                                        temp = newGlass.GrainDirection;
                                        if (float.TryParse(dr["GrainDirection"].ToString(), out temp))
                                            newGlass.GrainDirection = temp;
                                    }
                                }
                                catch { }  
                                try
                                {
                                    if (dr["Description"] != DBNull.Value)
                                    {
                                        newGlass.Description = dr["Description"].ToString();
                                    }
                                }
                                catch { }
                                try
                                {
                                    if (dr["Difficulty"] != DBNull.Value)
                                    {
                                        temp = newGlass.Difficulty;
                                        if (float.TryParse(dr["Difficulty"].ToString(), out temp))
                                            newGlass.Difficulty = temp;
                                    }
                                }
                                catch { }

                                try
                                {
                                    if (dr["Color"] != DBNull.Value)
                                    {
                                        newGlass.Color = dr["Color"].ToString();
                                    }
                                }
                                catch { }

                                try
                                {
                                    // Texture is the only column checked for existence first, so
                                    // tables without it still load; the other columns rely on
                                    // their try to skip a missing column.
                                    if (dr.Table.Columns.Contains("Texture") && dr["Texture"] != DBNull.Value)
                                    {
                                        newGlass.Texture = dr["Texture"].ToString();
                                    }
                                }
                                catch { }

                                // Name is outside any try: a table without a Name column throws
                                // here and ends the whole load through the outer catch.
                                if (dr["Name"] != DBNull.Value)
                                {
                                    newGlass.PartName = dr["Name"].ToString();
                                }
                                oReturned.Add(newGlass);
                            }
                        }
                    }
                }
                catch
                {
                }
            }
            return oReturned;
        }

        /// <summary>
        /// Looks up the SG_Dimension row whose Dimension equals type and returns its DimensionValue
        /// as a double. The ref argument is both key and result: passing Width with a stored 12.5
        /// returns 12.5 and leaves type as 12.5. With no match type is unchanged and the result is
        /// 0; with a non-numeric value type holds that text and the result is 0.
        /// </summary>
        public double GetSGDimension(ref string type)
        {
            double retVal=0;

            lock (m_sLocker)
            {
                try
                {
                    string query = "SELECT SG_Dimension.DimensionValue FROM SG_Dimension " +
                        "WHERE (((SG_Dimension.Dimension)=@Dimension)) ";

                    using (SqlConnection conn = GetSQLConnection())
                    {
                        SqlCommand command = new SqlCommand(query, conn) { CommandType = CommandType.Text };
                        // A null type is sent as an empty string, which matches only a row whose
                        // Dimension is empty.
                        command.Parameters.AddWithValue("@Dimension", type ?? string.Empty);
                        SqlDataAdapter adapter = new SqlDataAdapter(command);
                        DataSet data = new DataSet();

                        adapter.Fill(data, "SG_Dimension");

                        if (data.Tables[0].Rows.Count > 0)
                        {
                            // If several rows share the key, each overwrites type and retVal, so
                            // the last row read wins.
                            foreach (DataRow dr in data.Tables[0].Rows)
                            {
                                //the type came back as the display unit, the dimension.
                                type = dr.ItemArray[0].ToString();
                                if (!double.TryParse(type, out retVal))
                                    retVal = 0;
                            }
                        }
                    }
                }
                catch
                {
                }
            }
            return retVal;
        }

        /// <summary>
        /// Overwrites DimensionValue for the existing row named type and reports whether at least
        /// one row changed; it never inserts, so an unknown type returns false, as does any
        /// database error.
        /// </summary>
        public bool SetSGDimension(string type, double dimensionvalue)
        {
            int returnValue = 0;

            lock (m_sLocker)
            {
                try
                {
                    string sSQL = "UPDATE SG_Dimension SET DimensionValue = @DimensionValue WHERE Dimension = @Dimension";
                    using (SqlConnection conn = GetSQLConnection())
                    {
                        SqlCommand updateCmd = new SqlCommand(sSQL, conn) { CommandType = CommandType.Text };
                        // The adapter only carries the command: nothing is filled or updated
                        // through it, and the statement runs directly by ExecuteNonQuery on the
                        // connection from GetSQLConnection, which has to be open already since no
                        // Open call is made here.
                        SqlDataAdapter adapter = new SqlDataAdapter(updateCmd) { UpdateCommand = updateCmd };

                        adapter.UpdateCommand.Parameters.AddWithValue("@DimensionValue", dimensionvalue);
                        adapter.UpdateCommand.Parameters.AddWithValue("@Dimension", type ?? string.Empty);

                        returnValue = adapter.UpdateCommand.ExecuteNonQuery();
                    }
                }
                catch {}
            }
            if (returnValue > 0)
                return true;
            else
                return false;
        }

        /// <summary>
        /// Maps each SG_Dimension row whose Dimension ends in DisplayUnit to an int, taking the key
        /// from the second column and the value from the third by position, so a change in column
        /// order changes the result. With no matching rows an empty table of capacity 0 is
        /// returned.
        /// </summary>
        public Hashtable GetSGDisplayUnits()
        {
            Hashtable retVal = new Hashtable(0);

            lock (m_sLocker)
            {
                try
                {
                    // The LIKE pattern has a leading % only, so any name ending in DisplayUnit
                    // matches, for example LengthDisplayUnit.
                    string query = "SELECT * FROM SG_Dimension " +
                        "WHERE (((SG_Dimension.Dimension) like '%DisplayUnit')) ";

                    using (SqlConnection conn = GetSQLConnection())
                    {
                        SqlDataAdapter adapter = new SqlDataAdapter(new SqlCommand(query, conn) { CommandType = CommandType.Text });
                        DataSet data = new DataSet();

                        adapter.Fill(data, "SG_Dimension");

                        if (data.Tables[0].Rows.Count > 0)
                        {
                            retVal = new Hashtable(data.Tables[0].Rows.Count);
                            foreach (DataRow dr in data.Tables[0].Rows)
                            {
                                try
                                {
                                    // A duplicate key makes Hashtable.Add throw and a non-integer
                                    // value makes int.Parse throw; either way only that row is
                                    // skipped, and the first row read for a key is kept.
                                    retVal.Add(dr.ItemArray[1].ToString(), int.Parse(dr.ItemArray[2].ToString()));
                                }
                                catch
                                {
                                }
                            }
                        }
                    }
                }
                catch
                {
                }
            }
            return retVal;
        }

        /// <summary>
        /// Marked obsolete with the error flag set, so any call site fails to compile; the body
        /// only returns false.
        /// </summary>
        [Obsolete("SaveSGConfiguration is no longer supported and will not save any changes.", true)]
        public bool SaveSGConfiguration(ref int iID, string sFamily, System.Drawing.Image oImg, string sXMLData,
            float fHeight, float fWidth, float fDim1, float fDim2, string sDescription)
        {
            return false;
        }

        /// <summary>
        /// Returns the DisplayName of every SG_UnitType row in server order; one string is added
        /// per row even when the cast fails, so the list length always equals the row count.
        /// </summary>
        public ArrayList GetSGUnitTypes()
        {
            ArrayList retVal = new ArrayList();

            lock (m_sLocker)
            {
                try
                {
                    string query = "SELECT * FROM SG_UnitType ";

                    using (SqlConnection conn = GetSQLConnection())
                    {
                        SqlDataAdapter adapter = new SqlDataAdapter(new SqlCommand(query, conn) { CommandType = CommandType.Text });
                        DataSet data = new DataSet();

                        adapter.Fill(data, "SG_UnitType");

                        if (data.Tables[0].Rows.Count > 0)
                        {
                            foreach (DataRow dr in data.Tables[0].Rows)
                            {
                                string displayName = "";
                                try
                                {
                                    // A NULL or non-string DisplayName fails this direct cast and
                                    // the row is listed as an empty string.
                                    displayName = (string)dr["DisplayName"];
                                }
                                catch { }
                                retVal.Add(displayName);
                            }
                        }
                    }
                }
                catch
                {
                }
            }
            return retVal;
        }

        /// <summary>
        /// Returns the Width of every SG_BevelWidth row as text; as with the unit types, each row
        /// contributes exactly one entry.
        /// </summary>
        public ArrayList GetSGBevelWidthList()
        {
            ArrayList retVal = new ArrayList();
            
            lock (m_sLocker)
            {
                try
                {
                    string query = "SELECT * FROM SG_BevelWidth ";

                    using (SqlConnection conn = GetSQLConnection())
                    {
                        SqlDataAdapter adapter = new SqlDataAdapter(new SqlCommand(query, conn) { CommandType = CommandType.Text });
                        DataSet data = new DataSet();

                        adapter.Fill(data, "SG_BevelWidth");

                        if (data.Tables[0].Rows.Count > 0)
                        {
                            foreach (DataRow dr in data.Tables[0].Rows)
                            {
                                string value = "";
                                try
                                {
                                    // The direct string cast works only for a text column; a NULL
                                    // or a numeric Width gives an empty string instead of its
                                    // value.
                                    value = (string)dr["Width"];
                                }
                                catch { }
                                retVal.Add(value);
                            }
                        }
                    }
                }
                catch
                {
                }
            }
            return retVal;
        }

        /// <summary>
        /// Returns the DimensionValue of the VisibleLayers row in SG_Dimension, or an empty string
        /// when that row is missing, NULL or not text.
        /// </summary>
        public string GetDefaultVisibleLayers()
        {
            string retVal = "";

            lock (m_sLocker)
            {
                try
                {
                    string query = "SELECT * FROM SG_Dimension " +
                        "WHERE (((SG_Dimension.Dimension)='VisibleLayers')) ";

                    using (SqlConnection conn = GetSQLConnection())
                    {
                        SqlDataAdapter adapter = new SqlDataAdapter(new SqlCommand(query, conn) { CommandType = CommandType.Text });
                        DataSet data = new DataSet();

                        adapter.Fill(data, "SG_Dimension");
                        // Rows[0] throws when nothing matched, and the catch turns that into the
                        // empty default; with duplicate rows only the first one returned is used.
                        retVal = (string)((DataTable)data.Tables[0]).Rows[0]["DimensionValue"];
                    }
                }
                catch
                {
                }
            }
            return retVal;
        }

		#endregion

		#region Deffered Conversion
		/// <summary>
		/// Returns all the Deferred Conversion data for Centerpoint conversions including ID, Name and completion state
		/// </summary>
		private List<DeferredConversionData> GetDeferredConversionData()
		{
			// Reuses the instance field as the cache: the static loader fills it only while it is
			// null, so after the first successful call the same list object is returned without
			// another query.
			GetDeferredConversionData(GetSQLConnection(SQLConnectionTypes.Centerpoint), m_oAppConfig, ref m_lDeferredConversionData);
		    return m_lDeferredConversionData;
		}

		/// <summary>
		/// Loads all the Deferred Conversion data for Centerpoint conversions including ID, Name and completion state
		/// </summary>
		internal static void GetDeferredConversionData(SqlServerRetry centerPointRetry, ParadigmPlusAppConfig appConfig, ref List<DeferredConversionData> cachedDeferredConversionData)
		{
			// Does nothing when the cache already holds a list, even an empty one, so a caller
			// wanting fresh data has to set the reference to null first.
			if (cachedDeferredConversionData == null)
			{
                // Without a retry wrapper the cache becomes an empty list, and since that list is
                // non-null, later calls with the same cache reference will not query even once a
                // connection is available.
                if (centerPointRetry == null)
                {
                    cachedDeferredConversionData = new List<DeferredConversionData>();
                    return;
                }
				// ExecuteWithRetry runs the lambda and hands back its list; if it throws, the
				// assignment never happens and the cache stays null, so the next call tries again.
				cachedDeferredConversionData = centerPointRetry.ExecuteWithRetry(
					(centerpointConn) =>
						{
							// execute the SQL command
							SqlCommand command = new SqlCommand("GetDeferredConversionData", centerpointConn);
							command.CommandType = CommandType.StoredProcedure;
							command.CommandTimeout = appConfig.CommandTimeOut;

							// The list is created inside the lambda so each retry attempt starts
							// empty and rows from a failed attempt cannot be duplicated.
							var dataToReturn = new List<DeferredConversionData>();

							using (SqlDataReader dataReader = command.ExecuteReader())
							{
								while (dataReader.Read())
								{
									// Completed is cast straight to int before conversion, so it
									// has to be an integer column, and any non-zero value counts
									// as completed; ID is parsed from its text form.
									dataToReturn.Add(new DeferredConversionData
									{
										ID = int.Parse(dataReader["ID"].ToString()),
										Name = dataReader["Name"].ToString(),
										Completed = Convert.ToBoolean((int)dataReader["Completed"])
									});
								}
							}
							return dataToReturn;
						});
			}
		}
		#endregion

        #region Save/Load SG Configuration

        /// <summary>
        /// Obsolete with the error flag set like SaveSGConfiguration; the body returns a new empty
        /// list.
        /// </summary>
        [Obsolete("GetSGConfiguration is no longer supported and will return an empty list.", true)]
        public ArrayList GetSGConfiguration()
        {
            return new ArrayList();
        }

        #endregion

        #region GetDataTable

        /// <summary>
        /// Loads every row and column of the named table into a DataTable and hands back, through
        /// oDataAdapter, the adapter that filled it, with a SqlCommandBuilder attached so the
        /// caller can later push changes back with that adapter's Update. Any exception gives null.
        /// </summary>
        public DataTable GetDataTable(string sTableName, out ArrayList oDataAdapter, bool closeConnection)
		{
			oDataAdapter = new ArrayList();
			try
			{
				// sTableName goes into the SQL text itself rather than a parameter, so it has to
				// be a valid table name on its own; it also names the DataSet table used to find
				// the result.
				DataTable data = null;
				// create the select sql statement
				string query = "SELECT * FROM " + sTableName;
                SqlConnection conn = null;
                try
                {
                    conn = GetSQLConnection();

                    SqlDataAdapter adapter = new SqlDataAdapter(new SqlCommand(query, conn) { CommandType = CommandType.Text });

                    // The builder is never read again, but constructing it over the adapter is
                    // what lets the adapter generate INSERT, UPDATE and DELETE commands from the
                    // SELECT when Update is called.
                    SqlCommandBuilder builder = new SqlCommandBuilder(adapter);
                    // The adapter is added before Fill, so when Fill fails the method returns null
                    // while oDataAdapter still holds that adapter.
                    oDataAdapter.Add(adapter);
                    DataSet dataSet = new DataSet();
                    adapter.Fill(dataSet, sTableName);
                    data = dataSet.Tables[sTableName];
                }
                finally
                {
                    // Passing false leaves the connection open after return, and the caller's
                    // adapter keeps a reference to it through its SelectCommand.
                    if (closeConnection && conn != null)
                    {
                        conn.Dispose();
                    }
                }
				return data;
			}
			catch { }

			return null;
		}

		public DataTable GetDataTable(string sTableName, out ArrayList oDataAdapter)
		{
			// Same as the overload above with closeConnection true, so the connection is disposed
			// before returning.
			return GetDataTable(sTableName, out oDataAdapter, true);
		}

		#endregion

		#region SGData

        /// <summary>
        /// Adds newEntry as a child named newEntry.Name under the tree path AddTo: inserts a row
        /// whose ID is AddTo plus a backslash plus the name, then rewrites the parent row with that
        /// name appended to its Entries. Returns true only when both writes change a row. Errors
        /// from the seeding and the child insert are not caught here and reach the caller; only the
        /// parent update is guarded.
        /// </summary>
        public bool AddSGData(string AddTo, object EntryObj)
		{
            lock (m_sLocker)
            {
                // The cache is dropped before any change so a later GetSGEntries call re-reads the
                // tree from the table.
                _cachedSGEntries = null;
                
                // The cast throws InvalidCastException for any object that is not an SGDataNode.
                SGDataNode newEntry = (SGDataNode)EntryObj;
                bool _bRetVal = false;
                // The parent is read straight from the table, not the cache, and only its Entries
                // list is loaded.
                SGDataNode dirInfo = GetSGEntriesUncached(AddTo);
			    // if the entry doesn't exist then create it the database containing the class wasn't created anyway.
                if (dirInfo == null)
                {
                    using (SqlConnection conn = GetSQLConnection())
                    {
                        using (SqlCommand cmd = conn.CreateCommand())
                        {
                            // SELECT TOP 1 1 returns a row only if SG_Database has any row at all,
                            // so seeding happens only for an empty table; when rows exist but
                            // AddTo is not among them, dirInfo stays null and the method returns
                            // false.
                            cmd.CommandText = @"SELECT Top 1 1 FROM SG_Database ";
                            object exists = cmd.ExecuteScalar();
                            if (exists == null || exists == DBNull.Value)
                            {
                                // The in-memory parent is a fresh node named DATABASE with an
                                // empty Entries list, matching the root row inserted next.
                                dirInfo = new SGDataNode("DATABASE", "");
                                cmd.CommandText = @"INSERT INTO SG_Database (ID, Entries, SG, Picture) VALUES(@id,@entries,@sg,@pic)";
                                cmd.Parameters.AddWithValue("@id", "DATABASE");
                                cmd.Parameters.AddWithValue("@entries", Zip.ZipData(newEntry.GetEntriesSerialization()));
                                cmd.Parameters.AddWithValue("@sg", Zip.ZipData(newEntry.GetSGSerialization()));
                                // The root row stores newEntry's own entries and SG serialization
                                // with an empty, uncompressed picture, while the Entries list in
                                // dirInfo starts empty.
                                cmd.Parameters.AddWithValue("@pic", new byte[0]);
                                cmd.CommandType = CommandType.Text;
                                cmd.ExecuteNonQuery();
                            }
                        }
                    }
                }

                // The child is added only when a parent node exists, its DataExist flag is false
                // and there is an entry to add.
                if (dirInfo != null && !dirInfo.DataExist && newEntry != null)
                {
                    // For example AddTo DATABASE\Windows and name Arch give the ID
                    // DATABASE\Windows\Arch.
                    string strDirPath = AddTo + "\\" + newEntry.Name;

                    using (SqlConnection conn = GetSQLConnection())
                    {
                        using (SqlCommand cmd = conn.CreateCommand())
                        {
                            // check uniqense id
                            cmd.CommandText = @"select 1 from SG_Database where ID = @id";
                            // The @id parameter set for this existence check stays on the command
                            // and is reused by the INSERT below, which adds only the other three
                            // parameters; if a row with that ID already exists nothing is written
                            // and the result is false.
                            cmd.Parameters.AddWithValue("@id", strDirPath);
                            object oResult = cmd.ExecuteScalar();
                            if (oResult == null || oResult == DBNull.Value)
                            {
                                // update the parent entries list and save it to database
                                dirInfo.Entries.Add(newEntry.Name);
                                cmd.CommandText = @"INSERT INTO SG_Database (ID, Entries, SG, Picture) VALUES(@id,@entries,@sg,@pic)";
                                System.IO.MemoryStream ms = new System.IO.MemoryStream();
                                if (newEntry.Picture != null)
                                {
                                    // A null Picture leaves the stream empty, so an empty byte
                                    // array is compressed and stored; otherwise the image is saved
                                    // as a BMP.
                                    newEntry.Picture.Save(ms, System.Drawing.Imaging.ImageFormat.Bmp);
                                }
                                byte[] imgBytes = ms.ToArray();
                                cmd.Parameters.AddWithValue("@entries", Zip.ZipData(newEntry.GetEntriesSerialization()));
                                cmd.Parameters.AddWithValue("@sg", Zip.ZipData(newEntry.GetSGSerialization()));
                                cmd.Parameters.AddWithValue("@pic", Zip.ZipData(imgBytes));
                                cmd.CommandType = CommandType.Text;
                                if (cmd.ExecuteNonQuery() > 0)
                                {
                                    // save the parent
                                    try
                                    {
                                        // Parameters are cleared because the parent update needs a
                                        // different @id; the parent's SG and Picture columns are
                                        // overwritten with compressed empty strings, so parent
                                        // rows keep only their Entries list.
                                        cmd.CommandText = @"UPDATE SG_Database SET Entries = @entries, SG = @sg, Picture = @pic WHERE ID = @id";
                                        cmd.Parameters.Clear();
                                        cmd.Parameters.AddWithValue("@id", AddTo);
                                        cmd.Parameters.AddWithValue("@entries", Zip.ZipData(dirInfo.GetEntriesSerialization()));
                                        cmd.Parameters.AddWithValue("@sg", Zip.ZipData(""));
                                        cmd.Parameters.AddWithValue("@pic", Zip.ZipData(""));
                                        cmd.CommandType = CommandType.Text;
                                        if (cmd.ExecuteNonQuery() > 0)
                                        {
                                            _bRetVal = true;
                                        }
                                    }
                                    catch { }
                                }
                                // On any failure after the name was appended, it is taken off the
                                // local parent list again; the child row inserted above is not
                                // deleted here.
                                if (!_bRetVal)
                                {
                                    // revert the parent entries list
                                    dirInfo.Entries.Remove(newEntry.Name);
                                }
                            }
                        }
                    }
                }

                return _bRetVal;
            }
		}

        /// <summary>
        /// Deletes the row at EntryPath and takes its name out of the Entries list of the row at
        /// RemoveFrom, returning true only when that parent row is rewritten. Rows that still have
        /// sub-entries are left alone and give false. A parent listing a name whose row no longer
        /// exists is also repaired by dropping the name without any DELETE. Every error is caught
        /// and reported as false.
        /// </summary>
        public bool RemoveSGData(string RemoveFrom, string EntryPath)
		{
            bool _bRetVal = false;
            lock (m_sLocker)
            {
                _cachedSGEntries = null;
                SGDataNode dirInfo = GetSGEntriesUncached(RemoveFrom);
                SGDataNode info = GetSGEntriesUncached(EntryPath);
                try
                {
                    int iResults = 0;
                    // The DELETE runs only for a leaf entry that exists and whose name the parent
                    // list contains.
                    if (info != null && info.Entries.Count <= 0 && dirInfo != null && dirInfo.Entries.Contains(info.Name))
                    {
                        // remove the entry with no sub entries
                        using (SqlConnection conn = GetSQLConnection())
                        {
                            using (SqlCommand cmd = conn.CreateCommand())
                            {
                                cmd.CommandText = @"DELETE FROM SG_Database WHERE ID = @id";
                                cmd.Parameters.AddWithValue("@id", EntryPath);
                                cmd.CommandType = CommandType.Text;
                                iResults = cmd.ExecuteNonQuery();
                            }
                        }
                    }

                    // The child name is recovered by removing the parent prefix and backslash, for
                    // example RemoveFrom DATABASE\Windows and EntryPath DATABASE\Windows\Arch give
                    // Arch; Replace removes every occurrence of that prefix, not just a leading
                    // one.
                    string _strEntryName = EntryPath.Replace(RemoveFrom + "\\", string.Empty);
                    // The parent is rewritten after a successful delete, or when the entry row is
                    // missing but the parent still lists the name; in both cases dirInfo is known
                    // to be non-null.
                    if (iResults > 0 || (info == null && dirInfo != null && dirInfo.Entries.Contains(_strEntryName)))
                    {
                        // remove the entry from the parent if entry empty or not existing
                        dirInfo.Entries.Remove(_strEntryName);
                        int iTempResults = 0;
                        using (SqlConnection conn = GetSQLConnection())
                        {
                            using (SqlCommand cmd = conn.CreateCommand())
                            {
                                // removed entry, now update the parent
                                cmd.CommandText = @"UPDATE SG_Database SET Entries = @entries, SG = @sg, Picture = @pic WHERE ID = @id";
                                cmd.Parameters.AddWithValue("@id", RemoveFrom);
                                cmd.Parameters.AddWithValue("@entries", Zip.ZipData(dirInfo.GetEntriesSerialization()));
                                cmd.Parameters.AddWithValue("@sg", Zip.ZipData(""));
                                cmd.Parameters.AddWithValue("@pic", Zip.ZipData(""));
                                cmd.CommandType = CommandType.Text;
                                iTempResults = cmd.ExecuteNonQuery();
                            }
                        }
                        // Success needs the parent UPDATE to hit a row; a deleted child whose
                        // parent update affects nothing still returns false.
                        if (iTempResults > 0)
                        {
                            _bRetVal = true;
                        }
                    }
                }
                catch { }
            }
            return _bRetVal;
		}

        /// <summary>
        /// Returns the tree node at path from a per-path cache, reading it with
        /// GetSGEntriesUncached on a miss. A null path shares the empty-string key. Lookups that
        /// find no row are cached as null too, so a missing path keeps returning null without a
        /// query until AddSGData, RemoveSGData or RenameSGData clears the cache. Callers receive
        /// the cached instance itself, so changes they make to it show up for later callers.
        /// </summary>
        public object GetSGEntries(string path)
        {
            SGDataNode entries = null;
            lock (m_sLocker)
            {
                // TryGetValue succeeds for a cached null as well, which is returned as is.
                if (_cachedSGEntries != null && _cachedSGEntries.TryGetValue(path ?? string.Empty, out entries))
                {
                   
                    return entries;
                }
                entries = GetSGEntriesUncached(path);
                if (_cachedSGEntries == null)
                {
                    _cachedSGEntries = new Dictionary<string, SGDataNode>();
                }
                _cachedSGEntries[path ?? string.Empty] = entries;
            }
            return entries;
        }

        /// <summary>
        /// Reads and decompresses the Entries column of the row with ID path and returns a node
        /// holding only that sorted list, or null when the row is missing, the column cannot be
        /// decompressed, or it is empty. It takes no lock itself; the callers here call it while
        /// holding m_sLocker.
        /// </summary>
        private SGDataNode GetSGEntriesUncached(string path)
        {
			SGDataNode _oRetVal = null;
            try
            {
                using (SqlConnection conn = GetSQLConnection())
                {
                    using (SqlCommand command = new SqlCommand("select Entries from SG_Database where ID = @id", conn))
                    {
                        command.Parameters.AddWithValue("@id", path ?? string.Empty);
                        using (SqlDataReader dataReader = command.ExecuteReader())
                        {
                            if (dataReader.Read())
                            {
                                string sTemp = "";
                                try
                                {
                                    sTemp = Zip.UnZipData((byte[])dataReader[0]);
                                }
                                catch
                                {
                                }
                                if (sTemp.Length > 0)
                                {
                                    _oRetVal = new SGDataNode();
                                    _oRetVal.LoadEntriesSerialization(sTemp);
                                    // Entries are sorted with the list's default ordering after
                                    // loading, so callers see names in that order regardless of
                                    // how they were stored.
                                    _oRetVal.Entries.Sort();
                                }
                            }
                        }
                    }
                }
            }
            catch
            {
            }

            return _oRetVal;
        }

        /// <summary>
        /// Reads the SG, Picture and Entries columns of one row into a fresh node without touching
        /// the entries cache. The node is created once SG decompresses, even to an empty string;
        /// the picture is loaded only when SG is non-empty, and entries only when the node exists.
        /// A NULL or unreadable SG column leaves the result null, so entries are skipped too.
        /// </summary>
        public object GetSGData(string EntryPath)
        {
            SGDataNode _oRetVal = null;

            lock (m_sLocker)
            {
                try
                {
                    using (SqlConnection conn = GetSQLConnection())
                    {
                        using (SqlCommand command = conn.CreateCommand())
                        {
                            command.CommandText = @"select SG, Picture, Entries from SG_Database where ID = @id";
                            command.Parameters.AddWithValue("@id", EntryPath ?? string.Empty);
                            using (SqlDataReader dataReader = command.ExecuteReader())
                            {
                                if (dataReader.Read())
                                {
                                    string _sTemp = "";
                                    try
                                    {
                                        _sTemp = Zip.UnZipData((byte[])dataReader["SG"]);
                                        _oRetVal = new SGDataNode();
                                        if (_sTemp.Length > 0)
                                        {
                                            _oRetVal.LoadSGSerialization(_sTemp);
                                            try
                                            {
                                                // Picture errors are caught separately, so a bad
                                                // image still returns the node with its SG data.
                                                byte[] buffer = Zip.UnZipDataByte((byte[])dataReader["Picture"]);
                                                if (buffer.Length > 0)
                                                {
                                                    System.IO.MemoryStream ms = new System.IO.MemoryStream(buffer, true);
                                                    ms.Write(buffer, 0, buffer.Length);
                                                    _oRetVal.Picture = new System.Drawing.Bitmap(ms);
                                                }
                                            }
                                            catch { }
                                        }
                                    }
                                    catch { }
                                    try
                                    {
                                        _sTemp = Zip.UnZipData((byte[])dataReader["Entries"]);
                                        if (_oRetVal != null && _sTemp.Length > 0)
                                        {
                                            _oRetVal.LoadEntriesSerialization(_sTemp);
                                        }
                                    }
                                    catch { }
                                }
                            }
                        }
                    }
                }
                catch
                {
                }
            }

			return _oRetVal;
		}

        /// <summary>
        /// Returns only the decompressed Picture of the row at EntryPath as a Bitmap, or null when
        /// the row is missing, the column is NULL or unreadable, or the decompressed data is empty;
        /// the stream stays undisposed for the Bitmap as in the other image loads.
        /// </summary>
        public System.Drawing.Image GetSGPicture(string EntryPath)
        {
            System.Drawing.Image _oRetVal = null;

            lock (m_sLocker)
            {
                try
                {
                    using (SqlConnection conn = GetSQLConnection())
                    {
                        using (SqlCommand command = new SqlCommand(@"select Picture from SG_Database where ID = @id", conn))
                        {
                            command.Parameters.AddWithValue("@id", EntryPath ?? string.Empty);
                            using (SqlDataReader dataReader = command.ExecuteReader())
                            {
                                if (dataReader.Read())
                                {
                                    try
                                    {
                                        byte[] buffer = Zip.UnZipDataByte((byte[])dataReader["Picture"]);
                                        if (buffer.Length > 0)
                                        {
                                            System.IO.MemoryStream ms = new System.IO.MemoryStream(buffer, true);
                                            ms.Write(buffer, 0, buffer.Length);
                                            _oRetVal = new System.Drawing.Bitmap(ms);
                                        }
                                    }
                                    catch { }
                                }
                            }
                        }
                    }
                }
                catch
                {
                }
            }

            return _oRetVal;
        }

        /// <summary>
        /// Renames a leaf entry by copying it under RenameAt with the name NewEntry through
        /// AddSGData, then deleting the old row through RemoveSGData. For example RenameAt
        /// DATABASE\Windows, EntryPath DATABASE\Windows\Arch and NewEntry Dome insert
        /// DATABASE\Windows\Dome with the same SG data and picture, then delete the Arch row and
        /// drop Arch from the parent list.
        /// </summary>
        public bool RenameSGData(string RenameAt, string EntryPath, string NewEntry)
		{
            lock (m_sLocker)
            {
                // The nested GetSGData, AddSGData and RemoveSGData calls take m_sLocker again,
                // which works because a C# lock is reentrant for the thread already holding it.
                _cachedSGEntries = null;
                bool _bRetVal = false;
                SGDataNode entryInfo = (SGDataNode)GetSGData(EntryPath);
                // Entries with sub-entries are not renamed, and a missing EntryPath gives false.
                if (entryInfo != null && entryInfo.Entries.Count <= 0)
                {
                    entryInfo.Name = NewEntry;
                    // The && means the old entry is removed only after the copy succeeds; if the
                    // removal then fails, both entries remain and the result is false.
                    if (AddSGData(RenameAt, entryInfo) && RemoveSGData(RenameAt, EntryPath))
                    {
                        _bRetVal = true;
                    }
                }
                return _bRetVal;
            }
		}

        #endregion
	}
}
