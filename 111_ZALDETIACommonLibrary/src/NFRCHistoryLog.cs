/*
 * Collects diagnostic history for an NFRC lookup and writes it out as CSV. Rule firings are
 * appended through AddRuleHistoryEntry, and the lookup's input fields are assigned to
 * LookupParameters. Each returned performance row is appended through AddLookupKeysHistoryEntry
 * and later given its extra input columns by SetRelatedLookupData, which filters against
 * LookupParameters and so needs those to be set first. PrintHistoryLogCSV then writes a rules
 * section and, when parameters exist, a parameters section followed by a table of returned rows;
 * ClearHistory empties all three collections for reuse.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Globalization;

namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Performance ratings and CPD identification for one returned row; the CPD parts are kept as
    /// separate integers alongside the CPD string.
    /// </summary>
    public struct NFRCAnswerValues
    {
        public float UFactor;
        public float CR;
        public float SHGC;
        public float VT;
        public string extraFields;
        public string CPD;
        public int GRPID;
        private int m_cpdManufacturerID;
        public int CPDManufacturerID
        {
            get { return m_cpdManufacturerID;}
            set { m_cpdManufacturerID = value; }
        }
        private int m_cpdIACodeID;
        public int CPDIACodeID
        {
            get { return m_cpdIACodeID; }
            set { m_cpdIACodeID = value; }
        }
        private int m_cpdProductNumber;
        public int CPDProductNumber
        {
            get { return m_cpdProductNumber; }
            set { m_cpdProductNumber = value; }
        }
        private int m_cpdProductLineNumber;
        public int CPDProductLineNumber
        {
            get { return m_cpdProductLineNumber; }
            set { m_cpdProductLineNumber = value; }
        }
        private int m_cpdProductIndex;
        public int CPDProductIndex
        {
            get { return m_cpdProductIndex; }
            set { m_cpdProductIndex = value; }
        }


        /// <summary>
        /// True only when all four ratings are zero and both strings are null or empty; GRPID and
        /// the CPD integer parts are not checked, so a row with only those set still counts as
        /// empty.
        /// </summary>
        public bool IsEmpty()
        {
            return (UFactor == 0 &&
                CR == 0 &&
                SHGC == 0 &&
                VT == 0 &&
                String.IsNullOrEmpty(extraFields) &&
                String.IsNullOrEmpty(CPD));
        }

    }

    public class NFRCHistoryLog
    {

        /// <summary>
        /// The setter keeps the caller's dictionary itself, so the caller's later changes and
        /// ClearHistory both act on that same instance.
        /// </summary>
        public Dictionary<NFRCFields, NFRCFieldInfo> LookupParameters
        {
            get { return m_lookupParameters; }
            set { m_lookupParameters = value; }
        }
        /// <summary>
        /// Exposes the stored entries themselves, which is how SetRelatedLookupData can reach
        /// entries created by AddLookupKeysHistoryEntry, since that method does not return them.
        /// </summary>
        public IEnumerable<NFRCLookupHistoryEntry> LookupHistory
        {
            get { return m_lookupReturns; }
        }

        private List<ZALDETIA.CommonLibrary.NFRCRuleHistoryEntry> m_rules;
        private Dictionary<NFRCFields, NFRCFieldInfo> m_lookupParameters;
        private List<NFRCLookupHistoryEntry> m_lookupReturns;

        #region === Construction ===
        public NFRCHistoryLog()
        {
            m_rules = new List<NFRCRuleHistoryEntry>();
            m_lookupParameters = new Dictionary<NFRCFields, NFRCFieldInfo>();
            m_lookupReturns = new List<NFRCLookupHistoryEntry>();
        }
        #endregion === Construction ===

        #region === Public Methods ===
        /// <summary>
        /// Turns the backend sentinels in actionValue and resultValue into the words NULL or
        /// Unanswered before storing; both arguments must be non-null because Equals is called on
        /// them.
        /// </summary>
        public void AddRuleHistoryEntry(int ruleId, string attributeName, string actionText, string actionValue, string resultValue)
        {
            string actionValueText = string.Empty;
            if (actionValue.Equals(NFRCFieldInfo.NullBackendValue))
            {
                actionValueText = "NULL";
            }
            else if (actionValue.Equals(NFRCFieldInfo.UnansweredBackendValue))
            {
                actionValueText = "Unanswered";
            }
            else
            {
                actionValueText = actionValue;
            }

            string resultValueText = string.Empty;
            if (resultValue.Equals(NFRCFieldInfo.NullBackendValue))
            {
                resultValueText = "NULL";
            }
            else if (resultValue.Equals(NFRCFieldInfo.UnansweredBackendValue))
            {
                resultValueText = "Unanswered";
            }
            else
            {
                resultValueText = resultValue;
            }
            // Index is the zero-based position at insertion: with two rules already logged, the
            // new entry gets 2.
            NFRCRuleHistoryEntry entry = new NFRCRuleHistoryEntry()
            {
                RuleID = ruleId,
                AttributeName = attributeName,
                ActionText = actionText,
                ActionValue = actionValueText,
                ResultValue = resultValueText,
                Source = "Rule",
                Index = m_rules.Count
            };
            m_rules.Add(entry);
        }
        /// <summary>
        /// The new entry's RelatedInputFields stays null until SetRelatedLookupData is called on
        /// it, and printing the row table needs it set on every entry.
        /// </summary>
        public void AddLookupKeysHistoryEntry(NFRCAnswerValues perfData)
        {
            NFRCLookupHistoryEntry lookupReturn = new NFRCLookupHistoryEntry()
            {
                PerformanceValues = perfData,
            };
            m_lookupReturns.Add(lookupReturn);
        }

        /// <summary>
        /// Lookup parameters are not counted, so a log holding only parameters reports no data.
        /// </summary>
        public Boolean HasHistoryData()
        {
            return (m_rules.Count > 0 || m_lookupReturns.Count > 0);
        }
        public void PrintHistoryLogCSV(StreamWriter csvFileSteam)
        {
            // Cells are separated by the current culture's list separator, for example a comma
            // under en-US and a semicolon under de-DE.
            string delimiter = System.Globalization.CultureInfo.CurrentCulture.TextInfo.ListSeparator;

            if (m_rules.Count > 0)
            {
                csvFileSteam.WriteLine("Rules");
                // Placeholder 0 is the delimiter, so the five row values start at index 1.
                string rowFormat = "{1}{0}{2}{0}{3}{0}{4}{0}{5}";
                csvFileSteam.WriteLine(
                    string.Format("RuleID{0}Attribute{0}Action{0}Value{0}Result", delimiter));

                foreach (NFRCRuleHistoryEntry rule in m_rules)
                {
                    csvFileSteam.WriteLine(
                        string.Format(rowFormat, delimiter, rule.RuleID, rule.AttributeName, rule.ActionText, rule.ActionValue, rule.ResultValue));
                }
            }
            else
            {
                csvFileSteam.WriteLine(@"No rule history collected.");
            }
            csvFileSteam.WriteLine();


            // The returned-row table is written only inside this branch, so returns logged without
            // any lookup parameters never reach the file.
            if (m_lookupParameters.Count > 0)
            {
                csvFileSteam.WriteLine("NFRC Row Lookup Values");
                // Keys and values are filled at the same index i so the name row and the value row
                // line up column for column.
                string[] valuesKeys = new string[m_lookupParameters.Count];
                string[] valuesValues = new string[m_lookupParameters.Count];
                int i = 0;
                bool containsUnanswered = false;
                foreach (KeyValuePair<NFRCFields, NFRCFieldInfo> kvp in m_lookupParameters)
                {
                    valuesKeys[i] = kvp.Key.ToString();
                    // A missing info object or value prints as an empty cell, unlike the NULL
                    // sentinel, which prints as the word NULL.
                    if (kvp.Value == null || kvp.Value.Value == null)
                    {
                        valuesValues[i] = string.Empty;
                    }
                    else
                        if (kvp.Value.Value.Equals(NFRCFieldInfo.NullBackendValue))
                        {
                            valuesValues[i] = "NULL";
                        }
                        else
                            if (kvp.Value.Value.Equals(NFRCFieldInfo.UnansweredBackendValue))
                            {
                                valuesValues[i] = "Unanswered";
                                containsUnanswered = true;
                            }
                            else
                            {
                                valuesValues[i] = kvp.Value.Value;
                            }
                    i++;
                }
                csvFileSteam.WriteLine(string.Join(delimiter, valuesKeys));
                csvFileSteam.WriteLine(string.Join(delimiter, valuesValues));
                csvFileSteam.WriteLine();
                // If any parameter was unanswered, the match count is replaced by the word
                // Unanswered.
                csvFileSteam.WriteLine(string.Format("NFRC Row Matches{0}{1}", delimiter, containsUnanswered ? "Unanswered" : m_lookupReturns.Count.ToString()));

                if (m_lookupReturns.Count > 0)
                {
                    // Besides returning the extra column list, this writes NULL into every entry
                    // that lacks one of those columns, which the indexer in the row loop relies
                    // on.
                    List<NFRCFields> returnData = SetupReturnRowPrintData();
                    csvFileSteam.Write(
                            string.Format("CPD Number{0}UFactor{0}SHGC{0}VT{0}CR{0}Extra Field", delimiter));

                    if (returnData.Count > 0)
                    {
                        foreach (NFRCFields Infield in returnData)
                        {
                            csvFileSteam.Write(
                                string.Format("{0}{1}", delimiter, Infield));
                        }
                        csvFileSteam.WriteLine();
                    }

                    foreach (NFRCLookupHistoryEntry result in m_lookupReturns)
                    {
                        NFRCAnswerValues res = result.PerformanceValues;
                        // The ratings are formatted in the current culture, so their decimal
                        // separator follows the same local settings as the delimiter.
                        string ufactor = res.UFactor.ToString();
                        string shgc = res.SHGC.ToString();
                        string vt = res.VT.ToString();
                        string cr = res.CR.ToString();
                        csvFileSteam.Write(
                            string.Format("{1}{0}{2}{0}{3}{0}{4}{0}{5}{0}{6}", delimiter, res.CPD, ufactor, shgc, vt, cr, res.extraFields));
                        Dictionary<NFRCFields, string> relatedInputs = result.RelatedInputFields;
                        foreach (NFRCFields resField in returnData)
                        {
                            // Every key in returnData is present in each entry after
                            // SetupReturnRowPrintData, so the indexer finds a value for every
                            // column.
                            csvFileSteam.Write(delimiter + relatedInputs[resField]);
                        }

                        csvFileSteam.WriteLine();
                    }
                }

            }
        }
        public void ClearHistory()
        {
            m_rules.Clear();
            m_lookupParameters.Clear();
            m_lookupReturns.Clear();
        }
        /// <summary>
        /// Builds a new dictionary from relatedFields, leaving out fields already in
        /// LookupParameters because those appear in the parameters row, and replaces the entry's
        /// RelatedInputFields with it.
        /// </summary>
        public void SetRelatedLookupData(NFRCLookupHistoryEntry history, Dictionary<NFRCFields, string> relatedFields)
        {
            Dictionary<NFRCFields, string> relatedLookupFields = new Dictionary<NFRCFields, string>();
            foreach (NFRCFields field in relatedFields.Keys)
            {
                if (!m_lookupParameters.ContainsKey(field) && !relatedLookupFields.ContainsKey(field))
                {
                    relatedLookupFields.Add(field, relatedFields[field]);
                }
            }
            history.RelatedInputFields = relatedLookupFields;
        }
        #endregion === Public Methods ===

        #region === Helper Methods ===
        /// <summary>
        /// Gathers the related-input keys of all entries in first-seen order and fills the gaps:
        /// entries A with {X} and B with {Y} give columns [X, Y], A gains Y = NULL and B gains X =
        /// NULL. It changes the stored dictionaries and throws if any entry's RelatedInputFields is
        /// null.
        /// </summary>
        private List<NFRCFields> SetupReturnRowPrintData()
        {
            List<NFRCFields> lst = new List<NFRCFields>();
            foreach (NFRCLookupHistoryEntry lookup in m_lookupReturns)
            {
                foreach (NFRCFields field in lookup.RelatedInputFields.Keys)
                {
                    if (!lst.Contains(field))
                    {
                        lst.Add(field);
                    }
                }
            }
            foreach (NFRCFields field in lst)
            {
                foreach (NFRCLookupHistoryEntry lookup in m_lookupReturns)
                {
                    if (!lookup.RelatedInputFields.ContainsKey(field))
                    {
                        lookup.RelatedInputFields.Add(field, "NULL");
                    }
                }
            }

            return lst;
        }

        #endregion === Helper Methods ===
    }

    public class NFRCLookupHistoryEntry
    {
        public NFRCAnswerValues PerformanceValues { get;  set; }
        public Dictionary<NFRCFields, string> RelatedInputFields { get; set; }
    }

}
