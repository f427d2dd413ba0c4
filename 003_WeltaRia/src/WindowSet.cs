using System;
using System.Collections;
using System.Linq;
using System.Security;
using System.Drawing;

using ZALDETIA.CommonLibrary;
using WeltaRia.Data;
using DorroTo.RenderControl;

namespace WeltaRia
{
	public partial class Windowset : AWindowset
	{
        public delegate void OnWindowAddedHandler();

        // Events
        public event OnWindowAddedHandler WindowAdded;
        public event OnHMullAddedHandler HMullAdded;
        public event OnFillWindowsHandler FillWindowsRan;

        /// <summary>
        /// Dimension Name detailing where the width can be referenced
        /// </summary>
        private string m_sWidthDimensionName;
        /// <summary>
        /// Dimension Name detailing where the height can be referenced
        /// </summary>
        private string m_sHeightDimensionName;

		#region Private Members


		private GridPositionList gridpositions;
		private bool bDebugMode = false;
		private string m_sMoniker;
		private const int SerializationVersion = 2;
		private static int SerializationStandardVersion = 1;
		private ParadigmPerformanceList ppl;
		private Hashtable m_ahPropertyBag;

		private CommonList oParentCommon;
		private WrappingList oParentWrapping;
		private AWindowGroup oParentWindowGroup;

		private ParadigmPlusAppConfig m_oParadigmPlusAppConfig;

		private bool bShowStartXInDec = false;
		private bool bShowStartYInDec = false;
		private int wsid = 0;
		///<summary>
		/// Version 2 of Tree Departmentalization provides overall unique identifiers for windowsets.</summary>
		private int m_iTreeID;
		private int[] m_iTreeParentIDs;
		private int m_iTokenID = 0;

		//set of all the Hidden and non-hidden WindowsetStandardGroups
		private ZALDETIAArrayList alHiddenWindowsetStandardGroups;

		// HMulls and VMulls are now dynamically generated based on the window positions
		// leftmull and rightmull remain because they may or may not be generated
		// mull may still be addded if there are custom mulls.
		private MullList leftmulls;
		private MullList rightmulls;

		#region Hide Mull fields used to complete Factory mulling xfer

		private bool m_bHideHorizontalFactoryMull;
		private bool m_bHideVerticalFactoryMull;
		private bool m_bHideVerticalFieldMull;
		private bool m_bHideHorizontalFieldMull;

		#endregion

		private bool bTipToTipSashOpeningVisible;
		private bool bTipToTipGlassVisible;
		private bool bTipToTipInsideJambVisible;
		private bool bTipToTipScreenVisible;
		private bool bTipToTipGrilleVisible;
		private bool bTipToTipUpperSashOnlyVisible;
		private bool bTipToTipLowerSashOnlyVisible;


		private bool bOverrideStandard = false;
		private string sOverriddenStandardName;
		private bool bLoadingWindowset = false;
		private bool bCustomMulling = false;
		private bool bCustomMullsAdded = false;
		private bool bMullsDefineStandard = false;
		

		private bool bTipToTipVisible;
        private AWindowset oXOffSetRef;
		private bool bXOffSetOverRide;
		private bool bYOffSetOverRide;
        private MirrorMullTypes eDefaultMirrorMullType;


		private bool stackable;
		private bool bGrowSize;

		// For Context-Sensitive Subcomponent menu
		private FacingTypes facing = FacingTypes.Interior;
		
		// Fields to support Custom Field Mulls

        private MullList vmulls;

		private MullList hmullscustom;

		private TipToTipTypes eTipToTipType = TipToTipTypes.None;

		private ProductTypes m_iProductType = ProductTypes.NotSpecified;
		private ProductTypes m_iBaseProductType = ProductTypes.NotSpecified;
		private ProductConfigurations m_iProductConfiguration = ProductConfigurations.NotSpecified;
		private WindowTypes m_iShape = WindowTypes.NotSet;

		private string m_sProductTypeOverridden = null;
		private string m_sBaseProductTypeOverridden = null;
		private string m_sProductConfigurationOverridden = null;
		private string m_sShapeOverridden = null;
		private string m_sSeriesNameOverridden = null;

		private int m_iSeriesID = 0;
        private string m_sSeriesName = String.Empty;
		private string m_sShortDescription = String.Empty;

		

		private WindowObjectTypes m_iObjectType = WindowObjectTypes.Normal;

		private QuestionList layoutQuestions;
        private UpdateLayoutQuestionList m_updateLayoutQuestionList;

		private QuestionGroupList commonQuestions;
		private DimensionList commonDimensions;
		private GrilleAppList commonGrilleApps;
		private AGrilleApp currentCommonGrilleApp;
		private GrillePatternList commonGrillePatterns;
		private AGrillePattern currentCommonGrillePattern;

		private ClientInfo oClientInfo;

		private float baseprice;
		private bool bKeepGrowVisible;
		private SystemSettingList systemsettings;

		private bool bHideAlignedWithMull;
		private bool bHideCommonFrameMull;
		private bool bAlwaysMirrorMulls;

		private DimensionList dimensions;
		
		private WeltaRia.Data.IDataAccess odataaccess;

		private bool inTrackChangeDimension = false;
		private System.Collections.ArrayList trackChangeOrigDimensions = new System.Collections.ArrayList();

        private WindowGrid grid;
		

		private PricingModifierList pricingmodifiers;
		private LimitationList limitationerrors;
		private int leadtime;
		private int purchasingleadtime; 
		private ConfigNameValue vConfigNameValues;
		private bool bMirrorMullsVisible = true;
		private ZALDETIA.User.clsUser oUser;
		
		private bool bStandard;
		private Guid gID;
		private Guid m_gBackendID;

		private bool bAllowCenterStack;
		private bool bCenterStacked;
		private Range stackrange;
		private PointList stackingconnectionpoints;
		private StackingTypes stacktype;

		private SubUnitList m_SubUnits;
		private int m_iSeriesFamilyID;
		private bool m_bSeriesFamilyIDLoaded;

		private bool bAutoCalculateWindowStartY = true;

		private MIREVELLibrary libraryobject;

		private StandardList standards;
		
		private bool bShowLayoutQuestions = true;
		private string sDisplayName;
		private string sName;
		private float fStartX;
		private float fStartY;
		private string m_strVisualIndicator;
		private ZALDETIA.CommonLibrary.EmailMessageList alEmailMessages;
		private string sUserSecurityXML = "";

        private AddWindowsetMessage m_oAddWindowsetMessage = new AddWindowsetMessage();
		#endregion

		#region TipToTip Visibility Properties
		private bool bTipToTipMasonryVisible = true;
		private bool bTipToTipBrickMouldVisible = true;
		private bool bTipToTipROVisible = true;
        private DimensionList m_oTipToTipDimensions = new DimensionList();
		#endregion

		#region Field Mulls Custom Mullcap Filter

		private ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes m_eFilterType = ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes.NotFiltered;
        #endregion 
		private ZALDETIA.CommonLibrary.ProductGroups.clsProductGroup m_oActiveProductGroup = null;
		// Related window field used to mull windows that are 
		//	not vertically aligned
		private int m_iAssociatedWID = -1;

		//members to support group tree messaging, templates and selection of windows 
		private string m_sGroupName = "";

		private GrilleQuestionGroup m_oGrilleQuestionGroup = null;

        private IDisposable m_ADP = null;



		#region Constructors

		/// <summary>
		/// Constructor to set defaults.
		/// </summary>
 		public Windowset()
			: base()
		{
			facing = FacingTypes.NotSupported;

            oXOffSetRef = null;
			bXOffSetOverRide = false;
			bYOffSetOverRide = false;

			gridpositions = new GridPositionList();

			layoutQuestions = new QuestionList();
            m_updateLayoutQuestionList = new UpdateLayoutQuestionList();

			dimensions = new DimensionList();

			grid = new WindowGrid();
			grid.Windowset = this;

			// Subscribed here and removed in Dispose, so the grid holds no reference back to this
			// handler after disposal.
			grid.WindowAdded += new WeltaRia.WindowGrid.OnWindowAddedHandler(WindowIsAdded);


			pricingmodifiers = new PricingModifierList();
			limitationerrors = new LimitationList();
			vmulls = new MullList();
			hmullscustom = new MullList();
			stackingconnectionpoints = new PointList();
			trackChangeOrigDimensions = new System.Collections.ArrayList();

			stacktype = StackingTypes.NotSet;

			commonQuestions = new QuestionGroupList();
			commonDimensions = new DimensionList();
			commonGrilleApps = new GrilleAppList();
			commonGrillePatterns = new GrillePatternList();
			eTipToTipType = TipToTipTypes.None;

			m_iProductType = ProductTypes.NotSpecified;
			m_iBaseProductType = ProductTypes.NotSpecified;
			m_iProductConfiguration = ProductConfigurations.NotSpecified;
			m_iShape = WindowTypes.NotSet;

			m_iSeriesID = 0;
			m_sSeriesName = String.Empty;
			m_sShortDescription = String.Empty;

			m_iObjectType = WindowObjectTypes.Normal;

			bAutoCalculateWindowStartY = true;
			bTipToTipVisible = true;
			// A lead time of -1 is the initial value.
			leadtime = -1;
			purchasingleadtime = 0;

			oParentCommon = new CommonList();
			oParentWrapping = new WrappingList();
			oParentWindowGroup = null;

			leftmulls = new MullList();
			rightmulls = new MullList();

            alEmailMessages = new ZALDETIA.CommonLibrary.EmailMessageList();

            alHiddenWindowsetStandardGroups = new ZALDETIA.CommonLibrary.ZALDETIAArrayList();
            m_oTipToTipDimensions = new WeltaRia.DimensionList();

			m_eFilterType = ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes.NotFiltered;
			m_oActiveProductGroup = null;

			m_iAssociatedWID = -1;
			m_sGroupName = "";
			
			m_iTreeID = -1;        // Version 2 of Tree Departmentalization provides overall unique identifiers for windowsets.
			// Starts as an empty array rather than null, so Clone can call TreeParentIDs.Clone()
			// without a null check.
			m_iTreeParentIDs = new int [0];
			m_iTokenID = 0;

			m_oGrilleQuestionGroup = new GrilleQuestionGroup();

			m_SubUnits = new SubUnitList();
			// Added and removed sub units are routed to these handlers. Dispose detaches them.
			m_SubUnits.WindowAdded += new WeltaRia.WindowList.OnWindowAddedHandler(SubUnitAdded);
			m_SubUnits.WindowRemoved += new WeltaRia.WindowList.OnWindowRemovedHandler(SubUnitRemoved);
		    
			// Each new instance gets a fresh backend id. Clone does not copy it, so a copy keeps
			// the id created by its own constructor.
			this.BackendID = System.Guid.NewGuid();

            this.FlankerCallSizeAvailability = FlankerCallSizeAvailability.InsideHardware;

			// Defaults set in core assemblies
			this.TipToTipCallSizeVisible = false;
			this.AllowUserDelete = true;
			this.HardCodeFacingVisible = true;

			this.FacingAnsweredBy = AnsweredBy.None;
            this.SourceAssessment = TQWinAssessmentTypes.None;
		}

		/// <summary>
		/// Constructor to set defaults. Allow DataAccess Passed In.
		/// </summary>
 		public Windowset(WeltaRia.Data.IDataAccess ida)
			: this()
		{
			// Chains to the default constructor first, so all defaults are set before the data
			// access is stored.
			odataaccess = ida;
		}

		#endregion Constructors


		#region Cloning

		public override sealed object Clone()
		{
			return this.Clone(this.DataAccess);
		}

		public override sealed AWindowset Clone(Data.IDataAccess dataAccess)
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset Clone");
			// The copy starts from a fresh object built by the given data access for this set's id
			// and moniker. It then receives only the values listed below, so windows, mulls, sub
			// units and the events are not copied here.
			Windowset w = (Windowset)dataAccess.GetWindowSetClass(wsid, Moniker);

			w.AllowCenterStack = this.AllowCenterStack;
			w.AlwaysMirrorMulls = this.AlwaysMirrorMulls;
			w.AssociatedWID = this.AssociatedWID;
			
			w.AutoCalculateWindowStartY = this.AutoCalculateWindowStartY;
			w.BasePrice = this.baseprice;
			w.CenterStacked = this.CenterStacked;


            w.SourceAssessment = this.SourceAssessment; ;

			// The lists are cloned so that the copy and the original do not share list instances.
			// Grille apps and patterns are cloned one by one with the target data access.
			w.CommonDimensions = (DimensionList)commonDimensions.Clone();

			foreach(AGrilleApp oGrilleApp in this.CommonGrilleApps)
			{
				w.CommonGrilleApps.Add(oGrilleApp.Clone(dataAccess));
			}

			foreach(AGrillePattern oGrillePattern in this.CommonGrillePatterns)
			{
				w.CommonGrillePatterns.Add(oGrillePattern.Clone(dataAccess));
			}

			w.CommonQuestions = (QuestionGroupList)commonQuestions.Clone();    
			
			// PreviousBox gets a new rectangle so that changes to the copy's box do not affect the
			// original.
			if (this.PreviousBox != null)
			{
				w.PreviousBox = new ZALDETIARectangleF(this.PreviousBox.Location, this.PreviousBox.Size);
			}
			
			if (this.CurrentCommonGrilleApp != null)
			{
				w.CurrentCommonGrilleApp = this.CurrentCommonGrilleApp.Clone(dataAccess);
			}

			if (this.CurrentCommonGrillePattern != null)
			{
				w.CurrentCommonGrillePattern = this.CurrentCommonGrillePattern.Clone(dataAccess);
			}

			w.CustomMulling = this.CustomMulling;

			w.DefaultMirrorMullType = this.DefaultMirrorMullType;

			w.Dimensions = (DimensionList)dimensions.Clone();

			w.DisplayName = this.DisplayName;
			w.VisualIndicator = this.VisualIndicator;
			
			// Facing is assigned to the field directly, bypassing any property logic.
			w.facing = this.facing;

			w.FacingAnsweredBy = this.FacingAnsweredBy;
			w.FilterType = this.FilterType;
			w.GridPositions = (GridPositionList)this.GridPositions.Clone();
			w.GroupName = m_sGroupName;
			// The field is assigned directly, not through a property.
			w.bGrowSize = bGrowSize;
			w.HideAlignedWithMull = HideAlignedWithMull;
			w.HideCommonFrameMull = HideCommonFrameMull;

			w.HideHorizontalFactoryMull = HideHorizontalFactoryMull;
			w.HideHorizontalFieldMull = HideHorizontalFieldMull;
			w.HideVerticalFactoryMull = HideVerticalFactoryMull;
			w.HideVerticalFieldMull = HideVerticalFieldMull;

			w.SeriesID = m_iSeriesID;
			w.SeriesName = m_sSeriesName;
			w.ShortDescription = this.m_sShortDescription;

			w.Shape = this.m_iShape;

			w.ProductType = this.m_iProductType;
			w.BaseProductType = this.m_iBaseProductType;
			w.ProductConfiguration = this.m_iProductConfiguration;

			w.ObjectType = this.m_iObjectType;
			w.KeepGrowVisible = KeepGrowVisible;
			w.LayoutQuestions = (QuestionList)this.LayoutQuestions.Clone();
			w.UpdateLayoutQuestionList = (UpdateLayoutQuestionList)this.UpdateLayoutQuestionList.Clone();
 
			w.MullsDefineStandard = MullsDefineStandard;

			w.Name = Name;
			w.OverriddenStandardName = OverriddenStandardName;
    		w.OverrideStandard = OverrideStandard;
    		
			w.ShowLayoutQuestions = ShowLayoutQuestions;
			w.Stackable = Stackable;

			// Standards and system settings are copied only when they are set; otherwise the copy
			// keeps whatever the data access gave it.
			if (this.standards != null)
				w.Standards = (StandardList)this.standards.Clone();
			if (this.systemsettings != null)
				w.SystemSettings = (SystemSettingList)this.SystemSettings.Clone();
			w.TreeID = this.TreeID;
			w.TokenID = this.TokenID;
			w.TreeParentIDs = (int [])TreeParentIDs.Clone();  // Version 2 of Tree Deparmentalization provides overall unique identifiers for windowsets.
		
			w.HardCodeFacingVisible = this.HardCodeFacingVisible;

			// The series family id is copied only once it is loaded; otherwise the copy fetches
			// its own lazily.
			if (m_bSeriesFamilyIDLoaded)
				w.SeriesFamilyID = SeriesFamilyID;

			w.GrilleQuestionGroup = (GrilleQuestionGroup)this.GrilleQuestionGroup.Clone();
			WindowClassLibTraceHelper.EndDebugTrace(this);
				
			return w;
		}
		
		public override sealed string Moniker
		{
			get
			{
				return m_sMoniker;
			}
			set
			{
				m_sMoniker = value;
			}
		}

        public override sealed TQWinAssessmentTypes SourceAssessment { get; set; }

		#endregion //Cloning

		#region Cleanup

		public override sealed void Dispose()
		{
			grid.WindowAdded -= new WeltaRia.WindowGrid.OnWindowAddedHandler(WindowIsAdded);

			// Unhooking before disposing the grid keeps late grid events from reaching this set.
			// The grid is null afterwards, so the set cannot be used once disposed.
			grid.Dispose();
			grid = null;
			LeftMulls.Clear();
			RightMulls.Clear();
			mulls.Clear();
			hmullscustom.Clear();


			ParentCommon.Clear();
			ParentWindowGroup = null;
			ParentWrapping.Clear();

			// Sub units are disposed before the list is cleared. The removal handler is detached
			// first so that Clear does not raise SubUnitRemoved for each one.
			foreach (AWindow sw in m_SubUnits)
				((AWindow)sw).Dispose();
			m_SubUnits.WindowRemoved -= new WeltaRia.WindowList.OnWindowRemovedHandler(SubUnitRemoved);
			m_SubUnits.Clear();
			m_SubUnits.WindowAdded -= new WeltaRia.WindowList.OnWindowAddedHandler(SubUnitAdded);

			// Released only once; the reference is cleared so that a second Dispose skips it.
			if (m_ADP != null)
			{
				m_ADP.Dispose();
				m_ADP = null;
			}
		}

		#endregion //Cleanup
		
		

		#region Performance Collection
		public override sealed ParadigmPerformanceList paradigmPerformanceList
		{
			get
			{
				return ppl;
			}
			set
			{
				ppl = value;
			}
		}
		#endregion

		#region Commons and Wrapping Dimensions, Questions and Answers

		/// <summary>
		/// Obtains a count of all of the questions in the Windows of the Windowset that
		///	have the Question name, backend name, or answer value that is passed in as a parameter.
		/// </summary>
		public override sealed int WindowQuestionCount(string backendName, bool IncludeInvisible)
		{
			int iCount = 0;
			foreach(AWindow oWindow in Windows)
			{
				iCount += WindowQuestionCount(backendName, IncludeInvisible, oWindow);
			}

			return iCount;
		}

		private int WindowQuestionCount(string backendName, bool IncludeVisible, AWindow aw)
		{
			int iCount = 0;
			foreach(QuestionGroup oQg in aw.QuestionGroups)
			{
				foreach(Question oQuestion in oQg.Questions)
				{
					if (oQuestion.BackendName == backendName)
					{
						// A question that matches is counted only when it is visible or the flag
						// is set. Despite its name, IncludeVisible carries the public
						// IncludeInvisible argument.
						if (oQuestion.Visible || IncludeVisible)
						{
							iCount++;
						}
						// Stops at the first question with this backend name in each group, so a
						// group adds at most one to the count even if it holds duplicates. Other
						// groups are still searched.
						break;
					}
				}
			}

			// Sub units are counted recursively, so nested windows add to the total.
			foreach(AWindow oWindow in aw.SubUnits)
			{
				iCount += WindowQuestionCount(backendName, IncludeVisible, oWindow);
			}

			return iCount;
		}

		/// <summary>
		/// Obtains a count of all of the Dimensions in the Windows of the Windowset that
		///	have the Dimension name, backend name, or string value that is passed in as a parameter.
		/// </summary>
		public override sealed int WindowDimensionCount(string backendName, bool IncludeInvisible)
		{
			int iCount = 0;
			foreach(AWindow oWindow in Windows)
			{
				iCount += WindowDimensionCount(backendName, IncludeInvisible, oWindow);
			}

			return iCount;
		}

		private int WindowDimensionCount(string backendName, bool IncludeInvisible, AWindow aw)
		{
			int iCount = 0;
			foreach(Dimension oDimension in aw.Dimensions)
			{
				// Unlike the question count, every matching dimension counts here, so duplicates
				// in one window each add one.
				if (oDimension.BackendName == backendName && (oDimension.Visible || IncludeInvisible))
				{
					iCount++;
				}
			}

			foreach(AWindow oWindow in aw.SubUnits)
			{
				iCount += WindowDimensionCount(backendName, IncludeInvisible, oWindow);
			}

			return iCount;
		}

		#endregion //Commons and Wrapping Dimensions, Questions and Answers

		#region Misc Properties

		public override sealed Hashtable PropertyBag
		{
			get
			{
				return m_ahPropertyBag;
			}
			set
			{
				m_ahPropertyBag = value;
			}
		}



		public override sealed AWindowset XOffSetRef
		{
			get
			{
				return oXOffSetRef;
			}
			set
			{
				oXOffSetRef = value;
			}
		}

		
		public override sealed bool XOffSetOverRide
		{
			get
			{
				return bXOffSetOverRide;
			}
			set
			{
				bXOffSetOverRide = value;
			}
		}

		
		public override sealed bool YOffSetOverRide
		{
			get
			{
				return bYOffSetOverRide;
			}
			set
			{
				bYOffSetOverRide = value;
			}
		}
		#endregion //Misc Properties

		#region TipToTipVisible Settings
		/// <summary>
		/// Specifies to the front-end whether masonry dimensions should be displayed 
		///	in the Tip To Tip Editor.  This setting is not used by the class library itself.
		/// </summary>
		public override sealed bool TipToTipMasonryVisible
		{
			get
			{
				return bTipToTipMasonryVisible;
			}
			set
			{
				bTipToTipMasonryVisible = value;
			}
		}

		/// <summary>
		/// Specifies to the front-end whether brick mould dimensions should be displayed
		///	in the Tip To Tip Editor.  This setting is not used by the class library itself.
		/// </summary>
		public override sealed bool TipToTipBrickMouldVisible
		{
			get
			{
				return bTipToTipBrickMouldVisible;
			}
			set
			{
				bTipToTipBrickMouldVisible = value;
			}
		}

		/// <summary>
		/// Specifies to the front-end whether sash opening dimensions should be displayed in 
		///	the Tip To Tip Editor.  This setting is not used by the class library itself.
		/// </summary>
		public override sealed bool TipToTipSashOpeningVisible
		{
			get
			{
				return bTipToTipSashOpeningVisible;
			}
			set
			{
				bTipToTipSashOpeningVisible = value;
			}
		}

		/// <summary>
		/// Specifies to the front-end whether Glass dimensions should be displayed in 
		///	the Tip To Tip Editor.  This setting is not used by the class library itself.
		/// </summary>
		public override sealed bool TipToTipGlassVisible
		{
			get
			{
				return bTipToTipGlassVisible;
			}
			set
			{
				bTipToTipGlassVisible = value;
			}
		}

		/// <summary>
		/// Specifies to the front-end whether inside jamb dimensions should be displayed.
		///	This setting is not used by the class library itself.
		/// </summary>
		public override sealed bool TipToTipInsideJambVisible
		{
			get
			{
				return bTipToTipInsideJambVisible;
			}
			set
			{
				bTipToTipInsideJambVisible = value;
			}
		}

		/// <summary>
		/// Specifies to the front-end whether RO dimensions should be displayed in the 
		///	Tip To Tip Editor.
		///	This does not literally mean Rough Opening.  This is an internal name
		///	used by ZALDETIA and should not be confused with other uses of RO.
		/// </summary>
		public override sealed bool TipToTipROVisible
		{
			get
			{
				return bTipToTipROVisible;
			}
			set
			{
				bTipToTipROVisible = value;
			}
		}

		/// <summary>
		/// Specifies to the front-end whether screen dimensions should be displayed in the 
		///	Tip To Tip Editor.  This setting is not used by the class library itself.
		/// </summary>
		public override sealed bool TipToTipScreenVisible
		{
			get
			{
				return bTipToTipScreenVisible;
			}
			set
			{
				bTipToTipScreenVisible = value;
			}
		}

		/// <summary>
		/// Specifies to the front-end whether grille dimensions should be displayed in the 
		///	Tip To Tip Editor.  This setting is not used by the class library itself.
		/// </summary>
		public override sealed bool TipToTipGrilleVisible
		{
			get
			{
				return bTipToTipGrilleVisible;
			}
			set
			{
				bTipToTipGrilleVisible = value;
			}
		}

		/// <summary>
		/// Specifies to the front-end whether the tip to tip edit panel should be divided in half by
		///	the use of the sash option under "Upper/Lower Sash Visibility."
		/// </summary>
		public override sealed bool TipToTipUpperSashOnlyVisible
		{
			get
			{
				return bTipToTipUpperSashOnlyVisible;
			}
			set
			{
				bTipToTipUpperSashOnlyVisible = value;
			}
		}

		/// <summary>
		/// Specifies to the front-end whether the tip to tip edit panel should be divided in half by
		///	the use of the sash option under "Upper/Lower Sash Visibility."
		/// </summary>
		public override sealed bool TipToTipLowerSashOnlyVisible
		{
			get
			{
				return bTipToTipLowerSashOnlyVisible;
			}
			set
			{
				bTipToTipLowerSashOnlyVisible = value;
			}
		}

		public override sealed bool TipToTipCustom1Visible { get; set; }

		public override sealed bool TipToTipCustom2Visible { get; set; }

		public override sealed bool TipToTipCallSizeVisible { get; set; }
		#endregion

		#region Visible
		/// <summary>
		/// Specifies to the front-end whether the Tip To Tip Editor should be visible.
		/// </summary>
		public override sealed bool TipToTipVisible
		{
			get
			{
				return bTipToTipVisible;
			}
			set
			{
				bTipToTipVisible = value;
			}
		}
		#endregion

		#region RemoteMode
		public override sealed bool RemoteMode {get;set;
		}
		#endregion

		#region DebugMode
		public override sealed bool DebugMode
		{
			get
			{
				return bDebugMode;
			}
			set
			{
				bDebugMode = value;
			}
		}
		#endregion

		#region FlankerCallSizeAvailability {get; set;}

		public override sealed FlankerCallSizeAvailability FlankerCallSizeAvailability { get; set; }

		#endregion

		#region HasFieldMulls generates field mulls from the set of positions

		/// <summary>
		/// Calculate whether any of the mulls in the Windowset are Field mulls.
		/// </summary>
		/// <returns>A boolean.  True if there is a Field mull.</returns>
		public override sealed bool HasFieldMulls()
		{
			bool bFieldMull = false;

			foreach(Mull oMull in mulls)
			{
				if (oMull.MullType == MullTypes.FieldMull)
				{
					bFieldMull = true;
					break;
				}
			}

			return bFieldMull;
		}

		public override sealed bool HasAlignedWithMulls()
		{
			bool bHasMulls = false;

			foreach(Mull oMull in mulls)
			{
				if (oMull.MullType == MullTypes.AlignedWith)
				{
					bHasMulls = true;
					break;
				}
			}

			return bHasMulls;
		}

		#endregion

		#region Windows generates the windows from the set of positions

		/// <summary>
		/// General fucntion that retrieves a list of windows at the top of the windowset.
		/// </summary>
		/// <returns>A WindowList of all windows in the top most row.</returns>
		private WindowList GetTopWindows()
		{
			// Rows are numbered from zero, so the top row is NumberHigh - 1; for a grid three high
			// this is row 2.
			int iRowLevel = this.NumberHigh - 1;

			// With one row or none, every window is both top and bottom, so the full window list
			// is returned.
			if (iRowLevel <= 0)
			{
				return this.Windows;
			}

			WindowList TopWindows = new WindowList();

			foreach(AWindow aw in Windows)
			{
				if (aw.GridPositions.HasRow(iRowLevel))
				{
					TopWindows.Add(aw);
				}
			}

			return TopWindows;
		}

		/// <summary>
		/// General fucntion that retrieves a list of windows at the bottom of the windowset.
		/// </summary>
		/// <returns>A WindowList of all windows in the bottom most row.</returns>
		private WindowList GetBottomWindows()
		{
			// Same rule as GetTopWindows: one row or none means every window is on the bottom row.
			if (this.NumberHigh <= 1)
			{
				return this.Windows;
			}

			WindowList BottomWindows = new WindowList();

			foreach(AWindow aw in Windows)
			{
				if(aw.GridPositions.InRowZero())
				{
					BottomWindows.Add(aw);
				}
			}

			return BottomWindows;
		}

		public override sealed MullList TopMulls
		{
			get
			{
				WindowList TopWindows = this.GetTopWindows();
				MullList tm = new MullList();

				foreach(AWindow aw in TopWindows)
				{
					foreach(Mull om in aw.TopMulls)
					{
						// Neighbouring windows can share a mull, so each mull is added once.
						if (!tm.Contains(om))
						{
							tm.Add(om);
						}
					}
				}
				
				return tm;
			}
		}

		public override sealed MullList BottomMulls
		{
			get
			{
				WindowList BottomWindows = this.GetBottomWindows();
				MullList bm = new MullList();

				foreach(AWindow aw in BottomWindows)
				{
					foreach(Mull om in aw.BottomMulls)
					{
						if (!bm.Contains(om))
						{
							bm.Add(om);
						}
					}
				}

				return bm;
			}
		}

		#endregion



		#region RightMulls property
		public override MullList RightMulls
		{
			get
			{
				return this.rightmulls;
			}
			set
			{
				this.rightmulls = value;
			}
		}


		#endregion RightMulls property

		#region LeftMulls property
		public override MullList LeftMulls
		{
			get
			{
				return this.leftmulls;
			}
			set
			{
				this.leftmulls = value;
			}
		}
		#endregion LeftMulls property

		#region LeftMull property
		public override Mull LeftMull
		{
			get
			{
				// Returns only the first of possibly several left mulls; null when the list is
				// null or empty.
				if (this.leftmulls != null && this.leftmulls.Count > 0)
					return this.leftmulls[0];
				else
					return null;
			}
			set
			{
				// Unlike the getter, this does not check leftmulls for null, so LeftMulls must not
				// have been set to null before LeftMull is assigned.
				if (this.leftmulls.Count > 0)
				{
					if (value == null)
					{
						this.leftmulls.RemoveAt(0);
					}
					else
					{
						this.leftmulls.RemoveAt(0);
						this.leftmulls.Insert(0, value);
					}
				}
				else
				{
					if (value != null)
					{
						this.leftmulls.Add(value);
					}
				}
			}

		}

		#endregion LeftMull property

		#region RightMull property
		public override Mull RightMull
		{
			get
			{
				if (this.rightmulls != null && this.rightmulls.Count > 0)
					return this.rightmulls[0];
				else
					return null;
			}
			set
			{
				// Setting null on an empty list does nothing; setting null on a non-empty list
				// drops only the first mull and shifts the rest down, so RightMull then returns
				// what was the second one.
				if (this.rightmulls.Count > 0)
				{
					if (value == null)
					{
						this.rightmulls.RemoveAt(0);
					}
					else
					{

						// Replaces the first right mull in place; LeftMull does the same with
						// RemoveAt then Insert. Either way any further right mulls keep their
						// positions.
						this.rightmulls[0] = value;
					}
				}
				else
				{
					if (value != null)
					{
                        this.rightmulls.Add(value);
					}
				}
			}
		}
		#endregion RightMull property	
		#region AddMullToWindowSetReferences

		public override sealed void AddMullToWindowSetReferences()
		{
			// Links run both ways: a mull above this set gets this set as one of its bottom
			// neighbours, and so on for each side. AddUnique keeps repeated calls from adding
			// duplicates.
			foreach(Mull m in this.TopMulls)
			{
				m.BottomWindowSets.AddUnique(this);
			}

			foreach(Mull m in this.BottomMulls)
			{
				m.TopWindowSets.AddUnique(this);
			}

			foreach(Mull m in this.LeftMulls)
			{
				m.RightWindowSets.AddUnique(this);
			}

			foreach(Mull m in this.RightMulls)
			{
				m.LeftWindowSets.AddUnique(this);
			}


		}

		#endregion AddMullToWindowSetReferences

		#region Shape/ProductType/ProductConfiguration/Series properties

		public override sealed WindowTypes Shape
		{
			get
			{
				return m_iShape;
			}
			set
			{
				m_iShape = value;
			}
		}

		public override sealed string ShapeDisplayName
		{
			get
			{
				// An empty or null override falls back to the enum name; the same rule holds for
				// the other display name properties.
				if (String.IsNullOrEmpty(m_sShapeOverridden))
					return m_iShape.ToString();
				else
					return m_sShapeOverridden;
			}
			set
			{
				m_sShapeOverridden = value;
			}
		}

		public override sealed ProductTypes ProductType
		{
			get
			{
				return m_iProductType;
			}
			set
			{
				m_iProductType = value;
			}
		}

		public override sealed string ProductTypeDisplayName
		{
			get
			{
				if (String.IsNullOrEmpty(m_sProductTypeOverridden))
					return m_iProductType.ToString();
				else
					return m_sProductTypeOverridden;
			}
			set
			{
				m_sProductTypeOverridden = value;
			}
		}

		public override sealed ProductTypes BaseProductType
		{
			get
			{
				return m_iBaseProductType;
			}
			set
			{
				m_iBaseProductType = value;
			}
		}

		public override sealed string BaseProductTypeDisplayName
		{
			get
			{
				if (String.IsNullOrEmpty(m_sBaseProductTypeOverridden))
					return m_iBaseProductType.ToString();
				else
					return m_sBaseProductTypeOverridden;
			}
			set
			{
				m_sBaseProductTypeOverridden = value;
			}
		}

		public override sealed ProductConfigurations ProductConfiguration
		{
			get
			{
				return m_iProductConfiguration;
			}
			set
			{
				m_iProductConfiguration = value;
			}
		}

		public override sealed string ProductConfigurationDisplayName
		{
			get
			{
				if (String.IsNullOrEmpty(m_sProductConfigurationOverridden))
					return m_iProductConfiguration.ToString();
				else
					return m_sProductConfigurationOverridden;
			}
			set
			{
				m_sProductConfigurationOverridden = value;
			}
		}

		public override sealed int SeriesID
		{
			get
			{
				return m_iSeriesID;
			}
			set
			{
				m_iSeriesID = value;
			}
		}

		public override sealed string SeriesName
		{
			get
			{
				return m_sSeriesName;
			}
			set
			{
				m_sSeriesName = value;
			}
		}

		public override sealed string SeriesDisplayName
		{
			get
			{
				if (String.IsNullOrEmpty(m_sSeriesNameOverridden))
					return m_sSeriesName;
				else
					return m_sSeriesNameOverridden;
			}
			set
			{
				m_sSeriesNameOverridden = value;
			}
		}

		public override sealed int SeriesFamilyID
		{
			get
			{
				// Loads lazily, once. Without DataAccess the flag stays false and the stored
				// value, zero by default, is returned; a later call with DataAccess set tries
				// again.
				if (m_bSeriesFamilyIDLoaded)
					return m_iSeriesFamilyID;
				else
				{
					//if not loaded attempt a quick retrieval
					if (this.DataAccess != null)
					{
						m_iSeriesFamilyID = this.DataAccess.GetSeriesFamilyIDForWindowSet(this.WSID);
						m_bSeriesFamilyIDLoaded = true;
					}
					return m_iSeriesFamilyID;
				}
			}
			set
			{
				m_iSeriesFamilyID = value;
				m_bSeriesFamilyIDLoaded = true;
			}
		}

		public override sealed string ShortDescription
		{
			get
			{
				// Built lazily when empty. Setting the description to String.Empty makes the next
				// read rebuild it from the current series, types and shape.
				if (m_sShortDescription == String.Empty)
					CreateShortDescription();
				return m_sShortDescription;
			}
			set
			{
				m_sShortDescription = value;
			}
		}

		public override sealed WindowObjectTypes ObjectType
		{
			get
			{
				return m_iObjectType;
			}
			set
			{
				m_iObjectType = value;
			}
		}


		#endregion Shape/ProductType/ProductConfiguration/Series properties

		#region Library Object and Operations (ServicesClassLibrary stuff. Delegation.)


		#region SelectUnitTestDimensions

		/// <summary>
		/// Delegates call to Library Object for Custom Unit Test Dimension Selection
		/// </summary>

		public override sealed bool SelectUnitTestDimensions(SelectUnitTestDimensionsParameters oParams)
		{
			bool bSelectedDimensions = false;

			WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset SelectUnitTestDimensions");

			if (ppl != null)
			{
				// The counter is started but never stopped in this method.
				ppl.AddCounter("Select Unit Test Dimensions", "Select Unit Test Dimensions").Start();
			}

			try
			{
				// Without a library object nothing is selected and false is returned. Exceptions
				// that HandleError does not take are rethrown.
				if (libraryobject != null)
				{
					oParams.Windowset = this;
					bSelectedDimensions = libraryobject.SelectUnitTestDimensions(oParams);
				}
			}
			catch (Exception e)
			{
				if (ZALDETIA.PKError.clsPKError.HandleError(e) == false)
					throw;
			}

			return bSelectedDimensions;
		}



		#endregion SelectUnitTestDimensions

		public override void SetTestData()
		{
		}

		#endregion Library Object and Operations (ServicesClassLibrary stuff. Delegation.)

		public override void AfterStandardApplied(Standard standard)
		{
		}

		#region Setting Standard

		public override void CheckStandardStatus()
		{
		}
		
		/// <summary>
		/// Property used to specify whether the class should 
		/// be set to a different standard than the one 
		/// automatically returned from the Database.
		/// </summary>
		/// <value>bool</value>
		public override sealed bool OverrideStandard
		{
			get
			{
				return bOverrideStandard;
			}
			set
			{
				bOverrideStandard = value;
			}
		}

		/// <summary>
		/// Property used to return the standard name to be 
		/// used for the class instead of the standard that 
		/// has been returned from the database.
		/// </summary>
		/// <value>string</value>
		public override sealed string OverriddenStandardName
		{
			get
			{
				return sOverriddenStandardName;
			}
			set
			{
				sOverriddenStandardName = value;
			}
		}

		#endregion Setting Standard

		
		#region CreateShortDescription
		private void CreateShortDescription()
		{
			// For example, series "S", product type A, base type B, shape C and configuration D
			// give "S A B C D". The base type appears only when it differs from the product type,
			// and the configuration only when it is known.
			m_sShortDescription = m_sSeriesName + " " + m_iProductType.ToString();

			if (m_iBaseProductType != m_iProductType)
				m_sShortDescription += " " + m_iBaseProductType.ToString();

			m_sShortDescription += " " + m_iShape.ToString();

			if (m_iProductConfiguration != ProductConfigurations.NotSpecified)
				m_sShortDescription += " " + m_iProductConfiguration.ToString();
		}
		#endregion CreateShortDescription


        [Obsolete("Use AWindow.GrilleQuestionGroup")]
		public override sealed GrilleQuestionGroup GrilleQuestionGroup
		{
			get
			{
				return m_oGrilleQuestionGroup;
			}
			set
			{
				m_oGrilleQuestionGroup = value;
			}
		}

		public override bool AutoCalculateWindowStartY
		{
			get
			{
				return this.bAutoCalculateWindowStartY;
			}
			set
			{
				bAutoCalculateWindowStartY = value;
			}
		}

		#region EmailMessages

		public override ZALDETIA.CommonLibrary.EmailMessageList EmailMessages
		{
			get
			{
				return alEmailMessages;
			}
			set
			{
				alEmailMessages = value;
			}
		}
		#endregion

		#region ParentCommon

		public override sealed CommonList ParentCommon
		{
			get
			{
				return oParentCommon;
			}
			set
			{
				oParentCommon = value;
			}
		}
	
		#endregion ParentCommon

		#region ParentWrapping

		public override sealed WrappingList ParentWrapping
		{
			get
			{
				return oParentWrapping;
			}
			set
			{
				oParentWrapping = value;
			}
		}

		#endregion ParentWrapping

		#region ParentWindowGroup

		public override sealed AWindowGroup ParentWindowGroup
		{
			get
			{
				return this.oParentWindowGroup;
			}
			set
			{
				this.oParentWindowGroup = value;
			}
		}

		#endregion ParentWindowGroup

		public override sealed ParadigmPlusAppConfig ParadigmPlusAppConfig
		{
			get
			{
				return m_oParadigmPlusAppConfig;
			}
			set
			{
				m_oParadigmPlusAppConfig = value;
			}
		}

		public override ClientInfo clientInfo
		{
			get
			{
				return oClientInfo;
			}
			set
			{
				oClientInfo = value;
			}
		}

		private void WindowIsAdded()
		{
			// Passes the grid's WindowAdded on to this set's own subscribers. The null check
			// avoids invoking an event with no handlers.
			if (WindowAdded != null)
			{
				WindowAdded();
			}
		}

		#region Group Tree and Template Properties
		
		//a name that is associated with a window set
		// when a stockunit is added to a groupnode, we call
		//windowsets.GroupName = templateGroupName
		public override string GroupName
		{
			get
			{
				return m_sGroupName;
			}
			set
			{
				m_sGroupName = value;
			}
		}

		#endregion Group Tree and Template Properties
	}

}
