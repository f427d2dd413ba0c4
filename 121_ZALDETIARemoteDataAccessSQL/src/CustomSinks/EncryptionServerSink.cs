/*
 * Server-side channel sink that decrypts incoming requests and encrypts replies for callers
 * identified by a token in the logical call context. Each caller's key is looked up by token,
 * first in an in-memory cache and then through a stored procedure run with SQL retry.
 * ProcessRequest records in state whether it decrypted the request, and ProcessResponse encrypts
 * the reply only when state holds EncryptionUsed. When a caller with a stored key sends plain
 * data, the sink sets the EncryptionMissing flag in the call context rather than rejecting the
 * call.
 */
using System;
using System.Data;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Messaging;
using System.IO;
using WeltaRia.WebCommon.Encryption;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary;
using FENMERO.ParadigmSqlRetry.SqlServer;
using FENMERO.ParadigmSqlRetry.Policy;



namespace ZALDETIA.RemoteDataAccessSQL.CustomSinks
{
    public class EncryptionServerSink : BaseCustomSink
    {
        private EncryptionStatuses m_eEncryptionStatus;
        /// <summary>
        /// Built from the value of the sqlconnection configuration child and used by
        /// GetUserAndMachine for the database lookup.
        /// </summary>
        private SqlServerRetry m_oRetry;
        /// <summary>
        /// Holds lookups by token ID; GetUserAndMachine adds only entries that have a non-null key.
        /// </summary>
        private UserAndMachineCache m_oCache;

        public EncryptionServerSink(SinkCreationData data)
        {
            m_oCache = new UserAndMachineCache();

            foreach (SinkProviderData child in data.ConfigurationData.Children)
            {
                if (child.Name == RDAConstants.SQLCONNECTION_NAME)
                {
                    m_oRetry = new SqlServerRetry((string)child.Properties["value"], null);
                }
                else if (child.Name == RDAConstants.ENCRYPTION_STATUS)
                {
                    m_eEncryptionStatus = (EncryptionStatuses)Convert.ToInt32(child.Properties["value"]);
                }
            }
        }

        protected override void ProcessRequest(ref IMessage message, ITransportHeaders headers, 
            ref Stream stream, ref object state)
        {
            // A call without a token is never decrypted and gets state EncryptionDisabled, so its
            // reply goes out plain.
            if (CallContext.GetData(RDAConstants.TOKEN_NAME) != null)
            {
                if (m_eEncryptionStatus == EncryptionStatuses.NoEncryption)
                {
                    state = Convert.ToInt32(EncryptionStatus.EncryptionDisabled);
                    return;
                }

                // In optional mode, a request without the header is flagged as missing encryption
                // and left as it is; state is not set on this path.
                if (m_eEncryptionStatus == EncryptionStatuses.OptionalEncryption)
                {
                    if (headers[RDAConstants.ENCRYPTION_HEADER_NAME] == null)
                    {
                        CallContext.SetData(RDAConstants.ENCRYPTION_MISSING_NAME, true);
                        return;
                    }
                }

                // The header value is parsed as an integer, so "1" selects decryption. The token
                // must be stored as a boxed long for the cast below to succeed.
                if (headers[RDAConstants.ENCRYPTION_HEADER_NAME] != null && 
                    Convert.ToInt32(headers[RDAConstants.ENCRYPTION_HEADER_NAME]) == (int)EncryptionStatus.EncryptionUsed)
                {
                    UserAndMachineWithEncKey oUserAndMachine = GetUserAndMachine((long)CallContext.GetData(RDAConstants.TOKEN_NAME));
                    if (oUserAndMachine != null)
                    {
                        Symmetric encryptor = new Symmetric(Symmetric.Provider.Rijndael,
                            true);
                        Data encryptionKey = new Data(oUserAndMachine.EncryptionKey);
                        stream = encryptor.Decrypt(stream, encryptionKey, true);
                        state = Convert.ToInt32(EncryptionStatus.EncryptionUsed);
                    }
                    else
                    {
                        // An unknown token marks the call as failed authentication before the
                        // exception stops the request.
                        CallContext.SetData(RDAConstants.REMOTE_AUTH_STATUS, ZALDETIA.IDataAccess.RemotedDataAccessAuthStatus.AuthFailed);
                        throw new Exception("ERROR - unable to locate token in SQL database - the application must be re-started.");
                    }
                }
                else
                {
                    // Reached when the header is absent outside optional mode, or holds a value
                    // other than 1, and the request stays plain. For example, header "2" for a
                    // token with a non-empty stored key leaves state 2 and sets EncryptionMissing.
                    state = Convert.ToInt32(EncryptionStatus.EncryptionDisabled);

                    //Determine if we had an encryption mismatch
                    UserAndMachineWithEncKey oUserAndMachine = GetUserAndMachine((long)CallContext.GetData(RDAConstants.TOKEN_NAME));
                    if (oUserAndMachine != null && 
                        oUserAndMachine.EncryptionKey != null &&
                        oUserAndMachine.EncryptionKey.Length > 0)
                    {
                        CallContext.SetData(RDAConstants.ENCRYPTION_MISSING_NAME, true);
                    }
                }
            }
            else
            {
                state = Convert.ToInt32(EncryptionStatus.EncryptionDisabled);
            }

        }

        protected override void ProcessResponse(IMessage message, ITransportHeaders headers, ref Stream stream, object state)
        {
            // Encrypts only replies to requests that ProcessRequest decrypted; state holds a boxed
            // int that is read back as EncryptionStatus.
            if (CallContext.GetData(RDAConstants.TOKEN_NAME) != null &&
                state != null && (EncryptionStatus)state == EncryptionStatus.EncryptionUsed)
            {
                UserAndMachineWithEncKey oUserAndMachine = GetUserAndMachine((long)CallContext.GetData(RDAConstants.TOKEN_NAME));

                if (oUserAndMachine != null)
                {
                    Symmetric encryptor = new Symmetric(Symmetric.Provider.Rijndael, true);
                    Data encryptionKey = new Data(oUserAndMachine.EncryptionKey);
                    stream = encryptor.Encrypt(stream, encryptionKey, true);
                    // Sets the header so the client sink knows it must decrypt the reply.
                    headers[RDAConstants.ENCRYPTION_HEADER_NAME] = Convert.ToInt32(EncryptionStatus.EncryptionUsed).ToString();
                }
            }

        }

        /// <summary>
        /// Returns null when the stored procedure yields no row. Columns 0 and 1 are read as GUIDs
        /// and column 2 as the key, which may be NULL.
        /// </summary>
        private UserAndMachineWithEncKey GetUserAndMachine(long TokenID)
        {
            UserAndMachineWithEncKey token = m_oCache.GetEntry(TokenID);
            if (token != null) return token;

            return m_oRetry.ExecuteWithRetry(conn =>
            {
                SqlCommand oCommand = new SqlCommand("GetUserAndMachineFromRemoteSQLAccessTokenWithEncKey", 
                    conn)
                {
                    CommandType = CommandType.StoredProcedure
                };

                oCommand.Parameters.AddWithValue("@ID", TokenID);
                using (SqlDataReader oReader = oCommand.ExecuteReader())
                {
                    if (oReader.Read())
                    {
                        byte[] encryptionKey = null;
                        if (!oReader.IsDBNull(2))
                        {
                            encryptionKey = (byte[])oReader[2];
                        }

                        token = new UserAndMachineWithEncKey(
                            oReader.GetGuid(0),
                            oReader.GetGuid(1),
                            encryptionKey);
                    }
                }

                // Only tokens that have a key are cached, so keyless tokens are queried from the
                // database on every call.
                if (token != null && token.EncryptionKey != null)
                {
                    m_oCache.AddEntry(token, TokenID);
                }
                return token;

            });
        }
    }
}
