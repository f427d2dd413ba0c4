/*
 * Declares the option enums and value-type settings structs that a GP11 grille pattern works with,
 * covering joinery, grilles, surrounds, hubs, scallops, static ovals, composite segments and point
 * comparisons, plus a few private helpers. GetJoineryType builds a fresh JoineryInfo and chooses
 * its spoke angle rule from the window type. GetCompanyMaximums narrows the visible "Number of
 * Spokes" answers by glass shape and keeps the current answer among the visible ones.
 * SetSunburstStandards hands the standard-grille lookup to LibraryObject when one exists and
 * returns false otherwise. The remaining helpers have empty bodies or always return null.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic.CompilerServices;
using ZALDETIA.CommonLibrary;
using WeltaRia.GrillePattern;

namespace WeltaRia.GrillePattern
{
    #region GP11

    public partial class GP11 : clsGrillePattern
    {
        #region GP11 Specific Enumerations

        /// <summary>
        /// Values are spelled out, so a cast to or from int gives exactly 0, 1 or 2; keep these
        /// numbers if members are added or reordered.
        /// </summary>
        public enum BringThroughOptions 
		{
			MustMatch = 0,
			HorizontalVaries = 1,
			VerticalVaries = 2
		}

		/// <summary>
		/// Miter is 0, so every ConstructionType field in a newly created CompSettings reads as
		/// Miter until it is assigned.
		/// </summary>
		public enum ConstructionType 
		{
			Miter = 0,
			LapSillThrough = 1,
			LapHeadThrough = 2,
			LapSideThrough = 3
		}

		/// <summary>
		/// Only 0 and 5 are named, so an int cast to BarOrder that is neither value matches no
		/// member; a new ScallopBar starts with ScallopThenSpoke.
		/// </summary>
		public enum BarOrder 
		{
			ScallopThenSpoke = 0,
			SpokeThenScallop = 5
		}

		/// <summary>
		/// ClosedHub is 0, so a new JoineryInfo reports ClosedHub until ClosedHubType is set.
		/// </summary>
		public enum ClosedHubTypes 
		{
			ClosedHub = 0,
			Connector = 1
		}


        
		#region Joinery Info

		/// <summary>
		/// A mutable value type, so passing or returning it copies every field, and a change made
		/// to one copy never reaches another. The array fields (StaticSpokeAngles, StaticOvalBars,
		/// HubWidthSpecifyValues) are references, however, so copies share those arrays and element
		/// edits show through all of them.
		/// </summary>
		public struct JoineryInfo 
		{
			public ScallopBar ScallopJoinery;
			public PatternType PatternTypeInfo;
			public bool AlternatingSpokesValid;
			public bool CenterVerticalContinuous;

			public bool ScallopConfigValid;

			public PrairieSetup PrairieConfig;

			public float SPO;
			public float SPOx;
			public float APO;
			public float APOx;

			public float Radius_Center_Point_Offset;
			public float Radius_Center_Point_Offset_Y;
			public float Arrayed_From_Inside_Hub_DLO_Offset;

			public SpokeJoinery SpokeJoinery;
			public float SpokeJoineryStemWidth;
			public SpokeAngleType SpokeAngleType;
			public OvalSpokeOrientation OvalSpokes;
			public bool DoNotDrawSpokes;
			public bool NoSpokesValid;
			public double[] StaticSpokeAngles;

			public bool OpenHub2Valid;

			public bool MinorRadCenterYonSprLine;
			public EllipticalCalculationOptions EllipticalCalculationMethod;
			public float EllipticalCalculation_Proportion_Offset;
			public float SmallOpenHubRadius;
			public SolidHubSettings SolidhubSettings;
			public float InternalBarThickness;
			public bool InternalDrawn2InsideSpacer;
			public float InternalInsideSpacerOffset;
			public InternalStartPointEnum InternalSpacerOffsetPoint;

			/// <summary>
			/// These are structs held by value, so changing a local copy of one leaves this
			/// JoineryInfo unchanged until the whole struct is assigned back.
			/// </summary>
			public baseGrilleStructure ExteriorGrilles;
			public baseGrilleStructure InteriorGrilles;
			public baseGrilleStructure InternalGrilles;

			public bool TreatOpenHubAsSplit;
			public float SpringlineBarOffset;

			public bool VertToSpringline;
			public bool LadderSpringline;
			public bool SprLineTypesVisible;

			/// <summary>
			/// RadiusDivisionType numbering starts at 1, so in a new JoineryInfo this field holds
			/// 0, which matches no named member until it is set.
			/// </summary>
			public RadiusDivisionType EyebrowRadiusDivisionType;
			public float EyebrowMultiplier;
			public float EllipseMultiplier;
			public float MinEyebrowRadiusRise;

			public bool EllipticalBarValid;
			public bool UseStaticOvalBars;
			public bool UseStaticOvalSolidHubs;
			public staticOvalOrientation StaticOvalBarOrientation;
			public StaticOvalBars[] StaticOvalBars;

			public DivisionType DivisionType;
			public DivisionStartPointEnum DivisionStartPoint;
			public float LightSpeedHeightOffset;
			public float LightSpeedWidthOffset;

			public ClosedHubTypes ClosedHubType;
			public WideHighReference WideHighReference;
			public SurroundSettings SurroundSettings;

			public bool CustomSpecifyValid;
			public RoundEnum CustomSpecifyRounding;
			public bool TESTINGCustomSpecify;
			public bool AlwaysUseCustomSpecify;
			public CustomSpecifyDirections CustomSpecifyDirectionApplicable;
			public SpecifyHubOptions SpecifyHubWidth;
			public float[] HubWidthSpecifyValues;
			
			public bool LockMultiDLODivisionType;

			public bool LowerRectangleYes_NoValid;
			public float LowerRectangleMinimumDLOLegHeight;
			public bool UnlockLowerPattern;
			public bool Door;
			public bool ReorderGlass;
			public BringThroughOptions BringThroughOption;
			public bool MatchTopEdgeDLO;
			public float MatchDLOOffset;
			public MatchTopEdgeDLO_ApplyUpperLitesRoundingEnum MatchTopEdgeDLO_ApplyUpperLitesRounding;

			public VerticalAlignmentOptions VerticalAlignment;
			public bool EllipseRotatedPlycurve;
			public bool EllipseAsEyebrowSpokeAngle;
			public float EllipseCenterYDropDistance;

			public bool RoundBarXLocationsfromGlass;
			public bool RoundBarYLocationsfromGlass;
			public float RoundBarLocationsTolerance;
			public float MinimumSpokeAngle;
			public bool QtrRoundSpokeToDO;
			public bool SillSupport;
			public int NumberOfHubDivisions;
			public TDLSettingsStructure TDLSettings;

			public bool RectangleAppliedasSunburst;
			public float RectangleAppliedasSunburst_OutSideRadiusDrop;
			public float RectangleAppliedasSunburst_OutsideRadiusOffset_at_Side;

            public float CheckrailThickness;
			public CheckRailSetups CheckrailSetup;
            public bool HasCheckrail;
            public float InternalBarThickness_Checkrail;
		}

		#endregion

		#region Grill Structures
        /// <summary>
        /// SurroundSettings is a nested struct, so copying a baseGrilleStructure also copies its
        /// surround values rather than sharing them.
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

		#region Surround Settings Struct

		/// <summary>
		/// In a new instance HasSurround is false and every offset and width is 0.
		/// </summary>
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

		#endregion

		#region Solid Hub Settings Structure

		public struct SolidHubSettings 
		{
			public bool CustomSpecifySolidHubValid;
			public float SolidHubRadius;
			public bool SolidHubValid;
			public float SolidHubMjrRadius;
			public float SolidHubMnrRadius;
			public float SolidHubWidth;
			public float SolidHubHeight;
			public float SolidHubOffsetFromDO;
			public float SolidHubXOffsetFromDO;
			public bool SolidHubEqualDO;
			public bool SolidHubEqualDOwithNoLowerOnly;
			public SolidHubTypes SolidHubType;
			public bool SplitSolidHubValid;
            public bool MultiRadiusValid;
            public bool NoInternalSolidHub;
            
		}

		#endregion

		#region Scallop Struct

		/// <summary>
		/// The numbers have gaps (0, 2, 4, 5, 7, 10, 15), so only these exact ints convert to a
		/// named member; keep them fixed when editing.
		/// </summary>
		public enum ScallopJoinery
		{
			Centered = 0,
			LappedToSpoke = 2,
			LappedToSill = 4,
			LappedToHead = 5,
			TwoCutCentered = 7,
			OneCutSide = 10,
			OneCutSill = 15
		}

		/// <summary>
		/// ScallopStruct is embedded by value, so each ScallopBar carries its own grille settings,
		/// separate from the exterior, interior and internal ones in JoineryInfo.
		/// </summary>
		public struct ScallopBar 
		{
			public ScallopJoinery ScallopCorner;
			public ScallopJoinery ScallopToSpoke;
			public float ScallopDistFromDLO;
			public float RadiusToRadiusMin;
			public float RadiusToRadiusMinDefault;
			public float MaxArc;
			public float MinArc;
			public BarOrder order;
			public baseGrilleStructure ScallopStruct;
		}

		#endregion

		#region scallop Point Struct

		public struct ScallopPoint 
		{
			public float Barangle;
			public float x;
			public float y;
		}

		#endregion

		#region PrairieSetup

		public struct PrairieSetup 
		{
			public float PrairieSize;
			public float MinPrairieSize;
		}

		#endregion

		#region StaticOvals

		/// <summary>
		/// Segs is null in a new instance and must be assigned before it is indexed.
		/// </summary>
		public struct StaticOvalBars 
		{
			public int BarNum;
			public StaticSeg[] Segs;
		}

		public struct StaticSeg 
		{
			public float Radius;
			public float XOffset;
			public float Yoffset;
			public float SweepAngle;
			public float BarNumber;
		}

		#endregion

		#region TDLSettings

		public struct TDLSettingsStructure 
		{
			public bool HasTDLGlass;
			public float TDLGlassOffsetfromGlass;
			public float TDLGlassOffsetfromCLGrille;
		}

		#endregion

		#endregion

		#region Segment Structures
        /// <summary>
        /// No explicit values, so the members take 0, 1 and 2 in declaration order; reordering them
        /// changes what a stored int means.
        /// </summary>
        public enum CustomSpecifyDirections
        {
            LeftToRight_BottomToTop_Only,
            LeftToRight_TopToBottom_Only,
            All
        }

        public enum RoundEnum
        {
            RoundAllValues,  //Round Everything
            OnlyRoundUnchangedValues,  //Only round values that are not changing
            NoRound
        }

        /// <summary>
        /// Only 0 and 5 are named, so HeightGreaterThanWidth is the default in a new JoineryInfo.
        /// </summary>
        public enum staticOvalOrientation
        {
            HeightGreaterThanWidth = 0,
            WidthGreaterThanHeight = 5
        }

        public enum WideHighReference
        {
            Daylight_Opening = 0,
            Number_Of_Bars = 1
        }

        /// <summary>
        /// After None = 0 the members number upward in declaration order, e.g. Sill is 1, Head is 3
        /// and OctagonHead is 7, so inserting a member shifts every later number.
        /// </summary>
        public enum CSOrientation
        {
            None = 0,
            Sill,
            LeftSide,
            Head,
            RightSide,
            LeftStepHead,
            RightStepHead,
            OctagonHead
        }

        /// <summary>
        /// Starts at 1 with no zero member, so a default instance of this enum is not one of these
        /// names.
        /// </summary>
        public enum RadiusDivisionType
        {
            Standard = 1,
            Parallel_To_Head = 2,
            EqualDivision = 3
        }

        /// <summary>
        /// Glass is 1 here but 0 in InternalStartPointEnum, and Daylight_Opening is 0 here but 5
        /// there, so converting between the two through int does not keep the member name.
        /// </summary>
        public enum DivisionStartPointEnum
        {
            Daylight_Opening = 0,
            Glass = 1
        }

        public enum InternalStartPointEnum
        {
            Glass = 0,
            Daylight_Opening = 5
        }

        public enum VerticalAlignmentOptions
        {
            Standard_True_Alignment = 0,
            Adjusted_Alignment_For_Non_Symmetrical_Alignment = 5
        }

        public enum RectangleShapeTypes
        {
            RectangleOnly,
            AllowAllShapes
        }

        public enum MatchTopEdgeDLO_ApplyUpperLitesRoundingEnum
        {
            Standard_RoundDown,
            RoundDown_at_75
        }
        #region Enums

        #region Division Enums
        public enum DivisionType
        {
            Equal_Daylights = 0,
            Equal_CenterLines = 1
        }

        #endregion

        #region Spoke Enums
        /// <summary>
        /// No member has value 0; GetJoineryType sets StandardSpoke explicitly so a fresh
        /// JoineryInfo does not carry an unnamed 0.
        /// </summary>
        public enum SpokeJoinery
        {
            StandardSpoke = 1,
            Array = 2,
            Arrayed_To_Center = 3,
            Arrayed_From_Sill = 10,
            Arrayed_From_Inside_Hub = 11
        }

        /// <summary>
        /// Also lacks a 0 member; GetJoineryType assigns either EqualArchLengths or EqualAngle on
        /// every path.
        /// </summary>
        public enum SpokeAngleType
        {
            EqualAngle = 1,
            EqualArchLengths = 2,
            EqualArchLengthsFromCorner = 5,
            Specified = 10,
            EqualArchOnArc = 15
        }
        #endregion

        #region Hub Enums

        /// <summary>
        /// None is 0, so an unset HubType reads as None.
        /// </summary>
        public enum HubType
        {
            None = 0,
            OpenHub = 1,
            SplitHub = 2,
            SolidHub = 3,
            SplitHubWithSolidHub = 4,
            SmallOpenHub = 5
        }

        public enum SolidHubTypes
        {
            TrueRadius = 0,
            Elliptical = 1
        }

        public enum SpecifyHubOptions
        {
            NoHubSpecify,
            StandardsOnly,
            Always
        }
        #endregion

        #region Pattern Type Enums
        /// <summary>
        /// Values jump from 1 to 5, so Sunburst (0) is the default and ints 2 to 4 name nothing.
        /// </summary>
        public enum PatternType
        {
            Sunburst = 0,
            Scallops = 1,
            Prairie = 5,
            Ladder = 6
        }

        #endregion

        #region Ellipse Enums
        public enum EllipticalCalculationOptions
        {
            FollowMinorRadCenterYonSprLine = 0,
            Standard = 1,
            RotatedPlyCurve = 2,
            Proportion_from_Frame = 3
        }

        public enum OvalSpokeOrientation
        {
            Normal = 0,
            AlwaysAtMjrAxis = 5,
            AlwaysAtMnrAxis = 10,
            UseSpokeConfigurationQuestion = 15
        }

        #endregion

        /// <summary>
        /// Implicit numbering from 0, so a new JoineryInfo has CheckrailSetup equal to Vertical.
        /// </summary>
        public enum CheckRailSetups
        {
            Vertical,
            Horizontal,
            VerticalAndHorizontal,
            SelectperBar
        }
        #endregion
		/// <summary>
		/// Plain holder of per-edge offsets (O), thicknesses (T) and per-edge construction choices;
		/// every float starts at 0 and every ConstructionType starts at Miter.
		/// </summary>
		public struct CompSettings
		{
			// Polygon offsets
			public float SillO;
			public float SideO;
			public float LeftSideO;
			public float RightSideO;
			public float HeadO;
			// Square Thicknesses
			public float SillT;
			public float SideT;
			public float LeftSideT;
			public float RightSideT;
			public float HeadT;

			// Construction Options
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
		/// Holds both a line segment and a radius segment along with cut angles, points and overall
		/// extents; in a new instance every number is 0 and every enum is its 0 member, including
		/// CSOrientation.None.
		/// </summary>
		public struct CompSegment
		{

			// Composite Segment Info //
			public SegmentList SegList;
			public ISegment Seg;
			public CSOrientation Orientation;

			// Line Segment Info
			public LineSegment LineSeg;

			// Radius Segment Info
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

		public struct RadiusBox
		{
			public Point StartPoint;
			public Point EndPoint;
		}
		#endregion

		#region Struct for Compare Points
		/// <summary>
		/// DistanceBetweenPoints is a stored value, not computed from Point1 and Point2, so
		/// changing either point leaves it stale until it is set again.
		/// </summary>
		private struct ComparePoint
		{
			private Point m_oPoint1;
			private Point m_oPoint2;
			private float m_fDistanceBetweenPoint;

			public Point Point1
			{
				get
				{
					return m_oPoint1;
				}
				set
				{
					m_oPoint1 = value;
				}
			}

			public Point Point2
			{
				get
				{
					return m_oPoint2;
				}
				set
				{
					m_oPoint2 = value;
				}
			}

			public float DistanceBetweenPoints
			{
				get
				{
					return m_fDistanceBetweenPoint;
				}
				set
				{
					m_fDistanceBetweenPoint = value;
				}
			}
		}
		#endregion

        #region Getting Maximums
		/// <summary>
		/// Only the "Number of Spokes" question is touched; despite the parameters, no maximum is
		/// derived from the answers.
		/// </summary>
		private void GetCompanyMaximums(Glass oGlass, ref int NumberWide, ref int NumberHigh, ref int NumberOfRadiusBars)
		{
			// NumberWide and NumberHigh leave as -1 on every path, while NumberOfRadiusBars is
			// reset to 0 just below, so its -1 never reaches the caller.
			NumberWide = -1;
			NumberHigh = -1;
			NumberOfRadiusBars = -1;

			NumberOfRadiusBars = 0;

			Answer oAnswer;
			float fValue;

			Question oQ = oGlass.Questions["Number of Spokes"];
			// When the question is not visible, neither its answers nor its current answer are
			// changed.
			if (oQ.Visible)
			{
				oQ.HideAllAnswers();

				// The switch only ever sets Visible to true; shapes with no case here end with no
				// answer made visible by this method.
				switch (oGlass.GlassShape)
				{
				//Quarter Rounds                
				case WindowTypes.sdlQuarter_Round_Straight_Sides_Diamond:
				case WindowTypes.sdlQuarter_Round_Diamond:
					foreach (Answer oAnswer_loopVariable in oQ.Answers)
					{
						oAnswer = oAnswer_loopVariable;
						fValue = oAnswer.FloatValue;
						// The test uses exact float equality, so an answer of 2.5 or 8.0001 stays
						// hidden; whole values 1 to 8 are shown.
						if (fValue == 1 || fValue == 2 || fValue == 3 || fValue == 4 || fValue == 5 || fValue == 6 || fValue == 7 || fValue == 8)
						{
							oAnswer.Visible = true;
						}
					}
					break;
				//Half Rounds
				case WindowTypes.sdlHalf_Round_Top:
				case WindowTypes.sdlHalf_Round_Bottom:
					foreach (Answer oAnswer_loopVariable in oQ.Answers)
					{
						oAnswer = oAnswer_loopVariable;
						fValue = oAnswer.FloatValue;
						if (fValue == 1 || fValue == 2 || fValue == 3 || fValue == 4 || fValue == 5 || fValue == 6 || fValue == 7 || fValue == 8)
						{
							oAnswer.Visible = true;
						}
					}
					break;
				//Tall Top Radius
				case WindowTypes.sdlTall_Top_Radius_Diamond:
				// Tall top radius shapes allow only 4, 6 and 8; with answers 3, 4, 5 and 6, only 4
				// and 6 become visible.
				case WindowTypes.sdlTall_Top_Radius_Straight_Sides_Diamond:
					foreach (Answer oAnswer_loopVariable in oQ.Answers)
					{
						oAnswer = oAnswer_loopVariable;
						fValue = oAnswer.FloatValue;
						if (fValue == 4 || fValue == 6 || fValue == 8)
						{
							oAnswer.Visible = true;
						}
					}
					break;
				//Semi Circles and Top Bottom Semi Circles
				case WindowTypes.sdlSemi_Circle:
				case WindowTypes.sdlTop_Bottom_Semi_Circle:
					foreach (Answer oAnswer_loopVariable in oQ.Answers)
					{
						oAnswer = oAnswer_loopVariable;
						fValue = oAnswer.FloatValue;
						if (fValue == 1 || fValue == 2 || fValue == 3 || fValue == 4 || fValue == 5 || fValue == 6 || fValue == 7 || fValue == 8)
						{
							oAnswer.Visible = true;
						}
					}
					break;
				//Sunbursts and Rect Straight Side Diamond
				case WindowTypes.sdlSunburst:
				case WindowTypes.sdlSunburst_Straight_Sides:
					foreach (Answer oAnswer_loopVariable in oQ.Answers)
					{
						oAnswer = oAnswer_loopVariable;
						fValue = oAnswer.FloatValue;
						if (fValue == 1 || fValue == 2 || fValue == 3 || fValue == 4 || fValue == 5 || fValue == 6 || fValue == 7 || fValue == 8)
						{
							oAnswer.Visible = true;
						}
					}
					break;
				//Arches
				case WindowTypes.sdlArch:
					foreach (Answer oAnswer_loopVariable in oQ.Answers)
					{
						oAnswer = oAnswer_loopVariable;
						fValue = oAnswer.FloatValue;
						if (fValue == 1 || fValue == 2 || fValue == 3 || fValue == 4 || fValue == 5 || fValue == 6 || fValue == 7 || fValue == 8)
						{
							oAnswer.Visible = true;
						}
					}
					break;
				//Straight Side Arches, Gothics, Quarter Ellipse and Eyebrow
				case WindowTypes.sdlArch_Straight_Sides:
				case WindowTypes.sdlGothic_With_Tracery:
				case WindowTypes.sdlGothic_Top_with_Squares:
				case WindowTypes.sdlQuarter_Ellipse:
				case WindowTypes.sdlEyebrow:
					foreach (Answer oAnswer_loopVariable in oQ.Answers)
					{
						oAnswer = oAnswer_loopVariable;
						fValue = oAnswer.FloatValue;
						if (fValue == 1 || fValue == 2 || fValue == 3 || fValue == 4 || fValue == 5 || fValue == 6 || fValue == 7 || fValue == 8)
						{
							oAnswer.Visible = true;
						}
					}
					break;
				}     
				// Looks up the current answer again by its BackendName so its Visible flag
				// reflects the changes made above.
				oAnswer = oQ.Answers[oQ.CurrentAnswer.BackendName];
				//You still need to verify that the current answer is visible
				//because you hid answers above.  If the Current answer isn't visible, set
				//the first one that is

				if (oAnswer.Visible == false)
				{
					// Picks the first visible answer in collection order, e.g. if 5 was current on
					// a tall top radius and 4 comes first, 4 becomes current; if none are visible,
					// CurrentAnswer stays as it was.
					foreach (Answer oAnswer_loopVariable in oQ.Answers)
					{
						oAnswer = oAnswer_loopVariable;
						if (oAnswer.Visible)
						{
							oQ.CurrentAnswer = oAnswer;
							return;
						}
					}
				}
			}
		}
        #endregion

        #region Joinery and Grille
		/// <summary>
		/// Returns a new JoineryInfo with only SpokeJoinery, SpokeAngleType, SPO and
		/// InternalBarThickness set; every other field keeps its default of false, 0, null or the
		/// enum's 0 value.
		/// </summary>
		private JoineryInfo GetJoineryType(Glass oGlass)
		{

			float ExtBarThickness;
			float SPO;
			WindowTypes gProduct =base.window.WindowType;

			if (base.window.Dimensions["Frame Radius Point Offset"] != null)
			{
				SPO = (float) base.window.Dimensions["Frame Radius Point Offset"].Value;
			}

			ExtBarThickness = Grilleapp.BarThickness;

			JoineryInfo oJoinery = new JoineryInfo();
			oJoinery.SpokeJoinery = SpokeJoinery.StandardSpoke;			

			// Half rounds, quarter rounds and semicircles (six window types) get EqualArchLengths;
			// every other window type falls to EqualAngle.
			switch (gProduct)
			{
			case WindowTypes.sdlHalf_Round_Top:
				oJoinery.SpokeAngleType = SpokeAngleType.EqualArchLengths;
				break;
			case WindowTypes.sdlHalf_Round_Bottom:
				oJoinery.SpokeAngleType = SpokeAngleType.EqualArchLengths;
				break;
			case WindowTypes.sdlQuarter_Round_Straight_Sides_Diamond:
				oJoinery.SpokeAngleType = SpokeAngleType.EqualArchLengths;
				break;
			case WindowTypes.sdlQuarter_Round_Diamond:
				oJoinery.SpokeAngleType = SpokeAngleType.EqualArchLengths;
				break;
			case WindowTypes.sdlSemi_Circle:
				oJoinery.SpokeAngleType = SpokeAngleType.EqualArchLengths;
				break;
			case WindowTypes.sdlTop_Bottom_Semi_Circle:
				oJoinery.SpokeAngleType = SpokeAngleType.EqualArchLengths;
				break;
			default:
				oJoinery.SpokeAngleType = SpokeAngleType.EqualAngle;
				break;
			}
			// SPO in the result is always 0, whatever the frame radius point offset dimension
			// holds.
			oJoinery.SPO = 0;
			// InternalBarThickness is set to -1 here rather than left at the struct default of 0.
			oJoinery.InternalBarThickness = -1;
			return oJoinery;
		}

        #endregion

        #region Sunburst Standards
		/// <summary>
		/// The result comes only from the library function, which receives this pattern and the
		/// index of oGlass in glass. This method never assigns its ref parameters, so they return
		/// holding whatever the caller passed or the optional defaults.
		/// </summary>
		private bool SetSunburstStandards(Glass oGlass, ref int NumWide, ref int NumHigh, ref int NumRadius, ref int NumSpokes, ref HubType HubType, [Optional, DefaultParameterValue("")] ref string SpokeConfig, [Optional, DefaultParameterValue("Top & Bottom")] ref string HorizontalBars, [Optional, DefaultParameterValue("")] ref string StdRadiusType, [Optional, DefaultParameterValue("")] ref string strAdditionalRectOptions)
		{
			//--'------------------------------------------------------------------
			//--'   Purpose: To allow the user to judge if a standard grille exists
			//--'            for a specific Glass/grille
			//--'     Input: Glass to check, output parameters
			//--'    Output: Boolean - True if standard exists
			//--'            Parameters gets filled in with the correct values if 
			//--'                a specific standard exists, number wide (NumWide), 
			//--'                number high (NumHigh), 
			//--'                number of radius bars (NumRadius bars), 
			//--'                hub type, spoke type (regular is stored as empty string), 
			//--'                horizontal configuration( normal is stored as empty string),
			//--'                radius type(normal for empty string), 
			//--'------------------------------------------------------------------
			if (!(LibraryObject == null))
			{
				// Conversions.ToBoolean turns the library's object result into a bool using Visual
				// Basic conversion rules.
				return Conversions.ToBoolean(LibraryObject.RunFunction("GetGrillePatternStandardNum", new object[] { this, glass.IndexOf(oGlass) }));
			}
			else
			{
				// With no LibraryObject, no standard is reported and the ref arguments are left as
				// they were.
				return false;
			}
		}
        #endregion

        #region Misc Functions

		#region Company Specific Calculations


		/// <summary>
		/// Has an empty body, so calling it has no effect.
		/// </summary>
		private void ValidateGAIandGlass()
		{
		}

		/// <summary>
		/// Has an empty body; oGlass is not read and nothing is changed.
		/// </summary>
		private void SetCompanyDefaults(Glass oGlass)
		{
			
		}

        	#region CustomReorderGlass

		/// <summary>
		/// Always returns null, so any caller must handle a null result in place of a reordered
		/// list.
		/// </summary>
		private object CustomReorderGlass(Window window, GlassList CurrentGlassOrder)
		{
			return null;
		}


		#region CustomizePreviousBars
		/// <summary>
		/// Always returns null regardless of its arguments; DefaultPrevGBs is neither changed nor
		/// returned.
		/// </summary>
		private object CustomizePreviousBars(Glass oglass, Window window, GrilleBarList DefaultPrevGBs, JoineryInfo JoineryI)
		{
			return null;
		}
		#endregion
        	#endregion
		#endregion
        #endregion
	}
	#endregion
}
