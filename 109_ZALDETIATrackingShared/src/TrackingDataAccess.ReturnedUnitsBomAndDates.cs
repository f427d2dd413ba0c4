/*
 * Reads and writes returned-unit, work-order BOM, scheduling-date and quote-attachment data on SQL
 * Server through stored procedures, scalar functions and inline queries. Each method takes a
 * connection from GetFENMEROConn and runs its command without calling Open, so that helper must
 * hand back an open connection. Most methods catch any exception, show it in an ErrorHandler
 * dialog and return their default (MinValue, 0, false, or an empty or partly filled collection),
 * so callers have to treat those defaults as possible failures. GetQuoteAttachments and
 * LoadQuoteAttachmentData catch nothing; the first loads attachment metadata and the second later
 * fills the binary data into those same objects.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using System.Xml.Xsl;
using System.Windows.Forms;

using ZALDETIA.Errorhandler;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.User;

namespace ZALDETIA.TrackingShared {
    public partial class TrackingDataAccess {

        /// <summary>
        /// Saves a returned unit through the SaveReturnedUnitInfo procedure and writes the scalar
        /// it returns back into ReturnedUnit.ReturnedUnitID, so the caller's object carries the
        /// stored ID afterwards. Both the received and the affirm user IDs come from the current
        /// user, not from ReturnedUnit.
        /// </summary>
        public void SaveReturnedUnitInfo(CommonLibrary.Scheduling.ReturnedUnit ReturnedUnit, ReturnedUnitSaveAction Action) {
            SqlConnection oConn = null;
            SqlCommand oCmd = null;

            try {
                oConn = GetFENMEROConn();

                oCmd = new SqlCommand("SaveReturnedUnitInfo", oConn);
                oCmd.CommandType = CommandType.StoredProcedure;

                CreateParams(ref oCmd, "@ReturnedUnitID", SqlDbType.Int, ReturnedUnit.ReturnedUnitID);
                CreateParams(ref oCmd, "@ReceivedDate", SqlDbType.SmallDateTime, ReturnedUnit.ReceivedDate);
                CreateParams(ref oCmd, "@ReceivedComment", SqlDbType.VarChar, ReturnedUnit.ReceivedComment);
                CreateParams(ref oCmd, "@ReceivedUserID", SqlDbType.UniqueIdentifier, m_oUser.UserID);
                CreateParams(ref oCmd, "@AdjustedPrice", SqlDbType.Money, ReturnedUnit.AdjustedPrice);
                CreateParams(ref oCmd, "@AffirmUserID", SqlDbType.UniqueIdentifier, m_oUser.UserID);

                // DateTime.MinValue marks an unset affirm date and is sent as NULL; it also lies
                // outside SmallDateTime's range, which starts in 1900.
                if (ReturnedUnit.AffirmDate != DateTime.MinValue) {
                    CreateParams(ref oCmd, "@AffirmDate", SqlDbType.SmallDateTime, ReturnedUnit.AffirmDate);
                }
                else {
                    CreateParams(ref oCmd, "@AffirmDate", SqlDbType.SmallDateTime, DBNull.Value);
                }

                CreateParams(ref oCmd, "@LineItemID", SqlDbType.UniqueIdentifier, ReturnedUnit.LineItemID);
                CreateParams(ref oCmd, "@DealerSystem", SqlDbType.Bit, m_DealerSystem);
                // The action goes over as its numeric enum value in a TinyInt, so the enum's
                // values have to fit in 0 to 255.
                CreateParams(ref oCmd, "@Action", SqlDbType.TinyInt, Convert.ToByte(Action));
                SetCommandTimeOut(ref oCmd);
                // If the procedure returns no row, ExecuteScalar gives null and Convert.ToInt32
                // turns it into 0, which overwrites any ID already on the object.
                ReturnedUnit.ReturnedUnitID = Convert.ToInt32(oCmd.ExecuteScalar());

                if(Action == ReturnedUnitSaveAction.UpdateReceivedInfo) { //This action is used to save basic return info and sets the LineItem LockType to RF. This ensures that the Line item can not be changed until the unit is affirmed.
                    // This runs only when the save above did not throw, since an exception jumps
                    // straight to the catch; the lock update opens its own connection and shows
                    // its own errors.
                    UpdateLineItemLockType(ReturnedUnit.LineItemID, LineItemLockType.ReceivedForReturn);
                }

            }
            catch (Exception ex) {
                // The error is shown in a modal dialog and then swallowed, so the caller sees no
                // exception.
                ErrorHandler oErrorHandler = new ErrorHandler(ex);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
            }
            finally {
                // oConn is still null when GetFENMEROConn itself threw, hence the check before
                // closing.
                if (oConn != null) {
                    oConn.Close();
                    oConn.Dispose();
                    oConn = null;
                }
            }
        }

        /// <summary>
        /// Links a returned unit to a work order through the UpdateWorkOrderReturnedUnit procedure;
        /// failures are shown in a dialog and not passed on.
        /// </summary>
        public void UpdateWorkOrderReturnedUnit(int WorkOrderID, int ReturnedUnitID) {
            SqlConnection oConn = null;
            SqlCommand oCmd = null;

            try {
                oConn = GetFENMEROConn();

                oCmd = new SqlCommand("UpdateWorkOrderReturnedUnit", oConn);
                oCmd.CommandType = CommandType.StoredProcedure;

                CreateParams(ref oCmd, "@ReturnedUnitID", SqlDbType.Int, ReturnedUnitID);
                CreateParams(ref oCmd, "@WorkOrderID", SqlDbType.Int, WorkOrderID);
                SetCommandTimeOut(ref oCmd);
                oCmd.ExecuteNonQuery();

            }
            catch (Exception ex) {
                ErrorHandler oErrorHandler = new ErrorHandler(ex);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
            }
            finally {
                if (oConn != null) {
                    oConn.Close();
                    oConn.Dispose();
                    oConn = null;
                }
            }
        }

        /// <summary>
        /// Sets a line item's lock type through the UpdateLineItemLockType procedure;
        /// SaveReturnedUnitInfo calls it with ReceivedForReturn.
        /// </summary>
        public void UpdateLineItemLockType(Guid LineItemID, LineItemLockType LockType) {
            SqlConnection oConn = null;
            SqlCommand oCmd = null;

            try {
                oConn = GetFENMEROConn();

                oCmd = new SqlCommand("UpdateLineItemLockType", oConn);
                oCmd.CommandType = CommandType.StoredProcedure;

                CreateParams(ref oCmd, "@LineItemID", SqlDbType.UniqueIdentifier, LineItemID);
                // Unlike SaveReturnedUnitInfo, the enum is passed without Convert.ToByte, leaving
                // the conversion to TinyInt to CreateParams and the SqlClient parameter.
                CreateParams(ref oCmd, "@LockType", SqlDbType.TinyInt, LockType);
                SetCommandTimeOut(ref oCmd);
                oCmd.ExecuteNonQuery();

            }
            catch (Exception ex) {
                ErrorHandler oErrorHandler = new ErrorHandler(ex);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
            }
            finally {
                if (oConn != null) {
                    oConn.Close();
                    oConn.Dispose();
                    oConn = null;
                }
            }
        }


        /// <summary>
        /// Compresses the BOM XML with Zip.ZipData and stores the bytes on one work order through
        /// the UpdateWorkOrderBOM procedure.
        /// </summary>
        public void UpdateWorkOrderBOM(int sWorkOrderID, string sBomXml) {
            SqlConnection oConn = null;
            SqlCommand oCmd = null;

            try {
                oConn = GetFENMEROConn();
                // Compression happens after the connection is obtained, so a failure inside
                // ZipData still reaches the finally that closes it.
                byte[] bomXmlComp = Zip.ZipData(sBomXml);

                oCmd = new SqlCommand("UpdateWorkOrderBOM", oConn);
                oCmd.CommandType = CommandType.StoredProcedure;

                // Convert.ToInt32 on a value that is already an int returns it unchanged.
                CreateParams(ref oCmd, "@WorkOrderID", SqlDbType.Int, Convert.ToInt32(sWorkOrderID));
                // The compressed bytes travel in an Image (binary) parameter.
                CreateParams(ref oCmd, "@BomXmlComp", SqlDbType.Image, bomXmlComp);
                SetCommandTimeOut(ref oCmd);
                oCmd.ExecuteNonQuery();

            } catch(Exception ex) {
                ErrorHandler oErrorHandler = new ErrorHandler(ex);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
            } finally {
                if(oConn != null) {
                    oConn.Close();
                    oConn.Dispose();
                    oConn = null;
                }
            }
        }

        /// <summary>
        /// Writes one compressed BOM to every listed work order in a single UPDATE, flags each for
        /// BOM reprocessing and clears its ServerProcessingLockID. An empty sequence returns before
        /// any database work, since an empty IN () list would not be valid SQL.
        /// </summary>
        public void UpdateWorkOrdersBomFromBomEdit(IEnumerable<int> workOrderIds, string bomXml) {
            if (!workOrderIds.Any()) return;

            try {
                // The ints are joined with commas straight into the IN list, so IDs 12, 15 and 40
                // become IN (12,15,40); only the BOM bytes go as a parameter. workOrderIds is
                // enumerated twice, once by Any and once here.
                string sqlCommand = $@"
                    UPDATE WorkOrders
                    SET BOMXMLComp = @BomXmlComp, NeedsBOMReprocessing = 1, ServerProcessingLockID = NULL
                    WHERE WorkOrderID IN ({String.Join(",", workOrderIds)})";

                // The using blocks dispose the command and connection even when ExecuteNonQuery
                // throws, before the catch shows the error.
                using (var connection = GetFENMEROConn()) {
                    using (var cmd = new SqlCommand(sqlCommand, connection)) {
                        byte[] bomXmlComp = Zip.ZipData(bomXml);
                        cmd.Parameters.Add("@BomXmlComp", SqlDbType.Image).Value = bomXmlComp;
                        // The timeout comes from m_iCommandTimeout directly instead of through
                        // SetCommandTimeOut.
                        cmd.CommandTimeout = m_iCommandTimeout;
                        cmd.ExecuteNonQuery();
                    }
                }
            }
            catch (Exception ex) {
                ErrorHandler oErrorHandler = new ErrorHandler(ex);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
            }
        }

        /// <summary>
        /// Stores a free-text return comment on a work order through the
        /// UpdateWorkOrderOtherReturnComment procedure.
        /// </summary>
        public void UpdateWorkOrderOtherReturnComment(int WorkOrderID, string OtherReturnComment)
        {
            SqlConnection oConn = null;
            SqlCommand oCmd = null;

            try {
                oConn = GetFENMEROConn();

                oCmd = new SqlCommand("UpdateWorkOrderOtherReturnComment", oConn);
                oCmd.CommandType = CommandType.StoredProcedure;

                CreateParams(ref oCmd, "@OtherReturnComment", SqlDbType.VarChar, OtherReturnComment);
                CreateParams(ref oCmd, "@WorkOrderID", SqlDbType.Int, WorkOrderID);
                SetCommandTimeOut(ref oCmd);
                oCmd.ExecuteNonQuery();

            }
            catch (Exception ex) {
                ErrorHandler oErrorHandler = new ErrorHandler(ex);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
            }
            finally {
                if (oConn != null) {
                    oConn.Close();
                    oConn.Dispose();
                    oConn = null;
                }
            }
        }

        /// <summary>
        /// Asks the GetWorkorderShipmentShipDate procedure for the work order's earliest unshipped
        /// shipment date. Returns DateTime.MinValue when no row comes back, the value is NULL or
        /// unparsable, or an error was shown.
        /// </summary>
        public DateTime GetEarliestUnshippedShipmentShipDate(int WorkorderID) {
            var earliestShipDate = DateTime.MinValue;
            
            try {
                using(var conn = GetFENMEROConn()) {
                    using(var cmd = new SqlCommand()) {
                        cmd.CommandText = "GetWorkorderShipmentShipDate";
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(new SqlParameter() {
                            ParameterName = "@WorkorderID",
                            SqlDbType = SqlDbType.Int,
                            Value = WorkorderID
                        });
                        cmd.Connection = conn;
                        cmd.CommandTimeout = m_iCommandTimeout;

                        var tempDate = cmd.ExecuteScalar();

                        DateTime tempEarliestShipDate;
                        // The scalar is turned into text and parsed back; null fails the null
                        // check and DBNull.ToString() is an empty string that TryParse rejects, so
                        // both leave MinValue.
                        if (tempDate != null && DateTime.TryParse(tempDate.ToString(), out tempEarliestShipDate)) {
                            earliestShipDate = tempEarliestShipDate;
                        }
                    }
                }
            }
            catch (Exception ex) {
                ErrorHandler oErrorHandler = new ErrorHandler(ex);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
            }

            return earliestShipDate;
        }

        /// <summary>
        /// Counts working days between two dates by calling the scalar SQL function
        /// dbo.GetNumWorkingDays with the class-wide m_bUseWorkCalendar flag and the master
        /// schedule. Returns 0 on a NULL result or after a shown error, so 0 cannot be told apart
        /// from a real count of zero.
        /// </summary>
        public int GetNumWorkingDays(DateTime Date, DateTime Date2, int masterScheduleID) {
            int WorkingDays = 0;

            try {
                using(var conn = GetFENMEROConn()) {
                    var cmd = new SqlCommand();
                    cmd.CommandText = "SELECT dbo.GetNumWorkingDays(@Date1, @Date2, @UseWorkCalendar, @MasterScheduleID)";

                    // optionsComm is the same object as cmd; this using only makes sure the
                    // command is disposed.
                    using (var optionsComm = cmd) {
                        optionsComm.Parameters.Add(new SqlParameter() {
                            ParameterName = "@Date1",
                            SqlDbType = SqlDbType.DateTime,
                            Value = Date
                        });

                        optionsComm.Parameters.Add(new SqlParameter() {
                            ParameterName = "@Date2",
                            SqlDbType = SqlDbType.DateTime,
                            Value = Date2
                        });

                        optionsComm.Parameters.Add(new SqlParameter() {
                            ParameterName = "@UseWorkCalendar",
                            SqlDbType = SqlDbType.Bit,
                            Value = m_bUseWorkCalendar
                        });

                        optionsComm.Parameters.Add(new SqlParameter() {
                            ParameterName = "@MasterScheduleID",
                            SqlDbType = SqlDbType.Int,
                            Value = masterScheduleID
                        });

                        optionsComm.Connection = conn;
                        optionsComm.CommandTimeout = m_iCommandTimeout;

                        var tempDate = optionsComm.ExecuteScalar();

                        int tempWorkingDays;
                        // A NULL result becomes an empty string, which Int32.TryParse rejects,
                        // leaving WorkingDays at 0.
                        if (tempDate != null && Int32.TryParse(tempDate.ToString(), out tempWorkingDays)) {
                            WorkingDays = tempWorkingDays;
                        }
                    }
                }
            }
            catch (Exception ex) {
                ErrorHandler oErrorHandler = new ErrorHandler(ex);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
            }

            return WorkingDays;
        }

        /// <summary>
        /// Returns the date that dbo.SafeSubtractDays computes from Date, Days, the work-calendar
        /// flag and the master schedule, using the same command setup as GetNumWorkingDays. Returns
        /// DateTime.MinValue on a NULL result or after a shown error.
        /// </summary>
        public DateTime SafeSubtractDate(DateTime Date, int Days, int masterScheduleID) {
            DateTime date = DateTime.MinValue;

            try {
                using(var conn = GetFENMEROConn()) {
                    var cmd = new SqlCommand();
                    cmd.CommandText = "SELECT dbo.SafeSubtractDays(@Date, @Days, @UseWorkCalendar, @MasterScheduleID)";

                    using (var optionsComm = cmd) {
                        optionsComm.Parameters.Add(new SqlParameter() {
                            ParameterName = "@Date",
                            SqlDbType = SqlDbType.DateTime,
                            Value = Date
                        });

                        optionsComm.Parameters.Add(new SqlParameter() {
                            ParameterName = "@Days",
                            SqlDbType = SqlDbType.Int,
                            Value = Days
                        });

                        optionsComm.Parameters.Add(new SqlParameter() {
                            ParameterName = "@UseWorkCalendar",
                            SqlDbType = SqlDbType.Bit,
                            Value = m_bUseWorkCalendar
                        });

                        optionsComm.Parameters.Add(new SqlParameter() {
                            ParameterName = "@MasterScheduleID",
                            SqlDbType = SqlDbType.Int,
                            Value = masterScheduleID
                        });

                        optionsComm.Connection = conn;
                        optionsComm.CommandTimeout = m_iCommandTimeout;

                        var tempDate = optionsComm.ExecuteScalar();

                        DateTime tempDaysBetween;
                        // Same text round trip as in GetEarliestUnshippedShipmentShipDate: a NULL
                        // result leaves date at MinValue.
                        if (tempDate != null && DateTime.TryParse(tempDate.ToString(), out tempDaysBetween)) {
                            date = tempDaysBetween;
                        }
                    }
                }
            }
            catch (Exception ex) {
                ErrorHandler oErrorHandler = new ErrorHandler(ex);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
            }

            return date;
        }

        /// <summary>
        /// Sets the quote's RetentionBillDate to DateTime.Today (local date at midnight) with an
        /// inline UPDATE.
        /// </summary>
        public void UpdateRetentionBillDate(Guid quoteID) {
            SqlConnection oConn = null;
            SqlCommand oCmd = null;
            string sSql = "";

            try {
                oConn = GetFENMEROConn();

                sSql = sSql + "UPDATE Quotes SET RetentionBillDate = @RetentionBillDate ";
                sSql = sSql + "WHERE QuoteID = @QuoteID ";
                oCmd = new SqlCommand(sSql, oConn);
                oCmd.CommandType = CommandType.Text;
                CreateParams(ref oCmd, "@RetentionBillDate", SqlDbType.SmallDateTime, DateTime.Today);
                CreateParams(ref oCmd, "@QuoteID", SqlDbType.UniqueIdentifier, quoteID);
                SetCommandTimeOut(ref oCmd);
                oCmd.ExecuteNonQuery();
                // Returning inside try still runs the finally, so the connection is closed on
                // success as well.
                return;

            }
            catch (Exception ex) {
                ErrorHandler oErrorHandler = new ErrorHandler(ex);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
            }
            finally {
                if (oConn != null) {
                    oConn.Close();
                    oConn.Dispose();
                    oConn = null;
                }
            }
        }

        /// <summary>
        /// Builds a map from each exclusion date to the distinct master schedule IDs that have it,
        /// for the given range. MinValue for either bound is sent as NULL, leaving that bound to
        /// however the procedure treats NULL. The caller always gets a dictionary, never null, but
        /// after a shown error it may be empty or hold only the rows read so far.
        /// </summary>
        public Dictionary<DateTime, List<int>> GetExclusionDatesForMasterSchedules(DateTime start, DateTime end) {
            Dictionary<DateTime, List<int>> exclusionDates = new Dictionary<DateTime, List<int>>();
            SqlConnection conn = null;
            SqlCommand cmd = null;
            SqlDataReader reader = null;

            try {
                conn = GetFENMEROConn();
                cmd = new SqlCommand("GetExclusionDatesForMasterSchedules", conn);
                cmd.CommandType = CommandType.StoredProcedure;

                if (start != DateTime.MinValue) {
                    CreateParams(ref cmd, "@StartDate", SqlDbType.SmallDateTime, start);
                }
                else {
                    CreateParams(ref cmd, "@StartDate", SqlDbType.SmallDateTime, DBNull.Value);
                }

                if (end != DateTime.MinValue) {
                    CreateParams(ref cmd, "@EndDate", SqlDbType.SmallDateTime, end);
                }
                else {
                    CreateParams(ref cmd, "@EndDate", SqlDbType.SmallDateTime, DBNull.Value);
                }

                SetCommandTimeOut(ref cmd);

                reader = cmd.ExecuteReader();

                // Rows are grouped by date: rows (D1, 3), (D1, 5), (D1, 3), (D2, 3) give D1 → [3,
                // 5] and D2 → [3], the Contains check dropping the repeated 3. Keys compare as
                // full DateTime values, so two values on the same day with different times form
                // separate keys.
                while (reader.Read()) {
                    // These direct casts throw on a NULL column; the exception ends the loop and
                    // leaves the dictionary holding the rows read so far.
                    DateTime exclusionDate = (DateTime)reader["ExclusionDate"];
                    int masterScheduleID = (int)reader["MasterScheduleID"];

                    List<int> idsForDate;
                    if (!exclusionDates.ContainsKey(exclusionDate)) {
                        var ids = new List<int>();
                        exclusionDates.Add(exclusionDate, ids);
                    }

                    idsForDate = exclusionDates[exclusionDate];
                    if (!idsForDate.Contains(masterScheduleID))
                        idsForDate.Add(masterScheduleID);
                }
                // The reader is closed here and again in finally; closing it a second time is
                // allowed.
                reader.Close();
            }
            catch (Exception ex) {
                ErrorHandler oErrorHandler = new ErrorHandler(ex);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
            }
            finally {
                if (reader != null) {
                    reader.Close();
                    reader.Dispose();
                }
                if (conn != null) {
                    conn.Close();
                    conn.Dispose();
                }
            }

            return exclusionDates;
        }

        /// <summary>
        /// Reads the HasSplitAssembly flag for one work order; returns false when no row matches,
        /// the column is NULL or an error was shown.
        /// </summary>
        public bool WorkOrderHasSplitAssembly(int workOrderID) {
            SqlConnection conn = null;
            SqlCommand cmd = null;
            SqlDataReader reader = null;
            var hasSplitAssembly = false;

            try {
                conn = GetFENMEROConn();
                cmd = new SqlCommand("Select HasSplitAssembly From WorkOrders Where WorkOrderID = @ID", conn);
                CreateParams(ref cmd, "@ID", SqlDbType.Int, workOrderID);
                cmd.CommandType = CommandType.Text;
                SetCommandTimeOut(ref cmd);

                reader = cmd.ExecuteReader();

                // The loop keeps the last non-NULL value it reads if more than one row comes back.
                while (reader.Read()) {
                    if (reader["HasSplitAssembly"] != DBNull.Value) {
                        hasSplitAssembly = (bool)reader["HasSplitAssembly"];
                    }
                }
                reader.Close();
            }
            catch (Exception ex) {
                ErrorHandler oErrorHandler = new ErrorHandler(ex);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
            }
            finally {
                if (reader != null) {
                    reader.Close();
                    reader.Dispose();
                }
                if (conn != null) {
                    conn.Close();
                    conn.Dispose();
                }

            }

            return hasSplitAssembly;
        }

        /// <summary>
        /// Returns the work order's shipment numbers and names as two comma-separated strings under
        /// the keys "shipmentNumber" and "shipmentName". Shipments with a non-NULL
        /// InternalShipmentStatus, and work orders without a group or shipment, give NULL columns
        /// that turn into empty entries.
        /// </summary>
        public Dictionary<string, string> GetShipmentNamesAndNumbersForSplitAssemblies(int workOrderID) {

            SqlConnection conn = null;
            SqlCommand cmd = null;
            SqlDataReader reader = null;
            Dictionary<string, string> dict = new Dictionary<string, string>();

            try {
                conn = GetFENMEROConn();
                // The LEFT JOINs keep the work order row even with no group or shipment, so an
                // existing work order yields at least one row; ordering by ShipmentID fixes the
                // order of both lists.
                cmd = new SqlCommand("Select (CASE WHEN S.InternalShipmentStatus IS NULL THEN S.ShipmentID ELSE NULL END) As ShipmentNumber, (CASE WHEN S.InternalShipmentStatus IS NULL THEN S.ShipmentName ELSE NULL END) As ShipmentName From WorkOrders WO LEFT OUTER JOIN dbo.WorkOrdersToWorkOrderGroups WOWOG ON WOWOG.WorkOrderID = WO.WorkOrderID LEFT OUTER JOIN dbo.WorkOrderGroups WOG ON WOG.WorkOrderGroupID = WOWOG.WorkOrderGroupID LEFT OUTER JOIN dbo.Shipments S ON S.ShipmentID = WOG.ShipmentID Where WO.WorkOrderID = @ID Order By S.ShipmentID", conn);
                CreateParams(ref cmd, "@ID", SqlDbType.Int, workOrderID);
                cmd.CommandType = CommandType.Text;
                SetCommandTimeOut(ref cmd);

                reader = cmd.ExecuteReader();
                
                List<string> shipmentNumbers = new List<string>();
                List<string> shipmentNames = new List<string>();
                
                while (reader.Read()) {
                    // Both lists are filled from the same row, so position i in one matches
                    // position i in the other. NULL becomes an empty string, so shipments 101, 150
                    // (with a status) and 204 give the numbers "101, , 204".
                    shipmentNumbers.Add(reader["ShipmentNumber"].ToString());
                    shipmentNames.Add(reader["ShipmentName"].ToString());
                }

                // The keys are added only after every row has been read; if anything earlier
                // throws, the method returns an empty dictionary without either key.
                dict.Add("shipmentNumber", String.Join(", ", shipmentNumbers.ToArray()));
                dict.Add("shipmentName", String.Join(", ", shipmentNames.ToArray()));
                reader.Close();
            }
            catch (Exception ex) {
                ErrorHandler oErrorHandler = new ErrorHandler(ex);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
            }
            finally {
                if (reader != null) {
                    reader.Close();
                    reader.Dispose();
                }
                if (conn != null) {
                    conn.Close();
                    conn.Dispose();
                }

            }

            return dict;
        }

        /// <summary>
        /// Loads metadata for a quote's attachments without the AttachmentData bytes, which
        /// LoadQuoteAttachmentData fills in afterwards. Nothing is caught here, so exceptions reach
        /// the caller.
        /// </summary>
        public List<QuoteAttachmentBase> GetQuoteAttachments(Guid quoteID)
        {
            List<QuoteAttachmentBase> quoteAttachmentsList = new List<QuoteAttachmentBase>();
            StringBuilder query = new StringBuilder();

            query.Append(@"
                SELECT QA.QuoteAttachmentID,QA.QuoteID,QA.LineItemMasterID,QA.AttachmentCreatedDate,QA.AttachmentFileName,QA.AttachmentDescription
                FROM QuoteAttachments QA
                WHERE QA.QuoteID = @QuoteID");
            
            // With no user, or a user whose Manufacturer flag is false, only rows with AccessScope
            // NULL or 0 are returned; manufacturers get every scope.
            if (m_oUser == null || !m_oUser.Manufacturer) query.Append(@" AND (QA.AccessScope IS NULL OR QA.AccessScope = 0)");

            using (SqlConnection conn = GetFENMEROConn())
            using (SqlCommand comm = new SqlCommand(query.ToString(), conn)) {
                // AddWithValue infers UniqueIdentifier from the Guid; no CommandTimeout is set
                // here, so the SqlCommand default of 30 seconds applies.
                comm.Parameters.AddWithValue("@QuoteID", quoteID);
                using (SqlDataReader reader = comm.ExecuteReader()) {
                    while (reader.Read()) {
                        QuoteAttachmentBase attachment = new QuoteAttachmentBase();

                        attachment.QuoteAttachmentID = Convert.ToInt32(reader["QuoteAttachmentID"]);
                        attachment.QuoteID = new Guid(reader["QuoteID"].ToString());
                        // LineItemMasterID keeps its default value when the column is NULL.
                        if(reader["LineItemMasterID"] != DBNull.Value) attachment.LineItemMasterID = new Guid(reader["LineItemMasterID"].ToString());
                        attachment.AttachmentCreatedDate = Convert.ToDateTime(reader["AttachmentCreatedDate"]);
                        // A NULL file name becomes an empty string through ToString, while the
                        // description is only set when it is not NULL.
                        attachment.AttachmentFileName = reader["AttachmentFileName"].ToString();
                        if (reader["AttachmentDescription"] != DBNull.Value) attachment.Description = reader["AttachmentDescription"].ToString();

                        quoteAttachmentsList.Add(attachment);
                    }
                }
            }

            return quoteAttachmentsList;
        }

        /// <summary>
        /// Fills AttachmentData in place on the given attachment objects with one query for all
        /// their IDs, returning nothing. The sequence has to yield the same objects every time it
        /// is enumerated, as a list does, because it is searched again for each row. An empty
        /// sequence returns early, since an empty IN () list would not be valid SQL.
        /// </summary>
        public void LoadQuoteAttachmentData(IEnumerable<QuoteAttachmentBase> attachments)
        {
            if(!attachments.Any())
                return;

            // IDs 4, 9 and 9 give the list "4,9,9"; a repeated ID in an IN list matches the row
            // only once.
            var attachmentIds = string.Join(",", attachments.Select(a => a.QuoteAttachmentID));
            var query = "SELECT QuoteAttachmentID, AttachmentData FROM QuoteAttachments WHERE QuoteAttachmentID IN (" + attachmentIds + ")";

            using (SqlConnection conn = GetFENMEROConn())
            using (SqlCommand comm = new SqlCommand(query, conn)) {
                using (SqlDataReader reader = comm.ExecuteReader()) {
                    while (reader.Read()) {
                        var quoteAttachmentID = Convert.ToInt32(reader["QuoteAttachmentID"]);
                        // Each row is matched by a linear search, so n rows against n attachments
                        // take about n squared comparisons; if two objects share an ID only the
                        // first one gets the data.
                        var attachment = attachments.FirstOrDefault(a => a.QuoteAttachmentID == quoteAttachmentID);
                        if(attachment != null) {
                            // A NULL AttachmentData makes this cast throw, and the exception
                            // propagates to the caller because nothing here catches it.
                            attachment.AttachmentData = (byte[]) reader["AttachmentData"];
                        }
                    }
                }
            }
        }

        
    }
}
