/*
 * IfElement groups a logic rule with the value rule to use when that logic applies and a value
 * rule for the else branch. All three start as null, and nothing here evaluates them.
 */
using ZALDETIA.BOMGenerator.Logic.DataObjects.LogicObjects;

namespace ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects
{
    public class IfElement
    {
        private ILogicRule oAssignedLogicRule;
        private IValueRule oAssignedValueRule;
        /// <summary>
        /// This may stay null; no value is filled in for the else branch.
        /// </summary>
        private IValueRule oElseValueRule;

        public IfElement()
            : base()
        {
        }

        public ILogicRule AssignedLogicRule
        {
            get { return oAssignedLogicRule; }
            set { oAssignedLogicRule = value; }
        }

        public IValueRule AssignedValueRule
        {
            get { return oAssignedValueRule; }
            set { oAssignedValueRule = value; }
        }

        public IValueRule ElseValueRule
        {
            get { return oElseValueRule; }
            set { oElseValueRule = value; }
        }
    }
}
