/*
 * Loads every rule of one SimpleRuleTypes value from the SimpleRules table into this list, in the
 * query's order. It then keeps only the custom condition and action functions that some loaded
 * rule uses. Rows whose action is And or Or are not added themselves; they are gathered and
 * attached to the next rule with another action, and only that rule enters the list. Failures in
 * the question and function lookups are caught and passed to OnLookupErrorOccured, and loading
 * goes on. Failures in the main query reach the caller after the reader and connection are closed.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;

namespace WeltaRiaEditor.PKScriptGenerator
{
    public class SimpleRuleList:List<SimpleRule>
    {
        public SimpleRuleList()
            : base()
        {

        }

        public SimpleRuleList(int Capacity)
            : base(Capacity)
        {

        }

        /// <summary>
        /// Null until a LoadFromDB call finishes; then it holds, keyed by ID, only the loaded
        /// condition functions used by some rule. The actions field below follows the same rule for
        /// action functions.
        /// </summary>
        private CustomFunctionList m_lCustomConditions;
        public CustomFunctionList CustomConditions
        {
            get
            {
                return m_lCustomConditions;
            }
        }

        private CustomFunctionList m_lCustomActions;
        public CustomFunctionList CustomActions
        {
            get
            {
                return m_lCustomActions;
            }
        }

        public void LoadFromDB(string sPPlusConnection, SimpleRuleTypes Type)
        {
            SimpleRuleQuestionList SourceQuestions = new SimpleRuleQuestionList();
            SimpleRuleQuestionList TargetQuestions = new SimpleRuleQuestionList();

            //Load the questions
            try
            {
                // A failed question load is reported and the rules are still built with whatever
                // the list holds. The source and target loads differ only in the third argument.
                SourceQuestions.LoadFromDB(sPPlusConnection, Type, false);
            }
            catch (Exception e)
            {
                OnLookupErrorOccured("An error occured while looking up the source questions.\r\n" + e.Message);
            }
            try
            {
                TargetQuestions.LoadFromDB(sPPlusConnection, Type, true);
            }
            catch (Exception e)
            {
                OnLookupErrorOccured("An error occured while looking up the target questions.\r\n" + e.Message);
            }

            //Load the function options.
            CustomFunctionList CustomConditions = new CustomFunctionList();
            CustomFunctionList CustomActions = new CustomFunctionList();
            // Only these five rule types load function options. For any other type both lists stay
            // empty, so no rule can match a function and both properties end up empty.
            switch (Type)
            {
                case SimpleRuleTypes.WindowQAFilter:
                case SimpleRuleTypes.WrappingQAFilter:
                case SimpleRuleTypes.GrilleAppQAFilter:
                case SimpleRuleTypes.GrilleAppAndPatternFilter:
                case SimpleRuleTypes.Pricing:
                try
                {
                    CustomConditions.LoadFromDB(sPPlusConnection, CustomFunctionTypes.QACondition, 0);
                }
                catch (Exception e)
                {
                    OnLookupErrorOccured("An error occured while looking up this custom conditions.\r\n" + e.Message);
                }
                try
                {
                    CustomActions.LoadFromDB(sPPlusConnection, CustomFunctionTypes.QAAction, 0);
                }
                catch (Exception e)
                {
                    OnLookupErrorOccured("An error occured while looking up this custom actions.\r\n" + e.Message);
                }
                    break;
            }

            // The list is cleared only after the lookups and before the connection opens, so a
            // failure to connect leaves it empty.
            base.Clear();
            //Load the main table
            SqlConnection PPlusConnection = new SqlConnection(sPPlusConnection);
            PPlusConnection.Open();
            SqlDataReader RuleReader = null;
            try
            {
                string strType = ((int)Type).ToString();
                string sqlSelectRule = "";
                // For the two drawing types, the inner join keeps only rules that have a
                // DrawingRules row and returns a rule once per such row. Results are ordered by
                // TargetParametric before RuleOrder.
                if (Type == SimpleRuleTypes.SetDrawingParameterValue || Type == SimpleRuleTypes.SwitchDrawingParametric)
                { 
                    sqlSelectRule = "SELECT SR.ID as SimpleRuleID, SR.* " +
                     "FROM SimpleRules SR WITH (NOLOCK)  " +
                     "INNER JOIN DrawingRules DR WITH (NOLOCK) ON DR.SimpleRuleID = SR.ID  " +
                     "WHERE SR.Type = " + strType + " ORDER BY DR.TargetParametric, SR.RuleOrder";
                }
                else
                {
                    sqlSelectRule = "SELECT ID as SimpleRuleID, * FROM SimpleRules WHERE Type = " + strType + " ORDER BY RuleOrder"; ;
                }
                SqlCommand cmdSelect = new SqlCommand(sqlSelectRule, PPlusConnection);
                RuleReader = cmdSelect.ExecuteReader();
                // And-rules gather in BatchedAnd and Or-rules in BatchedOr until a rule with any
                // other action claims them.
                SimpleRuleList BatchedAnd = new SimpleRuleList();
                SimpleRuleList BatchedOr = new SimpleRuleList();
                while (RuleReader.Read())
                {
                    SimpleRule NewRule = null;
                    switch (Type)
                    { 
                        case SimpleRuleTypes.SwitchDrawingParametric:
                            NewRule = new SetParametricDrawingRule(sPPlusConnection, RuleReader, Type,
                            SourceQuestions, TargetQuestions, CustomConditions, CustomActions, false);
                        break;
                        case SimpleRuleTypes.SetDrawingParameterValue:
                            NewRule = new SetParameterValueDrawingRule(sPPlusConnection, RuleReader, Type,
                            SourceQuestions, TargetQuestions, CustomConditions, CustomActions, false);
                        break;
                        default:
                        NewRule = new SimpleRule(sPPlusConnection, RuleReader, Type,
                            SourceQuestions, TargetQuestions, CustomConditions, CustomActions, false);
                        break;
                    }

                    // Example: rows A (And), B (Or), C (other) give B.AndedRules = [A], then
                    // C.AndedRules = [] and C.OrRules = [B], and only C enters the list. And or Or
                    // rows after the last other rule are never attached and are dropped.
                    if (NewRule.Action == SRActions.And)
                    {
                        BatchedAnd.Add(NewRule);
                    }
                    else if (NewRule.Action == SRActions.Or)
                    {
                        NewRule.AndedRules = BatchedAnd;
                        BatchedAnd = new SimpleRuleList();
                        BatchedOr.Add(NewRule);
                    }
                    else
                    {
                        NewRule.AndedRules = BatchedAnd;
                        NewRule.OrRules = BatchedOr;
                        BatchedAnd = new SimpleRuleList();
                        BatchedOr = new SimpleRuleList();

                        Add(NewRule);
                    }
                    // The lookup errors of each built rule are reported, whether the rule entered
                    // the list or was batched.
                    if (NewRule.ErrorOnLookup)
                    {
                        OnLookupErrorOccured("Error occured while looking up rule ID " + NewRule.ID +
                            ":\r\n" + NewRule.LookupErrorMessage);
                    }
                }
            }
            finally
            {
                // Runs even when building a rule throws, so the reader and connection close before
                // the exception reaches the caller, and the two function properties keep their
                // earlier values.
                if (RuleReader != null)
                    RuleReader.Close();
                PPlusConnection.Close();
            }

            //Figure out which of the functions are used.
            m_lCustomConditions = new CustomFunctionList(CustomConditions.Count);
            // Only rules in this list are searched, but UsesFunction also walks their attached And
            // and Or rules. The break adds each function at most once, as soon as one rule uses
            // it.
            foreach (CustomFunction RunningFunction in CustomConditions.Values)
            {
                foreach (SimpleRule RunningRule in this)
                {
                    if (UsesFunction(RunningRule, RunningFunction, false))
                    {
                        m_lCustomConditions.Add(RunningFunction.ID, RunningFunction);
                        break;
                    }
                }
            }
            m_lCustomActions = new CustomFunctionList(CustomActions.Count);
            foreach (CustomFunction RunningFunction in CustomActions.Values)
            {
                foreach (SimpleRule RunningRule in this)
                {
                    if (UsesFunction(RunningRule, RunningFunction, true))
                    {
                        m_lCustomActions.Add(RunningFunction.ID, RunningFunction);
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Compares the rule's action or condition function, chosen by bAction, with Function using
        /// ==. It then searches AndedRules and OrRules depth first and returns on the first match.
        /// </summary>
        internal static bool UsesFunction(SimpleRule Rule, CustomFunction Function, bool bAction)
        {
            if ((bAction ? Rule.CustomActionFunction : Rule.CustomConditionFunction) == Function)
                return true;
            if (Rule.AndedRules != null)
                foreach (SimpleRule SubRule in Rule.AndedRules)
                    if (UsesFunction(SubRule, Function, bAction))
                        return true;
            if (Rule.OrRules != null)
                foreach (SimpleRule SubRule in Rule.OrRules)
                    if (UsesFunction(SubRule, Function, bAction))
                        return true;
            return false;
        }

        /// <summary>
        /// Raised once per reported error and carries only that message; LookupErrorMessage holds
        /// all of them.
        /// </summary>
        public event EventHandler<LookupErrorOccuredEventArgs> LookupErrorOccured;

        private bool bErrorOnLookup = false;
        public bool ErrorOnLookup
        {
            get
            {
                return bErrorOnLookup;
            }
            protected set
            {
                if (bErrorOnLookup != value)
                {
                    bErrorOnLookup = value;
                }
            }
        }

        private string sLookupErrorMessage = "";
        public string LookupErrorMessage
        {
            get
            {
                return sLookupErrorMessage;
            }
            protected set
            {
                if (sLookupErrorMessage != value)
                {
                    sLookupErrorMessage = value;
                }
            }
        }


        /// <summary>
        /// Sets the flag, which nothing here clears, and appends the message after a line break.
        /// The text therefore always starts with a line break and grows across repeated loads: two
        /// errors give a line break, the first message, a line break, then the second. The event is
        /// raised only when it has a subscriber.
        /// </summary>
        protected virtual void OnLookupErrorOccured(string ErrorMessage)
        {
            ErrorOnLookup = true;
            LookupErrorMessage = LookupErrorMessage + "\r\n" + ErrorMessage;
            if (LookupErrorOccured != null)
            {
                LookupErrorOccured(this, new LookupErrorOccuredEventArgs(ErrorMessage));
            }
        }
    }
}
