/*
 * Reads unit-test lookup data from a local Jet database through one OleDb connection, which
 * Initialize opens and Dispose releases. Initialize must run first: it checks that the file
 * exists, then opens the connection that every query method reuses. Each query method takes
 * lock(this), so callers on several threads use the shared connection one at a time. GetAllWSID
 * returns window sets as name/value pairs. The quick-code methods list fully configured quick
 * codes and fetch one code's XML, decompressing it when it is stored compressed.
 */
using System;
using System.Linq;
using System.Data;
using System.Data.OleDb;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary;



using System.IO;
namespace WeltaRia
{
    public class UnitTestLocalDataAccess: IUnitTestDataAccess, IDisposable
    {

        #region Constructor

        public UnitTestLocalDataAccess()
        {

        }

        #endregion
       #region IUnitTestDataAccess Members

        public clsNameValueList GetAllWSID(bool VisibleUnitsOnly)
        {
            lock(this)
            {
                string sqlQuery;
                OleDbCommand ocmd;
                OleDbDataAdapter oAdapter;
                DataSet oDataSet;
                clsNameValueList oWsidList;
                clsNameValue oWS;

                oWsidList = new clsNameValueList();
                // With VisibleUnitsOnly, window sets whose treeid is 0 or below are left out. Both
                // queries sort by windowsetid, so the list keeps that order.
                if (VisibleUnitsOnly)
                {
                    sqlQuery = "select windowsetid, name from windowsets where treeid > 0 order by windowsetid";
                }
                else
                {
                    sqlQuery = "select windowsetid, name from windowsets order by windowsetid";                
                }
                ocmd = new OleDbCommand(sqlQuery, this.pplusConn);
                ocmd.CommandType = CommandType.Text;
                oAdapter = new OleDbDataAdapter(ocmd);
                oDataSet = new DataSet();

                oAdapter.Fill(oDataSet, "windowsets");
                // The new DataSet holds only the filled table, so index 0 reaches it. The column
                // names differ in case from the query, and DataRow lookup still finds them through
                // its case-insensitive fallback.
                foreach (DataRow oRow in oDataSet.Tables[0].Rows)
                {
                    oWS = new clsNameValue();
                    oWS.Name = (string)oRow["Name"];
                    // The id is stored as its decimal string, so 42 becomes "42". The cast
                    // requires the column to come back as a 32-bit integer.
                    oWS.Value= ((int)oRow["Windowsetid"]).ToString();
                    oWsidList.Add(oWS);
                }
                return oWsidList;
            }
 
            }

        public void Initialize(string DataBasePath)
        {
            // A missing file raises FileNotFoundException naming the path before any connection
            // exists, which leaves pplusConn null.
            this.VerifyDataBase(DataBasePath);
            this.pplusConn = new OleDbConnection();
            this.pplusConn.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Database Password=DATABASE_PASSWORD_PLACEHOLDER;Data Source=" + DataBasePath + ";";
            this.pplusConn.Open();
        }

        public void Dispose()
        {
            lock(this)
            {
                // pplusConn is null when Initialize never ran or failed its file check, and
                // Dispose then does nothing.
                if (this.pplusConn != null)
                {
                    this.pplusConn.Dispose();
                }
            }
        }

        #endregion

        #region Private methods

        private void VerifyDataBase(string sDataBasePath)
        {
            //We use the File.Exists method instead of catching OleDB errors because it is more semantic
            //Throwing a general exception makes the error more clear and protects us from what Microsoft decides to throw on a failure
            if (File.Exists(sDataBasePath) == false) throw new FileNotFoundException("Database " + sDataBasePath + " is missing");
        }
        #endregion

        #region Private Fields

        private OleDbConnection pplusConn = null;

        #endregion


       #region IUnitTestDataAccess Members

        public QuickCodeList GetAllConfiguredQuickCodes(bool ConfigurableParts)
        {
            QuickCodeList codes = new QuickCodeList();

            lock(this)
            {
                clsNameValueList oQuickCodes = new clsNameValueList();
                string sSQL = "SELECT QuickCode, ID, Description FROM FullyConfiguredQuickCodes WHERE QuickCodeType = ";
                // True selects type 0 and untyped rows, and false selects type 1. For example, a
                // row whose QuickCodeType is NULL is returned only when ConfigurableParts is true.
                if (ConfigurableParts)
                {
                    sSQL += "0 OR QuickCodeType IS NULL";
                }
                else
                {
                   sSQL += "1";
                }
                OleDbCommand OCmd = new OleDbCommand(sSQL, pplusConn);
                OleDbDataReader reader = OCmd.ExecuteReader();
                while(reader.Read())
                {
                    QuickCode code = new QuickCode();
                    code.Code = reader["QuickCode"].ToString();
                    code.ID = (Guid) reader["ID"];
                    code.Description = reader["Description"].ToString();
                    // Every code read here is tagged FullyConfigured, whatever its QuickCodeType
                    // column holds.
                    code.QuickCodeType = QuickCodeTypes.FullyConfigured;
                    codes.Add(code);
                }
                reader.Close();
            }    
            return codes;
        }

        public string GetConfiguredQuickCodeXML(string QuickCodeID)
        {
            lock(this)
            {
                string sSQL = "";
                string sXML = "";
                sSQL = "SELECT XML, XMLComp FROM FullyConfiguredQuickCodes WHERE ID = ?";
                OleDbCommand OCmd = new OleDbCommand(sSQL, pplusConn);
                // OleDb binds ? placeholders by position, so the name "@ID" is never matched
                // against the SQL. A null id becomes DBNull, which the = test never matches, so
                // the method then returns an empty string.
                OCmd.Parameters.AddWithValue("@ID", (object)QuickCodeID ?? DBNull.Value);
                OleDbDataReader reader = OCmd.ExecuteReader();
                // Only the first matching row is read. XMLComp wins over plain XML when both are
                // present. With no row, or with both columns null, the result stays empty.
                if(reader.Read())
                {
                    if(reader["XMLComp"] != System.DBNull.Value)
                    {
                        byte[] bytes = (byte[])reader["XMLComp"];
                        sXML = Zip.UnZipData(bytes);
                    }
                    else if(reader["XML"] != System.DBNull.Value)
                    {
                        sXML = reader["XML"].ToString();
                    }
                }
                reader.Close();
                return sXML;
            }
        }

        #endregion
    }

}
