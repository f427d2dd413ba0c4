/*
 * Writes a QuestionGroup and all its questions into one binary record and reads it back. After the
 * version number and a translation flag, the group's four text fields go out either as a
 * PKDrivenTranslations block or as plain strings. ID, order, backend name and expanded state
 * follow, and the question list is embedded last through QuestionListBinarySerializer on the same
 * writer or reader. The loader must consume values in this order.
 */
using System;
using CustomExtensions;

namespace WeltaRia.Data
{
    internal static class QuestionGroupBinarySerializer
    {
        private const short m_iBinarySerializeVersion = 1;
        /// <summary>
        /// Appends the group to writer and returns what ReturnData gives for this writer and
        /// CalledFromParent; the same pkTag is handed to the nested question list.
        /// </summary>
        public static byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent, WeltaRia.QuestionGroup group, PKDataSerializationTag pkTag )
        {
            writer.WriteOptimized( m_iBinarySerializeVersion );

            using ( TranslationLocation tl = pkTag.PopStart() )
            {
                if ( pkTag.Translator != null )
                {
                    writer.Write( true );
                    PKDrivenTranslations pkTranslations = new PKDrivenTranslations();
                    pkTranslations.Add( "InfoLinkIconURL", pkTag.Translator.GetTranslations( "InfoLinkIconURL", group.InfoLinkIconURL, group.ID.ToString(), "InfoLinkIconURL", tl.Translation ) );
                    pkTranslations.Add( "InfoLinkURL", pkTag.Translator.GetTranslations( "InfoLinkURL", group.InfoLinkURL, group.ID.ToString(), "InfoLinkURL", tl.Translation ) );
                    pkTranslations.Add( "InfoLinkToolTipMessage", pkTag.Translator.GetTranslations( "InfoLinkToolTipMessage", group.InfoLinkToolTipMessage, group.ID.ToString(), "InfoLinkToolTipMessage", tl.Translation ) );
                    // Name is stored under the Name key, which the loader reads with GetValue,
                    // while the lookup itself is given GroupName as its fourth argument. The
                    // loader depends only on the Add key.
                    pkTranslations.Add( "Name", pkTag.Translator.GetTranslations( "Name", group.Name, group.ID.ToString(), "GroupName", tl.Translation ) );                        
                    pkTranslations.GetBinarySerialization( writer, pkTag );
                }
                else
                {
                    writer.Write( false ); //load the value normally
                    // Plain order is Name, InfoLinkURL, InfoLinkIconURL, InfoLinkToolTipMessage,
                    // matched by the loader's four ReadString calls.
                    writer.Write( group.Name );
                    writer.Write( group.InfoLinkURL );
                    writer.Write( group.InfoLinkIconURL );
                    writer.Write( group.InfoLinkToolTipMessage );
                }

                writer.Write( group.ID );
                writer.Write( group.GroupOrder );
                writer.Write( group.BackendName );
                // CurrentState is stored as an optimized int and cast back to ExpandedState on
                // load, so its enum values must stay fixed.
                writer.WriteOptimized( Convert.ToInt32( group.CurrentState ) );
                // The question list is the final part of the record and is written inside the
                // using block, with CalledFromParent true.
                QuestionListBinarySerializer.GetBinarySerialization( writer, true, group.Questions, pkTag );
            }

            return WeltaRia.WebCommon.SerializationWriter.ReturnData( writer, CalledFromParent );
        }

        public static WeltaRia.QuestionGroup LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent, PKDataSerializationTag pkTag )
        {
            WeltaRia.QuestionGroup serialized = new WeltaRia.QuestionGroup(  );

			// Read version #
            reader.ReadOptimizedInt16();

            if ( reader.ReadBoolean() == true )
            {
                PKDrivenTranslations pkTranslations = new PKDrivenTranslations();
                pkTranslations.LoadBinarySerialization( reader, pkTag );
                // Values are fetched by the same keys the writer passed to Add, Name included.
                serialized.Name = pkTranslations.GetValue( "Name" ).SafeIntern();
                serialized.InfoLinkURL = pkTranslations.GetValue( "InfoLinkURL" ).SafeIntern();
                serialized.InfoLinkIconURL = pkTranslations.GetValue( "InfoLinkIconURL" ).SafeIntern();
                serialized.InfoLinkToolTipMessage = pkTranslations.GetValue( "InfoLinkToolTipMessage" ).SafeIntern();
            }
            else
            {
                serialized.Name = reader.ReadString().SafeIntern();
                serialized.InfoLinkURL = reader.ReadString().SafeIntern();
                serialized.InfoLinkIconURL = reader.ReadString().SafeIntern();
                serialized.InfoLinkToolTipMessage = reader.ReadString().SafeIntern();
            }

            serialized.ID = reader.ReadGuid();
            serialized.GroupOrder = reader.ReadInt32();
            serialized.BackendName = reader.ReadString().SafeIntern();
            serialized.CurrentState = (WeltaRia.ExpandedState)reader.ReadOptimizedInt32();
            // The nested load passes true to keep the reader open; this method closes it
            // afterwards only when it is itself the top-level call.
            serialized.Questions = QuestionListBinarySerializer.LoadBinarySerialization(reader, true, pkTag );

            if ( !CalledFromParent )
            {
                reader.Close();
            }

            return serialized;
        }    
    }
}
