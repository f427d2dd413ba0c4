/*
 * Replaces the application assignments of one group or one user, and fills the parameters of a
 * quote command. Each save runs under m_oLockObject inside m_oRetry.ExecuteWithRetry, which
 * supplies the connection and transaction. Inside that, the save optionally reads the current
 * assignments, runs a delete procedure for the owner, and inserts one row for each catalog
 * application whose name matches an enabled flag. When ERP sync is on, it then sends the lists of
 * added and removed application IDs. FillQuotes2Parameters turns "unset" values such as
 * Guid.Empty, DateTime.MinValue, non-positive IDs and nulls into DBNull.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Net.Http;
using FENMERO.ParadigmSqlRetry.SqlServer;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region Methods

        public override void SaveGroupsToApps(Guid GroupID, bool CenterPoint, bool CalnoVio, bool PKTools, bool CreateNewPK, bool EMU, bool CacheManager)
        {
            // Both lists live outside the lambda so the ERP call at the end sees what the last
            // attempt collected.
            var lAppsToAdd = new List<Guid>();
            var lAppsToRemove = new List<Guid>();

            // Without braces, the lock covers only the ExecuteWithRetry statement. Saves that take
            // m_oLockObject run one at a time.
            lock (m_oLockObject)
               m_oRetry.ExecuteWithRetry((conn, trans) =>
               {
                    // Emptied at the start of each run of the lambda. If the retry helper runs it
                    // again, IDs from a failed attempt are not carried over.
                    lAppsToAdd.Clear();
                    lAppsToRemove.Clear();
                    string StrSQLStatement;
                    string StrSQLInsertion;
                    ApplicationsList oApps;
                    string StrApps;

                    // Every current assignment starts as a removal candidate, and apps that get
                    // inserted again are taken back out. Example: the group had A and B and the
                    // flags select B and C, so lAppsToAdd ends as [B, C] and lAppsToRemove as [A].
                    if (AppConfig.DataSyncConfiguration.SyncUserMasterDataToERP) // Save App(s) before changes.
                    {
                        using (var cmd = new SqlCommand("SELECT ApplicationID FROM GroupsToApplications WHERE GroupID = @GroupID", conn, trans))
                        {
                            cmd.CommandTimeout = CommandTimeOut;
                            cmd.CommandType = CommandType.Text;
                            cmd.Parameters.AddWithValue("@GroupID", GroupID);
                            var reader = cmd.ExecuteReader();

                            while (reader.Read())
                            {
                                // A NULL column reads as DBNull, whose ToString is an empty
                                // string, so Guid.Parse would throw FormatException and the
                                // attempt fails.
                                lAppsToRemove.Add(Guid.Parse(reader["ApplicationID"].ToString()));
                            }

                            // The reader must be closed before the next command runs on this
                            // connection. Without MARS, a connection allows only one open reader,
                            // and the delete would throw.
                            reader.Close();
                        }
                    }

                    // Stays empty unless some app is selected; its length later decides whether
                    // the insert batch runs at all.
                    StrSQLStatement = "";
                    // Runs in the same transaction as the inserts, before them, so the inserts
                    // rebuild the group's assignments from the flags alone.
                    using (var cmd = new SqlCommand("DeleteGroupsToApps", conn, trans))
                    {
                        cmd.CommandTimeout = CommandTimeOut;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.AddWithValue("@GroupID", GroupID);
                        cmd.ExecuteNonQuery();
                    }

                    oApps = new ApplicationsList();
                    // The flags are matched against each application this call returns; an
                    // application not in that list can't be inserted.
                    oApps = GetApplications();

                    // This prefix is repeated for each selected app. The batch is a run of
                    // single-row INSERT statements placed back to back, which T-SQL accepts
                    // without separators.
                    StrSQLInsertion = "INSERT INTO GroupsToApplications (GroupID, ApplicationID) ";

                    for (int I = 0; I < oApps.Count; I++)
                    {
                        var app = oApps[I];
                        // Both GUIDs are embedded as quoted text; a GUID's string form holds only
                        // hex digits and hyphens.
                        StrApps = "VALUES ('" + GroupID.ToString() + "', '" +
                                  app.ApplicationID.ToString() + "')";
                        // Names are trimmed and lowercased before the compare, so " CenterPoint "
                        // matches. A name that matches none of the branches is never inserted,
                        // whatever the flags say. A null ApplicationName would throw on Trim.
                        if (app.ApplicationName.Trim().ToLower() == "centerpoint")
                        {
                            if (CenterPoint)
                            {
                                if (app.ApplicationID.ToString().Length > 0)
                                {
                                    // Each selected app adds its own INSERT to the batch, records
                                    // the ID as added, and takes it off the removal list.
                                    // List.Remove deletes only the first match and does nothing if
                                    // the ID is absent.
                                    StrSQLStatement = StrSQLStatement + StrSQLInsertion + StrApps;
                                    lAppsToAdd.Add(app.ApplicationID);
                                    lAppsToRemove.Remove(app.ApplicationID);
                                }
                            }
                        }
                        else if (app.ApplicationName.Trim().ToLower() == "calnovio" || app.ApplicationName.Trim().ToLower() == "scheduler")
                        { // Updated to handle settings for Scheduler
                            // One flag covers both names, so if the catalog holds both
                            // applications, both are inserted.
                            if (CalnoVio)
                            {
                                if (app.ApplicationID.ToString().Length > 0)
                                {
                                    StrSQLStatement = StrSQLStatement + StrSQLInsertion + StrApps;
                                    lAppsToAdd.Add(app.ApplicationID);
                                    lAppsToRemove.Remove(app.ApplicationID);
                                }
                            }
                        }
                        else if (app.ApplicationName.Trim().ToLower() == "pktools")
                        {
                            // Same steps as the branches above; only the name and the flag differ.
                            if (PKTools)
                            {
                                if (app.ApplicationID.ToString().Length > 0)
                                {
                                    StrSQLStatement = StrSQLStatement + StrSQLInsertion + StrApps;
                                    lAppsToAdd.Add(app.ApplicationID);
                                    lAppsToRemove.Remove(app.ApplicationID);
                                }
                            }
                        }
                        else if (app.ApplicationName.Trim().ToLower() == "createnewpk")
                        {
                            if (CreateNewPK)
                            {
                                if (app.ApplicationID.ToString().Length > 0)
                                {
                                    StrSQLStatement = StrSQLStatement + StrSQLInsertion + StrApps;
                                    lAppsToAdd.Add(app.ApplicationID);
                                    lAppsToRemove.Remove(app.ApplicationID);
                                }
                            }
                        }
                        else if (app.ApplicationName.Trim().ToLower() == "emu")
                        {
                            // Names are compared whole, so "emu" matches only an application named
                            // exactly that after trimming and lowercasing.
                            if (EMU)
                            {
                                if (app.ApplicationID.ToString().Length > 0)
                                {
                                    StrSQLStatement = StrSQLStatement + StrSQLInsertion + StrApps;
                                    lAppsToAdd.Add(app.ApplicationID);
                                    lAppsToRemove.Remove(app.ApplicationID);
                                }
                            }
                        }
                        else if (app.ApplicationName.Trim().ToLower() == "cachemanager")
                        {
                            // Last branch; an application matching no branch falls through and is
                            // left unassigned.
                            if (CacheManager)
                            {
                                if (app.ApplicationID.ToString().Length > 0)
                                {
                                    StrSQLStatement = StrSQLStatement + StrSQLInsertion + StrApps;
                                    lAppsToAdd.Add(app.ApplicationID);
                                    lAppsToRemove.Remove(app.ApplicationID);
                                }
                            }
                        }
                    }

                    // When every flag is false, no insert runs. The delete above still removes
                    // all of the group's apps, and the ERP update below reports them as removed.
                    if (StrSQLStatement.Length > 0)
                    {
                        // The whole batch runs as one command in the transaction. No
                        // CommandTimeout is set here, so the SqlCommand default of 30 seconds
                        // applies, not CommandTimeOut.
                        using (var cmd = new SqlCommand(StrSQLStatement, conn, trans))
                        {
                            cmd.CommandType = CommandType.Text;
                            cmd.ExecuteNonQuery();
                        }
                    }

                    // The ERP update is sent from inside the transaction, after any
                    // inserts succeed. If the send throws, the save does not complete.
                    if (AppConfig.DataSyncConfiguration.SyncUserMasterDataToERP)
                    {
                        // Receives the apps inserted this time and the prior apps that were not
                        // inserted again; a kept app appears only in the added list.
                        SendGroupToApplicationUpdate(GroupID, lAppsToAdd, lAppsToRemove);
                    }
                });
        }

        /// <summary>
        /// Does the same as SaveGroupsToApps, but for one user and the UsersToApplications table.
        /// The same name matching and the shared CalnoVio/Scheduler flag apply.
        /// </summary>
        public override void SaveUsersToApps(Guid UserID, bool CenterPoint, bool CalnoVio, bool PKTools, bool CreateNewPK, bool EMU, bool CacheManager)
        {
            // Declared outside the lock so the lambda can capture them; unlike the group save,
            // they are created under the lock.
            List<Guid> lAppsToRemove;
            List<Guid> lAppsToAdd;

            // The braces make the lock cover both the list creation and the whole retried
            // operation.
            lock (m_oLockObject)
            {
                lAppsToAdd = new List<Guid>();
                lAppsToRemove = new List<Guid>();

                m_oRetry.ExecuteWithRetry((conn, trans) =>
                {
                    // Reset on each run of the lambda, so a repeated attempt starts from empty
                    // lists.
                    lAppsToAdd.Clear();
                    lAppsToRemove.Clear();
                    string StrSQLStatement = "";
                    ApplicationsList oApps;
                    string StrSQLInsertion;
                    string StrApps;

                    // The user's current assignments are read first and seed the removal list;
                    // matched apps are taken out of it below.
                    if (AppConfig.DataSyncConfiguration.SyncUserMasterDataToERP) // Save App(s) before changes.
                    {
                        using (var cmd = new SqlCommand("SELECT ApplicationID FROM UsersToApplications WHERE UserID = @UserID", conn, trans))
                        {
                            cmd.CommandTimeout = CommandTimeOut;
                            cmd.CommandType = CommandType.Text;
                            cmd.Parameters.AddWithValue("@UserID", UserID);
                            var reader = cmd.ExecuteReader();

                            while (reader.Read())
                            {
                                // As in the group save, a NULL ApplicationID would make Guid.Parse
                                // throw FormatException.
                                lAppsToRemove.Add(Guid.Parse(reader["ApplicationID"].ToString()));
                            }

                            // Closed before the delete procedure runs on the same connection,
                            // which can't run a command while a reader is still open.
                            reader.Close();
                        }
                    }

                    // Runs before the inserts in the same transaction, so the rows inserted below
                    // define the user's new set.
                    using (var cmd = new SqlCommand("DeleteUsersToApps", conn, trans))
                    {
                        cmd.CommandTimeout = CommandTimeOut;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.AddWithValue("@UserID", UserID);
                        cmd.ExecuteNonQuery();
                    }

                    oApps = new ApplicationsList();
                    // The flags are matched against each application in this list.
                    oApps = GetApplications();

                    // Repeated for each selected app and concatenated into one batch of single-row
                    // inserts.
                    StrSQLInsertion = "INSERT INTO UsersToApplications (UserID, ApplicationID) ";

                    for (int I = 0; I < oApps.Count; I++)
                    {
                        var app = oApps[I];
                        StrApps = "VALUES ('" + UserID.ToString() + "', '" +
                                  app.ApplicationID.ToString() + "')";
                        // Matching ignores case and surrounding spaces.
                        if (app.ApplicationName.Trim().ToLower() == "centerpoint")
                        {
                            if (CenterPoint)
                            {
                                if (app.ApplicationID.ToString().Length > 0)
                                {
                                    // Append the insert and move the ID from the removal list to
                                    // the added list.
                                    StrSQLStatement = StrSQLStatement + StrSQLInsertion +
                                                      StrApps;
                                    lAppsToAdd.Add(app.ApplicationID);
                                    lAppsToRemove.Remove(app.ApplicationID);
                                }
                            }
                        }
                        else if (app.ApplicationName.Trim().ToLower() == "calnovio" || app.ApplicationName.Trim().ToLower() == "scheduler")
                        { // Updated to handle settings for Scheduler
                            // A true flag grants both "calnovio" and "scheduler" when both are in
                            // the catalog.
                            if (CalnoVio)
                            {
                                if (app.ApplicationID.ToString().Length > 0)
                                {
                                    StrSQLStatement = StrSQLStatement + StrSQLInsertion +
                                                      StrApps;
                                    lAppsToAdd.Add(app.ApplicationID);
                                    lAppsToRemove.Remove(app.ApplicationID);
                                }
                            }
                        }
                        else if (app.ApplicationName.Trim().ToLower() == "pktools")
                        {
                            if (PKTools)
                            {
                                if (app.ApplicationID.ToString().Length > 0)
                                {
                                    StrSQLStatement = StrSQLStatement + StrSQLInsertion +
                                                      StrApps;
                                    lAppsToAdd.Add(app.ApplicationID);
                                    lAppsToRemove.Remove(app.ApplicationID);
                                }
                            }
                        }
                        else if (app.ApplicationName.Trim().ToLower() == "createnewpk")
                        {
                            // Same pattern as the branches above; only the name and the flag
                            // change.
                            if (CreateNewPK)
                            {
                                if (app.ApplicationID.ToString().Length > 0)
                                {
                                    StrSQLStatement = StrSQLStatement + StrSQLInsertion + StrApps;
                                    lAppsToAdd.Add(app.ApplicationID);
                                    lAppsToRemove.Remove(app.ApplicationID);
                                }
                            }
                        }
                        else if (app.ApplicationName.Trim().ToLower() == "emu")
                        {
                            if (EMU)
                            {
                                if (app.ApplicationID.ToString().Length > 0)
                                {
                                    StrSQLStatement = StrSQLStatement + StrSQLInsertion +
                                                      StrApps;
                                    lAppsToAdd.Add(app.ApplicationID);
                                    lAppsToRemove.Remove(app.ApplicationID);
                                }
                            }
                        }
                        else if (app.ApplicationName.Trim().ToLower() == "cachemanager")
                        {
                            // An application whose name matches no branch is never inserted, so it
                            // is always dropped from the user.
                            if (CacheManager)
                            {
                                if (app.ApplicationID.ToString().Length > 0)
                                {
                                    StrSQLStatement = StrSQLStatement + StrSQLInsertion +
                                                      StrApps;
                                    lAppsToAdd.Add(app.ApplicationID);
                                    lAppsToRemove.Remove(app.ApplicationID);
                                }
                            }
                        }
                    }

                    // With no app selected nothing is inserted, but the ERP update is still sent,
                    // since the delete has already removed the user's apps.
                    if (StrSQLStatement.Length > 0)
                    {
                        // One command sends every INSERT at once; it uses the default SqlCommand
                        // timeout because CommandTimeout is not set.
                        using (var cmd = new SqlCommand(StrSQLStatement, conn, trans))
                        {
                            cmd.CommandType = CommandType.Text;
                            cmd.ExecuteNonQuery();
                        }
                    }

                    // Sent only after any inserts succeed. Kept apps are in lAppsToAdd only;
                    // lAppsToRemove holds just the apps the user lost.
                    if (AppConfig.DataSyncConfiguration.SyncUserMasterDataToERP)
                    {
                        // Runs inside the retried lambda, after the inserts. An exception here
                        // ends the attempt before the save completes.
                        SendUserToAppUpdate(UserID, lAppsToAdd, lAppsToRemove);
                    }
                });
            }
        }

        #region Quote and Estimate Methods

        /// <summary>
        /// Adds seven named parameters to a command the caller has created; it does not set the
        /// command text or execute it. Values that stand for "not set" in the quote are sent as SQL
        /// NULL through DBNull.Value.
        /// </summary>
        private void FillQuotes2Parameters(SqlCommand cmd, clsQuotation quote, DateTime quoteLastModified)
        {
            // The int is sent as a TinyInt parameter, a SQL type that holds 0 to 255.
            cmd.Parameters.Add("@HashCodeTypeVersion", SqlDbType.TinyInt).Value = Convert.ToInt32(quote.HashCodeTypeVersion);
            // Guid.Empty stands for "no build token" and is stored as NULL instead of the all-zero
            // GUID.
            if (quote.MyBuildTokenId != Guid.Empty)
            {
                cmd.Parameters.Add("@MyBuildTokenId", SqlDbType.UniqueIdentifier).Value = quote.MyBuildTokenId;
            }
            else
            {
                cmd.Parameters.Add("@MyBuildTokenId", SqlDbType.UniqueIdentifier).Value = DBNull.Value;
            }

            // The second argument of AddWithValue is the parameter's first value, not its type.
            // The .Value assignment that follows replaces it with quoteLastModified.
            cmd.Parameters.AddWithValue("@QuoteLastModified", SqlDbType.SmallDateTime).Value
                = quoteLastModified;

            // DateTime.MinValue, the default for an unset DateTime, is sent as NULL. smalldatetime
            // only covers 1900-01-01 through 2079-06-06, so that value could not be stored as a
            // date anyway.
            var pricingLockExpiration = quote.PriceLockExpiration == DateTime.MinValue ? DBNull.Value : (object)quote.PriceLockExpiration;
            cmd.Parameters.AddWithValue("@PriceLockExpiration", SqlDbType.SmallDateTime).Value
                = pricingLockExpiration;

            // Same rule as the expiration: a default date becomes NULL and any other date is sent
            // as is.
            var priceLockReference = quote.PriceLockReference == DateTime.MinValue ? DBNull.Value : (object)quote.PriceLockReference;
            cmd.Parameters.AddWithValue("@PriceLockReference", SqlDbType.SmallDateTime).Value
                = priceLockReference;

            // Zero or a negative ID counts as "no web customer" and is sent as NULL. Example: 0
            // becomes NULL and 17 is sent as 17.
            var webCustomerID = quote.WebCustomerID <= 0 ? DBNull.Value : (object)quote.WebCustomerID;
            cmd.Parameters.AddWithValue("@WebCustomerID", SqlDbType.Int).Value
                = webCustomerID;

            // A nullable ID: a value is sent as is, and null becomes DBNull.
            cmd.Parameters.AddWithValue("@PricingProfileID", SqlDbType.Int).Value =
                quote.PricingProfileID.HasValue ? (object)quote.PricingProfileID.Value : DBNull.Value;
        }

        #endregion Quote and Estimate Methods

        #endregion Methods
    }
}
