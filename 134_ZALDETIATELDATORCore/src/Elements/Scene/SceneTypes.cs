/*
 * Scene kinds; undescribed, so EnumHelper labels them by member name.
 */
namespace ZALDETIA.TELDATORCore.Elements.Scene
{
    public enum SceneTypes
    {
        NotSpecified,

        GenericScene,
    }
}
