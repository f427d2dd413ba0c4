/*
 * Carries a Translator and a queue of translation tables through nested binary serialization.
 * PopStart lends the front table as a TranslationLocation, and disposing that location puts the
 * table back at the front. Wrapping each pop in a using block therefore gives every nested object
 * the next table and restores the queue afterwards. PKDrivenTranslations keeps values per name and
 * culture LCID, writes and reads them in one fixed layout, and resolves them to the current
 * culture on lookup.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using WeltaRia.WebCommon;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using CustomExtensions;

namespace WeltaRia.Data
{
    public class PKDataSerializationTag : IWTSBinarySerializationTag
    {
        /// <summary>
        /// With this constructor the queue starts empty, so every PopStart call throws.
        /// </summary>
        public PKDataSerializationTag(Translator translator)
        {
            Translator = translator;
            m_TranslationLocations = new LinkedList<TranslationTables>();
        }

        /// <summary>
        /// Tables are queued in enumeration order, so the first one enumerated is the first one
        /// PopStart returns.
        /// </summary>
        public PKDataSerializationTag(Translator translator, IEnumerable<TranslationTables> tables)
        {
            Translator = translator;
            m_TranslationLocations = new LinkedList<TranslationTables>();
            foreach (var table in tables)
                m_TranslationLocations.AddLast(table);
        }

        private LinkedList<TranslationTables> m_TranslationLocations;
        public Translator Translator { get; private set; }

        /// <summary>
        /// Example: with a queue [A, B], PopStart returns A and leaves [B], and a nested pop then
        /// gets B. Disposing the inner location and then the outer one rebuilds [A, B].
        /// </summary>
        internal TranslationLocation PopStart()
        {
            if (m_TranslationLocations.Count == 0)
            {
                throw new Exception("Error - translation table location is empty");
            }
            else
            {
                var result = m_TranslationLocations.First;
                m_TranslationLocations.RemoveFirst();
                // The location keeps a reference to this same list rather than a copy, so its
                // Dispose changes this tag's queue.
                return new TranslationLocation(result.Value, m_TranslationLocations);
            }
        }
    }

    internal class TranslationLocation : IDisposable
    {
        public TranslationLocation(TranslationTables table, LinkedList<TranslationTables> tables)
        {
            m_TranslationLocations = tables;
            Translation = table;
        }
        private LinkedList<TranslationTables> m_TranslationLocations;
        public TranslationTables Translation { get; private set; }

        public void Dispose()
        {
            // Putting the table back at the front means pops and disposes must nest in last-in,
            // first-out order to keep the original sequence.
            m_TranslationLocations.AddFirst(this.Translation);
            m_TranslationLocations = null;
        }
    }

    internal class PKDrivenTranslations : WELLERIABinarySerializationWithTag
    {
        private const short m_iBinarySerializeVersion = 1;
        /// <summary>
        /// The outer key is a value name, the inner key is a culture LCID, and -1 holds the
        /// fallback value.
        /// </summary>
        private Dictionary<string, Dictionary<int, string>> m_Translations;
        public PKDrivenTranslations()
        {
            m_Translations = new Dictionary<string, Dictionary<int, string>>();
        }

        public void Add(string name, Dictionary<int, string> translations)
        {
            m_Translations.Add(name, translations);
        }

        /// <summary>
        /// Example: under en-US (LCID 1033) the lookup tries 1033, then the parent culture en (9),
        /// then -1. If the name is missing or none of these entries exists, the indexer throws
        /// KeyNotFoundException.
        /// </summary>
        public string GetValue(string name)
        {
            Dictionary<int, string> column = m_Translations[name];
            if (column.ContainsKey(System.Globalization.CultureInfo.CurrentCulture.LCID))
                return column[System.Globalization.CultureInfo.CurrentCulture.LCID];
            else if (column.ContainsKey(System.Globalization.CultureInfo.CurrentCulture.Parent.LCID))
                return column[System.Globalization.CultureInfo.CurrentCulture.Parent.LCID];
            else
                return column[-1];
        }

        protected override void GetBinarySerialization(SerializationWriter writer, bool CalledFromParent, IWTSBinarySerializationTag tag)
        {
            // Layout: version, name count, then for each name its string, its entry count, and
            // pairs of LCID and value.
            writer.WriteOptimized((short)m_iBinarySerializeVersion);
            writer.WriteOptimized(m_Translations.Count);
            foreach (var item in m_Translations)
            {
                writer.Write(item.Key);
                writer.WriteOptimized(item.Value.Count);
                foreach (var value in item.Value)
                {
                    writer.WriteOptimized(value.Key);
                    writer.Write(value.Value);
                }
            }
            SerializationWriter.ReturnData(writer, CalledFromParent);
        }

        protected override void LoadBinarySerialization(SerializationReader reader, bool CalledFromParent, IWTSBinarySerializationTag tag)
        {
            // The version is read only to move past it, and its value is not checked.
            reader.ReadOptimizedInt16();
            int count = reader.ReadOptimizedInt32();
            for (int x = 0; x < count; x++)
            {
                string name = reader.ReadString();
                int translationCount = reader.ReadOptimizedInt32();

                Dictionary<int, string> translation = new Dictionary<int, string>(translationCount);
                for (int i = 0; i < translationCount; i++)
                {
                    int id = reader.ReadOptimizedInt32();
                    string value = reader.ReadString().SafeIntern();
                    translation.Add(id, value);
                }
                // Add throws on a duplicate name, so data that repeats a name fails to load.
                this.Add(name, translation);
            }

            // The reader is closed only when this is the outermost call, so a parent can keep
            // reading after this object.
            if (!CalledFromParent)
                reader.Close();
        }
    }
}
