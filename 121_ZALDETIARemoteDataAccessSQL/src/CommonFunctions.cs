/*
 * Helpers shared by the remote data access code: one reads a stream to its end into a byte array,
 * and the other two build the message, or an exception carrying it, for a rejected authentication
 * token.
 */
using System;
using System.IO;
using System.Text;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public static class CommonFunctions
    {
        /// <summary>
        /// Copies in 32 KB chunks until Read returns zero or less, so the stream's length need not
        /// be known. A 70,000-byte stream is read as 32768, 32768 and 4464 bytes, then 0, giving a
        /// 70,000-byte array. An empty stream gives an empty array.
        /// </summary>
        public static byte[] ReadFully(Stream stream)
        {
            byte[] buffer = new byte[32768];
            byte[] toRet;
            using (MemoryStream ms = new MemoryStream())
            {
                while (true)
                {
                    int read = stream.Read(buffer, 0, buffer.Length);
                    if (read <= 0)
                    {
                        toRet = ms.ToArray();
                        break;
                    }
                    ms.Write(buffer, 0, read);
                }
            }
            return toRet;
        }

        public static Exception CreateInvalidTokenMessageException()
        {
            return new Exception(GetInvalidTokenMessage());
        }

        public static string GetInvalidTokenMessage()
        {
            // AppendLine ends each line with a line break, including the last one.
            StringBuilder exceptionMessage = new StringBuilder();
            exceptionMessage.AppendLine("Your authentication token is invalid. This generally indicates that");
            exceptionMessage.AppendLine("Your login information (Username & Password) is incorrect.");
            return exceptionMessage.ToString();
        }

    }

}
