/*
 * Writes a Question into a binary record and reads it back in the same order. After a version
 * number, a flag chooses between a PKDrivenTranslations block built from pkTag's Translator and
 * four plain strings. Then come the scalar settings, enums stored as optimized integers, and the
 * question's answer list, written and read through AnswerListBinarySerializer on the same stream.
 * No field carries a tag in the stream, so a change to the write sequence needs the matching
 * change in LoadBinarySerialization.
 */
using System;
using CustomExtensions;

namespace WeltaRia.Data
{
    internal static class QuestionBinarySerializer
    {
        private const short m_iBinarySerializeVersion = 1;
        /// <summary>
        /// Appends one Question to writer and returns what ReturnData gives for this writer and
        /// CalledFromParent; pkTag's PopStart supplies the table used for every translation lookup.
        /// </summary>
        public static byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent, WeltaRia.Question input, PKDataSerializationTag pkTag )
        {
            writer.WriteOptimized( m_iBinarySerializeVersion );

            using ( TranslationLocation tl = pkTag.PopStart() )
            {
                if ( pkTag.Translator != null )
                {
                    writer.Write( true );
                    PKDrivenTranslations pkTranslations = new PKDrivenTranslations();
                    pkTranslations.Add( "InfoLinkIconURL", pkTag.Translator.GetTranslations( "InfoLinkIconURL", input.InfoLinkIconURL, input.QuestionID.ToString(), "InfoLinkIconURL", tl.Translation ) );
                    pkTranslations.Add( "InfoLinkURL", pkTag.Translator.GetTranslations( "InfoLinkURL", input.InfoLinkURL, input.QuestionID.ToString(), "InfoLinkURL", tl.Translation ) );
                    // MarketingText is sent under the InfoLinkToolTipMessage key, and the loader
                    // maps that key back to MarketingText. QuestionID as text is the third
                    // argument of every lookup.
                    pkTranslations.Add( "InfoLinkToolTipMessage", pkTag.Translator.GetTranslations( "InfoLinkToolTipMessage", input.MarketingText, input.QuestionID.ToString(), "InfoLinkToolTipMessage", tl.Translation ) );
                    pkTranslations.Add( "DisplayName", pkTag.Translator.GetTranslations( "DisplayName", input.DisplayName, input.QuestionID.ToString(), "DisplayName", tl.Translation ) );                        
                    pkTranslations.GetBinarySerialization( writer, pkTag );
                }
                else
                {
                    writer.Write( false ); //load the value normally
                    // Plain order is DisplayName, InfoLinkURL, InfoLinkIconURL, MarketingText,
                    // matched by the loader's four ReadString calls.
                    writer.Write( input.DisplayName );
                    writer.Write( input.InfoLinkURL );
                    writer.Write( input.InfoLinkIconURL );
                    writer.Write( input.MarketingText );
                }

                writer.Write( input.IncludeInAttributeDisplay );
                writer.Write( input.RequireAllUnitsInWindowSetSelected );
                writer.Write( input.PreserveOnTransform );
                // GroupID and QuestionID are read back with ReadGuid, and QuestionOrder and
                // LeadTime with ReadInt32, so their write overloads must keep producing those
                // types.
                writer.Write( input.GroupID );
                writer.Write( input.DefaultAnswer );
                writer.Write( input.QuestionOrder );
                writer.Write( input.HasHelp );
                // Each enum becomes an int through Convert.ToInt32 and is stored with
                // WriteOptimized. The loader reverses this with ReadOptimizedInt32 and a cast, so
                // enum member values must not be renumbered.
                writer.WriteOptimized( Convert.ToInt32( input.CommonLogicValue ) );
                writer.Write( input.DefinesStandard );
                writer.Write( input.BackendName );
                writer.WriteOptimized( Convert.ToInt32( input.LayoutQuestionType ) );
                writer.Write( input.QuestionID );
                writer.Write( input.LeadTime );
                writer.Write( input.Visible );
                writer.Write( input.DefaultVisible );
                // The whole answer list is embedded here with CalledFromParent true and the same
                // pkTag, between DefaultVisible and QuestionType; the loader reads it at exactly
                // this point.
                AnswerListBinarySerializer.GetBinarySerialization( writer, true, input.Answers, pkTag );
                writer.WriteOptimized( Convert.ToInt32( input.QuestionType ) );
                writer.Write( input.UOMConversion );
                writer.Write( input.CausesRedraw );
                writer.Write( input.CallQuestionChangeLogic );
                writer.Write( input.DeletesGlass );
                writer.WriteOptimized( Convert.ToInt32( input.UnansweredStopType ) );
                writer.Write( input.CheckConsistency );
                writer.Write( input.InconsistencyCheckLocked );
                // AllowDrawingPreview is the last value of the record, so anything added after it
                // must also be read after AllowDrawingPreview in the loader.
                writer.Write( input.AllowDrawingPreview );
            }
            
            return WeltaRia.WebCommon.SerializationWriter.ReturnData( writer, CalledFromParent );
        }

        /// <summary>
        /// Rebuilds a Question from the reader. It consumes the version number, the text block in
        /// whichever form the flag says, the fixed fields and the answer list.
        /// </summary>
        public static WeltaRia.Question LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent, PKDataSerializationTag pkTag )
        {
            WeltaRia.Question serialized = new WeltaRia.Question(  );

			// Read version #
            reader.ReadOptimizedInt16();

            // A true flag means the four text fields come from a keyed translation block; false
            // means four plain strings follow.
            if ( reader.ReadBoolean() == true )
            {
                PKDrivenTranslations pkTranslations = new PKDrivenTranslations();
                pkTranslations.LoadBinarySerialization( reader, pkTag );
                serialized.DisplayName = pkTranslations.GetValue( "DisplayName" ).SafeIntern();
                serialized.InfoLinkURL = pkTranslations.GetValue( "InfoLinkURL" ).SafeIntern();
                serialized.InfoLinkIconURL = pkTranslations.GetValue( "InfoLinkIconURL" ).SafeIntern();
                serialized.MarketingText = pkTranslations.GetValue( "InfoLinkToolTipMessage" ).SafeIntern();
            }
            else
            {
                serialized.DisplayName = reader.ReadString().SafeIntern();
                serialized.InfoLinkURL = reader.ReadString().SafeIntern();
                serialized.InfoLinkIconURL = reader.ReadString().SafeIntern();
                serialized.MarketingText = reader.ReadString().SafeIntern();
            }

            serialized.IncludeInAttributeDisplay = reader.ReadBoolean();
            serialized.RequireAllUnitsInWindowSetSelected = reader.ReadBoolean();
            serialized.PreserveOnTransform = reader.ReadBoolean();
            serialized.GroupID = reader.ReadGuid();
            serialized.DefaultAnswer = reader.ReadString().SafeIntern();
            serialized.QuestionOrder = reader.ReadInt32();
            serialized.HasHelp = reader.ReadBoolean();
            serialized.CommonLogicValue = (WeltaRia.CommonLogicValues)reader.ReadOptimizedInt32();
            serialized.DefinesStandard = reader.ReadBoolean();
            serialized.BackendName = reader.ReadString().SafeIntern();
            serialized.LayoutQuestionType = (WeltaRia.LayoutQuestionTypes)reader.ReadOptimizedInt32();
            serialized.QuestionID = reader.ReadGuid();
            serialized.LeadTime = reader.ReadInt32();
            serialized.Visible = reader.ReadBoolean();
            serialized.DefaultVisible = reader.ReadBoolean();
            // The nested load passes true so the reader stays open for the remaining fields of
            // this question.
            serialized.Answers = AnswerListBinarySerializer.LoadBinarySerialization( reader, true, pkTag );
            serialized.QuestionType = (WeltaRia.QuestionTypes)reader.ReadOptimizedInt32();
            serialized.UOMConversion = reader.ReadBoolean();
            serialized.CausesRedraw = reader.ReadBoolean();
            serialized.CallQuestionChangeLogic = reader.ReadBoolean();
            serialized.DeletesGlass = reader.ReadBoolean();
            serialized.UnansweredStopType = (ZALDETIA.CommonLibrary.StopTypeEnum)reader.ReadOptimizedInt32();
            serialized.CheckConsistency = reader.ReadBoolean();
            serialized.InconsistencyCheckLocked = reader.ReadBoolean();
            serialized.AllowDrawingPreview = reader.ReadBoolean();

            // A nested call, with CalledFromParent true, leaves the reader open for its caller.
            if ( !CalledFromParent )
            {
                reader.Close();
            }

            return serialized;
        }

    }
}
