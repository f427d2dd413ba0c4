/*
 * Stores a list of GUIDs as a version short, a count and the GUIDs in list order, and reads them
 * back into a list with the same order. A null list is stored as count -1 and comes back as null,
 * and an empty list comes back empty.
 */
using System;
using System.Collections.Generic;

using WeltaRia.WebCommon;

namespace WeltaRia.BusinessLogic.SavedState
{
	internal static class GuidListSerializer
	{
		private const short _binarySerializeVersion = 1;

		// IMPORTANT: Be careful with types saved here, once it hits production we can never change it again!
		public static void WriteSerialization(List<Guid> input, SerializationWriter writer)
		{
			short version = _binarySerializeVersion;
			writer.WriteOptimized(version);

			if (input == null)
			{
				writer.WriteOptimized(-1);
				return;
			}

			writer.WriteOptimized(input.Count);

			foreach (Guid guid in input)
			{
				writer.Write(guid);
			}
		}

		public static List<Guid> LoadSerialization(SerializationReader reader)
		{
			short version = reader.ReadOptimizedInt16();
			//version checking
			if (version > _binarySerializeVersion)
			{
				// Streams of any version up to 1 are accepted, and a newer version is rejected
				// here.
				throw new ApplicationException(SerializationReader.GetVersionMismatchMessage());
			}

			Int32 count = reader.ReadOptimizedInt32();
			if (count > -1)
			{
				List<Guid> output = new List<Guid>(count);
				if (count > 0)
				{
					for (int i = 0; i < count; i++)
					{
						output.Add(reader.ReadGuid());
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
