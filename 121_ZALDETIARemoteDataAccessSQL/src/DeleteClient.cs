/*
 * Options and result types for deleting a client. DeleteClientOptions names the client, the acting
 * user and whether sync is on. DeleteClientResult collects per-table delete counts, per-table sync
 * key lists and any disallowed tables, while DeleteClientTableResult and
 * DeleteClientSyncDeleteResult each describe one table's outcome.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public class DeleteClientOptions
    {
        public DeleteClientOptions()
        {
        }

        public DeleteClientOptions(Guid clientId)
        {
            this.ClientID = clientId;
        }

        public Guid ClientID { get; set; }

        /// <summary>The user the delete runs for (RemoteDataAccessSQL.HardDeleteClientAsync).</summary>
        public Guid UserId { get; set; }

        /// <summary>With sync on, the keys a delete removes are kept for the sync messages.</summary>
        public bool SyncEnabled { get; set; }
    }

    public class DeleteClientResult
    {
        public DeleteClientResult() { }

        public DeleteClientResult(DeleteClientOptions options)
        {
            this.Options = options;
        }

        public DeleteClientOptions Options { get; set; }
        public string ErrorMessage { get; set; }
        /// <summary>
        /// One table-name and count pair per entry; being a list rather than a dictionary, it can
        /// hold the same table more than once.
        /// </summary>
        public List<KeyValuePair<string, int>> RecordsDeletedCounts { get; } = new List<KeyValuePair<string, int>>();
        /// <summary>
        /// Get-only and created with the result, so callers add entries rather than replace the
        /// list.
        /// </summary>
        public List<DeleteClientSyncDeleteResult> SyncDeletedResults { get; } = new List<DeleteClientSyncDeleteResult>();

        /// <summary>
        /// False until set, so a result built by either constructor reads as failed.
        /// </summary>
        public bool Success { get; set; }

        /// <summary>
        /// No default, so it stays null unless assigned.
        /// </summary>
        public List<string> DisallowedTables { get; set; }
    }

    public class DeleteClientTableResult
    {
        public DeleteClientTableResult() { }
        public DeleteClientTableResult(string tableName)
        {
            this.TableName = tableName;
        }

        public string TableName { get; set; }
        public int RecordCount { get; set; }

        /// <summary>
        /// Starts as an empty list rather than null.
        /// </summary>
        public List<Guid> DeletedRecordIDs { get; set; } = new List<Guid>();

        // HardDeleteClientAsync's names for the two above.
        public int RecordsDeleted => RecordCount;
        public List<Guid> SyncDeletedIDs => DeletedRecordIDs;
    }

    /// <summary>The keys a client delete removed from one table, for the sync messages.</summary>
    public class DeleteClientSyncDeleteResult
    {
        public DeleteClientSyncDeleteResult(string tableName, List<Guid> deletedIDs)
        {
            this.TableName = tableName;
            this.DeletedIDs = deletedIDs;
        }

        public string TableName { get; }
        public List<Guid> DeletedIDs { get; }
    }
}
