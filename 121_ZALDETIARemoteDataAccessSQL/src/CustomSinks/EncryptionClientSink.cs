/*
 * Client-side channel sink that encrypts outgoing request streams and decrypts replies with a
 * symmetric Rijndael cipher. The mode comes from sink configuration. The key comes from the
 * logical call context slot named by RDAConstants.ENCRYPTION_KEY, so a caller must place a byte
 * array there before making a call. The request side marks encrypted streams with the encryption
 * header, and the response side decrypts only when the server has set that same header.
 */
using System;
using System.Data;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Messaging;
using System.IO;
using WeltaRia.WebCommon.Encryption;

using ZALDETIA.CommonLibrary;


namespace ZALDETIA.RemoteDataAccessSQL.CustomSinks
{
    public class EncryptionClientSink : BaseCustomSink
    {
        private EncryptionStatuses m_eEncryptionStatus;

        /// <summary>
        /// Reads the mode from the configuration child named encryptionstatus. If that child is
        /// absent the field keeps the enum's default value, and a non-numeric value makes
        /// Convert.ToInt32 throw.
        /// </summary>
        public EncryptionClientSink(SinkCreationData data)
        {
            foreach (SinkProviderData child in data.ConfigurationData.Children)
            {
                if (child.Name == RDAConstants.ENCRYPTION_STATUS)
                {
                    m_eEncryptionStatus = (EncryptionStatuses)Convert.ToInt32(child.Properties["value"]);
                }
            }
        }

        protected override void ProcessRequest(ref IMessage message, ITransportHeaders headers, 
            ref Stream stream, ref object state)
        {
            if (m_eEncryptionStatus == EncryptionStatuses.OptionalEncryption && 
                CallContext.GetData(RDAConstants.ENCRYPTION_KEY) != null)
            {
                byte[] rgEncryptionKey = (byte[])CallContext.GetData(RDAConstants.ENCRYPTION_KEY);
                Symmetric oEncryptor = new Symmetric(Symmetric.Provider.Rijndael, 
                    true);
                Data oEncryptionKey = new Data(rgEncryptionKey);
                stream = oEncryptor.Encrypt(stream, oEncryptionKey, true);
                // The header carries "1", the text of EncryptionUsed, and the server sink compares
                // it with that value before decrypting.
                headers[RDAConstants.ENCRYPTION_HEADER_NAME] = Convert.ToInt32(EncryptionStatus.EncryptionUsed).ToString();
            }

        }

        protected override void ProcessResponse(IMessage message, ITransportHeaders headers, ref Stream stream, object state)
        {
            if (m_eEncryptionStatus == EncryptionStatuses.OptionalEncryption &&
                CallContext.GetData(RDAConstants.ENCRYPTION_KEY) != null)
            {
                byte[] rgEncryptionKey = (byte[])CallContext.GetData(RDAConstants.ENCRYPTION_KEY);

                // A reply with no header, or with any other value, is passed through unchanged.
                if (headers[RDAConstants.ENCRYPTION_HEADER_NAME] != null &&
                    Convert.ToInt32((string)headers[RDAConstants.ENCRYPTION_HEADER_NAME]) == (int)EncryptionStatus.EncryptionUsed)
                {
                    Symmetric oEncryptor = new Symmetric(Symmetric.Provider.Rijndael, true);
                    Data oEncryptionKey = new Data(rgEncryptionKey);
                    stream = oEncryptor.Decrypt(stream, oEncryptionKey, true);
                }
            }

        }
    }

}
