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
        VCenter
    }
    #endregion
}
