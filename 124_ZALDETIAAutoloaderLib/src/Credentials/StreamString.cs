/*
 * Frames a string as a two-byte big-endian byte count followed by that many UTF-16 little-endian
 * bytes. ReadString and WriteString are the two ends of this format.
 */
using System;
using System.IO;
using System.Text;

namespace ZALDETIA.AutoloaderLib.Credentials
{
    // Defines the data protocol for reading and writing strings on our stream
    public class StreamString
    {
        private Stream ioStream;
        private UnicodeEncoding streamEncoding;

        public StreamString(Stream ioStream)
        {
            this.ioStream = ioStream;
            streamEncoding = new UnicodeEncoding();
        }

        public string ReadString()
        {
            int len = 0;

            // The high byte comes first. A prefix of 1, 44 gives 1*256+44 = 300 bytes, which is
            // 150 UTF-16 characters.
            len = this.ioStream.ReadByte() * 256;
            len += this.ioStream.ReadByte();
            byte[] inBuffer = new byte[len];
            int read = 0, n;
            // Read can return fewer bytes than asked, so this loops until len bytes arrive. If the
            // stream ends early, the rest of the buffer stays zero.
            while (read < len && (n = this.ioStream.Read(inBuffer, read, len - read)) > 0)
                read += n;

            return this.streamEncoding.GetString(inBuffer);
        }

        public int WriteString(string outString)
        {
            byte[] outBuffer = this.streamEncoding.GetBytes(outString);
            int len = outBuffer.Length;
            // The two-byte prefix holds at most 65535, so longer output is cut to that many bytes.
            if (len > UInt16.MaxValue)
            {
                len = (int)UInt16.MaxValue;
            }
            this.ioStream.WriteByte((byte)(len / 256));
            this.ioStream.WriteByte((byte)(len & 255));
            this.ioStream.Write(outBuffer, 0, len);
            this.ioStream.Flush();

            return outBuffer.Length + 2;
        }
    }
}
