/*
 * Declares the shape kinds the identifier distinguishes and an interface that pairs a kind with an
 * arbitrary object. EShapes uses implicit ordinals from Rectangle at 0 up to Other at 23, so
 * inserting a member renumbers every member after it.
 */
using static DorroTo.RenderControl.Primes.DrawRegion;
using ZALDETIA.CommonLibrary;
using DorroTo.RenderControl.Primes;

namespace ZALDETIA.ShapeIdentifier
{
    #region EShape
    public enum EShapes
    {
        Rectangle,
        Parallelogram,
        Trapezoid,
        LeftFacingTrapezoid,
        RightFacingTrapezoid,
        ClippedTrapezoid,
        LeftFacingClippedTrapezoid,
        RightFacingClippedTrapezoid,
        IsoscelesTriangle,
        RightTriangle,
        LeftFacingRightTriangle,
        RightFacingRightTriangle,
        SingleTriangleTop,
        Octagon,
        FullCircle,
        HalfRound,
        QuaterRound,
        LeftFacingQuarterRound,
        RightFacingQuarterRound,
        HalfRoundAboveSpringLine,
        QuarterRoundAboveSpringLine,
        LeftFacingQuarterRoundAboveSpringLine,
        RightFacingQuarterRoundAboveSpringLine,
        Other
    }
    #endregion

    #region IShape
    public interface IShape
    {
        EShapes Shape { get; }
        /// <summary>
        /// Typed as object, so callers must cast it to the concrete type they expect.
        /// </summary>
        object GetObject { get; }
    }
    #endregion
}
