/*
 * Assigns each shape kind a fixed numeric code, leaving gaps between codes. Apart from Rectangle
 * at 0, these codes differ from the implicit ordinals of the like-named EShapes members, so a
 * plain numeric cast between the two enums pairs different shapes.
 */
using static DorroTo.RenderControl.Primes.DrawRegion;
using DorroTo.RenderControl.Primes;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ShapeIdentifier;

namespace ZALDETIA.ObrazoShapeIdentifier
{
    #region EShape
    public enum EObrazoShapes
    {
        Rectangle = 0,
        RightFacingClippedTrapezoid = 1,
        LeftFacingClippedTrapezoid = 2,
        RightFacingTrapezoid = 3,
        LeftFacingTrapezoid = 4,
        RightFacingRightTriangle = 5,
        LeftFacingRightTriangle = 6,
        IsoscelesTriangle = 7,
        SingleTriangleTop = 15,
        Octagon = 25,
        FullCircle = 51,
        HalfRoundAboveSpringLine = 60,
        RightFacingQuarterRound = 66,
        LeftFacingQuarterRound = 67,
        RightFacingQuarterRoundAboveSpringLine = 70,
        LeftFacingQuarterRoundAboveSpringLine = 71,
        HalfRound = 76,
        AutoCAD_DXF = 100,
        Digimate_CNT = 101,
        Digimate_PPP = 102,
    }
    #endregion
}
