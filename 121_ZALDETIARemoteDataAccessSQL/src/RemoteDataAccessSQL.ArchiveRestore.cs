/*
 * Restores an archived quote and builds T-SQL text that copies archive rows back into live tables.
 * RestoreQuoteFromArchive reads the quote's ID, database name and archive ID through one stored
 * procedure, then runs a second procedure on a connection built from the archive connection
 * string, deletes the archived rows, and can post a restore message. GetArchiveQuoteNumber reads a
 * single quote number. The private helpers append lines to a shared StringBuilder, using an indent
 * string passed by ref. They emit per-table HasData flags, IF/ELSE IF blocks, INSERT…SELECT and
 * DELETE statements, all filtered on an @ArchiveQuoteID variable that the surrounding script must
 * declare.
 */
namespace ZALDETIA.RemoteDataAccessSQL
{
    using System.Data;
    using System;
    using System.Collections.Generic;
    using System.Data.SqlClient;
    using System.Linq;
    using ZALDETIA.ApplicationConfiguration;
    using System.Text;
    using Newtonsoft.Json;
    using FENMERO.ParadigmSqlRetry.SqlServer;

    public partial class RemoteDataAccessSQL : ZALDETIA.IDataAccess.ARemoteDataAccessSQL
    {
        #region override

        public override string GetArchiveQuoteNumber(Guid QuoteID)
        {
            return m_oRetry.ExecuteWithRetry<string>(delegate (SqlConnection conn)
            {
                // The empty string is returned when the procedure yields no row or a NULL first
                // column, so callers get an empty string rather than null.
                string sQuoteNumber = string.Empty;
                SqlCommand GetArchivedQuoteNumber = new SqlCommand("GetArchivedQuoteNumber", conn);
                GetArchivedQuoteNumber.CommandType = CommandType.StoredProcedure;
                SqlParameter sqlParamQuoteID = new SqlParameter("@QuoteID", SqlDbType.UniqueIdentifier);
                sqlParamQuoteID.Value = QuoteID;
                GetArchivedQuoteNumber.Parameters.Add(sqlParamQuoteID);
                SqlDataReader rdr = GetArchivedQuoteNumber.ExecuteReader();
                if (rdr.Read() && !rdr.IsDBNull(0))
                {
                    sQuoteNumber = rdr.GetString(0);
                }
                return sQuoteNumber;
            });
        }

        public override bool RestoreQuoteFromArchive(string QuoteNumber, int? ThreadID, List<string> DatabasesWithStoredProcedureAlreadyGenerated)
        {
            // Stays false unless the restore procedure hands back a non-empty QuoteID, so every
            // early exit reports failure.
            bool bReturn = false;
            Guid gQuoteID = Guid.Empty;
            SqlServerRetry oRetry = m_oRetry;
            if (m_oArchiveConfiguration != null && !string.IsNullOrEmpty(m_oArchiveConfiguration.ArchiveConnectionString) && QuoteNumber != null && QuoteNumber.Length > 0)
            {
                string sDatabaseName = string.Empty;
                string sArchiveDatabase = string.Empty;
                // The whole connection string is lowercased and split on ';'. The first part that
                // starts with "database=" or "initial catalog=" supplies the name, for example
                // "Server=s;Initial Catalog=Arch" gives "arch".
                string[] InformationPartsOfConnectionString = m_oArchiveConfiguration.ArchiveConnectionString.ToLower().Split(';');
                foreach (string CurrentConnectionStringPart in InformationPartsOfConnectionString)
                {
                    if (CurrentConnectionStringPart.StartsWith("database=") || CurrentConnectionStringPart.StartsWith("initial catalog="))
                    {
                        sArchiveDatabase = CurrentConnectionStringPart.Substring(CurrentConnectionStringPart.IndexOf('=') + 1);
                        break;
                    }
                }
                gQuoteID = Guid.Empty;
                long lArchiveQuoteID = 0;
                // The lookup procedure runs only when a database name was found. Otherwise
                // lArchiveQuoteID stays 0 and sDatabaseName stays empty.
                if (!string.IsNullOrEmpty(sArchiveDatabase))
                {
                    // First retrieve the quote's data from the Archive database.
                    oRetry.ExecuteWithRetry(delegate (SqlConnection conn, SqlTransaction transaction)
                    {
                        SqlCommand RestoreArchivedQuote2 = new SqlCommand("RestoreArchivedQuote2", conn, transaction);
                        RestoreArchivedQuote2.CommandType = CommandType.StoredProcedure;
                        SqlParameter sqlParamQuoteNumber = new SqlParameter("@QuoteNumber", SqlDbType.NVarChar, QuoteNumber.Length);
                        sqlParamQuoteNumber.Value = QuoteNumber;
                        RestoreArchivedQuote2.Parameters.Add(sqlParamQuoteNumber);
                        // A timeout of 0 lets the procedure run with no time limit.
                        RestoreArchivedQuote2.CommandTimeout = 0;
                        SqlDataReader rdr = RestoreArchivedQuote2.ExecuteReader();
                        // Only the first row is used. Its QuoteID, DatabaseName and ArchiveQuoteID
                        // are written to the outer locals that the next step reads.
                        if (rdr.HasRows)
                        {
                            rdr.Read();
                            int QuoteIDIdx = rdr.GetOrdinal("QuoteID");
                            int DatabaseNameIdx = rdr.GetOrdinal("DatabaseName");
                            int ArchiveQuoteIDIdx = rdr.GetOrdinal("ArchiveQuoteID");
                            gQuoteID = rdr.GetGuid(QuoteIDIdx);
                            sDatabaseName = rdr.GetString(DatabaseNameIdx);
                            lArchiveQuoteID = rdr.GetInt64(ArchiveQuoteIDIdx);
                        }
                        rdr.Close();
                    });
                }
                // If the quote does not exist in the Archive database, then check the appropriate database (currently Centerpoint).
                if (lArchiveQuoteID == 0 || !string.IsNullOrEmpty(sDatabaseName))
                {
                    // This retry uses the archive connection string, while the lookup above and
                    // the removal below use the instance's m_oRetry.
                    SqlServerRetry oCenterpointRetry = CreateSqlServerRetry(m_oArchiveConfiguration.ArchiveConnectionString);
                    oCenterpointRetry.ExecuteWithRetry(delegate (SqlConnection conn, SqlTransaction transaction)
                    {
                        SqlCommand RestoreArchivedQuote = new SqlCommand("RestoreArchivedQuote", conn, transaction);
                        RestoreArchivedQuote.CommandType = CommandType.StoredProcedure;
                        SqlParameter sqlParamQuoteNumber = new SqlParameter("@QuoteNumber", SqlDbType.NVarChar, QuoteNumber.Length);
                        sqlParamQuoteNumber.Value = QuoteNumber;
                        RestoreArchivedQuote.Parameters.Add(sqlParamQuoteNumber);
                        RestoreArchivedQuote.CommandTimeout = 0;
                        SqlDataReader rdr = RestoreArchivedQuote.ExecuteReader();
                        if (rdr.HasRows)
                        {
                            rdr.Read();
                            int QuoteIDIdx = rdr.GetOrdinal("QuoteID");
                            gQuoteID = rdr.GetGuid(QuoteIDIdx);
                            // Success requires a non-empty QuoteID from the restore procedure. A
                            // row with Guid.Empty still counts as failure.
                            bReturn = gQuoteID != Guid.Empty;
                        }
                        rdr.Close();
                    });
                    if (bReturn)
                    {
                        // If the Restore succeeded, remove the quote from the Archive and its child tables.
                        oRetry.ExecuteWithRetry(delegate (SqlConnection conn, SqlTransaction transaction)
                        {
                            SqlCommand cmd = new SqlCommand(XSQL.RemoveArchivedQuote(QuoteNumber), conn, transaction);
                            cmd.Parameters.AddWithValue("@QuoteNumber", QuoteNumber);
                            cmd.ExecuteNonQuery();
                        });
                    }
                }
            }
            // The sync message is sent only for a successful restore, with data sync enabled, when
            // no ThreadID was passed. gQuoteID here is the ID returned by the restore step, and
            // UserID is the instance's current user.
            if (bReturn && AppConfig.DataSyncConfiguration.SyncUserMasterDataToERP && !ThreadID.HasValue)
            {
                SendRestoreQuoteMessage(gQuoteID, UserID);
            }
            return bReturn;
        }

        public void SendRestoreQuoteMessage(Guid quoteID, Guid userID)
        {
            MessagePayload<Guid, Guid> message = new MessagePayload<Guid, Guid>(quoteID, userID);
            // The payload pairs the quote ID with the user ID and is serialized as indented JSON.
            var sContent = JsonConvert.SerializeObject(message, new JsonSerializerSettings
            {
                Formatting = Newtonsoft.Json.Formatting.Indented
            });

            // The message is keyed by the quote ID string and sent as a POST to the relative path
            // "webmp/salesorder/restore".
            SendUpdateMessage(ZALDETIA.CommonLibrary.SeparationMode.ApiMessageKeyType.QuoteID, quoteID.ToString(), "webmp/salesorder/restore", sContent, "POST");
        }

        private void AddArchiveTableHasDataVariable(StringBuilder oSB, string sIndent, string sTableName, string sArchiveDatabaseWithLinkedServer)
        {
            // For sTableName "Notes" this emits "DECLARE @NotesHasData bit;" and sets it to 1 when
            // AArchiveNewNotes has rows for @ArchiveQuoteID. The table name is concatenated
            // directly into the SQL text.
            oSB.AppendLine(sIndent + "DECLARE @" + sTableName + "HasData bit;");
            oSB.AppendLine(sIndent + "SET @" + sTableName + "HasData = CASE WHEN EXISTS(SELECT 1 FROM " + sArchiveDatabaseWithLinkedServer + ".dbo.AArchiveNew" + sTableName + " WHERE ArchiveQuoteID = @ArchiveQuoteID) THEN 1 ELSE 0 END");
        }

        private void AddArchiveTableDeletionStatement(StringBuilder oSB, string sIndent, string sArchiveDatabaseWithLinkedServer, string sTableName)
        {
            // Deletes only the rows of the named archive table that belong to @ArchiveQuoteID. The
            // variable must already be declared in the same batch.
            oSB.AppendLine(sIndent + "DELETE FROM " + sArchiveDatabaseWithLinkedServer + ".dbo.AArchiveNew" + sTableName + " WHERE ArchiveQuoteID = @ArchiveQuoteID");
        }

        private void AddArchiveTableHasDataHandling(StringBuilder oSB, string sIndent, string ArchiveTableName, SqlConnection CenterpointOrFENMERODatabaseConnection, string sArchiveDatabaseWithLinkedServer, TableToArchive RelevantTableToArchive, bool IsElseCase, SqlTransaction CenterpointOrFENMERODatabaseTransaction)
        {
            // With IsElseCase the block chains onto the previous one as ELSE IF, so only the first
            // table in a chain whose flag is 1 runs its inserts.
            oSB.AppendLine(sIndent + (IsElseCase ? "ELSE IF" : "IF") + " @" + ArchiveTableName + "HasData = 1");
            oSB.AppendLine(sIndent + "BEGIN");
            IncreaseIndent(ref sIndent);
            // LineItems is split into two inserts. Rows with a LineItemIDInt copy every column
            // with identity insert on, and rows without one leave that column out of both lists.
            if (ArchiveTableName == "LineItems" && HasDeferredConversionCompleted(ZALDETIA.CommonLibrary.DeferredConversion.LineItemPriceMods))
            {
                // First quote that has LineItemIDInt populated.
                AddRestorationDataInsertionStatements(oSB, sIndent, ArchiveTableName, sArchiveDatabaseWithLinkedServer, true, RelevantTableToArchive.ColumnList, null, "LineItemIDInt IS NOT NULL", RelevantTableToArchive, null, null);
                // Second quote that does not have LineItemIDInt populated.
                AddRestorationDataInsertionStatements(oSB, sIndent, ArchiveTableName, sArchiveDatabaseWithLinkedServer, false, RelevantTableToArchive.GetColumnListWithExclusion("LineItemIDInt", null), null, "LineItemIDInt IS NULL", RelevantTableToArchive, null, null);
            }
            else if ((ArchiveTableName == "LineItemPriceMods" && HasDeferredConversionCompleted(ZALDETIA.CommonLibrary.DeferredConversion.LineItemPriceModString))
                || (ArchiveTableName == "LineItemCustomerPriceMods" && HasDeferredConversionCompleted(ZALDETIA.CommonLibrary.DeferredConversion.LineItemCustomerPriceModString)))
            {
                string ColumnListForInsert;
                // The select side drops LineItemIDInt from the archive table and appends
                // B.LineItemIDInt from the joined live LineItems row, so this value comes from the
                // live table and not the archive.
                string ColumnListForSelect = RelevantTableToArchive.GetColumnListWithExclusion("LineItemIDInt", "A");
                ColumnListForSelect += ",B.LineItemIDInt";
                string AdditionalJoinClause = "INNER JOIN LineItems AS B ON A.LineItemID = B.LineItemID";
                ColumnListForInsert = RelevantTableToArchive.GetColumnListWithExclusion("LineItemIDInt", null);
                // The column appended last on both sides keeps the insert and select lists in the
                // same order.
                ColumnListForInsert += ", LineItemIDInt";
                AddRestorationDataInsertionStatements(oSB, sIndent, ArchiveTableName, sArchiveDatabaseWithLinkedServer, RelevantTableToArchive.HasIdentityColumn, ColumnListForInsert, ColumnListForSelect, null, RelevantTableToArchive, AdditionalJoinClause, "A");
            }
            else
            {
                AddRestorationDataInsertionStatements(oSB, sIndent, ArchiveTableName, sArchiveDatabaseWithLinkedServer, RelevantTableToArchive.HasIdentityColumn, RelevantTableToArchive.ColumnList, null, null, RelevantTableToArchive, null, null);
            }
            DecreaseIndent(ref sIndent);
            oSB.AppendLine(sIndent + "END");
        }

        private void AddRestorationDataInsertionStatements(StringBuilder oSB, string sIndent, string sTableName, string sArchiveDatabaseWithLinkedServer, bool InsertIdentityColumn, string ColumnListForInsert, string ColumnListForSelect, string AdditionalWhereClause, TableToArchive RelevantTableToArchive, string AdditionalJoinClause, string ArchiveTableAlias)
        {
            string sReadTableName = RelevantTableToArchive.TableName;
            // With no separate select list, the insert list is reused, so both sides name the same
            // columns in the same order.
            if (string.IsNullOrEmpty(ColumnListForSelect))
            {
                ColumnListForSelect = ColumnListForInsert;
            }
            if (InsertIdentityColumn)
            {
                // SQL Server allows IDENTITY_INSERT ON for only one table per session, so it is
                // switched off again right after this single INSERT.
                oSB.AppendLine(sIndent + "SET IDENTITY_INSERT [" + sReadTableName + "] ON");
            }
            // For table "Notes" with no alias, join or extra filter this gives "INSERT INTO
            // [T](cols) SELECT cols FROM db.dbo.AArchiveNewNotes WHERE ArchiveQuoteID =
            // @ArchiveQuoteID", where T is RelevantTableToArchive.TableName.
            string sSQL = sIndent + "INSERT INTO [" + sReadTableName + "](" + ColumnListForInsert + ") SELECT " + ColumnListForSelect + " FROM " + sArchiveDatabaseWithLinkedServer + ".dbo.AArchiveNew" + sTableName;
            if (!string.IsNullOrEmpty(ArchiveTableAlias))
            {
                sSQL += " AS " + ArchiveTableAlias;
            }
            sSQL += " ";
            if (!string.IsNullOrEmpty(AdditionalJoinClause))
            {
                sSQL += AdditionalJoinClause + " ";
            }
            sSQL += "WHERE ArchiveQuoteID = @ArchiveQuoteID";
            if (!string.IsNullOrEmpty(AdditionalWhereClause))
            {
                // The extra filter is added with AND, so it can only narrow the rows picked by
                // @ArchiveQuoteID.
                sSQL += " AND " + AdditionalWhereClause;
            }
            oSB.AppendLine(sSQL);
            if (InsertIdentityColumn)
            {
                oSB.AppendLine(sIndent + "SET IDENTITY_INSERT [" + sReadTableName + "] OFF");
            }
        }
        #endregion
    }
}
