/*
 * Stores and loads workflow data in SQL Server: task and workflow-group definitions, a workflow
 * with its steps, tasks and links, the choice of workflow for a quote, and a quote's saved
 * workflow state. Each public method hands a callback to a retry helper (m_oRetry, or
 * m_oRetryNoEnlist for quote saves). Callbacks that take a transaction write data; callbacks that
 * take only a connection read. Collection saves delete a workflow's existing rows and then insert
 * the current ones through a SqlDataAdapter whose commands come from a SqlCommandBuilder. The
 * quote save runs in a fixed order: the QuoteWFInfos row, then tasks, notifications, links, steps,
 * history, the quote's queue status and finally its timestamp, all on one connection and
 * transaction.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL
    {
        #region WorkflowStuff
        /// <summary>
        /// Replaces every WorkflowSteps row for the workflow with its in-memory Steps. The caller
        /// supplies an open connection and a transaction, and both commands and the adapter run on
        /// them, so the delete and the inserts share one unit of work.
        /// </summary>
        private void SaveWorkflowSteps(Workflow oWorkflow, SqlConnection conn, SqlTransaction trans)
        {
            // remove the current steps
            SqlCommand deleteCMD = new SqlCommand("DELETE FROM WorkflowSteps WHERE WorkflowID = @WorkflowID",
                conn, trans)
            { CommandType = System.Data.CommandType.Text, CommandTimeout = CommandTimeOut };
            // The delete runs before the select below, so the select returns no rows for this
            // workflow inside the same transaction and serves only to get the table's schema.
            deleteCMD.Parameters.Add("@WorkflowID", SqlDbType.Int).Value = oWorkflow.WorkflowID;
            deleteCMD.ExecuteNonQuery();

            // Get dataset with a blank record
            SqlCommand selectCMD = new SqlCommand("SELECT * from WorkflowSteps WHERE WorkflowID = @WorkflowID",
                conn, trans)
            { CommandType = CommandType.Text, CommandTimeout = CommandTimeOut };
            selectCMD.Parameters.Add("@WorkflowID", SqlDbType.Int).Value = oWorkflow.WorkflowID;
            SqlDataAdapter oLoadAdapter = new SqlDataAdapter(selectCMD);
            // The builder generates the INSERT command from the SELECT's columns. Rows created
            // with NewRow and Rows.Add have the Added state, so Update issues only inserts here.
            SqlCommandBuilder oCommandBuilder = new SqlCommandBuilder(oLoadAdapter);
            DataSet oDataSet = new DataSet();
            // AddWithKey makes Fill load the table's primary-key information along with the
            // columns, which the command builder can use.
            oLoadAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            oLoadAdapter.Fill(oDataSet, "WorkflowSteps");
            // Clearing guarantees an empty table even if rows were returned, so only the rows
            // built below are sent to the database.
            oDataSet.Tables[0].Rows.Clear();

            // loop through the steps and add a row for each
            foreach (WorkflowStep oStep in oWorkflow.Steps)
            {
                DataRow oRow = oDataSet.Tables[0].NewRow();
                // WorkflowStepID is filled from the step's Order value, not a generated key. For
                // example, steps with Order 1, 2 and 3 are stored with IDs 1, 2 and 3.
                oRow["WorkflowStepID"] = oStep.Order;
                oRow["Name"] = oStep.Name;
                oRow["NumDays"] = oStep.NumDays;
                oRow["WorkflowID"] = oWorkflow.WorkflowID;
                oDataSet.Tables[0].Rows.Add(oRow);
            }

            // update dataset
            oLoadAdapter.Update(oDataSet, "WorkflowSteps");
        }

        /// <summary>
        /// Replaces every WorkflowTasksToWorkflowTasks row for the workflow with its in-memory
        /// TaskLinks, using the same delete, empty-schema select and insert-through-adapter
        /// sequence as the step save, on the caller's connection and transaction.
        /// </summary>
        private void SaveWorkflowLinks(Workflow oWorkflow, SqlConnection conn, SqlTransaction trans)
        {
            // remove the current links
            SqlCommand deleteCMD = new SqlCommand("DELETE FROM WorkflowTasksToWorkflowTasks WHERE WorkflowID = @WorkflowID",
                conn, trans)
            { CommandType = System.Data.CommandType.Text, CommandTimeout = CommandTimeOut };
            deleteCMD.Parameters.Add("@WorkflowID", SqlDbType.Int).Value = oWorkflow.WorkflowID;
            deleteCMD.ExecuteNonQuery();

            // Get dataset with a blank record
            SqlCommand selectCMD = new SqlCommand("SELECT * from WorkflowTasksToWorkflowTasks WHERE WorkflowID = @WorkflowID",
                conn, trans)
            { CommandType = CommandType.Text, CommandTimeout = CommandTimeOut };
            selectCMD.Parameters.Add("@WorkflowID", SqlDbType.Int).Value = oWorkflow.WorkflowID;
            SqlDataAdapter oLoadAdapter = new SqlDataAdapter(selectCMD);
            SqlCommandBuilder oCommandBuilder = new SqlCommandBuilder(oLoadAdapter);
            DataSet oDataSet = new DataSet();
            oLoadAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            oLoadAdapter.Fill(oDataSet, "WorkflowTasksToWorkflowTasks");
            oDataSet.Tables[0].Rows.Clear();

            // loop through the task links and add a row for each
            foreach (WorkflowLink oLink in oWorkflow.TaskLinks)
            {
                DataRow oRow = oDataSet.Tables[0].NewRow();
                // Parent and child hold task IDs. When a workflow is loaded, these pairs are
                // turned back into each task's ChildTasks and ParentTasks lists.
                oRow["ParentTaskID"] = oLink.ParentID;
                oRow["ChildTaskID"] = oLink.ChildID;
                oRow["Type"] = oLink.Type;
                oRow["SameDayAllowed"] = oLink.SameDayAllowed;
                oRow["WorkflowID"] = oWorkflow.WorkflowID;
                oDataSet.Tables[0].Rows.Add(oRow);
            }

            // update dataset
            oLoadAdapter.Update(oDataSet, "WorkflowTasksToWorkflowTasks");

        }

        /// <summary>
        /// Delete a workflow by WorkflowID.
        /// </summary>
        /// <param name="iWorkflowID"></param>
        /// <returns></returns>
        public override bool DeleteWorkflow(int iWorkflowID)
        {
            // Removes a workflow and its dependent rows in five tables with one batched command on
            // the retry helper's transaction.
            return m_oRetry.ExecuteWithRetry<bool>((conn, trans) =>
                {
                    // The five DELETE statements share the single @WorkflowID parameter and run as
                    // one batch, so they are sent together rather than as separate round trips.
                    using (SqlCommand deleteCMD = new SqlCommand("Delete from Workflows WHERE WorkflowID = @WorkflowID " +
                                                            "Delete from WorkflowSteps WHERE WorkflowID = @WorkflowID " +
                                                            "Delete from WorkflowTasks WHERE WorkflowID = @WorkflowID " +
                                                            "Delete from WorkflowTasksToWorkflowTasks WHERE WorkflowID = @WorkflowID " +
                                                            "Delete from WorkflowAssociations WHERE WorkflowID = @WorkflowID ",
                                                        conn, trans)
                    { CommandType = System.Data.CommandType.Text, CommandTimeout = CommandTimeOut })
                    {
                        deleteCMD.Parameters.Add("@WorkflowID", SqlDbType.Int).Value = iWorkflowID;
                        deleteCMD.ExecuteNonQuery();
                    }

                    // True is returned even when no rows matched the ID, because the affected-row
                    // count is not examined.
                    return true;
                });
        }

        /// <summary>
        /// Reads tasks split by type. When customProcess is true it returns only CustomProcessTask
        /// rows; when false it returns every other type. The result is never null and may be empty.
        /// </summary>
        public override TaskList GetAllTasks(bool customProcess)
        {
            return m_oRetry.ExecuteWithRetry<TaskList>(conn =>
                {
                    string command;
                    TaskList oTaskList = new TaskList();
                    if (customProcess)
                    {
                        // The filter value is the enum's integer rendered as text, not caller
                        // input. Both branches compare against the same value with opposite
                        // conditions.
                        command = "SELECT * from Tasks WHERE Type=" + ((int)TaskTypes.CustomProcessTask).ToString();
                    }
                    else
                    {
                        command = "SELECT * from Tasks WHERE NOT Type=" + ((int)TaskTypes.CustomProcessTask).ToString();
                    }
                    using (SqlCommand getSystemsCmd = new SqlCommand(command, conn)
                    { CommandType = System.Data.CommandType.Text, CommandTimeout = CommandTimeOut })
                    {
                        using (SqlDataReader reader = getSystemsCmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                Task oTask = new Task();
                                // TaskID and Name are cast directly, so a NULL in either column
                                // makes the cast throw and ends the read.
                                oTask.TaskID = (int)reader["TaskID"];
                                oTask.Name = (string)reader["Name"];
                                // Convert.ToInt32 accepts any numeric column type, such as the
                                // tinyint that SaveTask writes for Type, before the value is
                                // turned into the enum.
                                oTask.Type = (TaskTypes)Convert.ToInt32(reader["Type"]);
                                // Nullable columns are mapped to defaults: false for the flags, an
                                // empty string for text and 0 for the appointment type.
                                if (reader["JustForOneQuote"] == DBNull.Value)
                                {
                                    oTask.JustForOneQuote = false;
                                }
                                else
                                {
                                    oTask.JustForOneQuote = (bool)reader["JustForOneQuote"];
                                }
                                //Check for NULL values
                                if (reader["Description"] == DBNull.Value)
                                {
                                    oTask.Description = "";
                                }
                                else
                                {
                                    oTask.Description = (string)reader["Description"];
                                }
                                if (reader["Message"] == DBNull.Value)
                                {
                                    oTask.Message = "";
                                }
                                else
                                {
                                    oTask.Message = (string)reader["Message"];
                                }
                                if (reader["EmailGroup"] == DBNull.Value)
                                {
                                    oTask.EmailGroup = false;
                                }
                                else
                                {
                                    oTask.EmailGroup = (bool)reader["EmailGroup"];
                                }
                                if (reader["AppointmentType"] == DBNull.Value)
                                {
                                    oTask.AppointmentType = 0;
                                }
                                else
                                {
                                    oTask.AppointmentType = Convert.ToInt32(reader["AppointmentType"]);
                                }
                                // A NULL EmailOnStatus becomes Started. SaveTask writes NULL
                                // whenever EmailGroup is false, so such a task reads back as
                                // Started.
                                if (reader["EmailOnStatus"] != DBNull.Value)
                                {
                                    oTask.EmailOnStatus = (QuoteTaskStatuses)Convert.ToInt32(reader["EmailOnStatus"]);
                                }
                                else
                                {
                                    oTask.EmailOnStatus = QuoteTaskStatuses.Started;
                                }

                                oTaskList.Add(oTask);
                            }
                        }
                    }
                    return oTaskList;
                });
        }

        /// <summary>
        /// Saves one task through the SaveTask stored procedure. The scalar it returns is taken as
        /// the task's ID and written back into oTask before being returned.
        /// </summary>
        public override int SaveTask(Task oTask)
        {
            // The string parameter type is looked up once from the connection string, outside the
            // retry callback, so every retry uses the same type for Name, Description and Message.
            SqlDbType varCharType = WeltaRia.DetermineI18NStatus.GetVarCharType(ConnectionString);
            return m_oRetry.ExecuteWithRetry<int>((conn, trans) =>
                {
                    using (SqlCommand cmd = new SqlCommand("SaveTask", conn, trans) { CommandType = CommandType.StoredProcedure, CommandTimeout = CommandTimeOut })
                    {
                        cmd.Parameters.Add("@TaskID", SqlDbType.Int);
                        cmd.Parameters["@TaskID"].Value = oTask.TaskID;

                        cmd.Parameters.Add("@Name", varCharType);
                        cmd.Parameters["@Name"].Value = oTask.Name;

                        cmd.Parameters.Add("@Type", SqlDbType.TinyInt);
                        cmd.Parameters["@Type"].Value = oTask.Type;

                        cmd.Parameters.Add("@JustForOneQuote", SqlDbType.Bit);
                        cmd.Parameters["@JustForOneQuote"].Value = oTask.JustForOneQuote;

                        cmd.Parameters.Add("@Description", varCharType);
                        cmd.Parameters["@Description"].Value = oTask.Description;

                        cmd.Parameters.Add("@Message", varCharType);
                        cmd.Parameters["@Message"].Value = oTask.Message;

                        cmd.Parameters.Add("@EmailGroup", SqlDbType.Bit);
                        cmd.Parameters["@EmailGroup"].Value = oTask.EmailGroup;

                        cmd.Parameters.Add("@ApptType", SqlDbType.Int);
                        // The appointment type is sent only for ScheduleAppointment tasks; any
                        // other type stores NULL, which GetAllTasks reads back as 0.
                        if (oTask.Type == TaskTypes.ScheduleAppointment)
                        {
                            cmd.Parameters["@ApptType"].Value = oTask.AppointmentType;
                        }
                        else
                        {
                            cmd.Parameters["@ApptType"].Value = DBNull.Value;
                        }

                        cmd.Parameters.Add("@EmailOnStatus", SqlDbType.TinyInt);
                        // EmailOnStatus is stored only when EmailGroup is true; otherwise NULL is
                        // sent regardless of the task's in-memory status.
                        if (oTask.EmailGroup)
                        {
                            cmd.Parameters["@EmailOnStatus"].Value = oTask.EmailOnStatus;
                        }
                        else
                        {
                            cmd.Parameters["@EmailOnStatus"].Value = DBNull.Value;
                        }

                        // The cast requires the procedure to return an int as its first value. A
                        // NULL or other type throws and leaves oTask.TaskID unchanged.
                        oTask.TaskID = (int)cmd.ExecuteScalar();
                    }

                    return oTask.TaskID;
                });
        }

        /// <summary>
        /// Loads every workflow group. Each column is cast directly, so a NULL Security, Color or
        /// Description throws.
        /// </summary>
        public override WorkflowGroupList GetAllWorkflowGroups()
        {
            return m_oRetry.ExecuteWithRetry<WorkflowGroupList>(conn =>
                {
                    WorkflowGroupList oGroupList = new WorkflowGroupList();
                    using (SqlCommand getSystemsCmd = new SqlCommand("SELECT * from WorkflowGroups", conn)
                    { CommandType = System.Data.CommandType.Text, CommandTimeout = CommandTimeOut })
                    {
                        using (SqlDataReader reader = getSystemsCmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                WorkflowGroup oGroup = new WorkflowGroup();
                                oGroup.GroupID = (int)reader["GroupID"];
                                oGroup.Name = (string)reader["Name"];
                                oGroup.SecuritySetting = (string)reader["Security"];
                                // Color is stored as a 32-bit ARGB integer. FromArgb reverses the
                                // ToArgb conversion that SaveWorkflowGroup performs, for example
                                // 0xFFFF0000 round-trips to opaque red.
                                oGroup.Color = System.Drawing.Color.FromArgb((int)reader["Color"]);
                                oGroup.Description = (string)reader["Description"];
                                oGroupList.Add(oGroup);
                            }
                        }
                    }
                    return oGroupList;
                });
        }

        /// <summary>
        /// Loads one group by ID. If no row matches, it returns a freshly constructed WorkflowGroup
        /// with unset fields rather than null.
        /// </summary>
        public override WorkflowGroup GetWorkflowGroup(int groupID)
        {
            return m_oRetry.ExecuteWithRetry<WorkflowGroup>(conn =>
                {
                    // initialize return value
                    WorkflowGroup oGroup = new WorkflowGroup();

                    using (SqlCommand getSystemsCmd = new SqlCommand("SELECT * from WorkflowGroups WHERE GroupID = @GroupID", conn)
                    { CommandType = System.Data.CommandType.Text, CommandTimeout = CommandTimeOut })
                    {
                        getSystemsCmd.Parameters.Add("@GroupID", SqlDbType.Int).Value = groupID;
                        using (SqlDataReader reader = getSystemsCmd.ExecuteReader())
                        {
                            if (reader.Read())
                            {
                                oGroup.GroupID = (int)reader["GroupID"];
                                oGroup.Name = (string)reader["Name"];
                                oGroup.SecuritySetting = (string)reader["Security"];
                                oGroup.Color = System.Drawing.Color.FromArgb((int)reader["Color"]);
                                oGroup.Description = (string)reader["Description"];
                            }
                        }
                    }
                    return oGroup;
                });
        }

        /// <summary>
        /// Saves a group through the SaveWorkflowGroup procedure and writes the returned ID back
        /// into oGroup. Unlike SaveTask, its string parameters are fixed to VarChar.
        /// </summary>
        public override int SaveWorkflowGroup(WorkflowGroup oGroup)
        {
            return m_oRetry.ExecuteWithRetry<int>((conn, trans) =>
                {
                    using (SqlCommand cmd = new SqlCommand("SaveWorkflowGroup", conn, trans) { CommandType = CommandType.StoredProcedure, CommandTimeout = CommandTimeOut })
                    {
                        cmd.Parameters.Add("@GroupID", SqlDbType.Int);
                        cmd.Parameters["@GroupID"].Value = oGroup.GroupID;

                        cmd.Parameters.Add("@Name", SqlDbType.VarChar);
                        cmd.Parameters["@Name"].Value = oGroup.Name;

                        cmd.Parameters.Add("@Security", SqlDbType.VarChar);
                        cmd.Parameters["@Security"].Value = oGroup.SecuritySetting;

                        cmd.Parameters.Add("@Color", SqlDbType.Int);
                        cmd.Parameters["@Color"].Value = oGroup.Color.ToArgb();

                        cmd.Parameters.Add("@Description", SqlDbType.VarChar);
                        cmd.Parameters["@Description"].Value = oGroup.Description;

                        oGroup.GroupID = (int)cmd.ExecuteScalar();
                    }

                    // Runs after the procedure on the same connection and transaction, so this
                    // update belongs to the same unit of work as the group save.
                    UpdateUsersLastServerUpdate(conn, true, trans);

                    return oGroup.GroupID;
                });
        }

        public override int GetCountTasksWithWorkflowGroup(int groupID)
        {
            return m_oRetry.ExecuteWithRetry<int>(conn =>
            {
                int iCount = 0;
                using (SqlCommand getTaskCmd = new SqlCommand("GetCountTasksWithWorkflowGroup", conn))
                {
                    getTaskCmd.Parameters.AddWithValue("@groupID", groupID);
                    getTaskCmd.Parameters.AddWithValue("@count", 0);
                    getTaskCmd.CommandType = CommandType.StoredProcedure;
                    // The cast throws if the procedure returns no row, a NULL, or a non-int value.
                    iCount = (int)getTaskCmd.ExecuteScalar();
                }
                return iCount;
           });
        }

        public override int GetCountTasksWithTaskID(int taskID)
        {
            return m_oRetry.ExecuteWithRetry<int>(conn =>
            {
                int iCount = 0;
                using (SqlCommand getTaskCmd = new SqlCommand("GetCountTasksWithTaskID", conn))
                {
                    getTaskCmd.Parameters.AddWithValue("@taskID", taskID);
                    getTaskCmd.Parameters.AddWithValue("@count", 0);
                    getTaskCmd.CommandType = CommandType.StoredProcedure;
                    iCount = (int)getTaskCmd.ExecuteScalar();
                }
                return iCount;
            });
        }

        /// <summary>
        /// Deletes only the WorkflowGroups row. Tasks that still carry this GroupID keep it, and
        /// GetWorkflow re-adds such IDs to a loaded workflow's GroupIDs.
        /// </summary>
        public override bool DeleteWorkflowGroup(int groupID)
        {
            return m_oRetry.ExecuteWithRetry<bool>((conn, trans) =>
                {
                    using (SqlCommand deleteCMD = new SqlCommand("Delete from WorkflowGroups WHERE GroupID = @GroupID",
                        conn, trans)
                    { CommandType = System.Data.CommandType.Text, CommandTimeout = CommandTimeOut })
                    {
                        deleteCMD.Parameters.Add("@GroupID", SqlDbType.Int).Value = groupID;
                        deleteCMD.ExecuteNonQuery();
                    }

                    return true;
                });
        }

        /// <summary>
        /// Deletes only the Tasks row for the ID and returns true whether or not a row matched.
        /// </summary>
        public override bool DeleteTask(int taskID)
        {
            return m_oRetry.ExecuteWithRetry<bool>((conn, trans) =>
                {
                    using (SqlCommand deleteCMD = new SqlCommand("Delete from Tasks WHERE TaskID = @TaskID",
                        conn, trans)
                    { CommandType = System.Data.CommandType.Text, CommandTimeout = CommandTimeOut })
                    {
                        deleteCMD.Parameters.Add("@TaskID", SqlDbType.Int).Value = taskID;
                        deleteCMD.ExecuteNonQuery();
                    }

                    return true;
                });
        }

        /// <summary>
        /// Given a quote, matches it against a workflow using Client, BusinessSegment, and OrderType fields.
        /// Finds the best match if there is one.
        /// </summary>
        /// <param name="oQuote"></param>
        /// <returns></returns>
        public override Workflow FindWorkflow(QuoteWFInfo oQuote)
        {
            // Ranks every WorkflowAssociations row against the quote, where 1 is best and 8 is
            // worst. The ranking looks first at client (exact before Guid.Empty), then at order
            // type (exact before 0), then at segment (exact before 0). matchMap keeps one workflow
            // ID per rank, and a later row with the same rank overwrites an earlier one. For a
            // quote with client C, order type 5 and segment 2, a row (C,5,0) ranks 2 and a row
            // (Empty,5,2) ranks 5, so rank 2 wins.
            return m_oRetry.ExecuteWithRetry<Workflow>(conn =>
                {
                    Dictionary<int, int> matchMap = new Dictionary<int, int>();
                    // -1 marks that no match has been found. Any non-positive workflow ID is
                    // treated the same way later on.
                    int bestMatch = -1;
                    Workflow oWorkflow = new Workflow();
                    using (SqlCommand cmd = new SqlCommand("SELECT * from WorkflowAssociations", conn)
                    { CommandType = System.Data.CommandType.Text, CommandTimeout = CommandTimeOut })
                    {
                        using (SqlDataReader reader = cmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                Guid thisClient = (Guid)reader["Client"];
                                int segment = (int)reader["BusinessSegment"];
                                int orderType = (int)reader["OrderType"];
                                int thisWFID = (int)reader["WorkflowID"];
                                int matchValue = 0;

                                if (thisClient.Equals(oQuote.Client))
                                {
                                    if (orderType == oQuote.OrderType)
                                    {
                                        if (segment == oQuote.Segment)
                                        {
                                            // Rank 1 cannot be beaten, so it is stored here and
                                            // the read loop is left at once. The break skips the
                                            // common store below, which is why the assignment is
                                            // repeated here.
                                            matchValue = 1; //All three match
                                            matchMap[matchValue] = thisWFID;
                                            break;
                                        }
                                        else if (segment == 0)
                                        {
                                            matchValue = 2;
                                        }
                                    }
                                    else if (orderType == 0)
                                    {
                                        if (segment == oQuote.Segment)
                                        {
                                            matchValue = 3;
                                        }
                                        else if (segment == 0)
                                        {
                                            matchValue = 4;
                                        }
                                    }
                                }
                                else if (thisClient.Equals(Guid.Empty))
                                {
                                    if (orderType == oQuote.OrderType)
                                    {
                                        if (segment == oQuote.Segment)
                                        {
                                            matchValue = 5;
                                        }
                                        else if (segment == 0)
                                        {
                                            matchValue = 6;
                                        }
                                    }
                                    else if (orderType == 0)
                                    {
                                        if (segment == oQuote.Segment)
                                        {
                                            matchValue = 7;
                                        }
                                        else if (segment == 0)
                                        {
                                            matchValue = 8;
                                        }
                                    }
                                }
                                if (matchValue > 0)
                                {
                                    matchMap[matchValue] = thisWFID;
                                }
                            }
                        }
                    }

                    //Find highest ranked match
                    for (int i = 1; i <= 8; i++)
                    {
                        // Ranks are scanned from best to worst, and the first rank present
                        // supplies the workflow ID.
                        if (matchMap.ContainsKey(i))
                        {
                            bestMatch = matchMap[i];
                            break;
                        }
                    }

                    //Match found, return it
                    if (bestMatch > 0)
                    {
                        // The reader's using block has already closed it, so this call can run
                        // further commands on the same connection, which supports only one open
                        // reader at a time unless multiple active result sets are enabled. With no
                        // match, an empty Workflow is returned.
                        oWorkflow = GetWorkflow(bestMatch, conn);
                    }

                    return oWorkflow;
                });
        }

        /// <summary>
        /// Builds a full workflow on the caller's open connection. It reads the Workflows row
        /// first, then loads steps, tasks, links and associations, and only does so when a positive
        /// WorkflowID was read. A missing row yields a blank Workflow.
        /// </summary>
        private Workflow GetWorkflow(int workflowID, SqlConnection pplusConn)
        {
            SqlDataReader oReader;

            Workflow oWorkflow = new Workflow();

            // get the workflow from the database
            SqlCommand selectCMD = new SqlCommand("SELECT * from Workflows WHERE WorkflowID = @WorkflowID ",
                pplusConn)
            { CommandType = System.Data.CommandType.Text, CommandTimeout = CommandTimeOut };
            selectCMD.Parameters.Add("@WorkflowID", SqlDbType.Int).Value = workflowID;
            // The reader must be closed before the helper calls below run their own commands on
            // the same connection.
            oReader = selectCMD.ExecuteReader();
            if (oReader.Read())
            {
                oWorkflow.WorkflowID = (int)oReader["WorkflowID"];
                oWorkflow.Name = (string)oReader["Name"];
                // NULL ParentID becomes 0 and NULL flags become false. numDays is cast directly,
                // so a NULL there throws.
                if (oReader["ParentID"] != DBNull.Value)
                {
                    oWorkflow.ParentID = (int)oReader["ParentID"];
                }
                else
                {
                    oWorkflow.ParentID = 0;
                }
                if (oReader["EmailSubmitter"] == DBNull.Value)
                {
                    oWorkflow.EmailSubmitter = false;
                }
                else
                {
                    oWorkflow.EmailSubmitter = (bool)oReader["EmailSubmitter"];
                }
                if (oReader["IsCustomProcessWF"] == DBNull.Value)
                {
                    oWorkflow.IsCustomProcessWF = false;
                }
                else
                {
                    oWorkflow.IsCustomProcessWF = (bool)oReader["IsCustomProcessWF"];
                }
                oWorkflow.NumberOfDays = (int)oReader["numDays"];
            }
            oReader.Close();

            // now get the steps, tasks, links and associations
            if (oWorkflow.WorkflowID > 0)
            {
                oWorkflow.Steps = GetStepsForWorkflow(oWorkflow.WorkflowID, pplusConn);
                oWorkflow.Tasks = GetWorkflowTasksForWorkflow(oWorkflow.WorkflowID, pplusConn);
                oWorkflow.TaskLinks = GetLinksForWorkflow(oWorkflow.WorkflowID, pplusConn);
                // Unlike the three calls above, this helper receives the workflow object and fills
                // it in place instead of returning a collection.
                GetAssociationsForWorkflow(oWorkflow, pplusConn);

                //Make sure all necessary GroupIDs are here,
                //even if groups have been deleted
                foreach (WorkflowTask oTask in oWorkflow.Tasks)
                {
                    // Group IDs used by tasks are added even when the group no longer exists. The
                    // check skips IDs of 0 or less and avoids duplicates, so each group ID appears
                    // once.
                    if (!oWorkflow.GroupIDs.Contains(oTask.GroupID) && oTask.GroupID > 0)
                    {
                        oWorkflow.GroupIDs.Add(oTask.GroupID);
                    }
                }

                foreach (WorkflowLink link in oWorkflow.TaskLinks)
                {
                    // Each stored link is expanded into both directions on the tasks it connects:
                    // the child is added to the parent's ChildTasks, and the parent to the child's
                    // ParentTasks. A link is skipped if either end is not found among the
                    // workflow's tasks, that is, if the indexer returns null.
                    if (oWorkflow.Tasks[link.ParentID] != null && oWorkflow.Tasks[link.ChildID] != null)
                    {
                        oWorkflow.Tasks[link.ParentID].ChildTasks.Add(link.ChildID);
                        oWorkflow.Tasks[link.ChildID].ParentTasks.Add(link.ParentID);
                    }
                }
            }
            return oWorkflow;
        }

        /// <summary>
        /// Get a workflow by WorkflowID.
        /// </summary>
        /// <param name="workflowID"></param>
        /// <returns></returns>
        public override Workflow GetWorkflow(int workflowID)
        {
            // Public entry point that runs the connection-based loader inside the retry helper
            // with no transaction.
            return m_oRetry.ExecuteWithRetry<Workflow>(conn =>
                {
                    return GetWorkflow(workflowID, conn);
                });
        }

        /// <summary>
        /// Save the WF info for this quote to pplus database.
        /// </summary>
        /// <returns></returns>
        public override bool SaveQuoteWFInfo(QuoteWFInfo oQuote)
        {
            // Saves the quote's workflow state with a timestamp update, using the separate
            // m_oRetryNoEnlist helper. DateTime.MinValue is passed as the quote's last-modified
            // value that history saves receive.
            return m_oRetryNoEnlist.ExecuteWithRetry<bool>((conn, trans) =>
                {
                    return SaveQuoteWFInfo(oQuote, true, conn, DateTime.MinValue, trans);
                });
        }

        /// <summary>
        /// Same as the single-argument overload, except that the caller decides whether the quote's
        /// last-update time is refreshed.
        /// </summary>
        public bool SaveQuoteWFInfo(QuoteWFInfo oQuote, bool bUpdateTimeStamp)
        {
            return m_oRetryNoEnlist.ExecuteWithRetry<bool>((conn, trans) =>
                {
                    return SaveQuoteWFInfo(oQuote, bUpdateTimeStamp, conn, DateTime.MinValue, trans);
                });
        }

        /// <summary>
        /// Does nothing unless the quote has a positive WorkflowID, and returns true in every case
        /// that completes. All writes use the given connection and transaction.
        /// </summary>
        private bool SaveQuoteWFInfo(QuoteWFInfo oQuote, Boolean bUpdateTimeStamp, SqlConnection pplusConn, DateTime quoteLastModified, SqlTransaction trans)
        {
            if (oQuote.WorkflowID > 0)
            {

                // Get dataset with a blank record
                SqlCommand selectCMD = new System.Data.SqlClient.SqlCommand("SELECT * FROM QuoteWFInfos " +
                                            "WHERE QuoteID = @QuoteID", pplusConn, trans)
                    { CommandType = System.Data.CommandType.Text, CommandTimeout = CommandTimeOut };
                selectCMD.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier).Value = oQuote.QuoteID;
                SqlDataAdapter oLoadAdapter = new SqlDataAdapter(selectCMD);

                // Create command builder.  Auto-Generates Update, Insert, and Delete Statements
                SqlCommandBuilder oCmdBuilder = new SqlCommandBuilder(oLoadAdapter);

                // create the dataset
                DataSet oDataSet = new DataSet();

                // fill dataset
                oLoadAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                oLoadAdapter.Fill(oDataSet, "QuoteWFInfos");

                // Load data.
                bool updating = false;
                DataRow oRow;
                // Upsert. An existing row is edited in place, so Update sends an UPDATE built from
                // the loaded key. Otherwise a new row is filled and added below, so Update sends
                // an INSERT.
                if (oDataSet.Tables[0].Rows.Count > 0)
                {
                    updating = true;
                    oRow = oDataSet.Tables[0].Rows[0];
                }
                else
                {
                    oRow = oDataSet.Tables[0].NewRow();
                }
                oRow["QuoteID"] = oQuote.QuoteID;
                oRow["WorkflowID"] = oQuote.WorkflowID;
                // DateTime.MinValue means no start date and is stored as NULL. Likewise, an empty
                // OriginalUser Guid is stored as NULL.
                if (oQuote.StartDate != DateTime.MinValue)
                {
                    oRow["StartDate"] = oQuote.StartDate;
                }
                else
                {
                    oRow["StartDate"] = DBNull.Value;
                }
                oRow["TotalDays"] = oQuote.TotalDays;
                oRow["Completed"] = oQuote.WorkflowCompleted;
                // save the user context
                oRow["UserContext"] = oQuote.UserContext;
                // save the originating user context
                if (oQuote.OriginalUser == Guid.Empty)
                {
                    oRow["OriginalUser"] = DBNull.Value;
                }
                else
                {
                    oRow["OriginalUser"] = oQuote.OriginalUser;
                }

                if (!updating)
                {
                    // add the row if we are inserting
                    oDataSet.Tables[0].Rows.Add(oRow);
                }

                // update dataset
                oLoadAdapter.Update(oDataSet, "QuoteWFInfos");

                #region Save Steps, Tasks and Active Tasks

                // save the steps, tasks, and active tasks now
                SaveQuoteTasks(oQuote, pplusConn, trans);
                // Tasks are saved first, then notifications, links and steps. Notifications are
                // skipped only when a configuration exists and its SaveWorkflowQueueNotifications
                // flag is false.
                if (AppConfig == null || AppConfig.SaveWorkflowQueueNotifications)
                {
                    SaveQuoteNotifications(oQuote, pplusConn, trans);
                }
                SaveQuoteTaskLinks(oQuote, pplusConn, trans);
                SaveQuoteSteps(oQuote, pplusConn, trans);

                #endregion

                #region Save History

                // Each pending history entry is written on the same connection and transaction
                // with this instance's UserID and MachineID. The list is then cleared, so a later
                // save of the same object does not write the entries again.
                foreach (HistoryEntry entry in oQuote.HistoryEntries)
                {
                    _historyService.SaveQuoteHistory(entry, UserID, MachineID, quoteLastModified, pplusConn, trans);
                }
                oQuote.HistoryEntries.Clear();

                #endregion

                #region Update Quote Workflow Status

                SqlCommand statusCMD =
                  new System.Data.SqlClient.SqlCommand("SELECT WorkflowQueueStatus FROM Quotes " +
                                           "WHERE QuoteID = @QuoteID", pplusConn, trans)
                  { CommandType = System.Data.CommandType.Text, CommandTimeout = CommandTimeOut };
                statusCMD.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier).Value = oQuote.QuoteID;
                // ExecuteScalar returns null when no Quotes row exists, and Convert.ToInt32(null)
                // gives 0. A missing quote is therefore compared as status 0.
                object oCurrentStepID = statusCMD.ExecuteScalar();

                // if the workflow status is null or doesn't match our id then update it
                if (oCurrentStepID == DBNull.Value || Convert.ToInt32(oCurrentStepID) != oQuote.CurrentStepID)
                {
                    // @WorkflowStatus is added by the collection initializer, and @QuoteID is
                    // added afterwards, before the procedure runs.
                    SqlCommand oCmd = new System.Data.SqlClient.SqlCommand("UpdateQuoteWorkflowStatus", pplusConn, trans)
                    {
                            CommandType = System.Data.CommandType.StoredProcedure, CommandTimeout = CommandTimeOut,
                            Parameters = { { "@WorkflowStatus", SqlDbType.Int } }
                    };
                    
                    oCmd.Parameters["@WorkflowStatus"].Value = oQuote.CurrentStepID;
                    // Parameters
                    oCmd.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier);
                    oCmd.Parameters["@QuoteID"].Value = oQuote.QuoteID;
                    oCmd.ExecuteNonQuery();
                }

                #endregion

                // The quote's last-update time is set only when an existing QuoteWFInfos row was
                // updated and the caller asked for it. A first insert never sets it. Server time
                // is used, with "SaveQuoteWFInfo" passed as the label.
                if (updating && bUpdateTimeStamp)
                {
                    SetLastUpdateTime(oQuote.QuoteID, GetServerTime(), pplusConn, trans, "SaveQuoteWFInfo");
                }
            }
            return true;
        }
        #endregion

    }
}
