/*
 * Connection point kinds; EnumHelper labels undescribed NotSpecified by its name unless
 * RemoveBlanks is set.
 */
namespace ZALDETIA.TELDATORCore.Elements.ConnectionPoint
{
    public enum ConnectionPointTypes
    {
        NotSpecified,

        [EnumDescription("Generic Connection Point")]
        GenericConnectionPoint,

        [EnumDescription("Anchor Connection Point")]
        AnchorConnectionPoint
    }
}
