/*
 * IfThenElseCompoundLogic is a compound value rule built around one primary IfElement, which pairs
 * a logic rule with its then and else value rules. RuleType reports Compound and
 * CompoundValueRuleType reports IfThenElse. These let callers tell it apart from plain value rules
 * and from SelectCase compounds. AssignmentLevel is kept in its own field.
 */
using System;

using ZALDETIA.BOMGenerator.Logic.DataObjects.LogicObjects;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects
{
    public class IfThenElseCompoundLogic : ICompoundValueRule
    {
        private AssignmentLevels oAssignmentLevel;
        /// <summary>
        /// Stays null until PrimaryIfElement is assigned. The constructor does not create an
        /// IfElement, unlike SelectCaseCompoundLogic, which creates its CaseElementList.
        /// </summary>
        private IfElement oPrimaryIfElement;

        public IfThenElseCompoundLogic() : base()
        {
            ID = "";
            Name = "";
            Standard = false;
            ConjunctionLogic = "";
        }

        public ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects.IfElement PrimaryIfElement
        {
            get { return oPrimaryIfElement; }
            set { oPrimaryIfElement = value; }
        }

        public string ConjunctionLogic
        {
            get 
            {
                throw new Exception("The method or operation is not implemented.");
            }
            set 
            {
                throw new Exception("The method or operation is not implemented.");
            }
        }

        public CompoundValueRuleTypes CompoundValueRuleType
        {
            // Fixed and read-only, so the compound kind cannot be changed after construction.
            get 
            {
                return CompoundValueRuleTypes.IfThenElse;
            }

        }

        public string ID
        {
            get 
            {
                throw new Exception("The method or operation is not implemented.");
            }
            set 
            {
                throw new Exception("The method or operation is not implemented.");
            }
        }

        public string Name
        {
            get 
            {
                throw new Exception("The method or operation is not implemented.");
            }
            set 
            {
                throw new Exception("The method or operation is not implemented.");
            }
        }

        public ValueRuleTypes RuleType
        {
            get
            {
                // Fixed at Compound, the same value that SelectCaseCompoundLogic returns. Telling
                // the two apart needs CompoundValueRuleType.
                return ValueRuleTypes.Compound;
            }
            
        }

        public bool Standard
        {
            get 
            {
                throw new Exception("The method or operation is not implemented.");
            }
            set 
            {
                throw new Exception("The method or operation is not implemented.");
            }
        }

        public AssignmentLevels AssignmentLevel
        {
            get 
            {
                // Starts at the enum's zero value until set.
                return oAssignmentLevel;
            }
            set 
            {
                oAssignmentLevel = value;
            }
        }

    }
}
