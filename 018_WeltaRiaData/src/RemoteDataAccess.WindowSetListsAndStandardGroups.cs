/*
 * Reads window, window set, standard group and quick code data from the SQL Server database and
 * exposes the instance's path and user properties. Most query methods take m_sLocker and open a
 * connection with GetSQLConnection. Many of them compare m_eCurrentSchemaVersion against
 * DBSchemaVersions.WebConfiguratorSP and call a stored procedure on newer schemas or inline SQL on
 * older ones, so both branches must return the same column layout. Several methods instead hand
 * the work to DataAccessStatic through m_Retry.ExecuteWithRetry, which supplies the connection.
 * The audit and lead-time calls go through static helpers that use the retry object returned for
 * the Centerpoint connection type.
 */
using System;
using System.Collections;
using System.IO;
using System.Data;
using System.Data.SqlClient;
using System.Collections.Generic;
using System.Data.SqlServerCe;
using System.Data.SQLite;
using System.Linq;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Security;
using WeltaRia;
using ZALDETIA.User;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace WeltaRia.Data
{
    public partial class RemoteDataAccess : IInternalDataAccess, IAppDataAccess, IDataAccess, ICloneable, IDisposable
    {
        #region properties

        /// <summary>
        /// Builds a StandardGroupQuestions for GroupID from five link tables, in a fixed order:
        /// plain questions, dimensions, wrap questions, GA grilles grouped by GAI, and GP grilles
        /// grouped by GPI. All five queries share one connection under m_sLocker. If any query or
        /// cast throws, the empty catch discards the error, and the caller gets the object with
        /// only the lists filled before the failure. A group with no rows in any table comes back
        /// with GroupID set and every list empty.
        /// </summary>
        public object GetStandardGroup(Guid GroupID)
        {
            lock (m_sLocker)
            {
                // The GroupID is set before any query runs, so even a result returned after a
                // swallowed error still identifies its group.
                StandardGroupQuestions oStandardGroupQuestionInfo = new StandardGroupQuestions();

                oStandardGroupQuestionInfo.GroupID = GroupID;

                using (SqlConnection oConn = GetSQLConnection())
                {
                    try
                    {
                        // The command is built inline with a parameterised GroupID. The fill puts
                        // its rows into a fresh DataSet, so Tables[0] is the only table and holds
                        // exactly this query's rows.
                        SqlDataAdapter da = new SqlDataAdapter(
                            new SqlCommand("select questionid from WindowStandardGroupToQuestion where groupid = @GroupID", oConn)
                            {CommandType = CommandType.Text, Parameters = {new SqlParameter("@GroupID", GroupID)}});
                        DataSet oDS = new DataSet();
                        da.Fill(oDS, "Questions");
                        if (oDS.Tables[0].Rows.Count > 0)
                        {
                            foreach (DataRow dr in oDS.Tables[0].Rows)
                            {
                                // The cast requires a non-null uniqueidentifier in the first
                                // column. A DBNull throws InvalidCastException, which ends up in
                                // the catch below.
                                oStandardGroupQuestionInfo.Questions.Add((Guid) dr[0]);
                            }
                        }

                        SqlDataAdapter da2 = new SqlDataAdapter(
                            new SqlCommand(
                                "select DimensionID from WindowStandardGroupToDimension where groupid = @GroupID", oConn)
                            {CommandType = CommandType.Text, Parameters = {new SqlParameter("@GroupID", GroupID)}});
                        // A new DataSet is needed before each fill. Filling the old one with the
                        // same "Questions" table name would append to the existing table, and
                        // Tables[0] would then mix question and dimension IDs.
                        oDS = new DataSet();
                        da2.Fill(oDS, "Questions");
                        if (oDS.Tables[0].Rows.Count > 0)
                        {
                            foreach (DataRow dr in oDS.Tables[0].Rows)
                            {
                                oStandardGroupQuestionInfo.Dimensions.Add((Guid) dr[0]);
                            }
                        }

                        SqlDataAdapter da3 = new SqlDataAdapter(
                            new SqlCommand(
                                "select QuestionID from WindowStandardGroupToWrapQuestion where groupid = @GroupID", oConn)
                            {CommandType = CommandType.Text, Parameters = {new SqlParameter("@GroupID", GroupID)}});
                        oDS = new DataSet();
                        da3.Fill(oDS, "Questions");
                        if (oDS.Tables[0].Rows.Count > 0)
                        {
                            foreach (DataRow dr in oDS.Tables[0].Rows)
                            {
                                oStandardGroupQuestionInfo.WrapQuestions.Add((Guid) dr[0]);
                            }
                        }

                        // The ORDER BY on GAI is what makes the grouping loop below correct,
                        // because it only starts a new grille when GAI changes from the previous
                        // row.
                        SqlDataAdapter da4 = new SqlDataAdapter(
                            new SqlCommand(
                                "select QuestionID, GAI from WindowStandardGroupToGAQuestion where groupid = @GroupID order by GAI", oConn)
                            {CommandType = CommandType.Text, Parameters = {new SqlParameter("@GroupID", GroupID)}});
                        oDS = new DataSet();
                        da4.Fill(oDS, "Questions");
                        if (oDS.Tables[0].Rows.Count > 0)
                        {
                            // oGrilleInfo and iID carry state across rows. The value -1 forces a
                            // new grille on the first row, provided that row's GAI is not -1.
                            StandardGrilleQuestion oGrilleInfo = null;
                            int iID = -1;
                            foreach (DataRow dr in oDS.Tables[0].Rows)
                            {
                                // Consecutive rows with the same GAI go into one grille. For
                                // example, rows (q1,1), (q2,1), (q3,2) give grille 1 with q1 and
                                // q2, then grille 2 with q3. The GAI column must be an int, or the
                                // cast throws.
                                if (iID != (int) dr["GAI"])
                                {
                                    oGrilleInfo = new StandardGrilleQuestion();
                                    oGrilleInfo.ID = (int) dr["GAI"];
                                    oStandardGroupQuestionInfo.GrilleAppQuestions.Add(oGrilleInfo);
                                    iID = oGrilleInfo.ID;
                                }

                                // Runs for every row, including the row that just created the
                                // grille, so each grille gets at least one question.
                                oGrilleInfo.Questions.Add((Guid) dr["QuestionID"]);
                            }
                        }

                        // Uses the same grouping as the GA block, keyed on GPI and filling
                        // GrillePatternQuestions. Again, the ORDER BY GPI keeps rows with equal
                        // GPI adjacent.
                        SqlDataAdapter da5 = new SqlDataAdapter(
                            new SqlCommand(
                                "select QuestionID, GPI from WindowStandardGroupToGPQuestion where groupid = @GroupID order by GPI", oConn)
                            {CommandType = CommandType.Text, Parameters = {new SqlParameter("@GroupID", GroupID)}});
                        oDS = new DataSet();
                        da5.Fill(oDS, "Questions");
                        if (oDS.Tables[0].Rows.Count > 0)
                        {
                            StandardGrilleQuestion oGrilleInfo = null;
                            int iID = -1;
                            foreach (DataRow dr in oDS.Tables[0].Rows)
                            {
                                if (iID != (int) dr["GPI"])
                                {
                                    oGrilleInfo = new StandardGrilleQuestion();
                                    oGrilleInfo.ID = (int) dr["GPI"];
                                    oStandardGroupQuestionInfo.GrillePatternQuestions.Add(oGrilleInfo);
                                    iID = oGrilleInfo.ID;
                                }

                                oGrilleInfo.Questions.Add((Guid) dr["QuestionID"]);
                            }
                        }
                    }
                    catch { }
                }

                return oStandardGroupQuestionInfo;
            }
        }

        #endregion

        #region public methods

        /// <summary>
        /// Takes no lock here. The retry helper opens the connection, and DataAccessStatic receives
        /// this instance along with it.
        /// </summary>
        public ArrayList GetAllowedWISDs(int windowSetID)
        {
           return m_Retry.ExecuteWithRetry<ArrayList>(pplusConn =>
                {
                    return DataAccessStatic.GetAllowedWISDs(windowSetID, this, pplusConn);
                });
        }
        
        /// <summary>
        /// Returns WindowInfo items for the units allowed inside unit WID. Schemas at WebConfiguratorSP or
        /// later use the stored procedure; older schemas use the inline join, sorted by window id.
        /// </summary>
        public ArrayList GetAllowedWIDs(int WID)
        {
            // A lock is taken around the whole query, so concurrent calls on the same instance run
            // one at a time.
            lock (m_sLocker)
            {
                SqlCommand sc;
                ArrayList windows = new ArrayList();
                using (SqlConnection oConn = GetSQLConnection())
                {
                    if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                    {
                        // At WebConfiguratorSP or later, the procedure must return the included
                        // window ID as an int in column 0 and its name in column 1, matching the
                        // reader below.
                        sc = new SqlCommand("GetAllowedWIDs", oConn);
                        sc.CommandType = CommandType.StoredProcedure;
                        SqlParameter param = new SqlParameter("@WindowID", SqlDbType.Int);
                        param.Value = WID;
                        sc.Parameters.Add(param);

                    }
                    else
                    {
                        sc = new SqlCommand(
                           "select CustomUnitInclusions.WindowIncluded, windows.name from CustomUnitInclusions inner join windows on windows.windowid = CustomUnitInclusions.WindowIncluded where CustomUnitInclusions.windowid = @WindowID order by windows.windowid", oConn);
                        sc.CommandType = CommandType.Text;
                        sc.Parameters.AddWithValue("@WindowID", WID);
                    }
                       

                    // CommandBehavior.CloseConnection closes oConn when the reader is disposed.
                    // The using on oConn then disposes it as well.
                    using (SqlDataReader dr = sc.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        WindowInfo windowInfo;
                        while (dr.Read())
                        {
                            windowInfo = new WindowInfo();
                            // Reading by ordinal depends on column order. A NULL name makes
                            // GetString throw, and nothing here catches it, so the exception
                            // reaches the caller.
                            windowInfo.WindowID = dr.GetInt32(0);
                            windowInfo.WindowName = dr.GetString(1);
                            windows.Add(windowInfo);
                        }
                    }
                }
                return windows;
            }
        }

        /// <summary>
        /// Starts the walk at tree parent 0 and returns the window sets in the order
        /// BuildWindowSetList adds them. The connection is held for the entire recursive walk.
        /// </summary>
        public NameIDList GetAllWindowsetsInTree()
        {
            lock (m_sLocker)
            {
                NameIDList windowsetsInTree = new NameIDList();
                using (SqlConnection oConn = GetSQLConnection())
                {
                       BuildWindowSetList(oConn, 0, windowsetsInTree);
                }
                return windowsetsInTree;
            }
        }

        /// <summary>
        /// Does a depth-first, post-order walk over the tree table. All descendants' window sets
        /// are added before the window sets attached to parentID itself. For example, if root 0 has
        /// child 5 and node 5 has child 7, the list holds 7's sets, then 5's, then 0's. The tree
        /// must be acyclic, because a node that is its own ancestor would recurse without end.
        /// </summary>
        private void BuildWindowSetList(SqlConnection pplusConn, int parentID, NameIDList windowsets)
        {
            List<int> childrenIDs = new List<int>();
            // The child IDs are read fully and the reader is closed before recursing. A connection
            // normally allows only one open reader, and the recursive calls reuse pplusConn.
            using (SqlDataReader treeReader = new SqlCommand("select ID from tree where Parent = @Parent order by TreeOrder", pplusConn) { Parameters = { new SqlParameter("@Parent", parentID) } }.ExecuteReader())
            {
                while (treeReader.Read())
                {
                    childrenIDs.Add(treeReader.GetInt32(0));
                }
            }
            foreach (int childID in childrenIDs)
            {
                BuildWindowSetList(pplusConn, childID, windowsets);
            }
            // parentID is matched against WindowSets.TreeID, so each call lists the sets hung
            // directly on that node, in fldOrder. Names are added as stored, without translation.
            using(SqlDataReader windowsetReader = new SqlCommand("select WindowSetID, Name from WindowSets where TreeID = @TreeID order by fldOrder", pplusConn) { Parameters = { new SqlParameter("@TreeID", parentID) } }.ExecuteReader())
            {      
                while(windowsetReader.Read())
                {
                    windowsets.Add(new NameID() { ID = windowsetReader.GetInt32(0), Name = windowsetReader.GetString(1) });
                }
            }            
        }

        /// <summary>
        /// Delegates to DataAccessStatic through the retry helper without taking m_sLocker.
        /// </summary>
        public ArrayList GetAllWindowsets()
        {
            return m_Retry.ExecuteWithRetry<ArrayList>(pplusConn =>
                {
                    return  DataAccessStatic.GetAllWindowsets(this, pplusConn);
                });           
        }

        /// <summary>
        /// No lock is taken. The connection is disposed once DataAccessStatic returns, so the
        /// returned TreeNodeList must not depend on an open connection.
        /// </summary>
        public TreeNodeList GetProductCategoryNodes()
        {
            using (SqlConnection pplusConn = GetSQLConnection())
            {
                    return DataAccessStatic.GetProductCategoryNodes(
                        pplusConn,
                        true,
                        m_eCurrentSchemaVersion,
                        m_bEnableTranslator,
                        m_oTranslator,
                        ConfiguratorImagesPath,
                        CurrentBrandID);
            }
        }

        /// <summary>
        /// Flattens the cached category mappings into one TreeNodeList. Each mapping becomes a node
        /// with Tag holding the WindowSetID, PartTreeNodeID holding the CategoryID, and ID holding
        /// the TreeID. Lists are added in the order the dictionary enumerates its values, and that
        /// order is not one the Dictionary type guarantees.
        /// </summary>
        public TreeNodeList GetWindowSetsToRetailProductCategories()
        {
            var mapping = GetRetailProductCategoryMappings();

            TreeNodeList node_list = new TreeNodeList();

            foreach (var list in mapping.Values)
            {
                // Select is lazy, but AddRange enumerates it at once, so the nodes are built here
                // and not later.
                node_list.AddRange
                    (
                        list.Select(x =>
                        {
                            NormalTreeNode node = new NormalTreeNode
                            {
                                Tag = x.WindowSetID,
                                PartTreeNodeID = x.CategoryID
                            };
                            ((TreeNode)node).ID = x.TreeID;
                            return node;
                        })
                    );
            }

            return node_list;
        }

        /// <summary>
        /// Loads the mappings on first use only and keeps them in m_oRetailProductCategoryCache.
        /// Later calls return the same dictionary object without querying, so any caller that
        /// modifies it changes what every later caller sees. The null check and the assignment are
        /// not under m_sLocker, so two threads could both load it.
        /// </summary>
        public Dictionary<int, List<RetailProductCategoryMapping>> GetRetailProductCategoryMappings()
        {
            if (m_oRetailProductCategoryCache == null)
            {
                using (SqlConnection oConn = GetSQLConnection())
                {
                    m_oRetailProductCategoryCache = DataAccessStatic.GetRetailProductCategoryMappings(
                        oConn,
                        true,
                        m_eCurrentSchemaVersion);
                }
            }

            return m_oRetailProductCategoryCache;
        }

        public ArrayList GetAllWindows()
        {
            lock (m_sLocker)
            {
                SqlCommand cmd;
                ArrayList windows = new ArrayList();
                using (SqlConnection oConn = GetSQLConnection())
                {
                    // As in GetAllowedWIDs, the stored procedure and the inline query must both
                    // return the window ID in column 0 and the name in column 1.
                    if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                    {
                        cmd = new SqlCommand("GetAllWindows", oConn);
                        cmd.CommandType = CommandType.StoredProcedure;
                    }
                    else
                    {
                        cmd = new SqlCommand("select windowid, name from windows order by windowid", oConn);
                        cmd.CommandType = CommandType.Text;
                    }
                    

                    using (SqlDataReader dr = cmd.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        WindowInfo windowInfo;
                        while (dr.Read())
                        {
                            windowInfo = new WindowInfo();
                            windowInfo.WindowID = dr.GetInt32(0);
                            // Each name passes through DataAccessStatic.Translate, keyed by the
                            // Windows table, the window ID as text and the "Name" field. Whether
                            // translation actually happens depends on m_bEnableTranslator and
                            // m_oTranslator.
                            windowInfo.WindowName = DataAccessStatic.Translate(dr.GetString(1),
                                                                                TranslationTables.Windows,
                                                                                windowInfo.WindowID.ToString(),
                                                                                "Name",
                                                                                m_bEnableTranslator,
                                                                                m_oTranslator);
                            windows.Add(windowInfo);
                        }
                    }
                }
                return windows;
            }
        }

        /// <summary>
        /// This overload and the next reuse the current UserType as the measurement type. The ones
        /// without a ref argument start the counter at 0 and discard it afterwards.
        /// </summary>
        public void ApplyGrillePreferences(object oWindow)
        {
            int GrillePrefsUsed = 0;
            ApplyGrillePreferences(oWindow, (int)this.UserType, ref GrillePrefsUsed);
        }

        public void ApplyGrillePreferences(object oWindow, ref int GrillePrefsUsed)
        {
            ApplyGrillePreferences(oWindow, (int)this.UserType, ref GrillePrefsUsed);
        }

        public void ApplyGrillePreferences(object oWindow, int measurementType)
        {
            int GrillePrefsUsed = 0;
            ApplyGrillePreferences(oWindow, measurementType, ref GrillePrefsUsed);
        }

        /// <summary>
        /// Every overload ends here. Note that it overwrites this.UserType with measurmentType, so
        /// a call with an explicit type changes which type the parameterless overloads use later on
        /// this instance.
        /// </summary>
        public void ApplyGrillePreferences(object oWindow, int measurmentType, ref int GrillePrefsUsed)
        {
            lock (m_sLocker)
            {
                this.UserType = (ManufacturerMeasurementTypes)measurmentType;
                // oWindow must be an AWindow, or the cast throws InvalidCastException.
                // GrillePrefsUsed is passed on by reference, so DataAccessStatic updates the
                // caller's counter.
                DataAccessStatic.ApplyGrillePreferences(this.preferences, (AWindow)oWindow, ref GrillePrefsUsed, true, this.UserType);
            }
        }

        /// <summary>
        /// Unlike OperatingPath and WorkingPath, this property reads and writes its field without
        /// m_sLocker.
        /// </summary>
        public bool DebugMode
        {
            get { return debugmode; }
            set { debugmode = value; }
        }

        /// <summary>
        /// Backed by sAppPath under the lock. This is a different field from m_sAppPath, which is
        /// what AppPath exposes.
        /// </summary>
        public string OperatingPath
        {
            get
            {
                lock (m_sLocker)
                {
                    return sAppPath;
                }
            }
            set
            {
                lock (m_sLocker)
                {
                    sAppPath = value;
                }
            }
        }

        public void AddAuditRecord(string Message) {
            
            // Passes the retry object for the Centerpoint connection type, together with
            // m_oAppConfig, to the static overload.
            AddAuditRecord(GetSQLConnection(SQLConnectionTypes.Centerpoint), m_oAppConfig, Message);
        }

        internal static void AddAuditRecord(SqlServerRetry centerPointRetry, ParadigmPlusAppConfig appConfig, string message)
        {
            // When no Centerpoint retry object is available, the audit message is dropped
            // silently.
            if (centerPointRetry == null)
            {
                return;
            }

            // The stored procedure runs inside the retry delegate. The command timeout comes from
            // appConfig, so it has to be non-null whenever centerPointRetry is.
            centerPointRetry.ExecuteWithRetry(centerpointConn =>
                {
                    using (SqlCommand AudIns = new SqlCommand("AddAuditRecordToAudit", centerpointConn))
                    {
                        AudIns.CommandType = CommandType.StoredProcedure;
                        AudIns.CommandTimeout = appConfig.CommandTimeOut;
                        // The record ID is generated inside the delegate, so each attempt the
                        // retry helper makes uses a fresh ID.
                        AudIns.Parameters.AddWithValue("@ID", Guid.NewGuid());
                        AudIns.Parameters.AddWithValue("@UserID", Guid.Empty);
                        AudIns.Parameters.AddWithValue("@Message", message);
                        AudIns.ExecuteNonQuery();
                    }
                });
        }
 
        public int GetLeadTimeCodeValue(string LeadTimeCode)
        {
            // Looks up the value on the Centerpoint connection, using the same timeout
            // configuration as the audit call.
            return GetLeadTimeCodeValue(GetSQLConnection(SQLConnectionTypes.Centerpoint), m_oAppConfig, LeadTimeCode);
        }
        
        internal static int GetLeadTimeCodeValue(SqlServerRetry centerPointRetry, ParadigmPlusAppConfig appConfig, string leadTimeCode)
        {
            int rc = 0;
            // A null or empty code, or a missing Centerpoint connection, gives 0 without touching
            // the database. Callers therefore cannot tell these cases from a stored value of 0.
            if (String.IsNullOrEmpty(leadTimeCode) || centerPointRetry == null)
            {
                return rc;
            }

            return centerPointRetry.ExecuteWithRetry<int>(centerpointConn =>
                {
                    using (SqlCommand cmd = new SqlCommand("GetLeadTimeCodeValue", centerpointConn))
                    {
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.CommandTimeout = appConfig.CommandTimeOut;
                        cmd.Parameters.Add("@LeadTimeCode", SqlDbType.NVarChar).Value = leadTimeCode;
                        // ExecuteScalar returns the first column of the first row. That is null
                        // when there are no rows and DBNull when the value is NULL, and both cases
                        // leave rc at 0.
                        object leadTimeValue = cmd.ExecuteScalar();
                        if (leadTimeValue != null && leadTimeValue != DBNull.Value)
                        {
                            // Convert.ToInt32 accepts any convertible numeric or numeric-string
                            // result. For example, a returned "5" becomes 5, and a decimal is
                            // rounded.
                            rc = Convert.ToInt32(leadTimeValue);
                        }

                        return rc;
                    }
                });
        }
        

        /// <summary>
        /// Fully configured codes are looked up by their Guid ID, and all other codes by their Code
        /// string. Returns an empty string when nothing is found.
        /// </summary>
        public string GetQuickCodeXML(QuickCode code)
        {
            lock (m_sLocker)
            {
                string selectQuery;
                SqlCommand sc;
                string rc = "";

                using (SqlConnection oConn = GetSQLConnection())
                {
                    if (code.QuickCodeType == QuickCodeTypes.FullyConfigured)
                    {
                        if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                        {
                            sc = new SqlCommand("GetQuickCodeXML", oConn);
                            sc.CommandType = CommandType.StoredProcedure;
                            SqlParameter param = new SqlParameter("@QuickCodeID", SqlDbType.UniqueIdentifier);
                            param.Value = code.ID;
                            sc.Parameters.Add(param);

                        }
                        else
                        {
                            // The XMLComp column exists only from schema FullyConfiguredQuickCodes on. Selecting it on
                            // older schemas would fail, which is why both the query and the
                            // fallback below check the version.
                            if (this.m_eCurrentSchemaVersion >= DBSchemaVersions.FullyConfiguredQuickCodes)
                            {
                                selectQuery = 
                                    "select XML, XMLComp from FullyConfiguredQuickCodes where ID = @QuickCodeID";
                            }
                            else
                            {
                                selectQuery =
                                    "select XML from FullyConfiguredQuickCodes where ID = @QuickCodeID";
                            }

                            
                            sc = new SqlCommand(selectQuery, oConn);
                            sc.CommandType = CommandType.Text;
                            sc.Parameters.AddWithValue("@QuickCodeID", code.ID);
                        }
                            

                        using (SqlDataReader dr = sc.ExecuteReader(CommandBehavior.CloseConnection))
                        {

                            // Every row is read, and each non-null value overwrites rc, so if the
                            // query returns several rows the last usable one wins.
                            while (dr.Read())
                            {
                                // Plain XML takes priority, and the compressed column is read only
                                // when XML is NULL. At WebConfiguratorSP or later, the procedure must return a
                                // column named XML, and also XMLComp if XML can be NULL.
                                if (dr["XML"] != DBNull.Value)
                                {
                                    rc = (string)dr["XML"];
                                }
                                else if (this.m_eCurrentSchemaVersion >= DBSchemaVersions.FullyConfiguredQuickCodes && dr["XMLComp"] != DBNull.Value)
                                {
                                    // Zip.UnZipData turns the compressed bytes straight into the
                                    // XML string.
                                    rc = Zip.UnZipData((byte[])dr["XMLComp"]);
                                }
                            }
                        }
                    }
                    else
                    {
                        if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                        {
                            sc = new SqlCommand("GetQuickCodeXMLNotFullyConfigured", oConn);
                            sc.CommandType = CommandType.StoredProcedure;
                            SqlParameter param = new SqlParameter("@QuickCode", SqlDbType.VarChar, 50);
                            param.Value = code.Code;
                            sc.Parameters.Add(param);

                        }
                        else
                        {
                            selectQuery =
                                "select xml from WindowsetStandards where QuickCode = @QuickCode";
                            sc = new SqlCommand(selectQuery, oConn);
                            sc.CommandType = CommandType.Text;
                            // A null Code is sent as DBNull, so the parameter is still supplied. A
                            // NULL comparison in the WHERE clause matches no rows.
                            sc.Parameters.AddWithValue("@QuickCode", (object)code.Code ?? DBNull.Value);
                        }

                        // ExecuteScalar gives null when no row matches, which leaves rc empty. A
                        // NULL xml value comes back as DBNull, and Convert.ToString turns that
                        // into an empty string.
                        object xmlVal = sc.ExecuteScalar();
                        if (xmlVal != null)
                        {
                            rc = Convert.ToString(xmlVal);
                        }
                    }
                }
                return rc;
            }
        }

        /// <summary>
        /// Returns null when the code is null, when the schema is older than ProductSelectionQuickCodesAndImages, or when no
        /// drawing is stored. Otherwise it returns a MemoryStream of the decompressed bytes, which
        /// the caller owns.
        /// </summary>
        public Stream GetQuickCodeDrawing(QuickCode oQCode)
        {
            Stream drawing = null;
            // The null and schema checks run before the lock, so these cases skip the database
            // entirely and return null.
            if (oQCode != null && this.m_eCurrentSchemaVersion >= DBSchemaVersions.ProductSelectionQuickCodesAndImages)
            {
                lock (m_sLocker)
                {
                    SqlCommand sc;
                    using (SqlConnection oConn = GetSQLConnection())
                    {
                        if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                        {
                            sc = new SqlCommand("GetQuickCodeDrawing", oConn);
                            sc.CommandType = CommandType.StoredProcedure;
                            // The procedure's parameter must carry exactly the name used here, or
                            // the call fails.
                            SqlParameter param = new SqlParameter("@QickCodeID", SqlDbType.UniqueIdentifier);
                            param.Value = oQCode.ID;
                            sc.Parameters.Add(param);
                        }
                        else
                        {
                            sc = new SqlCommand("SELECT Drawing FROM FullyConfiguredQuickCodes WHERE ID = @QuickCodeID", oConn);
                            sc.CommandType = CommandType.Text;
                            sc.Parameters.AddWithValue("@QuickCodeID", oQCode.ID);
                        }

                        using (SqlDataReader dr = sc.ExecuteReader(CommandBehavior.CloseConnection))
                        {
                            // Only the first row is read. Any further rows returned for the same
                            // ID are ignored.
                            if (dr.Read())
                            {
                                if (dr["Drawing"] != DBNull.Value)
                                {
                                    byte[] compresseddata = (byte[])dr["Drawing"];
                                    // An empty byte array is treated the same as a missing drawing
                                    // and returns null, not an empty stream.
                                    if (compresseddata != null && compresseddata.Length > 0)
                                    {
                                        drawing = new MemoryStream(Zip.UnZipDataByte(compresseddata));
                                    }
                                }
                            }
                        }
                    }
                }
            }

            return drawing;
        }

        /// <summary>
        /// Backed by sBasePath and guarded by m_sLocker. The plain path properties that follow use
        /// no lock.
        /// </summary>
        public string WorkingPath
        {
            get
            {
                lock (m_sLocker)
                {
                    return sBasePath;
                }
            }
            set
            {
                lock (m_sLocker)
                {
                    sBasePath = value;
                }
            }
        }

        public string AppPath
        {
            get
            {
                return m_sAppPath;
            }
            set
            {
                m_sAppPath = value;
            }
        }
        public string AppMDBPath
        {
            get
            {
                return m_sAppMDBPath;
            }
            set
            {
                m_sAppMDBPath = value;
            }
        }

        public string ConfiguratorPath
        {
            get
            {
                return m_sConfiguratorPath;
            }
            set
            {
                m_sConfiguratorPath = value;
            }
        }

        public string AppImagesPath
        {
            get
            {
                return m_sAppImagesPath;
            }
            set
            {
                m_sAppImagesPath = value;
            }
        }

        public string ConfiguratorImagesPath
        {
            get
            {
                return m_sConfiguratorImagesPath;
            }
            set
            {
                m_sConfiguratorImagesPath = value;
            }
        }

        public string PKPath
        {
            get
            {
                return m_sPKPath;
            }
            set
            {
                m_sPKPath = value;
            }
        }

        public string PKMDBPath
        {
            get
            {
                return m_sPKMDBPath;
            }
            set
            {
                m_sPKMDBPath = value;
            }
        }

        /// <summary>
        /// Read-only view of sDataBaseLocation. Nothing in these members assigns it.
        /// </summary>
        public string ConnectionString
        {
            get
            {
                return sDataBaseLocation;
            }
        }

        public clsUser UserObject
        {
            get
            {
                return oUser;
            }
        }

        /// <summary>
        /// The getter and the setter both lock. The setter also registers the new path with
        /// PrivateBinPathManager while still holding the lock, so every assignment, including a
        /// repeat of the same value, makes that call.
        /// </summary>
        public string AppDomainPrivatePath
        {
            get { lock (m_sLocker)
                  {
                    return privatepath; 
                  }
            }
            set { lock (m_sLocker)
                  {
                    privatepath = value;
                    PrivateBinPathManager.AddPrivateBinPath(privatepath);
                  }
            }
        }
        #endregion


        /// <summary>
        /// Opens a connection under the lock and lets the private overload run the count on it.
        /// </summary>
        public int GetWindowSetInclusionCount(int iWSID)
        {
            lock (m_sLocker)
            {
                using (SqlConnection oConn = GetSQLConnection())
                {
                    return GetWindowSetInclusionCount(iWSID, oConn);
                }
            }
        }

        /// <summary>
        /// Counts the Inclusions rows for the window set, using a stored procedure at
        /// WebConfiguratorSP or later and an inline count query before that. Returns 0 if the
        /// scalar result is null.
        /// </summary>
        private int GetWindowSetInclusionCount(int iWSID, SqlConnection pplusConn)
        {
            int rc = 0;

            using (SqlCommand sc = new SqlCommand())
            {
                sc.Connection = pplusConn;

                if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                {
                    sc.CommandText = "GetWindowSetInclusionCount";
                    sc.CommandType = CommandType.StoredProcedure;
                    SqlParameter param = new SqlParameter("@WindowSetID", SqlDbType.Int, 4);
                    param.Value = iWSID;
                    sc.Parameters.Add(param);
                }
                else
                {
                    // CommandType is left at its default, Text, for this inline query.
                    sc.CommandText = "select count(windowsetid) from Inclusions where windowsetid = @WindowSetID";
                    SqlParameter param = new SqlParameter("@WindowSetID", SqlDbType.Int);
                    param.Value = iWSID;
                    sc.Parameters.Add(param);
                }
                
                // A count query always returns a row. The null check only matters if the stored
                // procedure returns no result set.
                object cntVal = sc.ExecuteScalar();
                if (cntVal != null)
                {
                    rc = Convert.ToInt32(cntVal);
                }
            }
            return rc;

        }

        /// <summary>
        /// Returns the window set's group IDs as boxed Guids. Unlike GetStandardGroups, no catch is
        /// present, so a database error propagates to the caller.
        /// </summary>
        public ArrayList GetWindowSetStandardGroups(int iWindowSetID)
        {
            lock (m_sLocker)
            {
                SqlCommand sc;
                ArrayList rc = new ArrayList();

                using (SqlConnection oConn = GetSQLConnection())
                {
                    if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                    {
                        sc = new SqlCommand("GetWindowSetStandardGroups", oConn);
                        sc.CommandType = CommandType.StoredProcedure;
                        SqlParameter param = new SqlParameter("@WindowSetID", SqlDbType.Int);
                        param.Value = iWindowSetID;
                        sc.Parameters.Add(param);
                    }
                    else
                    {
                        sc = new SqlCommand("select GroupID from WindowSetStandardGroup where WindowSetID = @WindowSetID", oConn);
                        sc.CommandType = CommandType.Text;
                        sc.Parameters.AddWithValue("@WindowSetID", iWindowSetID);
                    }

                    using (SqlDataReader dr = sc.ExecuteReader(CommandBehavior.CloseConnection))
                    {
                        while (dr.Read())
                        {
                            // The first column must be a non-null uniqueidentifier, or the cast
                            // throws.
                            rc.Add((Guid)dr[0]);
                        }
                    }
                }
                return rc;
            }
        }

        /// <summary>
        /// Returns the window's group IDs as boxed Guids. Any error is swallowed by the empty
        /// catch, so a failure gives an empty or partly filled list instead of an exception.
        /// </summary>
        public ArrayList GetStandardGroups(int iWindowID)
        {
            lock (m_sLocker)
            {
                SqlCommand sc;
                ArrayList rc = new ArrayList();
                try
                {
                    using (SqlConnection oConn = GetSQLConnection())
                    {
                        if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                        {
                            sc = new SqlCommand("GetWindowStandardGroups", oConn);
                            sc.CommandType = CommandType.StoredProcedure;
                            SqlParameter param = new SqlParameter("@WindowID", SqlDbType.Int);
                            param.Value = iWindowID;
                            sc.Parameters.Add(param);
                        }
                        else
                        {
                            sc = new SqlCommand(
                                "select GroupID from WindowStandardGroups where WindowID = @WindowID", oConn);
                            sc.CommandType = CommandType.Text;
                            sc.Parameters.AddWithValue("@WindowID", iWindowID);
                        }

                        using (SqlDataReader dr = sc.ExecuteReader(CommandBehavior.CloseConnection))
                        {
                            // When there are no rows the loop would not run anyway, so HasRows
                            // changes nothing about the result.
                            if (dr.HasRows)
                            {
                                while (dr.Read())
                                {
                                    rc.Add((Guid)dr[0]);
                                }
                            }
                        }
                    }
                }
                catch { }
                return rc;
            }
        }

        /// <summary>
        /// Declared to return ZALDETIAArrayList3 but built as a QuickCodeList, so QuickCodeList must
        /// convert to or derive from that type.
        /// </summary>
        public ZALDETIAArrayList3 GetAllQuickCodes()
        {
            // No lock is taken. The retry helper supplies the connection, and DataAccessStatic
            // builds the list from it.
            return m_Retry.ExecuteWithRetry<QuickCodeList>(pplusConn =>
                {
                    return DataAccessStatic.GetAllQuickCodes(this, pplusConn);
                });
        }
    }
}
