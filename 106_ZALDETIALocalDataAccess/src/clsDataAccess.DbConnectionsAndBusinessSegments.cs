/*
 * Reads and writes the local database's message-of-the-day links, user names, view definitions and
 * business segment data through DBFactory, so the same SQL text is sent to whichever provider
 * m_eCenterpointDBType names. Most methods open their own connection with GetDBConnection, run one
 * statement or a DataSet/DataAdapter round trip, and then dispose it. Overloads that take a
 * DbConnection let a caller run several replace steps on one shared connection. Many public entry
 * points lock m_oLockObject, and because C# locks are re-entrant, a locked method can call other
 * locked private methods on the same thread. Each Add method deletes the existing rows before
 * inserting the new set, so each one acts as a full replace.
 */
using System;
using System.IO;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Text;
using System.Windows.Forms;
using System.Data.SqlServerCe;
using System.Data.SQLite;
using System.Data.Common;

using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary.MessageOfTheDay;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.StockUnitDataAccess;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;

namespace ZALDETIA.LocalDataAccess
{
    /// <summary>
    /// Handles all functionality related to access to the local database
    /// </summary>
	public partial class clsDataAccess : IDataAccess.IDataAccess
    {
        #region Methods
        /// <summary>
        /// Inserts one MessageofTheDayToBrand row for each (message, brand ID) pair. The whole
        /// existing table is loaded first so the adapter has the schema and key it needs to
        /// generate the insert, and only the rows added afterwards are sent to the database. Rows
        /// already stored are never removed here, so replacing the links means calling
        /// DeleteMOTDToBrandsAssociations first. Example: messages with brands {1, 2} and {3} add
        /// three rows.
        /// </summary>
        private void FillMOTDToBrands(clsMessageOfTheDayList messages)
        {
            lock (m_oLockObject)
            {
                // An empty list returns before any connection is opened.
                if (messages.Count > 0)
                {
                    using (DbConnection conn = GetDBConnection())
                    {
                        using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, "Select MessageID, BrandID FROM MessageofTheDayToBrand", conn))
                        {
                            using (DbDataAdapter da = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmd))
                            {
                                cmd.CommandType = CommandType.Text;
                                DBFactory.BuildCommand(m_eCenterpointDBType, da);
                                // AddWithKey makes Fill bring in primary-key information, so the
                                // filled table carries the key constraints. If that key covers the
                                // inserted columns, a duplicate pair throws at Rows.Add instead of
                                // at Update.
                                da.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                                using (DataSet myDataSet = new DataSet())
                                {
                                    da.Fill(myDataSet, "MessageofTheDayToBrand");
                                    // The loaded row count is kept so the comparison below can
                                    // detect new rows. If no message has any brands, Update is
                                    // never called.
                                    int previousRowCount = myDataSet.Tables[0].Rows.Count;

                                    foreach (clsMessageOfTheDay message in messages)
                                    {
                                        foreach (int brandID in message.Brands)
                                        {
                                            DataRow myDataRow = myDataSet.Tables[0].NewRow();
                                            myDataRow["MessageID"] = message.ID;
                                            myDataRow["BrandID"] = brandID;

                                            myDataSet.Tables[0].Rows.Add(myDataRow);
                                        }
                                    }

                                    // Update sends only rows in the Added state, which are the
                                    // ones created in the loop. Rows loaded by Fill stay Unchanged
                                    // and are not written back.
                                    if (myDataSet.Tables[0].Rows.Count > previousRowCount)
                                    {
                                        da.Update(myDataSet, "MessageofTheDayToBrand");
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Inserts one MessageOfTheDayToApplications row for each application attached to each
        /// message. It uses the same load-then-append adapter pattern as FillMOTDToBrands and
        /// leaves existing rows in place. MessagesToApplications is a dictionary keyed by message
        /// ID whose value maps an application Guid to a name.
        /// </summary>
        private void FillMessageOfTheDayToApplications(clsMessageOfTheDayList messages)
        {
            lock (m_oLockObject)
            {
                if (messages.Count > 0)
                {
                    using (DbConnection conn = GetDBConnection())
                    {
                        using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, "SELECT * FROM MessageOfTheDayToApplications", conn))
                        {
                            using (DbDataAdapter da = DBFactory.GetDataAdapter(m_eCenterpointDBType, cmd))
                            {
                                cmd.CommandType = CommandType.Text;
                                DBFactory.BuildCommand(m_eCenterpointDBType, da);
                                da.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                                using (DataSet myDataSet = new DataSet())
                                {
                                    da.Fill(myDataSet, "MessageOfTheDayToApplications");
                                    int previousRowCount = myDataSet.Tables[0].Rows.Count;

                                    foreach (clsMessageOfTheDay message in messages)
                                    {
                                        // An empty inner map is created for a message that has no
                                        // entry, so the indexer below cannot throw
                                        // KeyNotFoundException. This changes the caller's message
                                        // object.
                                        if (!message.MessagesToApplications.ContainsKey(message.ID))
                                        {
                                            message.MessagesToApplications.Add(message.ID, new Dictionary<Guid, string>());
                                        }

                                        // Each Guid/name pair becomes one row. Example: a message
                                        // with two applications adds two rows that share its
                                        // MessageID.
                                        foreach (KeyValuePair<Guid, string> appName in message.MessagesToApplications[message.ID])
                                        {
                                            DataRow myDataRow = myDataSet.Tables[0].NewRow();
                                            myDataRow["MessageID"] = message.ID;
                                            myDataRow["ApplicationID"] = appName.Key;
                                            myDataRow["Name"] = appName.Value;

                                            myDataSet.Tables[0].Rows.Add(myDataRow);
                                        }
                                    }

                                    // Update is skipped when no message carried any application,
                                    // because the row count has not grown.
                                    if (myDataSet.Tables[0].Rows.Count > previousRowCount)
                                    {
                                        da.Update(myDataSet, "MessageOfTheDayToApplications");
                                    }
                                }
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Copies a message onto a MessageOfTheDay row. An empty Title or Contents and a
        /// LastUpdated or DateCreated equal to DateTime.MinValue are stored as DBNull, so the
        /// database gets NULL rather than an empty string or year 1. Title and Contents must be
        /// non-null, since their Length is read.
        /// </summary>
        private void FillMsgOfTheDayRow(ref DataRow myDataRow, clsMessageOfTheDay message)
        {
            myDataRow["ID"] = message.ID;
            if (message.Title.Length == 0)
                myDataRow["Title"] = DBNull.Value;
            else
                myDataRow["Title"] = message.Title;

            if (message.Contents.Length == 0)
                myDataRow["Contents"] = DBNull.Value;
            else
                myDataRow["Contents"] = message.Contents;
            // A zero priority is stored as the integer 0. Any other value is written as its string
            // text, and the column's type handles the conversion.
            if (message.Priority == 0)
                myDataRow["Priority"] = 0;
            else
                myDataRow["Priority"] = message.Priority.ToString();
            if (message.DateCreated == DateTime.MinValue)
                myDataRow["DateCreated"] = DBNull.Value;
            else
                myDataRow["DateCreated"] = message.DateCreated;
            if (message.LastUpdated == DateTime.MinValue)
                myDataRow["LastUpdated"] = DBNull.Value;
            else
                myDataRow["LastUpdated"] = message.LastUpdated;

            // Format is stored as the enum's integer value.
            myDataRow["Format"] = (int)message.Format;
            myDataRow["Acknowledgeable"] = message.Acknowledgeable;
        }



        /// <summary>
        /// Removes every stored message of the day. It then passes null to both association
        /// deleters, which removes every brand and application link as well. The nested calls take
        /// m_oLockObject again on the same thread, which the re-entrant lock allows.
        /// </summary>
        public void DeleteMessageOfTheDay()
        {
            lock (m_oLockObject)
            {
                using (DbConnection pplusConn = GetDBConnection())
                {
                    string query = "DELETE FROM MessageOfTheDay";
                    DBFactory.GetCommand(m_eCenterpointDBType, query, pplusConn).ExecuteNonQuery();
                }

                // Passing null means no WHERE clause is added, so the whole association table is
                // cleared.
                DeleteMOTDToBrandsAssociations(null);
                DeleteMessageOfTheDayToApplications(null);
            }
        }

        /// <summary>
        /// Deletes application links for the given message IDs, or every row when the list is null
        /// or empty. Each ID is turned into a provider-specific literal by SQLHelper.GetGuidSyntax.
        /// Example: IDs A and B give "DELETE FROM MessageOfTheDayToApplications WHERE MessageID IN
        /// (&lt;A&gt;, &lt;B&gt;)".
        /// </summary>
        private void DeleteMessageOfTheDayToApplications(List<Guid> messages)
        {
            lock (m_oLockObject)
            {
                StringBuilder query = new StringBuilder("DELETE FROM MessageOfTheDayToApplications");

                if (messages != null && messages.Count > 0)
                {
                    bool isFirstElement = true;
                    // The leading space is needed because the base statement ends directly after
                    // the table name.
                    query.Append(" WHERE MessageID IN (");
                    foreach (Guid messageID in messages)
                    {
                        // Only the first ID is written without a preceding ", ", which keeps the
                        // IN list well-formed.
                        if (!isFirstElement)
                        {
                            query.Append(", ");
                        }
                        else
                        {
                            isFirstElement = false;
                        }
                        query.Append(SQLHelper.GetGuidSyntax(m_eCenterpointDBType, messageID));
                    }
                    query.Append(")");
                }

                using (DbConnection pplusConn = GetDBConnection())
                {
                    using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, query.ToString(), pplusConn))
                    {
                        cmd.ExecuteNonQuery();
                    }
                }
            }
        }

        /// <summary>
        /// Compares an incoming message list with the stored MessageOfTheDay rows and clears
        /// acknowledgements for messages whose content counts as changed. It reads the current
        /// table, so it has to run before the stored rows are replaced. Otherwise the stored
        /// LastUpdated already equals the incoming value and nothing is reset. This method takes no
        /// lock.
        /// </summary>
        public void DeleteUserToMOTDAcknowledgementsForUpdatedMOTDs(clsMessageOfTheDayList MOTDs)
        {
            clsMessageOfTheDayList acknowledgmentsToReset = new clsMessageOfTheDayList();
            // The index lets each stored row be matched in constant time. When the incoming list
            // holds duplicate IDs, the first occurrence is the one kept.
            Dictionary<Guid, clsMessageOfTheDay> newMOTDsByID = new Dictionary<Guid, clsMessageOfTheDay>();
            foreach ( clsMessageOfTheDay MOTD in MOTDs )
            {
                if ( !newMOTDsByID.ContainsKey(MOTD.ID))
                {
                    newMOTDsByID.Add(MOTD.ID, MOTD);
                }
            }

            string query = "SELECT ID, LastUpdated FROM MessageOfTheDay";

            using (DbConnection pplusConn = GetDBConnection())
            {
                using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, query, pplusConn))
                {
                    cmd.CommandType = CommandType.Text;

                    using (DbDataReader oReader = cmd.ExecuteReader())
                    {
                        Guid MOTDID = Guid.Empty;
                        DateTime LastUpdated = DateTime.MinValue;
                        while (oReader.Read())
                        {
                            if (oReader[0] != DBNull.Value)
                            {
                                MOTDID = oReader.GetGuid(0);
                            }
                            if (oReader[1] != DBNull.Value)
                            {
                                LastUpdated = oReader.GetDateTime(1);
                            }
                            if (MOTDID != Guid.Empty)
                            {
                                // A stored message that is also incoming is reset when its stored
                                // LastUpdated is NULL, when the incoming copy is newer, or when
                                // the incoming copy is not acknowledgeable. Example: stored 10:00
                                // and incoming 11:00 resets. Equal times on an acknowledgeable
                                // message keep the acknowledgements. Stored messages missing from
                                // the incoming list are ignored.
                                if (newMOTDsByID.ContainsKey(MOTDID) && (LastUpdated == DateTime.MinValue || newMOTDsByID[MOTDID].LastUpdated > LastUpdated || !newMOTDsByID[MOTDID].Acknowledgeable))
                                {
                                    acknowledgmentsToReset.Add(newMOTDsByID[MOTDID]);
                                }
                            }
                        }
                    }
                }
            }

            // The removal call is made only when at least one message qualified.
            if (acknowledgmentsToReset.Count > 0)
            {
                //clear all the acks
                RemoveUserToAcknowledgedMOTDIDs(Guid.Empty, acknowledgmentsToReset);
            }
        }

        #region MessagesOfTheDayToBrands Methods

        /// <summary>
        /// Deletes brand links for the given message IDs, or every row when the list is null or
        /// empty. The ID list is built the same way as in DeleteMessageOfTheDayToApplications.
        /// </summary>
        private void DeleteMOTDToBrandsAssociations(List<Guid> messagesOfTheDay)
        {
            lock (m_oLockObject)
            {
                StringBuilder query = new StringBuilder("DELETE FROM MessageOfTheDayToBrand ");
                if (messagesOfTheDay != null && messagesOfTheDay.Count > 0)
                {
                    bool isFirstElement = true;
                    // There is no leading space here because the base statement already ends with
                    // one.
                    query.Append("WHERE MessageID IN (");
                    foreach (Guid messageID in messagesOfTheDay)
                    {
                        if (!isFirstElement)
                        {
                            query.Append(", ");
                        }
                        else
                        {
                            isFirstElement = false;
                        }
                        query.Append(SQLHelper.GetGuidSyntax(m_eCenterpointDBType, messageID));
                    }
                    query.Append(")");
                }

                using (DbConnection pplusConn = GetDBConnection())
                {
                    using (DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, query.ToString(), pplusConn))
                    {
                        cmd.ExecuteNonQuery();
                    }
                }
            }
        }

        #endregion

        #endregion

        #region Local user authentication

        /// <summary>
        /// Returns the name of the user with the given ID, or "" when no row matches. When
        /// m_bHaveNewUserNameFormat is set, the encrypted UserNameEnc column is read and decrypted,
        /// and a NULL value also yields "". Otherwise the plain UserName column is returned as
        /// stored.
        /// </summary>
        public string GetUserName(Guid UserID)
        {
            lock (m_oLockObject)
            {
                string sName = "";
                string sCenterpointUser;
                DbConnection conn = GetDBConnection();
                //Figure out what query to do based on the user name format.
                if (m_bHaveNewUserNameFormat)
                {
                    // The ID is embedded as a quoted string in Guid's default hyphenated form, not
                    // through SQLHelper.GetGuidSyntax as the other queries in this class do.
                    sCenterpointUser = "Select UserNameEnc from Users where UserID = '" + UserID.ToString() + "'";
                }
                else
                {
                    // Old user name format.
                    sCenterpointUser = "Select UserName from Users where UserID = '" + UserID.ToString() + "'";
                }

                DbCommand myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sCenterpointUser, conn);
                myCommand.CommandType = CommandType.Text;

                DbDataReader myDataReader = myCommand.ExecuteReader();
                // Only the first matching row is used.
                if (myDataReader.Read())
                {
                    // If the new format user names are not loaded we don't even need to do this check.
                    if (m_bHaveNewUserNameFormat)
                    {
                        if (!myDataReader.IsDBNull(0))
                        {
                            sName = new Encryption().DecryptFromString(myDataReader.GetString(0));
                        }
                    }
                    else
                    {
                        sName = myDataReader.GetString(0);
                    }
                }
                myDataReader.Close();

                CloseDBConnection(conn);

                return sName;
            }
        }

        #endregion

        #region Quote Sales Order Methods
        public DataTable GetAllQuote(List<Guid> QuoteID)
        {
            return null;
        }

        public void SetQuoteChangedFlag(Guid QuoteID, bool Changed)
        {
        }

        #endregion

        #region Database methods
        /// <summary>
        /// Returns the fully qualified path for the given database file name.
        /// Does not check whether file exists.
        /// </summary>
        /// <param name="DBFileName">Filename of the database to find.</param>
        /// <returns></returns>
        private string GetBPath(string DBFileName)
        {
            // The folder and file name are joined with a backslash and no check is made. A path
            // that already ends in a backslash therefore gives a doubled separator.
            return m_sDataBasePath + "\\" + DBFileName;
        }

        /// <summary>
        /// Opens a new connection for the configured provider using SqlConnectionString. The caller
        /// owns it and must dispose it, either with using or with CloseDBConnection. Failures from
        /// Open propagate to the caller.
        /// </summary>
        public DbConnection GetDBConnection()
        {
            DbConnection conn = DBFactory.GetConnection(m_eCenterpointDBType, SqlConnectionString);
			conn.Open();

            return conn;
        }

        /// <summary>
        /// Opens and returns a database connection to the specified database file
        /// </summary>
        /// <param name="DatabaseFileName">Database file name to access</param>
        /// <param name="password">Password of the database</param>
        /// <returns>Database connection, or null</returns>
        private DbConnection GetDBConnection(string DatabaseFileName, string password, out DataProviderType type)
        {
            type = DataProviderType.SQLCE;
            // When the file is missing, this returns null while still reporting SQLCE as the
            // type, so callers must check for null rather than rely on the type.
            if (File.Exists(GetBPath(DatabaseFileName)))
            {
                // The provider type for this file comes from DBFactory and replaces the SQLCE
                // default set above.
                type = DBFactory.GetDataProviderType(GetBPath(DatabaseFileName));

                DbConnection conn = DBFactory.GetConnection(type, DBFactory.GetConnectionString(type, GetBPath(DatabaseFileName), password));                
                conn.Open();

                return conn;
            }

            return null;
        }

        /// <summary>
        /// Works like the overload above, except that the password comes from DBFactory.GetPassword
        /// for the detected type and path. It also returns null, with the type left as SQLCE, when
        /// the file does not exist.
        /// </summary>
        private DbConnection GetDBConnection(string DatabaseFileName, out DataProviderType type)
        {
            type = DataProviderType.SQLCE;
            if (File.Exists(GetBPath(DatabaseFileName)))
            {
                type = DBFactory.GetDataProviderType(GetBPath(DatabaseFileName));
                DbConnection conn = DBFactory.GetConnection(type, DBFactory.GetConnectionString(type, GetBPath(DatabaseFileName), DBFactory.GetPassword(type, GetBPath(DatabaseFileName))));
                
                conn.Open();
                
                return conn;
            }

            return null;
        }
        #endregion

        /// <summary>
        /// Accepts null, so it can be called on a connection that was never opened.
        /// </summary>
        public void CloseDBConnection(DbConnection conn)
        {
            if (conn != null)
            {
                conn.Close();
                conn.Dispose();
            }
        }

        private void DisposeReader(DbDataReader oReader)
        {
            if (oReader != null)
            {
                oReader.Close();
                oReader.Dispose();
                // This clears only the local parameter. The caller's variable still refers to the
                // now disposed reader.
                oReader = null;
            }
        }

        /// <summary>
        /// Loads every row of centerpointview into a list. The DefinitionXML column is selected and
        /// copied only when includeDefinitionXML is true. Name, Description and a requested
        /// DefinitionXML are cast directly to string, so a NULL in any of them throws
        /// InvalidCastException.
        /// </summary>
        public CenterpointViewDBList GetAllCenterpointViews(bool includeDefinitionXML)
        {
            CenterpointViewDBList viewsList = new CenterpointViewDBList();
            using (DbConnection pplusConn = GetDBConnection())
            {
                string sPolicies = "SELECT ViewID, Name, Description, IsDefault, Type, GroupChildren ";
                if (includeDefinitionXML)
                {
                    sPolicies += ", DefinitionXML ";
                }

                // With the XML column requested, the text ends "... GroupChildren , DefinitionXML
                // from centerpointview". The spaces in the fragments keep the parts apart.
                sPolicies += "from centerpointview";

                DbCommand myPolicyCommand = DBFactory.GetCommand(m_eCenterpointDBType, sPolicies, pplusConn);
                myPolicyCommand.CommandType = System.Data.CommandType.Text;

                using (DbDataReader myPolicyDataReader = myPolicyCommand.ExecuteReader())
                {
                    while (myPolicyDataReader.Read())
                    {
                        CenterpointViewDB data = new CenterpointViewDB();
                        data.ViewID = Convert.ToInt32(myPolicyDataReader["ViewID"]);
                        data.Name = (string) myPolicyDataReader["Name"];
                        data.Description = (string) myPolicyDataReader["Description"];
                        data.IsDefault = Convert.ToBoolean(myPolicyDataReader["IsDefault"]);
                        data.GroupChildren = Convert.ToBoolean(myPolicyDataReader["GroupChildren"]);
                        // The stored integer is cast to the enum without any check, so a value
                        // with no named member still passes through.
                        data.CenterpointViewType = (CenterpointViewTypes) Convert.ToInt32(myPolicyDataReader["Type"]);

                        if (includeDefinitionXML)
                        {
                            data.DefinitionXML = (string) myPolicyDataReader["DefinitionXML"];
                        }

                        viewsList.Add(data);
                    }
                }
            }

            return viewsList;
        }

        /// <summary>
        /// Fetches one view by its ID through a parameterised query and returns null when no row
        /// matches. All columns, including DefinitionXML, are read, and NULL text columns throw on
        /// the string casts.
        /// </summary>
        public CenterpointViewDB GetCenterpointView(int id)
        {
            CenterpointViewDB view = null;
            using (DbConnection pplusConn = GetDBConnection())
            {
                string sPolicies = "SELECT CenterPointView.* from centerpointview where ViewID = @ID";

                DbCommand myPolicyCommand = DBFactory.GetCommand(m_eCenterpointDBType, sPolicies, pplusConn);
                myPolicyCommand.CommandType = System.Data.CommandType.Text;

                myPolicyCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ID", Convert.ToInt32(id)));

                using (DbDataReader myPolicyDataReader = myPolicyCommand.ExecuteReader())
                {
                    if (myPolicyDataReader.Read())
                    {
                        view = new CenterpointView();
                        view.ViewID = Convert.ToInt32(myPolicyDataReader["ViewID"]);
                        view.Name = (string) myPolicyDataReader["Name"];
                        view.Description = (string)myPolicyDataReader["Description"];
                        view.IsDefault = Convert.ToBoolean(myPolicyDataReader["IsDefault"]);
                        view.GroupChildren = Convert.ToBoolean(myPolicyDataReader["GroupChildren"]);
                        view.DefinitionXML = (string)myPolicyDataReader["DefinitionXML"];
                        view.CenterpointViewType = (CenterpointViewTypes) Convert.ToInt32(myPolicyDataReader["Type"]);
                    }
                }
            }

            return view;
        }

        /// <summary>
        /// Resolves the view to show for a page type. A positive userDefaultView prefers that view
        /// over the type's default. A userDefaultView of -1 skips the database entirely. In that
        /// case, and whenever no row is found, the result is
        /// CenterpointView.CreateDefaultView(type), so a non-null view is always returned.
        /// </summary>
        public CenterpointView GetDefaultCenterpointView(CenterpointViewTypes type, int userDefaultView)
        {
            //It could be that the user wants to not show any panel at all...so -1 is no panel at all
            CenterpointView view = null;            
            if (userDefaultView != -1)
            {
                using (DbConnection pplusConn = GetDBConnection())
                {
                    string sPolicies;
                    // Zero and negative values other than -1 fall to the else branch and fetch
                    // only the type's default view.
                    if (userDefaultView > 0)
                    {
                        //Select the default view or the user default view
                        //One view for each type will be a default the reason for the user default is to allow
                        //for multiple searches from the search page with different columns in each view
                        sPolicies = "SELECT CenterPointView.* from centerpointview where Type = @Type and (ViewID = @ViewID or IsDefault = 1)";
                    }
                    else
                    {
                        //no user default is set, get the default for the page
                        //One view for each type will be a default the reason for the user default is to allow
                        //for multiple searches from the search page with different columns in each view
                        sPolicies = "SELECT CenterPointView.* from centerpointview where Type = @Type and IsDefault = 1";
                    }

                    DbCommand myPolicyCommand = DBFactory.GetCommand(m_eCenterpointDBType, sPolicies, pplusConn);
                    myPolicyCommand.CommandType = System.Data.CommandType.Text;

                    myPolicyCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@Type", Convert.ToInt32(type)));
                    if (userDefaultView > 0)
                    {
                        myPolicyCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ViewID", userDefaultView));
                    }

                    using (DbDataReader myPolicyDataReader = myPolicyCommand.ExecuteReader())
                    {
                        CenterpointViewList viewList = new CenterpointViewList();

                        while (myPolicyDataReader.Read())
                        {
                            // Each row replaces view, so after the loop view holds the last row
                            // read. The DefinitionXML text is deserialised into Fields as each row
                            // is read.
                            view = new CenterpointView();
                            view.ViewID = Convert.ToInt32(myPolicyDataReader["ViewID"]);
                            view.Name = (string) myPolicyDataReader["Name"];
                            view.Description = (string)myPolicyDataReader["Description"];
                            view.IsDefault = Convert.ToBoolean(myPolicyDataReader["IsDefault"]);
                            view.GroupChildren = Convert.ToBoolean(myPolicyDataReader["GroupChildren"]);
                            view.CenterpointViewType = (CenterpointViewTypes) Convert.ToInt32(myPolicyDataReader["Type"]);
                            view.Fields.LoadSerialization((string)myPolicyDataReader["DefinitionXML"]);
                            viewList.Add(view);
                        }

                        //default is user default
                        if (viewList.Count > 1)
                        {
                            foreach (CenterpointView v in viewList)
                            {
                                if (v.ViewID == userDefaultView)
                                {
                                    view = v;
                                    break;
                                }
                            }
                        }
                    }
                }
            }

            if (view == null)
            {
                view = CenterpointView.CreateDefaultView(type);
            }

            return view;
        }

        /// <summary>
        /// Opens its own connection for the replace and disposes it afterwards. Unlike
        /// AddBusinessSegments, this overload takes no lock.
        /// </summary>
        public bool AddCenterpointViews(CenterpointViewDBList centerpointViews)
        {
            using (DbConnection Connection = GetDBConnection())
            {
                return AddCenterpointViews(centerpointViews, Connection);
            }
        }

        /// <summary>
        /// Replaces the whole CenterpointView table. All rows are deleted first, so a null or empty
        /// list leaves the table empty and still returns true. The method returns true whenever it
        /// does not throw. The delete and each insert run as separate statements, so an insert that
        /// throws leaves the earlier rows stored and the rest missing.
        /// </summary>
        public bool AddCenterpointViews(CenterpointViewDBList centerpointViews, DbConnection Connection)
        {
            DeleteCenterpointViews(Connection);
            if (centerpointViews != null && centerpointViews.Count > 0)
            {
                foreach (CenterpointViewDB view in centerpointViews)
                {
                    string query = "insert into CenterpointView (ViewID, Name, Description, Type, IsDefault, GroupChildren, DefinitionXML )Values (@ViewID, @Name, @Description, @CenterpointViewType, @IsDefault, @GroupChildren, @DefinitionXML)";
                    DbCommand cmd = DBFactory.GetCommand(m_eCenterpointDBType, query, Connection);
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@ViewID", view.ViewID));
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@Name", view.Name));
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@Description", view.Description));
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@CenterpointViewType", Convert.ToInt32(view.CenterpointViewType)));
                    // The Boolean flags are written as 0 or 1 through Convert.ToInt32.
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@IsDefault", Convert.ToInt32(view.IsDefault)));
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@GroupChildren", Convert.ToInt32(view.GroupChildren)));
                    cmd.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@DefinitionXML", view.DefinitionXML));
                    cmd.CommandType = System.Data.CommandType.Text;

                    cmd.ExecuteNonQuery();
                }
            }

            return true;
        }

        /// <summary>
        /// Replaces the BusinessSegments table with busSegs on the caller's connection. Existing
        /// rows are deleted first, then each segment is inserted through the adapter. The method
        /// returns true unless it throws.
        /// </summary>
        public bool AddBusinessSegments(BusinessSegmentList busSegs, DbConnection Connection)
        {
            DeleteBusinessSegments(Connection);
            // Get the data
            string sBusinessSegments;
            DbCommand myCommand;
            DataSet myDataSet;
            DataRow myDataRow;

            // The always-false condition makes Fill return the table's schema and key with no
            // rows. The adapter can then generate inserts without loading any data.
            sBusinessSegments = "Select * from BusinessSegments where 1=0";
            myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sBusinessSegments, Connection);
            myCommand.CommandType = CommandType.Text;


            using (DbDataAdapter myDbAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, myCommand))
            {
                //create a dataset so we can save this information through the
                //dataset/dataadapter paradigm
                myDataSet = new DataSet();

                DBFactory.BuildCommand(m_eCenterpointDBType, myDbAdapter); //this forces the commands to be built

                //set the adapters missing schema action so the dataset is built correctly
                myDbAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                //now fill the dataset - this is what actually gets back the data from the database.
                myDbAdapter.Fill(myDataSet, "BusinessSegments");

                foreach (BusinessSegment bseg in busSegs)
                {
                    myDataRow = myDataSet.Tables[0].NewRow();

                    myDataRow["ID"] = bseg.ID;
                    myDataRow["Name"] = bseg.Name;
                    myDataRow["Code"] = bseg.Code;
                    // IsDefault is assigned only when true. Otherwise the column is left unset and
                    // the row gets the column's default.
                    if (bseg.IsDefault)
                    {
                        myDataRow["IsDefault"] = bseg.IsDefault;
                    }

                    // An empty or null SecuritySetting is likewise left unset rather than written
                    // as an empty string.
                    if (!String.IsNullOrEmpty(bseg.SecuritySetting))
                    {
                        myDataRow["SecuritySetting"] = bseg.SecuritySetting;
                    }

                    myDataSet.Tables[0].Rows.Add(myDataRow);
                    // Update runs once per segment. After each call the saved rows are no longer
                    // pending, so each call inserts just the new row. An exception part way
                    // through leaves the earlier segments saved.
                    myDbAdapter.Update(myDataSet, "BusinessSegments");
                }
            }

            return true;
        }

        /// <summary>
        /// Locked wrapper that opens a connection, runs the replace and closes the connection.
        /// </summary>
        public bool AddBusinessSegments(BusinessSegmentList busSegs)
        {
            lock (m_oLockObject)
            {
                DbConnection pplusConn = GetDBConnection();
                bool rtn = AddBusinessSegments(busSegs, pplusConn);
                CloseDBConnection(pplusConn);

                return rtn;
            }
        }

        /// <summary>
        /// Removes every view row. It runs on the caller's connection, which stays open.
        /// </summary>
        private void DeleteCenterpointViews(DbConnection pplusConn)
        {
            string query = "delete from CenterpointView";
            DBFactory.GetCommand(m_eCenterpointDBType, query, pplusConn).ExecuteNonQuery();
        }
        /// <summary>
        /// Removes every business segment row. It runs on the caller's connection, which stays
        /// open.
        /// </summary>
        private void DeleteBusinessSegments(DbConnection pplusConn)
        {
            string query = "delete from BusinessSegments";
            DBFactory.GetCommand(m_eCenterpointDBType, query, pplusConn).ExecuteNonQuery();
        }


        /// <summary>
        /// Replaces one user's business segment links. Only that user's rows are deleted first, so
        /// other users' links are kept. Each element of busSegs is unboxed as an int by the
        /// foreach, so any element of another type throws InvalidCastException.
        /// </summary>
        public bool AddUserToBusinessSegments(Guid UserID, ArrayList busSegs, DbConnection Connection)
        {
            DeleteUserToBusinessSegments(UserID, Connection);
            // Get the data
            string sQuery;
            DbCommand myCommand;
            DataSet myDataSet;
            DataRow myDataRow;

            sQuery = "Select * from UsersToBusinessSegments where 1=0";
            myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sQuery, Connection);
            myCommand.CommandType = CommandType.Text;


            using (DbDataAdapter myDbAdapter = DBFactory.GetDataAdapter(m_eCenterpointDBType, myCommand))
            {
                //create a dataset so we can save this information through the
                //dataset/dataadapter paradigm
                myDataSet = new DataSet();

                DBFactory.BuildCommand(m_eCenterpointDBType, myDbAdapter); //this forces the commands to be built

                //set the adapters missing schema action so the dataset is built correctly
                myDbAdapter.MissingSchemaAction = MissingSchemaAction.AddWithKey;

                //now fill the dataset - this is what actually gets back the data from the database.
                myDbAdapter.Fill(myDataSet, "UsersToBusinessSegments");

                foreach (int sBseg in busSegs)
                {
                    myDataRow = myDataSet.Tables[0].NewRow();

                    // The user ID is stored in its string form rather than as a Guid value.
                    myDataRow["UserID"] = UserID.ToString();
                    myDataRow["BusinessSegmentID"] = sBseg;
                    myDataSet.Tables[0].Rows.Add(myDataRow);
                    // Like AddBusinessSegments, each call sends only the row just added, giving
                    // one insert per segment ID.
                    myDbAdapter.Update(myDataSet, "UsersToBusinessSegments");
                }
            }

            return true;
        }

        /// <summary>
        /// Locked wrapper that opens a connection, runs the replace and closes the connection.
        /// </summary>
        public bool AddUserToBusinessSegments(Guid UserID, ArrayList busSegs)
        {
            lock (m_oLockObject)
            {
                DbConnection pplusConn = GetDBConnection();
                bool rtn = AddUserToBusinessSegments(UserID, busSegs, pplusConn);
                CloseDBConnection(pplusConn);

                return rtn;
            }
        }

        private void DeleteUserToBusinessSegments(Guid UserID, DbConnection pplusConn)
        {
            // The user ID is formatted by SQLHelper.GetGuidSyntax for the provider and
            // concatenated into the statement.
            string query = "delete from UsersToBusinessSegments where UserID = " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID);
            DBFactory.GetCommand(m_eCenterpointDBType, query, pplusConn).ExecuteNonQuery();
        }

        /// <summary>
        /// Returns the segments linked to a user, ordered by name. The subquery keeps only this
        /// user's link rows, and the join attaches the matching segment rows. A user with no links
        /// gets an empty list. This method takes no lock.
        /// </summary>
        public BusinessSegmentList GetBusinessSegmentsForUser(Guid UserID)
        {
            BusinessSegmentList BusinessSegments = new BusinessSegmentList();
            DbConnection conn = GetDBConnection();
            string sQuery;

            sQuery = "SELECT BusinessSegments.* FROM (SELECT * FROM UsersToBusinessSegments where " + SQLHelper.GetGuidSyntax(m_eCenterpointDBType, UserID) + " = UsersToBusinessSegments.UserID) as BSEG INNER JOIN BusinessSegments ON BSEG.BusinessSegmentID = BusinessSegments.ID ORDER BY BusinessSegments.Name";

            DbCommand myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sQuery, conn);
            myCommand.CommandType = CommandType.Text;

            DbDataReader myDataReader = myCommand.ExecuteReader();
            while (myDataReader.Read())
            {
                try
                {
                    BusinessSegment bseg = new BusinessSegment();
                    // The ID is parsed from its text, so any numeric column type the provider
                    // returns is accepted. A row that fails here, or anywhere in this block, is
                    // skipped by the empty catch instead of ending the read.
                    bseg.ID = int.Parse(myDataReader["ID"].ToString());
                    bseg.Name = myDataReader["Name"].ToString();
                    bseg.Code = myDataReader["Code"].ToString();
                    if (myDataReader["IsDefault"] != DBNull.Value)
                    {
                        bseg.IsDefault = Convert.ToBoolean(myDataReader["IsDefault"]);
                    }

                    if (myDataReader["SecuritySetting"] != DBNull.Value)
                    {
                        bseg.SecuritySetting = myDataReader["SecuritySetting"].ToString();
                    }
                    BusinessSegments.Add(bseg);
                }
                catch { }
            }

            myDataReader.Close();
            CloseDBConnection(conn);
            return BusinessSegments;
        }

        /// <summary>
        /// Reads segments on the caller's connection. A null or empty Code returns every segment in
        /// the order the database gives. Otherwise only segments with that exact code are returned,
        /// ordered by name.
        /// </summary>
        private BusinessSegmentList GetBusinessSegments(string Code, DbConnection pplusConn)
        {
            BusinessSegmentList BusinessSegments = new BusinessSegmentList();

            string sQuery;
            sQuery = "SELECT BusinessSegments.* FROM BusinessSegments";
            if (!string.IsNullOrEmpty(Code))
            {
                sQuery += " WHERE BusinessSegments.Code = @Code ORDER BY BusinessSegments.Name";
            }

            DbCommand myCommand = DBFactory.GetCommand(m_eCenterpointDBType, sQuery, pplusConn);
            myCommand.CommandType = CommandType.Text;
            // The @Code parameter is added only when the WHERE clause that uses it was appended.
            if (!string.IsNullOrEmpty(Code))
            {
                myCommand.Parameters.Add(DBFactory.GetParameter(m_eCenterpointDBType, "@Code", Code));
            }

            using (DbDataReader myDataReader = myCommand.ExecuteReader())
            {
                while (myDataReader.Read())
                {
                    try
                    {
                        BusinessSegment bseg = new BusinessSegment();
                        bseg.ID = int.Parse(myDataReader["ID"].ToString());
                        bseg.Name = myDataReader["Name"].ToString();
                        bseg.Code = myDataReader["Code"].ToString();
                        if (myDataReader["IsDefault"] != DBNull.Value)
                        {
                            bseg.IsDefault = Convert.ToBoolean(myDataReader["IsDefault"]);
                        }

                        if (myDataReader["SecuritySetting"] != DBNull.Value)
                        {
                            bseg.SecuritySetting = myDataReader["SecuritySetting"].ToString();
                        }
                        BusinessSegments.Add(bseg);
                    }
                    catch { }
                }
            }
            return BusinessSegments;
        }

        /// <summary>
        /// Locked wrapper that runs the lookup on a new connection. The using block disposes that
        /// connection after the list is built.
        /// </summary>
        public BusinessSegmentList GetBusinessSegments(string Code)
        {
            lock (m_oLockObject)
            {
                using (DbConnection pplusConn = GetDBConnection())
                {
                    return GetBusinessSegments(Code, pplusConn);
                }
            }
        }
    }
}
