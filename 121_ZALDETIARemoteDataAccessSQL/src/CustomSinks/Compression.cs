/*
 * Compresses .NET Remoting message bodies between a client sink and a server sink, using the
 * transport header "Z" to say whether a body was compressed. The client compresses each request
 * and decompresses a response only when the server marks it compressed. The server decompresses
 * such requests and passes the outcome through the sink state, so its ProcessResponse compresses
 * the reply only when the request was compressed. Both sinks delegate to SharedCompression, which
 * compresses the first call of each method signature, measures the size ratio and remembers
 * whether compression paid off, per user on the server side. Each side decodes with its own
 * configured type, so client and server must be configured with the same compression type.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.Caching;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Messaging;
using System.Collections.Concurrent;
using ZALDETIA.CommonLibrary;
using FENMERO.ParadigmSqlRetry.Policy;
using FENMERO.ParadigmSqlRetry.SqlServer;
using System.Data.SqlClient;
using System.Data;

namespace ZALDETIA.RemoteDataAccessSQL.CustomSinks
{
    public class CompressionClientSink : BaseCustomSink
    {
        /// <summary>
        /// Defaults to GZip when the configuration has no compressiontype entry; it is set only in
        /// the constructor and read on every request and response.
        /// </summary>
        private CompressionTypes m_eCompressionType = CompressionTypes.GZip;

        #region Constructor
        public CompressionClientSink(SinkCreationData data) 
        {
            // Ratio is static on SharedCompression, so every client and server sink in the process
            // shares it, and the last sink constructed with a compressionratio entry sets the
            // value.
            foreach (SinkProviderData child in data.ConfigurationData.Children)
            {
                if (child.Name == "compressiontype")
                {
                    // The integer is cast without a range check, so an undefined value is not
                    // rejected here; it reaches the default branches, which throw.
                    m_eCompressionType = (CompressionTypes) Convert.ToInt32(child.Properties["value"]);
                }
                else if (child.Name == "compressionratio")
                    SharedCompression.Ratio = Convert.ToInt32(child.Properties["value"]);
            }
        }
        #endregion

        protected override void ProcessRequest(ref IMessage message, ITransportHeaders headers, ref Stream stream, ref object state)
        {
            switch (m_eCompressionType)
            {
                case CompressionTypes.None:
                    // Header values are a CompressionStatus converted to an int and then to a
                    // string; this value tells the server the body is plain.
                    headers["Z"] = Convert.ToInt32(CompressionStatus.CompressionEnabledButNotUsed).ToString();
                    break;
                case CompressionTypes.GZip:
                    // Client requests pass Guid.Empty, so their learned per-method decisions live
                    // in the shared no-user dictionary.
                    SharedCompression.CompressStream(message, ref stream, headers, Guid.Empty);
                    break;
                case CompressionTypes.Zip:
                    SharedCompression.ZipStream(message, ref stream, headers, Guid.Empty);
                    break;
                default:
                    throw new Exception("ERROR - unknown compression type has been specified");
            }

        }

        protected override void ProcessResponse(IMessage message, ITransportHeaders headers, ref Stream stream, object state)
        {
            // Only a response the server marked as compressed is decoded; a missing header or any
            // other status leaves the stream untouched.
            if (headers["Z"] != null && Convert.ToInt32((string) headers["Z"]) == (int) CompressionStatus.CompressionUsed)
            {
                switch (m_eCompressionType)
                {
                    case CompressionTypes.None:
                        break;
                    case CompressionTypes.GZip:
                        stream = Zip.DeCompressStream(stream, true, true);
                        // Rewinds so the next sink reads the decompressed data from the start.
                        stream.Position = 0;
                        break;
                    case CompressionTypes.Zip:
                        // The Zip path buffers the whole body, unzips it in memory, closes the
                        // original stream and replaces it with a new MemoryStream rewound to 0.
                        var unzippedData = Zip.UnZipDataByte(CommonFunctions.ReadFully(stream));
                        stream.Close();
                        stream = new MemoryStream();
                        stream.Write(unzippedData, 0, unzippedData.Length);
                        stream.Position = 0;
                        break;
                    default:
                        throw new Exception("ERROR - unknown compression type has been specified");
                }
            }

        }

    }

    public class CompressionServerSink : BaseCustomSink
    {
        private CompressionTypes m_eCompressionType = CompressionTypes.GZip;
        /// <summary>
        /// Read only to resolve the caller's user ID, which selects the per-user compression
        /// dictionary for replies.
        /// </summary>
        private string m_sSqlConnectionString;

        #region Constructor
        public CompressionServerSink(SinkCreationData data)
        {
            foreach (SinkProviderData child in data.ConfigurationData.Children)
            {
                if (child.Name == "compressiontype") 
                {
                    m_eCompressionType = (CompressionTypes)Convert.ToInt32(child.Properties["value"]);
                }
                else if (child.Name == "compressionratio")
                    SharedCompression.Ratio = Convert.ToInt32(child.Properties["value"]);
                else if (child.Name == "sqlconnection")
                    m_sSqlConnectionString = (string)child.Properties["value"];
            }
        }
        #endregion

        protected override void ProcessRequest(ref IMessage message, ITransportHeaders headers, ref Stream stream, ref object state)
        {
            // Mirrors the client: a request is decoded only when its header says it was
            // compressed.
            if (headers["Z"] != null && Convert.ToInt32((string) headers["Z"]) == (int) CompressionStatus.CompressionUsed)
            {
                switch (m_eCompressionType)
                {
                    case CompressionTypes.None:
                        // With type None the body is left as received and the reply will not be
                        // compressed.
                        state = Convert.ToInt32(CompressionStatus.CompressionEnabledButNotUsed);
                        break;
                    case CompressionTypes.GZip:
                        stream = Zip.DeCompressStream(stream, true, true);
                        stream.Position = 0;
                        // The state value is handed to ProcessResponse for the same call, so a
                        // reply is compressed only when its request was.
                        state = Convert.ToInt32(CompressionStatus.CompressionUsed);
                        break;
                    case CompressionTypes.Zip:
                        var unzippedData = Zip.UnZipDataByte(CommonFunctions.ReadFully(stream));
                        stream.Close();
                        stream = new MemoryStream();
                        stream.Write(unzippedData, 0, unzippedData.Length);
                        stream.Position = 0;
                        state = Convert.ToInt32(CompressionStatus.CompressionUsed);
                        break;
                    default:
                        throw new Exception("ERROR - unknown compression type has been specified");
                }
            }
            else
                state = Convert.ToInt32(CompressionStatus.CompressionEnabledButNotUsed);
        }


        protected override void ProcessResponse(IMessage message, ITransportHeaders headers, ref Stream stream, object state)
        {
            // The state holds the int set in ProcessRequest; when it is null or EnabledButNotUsed,
            // no Z header is written, and the client then treats the reply as uncompressed.
            if (state != null && ((int) state) == (int) CompressionStatus.CompressionUsed)
            {
                switch (m_eCompressionType)
                {
                    case CompressionTypes.None:
                        headers["Z"] = Convert.ToInt32(CompressionStatus.CompressionEnabledButNotUsed).ToString();
                        break;
                    case CompressionTypes.GZip:
                        // The user ID selects a per-user dictionary, so each user's calls learn
                        // their own compress-or-skip decision per method.
                        SharedCompression.CompressStream(message, ref stream, headers, SharedCompression.GetUserID(m_sSqlConnectionString));
                        break;
                    case CompressionTypes.Zip:
                        SharedCompression.ZipStream(message, ref stream, headers, SharedCompression.GetUserID(m_sSqlConnectionString));
                        break;
                }
            }
        }
    }

    static class SharedCompression
    {
        #region Private Fields
        private static ObjectCache _cache = MemoryCache.Default;
        private static UserAndMachineCache _userCache = new UserAndMachineCache();
        private static  ConcurrentDictionary<string, bool> _noUserCache = new ConcurrentDictionary<string, bool>();
        #endregion

        #region Public
        /// <summary>
        /// Threshold in percent of the original size: a first call whose compressed output is at
        /// most this share of the input marks its method for compression.
        /// </summary>
        public static int Ratio { get; set; } = 80;

        public static void CompressStream(IMessage message, ref Stream stream, ITransportHeaders headers, Guid userID)
        {
            //Build a key  Method+Signature
            //Dictionary
            //If method has passed previously use compressed
            //Else if method has never been pass through, pass through and see what compression can do and flag it

            var key = BuildKey(message);
            if (string.IsNullOrEmpty(key)) //Not a call we want to deal with
            {
                headers["Z"] = Convert.ToInt32(CompressionStatus.CompressionEnabledButNotUsed).ToString();
                return;
            }

            // Guid.Empty maps to the shared no-user dictionary; any other ID maps to a cached
            // per-user dictionary.
            var currentDictionary = GetCurrentDictonary(userID);

            if (currentDictionary != null && currentDictionary.ContainsKey(key))
            {
                // A stored true compresses every later call with this key; a stored false sends it
                // plain, with no re-measurement until the dictionary is dropped.
                if (currentDictionary[key])
                {
                    //The method has passed this test already, continue to use compression
                    stream = Zip.CompressStream(stream, true, true);
                    stream.Position = 0;
                    headers["Z"] = Convert.ToInt32(CompressionStatus.CompressionUsed).ToString();
                }
                else
                {
                    //The key failed on passthrough earlier, no further checks needed
                    headers["Z"] = Convert.ToInt32(CompressionStatus.CompressionEnabledButNotUsed).ToString();
                }

                return;
            }
            // The first call for a key is always sent compressed, and its sizes only decide later
            // calls. Example: 1000 bytes shrinking to 600 gives ratio 60, which is at most 80, so
            // true is stored; 1000 to 850 gives 85, so false is stored.
            var beginning = stream.Length;
            stream = Zip.CompressStream(stream, true, true);
            stream.Position = 0;
            var end = stream.Length;
            var ratio = (int)Math.Round(((100 * end) / (double)beginning));

            // TryAdd keeps whichever result arrives first when concurrent first calls race on the
            // same key.
            currentDictionary.TryAdd(key, ratio <= Ratio);
            headers["Z"] = Convert.ToInt32(CompressionStatus.CompressionUsed).ToString();
        }

        public static void ZipStream(IMessage message, ref Stream stream, ITransportHeaders headers, Guid userID)
        {
            var key = BuildKey(message);
            if (string.IsNullOrEmpty(key)) //Not a call we want to deal with
            {
                headers["Z"] = Convert.ToInt32(CompressionStatus.CompressionEnabledButNotUsed).ToString();
                return;
            }

            var currentDictionary = GetCurrentDictonary(userID);

            if (currentDictionary.ContainsKey(key))
            {
                if (currentDictionary[key])
                {
                    var zippedData = Zip.ZipData(CommonFunctions.ReadFully(stream));
                    stream.Close();
                    stream = new MemoryStream();
                    stream.Write(zippedData, 0, zippedData.Length);
                    stream.Position = 0;
                    headers["Z"] = Convert.ToInt32(CompressionStatus.CompressionUsed).ToString();
                }
                else
                    headers["Z"] = Convert.ToInt32(CompressionStatus.CompressionEnabledButNotUsed).ToString();

                return;
            }

            // Uses the same learn-on-first-call scheme as CompressStream, but compresses through a
            // buffered byte array instead of a stream.
            var beginning = stream.Length;
            var zipped = Zip.ZipData(CommonFunctions.ReadFully(stream));
            var afterZip = zipped.Length;
            stream.Close();
            stream = new MemoryStream();
            stream.Write(zipped, 0, zipped.Length);
            stream.Position = 0;

            headers["Z"] = Convert.ToInt32(CompressionStatus.CompressionUsed).ToString();
            var ratio = (int)Math.Round(((100 * afterZip) / (double)beginning));
            // This threshold is a fixed 80 with a strict test rather than Ratio: 800 bytes zipped
            // to 640 gives 80 and stores false.
            currentDictionary.TryAdd(key, ratio < 80);
        }

        public static Guid GetUserID(string connectionString)
        {
            // The token is a long placed in the logical call context; without it, or without a
            // matching database row, the caller falls back to the no-user dictionary.
            if (CallContext.GetData("Token") != null)
            {
                var rc = GetUserAndMachine((long)CallContext.GetData("Token"), connectionString);
                if (rc != null)
                    return rc.UserID;
            }
            return Guid.Empty;
        }
        #endregion

        #region Private
        private static string BuildKey(IMessage message) 
        {
            // __MethodName and __MethodSignature are standard remoting method-message properties.
            // Example key: GetData-System.Int32-System.String. When the signature is not a Type
            // array, overloads share a key made of the name only; messages without a method name
            // get null and are never compressed.
            if (message.Properties["__MethodName"] != null)
            {
                var signatureData = message.Properties["__MethodSignature"];

                if (signatureData is Type[])
                {
                    Type[] signatureType = (Type[])signatureData;
                    return message.Properties["__MethodName"].ToString() + "-" + String.Join<Type>("-", signatureType);
                }

                return message.Properties["__MethodName"].ToString();
            }

            return null;
        }

        private static UserAndMachineWithEncKey GetUserAndMachine(long TokenID, string connectionString)
        {
            UserAndMachineWithEncKey rc = null;

            // A cache hit returns without touching the database.
            rc = _userCache.GetEntry(TokenID);

            if (rc == null)
            {
                var sqlserverRetry  = new SqlServerRetry(connectionString, null);
                
                // The retry wrapper can run this delegate more than once; rc is captured from the
                // enclosing method and returned after the wrapper finishes.
                sqlserverRetry.ExecuteWithRetry(conn =>
                {
                    SqlCommand cmd = new SqlCommand("GetUserAndMachineFromRemoteSQLAccessTokenWithEncKey", conn);
                    cmd.CommandType = CommandType.StoredProcedure;
                    cmd.Parameters.AddWithValue("@ID", TokenID);

                    using (var dataReader = cmd.ExecuteReader())
                    {
                        if (dataReader.Read())
                        {
                            Byte[] key = null;
                            // Column 2 is nullable and becomes the key argument; columns 0 and 1
                            // are read as GUIDs.
                            if (!dataReader.IsDBNull(2))
                            {
                                key = (Byte[])dataReader[2];
                            }
                            rc = new UserAndMachineWithEncKey(dataReader.GetGuid(0), dataReader.GetGuid(1), key);
                        }

                    }
                    // Only rows with an encryption key are cached, so a token whose row has none
                    // queries the database on every call.
                    if (rc?.EncryptionKey != null)
                    {
                        _userCache.AddEntry(rc, TokenID);

                    }
                });
                return rc;
            }
            return rc;
        }

        private static ConcurrentDictionary<string, bool> GetCurrentDictonary(Guid userID)
        {
            if (userID == Guid.Empty)
                return _noUserCache;

            // Contains and the indexer are separate calls, so the entry can expire in between; the
            // null check then falls through to create a new dictionary.
            if (_cache.Contains(userID.ToString()))
            {
                var cachedObj = _cache[userID.ToString()];
                if (cachedObj != null)
                {
                    return (ConcurrentDictionary<string, bool>)cachedObj;
                }
            }

            ConcurrentDictionary<string, bool> userDictionary = new ConcurrentDictionary<string, bool>();
            CacheItemPolicy policy = new CacheItemPolicy();
            // Five-minute sliding expiry: a user idle that long loses the learned decisions, and
            // the next call per method is measured again.
            policy.SlidingExpiration = TimeSpan.FromMinutes(5);
            _cache.Set(new CacheItem(userID.ToString(), userDictionary), policy);
            return userDictionary;
        }
        #endregion
    }
}
