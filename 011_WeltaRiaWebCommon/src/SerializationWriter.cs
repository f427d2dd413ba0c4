// The binary writer that the data classes share (missing from the first commit; written from its callers).
// Layout of a top-level stream: a 4-byte body length, then the body; nested objects write into their parent's body.
using System;
using System.Collections.Specialized;
using System.IO;

namespace WeltaRia.WebCommon
{
    public class SerializationWriter : BinaryWriter
    {
        public SerializationWriter() : base(new MemoryStream()) { }

        public void WriteOptimized(short value) { Write7BitEncodedInt(value); }

        public void WriteOptimized(int value) { Write7BitEncodedInt(value); }

        public void WriteOptimized(decimal value)
        {
            foreach (int part in decimal.GetBits(value))
                Write7BitEncodedInt(part);
        }

        /// <summary>Same layout as Write(string), so either reader method reads it.</summary>
        public void WriteOptimized(string value) { Write(value); }

        public void WriteOptimized(BitVector32 value) { Write7BitEncodedInt(value.Data); }

        public void Write(BitVector32 value) { Write(value.Data); }

        public void Write(Guid value) { base.Write(value.ToByteArray()); }

        /// <summary>A presence flag, then the length-prefixed text; null writes only the flag.</summary>
        public override void Write(string value)
        {
            Write(value != null);
            if (value != null)
                base.Write(value);
        }

        /// <summary>A presence flag, then the length and the bytes.</summary>
        public override void Write(byte[] buffer)
        {
            Write(buffer != null);
            if (buffer == null)
                return;
            Write7BitEncodedInt(buffer.Length);
            base.Write(buffer);
        }

        /// <summary>The body length, then the body.</summary>
        public byte[] ToArray()
        {
            Flush();
            byte[] body = ((MemoryStream)BaseStream).ToArray();
            byte[] data = new byte[body.Length + 4];
            BitConverter.GetBytes(body.Length).CopyTo(data, 0);
            body.CopyTo(data, 4);
            return data;
        }

        /// <summary>
        /// A top-level write hands back the bytes and closes the writer; a nested one returns null and leaves
        /// the parent's writer open.
        /// </summary>
        public static byte[] ReturnData(SerializationWriter writer, bool CalledFromParent)
        {
            if (CalledFromParent)
                return null;
            byte[] data = writer.ToArray();
            writer.Close();
            return data;
        }
    }
}
