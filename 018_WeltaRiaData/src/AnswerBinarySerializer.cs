/*
 * Converts an Answer to and from a binary record on a shared SerializationWriter or
 * SerializationReader. GetBinarySerialization writes a version number and a flag. It then writes
 * either a translation block built from pkTag's Translator or seven plain text fields, and finally
 * the non-text fields. LoadBinarySerialization reads the same sequence back. Nothing in the stream
 * names the fields, so the two methods must add, drop or reorder fields together. Hover text is
 * looked up in a separate table picked by GetHoverTranslationTableForAnswerTable.
 */
using System;
using System.Collections.Generic;
using CustomExtensions;

namespace WeltaRia.Data
{
    internal static class AnswerBinarySerializer
    {
        /// <summary>
        /// Written at the start of every record; the loader reads it back but does not use its
        /// value.
        /// </summary>
        private const short m_iBinarySerializeVersion = 1;
        /// <summary>
        /// Appends one Answer to writer and returns whatever SerializationWriter.ReturnData gives
        /// for this writer and CalledFromParent. DetachedAnswerBinarySerializer calls it with true
        /// on its own writer, so the answer is embedded in the parent's record.
        /// </summary>
        public static byte[] GetBinarySerialization(WeltaRia.WebCommon.SerializationWriter writer, bool CalledFromParent, WeltaRia.Answer input, PKDataSerializationTag pkTag )
        {
            writer.WriteOptimized( m_iBinarySerializeVersion );

            // PopStart yields the TranslationLocation whose Translation is the table passed to
            // every lookup below; the using block keeps it until all fields, text and non-text,
            // are written.
            using ( TranslationLocation tl = pkTag.PopStart() )
            {
                if ( pkTag.Translator != null )
                {
                    writer.Write( true );
                    PKDrivenTranslations pkTranslations = new PKDrivenTranslations();
                    // Each lookup gets the property name, the current value, the answer ID as text
                    // and the table. The key given to Add is the one the loader later passes to
                    // GetValue, so keys must match on both sides.
                    pkTranslations.Add( "InfoLinkIconURL", pkTag.Translator.GetTranslations( "InfoLinkIconURL", input.InfoLinkIconURL, input.ID.ToString(), "InfoLinkIconURL", tl.Translation ) );
                    pkTranslations.Add( "InfoLinkURL", pkTag.Translator.GetTranslations( "InfoLinkURL", input.InfoLinkURL, input.ID.ToString(), "InfoLinkURL", tl.Translation ) );
                    pkTranslations.Add( "InfoLinkToolTipMessage", pkTag.Translator.GetTranslations( "InfoLinkToolTipMessage", input.InfoLinkToolTipMessage, input.ID.ToString(), "InfoLinkToolTipMessage", tl.Translation ) );
                    pkTranslations.Add( "DisplayName", pkTag.Translator.GetTranslations( "DisplayName", input.DisplayName, input.ID.ToString(), "DisplayName", tl.Translation ) );
                    pkTranslations.Add( "HelpDescription", pkTag.Translator.GetTranslations( "HelpDescription", input.HelpDescription, input.ID.ToString(), "HelpDescription", tl.Translation ) );
                    pkTranslations.Add( "StringValue", pkTag.Translator.GetTranslations( "StringValue", input.StringValue, input.ID.ToString(), "StringValue", tl.Translation ) );

                    // The two question alternative-name tables keep hover text untranslated. Any
                    // other table is mapped to its hover counterpart, and a table without one
                    // makes the mapping throw.
                    if ( tl.Translation == TranslationTables.UserQuestionAlternativeNames ||
                         tl.Translation == TranslationTables.QuestionAlternativeNames )
                    {
                        //don't try to translate a UDA/UQA, its hover text is kept as is
                        Dictionary<int, string> hover = new Dictionary<int, string>();
                        // The raw text goes in as a single entry under key -1, in the
                        // Dictionary<int, string> form that Add accepts.
                        hover.Add( -1, input.HoverText );
                        pkTranslations.Add( "HoverText", hover );
                    }
                    else
                    {
                        //convert equivalent named tables from the AnswerTable to AnswerHoverDataTable
                        //use proper naming suffix
                        pkTranslations.Add( "HoverText", pkTag.Translator.GetTranslations( "HoverText", input.HoverText, input.ID.ToString(), "HoverText",
                            GetHoverTranslationTableForAnswerTable( tl.Translation ) ) );
                    }
                    pkTranslations.GetBinarySerialization( writer, pkTag );
                }
                else
                {
                    writer.Write( false ); //load the value normally
                    // Plain order is DisplayName, InfoLinkURL, InfoLinkIconURL,
                    // InfoLinkToolTipMessage, HelpDescription, StringValue, HoverText. It differs
                    // from the Add order above, which is keyed, but the loader's seven ReadString
                    // calls must follow this list.
                    writer.Write( input.DisplayName );
                    writer.Write( input.InfoLinkURL );
                    writer.Write( input.InfoLinkIconURL );
                    writer.Write( input.InfoLinkToolTipMessage );
                    writer.Write( input.HelpDescription );
                    writer.Write( input.StringValue );
                    writer.Write( input.HoverText );
                }
                // Tail shared by both branches. Types matter as much as order, since the loader
                // reads LeadTime and Order as Int32, ID as Guid and FloatValue as Single.
                writer.Write( input.BackendName );
                writer.Write( input.Visible );
                writer.Write( input.DefaultVisible );
                writer.Write( input.LeadTime );
                writer.Write( input.Order );
                writer.Write( input.CustomReportValue );
                writer.Write( input.ID );
                writer.Write( input.FloatValue );
                writer.Write( input.HelpImage );
            }


            return WeltaRia.WebCommon.SerializationWriter.ReturnData( writer, CalledFromParent );
        }
        /// <summary>
        /// Rebuilds an Answer by reading exactly what GetBinarySerialization wrote. Callers that
        /// embed an answer pass true so the reader stays open for the fields after it; with false
        /// the reader is closed before returning.
        /// </summary>
        public static WeltaRia.Answer LoadBinarySerialization(WeltaRia.WebCommon.SerializationReader reader, bool CalledFromParent, PKDataSerializationTag pkTag )
        {
            WeltaRia.Answer serialized = new WeltaRia.Answer(  );

            // Read version #
            reader.ReadOptimizedInt16();

            if ( reader.ReadBoolean() == true )
            {
                PKDrivenTranslations pkTranslations = new PKDrivenTranslations();
                pkTranslations.LoadBinarySerialization( reader, pkTag );
                // Each value is fetched by the key the writer used with Add and passed through
                // SafeIntern.
                serialized.DisplayName = pkTranslations.GetValue( "DisplayName" ).SafeIntern();
                serialized.InfoLinkURL = pkTranslations.GetValue( "InfoLinkURL" ).SafeIntern();
                serialized.InfoLinkIconURL = pkTranslations.GetValue( "InfoLinkIconURL" ).SafeIntern();
                serialized.InfoLinkToolTipMessage = pkTranslations.GetValue( "InfoLinkToolTipMessage" ).SafeIntern();
                serialized.HelpDescription = pkTranslations.GetValue( "HelpDescription" ).SafeIntern();
                serialized.StringValue = pkTranslations.GetValue( "StringValue" ).SafeIntern();
                serialized.HoverText = pkTranslations.GetValue( "HoverText" ).SafeIntern();
            }
            else
            {
                serialized.DisplayName = reader.ReadString().SafeIntern();
                serialized.InfoLinkURL = reader.ReadString().SafeIntern(); ;
                serialized.InfoLinkIconURL = reader.ReadString().SafeIntern();
                serialized.InfoLinkToolTipMessage = reader.ReadString().SafeIntern();
                serialized.HelpDescription = reader.ReadString().SafeIntern();
                serialized.StringValue = reader.ReadString().SafeIntern();
                serialized.HoverText = reader.ReadString().SafeIntern();
            }

            serialized.BackendName = reader.ReadString().SafeIntern(); ;
            serialized.Visible = reader.ReadBoolean();
            serialized.DefaultVisible = reader.ReadBoolean();
            serialized.LeadTime = reader.ReadInt32();
            serialized.Order = reader.ReadInt32();
            serialized.CustomReportValue = reader.ReadString().SafeIntern();
            serialized.ID = reader.ReadGuid();
            serialized.FloatValue = reader.ReadSingle();
            serialized.HelpImage = reader.ReadString().SafeIntern();
            
            if ( !CalledFromParent )
            {
                reader.Close();
            }

            return serialized;
        }
        /// <summary>
        /// Maps an answer-side translation table to the table holding its hover text, for example
        /// AnswerTable to AnswerHoverDataTable. Any table not listed throws ArgumentException
        /// naming the table.
        /// </summary>
        private static TranslationTables GetHoverTranslationTableForAnswerTable(TranslationTables answerTable)
        {
            switch (answerTable)
            {
                case TranslationTables.AnswerAlternativeNames:
                    return TranslationTables.AnswerHoverDataAlternativeNames;
                case TranslationTables.AnswerTable:
                    return TranslationTables.AnswerHoverDataTable;
                case TranslationTables.DetailedModelVariantAlternativeNames:
                    return TranslationTables.DetailedModelVariantHoverDataAlternativeNames;
                case TranslationTables.DetailedModelVariantTable:
                    return TranslationTables.DetailedModelVariantHoverDataTable;
                case TranslationTables.DetailedReportAlternativeNames:
                    return TranslationTables.DetailedReportHoverDataAlternativeNames;
                case TranslationTables.DetailedReportTable:
                    return TranslationTables.DetailedReportHoverDataTable;
                case TranslationTables.QuestionAlternativeNames:
                    return TranslationTables.QuestionHoverDataAlternativeNames;
                case TranslationTables.UserAnswerAlternativeNames:
                    return TranslationTables.UserAnswerHoverDataAlternativeNames;
                default:
                    throw new ArgumentException("The answerTable provided is not a table that has an associated hover data translation table: " + answerTable.ToString());
            }
        }
    }
}
