/*
 * Wraps SQL Server access for the editor and loads the lookup lists and drawing offset data that
 * the editor's forms show and convert. SqlRoutines has two kinds of helper. Overloads that take a
 * connection string open and close their own connection. Overloads that take a connection, adapter
 * or command leave the connection's lifetime to the caller. EnumComboBox and its comparer turn
 * enum values into sorted, readable items for list binding. The static methods further down build
 * SQL text, run it through these helpers or their own SqlConnection, and map the rows to key/value
 * pairs, offset groups, or deletes across related tables.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Data;
using System.Data.SqlClient;
using WeltaRiaEditor.PKScriptGenerator;
using System.Threading;

namespace WeltaRiaEditor.TemplatesLogicCore
{
    public partial class CoreRoutines
    {
        /// <summary>
        /// Progress callback used by the offset conversion routines below. Callers here pass 0 as
        /// the minimum, the item count minus one as the maximum, and the current item's index, so
        /// four groups report positions 0 to 3.
        /// </summary>
        public delegate void StatusUpdateDelegate(string Message, int MinValue, int MaxValue, int CurrentValue);
        /// <summary>
        /// Static helpers over SqlConnection, SqlDataAdapter and SqlCommand. The string-based
        /// overloads create a connection per call and close it in a finally block. The object-based
        /// overloads never close what they are given.
        /// </summary>
        public class SqlRoutines
        {
            /// <summary>
            /// Obtains and returns a reference to a specified SQL server connectiony.
            /// </summary>
            /// <param name="ConnectionString">Connection string.</param>
            public static SqlConnection GetSQLConnection(string ConnectionString)
            {
                // This is a plain case-sensitive substring test. A string that already names the
                // key in this exact spelling keeps its own value. Otherwise "Server=x;Database=y"
                // becomes "Server=x;Database=y;Connection Timeout = 120".
                if (!ConnectionString.Contains("Connection Timeout"))
                    ConnectionString += ";Connection Timeout = 120";//Make sure command timeout doesn't idle out and disconnect. Can happen on very large result sets.
                SqlConnection dataConnection = new SqlConnection(ConnectionString);
                // The connection is returned already open, and the caller must close it when done.
                dataConnection.Open();
                return dataConnection;
            }
            /// <summary>
            /// Obtains and returns a reference to a SQL Data Adapter object using the passed-in connection object and query string.
            /// </summary>
            /// <param name="ConnectionObject">Reference to a SQL connection object used for this command object to query the SQL server.</param>
            /// <param name="SelectString">SQL Select query string.</param>
            public static SqlDataAdapter GetSQLDataAdapter(SqlConnection ConnectionObject, string SelectString)
            {
                // Only constructs the adapter. No query runs until Fill is called, and the
                // connection is not opened here.
                return new SqlDataAdapter(SelectString, ConnectionObject);
            }
            /// <summary>
            /// Retrieves and returns a reference to a SQL command object using the passed-in connection object and query string.
            /// </summary>
            /// <param name="ConnectionObject">Reference to a SQL connection object used for this command object to query the SQL server.</param>
            /// <param name="CommandString">SQL query string.</param>
            public static SqlCommand GetSQLCommand(SqlConnection ConnectionObject, string CommandString)
            {
                return new SqlCommand(CommandString, ConnectionObject);
            }
            /// <summary>
            /// Executes a specified SQL query.
            /// </summary>
            /// <param name="ConnectionString">Connection string for the database.</param>
            /// <param name="SelectCommand">Query string.</param>
            public static DataSet ExecuteSQLQuery(string ConnectionString, string SelectCommand)
            {
                // The connection is never opened explicitly: SqlDataAdapter.Fill opens a closed
                // connection itself and closes it again afterwards. Each result set of the command
                // becomes one table in the returned DataSet.
                SqlConnection NewConnection = null;
                SqlDataAdapter TempDataAdapter = null;
                DataSet NewDataSet = null;
                try
                {
                    NewConnection = new SqlConnection(ConnectionString);
                    TempDataAdapter = new SqlDataAdapter(SelectCommand, NewConnection);
                    NewDataSet = new DataSet();
                    TempDataAdapter.Fill(NewDataSet);
                }
                finally
                {
                    if (TempDataAdapter != null)
                        TempDataAdapter = null;
                    // Runs only if the connection is still open at this point, for example after a
                    // failure that left it open. An exception from Fill still propagates after
                    // this block runs.
                    if (NewConnection != null && NewConnection.State == ConnectionState.Open)
                    {
                        NewConnection.Close();

                        NewConnection = null;
                    }
                }
                return NewDataSet;
            }
            /// <summary>
            /// Executes a specified SQL query.
            /// </summary>
            /// <param name="ConnectionObject">Reference to a SQL connection object used for this command object to query the SQL server.</param>
            /// <param name="CommandString">SQL query string.</param>
            public static DataSet ExecuteSQLQuery(SqlConnection ConnectionObject, string SelectCommand)
            {
                // Fill leaves the passed connection in the state it found it: an open connection
                // stays open, and a closed one is opened and closed again around the query.
                return ExecuteSQLQuery(GetSQLDataAdapter(ConnectionObject, SelectCommand));
            }
            /// <summary>
            /// Executes a specified SQL query.
            /// </summary>
            /// <param name="SourceAdapter">SQL command string.</param>
            public static DataSet ExecuteSQLQuery(SqlDataAdapter SourceAdapter)
            {
                DataSet QueryDataSet = new DataSet();

                // Fill adds tables named Table, Table1 and so on, one per result set. A query that
                // returns no rows still yields a table with its columns.
                SourceAdapter.Fill(QueryDataSet);

                return QueryDataSet;
            }
            /// <summary>
            /// Executes a specified Non Query based SQL command (Delete, Insert, Update, DDL, Stored Procedure).
            /// </summary>
            /// <param name="ConnectionString">Connection string for the database.</param>
            /// <param name="CommandString">SQL command string.</param>
            /// <returns>Returns the number of rows affected by the update.</returns>
            public static int ExecuteSQLNonQuery(string ConnectionString, string CommandString)
            {
                // The -1 is replaced by ExecuteNonQuery's own result. That result is also -1 for
                // statements that report no row count, such as DDL.
                int RowsAffected = -1;
                SqlConnection TempConnection = null;
                SqlCommand TempCommand = null;

                try
                {
                    TempConnection = new SqlConnection(ConnectionString);
                    // The command must have an open connection before ExecuteNonQuery, unlike the
                    // adapter path above.
                    TempConnection.Open();
                    TempCommand = new SqlCommand(CommandString, TempConnection);
                    RowsAffected = TempCommand.ExecuteNonQuery();
                }
                finally
                {
                    if (TempCommand != null)
                        TempCommand = null;
                    if (TempConnection != null && TempConnection.State == ConnectionState.Open)
                    {
                        TempConnection.Close();
                    }
                }
                return RowsAffected;
            }
            /// <summary>
            /// Executes a specified Non-Scalar based SQL command (Delete, Insert, Update, DDL, Stored Procedure).
            /// </summary>
            /// <param name="ConnectionObject">SQL connection object.</param>
            /// <param name="CommandString">SQL command string.</param>
            /// <returns></returns>
            public static int ExecuteSQLNonQuery(SqlConnection ConnectionObject, string CommandString)
            {
                // Opens the caller's connection if needed but never closes it, so the connection
                // stays open after this returns.
                if (ConnectionObject.State != ConnectionState.Open)
                    ConnectionObject.Open();

                return ExecuteSQLNonQuery(GetSQLCommand(ConnectionObject, CommandString));
            }
            /// <summary>
            /// Executes a specified Non-Query based SQL command (Delete, Insert, Update, DDL, Stored Procedure).
            /// </summary>
            /// <param name="CreatedCommand">Created SQL Command object.</param>
            /// <returns>Returns the number of rows affected by the update.</returns>
            public static int ExecuteSQLNonQuery(SqlCommand SourceCommand)
            {
                int RowsAffected = -1;

                // Runs on whatever connection and transaction the command already carries. Rows
                // changed by triggers are included in the count SQL Server reports.
                RowsAffected = SourceCommand.ExecuteNonQuery();

                return RowsAffected;
            }
            /// <summary>
            /// Executes a specified Scalar based SQL command (Delete, Insert, Update, DDL, Stored Procedure).
            /// </summary>
            /// <param name="ConnectionString">Connection string for the database.</param>
            /// <param name="CommandString">SQL command string.</param>
            /// <returns>Returns the scalar value.</returns>
            public static object ExecuteSQLScalar(string ConnectionString, string CommandString)
            {
                //Create command
                object ScalarValue = null;
                SqlConnection TempConnection = null;
                SqlCommand TempCommand = null;

                try
                {
                    TempConnection = new SqlConnection(ConnectionString);
                    TempConnection.Open();
                    TempCommand = new SqlCommand(CommandString, TempConnection);
                    // ExecuteScalar returns the first column of the first row and ignores the
                    // rest. It gives null when no row comes back and DBNull.Value when that cell
                    // is NULL, so callers must check for both.
                    ScalarValue = TempCommand.ExecuteScalar();
                }
                finally
                {
                    if (TempCommand != null)
                        TempCommand = null;
                    if (TempConnection != null && TempConnection.State == ConnectionState.Open)
                    {
                        TempConnection.Close();
                    }
                }
                return ScalarValue;
            }
            /// <summary>
            /// Executes a specified Scalar-Based SQL command (Delete, Insert, Update, DDL, Stored Procedure).
            /// </summary>
            /// <param name="ConnectionObject">SQL connection object.</param>
            /// <param name="CommandString">SQL command string.</param>
            /// <returns></returns>
            public static object ExecuteSQLScalar(SqlConnection ConnectionObject, string CommandString)
            {
                // As with the non-query overload, the connection is opened on demand and left open
                // for the caller.
                if (ConnectionObject.State != ConnectionState.Open)
                    ConnectionObject.Open();

                return ExecuteSQLScalar(GetSQLCommand(ConnectionObject, CommandString));
            }
            /// <summary>
            /// Executes a specified Scalar-Based SQL command (Delete, Insert, Update, DDL, Stored Procedure).
            /// </summary>
            /// <param name="CreatedCommand">Created SQL Command object.</param>
            /// <returns>Returns the scalar value.</returns>
            public static object ExecuteSQLScalar(SqlCommand SourceCommand)
            {
                object ScalarValue = null;

                // The command's connection must already be open here. The string and connection
                // overloads above make sure of that.
                ScalarValue = SourceCommand.ExecuteScalar();

                return ScalarValue;
            }
        }
        /// <summary>
        /// Pairs a value with a display text so a list control can bind to it through DisplayMember
        /// and ValueMember. The text is either given directly or built from the enum name by
        /// FormatDisplayName.
        /// </summary>
        public class EnumComboBox
        {
            #region Variable Declarations

            private readonly string m_sDisplayName;
            private readonly object m_oEnumValue;

            #endregion


            #region Properties

            public string DisplayName
            {
                get
                {
                    return m_sDisplayName;
                }
            }
            public object EnumValue
            {
                get
                {
                    return m_oEnumValue;
                }
            }

            #endregion

            #region Constants / Constructors

            public EnumComboBox(string sDisplayName, object oEnumValue)
            {
                // EnumValue is stored as object, so both enum members and other values, such as
                // the -1 blank entry below, fit in it.
                m_oEnumValue = oEnumValue;
                m_sDisplayName = sDisplayName;
            }

            public EnumComboBox(object Enumeration)
            {
                m_oEnumValue = Enumeration;
                // The display text comes from the member name, so a member called DoubleDoor shows
                // as "Double Door".
                m_sDisplayName = FormatDisplayName(Enumeration.ToString());
            }

            #endregion

            #region Structures and Variables

            /// <summary>
            /// These strings must match the property names DisplayName and EnumValue, since binding
            /// looks the properties up by name.
            /// </summary>
            public const string DisplayMember = "DisplayName";
            public const string ValueMember = "EnumValue";

            #endregion

            #region Methods

            public static List<object> CreateDataSourceFor(Type enumType)
            {
                // The four shorter overloads all forward here with an empty exception list. Sort
                // and AddBlankValue default to false.
                return CreateDataSourceFor(enumType, new List<string>(), false, false);
            }
            public static List<object> CreateDataSourceFor(Type enumType, bool Sort)
            {
                return CreateDataSourceFor(enumType, new List<string>(), Sort, false);
            }
            public static List<object> CreateDataSourceFor(Type enumType, List<string> ExceptionList)
            {
                return CreateDataSourceFor(enumType, ExceptionList, false, false);
            }
            public static List<object> CreateDataSourceFor(Type enumType, List<string> ExceptionList, bool Sort)
            {
                return CreateDataSourceFor(enumType, ExceptionList, Sort, false);
            }
            public static List<object> CreateDataSourceFor(Type enumType, List<string> ExceptionList, bool Sort,bool AddBlankValue)
            {
                // Enum.GetValues requires an enum type, so non-enum types are rejected here with a
                // clearer message.
                if (!enumType.IsEnum)
                {
                    throw new ApplicationException("The type passed in is not an enumeration type. You are only allowed to use enumeration types.");
                }

                // GetValues returns the members ordered by their underlying value, and that order
                // is kept unless Sort is set.
                Array oValues = Enum.GetValues(enumType);
                List<object> items = new List<object>();

                for (int i = 0; i < oValues.Length; i++)
                {
                    // Exclusion matches on the member name from ToString, not on the formatted
                    // display name, so "DoubleDoor" must be listed and "Double Door" would not
                    // exclude it. A null ExceptionList throws here.
                    if (!ExceptionList.Contains(oValues.GetValue(i).ToString()))
                        items.Add(new EnumComboBox(oValues.GetValue(i)));
                }
                if (AddBlankValue)
                    items.Add(new EnumComboBox("", -1));
                if (Sort)
                    items.Sort(new EnumComboBoxComparer());

                return items;
            }
            public static string FormatDisplayName(string sValue)
            {
                string sDisplayName;
                // Walks the characters and inserts a space before every uppercase letter except
                // the first. "DoubleDoor" gives "Double Door", and a run of capitals like "ABC"
                // gives "A B C".
                char[] chrLetters = sValue.ToCharArray();

                sDisplayName = "";
                foreach (char chrLetter in chrLetters)
                {
                    if (sDisplayName.Length != 0 && Char.IsUpper(chrLetter))
                    {
                        sDisplayName += " ";
                    }
                    sDisplayName += chrLetter;
                }
                return sDisplayName;
            }
            #endregion

            #region Methods

            public override string ToString()
            {
                // Returning the display name lets a list control without DisplayMember set still
                // show readable text.
                return (m_sDisplayName);
            }

            #endregion
        }
        /// <summary>
        /// Orders EnumComboBox items by DisplayName with string.CompareTo, which compares using the
        /// current culture.
        /// </summary>
        public class EnumComboBoxComparer : IComparer<object>
        {
            public int Compare(object EnumComboBox1, object EnumComboBox2)
            {
                if ((EnumComboBox1 != null) && (EnumComboBox2 != null))
                {
                    // Both arguments are cast to EnumComboBox, so a list holding any other type
                    // throws InvalidCastException during the sort.
                    return (((EnumComboBox)EnumComboBox1).DisplayName.CompareTo(((EnumComboBox)EnumComboBox2).DisplayName));
                }
                else
                {
                    // Whenever either argument is null the result is 1, whatever the order of the
                    // arguments.
                    return 1;
                }
            }
        }
        /// <summary>
        /// Returns name-to-ID pairs ordered by name for the parametric drawing list. The query goes
        /// through SqlRoutines.ExecuteSQLQuery with the connection from the current system
        /// settings.
        /// </summary>
        public static KeyValuePair<string, int>[] GetDrawingParametrics()
        {
            List<KeyValuePair<string, int>> ParametricPairs = new List<KeyValuePair<string, int>>();
            string SQLQuery = "SELECT ID, Name FROM DrawingParametrics ORDER BY Name";
            DataSet resultSet = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, SQLQuery);

            foreach (DataRow row in resultSet.Tables[0].Rows)
            {
                // The ID is parsed from its text, so any numeric column type whose value fits in
                // an int works. A NULL ID becomes an empty string and makes Int32.Parse throw
                // FormatException.
                ParametricPairs.Add(new KeyValuePair<string, int>(row["Name"].ToString(), Int32.Parse(row["ID"].ToString())));
            }

            return ParametricPairs.ToArray();
        }
        /// <summary>
        /// Same shape as GetDrawingParametrics, but reads every parameter regardless of which
        /// parametric it belongs to.
        /// </summary>
        public static KeyValuePair<string, int>[] GetDrawingParametricParameters()
        {
            List<KeyValuePair<string, int>> ParameterPairs = new List<KeyValuePair<string, int>>();
            string SQLQuery = "SELECT ID, Name FROM DrawingParametricParameters ORDER BY Name";
            DataSet resultSet = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, SQLQuery);

            foreach (DataRow row in resultSet.Tables[0].Rows)
            {
                ParameterPairs.Add(new KeyValuePair<string, int>(row["Name"].ToString(), Int32.Parse(row["ID"].ToString())));
            }

            return ParameterPairs.ToArray();
        }
        public static KeyValuePair<string, int>[] GetDrawingParametricParameters(int ParametricID)
        {
            List<KeyValuePair<string, int>> ParameterPairs = new List<KeyValuePair<string, int>>();
            // The int is joined straight into the SQL text. For ParametricID 7 the filter reads
            // "AssignedParametricID = 7", and an ID with no parameters yields an empty array.
            string SQLQuery = "SELECT ID, Name FROM DrawingParametricParameters WHERE AssignedParametricID = " + ParametricID.ToString() + " ORDER BY Name";
            DataSet resultSet = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, SQLQuery);

            foreach (DataRow row in resultSet.Tables[0].Rows)
            {
                ParameterPairs.Add(new KeyValuePair<string, int>(row["Name"].ToString(), Int32.Parse(row["ID"].ToString())));
            }

            return ParameterPairs.ToArray();
        }
        /// <summary>
        /// The query is built in three steps. With ActiveOnly true it reads "SELECT ID, DisplayName
        /// FROM Templates WHERE Type = 1 AND Active = 1 ORDER BY DisplayName". With false, the
        /// Active clause is left out.
        /// </summary>
        public static KeyValuePair<string, int>[] GetSeries(Boolean ActiveOnly)
        {
            List<KeyValuePair<string, int>> SeriesPairs = new List<KeyValuePair<string, int>>();
            string SQLQuery = "SELECT ID, DisplayName FROM Templates WHERE Type = 1";
            if (ActiveOnly)
                SQLQuery += " AND Active = 1";
            SQLQuery += " ORDER BY DisplayName";
            DataSet resultSet = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, SQLQuery);

            foreach (DataRow row in resultSet.Tables[0].Rows)
            {
                // Unlike the parametric readers, the ID is unboxed directly, so the column must
                // come back as a SQL int. A bigint or smallint column would throw
                // InvalidCastException.
                SeriesPairs.Add(new KeyValuePair<string, int>(row["DisplayName"].ToString(), (int)row["ID"]));
            }

            return SeriesPairs.ToArray();
        }
        /// <summary>
        /// Same query pattern as GetSeries with a different Type filter. Each ID is cast to the
        /// product type enum.
        /// </summary>
        public static KeyValuePair<string, WeltaRia.ProductTypes>[] GetProductTypes(Boolean ActiveOnly)
        {
            List<KeyValuePair<string, WeltaRia.ProductTypes>> ProductTypePairs = new List<KeyValuePair<string, WeltaRia.ProductTypes>>();
            string SQLQuery = "SELECT ID, DisplayName FROM Templates WHERE Type = 2";
            if (ActiveOnly)
                SQLQuery += " AND Active = 1";
            SQLQuery += " ORDER BY DisplayName";
            DataSet resultSet = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, SQLQuery);

            foreach (DataRow row in resultSet.Tables[0].Rows)
            {
                // The enum cast does not check the value, so an ID that matches no declared member
                // still comes through as an unnamed enum value.
                ProductTypePairs.Add(new KeyValuePair<string, WeltaRia.ProductTypes>(row["DisplayName"].ToString(), (WeltaRia.ProductTypes)(int)row["ID"]));
            }

            return ProductTypePairs.ToArray();
        }
        /// <summary>
        /// Same pattern as GetProductTypes, with another Type filter. IDs are cast to the window
        /// type enum.
        /// </summary>
        public static KeyValuePair<string, WeltaRia.WindowTypes>[] GetShapes(Boolean ActiveOnly)
        {
            List<KeyValuePair<string, WeltaRia.WindowTypes>> ShapePairs = new List<KeyValuePair<string, WeltaRia.WindowTypes>>();
            string SQLQuery = "SELECT ID, DisplayName FROM Templates WHERE Type = 3";
            if (ActiveOnly)
                SQLQuery += " AND Active = 1";
            SQLQuery += " ORDER BY DisplayName";
            DataSet resultSet = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, SQLQuery);

            foreach (DataRow row in resultSet.Tables[0].Rows)
            {
                ShapePairs.Add(new KeyValuePair<string, WeltaRia.WindowTypes>(row["DisplayName"].ToString(), (WeltaRia.WindowTypes)(int)row["ID"]));
            }

            return ShapePairs.ToArray();
        }
        /// <summary>
        /// Same pattern again for product configurations, with the fourth Type filter and a cast to
        /// the configuration enum.
        /// </summary>
        public static KeyValuePair<string, WeltaRia.ProductConfigurations>[] GetProductConfigurations(Boolean ActiveOnly)
        {
            List<KeyValuePair<string, WeltaRia.ProductConfigurations>> ConfigPairs = new List<KeyValuePair<string, WeltaRia.ProductConfigurations>>();
            string SQLQuery = "SELECT ID, DisplayName FROM Templates WHERE Type = 4";
            if (ActiveOnly)
                SQLQuery += " AND Active = 1";
            SQLQuery += " ORDER BY DisplayName";
            DataSet resultSet = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, SQLQuery);

            foreach (DataRow row in resultSet.Tables[0].Rows)
            {
                ConfigPairs.Add(new KeyValuePair<string, WeltaRia.ProductConfigurations>(row["DisplayName"].ToString(), (WeltaRia.ProductConfigurations)(int)row["ID"]));
            }

            return ConfigPairs.ToArray();
        }
        /// <summary>
        /// Keys here are the GAI codes kept as text rather than numbers. Calling ToString on a NULL
        /// code gives an empty string instead of throwing.
        /// </summary>
        public static KeyValuePair<string, string>[] GetGrilleApps()
        {
            List<KeyValuePair<string, string>> GrilleAppPairs = new List<KeyValuePair<string, string>>();
            string SQLQuery = "SELECT GAI, DisplayName FROM GrilleApp ORDER BY DisplayName ";
            DataSet resultSet = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, SQLQuery);

            foreach (DataRow row in resultSet.Tables[0].Rows)
            {
                GrilleAppPairs.Add(new KeyValuePair<string, string>(row["DisplayName"].ToString(), row["GAI"].ToString()));
            }

            return GrilleAppPairs.ToArray();
        }
        /// <summary>
        /// Mirrors GetGrilleApps for grille patterns, keyed by the GPI code as text.
        /// </summary>
        public static KeyValuePair<string, string>[] GetGrillePatterns()
        {
            List<KeyValuePair<string, string>> GrillePatternPairs = new List<KeyValuePair<string, string>>();
            string SQLQuery = "SELECT GPI, DisplayName FROM GrillePattern ORDER BY DisplayName ";
            DataSet resultSet = CoreRoutines.SqlRoutines.ExecuteSQLQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, SQLQuery);

            foreach (DataRow row in resultSet.Tables[0].Rows)
            {
                GrillePatternPairs.Add(new KeyValuePair<string, string>(row["DisplayName"].ToString(), row["GPI"].ToString()));
            }

            return GrillePatternPairs.ToArray();
        }

        /// <summary>
        /// Rebuilds the flat DrawingOffsets table from the grouped data. It empties the table, then
        /// writes one row for every pairing of a group's cases and offsets, so a group with 3 cases
        /// and 2 offsets produces 6 rows. It returns false if any statement affected no rows or
        /// anything in the try block threw.
        /// </summary>
        public static bool SaveDrawingOffsetGroupsToDrawingOffsets(StatusUpdateDelegate StatusDelegate)
        {
            bool ReturnSuccess = true;
            // Runs outside the try block, so a failure while loading the groups propagates to the
            // caller instead of returning false.
            DrawingOffsetGroup[] SourceGroups = DrawingOffsetGroup.GetAllFromDatabase(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString);
            //Assuming table exists already
            try
            {
                SqlConnection Connection = new SqlConnection(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString);
                Connection.Open();
                //CLEAR DrawingOffsets TABLE
                SqlCommand ClearCommand = new SqlCommand("DELETE FROM DrawingOffsets",Connection);
                // Deleting from an already empty table affects 0 rows and marks the result false,
                // even though the inserts that follow still run.
                if (ClearCommand.ExecuteNonQuery() <= 0)
                    ReturnSuccess = false;
                foreach (DrawingOffsetGroup SourceGroup in SourceGroups)
                {
                    //Insert every case.
                    StatusDelegate.Invoke("Generating offsets for group " + SourceGroup.Name, 0, SourceGroups.Length - 1, Array.IndexOf<DrawingOffsetGroup>(SourceGroups, SourceGroup));
                    foreach (DrawingOffsetCase CurrCase in SourceGroup.DrawingOffsetCases)
                    {
                        foreach (ADrawingOffset CurrOffset in SourceGroup.DrawingOffsets)
                        {
                            // Values are joined into the SQL text. OffsetValue is written with the
                            // invariant culture, because a decimal comma, for example "1,5", would
                            // be read by SQL Server as two separate values.
                            SqlCommand InsertCommand = new SqlCommand("INSERT INTO DrawingOffsets (SeriesID, ShapeID, ProductTypeID, BaseProductTypeID, ProductConfigurationID, OffsetTypeID, OffsetValue, GroupID) VALUES ("
                                                                                                        + CurrCase.SeriesID.ToString() + ", "
                                                                                                        + Convert.ToInt32(CurrCase.Shape).ToString() + ", "
                                                                                                        + Convert.ToInt32(CurrCase.ProductType).ToString() + ", "
                                                                                                        + Convert.ToInt32(CurrCase.BaseProductType).ToString() + ", "
                                                                                                        + Convert.ToInt32(CurrCase.ProductConfiguration).ToString() + ", "
                                                                                                        + CurrOffset.OffsetType.ID.ToString() + ", "
                                                                                                        + CurrOffset.Value.ToString(System.Globalization.CultureInfo.InvariantCulture) + ", "
                                                                                                        + SourceGroup.ID.ToString() + ")",Connection);
                            // Each insert is checked one by one, and a single insert that adds
                            // nothing marks the whole run false without stopping it.
                            if (InsertCommand.ExecuteNonQuery() <= 0)
                                ReturnSuccess = false;
                        }
                    }
                }
                Connection.Close();
            }
            catch
            {
                ReturnSuccess = false;
            }

            return ReturnSuccess;
        }
        /// <summary>
        /// Converts flat DrawingOffsets rows back into groups, one per distinct GroupID. Each group
        /// gets the distinct offset type and value pairs and the distinct case combinations stored
        /// under its ID, plus a group type chosen by best match. Any exception ends the work, and
        /// only the groups finished so far are returned.
        /// </summary>
        public static DrawingOffsetGroup[] GenerateDrawingOffsetGroupsFromLegacyDrawingOffsets(StatusUpdateDelegate StatusDelegate)
        {
            List<DrawingOffsetGroup> ReturnGroups = new List<DrawingOffsetGroup>();
            try
            {
                //Create a group for each group ID
                SqlConnection Connection = new SqlConnection(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString);
                Connection.Open();
                //Generate Distinct Groups
                List<int> GroupIDs = new List<int>();
                SqlCommand GroupCommand = new SqlCommand("SELECT DISTINCT GroupID FROM DrawingOffsets", Connection);
                // Reads are done one reader at a time. Each reader is closed before the next
                // command runs on the same connection, because a connection normally allows only
                // one open reader.
                SqlDataReader Reader = GroupCommand.ExecuteReader();
                while(Reader.Read())
                {
                    // GetInt32 throws on a NULL GroupID. In that case the catch below returns an
                    // empty array before any group is built.
                    GroupIDs.Add(Reader.GetInt32(Reader.GetOrdinal("GroupID")));
                }
                Reader.Close();
                foreach (int GroupID in GroupIDs)
                {
                    //Construct Group
                    StatusDelegate.Invoke("Generate offset group for group ID " + GroupID.ToString(), 0, GroupIDs.Count - 1, GroupIDs.IndexOf(GroupID));
                    DrawingOffsetGroup NewGroup = new DrawingOffsetGroup();
                    //Generate Offsets for group
                    GroupCommand = new SqlCommand("SELECT DISTINCT OffsetTypeID, OffsetValue FROM DrawingOffsets WHERE GroupID = " + GroupID.ToString(), Connection);
                    Reader = GroupCommand.ExecuteReader();
                    while (Reader.Read())
                    {
                        DrawingOffset NewOffset = new DrawingOffset();
                        NewOffset.OffsetType = DrawingOffsetType.GetFromDatabase(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString, Reader.GetInt32(Reader.GetOrdinal("OffsetTypeID")));
                        // The column is read as double, which matches a SQL float column, and then
                        // narrowed to float, so very precise stored values are rounded.
                        NewOffset.Value = (float)Reader.GetDouble(Reader.GetOrdinal("OffsetValue"));
                        NewGroup.DrawingOffsets.Add(NewOffset);
                    }
                    Reader.Close();
                    //Generate Cases for group
                    GroupCommand = new SqlCommand("SELECT DISTINCT SeriesID, ShapeID, ProductTypeID, BaseProductTypeID, ProductConfigurationID FROM DrawingOffsets WHERE GroupID = " + GroupID.ToString(), Connection);
                    Reader = GroupCommand.ExecuteReader();
                    while (Reader.Read())
                    {
                        DrawingOffsetCase NewCase = new DrawingOffsetCase();
                        NewCase.SeriesID = Reader.GetInt32(Reader.GetOrdinal("SeriesID"));
                        NewCase.Shape = (WeltaRia.WindowTypes)Reader.GetInt32(Reader.GetOrdinal("ShapeID"));
                        NewCase.ProductType = (WeltaRia.ProductTypes)Reader.GetInt32(Reader.GetOrdinal("ProductTypeID"));
                        NewCase.BaseProductType = (WeltaRia.ProductTypes)Reader.GetInt32(Reader.GetOrdinal("BaseProductTypeID"));
                        NewCase.ProductConfiguration = (WeltaRia.ProductConfigurations)Reader.GetInt32(Reader.GetOrdinal("ProductConfigurationID"));
                        NewGroup.DrawingOffsetCases.Add(NewCase);
                    }
                    Reader.Close();
                    //Generate Group Type Based on offset data Hierchally
                    int MaxHits = int.MinValue;
                    // The full list of group types is loaded again for every group ID. A group
                    // type's score is how many of the group's offsets have a BackendName found
                    // among that type's offset types.
                    foreach (DrawingOffsetGroupType CurrGroupType in DrawingOffsetGroupType.GetAllFromDatabase(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString))
                    {
                        int CurrentHits = 0;
                        foreach (ADrawingOffset GroupOffset in NewGroup.DrawingOffsets)
                        {
                            bool OffsetExists = false;
                            foreach (DrawingOffsetType CurrOffsetType in CurrGroupType.DrawingOffsetTypes)
                            {
                                if (GroupOffset.OffsetType.BackendName == CurrOffsetType.BackendName)
                                {
                                    OffsetExists = true;
                                    break;
                                }
                            }
                            if (OffsetExists)
                                CurrentHits++;
                        }
                        // The strict comparison keeps the earliest type on ties. For offsets A, B
                        // and C, a type holding A and B scores 2 and a type holding A, B, C and D
                        // scores 3, so the second one is chosen.
                        if (CurrentHits > MaxHits)
                        {
                            NewGroup.GroupType = CurrGroupType;
                            MaxHits = CurrentHits;
                        }
                    }
                    // For a chosen type named Frame the name becomes "Frame" Generated Offset
                    // Group, with the quotes included. If no type was found, GroupType stays as
                    // the constructor left it when this line reads it.
                    NewGroup.Name = "\"" + NewGroup.GroupType.Name + "\" Generated Offset Group";
                    ReturnGroups.Add(NewGroup);
                }
                Connection.Close();
            }
            catch
            {

            }
            return ReturnGroups.ToArray();
        }
        /// <summary>
        /// Replaces the set of virtual function IDs linked to one rule type. It deletes the rule
        /// type's existing rows, then inserts one row per ID. Exceptions are not caught, and there
        /// is no transaction, so a failure partway through leaves the delete and any earlier
        /// inserts in place.
        /// </summary>
        public static bool SaveRuleTypeToVirtualFunctionAssignments(SimpleRuleTypes SourceRuleType, IEnumerable<string> SourceVirtualFunctionIDs)
        {
            bool ReturnSuccess = true;
            SqlConnection Connection = new SqlConnection(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString);
            // The rule type is joined into the SQL as its int value, so for a member whose value
            // is 3 the statement ends "WHERE RuleType = 3".
            SqlCommand Command = new SqlCommand("DELETE FROM BOM_VirtualFunctionToRuleType WHERE RuleType = " + ((int)SourceRuleType).ToString(), Connection);
            Connection.Open();
            Command.ExecuteNonQuery();
            // An empty sequence leaves the rule type with no rows at all and still returns true.
            foreach (string VirtualFunctionID in SourceVirtualFunctionIDs)
            {
                Command = new SqlCommand("INSERT INTO BOM_VirtualFunctionToRuleType (VirtualFunctionID, RuleType) VALUES (@VirtualFunctionID, "
                                                + ((int)SourceRuleType).ToString() + ")", Connection);
                // The ID is sent as a parameter, and a null ID is stored as SQL NULL through
                // DBNull.Value.
                Command.Parameters.AddWithValue("@VirtualFunctionID", (object)VirtualFunctionID ?? DBNull.Value);
                if (Command.ExecuteNonQuery() <= 0)
                    ReturnSuccess = false;
            }
            Connection.Close();
            return ReturnSuccess;
        }

        /// <summary>
        /// Empties the three grouped offset tables in the order shown. Each DELETE that removes no
        /// rows makes the result false, so running it on already empty tables returns false even
        /// though nothing failed. An exception on one table stops the deletes that follow and
        /// returns false.
        /// </summary>
        public static bool DeleteAllDrawingOffsetGroupData()
        {
            bool ReturnSuccess = true;
            try
            {
                SqlConnection Connection = new SqlConnection(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString);
                Connection.Open();
                SqlCommand Command = new SqlCommand("DELETE FROM DrawingOffsetGroups", Connection);
                if (Command.ExecuteNonQuery() <= 0)
                    ReturnSuccess = false;
                Command = new SqlCommand("DELETE FROM DrawingOffsetGroupCases", Connection);
                if (Command.ExecuteNonQuery() <= 0)
                    ReturnSuccess = false;
                Command = new SqlCommand("DELETE FROM DrawingOffsetGroupOffsets", Connection);
                if (Command.ExecuteNonQuery() <= 0)
                    ReturnSuccess = false;
                Connection.Close();
            }
            catch
            {
                ReturnSuccess = false;
            }
            return ReturnSuccess;
        }

        /// <summary>
        /// Returns the total row count of the flat DrawingOffsets table. The -1 start value is
        /// always overwritten, because COUNT(*) always returns exactly one row.
        /// </summary>
        public static int GetLegacyDrawingOffsetCount()
        {
            int ReturnValue = -1;
            SqlConnection Connection = new SqlConnection(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString);
            Connection.Open();
            SqlCommand Command = new SqlCommand("SELECT count(*) as 'Count' FROM DrawingOffsets", Connection);
            SqlDataReader Reader = Command.ExecuteReader(CommandBehavior.SingleRow);
            Reader.Read();
            // COUNT(*) yields a SQL int, so GetInt32 matches it. The open reader is closed along
            // with the connection on the next line.
            ReturnValue = Reader.GetInt32(Reader.GetOrdinal("Count"));
            Connection.Close();
            return ReturnValue;
        }
        /// <summary>
        /// Counts only rows that carry a GroupID. Only rows with a group ID belong to a group in
        /// GenerateDrawingOffsetGroupsFromLegacyDrawingOffsets.
        /// </summary>
        public static int GetConvertableLegacyDrawingOffsetCount()
        {
            int ReturnValue = -1;
            SqlConnection Connection = new SqlConnection(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString);
            Connection.Open();
            SqlCommand Command = new SqlCommand("SELECT count(*) as 'Count' FROM DrawingOffsets WHERE GroupID IS NOT NULL", Connection);
            SqlDataReader Reader = Command.ExecuteReader(CommandBehavior.SingleRow);
            Reader.Read();
            ReturnValue = Reader.GetInt32(Reader.GetOrdinal("Count"));
            Connection.Close();
            return ReturnValue;
        }

        /// <summary>
        /// Collects the IDs of the given rules and of their source and target questions into
        /// comma-separated lists. It removes each rule's conditions one by one, then removes
        /// questions and rules in two batched statements. For rules 5 and 9, where rule 5 uses
        /// questions 12 and 14 and rule 9 uses question 12, the lists become "5,9" and "12,14,12".
        /// The repeated 12 is harmless inside IN. An empty Rules list runs no SQL.
        /// </summary>
        public static void DeleteSimpleRules(SimpleRuleList Rules)
        {
            // Delete rules from database while deleting associated conditions & questions
            string RuleIdList = string.Empty;
            string QuestionIdList = string.Empty;
            foreach (SimpleRule Rule in Rules)
            {
                //Aggregate list of rule IDs
                if (RuleIdList.Length == 0)
                    RuleIdList = Rule.ID.ToString();
                else
                    RuleIdList += "," + Rule.ID;

                //Aggregate list of question IDs
                if (Rule.Source != null)
                {
                    // Source and target are checked separately, so a rule with only one of them
                    // still adds that question's ID, and a rule with neither adds none.
                    if (QuestionIdList.Length == 0)
                        QuestionIdList = Rule.Source.ID.ToString();
                    else
                        QuestionIdList += "," + Rule.Source.ID;
                }
                if (Rule.Target != null)
                {
                    if (QuestionIdList.Length == 0)
                        QuestionIdList = Rule.Target.ID.ToString();
                    else
                        QuestionIdList += "," + Rule.Target.ID;
                }
                //Remove any conditions from the database associated with the rule
                Rule.ConditionTypes.RemoveFromDatabase(CoreSettings.CurrentSystemSettings.ParadigmPlusConnectionString);
            }
            //Remove questions used in rules being deleted
            if (QuestionIdList.Length > 0)
                CoreRoutines.SqlRoutines.ExecuteSQLNonQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, "DELETE FROM SimpleRuleQuestions WHERE ID IN (" + QuestionIdList + ")");
            //Remove Rules (and any associated data from BOM_Rules and any pricing rules that were created for any previously saved rules)
            if (RuleIdList.Length > 0)
                CoreRoutines.SqlRoutines.ExecuteSQLNonQuery(CoreSettings.CurrentSystemSettings.ParadigmPlusConnection, "DELETE FROM BOM_Rules WHERE br_SimpleRuleID IN (" + RuleIdList +
                ") DELETE FROM PricingRules WHERE SimpleRuleID IN (" + RuleIdList + ") DELETE FROM SimpleRules WHERE ID IN (" + RuleIdList + ")");
        }
    }
}
