/*
 * Shared names and status codes for the remoting sinks: single-letter transport header names, call
 * context slot keys, configuration child names, and assembly-qualified type names of sink
 * providers.
 */
namespace ZALDETIA.RemoteDataAccessSQL
{
    public enum CompressionStatus
    {
        CompressionUsed = 1,
        CompressionEnabledButNotUsed = 2
    }

    /// <summary>
    /// These values travel as decimal text in the encryption header, so EncryptionUsed is sent as
    /// "1", and the client and server sinks must agree on the numbers.
    /// </summary>
    public enum EncryptionStatus
    {
        EncryptionUsed = 1,
        EncryptionDisabled = 2
    }

    public static class RDAConstants
    {
        public const string COMPRESSION_HEADER_NAME = "Z";
        public const string AUTH_HEADER_NAME = "S";
        public const string ENCRYPTION_HEADER_NAME = "E";
        public const string TOKEN_HEADER_NAME = "T";
        /// <summary>
        /// Key of the call context slot holding the caller's token ID, which the server sink casts
        /// to long.
        /// </summary>
        public const string TOKEN_NAME = "Token";
        public const string SQLCONNECTION_NAME = "sqlconnection";
        public const string ENCRYPTION_MISSING_NAME = "EncryptionMissing";
        public const string ENCRYPTION_STATUS = "encryptionstatus";
        public const string COMPRESSION_STATUS = "compressiontype";
        public const string COMPRESSION_RATIO = "compressionratio";
        public const string REMOTE_AUTH_STATUS = "RemotedDataAccessAuthStatus";
        internal const string CUSTOM_SERVER_SINK_PROVIDER = "ZALDETIA.RemoteDataAccessSQL.CustomSinks.CustomServerSinkProvider,  RemoteDataAccessSQL";
        internal const string LOGGING_SERVER_SINK = "ZALDETIA.RemoteSQLAccess.ServerFunctionLogSink,  RemoteSQLAccess";
        public const string ENCRYPTION_KEY = "EncryptionKey";
    }
}
