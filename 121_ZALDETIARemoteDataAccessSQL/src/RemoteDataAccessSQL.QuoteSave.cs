/*
 * Loads configurator definitions and saves quotations to SQL Server, running each unit of work
 * through m_oRetry, which supplies the connection and transaction. GetAllConfigurators picks one
 * of four SELECT texts depending on test-version permission and whether translations are wanted.
 * It maps each row to a ConfiguratorStruct, then adds version XML and brand data to each. A save
 * goes from the AddQuote/AddSmartQuote overloads to the full AddSmartQuote, which checks the
 * archive and calls SaveQuote. SaveQuote upserts Quotes and Quotes2, writes child records and then
 * history, all on the one connection and transaction passed down. Helpers replace a quote's dealer
 * vendor rows and its discount totals.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Globalization;
using System.IO.Compression;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.History;
using ZALDETIA.IDataAccess;
using ZALDETIA.RemoteDataAccessSQL.RemoteDataAccessSQLResources;
using FENMERO.ParadigmSqlRetry.SqlServer;
using System.Runtime.InteropServices;
using System.Security.Cryptography.X509Certificates;
using ZALDETIA.User;

namespace ZALDETIA.RemoteDataAccessSQL
{
    /// <summary>
    /// Summary description for RemoteDataAccessSQL.
    /// </summary>
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        /// <summary>
        /// Returns one entry per configurator, each at its highest PK version, ordered by fldOrder,
        /// with translated Preferences and GlobalChanges swapped in when a translation for the
        /// chosen LCID exists and isn't empty.
        /// </summary>
        public override ConfiguratorStructList GetAllConfigurators(bool IncludeTestPK, int? LCID = null)
        {
            // An LCID of -1 means no translation is read. It is forced whenever AppConfig exists
            // and has translation checks switched off, even if the caller passed an LCID.
            // Otherwise a caller's LCID is kept, or the current culture's LCID is used (1033 under
            // en-US).
            if (base.AppConfig != null && !base.AppConfig.CheckForTranslatedPrefsGlobalChanges)
                LCID = -1; // don't get the translation
            else if (!LCID.HasValue)
                LCID = CultureInfo.CurrentCulture.LCID;

            // The list is created inside the lambda, so an attempt that is retried starts from an
            // empty list and doesn't keep rows from a failed try.
            return m_oRetry.ExecuteWithRetry((conn, trans) =>
            {

                string strSQL;
                ConfiguratorStructList configs = new ConfiguratorStructList();

                // The latest version of any pktype is taken only when the caller asks for test
                // versions and the user's security grants "InternalTestPK". Otherwise the else
                // branch limits the MAX lookup to pktype 0, NULL or 3.
                if (IncludeTestPK && UserSecurityParser.ValidateSecurity(GetUserSecurity(), "InternalTestPK"))
                {
                    strSQL = "SELECT     Configurators.ConfiguratorID, Configurators.ConfiguratorName, Configurators.ConfiguratorType, Configurators.AssemblyName, ";
                    strSQL += " Configurators.ClassName, Configurators.LastUpdateCheck, Configurators.TTL, Versions.Version, Versions.VersionID, ";
                    strSQL += "Versions.PKVersion, ";
                    // With LCID -1 the Translated* columns are left out of the select list, so the
                    // row mapping below must not read them in that case.
                    if (LCID == -1)
                    {
                        strSQL += " Versions.WorkingPath, Configurators.GlobalChanges, Configurators.Preferences, Configurators.GlobalChangesSeries, ";
                        strSQL += " Versions.LocalDataAccessType, versions.IncrementalPKType, versions.CompiledPKDLLType";
                        strSQL += " FROM         Configurators INNER JOIN";
                        strSQL += " Versions ON Configurators.ConfiguratorID = Versions.ConfiguratorID";
                        // The correlated subquery keeps, for each configurator, only the Versions
                        // rows whose PKVersion equals that configurator's maximum. If two versions
                        // share the maximum, both rows come back.
                        strSQL += " WHERE     (Versions.PKVersion =";
                        strSQL += " (SELECT     MAX(pkversion)";
                        strSQL += " FROM          versions";
                        strSQL += " WHERE      versions.configuratorid = configurators.ConfiguratorID))";
                        strSQL += " ORDER BY Configurators.fldOrder";
                    }
                    else
                    {
                        // The LEFT JOIN keeps configurators that have no translation for @LCID;
                        // their TranslatedGlobalChanges and TranslatedPreferences come back as
                        // NULL and fall back to the base columns.
                        strSQL += " Versions.WorkingPath, Configurators.GlobalChanges, TranslatedPrefsAndGCs.GlobalChanges AS TranslatedGlobalChanges, Configurators.Preferences, TranslatedPrefsAndGCs.Preferences AS TranslatedPreferences, Configurators.GlobalChangesSeries, ";
                        strSQL += " Versions.LocalDataAccessType, versions.IncrementalPKType, versions.CompiledPKDLLType";
                        strSQL += " FROM         Configurators INNER JOIN";
                        strSQL += " Versions ON Configurators.ConfiguratorID = Versions.ConfiguratorID";
                        strSQL += " LEFT JOIN TranslatedPrefsAndGCs";
                        strSQL += " ON TranslatedPrefsAndGCs.ConfiguratorID = Configurators.ConfiguratorID AND TranslatedPrefsAndGCs.LCID = @LCID";
                        strSQL += " WHERE     (Versions.PKVersion =";
                        strSQL += " (SELECT     MAX(pkversion)";
                        strSQL += " FROM          versions";
                        strSQL += " WHERE      versions.configuratorid = configurators.ConfiguratorID))";
                        strSQL += " ORDER BY Configurators.fldOrder";
                    }
                }
                else
                {
                    strSQL = "SELECT     Configurators.ConfiguratorID, Configurators.ConfiguratorName, Configurators.ConfiguratorType, Configurators.AssemblyName, ";
                    strSQL += "   Configurators.ClassName, Configurators.LastUpdateCheck, Configurators.TTL, Versions.Version, Versions.VersionID, ";
                    strSQL += "Versions.PKVersion, ";
                    if (LCID == -1)
                    {
                        strSQL += "   Versions.WorkingPath, Configurators.GlobalChanges, Configurators.Preferences, Configurators.GlobalChangesSeries, ";
                        strSQL += "   Versions.LocalDataAccessType, versions.IncrementalPKType, versions.CompiledPKDLLType ";
                        strSQL += " FROM         Configurators INNER JOIN ";
                        strSQL += "   Versions ON Configurators.ConfiguratorID = Versions.ConfiguratorID ";
                        strSQL += " WHERE     (Versions.PKVersion = ";
                        strSQL += "      (SELECT     MAX(pkversion) ";
                        strSQL += "        FROM          versions ";
                        // Same max-version lookup as above, but only versions whose pktype is 0, 3
                        // or NULL are candidates, so other types never become the chosen version
                        // here.
                        strSQL += " WHERE      versions.configuratorid = configurators.ConfiguratorID AND (versions.pktype = 0 OR ";
                        strSQL += " versions.pktype IS NULL or versions.pktype = 3))) ";
                        strSQL += " ORDER BY Configurators.fldOrder ";
                    }
                    else
                    {
                        strSQL += "   Versions.WorkingPath, Configurators.GlobalChanges, TranslatedPrefsAndGCs.GlobalChanges AS TranslatedGlobalChanges, Configurators.Preferences, TranslatedPrefsAndGCs.Preferences AS TranslatedPreferences, Configurators.GlobalChangesSeries, ";
                        strSQL += "   Versions.LocalDataAccessType, versions.IncrementalPKType, versions.CompiledPKDLLType ";
                        strSQL += " FROM         Configurators INNER JOIN ";
                        strSQL += "   Versions ON Configurators.ConfiguratorID = Versions.ConfiguratorID ";
                        strSQL += " LEFT JOIN TranslatedPrefsAndGCs";
                        strSQL += " ON TranslatedPrefsAndGCs.ConfiguratorID = Configurators.ConfiguratorID AND TranslatedPrefsAndGCs.LCID = @LCID ";
                        strSQL += " WHERE     (Versions.PKVersion = ";
                        strSQL += "      (SELECT     MAX(pkversion) ";
                        strSQL += "        FROM          versions ";
                        strSQL += " WHERE      versions.configuratorid = configurators.ConfiguratorID AND (versions.pktype = 0 OR ";
                        strSQL += " versions.pktype IS NULL or versions.pktype = 3))) ";
                        strSQL += " ORDER BY Configurators.fldOrder ";
                    }

                }

                // The command joins the retry's transaction, so it sees any uncommitted work in
                // that transaction.
                using (SqlCommand cmd = new SqlCommand(strSQL, conn, trans))
                {
                    cmd.CommandTimeout = CommandTimeOut;
                    cmd.CommandType = CommandType.Text;
                    cmd.Parameters.AddWithValue("@ConfigID", GetConfiguratorID(ConfiguratorTypes.WindowAndDoor, conn, trans).ToString());
                    cmd.Parameters.AddWithValue("@LCID", LCID);
                    using (SqlDataReader rdr = cmd.ExecuteReader())
                    {
                        while (rdr.Read())
                        {
                            ConfiguratorStruct con = new ConfiguratorStruct();
                            // These columns are cast directly, so a NULL in any of them throws
                            // InvalidCastException. Only the three type columns, the translation
                            // columns, GlobalChanges, Preferences and GlobalChangesSeries are
                            // checked for DBNull.
                            con.AssemblyName = (string)rdr["AssemblyName"];
                            con.ClassName = (string)rdr["ClassName"];
                            con.ConfiguratorID = (Guid)rdr["ConfiguratorID"];
                            con.ConfiguratorName = (string)rdr["ConfiguratorName"];
                            con.LastUpdateCheck = (DateTime)rdr["LastUpdateCheck"];
                            con.TTL = (int)rdr["TTL"];
                            con.VersionNumber = (int)rdr["Version"];
                            con.Version = (Guid)rdr["VersionID"];
                            con.WorkingPath = (string)rdr["WorkingPath"];
                            // The reader's name lookup falls back to a case-insensitive match, so
                            // "PkVersion" finds the PKVersion column.
                            con.PKVersion = (int)rdr["PkVersion"];
                            con.ConfiguratorType = (int)rdr["ConfiguratorType"];
                            // These three type fields are set only when the column is non-NULL;
                            // otherwise they keep whatever default ConfiguratorStruct gives them.
                            if (rdr["IncrementalPKType"] != DBNull.Value)
                                con.IncrementalPKType = (int)rdr["IncrementalPKType"];
                            if (rdr["CompiledPKDLLType"] != DBNull.Value)
                                con.CompiledPKDLLType = (int)rdr["CompiledPKDLLType"];
                            if (rdr["LocalDataAccessType"] != DBNull.Value)
                                con.LocalDataAccessType = (int)rdr["LocalDataAccessType"];

                            // The LCID check comes first so the Translated* columns, absent from
                            // the -1 queries, are never read. A translated value wins only when it
                            // is non-NULL and non-empty. Otherwise the base column is used, and ""
                            // if that is NULL too.
                            if (LCID != -1 && rdr["TranslatedGlobalChanges"] != DBNull.Value && rdr["TranslatedGlobalChanges"].ToString() != "")
                                con.GlobalChanges = (string)rdr["TranslatedGlobalChanges"];
                            else if (rdr["GlobalChanges"] != DBNull.Value)
                                con.GlobalChanges = (string)rdr["GlobalChanges"];
                            else
                                con.GlobalChanges = "";
                            // Same fallback order as GlobalChanges: non-empty translation, then
                            // base Preferences, then "".
                            if (LCID != -1 && rdr["TranslatedPreferences"] != DBNull.Value && rdr["TranslatedPreferences"].ToString() != "")
                                con.Preferences = (string)rdr["TranslatedPreferences"];
                            else if (rdr["Preferences"] != DBNull.Value)
                                con.Preferences = (string)rdr["Preferences"];
                            else
                                con.Preferences = "";

                            // A NULL series becomes "" so callers always get a string.
                            if (rdr["GlobalChangesSeries"] != DBNull.Value)
                                con.GlobalChangesSeries = (string)rdr["GlobalChangesSeries"];
                            else
                                con.GlobalChangesSeries = "";

                            configs.Add(con);
                        }
                    }
                }

                // This runs after the reader is disposed, so the extra lookups can send their own
                // commands on the same connection and transaction.
                foreach (ConfiguratorStruct con in configs)
                {
                    con.PKVersionXML = GetPKVersionXML(con.ConfiguratorType, con.PKVersion, conn, trans);

                    con.BrandPKVersionInformation = GetBrandPKVersions(con.ConfiguratorType, con.PKVersion, conn, trans);

                    // BrandIDs is rebuilt from the keys of BrandPKVersionInformation, so the two
                    // always list the same brands.
                    con.BrandIDs = new List<int>(con.BrandPKVersionInformation.Keys);
                }

                return configs;
            });
        }

        /// <summary>
        /// Saves the quote in one retried unit of work and returns history and timestamp details.
        /// An archived quote is refused with its own exception rather than the generic save error.
        /// </summary>
        public override void AddSmartQuote(clsQuotation quote, HistoryAction? overrideHistoryAction, out Guid quoteHistoryID, out bool wasLikelyFirstSave, out DateTime quoteLastModified, out DateTime existingQuoteLastModified)
        {
            // Out parameters can't be used inside a lambda, so the work writes these locals. They
            // are copied to the out parameters only after ExecuteWithRetry returns normally.
            bool tempWasLikelyFirstSave = false;
            Guid tempQuoteHistoryID = Guid.Empty;
            DateTime tempQuoteLastModified = DateTime.MinValue;
            DateTime tempExistingQuoteLastModified = DateTime.MinValue;

            wasLikelyFirstSave = false;
            quoteHistoryID = Guid.Empty;
            quoteLastModified = DateTime.MinValue;
            existingQuoteLastModified = DateTime.MinValue;
            // The archive error is kept here instead of being thrown inside the lambda. Throwing
            // it after the try keeps it from being wrapped in the QuoteSaveExceptionMessage
            // wrapper below.
            Exception oArchiveException = null;

            try
            {
                m_oRetry.ExecuteWithRetry((oConn, trans) =>
                {
                    // Returning from the lambda ends the unit of work without calling SaveQuote,
                    // so nothing is written for an archived quote and the out values stay at their
                    // defaults.
                    if (QuoteExistsInArchive(quote.QuotationID, oConn, trans))
                    {
                        oArchiveException = new Exception(string.Format(RemoteDataAccessSQLResources.Strings.QuoteArchivedExceptionMessage, GetQuoteArchiveDate(quote.QuotationID).ToShortDateString()));
                        return;
                    }

                    SaveQuote(quote, overrideHistoryAction, out tempQuoteHistoryID, out tempWasLikelyFirstSave, out tempQuoteLastModified, oConn, trans, out tempExistingQuoteLastModified);
                });

                quoteHistoryID = tempQuoteHistoryID;
                wasLikelyFirstSave = tempWasLikelyFirstSave;
                quoteLastModified = tempQuoteLastModified;
                existingQuoteLastModified = tempExistingQuoteLastModified;
            }
            catch (Exception e)  // rethrow
            {
                // Any failure during the check or the save, including one that m_oRetry gives up
                // on, reaches the caller as this resource-message exception with the cause as its
                // inner exception.
                throw new Exception(RemoteDataAccessSQLResources.Strings.QuoteSaveExceptionMessage, e);
            }

            // Reached only when no exception was thrown; an archived quote ends here with the
            // message that shows the archive date.
            if (oArchiveException != null)
                throw oArchiveException;
        }

        /// <summary>
        /// Performs the whole save on the caller's connection and transaction. Order matters: the
        /// existing row and old history are read before any write, the header tables are written
        /// before children, and history is generated last so it reflects the saved state.
        /// </summary>
        private void SaveQuote(clsQuotation quote, HistoryAction? overrideHistoryAction, out Guid quoteHistoryID, out bool wasLikelyFirstSave, out DateTime quoteLastModified, SqlConnection conn, SqlTransaction trans, out DateTime existingQuoteLastModified)
        {
            wasLikelyFirstSave = false;
            quoteHistoryID = Guid.Empty;
            quoteLastModified = DateTime.MinValue;

            // The existing row and server time are read before anything is written. This gives the
            // "already exists" decision, the prior quote number and the old history snapshot.
            QuoteExistingData existingQuoteInSql = GetExistingQuote(quote.QuotationID, conn, trans);

            // A save counts as likely first when no Quotes row exists or the row looks like a stub
            // (QuoteSeemsLikeStub).
            wasLikelyFirstSave = !existingQuoteInSql.QuoteExists || existingQuoteInSql.QuoteSeemsLikeStub;
            // NewQuoteLastModified is the timestamp handed to the children, parents, schema-two
            // tables and every history entry below, so all rows from this save share one value.
            quoteLastModified = existingQuoteInSql.NewQuoteLastModified;
            existingQuoteLastModified = existingQuoteInSql.ExistingQuoteLastModified;

            SaveProjectInfo(quote);

            // A quote number already on the quote is kept. Otherwise the stored number is reused,
            // and only when neither exists is a new one taken from GetNextQuoteNumber.
            if (string.IsNullOrEmpty(quote.UserQuoteNumber))
                quote.UserQuoteNumber = string.IsNullOrEmpty(existingQuoteInSql.QuoteNumber) ? GetNextQuoteNumber() : existingQuoteInSql.QuoteNumber;

            // LastServerUpdate never moves backward: if the stored value is newer, it replaces the
            // quote's value.
            if (quote.LastServerUpdate < existingQuoteInSql.LastServerUpdate)
                quote.LastServerUpdate = existingQuoteInSql.LastServerUpdate;

            string oldHistoryXMLComp = null;
            // The old history XML must be loaded before the Quotes update and the new snapshot,
            // because GenerateQuoteHistory compares against it. A new quote uses an empty string
            // as its baseline.
            if (existingQuoteInSql.QuoteExists)
            {
                oldHistoryXMLComp = LoadOrCreateQuoteHistoryXML(quote.QuotationID, existingQuoteInSql, conn, trans);
                // The compressed history is already copied to oldHistoryXMLComp, so clearing it
                // here lets the large string go while the rest of the save runs.
                existingQuoteInSql.HistoryXMLComp = null; //set to null, because we should free this string
            }
            else
                oldHistoryXMLComp = string.Empty;

            #region update Quotes table

            // FillQuoteParameters builds one parameter list. The helper then turns it into an
            // UPDATE keyed by @QuoteID when the row exists, or into an INSERT for a new quote.
            using (SqlCommand cmd = CreateCommand(conn, null, CommandType.Text, trans))
            {
                SqlParameter pQuoteID = cmd.Parameters.AddWithValue("@QuoteID", quote.QuotationID);
                FillQuoteParameters(cmd, quote, existingQuoteInSql);
                if (existingQuoteInSql.QuoteExists)
                    SetUpdateCommandFromParameters("Quotes", cmd, pQuoteID);
                else
                    SetInsertCommandFromParameters("Quotes", cmd);

                cmd.ExecuteNonQuery();
            }

            // Error status and message are written through a separate static helper after the main
            // Quotes row, inside the same transaction.
            RemoteDataAccessSQLStatic.UpdateQuoteErrorStatusAndMessage(quote.QuotationID, quote.QuoteError, quote.QuoteErrorMessage, CommandTimeOut, conn, trans);

            #endregion

            #region update Quotes2 table


            // Quotes2 is checked on its own rather than relying on QuoteExists, so a quote that
            // has a Quotes row but no Quotes2 row gets an INSERT here.
            using (SqlCommand cmd = CreateCommand(conn, null, CommandType.Text, trans))
            {
                SqlParameter pQuoteID = cmd.Parameters.AddWithValue("@QuoteID", quote.QuotationID);

                cmd.CommandText = "SELECT 1 FROM Quotes2 WHERE QuoteID = @QuoteID";

                // ExecuteScalar returns null when the SELECT finds no row, which gives false.
                bool quote2Exists = cmd.ExecuteScalar() != null;


                // The same command is reused. @QuoteID is already attached and serves as the key
                // for the generated UPDATE or as a value in the INSERT.
                FillQuotes2Parameters(cmd, quote, quoteLastModified);
                if (quote2Exists)
                    SetUpdateCommandFromParameters("Quotes2", cmd, pQuoteID);
                else
                    SetInsertCommandFromParameters("Quotes2", cmd);

                cmd.ExecuteNonQuery();
            }

            #endregion

            // Resets the header change marker now that Quotes and Quotes2 have been written.
            quote.LastQuoteHeaderChange = DateTime.MinValue;

            // Children and then parents are written with the same NewQuoteLastModified used for
            // the header and history.
            UpdateQuoteChildren(quote, conn, existingQuoteInSql.NewQuoteLastModified, trans);

            UpdateQuoteParents(quote, conn, existingQuoteInSql.NewQuoteLastModified, trans);
            //Adding history only after LastModifiedByID updated on line items level (schema verion 2 table)
            UpdatePriceItems(quote, conn, trans);

            // Schema version two rows are written after price items, using the shared timestamp.
            SaveQuoteRowSchemaVersionTwoTables(quote, conn, existingQuoteInSql.NewQuoteLastModified, trans);

            SaveQuoteSchemaIndependentFunctions(quote, conn, existingQuoteInSql, trans);

            // Setup charges are saved by quote ID on the same transaction.
            SaveSetupCharges(quote.SetupCharges, quote.QuotationID, conn, trans);

            // Warranty rows are written only when WarrantyInfo reports data; otherwise this save
            // doesn't touch them.
            if (quote.WarrantyInfo.ContainsData)
                SaveQuoteWarrantyInfo(quote, conn, trans);

            // Save accessories managed data to SQL
            SaveQuoteAccessoriesManaged(quote, conn, trans);

            // The configured stored procedure runs only when AppConfig exists and the name isn't
            // empty. It runs after all quote tables are written, so it sees this save's data
            // inside the transaction.
            if (this.AppConfig != null && this.AppConfig.CustomStoredProcedureToExecuteOnSQLSave != String.Empty)
                ExecuteCustomStoredProcedureOnSQLSave(quote, conn, trans);

            // The forced re-order note is written only for quotes that already existed and have
            // ForceReorderFromVendor set. It is saved before the main history entry.
            if (existingQuoteInSql.QuoteExists && quote.ForceReorderFromVendor)
            {
                var forceReorderHistory = new HistoryEntry()
                {
                    HistoryAction = HistoryAction.ForcedToOrderFromSpecifiedVendor,
                    ID = Guid.NewGuid(),
                    QuoteID = quote.QuotationID,
                    Note = "Vendor system sync issue — forced to re-order",
                };
                _historyService.SaveQuoteHistory(forceReorderHistory, this.UserID, MachineID, existingQuoteInSql.NewQuoteLastModified, conn, trans);
                //History note that we forced vendor order after a vendor integration sync issue.
            }

            // create and store history xml 
            QuoteHistory newHistoryXML = this._historyService.CreateQuoteHistoryXML(quote, conn, trans);
            // The new snapshot is stored before the change entry is generated.
            // GenerateQuoteHistory then compares it with oldHistoryXMLComp, and
            // overrideHistoryAction can set the entry's action.
            _historyService.SaveQuoteHistoryXML(quote.QuotationID, newHistoryXML.GetSerialization(), conn, trans);

            HistoryEntry newHistory = _historyService.GenerateQuoteHistory(quote, newHistoryXML, oldHistoryXMLComp, overrideHistoryAction, conn, trans);
            // The ID returned here becomes the caller's quoteHistoryID, and the deleted line item
            // entries below are tied to it.
            quoteHistoryID = _historyService.SaveQuoteHistory(newHistory, UserID, MachineID, existingQuoteInSql.NewQuoteLastModified, conn, trans);

            if (existingQuoteInSql.QuoteExists)
            {
                // Only existing quotes can have deleted lines. The foreach casts each entry to
                // HistoryEntryLineItem, and each is saved as line item history or line item master
                // history according to LineItemHistoryType.
                List<HistoryEntry> deletedLineItemMasterHistoryList = _historyService.GenerateDeletedLineItemMasterHistory(quote, quoteHistoryID);
                foreach (HistoryEntryLineItem line in deletedLineItemMasterHistoryList)
                {
                    line.MachineID = MachineID;
                    if (line.LineItemHistoryType == LineItemHistoryTypes.LineItem)
                    {
                        _historyService.SaveLineItemHistory(line, this.UserID, existingQuoteInSql.NewQuoteLastModified, conn, trans);
                    }
                    else
                    {
                        _historyService.SaveLineItemMasterHistory(line, this.UserID, existingQuoteInSql.NewQuoteLastModified, conn, trans);
                    }
                }

                // Order holds are updated only for quotes that existed before this save.
                UpdateOrderHolds(conn, quote, trans);

                // An archived quote also loses its linkage in the Inspire user tables.
                if (quote.Status == QuoteStatus.Archived)
                    RemoveInspireUserLinkageForDeletedQuote(conn, quote.QuotationID, trans);
            }
        }

        /// <summary>
        /// Reads server time and the stored quote header in one round trip. For an existing quote
        /// it also fetches the compressed history XML; for a new quote the defaults from the
        /// constructor remain.
        /// </summary>
        private QuoteExistingData GetExistingQuote(Guid quoteID, SqlConnection conn, SqlTransaction trans)
        {
            QuoteExistingData existing = new QuoteExistingData(quoteID);//set default values

            // Two batched statements. GetDate() comes first so ServerTime is filled even when no
            // Quotes row matches.
            string sqlCmd = "SELECT GetDate() AS ServerTime ; SELECT QuoteNumber, LastServerUpdate, CreationDate, QuoteLastModified FROM Quotes WHERE QuoteID = @QuoteID";
            using (SqlCommand cmd = CreateCommand(conn, sqlCmd, CommandType.Text, trans))
            {
                cmd.Parameters.AddWithValue("@QuoteID", quoteID);

                using (SqlDataReader reader = cmd.ExecuteReader())
                {
                    if (reader.Read())
                    {
                        // ServerTime is read from the first result set only. Any value
                        // QuoteExistingData derives from it comes from the database clock, not the
                        // client clock.
                        existing.ServerTime = reader.GetDateTime(0);
                    }

                    // Moves to the second result set; without this the next Read would still be on
                    // the GetDate result.
                    reader.NextResult();

                    // A row in the second set is what sets QuoteExists. Each column is
                    // null-checked, so a NULL leaves that field at its default.
                    if (reader.Read())
                    {
                        existing.QuoteExists = true;
                        if (!reader.IsDBNull(0))
                            existing.QuoteNumber = reader.GetString(0);
                        if (!reader.IsDBNull(1))
                            existing.LastServerUpdate = reader.GetDateTime(1);
                        if (!reader.IsDBNull(2))
                            existing.CreationDate = reader.GetDateTime(2);
                        if (!reader.IsDBNull(3))
                            existing.ExistingQuoteLastModified = reader.GetDateTime(3);
                    }
                }

                // History XML is fetched only after the reader is disposed, because the history
                // service issues its own command on this connection.
                if (existing.QuoteExists)
                    existing.HistoryXMLComp = _historyService.GetQuoteHistoryXMLComp(quoteID, conn, trans);
                    
            }

            return existing;
        }

        /// <summary>
        /// Saves without a history action override and discards the history ID.
        /// </summary>
        public override bool AddSmartQuote(clsQuotation oQD, Guid gUserID)
        {
            Guid quoteHistoryID = Guid.Empty;
            return this.AddSmartQuote(oQD, gUserID, out quoteHistoryID);
        }

        /// <summary>
        /// Returns true whenever the inner save returns. Failures, including an archived quote,
        /// come back as exceptions, not as false.
        /// </summary>
        public override bool AddSmartQuote(clsQuotation oQD, Guid gUserID, out Guid quoteHistoryID)
        {
            bool wasLikelyFirstSave;
            DateTime lastModified;
            DateTime existingQuoteLastModified;
            this.AddSmartQuote(oQD, null, out quoteHistoryID, out wasLikelyFirstSave, out lastModified, out existingQuoteLastModified);

            return true;
        }

        /// <summary>
        /// Convenience overload that discards the history ID.
        /// </summary>
        public override bool AddQuote(clsQuotation oQD)
        {
            Guid quoteHistoryID = Guid.Empty;
            return this.AddQuote(oQD, out quoteHistoryID);
        }

        /// <summary>
        /// A null quote returns false with an empty history ID and never reaches the database; any
        /// other quote goes through the full AddSmartQuote path.
        /// </summary>
        public override bool AddQuote(clsQuotation oQD, out Guid quoteHistoryID)
        {
            if (oQD == null)
            {
                quoteHistoryID = Guid.Empty;
                return false;
            }

            bool wasLikelyFirstSave;
            DateTime lastModified;
            DateTime existingQuoteLastModified;
            this.AddSmartQuote(oQD, null, out quoteHistoryID, out wasLikelyFirstSave, out lastModified, out existingQuoteLastModified);

            return true;
        }

        /// <summary>
        /// Replaces the quote's dealer vendor rows: the existing ones are deleted through a stored
        /// procedure, then one new row is inserted for each entry in DealerVendors.
        /// </summary>
        private void SaveDealerVendorQuotes(clsQuotation oQD, SqlConnection pplusConn, SqlTransaction trans)
        {
            DeleteDealerVendorQuotes(oQD.QuotationID, pplusConn, trans);
            // "where 1=0" returns no rows, only the table schema, so the DataSet starts empty and
            // every row added below is an insert.
            var cmdString = "select * from DealerVendorQuotes where 1=0";

            SqlDataAdapter oSDA = new SqlDataAdapter(new SqlCommand(cmdString, pplusConn, trans) { CommandType = CommandType.Text });
            // AddWithKey loads key and auto-increment details with the schema so new rows and the
            // generated INSERT match the table.
            oSDA.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            // The command builder derives the INSERT from the SELECT; it must exist before Update
            // is called.
            SqlCommandBuilder oSQLCmdBuilder = new SqlCommandBuilder(oSDA);
            // DataAdapter needs to know about things like AutoIncrement
            oSDA.MissingSchemaAction = MissingSchemaAction.AddWithKey;
            DataSet ds = new DataSet();
            oSDA.Fill(ds, "DealerVendorQuotes");
            foreach (DealerVendorQuote vendorQuote in oQD.DealerVendors)
            {
                DataRow row = ds.Tables[0].NewRow();
                row["QuoteID"] = oQD.QuotationID;
                row["DealerVendorID"] = vendorQuote.VendorID;
                row["DealerVendorQuoteNumber"] = vendorQuote.QuoteNumber;
                row["DealerVendorQuoteID"] = vendorQuote.QuoteID;
                row["LineItemCount"] = vendorQuote.LineItemCount;
                // QuoteXML is stored compressed by Zip.ZipData.
                row["QuoteXML"] = Zip.ZipData(vendorQuote.QuoteXML);
                // A NewQuote status is stored as NULL; any other status is stored as its byte
                // value.
                if (vendorQuote.VendorQuoteStatus != QuoteStatus.NewQuote)
                    row["VendorQuoteStatus"] = (byte)vendorQuote.VendorQuoteStatus;
                else
                    row["VendorQuoteStatus"] = DBNull.Value;

                // A null or empty error message is stored as NULL rather than as an empty string.
                if (!string.IsNullOrEmpty(vendorQuote.ErrorMessage))
                    row["ErrorMessage"] = vendorQuote.ErrorMessage;
                else
                    row["ErrorMessage"] = DBNull.Value;

                ds.Tables[0].Rows.Add(row);

            }
            // Update sends one INSERT per added row on the same transaction. An empty
            // DealerVendors list leaves the table with no rows for this quote.
            oSDA.Update(ds, "DealerVendorQuotes");
        }

        /// <summary>
        /// Runs the DeleteDealerVendorQuotes procedure with the quote ID, on the caller's
        /// transaction.
        /// </summary>
        private void DeleteDealerVendorQuotes(Guid QuoteID, SqlConnection pplusConn, SqlTransaction trans)
        {
            SqlCommand cmd = new SqlCommand("DeleteDealerVendorQuotes", pplusConn, trans);

            cmd.Parameters.AddWithValue("@QuoteID", QuoteID);

            cmd.CommandType = CommandType.StoredProcedure;

            cmd.ExecuteNonQuery();

        }

        private void ExecuteCustomStoredProcedureOnSQLSave(clsQuotation oQD, SqlConnection pplusConn, SqlTransaction trans)
        {
            if (this.AppConfig != null)
            {
                SqlCommand cmd = new SqlCommand(this.AppConfig.CustomStoredProcedureToExecuteOnSQLSave, pplusConn, trans);

                cmd.Parameters.AddWithValue("@QuoteID", oQD.QuotationID);

                cmd.CommandType = CommandType.StoredProcedure;

                cmd.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Saves calculated discount totals only when CalculatedValues is set. Totals whose
        /// HasValue is false are skipped, and the IDs of saved totals are collected for
        /// DeleteQuoteDiscountCalculatedValues.
        /// </summary>
        private void SaveQuoteDiscountCalculatedValues(clsQuotation oQD, SqlConnection pplusConn, SqlTransaction trans)
        {
            if (oQD.QuoteDiscountTotal.CalculatedValues)
            {
                string strLineItemIDs = string.Empty;
                string strSetupChargeIDs = string.Empty;

                // Each saved total is also added to a comma-separated ID list: line item totals go
                // to one list, everything else to the setup charge list.
                foreach (QuoteDiscountItemLevelTotal disc in oQD.QuoteDiscountTotal.Values)
                {

                    if (disc.HasValue())
                    {
                        SqlCommand cmd = new SqlCommand("SaveQuoteDiscountItemLevelTotal", pplusConn, trans);

                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.AddWithValue("@QuoteID", oQD.QuotationID);

                        cmd.Parameters.AddWithValue("@ItemID", disc.ItemID);

                        // The total's type goes in as a 16-bit @RecordType; the ID lists below use
                        // the same split.
                        cmd.Parameters.AddWithValue("@RecordType", Convert.ToInt16(disc.QuoteDiscountItemLevelTotalType));

                        cmd.Parameters.AddWithValue("@CustomerPriceDiscount", disc.CustomerPriceDiscount);

                        cmd.Parameters.AddWithValue("@CustomerPriceDiscountForChargeCalculation", disc.CustomerPriceDiscountForChargeCalculation);

                        cmd.Parameters.AddWithValue("@CustomerFreightAmountDiscount", disc.CustomerFreightAmountDiscount);

                        cmd.Parameters.AddWithValue("@CustomerLaborAmountDiscount", disc.CustomerLaborAmountDiscount);

                        cmd.Parameters.AddWithValue("@DealerPriceDiscount", disc.DealerPriceDiscount);

                        cmd.Parameters.AddWithValue("@DealerPriceDiscountForChargeCalculation", disc.DealerPriceDiscountForChargeCalculation);

                        cmd.Parameters.AddWithValue("@DealerShippingChargeDiscount", disc.DealerShippingChargeDiscount);

                        cmd.Parameters.AddWithValue("@DealerHandlingChargeDiscount", disc.DealerHandlingChargeDiscount);

                        cmd.Parameters.AddWithValue("@DealerMiscChargeDiscount", disc.DealerMiscChargeDiscount);

                        cmd.Parameters.AddWithValue("@DealerPackingChargeDiscount", disc.DealerPackingChargeDiscount);

                        cmd.ExecuteNonQuery();

                        // IDs are appended with a trailing comma, for example items 5 and 7 give
                        // "5,7," at this point.
                        if (disc.QuoteDiscountItemLevelTotalType == QuoteDiscountItemLevelTotalTypes.LineItem)
                            strLineItemIDs = strLineItemIDs + disc.ItemID.ToString() + ",";
                        else
                            strSetupChargeIDs = strSetupChargeIDs + disc.ItemID.ToString() + ",";

                    }
                }

                // Drops the trailing comma, so "5,7," becomes "5,7". An empty list stays "", which
                // is what gets passed when nothing was saved.
                if (strLineItemIDs.Length > 0)
                    strLineItemIDs = strLineItemIDs.Substring(0, strLineItemIDs.Length - 1);

                if (strSetupChargeIDs.Length > 0)
                    strSetupChargeIDs = strSetupChargeIDs.Substring(0, strSetupChargeIDs.Length - 1);

                string strChargesIDs = string.Empty;

                // Install charge totals go through their own procedure keyed by line item and
                // charge, and their charge IDs form a third list.
                foreach (QuoteDiscountInstallChargeTotal disc in oQD.QuoteDiscountTotal.InstallCharges.Values)
                {
                    if (disc.HasValue())
                    {
                        SqlCommand cmd = new SqlCommand("dbo.SaveQuoteDiscountLineItemInstallChargesTotal", pplusConn, trans);
                        cmd.Parameters.AddWithValue("@QuoteID", oQD.QuotationID);
                        cmd.Parameters.AddWithValue("@LineItemID", disc.LineItemID);
                        cmd.Parameters.AddWithValue("@ChargeID", disc.ItemID);
                        cmd.Parameters.AddWithValue("@CustomerPriceDiscount", disc.CustomerPriceDiscount);
                        cmd.Parameters.AddWithValue("@DealerPriceDiscount", disc.DealerPriceDiscount);
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.ExecuteNonQuery();
                        strChargesIDs = strChargesIDs + disc.ItemID.ToString() + ",";
                    }
                }

                // Same trailing-comma trim as the two lists above.
                if (strChargesIDs.Length > 0)
                    strChargesIDs = strChargesIDs.Substring(0, strChargesIDs.Length - 1);

                // All three ID lists are passed only after every save procedure has run.
                DeleteQuoteDiscountCalculatedValues(oQD.QuotationID, pplusConn, strLineItemIDs, strSetupChargeIDs, strChargesIDs, trans);
            }
        }

        /// <summary>
        /// Sends the quote ID and the three comma-separated ID strings to the
        /// DeleteQuoteDiscountCalculatedValues stored procedure on the caller's transaction.
        /// </summary>
        private void DeleteQuoteDiscountCalculatedValues(Guid QuoteID, SqlConnection pplusConn, string LineItemIDs, string SetupChargeIDs, string ChargesIDs, SqlTransaction trans)
        {
            SqlCommand cmd = new SqlCommand("DeleteQuoteDiscountCalculatedValues", pplusConn, trans);

            cmd.Parameters.AddWithValue("@QuoteID", QuoteID);

            cmd.Parameters.AddWithValue("@LineItemIDs", LineItemIDs);

            cmd.Parameters.AddWithValue("@SetupChargeIDs", SetupChargeIDs);

            cmd.Parameters.AddWithValue("@ChargeIDs", ChargesIDs);

            cmd.CommandType = CommandType.StoredProcedure;

            cmd.ExecuteNonQuery();

        }
    }

}
