/*
 * Describes the import script built from one line: FENMEROImport holds the windowsets plus the
 * question groups taken from the line's own pairs. Each windowset carries its source ID, an
 * optional window set ID and NumberWide, its own question groups, its child units and its mulling
 * entries. Each mulling entry lists target IDs and a side.
 */
using System;
using System.Collections.Generic;
using System.Text;
using ZALDETIA.CommonLibrary;

namespace WeltaRia.BusinessLogic
{
    public class FENMEROImportWindowset
    {
        public FENMEROImportWindowset()
        {
            Units = new FENMEROImportUnits();
            QuestionGroups = new FENMEROImportQuestionGroups();
            Mulling = new List<FENMEROImportMulling>();
        }

        public string ID { get; set; }
        /// <summary>
        /// Same rule as the unit's IntegerID: the text after the first dot, so 2.5 gives 5.
        /// </summary>
        public int IntegerID
        {
            get
            {
                if (ID.IndexOf('.') > -1)
                {
                    return int.Parse(ID.Substring(ID.IndexOf('.') + 1));
                }
                return int.Parse(ID);
            }
        }

        public int? WindowSetID { get; set; }

        public int? NumberWide { get; set; }

        public FENMEROImportUnits Units { get; }

        public FENMEROImportQuestionGroups QuestionGroups { get; }

        public List<FENMEROImportMulling> Mulling { get; }

        public override string ToString()
        {
            return ID;
        }

        /// <summary>
        /// Reads WindowSetID.Value, so it throws InvalidOperationException for a windowset with no
        /// window set ID. ToLongString prints 0 for missing values instead.
        /// </summary>
        public string ShortString()
        {
            return string.Format("Id=[{0}] WindowSetID=[{1}]", ID, WindowSetID.Value);
        }

        public string ToLongString()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine(string.Format("ID=[{0}] NumberWide={1}, WSID={2}", ID, NumberWide.GetValueOrDefault(), WindowSetID.GetValueOrDefault()));
            foreach (var item in QuestionGroups)
            {
                sb.AppendLine(item.ToLongString());
            }

            foreach (var item in Units)
            {
                sb.AppendLine(item.ToLongString());
            }
            return sb.ToString();
        }
    }

    /// <summary>
    /// One mulling entry copied from an input mull location: its target IDs and its side cast to
    /// MullingSides.
    /// </summary>
    public class FENMEROImportMulling
    {
        public FENMEROImportMulling()
        {
            TargetIDs = new List<string>();
        }

        public List<string> TargetIDs { get; }
        public MullingSides TargetSide { get; set; }
    }

    public class FENMEROImport
    {
        public FENMEROImport()
        {
            Windowsets = new FENMEROImportWindowsets();
            QuestionGroups = new FENMEROImportQuestionGroups();
        }

        public FENMEROImportWindowsets Windowsets { get; }

        public FENMEROImportQuestionGroups QuestionGroups { get; }

        public string ToLongString()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine("===Start Import Script===");
            foreach (var item in Windowsets)
            {
                sb.AppendLine(item.ToLongString());
            }
            // The header for line-level groups is written only when there are such groups.
            if (QuestionGroups.Count > 0)
            {
                sb.AppendLine("Questions applied after all windowsets have been created");
                foreach (var item in QuestionGroups)
                {
                    sb.AppendLine(item.ToLongString());
                }
            }
            sb.AppendLine("===End Import Script===");
            return sb.ToString();
        }
    }

    public class FENMEROImportWindowsets : List<FENMEROImportWindowset>
    {

    }
}
