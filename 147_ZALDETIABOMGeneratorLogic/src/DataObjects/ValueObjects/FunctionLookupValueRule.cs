/*
 * FunctionLookupValueRule is an IValueRule with RuleType fixed at FunctionLookup. It carries a
 * reference to the VirtualFunction it looks up. The constructors chain, so each overload sets one
 * more field on top of the shorter one. A copy constructor duplicates an existing rule.
 */
using ZALDETIA.BOMGenerator.Logic.DataObjects.VirtualFunctionObjects;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects
{
    public class FunctionLookupValueRule : IValueRule
    {
        private string iID;
        private string sName;
        private bool bStandard;
        private AssignmentLevels oAssignmentLevel;
        private VirtualFunction oAssignedFunction;

        public FunctionLookupValueRule()
        {
            this.ID = "";
            this.Name = "";
            this.Standard = false;
        }

        /// <summary>
        /// The chain runs from the shortest overload up. For example, ("7", "Len", true) first sets
        /// ID "", Name "" and Standard false, then ID "7", then Name "Len", then Standard true.
        /// </summary>
        public FunctionLookupValueRule(string iNewID)
            : this()
        {
            this.ID = iNewID;
        }

        public FunctionLookupValueRule(string iNewID, string sNewName)
            : this(iNewID)
        {
            this.Name = sNewName;
        }

        public FunctionLookupValueRule(string iNewID, string sNewName, bool bNewStandard)
            : this(iNewID, sNewName)
        {
            this.Standard = bNewStandard;
        }

        /// <summary>
        /// This constructor does not chain. AssignedFunction is copied by reference, so both rules
        /// share one VirtualFunction instance. AssignmentLevel is not among the copied values, so
        /// the copy starts at the enum's zero value.
        /// </summary>
        public FunctionLookupValueRule(FunctionLookupValueRule SourceFunctionLookupValueRule)
        {
            this.ID = SourceFunctionLookupValueRule.ID;
            this.Name = SourceFunctionLookupValueRule.Name;
            this.Standard = SourceFunctionLookupValueRule.Standard;
            this.AssignedFunction = SourceFunctionLookupValueRule.AssignedFunction;
        }

        public VirtualFunction AssignedFunction
        {
            get { return oAssignedFunction; }
            set { oAssignedFunction = value; }
        }

        public string ID
        {
            get { return iID; }
            set { iID = value; }
        }

        public string Name
        {
            get { return sName; }
            set { sName = value; }
        }

        public ValueRuleTypes RuleType
        {
            // Read-only, so a rule's type cannot drift away from its class.
            get { return ValueRuleTypes.FunctionLookup; }
        }

        public bool Standard
        {
            get { return bStandard; }
            set { bStandard = value; }
        }

        public AssignmentLevels AssignmentLevel
        {
            get { return oAssignmentLevel; }
            set { oAssignmentLevel = value; }
        }
    }
}
