/*
 * Reads and writes user and quote records in the local database and is one part of the partial
 * data access class. The main AddUser overload encrypts the user name and password, picks which
 * salt and password hash to store, and inserts or updates the Users row through a data adapter. It
 * then passes security, quote header, project, sales rep and brand data to companion update
 * methods on the same connection. The quote methods build SQL text from a viewability filter, the
 * current user field and the database provider type. Most of them hand a FROM/WHERE/ORDER fragment
 * to GetQuoteLimitedInfoList, which maps each row into a QuoteLimitedInfo object. Most public
 * methods serialize on m_oLockObject, and the dirty and errored quote queries lock only in
 * VendorMode.
 */
using System;
using System.Data.Common;
using System.Collections.Generic;
using System.Text;
using System.Xml.Serialization;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.User;
using ZALDETIA.ApplicationConfiguration;
using System.Data;
using WeltaRia.WebCommon;
using WeltaRia.WebCommon.Encryption;
using ZALDETIA.CommonLibrary.Security;

namespace ZALDETIA.LocalDataAccess
{
	public partial class clsDataAccess : IDataAccess.IDataAccess
	{
        /// <summary>
        ///  this will either add or update a user
        /// </summary>
        public bool AddUser(clsUser userin, DbConnection Connection, bool isLoginUser, bool skipUserLastUpdated)
        {
            // The method returns true once the row and its related data have been written, and
            // false only when UserID is Guid.Empty, in which case nothing is touched.
            bool retVal = false;

            if (userin.UserID != Guid.Empty)
            {
                DataRow drNew;

                Encryption usernameEncryptor = new Encryption();
                Encryption pwdEncryptor = new Encryption();
                // A hashed user name that arrives in the sync properties is stored as it stands,
                // so a synced user keeps the stored value it already had. Otherwise the plain
                // UserName is encrypted here.
                string username = ((userin.SyncProperties != null && !string.IsNullOrEmpty(userin.SyncProperties.HashedUserName)) ? userin.SyncProperties.HashedUserName : usernameEncryptor.Encrypt(userin.UserName));
                string password = "";
                // An empty or null password leaves the encrypted password blank, so
                // UserPasswordEnc is not written below and an update keeps the stored value.
                if (!String.IsNullOrEmpty(userin.Password))
                {
                    password = pwdEncryptor.Encrypt(userin.Password);
                }
                // The value from GetUserIDValidityHash, built from the user name and the UserID,
                // is saved as UserValidationEnc when the new user name format is in use.
                string salt = GetUserIDValidityHash(usernameEncryptor, userin.UserName, userin.UserID);

                Data nHashedPassword = null;
                byte[] salty = null;

                // Two cases set the salt and hash. With a plain password, a hash is computed only
                // when the sync properties carry a non-empty salt; without that salt both stay
                // null and the row gets DBNull for Salt and HashedPassword. With a null password,
                // the salt and hash already on the user object are stored as given.
                if (userin.Password != null)
                {
                    if (userin.SyncProperties != null && userin.SyncProperties.Salt != null && userin.SyncProperties.Salt.Length > 0)
                    {
                        //we need to preferentially take the salts from the hashedPasswordInfo when necessary
                        salty = userin.SyncProperties.Salt;
                        nHashedPassword = Hash.HashCenterPointUserPassword(salty, userin.Password);
                    }
                }
                else
                {
                    salty = userin.Salt;
                    nHashedPassword = new Data(userin.HashedPassword);
                }

                // Before a login user is saved, this deletes any other Users row with the same
                // encrypted user name and a different UserID. After that, only the row being
                // written holds that name.
                if (isLoginUser && m_bHaveNewUserNameFormat)
                {
                    //WEBP-743 - looks like when a client run into this error it was not cleaning up
                    //           the other possible records containing the same. So clean up before 
                    //           updating the proper new data. This can only happen in localdata access.
                    using (DbCommand uidExistsCmd = DBFactory.GetCommand(m_eCenterpointDBType,
                                    "delete from Users where UserID <> @UserID and UserNameEnc = @UserNameEnc", Connection))
                    {
                        uidExistsCmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType,
                                                                        "@UserID", userin.UserID));
                        uidExistsCmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType,                                                                            
                                                                        "@UserNameEnc", username));
                        uidExistsCmd.ExecuteNonQuery();
                    }
                }
                string SQLGet;
                bool bIsUpdate = false;
                // At most one row can come back for the UserID. Its presence decides between
                // updating that row and adding a new one.
                SQLGet = "Select * from Users where userid = '" + userin.UserID.ToString() + "'";
                using (DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, SQLGet, Connection))
                {
                    command.CommandType = CommandType.Text;
                    using (DbDataAdapter adapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, command))
                    {
                        DataSet dsUsers = new DataSet();
                        // BuildCommand is applied to the adapter before Update is called on it
                        // below. AddWithKey loads the table's primary key so the filled row can be
                        // matched when it is saved.
                        DBFactory.BuildCommand(m_eCenterpointDBType, adapter);
                        adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                        adapter.Fill(dsUsers, "Users");
                        if (dsUsers.Tables["Users"].Rows.Count > 0)
                        {
                            drNew = dsUsers.Tables[0].Rows[0];
                            bIsUpdate = true;
                        }
                        else
                        {
                            drNew = dsUsers.Tables[0].NewRow();
                        }

                        drNew["UserID"] = userin.UserID;
                        if (m_bHaveNewUserNameFormat)
                        {
                            // On SQL CE, the plain UserName and UserPassword columns get a single
                            // space and never the real values. Only the encrypted columns hold the
                            // name and password.
                            if (m_eCenterpointDBType == DataProviderType.SQLCE)
                            {
                                drNew["UserName"] = " ";
                                drNew["UserPassword"] = " ";
                            }

                            drNew["UserNameEnc"] = username;

                            // The encrypted password is written only when no salted hash was
                            // produced, so a user never gets both a hash and an encrypted password
                            // from one call.
                            if (nHashedPassword == null && !String.IsNullOrEmpty(password))
                            {
                                drNew["UserPasswordEnc"] = password;
                            }
                            drNew["UserValidationEnc"] = salt;
                        }
                        drNew["Email"] = userin.Email;
                        if (salty != null)
                        {
                            drNew["Salt"] = salty;
                        }
                        else
                        {
                            drNew["Salt"] = DBNull.Value;
                        }
                        if (nHashedPassword != null)
                        {
                            drNew["HashedPassword"] = nHashedPassword.Bytes;
                        }
                        else
                        {
                            drNew["HashedPassword"] = DBNull.Value;
                        }
                        // When skipUserLastUpdated is set, an existing row keeps its stored
                        // timestamp and a new row gets whatever the column defaults to.
                        if (!skipUserLastUpdated)
                            drNew["UserLastUpdated"] = userin.LastUpdate;
                        drNew["Manufacturer"] = Convert.ToInt32(userin.Manufacturer);
                        drNew["GroupID"] = userin.GroupID;
                        drNew["MinMarkupPct"] = userin.MinMarkupPct;
                        drNew["MaxMarkupPct"] = userin.MaxMarkupPct;
                        drNew["MinMarkupAmt"] = userin.MinMarkupAmt;
                        drNew["MaxMarkupAmt"] = userin.MaxMarkupAmt;
                        drNew["TwoStepMarkupAmt"] = userin.TwoStepMarkupAmt;
                        drNew["TwoStepMarkupPct"] = userin.TwoStepMarkupPct;
                        drNew["MarkupDisplayType"] = userin.MarkupDisplayType;
                        if (!String.IsNullOrWhiteSpace(userin.PerformanceProfile))
                        {
                            drNew["PerformanceProfile"] = userin.PerformanceProfile;
                        }
                        else
                        {
                            drNew["PerformanceProfile"] = DBNull.Value;
                        }

                        drNew["RemoteSQLServerID"] = userin.RemoteSQLServerID;

                        // Guid.Empty and non-positive IDs are stored as DBNull rather than as zero
                        // or empty values. The same pattern follows for the other default IDs.
                        if (userin.SalesRepID != Guid.Empty)
                            drNew["SalesRepID"] = userin.SalesRepID;
                        else
                            drNew["SalesRepID"] = DBNull.Value;
                        if (userin.WindowStoreDefaultID > 0)
                            drNew["WindowStoreDefaultID"] = Convert.ToInt32(userin.WindowStoreDefaultID);
                        else
                            drNew["WindowStoreDefaultID"] = DBNull.Value;

                        if (userin.ClientDefaultID != Guid.Empty)
                            drNew["ClientDefaultID"] = userin.ClientDefaultID;
                        else
                            drNew["ClientDefaultID"] = DBNull.Value;

                        if (userin.BusinessSegmentDefaultID > 0)
                            drNew["BusinessSegmentDefaultID"] = Convert.ToInt32(userin.BusinessSegmentDefaultID);
                        else
                            drNew["BusinessSegmentDefaultID"] = DBNull.Value;

                        if (!String.IsNullOrEmpty(userin.IntegrationID))
                        {
                            drNew["IntegrationID"] = userin.IntegrationID;
                        }
                        else
                            drNew["IntegrationID"] = DBNull.Value;
                        // Each company field below is stored as DBNull when it is null or empty,
                        // so clearing a value on the user object also clears it in the row.
                        if (userin.CompanyName != null && userin.CompanyName.Length > 0)
                            drNew["CompanyName"] = userin.CompanyName;
                        else
                            drNew["CompanyName"] = DBNull.Value;
                        if (userin.CompanyAddress1 != null && userin.CompanyAddress1.Length > 0)
                            drNew["CompanyAddress1"] = userin.CompanyAddress1;
                        else
                            drNew["CompanyAddress1"] = DBNull.Value;
                        if (userin.CompanyAddress2 != null && userin.CompanyAddress2.Length > 0)
                            drNew["CompanyAddress2"] = userin.CompanyAddress2;
                        else
                            drNew["CompanyAddress2"] = DBNull.Value;
                        if (userin.CompanyAddress3 != null && userin.CompanyAddress3.Length > 0)
                            drNew["CompanyAddress3"] = userin.CompanyAddress3;
                        else
                            drNew["CompanyAddress3"] = DBNull.Value;
                        if (userin.CompanyCity != null && userin.CompanyCity.Length > 0)
                            drNew["CompanyCity"] = userin.CompanyCity;
                        else
                            drNew["CompanyCity"] = DBNull.Value;
                        if (userin.CompanyEmail != null && userin.CompanyEmail.Length > 0)
                            drNew["CompanyEmail"] = userin.CompanyEmail;
                        else
                            drNew["CompanyEmail"] = DBNull.Value;
                        if (userin.CompanyFax != null && userin.CompanyFax.Length > 0)
                            drNew["CompanyFax"] = userin.CompanyFax;
                        else
                            drNew["CompanyFax"] = DBNull.Value;
                        if (userin.CompanyPhone != null && userin.CompanyPhone.Length > 0)
                            drNew["CompanyPhone"] = userin.CompanyPhone;
                        else
                            drNew["CompanyPhone"] = DBNull.Value;
                        if (userin.CompanyState != null && userin.CompanyState.Length > 0)
                            drNew["CompanyState"] = userin.CompanyState;
                        else
                            drNew["CompanyState"] = DBNull.Value;
                        if (userin.CompanyZip != null && userin.CompanyZip.Length > 0)
                            drNew["CompanyZip"] = userin.CompanyZip;
                        else
                            drNew["CompanyZip"] = DBNull.Value;
                        drNew["MarkupDisplayType"] = userin.MarkupDisplayType;
                        // DateTime.MinValue and DateTime.MaxValue both mean no expiration and are
                        // stored as DBNull.
                        if (userin.PasswordExpirationDate != DateTime.MinValue && userin.PasswordExpirationDate != DateTime.MaxValue) 
                        {
                            drNew["PasswordExpirationDate"] = userin.PasswordExpirationDate;
                        }
                        else
                            drNew["PasswordExpirationDate"] = DBNull.Value;
                        if (userin.Custom6 != null && userin.Custom6.Length > 0)
                            drNew["Custom6"] = userin.Custom6;
                        else
                            drNew["Custom6"] = DBNull.Value;
                        // FullName is the one field written only when it is non-empty. An empty
                        // name leaves the stored name unchanged on update, where other fields
                        // would be nulled.
                        if (userin.UserFullName != null && userin.UserFullName.Length > 0)
                            drNew["FullName"] = userin.UserFullName;
                        drNew["UserContext"] = userin.UserContext;
                        drNew["TwoStep"] = userin.TwoStep;
                        // Cache options are serialized only when a cache directory is set.
                        // Otherwise the column is nulled.
                        if (userin.CacheOptions != null && userin.CacheOptions.CacheDirectory.Length > 0)
                        {
                            drNew["CacheDataOptions"] = userin.CacheOptions.GetSerialization();
                        }
                        else
                        {
                            drNew["CacheDataOptions"] = DBNull.Value;
                        }

                        // A cell phone made only of whitespace counts as empty. For example, "   "
                        // trims to "" and is stored as DBNull.
                        if (string.IsNullOrEmpty(userin.CellPhoneNumber) || string.IsNullOrEmpty(userin.CellPhoneNumber.Trim()))
                        {
                            drNew["CellPhone"] = DBNull.Value;
                        }
                        else
                            drNew["CellPhone"] = userin.CellPhoneNumber;
                        drNew["ManufacturerRestrictedClients"] = Convert.ToInt32(userin.ManufacturerRestrictedClients);

                        // Only a new row needs adding to the table. Update then issues an insert
                        // or an update based on the row state.
                        if (!bIsUpdate)
                        {
                            dsUsers.Tables[0].Rows.Add(drNew);
                        }
                        adapter.Update(dsUsers, "Users");
                    }
                }
                // The security XML and quote header XML are saved only when present, and projects
                // only when the XML is non-empty. A null value leaves the existing related data as
                // it is.
                if (userin.SecurityXML != null)
                {
                    UpdateUserSecurity(userin.UserID, userin.SecurityXML, Connection);
                }
                if (userin.QuoteHeaderConfigXML != null)
                {
                    UpdateUserQuoteHeader(userin.UserID, userin.QuoteHeaderConfigXML, Connection);
                }
                if (userin.ProjectsXML != null && userin.ProjectsXML.Length > 0)
                {
                    UpdateUserProjects(userin.UserID, userin.ProjectsXML, Connection);
                }

                // Sales rep and brand links are passed on every call, whatever lists the user
                // object holds.
                AddUsersToSalesRep(userin.UserID, userin.SalesRepIDs, Connection);
                AddUsersToBrands(userin.UserID, userin.BrandIDs, Connection);

                retVal = true;
            }
            else
            {
                retVal = false;
            }

            return retVal;
        }


        /// <summary>
        /// Sets only the UserLastUpdated column for one user on the caller's connection and leaves
        /// that connection open. It returns false when no row has that UserID.
        /// </summary>
        public bool UpdateUserLastUpdated(Guid userID, DateTime lastUpdated, DbConnection pplusConn)
        {
            lock (m_oLockObject)
            {
                bool isSuccess = false;
                // Only the key and the timestamp are selected, so the adapter's update touches
                // just those columns.
                string SQLGet = "select UserID, UserLastUpdated from Users " +
                        "where UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, userID);
                using (DbCommand comm = DBFactory.GetCommand(m_eCenterpointDBType, SQLGet, pplusConn))
                {
                    comm.CommandType = CommandType.Text;
                    using (DbDataAdapter dAdp = DBFactory.GetDataAdapter(m_eCenterpointDBType, comm))
                    {
                        DBFactory.BuildCommand(m_eCenterpointDBType, dAdp);
                        DataSet ds = new DataSet();
                        dAdp.Fill(ds, "users");
                        if (ds.Tables[0].Rows.Count > 0)
                        {
                            ds.Tables[0].Rows[0]["UserLastUpdated"] = lastUpdated;
                            dAdp.Update(ds, "users");
                            isSuccess = true;
                        }
                        ds.Dispose();
                        ds = null;
                    }
                }

                return isSuccess;
            }
        }

        /// <summary>
        /// Opens and closes its own connection under the lock and passes the user to another
        /// AddUser overload with false as the third argument.
        /// </summary>
        public bool AddUser(clsUser userin)
        {
            lock (m_oLockObject)
            {
                DbConnection connection = GetDBConnection();
                bool isSuccess = AddUser(userin, connection, false);
                CloseDBConnection(connection);
                return isSuccess;
            }
        }

        #region Quote Management

        /// <summary>
        /// Returns an empty string when the quote does not exist or its number is null.
        /// </summary>
        public string GetQuoteNumber(Guid QuoteID)
        {
            lock (m_oLockObject)
            {
                DbDataReader reader;
                DbConnection connection = GetDBConnection();
                String SQLGet;
                string retVal = "";
                SQLGet = "Select quotenumber from quotes where quoteid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);

                DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, SQLGet, connection);
                command.CommandType = CommandType.Text;
                reader = command.ExecuteReader();
                if (reader.Read() && !reader.IsDBNull(0))
                {
                    retVal = reader.GetString(0);
                }
                reader.Close();
                CloseDBConnection(connection);
                return retVal;
            }
        }

        /// <summary>
        /// Writes to the ref arguments only for non-null columns of a found row. The caller's
        /// starting values stay in place when the quote or a column is missing.
        /// </summary>
        public void GetQuoteNameAndNumber(Guid QuoteID, ref string quoteName, ref string quoteNumber)
        {
            lock (m_oLockObject)
            {
                using (DbConnection connection = GetDBConnection())
                {
                    string SQLGet = "Select quotename, quotenumber from quotes where quoteid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);
                    using (DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, SQLGet, connection))
                    {
                        command.CommandType = CommandType.Text;
                        using (DbDataReader reader = command.ExecuteReader())
                        {
                            if (reader.Read())
                            {
                                if (!reader.IsDBNull(0))
                                {
                                    quoteName = reader.GetString(0);
                                }
                                if (!reader.IsDBNull(1))
                                {
                                    quoteNumber = reader.GetString(1);
                                }
                            }
                        }
                    }
                }
            }
        }

        #endregion

        #region Dirty Management

        /// <summary>
        /// Returns the IDs of viewable, error-free quotes that have the given dirty state and are
        /// not queued for background processing. It can also include queued quotes, optionally
        /// limited to one user. The results come sorted by project and quote name.
        /// </summary>
        public List<Guid> GetDirtyQuotes(int iDirtyState, bool IncludeBackgroundProcessQuotes, Guid BackgroundProcessUser)
        {
            // The lock is taken only in VendorMode. The finally block releases it under the same
            // condition, so the enter and exit always match.
            if (VendorMode)
                System.Threading.Monitor.Enter(m_oLockObject);
            try
            {
                List<Guid> ids = new List<Guid>();

                string join;
                // WhereQuoteIsViewable returns the viewability condition and sets the join that
                // the FROM clause needs for it.
                string userPerspective = WhereQuoteIsViewable(true, out join, false);
                string order = " order by ProjectName, QuoteName";
                string Where = "";
                string OrderBy = order;

                string From = "From (Quotes  " + join + ")";
                string And = " WHERE (";

                // For example, with iDirtyState 1, background quotes included and a user given,
                // the clause becomes " WHERE ((Dirty = 1 AND (QueuedForBackGroundProcess IS NULL
                // OR QueuedForBackGroundProcess = 0)) OR (QueuedForBackGroundProcess > 0 AND
                // QueuedForBackgroundProcessUser = <guid>)) AND <viewable> and (ErrorStatus = 0 or
                // ErrorStatus is null) ".
                string IsDirty = "Dirty = " + iDirtyState.ToString() + " AND (QueuedForBackGroundProcess IS NULL OR QueuedForBackGroundProcess = 0)";
                if (IncludeBackgroundProcessQuotes)
                {
                    And = And + "(" + IsDirty + ") OR (QueuedForBackGroundProcess > 0";
                    if (BackgroundProcessUser != Guid.Empty)
                    {
                        And += " AND QueuedForBackgroundProcessUser = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, BackgroundProcessUser);
                    }
                    And += ")";
                }
                else
                {
                    And += IsDirty;
                }
                // The error and viewability conditions apply to both branches, so queued quotes
                // with an error status are left out as well.
                And += ") AND " + userPerspective + " and (ErrorStatus = 0 or ErrorStatus is null) ";
                // MaxCount -1 means no row limit.
                QuoteLimitedInfoList quoteCollection = GetQuoteLimitedInfoList(From + Where + And + OrderBy, -1);
                foreach (IDataAccess.QuoteLimitedInfo item in quoteCollection)
                {
                    ids.Add(item.QuoteID);
                }
                return ids;
            }
            finally
            {
                if (VendorMode)
                    System.Threading.Monitor.Exit(m_oLockObject);
            }
        }

        #endregion

        #region Error Management

        /// <summary>
        /// Lists viewable quotes whose ErrorStatus is above zero, each with its ID, name and error
        /// message.
        /// </summary>
        public NameGuidValueList GetErroredQuotes()
        {
            if(VendorMode)
                System.Threading.Monitor.Enter(m_oLockObject);

            // Quotes with a null name are still listed, with Name left unset.
            NameGuidValueList erroredQuotes = new NameGuidValueList();

            try
            {
                string join;
                string quoteFilter = WhereQuoteIsViewable(false, out join, false);
                string statement = "SELECT QuoteID, QuoteName From (Quotes  " + join + ") " +
                                " WHERE ErrorStatus > 0 AND " + quoteFilter + " order by ProjectName, QuoteName";

                using (DbConnection connection = GetDBConnection())
                {
                    using (DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, statement, connection))
                    {
                        using (DbDataReader reader = command.ExecuteReader())
                        {
                            while (reader.Read())
                            {
                                NameGuidValue erroredQuote = new NameGuidValue();
                                erroredQuote.ID = (Guid)reader["QuoteID"];
                                if (reader["QuoteName"] != DBNull.Value)
                                    erroredQuote.Name = (String)reader["QuoteName"];
                                erroredQuotes.Add(erroredQuote);
                            }
                        }
                    }
                }
            }
            finally
            {
                if(VendorMode)
                    System.Threading.Monitor.Exit(m_oLockObject);
            }

            // Error messages are fetched one quote at a time only after the lock is released and
            // the reader's connection is disposed.
            foreach (NameGuidValue erroredQuote in erroredQuotes)
            {
                erroredQuote.Value = GetQuoteErrorMessage(erroredQuote.ID);
            }
            return erroredQuotes;
        }

        #endregion

        #region Upload Management

        /// <summary>
        /// Counts quotes for the current user held in gUserID, optionally for one TwoStep company
        /// when CompanyID is not Guid.Empty.
        /// </summary>
        private int GetQuoteCount(Guid CompanyID)
        {
            lock (m_oLockObject)
            {
                String SQLGet;
                DbDataReader reader;
                DbConnection connection = GetDBConnection();
                int QuoteCount = 0;
                // With bViewAllQuotesForClient, the count covers quotes of every client linked to
                // the user through UsersToClients. Otherwise it covers only quotes the user owns.
                if (bViewAllQuotesForClient)
                {
                    if (CompanyID != Guid.Empty)
                    {
                        SQLGet = "Select count(QuoteID) FROM UsersToClients INNER JOIN Quotes ON UsersToClients.ClientID = Quotes.ClientID where userstoclients.userid = " +
                           SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID) + " and TwoStepCompanyID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, CompanyID);
                    }
                    else
                    {
                        SQLGet = "Select count(QuoteID) FROM UsersToClients INNER JOIN Quotes ON UsersToClients.ClientID = Quotes.ClientID where userstoclients.userid = " +
                           SQLHelper.GetGuidSyntax(m_eCenterpointDBType, gUserID);
                    }
                }
                else
                {
                    if (CompanyID != Guid.Empty)
                    {
                        SQLGet = "Select count(QuoteID) from Quotes where userid = '" +
                           gUserID.ToString() + "' and TwoStepCompanyID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, CompanyID);
                    }
                    else
                    {
                        SQLGet = "Select count(QuoteID) from Quotes where userid = '" + gUserID.ToString() + "'";
                    }
                }
                DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, SQLGet, connection);
                command.CommandType = CommandType.Text;
                reader = command.ExecuteReader();
                // The count query returns a single row, so the loop takes that one value. If no
                // row came back, the result stays 0.
                while (reader.Read())
                {
                    QuoteCount = reader.GetInt32(0);
                }
                reader.Close();
                CloseDBConnection(connection);
                return QuoteCount;
            }
        }

        /// <summary>
        /// Sets a quote's upload try counter back to zero. An unknown QuoteID updates nothing.
        /// </summary>
        public void ResetUploadCount(Guid QuoteID)
        {
            lock (m_oLockObject)
            {
                string SQLGet;

                DbConnection connection = GetDBConnection();

                SQLGet = "update quotes set uploadtrycount = 0 where quoteid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);
                DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, SQLGet, connection);
                command.CommandType = CommandType.Text;
                command.ExecuteNonQuery();
                CloseDBConnection(connection);
            }
        }

        /// <summary>
        /// Returns 0 when the quote is not found.
        /// </summary>
        public int GetUploadCount(Guid QuoteID)
        {
            lock (m_oLockObject)
            {
                int retVal = 0;

                string SQLGet;

                DbConnection connection = GetDBConnection();

                SQLGet = "select uploadtrycount from quotes where quoteid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);
                DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, SQLGet, connection);
                command.CommandType = CommandType.Text;
                DbDataReader reader = command.ExecuteReader();

                if (reader.Read())
                {
                    retVal = reader.GetInt32(0);
                }

                reader.Close();
                CloseDBConnection(connection);
                return retVal;
            }
        }

        /// <summary>
        /// The increment happens inside the UPDATE statement, so no read and write-back step is
        /// needed here.
        /// </summary>
        public void IncreaseUploadCount(Guid QuoteID)
        {
            lock (m_oLockObject)
            {
                string SQLGet;

                DbConnection connection = GetDBConnection();

                SQLGet = "update quotes set uploadtrycount = uploadtrycount + 1 where quoteid = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);
                DbCommand command = DBFactory.GetCommand(m_eCenterpointDBType, SQLGet, connection);
                command.CommandType = CommandType.Text;
                command.ExecuteNonQuery();
                CloseDBConnection(connection);
            }
        }

        #endregion

        #region Quote Queries

        /// <summary>
        /// Returns quote limited info, with various optional tweaks (a max num result. a list of quotes to skip)
        /// </summary>
        public QuoteLimitedInfoList GetQuoteLimitedInfo(string projectName, int maxNum, List<Guid> quoteIDsToSkip)
        {
            // The parameter comment above describes the optional limit and skip list. This method
            // filters by project name.
            StringBuilder fromWhereOrder = new StringBuilder();
            // Any maxNum of zero or less becomes -1, which means no limit. For example, 0 gives a
            // plain "Select", and 10 gives a TOP or LIMIT of 10.
            int newMax = maxNum > 0 ? maxNum : -1;

            lock (m_oLockObject)
            {
                // The project name is passed through the SQL helper before it is placed between
                // single quotes.
                projectName = SQLHelper.MakeSQLStatementSafeQuotesAllowed(projectName);
                fromWhereOrder.Append("FROM Quotes WHERE projectName = '" + projectName + "' ");
                if (quoteIDsToSkip != null && quoteIDsToSkip.Count > 0)
                {
                    fromWhereOrder.Append("AND QuoteID NOT IN (");
                    // The flag is true only for the first ID, which gets no leading comma. For
                    // example, IDs a, b, c produce "AND QuoteID NOT IN (a, b, c) ".
                    bool first = true;
                    foreach (Guid qid in quoteIDsToSkip)
                    {
                        if (first == false)
                        {
                            fromWhereOrder.Append(", " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, qid));
                        }
                        else
                        {
                            first = !first;
                            fromWhereOrder.Append(SQLHelper.GetGuidSyntax(m_eCenterpointDBType, qid));
                        }
                    }
                    fromWhereOrder.Append(") ");
                }

                // No ORDER BY is added here, so the row order and which rows a limit keeps are
                // left to the database.
                return GetQuoteLimitedInfoList(fromWhereOrder.ToString(), newMax);
            }
        }

        /// <summary>
        /// Returns every quote in the Quotes table with no user or viewability filter, sorted by
        /// project and quote name.
        /// </summary>
        public QuoteLimitedInfoList GetQuoteLimitedInfoForAllLocalQuotes()
        {
            lock (m_oLockObject)
            {
                return GetQuoteLimitedInfoList("from Quotes order by ProjectName, QuoteName", -1);
            }
        }

        /// <summary>
        /// Returns one quote limited info object
        /// </summary>
        public IDataAccess.QuoteLimitedInfo GetQuoteLimitedInfo(Guid QuoteID, bool AddQuoteChildren)
        {
            lock (m_oLockObject)
            {
                string GetSQLWhere = "from Quotes where QuoteID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, QuoteID);

                QuoteLimitedInfoList quotes = GetQuoteLimitedInfoList(GetSQLWhere, -1);

                IDataAccess.QuoteLimitedInfo qli;
                // An unknown QuoteID gives an empty info object with status InBetween rather than
                // null.
                if (quotes.Count == 0)
                {
                    qli = new IDataAccess.QuoteLimitedInfo();
                    qli.Status = QuoteStatus.InBetween;
                }
                else
                {
                    qli = quotes[0];
                    // Child quotes are loaded only when the caller asks for them and the row says
                    // the quote has children.
                    if (AddQuoteChildren)
                    {
                        if (qli.HasChildQuotes)
                            qli.Children = GetQuoteChildren(QuoteID);
                    }
                }
                return qli;
           }
        }

        /// <summary>
        /// Allows caller to get an arbitrary list of quotes' info.  caller must send in the correct
        /// fromWhereOrder string. Ex: "from Quotes where quotename = 'xxx' order by xxx"
        /// or "from Quotes inner join ...
        /// </summary>
        private IDataAccess.QuoteLimitedInfoList GetQuoteLimitedInfoList(string FromWhereOrder, int MaxCount)
        {
            // FromWhereOrder is appended unchanged after the field list, so it must start with
            // "from" and include any ordering. SQL Server puts the TOP count in parentheses and
            // SqlCe and Access do not; SQLite limits the rows after the ordering. For example, 5
            // becomes "Select Top (5)" on SQL Server, "Select Top 5" on SqlCe and "... LIMIT 5" on SQLite.
            string selectStatement = null;
            switch (m_eCenterpointDBType)
            {
                case DataProviderType.SQLCE:
                case DataProviderType.OleDb:
                    selectStatement = MaxCount < 0 ? "Select" : "Select Top " + MaxCount.ToString();
                    break;
                case DataProviderType.SqlServer:
                    selectStatement = MaxCount < 0 ? "Select" : "Select Top (" + MaxCount.ToString() + ")";
                    break;
                case DataProviderType.SQLite:
                    selectStatement = "Select";
                    if (MaxCount >= 0)
                        FromWhereOrder += " LIMIT " + MaxCount.ToString();
                    break;
            }

            string fields = " QuoteID, QuoteName, ProjectName, status, quotelocation, quotenumber, errorstatus, dirty, " +
                                    "FlagStatus, readonly, HasNoManufacturerLines, HasLinesThatHaveNotBeenOrdered, IsInvoiced, " +
                                    "Quotes.ChildType, EarliestLRD, AllLinesPastLRD, HasChildQuotes, ManufacturingStatus, PONumber," +
                                    "CreationDate, QuoteType, TotalDealerPrice, TotalTwoStepPrice, TotalCustomerPrice,  QuoteShell, Opportunity ";
            // This method does not lock. The public callers shown here hold m_oLockObject when
            // they call it, except GetDirtyQuotes outside VendorMode.
            DbConnection connection = GetDBConnection();
            DbDataReader reader = DBFactory.GetCommand(m_eCenterpointDBType, selectStatement + fields + FromWhereOrder, connection).ExecuteReader();

            IDataAccess.QuoteLimitedInfoList qllCollection = new IDataAccess.QuoteLimitedInfoList();

            while (reader.Read())
            {
                IDataAccess.QuoteLimitedInfo qli = new IDataAccess.QuoteLimitedInfo();
                // QuoteID, Status and QuoteLocation are cast without a DBNull check, so these
                // columns must hold values in every row.
                qli.QuoteID = (Guid)reader["QuoteID"];
                qli.Status = (ZALDETIA.CommonLibrary.Quotation.QuoteStatus)reader["Status"];
                qli.Location = (QuoteLocations)reader["QuoteLocation"];

                if (reader["QuoteName"] != DBNull.Value)
                    qli.QuoteName = (String)reader["QuoteName"];
                if (reader["ProjectName"] != DBNull.Value)
                    qli.ProjectName = (String)reader["ProjectName"];
                if (reader["QuoteNumber"] != DBNull.Value)
                    qli.QuoteNumber = (String)reader["QuoteNumber"];


                if (reader["ErrorStatus"] != DBNull.Value)
                    qli.QuoteError = (QuoteErrors)Convert.ToInt16(reader["ErrorStatus"]);
                if (reader["FlagStatus"] != DBNull.Value)
                    qli.QuoteFlag = (QuoteFlags)Convert.ToInt32(reader["FlagStatus"]);
                // Dirty and ReadOnly are unboxed straight to Int32, so their columns must come
                // back as 32-bit integers. The other flags go through Convert and accept other
                // numeric types.
                if (reader["Dirty"] != DBNull.Value)
                    qli.Dirty = (Int32)reader["Dirty"];
                if (reader["ReadOnly"] != DBNull.Value)
                    qli.ReadOnly = Convert.ToBoolean((Int32)reader["ReadOnly"]);
                if (reader["HasLinesThatHaveNotBeenOrdered"] != DBNull.Value)
                    qli.HasLinesThatHaveNotBeenOrdered = Convert.ToBoolean((Int32)reader["HasLinesThatHaveNotBeenOrdered"]);
                if (reader["HasNoManufacturerLines"] != DBNull.Value)
                    qli.HasNoManufacturerLines = Convert.ToBoolean(reader["HasNoManufacturerLines"]);
                if (reader["ChildType"] != DBNull.Value)
                    qli.ChildType = (ChildQuoteTypes)Convert.ToInt32(reader["ChildType"]);
                if (reader["IsInvoiced"] != DBNull.Value)
                    qli.Invoiced = Convert.ToBoolean(Convert.ToInt32(reader["IsInvoiced"]));
                if (reader["EarliestLRD"] != DBNull.Value)
                    qli.EarliestLRD = Convert.ToDateTime(reader["EarliestLRD"]);
                if (reader["AllLinesPastLRD"] != DBNull.Value)
                    qli.AllLinesPastLRD = Convert.ToBoolean(reader["AllLinesPastLRD"]);
                if (reader["HasChildQuotes"] != DBNull.Value)
                    qli.HasChildQuotes = Convert.ToBoolean(reader["HasChildQuotes"]);
                if (reader["ManufacturingStatus"] != DBNull.Value)
                    qli.ManufacturingStatus = (ZALDETIA.CommonLibrary.Scheduling.ScheduledStatus)Convert.ToInt32(reader["ManufacturingStatus"]);

                if (reader["PONumber"] != DBNull.Value)
                    qli.PONumber = (String)reader["PONumber"];
                if (reader["CreationDate"] != DBNull.Value)
                    qli.CreationDate = Convert.ToDateTime(reader["CreationDate"]);
                if (reader["QuoteType"] != DBNull.Value)
                    qli.QuoteType = (QuoteTypes)Convert.ToInt32(reader["QuoteType"]);

                if (reader["TotalDealerPrice"] != DBNull.Value)
                    qli.TotalDealerPrice =  Convert.ToDouble(reader["TotalDealerPrice"]);
                if (reader["TotalTwoStepPrice"] != DBNull.Value)
                    qli.TotalTwoStepPrice = Convert.ToDouble(reader["TotalTwoStepPrice"]);
                if (reader["TotalCustomerPrice"] != DBNull.Value)
                    qli.TotalCustomerPrice = Convert.ToDouble(reader["TotalCustomerPrice"]);

                // The Opportunity column fills OpportunityID as a string.
                if (reader["Opportunity"] != DBNull.Value)
                    qli.OpportunityID = (String)reader["Opportunity"];

                if (reader["QuoteShell"] != DBNull.Value)
                    qli.QuoteShell = Convert.ToBoolean(reader["QuoteShell"]);

                qllCollection.Add(qli);
            }
            // The reader is closed before the connection, and the list is returned empty when no
            // rows matched.
            reader.Close();
            CloseDBConnection(connection);
            return qllCollection;
        }

        #endregion
    }
}
