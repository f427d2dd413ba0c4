/*
 * Covers three groups of lookups for the remote data access class: item master part fields read
 * from one stored procedure each on the inventory connection, workstation routing read from the
 * scheduler connection, and sign super graphics catalog lists read with inline SQL. Most public
 * lookups forward to an internal static overload that takes the retry wrapper and the app config.
 * That overload sets a default result, fills it inside ExecuteWithRetry, and returns the default
 * through ?? when the wrapper is null. Most SG list methods lock m_sLocker and open a connection
 * per call. They swallow errors and return whatever list was built. Helpers cover schema-version
 * caching, an effective-date fallback and typed parameter creation.
 */
#region

using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlServerCe;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Scheduling;
using WeltaRia.Data.Cache;
using FENMERO.ParadigmSqlRetry.SqlServer;

#endregion

namespace WeltaRia.Data;

public partial class RemoteDataAccess : IInternalDataAccess
{
    /// <summary>
    /// Runs GetItemMasterPartNextSize with the group name and starting size and returns column 0 of
    /// the first row as a string. When no row comes back, or inventoryRetry is null, the result is
    /// the empty string.
    /// </summary>
    internal static string GetItemMasterPartNextSize(SqlServerRetry inventoryRetry,
        ParadigmPlusAppConfig appConfig,
        string GroupName,
        double StartingSize)
    {
        // rc is both the value the lambda fills and the fallback that ?? returns when
        // inventoryRetry is null or ExecuteWithRetry yields null.
        var rc = "";

        return inventoryRetry?.ExecuteWithRetry(inventoryConn =>
        {
            using (var oCom = new SqlCommand("GetItemMasterPartNextSize", inventoryConn))
            {
                CreateParams(oCom, "@GroupName", SqlDbType.VarChar, GroupName);
                CreateParams(oCom, "@StartingSize", SqlDbType.Float, StartingSize);
                oCom.CommandType = CommandType.StoredProcedure;
                oCom.CommandTimeout = appConfig.CommandTimeOut;
                using (var oDR = oCom.ExecuteReader())
                {
                    // Only the first row is read even if the procedure returns several. GetString
                    // throws if that column is DBNull or is not a string.
                    if (oDR.Read())
                        rc = oDR.GetString(0);
                }
            }

            return rc;
        }) ?? rc;
    }

    /// <summary>
    /// Resolves the inventory connection's retry wrapper and the instance config, then forwards all
    /// arguments to the five-argument static overload.
    /// </summary>
    public string GetItemMasterPartNextSize(string GroupName, double StartingSize, string LocationCode)
    {
        return GetItemMasterPartNextSize(GetSQLConnection(SQLConnectionTypes.Inventory),
            m_oAppConfig,
            GroupName,
            StartingSize,
            LocationCode);
    }

    internal static string GetItemMasterPartNextSize(SqlServerRetry inventoryRetry,
        ParadigmPlusAppConfig appConfig,
        string GroupName,
        double StartingSize,
        string LocationCode)
    {
        var rc = "";

        return inventoryRetry?.ExecuteWithRetry(inventoryConn =>
        {
            using (var oCom = new SqlCommand("GetItemMasterPartNextSize", inventoryConn))
            {
                CreateParams(oCom, "@GroupName", SqlDbType.VarChar, GroupName);
                CreateParams(oCom, "@StartingSize", SqlDbType.Float, StartingSize);
                oCom.CommandType = CommandType.StoredProcedure;
                oCom.CommandTimeout = appConfig.CommandTimeOut;
                using (var oDR = oCom.ExecuteReader())
                {
                    if (oDR.Read())
                        rc = oDR.GetString(0);
                }
            }

            return rc;
        }) ?? rc;
    }

    /// <summary>
    /// Forwards Code to the static overload with the inventory retry wrapper and the instance
    /// config.
    /// </summary>
    public double GetItemMasterPartWeight(string Code)
    {
        return GetItemMasterPartWeight(GetSQLConnection(SQLConnectionTypes.Inventory), m_oAppConfig, Code);
    }

    internal static double GetItemMasterPartWeight(SqlServerRetry inventoryRetry,
        ParadigmPlusAppConfig appConfig,
        string Code)
    {
        // -1.0 means "no value": for example, a code with no matching row leaves rc at -1.0, and a
        // null inventoryRetry returns it through ??.
        var rc = -1.0d;

        return inventoryRetry?.ExecuteWithRetry(inventoryConn =>
        {
            using (var oCom = new SqlCommand("GetItemMasterPartWeight", inventoryConn))
            {
                CreateParams(oCom, "@Code", SqlDbType.VarChar, Code);
                oCom.CommandType = CommandType.StoredProcedure;
                oCom.CommandTimeout = appConfig.CommandTimeOut;
                using (var oDR = oCom.ExecuteReader())
                {
                    if (oDR.Read())
                        rc = Convert.ToDouble(oDR[0]);
                }

                return rc;
            }
        }) ?? rc;
    }

    /// <summary>
    /// Forwards Code to the static overload with the inventory retry wrapper and the instance
    /// config.
    /// </summary>
    public double GetItemMasterPartCost(string Code)
    {
        return GetItemMasterPartCost(GetSQLConnection(SQLConnectionTypes.Inventory), m_oAppConfig, Code);
    }

    /// <summary>
    /// Same pattern as the weight lookup, against GetItemMasterPartCost: first row, column 0,
    /// converted to double, with -1.0 when there is no row or no retry wrapper.
    /// </summary>
    internal static double GetItemMasterPartCost(SqlServerRetry inventoryRetry,
        ParadigmPlusAppConfig appConfig,
        string Code)
    {
        var rc = -1.0;

        return inventoryRetry?.ExecuteWithRetry(inventoryConn =>
        {
            using (var oCom = new SqlCommand("GetItemMasterPartCost", inventoryConn))
            {
                CreateParams(oCom, "@Code", SqlDbType.VarChar, Code);
                oCom.CommandType = CommandType.StoredProcedure;
                oCom.CommandTimeout = appConfig.CommandTimeOut;
                using (var oDR = oCom.ExecuteReader())
                {
                    if (oDR.Read())
                        rc = Convert.ToDouble(oDR[0]);
                }

                return rc;
            }
        }) ?? rc;
    }

    /// <summary>
    /// Forwards Code to the static overload with the inventory retry wrapper and the instance
    /// config.
    /// </summary>
    public string GetItemMasterPartDescription(string Code)
    {
        return GetItemMasterPartDescription(GetSQLConnection(SQLConnectionTypes.Inventory), m_oAppConfig, Code);
    }

    /// <summary>
    /// Returns the description string from column 0 of the first row, or the empty string when
    /// there is no row or inventoryRetry is null.
    /// </summary>
    internal static string GetItemMasterPartDescription(SqlServerRetry inventoryRetry,
        ParadigmPlusAppConfig appConfig,
        string Code)
    {
        var rc = "";

        return inventoryRetry?.ExecuteWithRetry(inventoryConn =>
        {
            using (var oCom = new SqlCommand("GetItemMasterPartDescription", inventoryConn))
            {
                CreateParams(oCom, "@Code", SqlDbType.VarChar, Code);
                oCom.CommandType = CommandType.StoredProcedure;
                oCom.CommandTimeout = appConfig.CommandTimeOut;
                using (var oDR = oCom.ExecuteReader())
                {
                    if (oDR.Read())
                        rc = oDR.GetString(0);
                }
            }

            return rc;
        }) ?? rc;
    }

    /// <summary>
    /// Forwards Code to the static overload with the inventory retry wrapper and the instance
    /// config.
    /// </summary>
    public double GetItemMasterPartVolume(string Code)
    {
        return GetItemMasterPartVolume(GetSQLConnection(SQLConnectionTypes.Inventory), m_oAppConfig, Code);
    }

    internal static double GetItemMasterPartVolume(SqlServerRetry inventoryRetry,
        ParadigmPlusAppConfig appConfig,
        string Code)
    {
        var rc = -1.0;

        return inventoryRetry?.ExecuteWithRetry(inventoryConn =>
        {
            using (var oCom = new SqlCommand("GetItemMasterPartVolume", inventoryConn))
            {
                CreateParams(oCom, "@Code", SqlDbType.VarChar, Code);
                oCom.CommandType = CommandType.StoredProcedure;
                oCom.CommandTimeout = appConfig.CommandTimeOut;
                using (var oDR = oCom.ExecuteReader())
                {
                    if (oDR.Read())
                        rc = Convert.ToDouble(oDR[0]);
                }
            }

            return rc;
        }) ?? rc;
    }

    /// <summary>
    /// Forwards Code to the static overload with the inventory retry wrapper and the instance
    /// config.
    /// </summary>
    public string GetItemMasterAdditionalField1(string Code)
    {
        return GetItemMasterAdditionalField1(GetSQLConnection(SQLConnectionTypes.Inventory), m_oAppConfig, Code);
    }

    /// <summary>
    /// Returns column 0 of the first row from GetItemMasterAdditionalField1 as a string, or the
    /// empty string when there is no row or no retry wrapper.
    /// </summary>
    internal static string GetItemMasterAdditionalField1(SqlServerRetry inventoryRetry,
        ParadigmPlusAppConfig appConfig,
        string Code)
    {
        var rc = "";

        return inventoryRetry?.ExecuteWithRetry(inventoryConn =>
        {
            using (var oCom = new SqlCommand("GetItemMasterAdditionalField1", inventoryConn))
            {
                CreateParams(oCom, "@Code", SqlDbType.VarChar, Code);
                oCom.CommandType = CommandType.StoredProcedure;
                oCom.CommandTimeout = appConfig.CommandTimeOut;
                using (var oDR = oCom.ExecuteReader())
                {
                    if (oDR.Read())
                        rc = oDR.GetString(0);
                }
            }

            return rc;
        }) ?? rc;
    }

    /// <summary>
    /// Forwards Code to the static overload with the inventory retry wrapper and the instance
    /// config.
    /// </summary>
    public string GetItemMasterAdditionalField2(string Code)
    {
        return GetItemMasterAdditionalField2(GetSQLConnection(SQLConnectionTypes.Inventory), m_oAppConfig, Code);
    }

    /// <summary>
    /// Same shape as the AdditionalField1 lookup, calling GetItemMasterAdditionalField2 instead.
    /// </summary>
    internal static string GetItemMasterAdditionalField2(SqlServerRetry inventoryRetry,
        ParadigmPlusAppConfig appConfig,
        string Code)
    {
        var rc = "";

        return inventoryRetry?.ExecuteWithRetry(inventoryConn =>
        {
            using (var oCom = new SqlCommand("GetItemMasterAdditionalField2", inventoryConn))
            {
                CreateParams(oCom, "@Code", SqlDbType.VarChar, Code);
                oCom.CommandType = CommandType.StoredProcedure;
                oCom.CommandTimeout = appConfig.CommandTimeOut;
                using (var oDR = oCom.ExecuteReader())
                {
                    if (oDR.Read())
                        rc = oDR.GetString(0);
                }
            }

            return rc;
        }) ?? rc;
    }

    /// <summary>
    /// Forwards Code to the static overload with the inventory retry wrapper and the instance
    /// config.
    /// </summary>
    public bool GetItemMasterSpecialOrder(string Code)
    {
        return GetItemMasterSpecialOrder(GetSQLConnection(SQLConnectionTypes.Inventory), m_oAppConfig, Code);
    }

    /// <summary>
    /// Returns the special-order flag for Code. GetBoolean needs a bit column and throws on DBNull.
    /// When there is no row or inventoryRetry is null, the result is false.
    /// </summary>
    internal static bool GetItemMasterSpecialOrder(SqlServerRetry inventoryRetry,
        ParadigmPlusAppConfig appConfig,
        string Code)
    {
        var rc = false;

        return inventoryRetry?.ExecuteWithRetry(inventoryConn =>
        {
            using (var oCom = new SqlCommand("GetItemMasterSpecialOrder", inventoryConn))
            {
                CreateParams(oCom, "@Code", SqlDbType.VarChar, Code);
                oCom.CommandType = CommandType.StoredProcedure;
                oCom.CommandTimeout = appConfig.CommandTimeOut;
                using (var oDR = oCom.ExecuteReader())
                {
                    if (oDR.Read())
                        rc = oDR.GetBoolean(0);
                }
            }

            return rc;
        }) ?? rc;
    }

    /// <summary>
    /// Returns a new empty ResultList whatever the workstation ID and dimensions are; nothing is
    /// queried.
    /// </summary>
    public ResultList GetResults(int WSID, float Width, float Height)
    {
        return new ResultList();
    }

    /// <summary>
    /// Uses the scheduler connection's retry wrapper rather than the inventory one.
    /// </summary>
    public ArrayList GetRouting(string RouteCode)
    {
        return GetRouting(GetSQLConnection(SQLConnectionTypes.Scheduler), m_oAppConfig, RouteCode);
    }

    /// <summary>
    /// Builds the routing in two passes on one connection. The first pass turns each
    /// GetRoutingByRouteCode row into a Workstation with CapacityUsed, ID and Sequence. The second
    /// pass runs GetWorkstationInfoByWorkstationID per workstation to fill Name, MaxCapacity and
    /// Description. The result is empty when schedulerRetry is null.
    /// </summary>
    internal static ArrayList GetRouting(SqlServerRetry schedulerRetry,
        ParadigmPlusAppConfig appConfig,
        string RouteCode)
    {
        var rc = new ArrayList();

        return schedulerRetry?.ExecuteWithRetry(schedulerConn =>
        {
            // Clearing at the start of the lambda means a rerun by ExecuteWithRetry after a failed
            // attempt does not append duplicate workstations to the shared list.
            rc.Clear();
            using (var oCom = new SqlCommand("GetRoutingByRouteCode", schedulerConn))
            {
                CreateParams(oCom, "@RouteCode", SqlDbType.VarChar, RouteCode);
                oCom.CommandType = CommandType.StoredProcedure;
                oCom.CommandTimeout = appConfig.CommandTimeOut;
                using (var oDR = oCom.ExecuteReader())
                {
                    while (oDR.Read())
                    {
                        var oWS = new Workstation();
                        oWS.CapacityUsed = Convert.ToSingle(oDR["CapacityUsed"]);
                        // These are unboxing casts, so WorkCenterID must come back exactly as int;
                        // any other column type throws InvalidCastException.
                        oWS.ID = (int)oDR["WorkCenterID"];
                        // Sequence must be a tinyint column for the byte unbox and is stored as
                        // text, so 3 becomes "3".
                        oWS.Sequence = ((byte)oDR["Sequence"]).ToString();

                        rc.Add(oWS);
                    }
                }
            }

            // Now fill in details
            foreach (Workstation oWSRC in rc)
                using (var oCom = new SqlCommand("GetWorkstationInfoByWorkstationID", schedulerConn))
                {
                    // The routing reader has already been disposed. SqlClient allows only one open
                    // reader per connection unless MARS is enabled, so each detail query runs
                    // after it.
                    CreateParams(oCom, "@ID", SqlDbType.Int, oWSRC.ID);
                    oCom.CommandType = CommandType.StoredProcedure;
                    oCom.CommandTimeout = appConfig.CommandTimeOut;
                    using (var oDR = oCom.ExecuteReader())
                    {
                        // A workstation with no info row keeps its default Name, MaxCapacity and
                        // Description.
                        if (oDR.Read())
                        {
                            oWSRC.Name = oDR.GetString(0);
                            // MaxCapacity is read as a float (double) column and narrowed to
                            // single precision.
                            oWSRC.MaxCapacity = Convert.ToSingle(oDR.GetDouble(1));
                            oWSRC.Description = oDR.GetString(2);
                        }
                    }
                }

            return rc;
        }) ?? rc;
    }

    /// <summary>
    /// Returns SQLHelper.MakeSQLStatementSafeQuotesAllowed applied to instr.
    /// </summary>
    private string SafeString(string instr)
    {
        return SQLHelper.MakeSQLStatementSafeQuotesAllowed(instr);
    }

    /// <summary>
    /// Delegates to DataAccessStatic, passing this instance's sBasePath.
    /// </summary>
    private PKDataMethods DeterminePKVersionAccess()
    {
        return DataAccessStatic.DeterminePKVersionAccess(sBasePath);
    }
    #region Helpers

    /// <summary>
    /// DateTime.MinValue marks dtEffectiveDate as unset. In that case today's date at midnight is
    /// returned; any other value is returned as is.
    /// </summary>
    public DateTime EffectiveOrCurrentDate
    {
        get
        {
            if (dtEffectiveDate != DateTime.MinValue)
                return dtEffectiveDate;

            return DateTime.Today;
        }
    }

    /// <summary>
    /// Returns the database schema version.
    /// Cache the result after the first call. Database ops are slow compared to cached variable lookup
    /// </summary>
    private DBSchemaVersions GetDBSchema(SqlConnection Connection)
    {
        // The lambda defers the schema query so RunCachedLookup decides when to run it. The lookup
        // is keyed by "GetDBSchema" under the SchemaVersion time-to-live setting, and Connection
        // is captured for that call.
        return DataAccessStatic.RunCachedLookup(m_oCache,
            m_oCacheSettings,
            DataAccessCacheTimeToLiveSettings.CacheTypes.SchemaVersion,
            "GetDBSchema",
            () => DataAccessStatic.GetDBSchemaVersion(Connection, true));
    }

    /// <summary>
    /// Reports whether dimpricing has a TotalWidthAndHeight column. When m_eCurrentSchemaVersion is
    /// at or above AttributeEffectiveDates, it returns true without querying; older versions are
    /// probed against the database.
    /// </summary>
    private bool DimPricingTotalWidthAndHeightColumnExists()
    {
        var rc = true;
        if (m_eCurrentSchemaVersion < DBSchemaVersions.AttributeEffectiveDates)
        {
            try
            {
                using (var connection = GetSQLConnection())
                {
                    // where 1=0 matches no rows, so the statement only succeeds or fails on
                    // whether the column name resolves. ExecuteScalar's result is not used.
                    using (var oSelectCommand =
                        new SqlCommand("select TotalWidthAndHeight from dimpricing where 1=0",
                            connection))
                    {
                        oSelectCommand.ExecuteScalar();
                    }
                }
            }
            catch
            {
                // Any exception here, including a failure to connect, is reported as the column
                // being absent.
                rc = false;
            }
        }

        return rc;
    }
    #endregion

    #region Favorites
    /// <summary>
    /// Returns an empty list presized to capacity 1, whatever ID is passed.
    /// </summary>
    [Obsolete] public ArrayList LoadFavorite(int ID)
    {
        return new ArrayList(1);
    }

    /// <summary>
    /// Returns a new empty list.
    /// </summary>
    [Obsolete] public ArrayList FindAllFavorite()
    {
        return new ArrayList();
    }
    #endregion

    /// <summary>
    /// Adds the parameter with an explicit SqlDbType, then sets its value by looking it up under
    /// the same name. PropertyName must match the placeholder in the command text or the
    /// procedure's parameter name.
    /// </summary>
    private static void CreateParams(SqlCommand Command, string PropertyName, SqlDbType Type, object Value)
    {
        Command.Parameters.Add(PropertyName, Type);
        Command.Parameters[PropertyName].Value = Value;
    }

    #region Sign Super Graphics
    /// <summary>
    /// Reads every SG_Backer row into a DataSet and maps each row to a Backer. If the query fails,
    /// the catch returns the list as built so far, which is empty when the fill fails.
    /// </summary>
    public ArrayList GetSGBackerList()
    {
        var aBackerList = new ArrayList();

        // m_sLocker serializes this read with the spacer, box, caming and caming-width lists.
        lock (m_sLocker)
        {
            try
            {
                var selectQuery = "SELECT * FROM SG_Backer ";

                DataSet oDataSet = null;

                using (var connection = GetSQLConnection())
                using (var sqlAdapter =
                    new SqlDataAdapter(new SqlCommand(selectQuery, connection) { CommandType = CommandType.Text }))
                {
                    oDataSet = new DataSet();
                    sqlAdapter.Fill(oDataSet, "SG_Backer");
                }

                if (oDataSet.Tables[0].Rows.Count > 0)
                    foreach (DataRow row in oDataSet.Tables[0].Rows)
                    {
                        var Backer = new Backer();
                        // Each column is copied in its own try. A missing column, or a DBNull that
                        // makes the string cast throw, leaves only that property at its default,
                        // and the row is still added.
                        try
                        {
                            // Backer.Thickness is filled from the Width column.
                            Backer.Thickness = (string)row["Width"];
                        }
                        catch
                        { }

                        try
                        {
                            Backer.PartName = (string)row["Name"];
                        }
                        catch
                        { }

                        try
                        {
                            Backer.PartNumber = (string)row["PartNumber"];
                        }
                        catch
                        { }

                        try
                        {
                            Backer.Description = (string)row["Description"];
                        }
                        catch
                        { }

                        try
                        {
                            Backer.Type = (string)row["Type"];
                        }
                        catch
                        { }

                        aBackerList.Add(Backer);
                    }
            }
            catch
            {
                // Return an empty list
            }
        }

        return aBackerList;
    }

    /// <summary>
    /// Returns spacers filtered by type and width, when those strings are non-empty, ordered by
    /// type. A positive fSpacerMaxThickness then removes every spacer whose Thickness, converted by
    /// SGFunctions.GetDecimal to float, differs from it. Removal steps i back so the next element
    /// is not skipped. For thicknesses 0.5, 0.25, 0.5 and a filter of 0.5, index 1 is removed and
    /// the loop re-examines the new index 1, keeping it. Null filter strings throw inside the try
    /// and give an empty list.
    /// </summary>
    public ArrayList GetSGSpacerList(string sSpacerType, string sSpacerWidth, float fSpacerMaxThickness)
    {
        var aSpacerList = new ArrayList();

        lock (m_sLocker)
        {
            try
            {
                var selectQuery = "SELECT * FROM SG_Spacer ";
                // The WHERE keyword is added only when at least one filter applies. For example,
                // type "A" with an empty width yields a Type-only clause followed by ORDER BY
                // SG_Spacer.Type.
                if (sSpacerType.Length > 0 || sSpacerWidth.Length > 0)
                    selectQuery += " WHERE";

                if (sSpacerType.Length > 0)
                    selectQuery += " (((SG_Spacer.Type)=@SpacerType))";

                // AND joins the clauses only when both filters are present.
                if (sSpacerType.Length > 0 && sSpacerWidth.Length > 0)
                    selectQuery += " AND";

                if (sSpacerWidth.Length > 0)
                    selectQuery += " (((SG_Spacer.Width)=@SpacerWidth))";

                selectQuery += " ORDER BY SG_Spacer.Type ";

                DataSet oDataSet = null;

                using (var connection = GetSQLConnection())
                using (var selectCommand = new SqlCommand(selectQuery, connection) { CommandType = CommandType.Text })
                using (var sqlAdapter = new SqlDataAdapter(selectCommand))
                {
                    // Parameters are added under the same tests that inserted their placeholders,
                    // so the command text and the parameter set match.
                    if (sSpacerType.Length > 0)
                        CreateParams(selectCommand, "@SpacerType", SqlDbType.VarChar, sSpacerType);

                    if (sSpacerWidth.Length > 0)
                        CreateParams(selectCommand, "@SpacerWidth", SqlDbType.VarChar, sSpacerWidth);

                    oDataSet = new DataSet();
                    sqlAdapter.Fill(oDataSet, "SG_Spacer");
                }

                if (oDataSet.Tables[0].Rows.Count > 0)
                {
                    foreach (DataRow row in oDataSet.Tables[0].Rows)
                    {
                        // Each field is copied in its own try, so a missing or DBNull column
                        // leaves only that property unset.
                        var spacer = new Spacer();
                        try
                        {
                            spacer.Thickness = (string)row["Thickness"];
                        }
                        catch
                        { }

                        try
                        {
                            // WidthInch is filled from the Width column.
                            spacer.WidthInch = (string)row["Width"];
                        }
                        catch
                        { }

                        try
                        {
                            spacer.Heartline = (string)row["Heartline"];
                        }
                        catch
                        { }

                        try
                        {
                            spacer.Type = (string)row["Type"];
                        }
                        catch
                        { }

                        try
                        {
                            spacer.ChannelType = (string)row["ChannelType"];
                        }
                        catch
                        { }

                        try
                        {
                            // PartName is filled from the Name column.
                            spacer.PartName = (string)row["Name"];
                        }
                        catch
                        { }

                        try
                        {
                            spacer.PartNumber = (string)row["PartNumber"];
                        }
                        catch
                        { }

                        try
                        {
                            spacer.Description = (string)row["Description"];
                        }
                        catch
                        { }

                        // Spacers are added here before any thickness test; the thickness filter
                        // afterwards works on this complete list.
                        aSpacerList.Add(spacer);
                    }

                    // if a thickness is specified, keep only spacers of exactly that thickness
                    if (fSpacerMaxThickness > 0)
                        for (var i = 0; i < aSpacerList.Count; i++)
                            if ((float)SGFunctions.GetDecimal(((Spacer)aSpacerList[i]).Thickness) !=
                                fSpacerMaxThickness)
                                aSpacerList.RemoveAt(i--);
                }
            }
            catch
            {
                // Return an empty list
            }
        }

        return aSpacerList;
    }

    /// <summary>
    /// Returns SG_Box rows filtered by type and/or width, when those strings are non-empty, and
    /// ordered by type, mapped to Box objects. Null arguments or query failures end in the catch
    /// with an empty list.
    /// </summary>
    public ArrayList GetSGBoxList(string sBoxType, string sBoxWidth)
    {
        var aBoxList = new ArrayList();

        lock (m_sLocker)
        {
            try
            {
                var selectQuery = "SELECT * FROM SG_Box ";
                // The else-if chain picks one of three WHERE clauses. With both filters empty, no
                // WHERE is added and every box is returned.
                if (sBoxType.Length > 0 && sBoxWidth.Length > 0)
                    selectQuery += "WHERE (((SG_Box.Type)=@BoxType) AND ((SG_Box.Width)=@BoxWidth)) ";
                else if (sBoxType.Length > 0)
                    selectQuery += "WHERE (((SG_Box.Type)=@BoxType)) ";
                else if (sBoxWidth.Length > 0)
                    selectQuery += "WHERE (((SG_Box.Width)=@BoxWidth)) ";

                selectQuery += "ORDER BY SG_Box.Type ";

                DataSet oDataSet = null;

                using (var connection = GetSQLConnection())
                using (var selectCommand = new SqlCommand(selectQuery, connection) { CommandType = CommandType.Text })
                using (var sqlAdapter = new SqlDataAdapter(selectCommand))
                {
                    // Each parameter is added only when its string is non-empty, matching the
                    // placeholders chosen above.
                    if (sBoxType.Length > 0)
                        CreateParams(selectCommand, "@BoxType", SqlDbType.VarChar, sBoxType);

                    if (sBoxWidth.Length > 0)
                        CreateParams(selectCommand, "@BoxWidth", SqlDbType.VarChar, sBoxWidth);

                    oDataSet = new DataSet();
                    sqlAdapter.Fill(oDataSet, "SG_Box");
                }

                if (oDataSet.Tables[0].Rows.Count > 0)
                    foreach (DataRow row in oDataSet.Tables[0].Rows)
                    {
                        var box = new Box();
                        // As in the other SG lists, a per-field try lets a row with a missing or
                        // DBNull column still be added.
                        try
                        {
                            box.WidthInch = (string)row["Width"];
                        }
                        catch
                        { }

                        try
                        {
                            box.Type = (string)row["Type"];
                        }
                        catch
                        { }

                        try
                        {
                            box.Material = (string)row["Material"];
                        }
                        catch
                        { }

                        try
                        {
                            box.PartName = (string)row["Name"];
                        }
                        catch
                        { }

                        try
                        {
                            box.PartNumber = (string)row["PartNumber"];
                        }
                        catch
                        { }

                        try
                        {
                            // HeartlineInch is filled from the HeartlineOffset column.
                            box.HeartlineInch = (string)row["HeartlineOffset"];
                        }
                        catch
                        { }

                        try
                        {
                            box.Description = (string)row["Description"];
                        }
                        catch
                        { }

                        aBoxList.Add(box);
                    }
            }
            catch
            {
                // Return an empty list
            }
        }

        return aBoxList;
    }

    /// <summary>
    /// With a non-empty sMaterial, returns the caming rows linked to that box material through
    /// SG_BoxToCaming; with an empty one, returns every SG_Caming row. Each row is mapped to a
    /// Caming.
    /// </summary>
    public ArrayList GetSGCamingList(string sMaterial)
    {
        var aCamingList = new ArrayList();

        lock (m_sLocker)
        {
            try
            {
                string selectQuery;
                if (sMaterial.Length > 0)
                {
                    // DISTINCT drops the repeated caming rows the joins produce when several
                    // SG_Box rows share a material or a caming is linked more than once.
                    selectQuery = "SELECT DISTINCT SG_Caming.* ";
                    selectQuery +=
                        "FROM (SG_Box INNER JOIN SG_BoxToCaming ON SG_Box.Material = SG_BoxToCaming.Box) INNER JOIN SG_Caming ON SG_BoxToCaming.Caming = SG_Caming.Material ";
                    // The filter is on the mapping table's Box column, so sMaterial is matched as
                    // a box material, not a caming material.
                    selectQuery += "WHERE (((SG_BoxToCaming.Box)=@Material)) ";
                }
                else
                {
                    selectQuery = "SELECT * FROM SG_Caming ";
                }

                DataSet oDataSet = null;

                using (var connection = GetSQLConnection())
                using (var selectCommand = new SqlCommand(selectQuery, connection) { CommandType = CommandType.Text })
                using (var sqlAdapter = new SqlDataAdapter(selectCommand))
                {
                    // The @Material parameter exists only in the joined query, so it is added
                    // under the same test.
                    if (sMaterial.Length > 0)
                        CreateParams(selectCommand, "@Material", SqlDbType.VarChar, sMaterial);

                    oDataSet = new DataSet();
                    sqlAdapter.Fill(oDataSet, "SG_Caming");
                }

                if (oDataSet.Tables[0].Rows.Count > 0)
                    foreach (DataRow row in oDataSet.Tables[0].Rows)
                    {
                        var caming = new Caming();
                        // Per-field tries keep a row even when one of its columns is missing or
                        // DBNull.
                        try
                        {
                            caming.WidthInch = (string)row["Width"];
                        }
                        catch
                        { }

                        try
                        {
                            caming.PartName = (string)row["Name"];
                        }
                        catch
                        { }

                        try
                        {
                            caming.Material = (string)row["Material"];
                        }
                        catch
                        { }

                        try
                        {
                            caming.PartNumber = (string)row["PartNumber"];
                        }
                        catch
                        { }

                        try
                        {
                            caming.Description = (string)row["Description"];
                        }
                        catch
                        { }

                        try
                        {
                            // HeartlineInch is filled from the HeartlineOffset column.
                            caming.HeartlineInch = (string)row["HeartlineOffset"];
                        }
                        catch
                        { }

                        aCamingList.Add(caming);
                    }
            }
            catch
            {
                // Return an empty list
            }
        }

        return aCamingList;
    }

    /// <summary>
    /// Returns the distinct Width strings from SG_Caming, in whatever order the server returns
    /// them.
    /// </summary>
    public ArrayList GetSGCamingWidths()
    {
        var aCamingWidths = new ArrayList();

        lock (m_sLocker)
        {
            try
            {
                var selectQuery = "SELECT DISTINCT Width FROM SG_Caming ";

                DataSet oDataSet = null;

                using (var connection = GetSQLConnection())
                using (var sqlAdapter =
                    new SqlDataAdapter(new SqlCommand(selectQuery, connection) { CommandType = CommandType.Text }))
                {
                    oDataSet = new DataSet();
                    sqlAdapter.Fill(oDataSet, "SG_Caming");
                }

                if (oDataSet.Tables[0].Rows.Count > 0)
                    foreach (DataRow row in oDataSet.Tables[0].Rows)
                    {
                        // A DBNull or non-string width throws on the cast and is skipped, so the
                        // result can be shorter than the row count.
                        try
                        {
                            aCamingWidths.Add((string)row["Width"]);
                        }
                        catch
                        { }
                    }
            }
            catch
            {
                // Return an empty list
            }
        }

        return aCamingWidths;
    }

    /// <summary>
    /// Reads SG_GrooveTypes into Groove objects without taking m_sLocker. A DBNull Name or
    /// Description makes GetString throw. The outer catch then returns the grooves read before that
    /// row.
    /// </summary>
    public ArrayList GetSGGrooveTypeList()
    {
        var aGrooveTypeList = new ArrayList();

        try
        {
            using (var connection = GetSQLConnection())
            {
                // No CommandType is set, so the default Text is used.
                var oCom = new SqlCommand("SELECT * FROM SG_GrooveTypes", connection);
                var oDR = oCom.ExecuteReader();
                while (oDR.Read())
                {
                    var oGroove = new Groove();
                    oGroove.ID = oDR.GetInt32(oDR.GetOrdinal("ID"));
                    oGroove.Name = oDR.GetString(oDR.GetOrdinal("Name"));
                    oGroove.Description = oDR.GetString(oDR.GetOrdinal("Description"));

                    aGrooveTypeList.Add(oGroove);
                }

                // The reader is closed before the using block disposes the connection.
                oDR.Close();
            }
        }
        catch
        {
        }

        return aGrooveTypeList;
    }

    /// <summary>
    /// Same pattern as the groove list, reading SG_MetalMaterials into MetalMaterial objects. The
    /// first failing row ends the read, and the rows before it are returned.
    /// </summary>
    public ArrayList GetSGMetalMaterialList()
    {
        var aMetalTypeList = new ArrayList();

        try
        {
            using (var connection = GetSQLConnection())
            {
                var oCom = new SqlCommand("SELECT * FROM SG_MetalMaterials", connection);
                var oDR = oCom.ExecuteReader();
                while (oDR.Read())
                {
                    var oMetalMat = new MetalMaterial();
                    oMetalMat.ID = oDR.GetInt32(oDR.GetOrdinal("ID"));
                    oMetalMat.Name = oDR.GetString(oDR.GetOrdinal("Name"));
                    oMetalMat.Description = oDR.GetString(oDR.GetOrdinal("Description"));

                    aMetalTypeList.Add(oMetalMat);
                }

                // The reader is closed before the using block disposes the connection.
                oDR.Close();
            }
        }
        catch
        {
        }

        return aMetalTypeList;
    }
    #endregion
}
