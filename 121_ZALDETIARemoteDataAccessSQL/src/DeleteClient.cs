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
    }

    public class DeleteClientResult
    {
        public bool Success { get; set; }

        /// <summary>
        /// This is not initialised, so it stays null unless it is set.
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
        /// Starts as an empty list, so IDs can be added without a null check.
        /// </summary>
        public List<Guid> DeletedRecordIDs { get; set; } = new List<Guid>();
    }
}
