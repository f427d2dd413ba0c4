/*
 * Turns a rule's FullDescription into its list display: Height sizes the row by line count, Values
 * splits the text into two columns after the ID and Order, and MatchesFilterString searches those
 * same four values.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using WeltaRiaEditor.PKScriptGenerator;

namespace WeltaRiaEditor.RuleBuilder.UI
{
    public class RVPKRule : ARuleNode
    {
        public override string Name { get; set; }
        public override int ID { get; set; }
        public override int Order { get; set; }
        public override int ParentGroupID { get; set; }
        public override SimpleRuleTypes RuleType { get; set; }
        public SRActions Action { get; set; }

        public List<ARuleNode> AndedRules { get; set;}
        public List<ARuleNode> OrRules { get; set; }
        public string FullDescription { get; set; }

        public RVPKRule()
            : base()
        {
            ChildRules = new ObservableCollection<ARuleNode>();
            FullDescription = "";
        }

        /// <summary>
        /// Twelve units per line split on Environment.NewLine; null or empty counts as one line, so
        /// a two-line description gives 24.
        /// </summary>
        public override int Height
        {
            get
            {
                if (FullDescription != null)
                {
                    return FullDescription.Split(new string[] { Environment.NewLine }, StringSplitOptions.None).Length*12;
                }
                return 12;
            }
        }

        public override List<string> Values
        {
            get
            {
                string firstLine = " ";
                string secondLine= " ";

                if (!string.IsNullOrEmpty(FullDescription))
                {
                    firstLine = FullDescription;

                    // Settles on the first " for " whose " units " appears before the next " for
                    // "; in "Hide A for B for 3 units" that is the second one.
                    int j = FullDescription.IndexOf(" for ");
                    while (j != -1)
                    {
                        int k = FullDescription.IndexOf(" units ", j + 3);
                        if (k == -1) break;
                        // The "units" should always follow the "for".
                        int l = FullDescription.IndexOf(" for ", j + 3);
                        if ((l == -1) || (k < l)) break;
                        j = l;
                    }
                    if (j != -1)
                    {
                        firstLine = FullDescription.Substring(0, j);
                        // j + 1 drops the leading space: "Show X for 2 units" gives "Show X" and
                        // "for 2 units".
                        secondLine = FullDescription.Substring(j + 1);
                    }
                }

                return new List<string>{ID.ToString(), Order.ToString(), firstLine, secondLine};
            }
            // Assignments are discarded; the values are always rebuilt from ID, Order and
            // FullDescription.
            set { }
        }

        public override bool MatchesFilterString(string FilterString)
        {
            foreach (string val in Values)
            {
                // Case-insensitive match on any of the four values; an empty filter matches every
                // rule.
                if (val.IndexOf(FilterString,StringComparison.OrdinalIgnoreCase) >= 0)
                {
                    return true;
                }
            }
            return false;
        }

        public override string Description
        {
            get
            {
                return FullDescription;
            }
        }
    }


}
