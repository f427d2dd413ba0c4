/*
 * Writes discount buckets and configurator preference and global-change XML into the local
 * database through DBFactory, picking SQL text and parameter style from m_eCenterpointDBType. Each
 * public operation has two overloads: one works on a connection the caller supplies, and a wrapper
 * that takes m_oLockObject, opens a connection with GetDBConnection, delegates, then calls
 * CloseDBConnection. Buckets are upserted one row at a time through a DataSet and data adapter.
 * Preference texts are compared by timestamp against the stored row, stale columns are nulled and
 * rewritten with parameters, and per-locale translations are then inserted or updated in
 * TranslatedPrefsAndGCs.
 */
using System;
using System.Data;
using System.IO.IsolatedStorage;
using System.Data.Common;
using System.Data.SqlClient;
using System.Data.SqlServerCe;
using System.Data.SQLite;
using ZALDETIA.IDataAccess;
using System.Collections;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using PreferencesGlobalChanges = WeltaRia.WebCommon.PreferencesGlobalChanges;
using Ionic.Zip;
using System.Windows.Forms;

namespace ZALDETIA.LocalDataAccess
{
    public partial class clsDataAccess : ZALDETIA.IDataAccess.IDataAccess
    {
        /// <summary>
        /// Adds discount buckets to the Site DB.
        /// Every bucket in the DiscountBucketList passed in is inserted into the database, or updated if it already exists.
        /// If DeleteExistingRecords is set, any existing discount buckets are deleted from the database before the buckets are written.
        /// </summary>
        /// <param name="BucketList">The list of buckets to add.</param>
        /// <param name="DeleteExistingRecords">Flag indicating whether to delete any existing discount bucket records (and thus account for imports)</param>
        /// <param name="Connection">Database connection.</param>
        /// <returns>True if successful, otherwise False.</returns>
        public bool AddDiscountBuckets(ZALDETIA.CommonLibrary.DiscountBucketList BucketList, bool DeleteExistingRecords, DbConnection Connection)
        {
            string s;
            DbCommand dbCommand;
            DataSet oDS;
            DataRow oDR;

            // Deletion runs before the loop, so with the flag set every bucket in the list finds
            // no row and is inserted rather than updated.
            if (DeleteExistingRecords)
            {
                this.DeleteDiscountBuckets(Connection);
            }

            // An empty list writes nothing, but any deletion requested above has already happened
            // and the method still returns true.
            if (BucketList.Count > 0)
            {
                foreach (ZALDETIA.CommonLibrary.DiscountBucket oBucket in BucketList)
                {
                    // The numeric ID is concatenated into the SQL text; the result is either empty
                    // (insert path) or holds the existing row, of which only the first is edited.
                    s = "Select * from DiscountBuckets where DiscountBucketID = " + oBucket.DiscountBucketID.ToString();
                    dbCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, s, Connection);
                    dbCommand.CommandType = CommandType.Text;

                    using (DbDataAdapter oDA = DBFactory.GetDataAdapter(this.m_eCenterpointDBType, dbCommand))
                    {

                        oDS = new DataSet();
                        // The adapter is handed to DBFactory.BuildCommand before Fill; the Update
                        // call at the end of this block uses that same adapter to write the row
                        // back.
                        DBFactory.BuildCommand(this.m_eCenterpointDBType, oDA);
                        // AddWithKey loads primary-key information into the DataTable schema along
                        // with the columns, so the filled row carries its key when it is written
                        // back.
                        oDA.MissingSchemaAction = MissingSchemaAction.AddWithKey;
                        oDA.Fill(oDS, "DiscountBuckets");

                        // NewRow creates a detached row with the table's schema; it does not
                        // become part of the table until Rows.Add below.
                        if (oDS.Tables[0].Rows.Count == 0)
                        {
                            oDR = oDS.Tables[0].NewRow();
                        }
                        else
                        {
                            oDR = oDS.Tables[0].Rows[0];
                        }

                        oDR["DiscountBucketID"] = oBucket.DiscountBucketID;
                        oDR["Name"] = oBucket.Name;
                        oDR["DiscountID"] = oBucket.DiscountID;
                        oDR["TreeID"] = oBucket.TreeID;
                        oDR["DiscountPercent"] = oBucket.DiscountPercent;
                        oDR["LowThreshold"] = oBucket.LowThreshold;
                        oDR["HighThreshold"] = oBucket.HighThreshold;
                        oDR["Priority"] = oBucket.Priority;

                        // DateTime.MinValue means "no date": the column is not assigned, so a new
                        // row keeps the column default and an existing row keeps its stored date.
                        // Example: updating a bucket whose EndDate is MinValue leaves the old
                        // EndDate in place.
                        if (oBucket.StartDate != DateTime.MinValue)
                        {
                            oDR["StartDate"] = oBucket.StartDate;
                        }

                        if (oBucket.EndDate != DateTime.MinValue)
                        {
                            oDR["EndDate"] = oBucket.EndDate;
                        }

                        // The count is still zero for a new row because NewRow did not attach it,
                        // so this test tells the insert case apart from the update case.
                        if (oDS.Tables[0].Rows.Count == 0)
                        {
                            oDS.Tables[0].Rows.Add(oDR);
                        }

                        // Sends one INSERT for an added row or one UPDATE for an edited row; each
                        // bucket is written before the next one is read.
                        oDA.Update(oDS, "DiscountBuckets");
                    } // using
                } // foreach
            }

            // There is no false path; a failed query or update surfaces as an exception instead.
            return true;
        }

        /// <summary>
        /// Convenience overload that owns the connection for the duration of the call.
        /// </summary>
        public bool AddDiscountBuckets(ZALDETIA.CommonLibrary.DiscountBucketList BucketList, bool DeleteExistingRecords)
        {
            DbConnection dbConnection;

            // The lock keeps other methods that use m_oLockObject off the database while this
            // connection is open and in use.
            lock (m_oLockObject)
            {
                dbConnection = GetDBConnection();

                var retval = AddDiscountBuckets(BucketList, DeleteExistingRecords, dbConnection);

                CloseDBConnection(dbConnection);

                return retval;
            }
        }

        /// <summary>
        /// Updates the preferences and global changes of the Configurators table. Changed values are first cleared
        /// and then written with their new values.
        /// </summary>
        /// <param name="prefgc">List of PreferencesGlobalChanged objects</param>
        /// <param name="Connection">Database connection</param>
        /// <returns>True</returns>
        public bool AddPreferencesGlobalChanges(ArrayList prefgc, DbConnection Connection, Dictionary<Guid, Dictionary<int, string>> configIDTranslatedPreferences, Dictionary<Guid, Dictionary<int, string>> configIDTranslatedGlobalChanges)
        {
            // These are assigned only inside the reader loop, once per row read.
            DateTime dtPersistedPreferencesLastUpdated, dtPersistedGlobalChangesLastUpdated, dtPersistedGlobalChangesSeriesLastUpdated; //these will hold the persisted TSS times
            // The value parameters double as flags: non-null means that column is newer on the web
            // service side and must be rewritten.
            DbParameter dbGlobalChangesSeriesParam = null, dbPreferencesParam = null, dbGlobalChangesParam = null;
            DbParameter dbGlobalChangesSeriesLastUpdatedParam = null, dbPreferencesLastUpdatedParam = null, dbGlobalChangesLastUpdatedParam = null;

            // Using this query to see whether a row for the configuratorID
            // is already present in the table and then retrieve the persisted times

            // for each of our preferences global changes recieved from the web service ...
            foreach (PreferencesGlobalChanges pgc in prefgc)
            {
                Guid configuratorID = pgc.ConfiguratorID;

                // Reset per configurator so one configurator's changes cannot trigger writes for
                // the next; the matching LastUpdated parameters are not reset but are only used
                // alongside a non-null value parameter.
                dbPreferencesParam = null;
                dbGlobalChangesParam = null;
                dbGlobalChangesSeriesParam = null;

                // The Guid is embedded as a literal in the provider's syntax via
                // SQLHelper.GetGuidSyntax.
                using (DbCommand dbCommand = DBFactory.GetCommand(this.m_eCenterpointDBType, "Select PrefLastUpdated, GCLastUpdated, GCSLastUpdated FROM Configurators WHERE ConfiguratorID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, configuratorID), Connection))
                {
                    dbCommand.CommandType = CommandType.Text;
                    using (DbDataReader dbgcreader = dbCommand.ExecuteReader())
                    {
                        // If no Configurators row exists for this ID the loop body never runs, all
                        // parameters stay null and nothing is written for it; no row is inserted
                        // here.
                        while (dbgcreader.Read())
                        {
                            // retreieve the last time updated values from the reader
                            if (!dbgcreader.IsDBNull(0))
                                dtPersistedPreferencesLastUpdated = dbgcreader.GetDateTime(0);
                            else
                                dtPersistedPreferencesLastUpdated = DateTime.MinValue;

                            if (!dbgcreader.IsDBNull(1))
                                dtPersistedGlobalChangesLastUpdated = dbgcreader.GetDateTime(1);
                            else
                                dtPersistedGlobalChangesLastUpdated = DateTime.MinValue;

                            if (!dbgcreader.IsDBNull(2))
                                dtPersistedGlobalChangesSeriesLastUpdated = dbgcreader.GetDateTime(2);
                            else
                                dtPersistedGlobalChangesSeriesLastUpdated = DateTime.MinValue;

                            // If the persisted time stamps are older than the one from the web service, update them
                            if (dtPersistedPreferencesLastUpdated < pgc.PreferencesLastUpdated)
                            {
                                // Database can't handle empty strings as it expects a valid XML document
                                var updateValueObj = string.IsNullOrEmpty(pgc.Preferences) ? System.DBNull.Value : (object)pgc.Preferences;

                                // SQL CE gets an NText-typed parameter; every other provider gets
                                // a generic parameter typed as DbType.String.
                                if (m_eCenterpointDBType == DataProviderType.SQLCE)
                                {
                                    dbPreferencesParam = DBFactory.GetParameter(m_eCenterpointDBType, SqlDbType.NText);
                                }
                                else
                                {
                                    dbPreferencesParam = DBFactory.GetParameter(m_eCenterpointDBType);
                                    dbPreferencesParam.DbType = DbType.String;
                                }

                                dbPreferencesParam.Value = updateValueObj;
                                dbPreferencesParam.ParameterName = "@Preferences";
                                // The stamp stored is DateTime.Today (local midnight), not
                                // pgc.PreferencesLastUpdated, so the next run compares incoming
                                // stamps against that date.
                                dbPreferencesLastUpdatedParam = DBFactory.GetParameter(this.m_eCenterpointDBType, "@PrefLastUpdated", DateTime.Today);
                            }
                            // Same pattern as Preferences, for the GlobalChanges column and its
                            // GCLastUpdated stamp.
                            if (dtPersistedGlobalChangesLastUpdated < pgc.GlobalChangesLastUpdated)
                            {
                                object updateValueObj = string.IsNullOrEmpty(pgc.GlobalChanges) ? System.DBNull.Value : (object)pgc.GlobalChanges;

                                if (m_eCenterpointDBType == DataProviderType.SQLCE)
                                {
                                    dbGlobalChangesParam = DBFactory.GetParameter(m_eCenterpointDBType, SqlDbType.NText);
                                }
                                else
                                {
                                    dbGlobalChangesParam = DBFactory.GetParameter(m_eCenterpointDBType);
                                    dbGlobalChangesParam.DbType = DbType.String;
                                }

                                dbGlobalChangesParam.Value = updateValueObj;
                                dbGlobalChangesParam.ParameterName = "@GlobalChanges";
                                dbGlobalChangesLastUpdatedParam = DBFactory.GetParameter(this.m_eCenterpointDBType, "@GCLastUpdated", DateTime.Today);
                            }

                            // Same pattern again, for GlobalChangesSeries and GCSLastUpdated.
                            if (dtPersistedGlobalChangesSeriesLastUpdated < pgc.GlobalChangesSeriesLastUpdated)
                            {
                                object updateValueObj = string.IsNullOrEmpty(pgc.GlobalChangesSeries) ? System.DBNull.Value : (object)pgc.GlobalChangesSeries;

                                if (m_eCenterpointDBType == DataProviderType.SQLCE)
                                {
                                    dbGlobalChangesSeriesParam = DBFactory.GetParameter(m_eCenterpointDBType, SqlDbType.NText);
                                }
                                else
                                {
                                    dbGlobalChangesSeriesParam = DBFactory.GetParameter(m_eCenterpointDBType);
                                    dbGlobalChangesSeriesParam.DbType = DbType.String;
                                }

                                dbGlobalChangesSeriesParam.Value = updateValueObj;
                                dbGlobalChangesSeriesParam.ParameterName = "@GlobalChangesSeries";
                                dbGlobalChangesSeriesLastUpdatedParam = DBFactory.GetParameter(this.m_eCenterpointDBType, "@GCSLastUpdated", DateTime.Today);
                            }
                        }
                    }
                }

                // We got all the parameters we need.
                // If any of the parameters <Preferences, GlobalChanges, GlobalChangesSeries> is updated ...
                // run an update command
                // Generate the update string, use parameters for the attributes that need to be modified
                if (dbPreferencesParam != null || dbGlobalChangesParam != null || dbGlobalChangesSeriesParam != null)
                {
                    string strUpdate = @"UPDATE Configurators SET ";
                    bool blnComma = false;

                    if (dbPreferencesParam != null)
                    {
                        // blnComma starts false, so the first clause written never gets a leading
                        // comma; later clauses do.
                        if (blnComma)
                        {
                            strUpdate += ",";
                        }

                        strUpdate += "Preferences = NULL, PrefLastUpdated = NULL";

                        blnComma = true;
                    }
                    if (dbGlobalChangesParam != null)
                    {
                        if (blnComma)
                        {
                            strUpdate += ",";
                        }

                        strUpdate += "GlobalChanges = NULL, GCLastUpdated = NULL";

                        blnComma = true;
                    }
                    if (dbGlobalChangesSeriesParam != null)
                    {
                        if (blnComma)
                        {
                            strUpdate += ",";
                        }

                        strUpdate += "GlobalChangesSeries = NULL, GCSLastUpdated = NULL";

                        blnComma = true;
                    }

                    strUpdate += " WHERE ConfiguratorID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, configuratorID);

                    // clear pref and GC values
                    using (DbCommand updatecmd = DBFactory.GetCommand(this.m_eCenterpointDBType, strUpdate, Connection))
                    {
                        // Runs before the value updates below, so the columns are cleared first
                        // and then written with their new values.
                        updatecmd.ExecuteNonQuery();
                    }

                    if (dbPreferencesParam != null)
                    {
                        // SQL CE uses named placeholders; other providers get positional "?"
                        // markers, so the order of Parameters.Add must match placeholder order:
                        // the value first, then the timestamp.
                        using (DbCommand updatecmd = DBFactory.GetCommand(this.m_eCenterpointDBType, "UPDATE Configurators SET " + @"Preferences = " + (this.m_eCenterpointDBType == DataProviderType.SQLCE ? "@Preferences" : "?") +
                            @", PrefLastUpdated = " + (this.m_eCenterpointDBType == DataProviderType.SQLCE ? "@PrefLastUpdated" : "?") + " WHERE ConfiguratorID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, configuratorID), Connection))
                        {
                            updatecmd.Parameters.Add(dbPreferencesParam);
                            updatecmd.Parameters.Add(dbPreferencesLastUpdatedParam);
                            updatecmd.ExecuteNonQuery();
                        }
                    }
                    if (dbGlobalChangesParam != null)
                    {
                        // Same two-parameter update for GlobalChanges; the positional order is
                        // again value then timestamp.
                        using (DbCommand updatecmd = DBFactory.GetCommand(this.m_eCenterpointDBType, "UPDATE Configurators SET " + @"GlobalChanges = " + (this.m_eCenterpointDBType == DataProviderType.SQLCE ? "@GlobalChanges" : "?") +
                            @", GCLastUpdated = " + (this.m_eCenterpointDBType == DataProviderType.SQLCE ? "@GCLastUpdated" : "?") + " WHERE ConfiguratorID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, configuratorID), Connection))
                        {
                            updatecmd.Parameters.Add(dbGlobalChangesParam);
                            updatecmd.Parameters.Add(dbGlobalChangesLastUpdatedParam);
                            updatecmd.ExecuteNonQuery();
                        }
                    }
                    if (dbGlobalChangesSeriesParam != null)
                    {
                        // Same two-parameter update for GlobalChangesSeries and GCSLastUpdated.
                        using (DbCommand updatecmd = DBFactory.GetCommand(this.m_eCenterpointDBType, "UPDATE Configurators SET " + @"GlobalChangesSeries = " + (this.m_eCenterpointDBType == DataProviderType.SQLCE ? "@GlobalChangesSeries" : "?") +
                            @", GCSLastUpdated = " + (this.m_eCenterpointDBType == DataProviderType.SQLCE ? "@GCSLastUpdated" : "?") + " WHERE ConfiguratorID = " + SQLHelper.GetGuidSyntax(this.m_eCenterpointDBType, configuratorID), Connection))
                        {
                            updatecmd.Parameters.Add(dbGlobalChangesSeriesParam);
                            updatecmd.Parameters.Add(dbGlobalChangesSeriesLastUpdatedParam);
                            updatecmd.ExecuteNonQuery();
                        }
                    }
                }
            }

            // Last but not least, update the values in the translated preferences/global changes.
            if (configIDTranslatedPreferences != null || configIDTranslatedGlobalChanges != null)
            {
                // Both dictionaries are passed even if one is null; the callee checks each one
                // separately.
                AddPreferencesGlobalChangesTranslations(configIDTranslatedPreferences, configIDTranslatedGlobalChanges, Connection);
            }

            return true;
        }

        /// <summary>
        /// For each configurator and locale key, checks whether a TranslatedPrefsAndGCs row exists,
        /// then either updates only the relevant column or inserts a full row with the other column
        /// set to an empty string.
        /// </summary>
        private void AddPreferencesGlobalChangesTranslations(
            Dictionary<Guid, Dictionary<int, string>> configIDTranslatedPreferences,
            Dictionary<Guid, Dictionary<int, string>> configIDTranslatedGlobalChanges,
            DbConnection Connection)
        {
            string pgcXMLParamName;
            string sqlQuery;
            // Reassigned by each existence check before it is read, so no value carries over
            // between locales.
            bool updateExisting = false;

            // Preferences
            if (configIDTranslatedPreferences != null)
            {
                foreach (Guid configID in configIDTranslatedPreferences.Keys)
                {
                    foreach (int locale in configIDTranslatedPreferences[configID].Keys)
                    {
                        // String.Format with no arguments returns the text unchanged; unlike the
                        // code above, these queries use named @ parameters for every provider.
                        sqlQuery = String.Format("SELECT LCID FROM TranslatedPrefsAndGCs WHERE ConfiguratorID = @ConfigID AND LCID = @LCID");

                        using (DbCommand checkCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sqlQuery, Connection))
                        {
                            checkCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@ConfigID", configID));
                            checkCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@LCID", locale));

                            // ExecuteScalar returns null when the SELECT yields no row, which
                            // selects the INSERT path.
                            updateExisting = (checkCmd.ExecuteScalar() != null);

                        }

                        // Holds the translated preferences text for this configurator and locale,
                        // bound as @PrefXml.
                        pgcXMLParamName = configIDTranslatedPreferences[configID][locale];

                        if (updateExisting)
                        {
                            // When updating an existing row, only the preferences are written;
                            // the GC settings are left as they are.
                            sqlQuery = String.Format("UPDATE TranslatedPrefsAndGCs SET Preferences = @PrefXml WHERE ConfiguratorID = @ConfigID AND LCID = @LCID");
                        }
                        else
                        {
                            // A new row gets GlobalChanges as an empty string. Example:
                            // configurator A with locale 1033 in both dictionaries is inserted
                            // here with empty GlobalChanges, then the global-changes pass finds
                            // the row and updates that column.
                            sqlQuery = String.Format("INSERT INTO TranslatedPrefsAndGCs (ConfiguratorID, LCID, Preferences, GlobalChanges) VALUES (@ConfigID, @LCID, @PrefXml, @GCXml)");
                        }

                        using (DbCommand pgcCommand = DBFactory.GetCommand(m_eCenterpointDBType, sqlQuery, Connection))
                        {
                            // Set parameter values.
                            pgcCommand.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@ConfigID", configID));
                            pgcCommand.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@LCID", locale));
                            pgcCommand.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@PrefXml", pgcXMLParamName));
                            // The same four parameters are added for both statements, although the
                            // UPDATE text references only three of them.
                            pgcCommand.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@GCXml", string.Empty));
                            pgcCommand.ExecuteNonQuery();
                        }
                    }
                }
            }

            // Global Changes
            if (configIDTranslatedGlobalChanges != null)
            {
                foreach (Guid configID in configIDTranslatedGlobalChanges.Keys)
                {
                    foreach (int locale in configIDTranslatedGlobalChanges[configID].Keys)
                    {
                        sqlQuery = String.Format("SELECT LCID FROM TranslatedPrefsAndGCs WHERE ConfiguratorID = @ConfigID AND LCID = @LCID");

                        using (DbCommand checkCmd = DBFactory.GetCommand(this.m_eCenterpointDBType, sqlQuery, Connection))
                        {
                            checkCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@ConfigID", configID));
                            checkCmd.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@LCID", locale));

                            updateExisting = (checkCmd.ExecuteScalar() != null);

                        }

                        pgcXMLParamName = configIDTranslatedGlobalChanges[configID][locale];

                        // Updating an existing row touches only GlobalChanges, keeping any
                        // preferences written earlier.
                        if (updateExisting)
                        {
                            sqlQuery = String.Format("UPDATE TranslatedPrefsAndGCs SET GlobalChanges = @GCXml WHERE ConfiguratorID = @ConfigID AND LCID = @LCID");
                        }
                        else
                        {
                            // Reached only when no row exists for this configurator and locale, so
                            // Preferences is stored as an empty string.
                            sqlQuery = String.Format("INSERT INTO TranslatedPrefsAndGCs (ConfiguratorID, LCID, Preferences, GlobalChanges) VALUES (@ConfigID, @LCID, @PrefXml, @GCXml)");
                        }

                        using (DbCommand pgcCommand = DBFactory.GetCommand(m_eCenterpointDBType, sqlQuery, Connection))
                        {
                            // Set parameter values.
                            pgcCommand.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@ConfigID", configID));
                            pgcCommand.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@LCID", locale));
                            pgcCommand.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@PrefXml", string.Empty));
                            // Binds the translated global-changes text as @GCXml; @PrefXml is the
                            // empty string, and it is used only by the INSERT.
                            pgcCommand.Parameters.Add(DBFactory.GetParameter(this.m_eCenterpointDBType, "@GCXml", pgcXMLParamName));
                            pgcCommand.ExecuteNonQuery();
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Convenience overload that holds the lock and its own connection for the whole batch.
        /// </summary>
        public bool AddPreferencesGlobalChanges(ArrayList prefgc, Dictionary<Guid, Dictionary<int, string>> configIDTranslatedPreferences, Dictionary<Guid, Dictionary<int, string>> configIDTranslatedGlobalChanges)
        {
            bool bRet;

            // With an empty list no connection is opened and true is returned at once; the
            // translation dictionaries are then not written, even when they are non-null.
            if (prefgc.Count > 0)
            {
                lock (m_oLockObject)
                {
                    DbConnection dbCenterpointConnection = GetDBConnection();

                    bRet = AddPreferencesGlobalChanges(prefgc, dbCenterpointConnection, configIDTranslatedPreferences, configIDTranslatedGlobalChanges);

                    CloseDBConnection(dbCenterpointConnection);
                }
            }
            else
                bRet = true;

            return bRet;
        }
    }
}
