/*
 * Generates the text of a T-SQL stored procedure that restores one archived quote from an archive
 * database into the main database, and reads and writes credit memo types.
 * GenerateRestorationStoredProcedure builds the procedure line by line in a StringBuilder. It
 * passes one indent string by reference through IncreaseIndent and DecreaseIndent, and hands
 * per-table pieces to AddArchiveTableHasDataVariable, AddArchiveTableHasDataHandling and
 * AddArchiveTableDeletionStatement. The procedure it writes runs in a fixed order: verify the
 * quote is archived, collect driving IDs, record which archive tables hold data, clear conflicting
 * main rows, copy rows and shared hash rows, then mark the quote restored and purge the archive.
 * The credit memo methods run their SQL inside m_oRetry.ExecuteWithRetry and, when ERP sync is
 * configured, also send an update or delete message.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Collections.Generic;
using System.Linq;
using System.Xml;
using System.Data.SqlTypes;
using System.Text;

using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using ZALDETIA.ApplicationConfiguration;
using FENMERO.ParadigmSqlRetry.SqlServer;
using Newtonsoft.Json;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {

         /// <summary>
         /// Returns CREATE PROCEDURE text and does not execute it. The main connection and
         /// transaction are used here to look up the search table, table lists and column lists, so
         /// the generated text matches the schema as it was at generation time. When ThreadID is
         /// null, SPID must have a value, or reading SPID.Value throws InvalidOperationException.
         /// The procedure returns 0 on success and -1 on any handled failure, with the error
         /// details in the three OUTPUT parameters.
         /// </summary>
         private string GenerateRestorationStoredProcedure(string StoredProcedureName, SqlConnection ArchiveDatabaseConnection, SqlConnection CenterpointOrFENMERODatabaseConnection, string ArchiveDatabaseName, string ArchiveLinkedServer, bool IsCalnovioEnvironment, int? ThreadID, int? SPID, SqlTransaction ArchiveDatabaseTransaction, SqlTransaction CenterpointOrFENMERODatabaseTransaction)
         {
             // Every archive reference is written as this prefix plus ".dbo.<table>". With linked
             // server Srv and database ArcDb this gives Srv.ArcDb.dbo.AArchiveNewQuotes, a
             // four-part name. Without a linked server it gives ArcDb.dbo.AArchiveNewQuotes.
             string sArchiveDatabaseNameWithFourPartNameIfAppropriate = ArchiveDatabaseName;

             // An empty linked server name is treated the same as null, so only the database name
             // is used.
             if (!string.IsNullOrEmpty(ArchiveLinkedServer))
                 sArchiveDatabaseNameWithFourPartNameIfAppropriate = ArchiveLinkedServer + "." + ArchiveDatabaseName;

             // All generated SQL is gathered here, and the builder's final text is the return
             // value.
             StringBuilder sb = new StringBuilder();

             // The indent starts empty. Each IncreaseIndent call adds two spaces and each
             // DecreaseIndent call removes two, so the calls must stay paired for the closing END
             // to come out unindented.
             string indent = string.Empty;

             sb.AppendLine(indent + "CREATE PROCEDURE [dbo]." + StoredProcedureName);
             // The header names the thread when ThreadID is set and otherwise the spid. The
             // timestamp uses the invariant culture and a 12-hour "hh" clock with no AM/PM marker.
             sb.AppendLine(indent + "-- This stored procedure was generated for " + (ThreadID == null ? "spid " + SPID.Value.ToString() : "thread " + ThreadID.Value.ToString()) + " at " + DateTime.Now.ToString("MM/dd/yyyy hh:mm:ss", System.Globalization.CultureInfo.InvariantCulture));

             // Write the parameter list
             IncreaseIndent(ref indent);
             // @QuoteID identifies the quote in the main database. @ArchiveQuoteID is the key that
             // every archive AArchiveNew table is filtered on.
             sb.AppendLine(indent + "@QuoteID UNIQUEIDENTIFIER,");
             sb.AppendLine(indent + "@ArchiveQuoteID BIGINT,");
             // The three OUTPUT parameters default to 0 and an empty string, so they stay at those
             // values on success.
             sb.AppendLine(indent + "@ErrorNumber INT = 0 OUTPUT,");
             sb.AppendLine(indent + "@ErrorLine INT = 0 OUTPUT,");
             sb.AppendLine(indent + "@ErrorMessage VARCHAR(MAX) = '' OUTPUT");
             DecreaseIndent(ref indent);

             sb.AppendLine(indent + "AS");
             sb.AppendLine(indent + "BEGIN");
             IncreaseIndent(ref indent);
             // Set nocount on
             sb.AppendLine(indent + "SET NOCOUNT ON");

             // Start the try catch
             sb.AppendLine(indent + "BEGIN TRY");
             // This TRY is the outermost one. Its CATCH near the end handles any failure not
             // caught by the two inner TRY blocks.
             IncreaseIndent(ref indent);

             // Runs dbo.DoesTableExist on the main connection inside the main transaction. The
             // custom search table is used when it exists. The chosen name is used twice: in the
             // generated existence check and in the generated removal from the search table.
             string ArchiveQuoteSearchTableName = Convert.ToBoolean(new SqlCommand("SELECT dbo.DoesTableExist('dbo','ArchiveQuoteSearchCustom')", CenterpointOrFENMERODatabaseConnection, CenterpointOrFENMERODatabaseTransaction).ExecuteScalar()) ? "ArchiveQuoteSearchCustom" : "ArchiveQuoteSearch";

             // List of tables to archive in the driving tables order (it's important that the table we are driving from is always declared before the tables driven from it)
             List<TableToArchive> TablesToArchive = TableToArchive.GetTablesToArchive(ArchiveDatabaseConnection, CenterpointOrFENMERODatabaseConnection, IsCalnovioEnvironment, ArchiveDatabaseTransaction, CenterpointOrFENMERODatabaseTransaction);

             // Find out how many tables have DrivingGenerations set (stop when we find one without)
             int TablesWithDrivingGenerationsSet = 0;
             // Counts the leading entries whose Generation is set. These are the driving tables,
             // so they must sit together at the start of the list. Counting stops at the first
             // entry without a Generation.
             while (TablesToArchive[TablesWithDrivingGenerationsSet].Generation != null)
                 TablesWithDrivingGenerationsSet++;

             // The generated check returns -1 before anything is changed, so a quote missing from
             // the search table leaves both databases untouched.
             sb.AppendLine(indent + "-- Verify the quote is still archived");
             // Verify the quote is in the archive search table
             sb.AppendLine(indent + "IF NOT EXISTS(SELECT 1 FROM [dbo]." + ArchiveQuoteSearchTableName + " WHERE QuoteID = @QuoteID)");
             sb.AppendLine(indent + "BEGIN");
             IncreaseIndent(ref indent);
             sb.AppendLine(indent + "SET @ErrorMessage = 'This quote is not present in the archive.'");
             sb.AppendLine(indent + "RETURN -1");
             DecreaseIndent(ref indent);
             sb.AppendLine(indent + "END");
             sb.AppendLine(indent);

             // Declare and populate table variables with the line item IDs (or performance set ids)
             sb.AppendLine(indent + "-- Declare and populate table variables for each driving table [other than Quotes]");
             // Starts at index 1 because the first driving table is filtered directly by @QuoteID
             // in the delete step and needs no ID table. For driving table "LineItems" this writes
             // @LineItemsToRestore with column LineItemsToRestoreID and fills it from
             // AArchiveNewLineItems for @ArchiveQuoteID.
             for (int i = 1; i < TablesWithDrivingGenerationsSet; i++)
             {
                 // The column type and the source ID column both come from the TableToArchive
                 // entry, so the variable's key matches the archive column.
                 TableToArchive ttaToRestore = TablesToArchive[i];
                 string sTableName = ttaToRestore.TableName;

                 sb.AppendLine(indent + "DECLARE @" + sTableName + "ToRestore TABLE");
                 sb.AppendLine(indent + "(");
                 IncreaseIndent(ref indent);
                 // ID
                 sb.AppendLine(indent + sTableName + "ToRestoreID " + ttaToRestore.DrivingTableIDColumnType + " PRIMARY KEY");
                 // Used for queries into archive on LineItems table when driving from LineItems table to convert back int to guid
                 if (sTableName == "LineItems")
                     sb.AppendLine(indent + ",LineItemIDInt BIGINT NULL");
                 DecreaseIndent(ref indent);
                 sb.AppendLine(indent + ")");

                 // The column list here must match the SELECT list built below: the ID column,
                 // plus LineItemIDInt only for LineItems.
                 string sQuery = "INSERT @" + sTableName + "ToRestore (";
                 sQuery += sTableName + "ToRestoreID";
                 if (sTableName == "LineItems")
                     sQuery += ",LineItemIDInt";
                 sQuery += ") SELECT ";
                 if (sTableName == "Assemblies" ||
                     sTableName == "PartSequences")
                     sQuery += "DISTINCT ";
                 sQuery += ttaToRestore.DrivingTableIDColumn;
                 if (sTableName == "LineItems")
                     sQuery += ",LineItemIDInt";
                 // The archive copy of table X is always AArchiveNewX, filtered to this quote's
                 // rows by ArchiveQuoteID.
                 sQuery += " FROM " + sArchiveDatabaseNameWithFourPartNameIfAppropriate + ".dbo.AArchiveNew" + ttaToRestore.TableName + " WHERE ArchiveQuoteID = @ArchiveQuoteID";

                 sb.AppendLine(indent + sQuery);
             }
             sb.AppendLine(indent);

             // Write and populate table variables storing whether each archive table has data for the quote
             sb.AppendLine(indent + "-- Save off whether each archive table has data");
             // Each table gets an @<name>HasData flag, and the delete block tests that flag by
             // this exact naming. The converted price mod tables and the V2 instruction tables get
             // flags of their own in addition to the base table's flag.
             foreach (TableToArchive tta in TablesToArchive)
             {
                 string sTableName = tta.TableName;
                 AddArchiveTableHasDataVariable(sb, indent, sTableName, sArchiveDatabaseNameWithFourPartNameIfAppropriate);
    // HasDeferredConversionCompleted is checked at generation time, so the generated procedure has
    // the converted or unconverted branch fixed into it.
    if (sTableName == "LineItemPriceMods" && HasDeferredConversionCompleted(DeferredConversion.LineItemPriceMods))
                 {
                     AddArchiveTableHasDataVariable(sb, indent, "LineItemPriceModsNew", sArchiveDatabaseNameWithFourPartNameIfAppropriate);
                 }
                 else if (sTableName == "LineItemCustomerPriceMods" && HasDeferredConversionCompleted(DeferredConversion.LineItemCustomerPriceMods))
                 {
                     AddArchiveTableHasDataVariable(sb, indent, "LineItemCustomerPriceModsNew", sArchiveDatabaseNameWithFourPartNameIfAppropriate);
                 }
                 else if (sTableName == "AssemblyInstructions" || sTableName == "PartInstructions")
                 {
                     AddArchiveTableHasDataVariable(sb, indent, sTableName + "V2", sArchiveDatabaseNameWithFourPartNameIfAppropriate);
                 }
             }
             sb.AppendLine(indent);

             // This block has its own TRY. A failure while clearing main rows is logged with its
             // own note and returns -1 before any copy starts.
             sb.AppendLine(indent + "-- For any archive tables with data, any existing data is cleared beforehand to avoid the possibility of error");
             sb.AppendLine(indent + "-- because of a conflict with existing data");
             sb.AppendLine(indent + "BEGIN TRY");
             IncreaseIndent(ref indent);
             // Runs over the same ordered list as the copy step, so each table whose archive has
             // data is cleared before it is refilled.
             foreach (TableToArchive tta in TablesToArchive)
             {
                 // Delete the data from the database
                 string sTableName = tta.TableName;
                 // For price mod tables whose deferred conversion has completed, the clear runs
                 // against the "New" table and tests that table's HasData flag.
                 string sTableToOperateOn = sTableName;

                 if (sTableName == "LineItemPriceMods" && HasDeferredConversionCompleted(DeferredConversion.LineItemPriceMods))
                 {
                     sTableToOperateOn = "LineItemPriceModsNew";
                 }
                 else if (sTableName == "LineItemCustomerPriceMods" && HasDeferredConversionCompleted(DeferredConversion.LineItemCustomerPriceMods))
                 {
                     sTableToOperateOn = "LineItemCustomerPriceModsNew";
                 }

                 sb.AppendLine(indent + "IF @" + sTableToOperateOn + "HasData = 1");
                 sb.AppendLine(indent + "BEGIN");
                 IncreaseIndent(ref indent);

                 string sIDColumn;
                 // Quotes is its own parent, so the quote row is matched on @QuoteID. Any other
                 // table is matched through its ParentRelatedTable's ID table.
                 string sParentTableName = sTableName == "Quotes" ? "Quotes" : tta.ParentRelatedTable;
                 string sComparisonColumn;
                 // The chosen ID column is the column in the main table being filtered. The
                 // comparison column is read from the parent's @<parent>ToRestore variable and is
                 // not used when the parent is Quotes.
                 if (sTableName == "Quotes")
                 {
                     sIDColumn = "QuoteID";
                     sComparisonColumn = null;
                 }
                 else if (sTableName == "LineItemPriceMods" && HasDeferredConversionCompleted(DeferredConversion.LineItemPriceMods))
                 {
                     sIDColumn = "LineItemIDInt";
                     sComparisonColumn = "LineItemIDInt";
                 }
                 else if (sTableName == "LineItemCustomerPriceMods" && HasDeferredConversionCompleted(DeferredConversion.LineItemCustomerPriceMods))
                 {
                     sIDColumn = "LineItemIDInt";
                     sComparisonColumn = "LineItemIDInt";
                 }
                 // LineItemPromotions are deleted based on LineItemIDInt
                 else if (sTableName == "LineItemPromotions")
                 {
                     sIDColumn = "LineItemIDInt";
                     sComparisonColumn = "LineItemIDInt";
                 }
                 else
                 {
                     // Default case: for a table with ColumnName LineItemID and parent LineItems
                     // this produces "DELETE FROM [T] WHERE LineItemID IN (SELECT
                     // LineItemsToRestoreID FROM @LineItemsToRestore)".
                     sIDColumn = tta.ColumnName;
                     sComparisonColumn = sParentTableName + "ToRestoreID";
                 }

                 string sDeleteStoredProcedure = "DELETE FROM [" + sTableToOperateOn + "] WHERE ";
                 // Tables whose parent is Quotes skip the ID table and compare straight to
                 // @QuoteID. For Quotes itself this gives "QuoteID = @QuoteID".
                 if (sParentTableName == "Quotes")
                     sDeleteStoredProcedure += sIDColumn + " = @QuoteID";
                 else
                     sDeleteStoredProcedure += sIDColumn + " IN (SELECT " + sComparisonColumn + " FROM @" + sParentTableName + "ToRestore)";

                 sb.AppendLine(indent + sDeleteStoredProcedure);
                 DecreaseIndent(ref indent);
                 sb.AppendLine(indent + "END");
             }
             sb.AppendLine(indent + "END TRY");
             sb.AppendLine(indent + "BEGIN CATCH");
             IncreaseIndent(ref indent);
             // Copy the error to make it available to the application as the return value
             sb.AppendLine(indent + "SET @ErrorMessage = ERROR_MESSAGE()");
             sb.AppendLine(indent + "SET @ErrorLine = ERROR_LINE()");
             sb.AppendLine(indent + "SET @ErrorNumber = ERROR_NUMBER()");
             // Log the error
             sb.AppendLine(indent + "INSERT " + sArchiveDatabaseNameWithFourPartNameIfAppropriate + ".dbo.ApplicationErrors(UserName,ErrorNumber,ErrorSeverity,ErrorState,ErrorMessage,OccurrenceTime,Notes) VALUES (SUSER_SNAME(),ERROR_NUMBER(),ERROR_SEVERITY(),ERROR_STATE(),ERROR_MESSAGE(),GETDATE(),'Error restoring quote verifying existing data is not present')");
             sb.AppendLine(indent + "RETURN -1");
             DecreaseIndent(ref indent);
             sb.AppendLine(indent + "END CATCH");
             sb.AppendLine(indent);

             // These flags record whether an app lock may be held. The copy CATCH reads them to
             // release only the locks that this run took.
             sb.AppendLine(indent + "DECLARE @NeedReleaseUnitDrawingHashesLock BIT;");
             sb.AppendLine(indent + "DECLARE @NeedReleaseUnitConfigHashesLock BIT;");
             sb.AppendLine(indent + "SET @NeedReleaseUnitDrawingHashesLock = 0;");
             sb.AppendLine(indent + "SET @NeedReleaseUnitConfigHashesLock = 0;");
             sb.AppendLine(indent);

             sb.AppendLine(indent + "-- Copy the data from the archive database to the main database for any archive tables with data for the quote.");
             sb.AppendLine(indent + "-- This should succeed since any previously existing data for those tables for the quote was cleared.");
             // Wrap the copy operations in a try/catch - the quote needs to be deleted if any error occurs after this point
             sb.AppendLine(indent + "BEGIN TRY");
             IncreaseIndent(ref indent);
             foreach (TableToArchive tta in TablesToArchive)
             {
                 string sTableName = tta.TableName;

                 // Check if the archive table for this driving table has data
                 AddArchiveTableHasDataHandling(sb, indent, sTableName, CenterpointOrFENMERODatabaseConnection, sArchiveDatabaseNameWithFourPartNameIfAppropriate, tta, false, CenterpointOrFENMERODatabaseTransaction);

                 if (sTableName == "LineItemPriceMods" && HasDeferredConversionCompleted(DeferredConversion.LineItemPriceMods))
                 {
                     AddArchiveTableHasDataHandling(sb, indent, "LineItemPriceModsNew", CenterpointOrFENMERODatabaseConnection, sArchiveDatabaseNameWithFourPartNameIfAppropriate, tta, true, CenterpointOrFENMERODatabaseTransaction);
                 }
                 else if (sTableName == "LineItemCustomerPriceMods" && HasDeferredConversionCompleted(DeferredConversion.LineItemCustomerPriceMods))
                 {
                     AddArchiveTableHasDataHandling(sb, indent, "LineItemCustomerPriceModsNew", CenterpointOrFENMERODatabaseConnection, sArchiveDatabaseNameWithFourPartNameIfAppropriate, tta, true, CenterpointOrFENMERODatabaseTransaction);
                 }
                 else if (sTableName == "AssemblyInstructions" || sTableName == "PartInstructions")
                 {
                     AddArchiveTableHasDataHandling(sb, indent, sTableName + "V2", CenterpointOrFENMERODatabaseConnection, sArchiveDatabaseNameWithFourPartNameIfAppropriate, tta, false, CenterpointOrFENMERODatabaseTransaction);
                 }
             }
             sb.AppendLine(indent);

             // Handle UnitConfigurationHashes and UnitDrawingHashes seperately because they don't belong to a specific quote
             // Get the columns to insert - don't use an identity column
             TableToArchive ttaUnitConfigurationHashes = new TableToArchive();
             // The hash tables are not keyed by quote, so they are handled outside the per-table
             // loop. Each uses a column list read from the main database's own table, and that one
             // list is reused for both the INSERT and the SELECT so their columns line up.
             ttaUnitConfigurationHashes.TableName = "UnitConfigurationHashes";
             ttaUnitConfigurationHashes.ColumnList = TableToArchive.GetColumnList("UnitConfigurationHashes", false, CenterpointOrFENMERODatabaseConnection, CenterpointOrFENMERODatabaseTransaction);
             TableToArchive ttaUnitDrawingHashes = new TableToArchive();
             ttaUnitDrawingHashes.TableName = "UnitDrawingHashes";
             ttaUnitDrawingHashes.ColumnList = TableToArchive.GetColumnList("UnitDrawingHashes", false, CenterpointOrFENMERODatabaseConnection, CenterpointOrFENMERODatabaseTransaction);

             // Restore the unit config hashes within an app lock to allow more quote restorations to be performed at the same time.
             sb.AppendLine(indent + "-- Try to get the lock to insert into unit configuration hashes table");
             sb.AppendLine(indent + "DECLARE @UnitConfigLockResult INT");
             // A Shared lock taken with a Session owner lets several restorations hold it at once.
             // The lock outlives any transaction and must be released explicitly. The flag is set
             // right after the call so the CATCH releases the lock if a later step fails.
             sb.AppendLine(indent + "EXEC @UnitConfigLockResult = sp_getapplock @Resource = 'UnitConfigurationHashesLock',@LockMode = 'Shared',@LockOwner = 'Session';");
             sb.AppendLine(indent + "SET @NeedReleaseUnitConfigHashesLock = 1;");
             sb.AppendLine(string.Empty);

             sb.AppendLine(indent + "-- Make sure we successfully acquired the lock");
             // sp_getapplock returns 0 or 1 when the lock is granted and a negative value when it
             // is not. When it is not granted, the hash copy is skipped and execution goes on to
             // the release statement.
             sb.AppendLine(indent + "IF @UnitConfigLockResult >= 0");
             sb.AppendLine(indent + "BEGIN");
             IncreaseIndent(ref indent);

             // Handle the config hashes.
             sb.AppendLine(indent + "-- Handle unit configurations");
             // Create a temp table that can store hash code checksums as the main table IDs to avoid a large row count
             sb.AppendLine(indent + "DECLARE @UnitConfigurationHashes TABLE");
             sb.AppendLine(indent + "(");
             IncreaseIndent(ref indent);
             // The composite key on (HashCode, Checksum) keeps one row per pair. SourceID starts
             // as NULL and is filled in by the UPDATE below.
             sb.AppendLine(indent + "HashCode CHAR(128),");
             sb.AppendLine(indent + "[Checksum] INT,");
             sb.AppendLine(indent + "SourceID BIGINT,");
             sb.AppendLine(indent + "PRIMARY KEY (HashCode,[Checksum])");
             DecreaseIndent(ref indent);
             sb.AppendLine(indent + ")");
             sb.AppendLine(indent);

             // Find the unit config hashes to restore
             sb.AppendLine(indent + "--Find all unit config hash combinations used in the quote");
             sb.AppendLine(indent + "INSERT INTO @UnitConfigurationHashes (HashCode, [Checksum])");
             // Collects both the current and the original-order hash pairs from the quote's
             // archived master line items, and drops rows where either part is NULL. UNION also
             // removes pairs that appear in both sets.
             sb.AppendLine(indent + "(SELECT UnitConfigHashCode, UnitConfigHashCodeCheckDigit FROM " + sArchiveDatabaseNameWithFourPartNameIfAppropriate + ".dbo.AArchiveNewLineItemMaster WHERE ArchiveQuoteID = @ArchiveQuoteID AND UnitConfigHashCode IS NOT NULL AND UnitConfigHashCodeCheckDigit IS NOT NULL)");
             sb.AppendLine(indent + "UNION");
             sb.AppendLine(indent + "(SELECT OriginalUnitConfigHashCodeOrder, OriginalUnitConfigHashCodeCheckDigitOrder FROM " + sArchiveDatabaseNameWithFourPartNameIfAppropriate + ".dbo.AArchiveNewLineItemMaster WHERE ArchiveQuoteID = @ArchiveQuoteID AND OriginalUnitConfigHashCodeOrder IS NOT NULL AND OriginalUnitConfigHashCodeCheckDigitOrder IS NOT NULL)");
             sb.AppendLine(indent);

             sb.AppendLine(indent + "--skip hashes that are already present in the main database");
             // Removes pairs already present in the main table. A non-NULL match on the LEFT JOIN
             // means the pair exists, so only missing pairs are left to copy.
             sb.AppendLine(indent + "DELETE UCHV");
             sb.AppendLine(indent + "FROM @UnitConfigurationHashes UCHV");
             sb.AppendLine(indent + "LEFT JOIN UnitConfigurationHashes UCHC ON UCHV.HashCode = UCHC.HashCode AND UCHV.[Checksum] = UCHC.[Checksum]");
             sb.AppendLine(indent + "WHERE UCHC.HashCode IS NOT NULL;");
             sb.AppendLine(indent);

             sb.AppendLine(indent + "--identify a single row for each hash to copy from the archive DB to the main DB ");
             sb.AppendLine(indent + "UPDATE UCHV");
             // Picks one archive row ID per missing pair. TOP 1 has no ORDER BY, so when several
             // archive rows share a pair, any one of them may be picked.
             sb.AppendLine(indent + "SET SourceID = (SELECT TOP 1 UCHA.ID FROM " + sArchiveDatabaseNameWithFourPartNameIfAppropriate + ".dbo.UnitConfigurationHashes UCHA WHERE UCHV.HashCode = UCHA.HashCode AND UCHV.[Checksum] = UCHA.[Checksum])");
             sb.AppendLine(indent + "FROM @UnitConfigurationHashes UCHV;");
             sb.AppendLine(indent);

             sb.AppendLine(indent + "--copy hash rows from the archive DB to the main DB");
             // IDENTITY_INSERT allows the identity values to be written explicitly. SQL Server
             // lets only one table per session have it ON at a time, so it must be switched OFF
             // before the drawing hashes table uses it.
             sb.AppendLine(indent + "SET IDENTITY_INSERT UnitConfigurationHashes ON;");
             sb.AppendLine(indent + "INSERT INTO UnitConfigurationHashes (" + ttaUnitConfigurationHashes.ColumnList + ")");
             // Adds the alias to every column. "ID,HashCode,[Checksum]" becomes
             // "UCHA.ID,UCHA.HashCode,UCHA.[Checksum]". This relies on the column list having no
             // spaces after its commas.
             sb.AppendLine(indent + "SELECT UCHA." + ttaUnitConfigurationHashes.ColumnList.Replace(",", ",UCHA."));
             sb.AppendLine(indent + "FROM " + sArchiveDatabaseNameWithFourPartNameIfAppropriate + ".dbo.UnitConfigurationHashes UCHA");
             // Joining on SourceID copies exactly one archive row for each pair that was missing.
             sb.AppendLine(indent + "INNER JOIN @UnitConfigurationHashes UCHV ON UCHV.SourceID = UCHA.ID;");
             sb.AppendLine(indent + "SET IDENTITY_INSERT UnitConfigurationHashes OFF;");

             DecreaseIndent(ref indent);
             sb.AppendLine(indent + "END");
             sb.AppendLine(string.Empty);

             sb.AppendLine(indent + "-- Release the lock so the next insert can occur");
             // The flag is cleared before the release, so if the release itself fails the CATCH
             // does not try to release the lock a second time.
             sb.AppendLine(indent + "SET @NeedReleaseUnitConfigHashesLock = 0;");
             sb.AppendLine(indent + "EXEC sp_releaseapplock @Resource = 'UnitConfigurationHashesLock',@LockOwner = 'Session';");
             sb.AppendLine(string.Empty);

             // Restore the unit drawing hashes within an app lock to allow more quote restorations to be performed at the same time.
             sb.AppendLine(indent + "-- Try to get the lock to insert into unit drawing hashes table");
             sb.AppendLine(indent + "DECLARE @DrawingLockResult INT");
             // Same shared session-lock pattern as for unit configuration hashes, but on a
             // separate resource, so the two hash tables are guarded independently.
             sb.AppendLine(indent + "EXEC @DrawingLockResult = sp_getapplock @Resource = 'UnitDrawingHashesLock',@LockMode = 'Shared',@LockOwner = 'Session';");
             sb.AppendLine(indent + "SET @NeedReleaseUnitDrawingHashesLock = 1;");
             sb.AppendLine(string.Empty);

             sb.AppendLine(indent + "-- Make sure we successfully acquired the lock");
             sb.AppendLine(indent + "IF @DrawingLockResult >= 0");
             sb.AppendLine(indent + "BEGIN");
             IncreaseIndent(ref indent);
             sb.AppendLine(indent);

             // Handle the drawing hashes.
             sb.AppendLine(indent + "-- Handle unit drawings");
             // Create a temp table that can store hash code checksums as the main table IDs to avoid a large row count
             sb.AppendLine(indent + "DECLARE @UnitDrawingHashes TABLE");
             sb.AppendLine(indent + "(");
             IncreaseIndent(ref indent);
             sb.AppendLine(indent + "HashCode CHAR(128),");
             sb.AppendLine(indent + "[Checksum] INT,");
             sb.AppendLine(indent + "SourceID BIGINT,");
             sb.AppendLine(indent + "PRIMARY KEY (HashCode,[Checksum])");
             DecreaseIndent(ref indent);
             sb.AppendLine(indent + ")");
             sb.AppendLine(indent);

             // Find the unit drawing hashes to restore
             sb.AppendLine(indent + "--Find all drawing hash combinations used in the quote");
             sb.AppendLine(indent + "INSERT INTO @UnitDrawingHashes (HashCode, [Checksum])");
             // Drawing hashes are gathered from four archive tables: master line items, line
             // items, and both sets of additional drawings. UNION removes duplicates across them.
             sb.AppendLine(indent + "(SELECT UnitDrawingHashCode,UnitDrawingHashCodeCheckDigit FROM " + sArchiveDatabaseNameWithFourPartNameIfAppropriate + ".dbo.AArchiveNewLineItemMaster WHERE ArchiveQuoteID = @ArchiveQuoteID AND UnitDrawingHashCode IS NOT NULL AND UnitDrawingHashCodeCheckDigit IS NOT NULL)");
             sb.AppendLine(indent + "UNION");
             sb.AppendLine(indent + "(SELECT UnitDrawingHashCode,UnitDrawingHashCodeCheckDigit FROM " + sArchiveDatabaseNameWithFourPartNameIfAppropriate + ".dbo.AArchiveNewLineItems WHERE ArchiveQuoteID = @ArchiveQuoteID AND UnitDrawingHashCode IS NOT NULL AND UnitDrawingHashCodeCheckDigit IS NOT NULL)");
             sb.AppendLine(indent + "UNION");
             sb.AppendLine(indent + "(SELECT UnitDrawingHashCode,UnitDrawingHashCodeCheckDigit FROM " + sArchiveDatabaseNameWithFourPartNameIfAppropriate + ".dbo.AArchiveNewLineItemMasterAdditionalDrawings WHERE ArchiveQuoteID = @ArchiveQuoteID AND UnitDrawingHashCode IS NOT NULL AND UnitDrawingHashCodeCheckDigit IS NOT NULL)");
             sb.AppendLine(indent + "UNION");
             sb.AppendLine(indent + "(SELECT UnitDrawingHashCode,UnitDrawingHashCodeCheckDigit FROM " + sArchiveDatabaseNameWithFourPartNameIfAppropriate + ".dbo.AArchiveNewLineItemAdditionalDrawings WHERE ArchiveQuoteID = @ArchiveQuoteID AND UnitDrawingHashCode IS NOT NULL AND UnitDrawingHashCodeCheckDigit IS NOT NULL)");
             sb.AppendLine(indent);

             sb.AppendLine(indent + "--skip hashes that are already present in the main database");
             // As with configuration hashes, pairs already present in the main table are dropped
             // so that only missing ones are copied.
             sb.AppendLine(indent + "DELETE UDHV");
             sb.AppendLine(indent + "FROM @UnitDrawingHashes UDHV");
             sb.AppendLine(indent + "LEFT JOIN UnitDrawingHashes UDHC ON UDHV.HashCode = UDHC.HashCode AND UDHV.[Checksum] = UDHC.[Checksum]");
             sb.AppendLine(indent + "WHERE UDHC.HashCode IS NOT NULL;");
             sb.AppendLine(indent);

             sb.AppendLine(indent + "--identify a single row for each hash to copy from the archive DB to the main DB ");
             sb.AppendLine(indent + "UPDATE UDHV");
             sb.AppendLine(indent + "SET SourceID = (SELECT TOP 1 UDHA.ID FROM " + sArchiveDatabaseNameWithFourPartNameIfAppropriate + ".dbo.UnitDrawingHashes UDHA WHERE UDHV.HashCode = UDHA.HashCode AND UDHV.[Checksum] = UDHA.[Checksum])");
             sb.AppendLine(indent + "FROM @UnitDrawingHashes UDHV;");
             sb.AppendLine(indent);

             sb.AppendLine(indent + "--copy hash rows from the archive DB to the main DB");
             // Identity values from the archive are kept, as for the configuration hashes, and
             // IDENTITY_INSERT is switched OFF again straight afterwards.
             sb.AppendLine(indent + "SET IDENTITY_INSERT UnitDrawingHashes ON;");
             sb.AppendLine(indent + "INSERT INTO UnitDrawingHashes (" + ttaUnitDrawingHashes.ColumnList + ")");
             sb.AppendLine(indent + "SELECT UDHA." + ttaUnitDrawingHashes.ColumnList.Replace(",", ",UDHA."));
             sb.AppendLine(indent + "FROM " + sArchiveDatabaseNameWithFourPartNameIfAppropriate + ".dbo.UnitDrawingHashes UDHA");
             sb.AppendLine(indent + "INNER JOIN @UnitDrawingHashes UDHV ON UDHV.SourceID = UDHA.ID;");
             sb.AppendLine(indent + "SET IDENTITY_INSERT UnitDrawingHashes OFF;");

             DecreaseIndent(ref indent);
             sb.AppendLine(indent + "END");
             sb.AppendLine(string.Empty);

             sb.AppendLine(indent + "-- Release the lock so the next insert can occur");
             sb.AppendLine(indent + "SET @NeedReleaseUnitDrawingHashesLock = 0;");
             sb.AppendLine(indent + "EXEC sp_releaseapplock @Resource = 'UnitDrawingHashesLock',@LockOwner = 'Session';");
             sb.AppendLine(string.Empty);

             // Closes the copy TRY's indentation. The indent must be back at the level where that
             // TRY was opened for BEGIN CATCH to line up with it.
             DecreaseIndent(ref indent);
             sb.AppendLine(indent + "END TRY");
             sb.AppendLine(indent + "BEGIN CATCH");
             IncreaseIndent(ref indent);

             // Release the unit drawing hashes lock if needed
             sb.AppendLine(indent + "IF @NeedReleaseUnitDrawingHashesLock = 1 EXEC sp_releaseapplock @Resource = 'UnitDrawingHashesLock', @LockOwner = 'Session';");
             // Release the unit config hashes lock if needed
             sb.AppendLine(indent + "IF @NeedReleaseUnitConfigHashesLock = 1 EXEC sp_releaseapplock @Resource = 'UnitConfigurationHashesLock', @LockOwner = 'Session';");
             sb.AppendLine(string.Empty);

             // Delete the quote first so the error handling doesn't attempt to set restored to true again if that fails
             sb.AppendLine(indent + "DELETE FROM Quotes WHERE QuoteID = @QuoteID");
             // Copy the error to make it available to the application as the return value
             sb.AppendLine(indent + "SET @ErrorMessage = ERROR_MESSAGE()");
             sb.AppendLine(indent + "SET @ErrorLine = ERROR_LINE()");
             sb.AppendLine(indent + "SET @ErrorNumber = ERROR_NUMBER()");
             // Log the error
             sb.AppendLine(indent + "INSERT " + sArchiveDatabaseNameWithFourPartNameIfAppropriate + ".dbo.ApplicationErrors(UserName,ErrorNumber,ErrorSeverity,ErrorState,ErrorMessage,OccurrenceTime,Notes) VALUES (SUSER_SNAME(),ERROR_NUMBER(),ERROR_SEVERITY(),ERROR_STATE(),ERROR_MESSAGE(),GETDATE(),'Error restoring quote data')");
             sb.AppendLine(indent + "RETURN -1");
             DecreaseIndent(ref indent);
             // RETURN -1 inside this CATCH stops the procedure, so the search table entry, the
             // restore date and the archive rows are all left as they were.
             sb.AppendLine(indent + "END CATCH");
             sb.AppendLine(indent);

             sb.AppendLine(indent + "-- remove from search table");
             // Runs only after the copy succeeded. It removes the quote from whichever search
             // table was found at generation time.
             sb.AppendLine(indent + "DELETE FROM [dbo]." + ArchiveQuoteSearchTableName + " WHERE QuoteID = @QuoteID");
             sb.AppendLine(indent);

             sb.AppendLine(indent + "-- mark the quote as restored");
             // ArchiveRestoreDate is stamped with the server's current time on the main Quotes
             // row.
             sb.AppendLine(indent + "UPDATE Quotes SET ArchiveRestoreDate = GETDATE() WHERE QuoteID = @QuoteID");
             sb.AppendLine(indent);

             sb.AppendLine(indent + "-- remove the data from the archive database");
             // Purges the quote's rows from each archive table, plus the converted "New" and V2
             // tables, following the same rules used for the HasData flags.
             foreach (TableToArchive tta in TablesToArchive)
             {
                 string sTableName = tta.TableName;
                 AddArchiveTableDeletionStatement(sb, indent, sArchiveDatabaseNameWithFourPartNameIfAppropriate, sTableName);
    if (sTableName == "LineItemPriceMods" && HasDeferredConversionCompleted(DeferredConversion.LineItemPriceMods))
                 {
                     AddArchiveTableDeletionStatement(sb, indent, sArchiveDatabaseNameWithFourPartNameIfAppropriate, "LineItemPriceModsNew");
                 }
                 else if (sTableName == "LineItemCustomerPriceMods" && HasDeferredConversionCompleted(DeferredConversion.LineItemCustomerPriceMods))
                 {
                     AddArchiveTableDeletionStatement(sb, indent, sArchiveDatabaseNameWithFourPartNameIfAppropriate, "LineItemCustomerPriceModsNew");
                 }
                 else if (sTableName == "AssemblyInstructions" || sTableName == "PartInstructions")
                 {
                     AddArchiveTableDeletionStatement(sb, indent, sArchiveDatabaseNameWithFourPartNameIfAppropriate, sTableName + "V2");
                 }
             }
             sb.AppendLine(indent);

             DecreaseIndent(ref indent);
             // Closes the outermost TRY opened right after SET NOCOUNT ON. Its CATCH covers the
             // search table removal, the restore date stamp and the archive purge.
             sb.AppendLine(indent + "END TRY");
             sb.AppendLine(indent + "BEGIN CATCH");
             IncreaseIndent(ref indent);
             // Copy the error to make it available to the application as the return value
             sb.AppendLine(indent + "SET @ErrorMessage = ERROR_MESSAGE()");
             sb.AppendLine(indent + "SET @ErrorLine = ERROR_LINE()");
             sb.AppendLine(indent + "SET @ErrorNumber = ERROR_NUMBER()");
             // Log the error
             sb.AppendLine(indent + "INSERT " + sArchiveDatabaseNameWithFourPartNameIfAppropriate + ".dbo.ApplicationErrors(UserName,ErrorNumber,ErrorSeverity,ErrorState,ErrorMessage,OccurrenceTime,Notes) VALUES (SUSER_SNAME(),ERROR_NUMBER(),ERROR_SEVERITY(),ERROR_STATE(),ERROR_MESSAGE(),GETDATE(),'Error in PerformDataRestorationNew')");
             sb.AppendLine(indent + "RETURN -1");
             DecreaseIndent(ref indent);
             sb.AppendLine(indent + "END CATCH");

             // Return success
             sb.AppendLine(indent + "RETURN 0");
             DecreaseIndent(ref indent);
             sb.AppendLine(indent + "END");

             return sb.ToString();
         }

         /// <summary>
         /// Adds two spaces. Every call must be paired with a later DecreaseIndent on the same
         /// string.
         /// </summary>
         private void IncreaseIndent(ref string Indent)
         {
             Indent += "  ";
         }

         private void DecreaseIndent(ref string Indent)
         {
             // Removes the last two characters. The string must hold at least two, or Substring
             // throws ArgumentOutOfRangeException.
             Indent = Indent.Substring(0, Indent.Length - 2);
         }

         public override bool IsUsedCreditMemoType(Guid CreditMemoTypeID)
         {
             // The lambda gets a connection from m_oRetry.ExecuteWithRetry, and its bool result is
             // returned directly.
             return m_oRetry.ExecuteWithRetry((conn) =>
             {
                string sQuery = "Select 1 FROM CreditMemos WHERE CreditMemoTypeID = @CreditMemoTypeID";
                 // Check credit memos
                 bool bIsUsed = false;
                 using (SqlCommand cmd = new SqlCommand(sQuery, conn))
                 {
                     CreateParams(cmd, "@CreditMemoTypeID", SqlDbType.UniqueIdentifier, CreditMemoTypeID);
                     using (SqlDataReader dr = cmd.ExecuteReader())
                     {
                         // Read returns true when at least one credit memo references the type, so
                         // one matching row is enough to report the type as used.
                         bIsUsed = dr.Read();
                     }
                 }
                 return bIsUsed;
             });
         }

         public override bool SaveCreditMemoType(CreditMemoType creditMemoType)
         {
             // An ID of Guid.Empty means the type has not been saved yet, which selects the INSERT
             // path.
             bool bIsNew = creditMemoType.ID == Guid.Empty;
             m_oRetry.ExecuteWithRetry((conn, trans) =>
             {
                 string sSaveCme;
                 if (bIsNew)
                 {
                     // The new ID is written back onto the passed object, so after the call the
                     // caller's instance holds the stored ID.
                     creditMemoType.ID = Guid.NewGuid();
                     sSaveCme = " INSERT INTO [CreditMemoType] ([ID], [Name]) VALUES(@ID, @Name) ";
                 }
                 else
                 {
                     // An UPDATE with an ID that matches no row affects zero rows and raises no
                     // error.
                     sSaveCme = " Update [CreditMemoType] Set [Name]=@Name Where ID=@ID ";
                 }

                 // CreateCommand gets the transaction that ExecuteWithRetry supplies, so the write
                 // and the sync message below happen inside the same retried block.
                 using (SqlCommand sqlCmd = CreateCommand(conn, sSaveCme, CommandType.Text, trans))
                 {
                     CreateParams(sqlCmd, "@ID", SqlDbType.UniqueIdentifier, creditMemoType.ID);
                     CreateParams(sqlCmd, "@Name", SqlDbType.NVarChar, creditMemoType.Name);
                     sqlCmd.ExecuteNonQuery();
                 }

                 // Sync happens only when AppConfig is set and discounts and charges sync is
                 // enabled. Otherwise only the database row changes.
                 if (AppConfig != null && AppConfig.DataSyncConfiguration.SyncDiscountsAndChargesDataToERP)
                 {
                     // Serializes just ID and Name as indented JSON and sends them as a POST keyed
                     // by the credit memo type ID.
                     string json = JsonConvert.SerializeObject(new { ID = creditMemoType.ID, Name = creditMemoType.Name }, new JsonSerializerSettings() { Formatting = Newtonsoft.Json.Formatting.Indented });
                     SendUpdateMessage(SeparationMode.ApiMessageKeyType.CreditMemoTypeID, creditMemoType.ID.ToString(), "fenmero/v1/creditmemotype", json, "POST");
                 }

                 return true;
             });

             // Returns true whenever the retried block completes. A failure surfaces as whatever
             // ExecuteWithRetry raises.
             return true;
         }

         public override bool DeleteCreditMemoType(Guid creditMemoTypeID)
         {
             m_oRetry.ExecuteWithRetry((conn, trans) =>
             {
                 // Deleting an ID that does not exist affects zero rows and still returns true.
                 using (SqlCommand sqlCmd = CreateCommand(conn, " Delete From [CreditMemoType] Where ID=@ID ", CommandType.Text, trans))
                 {
                     CreateParams(sqlCmd, "@ID", SqlDbType.UniqueIdentifier, creditMemoTypeID);
                     sqlCmd.ExecuteNonQuery();
                 }
             });

             // The delete message is sent after the retried block has finished, so it goes out
             // only when the delete did not throw.
             if (AppConfig != null && AppConfig.DataSyncConfiguration.SyncDiscountsAndChargesDataToERP)
             {
                 SendDeleteMessage(SeparationMode.ApiMessageKeyType.CreditMemoTypeID, creditMemoTypeID.ToString(), "fenmero/v1/creditmemotype/" + creditMemoTypeID.ToString());
             }

             return true;
         }

         public override DataTable GetAllCreditMemoType(bool IncludeNew)
         {
             string CmdText = string.Empty;

             if (IncludeNew)
             {
                 // The placeholder row's ID is Guid.Empty with an empty name, the same value
                 // SaveCreditMemoType treats as a new type. UNION also removes duplicate rows, and
                 // the query has no ORDER BY.
                 CmdText = " Select '" + Guid.Empty.ToString() + "' AS ID, '' AS Name   " +
                    "Union " +
                    "Select CreditMemoType.ID, CreditMemoType.Name From CreditMemoType ";
             }
             else
             {
                 CmdText = " Select CreditMemoType.ID, CreditMemoType.Name From CreditMemoType ";
             }

             // A new DataTable is created inside the lambda, so every attempt starts with an empty
             // table.
             return m_oRetry.ExecuteWithRetry((conn) =>
             {
                 DataTable oCreditMemoTypes = new DataTable();
                 using (SqlCommand sqlCmd = new SqlCommand(CmdText, conn))
                 {
                     SqlDataAdapter da = new SqlDataAdapter(sqlCmd);
                     da.Fill(oCreditMemoTypes);

                 }
                 return oCreditMemoTypes;
             });

         }

         public override DataTable GetAllCreditMemoType()
         {
             // The parameterless overload returns only the stored types, with no placeholder row.
             return GetAllCreditMemoType(false);
         }

         public override CreditMemoType GetCreditMemoType(Guid CreditMemoTypeID)
         {
             return m_oRetry.ExecuteWithRetry((conn) =>
             {
                 // When no row matches, the returned object keeps the values its constructor set
                 // instead of being null.
                 CreditMemoType newCreditMemoType = new CreditMemoType();

                 using (SqlCommand dbCmd = new SqlCommand(" Select * From CreditMemoType Where ID=@ID", conn))
                 {
                     CreateParams(dbCmd, "@ID", SqlDbType.UniqueIdentifier, CreditMemoTypeID);
                     using (SqlDataReader dr = dbCmd.ExecuteReader())
                     {
                         if (dr.Read())
                         {
                             newCreditMemoType.ID = (Guid)dr["ID"];
                             // A NULL Name in the row would make this string cast throw
                             // InvalidCastException.
                             newCreditMemoType.Name = (string)dr["Name"];
                         }
                     }
                 }
                 return newCreditMemoType;
             });

         }
    }
}
