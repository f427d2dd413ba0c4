// The schedule screens' queries of BaseDataAccess (used by 135's main control, its tabs and dialogs, the completion and
// start date changes, the batch tab and the release to WIP), on the tables and columns the scheduler's tracking SQL (109)
// names: WorkOrders (PlanShipDate, DateCompleted), AssembliesToMasterSchedules (StartDate), AssemblyInstances; the batch
// tab's on Batch and AssemblyToMasterSchedule (as 201's machine SQL names them), the release queue the screens add to, the
// schedules related as children (RelatedMasterSchedules), and the stored views and schedule settings named below. Virtual:
// a host (or a test) can answer them from its own data.
using System;
using System.Collections.Generic;
using System.Data;
using System.Collections;
using System.Data.SqlClient;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.View;

namespace ZALDETIA.SchedulerNET
{
    public partial class BaseDataAccess
    {
        private DataTable SchedulerQuery(string sql, params object[] nameValues)
        {
            using (SqlConnection conn = GetSchedulerConn())
                return Fill(conn, sql, nameValues);
        }

        /// <summary>A work order's number and dates (plan ship, completed); an empty work order when there is none.</summary>
        public virtual WorkOrder GetWorkOrderByWorkOrderID(string workOrderID)
        {
            WorkOrder workOrder = new WorkOrder();
            DataTable table = SchedulerQuery("SELECT WorkOrderNumber, PlanShipDate, DateCompleted FROM WorkOrders WITH(NOLOCK) WHERE CAST(WorkOrderID AS VARCHAR(50)) = @ID",
                "@ID", workOrderID);
            if (table.Rows.Count > 0)
            {
                workOrder.WorkOrderNumber = Get(table.Rows[0], "WorkOrderNumber", string.Empty);
                workOrder.PlanShipDate = Get(table.Rows[0], "PlanShipDate", DateTime.MinValue);
                workOrder.CompletedDate = Get(table.Rows[0], "DateCompleted", DateTime.MinValue);
            }
            return workOrder;
        }

        /// <summary>The start dates of a work order's assemblies on every schedule.</summary>
        public virtual List<DateTime> GetAssemblyStartDatesByWorkOrderID(string workOrderID)
        {
            List<DateTime> dates = new List<DateTime>();
            DataTable table = SchedulerQuery("SELECT ATMS.StartDate FROM AssembliesToMasterSchedules ATMS WITH(NOLOCK) " +
                "INNER JOIN AssemblyInstances AI WITH(NOLOCK) ON AI.AssemblyInstanceID = ATMS.AssemblyInstanceID " +
                "WHERE CAST(AI.WorkOrderID AS VARCHAR(50)) = @ID ORDER BY ATMS.StartDate", "@ID", workOrderID);
            foreach (DataRow row in table.Rows)
                dates.Add(Get(row, "StartDate", DateTime.MinValue));
            return dates;
        }

        /// <summary>
        /// The work order's first assembly on a schedule: its start date and assembly; the start date it has before a
        /// change is the one stored. Nothing is set when the work order has no assembly there.
        /// </summary>
        public virtual void GetWorkOrderToScheduleStartInfo(string workOrderID, int scheduleID, ref DateTime assemblyStartDate,
            ref string scheduleAssemblyID, ref DateTime originalStartDate)
        {
            DataTable table = SchedulerQuery("SELECT TOP 1 ATMS.AssemblyInstanceID, ATMS.StartDate FROM AssembliesToMasterSchedules ATMS WITH(NOLOCK) " +
                "INNER JOIN AssemblyInstances AI WITH(NOLOCK) ON AI.AssemblyInstanceID = ATMS.AssemblyInstanceID " +
                "WHERE CAST(AI.WorkOrderID AS VARCHAR(50)) = @ID AND ATMS.MasterScheduleID = @ScheduleID ORDER BY ATMS.StartDate",
                "@ID", workOrderID, "@ScheduleID", scheduleID);
            if (table.Rows.Count > 0)
            {
                scheduleAssemblyID = Convert.ToString(table.Rows[0]["AssemblyInstanceID"]);
                assemblyStartDate = Get(table.Rows[0], "StartDate", DateTime.MinValue);
                originalStartDate = assemblyStartDate;
            }
        }

        /// <summary>
        /// The batches of a schedule waiting in the release queue: the queue entry (its attempts, the date added, which of
        /// release, reports and machines are processed, its error) with the batch's name and number of assemblies.
        /// </summary>
        public virtual DataTable GetBatchesProcessing(int scheduleID)
        {
            return SchedulerQuery("SELECT Q.ReleaseQueueID, Q.BatchID, B.Name, Q.NumberOfAttempts, Q.DateAdded, Q.ReleaseProcessed, " +
                "Q.ReportsProcessed, Q.MachinesProcessed, Q.ErrorID, (SELECT COUNT(*) FROM AssemblyToMasterSchedule ATMS WITH(NOLOCK) " +
                "WHERE ATMS.BatchID = Q.BatchID) AS NumAssemblies FROM ScheduleReleaseQueue Q WITH(NOLOCK) " +
                "INNER JOIN Batch B WITH(NOLOCK) ON B.BID = Q.BatchID WHERE EXISTS (SELECT 1 FROM AssemblyToMasterSchedule ATMS WITH(NOLOCK) " +
                "WHERE ATMS.BatchID = Q.BatchID AND ATMS.MasterScheduleID = @ScheduleID) ORDER BY Q.DateAdded",
                "@ScheduleID", scheduleID);
        }

        /// <summary>The released batches of a schedule (no longer in the release queue): name, dates and number of assemblies.</summary>
        public virtual DataTable GetBatchesProcessed(int scheduleID)
        {
            return SchedulerQuery("SELECT B.BID, B.Name, MIN(ATMS.StartDate) AS StartDate, MAX(ATMS.CompletionDate) AS CompletionDate, " +
                "COUNT(ATMS.AssemblySequenceID) AS NumAssemblies FROM Batch B WITH(NOLOCK) " +
                "INNER JOIN AssemblyToMasterSchedule ATMS WITH(NOLOCK) ON ATMS.BatchID = B.BID WHERE ATMS.MasterScheduleID = @ScheduleID " +
                "AND NOT EXISTS (SELECT 1 FROM ScheduleReleaseQueue Q WITH(NOLOCK) WHERE Q.BatchID = B.BID) GROUP BY B.BID, B.Name ORDER BY B.BID",
                "@ScheduleID", scheduleID);
        }

        /// <summary>The errors the release queue recorded for a batch: when and what.</summary>
        public virtual DataTable GetBatchErrors(string batchID)
        {
            return SchedulerQuery("SELECT B.Name, E.DateAdded, E.ErrorMessage FROM ScheduleReleaseQueue Q WITH(NOLOCK) " +
                "INNER JOIN ScheduleReleaseQueueErrors E WITH(NOLOCK) ON E.ErrorID = Q.ErrorID INNER JOIN Batch B WITH(NOLOCK) ON B.BID = Q.BatchID " +
                "WHERE Q.BatchID = @BatchID ORDER BY E.DateAdded", "@BatchID", batchID);
        }

        /// <summary>A schedule and the schedules related to it as its children (the schedule comes first).</summary>
        public virtual MasterScheduleList GetRelatedSchedulesCount(int scheduleID, string userID)
        {
            MasterScheduleList schedules = new MasterScheduleList();
            DataTable table = SchedulerQuery("SELECT MS.MSID, MS.Name FROM MasterSchedule MS WITH(NOLOCK) WHERE MS.MSID = @ScheduleID " +
                "OR MS.MSID IN (SELECT R.ChildMasterScheduleID FROM RelatedMasterSchedules R WITH(NOLOCK) WHERE R.MasterScheduleID = @ScheduleID) " +
                "ORDER BY CASE WHEN MS.MSID = @ScheduleID THEN 0 ELSE 1 END, MS.Sequence", "@ScheduleID", scheduleID);
            foreach (DataRow row in table.Rows)
            {
                MasterSchedule schedule = new MasterSchedule();
                schedule.ScheduleID = Get(row, "MSID", 0);
                schedule.Name = Get(row, "Name", string.Empty);
                schedules.Add(schedule);
            }
            return schedules;
        }

        /// <summary>
        /// The assemblies on the given schedules of the work orders of the selected items (IViewTag, by their sequence), with
        /// the status asked for (Active: not complete).
        /// </summary>
        public virtual AssemblySequencesList GetAssemblySequenceForRelatedSchedule(AssemblyStatus status, MasterScheduleList schedules, ArrayList items)
        {
            AssemblySequencesList assemblies = new AssemblySequencesList();
            if (schedules.Count == 0 || items.Count == 0)
                return assemblies;
            List<object> nameValues = new List<object>();
            StringBuilder scheduleIDs = new StringBuilder();
            for (int i = 0; i < schedules.Count; i++)
            {
                scheduleIDs.Append(i == 0 ? "@S" : ",@S").Append(i);
                nameValues.Add("@S" + i);
                nameValues.Add(schedules[i].ScheduleID);
            }
            StringBuilder sequenceIDs = new StringBuilder();
            for (int i = 0; i < items.Count; i++)
            {
                sequenceIDs.Append(i == 0 ? "@A" : ",@A").Append(i);
                nameValues.Add("@A" + i);
                nameValues.Add(((IViewTag)items[i]).SequenceID);
            }
            nameValues.Add("@Status");
            nameValues.Add((int)status);
            DataTable table = SchedulerQuery("SELECT S.AssemblySequenceID, S.WorkOrderID, ATMS.MasterScheduleID, ATMS.Status FROM AssemblySequence S WITH(NOLOCK) " +
                "INNER JOIN AssemblyToMasterSchedule ATMS WITH(NOLOCK) ON ATMS.AssemblySequenceID = S.AssemblySequenceID " +
                "WHERE ATMS.MasterScheduleID IN (" + scheduleIDs + ") AND S.WorkOrderID IN (SELECT W.WorkOrderID FROM AssemblySequence W WITH(NOLOCK) " +
                "WHERE W.AssemblySequenceID IN (" + sequenceIDs + ")) AND (ATMS.Status = @Status OR (@Status = 6 AND ATMS.Status < 2)) " +
                "ORDER BY ATMS.MasterScheduleID, S.AssemblySequenceID", nameValues.ToArray());
            foreach (DataRow row in table.Rows)
            {
                AssemblySequenceArray assembly = new AssemblySequenceArray();
                assembly.AssemblySequenceID = Get(row, "AssemblySequenceID", 0);
                assembly.WorkOrderID = Get(row, "WorkOrderID", 0);
                assembly.MasterScheduleID = Get(row, "MasterScheduleID", 0);
                assembly.AssemblyStatus = (AssemblyStatus)Get(row, "Status", 0);
                assemblies.Add(assembly);
            }
            return assemblies;
        }

        /// <summary>
        /// An assembly's start on a schedule: its start date and shift; the start date it has before a change is the one
        /// stored. Nothing is set when the assembly is not on the schedule.
        /// </summary>
        public virtual void GetAssemblyToScheduleStartInfo(int assemblySequenceID, int scheduleID, ref DateTime startDate, ref string shiftID,
            ref DateTime originalStartDate)
        {
            DataTable table = SchedulerQuery("SELECT StartDate, ShiftID FROM AssemblyToMasterSchedule WITH(NOLOCK) " +
                "WHERE AssemblySequenceID = @ID AND MasterScheduleID = @ScheduleID", "@ID", assemblySequenceID, "@ScheduleID", scheduleID);
            if (table.Rows.Count > 0)
            {
                startDate = Get(table.Rows[0], "StartDate", DateTime.MinValue);
                shiftID = Convert.ToString(table.Rows[0]["ShiftID"]);
                originalStartDate = startDate;
            }
        }
        // The stored views (SchedulerViews: ViewID, Name, ViewType, IsDefault and Definition, the view's GetSerialization XML)
        // and the filter of assembly IDs a report's view items are read through (ViewFilterIDs: FilterID, ItemID).

        /// <summary>A stored view, rebuilt from its definition; null when there is none of that ID.</summary>
        public virtual IView GetView(string viewID)
        {
            DataTable table = SchedulerQuery("SELECT ViewID, Name, ViewType, IsDefault, Definition FROM SchedulerViews WITH(NOLOCK) " +
                "WHERE CAST(ViewID AS VARCHAR(50)) = @ID", "@ID", viewID);
            return table.Rows.Count == 0 ? null : ReadView(table.Rows[0]);
        }

        /// <summary>
        /// A view from its stored row: the assembly and cut list views as AssemblyView, the shipping ones as ShippingView,
        /// the rest as WorkOrderView; its fields with their filters and its sort from the definition.
        /// </summary>
        protected static IView ReadView(DataRow row)
        {
            ViewTypes type = (ViewTypes)Get(row, "ViewType", 0);
            BaseView view = type == ViewTypes.Assembly || type == ViewTypes.AssemblyView || type == ViewTypes.AssemblyToSchedule || type == ViewTypes.Cutlist
                ? (BaseView)new AssemblyView() : type == ViewTypes.Shipping || type == ViewTypes.ShippingDetails ? new ShippingView() : new WorkOrderView();
            view.ViewType = type;
            view.ID = Convert.ToString(row["ViewID"]);
            view.Name = Get(row, "Name", string.Empty);
            view.Default = Get(row, "IsDefault", false);
            XmlDocument definition = new XmlDocument();
            definition.LoadXml(Get(row, "Definition", "<View/>"));
            view.SearchFilter = definition.DocumentElement.GetAttribute("SearchFilter") == bool.TrueString;
            foreach (XmlElement element in definition.DocumentElement.SelectNodes("Field"))
            {
                ViewField field = new ViewField { ID = element.GetAttribute("ID"), Name = element.GetAttribute("Name"), BackendName = element.GetAttribute("BackendName") };
                field.FilterOperand = element.GetAttribute("FilterOperand") == FilterOperand.Or.ToString() ? FilterOperand.Or : FilterOperand.And;
                foreach (XmlElement filter in element.SelectNodes("Filter"))
                    field.Filters.Add(filter.InnerText);
                view.Fields.Add(field);
            }
            foreach (XmlElement element in definition.DocumentElement.SelectNodes("Sort"))
            {
                int column = int.Parse(element.GetAttribute("ColumnNumber"));
                Type columnType = ViewField.GetColumnTypeFromString(element.GetAttribute("Type"));
                view.ViewSortFields.Add(element.GetAttribute("OrderBy") == "2" ? (object)new SortByViewColumnDesc(column, columnType) : new SortByViewColumn(column, columnType));
            }
            return view;
        }

        /// <summary>Stores the IDs (assembly sequences) under a new filter ID, which the view item queries are then limited to.</summary>
        public virtual string PopulateViewFilterIDs(ArrayList ids)
        {
            string filterID = Guid.NewGuid().ToString();
            foreach (object id in ids)
                SchedulerQuery("INSERT INTO ViewFilterIDs (FilterID, ItemID) VALUES (@FilterID, @ItemID)", "@FilterID", filterID, "@ItemID", Convert.ToString(id));
            return filterID;
        }

        public virtual void PurgeViewFilterIDs(string filterID)
        {
            SchedulerQuery("DELETE FROM ViewFilterIDs WHERE FilterID = @FilterID", "@FilterID", filterID);
        }

        /// <summary>
        /// Fills the view with the assemblies of the schedules (those of the filter ID when one is given, else those of
        /// the list; an instruction given limits them to the assemblies that have it): one item an assembly, its values
        /// the view's fields (their backend names, columns of AssemblySequenceViewItems), its tag the assembly.
        /// </summary>
        public virtual void GetAssemblySequenceViewItemsWithPaging(IView view, ArrayList scheduleIDs, ArrayList assemblySequenceIDs, string assemblyInstruction,
            string filterID)
        {
            FillViewItems(view, "AssemblySequenceViewItems", scheduleIDs, assemblySequenceIDs, assemblyInstruction, filterID, false);
        }

        /// <summary>As GetAssemblySequenceViewItemsWithPaging, with the cut list's columns (AssemblySequenceCutListViewItems).</summary>
        public virtual void GetAssemblySequenceCutListViewItemsWithPaging(IView view, ArrayList scheduleIDs, ArrayList assemblySequenceIDs,
            string assemblyInstruction, string filterID)
        {
            FillViewItems(view, "AssemblySequenceCutListViewItems", scheduleIDs, assemblySequenceIDs, assemblyInstruction, filterID, false);
        }

        private void FillViewItems(IView view, string source, ArrayList scheduleIDs, ArrayList ids, string assemblyInstruction, string filterID, bool workOrders)
        {
            List<object> nameValues = new List<object>();
            string key = workOrders ? "V.WorkOrderID" : "V.AssemblySequenceID";
            StringBuilder where = new StringBuilder("V.MasterScheduleID IN (").Append(InList("@S", scheduleIDs, nameValues)).Append(")");
            if (!string.IsNullOrEmpty(filterID))
            {
                where.Append(" AND CAST(" + key + " AS VARCHAR(50)) IN (SELECT ItemID FROM ViewFilterIDs WHERE FilterID = @FilterID)");
                nameValues.Add("@FilterID");
                nameValues.Add(filterID);
            }
            else if (ids != null && ids.Count > 0)
                where.Append(" AND " + key + " IN (").Append(InList("@A", ids, nameValues)).Append(")");
            FillViewItems(view, source, workOrders, where + Instruction(assemblyInstruction, nameValues), nameValues);
        }

        /// <summary>The condition that the item's assembly (V.AssemblySequenceID) has the instruction; none without one.</summary>
        private static string Instruction(string assemblyInstruction, List<object> nameValues)
        {
            if (string.IsNullOrEmpty(assemblyInstruction))
                return string.Empty;
            nameValues.Add("@Instruction");
            nameValues.Add(assemblyInstruction);
            return " AND EXISTS (SELECT 1 FROM AssemblySequence S WITH(NOLOCK) INNER JOIN AssemblyInstruction I WITH(NOLOCK) ON I.AssemblyID = S.AssemblyID " +
                "WHERE S.AssemblySequenceID = V.AssemblySequenceID AND I.Name = @Instruction)";
        }

        /// <summary>
        /// Fills the view with the rows of the source (a view of the scheduler database, one row an assembly or a work order)
        /// that meet the condition, in their sort order, a page of them when the view pages: one item a row, its values the
        /// view's fields (their backend names), its tag the assembly (AssemblyViewTag) or work order (WorkOrderViewTag).
        /// </summary>
        private void FillViewItems(IView view, string source, bool workOrders, string where, List<object> nameValues)
        {
            string key = workOrders ? "V.WorkOrderID" : "V.AssemblySequenceID";
            StringBuilder sql = new StringBuilder("SELECT " + key + " AS ItemID, V.WorkOrderID, V.WorkOrderNumber, V.StartDate, V.QuoteID, V.BatchID, V.Hold, V.Rush");
            foreach (ViewField field in view.Fields)
                sql.Append(", V.[").Append(field.BackendName.Replace("]", "]]")).Append("]");
            sql.Append(" FROM ").Append(source).Append(" V WITH(NOLOCK) WHERE ").Append(where).Append(" ORDER BY V.SortOrder, ").Append(key);
            if (view.Paging != null && view.Paging.PageSize > 0 && view.Paging.PageNo > 0)
            {
                sql.Append(" OFFSET @Skip ROWS FETCH NEXT @Take ROWS ONLY");
                nameValues.AddRange(new object[] { "@Skip", (view.Paging.PageNo - 1) * view.Paging.PageSize, "@Take", view.Paging.PageSize });
            }
            view.ViewItems.Clear();
            foreach (DataRow row in SchedulerQuery(sql.ToString(), nameValues.ToArray()).Rows)
            {
                ViewItem item = new ViewItem();
                for (int i = 0; i < view.Fields.Count; i++)
                    item.Fields.Add(new ViewValue { Value = row[8 + i] == DBNull.Value ? null : row[8 + i] });
                ViewTag tag = workOrders ? (ViewTag)new WorkOrderViewTag() : new AssemblyViewTag();
                tag.ID = Convert.ToString(row["ItemID"]);
                tag.SequenceID = tag.ID;
                tag.WorkOrderID = Convert.ToString(row["WorkOrderID"]);
                tag.Number = Convert.ToString(row["WorkOrderNumber"]);
                tag.StartDate = Get(row, "StartDate", DateTime.MinValue);
                tag.QuoteID = Convert.ToString(row["QuoteID"]);
                tag.BatchID = Convert.ToString(row["BatchID"]);
                tag.Hold = Get(row, "Hold", false);
                tag.RushOrder = Get(row, "Rush", false);
                item.Tag = tag;
                view.ViewItems.Add(item);
            }
        }

        /// <summary>The parameter list of an IN (...): one parameter a value, named prefix0, prefix1...</summary>
        private static string InList(string prefix, IList values, IList nameValues)
        {
            StringBuilder list = new StringBuilder();
            for (int i = 0; i < values.Count; i++)
            {
                list.Append(i == 0 ? "" : ",").Append(prefix).Append(i);
                nameValues.Add(prefix + i);
                nameValues.Add(values[i]);
            }
            return list.Length == 0 ? "NULL" : list.ToString();
        }
        // The schedule screens' queries of the main control (135's MainSchedulesControl and its tabs), on the tables above:
        // MasterSchedule (MSID, Name, ScheduleType, DefaultViewID, ParentMasterScheduleID, Sequence, BinningAssembly,
        // BinningClass, BinsPerCart), ParentMasterSchedule (PMSID, Name, DefaultViewID), WorkOrderToMasterSchedule, Shifts,
        // MachinesToMasterSchedule, ScheduleReportsToMasterSchedule, LinkToReport, SessionSpecificValues, SearchFilters,
        // ItemsToUser, PerformanceData and the release queue's items, reports and machines.

        private void SchedulerExecute(string sql, params object[] nameValues)
        {
            using (SqlConnection conn = GetSchedulerConn())
                Execute(conn, sql, nameValues);
        }

        private static bool IsWorkOrderTag(IViewTag tag)
        {
            return tag is WorkOrderViewTag || tag is WorkOrderToScheduleViewTag || tag is WorkOrderToWorkcenterViewTag;
        }

        /// <summary>The sequence IDs of view tags (IViewTag) or of the IDs themselves.</summary>
        private static ArrayList SequenceIDs(IEnumerable items)
        {
            ArrayList ids = new ArrayList();
            foreach (object item in items)
                ids.Add(item is IViewTag ? ((IViewTag)item).SequenceID : Convert.ToString(item));
            return ids;
        }

        private static MasterSchedule ReadMasterSchedule(DataRow row)
        {
            MasterSchedule schedule = new MasterSchedule();
            schedule.ScheduleID = Get(row, "MSID", 0);
            schedule.Name = Get(row, "Name", string.Empty);
            schedule.ScheduleType = (ScheduleTypes)Get(row, "ScheduleType", 0);
            schedule.DefaultViewID = Get(row, "DefaultViewID", 0);
            schedule.BinningAssembly = Get(row, "BinningAssembly", string.Empty);
            schedule.BinningClass = Get(row, "BinningClass", string.Empty);
            schedule.BinsPerCart = Get(row, "BinsPerCart", 0);
            int parentID = Get(row, "ParentMasterScheduleID", 0);
            if (parentID != 0)
                schedule.ParentMasterScheduleID.Add(parentID);
            return schedule;
        }

        private const string MasterScheduleColumns = "MS.MSID, MS.Name, MS.ScheduleType, MS.DefaultViewID, MS.ParentMasterScheduleID, MS.BinningAssembly, " +
            "MS.BinningClass, MS.BinsPerCart";

        /// <summary>The schedules (active ones only, when asked), those the user may see when restricted, in their order.</summary>
        public virtual MasterScheduleList GetAllMasterSchedules(bool activeOnly, bool byUser, string userID)
        {
            MasterScheduleList schedules = new MasterScheduleList();
            DataTable table = SchedulerQuery("SELECT " + MasterScheduleColumns + " FROM MasterSchedule MS WITH(NOLOCK) WHERE (@Active = 0 OR MS.Active = 1) " +
                "AND (@ByUser = 0 OR NOT EXISTS (SELECT 1 FROM ItemsToUser U WITH(NOLOCK) WHERE U.ItemID = CAST(MS.MSID AS VARCHAR(50)) AND U.ItemType = @Type) " +
                "OR EXISTS (SELECT 1 FROM ItemsToUser U WITH(NOLOCK) WHERE U.ItemID = CAST(MS.MSID AS VARCHAR(50)) AND U.ItemType = @Type AND U.UserID = @UserID)) " +
                "ORDER BY MS.Sequence, MS.Name", "@Active", activeOnly, "@ByUser", byUser, "@Type", (int)ToUser.ItemType.Schedule, "@UserID", userID);
            foreach (DataRow row in table.Rows)
                schedules.Add(ReadMasterSchedule(row));
            return schedules;
        }

        /// <summary>A schedule by its ID; null when there is none.</summary>
        public virtual MasterSchedule GetMasterSchedule(string scheduleID)
        {
            DataTable table = SchedulerQuery("SELECT " + MasterScheduleColumns + " FROM MasterSchedule MS WITH(NOLOCK) WHERE CAST(MS.MSID AS VARCHAR(50)) = @ID",
                "@ID", scheduleID);
            return table.Rows.Count == 0 ? null : ReadMasterSchedule(table.Rows[0]);
        }

        public virtual ParentMasterScheduleList GetAllParentMasterSchedules(bool activeOnly)
        {
            ParentMasterScheduleList parents = new ParentMasterScheduleList();
            foreach (DataRow row in SchedulerQuery("SELECT PMSID, Name, DefaultViewID FROM ParentMasterSchedule WITH(NOLOCK) WHERE (@Active = 0 OR Active = 1) ORDER BY Name",
                "@Active", activeOnly).Rows)
                parents.Add(ReadParentMasterSchedule(row));
            return parents;
        }

        /// <summary>A parent schedule by its ID; null when there is none.</summary>
        public virtual ParentMasterSchedule GetParentMasterSchedule(string scheduleID)
        {
            DataTable table = SchedulerQuery("SELECT PMSID, Name, DefaultViewID FROM ParentMasterSchedule WITH(NOLOCK) WHERE CAST(PMSID AS VARCHAR(50)) = @ID", "@ID", scheduleID);
            return table.Rows.Count == 0 ? null : ReadParentMasterSchedule(table.Rows[0]);
        }

        private static ParentMasterSchedule ReadParentMasterSchedule(DataRow row)
        {
            ParentMasterSchedule parent = new ParentMasterSchedule();
            parent.ScheduleID = Get(row, "PMSID", 0);
            parent.Name = Get(row, "Name", string.Empty);
            parent.DefaultViewID = Get(row, "DefaultViewID", 0);
            return parent;
        }

        /// <summary>The company's shifts: NameInt items under the FENMERO schema, NameGUID items otherwise.</summary>
        public virtual object GetAllCompanyShifts()
        {
            DataTable table = SchedulerQuery("SELECT ShiftID, Name FROM Shifts WITH(NOLOCK) ORDER BY Name");
            if (SchedulerConfiguration.UseFENMEROSchema)
            {
                NameIntList intShifts = new NameIntList();
                foreach (DataRow row in table.Rows)
                    intShifts.Add(new NameInt { Name = Get(row, "Name", string.Empty), ID = Convert.ToInt32(row["ShiftID"]) });
                return intShifts;
            }
            ZALDETIA.CommonLibrary.NameValue.NameGUIDList shifts = new ZALDETIA.CommonLibrary.NameValue.NameGUIDList();
            foreach (DataRow row in table.Rows)
                shifts.Add(new ZALDETIA.CommonLibrary.NameValue.NameGUID { Name = Get(row, "Name", string.Empty), ID = new Guid(Convert.ToString(row["ShiftID"])) });
            return shifts;
        }

        /// <summary>The next batch name of a schedule: its batch count plus one, as text.</summary>
        public virtual string GetNextBatchNumber(int scheduleID)
        {
            DataTable table = SchedulerQuery("SELECT COUNT(DISTINCT ATMS.BatchID) + 1 AS NextBatch FROM AssemblyToMasterSchedule ATMS WITH(NOLOCK) " +
                "WHERE ATMS.MasterScheduleID = @ScheduleID AND ATMS.BatchID IS NOT NULL", "@ScheduleID", scheduleID);
            return Convert.ToString(table.Rows[0]["NextBatch"]);
        }

        /// <summary>The released batches of a schedule of that name.</summary>
        public virtual DataTable GetBatchesProcessed(int scheduleID, string batchName)
        {
            return Rows(GetBatchesProcessed(scheduleID), "Name", batchName);
        }

        /// <summary>The batches of a schedule of that name waiting in the release queue.</summary>
        public virtual DataTable GetBatchesProcessing(int scheduleID, string batchName)
        {
            return Rows(GetBatchesProcessing(scheduleID), "Name", batchName);
        }

        private static DataTable Rows(DataTable table, string column, string value)
        {
            DataTable rows = table.Clone();
            foreach (DataRow row in table.Rows)
                if (Convert.ToString(row[column]) == value)
                    rows.ImportRow(row);
            return rows;
        }

        /// <summary>The machines of a schedule (its machine integrations and their views).</summary>
        public virtual ArrayList GetMachinesScheduleForMasterScheduleByScheduleID(int scheduleID)
        {
            ArrayList machines = new ArrayList();
            foreach (DataRow row in SchedulerQuery("SELECT M.MachineID, M.MachineName, M.Assembly, M.Class, M.FileName1, M.FileName2, M.FileExt1, M.FileExt2, " +
                "M.FilePath, M.FilePath2, MMS.OverrideExt1, MMS.OverrideExt2, M.ViewID, V.Name AS ViewName FROM MachinesToMasterSchedule MMS WITH(NOLOCK) " +
                "INNER JOIN Machines M WITH(NOLOCK) ON M.MachineID = MMS.MachineID LEFT JOIN SchedulerViews V WITH(NOLOCK) ON V.ViewID = M.ViewID " +
                "WHERE MMS.MasterScheduleID = @ScheduleID ORDER BY M.MachineName", "@ScheduleID", scheduleID).Rows)
            {
                MachineSchedule machine = new MachineSchedule();
                machine.MachineID = Get(row, "MachineID", 0);
                machine.MachineName = Get(row, "MachineName", string.Empty);
                machine.Assembly = Get(row, "Assembly", string.Empty);
                machine.Class = Get(row, "Class", string.Empty);
                machine.FileName1 = Get(row, "FileName1", string.Empty);
                machine.FileName2 = Get(row, "FileName2", string.Empty);
                machine.FileExt1 = Get(row, "FileExt1", string.Empty);
                machine.FileExt2 = Get(row, "FileExt2", string.Empty);
                machine.FilePath = Get(row, "FilePath", string.Empty);
                machine.FilePath2 = Get(row, "FilePath2", string.Empty);
                machine.OverrideExt1 = Get(row, "OverrideExt1", string.Empty);
                machine.OverrideExt2 = Get(row, "OverrideExt2", string.Empty);
                machine.ViewID = Get(row, "ViewID", 0);
                machine.ViewName = Get(row, "ViewName", "Default");
                machines.Add(machine);
            }
            return machines;
        }

        /// <summary>Saves the files a machine writes (their names and folders) and its view, as the machine output changed them.</summary>
        public virtual void SaveMachine(Machine machine)
        {
            SchedulerExecute("UPDATE Machines SET FileName1 = @Name1, FileName2 = @Name2, FilePath = @Path1, FilePath2 = @Path2, ViewID = @ViewID WHERE MachineID = @ID",
                "@Name1", machine.FileName1, "@Name2", machine.FileName2, "@Path1", machine.FilePath, "@Path2", machine.FilePath2, "@ViewID", machine.ViewID,
                "@ID", machine.MachineID);
        }

        /// <summary>The reports of a schedule of the types asked for (SchedulerActiveReportTypes), for all users or for one.</summary>
        public virtual ArrayList GetScheduleReportsForMasterSchedule(int scheduleID, ArrayList reportTypes, string userID)
        {
            ArrayList reports = new ArrayList();
            List<object> nameValues = new List<object> { "@ScheduleID", scheduleID, "@UserID", userID };
            ArrayList types = new ArrayList();
            foreach (object type in reportTypes)
                types.Add((int)type);
            foreach (DataRow row in SchedulerQuery("SELECT R.ID, R.Name, R.Definition, R.RecordSetPattern, R.ReportType, R.ViewID, R.SubReport, SR.PrinterName, " +
                "SR.QuantityToPrint, SR.ReleaseDefault FROM ScheduleReportsToMasterSchedule SR WITH(NOLOCK) INNER JOIN SchedulerActiveReports R WITH(NOLOCK) ON R.ID = SR.ReportID " +
                "WHERE SR.MasterScheduleID = @ScheduleID AND R.ReportType IN (" + InList("@T", types, nameValues) + ") " +
                "AND (SR.UserID IS NULL OR CAST(SR.UserID AS VARCHAR(50)) = @UserID) ORDER BY R.Name", nameValues.ToArray()).Rows)
            {
                SchedulerActiveReport report = new SchedulerActiveReport();
                report.ID = Convert.ToString(row["ID"]);
                report.Name = Get(row, "Name", string.Empty);
                report.Definition = Get(row, "Definition", string.Empty);
                report.RecordSetPattern = Get(row, "RecordSetPattern", string.Empty);
                report.ReportType = (SchedulerActiveReportTypes)Get(row, "ReportType", 0);
                report.ViewID = Get(row, "ViewID", 0);
                report.SubReport = Get(row, "SubReport", false);
                report.PrinterName = Get(row, "PrinterName", string.Empty);
                report.QuantityToPrint = Get(row, "QuantityToPrint", 1);
                report.ReleaseDefault = Get(row, "ReleaseDefault", false);
                report.ScheduleID = scheduleID;
                reports.Add(report);
            }
            return reports;
        }

        /// <summary>The links of a schedule's reports and machines (checking one on a release checks the other), a group a link type.</summary>
        public virtual LinkToReportListGroupList GetAllLinkToReportListGroupByScheduleLinkType(int scheduleID)
        {
            LinkToReportListGroupList groups = new LinkToReportListGroupList();
            foreach (DataRow row in SchedulerQuery("SELECT ID, FromItemID, ToItemID, FromName, ToName, FromScheduleLinkType, ToScheduleLinkType, ViceVersa " +
                "FROM LinkToReport WITH(NOLOCK) WHERE MasterScheduleID = @ScheduleID ORDER BY FromScheduleLinkType, ID", "@ScheduleID", scheduleID).Rows)
            {
                LinkToReport link = new LinkToReport();
                link.ID = Get(row, "ID", 0);
                link.FromItemID = Get(row, "FromItemID", 0);
                link.ToItemID = Get(row, "ToItemID", 0);
                link.FromName = Get(row, "FromName", string.Empty);
                link.ToName = Get(row, "ToName", string.Empty);
                link.FromScheduleLinkType = (ScheduleLinkType)Get(row, "FromScheduleLinkType", 1);
                link.ToScheduleLinkType = (ScheduleLinkType)Get(row, "ToScheduleLinkType", 1);
                link.ViceVersa = Get(row, "ViceVersa", false);
                link.ScheduleID = scheduleID;
                LinkToReportListGroup group = groups.Find(g => g.ScheduleLinkType == link.FromScheduleLinkType);
                if (group == null)
                {
                    group = new LinkToReportListGroup { ScheduleLinkType = link.FromScheduleLinkType };
                    groups.Add(group);
                }
                group.LinkToReportList.Add(link);
            }
            return groups;
        }

        /// <summary>Whether the item (assembly sequence, or work order for a work order tag) is already on the schedule; the work order's number is set.</summary>
        public virtual bool CheckAssemblyWorkOrderToMasterScheduleExists(IViewTag tag, string sequenceID, int scheduleID, ref string workOrderNumber)
        {
            DataTable table = IsWorkOrderTag(tag)
                ? SchedulerQuery("SELECT W.WorkOrderNumber, (SELECT COUNT(*) FROM WorkOrderToMasterSchedule WMS WITH(NOLOCK) WHERE WMS.WorkOrderID = W.WorkOrderID " +
                    "AND WMS.MasterScheduleID = @ScheduleID) AS OnSchedule FROM WorkOrders W WITH(NOLOCK) WHERE CAST(W.WorkOrderID AS VARCHAR(50)) = @ID",
                    "@ID", sequenceID, "@ScheduleID", scheduleID)
                : SchedulerQuery("SELECT W.WorkOrderNumber, (SELECT COUNT(*) FROM AssemblyToMasterSchedule ATMS WITH(NOLOCK) WHERE ATMS.AssemblySequenceID = S.AssemblySequenceID " +
                    "AND ATMS.MasterScheduleID = @ScheduleID) AS OnSchedule FROM AssemblySequence S WITH(NOLOCK) INNER JOIN WorkOrders W WITH(NOLOCK) ON W.WorkOrderID = S.WorkOrderID " +
                    "WHERE CAST(S.AssemblySequenceID AS VARCHAR(50)) = @ID", "@ID", sequenceID, "@ScheduleID", scheduleID);
            if (table.Rows.Count == 0)
                return false;
            workOrderNumber = Get(table.Rows[0], "WorkOrderNumber", string.Empty);
            return Get(table.Rows[0], "OnSchedule", 0) > 0;
        }

        public virtual void AddAssemblyToMasterSchedule(string sequenceID, int scheduleID)
        {
            SchedulerExecute("INSERT INTO AssemblyToMasterSchedule (AssemblySequenceID, MasterScheduleID, Status, StartDate) VALUES (@ID, @ScheduleID, 0, GETDATE())",
                "@ID", sequenceID, "@ScheduleID", scheduleID);
        }

        public virtual void AddWorkOrderToMasterSchedule(string workOrderID, int scheduleID)
        {
            SchedulerExecute("INSERT INTO WorkOrderToMasterSchedule (WorkOrderID, MasterScheduleID, Status, StartDate) VALUES (@ID, @ScheduleID, 0, GETDATE())",
                "@ID", workOrderID, "@ScheduleID", scheduleID);
        }

        /// <summary>The item moved to another schedule keeps its status, start, shift and batch there.</summary>
        public virtual void UpdateAssemblyWorkOrderToMasterSchedule(IViewTag tag, string sequenceID, int fromScheduleID, int toScheduleID)
        {
            string table = IsWorkOrderTag(tag) ? "WorkOrderToMasterSchedule" : "AssemblyToMasterSchedule";
            string key = IsWorkOrderTag(tag) ? "WorkOrderID" : "AssemblySequenceID";
            SchedulerExecute("UPDATE T SET T.Status = F.Status, T.StartDate = F.StartDate, T.ShiftID = F.ShiftID, T.BatchID = F.BatchID FROM " + table + " T " +
                "INNER JOIN " + table + " F ON F." + key + " = T." + key + " AND F.MasterScheduleID = @From WHERE T." + key + " = @ID AND T.MasterScheduleID = @To",
                "@ID", sequenceID, "@From", fromScheduleID, "@To", toScheduleID);
        }

        public virtual void DeleteAssemblyToMasterSchedule(string sequenceID, int scheduleID)
        {
            SchedulerExecute("DELETE FROM AssemblyToMasterSchedule WHERE AssemblySequenceID = @ID AND MasterScheduleID = @ScheduleID", "@ID", sequenceID, "@ScheduleID", scheduleID);
        }

        public virtual void DeleteWorkOrderToMasterSchedule(string workOrderID, int scheduleID)
        {
            SchedulerExecute("DELETE FROM WorkOrderToMasterSchedule WHERE WorkOrderID = @ID AND MasterScheduleID = @ScheduleID", "@ID", workOrderID, "@ScheduleID", scheduleID);
        }

        /// <summary>Stores the IDs (of the type named) under a new key, which the inventory queries read; DeleteSessionSpecificValues removes them.</summary>
        public virtual string AddSessionSpecificValues(List<string> ids, string idType)
        {
            string key = Guid.NewGuid().ToString();
            using (SqlConnection conn = GetSchedulerConn())
                foreach (string id in ids)
                    Execute(conn, "INSERT INTO SessionSpecificValues (SessionID, ItemID, ItemType) VALUES (@Key, @ID, @Type)", "@Key", key, "@ID", id, "@Type", idType);
            return key;
        }

        public virtual void DeleteSessionSpecificValues(string key)
        {
            SchedulerExecute("DELETE FROM SessionSpecificValues WHERE SessionID = @Key", "@Key", key);
        }

        /// <summary>The stored views (several IDs at once), in the order asked; those not found are left out.</summary>
        public virtual ArrayList GetView(ArrayList viewIDs)
        {
            ArrayList views = new ArrayList();
            foreach (object viewID in viewIDs)
            {
                IView view = GetView(Convert.ToString(viewID));
                if (view != null)
                    views.Add(view);
            }
            return views;
        }

        /// <summary>The stored views of a type.</summary>
        public virtual ArrayList GetAllViews(ViewTypes viewType)
        {
            ArrayList views = new ArrayList();
            foreach (DataRow row in SchedulerQuery("SELECT ViewID, Name, ViewType, IsDefault, Definition FROM SchedulerViews WITH(NOLOCK) WHERE ViewType = @Type ORDER BY Name",
                "@Type", (int)viewType).Rows)
                views.Add(ReadView(row));
            return views;
        }

        /// <summary>The stored views the user may use (those given to no user, or to this one); with onlyUsers, those given to the user alone.</summary>
        public virtual ArrayList GetAllViews(string userID, bool onlyUsers)
        {
            ArrayList views = new ArrayList();
            foreach (DataRow row in SchedulerQuery("SELECT V.ViewID, V.Name, V.ViewType, V.IsDefault, V.Definition FROM SchedulerViews V WITH(NOLOCK) " +
                "WHERE EXISTS (SELECT 1 FROM ItemsToUser U WITH(NOLOCK) WHERE U.ItemID = CAST(V.ViewID AS VARCHAR(50)) AND U.ItemType = @Type AND U.UserID = @UserID) " +
                "OR (@Only = 0 AND NOT EXISTS (SELECT 1 FROM ItemsToUser U WITH(NOLOCK) WHERE U.ItemID = CAST(V.ViewID AS VARCHAR(50)) AND U.ItemType = @Type)) ORDER BY V.Name",
                "@Type", (int)ToUser.ItemType.View, "@UserID", userID, "@Only", onlyUsers).Rows)
                views.Add(ReadView(row));
            return views;
        }

        /// <summary>Whether the user may change the item: it is given to no user, or to this one.</summary>
        public virtual bool CheckUserByItemID(string userID, string itemID, ToUser.ItemType itemType)
        {
            DataTable table = SchedulerQuery("SELECT COUNT(*) AS Users, SUM(CASE WHEN CAST(UserID AS VARCHAR(50)) = @UserID THEN 1 ELSE 0 END) AS ThisUser " +
                "FROM ItemsToUser WITH(NOLOCK) WHERE ItemID = @ItemID AND ItemType = @Type", "@UserID", userID, "@ItemID", itemID, "@Type", (int)itemType);
            return Get(table.Rows[0], "Users", 0) == 0 || Get(table.Rows[0], "ThisUser", 0) > 0;
        }

        /// <summary>The target becomes a copy of the source view (not the same object), without its items.</summary>
        public virtual void CloneViewNotSame(IView source, ref IView target)
        {
            target = source == null ? null : source.CloneMe();
        }

        /// <summary>
        /// With a stored search (the view's definition as GetSerialization writes it), the view becomes that search, under
        /// the view's own ID and name, and newView is set to it; without one both are left as they are.
        /// </summary>
        public virtual void CreateNewView(ref IView view, ref IView newView, string customSearch)
        {
            if (string.IsNullOrEmpty(customSearch))
                return;
            DataTable table = new DataTable();
            table.Columns.Add("ViewID");
            table.Columns.Add("Name");
            table.Columns.Add("ViewType", typeof(int));
            table.Columns.Add("IsDefault", typeof(bool));
            table.Columns.Add("Definition");
            table.Rows.Add(view.ID, view.Name, (int)view.ViewType, view.Default, customSearch);
            newView = ReadView(table.Rows[0]);
            newView.SearchFilter = true;
            view = newView;
        }

        /// <summary>The user's stored search of a view on a tab; empty when there is none.</summary>
        public virtual string LoadSearchFilter(string viewID, CurrentTab tab)
        {
            DataTable table = SchedulerQuery("SELECT Filter FROM SearchFilters WITH(NOLOCK) WHERE ViewID = @ViewID AND Tab = @Tab AND UserID = @UserID",
                "@ViewID", viewID, "@Tab", (int)tab, "@UserID", User == null ? null : (object)User.UserID);
            return table.Rows.Count == 0 ? string.Empty : Get(table.Rows[0], "Filter", string.Empty);
        }

        /// <summary>Stores the user's search of a view on a tab (replacing the one there), or with delete removes it.</summary>
        public virtual void SaveSearchFilter(string filter, string viewID, bool delete, CurrentTab tab)
        {
            object userID = User == null ? null : (object)User.UserID;
            using (SqlConnection conn = GetSchedulerConn())
            {
                Execute(conn, "DELETE FROM SearchFilters WHERE ViewID = @ViewID AND Tab = @Tab AND UserID = @UserID", "@ViewID", viewID, "@Tab", (int)tab, "@UserID", userID);
                if (!delete)
                    Execute(conn, "INSERT INTO SearchFilters (ViewID, Tab, UserID, Filter) VALUES (@ViewID, @Tab, @UserID, @Filter)",
                        "@ViewID", viewID, "@Tab", (int)tab, "@UserID", userID, "@Filter", filter);
            }
        }

        /// <summary>
        /// Counts the items of the schedules of the type with the status (all of them with showAll) whose date of the
        /// filter type falls in the range: one count for the schedule type, written into each view's paging (ItemCount).
        /// </summary>
        public virtual void GetCountMasterScheduleViewList(ref MasterScheduleViewList views, ScheduleTypes scheduleType, AssemblyStatus status, bool showAll,
            DateTime startDate, DateTime endDate, FilterTypeDateSchedule dateFilter)
        {
            DataTable table = SchedulerQuery("SELECT COUNT(*) AS Items FROM AssemblyToMasterSchedule ATMS WITH(NOLOCK) INNER JOIN AssemblySequence S WITH(NOLOCK) " +
                "ON S.AssemblySequenceID = ATMS.AssemblySequenceID INNER JOIN WorkOrders W WITH(NOLOCK) ON W.WorkOrderID = S.WorkOrderID " +
                "INNER JOIN MasterSchedule MS WITH(NOLOCK) ON MS.MSID = ATMS.MasterScheduleID WHERE MS.ScheduleType = @Type " + StatusAndDates(showAll),
                "@Type", (int)scheduleType, "@Status", (int)status, "@Start", SqlDate(startDate), "@End", SqlDate(endDate), "@DateFilter", (int)dateFilter);
            foreach (MasterScheduleView view in views)
                if (view.IView != null)
                    view.IView.Paging.ItemCount = Get(table.Rows[0], "Items", 0);
        }

        /// <summary>
        /// The status filter (unless all are shown) and the date filter of the schedule searches: the work order's plan ship,
        /// ship, completion or design release date, or the assembly's start (queue) date, between @Start and @End when given.
        /// </summary>
        private static string StatusAndDates(bool showAll)
        {
            return (showAll ? "" : "AND ATMS.Status = @Status ") +
                "AND (@Start = '17530101' OR @Start <= CASE @DateFilter WHEN 0 THEN W.PlanShipDate WHEN 1 THEN W.ShipDate WHEN 2 THEN W.DateCompleted " +
                "WHEN 3 THEN W.DesignReleaseDate ELSE ATMS.StartDate END) AND (@End = '17530101' OR @End >= CASE @DateFilter WHEN 0 THEN W.PlanShipDate " +
                "WHEN 1 THEN W.ShipDate WHEN 2 THEN W.DateCompleted WHEN 3 THEN W.DesignReleaseDate ELSE ATMS.StartDate END) ";
        }

        /// <summary>A date the database can hold: dates before SQL Server's first are sent as that first date (no date given).</summary>
        private static DateTime SqlDate(DateTime date)
        {
            return date < System.Data.SqlTypes.SqlDateTime.MinValue.Value ? System.Data.SqlTypes.SqlDateTime.MinValue.Value : date;
        }

        private const string SearchFrom = " FROM AssemblyToMasterSchedule ATMS WITH(NOLOCK) INNER JOIN AssemblySequence S WITH(NOLOCK) ON S.AssemblySequenceID = ATMS.AssemblySequenceID " +
            "INNER JOIN WorkOrders W WITH(NOLOCK) ON W.WorkOrderID = S.WorkOrderID WHERE ATMS.MasterScheduleID = @ScheduleID ";

        /// <summary>
        /// The schedule's search: its assemblies with the status (all of them with showAll) in the date range, a page of them
        /// when the view pages; the total into the view's paging when asked (GetRecordCount), the items when asked (GetData).
        /// </summary>
        public virtual void GetAssemblySequenceViewItemsWithPaging(IView view, int scheduleID, AssemblyStatus status, bool showAll, DateTime startDate,
            DateTime endDate, FilterTypeDateSchedule dateFilter)
        {
            SearchViewItems(view, "AssemblySequenceViewItems", false, scheduleID, status, showAll, startDate, endDate, dateFilter);
        }

        /// <summary>As the assemblies' search, by work order (one item a work order with assemblies that match).</summary>
        public virtual void GetWorkOrderViewItemsWithPaging(IView view, int scheduleID, AssemblyStatus status, bool showAll, DateTime startDate,
            DateTime endDate, FilterTypeDateSchedule dateFilter)
        {
            SearchViewItems(view, "WorkOrderViewItems", true, scheduleID, status, showAll, startDate, endDate, dateFilter);
        }

        private void SearchViewItems(IView view, string source, bool workOrders, int scheduleID, AssemblyStatus status, bool showAll, DateTime startDate,
            DateTime endDate, FilterTypeDateSchedule dateFilter)
        {
            string match = (workOrders ? "V.WorkOrderID IN (SELECT S.WorkOrderID" : "V.AssemblySequenceID IN (SELECT S.AssemblySequenceID") + SearchFrom + StatusAndDates(showAll) + ")";
            object[] nameValues = { "@ScheduleID", scheduleID, "@Status", (int)status, "@Start", SqlDate(startDate), "@End", SqlDate(endDate), "@DateFilter", (int)dateFilter };
            if (view.Paging.GetRecordCount)
                view.Paging.ItemCount = Get(SchedulerQuery("SELECT COUNT(*) AS Items FROM " + source + " V WITH(NOLOCK) WHERE V.MasterScheduleID = @ScheduleID AND " + match,
                    nameValues).Rows[0], "Items", 0);
            if (view.Paging.GetData)
                FillViewItems(view, source, workOrders, "V.MasterScheduleID = @ScheduleID AND " + match, new List<object>(nameValues));
        }

        /// <summary>The work orders of the schedules (those of the filter ID when one is given, else those of the list), by work order.</summary>
        public virtual void GetWorkOrderViewItemsWithPaging(IView view, ArrayList scheduleIDs, ArrayList workOrderIDs, string filterID)
        {
            FillViewItems(view, "WorkOrderViewItems", scheduleIDs, workOrderIDs, null, filterID, true);
        }

        /// <summary>As GetWorkOrderViewItemsWithPaging, on the preventive maintenance schedules' work orders (PMSWorkOrderViewItems).</summary>
        public virtual void GetWorkOrderForSchedulePMSWithPaging(IView view, ArrayList scheduleIDs, ArrayList workOrderIDs, string filterID)
        {
            FillViewItems(view, "PMSWorkOrderViewItems", scheduleIDs, workOrderIDs, null, filterID, true);
        }

        /// <summary>The assemblies of the batches (their IDs) as view items; an instruction given limits them to the assemblies that have it.
        /// releasedOnly is not applied here or in the two below: no query in the checkout tells which rows a release marks.</summary>
        public virtual void GetAssemblySequenceViewItemsFromBatch(IView view, ArrayList batchIDs, string assemblyInstruction, bool releasedOnly)
        {
            BatchViewItems(view, "AssemblySequenceViewItems", batchIDs, assemblyInstruction, false);
        }

        public virtual void GetAssemblySequenceCutListViewItemsFromBatch(IView view, ArrayList batchIDs, string assemblyInstruction, bool releasedOnly)
        {
            BatchViewItems(view, "AssemblySequenceCutListViewItems", batchIDs, assemblyInstruction, false);
        }

        public virtual void GetWorkOrderViewItemsFromBatch(IView view, ArrayList batchIDs, bool releasedOnly)
        {
            BatchViewItems(view, "WorkOrderViewItems", batchIDs, null, true);
        }

        private void BatchViewItems(IView view, string source, ArrayList batchIDs, string assemblyInstruction, bool workOrders)
        {
            List<object> nameValues = new List<object>();
            string where = (workOrders ? "V.WorkOrderID IN (SELECT S.WorkOrderID" : "V.AssemblySequenceID IN (SELECT ATMS.AssemblySequenceID") +
                " FROM AssemblyToMasterSchedule ATMS WITH(NOLOCK) INNER JOIN AssemblySequence S WITH(NOLOCK) ON S.AssemblySequenceID = ATMS.AssemblySequenceID " +
                "WHERE ATMS.BatchID IN (" + InList("@B", batchIDs, nameValues) + "))";
            FillViewItems(view, source, workOrders, where + Instruction(assemblyInstruction, nameValues), nameValues);
        }

        /// <summary>The view's items ordered as the work orders of the list (their IDs, first to last); the others follow as they were.</summary>
        public virtual IView SortAssemblySequenceByWorkOrderID(IView view, WOSortList workOrderOrder)
        {
            List<ViewItem> items = new List<ViewItem>(view.ViewItems);
            List<ViewItem> sorted = new List<ViewItem>();
            foreach (object workOrderID in workOrderOrder)
                sorted.AddRange(items.FindAll(item => item.Tag != null && Convert.ToString(item.Tag.WorkOrderID) == Convert.ToString(workOrderID)));
            sorted.AddRange(items.FindAll(item => !sorted.Contains(item)));
            view.ViewItems.Clear();
            foreach (ViewItem item in sorted)
                view.ViewItems.Add(item);
            return view;
        }

        /// <summary>The items (sequence IDs, or work order IDs for a work order schedule) that are no longer pending on the schedule.</summary>
        public virtual List<string> GetStartedItemsToBeReleased(object ids, ScheduleTypes scheduleType, MasterSchedule schedule)
        {
            List<object> nameValues = new List<object> { "@ScheduleID", schedule.ScheduleID };
            string list = InList("@I", (ArrayList)ids, nameValues);
            DataTable table = scheduleType == ScheduleTypes.WorkOrder
                ? SchedulerQuery("SELECT WorkOrderID AS ID FROM WorkOrderToMasterSchedule WITH(NOLOCK) WHERE MasterScheduleID = @ScheduleID AND Status <> 0 " +
                    "AND WorkOrderID IN (" + list + ")", nameValues.ToArray())
                : SchedulerQuery("SELECT AssemblySequenceID AS ID FROM AssemblyToMasterSchedule WITH(NOLOCK) WHERE MasterScheduleID = @ScheduleID AND Status <> 0 " +
                    "AND AssemblySequenceID IN (" + list + ")", nameValues.ToArray());
            List<string> started = new List<string>();
            foreach (DataRow row in table.Rows)
                started.Add(Convert.ToString(row["ID"]));
            return started;
        }

        /// <summary>A new batch (its name, dates, notes and shift); its ID is set on it.</summary>
        private void AddBatch(SqlConnection conn, ViewBatch batch, string shiftID)
        {
            using (SqlCommand cmd = new SqlCommand("INSERT INTO Batch (Name, StartDate, CompletionDate, Notes, ShiftID) OUTPUT INSERTED.BID " +
                "VALUES (@Name, @Start, @Completion, @Notes, @ShiftID)", conn))
            {
                cmd.Parameters.AddWithValue("@Name", (object)batch.Name ?? DBNull.Value);
                cmd.Parameters.AddWithValue("@Start", SqlDate(batch.StartDate));
                cmd.Parameters.AddWithValue("@Completion", SqlDate(batch.CompletionDate));
                cmd.Parameters.AddWithValue("@Notes", (object)batch.Notes ?? DBNull.Value);
                cmd.Parameters.AddWithValue("@ShiftID", (object)shiftID ?? DBNull.Value);
                batch.ID = Convert.ToString(cmd.ExecuteScalar());
            }
        }

        /// <summary>
        /// Puts the items (sequence IDs, or work order IDs on a work order schedule) of a schedule into WIP in the batch: their
        /// status, batch, order in the batch, start date and shift.
        /// </summary>
        private static void Release(SqlConnection conn, IList ids, ViewBatch batch, string shiftID, ScheduleTypes scheduleType, int scheduleID)
        {
            string table = scheduleType == ScheduleTypes.WorkOrder ? "WorkOrderToMasterSchedule" : "AssemblyToMasterSchedule";
            string key = scheduleType == ScheduleTypes.WorkOrder ? "WorkOrderID" : "AssemblySequenceID";
            for (int i = 0; i < ids.Count; i++)
                Execute(conn, "UPDATE " + table + " SET Status = @Status, BatchID = @BatchID, BatchOrder = @Order, StartDate = @Start, ShiftID = @ShiftID " +
                    "WHERE " + key + " = @ID AND MasterScheduleID = @ScheduleID", "@Status", (int)AssemblyStatus.WIP, "@BatchID", batch.ID, "@Order", i + 1,
                    "@Start", SqlDate(batch.StartDate), "@ShiftID", shiftID, "@ID", Convert.ToString(ids[i]), "@ScheduleID", scheduleID);
        }

        /// <summary>Releases the items (an ArrayList of their IDs) of a schedule to WIP in a new batch, whose ID is set.</summary>
        public virtual void ReleaseScheduleToWIP(ref object ids, ref ViewBatch batch, string userID, string machineID, string shiftID, ScheduleTypes scheduleType,
            int scheduleID)
        {
            using (SqlConnection conn = GetSchedulerConn())
            {
                AddBatch(conn, batch, shiftID);
                Release(conn, (IList)ids, batch, shiftID, scheduleType, scheduleID);
            }
        }

        /// <summary>
        /// Releases the assemblies of related schedules (a MasterScheduleAssemblyList: each schedule with its assemblies) to WIP
        /// in one new batch, which each schedule's entry gets.
        /// </summary>
        public virtual void ReleaseScheduleToWIP(ref object masterScheduleAssemblies, ref ViewBatch batch, string userID, string machineID, string shiftID,
            ScheduleTypes scheduleType, string sessionID)
        {
            using (SqlConnection conn = GetSchedulerConn())
            {
                AddBatch(conn, batch, shiftID);
                foreach (MasterScheduleAssembly entry in (MasterScheduleAssemblyList)masterScheduleAssemblies)
                {
                    ArrayList ids = new ArrayList();
                    foreach (AssemblySequenceArray assembly in entry.AssemblySequencesObj)
                        ids.Add(assembly.AssemblySequenceID);
                    Release(conn, ids, batch, shiftID, entry.MasterScheduleObj.ScheduleType, entry.MasterScheduleObj.ScheduleID);
                    entry.BatchObj = new Batch { ID = int.Parse(batch.ID), Name = batch.Name, StartDate = batch.StartDate, CompletionDate = batch.CompletionDate, Notes = batch.Notes };
                }
            }
        }

        /// <summary>Completes the items (sequence IDs, or work order IDs on a work order schedule) on the schedule.</summary>
        public virtual bool ReleaseScheduleToComplete(ArrayList ids, string userID, string machineID, ScheduleTypes scheduleType, int scheduleID)
        {
            return SetStatus(ids, AssemblyStatus.Complete, ", CompletionDate = GETDATE()", scheduleType, scheduleID);
        }

        /// <summary>Puts the items back to pending on the schedule, out of their batch.</summary>
        public virtual bool ReleaseScheduleBackToPending(ArrayList ids, string userID, string machineID, ScheduleTypes scheduleType, int scheduleID)
        {
            return SetStatus(ids, AssemblyStatus.NotStarted, ", BatchID = NULL, BatchOrder = NULL", scheduleType, scheduleID);
        }

        private bool SetStatus(ArrayList ids, AssemblyStatus status, string alsoSet, ScheduleTypes scheduleType, int scheduleID)
        {
            string table = scheduleType == ScheduleTypes.WorkOrder ? "WorkOrderToMasterSchedule" : "AssemblyToMasterSchedule";
            string key = scheduleType == ScheduleTypes.WorkOrder ? "WorkOrderID" : "AssemblySequenceID";
            using (SqlConnection conn = GetSchedulerConn())
                foreach (object id in ids)
                    Execute(conn, "UPDATE " + table + " SET Status = @Status" + alsoSet + " WHERE " + key + " = @ID AND MasterScheduleID = @ScheduleID",
                        "@Status", (int)status, "@ID", Convert.ToString(id), "@ScheduleID", scheduleID);
            return true;
        }

        public virtual void AddToScheduleReleaseQueue(ArrayList ids, ViewBatch batch, Guid userID, Guid machineID, string shiftID, ScheduleTypes scheduleType,
            int queueType, int scheduleID, ArrayList reports, ArrayList machines)
        {
            AddToScheduleReleaseQueue(ids, batch, userID, machineID, shiftID, scheduleType, queueType, scheduleID, reports, machines, false);
        }

        public virtual void AddToScheduleReleaseQueue(ArrayList ids, ViewBatch batch, Guid userID, Guid machineID, string shiftID, ScheduleTypes scheduleType,
            int queueType, int scheduleID, ArrayList reports, ArrayList machines, bool completeChildSchedules)
        {
            AddToScheduleReleaseQueue(ids, batch, userID, machineID, shiftID, scheduleType, queueType, scheduleID, reports, machines, completeChildSchedules, null,
                null, false, false, false);
        }

        /// <summary>
        /// Queues a release for the background release (queue type 0 machines, 1 to WIP, 2 to complete): a new batch of the
        /// items, or the batch of that ID, with the reports and machines to run; what the queue has done already marked
        /// processed. The view filter session (sessionID) it reads the items through is kept with it.
        /// </summary>
        public virtual void AddToScheduleReleaseQueue(ArrayList ids, ViewBatch batch, Guid userID, Guid machineID, string shiftID, ScheduleTypes scheduleType,
            int queueType, int scheduleID, ArrayList reports, ArrayList machines, bool completeChildSchedules, string sessionID, string batchID,
            bool releaseProcessed, bool reportsProcessed, bool machinesProcessed)
        {
            using (SqlConnection conn = GetSchedulerConn())
            {
                if (batchID == null)
                    AddBatch(conn, batch, shiftID);
                else
                    batch.ID = batchID;
                int queueID;
                using (SqlCommand cmd = new SqlCommand("INSERT INTO ScheduleReleaseQueue (BatchID, QueueType, UserID, MachineID, ShiftID, ScheduleType, MasterScheduleID, " +
                    "CompleteChildSchedules, SessionID, ReleaseProcessed, ReportsProcessed, MachinesProcessed, NumberOfAttempts, DateAdded) OUTPUT INSERTED.ReleaseQueueID " +
                    "VALUES (@BatchID, @QueueType, @UserID, @MachineID, @ShiftID, @ScheduleType, @ScheduleID, @Complete, @SessionID, @Release, @Reports, @Machines, 0, GETDATE())", conn))
                {
                    object[] nameValues = { "@BatchID", batch.ID, "@QueueType", queueType, "@UserID", userID, "@MachineID", machineID, "@ShiftID", shiftID,
                        "@ScheduleType", (int)scheduleType, "@ScheduleID", scheduleID, "@Complete", completeChildSchedules, "@SessionID", sessionID,
                        "@Release", releaseProcessed, "@Reports", reportsProcessed, "@Machines", machinesProcessed };
                    for (int i = 0; i < nameValues.Length; i += 2)
                        cmd.Parameters.AddWithValue((string)nameValues[i], nameValues[i + 1] ?? DBNull.Value);
                    queueID = Convert.ToInt32(cmd.ExecuteScalar());
                }
                foreach (object id in ids)
                    Execute(conn, "INSERT INTO ScheduleReleaseQueueItems (ReleaseQueueID, ItemID) VALUES (@QueueID, @ID)", "@QueueID", queueID, "@ID", Convert.ToString(id));
                foreach (ZALDETIA.CommonLibrary.IActiveReport report in reports ?? new ArrayList())
                    Execute(conn, "INSERT INTO ScheduleReleaseQueueReports (ReleaseQueueID, ReportID, PrinterName, QuantityToPrint) VALUES (@QueueID, @ID, @Printer, @Quantity)",
                        "@QueueID", queueID, "@ID", report.ID, "@Printer", report.PrinterName, "@Quantity", report.QuantityToPrint);
                foreach (MachineSchedule machine in machines ?? new ArrayList())
                    Execute(conn, "INSERT INTO ScheduleReleaseQueueMachines (ReleaseQueueID, MachineID) VALUES (@QueueID, @ID)", "@QueueID", queueID, "@ID", machine.MachineID);
            }
        }

        /// <summary>Saves the timings of a release.</summary>
        public virtual void SavePerformanceData(List<PerformanceData> timings)
        {
            using (SqlConnection conn = GetSchedulerConn())
                foreach (PerformanceData timing in timings)
                    Execute(conn, "INSERT INTO PerformanceData (Type, Identifier, StartDate, EndDate, Size, InfoXml, UserID) VALUES (@Type, @ID, @Start, @End, @Size, @Info, @UserID)",
                        "@Type", (int)timing.Type, "@ID", timing.Identifier, "@Start", SqlDate(timing.StartDate), "@End", SqlDate(timing.EndDate), "@Size", timing.Size,
                        "@Info", timing.InfoXml, "@UserID", User == null ? null : (object)User.UserID);
        }

        /// <summary>The assemblies (sequence IDs) of the view tags, a work order tag standing for all of its work order's assemblies.</summary>
        private static string AssemblyCondition(ArrayList items, List<object> nameValues)
        {
            ArrayList assemblies = new ArrayList();
            ArrayList workOrders = new ArrayList();
            foreach (IViewTag tag in items)
                (IsWorkOrderTag(tag) ? workOrders : assemblies).Add(IsWorkOrderTag(tag) ? tag.WorkOrderID : tag.SequenceID);
            return "(S.AssemblySequenceID IN (" + InList("@A", assemblies, nameValues) + ") OR S.WorkOrderID IN (" + InList("@W", workOrders, nameValues) + "))";
        }

        /// <summary>The work orders' column the date filter names (plan ship, ship, completion, design release), or the assemblies' start (queue) date.</summary>
        private static string DateColumn(FilterTypeDateSchedule dateFilter)
        {
            switch (dateFilter)
            {
                case FilterTypeDateSchedule.PlanShipDate: return "W.PlanShipDate";
                case FilterTypeDateSchedule.ShipDate: return "W.ShipDate";
                case FilterTypeDateSchedule.PCD: return "W.DateCompleted";
                case FilterTypeDateSchedule.DesignReleaseDate: return "W.DesignReleaseDate";
                default: return "ATMS.StartDate";
            }
        }

        /// <summary>A date of an item (the assembly's sequence ID; type 2 an assembly of a schedule or work center, 1 a work order's): the filter type's date.</summary>
        public virtual DateTime GetDateValueFromData(string sequenceID, byte type, FilterTypeDateSchedule dateFilter)
        {
            DataTable table = SchedulerQuery("SELECT TOP 1 " + DateColumn(dateFilter) + " AS Value FROM AssemblySequence S WITH(NOLOCK) INNER JOIN WorkOrders W WITH(NOLOCK) " +
                "ON W.WorkOrderID = S.WorkOrderID LEFT JOIN AssemblyToMasterSchedule ATMS WITH(NOLOCK) ON ATMS.AssemblySequenceID = S.AssemblySequenceID " +
                "WHERE CAST(S.AssemblySequenceID AS VARCHAR(50)) = @ID OR (@Type = 1 AND CAST(S.WorkOrderID AS VARCHAR(50)) = @ID)", "@ID", sequenceID, "@Type", (int)type);
            return table.Rows.Count == 0 ? DateTime.MinValue : Get(table.Rows[0], "Value", DateTime.MinValue);
        }

        /// <summary>The plan completion date of an item (as GetDateValueFromData).</summary>
        public virtual DateTime GetCompletionDate(string sequenceID, byte type)
        {
            return GetDateValueFromData(sequenceID, type, FilterTypeDateSchedule.PCD);
        }

        /// <summary>The load date of an item (as GetDateValueFromData).</summary>
        public virtual DateTime GetLoadDate(string sequenceID, byte type)
        {
            DataTable table = SchedulerQuery("SELECT TOP 1 W.LoadDate FROM AssemblySequence S WITH(NOLOCK) INNER JOIN WorkOrders W WITH(NOLOCK) ON W.WorkOrderID = S.WorkOrderID " +
                "WHERE CAST(S.AssemblySequenceID AS VARCHAR(50)) = @ID OR (@Type = 1 AND CAST(S.WorkOrderID AS VARCHAR(50)) = @ID)", "@ID", sequenceID, "@Type", (int)type);
            return table.Rows.Count == 0 ? DateTime.MinValue : Get(table.Rows[0], "LoadDate", DateTime.MinValue);
        }

        /// <summary>Sets the date of the filter type on the items' work orders (their assemblies' start for the queue date).</summary>
        public virtual void UpdateDateValueFromData(ArrayList items, ViewTypes viewType, DateTime date, FilterTypeDateSchedule dateFilter)
        {
            List<object> nameValues = new List<object> { "@Date", SqlDate(date) };
            string condition = AssemblyCondition(items, nameValues);
            SchedulerExecute(dateFilter == FilterTypeDateSchedule.queueDate
                ? "UPDATE ATMS SET ATMS.StartDate = @Date FROM AssemblyToMasterSchedule ATMS INNER JOIN AssemblySequence S ON S.AssemblySequenceID = ATMS.AssemblySequenceID WHERE " + condition
                : "UPDATE W SET " + DateColumn(dateFilter).Substring(2) + " = @Date FROM WorkOrders W INNER JOIN AssemblySequence S ON S.WorkOrderID = W.WorkOrderID WHERE " + condition,
                nameValues.ToArray());
        }

        /// <summary>As the date change, with the notes of the change written to the items' work orders' history.</summary>
        public virtual void UpdateDateValueFromData(ArrayList items, ViewTypes viewType, DateTime date, FilterTypeDateSchedule dateFilter, string notes)
        {
            UpdateDateValueFromData(items, viewType, date, dateFilter);
            if (string.IsNullOrEmpty(notes))
                return;
            foreach (IViewTag tag in items)
                AddAssemblySequenceHistory(tag.SequenceID, dateFilter.ToString(), notes);
        }

        /// <summary>
        /// Sets the items' work orders' plan completion date; with a start date recalculation, the start dates of their
        /// pending (or all) assemblies move by the days the completion moved.
        /// </summary>
        public virtual void UpdateCompleteDateAndStartDates(ArrayList items, DateTime completionDate, StartDateRecalculation recalculation)
        {
            List<object> nameValues = new List<object> { "@Date", SqlDate(completionDate), "@Pending", recalculation == StartDateRecalculation.Pending };
            string condition = AssemblyCondition(items, nameValues);
            using (SqlConnection conn = GetSchedulerConn())
            {
                if (recalculation != StartDateRecalculation.None)
                    Execute(conn, "UPDATE ATMS SET ATMS.StartDate = DATEADD(day, DATEDIFF(day, W.DateCompleted, @Date), ATMS.StartDate) FROM AssemblyToMasterSchedule ATMS " +
                        "INNER JOIN AssemblySequence A ON A.AssemblySequenceID = ATMS.AssemblySequenceID INNER JOIN WorkOrders W ON W.WorkOrderID = A.WorkOrderID " +
                        "WHERE W.DateCompleted IS NOT NULL AND (@Pending = 0 OR ATMS.Status = 0) AND W.WorkOrderID IN (SELECT S.WorkOrderID FROM AssemblySequence S WHERE " + condition + ")",
                        nameValues.ToArray());
                Execute(conn, "UPDATE W SET W.DateCompleted = @Date FROM WorkOrders W INNER JOIN AssemblySequence S ON S.WorkOrderID = W.WorkOrderID WHERE " + condition,
                    nameValues.ToArray());
            }
        }

        /// <summary>Holds (or releases the hold of) the items' assemblies, with the hold's comment.</summary>
        public virtual void UpdateStatusToHold(ArrayList items, string comment, bool hold)
        {
            List<object> nameValues = new List<object> { "@Hold", hold, "@Comment", hold ? comment : string.Empty };
            SchedulerExecute("UPDATE S SET S.Hold = @Hold, S.HoldComment = @Comment FROM AssemblySequence S WHERE " + AssemblyCondition(items, nameValues), nameValues.ToArray());
        }

        /// <summary>Marks the items' work orders (with all of their assemblies when asked) as rushes, or not.</summary>
        public virtual void UpdateAssemblyViewItem(ArrayList items, ViewTypes viewType, bool allAssemblies, bool rush)
        {
            foreach (IViewTag tag in items)
                RushWorkOrder(tag.WorkOrderID, rush, allAssemblies);
        }

        /// <summary>Puts the items' assemblies into a bin on a cart.</summary>
        public virtual void UpdateAssemblyViewItem(ArrayList items, string bin, string cart)
        {
            List<object> nameValues = new List<object> { "@Bin", bin, "@Cart", cart };
            SchedulerExecute("UPDATE S SET S.Bin = @Bin, S.Cart = @Cart FROM AssemblySequence S WHERE " + AssemblyCondition(items, nameValues), nameValues.ToArray());
        }

        /// <summary>Starts the items' assemblies on the schedule on the date and shift.</summary>
        public virtual void UpdateAssemblyViewItemBySchedule(ArrayList items, ViewTypes viewType, int scheduleID, DateTime startDate, string shiftID)
        {
            List<object> nameValues = new List<object> { "@ScheduleID", scheduleID, "@Start", SqlDate(startDate), "@ShiftID", shiftID };
            SchedulerExecute("UPDATE ATMS SET ATMS.StartDate = @Start, ATMS.ShiftID = @ShiftID FROM AssemblyToMasterSchedule ATMS INNER JOIN AssemblySequence S " +
                "ON S.AssemblySequenceID = ATMS.AssemblySequenceID WHERE ATMS.MasterScheduleID = @ScheduleID AND " + AssemblyCondition(items, nameValues), nameValues.ToArray());
        }

        /// <summary>An assembly's start on a schedule: its date and shift.</summary>
        public virtual void UpdateMasterScheduleAssemblyStartDateAndShift(int assemblySequenceID, int scheduleID, DateTime startDate, string shiftID)
        {
            SchedulerExecute("UPDATE AssemblyToMasterSchedule SET StartDate = @Start, ShiftID = @ShiftID WHERE AssemblySequenceID = @ID AND MasterScheduleID = @ScheduleID",
                "@Start", SqlDate(startDate), "@ShiftID", shiftID, "@ID", assemblySequenceID, "@ScheduleID", scheduleID);
        }

        /// <summary>Moves the start of a work order's assemblies by the days changed (the scheduler's procedure, on the work calendar when asked).</summary>
        public virtual void UpdateAssemblyStartDateByWorkOrderID(string workOrderID, int daysChanged, DateTime startDate, bool useWorkCalendar, bool startDateAutoOverRide)
        {
            using (SqlConnection conn = GetSchedulerConn())
            using (SqlCommand cmd = new SqlCommand("UpdateAssemblyStartDateByWorkOrderID", conn))
            {
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.AddWithValue("@WorkOrderID", workOrderID);
                cmd.Parameters.AddWithValue("@DaysChanged", daysChanged);
                cmd.Parameters.AddWithValue("@StartDate", SqlDate(startDate));
                cmd.Parameters.AddWithValue("@UseWorkCalendar", useWorkCalendar);
                cmd.Parameters.AddWithValue("@StartDateAutoOverRide", startDateAutoOverRide);
                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>The order of the items (as listed) on the schedule: each one's sort order is its place in the list.</summary>
        public virtual void UpdateAssemblyViewItemSortOrderByScheduleID(ArrayList items, ViewTypes viewType, int scheduleID)
        {
            using (SqlConnection conn = GetSchedulerConn())
                for (int i = 0; i < items.Count; i++)
                {
                    IViewTag tag = (IViewTag)items[i];
                    Execute(conn, IsWorkOrderTag(tag)
                        ? "UPDATE WorkOrderToMasterSchedule SET SortOrder = @Order WHERE WorkOrderID = @ID AND MasterScheduleID = @ScheduleID"
                        : "UPDATE AssemblyToMasterSchedule SET SortOrder = @Order WHERE AssemblySequenceID = @ID AND MasterScheduleID = @ScheduleID",
                        "@Order", i + 1, "@ID", IsWorkOrderTag(tag) ? tag.WorkOrderID : tag.SequenceID, "@ScheduleID", scheduleID);
                }
        }

        /// <summary>The purchased parts of the items' assemblies (their work order, job and line item, and the quantity on hand).</summary>
        public virtual PartList GetPurchaseParts(ArrayList items, ViewTypes viewType)
        {
            PartList parts = new PartList();
            List<object> nameValues = new List<object>();
            foreach (DataRow row in SchedulerQuery("SELECT P.PartID, P.Code, P.Value, P.SpecialOrder, P.JobName, P.LINumber, P.LIMNumber, P.AvailablePartQty, W.WorkOrderNumber " +
                "FROM PurchasedParts P WITH(NOLOCK) INNER JOIN AssemblySequence S WITH(NOLOCK) ON S.AssemblySequenceID = P.AssemblySequenceID " +
                "INNER JOIN WorkOrders W WITH(NOLOCK) ON W.WorkOrderID = S.WorkOrderID WHERE " + AssemblyCondition(items, nameValues) + " ORDER BY W.WorkOrderNumber, P.Code",
                nameValues.ToArray()).Rows)
            {
                Part part = new Part();
                part.PartID = Get(row, "PartID", 0);
                part.Code = Get(row, "Code", string.Empty);
                part.Value = Get(row, "Value", 0.0);
                part.SpecialOrder = Get(row, "SpecialOrder", false);
                part.JobName = Get(row, "JobName", string.Empty);
                part.LINumber = Get(row, "LINumber", string.Empty);
                part.LIMNumber = Get(row, "LIMNumber", string.Empty);
                part.AvailablePartQty = Get(row, "AvailablePartQty", 0.0);
                part.WorkOrderNumber = Get(row, "WorkOrderNumber", string.Empty);
                parts.Add(part);
            }
            return parts;
        }

        /// <summary>
        /// The assemblies (sequence IDs) on the schedule with the status that are of the same sales orders as those given;
        /// salesOrder is set to those sales orders' numbers.
        /// </summary>
        public virtual ArrayList GetAssemblySequenceBySalesOrder(ArrayList sequenceIDs, ref string salesOrder, int scheduleID, AssemblyStatus status)
        {
            ArrayList result = new ArrayList();
            List<object> nameValues = new List<object> { "@ScheduleID", scheduleID, "@Status", (int)status };
            DataTable table = SchedulerQuery("SELECT ATMS.AssemblySequenceID, W.SalesOrderNumber FROM AssemblyToMasterSchedule ATMS WITH(NOLOCK) INNER JOIN AssemblySequence S WITH(NOLOCK) " +
                "ON S.AssemblySequenceID = ATMS.AssemblySequenceID INNER JOIN WorkOrders W WITH(NOLOCK) ON W.WorkOrderID = S.WorkOrderID WHERE ATMS.MasterScheduleID = @ScheduleID " +
                "AND ATMS.Status = @Status AND W.SalesOrderNumber IN (SELECT W2.SalesOrderNumber FROM AssemblySequence S2 WITH(NOLOCK) INNER JOIN WorkOrders W2 WITH(NOLOCK) " +
                "ON W2.WorkOrderID = S2.WorkOrderID WHERE S2.AssemblySequenceID IN (" + InList("@A", sequenceIDs, nameValues) + ")) ORDER BY W.SalesOrderNumber, ATMS.SortOrder",
                nameValues.ToArray());
            List<string> salesOrders = new List<string>();
            foreach (DataRow row in table.Rows)
            {
                result.Add(Convert.ToString(row["AssemblySequenceID"]));
                string number = Get(row, "SalesOrderNumber", string.Empty);
                if (!salesOrders.Contains(number))
                    salesOrders.Add(number);
            }
            salesOrder = string.Join(",", salesOrders.ToArray());
            return result;
        }

        /// <summary>The assemblies of a work order (by its number) on a schedule.</summary>
        public virtual AssemblySequenceList GetAssemblySequence(string workOrderNumber, int scheduleID)
        {
            AssemblySequenceList assemblies = new AssemblySequenceList();
            foreach (DataRow row in SchedulerQuery("SELECT S.AssemblySequenceID, S.SequenceNumber, ATMS.Status FROM AssemblySequence S WITH(NOLOCK) INNER JOIN WorkOrders W WITH(NOLOCK) " +
                "ON W.WorkOrderID = S.WorkOrderID INNER JOIN AssemblyToMasterSchedule ATMS WITH(NOLOCK) ON ATMS.AssemblySequenceID = S.AssemblySequenceID " +
                "WHERE W.WorkOrderNumber = @Number AND ATMS.MasterScheduleID = @ScheduleID ORDER BY S.SequenceNumber", "@Number", workOrderNumber, "@ScheduleID", scheduleID).Rows)
            {
                AssemblySequence assembly = new AssemblySequence();
                assembly.AssemblySequenceID = Get(row, "AssemblySequenceID", 0);
                assembly.SequenceNumber = Get(row, "SequenceNumber", 0);
                assembly.Status = (AssemblyStatus)Get(row, "Status", 0);
                assemblies.Add(assembly);
            }
            return assemblies;
        }

        /// <summary>The line item an assembly sequence's work order is of.</summary>
        public virtual string GetLineItemIDForAssemblySequence(string sequenceID)
        {
            DataTable table = SchedulerQuery("SELECT W.LineItemID FROM AssemblySequence S WITH(NOLOCK) INNER JOIN WorkOrders W WITH(NOLOCK) ON W.WorkOrderID = S.WorkOrderID " +
                "WHERE CAST(S.AssemblySequenceID AS VARCHAR(50)) = @ID", "@ID", sequenceID);
            return table.Rows.Count == 0 ? string.Empty : Convert.ToString(table.Rows[0]["LineItemID"]);
        }

        /// <summary>The number of an assembly sequence's work order.</summary>
        public virtual string GetWorkOrderNumber(string sequenceID)
        {
            DataTable table = SchedulerQuery("SELECT W.WorkOrderNumber FROM AssemblySequence S WITH(NOLOCK) INNER JOIN WorkOrders W WITH(NOLOCK) ON W.WorkOrderID = S.WorkOrderID " +
                "WHERE CAST(S.AssemblySequenceID AS VARCHAR(50)) = @ID", "@ID", sequenceID);
            return table.Rows.Count == 0 ? string.Empty : Get(table.Rows[0], "WorkOrderNumber", string.Empty);
        }

        /// <summary>A quote's number (in the quoting client's database).</summary>
        public virtual string GetQuoteNumberByQuoteID(string quoteID)
        {
            using (SqlConnection conn = new SqlConnection(SchedulerConfiguration.CenterpointConnectionString))
            using (SqlCommand cmd = new SqlCommand("SELECT QuoteNumber FROM dbo.QuoteHeader WITH(NOLOCK) WHERE CAST(QuoteID AS VARCHAR(50)) = @ID", conn))
            {
                conn.Open();
                cmd.Parameters.AddWithValue("@ID", quoteID);
                return Convert.ToString(cmd.ExecuteScalar());
            }
        }
        // The queries of the schedule screens' dialogs (135's work order comment, boneyard match, inventory warning, scan
        // and load balance).

        /// <summary>A work order's comment; empty when it has none.</summary>
        public virtual string GetWorkOrderComment(string workOrderID)
        {
            DataTable table = SchedulerQuery("SELECT Comment FROM WorkOrders WITH(NOLOCK) WHERE CAST(WorkOrderID AS VARCHAR(50)) = @ID", "@ID", workOrderID);
            return table.Rows.Count == 0 ? string.Empty : Get(table.Rows[0], "Comment", string.Empty);
        }

        public virtual void UpdateWorkOrderComment(string workOrderID, string comment)
        {
            SchedulerExecute("UPDATE WorkOrders SET Comment = @Comment WHERE CAST(WorkOrderID AS VARCHAR(50)) = @ID", "@Comment", comment, "@ID", workOrderID);
        }

        /// <summary>The boneyard's remade units not yet used whose configuration is that of the work order's unit.</summary>
        public virtual DataTable GetAvailableBoneyardRecords(int workOrderID)
        {
            return SchedulerQuery("SELECT B.BoneyardID, B.Description, B.Location, B.DateAdded FROM Boneyard B WITH(NOLOCK) INNER JOIN WorkOrders W WITH(NOLOCK) " +
                "ON W.ConfigurationHash = B.ConfigurationHash WHERE W.WorkOrderID = @ID AND B.UsedByWorkOrderID IS NULL ORDER BY B.DateAdded", "@ID", workOrderID);
        }

        /// <summary>
        /// The parts the assemblies stored under the session key (SessionSpecificValues) need, summed by part, that the
        /// quantity on hand does not cover: code, description, needed and on hand.
        /// </summary>
        public virtual DataTable GetInventoryWarnings(string sessionKey, int scheduleID)
        {
            return SchedulerQuery("SELECT P.Code, MAX(P.Description) AS Description, SUM(P.Value) AS Needed, MAX(P.AvailablePartQty) AS OnHand " +
                "FROM PurchasedParts P WITH(NOLOCK) WHERE CAST(P.AssemblySequenceID AS VARCHAR(50)) IN (SELECT ItemID FROM SessionSpecificValues WITH(NOLOCK) WHERE SessionID = @Key) " +
                "GROUP BY P.Code HAVING SUM(P.Value) > MAX(P.AvailablePartQty) ORDER BY P.Code", "@Key", sessionKey);
        }

        /// <summary>Sets the status of a scanned assembly (its sequence number, or its ID) on its schedules; false when there is none.</summary>
        public virtual bool UpdateAssemblyStatus(string sequenceNumber, AssemblyStatus status)
        {
            using (SqlConnection conn = GetSchedulerConn())
            using (SqlCommand cmd = new SqlCommand("UPDATE ATMS SET ATMS.Status = @Status FROM AssemblyToMasterSchedule ATMS INNER JOIN AssemblySequence S " +
                "ON S.AssemblySequenceID = ATMS.AssemblySequenceID WHERE CAST(S.SequenceNumber AS VARCHAR(50)) = @Number OR CAST(S.AssemblySequenceID AS VARCHAR(50)) = @Number", conn))
            {
                cmd.Parameters.AddWithValue("@Status", (int)status);
                cmd.Parameters.AddWithValue("@Number", sequenceNumber);
                return cmd.ExecuteNonQuery() > 0;
            }
        }

        /// <summary>The quotes' work orders with their assemblies counted by schedule and start date.</summary>
        public virtual DataTable GetLoadByQuoteNumbers(string[] quoteNumbers)
        {
            List<object> nameValues = new List<object>();
            return SchedulerQuery("SELECT W.QuoteNumber, W.WorkOrderNumber, MS.Name AS ScheduleName, CAST(ATMS.StartDate AS DATE) AS StartDate, COUNT(*) AS Assemblies " +
                "FROM WorkOrders W WITH(NOLOCK) INNER JOIN AssemblySequence S WITH(NOLOCK) ON S.WorkOrderID = W.WorkOrderID INNER JOIN AssemblyToMasterSchedule ATMS WITH(NOLOCK) " +
                "ON ATMS.AssemblySequenceID = S.AssemblySequenceID INNER JOIN MasterSchedule MS WITH(NOLOCK) ON MS.MSID = ATMS.MasterScheduleID " +
                "WHERE W.QuoteNumber IN (" + InList("@Q", quoteNumbers, nameValues) + ") GROUP BY W.QuoteNumber, W.WorkOrderNumber, MS.Name, CAST(ATMS.StartDate AS DATE) " +
                "ORDER BY W.QuoteNumber, W.WorkOrderNumber, StartDate", nameValues.ToArray());
        }
    }

    // The schedule screens' lists (used by 135's main control and its release of related schedules, and by the queries
    // above that fill or read them).

    /// <summary>The parent schedules (the schedules' tree).</summary>
    public class ParentMasterScheduleList : List<ParentMasterSchedule>
    {
    }

    /// <summary>The schedules' views, each with the count of its items.</summary>
    public class MasterScheduleViewList : List<MasterScheduleView>
    {
    }

    /// <summary>Work order IDs in the order a release prints their assemblies (SortAssemblySequenceByWorkOrderID).</summary>
    public class WOSortList : ArrayList
    {
    }
}
