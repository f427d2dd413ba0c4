// The binary serialization the drawing primes, layers and containers rest on:
// the base classes that hand a shared writer down. The writer and reader are WebCommon's (011), which the part's
// files reach under their short names by the aliases below.
global using SerializationWriter = global::WeltaRia.WebCommon.SerializationWriter;
global using SerializationReader = global::WeltaRia.WebCommon.SerializationReader;
using System;
using System.Collections;

namespace DorroTo.RenderControl
{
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
