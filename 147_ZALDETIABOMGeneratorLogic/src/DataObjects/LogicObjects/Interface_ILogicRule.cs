/*
 * Defines two logic rule kinds, IfThen (0) and SelectCase (1), and a rule with a settable ID and a
 * get-only RuleType.
 */
namespace ZALDETIA.BOMGenerator.Logic.DataObjects.LogicObjects
{
    public enum LogicRuleTypes
    {
        IfThen = 0,
        SelectCase = 1
    }

    public interface ILogicRule
    {
        string ID
        {
            get;
            set;
        }

        LogicRuleTypes RuleType
        {
            get;
        }

    }
}
