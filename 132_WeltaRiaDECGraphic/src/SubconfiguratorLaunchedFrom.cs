/*
 * Tells whether a subconfigurator was opened from a drawing click or a limitation double-click.
 */
namespace WeltaRia.DECGraphic
{
    public enum SubconfiguratorLaunchedFrom
    {
        ClickOnDrawing,
        DoubleClickLimitation
    }
}
