using System;
using System.Windows;

using ZALDETIA.CommonLibrary;
using shared = ZALDETIA.CommonLibrary;

namespace WeltaRia
{
    #region WindowTypes Enum
    /// <summary>
    /// Identifies the various types of Windows/shapes available to Paradigm
    /// </summary>
    public enum WindowTypes
    {
        /// <summary>
        /// Window type not yet specifie
        /// </summary>
        NotSet,
        /// <summary>
        /// Regular rectangular window
        /// </summary>
        Rectangle,
        /// <summary>
        /// A "shaped" window
        /// </summary>    
        Other,
        /// <summary>
        /// Shape members have no explicit numbers, so each takes its position: NotSet is 0,
        /// Rectangle 1, Other 2, Trapezoid 3, and so on. Inserting or reordering a member shifts
        /// every later value, so add new shapes only at the end.
        /// </summary>
        Trapezoid,
        Pentagon,
        RightTriangle,
        ClipCorner,
        DoubleClipCorner,
        Octagon,
        PitchedParallelogram,
        Parallelogram,
        IsoscelesTriangle,
        HalfRound,
        QuarterRound,
        HalfRoundAboveSpringline,
        QuarterRoundAboveSpringline,
        EyebrowAboveSpringline,
        QuarterEyebrowAboveSpringline,
        Eyebrow,
        QuarterEyebrow,
        FullCircle,
        Ellipse,
        EllipseAboveSpringline,
        QuarterEllipse,
        QuarterEllipseAboveSpringline,
        FullOval,
        GothicEyebrow,
        GothicEyebrowAboveSpringline,
        TruncatedHip,
        Hexagon,
        Diamond,
        Quatrefoil,
        PartialArch,
        ReverseQuarterEyebrow,
        ReverseQuarterEyebrowSpringline,
        ReverseEyebrowSpringline,
        OgeeEyebrow,
        OgeeEyebrowSpringline,
        Napoleon,
        InvertedQuarterEyebrow,
        OffsetDiamond,
        OvalRaceTrack,
        HalfOvalRaceTrack,
        ClippedRightTriangle,
        OffsetTriangle,
        /// <summary>
        /// Last member and highest value. A new shape goes after this one so that no existing value
        /// changes.
        /// </summary>
        QuarterOvalRaceTrack,
        HCenter,
        Saddle,
        Transom,
        VCenter,
        // The shapes the PK libraries (150) name
        Triangle,
        VAULT_TRIANGLE,
        TriangleLefty,
        ArchTop,
        CircleTop,
        CircleTopLefty,
        EyeTop,
        EyeTopCenter,
        EyeTopLefty,
        FigA,
        FigB,
        Fixed_Gothic_Eyebrow,
        Fixed_Half_Gothic_Eyebrow,
        Fixed_Half_Triangle,
        Fixed_Parallelogram,
        Fixed_Radius_Triangle_Top,
        Fixed_Triangle_Top,
        Gable,
        GableLefty,
        GenericCircle,
        GenericDiameterQuad,
        GenericEllipse,
        HALF_PENTAGON_LEFT_SIDE,
        HALF_PENTAGON_RIGHT_SIDE,
        HALF_RADIAL,
        HalfEllipseAboveTransom,
        HalfEllipseTrapezoidalBase,
        HexagonLefty,
        LeftQuarterEllipse,
        RightQuarterEllipse,
        LowQuarter,
        PartialFifthRound,
        PartialSixthRound,
        PartialSeventhRound,
        PentagonLefty,
        PitchedTrapezoid,
        Pitched_Left,
        Pitched_Right,
        Pitched_TopLeft,
        Pitched_TopRight,
        PlantShelf,
        Polygon,
        QuarterArch,
        QuarterArchLefty,
        RADIUS_LEFT_SIDE,
        RADIUS_RIGHT_SIDE,
        Radius_Triangle_Bottom,
        SidelightCenter,
        SidelightRightCut,
        SlopeLtToLt,
        SlopeRtToLt,
        SlopeSTDRight,
        TrapezoidLefty,
        TrapezoidTop,
        TriangularHalfCircle,
        TriangularQuarter,
        C_QTRED_RECT,
        C_QTRED_RECT_CIRC,
        C_TRIANGULAR,
        QUARTER_ELLIPSE_WITH_WALL_SIDE,
        ABOVE_SPRINGLINE_QUARTER_ELLIPSE_WITH_WALL_SIDE,
        BELOW_SPRINGLINE_QUARTER_ELLIPSE_WITH_TWO_WALL_SIDES,
        BELOW_SPRINGLINE_QUARTER_ELLIPTICAL_ARCH_WITH_WALL_SIDE,
        AnyWindow = NotSet,
    }
    #endregion
}
