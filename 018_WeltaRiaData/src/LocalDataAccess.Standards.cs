/*
 * Reads stored window and window-set standards (name, size, hash value, row count across, group
 * and visibility) from the local database and turns each row into a Standard, collected in a
 * StandardList or returned singly. Each query runs inside lock(m_oLocker) on the shared connection
 * pplusConn and is wrapped in AddDebugTrace and EndDebugTrace calls. Differences between database
 * schemas are absorbed at run time: a narrower query is retried when the wider one fails, optional
 * columns are read inside try blocks, and m_eCurrentSchemaVersion decides whether group filters
 * can be used. Single-record lookups fall back to an empty string, 0, Guid.Empty or null when no
 * row matches.
 */
using System;
using System.Data;
using System.Data.Common;

using ZALDETIA.CommonLibrary;
using WeltaRia;

namespace WeltaRia.Data
{
	public partial class LocalDataAccess : WeltaRia.Data.IInternalDataAccess
	{

		/// <summary>
		/// Returns the correct effective date to use when retrieving
		/// a studyid or studyset id  (based on the setting by the user in
		/// the original call to GetVersionID).
		/// </summary>
		/// <returns></returns>
		public DateTime EffectiveOrCurrentDate
		{
			get
			{
				// DateTime.MinValue marks an effective date that was never set, so callers then
				// get today's date with a midnight time; any other stored value, past or future,
				// is returned unchanged.
				if (dtEffectiveDate ==DateTime.MinValue)
					return System.DateTime.Today;
				else
					return dtEffectiveDate;
			}
		}

		/// <summary>
		/// Builds one list from two tables: WindowBased standards from windowsetstandards, sorted
		/// by name and never filtered by group, then DimensionBased standards from
		/// windowsetstandards2, sorted by name and filtered by the excluded group names.
		/// Window-based entries therefore always come before dimension-based ones in the result.
		/// </summary>
		public ZALDETIAArrayList3 GetAllWindowSetStandards(int WSID, ZALDETIAArrayList ExcludedGroups)
		{
			lock(m_oLocker)
			{

				DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetAllWindowSetStandards");

				StandardList SL=new StandardList();
				Standard oSL;
				double dblvar;
				string cmdstr;

				//get excluded groups if any
				ZALDETIAArrayList oExcludedGroups=new ZALDETIAArrayList();
				// A null ExcludedGroups skips the lookup, so nothing is filtered later. Each name
				// is looked up within this WSID only; a name matching several rows adds every
				// group ID, and a name matching none adds nothing.
				if(ExcludedGroups!=null)
				{
					foreach(string cGroup in ExcludedGroups)
					{
						cmdstr = "select groupid from WindowSetStandardGroup where GroupName = @GroupName and WindowSetID = " + WSID.ToString();
						DataSet res;
						using(DbCommand cmd=ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType, cmdstr,pplusConn))
						{
							cmd.CommandType = CommandType.Text;
							DbParameter oGroupParam = cmd.CreateParameter();
							oGroupParam.ParameterName = "@GroupName";
							// A null group name is sent as an empty string, so the parameter
							// always carries a value.
							oGroupParam.Value = (object)cGroup ?? string.Empty;
							cmd.Parameters.Add(oGroupParam);
							using (DbDataAdapter da=ZALDETIA.LocalDataAccess.DBFactory.GetDataAdapter(m_ProviderType, cmd))
							{
						
								res=new DataSet();
								da.Fill(res);


								if(res.Tables[0].Rows.Count > 0)
								{
									foreach( DataRow r in res.Tables[0].Rows)
									{
										// The group ID is read as text and parsed into a Guid, so
										// the provider may return the column either as a Guid or
										// as a string.
										oExcludedGroups.Add ( new Guid(r[0].ToString()) );
									}
								}
							}
						}
					}					
				}


				// The wider query also asks for VisibleInConfigurator and numberwide. If running
				// it throws, the catch below retries with only the five core columns, and
				// extendedSQL records which of the two queries is feeding the reader.
				cmdstr = "select standardid, width, height, name, hashvalue, VisibleInConfigurator, numberwide from windowsetstandards where wsid = " + WSID.ToString() + " order by name";
				IDataReader myReader = null;
				using(DbCommand cmd=ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType, cmdstr,pplusConn))
				{
					cmd.CommandType = CommandType.Text;

					bool extendedSQL=false;

					try
					{
						// Setting extendedSQL only after ExecuteReader returns ensures the row
						// loop reads the two optional columns only when they were actually
						// selected.
						myReader=cmd.ExecuteReader();
						extendedSQL=true;
					}
					catch	//Missing table or column. 
					{
						cmd.CommandText = "select standardid, width, height, name, hashvalue from windowsetstandards where wsid = " + WSID.ToString() + " order by name";
						myReader=cmd.ExecuteReader();
					}
				
					// Disposes the reader whichever of the two queries produced it.
					using (myReader)
					{
				
						while(myReader.Read())
						{
							oSL = new Standard();
							// Sizes pass through double before becoming float, so a numeric column
							// returned as decimal, int or double is accepted. For example, a
							// decimal height of 36.5 becomes 36.5f.
							dblvar = Convert.ToDouble(myReader["height"]);
							oSL.Height = Convert.ToSingle(dblvar);
							dblvar = Convert.ToDouble(myReader["Width"]);
							oSL.Width = Convert.ToSingle(dblvar);
							oSL.ID = new System.Guid(myReader["StandardID"].ToString());
							oSL.Name = (string)myReader["Name"];
							oSL.standardType = StandardTypes.WindowBased;
							oSL.HashCode = Convert.ToInt32(myReader["HashValue"]);

							// VisibleInConfigurator value 1 gives true and any other number gives
							// false. A null leaves Visible at whatever a new Standard starts with.
							// If reading NumberWide or the visibility column throws, Visible is
							// set to true, and NumberWide stays unset when that read is the one
							// that failed.
							if(extendedSQL)
							{						
								try
								{
									oSL.NumberWide=Convert.ToInt32(myReader["NumberWide"]);
									//We need to allow nulls.
									if ((myReader["VisibleInConfigurator"] != System.DBNull.Value))
									{
										if (Convert.ToInt32(myReader["VisibleInConfigurator"]) == 1)
											oSL.Visible = true;
										else
											oSL.Visible = false;
									}
								}
								catch
								{
									oSL.Visible = true;
								}
							}
							else
							{
								//Column not in this DB schema version.
								oSL.Visible = true;
							}
                            SL.Add(oSL);
						}
					}					
				}



				//get extended typed standards
				try
				{
					// With excluded groups the filter becomes " and GroupID not in(g1,g2)", each
					// ID written in the provider's GUID literal syntax by GetGuidSyntax and
					// followed by a comma except the last. Any exception in this block is caught
					// and ignored, so a missing windowsetstandards2 table leaves the result with
					// only the window-based entries plus any rows already read.
					cmdstr = "select standardid, width, height, name, hashcode, numberwide from windowsetstandards2 where wsid = " + WSID.ToString();
					if(oExcludedGroups.Count > 0)
					{
						cmdstr = cmdstr + " and GroupID not in(";
						for(int x=0; x<oExcludedGroups.Count;x++)
						{
							// Each list item is converted to text and parsed back to a Guid before
							// it is formatted for the query.
							Guid gGroupID=new System.Guid(oExcludedGroups[x].ToString());

							if(x== oExcludedGroups.Count -1)
							{
								cmdstr = cmdstr + ZALDETIA.LocalDataAccess.DBFactory.GetGuidSyntax(m_ProviderType, gGroupID);
							}
							else
							{
								cmdstr = cmdstr + ZALDETIA.LocalDataAccess.DBFactory.GetGuidSyntax(m_ProviderType, gGroupID) + ",";

							}
						}						
						cmdstr = cmdstr + ")";
					}
					cmdstr = cmdstr + " order by name";

					using(DbCommand cmd=ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType, cmdstr,pplusConn))
					{
						cmd.CommandType = CommandType.Text;
						using(DbDataReader myReader2=cmd.ExecuteReader())
						{
				
							while(myReader2.Read())
							{
								oSL = new Standard();
								dblvar = Convert.ToDouble(myReader2["height"]);
								oSL.Height = System.Convert.ToSingle(dblvar);
								dblvar = Convert.ToDouble(myReader2["Width"]);
								oSL.Width = System.Convert.ToSingle (dblvar);
								oSL.ID = new System.Guid(myReader2["StandardID"].ToString());
								oSL.Name = (string)myReader2["Name"];
								oSL.standardType = StandardTypes.DimensionBased;
								oSL.HashCode = Convert.ToInt32(myReader2["HashCode"]);
								// Unlike the first table, NumberWide here is read without a guard,
								// because the query above always selects it.
								oSL.NumberWide=Convert.ToInt32(myReader2["NumberWide"]);
								// Set standards from windowsetstandards2 are always listed as
								// visible and are tagged DimensionBased, which tells them apart from
								// WindowBased entries with the same fields.
								oSL.Visible = true;
                                SL.Add(oSL);
							}
						}
					}
				}
				catch
				{
				}
				// Reached on both the normal path and the path where the dimension-based query
				// failed, because that failure is caught above.
				DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
				return SL;
			}
		}



		/// <summary>
		/// Returns the WindowID's of all windows that are defined from the specified WID.
		/// </summary>
		/// <param name="WID"> WindowID to use to get the windows.</param>
		/// <returns>Returns the standards sorted by name.</returns>
		public ZALDETIAArrayList3 GetAllWindowStandards(int WID)
		{
			// SELECT * lets the shared reader find GroupID and VisibleInConfigurator whenever the
			// table has them, without knowing the schema in advance.
			string CmdString="SELECT * FROM WindowStandards WHERE WindowStandards.WID = " + WID.ToString() + " ORDER BY WindowStandards.Name";
			return GetAllWindowStandards(CmdString);
		}

		/// <summary>
		/// Returns the WindowID's of all windows that are defined from the specified WID,
		/// Series, Product, Shape, Base, and Subproduct.
		/// </summary>
		/// <param name="WID"> WindowID to use to get the windows.</param>
		/// <returns>Returns the standards sorted by name.</returns>
		public ZALDETIAArrayList3 GetAllWindowStandards(int WID, int SeriesID, int ProductTypeID, int ShapeID, int BaseProductTypeID,int ProductConfigID)
		{
			// Only schemas at or after GrilleQuestionGroup have the WindowStandardGroups table to
			// join. Standards must match series, product type, shape and base product type
			// exactly, while a group with a NULL ProductConfigID matches every configuration.
			// Older schemas fall back to filtering by WID alone.
			if(this.m_eCurrentSchemaVersion>=DBSchemaVersions.GrilleQuestionGroup)
			{
				string CmdString="SELECT WindowStandards.* FROM WindowStandards INNER JOIN WindowStandardGroups on WindowStandardGroups.GroupID = WindowStandards.GroupID WHERE WindowStandards.WID = " + WID.ToString() + " AND WindowStandardGroups.SeriesID = " + SeriesID.ToString() + " AND WindowStandardGroups.ProductTypeID = " + ProductTypeID.ToString() + " AND WindowStandardGroups.ShapeID = " + ShapeID.ToString() + " AND WindowStandardGroups.BaseProductTypeID = " + BaseProductTypeID.ToString() + " AND (WindowStandardGroups.ProductConfigID = " + ProductConfigID.ToString() + " OR WindowStandardGroups.ProductConfigID IS NULL) ORDER BY WindowStandards.Name";
				return GetAllWindowStandards(CmdString);
			}
			else
			{
				// Ignore everything except WID
				return GetAllWindowStandards(WID);
			}
		}


		/// <summary>
		/// Shared row reader for both GetAllWindowStandards overloads: it runs the given SQL, fills
		/// a DataSet and maps each row to a Standard in query order. standardType is not set here,
		/// so it keeps the Standard default. An empty result returns an empty list.
		/// </summary>
		private ZALDETIAArrayList3 GetAllWindowStandards(string CmdString)
		{
			lock(m_oLocker)
			{
				DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetAllWindowStandards");

				DataSet myDS;

				StandardList SL=new StandardList();
				Standard oSL;
				double dblvar;
				
				using(DbCommand cmd=ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType,CmdString,pplusConn))
				{
					cmd.CommandType = CommandType.Text;
					using(DbDataAdapter myAdapter=ZALDETIA.LocalDataAccess.DBFactory.GetDataAdapter(m_ProviderType,cmd))
					{
						myDS=new DataSet();
						myAdapter.Fill(myDS);
						if(myDS.Tables[0].Rows.Count > 0)
						{
							foreach(DataRow drow in myDS.Tables[0].Rows)
							{
								oSL = new Standard();
								dblvar = Convert.ToDouble(drow["height"]);
								oSL.Height = System.Convert.ToSingle(dblvar);
								dblvar = Convert.ToDouble(drow["Width"]);
								oSL.Width = System.Convert.ToSingle(dblvar);
								oSL.ID = new System.Guid(drow["StandardID"].ToString());
								oSL.Name = (string)drow["Name"];
								// The hash comes from HashValue here, while windowsetstandards2
								// rows use a column named HashCode.
								oSL.HashCode = Convert.ToInt32(drow["HashValue"]);

								try
								{						
									// GroupID and visibility are optional columns. If either is
									// missing or GroupID cannot be parsed as a Guid, Visible
									// becomes true, and GroupID keeps its default when it is the
									// read that failed. A null visibility value leaves Visible at
									// its default.
									oSL.GroupID =  new System.Guid(drow["GroupID"].ToString());
									//We need to allow nulls.
									if ((drow["VisibleInConfigurator"] != System.DBNull.Value))
									{
										if (Convert.ToInt32(drow["VisibleInConfigurator"]) == 1)
											oSL.Visible = true;
										else
											oSL.Visible = false;
									}
								}
								catch
								{
									oSL.Visible = true;
								}
                                SL.Add(oSL);
							}
						}					
					}
				}
				DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
				return SL;
			}
		}
		
		
		public Guid AddWindowSetStandard(System.Guid StandardID, string Name, float Height, float Width, string Serialization, int HashValue,  int WSID, int NumberWide)
		{
			lock(m_oLocker)
			{
				throw new NotImplementedException("addwindowsetstandard is not implemented in local data access");
			}
		}

		public Guid EditWindowSetStandard(System.Guid StandardID, string Name, float Height, float Width, string Serialization, int HashValue,  int WSID, int NumberWide)
		{
			lock(m_oLocker)
			{
				throw new NotImplementedException("editwindowsetstandard is not implemented in local data access");
			}
		}

		public Guid AddWindowSetStandard2(System.Guid StandardID, string Name, float Height, float Width, int HashValue,  int WSID, int NumberWide, System.Guid GroupID)
		{
			lock(m_oLocker)
			{
				throw new NotImplementedException("addwindowsetstandard2 is not implemented in local data access");
			}
		}

		public Guid EditWindowSetStandard2(System.Guid StandardID, string Name, float Height, float Width, int HashValue, int WSID, int NumberWide, System.Guid GroupID)
		{
			lock(m_oLocker)
			{
				throw new NotImplementedException("editwindowsetstandard2 is not implemented in local data access");
			}
		}

		public void RenameWindowSetStandard(System.Guid StandardID, string Name)
		{
			lock(m_oLocker)
			{
				throw new NotImplementedException("renamewindowsetstandard is not implemented in local data access");
			}
		}


		public void DeleteWindowSetStandard(System.Guid StandardID)
		{
			lock(m_oLocker)
			{
				throw new NotImplementedException("deletewindowsetstandard is not implemented in local data access");
			}
		}





		public Guid AddWindowStandard(System.Guid StandardID, string Name, float Height, float Width, string Serialization, int HashValue, int WID, int WSID, System.Guid GroupID)
		{
			lock(m_oLocker)
			{
				throw new NotImplementedException("addwindowstandard is not implemented in local data access");
			}
		}

		public Guid EditWindowStandard(System.Guid StandardID, string Name, float Height, float Width, string Serialization, int HashValue, int WID, int WSID, System.Guid GroupID)
		{
			lock(m_oLocker)
			{
				throw new NotImplementedException("editwindowstandard is not implemented in local data access");
			}
		}

		public void RenameWindowStandard(System.Guid StandardID, string Name)
		{
			lock(m_oLocker)
			{
				throw new NotImplementedException("renamewindowstandard is not implemented in local data access");
			}
		}
		/// <summary>
		/// Returns the xml column of the first window-set standard whose ID matches, or an empty
		/// string when no row matches.
		/// </summary>
		public string GetWindowSetStandard(System.Guid StandardID)
		{
			lock(m_oLocker)
			{
				DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetWindowSetStandard");

				string retstr="";
				string cmdstr;
				DataSet myDS;
				// Guid.ToString writes the ID in its hyphenated 36-character form, quoted here as
				// a text literal for the comparison.
				cmdstr = "select xml from windowsetstandards where standardid = '" + StandardID.ToString() + "'";
				using(DbCommand cmd=ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType, cmdstr,pplusConn))
				{
					cmd.CommandType = CommandType.Text;
					using(DbDataAdapter myAdapter=ZALDETIA.LocalDataAccess.DBFactory.GetDataAdapter(m_ProviderType, cmd))
					{
						myDS=new DataSet();
						myAdapter.Fill(myDS);
						if(myDS.Tables[0].Rows.Count > 0)
						{
							retstr = (string)myDS.Tables[0].Rows[0][0];
						}					
					}
				}
				DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
				return retstr;
			}
		}

		[Obsolete]
		public string GetWindowSetStandard2(System.Guid StandardID)
		{
			throw new System.NotSupportedException();
		}

		/// <summary>
		/// Looks up one dimension-based standard in windowsetstandards2 and returns it as a
		/// Standard typed object, tagged DimensionBased with Visible true. Returns null when no row
		/// matches.
		/// </summary>
		public object GetWindowSetStandard2Class(System.Guid StandardID)
		{
			lock(m_oLocker)
			{
				DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetWindowSetStandard2Class");

				string cmdstr;
				DataSet myDS;
				Standard tmp=null;
				cmdstr = "select standardid, width, height, name, hashcode, numberwide from windowsetstandards2 where standardid = '" + StandardID.ToString() + "'";

				using(DbCommand cmd=ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType, cmdstr,pplusConn))
				{
						cmd.CommandType = CommandType.Text;
						using(DbDataAdapter myAdapter=ZALDETIA.LocalDataAccess.DBFactory.GetDataAdapter(m_ProviderType, cmd))
						{
						myDS=new DataSet();
						myAdapter.Fill(myDS);
						if(myDS.Tables[0].Rows.Count > 0)
						{
							foreach(DataRow drow in myDS.Tables[0].Rows)
							{
								// Builds a new Standard for each row and keeps the most recent one
								// as the result.
								tmp = new Standard();
								double dblvar = Convert.ToDouble(drow["height"]);
								tmp.Height = Convert.ToSingle(dblvar);
								dblvar = Convert.ToDouble(drow["Width"]);
								tmp.Width = Convert.ToSingle(dblvar);
								tmp.ID = new System.Guid(drow["StandardID"].ToString());
								tmp.Name = (string)drow["Name"];
								tmp.standardType = StandardTypes.DimensionBased;
								tmp.HashCode = Convert.ToInt32(drow["HashCode"]);
								tmp.NumberWide=Convert.ToInt32(drow["NumberWide"]);
								tmp.Visible = true;
							}
						}					
					}
				}
				DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
				return tmp;
			}
		}

		/// <summary>
		/// Same lookup as GetWindowSetStandard2Class but reads windowsetstandards and tags the
		/// result WindowBased. NumberWide is read unguarded, so this query needs the wider schema
		/// that GetAllWindowSetStandards can fall back from.
		/// </summary>
		public object GetWindowSetStandardClass(System.Guid StandardID)
		{
			lock(m_oLocker)
			{
				DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetWindowSetStandardClass");

				string cmdstr;
				DataSet myDS;
				Standard tmp=null;
				cmdstr = "select standardid, width, height, name, hashvalue, numberwide from windowsetstandards where standardid = '" + StandardID.ToString() + "'";

				using(DbCommand cmd=ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType, cmdstr,pplusConn))
				{
					cmd.CommandType = CommandType.Text;
					using(DbDataAdapter myAdapter=ZALDETIA.LocalDataAccess.DBFactory.GetDataAdapter(m_ProviderType, cmd))
					{
						myDS=new DataSet();
						myAdapter.Fill(myDS);
						if(myDS.Tables[0].Rows.Count > 0)
						{
							foreach(DataRow drow in myDS.Tables[0].Rows)
							{
								tmp = new Standard();
								double dblvar = Convert.ToDouble(drow["height"]);
								tmp.Height = Convert.ToSingle(dblvar);
								dblvar = Convert.ToDouble(drow["Width"]);
								tmp.Width = Convert.ToSingle(dblvar);
								tmp.ID = new System.Guid(drow["StandardID"].ToString());
								tmp.Name = (string)drow["Name"];
								tmp.standardType = StandardTypes.WindowBased;
								// This table names its hash column hashvalue, unlike the HashCode
								// column read from windowsetstandards2.
								tmp.HashCode = Convert.ToInt32(drow["hashvalue"]);
								tmp.NumberWide=Convert.ToInt32(drow["NumberWide"]);
								tmp.Visible = true;
							}
						}					
					}
				}
				DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
				return tmp;
			}
		}

		/// <summary>
		/// Returns the GroupID of a window standard, or Guid.Empty when the standard is not found.
		/// Only the first matching row is read.
		/// </summary>
		public Guid GetWindowStandardGroupID(System.Guid StandardID)
		{
			lock(m_oLocker)
			{
				DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetWindowStandardGroupID");

				string cmdstr;
				DataSet myDS;
				Guid retstr = System.Guid.Empty;
				cmdstr = "select GroupID from windowstandards where standardid = '" + StandardID.ToString() + "'";

				using(DbCommand cmd=ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType, cmdstr,pplusConn))
				{
					cmd.CommandType = CommandType.Text;
					using(DbDataAdapter myAdapter=ZALDETIA.LocalDataAccess.DBFactory.GetDataAdapter(m_ProviderType,cmd))
					{
						myDS=new DataSet();
						myAdapter.Fill(myDS);
						if(myDS.Tables[0].Rows.Count > 0)
						{
							// Going through ToString lets the column arrive as a Guid or as text
							// before it is parsed.
							retstr = new System.Guid(myDS.Tables[0].Rows[0][0].ToString());
						}					
					}
				}
				DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
				return retstr;
			}
		}


		/// <summary>
		/// Returns the xml column of the first window standard whose ID matches, or an empty string
		/// when none does.
		/// </summary>
		public string GetWindowStandard(System.Guid StandardID)
		{
			lock(m_oLocker)
			{
				DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetWindowStandard");

				string cmdstr;
				DataSet myDS;
				string retstr = "";
				cmdstr = "select xml from windowstandards where standardid = '" + StandardID.ToString() + "'";
				using(DbCommand cmd=ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType, cmdstr,pplusConn))
				{
					cmd.CommandType = CommandType.Text;
					using(DbDataAdapter myAdapter=ZALDETIA.LocalDataAccess.DBFactory.GetDataAdapter(m_ProviderType,cmd))
					{
				
						myDS=new DataSet();
						myAdapter.Fill(myDS);
						if(myDS.Tables[0].Rows.Count > 0)
						{
							retstr = (string)myDS.Tables[0].Rows[0][0];
						}
					}
				}
				DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
				return retstr;
			}
		}
		/// <summary>
		/// Returns the WSID stored on a window-set standard, or 0 when no row matches.
		/// Convert.ToInt32 accepts any numeric column type the provider returns.
		/// </summary>
		public int GetWindowsetStandardWSID(System.Guid StandardID)
		{
			lock(m_oLocker)
			{
				DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetWindowsetStandardWSID");

				string cmdstr;
				DataSet myDS;
				int retstr = 0;
				cmdstr = "select WSID from WindowSetStandards where StandardID = '" + StandardID.ToString() + "'";
				using(DbCommand cmd=ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType, cmdstr,pplusConn))
				{
					cmd.CommandType = CommandType.Text;
					using(DbDataAdapter myAdapter=ZALDETIA.LocalDataAccess.DBFactory.GetDataAdapter(m_ProviderType,cmd))
					{
						myDS=new DataSet();
						myAdapter.Fill(myDS);
						if(myDS.Tables[0].Rows.Count > 0)
						{
							retstr = Convert.ToInt32(myDS.Tables[0].Rows[0][0]);
						}					
					}
				}
				DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
				return retstr;
			}
		}
		/// <summary>
		/// Same as GetWindowsetStandardWSID but reads the WSID column of WindowStandards, for
		/// standards defined on a single window.
		/// </summary>
		public int GetStandardWSID(System.Guid StandardID)
		{
			lock(m_oLocker)
			{
				DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "GetStandardWSID");

				string cmdstr;
				DataSet myDS;
				int retstr = 0;
				cmdstr = "select WSID from WindowStandards where StandardID = '" + StandardID.ToString() + "'";
				using(DbCommand cmd=ZALDETIA.LocalDataAccess.DBFactory.GetCommand(m_ProviderType,cmdstr,pplusConn))
				{
					cmd.CommandType = CommandType.Text;
					using(DbDataAdapter myAdapter=ZALDETIA.LocalDataAccess.DBFactory.GetDataAdapter(m_ProviderType,cmd))
					{
						myDS=new DataSet();
						myAdapter.Fill(myDS);
						if(myDS.Tables[0].Rows.Count > 0)
						{
							retstr = Convert.ToInt32(myDS.Tables[0].Rows[0][0]);
						}					
					}
				}
				DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
				return retstr;
			}
		}

		public void DeleteWindowStandard(System.Guid StandardID)
		{
			lock(m_oLocker)
			{
				throw new NotImplementedException("deletewindowstandard is not implemented in local data access");
			}
		}

		#region private functions

		/// <summary>
		/// Passes the mull, WSID, orientation and product-group choice to DataAccessStatic,
		/// together with this instance's connection, schema version, client ID, segment code,
		/// product-group helper, translator settings and filter rules, so the static loader works
		/// from the same state as the other readers here.
		/// </summary>
		private void LoadExtensibleMullOptions(Mull mull, int WSID, MullOrientations type, bool bUseProductGroups, ZALDETIA.CommonLibrary.ProductGroups.ProductGroupKey oProductGroupKey)
		{
			DataAccessTraceHelper.AddDebugTrace(m_oAppConfig, m_cTracePrefix, "LoadExtensibleMullOptions");

			DataAccessStatic.LoadExtensibleMullOptions(mull, WSID, type, bUseProductGroups, oProductGroupKey, pplusConn,
				UsedProductGroupObjectFilterTypes, m_eCurrentSchemaVersion, m_gClientID, m_sBizSegmentCode, m_oProductGroupHelper,
				ProductGroups, m_bEnableTranslator, m_oTranslator, CentralizedProductFilterRules);
		
			DataAccessTraceHelper.EndDebugTrace(m_oAppConfig);
		}

		#endregion

	}
}
