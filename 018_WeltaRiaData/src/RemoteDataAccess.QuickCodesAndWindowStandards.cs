/*
 * Resolves quick codes, lists window and window-set standards, and looks up dimension-based prices
 * for the RemoteDataAccess data layer. m_eCurrentSchemaVersion decides between two forms of each
 * query. Newer schemas call stored procedures, from WebConfiguratorSP or NonSP on. Older schemas
 * run inline SQL or the "sp_"-prefixed procedure names. Public overloads open a connection from
 * GetSQLConnection, pass it to private overloads that do the reading, and dispose it on return.
 * Several methods hold m_sLocker around their queries, while the DataAccessStatic delegates and
 * the pricing helpers take no lock. The pricing best-fit runs three lookups through one generic
 * query method and keeps the price whose row overshoots the requested size least.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.CommonLibrary;
using WeltaRia;
using ZALDETIA.User;

namespace WeltaRia.Data
{
    public partial class RemoteDataAccess : IInternalDataAccess
    {
        /// <summary>
        /// Tries four sources in a fixed order and stops at the first that yields a row:
        /// WindowsetStandards (WindowsetXML), WindowsetStandards2 (WindowSetNoXML), the QuickCode
        /// table (Normal) and FullyConfiguredQuickCodes (FullyConfigured). The result then gets the
        /// current brand and is set to null if its window set is filtered out. Callers therefore
        /// see null both for an unknown code and for a filtered one.
        /// </summary>
        public QuickCode GetQuickCode(string QuickCode)
        {
            // The whole lookup, including the filter check, runs under m_sLocker, so concurrent
            // callers on this instance are serialized.
            lock (m_sLocker)
            {
                //the first order is to find a quickcode item in the quickcode table (eg. ewstacker) second search is for a quickcode based on the name of a window standard 

                QuickCode qc = null;

                // All four queries share this one connection; the brand and filter steps after the
                // using block run once it has been disposed.
                using (SqlConnection conn = GetSQLConnection())
                {
                    ///this is the stations quickcode
                    SqlCommand cmd;
                    // From schema WebConfiguratorSP each lookup goes through a stored procedure. Older schemas
                    // run the equivalent inline query against the table directly.
                    if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                    {
                        // On the procedure path the parameter takes QuickCode exactly as given,
                        // while the inline path below substitutes an empty string for null.
                        cmd = new SqlCommand("GetQuickCode", conn);
                        cmd.CommandType = CommandType.StoredProcedure;
                        SqlParameter pQuickCode = new SqlParameter("@QuickCode", SqlDbType.VarChar);
                        pQuickCode.Value = QuickCode;
                        cmd.Parameters.Add(pQuickCode);
                    }
                    else
                    {
                        // The inline query for older schemas selects only the three columns the
                        // reader below uses.
                        cmd = new SqlCommand("select standardid, quickcode, WSID from WindowsetStandards where quickcode = @QuickCode", conn);
                        cmd.CommandType = CommandType.Text;
                        cmd.Parameters.Add("@QuickCode", SqlDbType.VarChar).Value = QuickCode ?? string.Empty;
                    }
                    using (SqlDataReader sdrReader = cmd.ExecuteReader())
                    {
                        // If several rows match, each Read replaces qc, so the last row returned
                        // wins.
                        while (sdrReader.Read())
                        {
                            qc = new QuickCode();
                            qc.Code = Convert.ToString(sdrReader["QuickCode"]);
                            // Only StandardID is null-checked; Convert.ToString turns a DBNull
                            // code into an empty string, and WSID is converted without a guard.
                            if (sdrReader["StandardID"] != System.DBNull.Value) qc.ID = (Guid)sdrReader["StandardID"];
                            // Rows from this source are typed WindowsetXML and are set not to stop
                            // at layout.
                            qc.QuickCodeType = QuickCodeTypes.WindowsetXML;
                            qc.StopAtLayout = false;
                            qc.WSID = Convert.ToInt32(sdrReader["WSID"]);
                        }
                        // The reader is closed before the next query runs because a connection
                        // without multiple active result sets allows only one open reader at a
                        // time.
                        sdrReader.Close();
                    }
                    //ifnot found there a window standard, it might be a miscellaneous item
                    if (qc == null)
                    {
                        ///this is the stations quickcode
                        if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                        {
                            // This second source runs only when the first found nothing, and its
                            // rows also carry Height, Width and NumberWide.
                            cmd = new SqlCommand("GetQuickCode1", conn);
                            cmd.CommandType = CommandType.StoredProcedure;
                            SqlParameter pQuickCode = new SqlParameter("@QuickCode", SqlDbType.VarChar);
                            pQuickCode.Value = QuickCode;
                            cmd.Parameters.Add(pQuickCode);
                        }
                        else
                        {
                            cmd = new SqlCommand("select standardid, quickcode, WSID, Height, Width, numberwide from WindowsetStandards2 where quickcode = @QuickCode", conn);
                            cmd.CommandType = CommandType.Text;
                            cmd.Parameters.Add("@QuickCode", SqlDbType.VarChar).Value = QuickCode ?? string.Empty;
                        }
                        using (SqlDataReader sdrReader1 = cmd.ExecuteReader())
                        {
                            while (sdrReader1.Read())
                            {
                                qc = new QuickCode();
                                qc.Code = Convert.ToString(sdrReader1["QuickCode"]);
                                if (sdrReader1["StandardID"] != System.DBNull.Value) qc.ID = (Guid)sdrReader1["StandardID"];
                                // Unlike the first source, these rows are typed WindowSetNoXML and
                                // carry dimensions converted to float.
                                qc.QuickCodeType = QuickCodeTypes.WindowSetNoXML;
                                qc.StopAtLayout = false;
                                qc.WSID = Convert.ToInt32(sdrReader1["WSID"]);
                                qc.Height = Convert.ToSingle(sdrReader1["Height"]);
                                qc.Width = Convert.ToSingle(sdrReader1["Width"]);
                                qc.NumberWide = Convert.ToInt32(sdrReader1["NumberWide"]);
                            }
                            sdrReader1.Close();
                        }
                    }

                    //if still not found there a window standard, it might be an unconfigured quickcode
                    if (qc == null)
                    {
                        ///this is the stations quickcode
                        if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                        {
                            // Third source: the QuickCode table, matched on its code column.
                            cmd = new SqlCommand("GetQuickCode2", conn);
                            cmd.CommandType = CommandType.StoredProcedure;
                            SqlParameter pQuickCode = new SqlParameter("@QuickCode", SqlDbType.VarChar);
                            pQuickCode.Value = QuickCode;
                            cmd.Parameters.Add(pQuickCode);
                        }
                        else
                        {
                            cmd = new SqlCommand("select id, code, stopatlayout, Windowsetid, numberwide from QuickCode where code = @QuickCode", conn);
                            cmd.CommandType = CommandType.Text;
                            cmd.Parameters.Add("@QuickCode", SqlDbType.VarChar).Value = QuickCode ?? string.Empty;
                        }
                        using (SqlDataReader sdrReader2 = cmd.ExecuteReader())
                        {
                            while (sdrReader2.Read())
                            {
                                // Column names differ in this source: ID, Code and WindowSetID
                                // take the place of StandardID, QuickCode and WSID.
                                qc = new QuickCode();
                                qc.Code = Convert.ToString(sdrReader2["Code"]);
                                if (sdrReader2["ID"] != System.DBNull.Value) qc.ID = (Guid)sdrReader2["ID"];
                                qc.QuickCodeType = QuickCodeTypes.Normal;
                                // StopAtLayout comes from the row here; the other three sources
                                // set it to false.
                                qc.StopAtLayout = Convert.ToBoolean(sdrReader2["StopAtLayout"]);
                                qc.WSID = Convert.ToInt32(sdrReader2["WindowSetID"]);
                                qc.NumberWide = Convert.ToInt32(sdrReader2["NumberWide"]);
                            }
                            // always close the reader
                            sdrReader2.Close();
                        }
                    }

                    //if still not found, it might be a fully configured quickcode
                    if (qc == null)
                    {
                        ///this is the fully configured quickcode
                        if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                        {
                            // Last source: FullyConfiguredQuickCodes, which supplies only an ID.
                            cmd = new SqlCommand("GetQuickCode3", conn);
                            cmd.CommandType = CommandType.StoredProcedure;
                            SqlParameter pQuickCode = new SqlParameter("@QuickCode", SqlDbType.VarChar);
                            pQuickCode.Value = QuickCode;
                            cmd.Parameters.Add(pQuickCode);
                        }
                        else
                        {
                            cmd = new SqlCommand("select id from FullyConfiguredQuickCodes where QuickCode = @QuickCode", conn);
                            cmd.CommandType = CommandType.Text;
                            cmd.Parameters.Add("@QuickCode", SqlDbType.VarChar).Value = QuickCode ?? string.Empty;
                        }
                        using (SqlDataReader sdrReader3 = cmd.ExecuteReader())
                        {
                            while (sdrReader3.Read())
                            {
                                qc = new QuickCode();
                                // The stored code is not read back, so Code is the caller's string
                                // as passed in, and WSID and NumberWide keep their defaults.
                                qc.Code = QuickCode;
                                if (sdrReader3["ID"] != System.DBNull.Value) qc.ID = (Guid)sdrReader3["ID"];
                                qc.QuickCodeType = QuickCodeTypes.FullyConfigured;
                                qc.StopAtLayout = false;
                            }
                            // always close the reader
                            sdrReader3.Close();
                        }
                    }
                }
                //if we found a quickcode, then set the brand id 
                if (qc != null)
                {
                    // BrandID is taken from the instance's current brand field, not from any
                    // query, so the same code returns a different BrandID after that field
                    // changes.
                    qc.BrandID = m_iCurrentBrandID;
                }

                //check if it is filtered (big filtering process). If filtered, then return null
                if (qc != null && qc.QuickCodeType != QuickCodeTypes.FullyConfigured && GetFilteredWindowSetIDs().Contains(qc.WSID))
                {
                    // The filter compares the window set ID, and fully configured codes skip it
                    // because their WSID is never read from the database. Example: a Normal code
                    // with WSID 12, when 12 is among GetFilteredWindowSetIDs(), returns null just
                    // as an unknown code would.
                    qc = null;
                }

                return qc;
            }
        }

        /// <summary>
        /// Returns every non-configured item in a DataSet table named "NonConfiguredItems". From
        /// NonSP the procedure name drops the "sp_" prefix.
        /// </summary>
        public DataSet GetAllNonConfiguredItems()
        {
            lock (m_sLocker)
            {
                string cmd;
                DataSet oDS;

                using (SqlConnection conn = GetSQLConnection())
                {
                    if (m_eCurrentSchemaVersion >= DBSchemaVersions.NonSP)
                    {
                        cmd = "GetAllNonConfiguredItems";
                    }
                    else
                    {
                        cmd = "sp_GetAllNonConfiguredItems";
                    }

                    // SqlDataAdapter.Fill opens the connection if it is closed and restores its
                    // prior state afterwards, so this works whether GetSQLConnection returns an
                    // open or a closed connection.
                    SqlDataAdapter SqlDataAdapter2 = new SqlDataAdapter(new SqlCommand(cmd, conn) { CommandType = CommandType.StoredProcedure });
                    oDS = new DataSet();
                    SqlDataAdapter2.Fill(oDS, "NonConfiguredItems");
                }
                // The DataSet is disconnected, so its rows stay readable after the connection
                // above is disposed.
                return oDS;
            }
        }

        /// <summary>
        /// Collects the QuestionID of each question tied to window iWID that defines a standard, as
        /// boxed Guid values in an ArrayList; a window with none yields an empty list.
        /// </summary>
        public ArrayList GetWindowStandardGUIDS(int iWID)
        {
            lock (m_sLocker)
            {
                ArrayList olist = new ArrayList();
                SqlCommand cmd;

                using (SqlConnection conn = GetSQLConnection())
                {
                    if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                    {
                        cmd = new SqlCommand("GetWindowStandardGUIDS", conn);
                        cmd.CommandType = CommandType.StoredProcedure;
                        SqlParameter pQID = new SqlParameter("@WindowID", SqlDbType.Int);
                        pQID.Value = iWID;
                        cmd.Parameters.Add(pQID);
                    }
                    else
                    {
                        // The inline path joins WindowsToQuestions to Questions and keeps rows
                        // with DefinesStandard = 1; the loop below reads QuestionID only.
                        cmd = new SqlCommand("select WindowsToQuestions.QuestionID as QuestionID, Questions.DisplayName as DisplayName from WindowsToQuestions inner join Questions on Questions.QuestionID = WindowsToQuestions.QuestionID where WindowsToQuestions.WindowID = " + iWID.ToString() + " and WindowsToQuestions.DefinesStandard = 1", conn);
                        cmd.CommandType = CommandType.Text;
                    }
                    // CloseConnection closes the connection when the reader is disposed, and the
                    // outer using then disposes the already closed connection, which Dispose
                    // permits.
                    using (SqlDataReader dr = cmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        while (dr.Read())
                        {
                            // Rows with a null QuestionID are skipped rather than added.
                            if (dr["QuestionID"] != System.DBNull.Value) olist.Add((Guid)dr["QuestionID"]);
                        }
                    }
                }
                return olist;
            }
        }

        /// <summary>
        /// Delegates to DataAccessStatic on a fresh connection and, unlike GetQuickCode, takes no
        /// m_sLocker.
        /// </summary>
        public byte[] GetWindowSetImage(int WSID)
        {
            using (var pplusConn = GetSQLConnection())
            {
                return DataAccessStatic.GetWindowSetImage(pplusConn, WSID, true);
            }
            
        }
        

        public bool IsWindowSetsQuickcodesAtRoot()
        {
            using (var pplusConn = GetSQLConnection())
            {
                // The filtered-window-set cache field is passed by ref, so the static helper can
                // replace m_FilteredWindowSetsCache on this instance; the call runs without
                // m_sLocker.
                return DataAccessStatic.IsWindowSetsQuickcodesAtRoot(pplusConn, true, m_eCurrentSchemaVersion, oClientInfo, oUser, m_eWebContext, ref m_FilteredWindowSetsCache, CentralizedProductFilterRules, null, m_oCache, m_oCacheSettings);
            }
        }

        /// <summary>
        /// Returns the NumberWide values the procedure yields for the window set, in row order;
        /// from NonSP the procedure name drops the "sp_" prefix.
        /// </summary>
        public ArrayList GetWindowSetNumberWide(int WindowSetID)
        {
            lock (m_sLocker)
            {
                string strSQL;
                DataSet oDS;

                ArrayList NumsWide = new ArrayList();

                using (SqlConnection pplusConn = GetSQLConnection())
                {
                    if (m_eCurrentSchemaVersion >= DBSchemaVersions.NonSP)
                    {
                        strSQL = "GetWindowSetNumberWide";
                    }
                    else
                    {
                        strSQL = "sp_GetWindowSetNumberWide";
                    }

                    SqlCommand cmd = new SqlCommand(strSQL, pplusConn) { CommandType = CommandType.StoredProcedure };
                    cmd.Parameters.Add("@WindowSetID", SqlDbType.Int).Value = WindowSetID;
                    SqlDataAdapter SqlDataAdapter10 = new SqlDataAdapter(cmd);
                    oDS = new DataSet();
                    SqlDataAdapter10.Fill(oDS, "NumberWide");

                    if (oDS.Tables[0].Rows.Count > 0)
                    {
                        foreach (DataRow oDR in oDS.Tables[0].Rows)
                        {
                            // Each value is unboxed straight to int, so the column must be a
                            // non-null int; an empty result gives an empty list.
                            NumsWide.Add((int)oDR["NumberWide"]);
                        }
                    }
                }

                return NumsWide;
            }
        }

        public object GetGrilleEngine()
        {
            // Passes this instance itself to the static helper; no connection is opened here.
            return DataAccessStatic.GetGrilleEngine(this);
        }

        /// <summary>
        /// Opens one connection for both standards queries, while GetGroupIDs and the fallback each
        /// open their own.
        /// </summary>
        public ZALDETIAArrayList3 GetAllWindowSetStandards(int WSID, ZALDETIAArrayList ExcludedGroups)
        {
            using (var pplusConn = GetSQLConnection())
            {
                return GetAllWindowSetStandards(WSID, ExcludedGroups, pplusConn);
            }
        }
        /// <summary>
        /// Builds the list in two passes: window-based standards from windowsetstandards, then
        /// dimension-based ones from windowsetstandards2 minus excluded groups. Each pass orders by
        /// name, so the result is two name-sorted runs, not one merged sort. A failure in the first
        /// pass discards everything and returns GetAllWindowSetStandardsOld, which ignores
        /// ExcludedGroups; a failure in the second pass keeps the first pass's rows.
        /// </summary>
        private ZALDETIAArrayList3 GetAllWindowSetStandards(int WSID, ZALDETIAArrayList ExcludedGroups, SqlConnection pplusConn)
        {
            lock (m_sLocker)
            {
                string strSQL;

                StandardList olist = new StandardList();
                Standard s;
                double d;

                // Group names become IDs before the try, so a failure there reaches the caller
                // instead of triggering the fallback.
                ZALDETIAArrayList GroupIDs = GetGroupIDs(ExcludedGroups, WSID);

                try
                {
                    // VisibleInConfigurator is selected only from this table; rows from the second
                    // table are forced visible instead.
                    strSQL = "select standardid, width, height, name, hashvalue, VisibleInConfigurator, numberwide from windowsetstandards where wsid = @WindowSetID order by name";

                    using (SqlCommand SqlCommand2 = new SqlCommand(strSQL, pplusConn))
                    {
                        SqlParameter WindowSetID = new SqlParameter("@WindowSetID", SqlDbType.Int);
                        WindowSetID.Value = WSID;
                        SqlCommand2.Parameters.Add(WindowSetID);

                        SqlCommand2.CommandType = CommandType.Text;
                        using (SqlDataAdapter SqlDataAdapter3 = new SqlDataAdapter(SqlCommand2))
                        {
                            DataSet oDS = new DataSet();
                            SqlDataAdapter3.Fill(oDS, "windowsetstandards");

                            if (oDS.Tables[0].Rows.Count > 0)
                            {
                                foreach (DataRow d1 in oDS.Tables[0].Rows)
                                {
                                    s = new Standard();
                                    // Height and Width are unboxed as double, matching a SQL float
                                    // column; a null or other type throws and sends the whole call
                                    // to the fallback.
                                    d = (double)d1["height"];
                                    s.Height = (float)d;
                                    d = (double)d1["Width"];
                                    s.Width = (float)d;
                                    s.ID = (Guid)d1["StandardID"];
                                    s.Name = (string)d1["Name"];
                                    s.standardType = StandardTypes.WindowBased;

                                    try
                                    {
                                        // NumberWide is read first, so if its cast throws,
                                        // VisibleInConfigurator is never read and the catch marks
                                        // the standard visible. A null VisibleInConfigurator
                                        // leaves Visible at the Standard default; 1 means visible
                                        // and any other int hidden.
                                        s.NumberWide = (int)d1["NumberWide"];
                                        if (d1["VisibleInConfigurator"] != DBNull.Value)
                                        {
                                            if ((int)d1["VisibleInConfigurator"] == 1)
                                            {
                                                s.Visible = true;
                                            }
                                            else
                                            {
                                                s.Visible = false;
                                            }
                                        }
                                    }
                                    catch { s.Visible = true; }

                                    // This table names its hash column HashValue, while
                                    // windowsetstandards2 calls it HashCode.
                                    s.HashCode = Convert.ToInt32(d1["HashValue"]);
                                    olist.Add(s);
                                }
                            }
                        }
                    }

                    try
                    {
                        strSQL = "select standardid, width, height, name, hashcode, numberwide from windowsetstandards2 where wsid = @WindowSetID";
                        // Excluded groups become a NOT IN list of quoted GUID strings; for two
                        // groups g1 and g2 the clause is " and GroupID not in('g1','g2')". With no
                        // groups the clause is left out.
                        if (GroupIDs.Count > 0)
                        {
                            strSQL += " and GroupID not in(";
                            for (int i = 0; i < GroupIDs.Count; i++)
                            {
                                Guid g = (Guid)GroupIDs[i];
                                if (i == GroupIDs.Count - 1)
                                {
                                    strSQL += "'" + g.ToString() + "'";
                                }
                                else
                                {
                                    strSQL += "'" + g.ToString() + "',";
                                }
                            }
                            strSQL += ")";
                        }
                        strSQL += " order by name";

                        using (SqlCommand SqlCommand3 = new SqlCommand(strSQL, pplusConn))
                        {
                            SqlParameter WindowSetID = new SqlParameter("@WindowSetID", SqlDbType.Int);
                            WindowSetID.Value = WSID;
                            SqlCommand3.Parameters.Add(WindowSetID);

                            SqlCommand3.CommandType = CommandType.Text;
                            using (SqlDataAdapter SqlDataAdapter3 = new SqlDataAdapter(SqlCommand3))
                            {
                                DataSet oDS = new DataSet();
                                SqlDataAdapter3.Fill(oDS, "windowsetstandards");

                                if (oDS.Tables[0].Rows.Count > 0)
                                {
                                    foreach (DataRow d1 in oDS.Tables[0].Rows)
                                    {
                                        s = new Standard();
                                        d = (double)d1["height"];
                                        s.Height = (float)d;
                                        d = (double)d1["Width"];
                                        s.Width = (float)d;
                                        s.ID = (Guid)d1["StandardID"];
                                        s.Name = (string)d1["Name"];
                                        s.standardType = StandardTypes.DimensionBased;
                                        // Dimension-based standards are always visible, and a
                                        // failing NumberWide cast is ignored, leaving NumberWide
                                        // at its default.
                                        s.Visible = true;

                                        try
                                        {
                                            s.NumberWide = (int)d1["NumberWide"];
                                        }
                                        catch { }
                                        s.HashCode = Convert.ToInt32(d1["HashCode"]);
                                        olist.Add(s);
                                    }
                                }
                            }
                        }
                    }
                    catch { }

                    // Reached even when the second pass failed, since its catch above swallows the
                    // error.
                    return olist;
                }
                catch
                {
                    // Fallback for any failure in the first pass: a simpler query on a new
                    // connection, still inside the lock.
                    return GetAllWindowSetStandardsOld(WSID);
                }
            }
        }
        /// <summary>
        /// Maps each group name to the GroupIDs in that window set, one query per name on its own
        /// connection. A null list gives an empty result, and a name with no match adds nothing. A
        /// name with several rows adds all of them, with no duplicate removal.
        /// </summary>
        private ZALDETIAArrayList GetGroupIDs(ZALDETIAArrayList GroupNames, int WSID)
        {
            ZALDETIAArrayList Groups = new ZALDETIAArrayList();
            if (GroupNames != null)
            {
                using (SqlConnection pplusConn = GetSQLConnection())
                {
                    foreach (string g in GroupNames)
                    {
                        SqlCommand cmd;
                        if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                        {
                            cmd = new SqlCommand("GetGroupIDs", pplusConn);
                            cmd.CommandType = CommandType.StoredProcedure;
                            SqlParameter pGroupName = new SqlParameter("@GroupName", SqlDbType.VarChar, 50);
                            pGroupName.Value = g;
                            SqlParameter pWSID = new SqlParameter("@WSID", SqlDbType.Int);
                            pWSID.Value = WSID;
                            cmd.Parameters.Add(pGroupName);
                            cmd.Parameters.Add(pWSID);
                        }
                        else
                        {
                            cmd = new SqlCommand("select groupid from WindowSetStandardGroup where GroupName = @GroupName and WindowSetID = @WSID", pplusConn);
                            cmd.CommandType = CommandType.Text;
                            cmd.Parameters.Add("@GroupName", SqlDbType.VarChar).Value = g ?? string.Empty;
                            cmd.Parameters.Add("@WSID", SqlDbType.Int).Value = WSID;
                        }

                        using (SqlDataReader reader = cmd.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                // The first column is unboxed as Guid, so a null groupid throws.
                                Groups.Add((Guid)reader[0]);
                            }
                        }
                    }
                }
            }
            return Groups;
        }

        /// <summary>
        /// Reduced form of the window-set query. It reads only windowsetstandards and makes each
        /// entry WindowBased and visible. It reads no NumberWide, excludes no groups and takes no
        /// m_sLocker.
        /// </summary>
        public ZALDETIAArrayList3 GetAllWindowSetStandardsOld(int WSID)
        {
            DataSet oDS;

            StandardList olist = new StandardList();
            Standard s;
            double d;

            using (SqlConnection pplusConn = GetSQLConnection())
            {
                string strSQL = "select standardid, width, height, name, hashvalue from windowsetstandards where wsid = " + WSID.ToString() + " order by name";
                SqlDataAdapter da = new SqlDataAdapter(new SqlCommand(strSQL, pplusConn) { CommandType = CommandType.Text });
                oDS = new DataSet();
                da.Fill(oDS, "windowsetstandards");

                if (oDS.Tables[0].Rows.Count > 0)
                {
                    foreach (DataRow d1 in oDS.Tables[0].Rows)
                    {
                        s = new Standard();
                        d = (double)d1["height"];
                        s.Height = (float)d;
                        d = (double)d1["Width"];
                        s.Width = (float)d;
                        s.ID = (Guid)d1["StandardID"];
                        s.Name = (string)d1["Name"];
                        s.standardType = StandardTypes.WindowBased;
                        s.Visible = true;

                        s.HashCode = Convert.ToInt32(d1["HashValue"]);
                        olist.Add(s);
                    }
                }
            }

            return olist;
        }

        /// <summary>
        /// Public entry that opens a connection and lists window standards filtered on WID alone.
        /// </summary>
        public ZALDETIAArrayList3 GetAllWindowStandards(int WID)
        {
            using (var pplusConn = GetSQLConnection())
            {
                return GetAllWindowStandards(WID, pplusConn);
            }
        }

        private ZALDETIAArrayList3 GetAllWindowStandards(int WID, SqlConnection pplusConn)
        {
            string strSQL;
            CommandType eCmdType;
            List<SqlParameter> oParameters;

            if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
            {
                strSQL = "GetAllWindowStandardsWID";
                eCmdType = CommandType.StoredProcedure;
            }
            else
            {
                strSQL = "SELECT * FROM WindowStandards WHERE WindowStandards.WID = @WindowID ORDER BY WindowStandards.Name";
                eCmdType = CommandType.Text;
            }
            oParameters = new List<SqlParameter>();
            SqlParameter pWID = new SqlParameter("@WindowID", SqlDbType.Int);
            pWID.Value = WID;
            oParameters.Add(pWID);

            return GetAllWindowStandards(strSQL, oParameters, eCmdType, pplusConn);
        }

        /// <summary>
        /// Opens a connection and delegates to the filtered overload below.
        /// </summary>
        public ZALDETIAArrayList3 GetAllWindowStandards(int WID, int SeriesID, int ProductTypeID, int ShapeID, int BaseProductTypeID, int ProductConfigID)
        {
            using (var pplusConn = GetSQLConnection())
            {
                return GetAllWindowStandards(WID, SeriesID, ProductTypeID, ShapeID, BaseProductTypeID, ProductConfigID, pplusConn);
            }
        }
        /// <summary>
        /// Selects the standards query by schema version. WebConfiguratorSP and later pass every filter to a
        /// procedure. From GrilleQuestionGroup the inline query joins the standard groups, and a group with a null
        /// ProductConfigID matches any configuration. Older schemas ignore series, product type,
        /// shape and configuration and filter on WID alone.
        /// </summary>
        private ZALDETIAArrayList3 GetAllWindowStandards(int WID, int SeriesID, int ProductTypeID, int ShapeID, int BaseProductTypeID, int ProductConfigID, SqlConnection pplusConn)
        {
            string strSQL;

            if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
            {
                List<SqlParameter> oParameters = new List<SqlParameter>();
                strSQL = "GetAllWindowStandards";
                // The two-argument SqlParameter constructor infers the database type from the
                // boxed int, so each filter is sent as an int.
                oParameters.Add(new SqlParameter("@WID", WID));
                oParameters.Add(new SqlParameter("@SeriesID", SeriesID));
                oParameters.Add(new SqlParameter("@ProductTypeID", ProductTypeID));
                oParameters.Add(new SqlParameter("@ShapeID", ShapeID));
                oParameters.Add(new SqlParameter("@BaseProductTypeID", BaseProductTypeID));
                oParameters.Add(new SqlParameter("@ProductConfigID", ProductConfigID));
                return GetAllWindowStandards(strSQL, oParameters, CommandType.StoredProcedure, pplusConn);
            }
            else if (m_eCurrentSchemaVersion >= DBSchemaVersions.GrilleQuestionGroup)
            {
                // The IDs are embedded in the text, so this branch hands no parameter list to the
                // reader.
                strSQL = "SELECT WindowStandards.* FROM WindowStandards  INNER JOIN WindowStandardGroups on WindowStandardGroups.GroupID = WindowStandards.GroupID WHERE WindowStandards.WID = " + WID.ToString() + " AND WindowStandardGroups.SeriesID = " + SeriesID.ToString() + " AND WindowStandardGroups.ProductTypeID = " + ProductTypeID.ToString() + " AND WindowStandardGroups.ShapeID = " + ShapeID.ToString() + " AND WindowStandardGroups.BaseProductTypeID = " + BaseProductTypeID.ToString() + " AND (WindowStandardGroups.ProductConfigID = " + ProductConfigID.ToString() + " OR WindowStandardGroups.ProductConfigID IS NULL) ORDER BY WindowStandards.Name";
                return GetAllWindowStandards(strSQL, null, CommandType.Text, pplusConn);
            }
            else
            {
                // Only schemas before WebConfiguratorSP reach this branch, so the two-argument
                // overload always takes its inline WID query.
                return GetAllWindowStandards(WID, pplusConn);
            }
        }

        /// <summary>
        /// Shared reader for every window-standards query; Parameters may be null for text built
        /// with its values inline. Each row becomes a WindowBased standard, with Height, Width, ID
        /// and Name null-checked and HashValue not.
        /// </summary>
        private ZALDETIAArrayList3 GetAllWindowStandards(string CmdString, List<SqlParameter> Parameters, CommandType eCmdType, SqlConnection pplusConn)
        {
            lock (m_sLocker)
            {
                StandardList olist = new StandardList();
                Standard s;
                double d;

                using (SqlCommand SqlCommand = new SqlCommand(CmdString, pplusConn))
                {
                    SqlCommand.CommandType = eCmdType;
                    if (Parameters != null)
                    {
                        foreach (SqlParameter p in Parameters)
                        {
                            // These SqlParameter objects become attached to this command, and a
                            // parameter can belong to only one collection, so the overloads above
                            // build a fresh list on each call.
                            SqlCommand.Parameters.Add(p);
                        }
                    }

                    // The reader does not close the connection; the public overload's using block
                    // owns it.
                    using (SqlDataReader reader = SqlCommand.ExecuteReader())
                    {
                        while (reader.Read())
                        {
                            s = new Standard();
                            if (reader["height"] != System.DBNull.Value)
                            {
                                d = (double)reader["height"];
                                s.Height = (float)d;
                            }
                            if (reader["Width"] != System.DBNull.Value)
                            {
                                d = (double)reader["Width"];
                                s.Width = (float)d;
                            }
                            if (reader["StandardID"] != System.DBNull.Value) s.ID = (Guid)reader["StandardID"];
                            if (reader["Name"] != DBNull.Value) s.Name = (string)reader["Name"];
                            s.standardType = StandardTypes.WindowBased;
                            s.Visible = true;
                            s.HashCode = Convert.ToInt32(reader["HashValue"]);
                            //this is for the querying which includes a grouping
                            try
                            {
                                // GroupID and VisibleInConfigurator exist only in some result
                                // shapes; a missing column makes the indexer throw, and the catch
                                // keeps the standard visible. Because GroupID is read first, its
                                // absence also skips the visibility check.
                                if (reader["GroupID"] != System.DBNull.Value)
                                    s.GroupID = (Guid)reader["GroupID"];

                                if (reader["VisibleInConfigurator"] != DBNull.Value)
                                {
                                    if ((int)reader["VisibleInConfigurator"] == 1)
                                    {
                                        s.Visible = true;
                                    }
                                    else
                                    {
                                        s.Visible = false;
                                    }
                                }
                            }
                            catch { s.Visible = true; };

                            olist.Add(s);
                        }
                    }
                }

                return olist;
            }
        }

        /// <summary>
        /// Runs one dimpricing query and returns the first matching row's price, width and height.
        /// GetRoundTypeOperators supplies the width and height comparisons for RoundType. ByHeight
        /// decides whether rows are ordered by height or by width first. The callers pass T as
        /// float or as string, and either is sent as a Float parameter.
        /// </summary>
        private void LookupPricingDimBestFitOldWayData<T>(SqlConnection pplusConn, string PriceCode, string PriceGroup, T Width, T Height, PricingReturnCodes RoundType,
            bool ByHeight, out float PriceValue, out float WidthValue, out float HeightValue)
        {
            // Set defaults to max value and we'll act on it below
            PriceValue = Single.MaxValue;
            // float.MaxValue in all three outputs marks that no row was found, which pushes a
            // missing candidate out of the callers' comparison.
            WidthValue = Single.MaxValue;
            HeightValue = Single.MaxValue;

            // Build the command
            string strSQL = "SELECT price, width, height FROM dimpricing WHERE pricecode = @PriceCode AND groupid = @GroupID ";
            string strWOp, strHOp;
            DataAccessStatic.GetRoundTypeOperators(RoundType, out strWOp, out strHOp);
            strSQL += "AND width " + strWOp + " @Width AND height " + strHOp + " @Height ";
            // Example: if rows 32×42 and 36×40 both pass the operators, width ordering returns
            // 32×42 first and height ordering returns 36×40 first.
            strSQL += "ORDER BY " + (ByHeight ? "height,width" : "width,height");
            SqlCommand cmd = new SqlCommand(strSQL, pplusConn);
            cmd.CommandType = CommandType.Text;
            cmd.Parameters.Add("@PriceCode", SqlDbType.VarChar);
            cmd.Parameters.Add("@GroupID", SqlDbType.Int);
            cmd.Parameters.Add("@Width", SqlDbType.Float);
            // A blank or whitespace PriceCode is sent as DBNull; any other code first goes through
            // SafeString.
            cmd.Parameters.Add("@Height", SqlDbType.Float);

            // Set parameters and execute
            if (PriceCode.Trim().Length == 0) cmd.Parameters["@PriceCode"].Value = DBNull.Value;
            else cmd.Parameters["@PriceCode"].Value = SafeString(PriceCode);
            // PriceGroup is a string bound to an Int parameter, so it must hold an integer when
            // the command executes.
            cmd.Parameters["@GroupID"].Value = PriceGroup;
            cmd.Parameters["@Width"].Value = Width;
            cmd.Parameters["@Height"].Value = Height;

            using (SqlDataReader rdr = cmd.ExecuteReader())
            {

                // If the record was found, then update our calc. variable
                if (rdr.Read())
                {
                    // Only the first row is read; the columns are read as double, so price, width
                    // and height must be non-null SQL float values.
                    PriceValue = (float)rdr.GetDouble(0);
                    WidthValue = Convert.ToSingle(rdr.GetDouble(1));
                    HeightValue = Convert.ToSingle(rdr.GetDouble(2));
                }
            }
        }

        /// <summary>
        /// Picks the price whose row overshoots the requested size least. It compares an exact
        /// match with the first round-up row ordered by width and the first ordered by height. The
        /// overshoot is (row width − Width) + (row height − Height), and ties go to width-first,
        /// then height-first, then exact. ReturnCode becomes RoundUp or RoundExact according to
        /// which candidate won.
        /// </summary>
        private float? LookupPricingDimBestFitOldWay(SqlConnection pplusConn, string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook)
        {
            float? dOutput = null;

            // Lookup exact
            float dExact, _w1, _h1;
            LookupPricingDimBestFitOldWayData(pplusConn, PriceCode, PriceGroup, Width, Height, PricingReturnCodes.RoundExact, false, out dExact, out _w1, out _h1);

            // Lookup next in width
            float dNextWidth, nextWidth, nextHeight;
            LookupPricingDimBestFitOldWayData(pplusConn, PriceCode, PriceGroup, Width, Height, PricingReturnCodes.RoundUp, false, out dNextWidth, out nextWidth, out nextHeight);

            // Lookup next in height
            float dNextHeight, heightNextWidth, heightNextHeight;
            // Both round-up lookups share operators and filters and differ only in ORDER BY, so
            // they can return the same row.
            LookupPricingDimBestFitOldWayData(pplusConn, PriceCode, PriceGroup, Width, Height, PricingReturnCodes.RoundUp, true, out dNextHeight, out heightNextWidth, out heightNextHeight);

            // What is the least change either way?
            float nwDifference = (nextWidth - Width) + (nextHeight - Height);
            float nhDifference = (heightNextWidth - Width) + (heightNextHeight - Height);
            float exDifference = (_w1 - Width) + (_h1 - Height);
            // Example: Width 30 and Height 40 with no exact row, a width-first row 32×42 and a
            // height-first row 36×40 give differences 4, 6 and infinity, so dNextWidth is returned
            // with RoundUp. float.MaxValue minus a small size stays float.MaxValue, and two of
            // them add up to infinity.
            float ret = float.MaxValue;
            if (nwDifference < ret) ret = nwDifference;
            if (nhDifference < ret) ret = nhDifference;
            if (exDifference < ret) ret = exDifference;

            // Since ret starts at float.MaxValue, an infinite difference never becomes the
            // minimum. When every lookup misses, no branch matches, so null is returned and
            // ReturnCode keeps its incoming value.
            if (ret == nwDifference)
            {
                dOutput = dNextWidth;
                ReturnCode = PricingReturnCodes.RoundUp;
            }
            else if (ret == nhDifference)
            {
                dOutput = dNextHeight;
                ReturnCode = PricingReturnCodes.RoundUp;
            }
            else if (ret == exDifference)
            {
                dOutput = dExact;
                ReturnCode = PricingReturnCodes.RoundExact;
            }
            return dOutput;
        }

        /// <summary>
        /// Same selection for sizes given as strings. The strings go to the query as parameters and
        /// are parsed with float.Parse, under the current culture, for the differences.
        /// </summary>
        private float? LookupPricingDimBestFitOldWay(SqlConnection pplusConn, string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook)
        {
            float? dOutput = null;

            // Lookup exact
            float dExact, _w1, _h1;
            LookupPricingDimBestFitOldWayData(pplusConn, PriceCode, PriceGroup, Width, Height, PricingReturnCodes.RoundExact, false, out dExact, out _w1, out _h1);

            // Lookup next in width
            float dNextWidth, nextWidth, nextHeight;
            LookupPricingDimBestFitOldWayData(pplusConn, PriceCode, PriceGroup, Width, Height, PricingReturnCodes.RoundUp, false, out dNextWidth, out nextWidth, out nextHeight);

            // Lookup next in height
            float dNextHeight, heightNextWidth, heightNextHeight;
            LookupPricingDimBestFitOldWayData(pplusConn, PriceCode, PriceGroup, Width, Height, PricingReturnCodes.RoundUp, true, out dNextHeight, out heightNextWidth, out heightNextHeight);

            // What is the least change either way?
            float nwDifference = (nextWidth - float.Parse(Width)) + (nextHeight - float.Parse(Height));
            float nhDifference = (heightNextWidth - float.Parse(Width)) + (heightNextHeight - float.Parse(Height));
            float exDifference = (_w1 - float.Parse(Width)) + (_h1 - float.Parse(Height));
            float ret = float.MaxValue;
            if (nwDifference < ret) ret = nwDifference;
            if (nhDifference < ret) ret = nhDifference;
            if (exDifference < ret) ret = exDifference;

            // Tie order and the null result when every lookup misses are the same as in the float
            // overload.
            if (ret == nwDifference)
            {
                dOutput = dNextWidth;
                ReturnCode = PricingReturnCodes.RoundUp;
            }
            else if (ret == nhDifference)
            {
                dOutput = dNextHeight;
                ReturnCode = PricingReturnCodes.RoundUp;
            }
            else if (ret == exDifference)
            {
                dOutput = dExact;
                ReturnCode = PricingReturnCodes.RoundExact;
            }
            return dOutput;
        }
    }
}
