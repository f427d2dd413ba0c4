using System;
using System.Windows.Forms;
using System.Data;
using System.Collections;
using System.Collections.Generic;
using ZALDETIA.LocalDataAccess;
using System.Xml;
using System.Runtime.InteropServices;
using System.Data.Common;
using System.Globalization;
using ZALDETIA.CommonLibrary.Security;
using WeltaRia.WebCommon.Encryption;
using ZALDETIA.CommonLibrary;
using ZALDETIA.User;
using System.Text;

namespace ZALDETIA.LocalDataAccess
{
    /// <summary>
    /// Data Access Layer (Data Translation Layer) Class for the user relevant data
    /// </summary>
    public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
    {
        public void SetPassword(clsUser user, string password,
                                byte[] salt)
        {
            lock (m_oLockObject)
            {
                string sqlCommand;
                // Only Access databases can carry the legacy layout. Other providers always select
                // the encrypted and hashed columns.
                if (m_eCenterpointDBType == DataProviderType.OleDb)
                {
                    if (m_bHaveNewUserNameFormat)
                    {
                        sqlCommand = "SELECT UserID, UserPassword, UserPasswordEnc, Salt, HashedPassword FROM Users WHERE UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, user.UserID);
                    }
                    else
                    {
                        sqlCommand = "SELECT UserID, UserPassword FROM Users WHERE UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, user.UserID);
                    }
                }
                else
                {
                    sqlCommand = "SELECT UserID, UserPasswordEnc, Salt, HashedPassword FROM Users WHERE UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, user.UserID);
                }

                DbConnection oConnection = GetDBConnection();
                DbCommand dbCommand = DBFactory.GetCommand(m_eCenterpointDBType, sqlCommand, oConnection);
                DbDataAdapter oAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, dbCommand);

                try
                {
                    // The adapter needs generated update commands before Update can write the
                    // changed row back; without them Update throws.
                    DBFactory.BuildCommand(m_eCenterpointDBType, oAdapter);

                    DataSet oDS;
                    oDS = new DataSet();
                    oAdapter.Fill(oDS, "Users");
                    // An unknown UserID leaves no row, and the method returns without changing
                    // anything.
                    if (oDS.Tables["Users"].Rows.Count > 0)
                    {
                        DataRow row = oDS.Tables["Users"].Rows[0];

                        // A non-empty salt stores a salted hash and clears the reversible
                        // encrypted copy. Without a salt, both hash columns are nulled, so the
                        // same row never holds both forms.
                        if ((m_eCenterpointDBType == DataProviderType.OleDb) && !m_bHaveNewUserNameFormat)
                        {
                            row["UserPassword"] = password;
                        }
                        else if ((salt != null) && (salt.Length != 0))
                        {
                            row["Salt"] = salt;
                            Data oHashedPassword = Hash.HashCenterPointUserPassword(salt, password);
                            row["HashedPassword"] = oHashedPassword.Bytes;
                            row["UserPasswordEnc"] = DBNull.Value;
                        }
                        else
                        {
                            row["Salt"] = DBNull.Value;
                            row["HashedPassword"] = DBNull.Value;
                            // Without the new format nothing is written to UserPasswordEnc, and
                            // the update only nulls Salt and HashedPassword.
                            if (m_bHaveNewUserNameFormat)
                            {
                                Encryption oEncryption = new Encryption();
                                row["UserPasswordEnc"] = oEncryption.Encrypt(password);
                            }
                        }

                        oAdapter.Update(oDS, "Users");
                    }
                }
                finally
                {
                    if (oAdapter != null)
                    {
                        oAdapter.Dispose();
                    }
                }

                // The connection is closed only after a successful run. If Fill or Update throws,
                // it stays open.
                CloseDBConnection(oConnection);
            }
        }

        /// <summary>
        /// Get user last update
        /// </summary>
        /// <param name="UserName"></param>
        /// <returns></returns>
        public DateTime GetUserLastUpdate(string UserName)
        {
            lock (m_oLockObject)
            {
                string oSQL;
                string sUserNameValue;
                DbDataReader oDR;
                // Today is returned when no user matches. MinValue is returned when the user
                // exists but the column is NULL.
                DateTime dtValue = System.DateTime.Today;
                DbConnection oCN = this.GetDBConnection();

                // encrypt the user name.
                Encryption oEncryption = new Encryption();

                if (m_bHaveNewUserNameFormat)
                {
                    oSQL = "Select userlastupdated from users where usernameenc = @UserName";
                    sUserNameValue = oEncryption.Encrypt(UserName);
                }
                else
                {
                    oSQL = "Select userlastupdated from users where username = @UserName";
                    sUserNameValue = UserName;
                }

                DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, oSQL, oCN);

                oCommand.CommandType = CommandType.Text;
                oCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UserName", sUserNameValue ?? string.Empty));

                oDR = oCommand.ExecuteReader();

                // If several rows share the name, the last row read wins.
                while (oDR.Read())
                {
                    object oResult = oDR["UserLastUpdated"];

                    if (oResult == DBNull.Value)
                        dtValue = DateTime.MinValue;
                    else
                        dtValue = (DateTime)oResult;
                }

                oDR.Close();
                this.CloseDBConnection(oCN);

                return dtValue;
            }
        }

        /// <summary>
        /// Gets the last time the Quote Print Header information was updated for the Given user.
        /// </summary>
        /// <param name="UserName">The User Name to get the Quote Print settings for</param>
        /// <returns>A DateTime representing the last time the Quote Print Header was updated</returns>
        /// <seealso cref="UpdateUserQuotePrintHeaderLastUpdatedTime">UpdateUserQuotePrintHeaderLastUpdatedTime</seealso>
        public DateTime GetUserQuotePrintHeaderLastUpdate(string UserName)
        {
            lock (m_oLockObject)
            {
                string oSQL;
                string sUserNameValue;
                DbDataReader oDR;
                // Today is returned when no user matches. MinValue is returned when the user
                // exists but the column is NULL.
                DateTime dtValue = System.DateTime.Today;
                DbConnection oCN = this.GetDBConnection();

                // encrypt the user name.
                Encryption oEncryption = new Encryption();

                if (m_bHaveNewUserNameFormat)
                {
                    oSQL = "Select PrintHeaderLastUpdated from users where usernameenc = @UserName";
                    sUserNameValue = oEncryption.Encrypt(UserName);
                }
                else
                {
                    oSQL = "Select PrintHeaderLastUpdated from users where username = @UserName";
                    sUserNameValue = UserName;
                }

                DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, oSQL, oCN);

                oCommand.CommandType = CommandType.Text;
                oCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UserName", sUserNameValue ?? string.Empty));

                oDR = oCommand.ExecuteReader();

                while (oDR.Read())
                {
                    object oResult = oDR["PrintHeaderLastUpdated"];

                    if (oResult == DBNull.Value)
                        dtValue = DateTime.MinValue;
                    else
                        dtValue = (DateTime)oResult;
                }

                oDR.Close();
                this.CloseDBConnection(oCN);

                return dtValue;
            }
        }

        /// <summary>
        /// Updates the Timestamp showing when the Given User's Quote Print Header was last updated
        /// </summary>
        /// <param name="UserID">The User ID of the User to update the Print Settings for</param>
        /// <param name="UpdateTime">The Date/Time that the Quote Print Header needs updated to.</param>
        /// <seealso cref="GetUserQuotePrintHeaderLastUpdate">GetUserQuotePrintHeaderLastUpdate</seealso>
        public void UpdateUserQuotePrintHeaderLastUpdatedTime(Guid UserID, DateTime UpdateTime)
        {
            lock (m_oLockObject)
            {
                //The Query to Execute
                string oSQL;

                //The Connection to use to execute the query
                using (DbConnection oCN = this.GetDBConnection())
                {
                    //Create the Query
                    oSQL = "UPDATE Users " +
                           "SET PrintHeaderLastUpdated = @UpdateTime " +
                           "WHERE UserID = @UserID ";

                    //Create the Command to execute the query.
                    using (DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, oSQL, oCN))
                    {
                        //Add the Parameters required to make the query run.
                        if (m_eCenterpointDBType == DataProviderType.OleDb)
                        {
                            // Access receives the time as an OLE Automation date double; other
                            // providers receive the DateTime itself.
                            oCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@Updatetime", UpdateTime.ToOADate()));
                        }
                        else
                        {
                            oCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@Updatetime", UpdateTime));
                        }
                        // The parameter names differ in case from the SQL text (@Updatetime
                        // against @UpdateTime). This works only with providers that match names
                        // without case, or that bind by position.
                        oCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UserID", UserID));

                        //Execute the Query
                        oCommand.ExecuteNonQuery();
                    }
                    //Close the Database connection
                    this.CloseDBConnection(oCN);
                }
            }
        }



        /// <summary>
        /// Writes a Quote Print Header to the database.
        /// </summary>
        /// <param name="quotePrintHeaderList">The Quote Print Headers to write to the database</param>
        /// <param name="Connection">An optional open db connection to use</param>
        /// <returns>True</returns>
        public Boolean AddQuoteHeaders(QuotePrintHeaderList quotePrintHeaderList, DbConnection Connection)
        {
            lock (m_oLockObject)
            {
                DbConnection oConnection = Connection;

                // Get the database connection needed
                if (oConnection == null) oConnection = GetDBConnection();

                // Delete existing Print Headers for the User

                using (DbCommand dbCommand = DBFactory.GetCommand(this.m_eCenterpointDBType))
                {
                    dbCommand.Connection = oConnection;
                    dbCommand.CommandType = CommandType.Text;
                    // Every print header, image and user link is deleted, not only this user's.
                    // The list passed in must therefore hold the full set to keep.
                    dbCommand.CommandText = "DELETE FROM QuotePrintHeaders";
                    dbCommand.ExecuteNonQuery();

                    dbCommand.CommandText = "DELETE FROM QuoteHeaderImages";
                    dbCommand.ExecuteNonQuery();

                    dbCommand.CommandText = "DELETE FROM UsersToQuotePrintHeaders";
                    dbCommand.ExecuteNonQuery();
                }

                // Create the Quote Print Headers and Images
                using (DbCommand dbCommand = DBFactory.GetCommand(this.m_eCenterpointDBType))
                {
                    dbCommand.Connection = oConnection;

                    //Loop through all of the Quote Print Headers in the list
                    foreach (QuotePrintHeader printHeader in quotePrintHeaderList)
                    {
                        //Create the Select Query to determine if we're creating a new Quote Header
                        if (printHeader.QuotePrintHeaderID.HasValue)
                        {
                            //Search by an existing Quote Print Header ID
                            dbCommand.CommandText = "SELECT * FROM QuotePrintHeaders WHERE QuotePrintHeaderID = " +
                                SQLHelper.GetGuidSyntax(m_eCenterpointDBType, printHeader.QuotePrintHeaderID.Value);
                        }
                        else
                        {
                            // A query that returns no rows but still yields the table schema, so a
                            // new row can be built and inserted through the adapter.
                            dbCommand.CommandText = "SELECT * FROM QuotePrintHeaders WHERE 1=0";
                        }

                        //Alter the settings on the command and connection
                        dbCommand.CommandType = CommandType.Text;

                        // Create an ADO.Net Data Adapter for the Command
                        using (DbDataAdapter adapter = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, dbCommand))
                        {
                            //Set the options and parameters of the adapter
                            DBFactory.BuildCommand(this.m_eCenterpointDBType, (DbDataAdapter)adapter);

                            // Get the IDataReader with the selected rows / columns within it
                            DataSet dataSet = new DataSet();

                            //Populate the dataset with the records from the server
                            adapter.Fill(dataSet, "QuotePrintHeaders");

                            DataTable dataTable = dataSet.Tables[0];

                            DataRow dataRow;
                            bool bCreateRow = false;
                            if (dataTable.Rows.Count == 0)
                            {
                                dataRow = dataTable.NewRow();
                                bCreateRow = true;
                            }
                            else
                            {
                                dataRow = dataSet.Tables[0].Rows[0];
                            }

                            //Add the information to the row.

                            dataRow["HeaderName"] = printHeader.RealName;
                            dataRow["AddressInfo"] = printHeader.FormattedAddressInfomation;
                            dataRow["ImageHashCode"] = printHeader.LogoID;

                            //Add a new Row
                            if (bCreateRow)
                            {
                                //We need to pass on the ID as well, or the Print Header won't be connected to the other information.
                                if (!printHeader.QuotePrintHeaderID.HasValue)
                                {
                                    printHeader.QuotePrintHeaderID = Guid.NewGuid();
                                }
                                dataRow["QuotePrintHeaderID"] = printHeader.QuotePrintHeaderID;
                                dataTable.Rows.Add(dataRow);
                            }

                            //Update the datasource with the new rows.
                            adapter.Update(dataSet, "QuotePrintHeaders");
                        }

                        //Create the Select Query to determine if we're creating a new Quote Image
                        //Search by an existing Quote Header Image ID
                        dbCommand.CommandText = "SELECT * FROM QuoteHeaderImages WHERE ImageHashCode=@ImageHashCode";
                        // Parameters persist on the shared command, so they are cleared after the
                        // image step. Otherwise the next query would carry a stale @ImageHashCode.
                        dbCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ImageHashCode", printHeader.LogoID ?? string.Empty));

                        //Alter the settings on the command and connection
                        dbCommand.CommandType = CommandType.Text;

                        // Create an ADO.Net Data Adapter for the Command
                        using (DbDataAdapter adapter = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, dbCommand))
                        {
                            //Set the options and parameters of the adapter
                            DBFactory.BuildCommand(this.m_eCenterpointDBType, (DbDataAdapter)adapter);

                            // Get the IDataReader with the selected rows / columns within it
                            DataSet dataSet = new DataSet();

                            //Populate the dataset with the records from the server
                            adapter.Fill(dataSet, "QuoteHeaderImages");

                            DataTable dataTable = dataSet.Tables[0];

                            DataRow dataRow;
                            bool bCreateRow = false;
                            if (dataTable.Rows.Count == 0)
                            {
                                dataRow = dataTable.NewRow();
                                bCreateRow = true;
                            }
                            else
                            {
                                dataRow = dataSet.Tables[0].Rows[0];
                            }

                            //Add the information to the row.

                            if (printHeader.Logo != null)
                            {
                                dataRow["ImageComp"] = printHeader.Logo;
                            }

                            //Add a new Row
                            if (bCreateRow && printHeader.LogoID != null)
                            {
                                dataRow["ImageHashCode"] = printHeader.LogoID;
                                dataTable.Rows.Add(dataRow);
                            }

                            //Update the datasource with the new rows.
                            adapter.Update(dataSet, "QuoteHeaderImages");
                        }
                        // The next query is built as literal SQL, and the shared command must not
                        // carry the image parameter into it.
                        dbCommand.Parameters.Clear();

                        // Create the Query to determine if we're creating a new "Users to Quote Headers" record
                        dbCommand.CommandText = string.Format("SELECT * FROM UsersToQuotePrintHeaders WHERE UserID={0} and QuotePrintHeaderID={1}", SQLHelper.GetGuidSyntax(m_eCenterpointDBType, printHeader.UserID), SQLHelper.GetGuidSyntax(m_eCenterpointDBType, printHeader.QuotePrintHeaderID.Value));

                        //Alter the settings on the command and connection
                        dbCommand.CommandType = CommandType.Text;

                        // Create an ADO.Net Data Adapter for the Command
                        using (DbDataAdapter adapter = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, dbCommand))
                        {
                            //Set the options and parameters of the adapter
                            DBFactory.BuildCommand(this.m_eCenterpointDBType, (DbDataAdapter)adapter);

                            // Get the IDataReader with the selected rows / columns within it
                            DataSet dataSet = new DataSet();

                            //Populate the dataset with the records from the server
                            adapter.Fill(dataSet, "UsersToQuotePrintHeaders");

                            DataTable dataTable = dataSet.Tables[0];

                            DataRow dataRow;
                            bool bCreateRow = false;
                            if (dataTable.Rows.Count == 0)
                            {
                                dataRow = dataTable.NewRow();
                                bCreateRow = true;
                            }
                            else
                            {
                                dataRow = dataSet.Tables[0].Rows[0];
                            }

                            //Add the information to the row.

                            dataRow["AssignedBy"] = printHeader.AssignedBy;

                            // Without an assigned user, an existing row keeps its old
                            // AssignedUserID and a new row leaves it unset.
                            if (printHeader.AssignedUserID.HasValue)
                            {
                                dataRow["AssignedUserID"] = printHeader.AssignedUserID.Value;
                            }

                            dataRow["IsDefault"] = printHeader.Default;

                            //Add a new Row
                            if (bCreateRow)
                            {
                                //We need to pass on the IDs as well, or the record won't display correctly in the future.
                                dataRow["UserID"] = printHeader.UserID;
                                dataRow["QuotePrintHeaderID"] = printHeader.QuotePrintHeaderID;
                                dataTable.Rows.Add(dataRow);
                            }

                            //Update the datasource with the new rows.
                            adapter.Update(dataSet, "UsersToQuotePrintHeaders");
                        }

                    }
                    
                }

                // Close the connection only when it was opened here
                if (Connection == null) CloseDBConnection(oConnection);
            }

            return true;
        }

        /// <summary>
        /// Gets a Group of Quote Print Headers for the given User.
        /// </summary>
        /// <param name="UserID">The User to find Quote Print Header Information for</param>
        /// <returns>A Quote Print Header Information</returns>
        public QuotePrintHeaderList GetQuotePrintHeaders(Guid UserID)
        {
            lock (m_oLockObject)
            {
                //The QuotePrintHeaderList that we're going to return.
                QuotePrintHeaderList quotePrintHeaderList = new QuotePrintHeaderList();

                string oSQL;
                DbDataReader oDR;
                DbConnection oCN = this.GetDBConnection();

                // SQL query to get the default headers
                oSQL = "SELECT " +
                    "QuotePrintHeaderID," +
                    "IsDefault " +
                    "FROM " +
                    "UsersToQuotePrintHeaders " +
                    "WHERE " +
                    "UserID=" + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID);

                // Open connection to the database server
                DbCommand oCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, oSQL, oCN);

                oCommand.CommandType = CommandType.Text;

                // Get the header info as a IDataReader object
                oDR = oCommand.ExecuteReader();

                // Iterate through the Quote Print Headers found
                while (oDR.Read())
                {
                    //Create a new instance of the Quote Print Header to put the current record into.
                    QuotePrintHeader quotePrintHeader = new QuotePrintHeader();

                    //Set up the information of the Quote Print Header
                    if (!oDR.IsDBNull(0))
                    {
                        quotePrintHeader.QuotePrintHeaderID = oDR.GetGuid(0);
                    }
                    if (!oDR.IsDBNull(1))
                    {
                        quotePrintHeader.Default = oDR.GetBoolean(1);
                    }

                    //Instantiate the relating users.

                    quotePrintHeader.RelatedUsers = new List<Guid>();

                    quotePrintHeaderList.Add(quotePrintHeader);
                }

                // The reader is closed before the loop, which opens new readers on the same
                // connection.
                oDR.Close();

                foreach (QuotePrintHeader oHeader in quotePrintHeaderList)
                {

                    oSQL = "SELECT HeaderName," +
                        "AddressInfo," +
                        "ImageHashCode " +
                        "FROM QuotePrintHeaders " +
                        "WHERE QuotePrintHeaderID=" + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, oHeader.QuotePrintHeaderID.Value);

                    // Open connection to the database server
                    oCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, oSQL, oCN);

                    oCommand.CommandType = CommandType.Text;

                    // Get the header info as a IDataReader object
                    oDR = oCommand.ExecuteReader();

                    // read in data for all headers
                    while (oDR.Read())
                    {
                        if (!oDR.IsDBNull(0))
                        {
                            oHeader.RealName = oDR.GetString(0);
                        }
                        if (!oDR.IsDBNull(1))
                        {
                            oHeader.FormattedAddressInfomation = oDR.GetString(1);
                        }
                        if (!oDR.IsDBNull(2))
                        {
                            oHeader.LogoID = oDR.GetString(2);
                        }
                    }

                    oDR.Close();

                    // Reuses a logo already loaded for another header with the same LogoID, so the
                    // image is read once. The search includes oHeader itself, so when its own Logo
                    // is still null it falls through to the query.
                    QuotePrintHeader match = quotePrintHeaderList.Find(qph => qph.LogoID == oHeader.LogoID);
                    // The match can be the header itself, whose Logo is still null, so this branch
                    // also covers a first-time load.
                    if (match == null || (match != null && match.Logo == null))
                    {
                        oSQL = "SELECT ImageComp FROM QuoteHeaderImages WHERE ImageHashCode=@ImageHashCode";

                        // Open connection to the database server
                        oCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, oSQL, oCN);

                        oCommand.CommandType = CommandType.Text;
                        oCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ImageHashCode", oHeader.LogoID ?? string.Empty));

                        // Get the header image info as a IDataReader object
                        oDR = oCommand.ExecuteReader();

                        // read in logo data for all headers
                        while (oDR.Read())
                        {
                            if (!oDR.IsDBNull(0))
                            {
                                oHeader.Logo = (byte[])oDR[0];
                            }
                        }

                        oDR.Close();
                    }
                    else
                    {
                        oHeader.Logo = match.Logo;
                    }
                }
                CloseDBConnection(oCN);
                return quotePrintHeaderList;
            }
        }

        #region VerifyLocalUserPassword
        /// <summary>
        /// Checks the password against what's in the database
        /// </summary>
        /// <param name="username">Username</param>
        /// <param name="password">Password</param>
        /// <returns>true if the password matches otherwise returns false</returns>
        public bool VerifyLocalUserPasswordSync(string username, string password)
        {
            return VerifyLocalUserPasswordSync(username, password, null, null);
        }

        /// <summary>
        /// Checks the password against what's in the database
        /// </summary>
        /// <param name="username">Username</param>
        /// <param name="password">Password</param>
        /// <returns>true if the password matches otherwise returns false</returns>
        public bool VerifyLocalUserPasswordSync(string username, string password, byte[] Salt, byte[] HashedPassword)
        {
            lock (m_oLockObject)
            {
                bool bValidated = false;
                DbDataReader oDR;
                DbConnection oConnection;

                // get database connection
                oConnection = GetDBConnection();

                // get user records for validation, must choose the fewest columns possible
                // to keep the life of this call down to a minimum (real-time backup is meant
                // to be a must faster and more lightweight function
                Encryption oEncryption = new Encryption();

                string sSQL;
                string sUserNameValue;

                if (m_bHaveNewUserNameFormat)
                {
                    sSQL = "Select UserID, UserValidationEnc,userpasswordenc,Salt,HashedPassword from users where usernameenc = @UserName";
                    sUserNameValue = oEncryption.Encrypt(username);
                }
                else
                {
                    // The legacy format matches the password in SQL as plain text, so a returned
                    // row already means username and password agree.
                    sSQL = "Select * from users where username = @UserName and userpassword = @Password";
                    sUserNameValue = username;
                }

                DbCommand oCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, sSQL, oConnection);
                oCommand.CommandType = CommandType.Text; ;
                oCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@UserName", sUserNameValue ?? string.Empty));
                // Only the legacy query has a @Password placeholder; adding it on the new format
                // would add an unused parameter.
                if (!m_bHaveNewUserNameFormat)
                {
                    oCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@Password", password ?? string.Empty));
                }
                oDR = oCommand.ExecuteReader();

                if (oDR.Read())
                {
                    //found a username match so now check password
                    bool validPassword = false;
                    if (password != null)
                    {
                        validPassword = CheckPasswordValidity(oEncryption, password, oDR);
                    }
                    else if (!m_bHaveNewUserNameFormat)
                    {
                        validPassword = true;
                    }
                    else
                    {
                        // OK well we know that the other one is more secure so use that but we can only match if the
                        // database is NewUserNameFormat.
                        Data oHashedPassword = new Data(HashedPassword);
                        // Compares the caller's precomputed hash with the stored one by their
                        // Base64 text. A NULL HashedPassword column does not match.
                        validPassword = !(oDR["HashedPassword"] is DBNull) && oHashedPassword.Base64.Equals(Convert.ToBase64String((byte[])oDR["HashedPassword"]));
                    }
                    if (validPassword)
                    {
                        // On the new format a password match alone is not enough: the UserID must
                        // also agree with the stored encrypted validation value. The legacy format
                        // has no such column, so it skips this check.
                        if (!m_bHaveNewUserNameFormat || CheckUserIDValidity(oEncryption, username, (Guid)oDR["UserID"], Convert.ToString(oDR["UserValidationEnc"])))
                        {
                            bValidated = true;
                        }
                    }
                }

                oDR.Close();
                CloseDBConnection(oConnection);

                return bValidated;
            }
        }
        #endregion

        /// <summary>
        /// Gets Shipping Address by Unique Id
        /// </summary>
        /// <param name="ID"></param>
        /// <returns></returns>
        public DataSet GetShippingAddressByID(Guid ID)
        {
            string oSQL;
            DataSet oDS;
            DbConnection oCN = GetDBConnection();
            oSQL = "select ClientsShipAddresses.* from ClientsShipAddresses where id = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ID);
            DbCommand oCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, oSQL, oCN);
            oCommand.CommandType = CommandType.Text;
            using (DbDataAdapter oAdapter = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, oCommand))
            {
                oDS = new DataSet();
                oAdapter.Fill(oDS, "Clients");
            }
            CloseDBConnection(oCN);
            return oDS;
        }

        /// <summary>
        /// Gets Shipping Address by Client integration in asceding order.
        /// </summary>
        /// <param name="clientID"></param>
        /// <returns></returns>
        public DataSet GetShippingAddressOrderByIntegrationID(Guid clientID)
        {
            string oSQL;
            DataSet oDS;
            DbConnection oCN = GetDBConnection();
            oSQL = "select ClientsShipAddresses.* from ClientsShipAddresses where clientid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, clientID) + " order by IntergrationID";
            DbCommand oCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, oSQL, oCN);
            oCommand.CommandType = CommandType.Text;
            using (DbDataAdapter oAdapter = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, oCommand))
            {
                oDS = new DataSet();
                oAdapter.Fill(oDS, "Clients");
            }
            CloseDBConnection(oCN);
            return oDS;
        }

        /// <summary>
        /// Gets Shipping Address by Client
        /// </summary>
        /// <param name="clientID"></param>
        /// <returns></returns>
        public DataSet GetShippingAddress(Guid clientID)
        {
            string oSQL;
            DataSet oDS;
            DbConnection oCN = GetDBConnection();
            oSQL = "select ClientsShipAddresses.* from ClientsShipAddresses where clientid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, clientID) + " order by DefaultShipAddress desc";
            DbCommand oCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, oSQL, oCN);
            oCommand.CommandType = CommandType.Text;
            using (DbDataAdapter oAdapter = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, oCommand))
            {
                oDS = new DataSet();
                oAdapter.Fill(oDS, "Clients");
            }
            CloseDBConnection(oCN);
            return oDS;
        }

        public ArrayList SearchForQuoteXMLReaders(string sqlCommandText)
        {
            lock (m_oLockObject)
            {
                // sqlCommandText is not used; the search always comes from the user's
                // viewable-quote filter.
                List<Guid> loadedQuoteLocators = SearchForQuoteIDs();

                ArrayList alResults = new ArrayList(loadedQuoteLocators.Count);

                foreach (Guid quoteID in loadedQuoteLocators)
                {
                    // A quote with no search file in either location adds a null entry, so the
                    // list count matches the ID count.
                    alResults.Add(GetSearchXMLReader(quoteID));
                }

                return alResults;
            }
        }

        private List<Guid> SearchForQuoteIDs()
        {
            List<Guid> retList = new List<Guid>();

            string joinStr;
            string whereStr = WhereQuoteIsViewable(false, out joinStr, false);

            // whereStr begins with spaces, so "WHERE" concatenated directly still parses.
            string oSQL = "SELECT QuoteID FROM Quotes " + joinStr + "WHERE" + whereStr + " ORDER BY ProjectName";

            DbConnection oCN = GetDBConnection();

            DbCommand oCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, oSQL, oCN);
            oCommand.CommandType = CommandType.Text;

            DbDataReader oDR = oCommand.ExecuteReader();
            while (oDR.Read())
            {
                retList.Add(oDR.GetGuid(0));
            }

            oDR.Close();
            CloseDBConnection(oCN);

            return retList;
        }

        private string WhereQuoteIsViewable(bool ForProjectTree, out string Joins, bool addTrailingParn)
        {
            string WhereString = String.Empty;

            Joins = " INNER JOIN UsersToClients ON UsersToClients.ClientID = Quotes.ClientID ";
            // The extra parenthesis closes an opening one in a caller's nested join text.
            if (addTrailingParn)
                Joins = Joins + ")";

            WhereString = "  UsersToClients.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID) + " ";
            if (!bViewAllQuotesForClient)
            {
                WhereString += "AND (Quotes.UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID);

                // The project tree and quote search are controlled by separate flags that decide
                // whether sales rep codes widen what a user may view.
                if (ForProjectTree ? m_bApplyViewableRightsToProjectTree : m_bOnlySearchWithinViewableRights)
                {
                    List<string> salesReps = GetUsersToSalesRepCodes();
                    if (salesReps.Count > 0)
                    {
                        WhereString +=
                            " OR Quotes.SalesRepCode IN ('" + (salesReps[0] ?? string.Empty).Replace("'", "''");
                        for (int i = 1; i < salesReps.Count; i++)
                        {
                            WhereString += "','" + (salesReps[i] ?? string.Empty).Replace("'", "''");
                        }
                        WhereString += "')";
                    }
                }

                WhereString += ") ";
            }

            UserToTwoStepCompanyList twostep = GetTwoStepCompaniesForUser(gUserID, Guid.Empty);
            if (twostep.Count > 0)
            {
                String twoStepCompaniesIDForSQL = twostep.GetTwoStepCompanyIDsForSQL(this.m_eCenterpointDBType);
                // A two-step user sees only quotes of their own two-step companies. Other users
                // also see quotes with no two-step company.
                if (IsUserTwoStep(gUserID))
                {
                    WhereString += "AND Quotes.TwoStepCompanyID IN (" + twoStepCompaniesIDForSQL + ") ";
                }
                else
                {
                    WhereString += "AND (Quotes.TwoStepCompanyID IS NULL OR Quotes.TwoStepCompanyID IN (" + twoStepCompaniesIDForSQL + "))";
                }
            }

            return WhereString;
        }

        private System.Xml.XmlReader GetSearchXMLReader(Guid QuoteID)
        {
            XmlReader xr = null;
            string FileName = QuoteID.ToString() + sSearchExt;
            // Quotes marked deleted keep their search file in a "<QuoteID>-D" subfolder, which is
            // checked second.
            string saveDeletedPath = QuoteID.ToString() + @"-D\";

            XmlReaderSettings settings = new XmlReaderSettings();
            settings.IgnoreWhitespace = true;
            settings.IgnoreComments = true;

            if (System.IO.File.Exists(msSavePath + FileName))
            {
                xr = XmlReader.Create(msSavePath + FileName, settings);
            }
            else if (System.IO.File.Exists(msSavePath + saveDeletedPath + FileName))
            {
                xr = XmlReader.Create(msSavePath + saveDeletedPath + FileName, settings);
            }

            return xr;
        }

        private string GetSearchXML(Guid QuoteID)
        {
            string retStringVal = null;
            byte[] fileBytes;
            string FileName = QuoteID.ToString() + sSearchExt;
            string saveDeletedPath = QuoteID.ToString() + @"-D\";

            if (System.IO.File.Exists(msSavePath + FileName))
            {
                System.IO.FileStream quoteFile = new System.IO.FileStream(msSavePath + FileName, System.IO.FileMode.Open);
                System.IO.StreamReader quoteReader = new System.IO.StreamReader(quoteFile);
                fileBytes = new byte[quoteFile.Length];

                // The file length is converted to Int32, so a file of 2 GB or more throws here.
                quoteFile.Read(fileBytes, 0, Convert.ToInt32(quoteFile.Length));

                quoteReader.Close();
                quoteFile.Close();

                retStringVal = System.Text.Encoding.UTF8.GetString(fileBytes);
            }
            else if (System.IO.File.Exists(msSavePath + saveDeletedPath + FileName))
            {
                System.IO.FileStream qFile = new System.IO.FileStream(msSavePath + saveDeletedPath + FileName, System.IO.FileMode.Open);
                System.IO.StreamReader qReader = new System.IO.StreamReader(qFile);
                fileBytes = new byte[qFile.Length];

                qFile.Read(fileBytes, 0, Convert.ToInt32(qFile.Length));

                qReader.Close();
                qFile.Close();

                retStringVal = System.Text.Encoding.UTF8.GetString(fileBytes);
            }

            return retStringVal;
        }

        /// <summary>
        /// The connection must be open. It belongs to the caller and is not closed here.
        /// </summary>
        public bool AddUserGroups(GroupList alGroups, Guid UserID, DbConnection Connection) //This cmdConnection should be the same as the Local Data Access DLL Class "clsDataAccess"
        {
            using (DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType))
            {
                oCommand.CommandType = CommandType.Text;
                oCommand.Connection = Connection;

                // Parameters are positional to match the ? placeholders in the INSERT, so they
                // must be added in column order.
                DbParameter pId = DBFactory.GetParameter(m_eCenterpointDBType);
                pId.DbType = System.Data.DbType.Guid;
                oCommand.Parameters.Add(pId);

                DbParameter pName = DBFactory.GetParameter(m_eCenterpointDBType);
                pName.DbType = System.Data.DbType.String;
                oCommand.Parameters.Add(pName);

                DbParameter pDescription = DBFactory.GetParameter(m_eCenterpointDBType);
                pDescription.DbType = DbType.String;
                oCommand.Parameters.Add(pDescription);

                DbParameter pXmlType;
                if (this.m_eCenterpointDBType == DataProviderType.SqlServer)
                {
                    //Make sure the Securityxml column is set to ntext (nvarchar( max ) ), privileges xml is larger than the max varchar length on the server.
                    pXmlType = DBFactory.GetParameter(m_eCenterpointDBType, System.Data.SqlDbType.NText);
                    oCommand.Parameters.Add(pXmlType);
                }
                else
                {
                    pXmlType = DBFactory.GetParameter(m_eCenterpointDBType);
                    pXmlType.DbType = DbType.String;
                    oCommand.Parameters.Add(pXmlType);
                }
                DbParameter pSecurityLevel = DBFactory.GetParameter(m_eCenterpointDBType);
                pSecurityLevel.DbType = DbType.Int32;
                oCommand.Parameters.Add(pSecurityLevel);

                // The Insert statement that will add data to Group
                oCommand.CommandText = "INSERT INTO Groups (GroupID, groupName, groupDescription, groupSecurityXML, groupSecurityLevel) VALUES (?, ?, ?, ?, ?)";

                //Remove groups associated to User
                DeleteGroups(Connection, alGroups);

                // Loop through the AlGroups and set their information as the parameter values
                // before executing the INSERT statement to add the record to Groups
                foreach (Group group in alGroups)
                {
                    pId.Value = group.GroupID;
                    pName.Value = group.Name;
                    pDescription.Value = group.Description;
                    pXmlType.Value = group.SecurityXML;
                    pSecurityLevel.Value = group.SecurityLevel;

                    oCommand.ExecuteNonQuery();
                }
            }
            return true;
        }

        public bool AddUserGroups(GroupList alGroups, Guid UserID)
        {
            lock (m_oLockObject)
            {
                DbConnection oConnection = this.GetDBConnection();
                bool bReturn = this.AddUserGroups(alGroups, UserID, oConnection);
                CloseDBConnection(oConnection);
                return bReturn;
            }
        }

        /// <summary>
        /// Deletes the clients from the DB given the dealer admin's user ID and the client ID if it exists.
        /// </summary>
        /// <param name="UserID"></param>
        /// <param name="IsManufacturer"></param>
        /// <param name="ClientID"></param>
        /// <returns></returns>
        /// <remarks>
        /// Client ID may be a Guid.Empty
        /// </remarks>
        public bool DeleteClientsForUser(Guid UserID, bool IsManufacturer, Guid ClientID, DbConnection Connection)
        {
            // The client IDs are read in full before any delete, so removing rows does not disturb
            // the result being iterated.
            string oSQL = "SELECT Clients.ClientID FROM Users INNER JOIN (Clients INNER JOIN UsersToClients ON Clients.ClientID = UsersToClients.ClientID) ON Users.UserID = UsersToClients.UserID WHERE (((Users.UserID)=" + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + "))";
            // Guid.Empty means every client linked to the user.
            if (ClientID != Guid.Empty)
            {
                oSQL += " and Clients.ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, ClientID);
            }

            DbCommand oCommand = DBFactory.GetCommand(m_eCenterpointDBType, oSQL, Connection);
            oCommand.CommandType = CommandType.Text;
            DataSet oDS;
            using (DbDataAdapter oAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, oCommand))
            {
                oDS = new DataSet();
                oAdapter.Fill(oDS, "lineitemaster");
            }

            foreach (DataRow oRow in oDS.Tables[0].Rows)
            {
                // Dependent rows are removed before the client row itself.
                DeleteClientsToBrands((Guid)oRow[0], Connection);
                DeleteClientPreferences((Guid)oRow[0], Connection);
                DeleteClientDiscountCodes((Guid)oRow[0], DiscountCodesContext.Factory, Connection);
                DeleteClientDiscountCodes((Guid)oRow[0], DiscountCodesContext.Site, Connection);
                oSQL = "delete from ClientsShipAddresses where ClientID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, (Guid)oRow[0]);
                DBFactory.GetCommand(m_eCenterpointDBType, oSQL, Connection).ExecuteNonQuery();
                oSQL = "delete from clients where clientid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, (Guid)oRow[0]);
                DBFactory.GetCommand(m_eCenterpointDBType, oSQL, Connection).ExecuteNonQuery();
            }
            return true;
        }

        public bool DeleteClientsForUser(Guid UserID, bool IsManufacturer, Guid ClientID)
        {
            lock (m_oLockObject)
            {
                DbConnection oConnection = this.GetDBConnection();
                bool bReturn = this.DeleteClientsForUser(UserID, IsManufacturer, ClientID, oConnection);
                CloseDBConnection(oConnection);
                return bReturn;
            }
        }

        /// <summary>
        /// update LastServerUpdate field for the contact object
        /// </summary>
        /// <param name="contactID"></param>
        public void UpdateContactLastServerUpdate(Guid contactID, DateTime lastUpdated)
        {
            using (DbConnection oCN = GetDBConnection())
            {
                // The date is formatted in invariant culture as MM/dd/yyyy HH:mm:ss before
                // provider date syntax is applied. For example, 5 March 2021 14:07:09 becomes
                // "03/05/2021 14:07:09". The contact ID is matched against the clientid column.
                DBFactory.GetCommand(m_eCenterpointDBType, "update contacts set lastserverupdate = " + DBFactory.GetDateSyntax(m_eCenterpointDBType, lastUpdated.ToString("MM/dd/yyyy HH:mm:ss", CultureInfo.InvariantCulture)) + " where clientid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, contactID), oCN).ExecuteNonQuery();
            }
        }
    }
}
