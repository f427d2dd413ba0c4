/*
 * Wraps a non-null DataSet for runtime serialization, storing it as one byte array produced by
 * AdoNetHelper under the key "_" and rebuilding it from that key, so GetObjectData and the
 * deserialization constructor must keep using the same key. Implicit conversions let either type
 * stand in for the other, and converting a null DataSet throws ArgumentNullException.
 */
using System;
using System.Runtime.Serialization;
using System.Data;

namespace WeltaRia.WebCommon
{
	/// <summary>
	/// Class that represents a wrapper for DataSet
	/// </summary>
	[Serializable]
	public class WrappedDataSet : ISerializable
	{
		private DataSet dataSet;

		public static implicit operator DataSet(WrappedDataSet wrappedDataSet)
		{
			return wrappedDataSet.DataSet;
		}

		public static implicit operator WrappedDataSet(DataSet dataSet)
		{
			return new WrappedDataSet(dataSet);
		}

		public WrappedDataSet(DataSet dataSet)
		{
			if (dataSet == null)
            {
				throw new ArgumentNullException("dataSet");
            }
			this.dataSet = dataSet;
		}

		public DataSet DataSet
		{ 
			get 
			{ 
				return this.dataSet; 
			} 
		}

		protected WrappedDataSet(SerializationInfo info, StreamingContext context)
		{
			this.dataSet = AdoNetHelper.DeserializeDataSet((byte[])info.GetValue("_", typeof(byte[])));
		}

		public void GetObjectData(SerializationInfo info, StreamingContext context)
		{
			info.AddValue("_", AdoNetHelper.SerializeDataSet(this.dataSet));
		}
	}
}
