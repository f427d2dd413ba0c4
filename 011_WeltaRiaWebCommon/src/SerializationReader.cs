// The binary reader that matches SerializationWriter (missing from the first commit; written from its callers).
using System;
using System.Collections.Specialized;
using System.IO;

namespace WeltaRia.WebCommon
{
    public class SerializationReader : BinaryReader
    {
        /// <summary>Reads the body whose length the first 4 bytes give.</summary>
        public SerializationReader(byte[] data) : base(new MemoryStream(data, 4, BitConverter.ToInt32(data, 0))) { }

        public short ReadOptimizedInt16() { return (short)Read7BitEncodedInt(); }

        public int ReadOptimizedInt32() { return Read7BitEncodedInt(); }

        public decimal ReadOptimizedDecimal()
        {
            return new decimal(new[] { Read7BitEncodedInt(), Read7BitEncodedInt(), Read7BitEncodedInt(), Read7BitEncodedInt() });
        }

        public string ReadOptimizedString() { return ReadString(); }

        public override string ReadString() { return ReadBoolean() ? base.ReadString() : null; }

        public byte[] ReadByteArray() { return ReadBoolean() ? ReadBytes(Read7BitEncodedInt()) : null; }

        public Guid ReadGuid() { return new Guid(ReadBytes(16)); }

        public BitVector32 ReadBitVector32() { return new BitVector32(ReadInt32()); }

        public BitVector32 ReadOptimizedBitVector32() { return new BitVector32(Read7BitEncodedInt()); }

        public static string GetVersionMismatchMessage()
        {
            return "The data was written in another format version and can't be read.";
        }
    }
}
