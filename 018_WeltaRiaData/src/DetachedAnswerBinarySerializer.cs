/*
 * Writes and reads a DetachedAnswer as a version number, its QuestionGroupID and QuestionID, then
 * a full Answer record on the same writer or reader.
 */
namespace WeltaRia.Data
{
    internal static class DetachedAnswerBinarySerializer
    {
        private const short m_iBinarySerializeVersion = 1;
        public static byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent, WeltaRia.DetachedAnswer input, PKDataSerializationTag pkTag )
        {
            writer.WriteOptimized( m_iBinarySerializeVersion );
            writer.Write( input.QuestionGroupID );
            writer.Write( input.QuestionID );
            // The nested call gets true because the answer is part of this record; this method's
            // own CalledFromParent is the one forwarded to ReturnData.
            AnswerBinarySerializer.GetBinarySerialization( writer, true, input.Answer, pkTag );
            return WeltaRia.WebCommon.SerializationWriter.ReturnData( writer, CalledFromParent );
        }

        public static WeltaRia.DetachedAnswer LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent, PKDataSerializationTag pkTag )
        {
            WeltaRia.DetachedAnswer serialized = new WeltaRia.DetachedAnswer(  );

			// Read version #
            reader.ReadOptimizedInt16();
            serialized.QuestionGroupID = reader.ReadGuid();
            serialized.QuestionID = reader.ReadGuid();
            // Passing true keeps the nested load from closing the reader; this method closes it
            // only when it is not itself nested.
            serialized.Answer = AnswerBinarySerializer.LoadBinarySerialization( reader, true, pkTag );
            
            if ( !CalledFromParent )
            {
                reader.Close();
            }

            return serialized;
        }
    }
}
