// The binary serialization the drawing primes, layers and containers rest on (missing from the first commit):
// a BinaryWriter/BinaryReader pair with compact integers, and the base classes that hand a shared writer down.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;

namespace DorroTo.RenderControl
{
	public class SerializationWriter : BinaryWriter
	{
		public SerializationWriter() : base(new MemoryStream()) { }

		public SerializationWriter(Stream stream) : base(stream) { }

		public void WriteOptimized(short value) { Write7BitEncodedInt((ushort)value); }

		public void WriteOptimized(int value) { Write7BitEncodedInt(value); }

		public void Write(Guid value) { Write(value.ToByteArray()); }

		/// <summary>Strings may be null: a flag comes first.</summary>
		public override void Write(string value)
		{
			base.Write(value != null);
			if (value != null)
				base.Write(value);
		}

		/// <summary>A byte array with its length first (-1 for null).</summary>
		public override void Write(byte[] buffer)
		{
			WriteOptimized(buffer == null ? -1 : buffer.Length);
			if (buffer != null)
				base.Write(buffer);
		}

		public void Write<TKey, TValue>(Dictionary<TKey, TValue> value)
		{
			WriteOptimized(value.Count);
			foreach (KeyValuePair<TKey, TValue> pair in value)
			{
				Write(Convert.ToString(pair.Key, CultureInfo.InvariantCulture));
				Write(Convert.ToString(pair.Value, CultureInfo.InvariantCulture));
			}
		}

		/// <summary>
		/// A writer handed down by a parent keeps collecting (null is returned); otherwise the bytes written are returned.
		/// </summary>
		public static byte[] ReturnData(SerializationWriter writer, bool CalledFromParent)
		{
			if (CalledFromParent)
				return null;
			writer.Flush();
			return ((MemoryStream)writer.BaseStream).ToArray();
		}
	}

	public class SerializationReader : BinaryReader
	{
		public SerializationReader(byte[] data) : base(new MemoryStream(data)) { }

		public SerializationReader(Stream stream) : base(stream) { }

		public short ReadOptimizedInt16() { return (short)(ushort)Read7BitEncodedInt(); }

		public int ReadOptimizedInt32() { return Read7BitEncodedInt(); }

		public Guid ReadGuid() { return new Guid(ReadByteArray()); }

		public override string ReadString() { return ReadBoolean() ? base.ReadString() : null; }

		public byte[] ReadByteArray()
		{
			int length = ReadOptimizedInt32();
			return length < 0 ? null : ReadBytes(length);
		}

		public Dictionary<TKey, TValue> ReadDictionary<TKey, TValue>()
		{
			int count = ReadOptimizedInt32();
			Dictionary<TKey, TValue> result = new Dictionary<TKey, TValue>(count);
			for (int i = 0; i < count; i++)
			{
				TKey key = (TKey)Convert.ChangeType(ReadString(), typeof(TKey), CultureInfo.InvariantCulture);
				result[key] = (TValue)Convert.ChangeType(ReadString(), typeof(TValue), CultureInfo.InvariantCulture);
			}
			return result;
		}

		public static string GetVersionMismatchMessage()
		{
			return "The binary serialization was written by a version this program does not read.";
		}
	}

	/// <summary>
	/// Base of every class that saves itself in binary: the public methods make or take the stream, the derived
	/// class writes and reads its fields.
	/// </summary>
	public abstract class WELLERIARenderControlBinarySerialization : IWTSRenderControlBinarySerialization
	{
		public virtual byte[] GetBinarySerialization()
		{
			return GetBinarySerialization(new SerializationWriter(), false);
		}

		public virtual byte[] GetBinarySerialization(SerializationWriter writer)
		{
			return GetBinarySerialization(writer, true);
		}

		public virtual void LoadBinarySerialization(byte[] data)
		{
			LoadBinarySerialization(new SerializationReader(data), false);
		}

		public virtual void LoadBinarySerialization(SerializationReader reader)
		{
			LoadBinarySerialization(reader, true);
		}

		protected abstract byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent);

		protected abstract void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent);
	}

	/// <summary>
	/// A list that saves itself in binary: its version, the count, then each child (of ChildObjectType) in order.
	/// </summary>
	public abstract class WELLERIARenderControlBinarySerializationArrayList : ArrayList, IWTSRenderControlBinarySerialization
	{
		protected abstract Type ChildObjectType { get; }
		protected abstract short BinarySerializeVersion { get; }

		public WELLERIARenderControlBinarySerializationArrayList() : base() { }

		public WELLERIARenderControlBinarySerializationArrayList(int capacity) : base(capacity) { }

		public WELLERIARenderControlBinarySerializationArrayList(ICollection collection) : base(collection) { }

		public virtual byte[] GetBinarySerialization()
		{
			return GetBinarySerialization(new SerializationWriter(), false);
		}

		public virtual byte[] GetBinarySerialization(SerializationWriter writer)
		{
			return GetBinarySerialization(writer, true);
		}

		public virtual void LoadBinarySerialization(byte[] data)
		{
			LoadBinarySerialization(new SerializationReader(data), false);
		}

		public virtual void LoadBinarySerialization(SerializationReader reader)
		{
			LoadBinarySerialization(reader, true);
		}

		protected virtual byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent)
		{
			writer.WriteOptimized(BinarySerializeVersion);
			writer.WriteOptimized(Count);
			foreach (IWTSRenderControlBinarySerialization item in this)
				item.GetBinarySerialization(writer);
			return SerializationWriter.ReturnData(writer, CalledFromParent);
		}

		protected virtual void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent)
		{
			if (reader.ReadOptimizedInt16() != BinarySerializeVersion)
				throw new Exception(SerializationReader.GetVersionMismatchMessage());
			int count = reader.ReadOptimizedInt32();
			for (int i = 0; i < count; i++)
			{
				IWTSRenderControlBinarySerialization item = (IWTSRenderControlBinarySerialization)Activator.CreateInstance(ChildObjectType, true);
				item.LoadBinarySerialization(reader);
				Add(item);
			}
			if (!CalledFromParent) reader.Close();
		}
	}
}
