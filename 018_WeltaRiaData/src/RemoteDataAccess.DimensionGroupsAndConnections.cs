using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using System.Runtime.Remoting;
using System.Security.Cryptography;
using System.Text;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.ProductGroups;
using WeltaRia;
using ParadigmSqlRetry = FENMERO.ParadigmSqlRetry;

namespace WeltaRia.Data
{
    public partial class RemoteDataAccess : IInternalDataAccess, IAppDataAccess, IDataAccess, ICloneable, IDisposable
    {
        /// <summary>
        /// Gets the current PricingVersion.
        /// </summary>
        /// <value>
        /// The PricingVersion.
        /// </value>
        public PricingVersions PricingVersion
        {
            get { return m_ePricingVersion; }
            set { m_ePricingVersion = value; }
        }

        /// <summary>
        /// Gets the current <see cref="Brand"/> that is being used when executing against the database.
        /// </summary>
        /// <value>
        /// The current BrandID.
        /// </value>
        public int CurrentBrandID
        {
            get { return m_iCurrentBrandID;}
        }

        #region Dividers
        [Obsolete]
        public List<KeyValuePair<int, string>> GetCSDetailInfo(int windowID, int shapeID)
        {
            return new List<KeyValuePair<int, string>>();
        }

        #endregion

         #region Schema

         public DBSchemaVersions CurrentSchemaVersion
         {
             get { return m_eCurrentSchemaVersion; }
         }

         #endregion

        #region ItemMasters

        public ItemMasterExtract GetItemMasterExtract(string Code)
        {
            // Before schema 3.0 there is no item master table, so this returns null.
            if (m_eCurrentSchemaVersion < DBSchemaVersions.ItemMasterExtracts)
                return null;

            ItemMasterExtract imm = null;

            StringBuilder itemMaster = null;
            itemMaster = new StringBuilder();

            SqlCommand cmdLocal;
            using (SqlConnection cn = GetSQLConnection())
            {

                if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                {
                    cmdLocal = new SqlCommand("GetItemMasterExtract", cn);
                    cmdLocal.CommandType = CommandType.StoredProcedure;

                    SqlParameter sqlParam = new SqlParameter("@Code", System.Data.SqlDbType.VarChar, 100);
                    // The stored procedure path sends the code through the quote-sanitising
                    // helper, while the inline path below sends the raw code. The two paths can
                    // therefore match differently for codes that contain quotes.
                    sqlParam.Value = SQLHelper.MakeSQLStatementSafeQuotesAllowed(Code);

                    cmdLocal.Parameters.Add(sqlParam);
                }
                else
                {
                    itemMaster.AppendLine("SELECT IME.ID, IME.Code, IME.Cost, IME.LaborCost, IME.OverheadCost, IME.Volume,");
                    itemMaster.AppendLine("IME.Weight, IME.WasteFactor, IME.SpecialOrder, IME.GroupID, IGE.Name");
                    itemMaster.AppendLine("FROM ItemMasterExtracts AS IME ");
                    itemMaster.AppendLine("INNER JOIN ItemGroupExtracts AS IGE ON IME.GroupID = IGE.GroupID");
                    itemMaster.Append("WHERE IME.Code = @Code");

                    cmdLocal = new SqlCommand(itemMaster.ToString(), cn);
                    cmdLocal.Parameters.Add(new SqlParameter("@Code", System.Data.SqlDbType.VarChar) { Value = (object)Code ?? DBNull.Value });

                }
                using (SqlDataReader rs = cmdLocal.ExecuteReader())
                {

                    // Only the first row is used; the break below stops the loop. If no row is
                    // found, the result is null.
                    while (rs.Read())
                    {
                        imm = new ItemMasterExtract();
                        imm.Code = rs["Code"].ToString();
                        // Parse goes through the string form and the current culture, so NULL
                        // columns or a culture with a comma decimal separator throw here.
                        imm.Cost = float.Parse(rs["Cost"].ToString());
                        imm.GroupID = int.Parse(rs["GroupID"].ToString());
                        imm.GroupName = rs["Name"].ToString();
                        imm.ID = int.Parse(rs["ID"].ToString());
                        imm.LaborCost = float.Parse(rs["LaborCost"].ToString());
                        imm.OverheadCost = float.Parse(rs["OverheadCost"].ToString());
                        imm.SpecialOrder = bool.Parse(rs["SpecialOrder"].ToString());
                        imm.Volume = float.Parse(rs["Volume"].ToString());
                        imm.WasteFactor = float.Parse(rs["WasteFactor"].ToString());
                        imm.Weight = float.Parse(rs["Weight"].ToString());

                        // Field1 and Field2 exist only from ExtraFields (80), as the local read has them; older
                        // schemas get empty strings rather than null.
                        if (m_eCurrentSchemaVersion >= DBSchemaVersions.ExtraFields)
                        {
                            imm.ExtraField1 = rs["Field1"] != DBNull.Value ? rs["Field1"].ToString() : string.Empty;
                            imm.ExtraField2 = rs["Field2"] != DBNull.Value ? rs["Field2"].ToString() : string.Empty;
                        }
                        else 
                        {
                            imm.ExtraField1 = string.Empty;
                            imm.ExtraField2 = string.Empty;
                        }
                        break;
                    }

                }
            }
            return imm;
        }

        #endregion

        #region DimensionGroups

        public DimensionGroup GetWindowDimensionGroup()
        {
            //if we have a cached one, use it
            if (m_oCachedWindowDimensionGroup != null)
            {
                // A clone is returned so callers cannot change the cached instance.
                return m_oCachedWindowDimensionGroup.Clone();

            }
            else
            {
                //otherwise build up a new one and cache it
                using (SqlConnection cn = GetSQLConnection())
                {
                    return GetWindowDimensionGroup(cn);
                }
            }
        }


        private DimensionGroup GetWindowDimensionGroup(SqlConnection pplusConn)
        {
            //don't hit the db if we already have it
            if (m_oCachedWindowDimensionGroup != null)
            {
                return m_oCachedWindowDimensionGroup.Clone();

            }

            //otherwise build up a new one and cache it or error
            DimensionGroup oWindowDimensionGroup = new DimensionGroup();
            //default values in case of DB errors or whatnot
            oWindowDimensionGroup.BackendName = "Dimensions";
            // These defaults are kept when the schema is older than 3.3 or the table has no rows.
            oWindowDimensionGroup.CurrentState = ExpandedState.Normal;
            oWindowDimensionGroup.DisplayName = "Dimensions";
            oWindowDimensionGroup.GroupID = 1; //it's always group 1, but just in case that would ever change in the DB again...

            //first we'll need to figure out which group we even want to display.
            //we need to do the version check here as previous schemas don't have this information
            if (m_eCurrentSchemaVersion >= DBSchemaVersions.WindowDimensionGroups)
            {
                SqlCommand cmdLocal;
                if (m_eCurrentSchemaVersion >= DBSchemaVersions.WebConfiguratorSP)
                {
                    cmdLocal = new SqlCommand("GetWindowDimensionGroup", pplusConn);
                    cmdLocal.CommandType = CommandType.StoredProcedure;
                }
                else
                {
                    StringBuilder query = new StringBuilder();
                    query.Append("SELECT TOP 1 * FROM WindowDimensionGroups ");

                    cmdLocal = new SqlCommand(query.ToString(), pplusConn);
                    cmdLocal.CommandType = CommandType.Text;
                }

                using (SqlDataReader rs = cmdLocal.ExecuteReader())
                {
                    while (rs.Read())
                    {
                        if (rs["GroupID"] != DBNull.Value)
                        {
                            oWindowDimensionGroup.GroupID = int.Parse(rs["GroupID"].ToString());
                        }
                        if (rs["DisplayName"] != DBNull.Value)
                        {
                            oWindowDimensionGroup.DisplayName = DataAccessStatic.Translate(Convert.ToString(rs["DisplayName"]), TranslationTables.WindowDimensionGroups, oWindowDimensionGroup.GroupID.ToString(), "DisplayName", m_bEnableTranslator, m_oTranslator);
                        }
                        // BackendName and GroupOrder are overwritten without a NULL check. A NULL
                        // GroupOrder makes int.Parse throw.
                        oWindowDimensionGroup.BackendName = Convert.ToString(rs["BackendName"]);
                        oWindowDimensionGroup.GroupOrder = int.Parse(Convert.ToString(rs["GroupOrder"]));
                        // The cast requires DefaultExpandedState to be a tinyint column; any other
                        // type throws here.
                        oWindowDimensionGroup.CurrentState = (ExpandedState)Enum.ToObject(typeof(ExpandedState), (byte)rs["DefaultExpandedState"]);
                    }
                }
            }

            // The defaults are cached too, so an older schema or empty table is never queried
            // again for the life of this instance.
            m_oCachedWindowDimensionGroup = oWindowDimensionGroup.Clone();
            return oWindowDimensionGroup;
        }

        #endregion
        public WrappingQAGroup GetWrappingQAGroup()
        {
            //if we have a cached one, use it
            if (m_oCachedWrappingQAGroup != null)
            {
                // The WrappingQAGroup is cached the same way as the dimension group: the cache
                // holds a clone, and callers get clones.
                return m_oCachedWrappingQAGroup.Clone();
            }
            
                //otherwise build up a new one and cache it
                using (SqlConnection cn = GetSQLConnection())
                {
                    return GetWrappingQAGroup(cn);
                }
        }

        private WrappingQAGroup GetWrappingQAGroup(SqlConnection pplusConn)
        {
            //don't hit the db if we already have it
            if (m_oCachedWrappingQAGroup != null)
            {
                return m_oCachedWrappingQAGroup.Clone();
            }

            //otherwise build up a new one and cache it or error
            WrappingQAGroup oWrappingQAGroup = new WrappingQAGroup();
            //default values in case of DB errors or whatnot
            oWrappingQAGroup.BackendName = "WrappingQAGroup";
            oWrappingQAGroup.CurrentState = ExpandedState.Normal;
            oWrappingQAGroup.GroupID = 1; //it's always group 1, but just in case that would ever change in the DB again...

            //first we'll need to figure out which group we even want to display.
            //we need to do the version check here as previous schemas don't have this information
            if (m_eCurrentSchemaVersion >= DBSchemaVersions.CPDInNFRCValues)
            {
                StringBuilder query = new StringBuilder();
                query.Append("SELECT TOP 1 * FROM WrappingQAGroups ");

                SqlCommand cmdLocal = new SqlCommand(query.ToString(), pplusConn);
                cmdLocal.CommandType = CommandType.Text;

                using (SqlDataReader rs = cmdLocal.ExecuteReader())
                {
                    while (rs.Read())
                    {
                        if (rs["GroupID"] != DBNull.Value)
                        {
                            oWrappingQAGroup.GroupID = int.Parse(rs["GroupID"].ToString());
                        }
                        if (rs["DisplayName"] != DBNull.Value)
                        {
                            oWrappingQAGroup.DisplayName = DataAccessStatic.Translate(Convert.ToString(rs["DisplayName"]), TranslationTables.WrappingQAGroups, oWrappingQAGroup.GroupID.ToString(), "DisplayName", m_bEnableTranslator, m_oTranslator);
                        }
                        oWrappingQAGroup.BackendName = Convert.ToString(rs["BackendName"]);
                        oWrappingQAGroup.GroupOrder = int.Parse(Convert.ToString(rs["GroupOrder"]));
                        oWrappingQAGroup.CurrentState = (ExpandedState)Enum.ToObject(typeof(ExpandedState), (byte)rs["DefaultExpandedState"]);
                    }
                }
            }

            m_oCachedWrappingQAGroup = oWrappingQAGroup.Clone();
            return oWrappingQAGroup;
        }

        #region methods

        /// <summary>
        /// The connection comes back already open, and the caller owns it and must dispose of it.
        /// </summary>
        private SqlConnection GetSQLConnection()
        {
            SqlConnection myConnection = new SqlConnection(sDataBaseLocation);
            myConnection.Open();                                 
            return myConnection;
        }


        private ParadigmSqlRetry.SqlServer.SqlServerRetry GetSQLConnection(SQLConnectionTypes type)
        {
            switch (type)
            {
                case SQLConnectionTypes.ParadigmPlus:
                    // The shared retry module is returned, not a new one.
                    return m_Retry;

                case SQLConnectionTypes.Centerpoint:
                    // Returns null when no Centerpoint connection string is set. The branch
                    // lookups below then return their empty defaults.
                    if (!String.IsNullOrEmpty(m_sCenterPointDB))
                    {
                        return new ParadigmSqlRetry.SqlServer.SqlServerRetry(m_sCenterPointDB);
                    }
                    break;

                case SQLConnectionTypes.FENMEROSchema:
                case SQLConnectionTypes.Scheduler:
                case SQLConnectionTypes.Inventory:
                    // These types use the Centerpoint connection only when it is also a
                    // Calnovio environment. The check may update the cached flag through the
                    // ref parameter.
                    if (!String.IsNullOrEmpty(m_sCenterPointDB) &&
                        ApplicationDatabaseSchema.IsCalnovioEnvironment(m_sCenterPointDB, ref m_IsCalnovioEnvironment))
                    {
                        // Use Centerpoint Prime
                        return new ParadigmSqlRetry.SqlServer.SqlServerRetry(m_sCenterPointDB);
                    }
                    break;
            }
            return null;
        }

        private ParadigmSqlRetry.SqlServer.SqlServerRetry CreateRetryModule()
        {
            return CreateRetryModule(sDataBaseLocation);
        }

        private ParadigmSqlRetry.SqlServer.SqlServerRetry CreateRetryModule(string connectionString)
        {
            return new ParadigmSqlRetry.SqlServer.SqlServerRetry(connectionString);
        }

        /// <summary>
        /// Use this to lookup the ShippingBranchID by name instead of using the physical GUID to attempt to shut up the "Deprecated" warnings in Visual Studio
        /// </summary>
        /// <param name="branchName"></param>
        /// <returns></returns>
        public Guid GetShippingBranchID(string branchName)
        {
            return GetShippingBranchID(GetSQLConnection(SQLConnectionTypes.Centerpoint), m_oAppConfig, branchName);
        }

        internal static Guid GetShippingBranchID(ParadigmSqlRetry.SqlServer.SqlServerRetry centerPointRetry, ParadigmPlusAppConfig appConfig, string branchName)
        {
            Guid gRc = Guid.Empty;
            // An empty name or missing connection returns Guid.Empty without touching the
            // database.
            if (!String.IsNullOrEmpty(branchName) && centerPointRetry != null)
            {
                centerPointRetry.ExecuteWithRetry(centerpointConn =>
                {
                    SqlCommand cmd = new SqlCommand("GetShippingBranchID", centerpointConn) { CommandType = CommandType.StoredProcedure, CommandTimeout = appConfig.CommandTimeOut };
                    // Names longer than 20 characters are truncated by the parameter size before
                    // they reach the procedure.
                    SqlParameter param1 = new SqlParameter("@Name", SqlDbType.NVarChar, 20);
                    param1.Value = branchName;
                    cmd.Parameters.Add(param1);
                    Object localRc = cmd.ExecuteScalar();
                    // A NULL result from the procedure comes back as DBNull, not null, and the
                    // Guid cast throws on it.
                    if (localRc != null)
                    {
                        gRc = (Guid)localRc;
                    }
                });
            }
            return gRc;
        }

        /// <summary>
        /// Use this to lookup the name of the shipping branch provided.
        /// </summary>
        /// <param name="id">The ID of the shipping branch you would like the name for.</param>
        /// <returns>The name of the shipping branch associated with the given ID, or String.Empty if the ID provided is Guid.Empty.</returns>
        public string GetShippingBranchName(Guid id)
        {
            return GetShippingBranchName(GetSQLConnection(SQLConnectionTypes.Centerpoint), m_oAppConfig, id);
        }

        internal static string GetShippingBranchName(ParadigmSqlRetry.SqlServer.SqlServerRetry centerPointRetry, ParadigmPlusAppConfig appConfig, Guid id)
        {
            string sRc = String.Empty;
            // Guid.Empty or a missing connection gives String.Empty with no query.
            if (id != Guid.Empty && centerPointRetry != null)
            {
                centerPointRetry.ExecuteWithRetry(centerpointConn =>
                {
                    SqlCommand cmd = new SqlCommand("GetShippingBranchName", centerpointConn) { CommandType = CommandType.StoredProcedure, CommandTimeout = appConfig.CommandTimeOut };
                    SqlParameter param1 = new SqlParameter("@ShippingID", SqlDbType.UniqueIdentifier);
                    param1.Value = id;
                    cmd.Parameters.Add(param1);
                    // A DBNull result is converted to an empty string by Convert.ToString.
                    Object localRc = cmd.ExecuteScalar();
                    if (localRc != null)
                    {
                        sRc = Convert.ToString(localRc);
                    }
                });
            }
            return sRc;
        }

        #endregion

        #region EntryDoorQuestions

        /// <summary>
        /// Gets the window entry door questions.
        /// </summary>
        /// <param name="window">The window to be loaded by <see cref="ZALDETIA.CommonLibrary.DataProviderType.sp"/></param>
        /// <returns></returns>
        public List<Question> GetWindowEntryDoorQuestions(object window)
        {
            // The query runs through the shared retry module, so transient failures may run it
            // more than once.
            return m_Retry.ExecuteWithRetry(connection =>
            {
                return DataAccessStatic.GetWindowEntryDoorQuestions(connection, null, m_eCurrentSchemaVersion, (AWindow)window, m_oCache, m_oCacheSettings);
            });
        }


        /// <summary>
        /// Gets a collection of entry door questions.
        /// </summary>
        /// <returns></returns>
        public Dictionary<EntryDoorQuestion, Question> GetEntryDoorQuestions(object window)
        {
            return m_Retry.ExecuteWithRetry(connection =>
            {
                return DataAccessStatic.GetEntryDoorQuestions(connection, null, m_eCurrentSchemaVersion, (AWindow)window, m_oCache, m_oCacheSettings);
            });
        }

        /// <summary>
        /// Gets the entry door questions at a given level.
        /// </summary>
        /// <param name="level">The level to get the question IDs for.</param>
        [Obsolete("No longer supported without a Window object parameter.", true)]
        public QuestionList GetEntryDoorQuestions(EntryDoorQuestionCategories level)
        {
            // This is marked obsolete as an error, so no compiled caller can reach it.
            return GetEntryDoorQuestions(null, level);
        }

        /// <summary>
        /// Gets the entry door questions at a given level.
        /// </summary>
        /// <param name="level">The level to get the question IDs for.</param>
        /// <param name="loadAnswers"><c>true</c> if the Question should load answers; otherwise, <c>false</c>.</param>
        [Obsolete("No longer supported without a Window object parameter.", true)]
        public QuestionList GetEntryDoorQuestions(EntryDoorQuestionCategories level, bool loadAnswers)
        {
            return GetEntryDoorQuestions(null, level, loadAnswers);
        }

        /// <summary>
        /// Gets the entry door questions at a given level.
        /// </summary>
        /// <param name="window">The window to be loaded by <see cref="ZALDETIA.CommonLibrary.DataProviderType.sp"/></param>
        /// <param name="level">The level to get the question IDs for.</param>
        public QuestionList GetEntryDoorQuestions(object window, EntryDoorQuestionCategories level)
        {
            // Answers are not loaded by default.
            return GetEntryDoorQuestions(window, level, false);
        }

        /// <summary>
        /// Gets the entry door questions at a given level.
        /// </summary>
        /// <param name="window">The window to be loaded by <see cref="ZALDETIA.CommonLibrary.DataProviderType.sp"/></param>
        /// <param name="level">The level to get the question IDs for.</param>
        /// <param name="loadAnswers"><c>true</c> if the Question should load answers; otherwise, <c>false</c>.</param>
        public QuestionList GetEntryDoorQuestions(object window, EntryDoorQuestionCategories level, bool loadAnswers)
        {
            return m_Retry.ExecuteWithRetry(connection =>
            {
                // loadAnswers is not passed on to the static call.
                return DataAccessStatic.GetEntryDoorQuestions(connection, null, m_eCurrentSchemaVersion, (AWindow)window, level, m_oCache, m_oCacheSettings);
            });
        }

        /// <summary>
        /// Gets the entry door main glass question.
        /// </summary>
        [Obsolete("No longer supported without a Window object parameter.", true)]
        public Question GetEntryDoorMainGlassQuestion()
        {
            return GetEntryDoorMainGlassQuestion(null);
        }

        /// <summary>
        /// Gets the entry door main glass question.
        /// </summary>
        /// <param name="loadAnswers"><c>true</c> if the Question should load answers; otherwise, <c>false</c>.</param>
        [Obsolete("No longer supported without a Window object parameter.", true)]
        public Question GetEntryDoorMainGlassQuestion(bool loadAnswers)
        {
            return GetEntryDoorMainGlassQuestion(null, loadAnswers);
        }
        #endregion
    }
}
