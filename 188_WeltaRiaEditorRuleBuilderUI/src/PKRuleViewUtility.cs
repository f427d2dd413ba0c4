/*
 * Looks up rules through CoreRoutines, either one rule by ID or every rule of a type, and picks
 * the pricing-book, parametric or type-based source from the rule type. Pricing rules go through
 * ValidateRule before they are returned. GenerateDescriptions rebuilds and saves the descriptions
 * of valid rules. LoadASIBOMRuleFromDB instead queries SQL Server directly for a BOM rule and the
 * And-chained rules that come before it in rule order.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using WeltaRiaEditor.PKScriptGenerator;
using WeltaRiaEditor.TemplatesLogicCore;
using System.Linq;

namespace WeltaRiaEditor.RuleBuilder.UI
{
    public class PKRuleViewUtility
    {
        #region Fields

        /// <summary>
        /// These flags are shared process-wide through the static properties below, and none of the
        /// methods in this class read them.
        /// </summary>
        private static bool m_bLockPrimaryBOMTarget = false;
        private static bool m_bLoadZALDETIARuleView = false;
        #endregion

        #region Public Static Methods

        /// <summary>
        /// Scans the rules that CoreRoutines returns for the type and returns the first whose ID
        /// equals RuleID. PriceBookID only matters for pricing types, and ParametricID only for
        /// SetDrawingParameterValue.
        /// </summary>
        public static SimpleRule LoadZALDETIARuleFromDB(int RuleID, SimpleRuleTypes Type, int PriceBookID, int ParametricID, string ConnectionString)
        {            
            // Pricing rules are scoped to a price book and validated before they are returned,
            // unlike the other two branches.
            if (CoreRoutines.IsPricingRule(Type))
            {
                foreach (PricingRule rule in CoreRoutines.GetPricingRules(Type, PriceBookID))
                {
                    if (rule.ID == RuleID)
                    {
                        CoreRoutines.ValidateRule(rule);
                        return rule;
                    }
                }
            }
            else if (Type == SimpleRuleTypes.SetDrawingParameterValue)
            {
                foreach (SetParameterValueDrawingRule rule in CoreRoutines.GetSetParametricValueRules(ParametricID))
                {
                    if (rule.ID == RuleID)
                    {
                        return rule;
                    }
                }
            }
            else
            {
                foreach (SimpleRule rule in CoreRoutines.GetRulesByType(Type))
                {
                    if (rule.ID == RuleID)
                    {
                        return rule;
                    }
                }
            }
            // Reached when no rule in the chosen set has RuleID.
            return null;
        }

        
        /// <summary>
        /// Collects every rule of the type in source order. For pricing types only the given price
        /// book is read and each rule is validated on the way; other types ignore PriceBookID.
        /// </summary>
        public static List<SimpleRule> LoadAllZALDETIARulesFromDB(SimpleRuleTypes Type, int PriceBookID)
        {
            List<SimpleRule> rules = new List<SimpleRule>();

            if (CoreRoutines.IsPricingRule(Type))
            {
                foreach (PricingRule rule in CoreRoutines.GetPricingRules(Type, PriceBookID))
                {
                    CoreRoutines.ValidateRule(rule);
                    rules.Add(rule);
                }
            }
            else
            {
                foreach (SimpleRule rule in CoreRoutines.GetRulesByType(Type))
                {
                    rules.Add(rule);
                }
            }
            return rules;
        }

        /// <summary>
        /// Copies the price book pairs into a new list.
        /// </summary>
        public static List<KeyValuePair<string, int>> LoadZALDETIAPriceBookInfoFromDB()
        {
            return CoreRoutines.GetPricingBooks().ToList();
        }

        /// <summary>
        /// Each rule is validated, and only rules that then pass IsRuleValid get a new description
        /// and are saved. Rules that fail are left as they are and their error strings are dropped.
        /// </summary>
        public static void GenerateDescriptions(List<SimpleRule> Rules)
        {
            foreach (SimpleRule rule in Rules)
            {
                CoreRoutines.ValidateRule(rule);
                string[] strErrors;
                if (CoreRoutines.IsRuleValid(rule, out strErrors))
                {
                    // BOM rules have their description set in place by GenerateDescription, while
                    // other rules get the returned string assigned.
                    if (CoreRoutines.IsBOMRule(rule))
                    {
                        CoreRoutines.GenerateDescription(rule);
                    }
                    else
                    {
                        rule.Description = CoreRoutines.GenerateRuleDescription(rule);
                    }
                    string strNewRuleIDString;
                    CoreRoutines.SaveRule(rule, out strNewRuleIDString);                    

                    // A null or empty ID string leaves rule.ID unchanged. Otherwise int.Parse must
                    // succeed, or it throws and the remaining rules are not processed.
                    if (strNewRuleIDString != null && strNewRuleIDString.Length > 0)
                        rule.ID = int.Parse(strNewRuleIDString);
                }
            }
        }

        /// <summary>
        /// Returns the rule at RuleID's position in rule order from the joined BOM_Rules and
        /// SimpleRules tables, with up to three following And rules attached. Returns null if the
        /// query yields no row, and throws NotImplementedException for types outside the switch.
        /// </summary>
        public static BOMRule LoadASIBOMRuleFromDB(int RuleID, SimpleRuleTypes Type, string ConnectionString)
        {
            SimpleRuleQuestionList __QuestionList = new SimpleRuleQuestionList();
            // Loaded once and shared by the primary BOMRule and every anded BOMRule built from the
            // reader.
            __QuestionList.LoadFromDB(ConnectionString, Type, false);
            
            SqlConnection __SQLConn = new SqlConnection(ConnectionString);
            SqlCommand __SQLCommand = null;
            SqlDataReader __Reader = null;
            try
            {
            __SQLConn.Open();

            string __SQLSelect = "SELECT TOP 4 br_SimpleRuleID as SimpleRuleID, BOM_Rules.*, SimpleRules.* ";
            string __SQLFrom = "FROM BOM_Rules INNER JOIN SimpleRules ON br_SimpleRuleID = SimpleRules.ID ";
            // Keeps rows of this type whose rule order is at most RuleID's, so with TOP 4 at most
            // four rules come back.
            string __SQLWhere = "WHERE SimpleRules.Type = " + ((int)Type).ToString() + " AND SimpleRules.RuleOrder <= (SELECT RuleOrder FROM SimpleRules WHERE ID = " + RuleID.ToString() + ") ";
            string __SQLOrder;

            // Each BOM type joins the table its target column refers to; any other type is
            // rejected here before the command is built.
            switch (Type)
            {
                case SimpleRuleTypes.BOMAssemblyDown:
                case SimpleRuleTypes.BOMAssemblyOver:
                    __SQLFrom += "LEFT OUTER JOIN BOM_Assemblies ON BOM_Assemblies.asm_ID = BOM_Rules.br_TargetAssemblyID ";
                    __SQLOrder = "ORDER BY BOM_Assemblies.asm_Name, br_TargetAssemblyID, SimpleRules.RuleOrder ";
                    break;
                case SimpleRuleTypes.BOMAssmInstrAdd:
                case SimpleRuleTypes.BOMAssmInstrRemove:
                case SimpleRuleTypes.BOMPartInstrAdd:
                case SimpleRuleTypes.BOMPartInstrRemove:
                    __SQLFrom += "LEFT OUTER JOIN BOM_Instructions ON BOM_Instructions.inst_ID = BOM_Rules.br_TargetAssmInstrID ";
                    __SQLOrder = "ORDER BY BOM_Instructions.inst_Name, br_TargetAssmInstrID, SimpleRules.RuleOrder ";
                    break;
                case SimpleRuleTypes.BOMPartAdd:
                case SimpleRuleTypes.BOMPartErase:
                case SimpleRuleTypes.BOMPartOffsetUp:
                case SimpleRuleTypes.BOMPartOffsetDown:
                case SimpleRuleTypes.BOMPartOversize:
                case SimpleRuleTypes.BOMPartUndersize:
                    __SQLFrom += "LEFT OUTER JOIN BOM_Parts ON BOM_Parts.prt_ID = BOM_Rules.br_TargetPartID ";
                    __SQLOrder = "ORDER BY BOM_Parts.prt_Name, br_TargetPartID, SimpleRules.RuleOrder ";
                    break;
                case SimpleRuleTypes.BOMPartAssmInstrAdd:
                case SimpleRuleTypes.BOMPartAssmInstrRemove:
                case SimpleRuleTypes.BOMPartPartInstrAdd:
                case SimpleRuleTypes.BOMPartPartInstrRemove:
                    __SQLFrom += "LEFT OUTER JOIN BOM_Instructions ON BOM_Instructions.inst_ID = BOM_Rules.br_TargetPartInstrID ";
                    __SQLOrder = "ORDER BY BOM_Instructions.inst_Name, br_TargetPartInstrID, SimpleRules.RuleOrder ";
                    break;
                case SimpleRuleTypes.BOMOpGenAdd:
                case SimpleRuleTypes.BOMOpGenRemove:
                    __SQLFrom += "LEFT OUTER JOIN BOM_RoutingCodes ON BOM_RoutingCodes.rc_ID = BOM_Rules.br_TargetRoutingCodeID ";
                    __SQLOrder = "ORDER BY BOM_RoutingCodes.rc_Code, br_TargetRoutingCodeID, SimpleRules.RuleOrder ";
                    break;
                default:
                    throw new NotImplementedException("Unrecognized BOM rule type " + Type.ToString());
            }
            
            // Descending rule order makes the first row the highest-ordered rule not past RuleID,
            // and later rows step back through earlier rules.
            __SQLOrder = "ORDER BY SimpleRules.RuleOrder DESC ";
            string __SQLQuery = __SQLSelect + __SQLFrom + __SQLWhere + __SQLOrder;
            __SQLCommand = new SqlCommand(__SQLQuery, __SQLConn);
            __Reader = __SQLCommand.ExecuteReader();
            BOMRule __PrimaryRule = null;
                                    
            // No row means nothing matched, and null is returned after cleanup.
            if (__Reader.Read())
            {
                __PrimaryRule = new BOMRule(ConnectionString, __Reader, Type, __QuestionList, null, false);
                
                SimpleRuleList __AndedRules = null;
                
                while (__Reader.Read())
                {
                    // Chaining stops at the first row whose Action is not And. Example: orders 7,
                    // 6, 5, 4 where 6 and 5 are And and 4 is not give primary rule 7 with two
                    // anded rules.
                    if (Convert.ToInt32(__Reader["Action"]) != (int)SRActions.And)
                        break;
                    
                    if (__AndedRules == null)
                        __AndedRules = new SimpleRuleList(4);
                    
                    BOMRule __AndedRule = new BOMRule(ConnectionString, __Reader, Type, __QuestionList, null, false);
                    __AndedRules.Add(__AndedRule);
                }

                // Stays null when the next row is not And or there is no next row.
                __PrimaryRule.AndedRules = __AndedRules;
            }

            // The reader has to be closed before its connection. On any exception above, the
            // finally block below disposes them.
            __Reader.Close();
            __SQLConn.Close();
            
            return __PrimaryRule;
            }
            finally
            {
                if (__Reader != null)
                    __Reader.Dispose();
                if (__SQLCommand != null)
                    __SQLCommand.Dispose();
                __SQLConn.Dispose();
            }
        }
        #endregion

        #region Public Static Properties
        /// <summary>
        /// Static wrapper over m_bLockPrimaryBOMTarget, so its value is shared process-wide.
        /// </summary>
        public static bool LockPrimaryBomTarget
        {
            get { return PKRuleViewUtility.m_bLockPrimaryBOMTarget; }
            set { PKRuleViewUtility.m_bLockPrimaryBOMTarget = value; }
        }

        public static bool LoadZALDETIARuleView
        {
            get { return PKRuleViewUtility.m_bLoadZALDETIARuleView; }
            set { PKRuleViewUtility.m_bLoadZALDETIARuleView = value; }
        }
        #endregion
    }

    #region RuleDetailControlType Enum
    /// <summary>
    /// Values after NotSpecified count up from 0, so Action is 1, Condition 2 and Target 3.
    /// </summary>
    public enum RuleDetailControlTypes : int
    {
        NotSpecified = 0,
        Action,
        Condition,
        Target
    }
    #endregion

    #region Flags Enums

    #region ContextMenuChoices
    /// <summary>
    /// Enum contains flags for each availible context menu choice.
    /// Each tree node may be a combination of the availible choices.
    /// </summary>
    [Flags]
    public enum ContextMenuChoices: int
    {
        /// <summary>
        /// Each choice is its own bit so choices combine with OR; for example, Edit | Delete | Copy
        /// is 11.
        /// </summary>
        None = 0,
        Edit = 1,
        Delete = 2,
        Insert = 4,
        Copy = 8,
        MoveIntoNewGroup = 16,
        CopyDescriptionToClipboard = 32
    }
    #endregion

    #endregion

    #region ZALDETIARuleViewTypes Enum
    public enum ZALDETIARuleViewTypes : int
    {
        NotSpecified = 0,
        QnAFiltering,
        GrilleAppPatternFiltering,
        QnADefaulting,
        WindowTransform,
        Pricing,
        BOM,
        DrawingParametrics,
        DrawingRules
    }
    #endregion

    #region HTMLErrorReportDetailLevels Enum
    public enum HTMLErrorReportDetailLevels : int
    {
        NotSpecified = 0,
        Full = 1,
        ErrorsOnly = 2
    }
    #endregion
        
    public interface IRuleDetailControl
    {
        RuleDetailControlTypes Type { get; }

        /// <summary>
        /// These methods report success as a bool and record problems in the error manager passed
        /// by ref.
        /// </summary>
        bool AreRuleDetailsValid(SimpleRule SourceRule, ref RuleDetailValidationErrorManager ValidationErrors);

        bool LoadRuleDetails(SimpleRule SourceRule, ref RuleDetailLoadErrorManager LoadErrors);

        bool SaveDetailsToRule(SimpleRule SourceRule, ref RuleDetailSaveErrorManager SaveErrors);

        void ReloadCustomFunctions();
    }
}
