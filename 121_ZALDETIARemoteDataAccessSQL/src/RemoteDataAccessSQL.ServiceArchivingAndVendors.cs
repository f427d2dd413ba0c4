/*
 * Reads and writes SQL Server data for one part of RemoteDataAccessSQL: PK automation templates
 * and their conformance-rule links, restoring an archived quote, vendor names, client installers,
 * quote verification state, version-filtering rule history, and support-file chunks saved to disk.
 * Most methods open their own SqlConnection from m_ConnectionString, run parameterized text or
 * stored-procedure commands, and map rows into CommonLibrary types. On error they log through
 * ErrorLogClient, rethrow as a fault exception, and close the connection in a finally block.
 * RestoreQuote and GetVendorsLimitedInfoList instead run their work as lambdas through
 * m_oRetry.ExecuteWithRetry, which supplies the connection and transaction. RestoreQuote's three
 * lambdas must run in order, because later steps read values the first one sets.
 */
#region Using Directives
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Linq;
using System.Net.Http;
using System.Net.NetworkInformation;
using System.Runtime.Caching;
using System.Text;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using ZALDETIA.StockUnitDataAccess;
using Inventory = ZALDETIA.CommonLibrary.Inventory;
using PKConformanceRules = ZALDETIA.CommonLibrary.PKConformanceRules;
using Quotation = ZALDETIA.CommonLibrary.Quotation;
using Scheduling = ZALDETIA.CommonLibrary.Scheduling;
using Security = ZALDETIA.CommonLibrary.Security;

#endregion

namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    ///     Remote data access class for SQL database.
    /// </summary>
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        #region PK Automation Templates

        /// <summary>
        /// Returns templates keyed by ID, either the single template with the given id or every
        /// template of oType, in ID order. When bLimitedInfo is false, each template's
        /// DatabaseConformanceRules is also filled from a second query on the same connection.
        /// </summary>
        public Dictionary<int, PKTestTemplate> GetPKTestTemplates(bool bLimitedInfo, PKAutomationTemplateTypeEnum oType, int id = -1)
        {
            SqlConnection conn = null;
            try
            {
                conn = new SqlConnection(m_ConnectionString);
                conn.Open();
                Dictionary<int, PKTestTemplate> templates;

                // Collects the loaded IDs into an SQL IN list. For templates 4 and 7 it grows to
                // "(4, 7, ", the trailing comma and space are trimmed, and ")" is added, giving
                // "(4, 7)". The values are integers from the reader, not caller text.
                string sIDString = "(";

                StringBuilder sSQL = new StringBuilder();
                // The column list depends on bLimitedInfo, and the same flag is passed to
                // GetPKTestTemplateFromReader, so that helper must read only the columns selected
                // here.
                if (bLimitedInfo)
                {
                    sSQL.Append("Select [ID], [Name], [TemplateType], [Active] from PKAutomationTemplate");
                }
                else
                {
                    sSQL.Append("Select [ID], [Name], [TemplateType], [Active], [RunAsUser], [FromEmailAddress], [EmailSubject], [ToEmailAddress], [ReportID], [BrandID] from PKAutomationTemplate");
                }
                // A positive id selects that one template and oType plays no part in the filter.
                // An id of zero or less (the default -1) returns every template of oType.
                if (id > 0)
                {
                    sSQL.Append(" where ID = @ID");
                }
                else
                {
                    sSQL.Append(" where TemplateType = @Type");
                }

                sSQL.Append(" order by [ID]");
                using (SqlCommand selectCommand = new SqlCommand(sSQL.ToString(), conn))
                {
                    if (id > 0)
                    {
                        selectCommand.Parameters.AddWithValue("@ID", id);
                    }
                    else
                    {
                        selectCommand.Parameters.AddWithValue("@Type", (byte)oType);
                    }
                    using (SqlDataReader reader = selectCommand.ExecuteReader())
                    {
                        templates = new Dictionary<int, PKTestTemplate>();
                        while (reader.Read())
                        {
                            PKTestTemplate template = GetPKTestTemplateFromReader(reader, oType, bLimitedInfo);
                            // Dictionary.Add throws ArgumentException if the same ID is read
                            // twice, so the query must yield distinct IDs.
                            templates.Add(template.ID, template);
                            sIDString = sIDString + template.ID.ToString() + ", ";
                        }
                    }
                    // With no rows the list stays "()", which is not valid SQL, so the rule query
                    // is skipped for an empty result.
                    if (sIDString.EndsWith(", ")) sIDString = sIDString.TrimEnd(new char[] { ',', ' ' });
                    sIDString += ")";

                    // Limited-info results and empty results skip the rule lookup, so their
                    // DatabaseConformanceRules lists get nothing added here.
                    if (!bLimitedInfo && templates.Count > 0)
                    {
                        sSQL = new StringBuilder();
                        sSQL.Append("select ConformanceRuleID, PKAutomationTemplateID from PKAutomationTemplateConformanceRules where PKAutomationTemplateID in ");
                        sSQL.Append(sIDString);

                        // The second command opens only after the first reader has been disposed.
                        // A SqlConnection allows only one open reader at a time unless multiple
                        // active result sets are enabled.
                        using (SqlCommand oCommand = new SqlCommand(sSQL.ToString(), conn))
                        {
                            using (SqlDataReader oManager = oCommand.ExecuteReader())
                            {
                                // Rules are taken from the PrecisionTestTemplate context of
                                // GetPKConformanceRules and indexed by ID, so each link row can be
                                // resolved without another query.
                                PKConformanceRules.PKConformanceRuleList ruleList = GetPKConformanceRules(true, PKConformanceRules.AvailableRuleContexts.PrecisionTestTemplate);
                                Dictionary<int, PKConformanceRules.PKConformanceRule> rules = new Dictionary<int, PKConformanceRules.PKConformanceRule>();
                                foreach (PKConformanceRules.PKConformanceRule rule in ruleList)
                                {
                                    // rule.ID is nullable and .Value is read directly, so every
                                    // rule from that list must carry an ID. Two rules with the
                                    // same ID would make Add throw.
                                    rules.Add(rule.ID.Value, rule);
                                }

                                while (oManager.Read())
                                {
                                    int ruleid = oManager.GetInt32(0);
                                    int templateid = oManager.GetInt32(1);
                                    // Link rows whose rule is outside the loaded rule list, or
                                    // whose template was not loaded, are skipped silently instead
                                    // of raising an error.
                                    if (rules.ContainsKey(ruleid) && templates.ContainsKey(templateid))
                                    {
                                        templates[templateid].DatabaseConformanceRules.Add(rules[ruleid]);
                                    }
                                }
                            }
                        }
                    }
                }
                return templates;
            }
            catch (Exception ex)
            {
                ErrorLogClient log = ErrorLogClient.CreateInstance();
                StringBuilder sb = new StringBuilder();
                sb.AppendFormat("RemoteDataAccessSQL.GetPKTestTemplates()\r\n");

                log.LogError(sb.ToString(), ex);
                // Callers receive the fault produced by ErrorLogClient.ToFaultException rather
                // than the raw SqlException. The original exception is logged first.
                throw ErrorLogClient.ToFaultException(ex);
            }
            finally
            {
                // Runs on both success and failure. The connection is closed only if the
                // constructor succeeded and Open left it open.
                if (conn != null && conn.State == ConnectionState.Open)
                {
                    conn.Close();
                }
            }
        }

        /// <summary>
        /// Returns false when another template of the same type already uses the name. id is the
        /// template being edited, so a template keeps its own name.
        /// </summary>
        public bool IsAutomationTemplateNameAvailable(string name, int id, PKAutomationTemplateTypeEnum type)
        {
            SqlConnection conn = null;
            try
            {
                bool available = true;

                conn = new SqlConnection(m_ConnectionString);
                conn.Open();

                    StringBuilder sSQL = new StringBuilder();
                    // name must not be null. An empty name is reported as available without
                    // querying the database.
                    if (name.Length > 0)
                    {
                        sSQL.Append("Select ID from PKAutomationTemplate Where Name = @Name ");
                        if (id > 0)
                        {
                            // Excluding the caller's own ID means a rename that keeps the current
                            // name still counts as available. For a new template, pass 0 or less.
                            sSQL.Append(" And ID <> @ID");
                        }
                        // Names only need to be unique within one TemplateType, so the same name
                        // may exist under a different type.
                        sSQL.Append(" And TemplateType  = @TemplateType");
                        using (SqlCommand selectCommand = new SqlCommand(sSQL.ToString(), conn))
                        {
                            selectCommand.Parameters.AddWithValue("@Name", name);
                            if (id > 0)
                            {
                                selectCommand.Parameters.AddWithValue("@ID", id);
                            }
                            selectCommand.Parameters.AddWithValue("@TemplateType", (byte)type);
                            using (SqlDataReader reader = selectCommand.ExecuteReader())
                            {
                                // Any matching row makes the name taken. Only HasRows is checked
                                // and no row is actually read.
                                if (reader.HasRows) available = false;
                            }
                        }
                    }

                return available;
            }
            catch (Exception ex)
            {
                ErrorLogClient log = ErrorLogClient.CreateInstance();
                StringBuilder sb = new StringBuilder();
                sb.AppendFormat("RemoteDataAccessSQL.IsAutomationTemplateNameAvailable()\r\n");

                log.LogError(sb.ToString(), ex);
                throw ErrorLogClient.ToFaultException(ex);
            }
            finally
            {
                if (conn != null && conn.State == ConnectionState.Open)
                {
                    conn.Close();
                }
            }
        }

        #endregion
          #region Quote Archiving
        /// <summary>
        /// Restores a quote from the archive database.
        /// </summary>
        public bool RestoreQuote(string QuoteNumber, int? ThreadID = null, List<string> DatabasesWithStoredProcedureAlreadyGenerated = null)
        {
            // These locals are shared by the three retry lambdas below. The first lambda sets
            // gQuoteID, lArchiveQuoteID and sDatabaseName, and the later lambdas read them, so the
            // steps cannot be reordered.
            Guid gQuoteID = Guid.Empty;
            bool rc = false;

            string sArchiveDatabase = m_oArchiveConfiguration.ArchiveCenterpointDatabase;
            long lArchiveQuoteID = 0;
            string sDatabaseName = null;

            // Step one calls GetArchiveDatabaseName to find which archive database holds the
            // quote, the quote's GUID, and its archive ID. The linked-server parameter is sent
            // only when an archive server name is configured.
            m_oRetry.ExecuteWithRetry((pplusretry_conn, pplusretry_trans) =>
            {
                using (SqlCommand command = new SqlCommand("GetArchiveDatabaseName", pplusretry_conn, pplusretry_trans))
                {
                    command.CommandType = CommandType.StoredProcedure;
                    command.Parameters.AddWithValue("@QuoteNumber", QuoteNumber);
                    command.Parameters.AddWithValue("@ArchiveDatabase", sArchiveDatabase);
                    if (!string.IsNullOrEmpty(m_oArchiveConfiguration.ArchiveServerName))
                    {
                        command.Parameters.AddWithValue("@ArchiveLinkServer", m_oArchiveConfiguration.ArchiveServerName);
                    }

                    // The database name output is sized at 128 characters, the length of a SQL
                    // Server identifier.
                    SqlParameter archiveDatabaseName = new SqlParameter("@ArchiveDatabaseName", SqlDbType.NVarChar, 128);
                    archiveDatabaseName.Direction = ParameterDirection.Output;
                    command.Parameters.Add(archiveDatabaseName);

                    SqlParameter quoteID = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
                    quoteID.Direction = ParameterDirection.Output;
                    command.Parameters.Add(quoteID);

                    SqlParameter archiveQuoteID = new SqlParameter("@ArchiveQuoteID", SqlDbType.BigInt);
                    archiveQuoteID.Direction = ParameterDirection.Output;
                    command.Parameters.Add(archiveQuoteID);

                    command.ExecuteNonQuery();

                    // A NULL output leaves the default in place: Guid.Empty for the quote and 0
                    // for the archive ID. An archive ID of 0 then selects the older restore path
                    // in step two.
                    if (quoteID.Value != null && quoteID.Value != DBNull.Value)
                    {
                        gQuoteID = (Guid)quoteID.Value;
                    }
                    if (archiveQuoteID.Value != null && archiveQuoteID.Value != DBNull.Value)
                    {
                        lArchiveQuoteID = Convert.ToInt64(archiveQuoteID.Value);
                    }
                    if (archiveDatabaseName.Value != DBNull.Value)
                    {
                        sDatabaseName = archiveDatabaseName.Value.ToString();
                        // This return leaves only the lambda, with the database name the procedure
                        // reported.
                        return;
                    }

                    // With no name from the procedure, the configured default archive database is
                    // used. If that is also empty the restore stops here, before anything is
                    // written.
                    sDatabaseName = m_oArchiveConfiguration.ArchiveCenterpointDatabase;
                    if (string.IsNullOrEmpty(sDatabaseName))
                    {
                        throw new Exception("The ArchiveFENMERODatabase configuration setting for the default archive database is not present. Contact your system administrator.");
                    }
                }
            });

            // Step two performs the restore, either through the fixed PerformDataRestoration
            // procedure or through a procedure generated for the archive database found in step
            // one.
            m_oRetry.ExecuteWithRetry((conn2, conn2trans) =>
            {
                bool bCreateStoredProcedure;
                string sStoredProcedureName;
                int? iSPID;

                // A zero archive ID, the default when the procedure returned NULL, uses the fixed
                // procedure. Every name comes from AppConfig.ArchiveConfiguraton rather than from
                // step one's result.
                if (lArchiveQuoteID == 0)
                {
                    SqlCommand restoreCommand = new SqlCommand("PerformDataRestoration", conn2, conn2trans);
                    // All four archive database parameters receive the same archive database name,
                    // and the four live-database parameters below all receive CenterpointDatabase.
                    restoreCommand.Parameters.AddWithValue("@ArchiveSchedulerDatabaseName", AppConfig.ArchiveConfiguraton.ArchiveCenterpointDatabase);
                    restoreCommand.Parameters.AddWithValue("@ArchiveInventoryDatabaseName", AppConfig.ArchiveConfiguraton.ArchiveCenterpointDatabase);
                    restoreCommand.Parameters.AddWithValue("@ArchiveCenterpointDatabaseName", AppConfig.ArchiveConfiguraton.ArchiveCenterpointDatabase);
                    restoreCommand.Parameters.AddWithValue("@ArchiveFENMERODatabaseName", AppConfig.ArchiveConfiguraton.ArchiveCenterpointDatabase);
                    restoreCommand.Parameters.AddWithValue("@SchedulerDatabase", AppConfig.ArchiveConfiguraton.CenterpointDatabase);
                    restoreCommand.Parameters.AddWithValue("@InventoryDatabase", AppConfig.ArchiveConfiguraton.CenterpointDatabase);
                    restoreCommand.Parameters.AddWithValue("@CenterpointDatabase", AppConfig.ArchiveConfiguraton.CenterpointDatabase);
                    restoreCommand.Parameters.AddWithValue("@FENMERODatabase", AppConfig.ArchiveConfiguraton.CenterpointDatabase);
                    restoreCommand.Parameters.AddWithValue("@QuoteNumber", QuoteNumber);
                    restoreCommand.Parameters.AddWithValue("@LiveLinkedServer", AppConfig.ArchiveConfiguraton.SourceServerName);
                    restoreCommand.Parameters.AddWithValue("@ArchiveLinkedServer", AppConfig.ArchiveConfiguraton.ArchiveServerName);
                    restoreCommand.Parameters.Add("@return_value", SqlDbType.Int).Direction = ParameterDirection.ReturnValue;
                    restoreCommand.CommandType = CommandType.StoredProcedure;
                    // A 300-second timeout applies to this procedure, rather than the
                    // CommandTimeOut setting used elsewhere in this file.
                    restoreCommand.CommandTimeout = 300;
                    restoreCommand.ExecuteNonQuery();

                    // A return value of -1 from the procedure is turned into an exception, so rc
                    // stays false and the history step in step three is never reached.
                    if (restoreCommand.Parameters["@return_value"].Value.ToString() == "-1")
                    {
                        throw new ApplicationException("An error occurred while running the PerformDataRestoration stored procedure.  Contact FENMERO Support for assistance.");
                    }
                    rc = true;
                    return;
                }

                // The generated procedure's name combines the upper-cased database name with
                // either the thread ID or this session's SPID. Separate callers therefore never
                // replace each other's procedure.
                iSPID = null;
                if (ThreadID.HasValue)
                {
                    // For database "arch2" and ThreadID 5 the name is
                    // "PerformDataRestorationNewFromARCHIVE2n5" style: the prefix, "ARCH2", "n",
                    // then "5".
                    sStoredProcedureName = "PerformDataRestorationNewFrom" + sDatabaseName.ToUpper() + "n" + ThreadID.Value.ToString();
                    // When ThreadID is given, DatabasesWithStoredProcedureAlreadyGenerated must be
                    // non-null. The procedure is then created only once per upper-cased database
                    // name across calls that share the list.
                    bCreateStoredProcedure = !DatabasesWithStoredProcedureAlreadyGenerated.Contains(sDatabaseName.ToUpper());
                }
                else
                {
                    // Without a thread ID, @@SPID of conn2's session makes the name unique, and
                    // the procedure is always created fresh and dropped afterwards.
                    SqlCommand spidCommand = new SqlCommand("SELECT @@SPID", conn2, conn2trans);
                    iSPID = Convert.ToInt32(spidCommand.ExecuteScalar());
                    sStoredProcedureName = "PerformDataRestorationNewFrom" + sDatabaseName.ToUpper() + "spid" + iSPID.ToString();
                    bCreateStoredProcedure = true;
                }
                // Wraps the name as a bracketed identifier, doubling any "]" so the name cannot
                // end the bracket early when concatenated into DROP and EXEC text.
                string sQuotedProcedureName = "[dbo].[" + sStoredProcedureName.Replace("]", "]]") + "]";

                // Creating and running the procedure happens in a nested retry scope with its own
                // connection and transaction. Generation still receives both connections and both
                // transactions.
                m_oRetry.ExecuteWithRetry((wtsconn, wtsconntrans) =>
                {
                    if (bCreateStoredProcedure)
                    {
                        // Any leftover procedure with the same name is dropped before the new
                        // script is created, so the CREATE does not fail because the name exists.
                        SqlCommand dropCommand = new SqlCommand("IF dbo.DoesStoredProcedureExist('dbo', @ProcedureName) = 1 DROP PROCEDURE " + sQuotedProcedureName, wtsconn, wtsconntrans);
                        dropCommand.Parameters.AddWithValue("@ProcedureName", sStoredProcedureName);
                        dropCommand.ExecuteNonQuery();

                        string sProcedureScript = GenerateRestorationStoredProcedure(sStoredProcedureName, conn2, wtsconn, sDatabaseName, m_oArchiveConfiguration.ArchiveServerName, ApplicationDatabaseSchema.IsCalnovioEnvironment(ConnectionString, ref m_IsCalnovioEnvironment), ThreadID, iSPID, conn2trans, wtsconntrans);
                        try
                        {
                            new SqlCommand(sProcedureScript, wtsconn, wtsconntrans).ExecuteNonQuery();
                        }
                        catch (Exception ex)
                        {
                            // Script errors are wrapped with a fixed message, and the SQL error is
                            // kept as the inner exception.
                            throw new Exception("Error generating restoration stored procedure.", ex);
                        }

                        if (ThreadID.HasValue)
                        {
                            // The database is recorded only after its procedure was created
                            // successfully. A failed creation leaves it unrecorded, so a later
                            // call tries again.
                            DatabasesWithStoredProcedureAlreadyGenerated.Add(sDatabaseName.ToUpper());
                        }
                    }

                    try
                    {
                        SqlCommand executeCommand = new SqlCommand(sQuotedProcedureName, wtsconn, wtsconntrans) { CommandType = CommandType.StoredProcedure };
                        executeCommand.Parameters.AddWithValue("@ArchiveQuoteID", lArchiveQuoteID);
                        executeCommand.Parameters.AddWithValue("@QuoteID", gQuoteID);
                        // The procedure reports failure with a -1 return value and explains it
                        // through the three output parameters below, rather than by raising an SQL
                        // error.
                        executeCommand.Parameters.Add("@ReturnValue", SqlDbType.Int).Direction = ParameterDirection.ReturnValue;

                        // int.MaxValue as the size lets the error message output hold VARCHAR(MAX)
                        // text without truncation.
                        SqlParameter errorMessage = new SqlParameter("@ErrorMessage", SqlDbType.VarChar, int.MaxValue);
                        errorMessage.Direction = ParameterDirection.Output;
                        executeCommand.Parameters.Add(errorMessage);

                        SqlParameter errorLine = new SqlParameter("@ErrorLine", SqlDbType.Int);
                        errorLine.Direction = ParameterDirection.Output;
                        executeCommand.Parameters.Add(errorLine);

                        SqlParameter errorNumber = new SqlParameter("@ErrorNumber", SqlDbType.Int);
                        errorNumber.Direction = ParameterDirection.Output;
                        executeCommand.Parameters.Add(errorNumber);

                        executeCommand.CommandTimeout = 300;
                        executeCommand.ExecuteNonQuery();

                        // Builds a message from the procedure's error text, line and number. The
                        // ?. operators keep a null output from throwing while the message is
                        // built.
                        if (executeCommand.Parameters["@ReturnValue"].Value.ToString() == "-1")
                        {
                            string sMessage = "An error occurred while restoring a quote. ";
                            sMessage += errorMessage.Value?.ToString();
                            sMessage = sMessage + " Line: " + errorLine.Value?.ToString() + " Error Number: " + errorNumber.Value?.ToString();
                            throw new ApplicationException(sMessage);
                        }
                        rc = true;
                    }
                    finally
                    {
                        // Only SPID-named procedures are dropped, and this happens even when
                        // execution failed. Thread-named procedures stay in place for reuse by
                        // later calls sharing the same list.
                        if (bCreateStoredProcedure && !ThreadID.HasValue)
                        {
                            new SqlCommand("DROP PROCEDURE " + sQuotedProcedureName, wtsconn, wtsconntrans).ExecuteNonQuery();
                        }
                    }
                });
            });

            // Step three records a RestoreQuote history entry against the GUID from step one. It
            // runs only if the restore did not throw.
            m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                Quotation.HistoryEntry oQHE = new Quotation.HistoryEntry();
                oQHE.HistoryAction = Quotation.HistoryAction.RestoreQuote;
                oQHE.ID = Guid.NewGuid();
                oQHE.QuoteID = gQuoteID;
                oQHE.Note = "Quote was restored from archive";
                // DateTime.MinValue is passed as the date argument of SaveQuoteHistory.
                _historyService.SaveQuoteHistory(oQHE, UserID, MachineID, DateTime.MinValue, conn, trans);
            });

            // Failures surface as exceptions, not as a false return. rc becomes true once either
            // restore path reports success.
            return rc;
        }
        #endregion

        #region Vendor Functions
        /// <summary>
        /// Returns the IDs and names of vendors that are not deleted, ordered by name, using the
        /// connection and transaction supplied by m_oRetry.
        /// </summary>
        public Inventory.VendorLimitedInfoList GetVendorsLimitedInfoList()
        {
            Inventory.VendorLimitedInfoList oVendors = null;

            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {
                // Vendors are read only in a Calnovio environment. In any other environment
                // null is returned, not an empty list.
                if (ApplicationDatabaseSchema.IsCalnovioEnvironment(conn, ref m_IsCalnovioEnvironment, trans))
                {
                    oVendors = new Inventory.VendorLimitedInfoList();

                    // IsDeleted may be NULL, and such rows are treated as not deleted and are
                    // returned.
                    using (SqlCommand oCommand = new SqlCommand("SELECT VendorID, Name FROM Vendors " +
                        " WHERE (IsDeleted = 0 or IsDeleted is Null) ORDER BY Name", conn, trans))
                    {
                        oCommand.CommandTimeout = CommandTimeOut;

                        using (SqlDataReader oManager = oCommand.ExecuteReader())
                        {
                            Inventory.VendorLimitedInfo oVendor = null;
                            while (oManager.Read())
                            {
                                oVendor = new Inventory.VendorLimitedInfo();
                                // Convert is used rather than direct casts, so the column types
                                // only need to be convertible to int and string. A NULL Name
                                // becomes an empty string.
                                oVendor.ID = Convert.ToInt32(oManager["VendorID"]);
                                oVendor.Name = Convert.ToString(oManager["Name"]);
                                oVendors.Add(oVendor);
                            }
                        }
                    }
                }
                return oVendors;
            });
        }
        #endregion       
            #region Client Installers

        /// <summary>
        ///     Get Client Installers
        /// </summary>
        /// <param name="gClientID"></param>
        /// <returns></returns>
        public ClientInstallersList GetClientInstallerList(Guid gClientID)
        {
            // Returns installers linked to the client, with NULL charges turned into 0 and a NULL
            // type defaulting to Manufacturer.
            SqlConnection conn = null;
            try
            {
                conn = new SqlConnection(m_ConnectionString);
                conn.Open();
                ClientInstallersList oClients = new ClientInstallersList();
                ClientInstallers oClient = null;
                // Guid.Empty returns an empty list without querying the database.
                if (gClientID != System.Guid.Empty)
                {
                    using (
                        SqlCommand oCommand =
                            new SqlCommand(
                                "select CTI.* from ClientsToInstallers CTI " +
                                " WHERE CTI.ClientID = @ClientID", conn))
                    {
                        oCommand.Parameters.AddWithValue("@ClientID", gClientID);
                        oCommand.CommandTimeout = CommandTimeOut;
                        oCommand.CommandType = CommandType.Text;
                        using (SqlDataReader oManager = oCommand.ExecuteReader())
                        {
                            while (oManager.Read())
                            {
                                oClient = new ClientInstallers();
                                // ClientID is copied from the argument rather than read from the
                                // row. The WHERE clause guarantees the two match.
                                oClient.ClientID = gClientID;
                                oClient.InstallerID = (Guid)oManager["InstallerID"];
                                // Each of the three charges is read independently, so one NULL
                                // charge does not affect the others.
                                if (oManager["Charge"] != DBNull.Value)
                                    oClient.Charge = Convert.ToDouble(oManager["Charge"]);
                                else
                                    oClient.Charge = 0;
                                if (oManager["CustomerCharge"] != DBNull.Value)
                                    oClient.CustomerCharge = Convert.ToDouble(oManager["CustomerCharge"]);
                                else
                                    oClient.CustomerCharge = 0;
                                if (oManager["ManufacturerCharge"] != DBNull.Value)
                                    oClient.ManufacturerCharge = Convert.ToDouble(oManager["ManufacturerCharge"]);
                                else
                                    oClient.ManufacturerCharge = 0;

                                // The type is converted through its text form. A stored 2 becomes
                                // "2", then short 2, then the InstallationLineType member with
                                // value 2. A value that is not a whole number in short range makes
                                // short.Parse throw.
                                if (oManager["InstallerType"] != DBNull.Value)
                                    oClient.InstallerType =
                                        (CommonLibrary.InstallationLineType)((int)short.Parse(oManager["InstallerType"].ToString()));
                                else
                                    oClient.InstallerType = CommonLibrary.InstallationLineType.Manufacturer;

                                oClients.Add(oClient);
                            }
                        }
                    }
                }
                return oClients;
            }
            catch (Exception ex)
            {
                ErrorLogClient log = ErrorLogClient.CreateInstance();

                StringBuilder nb = new StringBuilder();
                nb.AppendFormat(
                    "RemoteDataAccessSQL.GetClientInstallerList threw an exception while executing this procedure:\r\n\r\n");

                log.LogError(nb.ToString(), ex);
                throw ErrorLogClient.ToFaultException(ex);
            }
            finally
            {
                if (conn != null && conn.State == System.Data.ConnectionState.Open)
                {
                    conn.Close();
                }
            }
        }
        #endregion
        #region Quote Verification Status

        /// <summary>
        /// Gets the pending actions for a quote.
        /// </summary>
        /// <param name="QuoteID">GUID</param>
        /// <returns>QuoteVerificationPendingActions</returns>
        public Quotation.QuoteVerificationPendingActions GetQuoteVerificationPendingActions(Guid QuoteID)
        {
            // Returns the first Action row from GetQuoteVerificationPendingActionForQuote as an
            // enum value.
            SqlConnection conn = null;
            try
            {
                conn = new SqlConnection(m_ConnectionString);
                conn.Open();
                // Undefined is returned when the procedure gives no rows.
                Quotation.QuoteVerificationPendingActions result = Quotation.QuoteVerificationPendingActions.Undefined;
                using (SqlCommand command = new SqlCommand("GetQuoteVerificationPendingActionForQuote", conn))
                {
                    command.CommandType = CommandType.StoredProcedure;

                    command.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier);
                    // Parameters[0] is the @QuoteID parameter added on the line above, since it is
                    // the only parameter.
                    command.Parameters[0].Value = QuoteID;
                    command.CommandTimeout = CommandTimeOut;
                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        //should only be one
                        if (reader.Read())
                        {
                            // Action is converted to a byte before the enum cast, so the stored
                            // value must fit 0 to 255. Rows after the first are ignored.
                            result = (Quotation.QuoteVerificationPendingActions)(Convert.ToByte(reader["Action"]));
                        }
                    }
                }
                return result;
            }
            catch (Exception ex)
            {
                ErrorLogClient errorLogClient = ErrorLogClient.CreateInstance();

                StringBuilder nb = new StringBuilder();
                nb.AppendFormat("RemoteDataAccessSQL.GetQuoteVerificationPendingActions threw an exception while executing this procedure:\r\n\r\n");

                errorLogClient.LogError(nb.ToString(), ex);

                // Errors here are converted by WarehouseResolver.ErrorHandling.ToFaultException
                // rather than ErrorLogClient.ToFaultException, the conversion used by most other
                // methods in this file.
                throw ZALDETIA.CommonLibrary.WarehouseResolver.ErrorHandling.ToFaultException(ex);
            }
            finally
            {
                if (conn != null && conn.State == System.Data.ConnectionState.Open)
                {
                    conn.Close();
                }
            }
        }

        /// <summary>
        /// Gets a quote's overall verification status.
        /// </summary>
        /// <param name="QuoteID">GUID</param>
        /// <returns>QuoteVerificationStatuses</returns>
        public Quotation.QuoteVerificationStatuses GetQuoteVerificationStatus(Guid QuoteID)
        {
            // Returns the quote's overall status from GetQuoteVerificationStatus, reading only the
            // first row of the result.
            SqlConnection conn = null;
            try
            {
                conn = new SqlConnection(m_ConnectionString);
                conn.Open();
                // NA is returned when the procedure gives no row or a NULL status.
                Quotation.QuoteVerificationStatuses result = Quotation.QuoteVerificationStatuses.NA;

                using (SqlCommand command = new SqlCommand("GetQuoteVerificationStatus", conn))
                {
                    command.CommandType = CommandType.StoredProcedure;

                    command.Parameters.Add("@QuoteID", SqlDbType.UniqueIdentifier);
                    command.Parameters[0].Value = QuoteID;
                    command.CommandTimeout = CommandTimeOut;
                    using (SqlDataReader reader = command.ExecuteReader())
                    {
                        //should only be one
                        if (reader.Read() && reader["QuoteVerificationStatus"] != DBNull.Value)
                        {
                            // The byte conversion limits stored statuses to 0 to 255 before they
                            // are cast to QuoteVerificationStatuses.
                            result = (Quotation.QuoteVerificationStatuses)(Convert.ToByte(reader["QuoteVerificationStatus"]));
                        }
                    }
                }
                return result;
            }
            catch (Exception ex)
            {
                ErrorLogClient errorLogClient = ErrorLogClient.CreateInstance();

                StringBuilder nb = new StringBuilder();
                nb.AppendFormat("RemoteDataAccessSQL.GetQuoteVerificationStatus threw an exception while executing this procedure:\r\n\r\n");

                errorLogClient.LogError(nb.ToString(), ex);

                throw ZALDETIA.CommonLibrary.WarehouseResolver.ErrorHandling.ToFaultException(ex);
            }
            finally
            {
                if (conn != null && conn.State == System.Data.ConnectionState.Open)
                {
                    conn.Close();
                }
            }
        }

        #endregion

        #region Version Filtering
        /// <summary>
        /// Returns the change history of a brand's version-filtering rules of one type. It can be
        /// limited to rules whose date range includes today.
        /// </summary>
        public List<VersionRuleHistory> GetVersionRuleHistory(int BrandID, VersionType RuleType, bool IncludeInactiveRules)
        {
            SqlConnection conn = null;
            try
            {
                conn = new SqlConnection(m_ConnectionString);
                conn.Open();
                List<VersionRuleHistory> historyList = new List<VersionRuleHistory>();
                // DetailDescription is selected but is not copied onto the returned objects below.
                string strSql = @"SELECT A.[HistoryID]
                          ,A.[RuleID]
                          ,A.[BrandID]
                          ,A.[BrandVersion]
                          ,A.[RuleType] 
                          ,A.[Action]
                          ,A.[ModifiedDate]
                          ,A.[UserName]
                          ,A.[DetailDescription]
                      FROM [BrandVersionFilteringRuleHistory] A
                      WHERE A.BrandID=@BrandID AND A.RuleType=@RuleType";
                // DATEDIFF(DAY) counts day boundaries, so times are ignored. A rule starting
                // yesterday at 23:00 gives 1 and counts as active, and one ending today at 00:01
                // gives 0 and stays active for the rest of today.
                if (IncludeInactiveRules == false)
                {
                    //Only get history information for still active rules.
                    strSql += @" AND EXISTS (SELECT * FROM BrandVersionFilteringRules B WHERE A.[RuleID] = B.[RuleID] AND DATEDIFF(DAY, B.StartDate, GETDATE()) >= 0 AND DATEDIFF(DAY, GETDATE(), B.EndDate) >= 0 AND B.RuleType=@RuleType)";
                }

                 using (SqlCommand command = new SqlCommand(strSql, conn))
                    {
                        command.CommandType = CommandType.Text;
                        command.Parameters.AddWithValue("@BrandID", BrandID);
                        // The enum is sent as its int value. The same @RuleType filters both the
                        // history rows and the rule lookup in EXISTS.
                        command.Parameters.AddWithValue("@RuleType", (int)RuleType);
                        SqlDataReader reader = command.ExecuteReader();
                        while (reader.Read())
                        {
                            VersionRuleHistory history = new VersionRuleHistory();
                            // These direct casts unbox, so HistoryID, RuleID, BrandID and
                            // BrandVersion must come back as int and Action as smallint. Any other
                            // column type, or NULL, throws InvalidCastException.
                            history.HistoryID = (int)reader["HistoryID"];
                            history.RuleID = (int)reader["RuleID"];
                            history.BrandID = (int)reader["BrandID"];
                            history.BrandVersion = (int)reader["BrandVersion"];
                            // RuleType is set from the argument rather than the row, which the
                            // WHERE clause guarantees to match.
                            history.RuleType = RuleType;
                            history.Action = (CatalogVersionActionType)(short)reader["Action"];
                            // ModifiedDate and User are left at their defaults when the column is
                            // NULL.
                            if (reader["ModifiedDate"] != DBNull.Value)
                                history.ModifiedDate = Convert.ToDateTime(reader["ModifiedDate"]);
                            if (reader["UserName"] != DBNull.Value)
                                history.User = reader["UserName"].ToString();
                            historyList.Add(history);
                        }
                    }
                return historyList;
            }
            catch (Exception ex)
            {
                ErrorLogClient log = ErrorLogClient.CreateInstance();
                StringBuilder nb = new StringBuilder();
                nb.AppendFormat("RemoteDataAccessSQL.GetVersionRuleHistory threw an exception while executing this procedure:\r\n\r\n");
                log.LogError(nb.ToString(), ex);
                throw ErrorLogClient.ToFaultException(ex);
            }
            finally
            {
                if (conn != null && conn.State == ConnectionState.Open)
                {
                    conn.Close();
                }
            }
        }
        #endregion

        #region Custom Envelope  
        /// <summary>
        /// This method retrieves and returns the custom build data for -9 item.
        /// </summary>
        /// <param name="tableID">This corresponds to the CompressedMessagesNQuotes2 data table.</param>
        /// <param name="appPath">This corresponds to the physical path of the application. An example will be <Drive Letter Assignment>:\Users\UserName\AppData\Roaming\IMS</param>
        /// <returns>This returns the full physical path of the zip file containing the custom build file for -9 item.</returns>
        public string GetSupportFilesToFile(Guid tableID, string appPath)
        {
            SqlConnection conn = null;
            // Stays "" when no chunk rows exist, so an empty string means no files were written.
            string sFileName = "";
            try
            {
         


                conn = new SqlConnection(m_ConnectionString);
                conn.Open();

                    DateTime oCreated;
                    Guid oUserID;
                    int iChunkSequence;

                    // Only TableType '3' rows for this TableID are read, with no ORDER BY. The
                    // order does not matter because each chunk's file name carries its own
                    // sequence number.
                    SqlCommand oCommand = new SqlCommand("SELECT UserID, Created, ChunkSequence, ChunkData FROM CompressedMessagesNQuotes2 WHERE TableType = '3' AND TableID = @TableID", conn);
                    oCommand.Parameters.AddWithValue("@TableID", tableID);
                    try
                    {
                        SqlDataReader oManager = oCommand.ExecuteReader();
                        try
                        {
                            while (oManager.Read())
                            {
                                oCreated = Convert.ToDateTime(oManager["Created"]);
                                oUserID = new Guid(oManager["UserID"].ToString());
                                // Convert.ToInt16 throws OverflowException for a sequence outside
                                // short range, before the file is written.
                                iChunkSequence = Convert.ToInt16(oManager["ChunkSequence"]);

                                // The user name is looked up again for every row. For user "jdoe"
                                // and sequence 2 the file written is appPath\jdoe SupportFiles
                                // <tableID>.zip.b64.2.
                                sFileName = appPath + @"\" + GetUserName(oUserID) + " SupportFiles " + tableID.ToString();
                                // File.WriteAllBytes replaces any existing file of the same name.
                                // ChunkData is cast directly, so it must be non-NULL binary data.
                                File.WriteAllBytes(sFileName + ".zip.b64." + iChunkSequence.ToString(), (byte[])oManager["ChunkData"]);
                            }
                        }
                        finally
                        {
                            if (oManager != null)
                                oManager.Dispose();
                        }
                    }
                    finally
                    {
                        if (oCommand != null)
                            oCommand.Dispose();
                    }

                    // Returns the shared base path without the ".zip.b64.N" suffix, built from the
                    // last row read. Callers add the suffixes to locate each chunk.
                    return sFileName;





            }
            catch (Exception ex)
            {
                ErrorLogClient log;

                log = ErrorLogClient.CreateInstance();

                StringBuilder sb = new StringBuilder();
                // The log message carries the tableID, so the failing record can be identified
                // from the log.
                sb.AppendFormat("RemoteData.GetSupportFiles threw an exception while executing.  tableID = {0}\r\n\r\n", tableID);

                log.LogError(sb.ToString(), ex);
                throw ErrorLogClient.ToFaultException(ex);
            }
            finally
            {
                if (conn != null && conn.State == ConnectionState.Open)
                {
                    conn.Close();
                }
            }
        }    
        #endregion
    }
}
