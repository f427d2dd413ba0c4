/*
 * Stores a map from Guid to a map of Guid to Guid in a binary stream and reads it back. The layout
 * is a version, then an outer count or -1 for null, then for each outer key the key, its inner
 * count and its Guid pairs. LoadSerialization walks the same layout.
 */
using System;
using System.Collections.Generic;
using WeltaRia.WebCommon;

namespace WeltaRia.BusinessLogic.SavedState
{
    internal static class GuidGuidGuidMappingSerializer
    {
        private const Int16 _binarySerializeVersion = 1;

        public static void WriteSerialization(Dictionary<Guid, Dictionary<Guid, Guid>> input, SerializationWriter writer) {
            Int16 versionCopy = _binarySerializeVersion;

            writer.WriteOptimized(versionCopy);
            // A -1 with nothing after it marks null, which LoadSerialization turns back into null
            // rather than an empty dictionary.
            if (input == null) {
                writer.WriteOptimized(-1);
                return;
            }
            writer.WriteOptimized(input.Count);

            foreach (KeyValuePair<Guid, Dictionary<Guid,Guid>> itemGroup in input) {
                writer.Write(itemGroup.Key);
                writer.WriteOptimized(itemGroup.Value.Count);

                foreach (KeyValuePair<Guid, Guid> item in itemGroup.Value) {
                    writer.Write(item.Key);
                    writer.Write(item.Value);
                }
            }
        }

        public static Dictionary<Guid, Dictionary<Guid, Guid>> LoadSerialization(SerializationReader reader) {
            // Only newer streams are rejected; version 1 or lower is read with this layout.
            if (reader.ReadOptimizedInt16() > _binarySerializeVersion) {
                throw new System.ApplicationException(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());
            }

            Int32 mainCount = reader.ReadOptimizedInt32();

            if (mainCount > -1) {
                Dictionary<Guid, Dictionary<Guid, Guid>> retList = new Dictionary<Guid, Dictionary<Guid, Guid>>(mainCount);
                if (mainCount > 0) {
                    for (int i = 0; i < mainCount; i++) {
                        Guid mainKey = reader.ReadGuid();
                        Int32 subCount = reader.ReadOptimizedInt32();
                        Dictionary<Guid, Guid> subRetList = new Dictionary<Guid, Guid>(subCount);
                        // For example, {A: {B: C}} is written as 1, 1, A, 1, B, C, so each inner
                        // map is added under its key before its pairs are read. A repeated key
                        // makes Add throw.
                        retList.Add(mainKey, subRetList);

                        if (subCount > 0) {
                            for (int j = 0; j < subCount; j++) {
                                subRetList.Add(reader.ReadGuid(), reader.ReadGuid());
                            }
                        }
                    }
                }
                return retList;
            }
            return null;
        }
    }
}
