using System;
using System.Linq;
using System.Data.SqlClient;
using System.Data;

using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    /// <summary>
    /// A class that holds the data associated with a WindowSet
    /// Used when exporting the WindowSet
    /// </summary>
    public class WindowSetData
    {
        public int WSID;
        public int NumberWide;
        public string Name;
        public bool IsQuickCode;
        public string UnitXML;
        public string QuickCodeID;
    }

    /// <summary>
    /// A class that holds the data associate with generating the report
    /// </summary>
    public class ReportData
    {
        /// <summary>
        /// The WSID for the report
        /// </summary>
        public int WSID;

        /// <summary>
        /// Report XML including the SummaryReport section
        /// </summary>
        public string ReportXML;
        public string ErrorMessage;
    }

    /// <summary>
    /// A class that gets WS data to run the unit tests on.
    /// </summary>
    public class UnitTestRemoteDataAccess : IUnitTestDataAccess, IDisposable
    {
        #region Data
        /// <summary>
        /// The SQL connection
        /// </summary>
        private SqlConnection pplusConn;
        #endregion

        #region Construction and Finalization
        /// <summary>
        /// Constructor
        /// </summary>
        public UnitTestRemoteDataAccess()
        {
        }
        #endregion

        #region IUnitTestDataAccess Implementation
        /// <summary>
        /// Returns a clsNameValueList of all WSIDs and their names
        /// </summary>
        /// <param name="VisibleUnitsOnly">A boolean that indicates only visible units should be included</param>
        /// <returns>A clsNameValueList of all WSIDs and their names</returns>
        public clsNameValueList GetAllWSID(bool VisibleUnitsOnly)
        {
            // Every query locks this instance so that calls from several threads take turns on the
            // single shared connection.
            lock (this)
            {
                clsNameValueList nvlWSIDs = new clsNameValueList();
                string sql;
                if (VisibleUnitsOnly)
                {
                    // Rows with a treeid of zero, negative or null are treated as hidden units and
                    // left out.
                    sql = "select windowsetid, name from windowsets where treeid > 0 order by windowsetid";
                }
                else
                {
                    sql = "select windowsetid, name from windowsets order by windowsetid";
                }

                // Requires Initialize to have run first; before that pplusConn is null and the
                // fill fails.
                SqlCommand sqlCommand = new SqlCommand(sql, pplusConn);
                sqlCommand.CommandType = CommandType.Text;
                SqlDataAdapter adapter = new SqlDataAdapter(sqlCommand);
                DataSet ds = new DataSet();

                adapter.Fill(ds, "windowsets");

                foreach (DataRow row in ds.Tables[0].Rows)
                {
                    ZALDETIA.CommonLibrary.NameValue.clsNameValue nv = new ZALDETIA.CommonLibrary.NameValue.clsNameValue();
                    nv.Name = (string)row["Name"];
                    // The column is cast to int, so a windowsetid of any other SQL type throws
                    // here instead of being converted.
                    nv.Value = ((int)row["Windowsetid"]).ToString();
                    nvlWSIDs.Add(nv);
                }
                return nvlWSIDs; 
            }
        }

        /// <summary>
        /// Initializes the Data
        /// </summary>
        /// <param name="DataBaseLocation">The database connection string</param>
        public void Initialize(string DataBaseLocation)
        {
            pplusConn = new SqlConnection();
            pplusConn.ConnectionString = DataBaseLocation;
            // Opens the connection at once and keeps it open until Dispose, so a bad connection
            // string fails here rather than at the first query.
            pplusConn.Open();
        }
        /// <summary>
        /// Dispose the SQL connection
        /// </summary>
        public void Dispose()
        {
            lock (this)
            {
                // Dispose may run before Initialize or more than once, and the null check covers
                // the first case.
                if (pplusConn != null)
                {
                    pplusConn.Dispose();
                }
            }
        }

        /// <summary>
        /// Returns a list of QuickCode objects that have been configured
        /// </summary>
        /// <param name="ConfigurableParts">true to return configurable parts</param>
        /// <returns>A list of QuickCode objects</returns>
        public QuickCodeList GetAllConfiguredQuickCodes(bool ConfigurableParts)
        {
            lock (this)
            {
                QuickCodeList qcl = new QuickCodeList();
                string sql = "SELECT QuickCode, ID, Description FROM FullyConfiguredQuickCodes WHERE QuickCodeType = ";
                if (ConfigurableParts)
                {
                    // The SQL AND binds tighter than OR, so this reads "QuickCodeType = 0 OR
                    // QuickCodeType IS NULL" and rows with no type count as configurable parts.
                    sql += "0 OR QuickCodeType IS NULL";
                }
                else
                {
                    sql += "1";
                }
                SqlCommand sqlCommand = new SqlCommand(sql, pplusConn);
                sqlCommand.CommandType = CommandType.Text;
                SqlDataReader dr = sqlCommand.ExecuteReader();
                while (dr.Read())
                {
                    QuickCode quickCode = new QuickCode();
                    quickCode.Code = dr["QuickCode"].ToString();
                    quickCode.ID = (Guid)dr["ID"];
                    quickCode.Description = dr["Description"].ToString();
                    // Every row is tagged Parts whichever filter selected it, so the type stored
                    // in the table never reaches the caller.
                    quickCode.QuickCodeType = QuickCodeTypes.Parts;
                    qcl.Add(quickCode);
                }
                dr.Close();
                return qcl;
            }
        }

        /// <summary>
        /// Returns the xml of a QuickCode
        /// </summary>
        /// <param name="QuickCodeID">The QuickCodeID</param>
        /// <returns>The XML of a QuickCode</returns>
        public string GetConfiguredQuickCodeXML(string QuickCodeID)
        {
            lock (this)
            {
                // Stays empty when no row matches the ID or both columns are null, so callers
                // cannot tell a missing quick code from one with no XML.
                string XML = "";
                string sql = "SELECT XML, XMLComp FROM FullyConfiguredQuickCodes WHERE ID = @ID";
                SqlCommand sqlCommand = new SqlCommand(sql, pplusConn);
                sqlCommand.CommandType = CommandType.Text;
                // A null ID is sent as DBNull, and "ID = NULL" matches no row, so the result is
                // then empty.
                sqlCommand.Parameters.AddWithValue("@ID", (object)QuickCodeID ?? DBNull.Value);
                SqlDataReader dr = sqlCommand.ExecuteReader();
                if (dr.Read())
                {
                    // The compressed column takes precedence when both are set; the plain XML
                    // column is read only when XMLComp is null.
                    if (dr["XMLComp"] != DBNull.Value)
                    {
                        byte[] Comp = (byte[])dr["XMLComp"];
                        XML = Zip.UnZipData(Comp);
                    }
                    else if (dr["XML"] != DBNull.Value)
                    {
                        XML = dr["XML"].ToString();
                    }
                }
                dr.Close();
                return XML;
            }
        }
        #endregion
    }
}
