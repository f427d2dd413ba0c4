/*
 * Reads production-tracking data from SQL Server and maps result rows onto the shared library's
 * scheduling, bill-of-materials, history and back-order objects. The connection string and command
 * timeout are set once by the constructor and used by every read. Each read opens its own
 * connection, runs one query or stored procedure, and copies a column into the target object only
 * when the reader has that column and its value is not DBNull. Columns that are missing or null
 * leave the object's defaults in place. Where a method catches exceptions, it shows the error in
 * an ErrorHandler dialog and returns whatever it had collected so far.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;
using ZALDETIA.User;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.Common;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using ZALDETIA.Errorhandler;
using System.Web;

namespace ZALDETIA.TrackingShared
{
    public partial class TrackingDataAccess
    {
        #region DataMembers

        /// <summary>
        /// Timeout in seconds for commands run by this class. The constructor replaces it only with
        /// a positive value, so passing 0 or a negative timeout keeps 540.
        /// </summary>
        private int m_iCommandTimeout = 540;

        /// <summary>
        /// The screen resolution passed to the constructor, stored as given.
        /// </summary>
        private int m_iResolutionHeight;
        private int m_iResolutionWidth;

        /// <summary>
        /// Connection string for every connection this class opens, both through GetFENMEROConn and
        /// directly in GetPartDescriptionFromItemMaster. It is empty until the constructor assigns
        /// it.
        /// </summary>
        private string m_sFENMEROConnection = "";

        private User.clsUser m_oUser;
        private bool m_DealerSystem;
        /// <summary>
        /// These three options are set only by the longer constructor. With the shorter one they
        /// keep their defaults of false, false and 0.
        /// </summary>
        private bool m_bUseWorkCalendar;
        private bool m_bStartDateAutoOverRide;
        private int m_iShipDateBufferDays;

        #endregion DataMembers

        #region Ctor

        /// <summary>
        /// Chains to the shorter constructor first, so the connection string, user, dealer flag and
        /// timeout are assigned before the three scheduling options.
        /// </summary>
        public TrackingDataAccess(string fenmeroConnectionString, int resolutionHeight, int resolutionWidth, int CommandTimeout
            , User.clsUser User, bool DealerSystem, bool UseWorkCalendar, bool StartDateAutoOverRide, int ShipDateBufferDays)
            : this(fenmeroConnectionString, resolutionHeight, resolutionWidth, CommandTimeout, User, DealerSystem)
        {
            m_bUseWorkCalendar = UseWorkCalendar;
            m_bStartDateAutoOverRide = StartDateAutoOverRide;
            m_iShipDateBufferDays = ShipDateBufferDays;
        }

        public TrackingDataAccess(string fenmeroConnectionString, int resolutionHeight, int resolutionWidth, int CommandTimeout,
            User.clsUser User, bool DealerSystem)
        {
            m_sFENMEROConnection = fenmeroConnectionString;
            m_iResolutionHeight = resolutionHeight;
            m_iResolutionWidth = resolutionWidth;
            m_oUser = User;
            m_DealerSystem = DealerSystem;
            // A non-positive argument is ignored rather than stored. For example, 0 keeps 540,
            // while 120 makes every command here wait 120 seconds.
            if (CommandTimeout > 0)
            {
                m_iCommandTimeout = CommandTimeout;
            }
        }

        #endregion Ctor

        #region BusinessMethods

        /// <summary>
        /// Returns a connection that is already open, and the caller owns it. Callers close it
        /// through using blocks, a finally clause or an explicit Close. Any exception from Open
        /// goes to the caller.
        /// </summary>
        internal SqlConnection GetFENMEROConn()
        {
            SqlConnection oSQLConn = new SqlConnection();
            oSQLConn.ConnectionString = m_sFENMEROConnection;
            oSQLConn.Open();

            return oSQLConn;
        }

        /// <summary>
        /// Collects the result's column names in ordinal order so callers can check with Contains
        /// before indexing the reader by name. Indexing a name that the result lacks would throw.
        /// List.Contains compares names exactly, so a column is read only if its name matches these
        /// checks with the same case.
        /// </summary>
        private List<string> GetColumnsFromSqlDataReader(SqlDataReader oReader)
        {
            List<string> lstColumns = new List<string>();

            for (int i = 0; i < oReader.FieldCount; i++)
            {
                lstColumns.Add(oReader.GetName(i));
            }

            return lstColumns;
        }

        /// <summary>
        /// Adds a typed parameter, then sets its value by looking the parameter up again under the
        /// same name. The parameter therefore ends up on the caller's command object.
        /// </summary>
        private void CreateParams(ref SqlCommand Command, string PropertyName, SqlDbType Type, object Value)
        {
            Command.Parameters.Add(PropertyName, Type);
            Command.Parameters[PropertyName].Value = Value;
        }

        /// <summary>
        /// Sets the CommandTimeout for the SqlCommand object.
        /// </summary>
        /// <param name="oSqlCommand">The SqlCommand whose CommandTimeout will be set.</param>
        protected void SetCommandTimeOut(ref SqlCommand oSqlCommand)
        {
            // Setting CommandTimeout throws for a negative value. Any error here is shown in the
            // dialog, and the command keeps its earlier timeout instead of the calling query
            // failing.
            try
            {
                oSqlCommand.CommandTimeout = m_iCommandTimeout;
            }
            catch (Exception excep)
            {
                ErrorHandler oErrorHandler = new ErrorHandler(excep);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
            }
        }

        #endregion BusinessMethods

        #region Get Methods

        /// <summary>
        /// Retrieves all of the AssemblySchedules
        /// </summary>
        public List<MasterSchedule> GetAvailableSchedulesForWorkOrder(int WorkOrderID)
        {
            // Keyed by MasterScheduleID so that every row belonging to the same schedule is
            // gathered under one MasterSchedule object.
            Dictionary<int, MasterSchedule> dictMSSequence = new Dictionary<int, MasterSchedule>();

            try
            {
                // Returns one row for each assembly instance of the work order on each master
                // schedule. AssemblyHistory keeps only the newest scan (highest ScanHistoryID) per
                // instance and schedule; for example, of scans 10 and 12 for instance 5 on
                // schedule 3, only 12 is kept. WOHistory keeps the newest work-order-level scan
                // per work order and NewStatus, matched to rows whose status equals that
                // NewStatus. ISNULL prefers the assembly scan's date, user and table over the
                // work-order scan's. Rush and Rework default to 0, but Reject stays nullable.
                string strSQL = @"
                    SELECT MS.MasterScheduleID
                        ,ISNULL(AssemblyHistory.ScanDate, WOHistory.ScanDate) AS ScanDate
                        ,ISNULL(AssemblyHistory.UserName, WOHistory.UserName) AS UserName
                        ,ISNULL(AssemblyHistory.TableName, WOHistory.TableName) AS TableName
                        ,Assm.AssemblyID
                        ,Assm.Name AS AssemblyName
                        ,Assm.Description
                        ,AInstances.AssemblyInstanceID
                        ,AInstances.InstanceNumber
                        ,ISNULL(AInstances.Rush, 0) AS Rush
                        ,ISNULL(AInstances.Rework, 0) AS Rework
                        ,AInstances.Reject
                        ,AInstances.ReworkCause
                        ,ATMS.Status
                        ,ATMS.StartDate
                        ,AInstances.Location
                        ,MS.Name AS ScheduleName
                        ,AInstances.WorkOrderID
                        ,AInstances.SubLocation
                    FROM MasterSchedules MS INNER JOIN AssembliesToMasterSchedules ATMS ON ATMS.MasterScheduleID = MS.MasterScheduleID
                    INNER JOIN AssemblyInstances AInstances ON AInstances.AssemblyInstanceID = ATMS.AssemblyInstanceID
                    INNER JOIN dbo.Assemblies Assm ON Assm.AssemblyID = AInstances.AssemblyID
                    LEFT OUTER JOIN (
                        SELECT TableName
                            ,ScanDate
                            ,UserName
                            ,AssemblyInstanceID
                            ,MasterScheduleID
                        FROM (
                            SELECT HScan.TableName
                                ,HScan.ScanDate
                                ,Usr.UserName
                                ,HScan.AssemblyInstanceID
                                ,HScan.MasterScheduleID
                                ,ROW_NUMBER() OVER (
                                    PARTITION BY HScan.AssemblyInstanceID
                                    ,HScan.MasterScheduleID ORDER BY HScan.ScanHistoryID DESC
                                    ) AS ROW_NUM
                            FROM dbo.HistoricalScans HScan INNER JOIN dbo.Users Usr ON Usr.UserID = HScan.UserID
                            INNER JOIN AssembliesToMasterSchedules ATMS ON ATMS.AssemblyInstanceID = HScan.AssemblyInstanceID
                                                                                         AND ATMS.MasterScheduleID = HScan.MasterScheduleID
                            INNER JOIN AssemblyInstances AI ON AI.AssemblyInstanceID = ATMS.AssemblyInstanceID
                            WHERE AI.WorkOrderID = @WorkOrderID
                            ) AS History
                        WHERE History.ROW_NUM = 1
                        ) AS AssemblyHistory ON AssemblyHistory.AssemblyInstanceID = AInstances.AssemblyInstanceID
                                                AND AssemblyHistory.MasterScheduleID = MS.MasterScheduleID
                    LEFT OUTER JOIN (
                        SELECT TableName
                            ,ScanDate
                            ,UserName
                            ,WorkOrderID
                            ,NewStatus
                        FROM (
                            SELECT HScan.TableName
                                ,HScan.ScanDate
                                ,Usr.UserName
                                ,HScan.WorkOrderID
                                ,HScan.NewStatus
                                ,ROW_NUMBER() OVER (
                                    PARTITION BY HScan.WorkOrderID
                                    ,HScan.NewStatus ORDER BY HScan.ScanHistoryID DESC
                                    ) AS ROW_NUM
                            FROM dbo.HistoricalScans HScan INNER JOIN dbo.Users Usr ON Usr.UserID = HScan.UserID
                            INNER JOIN AssemblyInstances AInstance ON AInstance.WorkOrderID = HScan.WorkOrderID
                            INNER JOIN AssembliesToMasterSchedules ATMS ON ATMS.STATUS = NewStatus
                                                                                         AND ATMS.AssemblyInstanceID = AInstance.AssemblyInstanceID
                            WHERE AInstance.WorkOrderID = @WorkOrderID
                            ) AS History
                        WHERE History.ROW_NUM = 1
                        ) AS WOHistory ON WOHistory.WorkOrderID = AInstances.WorkOrderID
                                          AND WOHistory.NewStatus = ATMS.STATUS
                    WHERE AInstances.WorkOrderID = @WorkOrderID
                    ORDER BY MS.Name";

                // Read once per result, because every row shares the same columns.
                List<string> colList;

                using (SqlConnection oSQLConn = GetFENMEROConn())
                {

                    using (SqlCommand cmd = new SqlCommand(strSQL, oSQLConn))
                    {
                        cmd.Parameters.AddWithValue("@WorkOrderID", WorkOrderID);
                        cmd.CommandTimeout = m_iCommandTimeout;

                        using (SqlDataReader oSQLReader = cmd.ExecuteReader())
                        {
                            colList = GetColumnsFromSqlDataReader(oSQLReader);

                            AssemblySequenceSchedule oAssemblySequenceschedule = null;
                            int MasterScheduleID = 0;

                            while (oSQLReader.Read())
                            {
                                if (colList.Contains("MasterScheduleID"))
                                {
                                    // Rows whose MasterScheduleID is null are skipped entirely and
                                    // add nothing to the result.
                                    if (oSQLReader["MasterScheduleID"] != DBNull.Value)
                                    {
                                        MasterScheduleID = Convert.ToInt32(oSQLReader["MasterScheduleID"]);

                                        // The first row seen for a schedule creates its
                                        // MasterSchedule and fills it from that row, including
                                        // SequenceNumber taken from InstanceNumber. The query
                                        // orders only by schedule name, so which instance's row
                                        // comes first within a schedule is not fixed.
                                        if (!dictMSSequence.ContainsKey(MasterScheduleID))
                                        {
                                            dictMSSequence.Add(MasterScheduleID, new MasterSchedule());

                                            FillMasterSchedule(dictMSSequence[MasterScheduleID], oSQLReader);

                                            // Set up the assembly subsequence list.
                                            dictMSSequence[MasterScheduleID].AssemblySequences = new List<AssemblySequenceSchedule>();
                                        }

                                        // Add to subsequence.
                                        oAssemblySequenceschedule = new AssemblySequenceSchedule();

                                        FillAssemblySequenceSchedule(oAssemblySequenceschedule, oSQLReader);

                                        dictMSSequence[MasterScheduleID].AssemblySequences.Add(oAssemblySequenceschedule);
                                    }
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception theException)
            {
                // After the dialog closes, execution falls through to the return. Schedules read
                // before the error stay in the result.
                ErrorHandler oErrorHandler = new ErrorHandler(theException);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
            }

            // Copied into a new list. It is empty if there were no rows or if the failure happened
            // before the first row was read.
            return new List<MasterSchedule>(dictMSSequence.Values);
        }

        /// <summary>
        /// Creates any missing nested objects first, so the assignments below can write through
        /// AssemblySequence.Assembly and Schedule without null checks. The column list is rebuilt
        /// on every call, which means once per row.
        /// </summary>
        private void FillAssemblySequenceSchedule(AssemblySequenceSchedule oAssmSeqSchedule, SqlDataReader oReader)
        {
            if (oAssmSeqSchedule.AssemblySequence == null)
            {
                oAssmSeqSchedule.AssemblySequence = new AssemblySequence();
            }
            if (oAssmSeqSchedule.AssemblySequence.Assembly == null)
            {
                oAssmSeqSchedule.AssemblySequence.Assembly = new Assembly();
            }
            if (oAssmSeqSchedule.Schedule == null)
            {
                oAssmSeqSchedule.Schedule = new MasterSchedule();
            }

            List<string> colList = GetColumnsFromSqlDataReader(oReader);

            if (colList.Contains("AssemblyID"))
            {
                if (oReader["AssemblyID"] != DBNull.Value)
                {
                    oAssmSeqSchedule.AssemblySequence.Assembly.AssemblyID = Convert.ToInt32(oReader["AssemblyID"]);
                    // WorkOrderID is read without its own checks. It must be present and non-null
                    // whenever AssemblyID is, which the schedule query satisfies by selecting and
                    // filtering on it.
                    oAssmSeqSchedule.AssemblySequence.WorkOrderID = Convert.ToInt32(oReader["WorkOrderID"]);
                }
            }

            if (colList.Contains("AssemblyName"))
            {
                if (oReader["AssemblyName"] != DBNull.Value)
                {
                    oAssmSeqSchedule.AssemblySequence.Assembly.AssemblyName = Convert.ToString(oReader["AssemblyName"]);
                }
            }

            if (colList.Contains("Description"))
            {
                if (oReader["Description"] != DBNull.Value)
                {
                    oAssmSeqSchedule.AssemblySequence.Assembly.Description = Convert.ToString(oReader["Description"]);
                }
            }

            if (colList.Contains("Location"))
            {
                if (oReader["Location"] != DBNull.Value)
                {
                    oAssmSeqSchedule.AssemblySequence.Location = Convert.ToString(oReader["Location"]);
                }
            }

            if (colList.Contains("SubLocation"))
            {
                if (oReader["SubLocation"] != DBNull.Value)
                {
                    oAssmSeqSchedule.AssemblySequence.SubLocation = Convert.ToString(oReader["SubLocation"]);
                }
            }

            if (colList.Contains("AssemblyInstanceID"))
            {
                if (oReader["AssemblyInstanceID"] != DBNull.Value)
                {
                    // The assembly instance's ID and instance number become the sequence's
                    // AssemblySequenceID and SequenceNumber.
                    oAssmSeqSchedule.AssemblySequence.AssemblySequenceID = Convert.ToInt32(oReader["AssemblyInstanceID"]);
                }
            }

            if (colList.Contains("InstanceNumber"))
            {
                if (oReader["InstanceNumber"] != DBNull.Value)
                {
                    oAssmSeqSchedule.AssemblySequence.SequenceNumber = Convert.ToInt32(oReader["InstanceNumber"]);
                }
            }

            if (colList.Contains("Status"))
            {
                if (oReader["Status"] != DBNull.Value)
                {
                    // The stored integer is cast straight to AssemblyStatus. A value with no
                    // matching enum member still passes the cast unchanged.
                    oAssmSeqSchedule.Status = (CommonLibrary.Scheduling.AssemblyStatus)Convert.ToInt32(oReader["Status"]);
                }
            }

            if (colList.Contains("MasterScheduleID"))
            {
                if (oReader["MasterScheduleID"] != DBNull.Value)
                {
                    oAssmSeqSchedule.Schedule.MasterScheduleID = Convert.ToInt32(oReader["MasterScheduleID"]);
                }
            }

            if (colList.Contains("ScheduleName"))
            {
                if (oReader["ScheduleName"] != DBNull.Value)
                {
                    oAssmSeqSchedule.Schedule.MasterScheduleName = Convert.ToString(oReader["ScheduleName"]);
                }
            }

            if (colList.Contains("ScanDate"))
            {
                if (oReader["ScanDate"] != DBNull.Value)
                {
                    oAssmSeqSchedule.ScanTime = Convert.ToDateTime(oReader["ScanDate"]);
                }
            }

            // Holds the table of the newest scan, whichever history source the query's ISNULL
            // picked. It is used only to choose UserName below.
            string tableName = string.Empty;

            if (colList.Contains("TableName"))
            {
                if (oReader["TableName"] != DBNull.Value)
                {
                    tableName = Convert.ToString(oReader["TableName"]);
                }
            }

            if (colList.Contains("StartDate"))
            {
                if (oReader["StartDate"] != DBNull.Value)
                {
                    oAssmSeqSchedule.AssemblySequence.StartDate = Convert.ToDateTime(oReader["StartDate"]);
                }
            }

            if (colList.Contains("Rush"))
            {
                if (oReader["Rush"] != DBNull.Value)
                {
                    oAssmSeqSchedule.AssemblySequence.Rush = Convert.ToBoolean(oReader["Rush"]);
                }
            }

            if (colList.Contains("Rework"))
            {
                if (oReader["Rework"] != DBNull.Value)
                {
                    oAssmSeqSchedule.AssemblySequence.Rework = Convert.ToBoolean(oReader["Rework"]);
                }
            }

            if (colList.Contains("Reject"))
            {
                if (oReader["Reject"] != DBNull.Value)
                {
                    oAssmSeqSchedule.AssemblySequence.Reject = Convert.ToBoolean(oReader["Reject"]);
                }
            }

            if (colList.Contains("ReworkCause"))
            {
                if (oReader["ReworkCause"] != DBNull.Value)
                {
                    oAssmSeqSchedule.AssemblySequence.ReworkCause = Convert.ToString(oReader["ReworkCause"]);
                }
            }

            // There are three outcomes. If the newest scan was recorded against "WorkOrders",
            // UserName is the fixed text "WO Scan Complete". Otherwise it is the scanning user's
            // name, or an empty string when there is none. For example, a row with no scans at all
            // has a null TableName, leaves tableName empty, and gets an empty UserName. The
            // comparison is exact and case-sensitive.
            if (tableName != "WorkOrders")
            {
                if (colList.Contains("UserName") && oReader["UserName"] != DBNull.Value)
                {
                    oAssmSeqSchedule.UserName = Convert.ToString(oReader["UserName"]);
                }
                else
                {
                    oAssmSeqSchedule.UserName = string.Empty;
                }
            }
            else
            {
                oAssmSeqSchedule.UserName = "WO Scan Complete";
            }
        }

        /// <summary>
        /// Fills only the schedule's ID, its name and a SequenceNumber taken from InstanceNumber.
        /// The caller supplies the row that first introduced the schedule.
        /// </summary>
        private void FillMasterSchedule(MasterSchedule oMasterSchedule, SqlDataReader oReader)
        {
            List<string> colList = GetColumnsFromSqlDataReader(oReader);

            if (colList.Contains("MasterScheduleID"))
            {
                if (oReader["MasterScheduleID"] != DBNull.Value)
                {
                    oMasterSchedule.MasterScheduleID = Convert.ToInt32(oReader["MasterScheduleID"]);
                }
            }

            if (colList.Contains("ScheduleName"))
            {
                if (oReader["ScheduleName"] != DBNull.Value)
                {
                    oMasterSchedule.MasterScheduleName = Convert.ToString(oReader["ScheduleName"]);
                }
            }

            if (colList.Contains("InstanceNumber"))
            {
                if (oReader["InstanceNumber"] != DBNull.Value)
                {
                    oMasterSchedule.SequenceNumber = Convert.ToInt32(oReader["InstanceNumber"]);
                }
            }
        }

        /// <summary>
        /// Reads the compressed BOM XML for a work order or line item and unzips it. It then parses
        /// the XML into wrapper objects and walks every assembly to gather the IDs of parts that
        /// have no description. It returns an empty list when no BOM is stored.
        /// </summary>
        public List<MultilevelBomWrapper> GetMultiLevelBomForViewer(Guid LineItemID, int workOrderID)
        {
            List<MultilevelBomWrapper> oMultiList = new List<MultilevelBomWrapper>();
            string strXmlBOM = null;

            SqlConnection oSQLConn = null;
            SqlCommand oSQLComm;
            SqlDataReader oSQLReader;
            StringBuilder SqlBuilder = new StringBuilder();

            oSQLConn = GetFENMEROConn();

            // A positive work order ID selects that work order's own BOM and falls back to its
            // line item's BOM when the work order's is null. Zero or a negative ID uses LineItemID
            // instead.
            if (workOrderID > 0)
            {
                SqlBuilder.AppendLine("SELECT ISNULL(WO.BOMXMLComp, LI.BOMXMLComp) AS BomXmlComp ");
                SqlBuilder.AppendLine("FROM LineItems LI ");
                SqlBuilder.AppendLine("INNER JOIN WorkOrders WO ON WO.LineItemID = LI.LineItemID ");
                SqlBuilder.AppendLine("WHERE WO.WorkOrderID = " + workOrderID.ToString());
            }
            else
            {
                // The Guid's default string form, hyphenated digits, is placed inside quotes and
                // compared against LineItemID.
                SqlBuilder.AppendLine("SELECT BomXmlComp FROM dbo.LineItems WHERE LineItemID = '" + LineItemID.ToString() + "'");
            }


            oSQLComm = new SqlCommand(SqlBuilder.ToString(), oSQLConn);
            SetCommandTimeOut(ref oSQLComm);

            oSQLReader = oSQLComm.ExecuteReader();

            // Only the first row is read. With no row or a null value, strXmlBOM stays null.
            if (oSQLReader.Read())
            {
                // The alias in the work-order query is spelled BomXmlComp. The reader's name
                // lookup falls back to a case-insensitive match, so both spellings find the
                // column.
                if (oSQLReader["BomXMLComp"] != System.DBNull.Value)
                {
                    // The column holds compressed bytes. UnZipData's result is cast to the XML
                    // string.
                    strXmlBOM = (string)CommonLibrary.Zip.UnZipData((byte[])oSQLReader["BOMXMLComp"]);
                }
            }

            // Reader and connection are closed before parsing, so the database connection is not
            // held during the BOM walk.
            if (oSQLReader != null)
                oSQLReader.Close();
            if (oSQLConn != null)
                oSQLConn.Close();


            // Without stored XML, the method returns the empty list created at the start.
            if (strXmlBOM != null)
            {
                string strMissingComp = string.Empty;

                oMultiList = MultilevelBom.GetMultilevelBillOfMaterialsForLine(strXmlBOM, out strMissingComp);

                // Gathers the IDs of parts with an empty Description from every wrapper. A part ID
                // that occurs in several assemblies is added once per occurrence.
                List<string> PartCodeList = new List<string>();

                // Each wrapper has two collections to walk. CommonAssemblies holds single
                // MultilevelBom trees, and WindowAssemblies holds lists of such trees; every tree
                // in both is walked.
                for (int ii = 0; ii < oMultiList.Count; ii++)
                {
                    MultilevelBomWrapper tempWrapper = oMultiList[ii];
                    for (int jj = 0; jj < tempWrapper.CommonAssemblies.Count; jj++)
                    {
                        MultilevelBom oTempMultBom = tempWrapper.CommonAssemblies[jj];
                        GetPartDescp(oTempMultBom, ref PartCodeList);

                    }
                    for (int kk = 0; kk < tempWrapper.WindowAssemblies.Count; kk++)
                    {
                        MultilevelBomList oTempMultList = tempWrapper.WindowAssemblies[kk];

                        for (int jj = 0; jj < oTempMultList.Count; jj++)
                        {
                            MultilevelBom oTempMultBom = oTempMultList[jj];
                            GetPartDescp(oTempMultBom, ref PartCodeList);
                        }
                    }
                }
            }
            return oMultiList;
        }

        /// <summary>
        /// Depth-first walk: this node's own parts are checked first, then each child tree
        /// recursively through the indexer. Only descriptions equal to string.Empty count, so a
        /// part whose Description is null is not added. IDs are appended without removing
        /// duplicates.
        /// </summary>
        public void GetPartDescp(CommonLibrary.MultilevelBom oMultilevelBom, ref List<string> oPartCodes)
        {
            foreach (MultilevelBomPart tempPart in oMultilevelBom.Parts)
            {
                if (tempPart.Description == string.Empty)
                {
                    oPartCodes.Add(tempPart.ID);
                }
            }

            for (int jj = 0; jj < oMultilevelBom.Count; jj++)
            {
                CommonLibrary.MultilevelBom oTempMultBom = oMultilevelBom[jj];

                GetPartDescp(oTempMultBom, ref oPartCodes);
            }
        }

        /// <summary>
        /// Counterpart to GetPartDescp. It fills empty part descriptions from a table with Code and
        /// Description columns, such as the one GetPartDescriptionFromItemMaster returns. It walks
        /// the tree in the same order as GetPartDescp and changes the part objects in place.
        /// </summary>
        public void ChangePartDescp(ref CommonLibrary.MultilevelBom oMultilevelBom, DataTable oDataTable)
        {
            foreach (MultilevelBomPart tempPart in oMultilevelBom.Parts)
            {
                if (tempPart.Description == string.Empty)
                {
                    DataRow[] foundRows;
                    // The part ID goes through SQLHelper.MakeSQLStatementSafeQuotesAllowed before
                    // it is placed inside the quoted DataTable filter expression.
                    foundRows = oDataTable.Select("Code='" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(tempPart.ID) + "'");
                    if (foundRows.Length > 0)
                    {
                        // When several rows share the code, only the first match supplies the
                        // description. A part with no match keeps its empty description.
                        tempPart.Description = System.Convert.ToString(foundRows[0]["Description"]);
                    }
                }
            }

            for (int jj = 0; jj < oMultilevelBom.Count; jj++)
            {
                CommonLibrary.MultilevelBom oTempMultBom = oMultilevelBom[jj];

                // The recursion descends through every nesting level, so parts in deeply nested
                // child trees are updated as well.
                ChangePartDescp(ref oTempMultBom, oDataTable);
            }
        }

        /// <summary>
        /// gets the description from the item master for the list of codes given
        /// </summary>
        /// <remarks>
        /// This is a concern point.  It is probably bad
        /// performace wise to call it for different lineids to complete the descriptions
        /// that might be missing because it makes a hit on the database each time.  I don't
        /// know how else to fix it though.  The quickfit control might have to do some extra
        /// optimization for this
        /// </remarks>
        public DataTable GetPartDescriptionFromItemMaster(IEnumerable<string> PartCodeList)
        {
            // Builds one OR clause per code after WHERE 1=0, so an empty code list still gives
            // valid SQL that returns no rows. For codes "A" and "B" the text becomes WHERE 1=0 OR
            // IM.Code=@Code0 OR IM.Code=@Code1.
            string strSql = "";

            SqlConnection oSQLConn = null;
            SqlCommand oSQLComm = new SqlCommand();
            int iParamIndex = 0;

            DataTable oDataTable = new DataTable();

            foreach (string strTempID in PartCodeList)
            {
                // Post-increment makes the first parameter @Code0, and each later code gets the
                // next number.
                string strParamName = "@Code" + iParamIndex++;
                strSql = strSql + @" OR IM.Code=" + strParamName + @" ";
                // A null code is sent as DBNull. Under SQL Server's default ANSI_NULLS setting, an
                // equality test with NULL is never true, so that code matches no row.
                oSQLComm.Parameters.AddWithValue(strParamName, (object)strTempID ?? DBNull.Value);
            }

            strSql = @"SELECT IM.Description,IM.Code FROM ItemMasters IM WHERE 1=0 " + strSql;

            try
            {
                // Opens its own connection here instead of calling GetFENMEROConn. The finally
                // block below closes it.
                oSQLConn = new SqlConnection(m_sFENMEROConnection);
                oSQLConn.Open();

                oSQLComm.CommandText = strSql;
                oSQLComm.Connection = oSQLConn;

                SqlDataAdapter adapter = new SqlDataAdapter(oSQLComm);
                // Fill leaves an already open connection open, so the finally block is what closes
                // it. The resulting columns are Description and Code.
                adapter.Fill(oDataTable);

            }
            catch (Exception theException)
            {
                ErrorHandler oErrorHandler = new ErrorHandler(theException);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
            }
            finally
            {
                if (oSQLConn != null)
                    oSQLConn.Close();
            }

            if (oDataTable != null)
                return oDataTable;
            else
                return new DataTable();
        }

        /// <summary>
        /// Wraps the single work order ID in a list. The master schedule argument of 0 plays no
        /// part in the work-order query.
        /// </summary>
        public List<History> GetWorkOrderHistory(int WorkOrderID)
        {
            return GetHistoriesFromTable("HistoricalWorkOrders", new List<int>() { WorkOrderID }, 0);
        }

        /// <summary>
        /// Each ID in assemblySequenceIDs is matched against the history table's
        /// AssemblyInstanceID, limited to the one given master schedule.
        /// </summary>
        public List<History> GetAssemblyToMasterScheduleHistory(IEnumerable<int> assemblySequenceIDs, int masterScheduleID)
        {
            return GetHistoriesFromTable("HistoricalAssembliesToMasterSchedules", assemblySequenceIDs, masterScheduleID);
        }

        /// <summary>
        /// Builds a history query whose selected ID columns and WHERE clause depend on TableName.
        /// Only three table names are accepted, and both switches must list the same names. Any
        /// other name returns null rather than an empty list. Locking on the instance serializes
        /// concurrent calls made through the same object.
        /// </summary>
        private List<History> GetHistoriesFromTable(string TableName, IEnumerable<int> workOrderAssemblyInstanceIds, int masterScheduleId)
        {
            lock (this)
            {
                SqlConnection oSQLConn = null;
                SqlCommand oSQLComm = null;
                SqlDataReader oSQLReader = null;
                List<History> ListOfHistory = new List<History>();

                StringBuilder strSQL = new StringBuilder();
                List<SqlParameter> parameters = new List<SqlParameter>();

                try
                {
                    // Each appended fragment supplies its own separating space, comma or
                    // parenthesis. Changing one fragment's spacing can join tokens together in the
                    // final SQL.
                    strSQL.Append("SELECT H.DateEntered, H.Title, H.Message, H.MachineID, U.UserID, U.UserName");

                    switch (TableName)
                    {
                        case "HistoricalAssemblyInstances":
                            strSQL.Append(",H.AssemblyInstanceID AS WorkOrderAssemblyInstanceId ");
                            break;
                        case "HistoricalWorkOrders":
                            strSQL.Append(",H.WorkOrderID AS WorkOrderAssemblyInstanceId ");
                            break;
                        case "HistoricalAssembliesToMasterSchedules":
                            strSQL.Append(",H.AssemblyInstanceID AS WorkOrderAssemblyInstanceId, H.MasterScheduleID AS MasterScheduleId ");
                            break;
                        default:
                            // An unknown table name returns null before any connection is opened,
                            // and the lock is released on return.
                            return null;
                    }

                    // The table name goes into the SQL text directly. Execution reaches this point
                    // only after TableName has matched one of the three cases above.
                    strSQL.Append("FROM dbo." + TableName + " H ");
                    strSQL.Append("LEFT JOIN dbo.Users U ON U.UserID = H.UserID ");
                    strSQL.Append("WHERE ");

                    switch (TableName)
                    {
                        case "HistoricalAssemblyInstances":
                            // IDs are joined into a comma list, so {4, 7} becomes IN (4,7). An
                            // empty sequence gives IN (), which SQL Server rejects. That error is
                            // caught below, so the caller gets an empty list.
                            strSQL.Append(string.Format("H.AssemblyInstanceID IN ({0})", string.Join<int>(",", workOrderAssemblyInstanceIds)));
                            break;
                        case "HistoricalWorkOrders":
                            strSQL.Append(string.Format("H.WorkOrderID IN ({0})", string.Join<int>(",", workOrderAssemblyInstanceIds)));
                            break;
                        case "HistoricalAssembliesToMasterSchedules":
                            strSQL.Append(string.Format("H.AssemblyInstanceID IN ({0})", string.Join<int>(",", workOrderAssemblyInstanceIds)));
                            strSQL.Append("AND H.MasterScheduleID = @MasterScheduleId ");

                            parameters.Add(new SqlParameter("MasterScheduleId", masterScheduleId));
                            break;
                        default:
                            return null;
                    }

                    // Results come back oldest first by DateEntered.
                    strSQL.Append("ORDER BY H.DateEntered");

                    // The using block disposes the connection at its end, even though the variable
                    // was declared outside it.
                    using (oSQLConn = GetFENMEROConn())
                    {
                        oSQLComm = new SqlCommand(strSQL.ToString(), oSQLConn);
                        oSQLComm.CommandType = CommandType.Text;
                        oSQLComm.Parameters.AddRange(parameters.ToArray());
                        SetCommandTimeOut(ref oSQLComm);

                        using (oSQLReader = oSQLComm.ExecuteReader())
                        {
                            while (oSQLReader.Read())
                            {
                                History oHistory = new History();

                                FillHistory(oHistory, oSQLReader);

                                ListOfHistory.Add(oHistory);
                            }
                        }
                    }
                }
                catch (Exception theException)
                {
                    ErrorHandler oErrorHandler = new ErrorHandler(theException);
                    oErrorHandler.ShowDialog();
                    oErrorHandler.Dispose();
                }


                // On an error this holds the rows read before the failure, or none.
                return ListOfHistory;
            }
        }

        /// <summary>
        /// The history query's WorkOrderAssemblyInstanceId alias is stored in ID1, and the
        /// MasterScheduleId alias in ID2.
        /// </summary>
        private void FillHistory(History oHistory, SqlDataReader oReader)
        {
            List<string> colList = GetColumnsFromSqlDataReader(oReader);

            if (colList.Contains("DateEntered"))
            {
                if (oReader["DateEntered"] != DBNull.Value)
                {
                    oHistory.DateEntered = Convert.ToDateTime(oReader["DateEntered"]);
                }
            }

            if (colList.Contains("Title"))
            {
                if (oReader["Title"] != DBNull.Value)
                {
                    oHistory.Title = Convert.ToString(oReader["Title"]);
                }
            }

            if (colList.Contains("Message"))
            {
                if (oReader["Message"] != DBNull.Value)
                {
                    oHistory.Message = Convert.ToString(oReader["Message"]);
                }
            }

            if (colList.Contains("MachineID"))
            {
                if (oReader["MachineID"] != DBNull.Value)
                {
                    // Unboxed directly to Guid, so this column must hold uniqueidentifier values.
                    oHistory.MachineID = (Guid)oReader["MachineID"];
                }
            }

            if (colList.Contains("UserID"))
            {
                // The LEFT JOIN on Users leaves UserID and UserName null for a history row with no
                // matching user, and both then keep their defaults.
                if (oReader["UserID"] != DBNull.Value)
                {
                    oHistory.UserID = (Guid)oReader["UserID"];
                }
            }

            if (colList.Contains("UserName"))
            {
                if (oReader["UserName"] != DBNull.Value)
                {
                    oHistory.UserName = Convert.ToString(oReader["UserName"]);
                }
            }

            if (colList.Contains("WorkOrderAssemblyInstanceId"))
            {
                if (oReader["WorkOrderAssemblyInstanceId"] != DBNull.Value)
                {
                    oHistory.ID1 = Convert.ToInt32(oReader["WorkOrderAssemblyInstanceId"]);
                }
            }

            // Only the master-schedule history query selects this column. For the other tables,
            // ID2 keeps its default.
            if (colList.Contains("MasterScheduleId"))
            {
                if (oReader["MasterScheduleId"] != DBNull.Value)
                {
                    oHistory.ID2 = Convert.ToInt32(oReader["MasterScheduleId"]);
                }
            }
        }

        /// <summary>
        /// Retrieve Work Order Backorder History
        /// </summary>
        /// <returns>A list of BackOrders</returns>
        public List<BackOrder> GetBackOrderHistory(int WorkOrderID)
        {
            // Calls the GetBackOrderHistory stored procedure with the work order ID and maps each
            // row to a BackOrder with a nested BackOrderReason. Every column read is guarded, so
            // the procedure can return any subset of these columns.
            List<BackOrder> backOrderHistories = new List<BackOrder>();

            SqlConnection oSQLConn = null;
            SqlCommand oSQLComm = null;
            SqlDataReader oSQLReader = null;
            try
            {
                oSQLConn = GetFENMEROConn();
                oSQLComm = new SqlCommand("GetBackOrderHistory", oSQLConn);
                CreateParams(ref oSQLComm, "@WorkOrderID", SqlDbType.Int, WorkOrderID);
                oSQLComm.CommandType = CommandType.StoredProcedure;

                SetCommandTimeOut(ref oSQLComm);

                oSQLReader = oSQLComm.ExecuteReader();

                List<string> colList = GetColumnsFromSqlDataReader(oSQLReader);

                while (oSQLReader.Read())
                {
                    BackOrder backOrderHistory = new BackOrder();
                    if (colList.Contains("BackOrderID"))
                    {
                        if (oSQLReader["BackOrderID"] != DBNull.Value)
                        {
                            backOrderHistory.BackOrderID = Convert.ToInt32(oSQLReader["BackOrderID"]);
                        }
                    }
                    if (colList.Contains("WorkOrderID"))
                    {
                        if (oSQLReader["WorkOrderID"] != DBNull.Value)
                        {
                            backOrderHistory.WorkOrderID = Convert.ToInt32(oSQLReader["WorkOrderID"]);
                        }
                    }

                    // A new reason object is created for every row and assigned even when both
                    // reason columns are missing. BackOrderReason is therefore never null on the
                    // returned items.
                    BackOrderReason backOrderReason = new BackOrderReason();
                    if (colList.Contains("BackOrderReasonID"))
                    {
                        if (oSQLReader["BackOrderReasonID"] != DBNull.Value)
                        {
                            backOrderReason.BackOrderReasonID = Convert.ToInt32(oSQLReader["BackOrderReasonID"]);
                        }
                    }
                    if (colList.Contains("Reason"))
                    {
                        if (oSQLReader["Reason"] != DBNull.Value)
                        {
                            // ToString is used here, which after the DBNull check gives the same
                            // text as Convert.ToString.
                            backOrderReason.Reason = oSQLReader["Reason"].ToString();
                        }
                    }
                    backOrderHistory.BackOrderReason = backOrderReason;

                    if (colList.Contains("BackOrderComment"))
                    {
                        if (oSQLReader["BackOrderComment"] != DBNull.Value)
                        {
                            backOrderHistory.BackOrderComment = oSQLReader["BackOrderComment"].ToString();
                        }
                    }
                    if (colList.Contains("BackOrderDate"))
                    {
                        if (oSQLReader["BackOrderDate"] != DBNull.Value)
                        {
                            backOrderHistory.BackOrderDate = Convert.ToDateTime(oSQLReader["BackOrderDate"]);
                        }
                    }
                    if (colList.Contains("UserName"))
                    {
                        if (oSQLReader["UserName"] != DBNull.Value)
                        {
                            backOrderHistory.UserName = oSQLReader["UserName"].ToString();
                        }
                    }
                    if (colList.Contains("PreviousExternalShipment"))
                    {
                        if (oSQLReader["PreviousExternalShipment"] != DBNull.Value)
                        {
                            backOrderHistory.PreviousExternalShipment = oSQLReader["PreviousExternalShipment"].ToString();
                        }
                    }
                    if (colList.Contains("PreviousInternalShipment"))
                    {
                        if (oSQLReader["PreviousInternalShipment"] != DBNull.Value)
                        {
                            backOrderHistory.PreviousInternalShipment = oSQLReader["PreviousInternalShipment"].ToString();
                        }
                    }
                    backOrderHistories.Add(backOrderHistory);
                }
            }
            catch (Exception theException)
            {
                ErrorHandler oErrorHandler = new ErrorHandler(theException);
                oErrorHandler.ShowDialog();
                oErrorHandler.Dispose();
            }
            finally
            {
                // Runs whether or not an error occurred. The reader is closed before its
                // connection, because a connection with an open reader cannot run other commands.
                if (oSQLReader != null)
                {
                    oSQLReader.Close();
                    oSQLReader.Dispose();
                }

                if (oSQLConn != null)
                {
                    oSQLConn.Close();
                    oSQLConn.Dispose();
                }
            }

            // Empty when the procedure returns no rows or when the failure happened before the
            // first row was read.
            return backOrderHistories;
        }



        #endregion GetMethods
    }
}
