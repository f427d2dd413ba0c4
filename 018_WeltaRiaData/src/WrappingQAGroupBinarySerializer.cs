/*
 * Writes a WrappingQAGroup in a fixed order and reads it back in the same order. The order is:
 * version, a flag, the display name, backend name, group order, group ID and state. The flag
 * records whether the display name was stored as a per-culture translation table or as a plain
 * string. While writing, the tag lends one translation table through the using block and gets it
 * back at the end.
 */
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;
using CustomExtensions;

namespace WeltaRia.Data
{
    internal static class WrappingQAGroupBinarySerializer
    {
        private const short m_iBinarySerializeVersion = 1;

        public static byte[] GetBinarySerialization(SerializationWriter writer, bool CalledFromParent, WrappingQAGroup input, PKDataSerializationTag pkTag)
        {
            writer.WriteOptimized(m_iBinarySerializeVersion);
            // The pop happens even without a Translator, so the tag must still hold a table, or
            // the write throws.
            using (TranslationLocation location = pkTag.PopStart())
            {
                if (pkTag.Translator != null)
                {
                    writer.Write(true);
                    var tableBoundPKTag = new PKDrivenTranslations();
                    tableBoundPKTag.Add(@"DisplayName",
                        pkTag.Translator.GetTranslations(@"DisplayName", input.DisplayName, input.GroupID.ToString(), @"DisplayName", location.Translation)
                        );
                    // The translated names for this group ID are written inline in place of the
                    // plain display name.
                    tableBoundPKTag.GetBinarySerialization(writer, pkTag);
                }
                else
                {
                    writer.Write(false);

                    writer.Write(input.DisplayName);
                }

                writer.Write(input.BackendName);

                writer.Write(input.GroupOrder);
                writer.Write(input.GroupID);
                writer.WriteOptimized((int)input.CurrentState);
            }

            return SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        public static WrappingQAGroup LoadBinarySerialization(SerializationReader reader, bool CalledFromParent, PKDataSerializationTag pkTag)
        {
            WrappingQAGroup wrappingQAGroup = new WrappingQAGroup();

            // The version value is read only to move past it.
            reader.ReadOptimizedInt16();

            if (reader.ReadBoolean())
            {
                var table = new PKDrivenTranslations();
                table.LoadBinarySerialization(reader, pkTag);
                // The name is resolved once, for the culture current at load time, and only that
                // one string is kept.
                wrappingQAGroup.DisplayName = table.GetValue(@"DisplayName").SafeIntern();
            }
            else
            {
                wrappingQAGroup.DisplayName = reader.ReadString().SafeIntern();
            }

            // Only these fields are restored. They must be read in exactly the order they were
            // written.
            wrappingQAGroup.BackendName = string.Intern(reader.ReadString());
            wrappingQAGroup.GroupOrder = reader.ReadInt32();
            wrappingQAGroup.GroupID = reader.ReadInt32();
            wrappingQAGroup.CurrentState = (ExpandedState)reader.ReadOptimizedInt32();

            // The reader is left open for a parent caller that keeps reading after this group.
            if (!CalledFromParent)
                reader.Close();

            return wrappingQAGroup;
        }
    }
}
