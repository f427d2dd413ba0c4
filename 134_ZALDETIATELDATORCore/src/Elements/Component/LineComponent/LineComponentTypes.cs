/*
 * Ways a line component's geometry is given; described members carry their display label.
 */
namespace ZALDETIA.TELDATORCore.Elements.Component.LineComponent
{
    public enum LineComponentTypes
    {
        NotSpecified,

        [EnumDescription("Start Point / End Point")]
        StartPointEndPoint,

        [EnumDescription("Start Point / Length / Angle")]
        StartPointLengthAngle,

        /// <summary>
        /// LastPoint shares this underlying value, so both names denote one runtime value.
        /// </summary>
        [EnumDescription("Last Point / Length / Angle")]
        LastPointLengthAngle,

        // The designer's controls name the last point form so.
        LastPoint = LastPointLengthAngle
    }
}
