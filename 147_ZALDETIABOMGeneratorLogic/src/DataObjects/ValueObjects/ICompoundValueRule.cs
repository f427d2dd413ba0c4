/*
 * Extends IValueRule with settable ConjunctionLogic text and a get-only CompoundValueRuleType,
 * either IfThenElse or SelectCase.
 */
namespace ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects
{
    public interface ICompoundValueRule : IValueRule
    {
        #region Public Members
        string ConjunctionLogic
        {
            get;
            set;
        }
        CompoundValueRuleTypes CompoundValueRuleType
        {
            get;
        }
        #endregion
    }
}
