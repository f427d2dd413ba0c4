/*
 * CustomLogicValueRule is an IValueRule whose RuleType is fixed at CustomLogic. Besides the common
 * ID, Name, Standard and AssignmentLevel, it stores notes and an added flag with a date. The
 * constructor sets only ID, Name and Standard.
 */
using System;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects
{
    public class CustomLogicValueRule : IValueRule
    {
        private string iID;
        private string sName;
        private bool bStandard;
        private AssignmentLevels oAssignmentLevel;
        private string sNotes;
        private bool bAdded;
        private DateTime dtAddedDate;

        /// <summary>
        /// Notes starts as null, Added as false, AddedDate as DateTime.MinValue and AssignmentLevel
        /// as the enum's zero value, because the constructor leaves them alone.
        /// </summary>
        public CustomLogicValueRule()
        {
            ID = "";
            Name = "";
            Standard = false;
        }

        public string Notes
        {
            get 
            {
                return sNotes;
            }
            set 
            {
                sNotes = value;
            }
        }

        public bool Added
        {
            get 
            {
                return bAdded;
            }
            set 
            {
                bAdded = value;
            }
        }

        public DateTime AddedDate
        {
            get 
            {
                return dtAddedDate;
            }
            set 
            {
                dtAddedDate = value;
            }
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

        /// <summary>
        /// There is no setter. SelectCaseCompoundLogic.GenerateConjunctionString writes out the ID
        /// of any rule that is not a non-standard StandardRule, so a custom rule is always referred
        /// to by its ID there.
        /// </summary>
        public ValueRuleTypes RuleType
        {
            get { return ValueRuleTypes.CustomLogic; }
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
