// The binary writer that the data classes share.
// Layout of a top-level stream: a 4-byte body length, then the body; nested objects write into their parent's body.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;

namespace WeltaRia.WebCommon
{
    public class SerializationWriter : BinaryWriter
    {
        public SerializationWriter() : base(new MemoryStream()) { }

        /// <summary>Writes the body straight into the file.</summary>
        public SerializationWriter(string fileLocation) : base(File.Create(fileLocation)) { }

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

        public void WriteOptimized(Guid value) { Write(value); }

        public void Write(DateTime value) { Write(value.ToBinary()); }

        public void WriteOptimized(DateTime value) { Write(value); }

        public void WriteOptimized(long value) { Write(value); }

        /// <summary>A null or a value, read back by the matching ReadNullable method.</summary>
        public void WriteNullable<T>(T? value) where T : struct { WriteObject(value); }

        /// <summary>The count, then each item as an object.</summary>
        public void Write<T>(List<T> values) { WriteItems(values, values == null ? 0 : values.Count); }

        public void Write(object[] values) { WriteItems(values, values == null ? 0 : values.Length); }

        public void Write(int[] values) { WriteItems(values, values == null ? 0 : values.Length); }

        public void Write<TKey, TValue>(Dictionary<TKey, TValue> values)
        {
            WriteItems(values == null ? null : values.Keys, values == null ? 0 : values.Count);
            if (values != null)
                foreach (TValue value in values.Values)
                    WriteObject(value);
        }

        private void WriteItems(IEnumerable values, int count)
        {
            Write(values == null ? -1 : count);
            if (values != null)
                foreach (object value in values)
                    WriteObject(value);
        }

        /// <summary>
        /// A type code, then the value: the simple types, enums as their number, arrays with their element type,
        /// and any other serializable object through the framework's binary formatter.
        /// </summary>
        public void WriteObject(object value)
        {
            if (value == null) { Write((byte)ObjectCode.Null); return; }
            Type type = value.GetType();
            if (type.IsEnum) { WriteObject(Convert.ChangeType(value, Enum.GetUnderlyingType(type))); return; }
            switch (Type.GetTypeCode(type))
            {
                case TypeCode.Boolean: Write((byte)ObjectCode.Boolean); Write((bool)value); return;
                case TypeCode.Byte: Write((byte)ObjectCode.Byte); Write((byte)value); return;
                case TypeCode.Int16: Write((byte)ObjectCode.Int16); Write((short)value); return;
                case TypeCode.Int32: Write((byte)ObjectCode.Int32); Write((int)value); return;
                case TypeCode.Int64: Write((byte)ObjectCode.Int64); Write((long)value); return;
                case TypeCode.Single: Write((byte)ObjectCode.Single); Write((float)value); return;
                case TypeCode.Double: Write((byte)ObjectCode.Double); Write((double)value); return;
                case TypeCode.Decimal: Write((byte)ObjectCode.Decimal); Write((decimal)value); return;
                case TypeCode.String: Write((byte)ObjectCode.String); Write((string)value); return;
                case TypeCode.DateTime: Write((byte)ObjectCode.DateTime); Write((DateTime)value); return;
            }
            if (value is Guid) { Write((byte)ObjectCode.Guid); Write((Guid)value); return; }
            if (value is byte[]) { Write((byte)ObjectCode.ByteArray); Write((byte[])value); return; }
            if (value is Array)
            {
                Write((byte)ObjectCode.Array);
                Write(type.GetElementType().AssemblyQualifiedName);
                WriteItems((Array)value, ((Array)value).Length);
                return;
            }
            Write((byte)ObjectCode.Serialized);
            new BinaryFormatter().Serialize(BaseStream, value);
        }

        internal enum ObjectCode : byte { Null, Boolean, Byte, Int16, Int32, Int64, Single, Double, Decimal, String, DateTime, Guid, ByteArray, Array, Serialized }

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
            if (!(writer.BaseStream is MemoryStream))
            {
                writer.Flush();
                return null;
            }
            byte[] data = writer.ToArray();
            writer.Close();
            return data;
        }

        /// <summary>
        /// The instance form of ReturnData(writer, CalledFromParent) that 121's remoted calls use.
        /// </summary>
        public byte[] ReturnData(bool CalledFromParent)
        {
            return ReturnData(this, CalledFromParent);
        }
    }
}
