/*
 * Defines GP1, a grille-pattern class that holds the settings types for grille layout and joinery,
 * a shared JoineryInfo field, and logic that picks the standard number of lites wide and high for
 * a glass. GetStandardNum reads the window's question groups, dimensions, series and grille
 * application to fill two one-element arrays. It reports success only when both counts are
 * positive. The remaining private hooks ignore their inputs and return default values or do
 * nothing.
 */
using System;
using System.Drawing;
using System.Collections;
using Microsoft.VisualBasic;
namespace WeltaRia.GrillePattern
{
    /// <summary>
    /// Adds grille joinery settings and the standard-lite-count calculation to the grille pattern
    /// base; GetStandardNum relies on the inherited window and glass members being populated before
    /// it runs.
    /// </summary>
    public class GP1 : clsGrillePattern
    {
        #region /* Structures             */
        /// <summary>
        /// One answer to a question: its name, whether it is shown, and a numeric value.
        /// </summary>
        public struct AnswerStructure
        {
            public string Name;
            public bool Visible;
            public float FloatValue;
        }

        /// <summary>
        /// Tells which bar direction may differ when bars are brought through; MustMatch, the zero
        /// member, is what a default JoineryInfo carries.
        /// </summary>
        public enum BringThroughOptions
        {
            MustMatch = 0,
            HorizontalVaries = 1,
            VerticalVaries = 2
        }

        /// <summary>
        /// Values step by five, so an integer cast gives 0, 5, 10 or 15 rather than the member's
        /// position.
        /// </summary>
        public enum BringThroughValidationOptions
        {
            CheckAllMinDistance = 0,
            CheckHorzMinDistance = 5,
            CheckVertMinDistance = 10,
            CheckNoMinDistance = 15
        }

        /// <summary>
        /// Says which way a check rail runs; SelectperBar leaves the choice to each bar.
        /// </summary>
        public enum CheckRailSetups
        {
            Vertical = 0,
            Horizontal = 1,
            VerticalAndHorizontal = 2,
            SelectperBar = 3,
        }

        /// <summary>
        /// Per-edge offsets and thicknesses, plus the corner construction chosen for each frame
        /// shape's sill, head or side.
        /// </summary>
        public struct CompSettings
        {
            public float SillO;
            public float SideO;
            public float LeftSideO;
            public float RightSideO;
            public float HeadO;
            public float SillT;
            public float SideT;
            public float LeftSideT;
            public float RightSideT;
            public float HeadT;
            public ConstructionType RectSill;
            public ConstructionType RectHead;
            public ConstructionType PolyPointHead;
            public ConstructionType PolyPointSill;
            public ConstructionType PolyTrapSSide;
            public ConstructionType PolyTrapTSide;
            public ConstructionType PolyClipHead;
            public ConstructionType PolyParaSill;
            public ConstructionType PolyParaHead;
            public ConstructionType RadSill;
            public ConstructionType RadEyeSill;
            public ConstructionType RadQEyeTSide;
            public ConstructionType RadExtEyeSide;
            public ConstructionType RadGothicHead;
        }

        /// <summary>
        /// Geometry of one component segment: its source segment, which frame side it lies on, end
        /// and cut angles, endpoints, length, radii and the bounding box of a radius piece.
        /// </summary>
        public struct CompSegment
        {
            public SegmentList SegList;
            public ISegment Seg;
            public CSOrientation Orientation;
            public LineSegment LineSeg;
            public RadiusSegment RadSeg;
            public double JoineryStartAngle;
            public double JoineryEndAngle;
            public double StartCutAngle;
            public double EndCutAngle;
            public Point StartPoint;
            public Point EndPoint;
            public double CompLength;
            public float OSRadius;
            public float ISRadius;
            public double RadiusStartAngle;
            public double RadiusEndAngle;
            public double RadiusSweepAngle;
            public float OAWidth;
            public float OAHeight;
            public float OAStartX;
            public float OAStartY;
            public RadiusBox RadiusBox;
        }

        /// <summary>
        /// Corner construction: either a miter, or a lap joint where the sill, head or side member
        /// runs through.
        /// </summary>
        public enum ConstructionType
        {
            Miter = 0,
            LapSillThrough = 1,
            LapHeadThrough = 2,
            LapSideThrough = 3
        }

        /// <summary>
        /// Which frame edge a component segment lies on; None, the zero member, is a default
        /// struct's value.
        /// </summary>
        public enum CSOrientation
        {
            None = 0,
            Sill = 1,
            LeftSide = 2,
            Head = 3,
            RightSide = 4,
            LeftStepHead = 5,
            RightStepHead = 6,
            OctagonHead = 7
        }

        public enum CustomSpecifyDirections
        {
            LeftToRight_BottomToTop_Only = 0,
            LeftToRight_TopToBottom_Only = 1,
            All = 2
        }

        /// <summary>
        /// Zero is Daylight_Opening and one is Glass, the reverse of InternalStartPointEnum's
        /// numbering, so casting one enum to the other does not map members by name.
        /// </summary>
        public enum DivisionStartPointEnum
        {
            Daylight_Opening = 0,
            Glass = 1
        }

        public enum DivisionType
        {
            Equal_Daylights = 0,
            Equal_CenterLines = 1
        }

        /// <summary>
        /// Glass is zero and Daylight_Opening is five; this does not line up with
        /// DivisionStartPointEnum.
        /// </summary>
        public enum InternalStartPointEnum
        {
            Daylight_Opening = 5,
            Glass = 0

        }

        /// <summary>
        /// Every setting that shapes the grille layout of a glass: division rules, offsets, bar
        /// thicknesses for exterior, interior and internal grilles, check rail, pattern type,
        /// surround, rounding and bring-through options.
        /// </summary>
        public struct JoineryInfo
        {
            public bool AllDOsSame;
            public DivisionType DivisionType;
            public DivisionStartPointEnum DivisionStartPoint;
            public OctagonDivisionType OctagonDivision;
            public float OctagonOffsetFromCorner;
            public MatchHeadSill MatchHeadSillValid;
            public float MatchHeadSillOffset;
            public VerticalAlignmentOptions VerticalAlignment;
            public float InternalBarThickness;
            public bool InternalDrawn2InsideSpacer;
            public float InternalInsideSpacerOffset;
            public InternalStartPointEnum InternalSpacerOffsetPoint;
            public baseGrilleStructure ExteriorGrilles;
            public baseGrilleStructure InteriorGrilles;
            public baseGrilleStructure InternalGrilles;
            public float CheckrailThickness;
            public CheckRailSetups CheckrailSetup;
            public bool HasCheckrail;
            public float InternalBarThickness_Checkrail;
            public float DiamondMinAngle;
            public WideHighReference WideHighReference;
            public PatternTypes PatternType;
            public float LightSpeedHeightOffset;
            public float LightSpeedWidthOffset;
            public float LightSpeedHeightOffset_ForAnswerVis;
            public float LightSpeedWidthOffset_ForAnswerVis;
            public float LightSpeed_SillOffset;
            public float LightSpeed_HeadOffset;
            public SurroundSettings SurroundSettings;
            public bool CustomSpecifyValid;
            public RoundEnum CustomSpecifyRounding;
            public bool AlwaysUseCustomSpecify;
            public CustomSpecifyDirections CustomSpecifyDirectionApplicable;
            public bool ReorderGlass;
            public bool LockMultiDLODivisionType;
            public bool RoundBarXLocationsfromGlass;
            public bool RoundBarYLocationsfromGlass;
            public float RoundBarLocationsTolerance;
            public BringThroughOptions BringThroughOption;
            public bool MatchTopEdgeDLO;
            public float MatchDLOOffset;
            public GrilleBarFillType Filltype;
            public bool XPatternValid;
            public bool SkipDiamondCornerBars;
            public LiteCountSettings LiteCounterSettings;
            public TDLSettingsStructure TDLSettings;
            public BringThroughValidationOptions BringThroughValidation;
            public float Standard_Cross_Size;
            public float MinDLODistance;
        }

        public struct LiteCountSettings
        {
            public bool CountTDLLites;
        }

        /// <summary>
        /// Lite totals split by shape; TotalLites is a separate field, so code that fills it must
        /// keep it consistent with the other counts.
        /// </summary>
        private struct LiteCounts
        {
            public int RectLites;
            public int RadLites;
            public int TotalLites;
            public int GothicLites;
            public int ScallopLites;
        }

        /// <summary>
        /// Steps by five like the validation enum; No is zero and is the default.
        /// </summary>
        public enum MatchHeadSill
        {
            No = 0,
            YesAlwaysHead = 5,
            YesAlwaysSill = 10,
            YesOptional = 15

        }

        public enum OctagonDivisionType
        {
            FollowDivisionType = 0,
            ThreeDivsionToCorners = 1,
            DivisionFromCorners = 2

        }

        public enum PatternTypes
        {
            Rectangle = 0,
            Diamond = 1,
            Cross = 2
        }

        /// <summary>
        /// Wraps one untyped ArrayList, so every element must be cast when read.
        /// </summary>
        public struct QtsQuestionList
        {
            public ArrayList alQTS;
        }

        /// <summary>
        /// A question with its type, visibility, and an untyped list of answers.
        /// </summary>
        public struct QuestionStructure
        {
            public string Name;
            public QuestionTypes QuestionType;
            public bool Visible;
            public ArrayList Answers;
        }

        /// <summary>
        /// The two corner points that bound a radius piece.
        /// </summary>
        public struct RadiusBox
        {
            public Point StartPoint;
            public Point EndPoint;
        }

        /// <summary>
        /// Controls how custom-specified values are rounded: all of them, only unchanged ones, or
        /// none.
        /// </summary>
        public enum RoundEnum
        {
            RoundAllValues = 0,
            OnlyRoundUnchangedValues = 1,
            NoRound = 2
        }

        public struct SurroundSettings
        {
            public bool HasSurround;
            public float SurroundSillOffsetfromDLO;
            public float SurroundSideOffsetfromDLO;
            public float SurroundHeadOffsetfromDLO;
            public float SurroundSillWidth;
            public float SurroundSideWidth;
            public float SurroundHeadWidth;
        }

        public struct TDLSettingsStructure
        {
            public bool HasTDLGlass;
            public float TDLGlassOffsetfromGlass;
            public float TDLGlassOffsetfromCLGrille;
        }

        public enum VerticalAlignmentOptions
        {
            Standard_True_Alignment = 0,
            Adjusted_Alignment_For_Non_Symmetrical_Alignment = 5
        }

        public enum WideHighReference
        {
            Daylight_Opening = 0,
            Number_Of_Bars = 1,
            DiamondNumberOfTouches = 2
        }

        /// <summary>
        /// Grille settings for one layer: whether bars are drawn, bar and check-rail thickness,
        /// coping offsets per edge, the glass, bar list and surround.
        /// </summary>
        public struct baseGrilleStructure
        {
            public bool DrawGrilleBars;
            public float BarThickness;
            public float CheckRailBarThickness;
            public bool DrawToCutLength;
            public float CopingOffset;
            public float CopingOffsetSide;
            public float CopingOffsetSill;
            public float CopingOffsetHead;
            public DivisionStartPointEnum CopingStartPoint;
            public Glass Glass;
            public GrilleBarList GBList;
            public SurroundSettings SurroundSettings;
        }
        #endregion

        /// <summary>
        /// Shared joinery settings for this pattern; as a struct field it holds a copy, so changes
        /// made to a copy elsewhere do not reach it.
        /// </summary>
        public JoineryInfo JoineryI;

        /* -------------------------------*/
        private bool GetStandardNum(int GlassNum, ref int[] StdNumWide, ref int[] StdNumHigh) // Fucntion to get the Standard Number
        {
            // Both out arrays are always replaced with fresh one-element arrays holding zero, so
            // any array the caller passed is discarded and an early exit reports zero lites.
            StdNumWide = new int[1];
            StdNumHigh = new int[1];

            Question oQstn = null;
            QuestionGroup oQstnGroup;
            string strAns = null;

            // Non-sliding products take the count from a glass-size lookup; sliding products use
            // fixed counts chosen from pricing, product type and door model.
            if (window.ProductType.ToString().Contains("Sliding") == false)
            {

                // Check Active Panel StdNumber: check Size, and if not there then check Active Sidelite/AT

                oQstnGroup = window.QuestionGroups["Door Panel"];
                if (oQstnGroup != null)
                {
                    oQstn = oQstnGroup.Questions["Glass Size"];
                }

                if (oQstn != null && oQstn.Visible)
                {
                    strAns = oQstn.CurrentAnswerBackendName;
                }

                // Strings.Len returns 0 for null as well as for an empty string, so the sidelite
                // size is checked both when the door-panel question is hidden and when it is
                // missing.
                if (Strings.Len(strAns) == 0)
                {
                    oQstnGroup = window.QuestionGroups["Sidelite Panel"];
                    oQstn = null;

                    if (oQstnGroup != null)
                    {
                        oQstn = oQstnGroup.Questions["Sidelite Glass Size"];
                    }
                    if (oQstn != null && oQstn.Visible)
                    {
                        strAns = oQstn.CurrentAnswerBackendName;
                    }
                }


                if (Strings.Len(strAns) > 0)
                {
                    // The returned attribute is expected in the form wide x high; anything that
                    // does not split into exactly two parts leaves both counts at zero.
                    string tvar = window.LookupAttribute("198", "Standard", strAns, "-");

                    if (Strings.Len(tvar) > 0)
                    {
                        // Binary comparison is case-sensitive, so only a lowercase x separates the
                        // parts.
                        string[] varAry = Strings.Split(tvar, "x", -1, Microsoft.VisualBasic.CompareMethod.Binary);
                        if (varAry.Length == 2)
                        {

                            // The Typical answer is made visible as soon as the value splits into
                            // two parts, even if neither part turns out to be numeric.
                            glass[GlassNum].Questions["Grille Division Type"].Answers["Typical"].Visible = true;
                            if (Information.IsNumeric(Strings.Trim(varAry[0])))
                            {
                                // Each part is trimmed and rounded to the nearest integer, with
                                // ties going to even under Math.Round: "2.6" gives 3, while "2.5"
                                // gives 2.
                                StdNumWide[0] = Convert.ToInt32(Math.Round(Convert.ToSingle(Strings.Trim(varAry[0]))));
                            }

                            if (Information.IsNumeric(Strings.Trim(varAry[1])))
                            {
                                StdNumHigh[0] = Convert.ToInt32(Math.Round(Convert.ToSingle(Strings.Trim(varAry[1]))));
                            }
                        }
                    }
                }

            }
            else
            {

                // Pricing counts as 2016 when the pricebook value contains SLIDERUSD2016 in any
                // letter case, or the override's backend name contains 2016; if reading either
                // question throws, the flag stays false.
                bool is2016Pricing = false;
                try
                {
                    Question pbsQ = window.QuestionGroups["Unit Type"].Questions["Client Pricebook Setting"];
                    Question overrideQ = window.QuestionGroups["Unit Type"].Questions["Price List Override"];
                    if (pbsQ != null && pbsQ.CurrentStringValue.ToUpper().Contains("SLIDERUSD2016"))
                        is2016Pricing = true;
                    if (overrideQ != null && overrideQ.CurrentAnswerBackendName.Contains("2016"))
                        is2016Pricing = true;
                }
                catch (Exception exc)
                {

                }


                // Sliding units start at three wide; an awning picture with a known frame width
                // gets four once the width exceeds the cutoff for its series.
                StdNumWide[0] = 3;
                if (window.BaseProductType == ProductTypes.AwningPicture && window.Dimensions["Frame Width"] != null)
                {
                    float twScaleCutoffwidth = 0;
                    switch (window.SeriesID)
                    {
                        case 18:
                            twScaleCutoffwidth = 83.125F;
                            break;
                        default:
                            twScaleCutoffwidth = 83.375F;
                            break;
                    }
                    if (window.Dimensions["Frame Width"].Value > twScaleCutoffwidth)
                    {
                        StdNumWide[0] = 4;
                    }
                }

                try
                {
                    string SlidingType = window.QuestionGroups["Garden"].Questions["Door Model"].CurrentAnswerBackendName;
                    // The four listed door models get five high and all others six; 2016 pricing
                    // lowers each by one, to four and five.
                    if (SlidingType == "Embossed" | SlidingType == "Flat" | SlidingType == "Cambered" | SlidingType == "Round")
                    {
                        StdNumHigh[0] = 5;
                    }
                    else
                    {
                        StdNumHigh[0] = 6;
                    }

                    if (is2016Pricing)
                    {
                        if (SlidingType == "Embossed" | SlidingType == "Flat" | SlidingType == "Cambered" | SlidingType == "Round")
                        {
                            StdNumHigh[0] = 4;
                        }
                        else
                        {
                            StdNumHigh[0] = 5;
                        }
                    }
                }
                catch (Exception ex)
                {
                    // If the door-model question cannot be read, the height falls back to six,
                    // whatever the pricing flag.
                    StdNumHigh[0] = 6;
                }
            }


            try
            {
                // A grille application of 6 or 7 overrides both branches with three high by one
                // wide, so this check must stay after them.
                if (window.Grilleapp.GAI == 7 | window.Grilleapp.GAI == 6)
                {
                    StdNumHigh[0] = 3;
                    StdNumWide[0] = 1;
                }
            }
            catch (Exception ex)
            {

            }

            // Succeeds only when both counts are at least one, for example when the non-sliding
            // lookup yields no usable size.
            if (StdNumWide[0] >= 1 && StdNumHigh[0] >= 1)
            {
                return true;
            }
            else
            {
                return false;
            }


        }

        /// <summary>
        /// Returns a default JoineryInfo whatever it is given: every number is zero, every flag
        /// false, every reference null, and each enum holds its zero member, for example
        /// Equal_Daylights and Rectangle.
        /// </summary>
        private JoineryInfo GetJoineryType(ref JoineryInfo CustomJoinery, Glass oGlassRef)
        {
            JoineryInfo returnJ = new JoineryInfo();
            return returnJ;
        }

        private void ValidateGAIandGlass(ref bool[] Valid)
        {
        }
        private void SetCompanyDefaults(Glass oGlass)
        {

        }

        /// <summary>
        /// Returns null for every window and glass order.
        /// </summary>
        private object CustomReorderGlass(Window window, GlassList CurrentGlassOrder)
        {
            object returnObj = null;

            return returnObj;
        }

        /// <summary>
        /// Returns null whatever glass, window, previous bars or joinery are passed.
        /// </summary>
        private object CustomizePreviousBars(Glass oglass, Window window, GrilleBarList DefaultPrevGBs, JoineryInfo JoineryI)
        {
            object returnObj = null;

            return returnObj;
        }
    }
}
