/*
 * Plain data holders for copying a client. CopyClientOptions names the client to copy, the key the
 * copy gets and any column values to override. CopyClientResult carries those options back with a
 * success flag or an error message, plus the new client's data.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using WeltaRia.WebCommon;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public class CopyClientOptions
    {
        /// <summary>
        /// Each options object gets a fresh key unless the caller sets one.
        /// </summary>
        public Guid NewClientID { get; set; } = Guid.NewGuid();
        /// <summary>
        /// Starts empty, so a copy with no replacements needs no extra setup.
        /// </summary>
        public List<CopyClientFieldReplacement> FieldReplacements { get; set; } = new List<CopyClientFieldReplacement>();

        public CopyClientOptions()
        {
        }

        public CopyClientOptions(Guid clientId)
        {
            this.CopyClientID = clientId;
        }

        public Guid CopyClientID { get; set; }
    }

    public class CopyClientFieldReplacement
    {
        public string ColumnName { get; set; }
        public string ColumnValue { get; set; }
    }

    public class CopyClientResult
    {
        public CopyClientResult() { }

        public CopyClientResult(CopyClientOptions options, bool success)
        {
            this.Options = options;
            this.Success = success;
        }

        /// <summary>A failed copy: Success stays false and the message tells why.</summary>
        public CopyClientResult(CopyClientOptions options, string errorMessage)
        {
            this.Options = options;
            this.ErrorMessage = errorMessage;
        }

        public CopyClientOptions Options { get; set; }
        public string ErrorMessage { get; set; }
        public bool Success { get; set; }
        public ClientData NewClient { get; set; }
    }
}
