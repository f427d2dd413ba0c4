using System;
using System.Diagnostics.CodeAnalysis;
using System.Runtime.CompilerServices;

namespace DorroTo.RenderControl
{
	/// <summary>
	/// Derived classes can be used to customize serialization/deserialization behaviors
	/// </summary>
	public interface IFastSerializationTypeSurrogate
	{
		/// <summary>
		/// Gets if the surrogate supports serialization of the give type, including derived types.
		/// </summary>
		bool SupportsType(Type type);

		/// <summary>
		/// Serializes value to the given writer.
		/// </summary>
		void Serialize(SerializationWriter writer, object value);

		/// <summary>
		/// Deserializes to the image from the given reader.
		/// </summary>
		/// <param name="reader"></param>
		/// <param name="type"></param>
		/// <returns></returns>
		object Deserialize(SerializationReader reader, Type type);
	}

	/// <summary>
	/// Derived classes can provide custom serialization routines
	/// </summary>
	public interface IOwnedDataSerializable
	{
		/// <summary>
		/// Serialize state to the given serializer
		/// </summary>
		/// <param name="writer">The serializer state</param>
		/// <param name="context">An user provided context, e.g. a serialized reference resolver</param>
		/// <remarks>
		/// The context parameter can be anything the caller of serialization is interested in.
		/// 
		/// The implementation should serialize all the state declared in this class, excluding
		/// the inherited types. 
		/// </remarks>
		void SerializeOwnedData(SerializationWriter writer, object context);

		/// <summary>
		/// Deserialize state from the given deserializer
		/// </summary>
		/// <param name="reader">The data deserializer</param>
		/// <param name="context">An user provided context, e.g. a deserialized reference resolver</param>       
		/// <remarks>
		/// Implementation of this method should reconstruct the state of the object.
		/// The state should be equivalent as the result of SerializeOwnedData.
		/// </remarks>
		void DeserializeOwnedData(SerializationReader reader, object context);
	}
}
