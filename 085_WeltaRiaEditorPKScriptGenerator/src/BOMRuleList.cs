/*
 * Loads the BOM rules of one rule type from BOM_Rules joined with SimpleRules and folds And and Or
 * rows into the rule that follows them. It can then cut the loaded list into runs that share a
 * target. LoadFromDB builds a type-specific query ordered by target and rule order. It reads each
 * row into a BOMRule resolved against a BOMSupportRecords set and attaches the pending And and Or
 * rules to the next other-action rule. SplitByTrueTarget depends on that target ordering to form
 * one group per target.
 */
using System;
using System.Collections.Generic;

namespace WeltaRiaEditor.PKScriptGenerator
{
    public class BOMRuleList : List<BOMRule>
    {
        public BOMRuleList()
            : base()
        {
        }

        public BOMRuleList(int capacity)
            : base(capacity)
        {
        }

        public BOMRuleList(IEnumerable<BOMRule> collection)
            : base(collection)
        {
        }

        /// <summary>
        /// Loads all rules of Type, with lookup errors reported and the plain query.
        /// </summary>
        public void LoadFromDB(String sPPlusConnection, SimpleRuleTypes Type, BOMSupportRecords SupportRecs)
        {
            LoadFromDB(sPPlusConnection, Type, SupportRecs, null, false);
        }

        /// <summary>
        /// When IDs is not null, only the listed IDs are kept among the non-And/Or rules; Silent
        /// suppresses missing-record messages in BOMRule.
        /// </summary>
        public void LoadFromDB(String sPPlusConnection, SimpleRuleTypes Type, BOMSupportRecords SupportRecs, List<int> IDs, Boolean Silent)
        {
            LoadFromDB(sPPlusConnection, Type, SupportRecs, IDs, Silent, false);
        }

        public void LoadFromDB(String sPPlusConnection, SimpleRuleTypes Type, BOMSupportRecords SupportRecs,
                                List<int> IDs, Boolean Silent, Boolean ForRuleDisplay)
        {
            // Source questions for the type are loaded on their own first, before the list is
            // cleared or the connection opened.
            SimpleRuleQuestionList SourceQuestions = new SimpleRuleQuestionList();
            SourceQuestions.LoadFromDB(sPPlusConnection, Type, false);

            // The list is emptied, so an earlier load is replaced rather than extended.
            this.Clear();
            System.Data.SqlClient.SqlConnection conn = new System.Data.SqlClient.SqlConnection(sPPlusConnection);
            conn.Open();
            System.Data.SqlClient.SqlDataReader r = null;
            String q = "";
            try
            {
                // The display query also joins the target's own table, so rules sort by target
                // name first, then target ID, then rule order. The plain query sorts by target ID
                // and rule order only. Both keep one target's rows together in RuleOrder, which
                // the grouping loop and SplitByTrueTarget need.
                if (ForRuleDisplay)
                {
                    // Each fragment ends with a space so that Q1 to Q4 join into one valid
                    // statement.
                    String Q1 = "SELECT br_SimpleRuleID as SimpleRuleID, BOM_Rules.*, SimpleRules.* ";
                    String Q2 = "FROM BOM_Rules INNER JOIN SimpleRules ON br_SimpleRuleID = SimpleRules.ID ";
                    String Q3 = "WHERE SimpleRules.Type = " + ((int)Type).ToString() + " ";
                    String Q4;
                    switch (Type)
                    {
                        case SimpleRuleTypes.WindowAssemblyExclusion:
                        case SimpleRuleTypes.WrappingAssemblyExclusion:
                            Q2 += "LEFT OUTER JOIN BOM_Assemblies ON BOM_Assemblies.asm_ID = BOM_Rules.br_TargetAssemblyID ";
                            Q4 = "ORDER BY BOM_Assemblies.asm_Name, br_TargetAssemblyID, SimpleRules.RuleOrder ";
                            break;
                        case SimpleRuleTypes.WindowAssmInstrExclusion:
                        case SimpleRuleTypes.WrappingAssmInstrExclusion:
                        case SimpleRuleTypes.WindowAssmInstrValue:
                        case SimpleRuleTypes.WrappingAssmInstrValue:
                            Q2 += "LEFT OUTER JOIN BOM_Instructions ON BOM_Instructions.inst_ID = BOM_Rules.br_TargetAssmInstrID ";
                            Q4 = "ORDER BY BOM_Instructions.inst_Name, br_TargetAssmInstrID, SimpleRules.RuleOrder ";
                            break;
                        case SimpleRuleTypes.WindowPartExclusion:
                        case SimpleRuleTypes.WrappingPartExclusion:
                        case SimpleRuleTypes.WindowPartValue:
                        case SimpleRuleTypes.WrappingPartValue:
                        case SimpleRuleTypes.WindowPartCode:
                        case SimpleRuleTypes.WrappingPartCode:
                            Q2 += "LEFT OUTER JOIN BOM_Parts ON BOM_Parts.prt_ID = BOM_Rules.br_TargetPartID ";
                            Q4 = "ORDER BY BOM_Parts.prt_Name, br_TargetPartID, SimpleRules.RuleOrder ";
                            break;
                        case SimpleRuleTypes.WindowPartInstrExclusion:
                        case SimpleRuleTypes.WrappingPartInstrExclusion:
                        case SimpleRuleTypes.WindowPartInstrValue:
                        case SimpleRuleTypes.WrappingPartInstrValue:
                            Q2 += "LEFT OUTER JOIN BOM_Instructions ON BOM_Instructions.inst_ID = BOM_Rules.br_TargetPartInstrID ";
                            Q4 = "ORDER BY BOM_Instructions.inst_Name, br_TargetPartInstrID, SimpleRules.RuleOrder ";
                            break;
                        case SimpleRuleTypes.WindowRoutingCodeExclusion:
                        case SimpleRuleTypes.WrappingRoutingCodeExclusion:
                            Q2 += "LEFT OUTER JOIN BOM_RoutingCodes ON BOM_RoutingCodes.rc_ID = BOM_Rules.br_TargetRoutingCodeID ";
                            Q4 = "ORDER BY BOM_RoutingCodes.rc_Code, br_TargetRoutingCodeID, SimpleRules.RuleOrder ";
                            break;
                        default:
                            // Unsupported types throw before any command runs; the finally block
                            // still closes the connection.
                            throw new NotImplementedException("Unrecognized BOM rule type " + Type.ToString());
                    }
                    q = Q1 + Q2 + Q3 + Q4;
                }
                else
                {
                    q = "SELECT br_SimpleRuleID as SimpleRuleID, * FROM "
                            + "BOM_Rules INNER JOIN SimpleRules ON br_SimpleRuleID = SimpleRules.ID "
                            + "WHERE SimpleRules.Type = " + ((int)Type).ToString();
                    switch (Type)
                    {
                        case  SimpleRuleTypes.WindowAssemblyExclusion:
                        case SimpleRuleTypes.WrappingAssemblyExclusion:
                            q += " ORDER BY br_TargetAssemblyID, SimpleRules.RuleOrder";
                            break;
                        case SimpleRuleTypes.WindowAssmInstrExclusion:
                        case SimpleRuleTypes.WrappingAssmInstrExclusion:
                        case SimpleRuleTypes.WindowAssmInstrValue:
                        case SimpleRuleTypes.WrappingAssmInstrValue:
                            q += " ORDER BY br_TargetAssmInstrID, SimpleRules.RuleOrder";
                            break;
                        case SimpleRuleTypes.WindowPartExclusion:
                        case SimpleRuleTypes.WrappingPartExclusion:
                        case SimpleRuleTypes.WindowPartValue:
                        case SimpleRuleTypes.WrappingPartValue:
                        case SimpleRuleTypes.WindowPartCode:
                        case SimpleRuleTypes.WrappingPartCode:
                            q += " ORDER BY br_TargetPartID, SimpleRules.RuleOrder";
                            break;
                        case SimpleRuleTypes.WindowPartInstrExclusion:
                        case SimpleRuleTypes.WrappingPartInstrExclusion:
                        case SimpleRuleTypes.WindowPartInstrValue:
                        case SimpleRuleTypes.WrappingPartInstrValue:
                            q += " ORDER BY br_TargetPartInstrID, SimpleRules.RuleOrder";
                            break;
                        case SimpleRuleTypes.WindowRoutingCodeExclusion:
                        case SimpleRuleTypes.WrappingRoutingCodeExclusion:
                            q += " ORDER BY br_TargetRoutingCodeID, RuleOrder";
                            break;
                        default:
                            throw new NotImplementedException("Unrecognized BOM rule type " + Type.ToString());
                    }
                }

                System.Data.SqlClient.SqlCommand cmd = new System.Data.SqlClient.SqlCommand(q, conn);
                r = cmd.ExecuteReader();

                // andedRules starts as null and is replaced by an empty list after each Or or
                // other-action row. A rule with no And rows before it can therefore receive either
                // null or an empty list.
                SimpleRuleList andedRules = null;
                SimpleRuleList orRules = new SimpleRuleList();
                // Rows are grouped in reading order. And rows collect in andedRules. An Or row
                // takes the collected And rows and joins orRules. Any other row closes the group
                // with both lists. For rows A(And), B(Or), C(And), D(other), B gets AndedRules [A]
                // and D gets AndedRules [C] and OrRules [B]; only D goes into this list.
                while (r.Read())
                {
                    BOMRule mr = new BOMRule(sPPlusConnection, r, Type, SourceQuestions, SupportRecs, Silent);
                    if (mr.Action == SRActions.And)
                    {
                        if (andedRules == null)
                            andedRules = new SimpleRuleList();
                        andedRules.Add(mr);
                    }
                    else if (mr.Action == SRActions.Or)
                    {
                        mr.AndedRules = andedRules;
                        andedRules = new SimpleRuleList();

                        orRules.Add(mr);
                    }
                    else
                    {
                        mr.AndedRules = andedRules;
                        mr.OrRules = orRules;

                        andedRules = new SimpleRuleList();
                        orRules = new SimpleRuleList();

                        // The ID filter applies after grouping, so And and Or rows are consumed
                        // even when their closing rule is left out. And or Or rows after the last
                        // other-action row are attached to no rule.
                        if (IDs == null || IDs.Contains(mr.ID))
                            this.Add(mr);
                    }
                }
            }
            finally
            {
                // The reader is closed before the connection; r is still null if building the
                // query threw.
                if (r != null)
                    r.Close();
                conn.Close();
            }
        }

        /// <summary>
        /// Cuts the list into consecutive runs of equal TrueTargetID, keeping their order. It does
        /// not sort, so each target's rules must already sit together, as LoadFromDB's ordering
        /// provides. TrueTargetIDs [5,5,7,5] give [5,5], [7], [5], and an empty list gives no
        /// groups.
        /// </summary>
        public List<BOMRuleList> SplitByTrueTarget()
        {
            if (this.Count == 0)
                return new List<BOMRuleList>(0);
            List<BOMRuleList> Rules = new List<BOMRuleList>();
            int count;
            BOMRuleList group;
            int CurrentTarget = this[0].TrueTargetID;
            int Position = 0;
            for (int i = 0; i < this.Count; i++)
            {
                // A change of target closes the run from Position to i-1; in [5,5,7] the change at
                // i=2 gives count 2.
                if (CurrentTarget != this[i].TrueTargetID)
                {
                    count = i - Position;
                    group = new BOMRuleList(count);
                    group.AddRange(this.GetRange(Position, count));
                    Rules.Add(group);
                    CurrentTarget = this[i].TrueTargetID;
                    Position = i;
                }
            }
            // The last run is not closed inside the loop, so it is added here; a list with a
            // single target yields one group holding every rule.
            count = this.Count - Position;
            group = new BOMRuleList(count);
            group.AddRange(this.GetRange(Position, count));
            Rules.Add(group);
            return Rules;
        }
    }
}
