namespace ZALDETIA.BOMGenerator.Logic.DataObjects.ValueObjects
{
    public enum ValueRuleTypes
    {
        /// <summary>
        /// These numeric values may be stored, so keep them unchanged.
        /// </summary>
        StandardRule = 0,
        FunctionLookup = 1,
        StoredProcedure = 2,
        Compound = 3,
        CustomLogic = 4,
        // No rule type: a rule of it is not built.
        None = -1
    }

    public enum CompoundValueRuleTypes
    {
        IfThenElse = 0,
        SelectCase = 1
    }
}
