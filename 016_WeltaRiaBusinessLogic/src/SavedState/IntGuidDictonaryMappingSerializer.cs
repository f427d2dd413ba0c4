/*
 * Stores an int-to-Guid dictionary in a binary stream and reads it back: a version, then a count
 * or -1 for null, then each key, written optimized, followed by its Guid.
 */
using System;
using System.Collections.Generic;
using WeltaRia.WebCommon;

namespace WeltaRia.BusinessLogic.SavedState
{
    internal static class IntGuidDictonaryMappingSerializer
    {
        private const Int16 _binarySerializeVersion = 1;
        public static void WriteSerialization(Dictionary<int, Guid> input, SerializationWriter writer) {
            Int16 versionCopy = _binarySerializeVersion;

            writer.WriteOptimized(versionCopy);
            // Null becomes -1 and loads back as null, not as an empty dictionary.
            if (input == null) {
                writer.WriteOptimized(-1);
                return;
            }
            writer.WriteOptimized(input.Count);

            foreach (KeyValuePair<int, Guid> item in input) {
                writer.WriteOptimized(item.Key);
                writer.Write(item.Value);
            }
        }

        public static Dictionary<int, Guid> LoadSerialization(SerializationReader reader) {
            // Rejects only versions newer than 1.
            if (reader.ReadOptimizedInt16() > _binarySerializeVersion) {
                throw new System.ApplicationException(WeltaRia.WebCommon.SerializationReader.GetVersionMismatchMessage());
            }

            Int32 count = reader.ReadOptimizedInt32();

            if (count > -1) {
                Dictionary<int, Guid> retList = new Dictionary<int, Guid>(count);
                if (count > 0) {
                    for (int i = 0; i < count; i++) {
                        int key = reader.ReadOptimizedInt32();
                        Guid val = reader.ReadGuid();
                        // Add throws on a repeated key, so a stream with duplicate keys fails to
                        // load.
                        retList.Add(key, val);
                    }
                }
                return retList;
            }
            return null;
        }
    }
}
