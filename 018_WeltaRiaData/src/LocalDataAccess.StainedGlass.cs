/*
 * Reads stained-glass catalog data (clusters, cluster types, glass pieces, bevel widths, unit
 * types and named dimension settings) from the local database into ArrayLists and Hashtables. Each
 * of these SG methods holds m_oLocker, swallows exceptions and returns whatever it had collected
 * before a failure. The file also offers generic table and single-field reads, and an NFRC rating
 * lookup. Every GetNFRCValues overload funnels into the eight-argument one. That overload gets a
 * per-window value dictionary from an in-memory cache, a RaptorDB disk store guarded by a global
 * mutex, or the database, then takes the first cached group whose answers match the window.
 */
using System;
using System.Data;
using System.Data.Common;
using System.IO;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Threading;
using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;
using WeltaRia;
using RaptorDB;

namespace WeltaRia.Data
{
	public partial class LocalDataAccess : IInternalDataAccess
	{
		#region SG Stuff

		/// <summary>
		/// Builds one ClusterPiece per SG_Clusters row, ordered by Name. A null sClusterType throws
		/// inside the try, so the caller gets an empty list. Each optional column has its own try,
		/// so a missing or bad column leaves that property at its default and the row is still
		/// added.
		/// </summary>
		public ArrayList GetSGClusterList(string sClusterType)
		{
			ArrayList aRetVal = new ArrayList();
			lock(m_oLocker)
			{
				try
				{
					DataSet oDS;
					string sSQL = "select * from SG_Clusters";

					// An empty sClusterType means no filter. The same check at the parameter step
					// keeps @Type in step with the SQL text.
					if(sClusterType.Length > 0)
					{
						sSQL = sSQL + " where Type = @Type";
					}
					sSQL = sSQL + " order by Name";

					using(DbCommand oCmd = DBFactory.GetCommand(m_ProviderType, sSQL, pplusConn))
					{
						oCmd.CommandType = CommandType.Text;
						if(sClusterType.Length > 0)
						{
							oCmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@Type", sClusterType));
						}

						using(var oAdp = DBFactory.GetDataAdapter(m_ProviderType, oCmd))
						{
							oDS = new DataSet();
							oAdp.Fill(oDS);

							if(oDS.Tables[0].Rows.Count > 0)
							{
								foreach(DataRow oRow in oDS.Tables[0].Rows)
								{
									ClusterPiece oPiece = new ClusterPiece();
									// ID is parsed outside any per-field try. A failure here jumps
									// to the outer catch, and the list holds only the rows read
									// before it.
									oPiece.FriendlyID = int.Parse(oRow["ID"].ToString());
									try
									{
										oPiece.Name = oRow["Name"].ToString();
									}
									catch
									{
									}
									try
									{
										oPiece.PartNumber = oRow["PartNumber"].ToString();
									}
									catch
									{
										oPiece.PartNumber = "";
									}
									try
									{
										oPiece.Description = oRow["Description"].ToString();
									}
									catch
									{
										oPiece.Description = "";
									}

									try
									{
										if(!oRow["HasBevel"].Equals(DBNull.Value))
										{
											bool bTemp;
											// TryParse yields false for text it cannot parse, so
											// an unparsable HasBevel becomes false rather than
											// throwing.
											bool.TryParse(oRow["HasBevel"].ToString(), out bTemp);
											oPiece.HasBevel = bTemp;
										}
									}
									catch
									{
										oPiece.HasBevel = false;
									}

									try
									{
										if(!oRow["SolderCount"].Equals(DBNull.Value))
										{
											int iTemp;
											// An unparsable SolderCount yields 0 through TryParse.
											// A DBNull value skips the assignment and leaves the
											// ClusterPiece default.
											int.TryParse(oRow["SolderCount"].ToString(), out iTemp);
											oPiece.SolderCount = iTemp;
										}
									}
									catch
									{
										oPiece.SolderCount = 0;
									}

									try
									{
										if(!oRow["DXF"].Equals(DBNull.Value))
										{
											// The column bytes go through Zip.UnZipDataByte and
											// the result is stored. A DBNull value, a cast failure
											// or an unzip failure leaves DXF unset.
											oPiece.DXF = Zip.UnZipDataByte((byte[]) oRow["DXF"]);
										}
									}
									catch
									{
									}

									try
									{
										if(!oRow["DXFImage"].Equals(DBNull.Value))
										{
											byte[] oImgComp = Zip.UnZipDataByte((byte[]) oRow["DXFImage"]);
											if(oImgComp.Length > 0)
											{
												// The stream wraps the same buffer it then writes
												// into, so Write copies the data onto itself from
												// position 0. Position is reset so Bitmap reads from
												// the start. The stream is not disposed, and GDI+
												// needs a Bitmap's source stream open for the
												// image's lifetime.
												MemoryStream oMS = new MemoryStream(oImgComp, true);
												oMS.Write(oImgComp, 0, oImgComp.Length);
												oMS.Position = 0;
												oPiece.Image = new Bitmap(oMS);
											}
										}
									}
									catch
									{
									}

									aRetVal.Add(oPiece);
								}
							}
						}
					}
				}
				catch
				{
				}
			}
			return aRetVal;
		}

		/// <summary>
		/// Returns the ClusterTypes column as strings in the order the provider returns them, since
		/// the query has no ORDER BY. A DBNull value becomes an empty string through ToString.
		/// </summary>
		public ArrayList GetSGClusterTypes()
		{
			ArrayList aRetVal = new ArrayList();
			lock(m_oLocker)
			{
				try
				{
					DataSet oDS;
					string sSQL = "select * from SG_ClusterTypes";
					using(DbCommand oCmd = DBFactory.GetCommand(m_ProviderType, sSQL, pplusConn))
					{
						oCmd.CommandType = CommandType.Text;

						using(var oAdp = DBFactory.GetDataAdapter(m_ProviderType, oCmd))
						{
							oDS = new DataSet();
							oAdp.Fill(oDS);

							if(oDS.Tables[0].Rows.Count > 0)
							{
								foreach(DataRow oRow in oDS.Tables[0].Rows)
								{
									aRetVal.Add(oRow["ClusterTypes"].ToString());
								}
							}
						}
					}
				}
				catch
				{
				}
			}
			return aRetVal;
		}

		/// <summary>
		/// Builds one SGPiece per SG_Glass row, ordered by GlassID. GlassID, PartNumber and Name
		/// are read without their own try, so a failure on any of them ends the loop through the
		/// outer catch.
		/// </summary>
		public ArrayList GetStainedGlassList()
		{
			ArrayList aRetVal = new ArrayList();
			lock(m_oLocker)
			{
				try
				{
					DataSet oDS;
					string sSQL = "select * from SG_Glass order by GlassID";
					using(DbCommand oCmd = DBFactory.GetCommand(m_ProviderType, sSQL, pplusConn))
					{
						oCmd.CommandType = CommandType.Text;

						using(var oAdp = DBFactory.GetDataAdapter(m_ProviderType, oCmd))
						{
							oDS = new DataSet();
							oAdp.Fill(oDS);

							if(oDS.Tables[0].Rows.Count > 0)
							{
								foreach(DataRow oRow in oDS.Tables[0].Rows)
								{
									// fTemp is shared by the GrainDirection and Difficulty parses.
									// TryParse overwrites it with 0 on failure, so the property is
									// assigned only when a parse succeeds and otherwise keeps its
									// prior value.
									float fTemp = 0.0f;

									SGPiece oPiece = new SGPiece();
									oPiece.FriendlyID = int.Parse(oRow["GlassID"].ToString());
									oPiece.PartNumber = oRow["PartNumber"].ToString();
									try
									{
										if(!oRow["Thickness"].Equals(DBNull.Value))
										{
											oPiece.Thickness = oRow["Thickness"].ToString();
										}
									}
									catch
									{
									}

									try
									{
										if(!oRow["GlassImage"].Equals(DBNull.Value))
										{
											byte[] oImgComp = Zip.UnZipDataByte((byte[]) oRow["GlassImage"]);
											if(oImgComp.Length > 0)
											{
												MemoryStream oMS = new MemoryStream(oImgComp, true);
												oMS.Write(oImgComp, 0, oImgComp.Length);
												oMS.Position = 0;
												oPiece.Image = new Bitmap(oMS);
											}
										}
									}
									catch
									{
									}

									try
									{
										bool bTemp;
										// The HasBevel column feeds CanBevel. Unparsable text
										// leaves CanBevel unchanged instead of forcing false.
										if(!oRow["HasBevel"].Equals(DBNull.Value))
										{
											if(bool.TryParse(oRow["HasBevel"].ToString(), out bTemp))
											{
												oPiece.CanBevel = bTemp;
											}
										}
									}
									catch
									{
									}

									try
									{
										bool bTemp;
										if(!oRow["HasGrain"].Equals(DBNull.Value))
										{
											if(bool.TryParse(oRow["HasGrain"].ToString(), out bTemp))
											{
												oPiece.HasGrain = bTemp;
											}
										}
									}
									catch
									{
									}

									try
									{
										if(!oRow["GrainDirection"].Equals(DBNull.Value))
										{
											fTemp = oPiece.GrainDirection;
											// Example: the text "45" sets GrainDirection to 45,
											// while "abc" fails TryParse and GrainDirection stays
											// as it was.
											if(float.TryParse(oRow["GrainDirection"].ToString(), out fTemp))
											{
												oPiece.GrainDirection = fTemp;
											}
										}
									}
									catch
									{
									}

									try
									{
										if(!oRow["Description"].Equals(DBNull.Value))
										{
											oPiece.Description = oRow["Description"].ToString();
										}
									}
									catch
									{
									}

									try
									{
										if(!oRow["Difficulty"].Equals(DBNull.Value))
										{
											fTemp = oPiece.Difficulty;
											if(float.TryParse(oRow["Difficulty"].ToString(), out fTemp))
											{
												oPiece.Difficulty = fTemp;
											}
										}
									}
									catch
									{
									}

									try
									{
										if(!oRow["Color"].Equals(DBNull.Value))
										{
											oPiece.Color = oRow["Color"].ToString();
										}
									}
									catch
									{
									}

									try
									{
										// Texture is guarded with Columns.Contains, so a table
										// without that column is read without an exception. The
										// other columns depend on their try blocks instead.
										if(oRow.Table.Columns.Contains("Texture") && !oRow["Texture"].Equals(DBNull.Value))
										{
											oPiece.Texture = oRow["Texture"].ToString();
										}
									}
									catch
									{
									}

									// Name is read outside any per-field try. A table without a
									// Name column therefore throws on the first row, and the
									// method returns an empty list.
									if(!oRow["Name"].Equals(DBNull.Value))
									{
										oPiece.PartName = oRow["Name"].ToString();
									}

									aRetVal.Add(oPiece);
								}
							}
						}
					}
				}
				catch
				{
				}
			}
			return aRetVal;
		}

		/// <summary>
		/// Returns the Width column of SG_BevelWidth. A value that is not a string, including
		/// DBNull, fails the cast and adds "" instead, so the list has one entry per row.
		/// </summary>
		public ArrayList GetSGBevelWidthList()
		{
			ArrayList aRetVal = new ArrayList();
			lock(m_oLocker)
			{
				try
				{
					DataSet oDS;
					string sSQL = "SELECT * FROM SG_BevelWidth ";
					using(DbCommand oCmd = DBFactory.GetCommand(m_ProviderType, sSQL, pplusConn))
					{
						oCmd.CommandType = CommandType.Text;

						using(var oAdp = DBFactory.GetDataAdapter(m_ProviderType, oCmd))
						{
							oDS = new DataSet();
							oAdp.Fill(oDS);

							if(oDS.Tables[0].Rows.Count > 0)
							{
								foreach(DataRow oRow in oDS.Tables[0].Rows)
								{
									string sString = "";
									try
									{
										sString = (string) oRow["Width"];
									}
									catch
									{
									}
									aRetVal.Add(sString);
								}
							}
						}
					}
				}
				catch
				{
				}
			}
			return aRetVal;
		}

		/// <summary>
		/// Looks up DimensionValue by name, using type as both input and output. With no row it
		/// returns 0.0 and leaves type unchanged. For "TotalThickness" it returns 1.0 and puts the
		/// raw value in type. If that value is not a string, the cast throws after retVal is set,
		/// so the method still returns 1.0 and type keeps its input. Any other name parses each
		/// row, and the last row wins. Example: a value "0.25" returns 0.25 with type "0.25", while
		/// "abc" returns 0.0 with type "abc".
		/// </summary>
		public double GetSGDimension(ref string type)
		{
			double retVal = 0.0;

			lock(m_oLocker)
			{
				try
				{
					DataSet oDS = null;
					string sSQL = "SELECT SG_Dimension.DimensionValue FROM SG_Dimension WHERE (((SG_Dimension.Dimension)=@Dimension)) ";
					using(DbCommand oCmd = DBFactory.GetCommand(m_ProviderType, sSQL, pplusConn))
					{
						oCmd.CommandType = CommandType.Text;
						oCmd.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@Dimension", type));

						using(var oAdp = DBFactory.GetDataAdapter(m_ProviderType, oCmd))
						{
							oDS = new DataSet();
							oAdp.Fill(oDS);

							if(oDS.Tables[0].Rows.Count > 0)
							{
								if(type.Equals("TotalThickness"))
								{
									retVal = 1.0;
									type = (string) oDS.Tables[0].Rows[0].ItemArray.GetValue(0);
								}
								else
								{
									foreach(DataRow oChildRow in oDS.Tables[0].Rows)
									{
										type = oChildRow.ItemArray.GetValue(0).ToString();
										if(!double.TryParse(type, out retVal))
										{
											retVal = 0.0;
										}
									}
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
		/// Runs the UPDATE directly with ExecuteNonQuery. The adapter and the BuildCommand result
		/// are only created and disposed around the call. Returns true when at least one row
		/// changed. An unknown dimension name or an exception returns false, and no row is
		/// inserted.
		/// </summary>
		public bool SetSGDimension(string type, double dimensionvalue)
		{
			lock(m_oLocker)
			{
				int iRowCount = 0;

				try
				{
					string strUpdate = "UPDATE SG_Dimension SET DimensionValue = @DimensionValue WHERE Dimension = @Dimension";
					using(DbCommand updateCmd = DBFactory.GetCommand(m_ProviderType, strUpdate, pplusConn))
					using(var myDataAdapter = DBFactory.GetDataAdapter(m_ProviderType, updateCmd))
					{
						myDataAdapter.UpdateCommand = updateCmd;
						myDataAdapter.UpdateCommand.CommandType = CommandType.Text;
						myDataAdapter.UpdateCommand.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@DimensionValue", dimensionvalue));
						myDataAdapter.UpdateCommand.Parameters.Add(DBFactory.GetParameter(m_ProviderType, "@Dimension", type));
						using(DBFactory.BuildCommand(m_ProviderType, myDataAdapter))
						{
							iRowCount = myDataAdapter.UpdateCommand.ExecuteNonQuery();
						}
					}
				}
				catch
				{
				}

				if(iRowCount > 0)
				{
					return true;
				}
				else
				{
					return false;
				}

			}
		}

		/// <summary>
		/// Obsolete with error set to true, so any call in source fails to compile. The body always
		/// returns false.
		/// </summary>
		[Obsolete("SaveSGConfiguration is no longer supported and will not save any changes.", true)]
		public bool SaveSGConfiguration(ref int iID, string sFamily, System.Drawing.Image oImg, string sXMLData, float fHeight, float fWidth, float fDim1, float fDim2, string sDescription)
		{
			return false;
		}

		/// <summary>
		/// Also a compile-time error to call. The body returns a new empty list.
		/// </summary>
		[Obsolete("GetSGConfiguration is no longer supported and will return an empty list.", true)]
		public ArrayList GetSGConfiguration()
		{
			return new ArrayList();
		}

		/// <summary>
		/// Reads DimensionValue of the VisibleLayers row. When no such row exists, Rows[0] throws
		/// inside the try and the method returns "".
		/// </summary>
		public string GetDefaultVisibleLayers()
		{
			string sValue = "";
			lock(m_oLocker)
			{

				try
				{
					DataSet oDS = null;
					string sSQL = "SELECT * FROM SG_Dimension WHERE (((SG_Dimension.Dimension)='VisibleLayers')) ";
					using(DbCommand oCmd = DBFactory.GetCommand(m_ProviderType, sSQL, pplusConn))
					{
						oCmd.CommandType = CommandType.Text;

						using(var oAdp = DBFactory.GetDataAdapter(m_ProviderType, oCmd))
						{
							oDS = new DataSet();
							oAdp.Fill(oDS);

							sValue = oDS.Tables[0].Rows[0]["DimensionValue"].ToString();
						}
					}
				}
				catch
				{
				}

			}
			return sValue;
		}

		/// <summary>
		/// Returns the DisplayName column of SG_UnitType. Values that are not strings become "",
		/// keeping one entry per row.
		/// </summary>
		public ArrayList GetSGUnitTypes()
		{
			ArrayList aRetVal = new ArrayList();
			lock(m_oLocker)
			{
				try
				{
					DataSet oDS;
					string sSQL = "SELECT * FROM SG_UnitType ";
					using(DbCommand oCmd = DBFactory.GetCommand(m_ProviderType, sSQL, pplusConn))
					{
						oCmd.CommandType = CommandType.Text;

						using(var oAdp = DBFactory.GetDataAdapter(m_ProviderType, oCmd))
						{
							oDS = new DataSet();
							oAdp.Fill(oDS);

							if(oDS.Tables[0].Rows.Count > 0)
							{
								foreach(DataRow oRow in oDS.Tables[0].Rows)
								{
									string sString = "";
									try
									{
										sString = (string) oRow["DisplayName"];
									}
									catch
									{
									}
									aRetVal.Add(sString);
								}
							}
						}
					}
				}
				catch
				{
				}
			}
			return aRetVal;
		}

		/// <summary>
		/// Maps each SG_Dimension row whose name ends in DisplayUnit (SQL LIKE '%DisplayUnit') to
		/// an int. The columns are taken by position: index 1 is the key and index 2 is the value,
		/// so the table's column order matters. A duplicate key or a non-integer value throws in
		/// Add or Parse, and only that row is skipped.
		/// </summary>
		public Hashtable GetSGDisplayUnits()
		{
			Hashtable aRetVal = new Hashtable(0);
			lock(m_oLocker)
			{
				try
				{
					DataSet oDS;
					string sSQL = "SELECT * FROM SG_Dimension WHERE (((SG_Dimension.Dimension) like '%DisplayUnit')) ";
					using(DbCommand oCmd = DBFactory.GetCommand(m_ProviderType, sSQL, pplusConn))
					{
						oCmd.CommandType = CommandType.Text;

						using(var oAdp = DBFactory.GetDataAdapter(m_ProviderType, oCmd))
						{
							oDS = new DataSet();
							oAdp.Fill(oDS);

							if(oDS.Tables[0].Rows.Count > 0)
							{
								aRetVal = new Hashtable(oDS.Tables[0].Rows.Count);
								foreach(DataRow oRow in oDS.Tables[0].Rows)
								{
									try
									{
										aRetVal.Add(oRow.ItemArray.GetValue(1).ToString(), int.Parse(oRow.ItemArray.GetValue(2).ToString()));
									}
									catch
									{
									}
								}
							}
						}
					}
				}
				catch
				{
				}
			}
			return aRetVal;
		}
		#endregion

		/// <summary>
		/// Only closeConnection false is accepted. True throws ArgumentException before any
		/// database work.
		/// </summary>
		public DataTable GetDataTable(string sTableName, out ArrayList oDataAdapter, bool closeConnection)
		{
			if(closeConnection == true)
			{
				throw new ArgumentException("closeConnection must be false when using local data access or mixed data access.", "closeConnection");
			}

			return GetDataTable(sTableName, out oDataAdapter);
		}

		/// <summary>
		/// Selects every row of the named table, whose name is put into the SQL as given. The
		/// adapter has BuildCommand applied to it before Fill. It is handed back through
		/// oDataAdapter and is not disposed here. Unlike the SG methods, this runs without
		/// m_oLocker. Any failure returns null, and oDataAdapter may already hold the adapter by
		/// then.
		/// </summary>
		public DataTable GetDataTable(string sTableName, out ArrayList oDataAdapter)
		{
			oDataAdapter = new ArrayList();

			try
			{
				string strSQL = "SELECT * FROM " + sTableName;
				// The command is not wrapped in using, because the adapter returned to the caller
				// still refers to it.
				DbCommand oCmd = DBFactory.GetCommand(m_ProviderType, strSQL, pplusConn);
				oCmd.CommandType = CommandType.Text;

				var oAdp = DBFactory.GetDataAdapter(m_ProviderType, oCmd);
				DBFactory.BuildCommand(m_ProviderType, oAdp);
				oDataAdapter.Add(oAdp);

				var oDS = new DataSet();
				oAdp.Fill(oDS);
				return oDS.Tables[0];
			}
			catch
			{
			}
			return null;
		}

		#region Not finished or completely implemented
        // The following methods do not seem to be implemented anywhere.
		public bool AddSGData(string AddTo, object EntryObj)
		{
			return false;
		}

		public bool RemoveSGData(string RemoveFrom, string EntryName)
		{
			return false;
		}

		public object GetSGEntries(string EntryName)
		{
			return null;
		}

		public object GetSGData(string EntryName)
		{
			return null;
		}

		public Image GetSGPicture(string EntryName)
		{
			return null;
		}

		public bool RenameSGData(string RenameAt, string EntryPath, string NewEntry)
		{
			return false;
		}

		#endregion
		/// <summary>
		/// FieldName, TableName, FilterField and Criteria are put into the SQL verbatim, so a text
		/// Criteria must carry its own quotes. SQL Server gets TOP 1 and SQLite gets LIMIT 1. Other
		/// providers return every matching row, but only the first is read. Returns null when no
		/// row matches or when execution throws. Command creation sits outside the try, so an
		/// exception there reaches the caller.
		/// </summary>
		public object GetFieldForTable(string FieldName, string TableName, string FilterField, string Criteria)
		{
			object oRetVal = null;

			string sSQL = "select ";
			if (m_ProviderType == DataProviderType.SqlServer)
			{
				sSQL += "TOP 1 ";
			}
			sSQL = sSQL + FieldName + " FROM " + TableName + " WHERE " + FilterField + " = " + Criteria;
			if (m_ProviderType == DataProviderType.SQLite)
			{
				sSQL += " LIMIT 1";
			}

			using (DbCommand cmd = DBFactory.GetCommand(m_ProviderType, sSQL, pplusConn))
			{
				cmd.CommandType = CommandType.Text;

				try
				{
					using (DbDataReader reader = cmd.ExecuteReader())
					{
						if (reader.Read())
							oRetVal = reader[FieldName];
					}
				}
				catch
				{
					oRetVal = null;
				}
			}
			return oRetVal;
		}

		/// <summary>
		/// Returns only UFactor. The other outputs are discarded, which is why one float and one
		/// string variable are each passed to several out parameters.
		/// </summary>
		public bool GetNFRCValues(object SourceWindow, out float UFactor)
		{
			float cr;
			string dummy;
            return GetNFRCValues(SourceWindow, out UFactor, out cr, out cr, out cr, out cr, out dummy, out dummy);
		}

        /// <summary>
        /// Passes the connection and m_oNFRCRatingsDynamicTableColumnList to the static helper,
        /// which produces the lookup dictionary.
        /// </summary>
        public Dictionary<NFRCFields, string> GetNFRCLookupDataForRow(NFRCAnswerValues perfRowData)
        {
            return DataAccessStatic.GetNFRCLookupDataForRow(pplusConn, perfRowData, m_oNFRCRatingsDynamicTableColumnList);
        }

        public bool GetNFRCValues(object SourceWindow, out float UFactor, out float CR, out float SHGC, out float VT, out float AL)
        {
            string dummy;
            return GetNFRCValues(SourceWindow, out UFactor, out CR, out SHGC, out VT, out AL, out dummy, out dummy);
        }

        public bool GetNFRCValues(object SourceWindow, out float UFactor, out float CR, out float SHGC, out float VT, out float AL, out string CPD)
        {
            string dummy;
            return GetNFRCValues(SourceWindow, out UFactor, out CR, out SHGC, out VT, out AL, out dummy, out CPD);
        }

        /// <summary>
        /// All outputs start at -1 or empty and are filled only when a group matches, which is also
        /// the only case that returns true. An empty or null lookup, no matching group, or a group
        /// ID missing from lookup all leave the defaults and return false. A SourceWindow that is
        /// not an AWindow throws InvalidCastException.
        /// </summary>
        public bool GetNFRCValues(object SourceWindow, out float UFactor, out float CR, out float SHGC, out float VT, out float AL, out string extraFields, out string CPD)
        {
            bool gotValues = false;

            UFactor = -1;
            CR = -1;
            SHGC = -1;
            VT = -1;
            AL = -1;
            extraFields = string.Empty;
            CPD = string.Empty;

            Dictionary<int, NFRCValue2> lookup = BuildNFRCValueList((AWindow)SourceWindow);

            if (lookup != null && lookup.Keys.Count > 0)
            {
                List<NFRCGroup2> groups = null;
                NFRCWindow key = new NFRCWindow((AWindow)SourceWindow);
                // Groups are cached per NFRCWindow key and built only on the first call for that
                // key. The match against the window's current answers still runs on every call.
                _NFRCGroupCache.TryGetValue(key, out groups);
                if (groups == null)
                {
                    int[] values = new int[lookup.Keys.Count];
                    lookup.Keys.CopyTo(values, 0);
                    groups = BuildNFRCGroupList(values);

                    // The join reorders the groups to follow the key order of lookup and drops
                    // groups whose ID is not a key. Its result replaces the built list before it
                    // is cached.
                    var uniqueGroups = (from groupID in values
                                        join nfrcGroup in groups on groupID equals nfrcGroup.GroupID
                                        select nfrcGroup).ToList();
                    if (uniqueGroups != null)
                        groups = uniqueGroups;

                    _NFRCGroupCache.Add(key, groups);
                }

                NFRCGroup2 selectedGroup = null;
                if (groups != null)
                {
                    // The first group whose answers match wins, so the order from the join sets
                    // the priority.
                    foreach (var group in groups)
                    {
                        if (group.MatchesWindowsCurrentAnswers(((AWindow)SourceWindow).QuestionGroups))
                        {
                            selectedGroup = group;
                            break;
                        }
                    }
                }

                NFRCValue2 selectedValue = null;
                if (selectedGroup != null && lookup.TryGetValue(selectedGroup.GroupID, out selectedValue))
                {
                    gotValues = true;
                    UFactor = selectedValue.UFactor;
                    CR = selectedValue.CR;
                    SHGC = selectedValue.SHGC;
                    VT = selectedValue.VT;
                    AL = selectedValue.AL;
                    extraFields = selectedValue.ExtraFields;
                    CPD = selectedValue.CPD;
                }
            }
            return gotValues;
        }

		/// <summary>
		/// Below DBSchemaVersions.NewNFRC_Schema this returns an empty dictionary, which makes
		/// GetNFRCValues return false. Otherwise results are cached per NFRCWindow, including empty
		/// ones, so a window is looked up on disk or in the database only once.
		/// </summary>
		private Dictionary<int, NFRCValue2> BuildNFRCValueList(AWindow SourceWindow)
		{
			Dictionary<int, NFRCValue2> cachedRetVal = new Dictionary<int, NFRCValue2>();

			//If we're using the new NFRC schema for NFRC ratings
			if (m_eCurrentSchemaVersion >= DBSchemaVersions.NewNFRC_Schema)
			{
				//Lookup values in database that match our current window
				NFRCWindow sourceWindow = new NFRCWindow(SourceWindow);
				if (_NFRCValueLookupCache.ContainsKey(sourceWindow))
				{
					cachedRetVal = _NFRCValueLookupCache[sourceWindow];
				}
				else
				{
				    // UseNfrcDiskCache picks the RaptorDB store, which falls back to the database
				    // on a miss, over a direct database read.
				    if (UseNfrcDiskCache())
				    {
				        cachedRetVal = GetNfrcValuesFromNoSql(sourceWindow);
				    }
				    else
				    {
				        cachedRetVal = GetNFRCValuesFromDatabase(sourceWindow);
				    }
				    _NFRCValueLookupCache.Add(sourceWindow, cachedRetVal);
				}
			}
			return cachedRetVal;
		}

	    /// <summary>
	    /// The store key is sourceWindow.ToString(). The byte array named key holds the serialized
	    /// value list. The read runs only if the global mutex exists and is acquired within
	    /// NFRC_MUTEX_TIMEOUT. A miss, a timeout or a read error falls through to the database, and
	    /// the database result is written back under the mutex. Errors are appended to
	    /// NFRC_VALUES_LOG.txt, a path relative to the working directory, and failures to write the
	    /// log are ignored.
	    /// </summary>
	    private NFRCValueList GetNfrcValuesFromNoSql(NFRCWindow sourceWindow)
	    {
		    NFRCValueList retVal = null;
		    string sNoSqlPath = Path.Combine(PKMDBPath, @"NFRC\Values");
		    using (Mutex lookupMutex = CreateGlobalMutex(NFRC_VALUES_MUTEX))
			{
			    if (lookupMutex != null && lookupMutex.WaitOne(NFRC_MUTEX_TIMEOUT))
			    {
			        try
			        {
			            using (var noSql = new RaptorDBString32(sNoSqlPath, false, false, true))
			            {
			                try
			                {
			                    byte[] key;
			                    if (noSql.Get(sourceWindow.ToString(), out key))
			                    {
			                        retVal = NFRCValueList.LoadSerialization(key);
			                    }
			                }
			                catch (Exception ex)
			                {
			                    try
			                    {
			                        using (var errorLog = new StreamWriter("NFRC_VALUES_LOG.txt", true))
			                        {
			                            errorLog.WriteLine("[{0}] Error retrieving key: {1}", DateTime.Now, sourceWindow);
			                            errorLog.WriteLine(ex.ToString());
			                        }
			                    }
			                    catch {}    
			                }
			            }
			        }
			        finally
			        {
			            // ReleaseMutex sits in finally inside the WaitOne branch, so it runs only
			            // when the mutex was acquired, even if opening the store throws.
			            lookupMutex.ReleaseMutex();
			        }
			    }
		    }
		    if (retVal == null)
		    {
		        // The database result is serialized before waiting for the mutex, which keeps that
		        // work outside the locked section. On a timeout nothing is written, but the
		        // database result is still returned.
		        retVal = GetNFRCValuesFromDatabase(sourceWindow);
		        using (Mutex insertMutex = CreateGlobalMutex(NFRC_VALUES_MUTEX))
		        {
			        if (insertMutex != null)
			        {
			            var key = retVal.GetBinarySerialization();
			            if (insertMutex.WaitOne(NFRC_MUTEX_TIMEOUT))
			            {
			                try
			                {
			                    using (var noSql = new RaptorDBString32(sNoSqlPath, false, false, false))
			                    {
			                        try
			                        {
			                            // Shutdown shares the try with Set, so if Set throws,
			                            // Shutdown is skipped and the error is logged instead.
			                            noSql.Set(sourceWindow.ToString(), key);
			                            noSql.Shutdown();
			                        }
			                        catch (Exception ex)
			                        {
			                            try
			                            {
			                                using (var errorLog = new StreamWriter("NFRC_VALUES_LOG.txt", true))
			                                {
			                                    errorLog.WriteLine("[{0}] Error inserting key: {1}", DateTime.Now, sourceWindow.ToString());
			                                    errorLog.WriteLine(ex.ToString());
			                                }
			                            }
			                            catch {}
			                        }
			                    }
			                    
			                }
			                finally
			                {
			                    insertMutex.ReleaseMutex();
			                }
			            }
			        }
		        }
		    }
		    return retVal;
	    }
    }
}
