/*
 * Writes a Dimension into a binary record and reads it back field for field. The record starts
 * with a version number and a flag. The flag chooses either a PKDrivenTranslations block from
 * pkTag's Translator or four plain strings. Fixed scalar fields and enums stored as optimized
 * integers follow, and the dimension's answer list is embedded through AnswerListBinarySerializer
 * on the same writer or reader. The loader must read every value in the same order and with the
 * same types as the writer, or all later fields shift.
 */
using System;
using CustomExtensions;

namespace WeltaRia.Data
{
    internal static class DimensionBinarySerializer
    {
        private const short m_iBinarySerializeVersion = 1;
        /// <summary>
        /// Appends one Dimension to writer using the same pkTag flow as the answer serializer:
        /// PopStart picks the table, and a non-null Translator switches the text fields to a keyed
        /// translation block.
        /// </summary>
        public static byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent, WeltaRia.Dimension input, PKDataSerializationTag pkTag )
        {
            writer.WriteOptimized( m_iBinarySerializeVersion );

            using ( TranslationLocation tl = pkTag.PopStart() )
            {
                if ( pkTag.Translator != null )
                {
                    writer.Write( true );
                    PKDrivenTranslations pkTranslations = new PKDrivenTranslations();
                    pkTranslations.Add( "InfoLinkIconURL", pkTag.Translator.GetTranslations( "InfoLinkIconURL", input.InfoLinkIconURL, input.DimensionID.ToString(), "InfoLinkIconURL", tl.Translation ) );
                    pkTranslations.Add( "InfoLinkURL", pkTag.Translator.GetTranslations( "InfoLinkURL", input.InfoLinkURL, input.DimensionID.ToString(), "InfoLinkURL", tl.Translation ) );
                    // MarketingText is translated under the InfoLinkToolTipMessage key, and the
                    // loader assigns that key back to MarketingText, so the pairing holds on both
                    // sides.
                    pkTranslations.Add( "InfoLinkToolTipMessage", pkTag.Translator.GetTranslations( "InfoLinkToolTipMessage", input.MarketingText, input.DimensionID.ToString(), "InfoLinkToolTipMessage", tl.Translation ) );
                    pkTranslations.Add( "DisplayName", pkTag.Translator.GetTranslations( "DisplayName", input.DisplayName, input.DimensionID.ToString(), "DisplayName", tl.Translation ) );
                    pkTranslations.GetBinarySerialization( writer, pkTag );
                }
                else
                {
                    // The false flag makes the loader read four plain strings in this order:
                    // DisplayName, InfoLinkURL, InfoLinkIconURL, MarketingText.
                    writer.Write( false );
                    writer.Write( input.DisplayName );
                    writer.Write( input.InfoLinkURL );
                    writer.Write( input.InfoLinkIconURL );
                    writer.Write( input.MarketingText );
                }

                writer.Write( input.RequireAllUnitsInWindowSetSelected );
                writer.Write( input.Order );
                writer.Write( input.IncludeInAttributeDisplay );
                writer.Write( input.DimensionID );
                // Enums go through Convert.ToInt32 and WriteOptimized and are read back with
                // ReadOptimizedInt32 and a cast. The numeric values of enum members must therefore
                // stay the same between writing and reading.
                writer.WriteOptimized( Convert.ToInt32( input.CommonLogicValue ) );
                writer.Write( input.DefinesStandard );
                writer.WriteOptimized( Convert.ToInt32( input.CommonLocked ) );
                writer.Write( input.Visible );
                writer.Write( input.BackendName );
                writer.Write( input.Value );
                writer.Write( input.ConvertUOM );
                writer.WriteOptimized( Convert.ToInt32( input.QuestionType ) );
                writer.Write( input.Locked );
                writer.WriteOptimized( Convert.ToInt32( input.MeasurementKind ) );
                // The answer list is written mid-record, inside the using block and with the same
                // pkTag. Its bytes sit between MeasurementKind and UnansweredStopType, and the
                // loader reads it at the same point.
                AnswerListBinarySerializer.GetBinarySerialization( writer, true, input.Answers, pkTag );
                writer.WriteOptimized( Convert.ToInt32( input.UnansweredStopType ) );
                writer.Write( input.ShowAlternateUOM );
                writer.Write( input.CheckConsistency );
                writer.Write( input.InconsistencyCheckLocked );
            }

            return WeltaRia.WebCommon.SerializationWriter.ReturnData( writer, CalledFromParent );
        }

        /// <summary>
        /// Reads one Dimension in the writer's order. The reader is closed at the end only when
        /// CalledFromParent is false, so nested callers can keep reading.
        /// </summary>
        public static WeltaRia.Dimension LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent, PKDataSerializationTag pkTag )
        {
            WeltaRia.Dimension serialized = new WeltaRia.Dimension(  );

			// Read version #
            reader.ReadOptimizedInt16();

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

            serialized.RequireAllUnitsInWindowSetSelected = reader.ReadBoolean();
            serialized.Order = reader.ReadInt32();
            serialized.IncludeInAttributeDisplay = reader.ReadBoolean();
            serialized.DimensionID = reader.ReadGuid();
            serialized.CommonLogicValue = (WeltaRia.CommonLogicValues)reader.ReadOptimizedInt32();
            serialized.DefinesStandard = reader.ReadBoolean();
            serialized.CommonLocked = (WeltaRia.CommonLock)reader.ReadOptimizedInt32();
            serialized.Visible = reader.ReadBoolean();
            serialized.BackendName = reader.ReadString().SafeIntern();
            // Value is read back as a Single, so what the writer emits for input.Value must keep
            // matching that read.
            serialized.Value = reader.ReadSingle();
            serialized.ConvertUOM = reader.ReadBoolean();
            serialized.QuestionType = (WeltaRia.QuestionTypes)reader.ReadOptimizedInt32();
            serialized.Locked = reader.ReadBoolean();
            serialized.MeasurementKind = (WeltaRia.MeasurementTypes)reader.ReadOptimizedInt32();
            // The nested list load passes true so the reader is still open for the three trailing
            // booleans.
            serialized.Answers = AnswerListBinarySerializer.LoadBinarySerialization( reader, true, pkTag );
            serialized.UnansweredStopType = (ZALDETIA.CommonLibrary.StopTypeEnum)reader.ReadOptimizedInt32();
            serialized.ShowAlternateUOM = reader.ReadBoolean();
            serialized.CheckConsistency = reader.ReadBoolean();
            serialized.InconsistencyCheckLocked = reader.ReadBoolean();
            
            if ( !CalledFromParent )
            {
                reader.Close();
            }

            return serialized;
        }
    }
}
