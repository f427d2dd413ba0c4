/*
 * Component kinds; described members show their attribute text as a display label in EnumHelper.
 */
namespace ZALDETIA.TELDATORCore.Elements.Component
{
    public enum ComponentTypes
    {
        NotSpecified,

        [EnumDescription("Line Component")]
        LineComponent,

        [EnumDescription("Radius Component")]
        RadiusComponent
    }
}
