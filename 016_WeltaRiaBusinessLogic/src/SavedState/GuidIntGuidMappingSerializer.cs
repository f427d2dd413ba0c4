/*
 * Writes a two-level map (GUID to a dictionary of integer keys to GUIDs) in a versioned binary
 * form, and reads it back in the same order. The stream holds a version short and then the outer
 * count. For each outer key it holds the key's GUID, its inner count and each inner key and GUID
 * pair. A null map is stored as count -1 and read back as null, while an empty map comes back as
 * an empty dictionary.
 */
using System;
using System.Collections.Generic;

using WeltaRia.WebCommon;

namespace WeltaRia.BusinessLogic.SavedState
{
	internal static class GuidIntGuidMappingSerializer
	{
		private const short _binarySerializeVersion = 1;

		// IMPORTANT: Be careful with types saved here, once it hits production we can never change it again!
		public static void WriteSerialization(Dictionary<Guid, Dictionary<Int32, Guid>> input, SerializationWriter writer)
		{
			short version = _binarySerializeVersion;
			writer.WriteOptimized(version);

			if (input == null)
			{
				// -1 marks a null map, and LoadSerialization turns any negative count back into
				// null.
				writer.WriteOptimized(-1);
				return;
			}

			writer.WriteOptimized(input.Count);
			foreach (var guidListMapping in input)
			{
				writer.Write(guidListMapping.Key);
				writer.WriteOptimized(guidListMapping.Value.Count);
				foreach (var listValue in guidListMapping.Value)
				{
					writer.WriteOptimized(listValue.Key);
					writer.Write(listValue.Value);
				}
			}
		}

		public static Dictionary<Guid, Dictionary<Int32, Guid>> LoadSerialization(SerializationReader reader)
		{
			short version = reader.ReadOptimizedInt16();
			//version checking
			if (version > _binarySerializeVersion)
			{
				throw new ApplicationException(SerializationReader.GetVersionMismatchMessage());
			}

			Int32 count = reader.ReadOptimizedInt32();
			if (count > -1)
			{
				Dictionary<Guid, Dictionary<Int32, Guid>> output = new Dictionary<Guid, Dictionary<Int32, Guid>>(count);
				if (count > 0)
				{
					for (int i = 0; i < count; i++)
					{
						Guid key = reader.ReadGuid();
						Int32 valueCount = reader.ReadOptimizedInt32();
						Dictionary<Int32, Guid> listValue = new Dictionary<Int32, Guid>(valueCount);
						// Add throws if the stream repeats an outer GUID, so a duplicate key fails
						// the load instead of overwriting the earlier entry.
						output.Add(key, listValue);

						if (valueCount > 0)
						{
							for (int j = 0; j < valueCount; j++)
							{
								int listValueKey = reader.ReadOptimizedInt32();
								Guid listValueValue = reader.ReadGuid();
								listValue.Add(listValueKey, listValueValue);
							}
						}
					}
				}
				return output;
			}
			else
			{
				return null;
			}
		}
	}
}
