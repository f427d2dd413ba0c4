/*
 * Ways a radius component's geometry is given, each with a display label.
 */
namespace ZALDETIA.TELDATORCore.Elements.Component.RadiusComponent
{
    public enum RadiusComponentTypes
    {
        /// <summary>
        /// NotSpecified has no attribute, so EnumHelper.ToList with RemoveBlanks drops it and lists
        /// only the four described members.
        /// </summary>
        NotSpecified,

        [EnumDescription("Center Point / Radius / Start Angle / End Angle")]
        CenterPointRadiusStartEndRadiusComponent,

        [EnumDescription("Start Point / Radius / End Point")]
        StartPointRadiusEndPointRadiusComponent,

        [EnumDescription("Last Point / Radius / End Point")]
        LastPointRadiusEndPointRadiusComponent,

        [EnumDescription("Last Point / Radius / Start Angle / End Angle")]
        LastPointRadiusStartAngleEndAngleRadiusComponent
    }
}
