/*
 * Property kinds; lists show the three described members by label, NotSpecified only without
 * RemoveBlanks.
 */
namespace ZALDETIA.TELDATORCore.Elements.Property
{
    public enum PropertyTypes
    {
        NotSpecified,

        [EnumDescription("Standard Property")]
        StandardProperty,

        [EnumDescription("Custom Property")]
        CustomProperty,

        [EnumDescription("Generic Property")]
        GenericProperty
    }
}
