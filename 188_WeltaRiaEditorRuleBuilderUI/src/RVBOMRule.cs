/*
 * Represents one rule row, filled by RVBOMRuleCollection from query rows, whose display texts come
 * from splitting FullDescription. Height grows with the description's line count, and Values
 * yields the four column texts. MatchesFilterString searches those same texts, so filtering sees
 * what the columns show. AndedRules and OrRules hold the And and Or rows that came before this
 * rule in the query.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data.SqlClient;
using System.Windows.Input;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.RuleBuilder.UI
{
    public class RVBOMRule : ARuleNode
    {
        public override int ID { get; set; }
        public override int Order { get; set; }
        public override int ParentGroupID { get; set; }
        public SRActions Action { get; set; }
        public override SimpleRuleTypes RuleType { get; set; }
        public List<ARuleNode> AndedRules { get; set; }
        public List<ARuleNode> OrRules { get; set; }
        public string FullDescription { get; set; }

        public RVBOMRule()
        {
            // ChildRules starts empty so a node used as a group can take children during grouping.
            ChildRules = new ObservableCollection<ARuleNode>();
        }

        private List<string> m_lValues;
        private string m_sName;
        public override string Name { get { return m_sName; } set { m_sName = value; } }

        public override int Height 
        { 
            get 
            {
                // Twelve per line, split only on Environment.NewLine: a three-line description
                // gives 36, and a null description counts as one line, giving 12.
                if (this.FullDescription != null)
                    return this.FullDescription.Split(new string[] { Environment.NewLine }, StringSplitOptions.None).Length * 12;

                return 12;
            } 
        }

        /// <summary>
        /// Column texts ID, Order, Target/Action and Condition. The description is split at the "
        /// for " that begins the condition: the first " for " that has no " units " after it, or
        /// whose next " units " comes before any later " for ", as the description generators put
        /// " units" after the condition's " for ".
        /// </summary>
        public override List<string> Values
        {
            get
            {
                string sTargetActionText = " ";
                string sConditionText = " ";
                if (!String.IsNullOrEmpty(this.FullDescription))
                {
                    sTargetActionText = this.FullDescription;
                    // Traced for "Set qty for A for 3 units": at the first " for " a " units "
                    // follows, but the next " for " comes sooner, so the loop moves on. At " for
                    // 3" no later " for " exists, so the split happens there.
                    int iConditionBegin = this.FullDescription.IndexOf(" for ");
                    while (iConditionBegin != -1)
                    {
                        int iConditionBeginIsActuallyAUnit = this.FullDescription.IndexOf(" units ", iConditionBegin + 3);
                        if (iConditionBeginIsActuallyAUnit == -1)
                            break; // no " units " follows, so this " for " begins the condition

                        int iPossibleConditionBegin = this.FullDescription.IndexOf(" for ", iConditionBegin + 3);
                        if ((iPossibleConditionBegin == -1) ||
                            (iConditionBeginIsActuallyAUnit < iPossibleConditionBegin))
                            break;

                        iConditionBegin = iPossibleConditionBegin;
                    }
                    if (iConditionBegin != -1)
                    {
                        // Without any " for ", the whole description stays in Target/Action and
                        // Condition stays a single space.
                        sTargetActionText = this.FullDescription.Substring(0, iConditionBegin);
                        // Skipping one character drops the leading space, so the condition text
                        // starts with "for".
                        sConditionText = this.FullDescription.Substring(iConditionBegin + 1);
                    }
                }

                return new List<string>() { ID.ToString(), Order.ToString(), sTargetActionText, sConditionText };
            }
            set { m_lValues = value; }
        }

        /// <summary>
        /// Returns an empty string instead of throwing when the key is absent.
        /// </summary>
        private static String TryLookup(int Key, Dictionary<int, String> Dict)
        {
            String s;
            if (!Dict.TryGetValue(Key, out s))
                s = "";
            return s;
        }


        public override bool MatchesFilterString(string FilterString)
        {
            // Matching is case-insensitive and by substring across ID, Order and both text
            // columns, so a filter of "12" also hits a rule whose ID or Order contains 12.
            foreach (string s in this.Values)
            {
                if (s.IndexOf(FilterString, StringComparison.OrdinalIgnoreCase) >= 0)
                    return true;
            }

            return false;
        }

        public override string Description { get { return this.FullDescription; } }
    }
}
