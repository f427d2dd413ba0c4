/*
 * Defines the option enums and settings structs that describe a grille pattern's joinery, hubs,
 * spokes, scallops, offsets and component segments, along with a few hooks of the pattern class.
 * GetJoineryType is the only hook with work to do. It returns a JoineryInfo whose spoke angle type
 * depends on the window shape, with standard spoke joinery and custom specify turned on. It also
 * hides the "0" answer of the "Number of Radius Bars" question on each glass in the class's glass
 * list. The standards, validation, defaults, reorder and post-process hooks leave their inputs
 * unchanged and return false, null or nothing.
 */
using System;
using System.Collections;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using WeltaRia;
using System.Runtime.InteropServices;
namespace WeltaRia.GrillePattern
{
	public partial class GP10 : clsGrillePattern
	{
		#region "Enumerators"
		public enum DivisionType 
		{
			Equal_Daylights,
			Equal_CenterLines
		}
		public enum DivisionStartPointEnum
		{
            Daylight_Opening,
            Glass
		}
		/// <summary>
		/// Numbered 0 and 5, unlike DivisionStartPointEnum's 0 and 1, so converting between the two
		/// enums has to go by member name. Casting Daylight_Opening from DivisionStartPointEnum
		/// gives 1, which is not a member here.
		/// </summary>
		public enum InternalStartPointEnum
		{
            Glass = 0,
            Daylight_Opening = 5
		}
		public enum ClosedHubTypes
		{
			ClosedHub,
			Connector
		}
		public enum EllipticalCalculationOptions
		{
			FollowMinorRadCenterYonSprLine,
			Standard,
			RotatedPlyCurve,
            Proportion_from_Frame,
		}
		public enum CustomSpecifyDirections
		{
			LeftToRight_BottomToTop_Only,
			LeftToRight_TopToBottom_Only,
			All
		}
		public enum RoundEnum
		{
			RoundAllValues,
			OnlyRoundUnchangedValues,
            NoRound
		}
		public enum BarOrder
		{
			/// <summary>
			/// Because ScallopThenSpoke is 0, a ScallopBar made with new or left at its default has
			/// order ScallopThenSpoke, even though SpokeThenScallop is listed first.
			/// </summary>
			SpokeThenScallop = 5,
            ScallopThenSpoke = 0
		}
		public enum OvalSpokeOrientation
		{
			Normal = 0,
			AlwaysAtMjrAxis = 5,
			AlwaysAtMnrAxis = 10,
			UseSpokeConfigurationQuestion = 15
		}
		/// <summary>
		/// No member is 0, so the SpokeJoinery field of a new JoineryInfo holds an undefined value
		/// until it is assigned. Declaration order is not numeric order: Arrayed_To_Center (3)
		/// sorts before Arrayed_From_Sill (10) in any numeric comparison.
		/// </summary>
		public enum SpokeJoinery
		{
			StandardSpoke = 1,
			Array = 2,
            Arrayed_From_Sill = 10,
            Arrayed_From_Inside_Hub = 11,
            Arrayed_To_Center = 3
		}
		/// <summary>
		/// Also has no 0 member, so a new JoineryInfo starts with an undefined angle type until
		/// GetJoineryType assigns EqualAngle or EqualArchLengths.
		/// </summary>
		public enum SpokeAngleType
		{
			EqualAngle = 1,
			EqualArchLengths = 2,
            EqualArchLengthsFromCorner = 5,
            Specified = 10,
            EqualArchOnArc = 15
		}
		public enum SolidHubTypes
		{
			TrueRadius,
			Elliptical
		}
		/// <summary>
		/// WidthGreaterThanHeight is pinned to 5, so a default StaticOvalBarOrientation is
		/// HeightGreaterThanWidth.
		/// </summary>
		public enum staticOvalOrientation
		{
			HeightGreaterThanWidth,
			WidthGreaterThanHeight = 5
		}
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
		public enum ConstructionType
		{
			Miter = 0,
			LapSillThrough = 1,
			LapHeadThrough = 2,
			LapSideThrough = 3
		}
		/// <summary>
		/// None is 0, so a default CompSegment has Orientation None until a side is assigned.
		/// </summary>
		public enum CSOrientation
		{
			None = 0,
			/// <summary>
			/// The Sill
			/// </summary>
			Sill = 1,
			/// <summary>
			/// The left side
			/// </summary>
			LeftSide = 2,
			/// <summary>
			/// The Head
			/// </summary>
			Head = 3,
			/// <summary>
			/// The right side
			/// </summary>
			RightSide = 4,
			LeftStepHead = 5,
			RightStepHead = 6,
			OctagonHead = 7
		}
		/// <summary>
		/// Sunburst and Scallops take the implicit values 0 and 1, while Prairie and Ladder are
		/// pinned to 5 and 6. The PatternTypeInfo of a new JoineryInfo is therefore Sunburst.
		/// </summary>
		public enum PatternType
		{
			Sunburst,
			Scallops,
			Prairie = 5,
			Ladder =6
		}

		public enum SpecifyHubOptions
		{
			NoHubSpecify,
			StandardsOnly,
			Always
		}
		public enum CheckRailSetups
		{
			Vertical,
			Horizontal,
			VerticalAndHorizontal,
			SelectperBar
		}
		/// <summary>
		/// No member is 0, so EyebrowRadiusDivisionType in a new JoineryInfo is not a defined
		/// member, and GetJoineryType does not assign it.
		/// </summary>
		public enum RadiusDivisionType
		{
			Standard = 1,
			Parallel_To_Head = 2,
			EqualDivision = 3
		}
		public enum BringThroughOptions
		{
            MustMatch = 0,
			HorizontalVaries = 1,
			VerticalVaries = 2
		}
		public enum MatchTopEdgeDLO_ApplyUpperLitesRoundingEnum
		{
			Standard_RoundDown,
			RoundDown_at_75
		}
		public enum VerticalAlignmentOptions
		{
			Standard_True_Alignment,
			Adjusted_Alignment_For_Non_Symmetrical_Alignment = 5
		}
		public enum WideHighReference
		{
			Daylight_Opening,
            Number_Of_Bars
		}
		public enum RectangleShapeTypes
		{
			RectangleOnly,
			AllowAllShapes
		}
		/// <summary>
		/// None is 0, so a HubType field left at its default means no hub.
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
		#endregion
		/// <summary>
		/// Pairs two points with a stored distance. The DistanceBetweenPoints setter only stores
		/// the value and nothing is computed from Point1 and Point2, so whoever sets the points
		/// must also set the matching distance.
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
					return this.m_oPoint1;
				}
				set
				{
					this.m_oPoint1 = value;
				}
			}

			public Point Point2
			{
				get
				{
					return this.m_oPoint2;
				}
				set
				{
					this.m_oPoint2 = value;
				}
			}

			public float DistanceBetweenPoints
			{
				get
				{
					return this.m_fDistanceBetweenPoint;
				}
				set
				{
					this.m_fDistanceBetweenPoint = value;
				}
			}
		}


		/// <summary>
		/// As a struct, assigning or passing a JoineryInfo copies its fields, including the nested
		/// settings structs. The arrays StaticSpokeAngles, StaticOvalBars and HubWidthSpecifyValues
		/// are references, though, so copies share the same array contents.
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
			/// <summary>
			/// Null in a new JoineryInfo until an array is assigned.
			/// </summary>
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
            public baseGrilleStructure ExteriorGrilles;
            public baseGrilleStructure InteriorGrilles;
            public baseGrilleStructure InternalGrilles;
			public bool TreatOpenHubAsSplit;
            public float SpringlineBarOffset;
			public bool VertToSpringline;
			public bool LadderSpringline;
			public bool SprLineTypesVisible;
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
			/// <summary>
			/// Null in a new JoineryInfo until assigned, so readers see no hub width values by
			/// default.
			/// </summary>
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
		/// <summary>
		/// Holds two separate joinery choices: one for scallop corners and one where a scallop
		/// meets a spoke. Order decides which of the two bar kinds comes first.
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
		public struct ScallopPoint
		{
			public float Barangle;
			public float x;
			public float y;
		}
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
		/// StartPoint and EndPoint are System.Drawing.Point, whose X and Y are integers, while
		/// CompLength and the angles are double. Segment end positions therefore hold whole units
		/// only.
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
		/// Two integer-coordinate corner points bounding a radius segment.
		/// </summary>
		public struct RadiusBox
		{
			public Point StartPoint;
			public Point EndPoint;
		}
		/// <summary>
		/// Segs is null in a default value, and each StaticSeg carries its own float BarNumber
		/// alongside this int BarNum.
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
		public struct PrairieSetup
		{
			public float PrairieSize;
			public float MinPrairieSize;
		}
		/// <summary>
		/// alQTS is an untyped ArrayList that is null until created, so items must be cast when
		/// read.
		/// </summary>
		public struct QtsQuestionList
		{
			public System.Collections.ArrayList alQTS;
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
		/// <summary>
		/// Its SurroundSettings is a separate copy from the SurroundSettings held directly in
		/// JoineryInfo, so changing one does not change the other.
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
		#region Joinery
		/// <summary>
		/// Builds a fresh JoineryInfo rather than reading stored settings. It sets only
		/// SpokeAngleType, SpokeJoinery and CustomSpecifyValid, so every other field is false,
		/// zero, null or the enum member numbered 0. Because the struct is returned by value, later
		/// edits to the result do not affect any other copy.
		/// </summary>
		private JoineryInfo GetJoineryType(Glass oGlass)
		{
            JoineryInfo JoineryI = new JoineryInfo();
			JoineryI.SpokeAngleType = SpokeAngleType.EqualAngle;
			// The three tests use the non-short-circuit | operator, so all comparisons run. The
			// result is true when the window is any one of the three shapes, for example a
			// Trimmed_Gothic window gets EqualArchLengths.
			if (window.WindowType == WindowTypes.Circle_Head | window.WindowType == WindowTypes.Four_Side_Gothic_Head | window.WindowType == WindowTypes.Trimmed_Gothic)
			{
				JoineryI.SpokeAngleType = SpokeAngleType.EqualArchLengths;
			}
			JoineryI.SpokeJoinery = SpokeJoinery.StandardSpoke;
			JoineryI.CustomSpecifyValid = true;

			Glass oGlass1;
			// The explicit cast requires the glass field to be an ArrayList; a value of another
			// type throws InvalidCastException before the loop starts.
			foreach (Glass oGlass1_loopVariable in (ArrayList)glass)
			{
                oGlass1 = oGlass1_loopVariable;
                // Hides the zero choice on every glass in the list, not just the oGlass argument,
                // so all lites lose that answer each time this method runs.
                oGlass1.Questions["Number of Radius Bars"].Answers["0"].Visible = false;
			}
			return JoineryI;
		}
		#endregion
		#region "Count Program"
		/// <summary>
		/// Always returns false and assigns none of its ref parameters. The counts, hub type and
		/// strings the caller passes in come back unchanged.
		/// </summary>
		private bool SetSunburstStandards(Glass oGlass, ref int NumWide, ref int NumHigh, ref int NumRadius, ref int NumSpokes, ref HubType HubType, [Optional, DefaultParameterValue("")] ref string SpokeConfig, [Optional, DefaultParameterValue("Top & Bottom")] ref string HorizontalBars, [Optional, DefaultParameterValue("")] ref string StdRadiusType, [Optional, DefaultParameterValue("")] ref string strAdditionalRectOptions)
		{
			bool done = false;
			return done;
		}

		private void ValidateGAIandGlass()
		{
		}
		/// <summary>
		/// Has an empty body, so calling it changes neither the glass nor the pattern.
		/// </summary>
		private void SetCompanyDefaults(Glass oGlass)
		{
        }
		#endregion
		#region "Pre-Process"
		/// <summary>
		/// Returns null without reading window or CurrentGlassOrder.
		/// </summary>
		private object CustomReorderGlass(Window window, GlassList CurrentGlassOrder)
		{
			object t = null;
			return t;
		}
		#endregion
		#region "PostProcess"
		
		/// <summary>
		/// Returns null; the previous bars are not read or changed, and JoineryI arrives as a copy,
		/// so the caller's struct stays as it was.
		/// </summary>
		private object CustomizePreviousBars(Glass oglass, Window window, GrilleBarList DefaultPrevGBs, JoineryInfo JoineryI)
		{
			object total = null;

            return total;
		}
		public struct AnswerStructure
		{
			public string Name;
			public bool Visible;
			public float FloatValue;
		}
		/// <summary>
		/// Answers is an untyped ArrayList that is null in a default QuestionStructure, so entries
		/// need a cast, presumably to AnswerStructure, once it is filled.
		/// </summary>
		public struct QuestionStructure
		{
			public string Name;
			public QuestionTypes QuestionType;
			public bool Visible;
			public ArrayList Answers;
		}
		#endregion
	}
}
