/*
 * Loads and saves capacity, labor pool, shipment, return and exclusion-date data from SQL Server,
 * almost entirely through stored procedures. Most methods without a connection parameter get one
 * from GetFENMEROConn and dispose it before returning. Overloads that take a Connection use the
 * caller's connection and leave it open. The two work-order loaders first stage each work order's
 * ship dates in SessionValues under a new GUID, then call a procedure with that GUID.
 * GetLaborPoolsList chains GetAllLaborPools, then FillLaborPool, then one
 * GetAllWorkCentersForLaborPool call per pool, all on one connection. Most methods catch errors,
 * show them in an ErrorHandler dialog and return whatever they had built so far.
 */
using System;
using System.Collections.Generic;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.Errorhandler;
using ZALDETIA.User;
namespace ZALDETIA.TrackingShared
{
	public partial class TrackingDataAccess
	{

        #region Load capacity data
        
        /// <summary>
        /// Retrieves up-to-date production, labor, and shipping data for the specified work orders and workcenters.
        /// </summary>
        /// <param name="workOrderIDs">The work orders to retrieve data for.</param>
        /// <param name="lp">The labor pool whose work centers are included.</param>
        /// <param name="newStartDate">The start date to calculate from.</param>
        /// <param name="daysChangedByWO">The plan and shipment ship dates for each work order.</param>
        /// <param name="Connection">The open connection to use.</param>
        /// <returns>A DataSet containing the result of the query.</returns>

        public DataSet LoadUnitDataByWorkOrders(List<int> workOrderIDs, LaborPool lp, DateTime newStartDate, Dictionary<int, ShipDates> daysChangedByWO, SqlConnection Connection)
        {
            // This is returned even when a step fails, because the catch below only reports the
            // error. The caller then gets an empty or partly filled DataSet, not an exception.
            DataSet ds = new DataSet();
            SqlCommand myCommand = null;
            string workCenterIDList = "";

            try
            {
                // Builds a list of the pool's work center IDs separated by a comma and a space.
                // For example, IDs 3, 7 and 12 give "3, 7, 12", and the last ID gets no trailing
                // separator. A pool with no work centers leaves the string empty. A null lp throws
                // into the catch.
                for (int i = 0; i < lp.WorkCenters.Count; i++)
                {
                    WorkCenter wc = lp.WorkCenters[i];
                    if (i == lp.WorkCenters.Count - 1)
                    {
                        workCenterIDList += wc.WorkCenterID.ToString();
                    }
                    else
                    {
                        workCenterIDList = workCenterIDList + wc.WorkCenterID.ToString() + ", ";
                    }
                }

                // A new GUID on each call keys this call's rows in SessionValues. Two calls that
                // stage the same work order IDs therefore write rows under different session IDs.
                Guid sessionID = Guid.NewGuid();

                // Each work order ID is looked up in daysChangedByWO. An ID with no entry throws
                // KeyNotFoundException, which the catch below reports, and this method does not
                // remove rows already inserted for earlier IDs. Duplicate IDs in the list insert
                // duplicate SessionValues rows.
                foreach (int workOrderID in workOrderIDs)
                {
                    // Runs one parameterized INSERT per work order on the caller's connection. The
                    // plan ship date goes to DateTimeValue and the shipment ship date to
                    // DateTimeValue2.
                    myCommand = new SqlCommand("INSERT into SessionValues(SessionID, WorkOrderID, DateTimeValue, DateTimeValue2) VALUES (@SessionID, @WorkOrderID, @PlanShipDate, @ShipmentShipDate)", Connection);
                    myCommand.Parameters.AddWithValue("@SessionID", sessionID);
                    myCommand.Parameters.AddWithValue("@WorkOrderID", workOrderID);
                    myCommand.Parameters.AddWithValue("@PlanShipDate", daysChangedByWO[workOrderID].PlanShipDate);
                    myCommand.Parameters.AddWithValue("@ShipmentShipDate", daysChangedByWO[workOrderID].ShipmentShipDate);
                    myCommand.ExecuteNonQuery();
                }

                // This runs after the loop, so every SessionValues row for sessionID exists before
                // the procedure is called with that ID.
                myCommand = new SqlCommand("LoadUnitDataByWorkOrders", Connection);
                myCommand.CommandType = CommandType.StoredProcedure;
                CreateParams(ref myCommand, "@SessionID", SqlDbType.UniqueIdentifier, sessionID);
                CreateParams(ref myCommand, "@WorkCenterIDList", SqlDbType.VarChar, workCenterIDList);
                CreateParams(ref myCommand, "@NewStartDate", SqlDbType.DateTime, newStartDate);
                // The m_bUseWorkCalendar flag is sent as 1 for true and 0 for false.
                CreateParams(ref myCommand, "@UseWorkCalender", SqlDbType.Int, Convert.ToInt32(m_bUseWorkCalendar));

                SetCommandTimeOut(ref myCommand);

                SqlDataAdapter myDA = new SqlDataAdapter(myCommand);
                // The first result set becomes the table CapacityData. If the procedure returns
                // more result sets, the adapter names them CapacityData1, CapacityData2 and so on.
                myDA.Fill(ds, "CapacityData");
            }
            catch (Exception ex)
            {
                // The error is shown in a dialog and not rethrown. The caller's connection is
                // neither closed nor disposed here.
                ErrorHandler oError = new ErrorHandler(ex);
                oError.ShowDialog();
                oError.Dispose();
            }

            return ds;
        }

        /// <summary>
        /// Retrieves up-to-date production, labor, and shipping data for the specified work orders and workcenters.	
        /// </summary>
        /// <param name="workOrderIDs">The work orders to retrieve data for.</param>
        /// <param name="lp">The labor pool whose work centers are included.</param>
        /// <param name="newStartDate">The start date to calculate from.</param>
        /// <param name="daysChangedByWO">The plan and shipment ship dates for each work order.</param>
        /// <returns>A DataSet containing the result of the query.</returns>
        public DataSet LoadLaborDataByWorkOrders(List<int> workOrderIDs, LaborPool lp, DateTime newStartDate, Dictionary<int, ShipDates> daysChangedByWO)
        {
            // The connection from GetFENMEROConn is used open, and it is disposed once the DataSet has
            // been filled.
            using (SqlConnection connection = GetFENMEROConn())
            {
                return LoadLaborDataByWorkOrders(workOrderIDs, lp, newStartDate, daysChangedByWO, connection);
            }
        }

        /// <summary>
        /// Follows the same staging and call sequence as LoadUnitDataByWorkOrders but runs the
        /// LoadLaborDataByWorkOrders procedure. The connection belongs to the caller and is not
        /// closed here.
        /// </summary>
        public DataSet LoadLaborDataByWorkOrders(List<int> workOrderIDs, LaborPool lp, DateTime newStartDate, Dictionary<int, ShipDates> daysChangedByWO, SqlConnection Connection)
        {
            DataSet ds = new DataSet();
            SqlCommand myCommand = null;
            string workCenterIDList = "";

            try
            {
                // Builds the same "3, 7, 12" style work center list as LoadUnitDataByWorkOrders.
                // An empty pool gives an empty string.
                for (int i = 0; i < lp.WorkCenters.Count; i++)
                {
                    WorkCenter wc = lp.WorkCenters[i];
                    if (i == lp.WorkCenters.Count - 1)
                    {
                        workCenterIDList += wc.WorkCenterID.ToString();
                    }
                    else
                    {
                        workCenterIDList = workCenterIDList + wc.WorkCenterID.ToString() + ", ";
                    }
                }

                Guid sessionID = Guid.NewGuid();

                // A work order missing from daysChangedByWO throws here, and earlier inserts stay
                // in place. The same applies in LoadUnitDataByWorkOrders.
                foreach (int workOrderID in workOrderIDs)
                {
                    myCommand = new SqlCommand("INSERT into SessionValues(SessionID, WorkOrderID, DateTimeValue, DateTimeValue2) VALUES (@SessionID, @WorkOrderID, @PlanShipDate, @ShipmentShipDate)", Connection);
                    myCommand.Parameters.AddWithValue("@SessionID", sessionID);
                    myCommand.Parameters.AddWithValue("@WorkOrderID", workOrderID);
                    myCommand.Parameters.AddWithValue("@PlanShipDate", daysChangedByWO[workOrderID].PlanShipDate);
                    myCommand.Parameters.AddWithValue("@ShipmentShipDate", daysChangedByWO[workOrderID].ShipmentShipDate);
                    myCommand.ExecuteNonQuery();
                }

                myCommand = new SqlCommand("LoadLaborDataByWorkOrders", Connection);
                myCommand.CommandType = CommandType.StoredProcedure;
                CreateParams(ref myCommand, "@SessionID", SqlDbType.UniqueIdentifier, sessionID);
                CreateParams(ref myCommand, "@WorkCenterIDList", SqlDbType.VarChar, workCenterIDList);
                CreateParams(ref myCommand, "@NewStartDate", SqlDbType.DateTime, newStartDate);
                CreateParams(ref myCommand, "@UseWorkCalender", SqlDbType.Int, Convert.ToInt32(m_bUseWorkCalendar));

                SetCommandTimeOut(ref myCommand);

                SqlDataAdapter myDA = new SqlDataAdapter(myCommand);
                // The result is stored under the table name CapacityData here as well, so readers
                // of labor data look up that same name.
                myDA.Fill(ds, "CapacityData");
            }
            catch (Exception ex)
            {
                ErrorHandler oError = new ErrorHandler(ex);
                oError.ShowDialog();
                oError.Dispose();
            }


            return ds;

        }

		#endregion

        #region Labor Pools

        /// <summary>
        /// Retrieves a list of all the labor Pools
        /// </summary>
        /// <returns>A list of LaborPools.</returns>
        public virtual List<LaborPool> GetLaborPoolsList()
        {
            // The connection is disposed only after the whole list is built, including every
            // per-pool work center query that FillLaborPool runs on it.
            using (SqlConnection connection = GetFENMEROConn())
            {
                return GetLaborPoolsList(connection);
            }
        }
        /// <summary>
        /// Passes null as the filter so FillLaborPool keeps every pool returned by
        /// GetAllLaborPools. The one connection is reused for all per-pool queries.
        /// </summary>
        public virtual List<LaborPool> GetLaborPoolsList(SqlConnection Connection)
        {
            DataSet dataSet = GetAllLaborPools(Connection);
            return FillLaborPool(dataSet, null, Connection);
        }

        /// <summary>
        /// Retrieves a list of all the labor pools
        /// </summary>
        /// <returns>A DataSet containing all Labor Pools.</returns>

        public virtual DataSet GetAllLaborPools()
        {
            using (SqlConnection connection = GetFENMEROConn())
            {
                return GetAllLaborPools(connection);
            }
        }
        /// <summary>
        /// Fills a single table named LaborPools. On failure the DataSet comes back with no tables,
        /// and FillLaborPool treats that as no pools.
        /// </summary>
        public virtual DataSet GetAllLaborPools(SqlConnection Connection)
        {
            DataSet ds = new DataSet();
            SqlCommand myCommand = null;

            try
            {
                myCommand = new SqlCommand("GetAllLaborPools", Connection);
                myCommand.CommandType = CommandType.StoredProcedure;

                SetCommandTimeOut(ref myCommand);

                SqlDataAdapter myDA = new SqlDataAdapter(myCommand);
                myDA.Fill(ds, "LaborPools");
            }
            catch (Exception ex)
            {
                ErrorHandler oError = new ErrorHandler(ex);
                oError.ShowDialog();
                oError.Dispose();
            }

            return ds;
        }
        /// <summary>
        /// Turns the LaborPools rows into LaborPool objects. Only IDs present as keys in
        /// htLaborPools are kept, or every pool when htLaborPools is null. Each kept pool costs one
        /// GetAllWorkCentersForLaborPool call on the given connection, which runs two procedures.
        /// So N pools mean 2N procedure calls after the first query.
        /// </summary>
        private List<LaborPool> FillLaborPool(DataSet dataSet, Hashtable htLaborPools, SqlConnection Connection)
        {
            LaborPool LaborPool;
            List<LaborPool> pools = new List<LaborPool>();

            // Tables[0] is the "LaborPools" table filled by GetAllLaborPools. If that query
            // failed, the DataSet has no tables and an empty list is returned.
            if (dataSet.Tables.Count > 0 && dataSet.Tables[0].Rows.Count > 0)
            {
                pools.Clear();

                foreach (DataRow dRow in dataSet.Tables["LaborPools"].Rows)
                {
                    LaborPool = new LaborPool();
                    // There is no try here or in GetLaborPoolsList. A null or non-numeric
                    // LaborPoolID makes Convert.ToInt32 throw, and the exception propagates to the
                    // caller instead of showing the error dialog.
                    LaborPool.LaborPoolID = Convert.ToInt32(dRow["LaborPoolID"]);

                    // Hashtable keys are compared as boxed values. A filter keyed by another
                    // numeric type, such as long, matches no pool.
                    if (htLaborPools == null || htLaborPools.ContainsKey(LaborPool.LaborPoolID))
                    {

                        // Schedules are always requested here, because work centers are read
                        // below only when the "MasterScheduleWorkstations" table exists.
                        DataSet wsToLP = GetAllWorkCentersForLaborPool(LaborPool.LaborPoolID, true, Connection);

                        // Work centers are added only when both tables exist and there is at least
                        // one work center row. If the schedule query failed inside
                        // GetAllWorkCentersForLaborPool, the pool is still returned, but with no
                        // work centers.
                        if (wsToLP.Tables["WorkstationToLaborPool"] != null && wsToLP.Tables["MasterScheduleWorkstations"] != null && wsToLP.Tables["WorkstationToLaborPool"].Rows.Count > 0)
                        {
                            foreach (DataRow wcRow in wsToLP.Tables["WorkstationToLaborPool"].Rows)
                            {
                                WorkCenter wc = new WorkCenter();
                                // WorkstationID is parsed without a guard, so a null or
                                // non-integer value throws out of FillLaborPool.
                                wc.WorkCenterID = int.Parse(wcRow["WorkstationID"].ToString());
                                // Each numeric column is parsed on its own and falls back to zero.
                                // A DBNull turns into an empty string that fails to parse. A value
                                // such as "3.5" also fails in the integer columns.
                                try
                                {
                                    wc.NumberOfEmployees = int.Parse(wcRow["NumberOfEmployees"].ToString());
                                }
                                catch
                                {
                                    wc.NumberOfEmployees = 0;
                                }
                                try
                                {
                                    wc.HoursPerEmployee = double.Parse(wcRow["HoursPerEmployee"].ToString());
                                }
                                catch
                                {
                                    wc.HoursPerEmployee = 0.0;
                                }
                                try
                                {
                                    wc.UnitsPerDay = int.Parse(wcRow["UnitsPerDay"].ToString());
                                }
                                catch
                                {
                                    wc.UnitsPerDay = 0;
                                }
                                try
                                {
                                    wc.AdditionalHours = double.Parse(wcRow["AdditionalHoursPerDay"].ToString());
                                }
                                catch
                                {
                                    wc.AdditionalHours = 0.0;
                                }
                                // Computes total daily labor hours. For example, 4 employees at
                                // 7.5 hours plus 2 additional hours gives 4 * 7.5 + 2 = 32. Any
                                // column that failed to parse contributes 0.
                                wc.TotalLabor = wc.NumberOfEmployees * wc.HoursPerEmployee + wc.AdditionalHours;
                                // A null name falls back to the ID text, so work center 12 with no
                                // name shows as "12".
                                if (wcRow["Name"] != System.DBNull.Value)
                                    wc.Name = wcRow["Name"].ToString();
                                else
                                    wc.Name = wc.WorkCenterID.ToString();

                                // Picks this work center's rows from the pool-wide schedule table
                                // by WSID. A work center with no matching rows keeps an empty
                                // Schedules list.
                                System.Data.DataRow[] schedRows = wsToLP.Tables["MasterScheduleWorkstations"].Select("WSID = '" + wc.WorkCenterID.ToString() + "'");
                                for (int s = 0; s < schedRows.Length; s++)
                                {
                                    DataRow schedRow = schedRows[s];
                                    // Rows with a null MSID are skipped, not added as a schedule
                                    // ID.
                                    if (schedRow["MSID"] != System.DBNull.Value)
                                        wc.Schedules.Add(Convert.ToInt32(schedRow["MSID"]));
                                }

                                LaborPool.WorkCenters.Add(wc);
                            }
                        }
                        // The pool is added even when it has no work centers. A null pool name
                        // becomes an empty string.
                        if (dRow["Name"] != System.DBNull.Value)
                        {
                            LaborPool.Name = Convert.ToString(dRow["Name"]);
                        }
                        else
                        {
                            LaborPool.Name = "";
                        }
                        pools.Add(LaborPool);
                    }
                }
            }
            else
            {               
                pools.Clear();
            }

            return pools;
        }

        /// <summary>
        /// Returns a data set containing all the override records for units/day a certain work center can 
        /// perform
        /// </summary>
        /// <param name="dtStart">Start date of the range you want the DataSet to include</param>
        /// <param name="dtEnd">End date of the range you want the DataSet to include</param>
        /// <returns>Data set containing the records</returns>
        public DataSet GetLaborPoolUnitOverridesByDateRange(DateTime dtStart, DateTime dtEnd)
        {
            DataSet ds = new DataSet();
            SqlConnection myConnection = null;
            SqlCommand myCommand = null;

            try
            {
                // Gets its own connection from GetFENMEROConn and closes it in the finally block.
                // This method has no overload that takes a caller's connection.
                myConnection = GetFENMEROConn();
                myCommand = new SqlCommand("GetLaborPoolUnitOverridesByDateRange", myConnection);
                myCommand.CommandType = CommandType.StoredProcedure;

                // DateTime.MinValue on either side means no bound and is sent as SQL NULL. Any
                // other value is sent unchanged, so the two bounds are handled independently.
                if (dtStart == DateTime.MinValue)
                    CreateParams(ref myCommand, "@DateStart", SqlDbType.DateTime, DBNull.Value);
                else
                    CreateParams(ref myCommand, "@DateStart", SqlDbType.DateTime, dtStart);

                if (dtEnd == DateTime.MinValue)
                    CreateParams(ref myCommand, "@DateEnd", SqlDbType.DateTime, DBNull.Value);
                else
                    CreateParams(ref myCommand, "@DateEnd", SqlDbType.DateTime, dtEnd);

                SetCommandTimeOut(ref myCommand);

                SqlDataAdapter myDA = new SqlDataAdapter(myCommand);
                // Results go into a table named UnitsPerDayOverrides. On an error the DataSet
                // comes back without that table.
                myDA.Fill(ds, "UnitsPerDayOverrides");
            }
            catch (Exception ex)
            {
                ErrorHandler oError = new ErrorHandler(ex);
                oError.ShowDialog();
                oError.Dispose();
            }
            finally
            {
                if (myConnection != null)
                {
                    myConnection.Close();
                    myConnection.Dispose();
                }
            }

            return ds;
        }

        /// <summary>
        /// Retrieves data listing all the work centers of a given labor pool.
        /// </summary>
        /// <param name="LaborPoolID">PK of the LaborPool for which to retrieve work centers</param>
        /// <returns>A DataSet containing a list of all work centers of a labor pool.</returns>
        public virtual DataSet GetAllWorkCentersForLaborPool(int LaborPoolID, bool IncludeSchedules)
        {
            using (SqlConnection connection = GetFENMEROConn())
            {
                return GetAllWorkCentersForLaborPool(LaborPoolID, IncludeSchedules, connection);
            }
        }
        /// <summary>
        /// On failure the DataSet may hold only WorkstationToLaborPool or no table at all,
        /// depending on which step threw. Callers should check for each table by name, as
        /// FillLaborPool does.
        /// </summary>
        public virtual DataSet GetAllWorkCentersForLaborPool(int LaborPoolID, bool IncludeSchedules, SqlConnection Connection)
        {
            DataSet ds = null;
            SqlCommand myCommand = null;

            try
            {
                ds = new DataSet();
                myCommand = new SqlCommand("GetAllWorkCentersForLaborPool", Connection);
                myCommand.CommandType = CommandType.StoredProcedure;
                CreateParams(ref myCommand, "@LaborPoolID", SqlDbType.Int, LaborPoolID);

                SetCommandTimeOut(ref myCommand);

                SqlDataAdapter myDA = new SqlDataAdapter(myCommand);
                myDA.Fill(ds, "WorkstationToLaborPool");

                // The schedule procedure is passed the labor pool ID, not a work center ID.
                // FillLaborPool then splits its rows per work center by WSID.
                if (IncludeSchedules)
                {
                    myCommand = new SqlCommand("GetAllSchedulesForWorkCenter", Connection);
                    myCommand.CommandType = CommandType.StoredProcedure;
                    CreateParams(ref myCommand, "@LaborPoolID", SqlDbType.Int, LaborPoolID);

                    SetCommandTimeOut(ref myCommand);

                    myDA = new SqlDataAdapter(myCommand);
                    myDA.Fill(ds, "MasterScheduleWorkstations");
                }
            }
            catch (Exception ex)
            {
                ErrorHandler oError = new ErrorHandler(ex);
                oError.ShowDialog();
                oError.Dispose();
            }

            return ds;
        }

        #endregion

        #region Shipment Maintenance

        /// <summary>
        /// Retrieves a Shipment together with all the work order groups it contains.
        /// </summary>
        /// <param name="shipmentNumber">The number of the shipment to retrieve.</param>
        /// <returns>A Shipment object including its work order groups.</returns>

        public Shipment GetShipmentByShipmentNumber(int shipmentNumber)
        {
            SqlConnection myConnection = null;
            SqlCommand myCommand = null;

            SqlDataReader drResults = null;

            // The shipment is created before the query so that one is always returned. If no row
            // is found or an error occurs, it holds only what was set before that point.
            Shipment oShipment = new Shipment();
            try
            {
                myConnection = GetFENMEROConn();
                myCommand = new SqlCommand("GetShipmentByShipmentNumber", myConnection);

                myCommand.CommandType = CommandType.StoredProcedure;

                CreateParams(ref myCommand, "@ShipmentNumber", SqlDbType.Int, shipmentNumber);
                SetCommandTimeOut(ref myCommand);
                drResults = myCommand.ExecuteReader();

                // Every row overwrites the same object, so if several rows come back, the last one
                // wins.
                while (drResults.Read())
                {
                    if (drResults["ShipmentID"] != System.DBNull.Value)
                        oShipment.ID = Convert.ToInt32(drResults["ShipmentID"]);

                    // ShipmentNumber is copied from the ID, not read from a column. If this row
                    // had a null ShipmentID, it takes the previous row's ID or the object's
                    // starting ID.
                    oShipment.ShipmentNumber = Convert.ToInt32(oShipment.ID);

                    if (drResults["ShipmentName"] != System.DBNull.Value)
                        oShipment.Name = drResults["ShipmentName"].ToString();

                    // The integer is cast to ShipmentStatus without a range check. An unknown
                    // number becomes an unnamed enum value rather than an error.
                    if (drResults["Status"] != System.DBNull.Value)
                        oShipment.Status = (ShipmentStatus)Convert.ToInt32(drResults["Status"]);

                    if (drResults["CreationDate"] != System.DBNull.Value)
                        oShipment.CreationDate = Convert.ToDateTime(drResults["CreationDate"]);

                    if (drResults["ShipDate"] != System.DBNull.Value)
                        oShipment.ShipDate = Convert.ToDateTime(drResults["ShipDate"]);

                    if (drResults["LoadDate"] != System.DBNull.Value)
                        oShipment.LoadDate = Convert.ToDateTime(drResults["LoadDate"]);

                    if (drResults["ReturnDate"] != System.DBNull.Value)
                        oShipment.ReturnDate = Convert.ToDateTime(drResults["ReturnDate"]);

                    // The direct Guid casts need uniqueidentifier columns. Any other column type
                    // throws InvalidCastException, which the catch below reports.
                    if (drResults["ShippingMethodID"] != System.DBNull.Value)
                        oShipment.ShippingMethodID = (Guid)(drResults["ShippingMethodID"]);

                    
                    if (drResults["ShippingZoneID"] != System.DBNull.Value)
                        oShipment.ShippingZoneID = (Guid)(drResults["ShippingZoneID"]);

                    if (drResults["ShippingMethod_Name"] != System.DBNull.Value)
                        oShipment.ShippingMethod = Convert.ToString(drResults["ShippingMethod_Name"]);

                    if (drResults["ShippingZone_Name"] != System.DBNull.Value)
                        oShipment.ShippingZone = Convert.ToString(drResults["ShippingZone_Name"]);
                    
                }
                
                // Work order groups are loaded through a separate call that gets its own
                // connection from GetFENMEROConn. This call runs even when no shipment row was
                // found, using whatever ID the new Shipment started with.
                oShipment.WorkOrderGroups = GetWorkOrderGroupsByShipmentID(oShipment.ID);
            }
            catch (Exception ex)
            {
                ErrorHandler oError = new ErrorHandler(ex);
                oError.ShowDialog();
                oError.Dispose();
            }
            finally
            {
                if (myConnection != null)
                {
                    myConnection.Close();
                    myConnection.Dispose();
                }
            }
            return oShipment;
        }

        /// <summary>
        /// Retrieves all work orders that exist in a Shipment.
        /// </summary>
        /// <param name="shipmentID">The ID of the shipment.</param>
        /// <returns>A object model of WorkOrderGroup that contains every work order in a shipment.</returns>

        public WorkOrderGroupList GetWorkOrderGroupsByShipmentID(int shipmentID)
        {
            SqlConnection myConnection = null;
            SqlCommand myCommand = null;

            SqlDataReader drResults = null;
            WorkOrderGroup oWorkOrderGroup = null;

            // Comes back empty when the procedure returns no rows. If an error happens part way
            // through, it holds the groups read before the failure.
            WorkOrderGroupList oWorkOrderGroupList = new WorkOrderGroupList();
            try
            {
                myConnection = GetFENMEROConn();
                myCommand = new SqlCommand("GetWorkOrderGroupsByShipmentID", myConnection);

                myCommand.CommandType = CommandType.StoredProcedure;

                CreateParams(ref myCommand, "@ShipmentID", SqlDbType.Int, shipmentID);
                SetCommandTimeOut(ref myCommand);
                drResults = myCommand.ExecuteReader();

                // Builds one WorkOrderGroup per row. A null column leaves the matching property at
                // its default.
                while (drResults.Read())
                {
                    oWorkOrderGroup = new WorkOrderGroup();
                    if (drResults["WOGWorkOrderGroupID"] != System.DBNull.Value)
                        oWorkOrderGroup.ID = (Guid)drResults["WOGWorkOrderGroupID"];
                    
                    if (drResults["LineItemID"] != System.DBNull.Value)
                        oWorkOrderGroup.LineItemID = (Guid)drResults["LineItemID"];
                        
                    if (drResults["WOGShipmentID"] != System.DBNull.Value)
                        oWorkOrderGroup.ShipmentID = Convert.ToInt32(drResults["WOGShipmentID"]);
                    
                    // Quantities and weights pass through Convert.ToSingle before widening to
                    // double, so they carry single precision. A stored 0.1 comes back as about
                    // 0.100000001.
                    if (drResults["WOGQuantity"] != System.DBNull.Value)
                        oWorkOrderGroup.Quantity = (double)Convert.ToSingle(drResults["WOGQuantity"]);
                    
                    if (drResults["WOGQtyLoaded"] != System.DBNull.Value)
                        oWorkOrderGroup.QuantityLoaded = (double)Convert.ToSingle(drResults["WOGQtyLoaded"]);

                    if (drResults["WOGOrdering"] != System.DBNull.Value)
                        oWorkOrderGroup.Ordering = Convert.ToInt32(drResults["WOGOrdering"]);
                    
                    if (drResults["WOGSalesOrderNumber"] != System.DBNull.Value)
                        oWorkOrderGroup.SalesOrderNumber = Convert.ToString(drResults["WOGSalesOrderNumber"]);

                    // Keeps only the text before the first space, so "10452 REV B" becomes
                    // "10452". If there is no space, or the string starts with one (index 0), the
                    // full value is used unchanged.
                    if (drResults["WOGWorkOrderNumber"] != System.DBNull.Value)
                    {
                        string s = Convert.ToString(drResults["WOGWorkOrderNumber"]);
                        int ind = s.IndexOf(" ");
                        if (ind > 0)
                        {
                            s = s.Substring(0, ind);
                            s = s.Trim();
                            oWorkOrderGroup.WorkOrderGroupNumber = s;
                        }
                        else
                            oWorkOrderGroup.WorkOrderGroupNumber = Convert.ToString(drResults["WOGWorkOrderNumber"]);
                    }

                    if (drResults["WOGPackagingWeight"] != System.DBNull.Value)
                        oWorkOrderGroup.PackagingWeight = (double)Convert.ToSingle(drResults["WOGPackagingWeight"]);
                    
                    if (drResults["WOGPackagingName"] != System.DBNull.Value)
                        oWorkOrderGroup.PackagingName = Convert.ToString(drResults["WOGPackagingName"]);
                    
                    if (drResults["WOGShippingName"] != System.DBNull.Value)
                        oWorkOrderGroup.ShippingName = Convert.ToString(drResults["WOGShippingName"]);
                    
                    if (drResults["WOGShippingCity"] != System.DBNull.Value)
                        oWorkOrderGroup.ShippingCity = Convert.ToString(drResults["WOGShippingCity"]);

                    if (drResults["WOGShippingState"] != System.DBNull.Value)
                        oWorkOrderGroup.ShippingState = Convert.ToString(drResults["WOGShippingState"]);

                    if (drResults["WOGShippingZone2"] != System.DBNull.Value)
                        oWorkOrderGroup.ShippingZone2 = Convert.ToString(drResults["WOGShippingZone2"]);
                    
                    if (drResults["WOGShippingMethod"] != System.DBNull.Value)
                        oWorkOrderGroup.ShippingMethod = Convert.ToString(drResults["WOGShippingMethod"]);
                    
                    if (drResults["TotalWindowCount"] != System.DBNull.Value)
                        oWorkOrderGroup.TotalWindowCount = Convert.ToInt32(drResults["TotalWindowCount"]);
                                        
                    if (drResults["DropNumber"] != System.DBNull.Value)
                        oWorkOrderGroup.DropNumber = Convert.ToInt32(drResults["DropNumber"]);
                    
                    if (drResults["ManifestPrinted"] != System.DBNull.Value)
                        oWorkOrderGroup.ManifestPrinted = Convert.ToBoolean(drResults["ManifestPrinted"]);
                    
                    if (drResults["PackingSlipPrinted"] != System.DBNull.Value)
                        oWorkOrderGroup.PackingSlipPrinted = Convert.ToBoolean(drResults["PackingSlipPrinted"]);
                      
                    if (drResults["ClientID"] != System.DBNull.Value)
                        oWorkOrderGroup.ClientID = (Guid)drResults["ClientID"];
                    
                    if (drResults["WOGContainerCode"] != System.DBNull.Value)
                        oWorkOrderGroup.ContainerCode = Convert.ToString(drResults["WOGContainerCode"]);

                    if (drResults["WOGLineNumber"] != System.DBNull.Value)
                        oWorkOrderGroup.LineNumber = drResults["WOGLineNumber"].ToString();
                        
                    // The integer is cast to ScheduledStatus without a range check, so an unknown
                    // number becomes an unnamed enum value.
                    if (drResults["WOGManufacturingStatus"] != System.DBNull.Value)
                        oWorkOrderGroup.ManufacturingStatus = (ScheduledStatus)Convert.ToInt32(drResults["WOGManufacturingStatus"]);
                    
                    if (drResults["WOGShippingAddress1"] != System.DBNull.Value)
                        oWorkOrderGroup.ShipAddress1 = Convert.ToString(drResults["WOGShippingAddress1"]);

                    if (drResults["WOGShippingAddress2"] != System.DBNull.Value)
                        oWorkOrderGroup.ShipAddress2 = Convert.ToString(drResults["WOGShippingAddress2"]);

                    if (drResults["WOGShippingAddress3"] != System.DBNull.Value)
                        oWorkOrderGroup.ShipAddress3 = Convert.ToString(drResults["WOGShippingAddress3"]);

                    oWorkOrderGroupList.Add(oWorkOrderGroup);
                }
            }
            catch (Exception ex)
            {
                ErrorHandler oError = new ErrorHandler(ex);
                oError.ShowDialog();
                oError.Dispose();
            }
            finally
            {
                if (myConnection != null)
                {
                    myConnection.Close();
                    myConnection.Dispose();
                }
            }
            return oWorkOrderGroupList;
        }


		#endregion

        /// <summary>
        /// Records when, and with what comment, a returned work order was received, stamped with
        /// the current user's ID. Failures only show the error dialog, so the caller gets no sign
        /// of whether the update happened.
        /// </summary>
        public void AddReceivedInfoForReturn(int workOrderID, DateTime receivedDate, string receivedComment)
        {
            SqlConnection myConnection = null;
            SqlCommand myCommand = null;

            try
            {
                myConnection = GetFENMEROConn();

                myCommand = new SqlCommand("AddReceivedInfoForReturn", myConnection);
                myCommand.CommandType = CommandType.StoredProcedure;

                // SmallDateTime keeps minute precision and covers 1900 to 2079. Seconds are
                // rounded, and a date outside that range makes the call fail into the catch.
                CreateParams(ref myCommand, "@ReturnReceivedDate", SqlDbType.SmallDateTime, receivedDate);
                CreateParams(ref myCommand, "@ReturnReceivedComment", SqlDbType.VarChar, receivedComment);
                // m_oUser must be set before this call. A null user throws NullReferenceException,
                // which the catch reports.
                CreateParams(ref myCommand, "@ReturnReceivedUserID", SqlDbType.UniqueIdentifier, m_oUser.UserID);
                CreateParams(ref myCommand, "@WorkOrderID", SqlDbType.Int, Convert.ToInt32(workOrderID));

                SetCommandTimeOut(ref myCommand);

                myCommand.ExecuteNonQuery();


            }
            catch (Exception ex)
            {
                ErrorHandler oError = new ErrorHandler(ex);
                oError.ShowDialog();
                oError.Dispose();
            }
            finally
            {
                if (myConnection != null)
                {
                    myConnection.Close();
                    myConnection.Dispose();
                    myConnection = null;
                }
            }
        }

        /// <summary>
        /// Marks the work order as affirmed for return under the current user's ID. Like
        /// AddReceivedInfoForReturn, it needs m_oUser to be set and returns no result to the
        /// caller.
        /// </summary>
        public void AffirmWorkOrderForReturn(int workOrderID)
        {
            SqlConnection myConnection = null;
            SqlCommand myCommand = null;

            try
            {
                myConnection = GetFENMEROConn();

                myCommand = new SqlCommand("AffirmWorkOrderForReturn", myConnection);
                myCommand.CommandType = CommandType.StoredProcedure;
                CreateParams(ref myCommand, "@ReturnAffirmUserID", SqlDbType.UniqueIdentifier, m_oUser.UserID);
                CreateParams(ref myCommand, "@WorkOrderID", SqlDbType.Int, workOrderID);

                SetCommandTimeOut(ref myCommand);

                myCommand.ExecuteNonQuery();

            }
            catch (Exception ex)
            {
                ErrorHandler oError = new ErrorHandler(ex);
                oError.ShowDialog();
                oError.Dispose();
            }
            finally
            {
                if (myConnection != null)
                {
                    myConnection.Close();
                    myConnection.Dispose();
                    myConnection = null;
                }
            }
        }

        /// <summary>
        /// Collects the ShipmentNumber column of each row returned for the work order, skipping
        /// nulls. Duplicates are kept in the order returned.
        /// </summary>
        public List<int> GetInternalShipmentsContainingWorkOrder(int workOrderID)
        {
            SqlConnection myConnection = null;
            SqlCommand myCommand = null;

            SqlDataReader drResults = null;
            List<int> shipmentIDs = new List<int>();
            try
            {
                myConnection = GetFENMEROConn();

                myCommand = new SqlCommand("GetInternalShipmentsContainingWorkOrder", myConnection);
                // The parameter is added before CommandType is set. Only the command's state at
                // ExecuteReader matters, so the order is harmless.
                CreateParams(ref myCommand, "@WorkOrderID", SqlDbType.Int, workOrderID);

                myCommand.CommandType = CommandType.StoredProcedure;
                SetCommandTimeOut(ref myCommand);

                drResults = myCommand.ExecuteReader();

                while (drResults.Read())
                {
                    if (drResults["ShipmentNumber"] != System.DBNull.Value)
                    {
                        shipmentIDs.Add(Convert.ToInt32(drResults["ShipmentNumber"]));
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorHandler oError = new ErrorHandler(ex);
                oError.ShowDialog();
                oError.Dispose();
            }
            finally
            {
                // The reader is closed before its connection. Both null checks cover a failure
                // that happens before that object was created.
                if (drResults != null)
                {
                    drResults.Close();
                    drResults.Dispose();
                }
                if (myConnection != null)
                {
                    myConnection.Close();
                    myConnection.Dispose();
                }
            }
            return shipmentIDs;
        }
        public List<DateTime> GetExclusionDates(DateTime dtStartDate, DateTime dtEndDate)
        {
            SqlCommand sqlComm = null;
            SqlConnection myConnection = null;
            SqlDataReader drResults = null;
            List<DateTime> date = new List<DateTime>();
            try
            {

                myConnection = GetFENMEROConn();

                sqlComm = new SqlCommand("GetExclusionDates", myConnection);
                sqlComm.CommandType = CommandType.StoredProcedure;
                SetCommandTimeOut(ref sqlComm);
                // Date parameters are sent only when both bounds are set. If either bound is
                // MinValue, the procedure is called with no date parameters at all, and the other
                // bound is dropped even when it is valid.
                if (dtStartDate != DateTime.MinValue && dtEndDate != DateTime.MinValue)
                {
                    CreateParams(ref sqlComm, "@StartDate", SqlDbType.SmallDateTime, dtStartDate);
                    CreateParams(ref sqlComm, "@EndDate", SqlDbType.SmallDateTime, dtEndDate);
                }
                drResults = sqlComm.ExecuteReader();

                while (drResults.Read())
                {
                    if (drResults["ExclusionDate"] != System.DBNull.Value)
                    {
                        // The direct cast needs a date/time column. The list keeps the order and
                        // any duplicates the procedure returns.
                        date.Add((DateTime)drResults["ExclusionDate"]);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorHandler oError = new ErrorHandler(ex);
                oError.ShowDialog();
                oError.Dispose();
            }
            finally
            {
                if (drResults != null)
                {
                    drResults.Close();
                    drResults.Dispose();
                }
                if (myConnection != null)
                {
                    myConnection.Close();
                    myConnection.Dispose();
                }
            }
            return date;
        }
    }



}
