// The binary reader that matches SerializationWriter.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;

namespace WeltaRia.WebCommon
{
    /// <summary>
    /// Each Read method mirrors one SerializationWriter method and must consume exactly the bytes
    /// it wrote, in order; reading with any other method shifts every later value.
    /// </summary>
    public class SerializationReader : BinaryReader
    {
        /// <summary>Reads the body whose length the first 4 bytes give.</summary>
        public SerializationReader(byte[] data) : base(new MemoryStream(data, 4, BitConverter.ToInt32(data, 0))) { }

        /// <summary>Reads a body from the stream as it stands, as a file writer wrote it.</summary>
        public SerializationReader(Stream stream) : base(stream) { }

        /// <summary>
        /// WriteOptimized(short) sign-extends to int before 7-bit encoding, so the cast restores
        /// negatives, e.g. -2 comes back as -2.
        /// </summary>
        public short ReadOptimizedInt16() { return (short)Read7BitEncodedInt(); }

        public int ReadOptimizedInt32() { return Read7BitEncodedInt(); }

        /// <summary>
        /// Reads the four decimal.GetBits words WriteOptimized(decimal) wrote, each 7-bit encoded;
        /// e.g. 1.5m is 15, 0, 0 and a flags word holding scale 1.
        /// </summary>
        public decimal ReadOptimizedDecimal()
        {
            return new decimal(new[] { Read7BitEncodedInt(), Read7BitEncodedInt(), Read7BitEncodedInt(), Read7BitEncodedInt() });
        }

        public string ReadOptimizedString() { return ReadString(); }

        /// <summary>
        /// Every string, including ReadObject's String case, starts with the presence flag
        /// Write(string) puts first; false means null and nothing follows.
        /// </summary>
        public override string ReadString() { return ReadBoolean() ? base.ReadString() : null; }

        /// <summary>
        /// Presence flag, 7-bit length, then the bytes, as Write(byte[]) writes them.
        /// </summary>
        public byte[] ReadByteArray() { return ReadBoolean() ? ReadBytes(Read7BitEncodedInt()) : null; }

        public Guid ReadGuid() { return new Guid(ReadBytes(16)); }

        public Guid ReadOptimizedGuid() { return ReadGuid(); }

        public DateTime ReadDateTime() { return DateTime.FromBinary(ReadInt64()); }

        public DateTime ReadOptimizedDateTime() { return ReadDateTime(); }

        public long ReadOptimizedInt64() { return ReadInt64(); }

        /// <summary>
        /// WriteNullable goes through WriteObject, so null arrives as the Null code and a value as
        /// its boxed type, which the cast unboxes.
        /// </summary>
        public int? ReadNullableInt32() { return (int?)ReadObject(); }

        public double? ReadNullableDouble() { return (double?)ReadObject(); }

        public decimal? ReadNullableDecimal() { return (decimal?)ReadObject(); }

        public DateTime? ReadNullableDateTime() { return (DateTime?)ReadObject(); }

        public bool? ReadNullableBoolean() { return (bool?)ReadObject(); }

        /// <summary>
        /// WriteItems writes an Int32 count, -1 for a null list, then each item with its type code;
        /// e.g. [5, 9] is 2 followed by two Int32-coded values.
        /// </summary>
        public List<T> ReadList<T>()
        {
            int count = ReadInt32();
            if (count < 0)
                return null;
            var list = new List<T>(count);
            for (int i = 0; i < count; i++)
                list.Add((T)ReadObject());
            return list;
        }

        public string[] ReadStringArray() { List<string> list = ReadList<string>(); return list == null ? null : list.ToArray(); }

        public int[] ReadInt32Array() { List<int> list = ReadList<int>(); return list == null ? null : list.ToArray(); }

        public Guid[] ReadGuidArray() { List<Guid> list = ReadList<Guid>(); return list == null ? null : list.ToArray(); }

        /// <summary>
        /// Keys come as one list, then all values in key order, matched by position; adding every
        /// key first makes a duplicate key throw before any value is read.
        /// </summary>
        public Dictionary<TKey, TValue> ReadDictionary<TKey, TValue>()
        {
            List<TKey> keys = ReadList<TKey>();
            if (keys == null)
                return null;
            var dictionary = new Dictionary<TKey, TValue>(keys.Count);
            foreach (TKey key in keys)
                dictionary.Add(key, default(TValue));
            foreach (TKey key in keys)
                dictionary[key] = (TValue)ReadObject();
            return dictionary;
        }

        /// <summary>Reads what SerializationWriter.WriteObject wrote.</summary>
        public object ReadObject()
        {
            // The ObjectCode numbers must agree on both sides; enums were written as their
            // underlying number and come back as that number type.
            switch ((SerializationWriter.ObjectCode)ReadByte())
            {
                case SerializationWriter.ObjectCode.Null: return null;
                case SerializationWriter.ObjectCode.Boolean: return ReadBoolean();
                case SerializationWriter.ObjectCode.Byte: return ReadByte();
                case SerializationWriter.ObjectCode.Int16: return ReadInt16();
                case SerializationWriter.ObjectCode.Int32: return ReadInt32();
                case SerializationWriter.ObjectCode.Int64: return ReadInt64();
                case SerializationWriter.ObjectCode.Single: return ReadSingle();
                case SerializationWriter.ObjectCode.Double: return ReadDouble();
                case SerializationWriter.ObjectCode.Decimal: return ReadDecimal();
                case SerializationWriter.ObjectCode.String: return ReadString();
                case SerializationWriter.ObjectCode.DateTime: return ReadDateTime();
                case SerializationWriter.ObjectCode.Guid: return ReadGuid();
                case SerializationWriter.ObjectCode.ByteArray: return ReadByteArray();
                // The element type's assembly-qualified name must resolve here or Type.GetType
                // throws.
                case SerializationWriter.ObjectCode.Array:
                    Type elementType = Type.GetType(ReadString(), true);
                    int count = ReadInt32();
                    Array array = Array.CreateInstance(elementType, count);
                    for (int i = 0; i < count; i++)
                        array.SetValue(ReadObject(), i);
                    return array;
                // Serialized, and any code not listed above, goes to BinaryFormatter reading the
                // underlying stream directly.
                default: return new BinaryFormatter().Deserialize(BaseStream);
            }
        }

        public BitVector32 ReadBitVector32() { return new BitVector32(ReadInt32()); }

        /// <summary>
        /// Pairs with WriteOptimized(BitVector32); ReadBitVector32 pairs with Write(BitVector32), a
        /// plain 4-byte int.
        /// </summary>
        public BitVector32 ReadOptimizedBitVector32() { return new BitVector32(Read7BitEncodedInt()); }

        public static string GetVersionMismatchMessage()
        {
            return "The data was written in another format version and can't be read.";
        }
    }
}
