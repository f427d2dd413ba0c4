/*
 * Loads master schedules, work-day checks, shift instances and per-workstation capacity figures
 * for the scheduling model from SQL Server. Each public query method chooses between two paths:
 * stored procedures with int keys, or inline parameterized SQL with Guid keys. Public methods take
 * string IDs, parse them with Convert.ToInt32 or new Guid depending on the mode flag, and hand off
 * to a private overload of the same name. The shift-instance capacity methods first load every
 * workstation of the shift through GetAllWorkStations and then run one capacity query per station,
 * all on the one schedulerConn opened in the constructor, so each reader is closed before the next
 * command runs. Stored-procedure paths report errors in an ErrorHandler dialog and return what
 * they gathered, while inline paths let exceptions reach the caller.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Collections;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.SchedulerNET;
using ZALDETIA.Errorhandler;
using System.Text;

namespace ZALDETIA.SchedulerNET.Modeling
{
	/// <summary>
	/// Data access for the scheduling model. When SchedulerConfiguration.UseFENMEROSchema is set, every
	/// call goes through stored procedures on the FENMERO connection and uses int IDs. Otherwise it
	/// runs inline parameterized SQL on the scheduler connection and uses Guid IDs. The public
	/// methods take IDs as strings and parse them into whichever type the current mode uses.
	/// </summary>
	public class ModelDataAccess: IDisposable
	{
		/// <summary>
		/// Opened in the constructor only when the FENMERO flag is off; in FENMERO mode it stays
		/// null.
		/// </summary>
		private System.Data.SqlClient.SqlConnection centerpointConn;
		/// <summary>
		/// The single connection every query in this class runs on. In FENMERO mode it comes from
		/// GetFENMEROConn and stays null if that failed; each stored-procedure call then fails
		/// inside its own try block and is reported through its own dialog.
		/// </summary>
		private System.Data.SqlClient.SqlConnection schedulerConn;
		/// <summary>
		/// Kept as passed to the constructor, even in FENMERO mode, where the open connection is
		/// built from the configuration's own connection string instead.
		/// </summary>
		private string m_sCenterpointConnectionString;
		private string m_sCalnovioConnectionString;
		/// <summary>
		/// Set by the constructor from the Database= entry of the scheduler connection string.
		/// Construction fails if it stays null or empty.
		/// </summary>
		private string m_sCalnovioDatabase;
		/// <summary>
		/// Set by the constructor from the Database= entry of the other connection string, under
		/// the same rule as the scheduler database name.
		/// </summary>
		private string m_sCenterpointDatabase;
		/// <summary>
		/// Copied once from the configuration in the constructor. Several methods read this copy
		/// and others read m_oSchedulerConfig.UseFENMEROSchema directly, so the two have to agree for
		/// the object's whole lifetime.
		/// </summary>
		private	bool m_bUseFENMEROSchema = false;
		/// <summary>
		/// Read by the mode checks that do not use the cached flag, by GetFENMEROConn for its
		/// connection string and by SetCommandTimeout for the stored-procedure timeout.
		/// </summary>
		private SchedulerConfiguration m_oSchedulerConfig;

		/// <summary>
		/// Both connection strings must contain a Database= entry in either mode, or the
		/// constructor throws after the connections have been opened. This holds even in FENMERO
		/// mode, where neither string is used to connect.
		/// </summary>
		public ModelDataAccess( string SchedulerConnectionString, string ConnectionString,
			SchedulerConfiguration SchConfig) 
		{
			m_oSchedulerConfig = SchConfig;
			// A null SchConfig makes this line throw NullReferenceException, so a configuration
			// object is required before anything else happens.
			m_bUseFENMEROSchema = m_oSchedulerConfig.UseFENMEROSchema;

			m_sCalnovioConnectionString = SchedulerConnectionString;
			m_sCenterpointConnectionString = ConnectionString;
			m_sCalnovioConnectionString = SchedulerConnectionString;

			// In FENMERO mode only schedulerConn is opened, from the configuration's FENMERO connection
			// string, and centerpointConn stays null. A failure to open is shown in a dialog
			// rather than thrown, so construction carries on with schedulerConn left null.
			if (m_oSchedulerConfig.UseFENMEROSchema)
			{
				try
				{
					//Open the connection to the FENMERO database
					schedulerConn = GetFENMEROConn();
				}
				catch(Exception exc)
				{
					ErrorHandler eh = new ErrorHandler(exc);
					eh.ShowDialog();
					eh.Dispose();
				}
			}
			else
			{
				//Open the connection to the Centerpoint database
				this.centerpointConn = new SqlConnection();
				// Unlike the FENMERO branch, a failure to open either connection here is not
				// caught and propagates out of the constructor.
				this.centerpointConn.ConnectionString = ConnectionString;
				this.centerpointConn.Open();

				//Open the connection to the Scheduler database
				this.schedulerConn = new SqlConnection();
				this.schedulerConn.ConnectionString = SchedulerConnectionString;
				this.schedulerConn.Open();
			}
			// Finds the database name by splitting on ';' and matching the prefix
			// case-insensitively. For "Server=s;Database=Sched;Integrated Security=true" the
			// section "Database=Sched" splits on '=' into two parts and yields "Sched". Only the
			// literal key database= at the very start of a section counts, so a section with a
			// leading space or the Initial Catalog keyword is not found.
			foreach (string sSection in ConnectionString.Split(';'))
			{
				string sParameter = sSection;
				if (sParameter.ToLower().StartsWith("database="))
				{
					string[] saParameter = sParameter.Split('=');
					// A value that itself contains '=' splits into more than two parts, so that
					// section is skipped and the search goes on with the later sections.
					if (saParameter.Length == 2)
					{
						this.m_sCenterpointDatabase = saParameter[1];
						break;
					}
				}
			}

			// Null means no section matched. An empty value comes from a section such as
			// "Database=", whose split gives two parts with an empty second one.
			if (this.m_sCenterpointDatabase == null ||
				this.m_sCenterpointDatabase.Length == 0)
			{
				throw new Exception("Could not parse Centerpoint database out of " +
					"connection string");
			}

			// Same parse as above, applied to the scheduler connection string.
			foreach (string sSection in SchedulerConnectionString.Split(';'))
			{
				string sParameter = sSection;
				if (sParameter.ToLower().StartsWith("database="))
				{
					string[] saParameter = sParameter.Split('=');
					if (saParameter.Length == 2)
					{
						this.m_sCalnovioDatabase = saParameter[1];
						break;
					}
				}
			}

			if (this.m_sCalnovioDatabase == null ||
				this.m_sCalnovioDatabase.Length == 0)
			{
				throw new Exception("Could not parse Calnovio database out of " +
					"connection string");
			}
		}

		/// <summary>
		/// Only the scheduler connection is released here. In FENMERO mode it is closed before it is
		/// disposed.
		/// </summary>
		public void Dispose()
		{
			if(m_bUseFENMEROSchema)
			{
				if (this.schedulerConn != null)
				{
					//Close Scheduler Connection
					this.schedulerConn.Close();
					this.schedulerConn.Dispose();
				}
			}
			else
			{
				//Close Scheduler Connection
				if (this.schedulerConn != null)
					this.schedulerConn.Dispose();
			}
		}

		/// <summary>
		/// Returns one MasterSchedule per row found for the given work order IDs. In FENMERO mode a
		/// database error is shown in a dialog and the rows read so far are returned. In the other
		/// mode the exception propagates to the caller.
		/// </summary>
		public virtual MasterScheduleList GetMasterScheduleForAssemblies(ArrayList Assemblies)
		{
			string sQuery;
			SqlCommand command;
			SqlDataReader reader = null;
			MasterScheduleList ShippingSchedule = new MasterScheduleList();
			// This placeholder is replaced for each row before it is added, so an empty result
			// returns an empty list rather than one default schedule.
			MasterSchedule sched = new MasterSchedule();
			
			if (m_oSchedulerConfig.UseFENMEROSchema)
			{
				// Use stored procedure instead of inline SQL
				try
				{
					// The stored procedure takes all IDs as one comma-separated string. For the
					// list [101, 205, 330] the loop builds "101,205,330", with no comma after the
					// last item. An empty list sends an empty string.
					string lstWorkOrderID = string.Empty;
					command = new SqlCommand("GetMasterScheduleForAssemblies", schedulerConn); 
					command.CommandType = CommandType.StoredProcedure;

					for(int i = 0; i < Assemblies.Count; i++)
					{
						string sAssemblySeqID = Convert.ToString(Assemblies[i]);
                        lstWorkOrderID = lstWorkOrderID + sAssemblySeqID;
						if(i != Assemblies.Count - 1)
							lstWorkOrderID = lstWorkOrderID + ',';
					}
					AddParams(ref command, "@WorkOrderIDList", SqlDbType.VarChar , lstWorkOrderID);
					SetCommandTimeout(ref command);
					reader = command.ExecuteReader();
                    
					while(reader.Read())
					{
						sched = new MasterSchedule();
						// Convert.ToInt32 accepts any numeric column type here. The direct casts
						// on LeadTime, ScheduleType and HasBatching need the procedure to return
						// int columns, or they throw InvalidCastException, which lands in the
						// dialog below.
						sched.ScheduleID = Convert.ToInt32(reader["MasterScheduleID"]);
						sched.Name = Convert.ToString(reader["Name"]);
						sched.LeadTime = (int)reader["LeadTime"];
						
						// When ScheduleType or HasBatching is NULL, the property keeps whatever
						// MasterSchedule assigns by default.
						if(reader["ScheduleType"] != System.DBNull.Value)
							sched.ScheduleType = (ScheduleTypes)((int)reader["ScheduleType"]);

						// Any non-zero int counts as true, so a value of 2 gives HasBatching =
						// true just as 1 does.
						if(reader["HasBatching"] != DBNull.Value)
							sched.HasBatching = Convert.ToBoolean((int)reader["HasBatching"]);

						//BinningAssembly & BinningClass
						if(reader["BinningAssembly"] != System.DBNull.Value)
							sched.BinningAssembly = Convert.ToString(reader["BinningAssembly"]);
						else
							sched.BinningAssembly = string.Empty;
						if(reader["BinningClass"] != System.DBNull.Value)
							sched.BinningClass = Convert.ToString(reader["BinningClass"]);
						else
							sched.BinningClass = string.Empty;

						#region Default View ID for the returned MasterSchedule
						// When there is no default view, both modes fall back to 0.
						if(reader["DefaultViewID"] != System.DBNull.Value)
							sched.DefaultViewID = (int)reader["DefaultViewID"];
						else
							sched.DefaultViewID = 0;
						#endregion

						// Sequence, BatchingAssembly and BatchingClass are not read on this path,
						// so FENMERO schedules keep MasterSchedule's defaults for them, unlike the
						// rows read by the inline path below.
						ShippingSchedule.Add(sched);
					}
				}
				catch(Exception exc)
				{
					ErrorHandler eh = new ErrorHandler(exc);
					eh.ShowDialog();
					eh.Dispose();
				}
				finally
				{
					// The reader is null when the command failed before ExecuteReader returned,
					// hence the check before closing.
					if (reader != null)
					{
						reader.Close(); 
						reader.Dispose(); 
					} 
				}
			}
			else
			{
                // Builds one named parameter per ID instead of splicing values into the text. For
                // three IDs the clause reads IN (@WorkOrderID0,@WorkOrderID1,@WorkOrderID2).
                // DISTINCT collapses the duplicate rows that appear when several requested work
                // orders map to the same schedule, and the rows come back ordered by lead time.
                sQuery = "SELECT distinct MSID, Name, LeadTime, BatchingAssembly, BatchingClass, ScheduleType, HasBatching, MasterSchedule.SequenceNumber, BinningAssembly, BinningClass, DefaultViewID " +
                    "FROM MasterSchedule inner join WorkOrderToMasterSchedule on " +
                "WorkOrderToMasterSchedule.MasterScheduleID = MasterSchedule.MSID " +
                            " where WorkOrderToMasterSchedule.WorkOrderID IN (";
				for(int i = 0; i < Assemblies.Count; i++)
				{
					sQuery = sQuery + "@WorkOrderID" + i.ToString();
					if(i != Assemblies.Count - 1)
						sQuery = sQuery + ",";
				}
				sQuery = sQuery + ") order by leadtime";

				command = new SqlCommand(sQuery, schedulerConn); 
				// Parameter names are rebuilt with the same index, so each placeholder written by
				// the loop above gets its value. The IDs are sent as VarChar text.
				for(int i = 0; i < Assemblies.Count; i++)
				{
					string sAssemblySeqID = Convert.ToString(Assemblies[i]);
					AddParams(ref command, "@WorkOrderID" + i.ToString(), SqlDbType.VarChar, sAssemblySeqID);
				}
				reader = command.ExecuteReader();

				while(reader.Read())
				{
					sched = new MasterSchedule();
					// MasterSchedule holds int IDs, so MSID is read as an int in either mode.
					if(m_bUseFENMEROSchema)
					{
						sched.ScheduleID = (int)reader["MSID"];
					}
					else
					{
						sched.ScheduleID = Convert.ToInt32(reader["MSID"]);
					}
					// Name and LeadTime are cast directly, so a NULL in either column throws
					// InvalidCastException to the caller.
					sched.Name = (string)reader["Name"];
					sched.LeadTime = (int)reader["LeadTime"];
					// NULL batching and binning fields become empty strings rather than null on
					// this path.
					if(reader["BatchingAssembly"] != System.DBNull.Value)
					{
						sched.BatchingAssembly = (string)reader["BatchingAssembly"];
					}
					else
					{
						sched.BatchingAssembly = "";
					}
					if(reader["BatchingClass"] != System.DBNull.Value)
					{
						sched.BatchingClass = (string)reader["BatchingClass"];
					}
					else
					{
						sched.BatchingClass = "";
					}

					if(reader["ScheduleType"] != System.DBNull.Value)
						sched.ScheduleType = (ScheduleTypes)((int)reader["ScheduleType"]);
					
					if(reader["HasBatching"] != DBNull.Value)
						sched.HasBatching = Convert.ToBoolean((int)reader["HasBatching"]);

					// SequenceNumber comes from the MasterSchedule table. When it is NULL,
					// Sequence keeps its default.
					if(reader["SequenceNumber"] != System.DBNull.Value)
						sched.Sequence = Convert.ToInt32(reader["SequenceNumber"]);

					if(reader["BinningAssembly"] != System.DBNull.Value)
						sched.BinningAssembly = Convert.ToString(reader["BinningAssembly"]);
					else
						sched.BinningAssembly = "";

					if(reader["BinningClass"] != System.DBNull.Value)
						sched.BinningClass = Convert.ToString(reader["BinningClass"]);
					else
						sched.BinningClass = "";

					if(reader["DefaultViewID"] != System.DBNull.Value)
						sched.DefaultViewID = (int)reader["DefaultViewID"];
					else
						sched.DefaultViewID = 0;

					ShippingSchedule.Add(sched);
				}

				// Closed before returning so that the shared connection is free for the next
				// command.
				reader.Close();
			}

			//Return shipping schedule object
			return ShippingSchedule;
		}

		/// <summary>
		/// A date is a work day when at least one matching calendar row with IsWorkDay = 1 comes
		/// back. In FENMERO mode an error is shown in a dialog and the method returns false.
		/// </summary>
		public virtual bool ValidWorkDay(DateTime Date)
		{
			// Starts false, so only a returned row can turn the answer into a work day.
			bool bReturn = false;
			string sSQL;
			SqlCommand command;
			SqlDataReader reader = null;

			 if (m_oSchedulerConfig.UseFENMEROSchema)
			{
				try
				{
					command = new SqlCommand("IsValidWorkDay", schedulerConn); 
					command.CommandType = CommandType.StoredProcedure;
					AddParams(ref command, "@Date", SqlDbType.DateTime , Date.ToShortDateString());
					SetCommandTimeout(ref command);
					reader = command.ExecuteReader();
					// Only the presence of a row matters here; none of its columns are read.
					if(reader.Read())
					{
						bReturn = true;
					}
				}
				catch(Exception exc)
				{
					ErrorHandler eh = new ErrorHandler(exc);
					eh.ShowDialog();
					eh.Dispose();
				}
				finally
				{
					if (reader != null)
					{
						reader.Close(); 
						reader.Dispose(); 
					} 
				}
			}
			else
			{
				//Create SQL and command objects
				sSQL = "select DayID " +
					"from WorkDayCalendar " +
					"where FullDate >= @Date " +
					"and FullDate <= @Date " + 
					"and IsWorkDay = 1";

				// The pair FullDate >= @Date and FullDate <= @Date is an equality test against
				// Date.Date. A time of day such as 14:30 on the passed value is dropped, and only
				// a calendar row whose FullDate equals midnight of that day can match. IsWorkDay =
				// 1 then decides whether that row counts.
				command = new SqlCommand(sSQL, schedulerConn); 
				AddParams(ref command, "@Date", SqlDbType.DateTime, Date.Date);

				//Get results
				reader = command.ExecuteReader();
				if(reader.Read())
				{
					bReturn = true;
				}
				reader.Close();
			}
			
			//Return result
			return bReturn;

		}

		/// <summary>
		/// Returns the work-in-process load per workstation for one master schedule, shift and
		/// date. Both IDs are parsed as int in FENMERO mode and as Guid otherwise, and a malformed
		/// string throws a FormatException here.
		/// </summary>
		public virtual WorkstationList GetWIPWorkCentersForSchedule(string MasterScheduleID, 
			System.DateTime SelectedDate, string ShiftID)
		{
			if (m_bUseFENMEROSchema)
			{
				return GetWIPWorkCentersForSchedule(Convert.ToInt32(MasterScheduleID), SelectedDate,
					Convert.ToInt32(ShiftID));
			}
			else
			{
				return GetWIPWorkCentersForSchedule(new Guid(MasterScheduleID), SelectedDate,
					new Guid(ShiftID));
			}
		}
		/// <summary>
		/// Each row becomes one Workstation whose CapacityUsed depends on the station's
		/// UseAssemblyCount flag. Errors go to a dialog, and the stations read so far are returned.
		/// </summary>
		private WorkstationList GetWIPWorkCentersForSchedule(int MasterScheduleID, DateTime SelectedDate, int ShiftID)
		{
			WorkstationList oWorkstation = new WorkstationList();

			SqlDataReader dr = null;
			SqlCommand command = null;

			try
			{
				command = new SqlCommand("GetWIPWorkCentersForSchedule", schedulerConn); 
				command.CommandType = CommandType.StoredProcedure;

				AddParams(ref command, "@MasterScheduleID", SqlDbType.Int , MasterScheduleID);
				AddParams(ref command, "@ShiftID", SqlDbType.Int , ShiftID);
				SetCommandTimeout(ref command);
				dr = command.ExecuteReader();

				while(dr.Read()) 
				{
					ZALDETIA.CommonLibrary.Scheduling.Workstation ws = new ZALDETIA.CommonLibrary.Scheduling.Workstation();

					//Load WorkstationList object
					ws.ID = (int)dr["ID"];
					// Name and Description are cast directly, so a NULL in either throws, which
					// ends the loop through the catch below. MaxCapacity goes through Convert and
					// accepts any numeric type.
					ws.Name = (string)dr["Name"];
					ws.Description = (string)dr["Description"];
					ws.MaxCapacity = Convert.ToDouble(dr["MaxCapacity"]);
					if(dr["UseAssemblyCount"] != DBNull.Value)
					{
                        ws.UseAssemblyCount = Convert.ToBoolean(dr["UseAssemblyCount"]);
					}
					// A count-based station takes AssmCount and any other takes UsedCap. When
					// UseAssemblyCount is NULL, the flag keeps its default and the choice follows
					// that default.
					if(ws.UseAssemblyCount)
					{
						if(dr["AssmCount"] != DBNull.Value)
						{
							ws.CapacityUsed = Convert.ToDouble(dr["AssmCount"]);
						}
					}
					else
					{
						if(dr["UsedCap"] != DBNull.Value)
						{
							ws.CapacityUsed = Convert.ToDouble(dr["UsedCap"]);
						}
					}

					#region DepartmentName
					if (dr["DepartmentName"] != DBNull.Value)
						ws.Dept = (string)dr["DepartmentName"];
					#endregion

					#region Capacity label
					if (dr["CapacityLabel"] != DBNull.Value)
						ws.CapacityLabel = (string)dr["CapacityLabel"];
					#endregion

					oWorkstation.Add(ws);
				}
			}
			catch(Exception exc)
			{
				ErrorHandler eh = new ErrorHandler(exc);
				eh.ShowDialog();
				eh.Dispose();
			}
			finally
			{
				if (dr != null)
				{
					dr.Close(); 
					dr.Dispose(); 
				} 
			}

			return oWorkstation;
		}
		/// <summary>
		/// Inline-SQL counterpart of the stored-procedure overload. No exception is caught here, so
		/// each one reaches the caller.
		/// </summary>
		private WorkstationList GetWIPWorkCentersForSchedule(Guid MasterScheduleID, 
			System.DateTime SelectedDate, Guid ShiftID)
		{
			WorkstationList oWorkstation = new WorkstationList();

			string SQLQuery;
			SqlCommand command = null;
			SqlDataReader dr;
			Workstation oWs;

			// Groups the processing assemblies of the schedule by workstation and returns, per
			// station, the summed CapacityUsed and the count of non-null CapacityUsed values. The
			// joins require a WorkstationShift row for the shift on the date, an assignment whose
			// StartDate is that day and whose StartShift is that shift, and a non-rejected
			// sequence. Stations with no such assignment do not appear at all. The status filter
			// is the AssemblyStatus.PROCESSING enum value written into the text as a number, not a
			// parameter.
			SQLQuery = "select distinct " + 
				"workstation.ID, " +
				"workstation.name, " + 
				"workstation.Description, " +
				"WorkstationShift.MaxCapacity, " + 
				"sum(AssemblyToWorkcenter.CapacityUsed) as usedcap, " +
				"workstation.UseAssemblyCount, " + 
				"Department.Name as DepartmentName, " +
				"count(AssemblyToWorkcenter.CapacityUsed) as AssmCount," + 
				"workstation.CapacityLabel " +
				"from MasterSchedule " +
				"inner join AssemblyToMasterSchedule on " +
				"MasterSchedule.MSID = AssemblyToMasterSchedule.MasterScheduleID " +
				"inner join AssemblyToWorkcenter on " +
				"AssemblyToWorkcenter.AssemblySequenceID = " +
				"AssemblyToMasterSchedule.AssemblySequenceID " +
				"inner join Workstation on " +
				"Workstation.ID = AssemblyToWorkcenter.WorkcenterID " +
				"inner join AssemblySequence on " +
				"AssemblyToWorkCenter.AssemblySequenceID = AssemblySequence.AssemblySequenceID " +
				"inner join WorkstationShift on " +
				"WorkstationShift.WorkstationID = AssemblyToWorkcenter.WorkcenterID " +
				"inner join ShiftInstance on " +
				"ShiftInstance.SIID = WorkstationShift.SIID " +
				"inner join WorkDayCalendar on " +
				"WorkDayCalendar.DayID = ShiftInstance.DayID " +
				"left outer join Department on " +
				"department.DeptID = workstation.deptid " +
				"where MasterSchedule.MSID = @MasterScheduleID " +
				"and ShiftInstance.ShiftID = @ShiftID " +
				"and WorkDayCalendar.FullDate >= @Date " +
				"and WorkDayCalendar.FullDate <= @Date " +
				"and AssemblyToWorkcenter.StartDate >= @Date " +
				"and AssemblyToWorkcenter.StartDate <= @Date " +
				"and AssemblyToWorkcenter.Status = " + 
				Convert.ToInt32(AssemblyStatus.PROCESSING) + " " +
				"and AssemblyToWorkcenter.StartShift = @ShiftID " +
				"and (AssemblySequence.Reject = 0 or AssemblySequence.Reject is null)";

			// The GROUP BY lists every non-aggregated select column, which SQL Server requires. A
			// column added to the select list has to be added here too.
			SQLQuery = SQLQuery + " group by workstation.ID, Workstation.Name, " + 
				"WorkstationShift.MaxCapacity, Workstation.Description, " +
				"workstation.UseAssemblyCount, Department.Name, workstation.CapacityLabel";

			command = new SqlCommand(SQLQuery, schedulerConn); 
			AddParams(ref command, "@MasterScheduleID", SqlDbType.UniqueIdentifier, MasterScheduleID);
			AddParams(ref command, "@ShiftID", SqlDbType.UniqueIdentifier, ShiftID);
			AddParams(ref command, "@Date", SqlDbType.DateTime, SelectedDate.Date);
			dr = command.ExecuteReader();

			while(dr.Read()) 
			{
				oWs = new Workstation();

				// Columns are read by ordinal, so the indexes must follow the select list: 3
				// MaxCapacity, 4 usedcap, 5 UseAssemblyCount, 6 DepartmentName, 7 AssmCount, 8
				// CapacityLabel. GetDouble and GetInt32 do no conversion, so the columns must be
				// exactly float and int, or InvalidCastException is thrown.
				oWs.ID  = dr.GetInt32(0);
				oWs.Name = dr.GetString(1);
				oWs.Description = dr.GetString(2);
				oWs.MaxCapacity = Convert.ToDouble(dr.GetDouble(3));
				if(!dr.IsDBNull(5))
				{
					oWs.UseAssemblyCount =  Convert.ToBoolean(dr.GetInt32(5));
				}
				// Example: three processing assemblies at the station with CapacityUsed 2.5, 1 and
				// 1.5 give usedcap 5 and AssmCount 3. A station flagged UseAssemblyCount reports
				// 3, and any other station reports 5.
				if(oWs.UseAssemblyCount)
				{
					if(!dr.IsDBNull(7))
					{
						oWs.CapacityUsed = Convert.ToDouble(dr.GetInt32(7));
					}
				}
				else
				{
					// SUM over values that are all NULL yields NULL, which leaves CapacityUsed at
					// its default.
					if(!dr.IsDBNull(4))
					{
						oWs.CapacityUsed = Convert.ToDouble(dr.GetDouble(4));
					}
				}
				// The department comes from a left outer join, so a station without a department
				// gets NULL here and keeps Dept unset.
				if(!dr.IsDBNull(6))
				{
					oWs.Dept = dr.GetString(6);
				}

				#region Capacity label
				if (!dr.IsDBNull(8))
					oWs.CapacityLabel = dr.GetString(8);
				#endregion

				oWorkstation.Add(oWs);
			}	

			dr.Close();

			return oWorkstation;
		}

		/// <summary>
		/// This SP gets all the WorkCenters for the particular ShiftInstance
		/// </summary>
		/// <param name="SelectedDate"></param>
		/// <param name="ShiftID"></param>
		/// <returns></returns>
		public virtual WorkstationList GetWIPWorkCentersForShiftInstance(System.DateTime SelectedDate, string ShiftID)
		{
			if (m_bUseFENMEROSchema)
			{
				return GetWIPWorkCentersForShiftInstance(SelectedDate,
					Convert.ToInt32(ShiftID));
			}
			else
			{
				return GetWIPWorkCentersForShiftInstance(SelectedDate,
					new Guid(ShiftID));
			}
		}

		/// <summary>
		/// Loads the shift's stations with their MaxCapacity, then asks the procedure once per
		/// station for the capacity in use on that date, and fills CapacityUsed in place. For ten
		/// stations that is eleven round trips.
		/// </summary>
		private WorkstationList GetWIPWorkCentersForShiftInstance(System.DateTime SelectedDate, int ShiftID)
		{
			WorkstationList oWorkstation = null;

			SqlDataReader dr = null;
			SqlCommand command = null;

			#region Update the oWorkstation collection with the capacity used for each station
			try
			{
				//Get All Stations for this ShiftInstance & put them in oWorkstation collection
				oWorkstation = GetAllWorkStations(ShiftID, SelectedDate);

				//Enumerate the Work Center Collection
				foreach(Workstation ws in oWorkstation)
				{
					// A fresh command per station starts with an empty parameter collection, so
					// the three parameters are added anew each time.
					command = new SqlCommand("GetWIPWorkCentersForShiftInstance", schedulerConn); 
					command.CommandType = CommandType.StoredProcedure;

					AddParams(ref command, "@ShiftID", SqlDbType.Int , ShiftID);
					// SelectedDate is sent with its time of day, unlike the inline overload, which
					// sends only SelectedDate.Date.
					AddParams(ref command, "@Date", SqlDbType.DateTime , SelectedDate);
					AddParams(ref command, "@WSID", SqlDbType.Int , ws.ID);

					SetCommandTimeout(ref command);
					dr = command.ExecuteReader();

					//Set the correct capacity used for the current station 
					if(dr.Read()) 
					{
						// Only the first row is used. With no row, the station keeps its
						// CapacityUsed, which is still the default because GetAllWorkStations does
						// not set it.
						if(ws.UseAssemblyCount)
						{
							if(dr["AssmCount"] != DBNull.Value)
							{
								ws.CapacityUsed = Convert.ToDouble(dr["AssmCount"]);
							}
						}
						else
						{
							if(dr["UsedCap"] != DBNull.Value)
							{
								ws.CapacityUsed = Convert.ToDouble(dr["UsedCap"]);
							}
						}
					}
					// Closed inside the loop because SqlClient allows only one open reader per
					// connection unless MARS is enabled, and the next station's command runs on
					// the same connection. The finally block closes the last reader again, which a
					// closed SqlDataReader tolerates.
					dr.Close();
				}
			}
			catch(Exception exc)
			{
				// A failure midway leaves earlier stations filled in and later ones at their
				// defaults, and the list is still returned.
				ErrorHandler eh = new ErrorHandler(exc);
				eh.ShowDialog();
				eh.Dispose();
			}
			finally
			{
				if (dr != null)
				{
					dr.Close(); 
					dr.Dispose(); 
				} 
			}
			#endregion
			return oWorkstation;
		}

		/// <summary>
		/// Same per-station pattern as the int overload, but with inline SQL and no try/catch, so a
		/// failure on any station throws to the caller and no list is returned.
		/// </summary>
		private WorkstationList GetWIPWorkCentersForShiftInstance(System.DateTime SelectedDate, 
			Guid ShiftID) 
		{
			#region Get all work stations for the Shift & retrieve their MaxCapacity column also
				// GetAllWorkStations closes its reader before returning, so the connection is free
				// for the per-station queries below.
				WorkstationList oWorkstation = GetAllWorkStations(ShiftID, SelectedDate);
			#endregion

			string SQLQuery;
			SqlCommand command = null;
			SqlDataReader reader;

			#region Update the oWorkstation collection with the capacity used for each Station
			//Enumerate the Work Center Collection
			foreach(Workstation ws in oWorkstation)
			{
				// Sums and counts the processing assemblies started at this station on this date
				// and shift. Grouping by MaxCapacity yields one row per distinct MaxCapacity among
				// the station's matching WorkstationShift rows, and only the first row is read.
				// With no matching assembly there is no row, so CapacityUsed is left as it is.
				SQLQuery = "select sum(AssemblyToWorkcenter.CapacityUsed) as usedcap, count(AssemblyToWorkcenter.CapacityUsed) as AssmCount " + 
					"from AssemblyToWorkcenter " +
					"inner join AssemblySequence on AssemblyToWorkCenter.AssemblySequenceID = AssemblySequence.AssemblySequenceID " +
					"inner join WorkstationShift on WorkstationShift.WorkstationID = AssemblyToWorkcenter.WorkcenterID " +
					"inner join ShiftInstance on ShiftInstance.SIID = WorkstationShift.SIID " +
					"inner join WorkDayCalendar on WorkDayCalendar.DayID = ShiftInstance.DayID " +
					"where ShiftInstance.ShiftID = @ShiftID " +
					"and WorkDayCalendar.FullDate >= @Date " +
					"and WorkDayCalendar.FullDate <= @Date " +
					"and AssemblyToWorkcenter.StartDate >= @Date " +
					"and AssemblyToWorkcenter.StartDate <= @Date " +
					"and AssemblyToWorkcenter.Status = " + Convert.ToInt32(AssemblyStatus.PROCESSING) + 
					/* Only assemblies started in this shift instance are counted,
					 * not those from the past.
					 */
                    " and AssemblyToWorkcenter.StartShift = @ShiftID " + 
					" and AssemblyToWorkCenter.WorkcenterID = @WorkcenterID " + 
					" and (AssemblySequence.Reject = 0 or AssemblySequence.Reject is null)";

				SQLQuery = SQLQuery + " group by WorkstationShift.MaxCapacity";

				// The SQL text is the same for every station; only the @WorkcenterID value changes
				// between iterations.
				command = new SqlCommand(SQLQuery, schedulerConn); 
				AddParams(ref command, "@ShiftID", SqlDbType.UniqueIdentifier, ShiftID);
				AddParams(ref command, "@Date", SqlDbType.DateTime, SelectedDate.Date);
				AddParams(ref command, "@WorkcenterID", SqlDbType.Int, ws.ID);

				reader = command.ExecuteReader();

				//Set the correct capacity used for the current station 
				if(reader.Read()) 
				{
					if(ws.UseAssemblyCount)
					{
						if(reader["AssmCount"] != DBNull.Value)
						{
							ws.CapacityUsed = Convert.ToDouble(reader["AssmCount"]);
						}
					}
					else
					{
						if(reader["usedcap"] != DBNull.Value)
						{
							ws.CapacityUsed = Convert.ToDouble(reader["usedcap"]);
						}
					}
				}
				reader.Close();
			}
			#endregion

			return oWorkstation;
		}
		/// <summary>
		/// This SP will retrieve the capacity for all the stations by shiftinstance.
		/// </summary>
		/// <param name="SelectedDate"></param>
		/// <param name="ShiftID"></param>
		/// <returns></returns>
		public virtual WorkstationList GetScheduledWorkCentersForShiftInstance(System.DateTime SelectedDate, string ShiftID)
		{
			if (m_bUseFENMEROSchema)
			{
				return GetScheduledWorkCentersForShiftInstance(SelectedDate,
					Convert.ToInt32(ShiftID));
			}
			else
			{
				return GetScheduledWorkCentersForShiftInstance(SelectedDate, new Guid(ShiftID));
			}
		}
		/// <summary>
		/// In FENMERO mode a failure partway through the loop is shown in a dialog, and the stations
		/// already loaded are returned with only some of their capacities filled in.
		/// </summary>
		private WorkstationList GetScheduledWorkCentersForShiftInstance(System.DateTime SelectedDate, int ShiftID)
		{
			WorkstationList oWorkstation = null;
			SqlDataReader dr = null;
			SqlCommand command = null;
		
			#region Get all work stations for the Shift & retrieve their MaxCapacity column also
			try
			{
				// Loading the station list first gives every station of the shift an entry,
				// including stations with nothing scheduled, which keep their default
				// CapacityUsed.
				oWorkstation = GetAllWorkStations(ShiftID, SelectedDate);
				//Enumerate the oWorkstation collection
				foreach(Workstation ws in oWorkstation)
				{
					command = new SqlCommand("GetScheduledWorkCentersForShiftInstance", schedulerConn); 
					command.CommandType = CommandType.StoredProcedure;

					// Stored-procedure parameters are bound by name, so their order here need not
					// match the WIP call.
					AddParams(ref command, "@Date", SqlDbType.DateTime , SelectedDate);
					AddParams(ref command, "@WorkstationID", SqlDbType.Int , ws.ID);
					AddParams(ref command, "@ShiftID", SqlDbType.Int , ShiftID);
					SetCommandTimeout(ref command);
					dr = command.ExecuteReader();

					if(dr.Read())
					{
						if(ws.UseAssemblyCount)
						{
							if(dr["AssmCount"] != DBNull.Value)
							{
								ws.CapacityUsed = Convert.ToDouble(dr["AssmCount"]);
							}
						}
						else
						{
							if(dr["UsedCap"] != DBNull.Value)
							{
								ws.CapacityUsed = Convert.ToDouble(dr["UsedCap"]);
							}
						}
					}
					dr.Close();
				}
			}
			catch(Exception exc)
			{
				ErrorHandler eh = new ErrorHandler(exc);
				eh.ShowDialog();
				eh.Dispose();
			}
			finally
			{
				if (dr != null)
				{
					dr.Close(); 
					dr.Dispose(); 
				} 
			}
			#endregion
			return oWorkstation;
		}

		/// <summary>
		/// Same as the inline WIP shift-instance overload, except that assignments are filtered on
		/// Status = 0 instead of the PROCESSING value.
		/// </summary>
		private WorkstationList GetScheduledWorkCentersForShiftInstance(System.DateTime SelectedDate, 
			Guid ShiftID)
		{
			#region Get all work stations for the Shift & retrieve their MaxCapacity column also
			WorkstationList oWorkstation = GetAllWorkStations(ShiftID, SelectedDate);
			#endregion
			
			string SQLQuery;
			SqlCommand command = null;
			SqlDataReader reader;

			//Enumerate the Work Center Collection
			foreach(Workstation ws in oWorkstation)
			{
				SQLQuery = "select sum(AssemblyToWorkcenter.CapacityUsed) as usedcap, count(AssemblyToWorkcenter.CapacityUsed) as AssmCount " + 
					"from AssemblyToWorkcenter " +
					"inner join AssemblySequence on AssemblyToWorkCenter.AssemblySequenceID = AssemblySequence.AssemblySequenceID " +
					"inner join WorkstationShift on WorkstationShift.WorkstationID = AssemblyToWorkcenter.WorkcenterID " +
					"inner join ShiftInstance on ShiftInstance.SIID = WorkstationShift.SIID " +
					"inner join WorkDayCalendar on WorkDayCalendar.DayID = ShiftInstance.DayID " +
					"where ShiftInstance.ShiftID = @ShiftID " +
					"and WorkDayCalendar.FullDate >= @Date " +
					"and WorkDayCalendar.FullDate <= @Date " +
					"and AssemblyToWorkcenter.StartDate >= @Date " +
					"and AssemblyToWorkcenter.StartDate <= @Date " +
					"and AssemblyToWorkcenter.Status = 0 " +
					"and AssemblyToWorkcenter.StartShift = @ShiftID " +
					"and AssemblyToWorkCenter.WorkcenterID = @WorkcenterID " +
					"and (AssemblySequence.Reject = 0 or AssemblySequence.Reject is null)";
				SQLQuery = SQLQuery + " group by WorkstationShift.MaxCapacity";

				command = new SqlCommand(SQLQuery, schedulerConn); 
				AddParams(ref command, "@ShiftID", SqlDbType.UniqueIdentifier, ShiftID);
				AddParams(ref command, "@Date", SqlDbType.DateTime, SelectedDate.Date);
				AddParams(ref command, "@WorkcenterID", SqlDbType.Int, ws.ID);

				reader = command.ExecuteReader();
				if(reader.Read()) 
				{
					if(ws.UseAssemblyCount)
					{
						if(reader["AssmCount"] != DBNull.Value)
						{
							ws.CapacityUsed = Convert.ToDouble(reader["AssmCount"]);
						}
					}
					else
					{
						if(reader["usedcap"] != DBNull.Value)
						{
							ws.CapacityUsed = Convert.ToDouble(reader["usedcap"]);
						}
					}
				}
				reader.Close();
			}	
			return oWorkstation;
		}

		/// <summary>
		/// Parses ShiftID by mode as the public methods do, then calls the typed overload.
		/// </summary>
		private WorkstationList GetAllWorkStations(string ShiftID, System.DateTime SelectedDate)
		{
			if (m_bUseFENMEROSchema)
			{
				return GetAllWorkStations(Convert.ToInt32(ShiftID), SelectedDate);
			}
			else
			{
				return GetAllWorkStations(new Guid(ShiftID), SelectedDate);
			}
		}
		/// <summary>
		/// Lists each station that has a WorkstationShift row in the given shift on the date,
		/// together with that shift's MaxCapacity. CapacityUsed is not set here; the shift-instance
		/// methods fill it in afterwards.
		/// </summary>
		private WorkstationList GetAllWorkStations(int ShiftID, DateTime SelectedDate)
		{
			WorkstationList oWorkstation = new WorkstationList();

			Workstation oWs;
			SqlCommand command = null;
			SqlDataReader reader = null;

			try
			{
				command = new SqlCommand("GetAllWorkStationsByShiftIDAndDate", schedulerConn); 
				command.CommandType = CommandType.StoredProcedure;
				AddParams(ref command, "@ShiftID", SqlDbType.Int , ShiftID);
				AddParams(ref command, "@Date", SqlDbType.DateTime , SelectedDate);
				SetCommandTimeout(ref command);
				reader = command.ExecuteReader();
 

				while(reader.Read()) 
				{
					oWs = new Workstation();
 
					oWs.ID  = (int)reader["ID"];

					oWs.Name = Convert.ToString(reader["Name"]);
					oWs.Description = Convert.ToString(reader["Description"]);
					oWs.MaxCapacity = Convert.ToDouble(reader["MaxCapacity"]);
					if(reader["UseAssemblyCount"] != DBNull.Value)
					{
						oWs.UseAssemblyCount =  Convert.ToBoolean(reader["UseAssemblyCount"]);
					}
					if(reader["DeptName"] != DBNull.Value)
					{
						oWs.Dept =  Convert.ToString(reader["DeptName"]);
					}
					#region Batch type station label
					if (reader["CapacityLabel"] != DBNull.Value)
						oWs.CapacityLabel = Convert.ToString(reader["CapacityLabel"]);
					#endregion

					oWorkstation.Add(oWs);
				}
			}
			catch(Exception exc)
			{
				ErrorHandler eh = new ErrorHandler(exc);
				eh.ShowDialog();
				eh.Dispose();
			}
			finally
			{
				if (reader != null)
				{
					reader.Close(); 
					reader.Dispose(); 
				} 
			}

			return oWorkstation;
		}
		/// <summary>
		/// Inline-SQL version with no error handling, so any exception reaches the caller.
		/// </summary>
		private WorkstationList GetAllWorkStations(Guid ShiftID, DateTime SelectedDate)
		{
			WorkstationList oWorkstation = new WorkstationList();

			string SQLQuery;
			
			// workstation.* brings every station column, read by name below, plus the department
			// name from a left join and the shift's MaxCapacity. A station with several
			// WorkstationShift rows for the shift on that date appears once per row.
			SQLQuery = "select workstation.*, Department.Name as DeptName, WorkstationShift.MaxCapacity " +
				"from workstation " +
				"inner join WorkstationShift on " +
				"WorkstationShift.WorkstationID = workstation.ID " +
				"inner join ShiftInstance on " +
				"ShiftInstance.SIID = WorkstationShift.SIID " +
				"inner join WorkDayCalendar on " +
				"WorkDayCalendar.DayID = ShiftInstance.DayID " +
				"left outer join department on " +
				"Department.DeptID = workstation.DeptID " +
				"where ShiftInstance.ShiftID = @ShiftID " +
				"and WorkDayCalendar.FullDate >= @Date " +
				"and WorkDayCalendar.FullDate <= @Date";

			SqlCommand command = new SqlCommand(SQLQuery, schedulerConn); 
			AddParams(ref command, "@ShiftID", SqlDbType.UniqueIdentifier, ShiftID);
			AddParams(ref command, "@Date", SqlDbType.DateTime, SelectedDate.Date);
			SqlDataReader reader = command.ExecuteReader();

			while(reader.Read()) 
			{
				Workstation oWs = new Workstation();

				oWs.ID  = (int)reader["ID"];

				oWs.Name = Convert.ToString(reader["Name"]);
				oWs.Description = Convert.ToString(reader["Description"]);
				oWs.MaxCapacity = Convert.ToDouble(reader["MaxCapacity"]);
				if(reader["UseAssemblyCount"] != DBNull.Value)
				{
					oWs.UseAssemblyCount =  Convert.ToBoolean(reader["UseAssemblyCount"]);
				}
				if(reader["DeptName"] != DBNull.Value)
				{
					oWs.Dept =  Convert.ToString(reader["DeptName"]);
				}
				#region Batch type station label
				if (reader["CapacityLabel"] != DBNull.Value)
					oWs.CapacityLabel = Convert.ToString(reader["CapacityLabel"]);
				#endregion

				oWorkstation.Add(oWs);
			}
			reader.Close();

			return oWorkstation;
		}

		/// <summary>
		/// Unlike the shift-instance variants, the result lists only stations that have matching
		/// assignments in the schedule.
		/// </summary>
		public virtual WorkstationList GetScheduledWorkCentersForSchedule(string MasterScheduleID, 
			System.DateTime SelectedDate, string ShiftID)
		{
			if (m_bUseFENMEROSchema)
			{
				return GetScheduledWorkCentersForSchedule(Convert.ToInt32(MasterScheduleID), SelectedDate,
					Convert.ToInt32(ShiftID));
			}
			else
			{
				return GetScheduledWorkCentersForSchedule(new Guid(MasterScheduleID), SelectedDate,
					new Guid(ShiftID));
			}
		}
		/// <summary>
		/// Values are unboxed with direct casts, so the procedure must return float for
		/// MaxCapacity, AssmCount and UsedCap and bit for UseAssemblyCount. Any other type throws
		/// InvalidCastException, which is shown in the dialog and ends the list at that row.
		/// </summary>
		private WorkstationList GetScheduledWorkCentersForSchedule(int MasterScheduleID, 
			DateTime SelectedDate, int ShiftID)
		{
			WorkstationList oWorkstation = new WorkstationList();

			SqlCommand command = null;
			SqlDataReader dr = null;

			try
			{
				command = new SqlCommand("GetScheduledWorkCentersForSchedule", schedulerConn); 
				command.CommandType = CommandType.StoredProcedure;

				AddParams(ref command, "@MasterScheduleID", SqlDbType.Int , MasterScheduleID);
				AddParams(ref command, "@ShiftID", SqlDbType.Int , ShiftID);
				AddParams(ref command, "@Date", SqlDbType.DateTime , SelectedDate);
				SetCommandTimeout(ref command);
				dr = command.ExecuteReader();

				while(dr.Read()) 
				{
					ZALDETIA.CommonLibrary.Scheduling.Workstation ws = new ZALDETIA.CommonLibrary.Scheduling.Workstation();

					//Load WorkstationList object
					ws.ID = (int)dr["ID"];
					ws.Name = (string)dr["Name"];
					ws.Description = (string)dr["Description"];
					ws.MaxCapacity = (double)dr["MaxCapacity"];
					if(dr["UseAssemblyCount"] != DBNull.Value)
					{
						ws.UseAssemblyCount = (bool)dr["UseAssemblyCount"];
					}
					if(ws.UseAssemblyCount)
					{
						if(dr["AssmCount"] != DBNull.Value)
						{
							ws.CapacityUsed = (double)dr["AssmCount"];
						}
					}
					else
					{
						if(dr["UsedCap"] != DBNull.Value)
						{
							ws.CapacityUsed = (double)dr["UsedCap"];
						}
					}

					#region DepartmentName
					if (dr["DepartmentName"] != DBNull.Value)
						ws.Dept = (string)dr["DepartmentName"];
					#endregion

					#region Capacity label
					if (dr["CapacityLabel"] != DBNull.Value)
						ws.CapacityLabel = (string)dr["CapacityLabel"];
					#endregion

					oWorkstation.Add(ws);
				}
			}
			catch(Exception exc)
			{
				ErrorHandler eh = new ErrorHandler(exc);
				eh.ShowDialog();
				eh.Dispose();
			}
			finally
			{
				if (dr != null)
				{
					dr.Close(); 
					dr.Dispose(); 
				} 
			}

			return oWorkstation;
		}

		/// <summary>
		/// Same query as the inline WIP-for-schedule overload, differing only in filtering
		/// assignments on Status = 0.
		/// </summary>
		private WorkstationList GetScheduledWorkCentersForSchedule(Guid MasterScheduleID, 
			System.DateTime SelectedDate, Guid ShiftID)
		{
			WorkstationList oWorkstation = new WorkstationList();

			string SQLQuery;
			SqlCommand command = null;
			SqlDataReader dr;
			Workstation oWs;

			SQLQuery = "select distinct " + 
				"workstation.ID, " +
				"workstation.name, " + 
				"workstation.Description, " +
				"WorkstationShift.MaxCapacity, " + 
				"sum(AssemblyToWorkcenter.CapacityUsed) as usedcap, " +
				"workstation.UseAssemblyCount, " + 
				"Department.Name as DepartmentName, " +
				"count(AssemblyToWorkcenter.CapacityUsed) as AssmCount, " +
				"workstation.CapacityLabel " +
				"from MasterSchedule " +
				"inner join AssemblyToMasterSchedule on " +
				"MasterSchedule.MSID = AssemblyToMasterSchedule.MasterScheduleID " +
				"inner join AssemblyToWorkcenter on " +
				"AssemblyToWorkcenter.AssemblySequenceID = " +
				"AssemblyToMasterSchedule.AssemblySequenceID " +
				"inner join Workstation on " +
				"Workstation.ID = AssemblyToWorkcenter.WorkcenterID " +
				"inner join AssemblySequence on " +
				"AssemblyToWorkCenter.AssemblySequenceID = AssemblySequence.AssemblySequenceID " +
				"inner join WorkstationShift on " +
				"WorkstationShift.WorkstationID = AssemblyToWorkcenter.WorkcenterID " +
				"inner join ShiftInstance on " +
				"ShiftInstance.SIID = WorkstationShift.SIID " +
				"inner join WorkDayCalendar on " +
				"WorkDayCalendar.DayID = ShiftInstance.DayID " +
				"left outer join Department on " +
				"department.DeptID = workstation.deptid " +
				"where MasterSchedule.MSID = @MasterScheduleID " +
				"and ShiftInstance.ShiftID = @ShiftID " +
				"and WorkDayCalendar.FullDate >= @Date " +
				"and WorkDayCalendar.FullDate <= @Date " +
				"and AssemblyToWorkcenter.StartDate >= @Date " +
				"and AssemblyToWorkcenter.StartDate <= @Date " +
				"and AssemblyToWorkcenter.Status = 0 " +
				"and AssemblyToWorkcenter.StartShift = @ShiftID " +
				"and (AssemblySequence.Reject = 0 or AssemblySequence.Reject is null)";

			SQLQuery = SQLQuery + " group by workstation.ID, Workstation.Name, " + 
				"WorkstationShift.MaxCapacity, Workstation.Description, " +
				"workstation.UseAssemblyCount, Department.Name, workstation.CapacityLabel";

			command = new SqlCommand(SQLQuery, schedulerConn); 
			AddParams(ref command, "@MasterScheduleID", SqlDbType.UniqueIdentifier, MasterScheduleID);
			AddParams(ref command, "@ShiftID", SqlDbType.UniqueIdentifier, ShiftID);
			AddParams(ref command, "@Date", SqlDbType.DateTime, SelectedDate.Date);

			dr = command.ExecuteReader();
			while(dr.Read()) 
			{
				oWs = new Workstation();

				oWs.ID  = dr.GetInt32(0);
				oWs.Name = dr.GetString(1);
				oWs.Description = dr.GetString(2);
				oWs.MaxCapacity = Convert.ToDouble(dr.GetDouble(3));
				if(!dr.IsDBNull(5))
				{
					oWs.UseAssemblyCount =  Convert.ToBoolean(dr.GetInt32(5));
				}
				if(oWs.UseAssemblyCount)
				{
					if(!dr.IsDBNull(7))
					{
						oWs.CapacityUsed = Convert.ToDouble(dr.GetInt32(7));
					}
				}
				else
				{
					if(!dr.IsDBNull(4))
					{
						oWs.CapacityUsed = Convert.ToDouble(dr.GetDouble(4));
					}
				}
				if(!dr.IsDBNull(6))
				{
					oWs.Dept = dr.GetString(6);
				}

				#region Capacity label
				if (!dr.IsDBNull(8))
					oWs.CapacityLabel = dr.GetString(8);
				#endregion

				oWorkstation.Add(oWs);
			}	

			dr.Close();

			return oWorkstation;
		}

		/// <summary>
		/// WorkCenterID is already an int in both modes; only the schedule and shift IDs are
		/// parsed.
		/// </summary>
		public virtual AssemblySeqDataList GetSelectedWorkCentersForWorkStation(int WorkCenterID, 
			string MasterScheduleID, System.Collections.ArrayList alWorkOrderIDs, 
			string ShiftID, System.DateTime SelectedDate)
		{
			if (m_bUseFENMEROSchema)
			{
				return GetSelectedWorkCentersForWorkStation(WorkCenterID,
					Convert.ToInt32(MasterScheduleID), alWorkOrderIDs,
					Convert.ToInt32(ShiftID), SelectedDate);
			}
			else
			{
				return GetSelectedWorkCentersForWorkStation(WorkCenterID,
					new Guid(MasterScheduleID), alWorkOrderIDs,
					new Guid(ShiftID), SelectedDate);
			}
		}
		/// <summary>
		/// Expands the work orders into their assembly sequences first, then picks a procedure. The
		/// ByAssemblyInstances variant gets the comma-joined IDs when a list came back, and the
		/// plain one runs otherwise. Each row gives an assembly instance ID and its work center.
		/// </summary>
		private AssemblySeqDataList GetSelectedWorkCentersForWorkStation(int WorkCenterID, 
			int MasterScheduleID, System.Collections.ArrayList alWorkOrderIDs, 
			int ShiftID, System.DateTime SelectedDate)
		{
			AssemblySeqDataList oWorkstation = new
				AssemblySeqDataList();

			string AssemblyIDList = string.Empty;
			ArrayList alAssemblySeqIDs;
			SqlCommand command = null;
			SqlDataReader dr = null;
			AssemblySeqData oWs;

			try
			{
				// GetAllAssemblySeqForWorkOrders reports its own errors, so a failure there still
				// hands back a list, possibly empty.
				alAssemblySeqIDs = GetAllAssemblySeqForWorkOrders(alWorkOrderIDs);
				if(alAssemblySeqIDs != null)
				{
					command = new SqlCommand("GetSelectedWorkCentersForWorkStationByAssemblyInstances", schedulerConn); 

					//comma-separated list of Assembly IDs
					for(int i = 0; i < alAssemblySeqIDs.Count; i++)
					{
						// For sequence IDs 7, 8 and 9 this builds "7,8,9".
						AssemblyIDList = AssemblyIDList + Convert.ToString(alAssemblySeqIDs[i]);
						if(i != alAssemblySeqIDs.Count - 1)
							AssemblyIDList = AssemblyIDList + ',';
					}

					AddParams(ref command, "@AssembliesIDList", SqlDbType.VarChar , AssemblyIDList);
				}
				else
					command = new SqlCommand("GetSelectedWorkCentersForWorkStation", schedulerConn); 

				command.CommandType = CommandType.StoredProcedure;

				AddParams(ref command, "@MasterScheduleID", SqlDbType.Int , MasterScheduleID);
				AddParams(ref command, "@ShiftID", SqlDbType.Int , ShiftID);
				AddParams(ref command, "@Date", SqlDbType.DateTime , SelectedDate);
				AddParams(ref command, "@WorkCenterID", SqlDbType.Int , WorkCenterID);
				SetCommandTimeout(ref command);
				dr = command.ExecuteReader();

				while(dr.Read()) 
				{
					oWs = new AssemblySeqData();

					// AssemblyInstanceID is cast to string, so the procedure has to return it as a
					// character column.
					oWs.ID  = (string)dr["AssemblyInstanceID"];
					oWs.WorkCenterID = (int)dr["WorkcenterID"];

					oWorkstation.Add(oWs);
				}
			}
			catch(Exception exc)
			{
				ErrorHandler eh = new ErrorHandler(exc);
				eh.ShowDialog();
				eh.Dispose();
			}
			finally
			{
				if (dr != null)
				{
					dr.Close(); 
					dr.Dispose(); 
				} 
			}

			return oWorkstation;
		}
		/// <summary>
		/// Returns one row per assignment of the schedule's non-rejected assemblies at the given
		/// station on the date and shift, optionally narrowed to the work orders' assembly
		/// sequences. Unlike the aggregate queries, it does not filter on status, start date or
		/// start shift.
		/// </summary>
		private AssemblySeqDataList GetSelectedWorkCentersForWorkStation(int WorkCenterID, 
			Guid MasterScheduleID, System.Collections.ArrayList alWorkOrderIDs, 
			Guid ShiftID, System.DateTime SelectedDate)
		{
			AssemblySeqDataList oWorkstation = new
				AssemblySeqDataList();

			string SQLQuery;

			// This lookup runs and closes its own reader before this method's command is created,
			// so the connection is free.
			ArrayList alAssemblySeqIDs = GetAllAssemblySeqForWorkOrders(alWorkOrderIDs);

			SQLQuery = "select AssemblyToWorkcenter.AssemblySequenceID, AssemblyToWorkcenter.WorkcenterID from MasterSchedule " +
				"inner join AssemblyToMasterSchedule on " +
				"MasterSchedule.MSID = AssemblyToMasterSchedule.MasterScheduleID " +
				"inner join AssemblyToWorkcenter on " +
				"AssemblyToWorkcenter.AssemblySequenceID = " +
				"AssemblyToMasterSchedule.AssemblySequenceID " +
				"inner join Workstation on " +
				"Workstation.ID = AssemblyToWorkcenter.WorkcenterID " +
				"inner join AssemblySequence on " +
				"AssemblyToWorkCenter.AssemblySequenceID = AssemblySequence.AssemblySequenceID " +
				"inner join WorkstationShift on " +
				"WorkstationShift.WorkstationID = AssemblyToWorkcenter.WorkcenterID " +
				"inner join ShiftInstance on " +
				"ShiftInstance.SIID = WorkstationShift.SIID " +
				"inner join WorkDayCalendar on " +
				"WorkDayCalendar.DayID = ShiftInstance.DayID " +
				"left outer join Department on " +
				"department.DeptID = workstation.deptid " +
				"where MasterSchedule.MSID = @MasterScheduleID " +
				"and ShiftInstance.ShiftID = @ShiftID " +
				"and WorkDayCalendar.FullDate >= @Date " +
				"and WorkDayCalendar.FullDate <= @Date " +
				"and workstation.id = @WorkCenterID " +
				"and (AssemblySequence.Reject = 0 or AssemblySequence.Reject is null)";
			// Placeholders follow the @AssemblySeqID0, @AssemblySeqID1, ... pattern used when the
			// values are bound below, and the last one gets no trailing comma.
			if(alAssemblySeqIDs != null)
			{
				SQLQuery = SQLQuery + " and AssemblyToMasterSchedule.AssemblySequenceID IN (";
				for(int i = 0; i < alAssemblySeqIDs.Count; i++)
				{
					if(i == alAssemblySeqIDs.Count - 1)
						SQLQuery = SQLQuery + "@AssemblySeqID" + i.ToString();
					else
						SQLQuery = SQLQuery + "@AssemblySeqID" + i.ToString() + ",";
				}
				SQLQuery = SQLQuery + ")";
			}


			SqlCommand command = new SqlCommand(SQLQuery, schedulerConn); 
			AddParams(ref command, "@MasterScheduleID", SqlDbType.UniqueIdentifier, MasterScheduleID);
			AddParams(ref command, "@ShiftID", SqlDbType.UniqueIdentifier, ShiftID);
			AddParams(ref command, "@Date", SqlDbType.DateTime, SelectedDate.Date);
			AddParams(ref command, "@WorkCenterID", SqlDbType.Int, WorkCenterID);
			if(alAssemblySeqIDs != null)
			{
				for(int i = 0; i < alAssemblySeqIDs.Count; i++)
				{
					string sAssemblySeqID = Convert.ToString(alAssemblySeqIDs[i]);
					AddParams(ref command, "@AssemblySeqID" + i.ToString(), SqlDbType.VarChar, sAssemblySeqID);
				}
			}

			SqlDataReader dr = command.ExecuteReader();

			while(dr.Read()) 
			{
				AssemblySeqData oWs = new AssemblySeqData();

				if(m_bUseFENMEROSchema)
				{
					oWs.ID = Convert.ToString(dr.GetInt32(0));
				}
				else
				{
					// The Guid key is returned in its standard string form.
					oWs.ID  = dr.GetGuid(0).ToString();
				}
				oWs.WorkCenterID = dr.GetInt32(1);

				oWorkstation.Add(oWs);
			}

			dr.Close();

			return oWorkstation;
		}

		public virtual WorkstationList GetSelectedWorkCentersForSchedule(string MasterScheduleID, 
			ArrayList alWorkOrderIDs, string ShiftID, System.DateTime SelectedDate)
		{
			if (m_bUseFENMEROSchema)
			{
				return GetSelectedWorkCentersForSchedule(Convert.ToInt32(MasterScheduleID),
					alWorkOrderIDs, Convert.ToInt32(ShiftID), SelectedDate);
			}
			else
			{
				return GetSelectedWorkCentersForSchedule(new Guid(MasterScheduleID), 
					alWorkOrderIDs, new Guid(ShiftID), SelectedDate);
			}
		}
		/// <summary>
		/// Uses the same procedure selection as the work-station variant, but returns aggregate
		/// workstation rows with capacities. The direct casts need float, bit and string columns,
		/// as in GetScheduledWorkCentersForSchedule.
		/// </summary>
		private WorkstationList GetSelectedWorkCentersForSchedule(int MasterScheduleID, 
			ArrayList alWorkOrderIDs, int ShiftID, System.DateTime SelectedDate)
		{
			WorkstationList oWorkstation = new WorkstationList();

			string AssemblyIDList = string.Empty;
			ArrayList alAssemblySeqIDs;

			SqlCommand command = null;
			SqlDataReader dr = null;
			Workstation oWs;

			try
			{
				alAssemblySeqIDs = GetAllAssemblySeqForWorkOrders(alWorkOrderIDs);
				if(alAssemblySeqIDs != null)
				{
					command = new SqlCommand("GetSelectedWorkCentersForScheduleByAssemblyInstances", schedulerConn); 

					//comma-separated list of Assembly IDs
					for(int i = 0; i < alAssemblySeqIDs.Count; i++)
					{
						AssemblyIDList = AssemblyIDList + Convert.ToString(alAssemblySeqIDs[i]);
						if(i != alAssemblySeqIDs.Count - 1)
							AssemblyIDList = AssemblyIDList + ',';
					}

					AddParams(ref command, "@AssembliesIDList", SqlDbType.VarChar, AssemblyIDList);
				}
				else
					command = new SqlCommand("GetSelectedWorkCentersForSchedule", schedulerConn); 					

				command.CommandType = CommandType.StoredProcedure;

				AddParams(ref command, "@MasterScheduleID", SqlDbType.Int , MasterScheduleID);

				AddParams(ref command, "@ShiftID", SqlDbType.Int , ShiftID);
				AddParams(ref command, "@Date", SqlDbType.DateTime , SelectedDate);
				SetCommandTimeout(ref command);
				dr = command.ExecuteReader();

				while(dr.Read()) 
				{
					oWs = new Workstation();

					oWs.ID = (int)dr["ID"];
					oWs.Name = (string)dr["Name"];
					oWs.Description = (string)dr["Description"];
					oWs.MaxCapacity = (double)dr["MaxCapacity"];
					if(dr["UseAssemblyCount"] != DBNull.Value)
					{
						oWs.UseAssemblyCount = (bool)dr["UseAssemblyCount"];
					}
					if(oWs.UseAssemblyCount)
					{
						if(dr["AssmCount"] != DBNull.Value)
						{
							oWs.CapacityUsed = (double)dr["AssmCount"];
						}
					}
					else
					{
						if(dr["UsedCap"] != DBNull.Value)
						{
							oWs.CapacityUsed = (double)dr["UsedCap"];
						}
					}

					#region Department Name
					if (dr["DepartmentName"] != DBNull.Value)
						oWs.Dept = (string)dr["DepartmentName"];
					#endregion

					#region Capacity label
					if (dr["CapacityLabel"] != DBNull.Value)
						oWs.CapacityLabel = (string)dr["CapacityLabel"];
					#endregion

					oWorkstation.Add(oWs);
				}
			}
			catch(Exception exc)
			{
				ErrorHandler eh = new ErrorHandler(exc);
				eh.ShowDialog();
				eh.Dispose();
			}
			finally
			{
				if (dr != null)
				{
					dr.Close(); 
					dr.Dispose(); 
				} 
			}

			return oWorkstation;
		}

		/// <summary>
		/// Aggregates all non-rejected assemblies of the schedule at each station for the date and
		/// shift, with no status or start filters, optionally narrowed to the work orders'
		/// sequences.
		/// </summary>
		private WorkstationList GetSelectedWorkCentersForSchedule(Guid MasterScheduleID, 
			ArrayList alWorkOrderIDs, Guid ShiftID, System.DateTime SelectedDate)
		{
			WorkstationList oWorkstation = new WorkstationList();

			string SQLQuery;

			ArrayList alAssemblySeqIDs = GetAllAssemblySeqForWorkOrders(alWorkOrderIDs);

			SQLQuery = "select distinct " + 
				"workstation.ID, " +
				"workstation.name, " + 
				"workstation.Description, " +
				"WorkstationShift.MaxCapacity, " + 
				"sum(AssemblyToWorkcenter.CapacityUsed) as usedcap, " +
				"workstation.UseAssemblyCount, " +
				"Department.Name as DepartmentName, " +
				"count(AssemblyToWorkcenter.CapacityUsed) as AssmCount, " +
				"workstation.CapacityLabel " +
				"from MasterSchedule " +
				"inner join AssemblyToMasterSchedule on " +
				"MasterSchedule.MSID = AssemblyToMasterSchedule.MasterScheduleID " +
				"inner join AssemblyToWorkcenter on " +
				"AssemblyToWorkcenter.AssemblySequenceID = " +
				"AssemblyToMasterSchedule.AssemblySequenceID " +
				"inner join Workstation on " +
				"Workstation.ID = AssemblyToWorkcenter.WorkcenterID " +
				"inner join AssemblySequence on " +
				"AssemblyToWorkCenter.AssemblySequenceID = AssemblySequence.AssemblySequenceID " +
				"inner join WorkstationShift on " +
				"WorkstationShift.WorkstationID = AssemblyToWorkcenter.WorkcenterID " +
				"inner join ShiftInstance on " +
				"ShiftInstance.SIID = WorkstationShift.SIID " +
				"inner join WorkDayCalendar on " +
				"WorkDayCalendar.DayID = ShiftInstance.DayID " +
				"left outer join Department on " +
				"department.DeptID = workstation.deptid " +
				"where MasterSchedule.MSID = @MasterScheduleID " +
				"and ShiftInstance.ShiftID = @ShiftID " +
				"and WorkDayCalendar.FullDate >= @Date " +
				"and WorkDayCalendar.FullDate <= @Date " +
				"and (AssemblySequence.Reject = 0 or AssemblySequence.Reject is null) ";
			// The IN clause is added only for a non-empty list. With no assembly sequences, the
			// totals cover the whole schedule.
			if(alAssemblySeqIDs != null)
				if(alAssemblySeqIDs.Count > 0)
				{
					SQLQuery = SQLQuery + " and AssemblyToMasterSchedule.AssemblySequenceID IN (";
					for(int i = 0; i < alAssemblySeqIDs.Count; i++)
					{
						if(i == alAssemblySeqIDs.Count - 1)
							SQLQuery = SQLQuery + "@AssemblySeqID" + i.ToString();
						else
							SQLQuery = SQLQuery + "@AssemblySeqID" + i.ToString() + ",";
					}
					SQLQuery = SQLQuery + ")";
				}

			// GROUP BY is appended after the optional IN clause, so that clause stays part of the
			// WHERE.
			SQLQuery = SQLQuery + " group by workstation.ID, Workstation.Name, " + 
				"WorkstationShift.MaxCapacity, Workstation.Description, " +
				"workstation.UseAssemblyCount, Department.Name, workstation.CapacityLabel";

			SqlCommand command = new SqlCommand(SQLQuery, schedulerConn); 
			AddParams(ref command, "@MasterScheduleID", SqlDbType.UniqueIdentifier, MasterScheduleID);
			AddParams(ref command, "@ShiftID", SqlDbType.UniqueIdentifier, ShiftID);
			AddParams(ref command, "@Date", SqlDbType.DateTime, SelectedDate.Date);
			// Values are bound only for the placeholders written above, and an empty list adds
			// none.
			if(alAssemblySeqIDs != null)
			{
				for(int i = 0; i < alAssemblySeqIDs.Count; i++)
				{
					string sAssemblySeqID = Convert.ToString(alAssemblySeqIDs[i]);
					AddParams(ref command, "@AssemblySeqID" + i.ToString(), SqlDbType.VarChar, sAssemblySeqID);
				}
			}

			SqlDataReader dr = command.ExecuteReader();

			while(dr.Read()) 
			{
				Workstation oWs = new Workstation();

				oWs.ID  = (int)dr.GetInt32(0);
				oWs.Name = dr.GetString(1);
				oWs.Description = dr.GetString(2);
				// Ordinals follow the select list, as in the other aggregate queries: 3
				// MaxCapacity, 4 usedcap, 5 UseAssemblyCount, 7 AssmCount.
				oWs.MaxCapacity = Convert.ToDouble(dr.GetDouble(3));
				if(!dr.IsDBNull(5))
				{
					oWs.UseAssemblyCount = Convert.ToBoolean(dr.GetInt32(5));
				}
				if(oWs.UseAssemblyCount)
				{
					if(!dr.IsDBNull(7))
					{
						oWs.CapacityUsed = Convert.ToDouble(dr.GetInt32(7));
					}
				}
				else
				{
					if(!dr.IsDBNull(4))
					{
						oWs.CapacityUsed = Convert.ToDouble(dr.GetDouble(4));
					}
				}
				if(!dr.IsDBNull(6))
				{
					oWs.Dept = dr.GetString(6);
				}
				if (!dr.IsDBNull(8))
					oWs.CapacityLabel = dr.GetString(8);

				oWorkstation.Add(oWs);
			}	

			dr.Close();

			return oWorkstation;
		}

		/// <summary>
		/// Returns the IDs of the non-rejected assembly sequences for the work orders. It never
		/// returns null. In FENMERO mode the IDs are boxed ints and an error gives a partial list.
		/// Otherwise they are Guid strings.
		/// </summary>
		private ArrayList GetAllAssemblySeqForWorkOrders(ArrayList WorkOrderIDs)
		{
			ArrayList alAssemblySeqIDs = new ArrayList();
			string WorkOrderIDList = string.Empty;

			if (m_oSchedulerConfig.UseFENMEROSchema)
			{
				//Stored procedure GetAllAssemblySeqForWorkOrders
				SqlCommand command = null;
				SqlDataReader dr = null;

				try
				{
					command = new SqlCommand("GetAllAssemblySeqForWorkOrders", schedulerConn); 
					command.CommandType = CommandType.StoredProcedure;

					// For work orders ["W1", "W2"] the list string becomes "W1,W2", with no comma
					// after the last item.
					for(int i = 0; i < WorkOrderIDs.Count; i++)
					{
						string sWorkOrder = Convert.ToString(WorkOrderIDs[i]);
						WorkOrderIDList = WorkOrderIDList + sWorkOrder;
						if(i != WorkOrderIDs.Count - 1)
							WorkOrderIDList = WorkOrderIDList + ',';
					}
					AddParams(ref command, "@WorkOrderIDList", SqlDbType.VarChar , WorkOrderIDList);
					SetCommandTimeout(ref command);
					dr = command.ExecuteReader();

					while(dr.Read()) 
					{
						// Each ID is added as a boxed int, so callers that join them with
						// Convert.ToString get plain decimal digits.
						alAssemblySeqIDs.Add( (int)dr["AssemblyInstanceID"]);
					}
				}
				catch(Exception exc)
				{
					ErrorHandler eh = new ErrorHandler(exc);
					eh.ShowDialog();
					eh.Dispose();
				}
				finally
				{
					if (dr != null)
					{
						dr.Close(); 
						dr.Dispose(); 
					} 
				}
			}
			else
			{
				string sQuery;
				SqlCommand command;
				SqlDataReader reader;

				//Create SQL string containing work order IDs for the query.
                sQuery = "select AssemblySequence.AssemblySequenceID " +
                    "from AssemblySequence " +
                    "where WorkOrderID IN(";
				// Builds one placeholder per work order, so two work orders give
				// IN(@WorkOrderID0,@WorkOrderID1).
				for(int i = 0; i < WorkOrderIDs.Count; i++)
				{
					if(i == WorkOrderIDs.Count - 1)
						sQuery = sQuery + "@WorkOrderID" + i.ToString();
					else
						sQuery = sQuery + "@WorkOrderID" + i.ToString() + ",";
				}
				// Rejected sequences are excluded, and a NULL Reject counts as not rejected.
				sQuery = sQuery + ") and (AssemblySequence.Reject = 0 or AssemblySequence.Reject is null)";
				command = new SqlCommand(sQuery, schedulerConn); 
				for(int i = 0; i < WorkOrderIDs.Count; i++)
				{
					string sWorkOrder = Convert.ToString(WorkOrderIDs[i]);
					AddParams(ref command, "@WorkOrderID" + i.ToString(), SqlDbType.VarChar, sWorkOrder);
				}

				reader = command.ExecuteReader();

				while(reader.Read()) 
				{
					if(m_bUseFENMEROSchema)
					{
						alAssemblySeqIDs.Add(Convert.ToString(reader.GetInt32(0)));
					}
					else
					{
						alAssemblySeqIDs.Add(Convert.ToString(reader.GetGuid(0)));
					}
				}

				reader.Close();
			}
			
			return(alAssemblySeqIDs);
		}

		/// <summary>
		/// Returns the shift instances of a day. ShiftID and ShiftInstanceID are int text in FENMERO
		/// mode and Guid text otherwise.
		/// </summary>
		public virtual ShiftInstanceDataList GetShiftsForDay(DateTime SelectedDay)
		{
			ShiftInstanceDataList siData = new ShiftInstanceDataList();

			if (m_bUseFENMEROSchema)
			{
				SqlCommand command = null;
				SqlDataReader dr = null;
				try
				{
					command = new SqlCommand("GetShiftsByDay", schedulerConn); 

					command.CommandType = CommandType.StoredProcedure;
					AddParams(ref command, "@Date", SqlDbType.DateTime , SelectedDay);
					SetCommandTimeout(ref command);
					dr = command.ExecuteReader();
					while (dr.Read())
					{
						ShiftInstanceData sid = new ShiftInstanceData();
						// ShiftID, ShiftInstanceID and Duration are cast to int before conversion,
						// so the procedure must return int columns, and Description must be a
						// non-null string.
						sid.ShiftID = ((int)dr["ShiftID"]).ToString();
						sid.Name = (string)dr["Description"];
						sid.ShiftInstanceID = ((int)dr["ShiftInstanceID"]).ToString();
						sid.Duration =Convert.ToDouble(((int)dr["Duration"]));
						siData.Add(sid);
					}
				}
				catch(Exception exc)
				{
					ErrorHandler eh = new ErrorHandler(exc);
					eh.ShowDialog();
					eh.Dispose();
				}
				finally
				{
					if (dr != null)
					{
						dr.Close(); 
						dr.Dispose(); 
					} 
				}
			}
			else
			{
				// Matches day rows by equality with SelectedDay.Date and orders the shifts by
				// StartHour, earliest first.
				string sSQL = @"select ShiftInstance.ShiftID, ShiftInstance.Description, ShiftInstance.SIID, ShiftInstance.Duration " +
					"from ShiftInstance " +
					"inner join WorkDayCalendar on " +
					"WorkDayCalendar.DayID = ShiftInstance.DayID " +
					"where WorkDayCalendar.FullDate >= @Date " +
					"and WorkDayCalendar.FullDate <= @Date " +
					"order by StartHour asc";
				SqlCommand command = new SqlCommand(sSQL, schedulerConn); 
				AddParams(ref command, "@Date", SqlDbType.DateTime, SelectedDay.Date);

				SqlDataReader objReader = command.ExecuteReader();

				//Put results into data structure
				while (objReader.Read())
				{
					ShiftInstanceData sid = new ShiftInstanceData();

					if(m_bUseFENMEROSchema)
					{
						sid.ShiftID = ((int)objReader.GetInt32(0)).ToString();
					}
					else
					{
						sid.ShiftID = ((Guid)objReader.GetGuid(0)).ToString();
					}
					sid.Name = objReader.GetString(1);
					if(m_bUseFENMEROSchema)
					{
						sid.ShiftInstanceID= ((int)objReader.GetInt32(2)).ToString();
					}
					else 
					{
						sid.ShiftInstanceID= ((Guid)objReader.GetGuid(2)).ToString();
					}

					// GetDouble needs Duration to be a float column, or it throws
					// InvalidCastException to the caller.
					sid.Duration = Convert.ToDouble(objReader.GetDouble(3));
					siData.Add(sid);
				}

				//Close connections
				objReader.Close();
			}
			return siData;
		}

		/// <summary>
		/// Opens a new connection from the configuration's FENMERO connection string. The caller owns
		/// it and has to close it.
		/// </summary>
		protected SqlConnection GetFENMEROConn()
		{
			SqlConnection oConn = new SqlConnection();

			oConn.ConnectionString = this.m_oSchedulerConfig.FENMEROConnectionString;
			// Open failures propagate to the caller; the constructor catches them and shows them
			// in a dialog.
			oConn.Open();

			return oConn;
		}

		/// <summary>
		/// Adds a parameter without a size, then assigns its value by looking the name back up. The
		/// value is boxed as object, so DateTime, int, Guid and string values all pass through, and
		/// SqlClient converts each to the declared SqlDbType when the command runs.
		/// </summary>
		private void AddParams(ref SqlCommand Command, string PropertyName, SqlDbType Type, Object Value)
		{
			Command.Parameters.Add( PropertyName, Type);
			Command.Parameters[PropertyName].Value = Value;
		}

		/// <summary>
		/// CommandTimeout is in seconds, so the fallback is ten minutes. Only stored-procedure
		/// commands call this, so inline-SQL commands keep SqlCommand's default of 30 seconds.
		/// </summary>
		private void SetCommandTimeout(ref SqlCommand oCommand)
		{
			if (m_oSchedulerConfig != null)
			{
				oCommand.CommandTimeout = m_oSchedulerConfig.CommandTimeOut;
			}
			else
			{
				oCommand.CommandTimeout = 600;
			}
		}
	}
}
