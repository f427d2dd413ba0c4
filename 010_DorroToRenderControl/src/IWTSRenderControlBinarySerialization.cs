namespace DorroTo.RenderControl
{
	/// <summary>
	/// IFenmeroDataCache stores and returns this type, so cached drawing data is saved and restored
	/// through these methods.
	/// </summary>
	public interface IWTSRenderControlBinarySerialization
	{
		/// <summary>
		/// Gets the binary serialization of this object.
		/// </summary>
		/// <returns></returns>
		byte[] GetBinarySerialization();

		/// <summary>
		/// Gets the serialized data of this object using a SerializationWriter.
		/// </summary>
		/// <param name="writer"></param>
		/// <returns></returns>
		byte[] GetBinarySerialization(SerializationWriter writer);

		/// <summary>
		/// Loads this object from a binary serialization.
		/// </summary>
		/// <param name="data"></param>
		void LoadBinarySerialization(byte[] data);

		/// <summary>
		/// Loads this object from a serialization stream using a SerializationReader.
		/// </summary>
		/// <param name="reader"></param>
		void LoadBinarySerialization(SerializationReader reader);
	}
}
