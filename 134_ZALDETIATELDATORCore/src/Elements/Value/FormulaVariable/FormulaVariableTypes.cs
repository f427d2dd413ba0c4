/*
 * Formula variable kinds; only StandardFormulaVariable has a display label.
 */
namespace ZALDETIA.TELDATORCore.Elements.Value.FormulaVariable
{
    public enum FormulaVariableTypes
    {
        NotSpecified,

        [EnumDescription("Standard Formula Variable")]
        StandardFormulaVariable
    }
}
