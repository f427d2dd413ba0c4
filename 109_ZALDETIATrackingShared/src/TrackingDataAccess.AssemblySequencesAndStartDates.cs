/*
 * Reads and writes assembly-tracking records through SQL Server stored procedures and ad hoc SQL,
 * mapping result rows into schedule, part, instruction and assembly objects or into DataSets. Most
 * methods follow one pattern: take a connection from GetFENMEROConn, run a command, copy each row
 * through a Fill helper, then close the reader and connection. The Fill helpers check the column
 * list and DBNull before setting each property. On an exception, most methods show an ErrorHandler
 * dialog and return whatever was built so far. Methods that take lists of IDs first insert them
 * into SessionValues under a fresh GUID, then call a stored procedure with that GUID on the same
 * connection, so the insert must come first. The methods that lock the instance are serialized
 * against one another; the start-date, ship-date, reject-flag and batched-history methods take no
 * lock.
 */
using ZALDETIA.Errorhandler;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Windows.Forms;

namespace ZALDETIA.TrackingShared
{
    public partial class TrackingDataAccess
    {
        #region Public Functions

        /// <summary>
        /// Returns one MasterSchedule per run of consecutive rows sharing a MasterScheduleID. Each
        /// schedule holds a single AssemblySequenceSchedule filled from the first row of its run.
        /// Rows that lack the MasterScheduleID column or have it null are skipped. On an exception
        /// the dialog is shown and the schedules gathered before the failure are returned.
        /// </summary>
        public List<MasterSchedule> GetSchedulesForAssemblySequence(int AssemblySequenceID)
        {
            // Holds the instance lock for the whole query, so this call does not overlap the other
            // locking methods of this class on the same object.
            lock (this)
            {
                SqlConnection connection = null;
                SqlCommand command = null;
                SqlDataReader Reader = null;
                List<MasterSchedule> colMasterSchedule = new List<MasterSchedule>();
                try
                {
                    // No Open call follows, so ExecuteReader relies on GetFENMEROConn returning a
                    // connection that is already open.
                    connection = GetFENMEROConn();
                    command = new SqlCommand("GetSchedulesByAssemblyInstanceID", connection);
                    // The argument is sent as @AssemblyInstanceID, so an assembly sequence ID and
                    // an assembly instance ID are the same key for this procedure.
                    CreateParams(ref command, "@AssemblyInstanceID", SqlDbType.Int, AssemblySequenceID);
                    command.CommandType = CommandType.StoredProcedure;
                    SetCommandTimeOut(ref command);
                    Reader = command.ExecuteReader();
                    // Column names are read once so each optional field can be checked before
                    // indexing, because the reader's name indexer throws for an absent column.
                    List<string> lstReaderColumns = GetColumnsFromSqlDataReader(Reader);
                    // i holds the MasterScheduleID of the last schedule created. Starting at 0
                    // means a row whose ID is 0 never creates a schedule.
                    int i = 0;
                    while (Reader.Read())
                    {
                        if (lstReaderColumns.Contains("MasterScheduleID"))
                        {
                            // Only a change of ID starts a new schedule, so duplicates are dropped
                            // only when adjacent. For example, IDs 5, 5, 7, 5 in row order give
                            // schedules 5, 7 and 5.
                            if (Reader["MasterScheduleID"] != System.DBNull.Value && i != Convert.ToInt32(Reader["MasterScheduleID"]))
                            {
                                i = Convert.ToInt32(Reader["MasterScheduleID"]);
                                MasterSchedule oMasterSchedule = new MasterSchedule();
                                // FillMasterSchedule and FillAssemblySequenceSchedule both read
                                // the same current row, so the schedule and its sequence describe
                                // that one row.
                                FillMasterSchedule(oMasterSchedule, Reader);
                                oMasterSchedule.AssemblySequences = new List<AssemblySequenceSchedule>();
                                AssemblySequenceSchedule AssmSeq = new AssemblySequenceSchedule();
                                FillAssemblySequenceSchedule(AssmSeq, Reader);
                                // The scan fields have three outcomes. A present non-zero Status
                                // copies UserName, ScanDate and Status from the row. A Status of 0
                                // leaves whatever FillAssemblySequenceSchedule set. A missing or
                                // null Status resets them to empty, DateTime.MinValue and 0.
                                if (lstReaderColumns.Contains("Status") && Reader["Status"] != System.DBNull.Value)
                                {
                                    if (Convert.ToInt32(Reader["Status"]) != 0)
                                    {
                                        // Convert.ToString turns a DBNull UserName into an empty
                                        // string rather than null.
                                        AssmSeq.UserName = Convert.ToString(Reader["UserName"]);
                                        if (lstReaderColumns.Contains("ScanDate") && Reader["ScanDate"] != System.DBNull.Value)
                                            AssmSeq.ScanTime = Convert.ToDateTime(Reader["ScanDate"]);
                                        if (lstReaderColumns.Contains("Status") && Reader["Status"] != System.DBNull.Value)
                                            AssmSeq.Status = (ZALDETIA.CommonLibrary.Scheduling.AssemblyStatus)Convert.ToInt32(Reader["Status"]);
                                    }
                                }
                                else
                                {
                                    AssmSeq.UserName = string.Empty;
                                    AssmSeq.ScanTime = DateTime.MinValue;
                                    AssmSeq.Status = 0;
                                }
                                // The sequence is attached before the schedule is added, so each
                                // returned schedule holds exactly one sequence.
                                oMasterSchedule.AssemblySequences.Add(AssmSeq);
                                colMasterSchedule.Add(oMasterSchedule);
                            }
                        }
                    }
                }
                catch (Exception exception)
                {
                    // Errors are not rethrown. The modal ErrorHandler dialog is shown and
                    // disposed, then control falls through to return the partial list.
                    ErrorHandler oErrorHandler = new ErrorHandler(exception);
                    oErrorHandler.ShowDialog();
                    oErrorHandler.Dispose();
                }
                finally
                {
                    // Runs after success or failure. The reader is closed before its connection
                    // because an open reader occupies that connection.
                    if (Reader != null)
                    {
                        Reader.Close();
                        Reader.Dispose();
                    }
                    if (connection != null)
                    {
                        connection.Close();
                        connection.Dispose();
                    }
                }
                return colMasterSchedule;
            }
        }

        /// <summary>
        /// Returns one AssemblyInstruction per row of GetAssemblyInstructions, in the order the
        /// procedure yields them. An empty result gives an empty list, and an error gives the
        /// instructions read before it.
        /// </summary>
        public List<AssemblyInstruction> GetAssemblyInstructions(int AssemblyID)
        {
            lock (this)
            {
                SqlConnection connection = null;
                SqlCommand command = null;
                SqlDataReader Reader = null;
                List<AssemblyInstruction> colAssemblyInstruction = new List<AssemblyInstruction>();
                try
                {
                    connection = GetFENMEROConn();
                    command = new SqlCommand("GetAssemblyInstructions", connection);
                    CreateParams(ref command, "@AssemblyID", SqlDbType.Int, AssemblyID);
                    command.CommandType = CommandType.StoredProcedure;
                    SetCommandTimeOut(ref command);
                    Reader = command.ExecuteReader();
                    List<string> lstReaderColumns = GetColumnsFromSqlDataReader(Reader);
                    while (Reader.Read())
                    {
                        AssemblyInstruction oAssmInstruction = new AssemblyInstruction();
                        // FillAssemblyInstruction reads the column names again from the same
                        // reader before copying the current row's fields.
                        FillAssemblyInstruction(oAssmInstruction, Reader);
                        colAssemblyInstruction.Add(oAssmInstruction);
                    }
                }
                catch (Exception exception)
                {
                    ErrorHandler oErrorHandler = new ErrorHandler(exception);
                    oErrorHandler.ShowDialog();
                    oErrorHandler.Dispose();
                }
                finally
                {
                    if (Reader != null)
                    {
                        Reader.Close();
                        Reader.Dispose();
                    }
                    if (connection != null)
                    {
                        connection.Close();
                        connection.Dispose();
                    }
                }
                return colAssemblyInstruction;
            }
        }

        /// <summary>
        /// Copies AssemblyID, Name, InstructionValue and Type from the current row into the
        /// instruction. A property is left untouched when its column is absent or null. Type is
        /// cast from its integer, and a C# enum cast does not throw for an integer outside the
        /// listed members.
        /// </summary>
        private void FillAssemblyInstruction(AssemblyInstruction oAssmInstruction, SqlDataReader oReader)
        {
            List<string> lstReaderColumns = GetColumnsFromSqlDataReader(oReader);
            if (lstReaderColumns.Contains("AssemblyID") && oReader["AssemblyID"] != System.DBNull.Value)
                oAssmInstruction.AssemblyID = Convert.ToInt32(oReader["AssemblyID"]);
            if (lstReaderColumns.Contains("Name") && oReader["Name"] != System.DBNull.Value)
                oAssmInstruction.Name = Convert.ToString(oReader["Name"]);
            if (lstReaderColumns.Contains("InstructionValue") && oReader["InstructionValue"] != System.DBNull.Value)
                oAssmInstruction.Value = Convert.ToString(oReader["InstructionValue"]);
            if (lstReaderColumns.Contains("Type") && oReader["Type"] != System.DBNull.Value)
                oAssmInstruction.Type = (ZALDETIA.CommonLibrary.InstructionTypes)Convert.ToInt32(oReader["Type"]);
        }

        /// <summary>
        /// Returns one PartSequence per row of GetPartSequencesByAssemblyInstanceID, each with its
        /// nested Part filled from the same row. An error returns the sequences read before it.
        /// </summary>
        public List<PartSequence> GetPartSequencesForAssemblySequence(int AssemblySequenceID)
        {
            lock (this)
            {
                SqlConnection connection = null;
                SqlCommand command = null;
                SqlDataReader Reader = null;
                List<PartSequence> colPartSequence = new List<PartSequence>();
                try
                {
                    connection = GetFENMEROConn();
                    command = new SqlCommand("GetPartSequencesByAssemblyInstanceID", connection);
                    CreateParams(ref command, "@AssemblyInstanceID", SqlDbType.Int, AssemblySequenceID);
                    command.CommandType = CommandType.StoredProcedure;
                    SetCommandTimeOut(ref command);
                    Reader = command.ExecuteReader();
                    List<string> lstReaderColumns = GetColumnsFromSqlDataReader(Reader);
                    while (Reader.Read())
                    {
                        PartSequence oPartSequence = new PartSequence();
                        FillPartSequence(oPartSequence, Reader);
                        colPartSequence.Add(oPartSequence);
                    }
                }
                catch (Exception exception)
                {
                    ErrorHandler oErrorHandler = new ErrorHandler(exception);
                    oErrorHandler.ShowDialog();
                    oErrorHandler.Dispose();
                }
                finally
                {
                    if (Reader != null)
                    {
                        Reader.Close();
                        Reader.Dispose();
                    }
                    if (connection != null)
                    {
                        connection.Close();
                        connection.Dispose();
                    }
                }
                return colPartSequence;
            }
        }

        /// <summary>
        /// Fills both the PartSequence and its nested Part from one row. A Part is created only
        /// when none is attached, so an existing Part is reused and overwritten field by field.
        /// </summary>
        private void FillPartSequence(PartSequence oPartSequence, SqlDataReader oReader)
        {
            List<string> lstReaderColumns = GetColumnsFromSqlDataReader(oReader);
            if (oPartSequence.Part == null)
                oPartSequence.Part = new Part();
            FillPart(oPartSequence.Part, oReader);
            // Each field is set only when its column exists and is non-null, so missing data keeps
            // the object's prior or default value.
            if (lstReaderColumns.Contains("PartSequenceID") && oReader["PartSequenceID"] != System.DBNull.Value)
                oPartSequence.PartSequenceID = Convert.ToInt32(oReader["PartSequenceID"]);
            // The AssemblyInstanceID column is stored in the AssemblySequenceID property.
            if (lstReaderColumns.Contains("AssemblyInstanceID") && oReader["AssemblyInstanceID"] != System.DBNull.Value)
                oPartSequence.AssemblySequenceID = Convert.ToInt32(oReader["AssemblyInstanceID"]);
            if (lstReaderColumns.Contains("SequenceNumber") && oReader["SequenceNumber"] != System.DBNull.Value)
                oPartSequence.SequenceNumber = Convert.ToInt32(oReader["SequenceNumber"]);
            if (lstReaderColumns.Contains("Status") && oReader["Status"] != System.DBNull.Value)
                oPartSequence.Status = (ZALDETIA.CommonLibrary.Scheduling.PurchasedPartStatusEnum)Convert.ToInt32(oReader["Status"]);
            // PSeqSpecialOrder is the sequence-level flag, while FillPart reads the part-level
            // flag from PartSpecialOrder, so one row can carry both.
            if (lstReaderColumns.Contains("PSeqSpecialOrder") && oReader["PSeqSpecialOrder"] != System.DBNull.Value)
                oPartSequence.SpecialOrder = Convert.ToBoolean(oReader["PSeqSpecialOrder"]);
            if (lstReaderColumns.Contains("Location") && oReader["Location"] != System.DBNull.Value)
                oPartSequence.Location = Convert.ToString(oReader["Location"]);
            if (lstReaderColumns.Contains("SubLocation") && oReader["SubLocation"] != System.DBNull.Value)
                oPartSequence.SubLocation = Convert.ToString(oReader["SubLocation"]);
            if (lstReaderColumns.Contains("Cart") && oReader["Cart"] != System.DBNull.Value)
                oPartSequence.Cart = Convert.ToString(oReader["Cart"]);
            if (lstReaderColumns.Contains("Bin") && oReader["Bin"] != System.DBNull.Value)
                oPartSequence.Bin = Convert.ToString(oReader["Bin"]);
            if (lstReaderColumns.Contains("AccCode") && oReader["AccCode"] != System.DBNull.Value)
                oPartSequence.AccountingCode = Convert.ToString(oReader["AccCode"]);
            if (lstReaderColumns.Contains("BatchID") && oReader["BatchID"] != System.DBNull.Value)
                oPartSequence.BatchID = Convert.ToInt32(oReader["BatchID"]);
            if (lstReaderColumns.Contains("ActualReceivedDate") && oReader["ActualReceivedDate"] != System.DBNull.Value)
                oPartSequence.ReceivedDate = Convert.ToDateTime(oReader["ActualReceivedDate"]);
            if (lstReaderColumns.Contains("LastReceivedDate") && oReader["LastReceivedDate"] != System.DBNull.Value)
                oPartSequence.LastReceivedDate = Convert.ToDateTime(oReader["LastReceivedDate"]);
            // PurchaseLotIDs is kept as the column's raw text and is not split into separate IDs.
            if (lstReaderColumns.Contains("PurchaseLotIDs") && oReader["PurchaseLotIDs"] != System.DBNull.Value)
                oPartSequence.PurchaseLotIDs = oReader["PurchaseLotIDs"].ToString();
            if (lstReaderColumns.Contains("IsReplacement") && oReader["IsReplacement"] != System.DBNull.Value)
                oPartSequence.IsReplacement = Convert.ToBoolean(oReader["IsReplacement"]);
            if (lstReaderColumns.Contains("Rack") && oReader["Rack"] != System.DBNull.Value)
                oPartSequence.Rack = oReader["Rack"].ToString();
            if (lstReaderColumns.Contains("Slot") && oReader["Slot"] != System.DBNull.Value)
                oPartSequence.Slot = oReader["Slot"].ToString();
        }

        /// <summary>
        /// Copies the part fields from the current row under the same column and null checks.
        /// PartValue is narrowed to a single-precision float.
        /// </summary>
        private void FillPart(Part oPart, SqlDataReader oReader)
        {
            List<string> lstReaderColumns = GetColumnsFromSqlDataReader(oReader);
            if (lstReaderColumns.Contains("PartID") && oReader["PartID"] != System.DBNull.Value)
                oPart.PartID = Convert.ToInt32(oReader["PartID"]);
            if (lstReaderColumns.Contains("ParentAssmID") && oReader["ParentAssmID"] != System.DBNull.Value)
                oPart.ParentAssemblyID = Convert.ToInt32(oReader["ParentAssmID"]);
            if (lstReaderColumns.Contains("Code") && oReader["Code"] != System.DBNull.Value)
                oPart.Code = Convert.ToString(oReader["Code"]);
            if (lstReaderColumns.Contains("PartValue") && oReader["PartValue"] != System.DBNull.Value)
                oPart.PartValue = Convert.ToSingle(oReader["PartValue"]);
            if (lstReaderColumns.Contains("PartSpecialOrder") && oReader["PartSpecialOrder"] != System.DBNull.Value)
                oPart.SpecialOrder = Convert.ToBoolean(oReader["PartSpecialOrder"]);
        }

        /// <summary>
        /// This function will return history for an AssemblySequence.
        /// </summary>
        /// <param name="AssemblySequenceID"></param>
        /// <returns></returns>

        public List<History> GetAssemblySequenceHistory(int AssemblySequenceID)
        {
            // Passes the one ID as a single-element list, and 0 where the schedule variant passes
            // a MasterScheduleID.
            return GetHistoriesFromTable("HistoricalAssemblyInstances", new List<int>() { AssemblySequenceID }, 0);
        }

        /// <summary>
        /// Delegates to GetHistoriesFromTable with the HistoricalAssembliesToMasterSchedules table,
        /// the given IDs and the master schedule ID. This method takes no lock itself.
        /// </summary>
        public List<History> GetAssemblySequenceScheduleHistory(List<int> AssemblySequenceIDs, int MasterScheduleID)
        {
            return GetHistoriesFromTable("HistoricalAssembliesToMasterSchedules", AssemblySequenceIDs, MasterScheduleID);
        }

        /// <summary>
        /// This function will return the AssemblySequence schedules for a work order and assembly.
        /// </summary>
        /// <param name="WorkOrderID"></param>
        /// <param name="AssemblyID"></param>
        /// <returns></returns>

        public List<AssemblySequenceSchedule> GetAssemblySequenceSchedulesForWorkOrderAndAssembly(int WorkOrderID, int AssemblyID)
        {
            lock (this)
            {
                SqlConnection connection = null;
                SqlCommand command = null;
                SqlDataReader Reader = null;
                List<AssemblySequenceSchedule> colAssemblySequenceSchedule = new List<AssemblySequenceSchedule>();
                try
                {
                    connection = GetFENMEROConn();
                    command = new SqlCommand("GetAssemblySequenceSchedulesForWorkOrderAndAssembly", connection);
                    // Both parameters go to the procedure. Rows are mapped only through
                    // FillAssemblySequenceSchedule, without a column list here.
                    CreateParams(ref command, "@WorkOrderID", SqlDbType.Int, WorkOrderID);
                    CreateParams(ref command, "@AssemblyID", SqlDbType.Int, AssemblyID);
                    command.CommandType = CommandType.StoredProcedure;
                    SetCommandTimeOut(ref command);
                    Reader = command.ExecuteReader();
                    // Every row becomes one AssemblySequenceSchedule. Unlike
                    // GetSchedulesForAssemblySequence, no rows are grouped or skipped.
                    while (Reader.Read())
                    {
                        AssemblySequenceSchedule AssmSeq = new AssemblySequenceSchedule();
                        FillAssemblySequenceSchedule(AssmSeq, Reader);
                        colAssemblySequenceSchedule.Add(AssmSeq);
                    }
                }
                catch (Exception exception)
                {
                    ErrorHandler oErrorHandler = new ErrorHandler(exception);
                    oErrorHandler.ShowDialog();
                    oErrorHandler.Dispose();
                }
                finally
                {
                    if (Reader != null)
                    {
                        Reader.Close();
                        Reader.Dispose();
                    }
                    if (connection != null)
                    {
                        connection.Close();
                        connection.Dispose();
                    }
                }
                return colAssemblySequenceSchedule;
            }
        }

        #region GetAssembly

        /// <summary>
        /// Function will return the assembly for an AssemblyID.
        /// </summary>
        /// <param name="AssemblyID"></param>
        /// <returns></returns>
        public Assembly GetAssembly(int AssemblyID)
        {
            lock (this)
            {
                SqlConnection connection = null;
                SqlCommand command = null;
                SqlDataReader Reader = null;
                // The Assembly exists before the query runs, so a missing row or an error returns
                // a default-valued object, never null. Callers can only tell the cases apart by
                // its fields.
                Assembly oAssembly = new Assembly();
                try
                {
                    connection = GetFENMEROConn();
                    command = new SqlCommand("GetAssemblyByAssemblyID", connection);
                    CreateParams(ref command, "@AssemblyID", SqlDbType.Int, AssemblyID);
                    command.CommandType = CommandType.StoredProcedure;
                    SetCommandTimeOut(ref command);
                    Reader = command.ExecuteReader();
                    // Only the first row is read, and any further rows are ignored.
                    if (Reader.Read())
                    {
                        FillAssembly(oAssembly, Reader);
                    }
                }
                catch (Exception exception)
                {
                    ErrorHandler oErrorHandler = new ErrorHandler(exception);
                    oErrorHandler.ShowDialog();
                    oErrorHandler.Dispose();
                }
                finally
                {
                    if (Reader != null)
                    {
                        Reader.Close();
                        Reader.Dispose();
                    }
                    if (connection != null)
                    {
                        connection.Close();
                        connection.Dispose();
                    }
                }
                return oAssembly;
            }
        }
        #endregion GetAssembly

        /// <summary>
        /// Returns true when the first AssemblyInstances row matching both IDs has a true Reject,
        /// and puts its cause in reworkCause; otherwise it returns false. It has no lock and no
        /// catch, so database exceptions reach the caller instead of the error dialog.
        /// </summary>
        public bool GetAssemblyRejectFlagAndReworkCause(int assemblyID, int workOrderID, out string reworkCause)
        {
            //Initialize reworkcause
            reworkCause = "";

            // This is plain SQL text rather than a stored procedure, with both IDs bound as
            // parameters.
            string query = "SELECT Reject, ReworkCause FROM AssemblyInstances WHERE AssemblyID = @AssemblyID AND WorkOrderID = @WorkOrderID";

            using (SqlConnection connection = GetFENMEROConn())
            {
                using (SqlCommand command = new SqlCommand(query, connection))
                {
                    // The class timeout field is applied directly here instead of through
                    // SetCommandTimeOut.
                    command.CommandTimeout = m_iCommandTimeout;
                    command.Parameters.AddWithValue("@AssemblyID", assemblyID);
                    command.Parameters.AddWithValue("@WorkOrderID", workOrderID);

                    using (SqlDataReader Reader = command.ExecuteReader())
                    {
                        // Only the first matching row is considered. A null Reject is
                        // treated as false.
                        if (Reader.Read() && Reader["Reject"] != DBNull.Value && Convert.ToBoolean(Reader["Reject"]))
                        {
                            // A rejected row with a null ReworkCause yields null, which is
                            // distinct from the empty string left when nothing is rejected.
                            reworkCause = (Reader["ReworkCause"] == DBNull.Value) ? null : Reader["ReworkCause"].ToString();
                            // Returning inside the using blocks still disposes the reader, command
                            // and connection.
                            return true;
                        }
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// This function will return AssemblySequence Information by using AssemblySequenceID
        /// </summary>
        /// <param name="AssemblySequenceID"></param>
        /// <returns></returns>
        public AssemblySequence GetAssemblySequenceIDBased(int AssemblySequenceID)
        {
            lock (this)
            {
                SqlConnection connection = null;
                SqlCommand command = null;
                SqlDataReader Reader = null;
                // As in GetAssembly, an empty result or an error returns a default
                // AssemblySequence, never null.
                AssemblySequence oAssemblySequence = new AssemblySequence();
                try
                {
                    connection = GetFENMEROConn();
                    command = new SqlCommand("GetAssemblySequenceIDBased", connection);
                    CreateParams(ref command, "@AssemblyInstanceID", SqlDbType.Int, Convert.ToInt32(AssemblySequenceID));
                    command.CommandType = CommandType.StoredProcedure;
                    SetCommandTimeOut(ref command);
                    Reader = command.ExecuteReader();
                    if (Reader.Read())
                    {
                        FillAssemblySequence(oAssemblySequence, Reader);
                    }
                }
                catch (Exception exception)
                {
                    ErrorHandler oErrorHandler = new ErrorHandler(exception);
                    oErrorHandler.ShowDialog();
                    oErrorHandler.Dispose();
                }
                finally
                {
                    if (Reader != null)
                    {
                        Reader.Close();
                        Reader.Dispose();
                    }
                    if (connection != null)
                    {
                        connection.Close();
                        connection.Dispose();
                    }
                }
                return oAssemblySequence;
            }
        }

        #region BOM
        /// <summary>
        /// This function will return BOM for a line item.
        /// </summary>
        /// <param name="LineItemID"></param>
        /// <returns></returns>

        public string GetBOMForLineItem(System.Guid LineItemID)
        {
            // Stays empty when there is no row, when BOMXmlComp is null, or when an error occurs.
            // It is returned after the lock is released.
            string strXML = string.Empty;
            lock (this)
            {
                SqlConnection connection = null;
                SqlCommand command = null;
                SqlDataReader Reader = null;
                try
                {

                    connection = GetFENMEROConn();
                    command = new SqlCommand("GetBOMForLineItem", connection);
                    command.CommandType = CommandType.StoredProcedure;
                    CreateParams(ref command, "@LineItemID", SqlDbType.UniqueIdentifier, LineItemID);
                    SetCommandTimeOut(ref command);
                    Reader = command.ExecuteReader();
                    if (Reader.Read())
                    {
                        if (Reader["BOMXmlComp"] != DBNull.Value)
                        {
                            // The column value is cast to a byte array, so any other type throws
                            // and is reported by the dialog. The bytes go to Zip.UnZipData, and
                            // its string result is returned as the XML.
                            strXML = ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])Reader["BOMXmlComp"]);
                        }
                    }
                }
                catch (Exception exception)
                {
                    ErrorHandler oErrorHandler = new ErrorHandler(exception);
                    oErrorHandler.ShowDialog();
                    oErrorHandler.Dispose();
                }
                finally
                {
                    if (Reader != null)
                    {
                        Reader.Close();
                        Reader.Dispose();
                    }
                    if (connection != null)
                    {
                        connection.Close();
                        connection.Dispose();
                    }
                }
            }
            return strXML;
        }

        #endregion BOM
        /// <summary>
        /// Returns the GetAssemblyDateRanges results for pairs of assembly instance and schedule
        /// IDs, taken index by index from the two lists. The results are stored in a DataSet table
        /// of that name. alScheduleIDs must hold at least as many items as alSequenceIDs, and any
        /// extra schedule IDs are ignored.
        /// </summary>
        public DataSet GetAssemblyStartDateDetails(List<int> alSequenceIDs, List<int> alScheduleIDs)
        {
            DataSet DS = new DataSet();
            SqlConnection oSqlConnection = null;
            SqlCommand command = null;
            string InsertQuery = "";
            oSqlConnection = GetFENMEROConn();

            // A fresh GUID tags this call's rows in SessionValues. It is the only value passed to
            // the procedure, which ties the procedure call to the rows just written.
            Guid SessionID = Guid.NewGuid();
            // Builds one batch of INSERT statements joined by CRLF. For sequences {10, 11} and
            // schedules {3, 4} it gives two statements inserting (guid, 10, 3) and (guid, 11, 4).
            // The loop runs before the try, so a shorter schedule list throws
            // ArgumentOutOfRangeException to the caller rather than to the dialog.
            for (int i = 0; i < alSequenceIDs.Count; i++)
            {
                InsertQuery += "INSERT INTO SessionValues (SessionID, AssemblyInstanceID, ScheduleID) "
                            + "VALUES('" + SessionID.ToString() + "','" + alSequenceIDs[i].ToString() + "','" + alScheduleIDs[i].ToString() + "') \r\n";
            }

            try
            {
                // The inserts must run before the procedure and on the same connection. An empty
                // ID list leaves the text empty, which SqlCommand refuses to execute, so the
                // dialog appears and the DataSet is returned with no tables.
                command = new SqlCommand(InsertQuery, oSqlConnection);
                command.ExecuteNonQuery();
                command = new SqlCommand("GetAssemblyDateRanges", oSqlConnection);
                command.CommandType = CommandType.StoredProcedure;
                CreateParams(ref command, "@SessionID", SqlDbType.UniqueIdentifier, SessionID);
                // Fill puts the results in a table named after the procedure, and callers look
                // them up in the DataSet by that name.
                SqlDataAdapter COMMAND = new SqlDataAdapter(command);
                COMMAND.Fill(DS, "GetAssemblyDateRanges");
            }
            catch (Exception exception)
            {
                ErrorHandler oErrorHandler = new ErrorHandler(exception);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
            }
            finally
            {
                if (oSqlConnection != null)
                {
                    oSqlConnection.Close();
                    oSqlConnection.Dispose();
                    oSqlConnection = null;
                }
            }
            return DS;
        }

        /// <summary>
        /// Uses the same insert-then-call pattern as GetAssemblyStartDateDetails, but keyed by work
        /// order IDs alone. The results of GetAssemblyDateRangesForMultipleWorkOrders are read into
        /// a table of that name.
        /// </summary>
        public DataSet GetAssemblyStartDateDetailsForMultipleWorkOrders(List<int> alWorkOrderIDs)
        {
            SqlCommand command = null;
            DataSet resultSet = new DataSet();
            SqlConnection oSqlConnection = null;
            string insertQuery = "";
            oSqlConnection = GetFENMEROConn();
            Guid SessionID = Guid.NewGuid();

            foreach (int workOrderID in alWorkOrderIDs)
            {
                // Work order IDs are written unquoted here. For IDs {7, 8} the batch holds two
                // INSERTs, pairing the session GUID with 7 and with 8.
                insertQuery += "INSERT INTO SessionValues (SessionID, WorkOrderID) "
                            + "VALUES('" + SessionID.ToString() + "'," + workOrderID.ToString() + ") \r\n";
            }

            try
            {
                command = new SqlCommand(insertQuery, oSqlConnection);
                command.ExecuteNonQuery();
                command = new SqlCommand("GetAssemblyDateRangesForMultipleWorkOrders", oSqlConnection);
                command.CommandType = CommandType.StoredProcedure;
                CreateParams(ref command, "@SessionID", SqlDbType.UniqueIdentifier, SessionID);
                SqlDataAdapter adapter = new SqlDataAdapter(command);
                SqlCommandBuilder commandBuilder = new SqlCommandBuilder(adapter);
                adapter.Fill(resultSet, "GetAssemblyDateRangesForMultipleWorkOrders");
            }
            catch (Exception exception)
            {
                ErrorHandler oErrorHandler = new ErrorHandler(exception);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
            }
            finally
            {
                if (oSqlConnection != null)
                {
                    oSqlConnection.Close();
                    oSqlConnection.Dispose();
                    oSqlConnection = null;
                }
            }
            return resultSet;
        }

        /// <summary>
        /// returns datasets of assembly datse ranges acroses work order.
        /// table name : WorkOrderAssemblyStartDateDetails
        /// columns    : AssemblyID,AssemblyName, WorkOrderID, AssemblyInstanceID, ScheduleID, EarliestStartDate, LatestStartDate, WorkOrderNumber, Tag
        /// </summary>
        /// <param name="WorkOrderID"></param>
        /// <returns></returns>
        public DataSet GetWorkOrderAssemblyStartDateDetails(int WorkOrderID)
        {
            DataSet DS = new DataSet();
            SqlConnection oSqlConnection = null;
            oSqlConnection = GetFENMEROConn();

            try
            {
                SqlCommand command = null;
                // Only the work order ID is sent, and no SessionValues rows are written for this
                // query.
                command = new SqlCommand("WorkOrderAssemblyDateRanges", oSqlConnection);
                command.CommandType = CommandType.StoredProcedure;
                CreateParams(ref command, "@WorkOrderID", SqlDbType.Int, Convert.ToInt32(WorkOrderID));
                SqlDataAdapter Adapter = new SqlDataAdapter(command);
                SqlCommandBuilder Builder = new SqlCommandBuilder(Adapter);
                Adapter.Fill(DS, "WorkOrderAssemblyStartDateDetails");
            }
            catch (Exception exception)
            {
                ErrorHandler oErrorHandler = new ErrorHandler(exception);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
            }
            finally
            {
                if (oSqlConnection != null)
                {
                    oSqlConnection.Close();
                    oSqlConnection.Dispose();
                    oSqlConnection = null;
                }
            }
            return DS;
        }

        /// <summary>
        /// Writes the work order IDs into SessionValues on the caller's connection, calls
        /// GetEarliestAndLatestStartDatesByWorkOrders, and copies non-null Earliest and Latest
        /// values into the ref dates. The connection is never opened or closed here, so the caller
        /// owns it and must pass it already open.
        /// </summary>
        public void GetEarliestAndLatestStartDatesByWorkOrders(List<int> workOrderIDs, ref DateTime earliestStartDate, ref DateTime latestStartDate, SqlConnection Connection)
        {
            SqlCommand command = null;
            SqlDataReader Reader = null;
            string InsertQuery = "";
            Guid SessionID = Guid.NewGuid();

            foreach (int workOrderID in workOrderIDs)
            {
                InsertQuery += "INSERT INTO SessionValues (SessionID, WorkOrderID) "
                            + "VALUES('" + SessionID.ToString() + "','" + workOrderID.ToString() + "') \r\n";
            }

            try
            {
                command = new SqlCommand(InsertQuery, Connection);
                command.ExecuteNonQuery();
                // The procedure runs on the same connection as the inserts, and it receives only
                // the session GUID.
                command = new SqlCommand("GetEarliestAndLatestStartDatesByWorkOrders", Connection);
                command.CommandType = CommandType.StoredProcedure;
                CreateParams(ref command, "@SessionID", SqlDbType.UniqueIdentifier, SessionID);
                Reader = command.ExecuteReader();

                // Each row overwrites the dates, so with several rows the last non-null value of
                // each column wins. With no rows, or only nulls, the caller's incoming values are
                // kept.
                while (Reader.Read())
                {
                    if (Reader["Earliest"] != DBNull.Value)
                        earliestStartDate = Convert.ToDateTime(Reader["Earliest"]);
                    if (Reader["Latest"] != DBNull.Value)
                        latestStartDate = Convert.ToDateTime(Reader["Latest"]);
                }
                // The returns in try and catch still run the finally block.
                return;
            }
            catch (Exception exception)
            {
                ErrorHandler oErrorHandler = new ErrorHandler(exception);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
                return;
            }
            finally
            {
                // Only the reader is closed, which frees the caller's connection for its next
                // command. The connection itself is left to the caller.
                if (Reader != null)
                {
                    Reader.Close();
                    Reader.Dispose();
                }
            }
        }

        /// <summary>
        /// Sets the plan ship date for the given work orders. It stages their IDs in SessionValues,
        /// then calls UpdateWorkOrdersLineItemsPlanShipDate with the session GUID and newShipDate.
        /// No result is read.
        /// </summary>
        public void UpdateWorkOrdersLineItemsPlanShipDate(List<int> workOrderIDs, DateTime newShipDate)
        {
            SqlConnection connection = null;
            SqlCommand command = null;
            string InsertQuery = "";
            connection = GetFENMEROConn();
            Guid SessionID = Guid.NewGuid();

            foreach (int workOrderID in workOrderIDs)
            {
                InsertQuery += "INSERT INTO SessionValues (SessionID, WorkOrderID) "
                            + "VALUES('" + SessionID.ToString() + "','" + workOrderID.ToString() + "') \r\n";
            }

            try
            {
                command = new SqlCommand(InsertQuery, connection);
                // The staging inserts must complete before the update procedure runs, because that
                // procedure receives only the session GUID and the date.
                command.ExecuteNonQuery();
                command = new SqlCommand("UpdateWorkOrdersLineItemsPlanShipDate", connection);
                command.CommandType = CommandType.StoredProcedure;
                CreateParams(ref command, "@SessionID", SqlDbType.UniqueIdentifier, SessionID);
                // @ShipDate is typed as DateTime, so the value reaches the procedure as a SQL
                // datetime.
                CreateParams(ref command, "@ShipDate", SqlDbType.DateTime, newShipDate);
                command.ExecuteNonQuery();
                return;
            }
            catch (Exception exception)
            {
                ErrorHandler oErrorHandler = new ErrorHandler(exception);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
                return;
            }
            finally
            {
                if (connection != null)
                {
                    connection.Close();
                    connection.Dispose();
                }
            }
        }
        
        #endregion

        #region History  
        /// <summary>
        /// Records one history entry for a work order through AddWOHistory, tagged with the current
        /// user and machine IDs.
        /// </summary>
        public void AddWorkOrdersHistory(int WorkOrderID, string Title, string Message)
        {
            lock (this)
            {
                SqlConnection oConnection = null;
                SqlCommand oCommand = null;
                try
                {
                    // Without a current user, both IDs are sent as Guid.Empty rather than null.
                    System.Guid oUserID = System.Guid.Empty;
                    System.Guid oMachineID = System.Guid.Empty;
                    if (m_oUser != null)
                    {
                        oUserID = m_oUser.UserID;
                        oMachineID = m_oUser.MachineID;
                    }

                    oConnection = GetFENMEROConn();
                    oCommand = new SqlCommand("AddWOHistory", oConnection);
                    CreateParams(ref oCommand, "@WorkOrderID", SqlDbType.Int, WorkOrderID);
                    CreateParams(ref oCommand, "@Title", SqlDbType.VarChar, Title);
                    CreateParams(ref oCommand, "@Message", SqlDbType.VarChar, Message);
                    CreateParams(ref oCommand, "@UserID", SqlDbType.UniqueIdentifier, oUserID);
                    CreateParams(ref oCommand, "@MachineID", SqlDbType.UniqueIdentifier, oMachineID);
                    oCommand.CommandType = CommandType.StoredProcedure;
                    SetCommandTimeOut(ref oCommand);
                    oCommand.ExecuteNonQuery();
                }
                catch (Exception exception)
                {
                    ErrorHandler oErrorHandler = new ErrorHandler(exception);
                    oErrorHandler.ShowDialog();
                    oErrorHandler.Dispose();
                }
                finally
                {
                    if (oConnection != null)
                    {
                        oConnection.Close();
                        oConnection.Dispose();
                    }
                }
            }
        }

        /// <summary>
        /// Inserts the same title and message into HistoricalWorkOrders for every work order ID. It
        /// runs one multi-row INSERT per group produced by Batch(166), all on one connection.
        /// </summary>
        public void AddWorkOrderHistories(IEnumerable<int> workOrderIDs, string title, string message)
        {
            try
            {
                using (SqlConnection connection = this.GetFENMEROConn())
                {
                    foreach (IEnumerable<int> idBatch in workOrderIDs.Batch(166))
                    {
                        // The IDs are joined into the VALUES list. For a batch {5, 9} the text
                        // becomes VALUES
                        // (5,GETDATE(),@Title,@Message,@UserID,@MachineID),(9,GETDATE(),@Title,@Message,@UserID,@MachineID).
                        // Only the IDs go into the text; title, message, user and machine are
                        // bound as parameters shared by all rows.
                        using (SqlCommand command = new SqlCommand(
                            $@"
                            INSERT INTO HistoricalWorkOrders (WorkOrderID, DateEntered, Title, Message, UserID, MachineID)
                            VALUES ({String.Join(",GETDATE(),@Title,@Message,@UserID,@MachineID),(", idBatch)},GETDATE(),@Title,@Message,@UserID,@MachineID)"
                        , connection))
                        {
                            command.Parameters.AddWithValue("Title", title);
                            command.Parameters.AddWithValue("Message", message);
                            // A null m_oUser sends Guid.Empty for both the user and machine IDs,
                            // matching AddWorkOrdersHistory.
                            command.Parameters.AddWithValue("UserID", this.m_oUser?.UserID ?? Guid.Empty);
                            command.Parameters.AddWithValue("MachineID", this.m_oUser?.MachineID ?? Guid.Empty);
                            command.CommandTimeout = m_iCommandTimeout;
                            // Each batch runs as its own statement, so a failure part-way leaves
                            // earlier batches inserted while the dialog reports the error.
                            command.ExecuteNonQuery();
                        }
                    }
                }
            }
            catch(Exception ex)
            {
                ErrorHandler oErrorHandler = new ErrorHandler(ex);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
            }
        }

        #endregion
    }
}
