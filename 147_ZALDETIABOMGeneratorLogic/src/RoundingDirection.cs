/*
 * Lists rounding choices: Nearest (0), Down (1) and Up (2).
 */
namespace ZALDETIA.BOMGenerator.Logic
{
    public enum RoundingDirection
    {
        Nearest,
        Down,
        Up
    }
}
