/*
 * Value element kinds, returned by the Type property of StaticValue, PropertyBindingValue and
 * SetValue; described members carry display labels.
 */
namespace ZALDETIA.TELDATORCore.Elements.Value
{
    public enum ValueTypes
    {
        NotSpecified,

        [EnumDescription("Static Value")]
        StaticValue,

        [EnumDescription("Property Binding")]
        PropertyBinding,

        [EnumDescription("Set Value")]
        SetValue,

        [EnumDescription("Formula")]
        Formula,

        [EnumDescription("New Instance")]
        NewInstance
    }
}
