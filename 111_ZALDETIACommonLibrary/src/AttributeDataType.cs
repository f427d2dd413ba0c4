// AttributeDataType: what an attribute display record holds; stored as its integer in the display XML.
namespace ZALDETIA.CommonLibrary
{
    public enum AttributeDataType
    {
        Unset = 0,
        WindowQuestion,
        WindowDimension,
        WindowGrille,
        WindowGrilleApp,
        WindowGrillePattern,
        WindowGroupDimension,
        WindowsetID,
        WindowsetName,
        WindowsetDimension,
        WindowsetLayoutQuestion,
        SubunitQuestion,
        SubunitDimension,
        GlassQuestion,
        WrapQuestion
    }
}
