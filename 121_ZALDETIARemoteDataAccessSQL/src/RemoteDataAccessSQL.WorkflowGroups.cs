/*
 * Reads and writes workflow data in SQL Server: workflow groups and their statuses, a quote's
 * workflow status, quote and usage queries by status, dealer vendor purchase-order rows, and full
 * workflow definitions. Each public override runs its work inside m_oRetry.ExecuteWithRetry and
 * passes the connection (and the transaction, where one is given) to private helpers, so one
 * logical load or save shares one connection. Loads read parent rows first and then query the
 * child data of each parent on the same connection. GetAllWorkflows then links tasks to each other
 * and looks up parent names. SaveWorkflow writes the header through a procedure, takes the
 * returned ID, and then writes associations, steps, tasks and links in that order inside the same
 * transaction. The association and task savers delete the stored rows and insert them again
 * through a SqlDataAdapter.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Data;
using System.Data.SqlTypes;
using System.Data.SqlClient;
using System.Timers;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using FENMERO.ParadigmSqlRetry.SqlServer;
using ZALDETIA.History;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary.DealerVendor;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region Workflow Group Stuff
        /// <summary>
        /// Loads all the workflow groups and their statuses from the DB.
        /// </summary>
        /// <returns>A WorkflowGrpList containing all workflow groups</returns>
        public override WorkflowGrpList LoadWorkflowGroup()
        {
            // The one-argument lambda receives only a connection, and whatever it returns becomes
            // the method's result. The status lookups below run on that same connection.
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                WorkflowGrpList list = new WorkflowGrpList();
                using (SqlCommand cmd = new SqlCommand("LoadWorkflowGroup", conn))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    // Columns are read by position: 0 is the integer group ID, 1 the name and 2
                    // the security string. Both strings are trimmed of padding.
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            WorkflowGrp wf = new WorkflowGrp();
                            wf.GroupID = dr.GetInt32(0);
                            wf.GroupName = dr.GetString(1).Trim();
                            wf.GroupSecurity = dr.GetString(2).Trim();
                            list.Add(wf);
                        }
                        dr.Close();
                    }
                }

                // Statuses are loaded only after the group reader has been disposed, with one
                // query per group. Three groups therefore cost four round trips.
                foreach (WorkflowGrp grp in list)
                {
                    WorkflowStatusList l = new WorkflowStatusList();
                    // GetWorkflowGroupStatuses appends to the list it is given, so each group gets
                    // a new list to keep statuses from mixing across groups.
                    GetWorkflowGroupStatuses(l, conn, grp.GroupID);
                    grp.GroupStatuses = l;
                }

                return list;
            });
        }

        /// <summary>
        /// Saves the statuses of a workflow group to the DB.
        /// </summary>
        /// <param name="WSL">The workflow statuses to save.</param>
        /// <param name="pplusConn">The database connection to use.</param>
        /// <param name="groupID">The workflow group ID to save the statuses to.</param>
        /// <param name="trans">The SQL transaction to perform the save.</param>
        private void SaveWorkflowGroupStatuses(WorkflowStatusList WSL, SqlConnection pplusConn, int groupID, SqlTransaction trans)
        {
            // The "where 1=0" filter returns no rows, so Fill only brings in the table's columns
            // and, with AddWithKey, its key. SqlCommandBuilder derives the INSERT that Update uses
            // for the rows added below. The select is bound to the caller's transaction so the
            // inserts join it.
            SqlDataAdapter adapter = new SqlDataAdapter(new SqlCommand("select * from WorkflowGroupToWorkflowStatuses where 1=0", pplusConn, trans) { CommandType = CommandType.Text });
            adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            SqlCommandBuilder builder = new SqlCommandBuilder(adapter);
            
            adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            DataSet ds = new DataSet();
            adapter.Fill(ds, "WorkflowGroupToWorkflowStatuses");
            // Each status becomes one link row of (groupID, StatusID). Group 4 with statuses 1 and
            // 7 yields rows (4,1) and (4,7). An empty list adds no rows, and Update then sends
            // nothing.
            foreach (WorkflowStatus status in WSL)
            {
                DataRow row = ds.Tables[0].NewRow();
                row["WorkflowID"] = groupID;
                row["WorkflowStatusID"] = status.StatusID;
                ds.Tables[0].Rows.Add(row);
            }
            // Only rows in the Added state exist in the table, so Update issues inserts only.
            adapter.Update(ds, "WorkflowGroupToWorkflowStatuses");
        }

        /// <summary>
        /// Deletes the workflow group statuses from the DB.
        /// </summary>
        /// <param name="pplusConn">The database connection to use.</param>
        /// <param name="trans">The SQL transaction to perform the delete.</param>
        private void DeleteWorkflowGroupStatuses(SqlConnection pplusConn, SqlTransaction trans)
        {
            // No parameters are passed, so the procedure alone decides which rows it removes. It
            // runs in the caller's transaction, so a later failure in that transaction can roll
            // the delete back.
            SqlCommand cmd = new SqlCommand("DeleteWorkflowGroupStatuses", pplusConn, trans);
            cmd.CommandType = CommandType.StoredProcedure;
            cmd.ExecuteNonQuery();
        }

        /// <summary>
        /// Loads the workflow group statuses.
        /// </summary>
        /// <param name="WSL">The WSL.</param>
        /// <param name="pplusConn">The pplus conn.</param>
        /// <param name="groupID">The group ID.</param>
        private void GetWorkflowGroupStatuses(WorkflowStatusList WSL, SqlConnection pplusConn, int groupID)
        {
            // This command is given no transaction. It runs on the connection passed in, which
            // LoadWorkflowGroup shares across all of its groups.
            SqlCommand cmd = new SqlCommand("LoadWorkflowGroupStatuses", pplusConn);
            cmd.Parameters.AddWithValue("@WorkflowID", groupID);
            cmd.CommandType = CommandType.StoredProcedure;
            SqlDataReader dr = cmd.ExecuteReader();
            while (dr.Read())
            {
                WorkflowStatus wfs = new WorkflowStatus();
                wfs.StatusID = dr.GetInt32(0);
                wfs.StatusName = dr.GetString(1).Trim();
                // Columns 2 and 3 go through ToString and TryParse, so a DBNull (which gives an
                // empty string) or a non-numeric value fails to parse. StatusType or StatusOrder
                // then keeps whatever WorkflowStatus sets by default.
                int i = 0;
                if (int.TryParse(dr.GetValue(2).ToString(), out i))
                {
                    wfs.StatusType = i;
                }
                if(int.TryParse(dr.GetValue(3).ToString(), out i))
                {
                    wfs.StatusOrder = i;
                }
                WSL.Add(wfs);
            }
            dr.Close();
        }
        #endregion

        #region Quote Workflow Statuses
        /// <summary>
        /// Updates the quote workflow status.
        /// </summary>
        /// <param name="QuoteID">The quote ID.</param>
        /// <param name="WorkflowStatus">The new workflow status.</param>
        /// <param name="AddHistory">Whether to add a history entry.</param>
        /// <param name="isUndo">Whether the change reverts an earlier status.</param>
        public override bool UpdateQuoteWorkflowStatus(Guid QuoteID, int WorkflowStatus, bool AddHistory,bool isUndo)
        {
            // Captured by the lambda, filled inside the transaction, and read afterwards to build
            // the history note.
            string StatusName = string.Empty;

            // The two-argument lambda gets a connection and a transaction. The status update, the
            // name lookup and the last-update timestamp are all written under that transaction.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand cmd = new SqlCommand("UpdateQuoteWorkflowStatus", conn, trans))
                {
                    // The status is sent as TinyInt, so the value has to fit 0 to 255 on the
                    // database side.
                    CreateParams(cmd, "@WorkflowStatus", SqlDbType.TinyInt, WorkflowStatus);
                    CreateParams(cmd, "@QuoteID", SqlDbType.UniqueIdentifier, QuoteID);
                    // 900 seconds, the same long timeout used by GetWorkflowStatusName.
                    cmd.CommandTimeout = 900;
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.ExecuteNonQuery();
                }
                // The name is read after the update, within the same transaction. If no status row
                // matches, it stays an empty string and the note ends with nothing after the
                // colon.
                StatusName = GetWorkflowStatusName(WorkflowStatus, conn, trans);
                // The timestamp comes from GetServerTime, and the operation name is passed along
                // as a string.
                SetLastUpdateTime(QuoteID, GetServerTime(), conn, trans, "UpdateQuoteWorkflowStatus");
            });

            // History is saved after ExecuteWithRetry has returned, through _historyService, so it
            // is not part of the database transaction. If the retry call throws, this block is
            // never reached.
            if (AddHistory)
            {
                HistoryEntry he = new HistoryEntry();
                he.ID = Guid.NewGuid();
                he.QuoteID = QuoteID;
                // Both a change and an undo are recorded as QuoteRevisionAdded. Only the note text
                // tells them apart.
                he.HistoryAction = HistoryAction.QuoteRevisionAdded;
                if (!isUndo)
                {
                    he.Note = "Quote workflow status changed to: " + StatusName;
                }
                else
                {
                    he.Note = "Quote workflow status reverted to: " + StatusName;
                }
                _historyService.SaveQuoteHistory(he, UserID, MachineID, DateTime.MinValue);
            }

            // true is the only value this method returns.
            return true;
        }

        /// <summary>
        /// Returns the trimmed first column of the last row read, or an empty string when the
        /// procedure returns no rows.
        /// </summary>
        private string GetWorkflowStatusName(int ID, SqlConnection pplusConn, SqlTransaction trans)
        {
            string name = "";
            SqlCommand cmd = new SqlCommand("GetWorkflowStatusName", pplusConn, trans);
            CreateParams(cmd, "@StatusID", SqlDbType.Int, ID);
            cmd.CommandTimeout = 900;
            cmd.CommandType = CommandType.StoredProcedure;
            SqlDataReader dr = cmd.ExecuteReader();
            while (dr.Read())
            {
                name = dr.GetString(0).Trim();
            }
            dr.Close();
            return name;
        }

      
        #endregion

        #region Worklfow Info

        public override WorkflowInfoList LoadWorkflowInfo(string StatusIDs)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                WorkflowInfoList list = new WorkflowInfoList();
                using (SqlCommand cmd = new SqlCommand("LoadWorkflowInfo", conn))
                {
                    cmd.Parameters.AddWithValue("@status", StatusIDs);
                    cmd.CommandType = CommandType.StoredProcedure;
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            WorkflowInfo wfi = new WorkflowInfo();
                            wfi.QuoteID = dr.GetGuid(0);
                            wfi.QuoteNumber = dr.GetString(1).Trim();
                            // Convert.ToInt32 accepts any numeric column type for the status,
                            // unlike GetInt32.
                            wfi.WorkflowStatus = Convert.ToInt32(dr.GetValue(2));
                            // Columns 3 to 5 may be NULL. In that case the property is left at its
                            // default instead of being read.
                            if (!dr.IsDBNull(3)) wfi.LastChangedDate = dr.GetDateTime(3);
                            if (!dr.IsDBNull(4)) wfi.ClientName = dr.GetString(4).Trim();
                            if (!dr.IsDBNull(5)) wfi.ClientIntID = dr.GetString(5).Trim();
                            list.Add(wfi);
                        }
                    }
                }
                return list;
            });
        }

        /// <summary>
        /// The loop keeps the first column of the last row returned. The count is 0 when there are
        /// no rows.
        /// </summary>
        public override int CountWorkflowStatusUsedByQuote(int StatusID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                int i = 0;
                using (SqlCommand cmd = new SqlCommand("GetCountQuotesWithWorkflowStatus", conn))
                {
                    cmd.Parameters.AddWithValue("@status", StatusID);
                    cmd.CommandType = CommandType.StoredProcedure;
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            i = Convert.ToInt32(dr.GetValue(0));
                        }
                    }
                }
                return i;
            });
        }
        
        /// <summary>
        /// Only the first row is read. With no rows the count stays 0.
        /// </summary>
        public override int CountWorkflowStatusUsedByGroup(int StatusID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                int i = 0;
                using (SqlCommand cmd = new SqlCommand("GetCountWorkflowGroupsWithWorkflowStatus", conn))
                {
                    cmd.Parameters.AddWithValue("@status", StatusID);
                    cmd.CommandType = CommandType.StoredProcedure;
                    using (SqlDataReader dr = cmd.ExecuteReader())
                    {
                        if (dr.Read())
                        {
                            i = Convert.ToInt32(dr.GetValue(0));
                        }
                    }
                }
                return i;
            });
        }

        /// <summary>
        /// Removes, under a transaction, the group-to-status link rows that match the given status.
        /// </summary>
        public override void DeleteFromWorkflowGroupToWorkflowStatuses(int StatusID)
        {
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (SqlCommand cmd = new SqlCommand("DeleteFromWorkflowGroupToWorkflowStatuses", conn, trans))
                {
                    cmd.Parameters.AddWithValue("@status", StatusID);
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.ExecuteNonQuery();
                }
            });
        }


        #endregion

        #region Dealer Purchase Order related

        /// <summary>
        /// The IDs are joined into one comma-separated string for the procedure: [3, 8, 12] becomes
        /// "3,8,12". An empty list gives "".
        /// </summary>
        public override DealerVendorPOList GetDealerVendorPOData(bool GeneratePOs, Guid QuoteID, List<int> ids)
        {
            string sVendorList = "";
            foreach(int num in ids)
            {
                sVendorList += num.ToString() + ",";
            }

            if(sVendorList.Length > 0)
            {
                // Drops the trailing comma that the loop leaves after the last ID.
                sVendorList = sVendorList.Substring(0,sVendorList.Length-1);
            }

            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                DealerVendorPOList List = new DealerVendorPOList();
                // Runs on the retry connection without a transaction. The parameters are typed by
                // AddWithValue from the .NET values.
                SqlCommand cmd = new SqlCommand("GetDealerVendorPOData",conn);
                cmd.Parameters.AddWithValue("@QuoteID", QuoteID);
                cmd.Parameters.AddWithValue("@DealerVendorIDs", sVendorList);
                cmd.Parameters.AddWithValue("@GeneratePOs",GeneratePOs);
                cmd.CommandType = CommandType.StoredProcedure;
                using (SqlDataReader dr = cmd.ExecuteReader())
                {
                    while (dr.Read())
                    {
                        DealerVendorPO DVPO = new DealerVendorPO();
                        DVPO.ID = dr.GetInt32(0);
                        // Columns are read by position. Column 1 is not read, and the
                        // purchase-order number and ID come from columns 2 and 3.
                        DVPO.PONumber = dr.GetInt32(2);
                        DVPO.POID = dr.GetInt32(3);
                        // The status column goes through Convert.ToInt32, so any numeric column
                        // type maps to an int.
                        DVPO.POStatus = Convert.ToInt32(dr[4]);
                        List.Add(DVPO);
                    }
                }
                return List;
            });
        }



        #endregion

        #region Workflow

        public override WorkflowList GetAllWorkflows(bool bCustomProcess)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                WorkflowList lWorkflow = new WorkflowList();

                // ISNULL turns a NULL flag into 0, so asking for non-custom workflows (false) also
                // returns rows whose flag is NULL.
                using (var cmd = new SqlCommand("SELECT * FROM Workflows WHERE ISNULL(IsCustomProcessWF, 0)=@IsCustomProcessWF", conn))
                {
                    cmd.Parameters.AddWithValue("@IsCustomProcessWF", bCustomProcess);
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandTimeout = CommandTimeOut;
                    using (var dr = cmd.ExecuteReader())
                    {
                        while (dr.Read())
                        {
                            Workflow oWorkflow = new Workflow();
                            oWorkflow.WorkflowID = (int)dr["WorkflowID"];
                            oWorkflow.Name = (string)dr["Name"];
                            // A NULL ParentID is stored as 0. The parent lookup below treats any
                            // value that is not above 0 as having no parent.
                            if ((dr["ParentID"]) != DBNull.Value)
                            {
                                oWorkflow.ParentID = (int)dr["ParentID"];
                            }
                            else
                            {
                                oWorkflow.ParentID = 0;
                            }
                            oWorkflow.NumberOfDays = (int)dr["numDays"];
                            // A NULL EmailSubmitter or IsCustomProcessWF is read as false.
                            if (dr["EmailSubmitter"] == DBNull.Value)
                            {
                                oWorkflow.EmailSubmitter = false;
                            }
                            else
                            {
                                oWorkflow.EmailSubmitter = (bool)dr["EmailSubmitter"];
                            }
                            if (dr["IsCustomProcessWF"] == DBNull.Value)
                            {
                                oWorkflow.IsCustomProcessWF = false;
                            }
                            else
                            {
                                oWorkflow.IsCustomProcessWF = (bool)dr["IsCustomProcessWF"];
                            }
                            lWorkflow.Add(oWorkflow);
                        }
                    }
                }

                // The second pass runs after the workflow reader is disposed. Each workflow then
                // issues its own queries for steps, tasks, links and associations on the same
                // connection.
                foreach (Workflow oWorkflow in lWorkflow)
                {
                    oWorkflow.Steps = GetStepsForWorkflow(oWorkflow.WorkflowID, conn);
                    oWorkflow.Tasks = GetWorkflowTasksForWorkflow(oWorkflow.WorkflowID, conn);
                    oWorkflow.TaskLinks = GetLinksForWorkflow(oWorkflow.WorkflowID, conn);
                    GetAssociationsForWorkflow(oWorkflow, conn);
                    // Collects the distinct positive group IDs used by the tasks. Tasks in groups
                    // 2, 0, 2 and 5 add 2 and 5.
                    foreach (WorkflowTask task in oWorkflow.Tasks)
                    {
                        if (!(oWorkflow.GroupIDs.Contains(task.GroupID)) && task.GroupID > 0)
                        {
                            oWorkflow.GroupIDs.Add(task.GroupID);
                        }
                    }
                    foreach (WorkflowLink oLink in oWorkflow.TaskLinks)
                    {
                        // A link is wired only when both of its IDs resolve to tasks in this
                        // workflow's task list. The parent then records the child, and the child
                        // records the parent.
                        if (oWorkflow.Tasks[oLink.ParentID] != null && oWorkflow.Tasks[oLink.ChildID] != null)
                        {
                            oWorkflow.Tasks[oLink.ParentID].ChildTasks.Add(oLink.ChildID);
                            oWorkflow.Tasks[oLink.ChildID].ParentTasks.Add(oLink.ParentID);
                        }
                    }
                    if (oWorkflow.ParentID > 0)
                    {
                        // The parent is looked up only among the workflows loaded by this call,
                        // which share the same custom-process filter. A parent that is not found
                        // leaves ParentName unset.
                        Workflow oParent = lWorkflow[oWorkflow.ParentID];
                        if (oParent != null)
                        {
                            oWorkflow.ParentName = oParent.Name;
                        }
                    }
                }
                return lWorkflow;
            });
        }

        /// <summary>
        /// Runs on the caller's connection with no transaction, using the shared CommandTimeOut.
        /// </summary>
        private WorkflowStepList GetStepsForWorkflow(int workflowID, SqlConnection pplusConn)
        {
            SqlCommand cmd = new SqlCommand("SELECT * from WorkflowSteps WHERE WorkflowID = @WorkflowID", pplusConn);
            cmd.Parameters.AddWithValue("@WorkflowID", workflowID);
            cmd.CommandType = CommandType.Text;
            cmd.CommandTimeout = CommandTimeOut;

            SqlDataReader dr = cmd.ExecuteReader();

            WorkflowStepList oSteps = new WorkflowStepList();

            // StartDay is a running total of NumDays, added in the order the rows are returned.
            // Steps of 3, 5 and 2 days start on days 0, 3 and 8.
            int startday = 0;
            while (dr.Read())
            {
                WorkflowStep oWorkflowStep = new WorkflowStep();
                // The step's Order is taken from the WorkflowStepID column.
                oWorkflowStep.Order = (int)dr["WorkflowStepID"];
                oWorkflowStep.Name = (string)dr["Name"];
                oWorkflowStep.NumDays = (int)dr["NumDays"];
                oWorkflowStep.StartDay = startday;
                startday = (startday + oWorkflowStep.NumDays);
                oSteps.Add(oWorkflowStep);
            }
            dr.Close();

            return oSteps;
        }

        private WorkflowTaskList GetWorkflowTasksForWorkflow(int workflowID, SqlConnection pplusConn)
        {
            SqlCommand cmd = new SqlCommand("SELECT * from WorkflowTasks WHERE WorkflowID = @WorkflowID", pplusConn);
            cmd.Parameters.AddWithValue("@WorkflowID", workflowID);
            cmd.CommandType = CommandType.Text;
            cmd.CommandTimeout = CommandTimeOut;

            SqlDataReader dr = cmd.ExecuteReader();

            WorkflowTaskList oWorkflowTasks = new WorkflowTaskList();
            while (dr.Read())
            {
                // Each row's task definition is fetched by GetTask, which runs its own retry call
                // instead of using pplusConn. WorkflowTask then adds this workflow's placement
                // fields on top of it.
                WorkflowTask oWorkflowTask = new WorkflowTask(GetTask((int)dr["TaskID"]));
                oWorkflowTask.WorkflowID = workflowID;
                oWorkflowTask.GroupID = (int)dr["WorkflowGroupID"];
                oWorkflowTask.Step = (int)dr["WorkflowStep"];
                oWorkflowTask.StartDay = (int)dr["StartDay"];
                oWorkflowTask.Length = (int)dr["Length"];
                oWorkflowTask.BufferDays = (int)dr["BufferDays"];
                oWorkflowTask.Row = (int)dr["Row"];
                oWorkflowTask.Notes = (string)dr["Notes"];
                oWorkflowTask.Required = (bool)dr["Required"];
                oWorkflowTasks.Add(oWorkflowTask);
            }

            dr.Close();
            return oWorkflowTasks;
        }

        private WorkflowLinkList GetLinksForWorkflow(int workflowID, SqlConnection pplusConn)
        {
            SqlCommand cmd = new SqlCommand("SELECT * from WorkflowTasksToWorkflowTasks WHERE WorkflowID = @WorkflowID", pplusConn);
            cmd.Parameters.AddWithValue("@WorkflowID", workflowID);
            cmd.CommandType = CommandType.Text;
            cmd.CommandTimeout = CommandTimeOut;

            SqlDataReader dr = cmd.ExecuteReader();

            WorkflowLinkList oLinks = new WorkflowLinkList();
            while (dr.Read())
            {
                WorkflowLink oLink = new WorkflowLink();
                oLink.ParentID = (int)dr["ParentTaskID"];
                oLink.ChildID = (int)dr["ChildTaskID"];
                // The Type column goes through Convert.ToInt32 before the cast to
                // WorkflowLinkTypes, so any integer column type works.
                oLink.Type = (WorkflowLinkTypes)Convert.ToInt32(dr["Type"]);

                // A NULL SameDayAllowed is read as false.
                if (dr["SameDayAllowed"] == DBNull.Value)
                {
                    oLink.SameDayAllowed = false;
                }
                else
                {
                    oLink.SameDayAllowed = Convert.ToBoolean(dr["SameDayAllowed"]);
                }
                oLinks.Add(oLink);
            }

            dr.Close();

            return oLinks;
        }

        /// <summary>
        /// Stored rows are (order type, segment, client) triples. Each of the three values is
        /// collected into its own distinct list. Rows (1,2,A) and (1,3,A) give OrderTypes {1},
        /// BusinessSegments {2,3} and Clients {A}. SaveWorkflowAssociations writes back every
        /// combination of these lists.
        /// </summary>
        private void GetAssociationsForWorkflow(Workflow oWorkflow, SqlConnection pplusConn)
        {
            WorkflowLinkList oLinks = new WorkflowLinkList();
            SqlCommand cmd = new SqlCommand("SELECT * from WorkflowAssociations WHERE WorkflowID = @WorkflowID", pplusConn);
            cmd.Parameters.AddWithValue("@WorkflowID", oWorkflow.WorkflowID);
            cmd.CommandType = CommandType.Text;
            cmd.CommandTimeout = CommandTimeOut;

            SqlDataReader dr = cmd.ExecuteReader();

            while (dr.Read())
            {
                int orderType = Convert.ToInt32(dr["OrderType"]);
                int businessSegment = (int)dr["BusinessSegment"];
                Guid client = (Guid)dr["Client"];
                if (!oWorkflow.OrderTypes.Contains(orderType))
                {
                    oWorkflow.OrderTypes.Add(orderType);
                }
                if (!oWorkflow.BusinessSegments.Contains(businessSegment))
                {
                    oWorkflow.BusinessSegments.Add(businessSegment);
                }
                if (!oWorkflow.Clients.Contains(client))
                {
                    oWorkflow.Clients.Add(client);
                }

                // An order type of 0 marks the workflow as the default for order types.
                if (orderType == 0)
                {
                    oWorkflow.OrderTypeDefault = true;
                }

                // A business segment of 0 marks the default for segments in the same way.
                if (businessSegment == 0)
                {
                    oWorkflow.BusinessSegmentDefault = true;
                }

                // Guid.Empty as the client marks the default for clients.
                if (client.Equals(Guid.Empty))
                {
                    oWorkflow.ClientDefault = true;
                }
            }

            dr.Close();

        }

        /// <summary>
        /// Goes through its own ExecuteWithRetry call, so it can be used without a caller's
        /// connection. If no row matches taskID, it returns a new Task with none of its fields set
        /// from the database.
        /// </summary>
        private Task GetTask(int taskID)
        {
            return m_oRetry.ExecuteWithRetry((conn) =>
            {
                Task oTask = new Task();

                using (var cmd = new SqlCommand("SELECT * from Tasks WHERE TaskID = @TaskID", conn))
                {
                    cmd.Parameters.AddWithValue("@TaskID", taskID);
                    cmd.CommandType = CommandType.Text;
                    cmd.CommandTimeout = CommandTimeOut;

                    using (var dr = cmd.ExecuteReader())
                    {
                        if (dr.Read())
                        {
                            oTask.TaskID = (int)dr["TaskID"];
                            oTask.Name = (string)dr["Name"];
                            oTask.Type = (TaskTypes)Convert.ToInt32(dr["Type"]);

                            // NULL columns fall back to fixed values: false for the flags, "" for
                            // text, 0 for AppointmentType, and DueToday for EmailOnStatus.
                            if (dr["JustForOneQuote"] == DBNull.Value)
                            {
                                oTask.JustForOneQuote = false;
                            }
                            else
                            {
                                oTask.JustForOneQuote = (bool)dr["JustForOneQuote"];
                            }

                            if (dr["Description"] == DBNull.Value)
                            {
                                oTask.Description = "";
                            }
                            else
                            {

                                oTask.Description = (string)dr["Description"];
                            }

                            if (dr["Message"] == DBNull.Value)
                            {
                                oTask.Message = "";
                            }
                            else
                            {
                                oTask.Message = (string)dr["Message"];
                            }

                            if (dr["EmailGroup"] == DBNull.Value)
                            {
                                oTask.EmailGroup = false;
                            }
                            else
                            {
                                oTask.EmailGroup = (bool)dr["EmailGroup"];
                            }

                            if (dr["AppointmentType"] == DBNull.Value)
                            {
                                oTask.AppointmentType = 0;
                            }
                            else
                            {
                                oTask.AppointmentType = Convert.ToInt32(dr["AppointmentType"]);
                            }

                            if (dr["EmailOnStatus"] == DBNull.Value)
                            {
                                oTask.EmailOnStatus = QuoteTaskStatuses.DueToday;
                            }
                            else
                            {
                                oTask.EmailOnStatus = (QuoteTaskStatuses)Convert.ToInt32(dr["EmailOnStatus"]);
                            }
                        }
                    }
                }
                return oTask;
            });
        }

        /// <summary>
        /// Every write below shares one transaction, and the method returns the workflow ID stored
        /// after the procedure call.
        /// </summary>
        public override int SaveWorkflow(Workflow oWorkflow)
        {
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                using (var cmd = new SqlCommand("SaveWorkflow", conn, trans))
                {
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.CommandTimeout = CommandTimeOut;

                    cmd.Parameters.Add("@WorkflowID", SqlDbType.Int);
                    cmd.Parameters["@WorkflowID"].Value = oWorkflow.WorkflowID;
                    cmd.Parameters.Add("@Name", SqlDbType.VarChar);
                    cmd.Parameters["@Name"].Value = oWorkflow.Name;
                    cmd.Parameters.Add("@ParentID", SqlDbType.Int);
                    cmd.Parameters["@ParentID"].Value = oWorkflow.ParentID;
                    cmd.Parameters.Add("@NumDays", SqlDbType.Int);
                    cmd.Parameters["@NumDays"].Value = oWorkflow.NumberOfDays;
                    cmd.Parameters.Add("@EmailSubmitter", SqlDbType.Bit);
                    cmd.Parameters["@EmailSubmitter"].Value = oWorkflow.EmailSubmitter;
                    cmd.Parameters.Add("@IsCustomProcessWF", SqlDbType.Bit);
                    cmd.Parameters["@IsCustomProcessWF"].Value = oWorkflow.IsCustomProcessWF;

                    // The procedure's scalar result is cast to int and written back to the
                    // workflow. The child savers that follow rely on this ID.
                    oWorkflow.WorkflowID = (int)cmd.ExecuteScalar();
                }

                // Associations are saved first, then steps, tasks and links, all under the same
                // connection and transaction.
                SaveWorkflowAssociations(oWorkflow, conn, trans);
                SaveWorkflowSteps(oWorkflow, conn, trans);
                SaveWorkflowTasks(oWorkflow, conn, trans);
                SaveWorkflowLinks(oWorkflow, conn, trans);

                return oWorkflow.WorkflowID;
            });
        }

        private void SaveWorkflowAssociations(Workflow oWorkflow, SqlConnection pplusConn, SqlTransaction trans)
        {
            // Existing association rows for this workflow are deleted first, so the save replaces
            // them instead of merging with them.
            SqlCommand cmd = new SqlCommand("DELETE FROM WorkflowAssociations WHERE WorkflowID = @WorkflowID", pplusConn, trans);
            cmd.Parameters.AddWithValue("@WorkflowID", oWorkflow.WorkflowID);
            cmd.CommandType = CommandType.Text;
            cmd.CommandTimeout = CommandTimeOut;

            cmd.ExecuteNonQuery();

            // After the delete, this select matches no rows, so Fill loads only the schema for the
            // builder's INSERT. The following Rows.Clear makes sure no loaded row is carried
            // along.
            SqlCommand selectCmd = new SqlCommand("SELECT * from WorkflowAssociations WHERE WorkflowID = @WorkflowID", pplusConn, trans) { CommandType = CommandType.Text, CommandTimeout = CommandTimeOut };
            selectCmd.Parameters.AddWithValue("@WorkflowID", oWorkflow.WorkflowID);
            SqlDataAdapter adapter = new SqlDataAdapter(selectCmd);
            SqlCommandBuilder builder = new SqlCommandBuilder(adapter);
            DataSet ds = new DataSet();
            adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            adapter.Fill(ds, "WorkflowAssociations");
            ds.Tables[0].Rows.Clear();

            // One row is written for every combination of the three lists. Two order types, one
            // segment and three clients give six rows. If any of the lists is empty, no rows are
            // written.
            foreach (int orderType in oWorkflow.OrderTypes)
            {
                foreach (int businessSegment in oWorkflow.BusinessSegments)
                {
                    foreach (Guid client in oWorkflow.Clients)
                    {
                        DataRow row = ds.Tables[0].NewRow();
                        row["WorkflowID"] = oWorkflow.WorkflowID;
                        row["OrderType"] = orderType;
                        row["BusinessSegment"] = businessSegment;
                        row["Client"] = client;
                        ds.Tables[0].Rows.Add(row);
                    }
                }
            }
            adapter.Update(ds, "WorkflowAssociations");
        }

        private void SaveWorkflowTasks(Workflow oWorkflow, SqlConnection conn, SqlTransaction trans)
        {
            // Task rows are deleted and inserted again in the same way, with a fixed 90-second
            // timeout instead of CommandTimeOut.
            SqlCommand cmd = new SqlCommand("DELETE FROM WorkflowTasks WHERE WorkflowID = @WorkflowID", conn, trans);
            cmd.Parameters.AddWithValue("@WorkflowID", oWorkflow.WorkflowID);
            cmd.CommandType = CommandType.Text;
            cmd.CommandTimeout = 90;
            cmd.ExecuteNonQuery();

            SqlCommand selectCmd = new SqlCommand("SELECT * from WorkflowTasks WHERE WorkflowID = @WorkflowID", conn, trans) { CommandType = CommandType.Text, CommandTimeout = 90 };
            selectCmd.Parameters.AddWithValue("@WorkflowID", oWorkflow.WorkflowID);
            SqlDataAdapter adapter = new SqlDataAdapter(selectCmd);
            SqlCommandBuilder builder = new SqlCommandBuilder(adapter);
            DataSet ds = new DataSet();
            adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            adapter.Fill(ds, "WorkflowTasks");
            ds.Tables[0].Rows.Clear();

            // One row is added per task, carrying its task ID, group, step, timing, row, notes and
            // required flag. Update inserts them all under the caller's transaction.
            foreach (WorkflowTask workflowTask in oWorkflow.Tasks)
            {
                DataRow row = ds.Tables[0].NewRow();
                row["TaskID"] = workflowTask.TaskID;
                row["WorkflowID"] = oWorkflow.WorkflowID;
                row["WorkflowGroupID"] = workflowTask.GroupID;
                row["WorkflowStep"] = workflowTask.Step;
                row["StartDay"] = workflowTask.StartDay;
                row["Length"] = workflowTask.Length;
                row["BufferDays"] = workflowTask.BufferDays;
                row["Row"] = workflowTask.Row;
                row["Notes"] = workflowTask.Notes;
                row["Required"] = workflowTask.Required;
                ds.Tables[0].Rows.Add(row);
            }
            adapter.Update(ds, "WorkflowTasks");
        }
        #endregion
    }
}
