/*
 * Model kinds; no attributes, so ToList with RemoveBlanks is empty.
 */
namespace ZALDETIA.TELDATORCore.Elements.Model
{
    public enum ModelTypes
    {
        NotSpecified,

        SimpleModel,

        ComplexModel
    }
}
