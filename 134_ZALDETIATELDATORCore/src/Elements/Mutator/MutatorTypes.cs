/*
 * Mutator kinds, two of them labeled for display by their description attribute.
 */
namespace ZALDETIA.TELDATORCore.Elements.Mutator
{
    public enum MutatorTypes
    {
        NotSpecified,

        [EnumDescription("Blank Mutator")]
        BlankMutator,

        [EnumDescription("Property Mutator")]
        PropertyMutator
    }
}
