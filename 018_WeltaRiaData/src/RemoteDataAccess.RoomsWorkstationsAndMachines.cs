/*
 * Builds room objects with their questions and answers, and looks up workstations, machines,
 * machine groups, workstation branches and inventory part figures. GetRoom takes a lock and gets a
 * room from GetRoomStandardObject that carries this instance's shared settings. On new enough
 * schemas it then fills the room's questions, and after that each question's answers, picking a
 * stored procedure or an inline query by schema version. The lookup methods are thin public
 * wrappers that pass a scheduler or inventory connection and the app config to internal static
 * versions. Those run their command inside ExecuteWithRetry and turn the first row returned into
 * an object or number, most of them giving null, zero, Guid.Empty or -1 when nothing comes back.
 */
using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using WeltaRia;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace WeltaRia.Data
{
	public partial class RemoteDataAccess : IInternalDataAccess, IAppDataAccess, IDataAccess, ICloneable, IDisposable
	{
		/// <summary>
		/// Makes a new room and hands it this instance's data access, app config, debug flag,
		/// performance list, property bag, markup date, library object, pricing version and quote.
		/// Every room built here starts from the same settings.
		/// </summary>
		private Room GetRoomStandardObject()
		{
			Room oRoom = new Room();

			oRoom.DataAccess = this;//invariant
			oRoom.ParadigmPlusAppConfig = m_oAppConfig;//invariant
			oRoom.DebugMode = debugmode;//invariant
			oRoom.paradigmPerformanceList = ppl;//invariant
			oRoom.PropertyBag = m_ahPropertyBag;//invariant
			oRoom.MarkupDate = this.MarkupDate;//invariant
			oRoom.LibraryObject = DataAccessStatic.GetLibrary(this);//invariant
			oRoom.PricingVersion = this.m_ePricingVersion;//invariant
			oRoom.Quote = m_oQuote; //invariant
			// CommentRoomField and the discount, promotion and warranty lists are assigned only
			// when their source is non-null. Otherwise the room keeps whatever its constructor
			// gave it.
			if (m_oAppConfig != null)
			{
				oRoom.CommentRoomField = this.m_oAppConfig.CommentDefaultValue;//invariant
			}
			if (m_oAvailableDiscounts != null)
			{
				oRoom.AvailableDiscountInfos = m_oAvailableDiscounts;//invariant//53099
			}
			if (m_oAvailablePromotions != null)
			{
				oRoom.AvailablePromotions = m_oAvailablePromotions;//invariant//53099
			}
			if (m_oWarrantiesAvailable != null)
			{
				oRoom.WarrantiesAvailable = m_oWarrantiesAvailable;//invariant//53099
			}

			return oRoom;
		}
		/// <summary>
		/// The lock on m_sLocker means this build never runs at the same time as any other code on
		/// this instance that locks the same object. The room is returned typed as object.
		/// </summary>
		public object GetRoom()
		{
			lock (m_sLocker)
			{
				// Databases older than ScriptNotes get a room with no questions at all.
				ARoom oRoom = GetRoomStandardObject();

				// load room questions
				if (m_eCurrentSchemaVersion >= DBSchemaVersions.ScriptNotes)
					this.LoadRoomQuestions(oRoom);

				return oRoom;
			}
		}
		/// <summary>
		/// Reads every room question, in QuestionOrder for the inline query or in whatever order
		/// the stored procedure gives, and adds each to oRoom.RoomQuestions. It loads each
		/// question's answers only after that reader is closed and its connection is disposed, so
		/// no answer query runs while the question reader is still open.
		/// </summary>
		private void LoadRoomQuestions(ARoom oRoom)
		{
			string sSql;
			QuestionInt oQuestion;

			using (SqlConnection oCon = GetSQLConnection())
			{
				SqlCommand oCom;
				// From WebConfiguratorSP on, the stored procedure decides the columns and order.
				// Older schemas use the inline query below, ordered by QuestionOrder.
				if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
				{
					oCom = new SqlCommand("LoadRoomQuestions", oCon);
					oCom.CommandType = CommandType.StoredProcedure;
				}
				else
				{
					sSql =
						"SELECT Q.QuestionID, Q.Visible, Q.DisplayName, Q.QuestionType, " +
						"Q.ConvertUOM, Q.QuestionOrder, Q.BackendName, Q.IncludeInAttributeDisplay, Q.DefaultAnswer " +
						"";
					// The consistency columns exist only from ConsistencyChecks on. This
					// check and the one in the read loop must match, or the reader asks for a
					// column the query never returned.
					if (m_eCurrentSchemaVersion >= DBSchemaVersions.ConsistencyChecks)
						sSql += ", Q.ConsistencyCheck, Q.ConsistencyCheckLockedForExternal ";

					sSql +=
						"FROM RoomQuestions Q ORDER BY Q.QuestionOrder";
					oCom = new SqlCommand(sSql, oCon);
					oCom.CommandType = CommandType.Text;

				}//schema version check

				// On the stored procedure path the reader asks for the same column names as the
				// inline query. LoadRoomQuestions must therefore return each of them, plus the two
				// consistency columns when the schema is ConsistencyChecks or later.
				SqlDataReader oReader = oCom.ExecuteReader();

				while (oReader.Read())
				{
					oQuestion = new QuestionInt();
					oQuestion.QuestionID = Convert.ToInt32(oReader["QuestionID"]);
					// Visible and DefaultVisible both start from the one stored value, so
					// DefaultVisible holds the loaded visibility as a field separate from Visible.
					bool visible = Convert.ToBoolean(oReader["Visible"]);
					oQuestion.Visible = visible;
					oQuestion.DefaultVisible = visible;
					// The display name goes through DataAccessStatic.Translate, keyed by the
					// RoomQuestions table, the question id as text and the column name, along with
					// the translator flag and object.
					oQuestion.DisplayName = DataAccessStatic.Translate(Convert.ToString(oReader["DisplayName"]),
																 TranslationTables.RoomQuestions, oQuestion.QuestionID.ToString(), "DisplayName", m_bEnableTranslator, m_oTranslator);
					// The stored int is cast straight to QuestionTypes. A number with no matching
					// enum member is still accepted and kept as that numeric value.
					oQuestion.QuestionType = (QuestionTypes)Convert.ToInt32(oReader["QuestionType"]);
					oQuestion.UOMConversion = Convert.ToBoolean(oReader["ConvertUOM"]);
					oQuestion.QuestionOrder = Convert.ToInt32(oReader["QuestionOrder"]);
					Object oTempforBackendName = oReader["BackendName"];
					// Fall back to the display name when the back end name is missing
					if (oTempforBackendName == System.DBNull.Value)
					{
						// The fallback reads the raw DisplayName column, not the translated text
						// already put in oQuestion.DisplayName, so the back end name never depends
						// on the translator.
						oQuestion.BackendName = (string)(oReader["DisplayName"]);
					}
					else
					{
						oQuestion.BackendName = (string)(oTempforBackendName);
					}

					// IncludeInAttributeDisplay and DefaultAnswer are set only when their columns
					// are non-null. A null leaves the question's own default in place.
					Object oTemp = oReader["IncludeInAttributeDisplay"];
					if (oTemp != System.DBNull.Value)
						oQuestion.IncludeInAttributeDisplay = Convert.ToBoolean(oTemp);

					oTemp = oReader["DefaultAnswer"];
					if (oTemp != System.DBNull.Value)
						oQuestion.DefaultAnswer = (string)oTemp;

					if (m_eCurrentSchemaVersion >= DBSchemaVersions.ConsistencyChecks)
					{
						//33316 - Load these fields for R7.6 and on.  Version check is being
						//added here to limit the number of patches needed for the databse
						//changes.  We will not have to deploy a patch out then for r7.5.1.
						oTemp = oReader["ConsistencyCheck"];
						if (oTemp != System.DBNull.Value)
							oQuestion.CheckConsistency = Convert.ToBoolean(oTemp);

						oTemp = oReader["ConsistencyCheckLockedForExternal"];
						if (oTemp != System.DBNull.Value)
							oQuestion.InconsistencyCheckLocked = Convert.ToBoolean(oTemp);
					}
					// Let the question know its added.
					oRoom.RoomQuestions.Add(oQuestion);
				}//end while..
				oReader.Close();
			}

			// load answers and logic
			foreach (QuestionInt question in oRoom.RoomQuestions)
			{
				LoadRoomQuestionAnswers(question);
			}//end foreach..
			// SetDefaultAnswer runs after the answer loop, so it sees every question with its
			// answers already added.
			DataAccessStatic.SetDefaultAnswer(oRoom.RoomQuestions, oRoom.ParadigmPlusAppConfig);
		}//end LoadRoomQuestions

		private void LoadRoomQuestionAnswers(QuestionInt oQuestion)
		{
			// An exception anywhere in this load is passed on to the caller, as in the local
			// load, so no room is built on a question with missing or partial answers.
			SqlCommand oCom;
			AnswerInt oAnswer;
			//get all answers 
			using (SqlConnection oCon = GetSQLConnection())
			{

				if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
				{
					oCom = new SqlCommand("LoadRoomQuestionAnswers", oCon);
					oCom.CommandType = CommandType.StoredProcedure;

					SqlParameter oParam = new SqlParameter("@QuestionID", SqlDbType.Int);
					oParam.Value = oQuestion.QuestionID;
					oCom.Parameters.Add(oParam);
				}
				else
				{
					// The join goes through RoomQuestionsToRoomAnswers, so an answer linked to
					// several questions is returned by the call for each of them. A.* supplies
					// every answer column read below.
					oCom = new SqlCommand(
						"SELECT A.*" +
						" FROM (RoomQuestions Q INNER JOIN RoomQuestionsToRoomAnswers QTA" +
						" ON Q.QuestionID = QTA.QuestionID)" +
						" INNER JOIN RoomAnswers A" +
						" ON QTA.AnswerID = A.AnswerID" +
						" WHERE QTA.QuestionID=@QuestionID" +
						" ORDER BY AnswerOrder", oCon);
					oCom.CommandType = CommandType.Text;

					SqlParameter oParam = new SqlParameter("@QuestionID", SqlDbType.Int);
					oParam.Value = oQuestion.QuestionID;
					oCom.Parameters.Add(oParam);
				}//if schema version check

				SqlDataReader oReader = oCom.ExecuteReader();

				while (oReader.Read())
				{

					oAnswer = new AnswerInt();
					oAnswer.AnswerID = Convert.ToInt32(oReader["AnswerID"]);
					bool visible = Convert.ToBoolean(oReader["Visible"]);
					oAnswer.Visible = visible;
					oAnswer.DefaultVisible = visible;
					oAnswer.DisplayName = DataAccessStatic.Translate(Convert.ToString(oReader["DisplayName"]),
															   TranslationTables.RoomAnswers, oAnswer.ID.ToString(), "DisplayName", m_bEnableTranslator, m_oTranslator);

					// AnswerOrder is unboxed with (int), so the column must hold an SQL int. A
					// null leaves Order at its default.
					if (oReader["AnswerOrder"] != System.DBNull.Value)
					{
						oAnswer.Order = (int)oReader["AnswerOrder"];
					}

					// HelpImage is trimmed before the length check. A value of only spaces, say "
					// ", becomes "" and does not mark the question as having help, while any one
					// non-blank image sets HasHelp for the whole question.
					if (oReader["HelpImage"] != System.DBNull.Value)
					{
						oAnswer.HelpImage = ((string)oReader["HelpImage"]).Trim();
						if (oAnswer.HelpImage.Length > 0)
						{
							oQuestion.HasHelp = true;
						}
					}

					if (oReader["HelpDescription"] != System.DBNull.Value)
					{
						oAnswer.HelpDescription =
							 DataAccessStatic.Translate(Convert.ToString(oReader["HelpDescription"]),
							 TranslationTables.RoomAnswers, oAnswer.ID.ToString(), "HelpDescription", m_bEnableTranslator, m_oTranslator).Trim();
					}

					// As with questions, the fallback uses the raw, untranslated DisplayName
					// column.
					if (oReader["BackendName"] != System.DBNull.Value)
					{
						oAnswer.BackendName = (string)oReader["BackendName"];
					}
					else
					{
						oAnswer.BackendName = (string)oReader["DisplayName"];
					}

					if (oReader["FloatValue"] != System.DBNull.Value)
					{
						// FloatValue is unboxed as double, so the column must be an SQL float, and
						// is then narrowed to single. For example, a stored 0.1 becomes the
						// nearest float, about 0.100000001.
						oAnswer.FloatValue = Convert.ToSingle((double)oReader["FloatValue"]);
					}

					if (oReader["StringValue"] != System.DBNull.Value)
					{
						// StringValue is translated under its own column name in the RoomAnswers
						// table.
						oAnswer.StringValue = DataAccessStatic.Translate((string)oReader["StringValue"],
							TranslationTables.RoomAnswers, oAnswer.AnswerID.ToString(),
							"StringValue", m_bEnableTranslator, m_oTranslator);
					}

					oQuestion.Answers.Add(oAnswer);
				}

				oReader.Close();
			}

		}//end LoadRoomQuestionAnswers
		/// <summary>
		/// Ignores type and always returns a new, empty ArrayList.
		/// </summary>
		[Obsolete]
		public object GetAllWorkStations(int type)
		{
			return new ArrayList();
		}

		/// <summary>
		/// Public wrapper that passes the scheduler connection and m_oAppConfig to the static
		/// overload below, which does the work.
		/// </summary>
		public object GetWorkstationForMultiLevelBom(string WorkstationName)
		{
			return GetWorkstationForMultiLevelBom(GetSQLConnection(SQLConnectionTypes.Scheduler), m_oAppConfig, WorkstationName);
		}

		/// <summary>
		/// Runs the procedure for one workstation name and maps the first row to a Workstation. No
		/// rows gives null, and a null schedulerRetry also gives null through the ?. operator. Name
		/// is taken from the argument, not from the row.
		/// </summary>
		internal static object GetWorkstationForMultiLevelBom(
			SqlServerRetry schedulerRetry, ParadigmPlusAppConfig appConfig, string WorkstationName)
		{
			// ExecuteWithRetry passes the lambda a scheduler connection and returns what the
			// lambda returns. The command, adapter and data set are all created inside the lambda,
			// so each run starts fresh.
			return schedulerRetry?.ExecuteWithRetry(schedulerConn =>
			{
				Workstation oWC = null;
				SqlCommand oCom;

				using (oCom = new SqlCommand("GetWorkstationForMultiLevelBom", schedulerConn))
				{
					oCom.CommandType = CommandType.StoredProcedure;
					oCom.CommandTimeout = appConfig.CommandTimeOut;
					CreateParams(oCom, "@WorkstationName", SqlDbType.VarChar, WorkstationName);
					using (SqlDataAdapter oAdapter = new SqlDataAdapter(oCom))
					{
						using (DataSet oDataSet = new DataSet())
						{
							oAdapter.Fill(oDataSet, "Workstations");

							if (oDataSet.Tables[0].Rows.Count > 0)
							{
								DataRow oRow = oDataSet.Tables[0].Rows[0];
								oWC = new Workstation();
								oWC.ID = Convert.ToInt32(oRow["ID"]);
								oWC.Name = WorkstationName;
								// A Capacity that Convert.ToSingle cannot turn into a float is
								// swallowed by the empty catch, leaving MaxCapacity as the new
								// Workstation had it.
								if (oRow.IsNull("Capacity") == false)
								{
									try
									{
										oWC.MaxCapacity = Convert.ToSingle(oRow["Capacity"]);
									}
									catch { }
								}
								// Description is cast straight to string, so the row must carry a
								// non-null Description. DepartmentName may be null, and then Dept
								// stays unset.
								oWC.Description = (string)oRow["Description"];
								if (oRow["DepartmentName"] != System.DBNull.Value)
								{
									oWC.Dept = (string)oRow["DepartmentName"];
								}
							}
						}
					}
				}
				return oWC;
			});
		}

		public object GetWorkstationForMultiLevelBom(string DeptName, string WorkstationName)
		{
			return GetWorkstationForMultiLevelBom(GetSQLConnection(SQLConnectionTypes.Scheduler), m_oAppConfig, DeptName, WorkstationName);
		}

		internal static object GetWorkstationForMultiLevelBom(
			SqlServerRetry schedulerRetry, ParadigmPlusAppConfig appConfig, string DeptName, string WorkstationName)
		{
			return schedulerRetry?.ExecuteWithRetry(schedulerConn =>
			{
				Workstation oWC = null;
				SqlCommand oCom;
				using (oCom = new SqlCommand("GetWorkstationForMultiLevelBomByWorkstationNameAndDepartmentName", schedulerConn))
				{
					oCom.CommandType = CommandType.StoredProcedure;
					oCom.CommandTimeout = appConfig.CommandTimeOut;
					oCom.Parameters.AddWithValue("@WorkstationName", WorkstationName);
					oCom.Parameters.AddWithValue("@DepartmentName", DeptName);
					using (SqlDataAdapter oAdapter = new SqlDataAdapter(oCom))
					{
						using (DataSet oDataSet = new DataSet())
						{
							oAdapter.Fill(oDataSet, "Workstations");

							if (oDataSet.Tables[0].Rows.Count > 0)
							{
								DataRow oRow = oDataSet.Tables[0].Rows[0];
								oWC = new Workstation();
								oWC.ID = Convert.ToInt32(oRow["ID"]);
								oWC.Name = WorkstationName;
								if (oRow.IsNull("Capacity") == false)
								{
									try
									{
										oWC.MaxCapacity = Convert.ToSingle(oRow["Capacity"]);
									}
									catch { }
								}
								oWC.Description = (string)oRow["Description"];
								oWC.Dept = DeptName;
							}
						}
					}
				}
				return oWC;
			});
		}

		[Obsolete]
		public System.Guid GetWorkStationBranch(int WorkStationID)
		{
			return GetWorkStationBranch(GetSQLConnection(SQLConnectionTypes.Scheduler), m_oAppConfig, WorkStationID);
		}

		/// <summary>
		/// Joins Branch, Department and Workstation to find the BranchID of the department that
		/// holds the given workstation id.
		/// </summary>
		[Obsolete]
		internal static Guid GetWorkStationBranch(
			SqlServerRetry schedulerRetry, ParadigmPlusAppConfig appConfig, int WorkStationID)
		{
			return schedulerRetry?.ExecuteWithRetry(schedulerConn =>
			{
				SqlCommand oCom;
				using (oCom = new SqlCommand(
					"select branch.BranchID " +
					"from branch " +
					"inner join Department on department.BranchID = Branch.BranchID " +
					"inner join Workstation on Workstation.DeptID = Department.DeptID " +
					"where workstation.ID = @WorkstationID", schedulerConn))
				{
					oCom.CommandType = CommandType.Text;
					oCom.CommandTimeout = appConfig.CommandTimeOut;
					CreateParams(oCom, "@WorkstationID", SqlDbType.Int, WorkStationID);
					// ExecuteScalar gives null when there is no row and DBNull when BranchID is
					// null, and both leave Guid.Empty. A non-null result is unboxed as Guid, so
					// the column must be a uniqueidentifier. The trailing ?? Guid.Empty covers a
					// null schedulerRetry.
					object oResult = oCom.ExecuteScalar();
					Guid oBranchGuid = Guid.Empty;
					if (oResult != null)
					{
						if (oResult != System.DBNull.Value)
						{
							oBranchGuid = (Guid)oResult;
						}
					}
					return oBranchGuid;
				}
			}) ?? Guid.Empty;
		}

		public object GetWorkStationBranchV2(int WorkStationID)
		{
			return GetWorkStationBranchV2(GetSQLConnection(SQLConnectionTypes.Scheduler), m_oAppConfig, WorkStationID);
		}

		/// <summary>
		/// Returns the single value from GetWorkStationBranchByWorkStationID as an int, or 0 when
		/// there is no row or the value is null, and null when schedulerRetry is null. The (int)
		/// unbox means the procedure must return an SQL int, unlike the Guid read by
		/// GetWorkStationBranch.
		/// </summary>
		internal static object GetWorkStationBranchV2(
			SqlServerRetry schedulerRetry, ParadigmPlusAppConfig appConfig, int WorkStationID)
		{
			return schedulerRetry?.ExecuteWithRetry(schedulerConn =>
			{
			    using (var oCom = new SqlCommand("GetWorkStationBranchByWorkStationID", schedulerConn))
			    {
			        oCom.CommandType = CommandType.StoredProcedure;
			        CreateParams(oCom, "@WorkstationID", SqlDbType.Int, WorkStationID);
			        oCom.CommandTimeout = appConfig.CommandTimeOut;

			        var oResult = oCom.ExecuteScalar();

			        if (oResult != null && oResult != DBNull.Value)
			        {
			            return (int)oResult;
			        }

			        return 0;
			    }
			});
		}

		public object GetWorkstationForMultiLevelBom(string BranchName, string DeptName, string WorkstationName)
		{
			return GetWorkstationForMultiLevelBom(GetSQLConnection(SQLConnectionTypes.Scheduler), m_oAppConfig, BranchName, DeptName, WorkstationName);
		}

		internal static object GetWorkstationForMultiLevelBom(
			SqlServerRetry schedulerRetry, ParadigmPlusAppConfig appConfig, string BranchName, string DeptName, string WorkstationName)
		{
			return schedulerRetry?.ExecuteWithRetry(schedulerConn =>
			{
				Workstation oWC = null;
				SqlCommand oCom;
				using (oCom = new SqlCommand("GetWorkstationForMultiLevelBomByWorkstationNameDepartmentNameAndBranchName", schedulerConn))
				{
					oCom.CommandType = CommandType.StoredProcedure;
					oCom.CommandTimeout = appConfig.CommandTimeOut;
					CreateParams(oCom, "@WorkstationName", SqlDbType.VarChar, WorkstationName);
					CreateParams(oCom, "@DepartmentName", SqlDbType.VarChar, DeptName);
					CreateParams(oCom, "@BranchName", SqlDbType.VarChar, BranchName);
					using (SqlDataAdapter oAdapter = new SqlDataAdapter(oCom))
					{
						using (DataSet oDataSet = new DataSet())
						{
							oAdapter.Fill(oDataSet, "Workstations");

							if (oDataSet.Tables[0].Rows.Count > 0)
							{
								oWC = new Workstation();
								DataRow oRow = oDataSet.Tables[0].Rows[0];
								oWC.ID = Convert.ToInt32(oRow["ID"]);
								oWC.Name = WorkstationName;
								if (oRow.IsNull("Capacity") == false)
								{
									try
									{
										oWC.MaxCapacity = Convert.ToSingle(oRow["Capacity"]);
									}
									catch { }
								}
								oWC.Description = (string)oRow["Description"];
								oWC.Dept = DeptName;
							}
						}
					}
				}
				return oWC;
			});
		}

		public object GetMachineAndGroup(string MachineName, string MachineGroupName)
		{
			return GetMachineAndGroup(GetSQLConnection(SQLConnectionTypes.Scheduler), m_oAppConfig, MachineName, MachineGroupName);
		}

		/// <summary>
		/// Maps the first row to a Machine with machine id, name, group id and group name, and
		/// gives null when there is no row. Name and GroupName are cast straight to string, so both
		/// columns must be non-null.
		/// </summary>
		internal static object GetMachineAndGroup(SqlServerRetry schedulerRetry, ParadigmPlusAppConfig appConfig, string MachineName, string MachineGroupName)
		{
			return schedulerRetry?.ExecuteWithRetry(schedulerConn =>
			{
				Machine oM = null;
				SqlCommand oCom;
				using (oCom = new SqlCommand("GetMachineAndGroupByMachineNameAndMachineGroupName", schedulerConn))
				{
					oCom.CommandType = CommandType.StoredProcedure;
					oCom.CommandTimeout = appConfig.CommandTimeOut;
					CreateParams(oCom, "@MachineName", SqlDbType.VarChar, MachineName);
					CreateParams(oCom, "@MachineGroupName", SqlDbType.VarChar, MachineGroupName);
					using (SqlDataAdapter oAdapter = new SqlDataAdapter(oCom))
					{
						using (DataSet oDataSet = new DataSet())
						{
							oAdapter.Fill(oDataSet, "IntegrationMachines");

							if (oDataSet.Tables[0].Rows.Count > 0)
							{
								oM = new Machine();
								DataRow oRow = oDataSet.Tables[0].Rows[0];
								oM.MachineID = Convert.ToInt32(oRow["MachineID"]);
								oM.MachineName = (string)oRow["Name"];
								oM.GroupID = Convert.ToInt32(oRow["GroupID"]);
								oM.GroupName = (string)oRow["GroupName"];
							}
						}
					}
				}
				return oM;
			});
		}

		public object GetMachineGroup(string GroupName)
		{
			return GetMachineGroup(GetSQLConnection(SQLConnectionTypes.Scheduler), m_oAppConfig, GroupName);
		}

		/// <summary>
		/// Follows the same pattern for machine groups: the first row gives MachineGroupID and
		/// Name, and no row gives null.
		/// </summary>
		internal static object GetMachineGroup(SqlServerRetry schedulerRetry, ParadigmPlusAppConfig appConfig, string GroupName)
		{
			return schedulerRetry?.ExecuteWithRetry(schedulerConn =>
			{
				MachineGroup oMG = null;
				SqlCommand oCom;
				using (oCom = new SqlCommand("GetMachineGroupByMachineGroupName", schedulerConn))
				{
					oCom.CommandType = CommandType.StoredProcedure;
					oCom.CommandTimeout = appConfig.CommandTimeOut;
					CreateParams(oCom, "@MachineGroupName", SqlDbType.VarChar, GroupName);
					using (SqlDataAdapter oAdapter = new SqlDataAdapter(oCom))
					{
						using (DataSet oDataSet = new DataSet())
						{
							oAdapter.Fill(oDataSet, "MachineGroups");

							if (oDataSet.Tables[0].Rows.Count > 0)
							{
								oMG = new MachineGroup();
								DataRow oRow = oDataSet.Tables[0].Rows[0];
								oMG.GroupID = Convert.ToInt32(oRow["MachineGroupID"]);
								oMG.GroupName = (string)oRow["Name"];
							}
						}
					}
				}
				return oMG;
			});
		}

		public object GetWorkstation(string name)
		{
			return GetWorkstation(GetSQLConnection(SQLConnectionTypes.Scheduler), m_oAppConfig, name);
		}

		/// <summary>
		/// Unlike the other lookups, this creates the WorkCenter before querying. A name with no
		/// matching row returns an empty WorkCenter rather than null; only a null schedulerRetry
		/// gives null.
		/// </summary>
		internal static object GetWorkstation(
			SqlServerRetry schedulerRetry, ParadigmPlusAppConfig appConfig, string name)
		{
			return schedulerRetry?.ExecuteWithRetry(schedulerConn =>
			{
				AWorkCenter oWC = new WorkCenter();
				SqlCommand oCom;
				using (oCom = new SqlCommand("GetWorkstationByName", schedulerConn))
				{
					oCom.CommandType = CommandType.StoredProcedure;
					oCom.CommandTimeout = appConfig.CommandTimeOut;
					CreateParams(oCom, "@WorkstationName", SqlDbType.VarChar, name);
					using (SqlDataAdapter oAdapter = new SqlDataAdapter(oCom))
					{
						using (DataSet oDataSet = new DataSet())
						{
							oAdapter.Fill(oDataSet, "Workstations");

							if (oDataSet.Tables[0].Rows.Count > 0)
							{
								DataRow oRow = oDataSet.Tables[0].Rows[0];
								oWC.ID = Convert.ToInt32(oRow["ID"]);
								oWC.Name = name;
								if (oRow.IsNull("Capacity") == false)
								{
									try
									{
										oWC.MaxCapacity = Convert.ToSingle(oRow["Capacity"]);
									}
									catch { }
								}
								oWC.Description = (string)oRow["Description"];
								if (oRow["DepartmentName"] != System.DBNull.Value)
								{
									oWC.Dept = (string)oRow["DepartmentName"];
								}
							}
						}
					}
				}
				return oWC;
			});
		}

		public double GetItemMasterPartLeadTime(string Code)
		{
			return GetItemMasterPartLeadTime(GetSQLConnection(SQLConnectionTypes.Inventory), m_oAppConfig, Code);
		}

		/// <summary>
		/// rc starts at -1.0 and is returned when the procedure gives no row. The lambda captures
		/// rc, and the trailing ?? rc also yields -1.0 when inventoryRetry is null. For example, a
		/// Code with no row gives -1.0, and a row holding 14 gives 14.0.
		/// </summary>
		internal static double GetItemMasterPartLeadTime(
			SqlServerRetry inventoryRetry, ParadigmPlusAppConfig appConfig, string Code)
		{
			double rc = -1.0;
			return inventoryRetry?.ExecuteWithRetry(inventoryConn =>
			{
				SqlCommand oCom;
				using (oCom = new SqlCommand("GetItemMasterPartLeadTime", inventoryConn))
				{
					CreateParams(oCom, "@Code", SqlDbType.VarChar, Code);

					oCom.CommandType = CommandType.StoredProcedure;
					oCom.CommandTimeout = appConfig.CommandTimeOut;

					using (var oRdr = oCom.ExecuteReader())
					{
						if (oRdr.Read())
						{
							rc = Convert.ToDouble(oRdr[0]);
						}
					}
					return rc;
				}
			}) ?? rc;
		}

		public double GetItemMasterPartQtyOnHand(string Code)
		{
			return GetItemMasterPartQtyOnHand(GetSQLConnection(SQLConnectionTypes.Inventory), m_oAppConfig, Code);
		}

		/// <summary>
		/// Reads the first column of the first row the same way as the lead time lookup. Because
		/// -1.0 marks no row or no connection, a caller can tell it apart from a real quantity of
		/// 0.
		/// </summary>
		internal static double GetItemMasterPartQtyOnHand(
			SqlServerRetry inventoryRetry, ParadigmPlusAppConfig appConfig, string Code)
		{
			double rc = -1.0;
			return inventoryRetry?.ExecuteWithRetry(inventoryConn =>
			{
				SqlCommand oCom;

				using (oCom = new SqlCommand("GetItemMasterPartQtyOnHand", inventoryConn))
				{
					CreateParams(oCom, "@Code", SqlDbType.VarChar, Code);
					oCom.CommandType = CommandType.StoredProcedure;
					oCom.CommandTimeout = appConfig.CommandTimeOut;

					using (var oRdr = oCom.ExecuteReader())
					{
						if (oRdr.Read())
						{
							rc = Convert.ToDouble(oRdr[0]);
						}
					}
					return rc;
				}
			}) ?? rc;
		}

		public double GetItemMasterPartQtyOnHand(string Code, string LocationCode)
		{
			return GetItemMasterPartQtyOnHand(GetSQLConnection(SQLConnectionTypes.Inventory), m_oAppConfig, Code, LocationCode);
		}

		/// <summary>
		/// Returns -1.0 under the same no-row and null-connection rules as the two-argument
		/// overload.
		/// </summary>
		internal static double GetItemMasterPartQtyOnHand(
			SqlServerRetry inventoryRetry, ParadigmPlusAppConfig appConfig, string Code, string LocationCode)
		{
			double rc = -1.0;
			return inventoryRetry?.ExecuteWithRetry(inventoryConn =>
			{
				SqlCommand oCom;

				using (oCom = new SqlCommand("GetItemMasterPartQtyOnHand", inventoryConn))
				{
					CreateParams(oCom, "@Code", SqlDbType.VarChar, Code);
					oCom.CommandType = CommandType.StoredProcedure;
					oCom.CommandTimeout = appConfig.CommandTimeOut;

					using (var oRdr = oCom.ExecuteReader())
					{
						if (oRdr.Read())
						{
							rc = Convert.ToDouble(oRdr[0]);
						}
					}
					return rc;
				}
			}) ?? rc;
		}

		/// <summary>
		/// Passes the inventory connection and m_oAppConfig on to the static overload of
		/// GetItemMasterPartNextSize.
		/// </summary>
		public string GetItemMasterPartNextSize(string GroupName, double StartingSize)
		{
			return GetItemMasterPartNextSize(GetSQLConnection(SQLConnectionTypes.Inventory), m_oAppConfig, GroupName, StartingSize);
		}
	}
}
