using System;
using System.Collections;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using ZALDETIA.User;

namespace WeltaRia
{
	public partial class Window : AWindow
	{
		#region private variables
		private const int SerializationVersion = 7;
		private string m_sWidthDimensionName;
		private string m_sHeightDimensionName;
		private AWindowset oParentWindowset;
		private MIREVELCommon oParentCommon;
		private MIREVELWrapping oParentWrapping;
		private QuestionGroupList questionGroups = new QuestionGroupList();
		private ArrayList trackChangeOrigQuestions;
		private DimensionList dimensions;
		private ZALDETIA.CommonLibrary.ParadigmPerformanceList ppl;
		private int wid;
		private AssemblyTypes assemblyType;
		private bool inTrackChangeQuestion;
		//Identifies if the Question is being set to a new value
		private bool inTrackChangeDimension;
		private bool bStickyWidth;
		private bool bStickyHeight;
		private bool bAllwaysMirror;
		private bool bWrapUnitSeparately;
		private ArrayList trackChangeOrigDimensions;
		private WeltaRia.Data.IDataAccess odataaccess;
		private System.Guid gID = default(System.Guid);
		//Identifies each window in the database
		private System.Guid gBackendID = default(System.Guid);
		//Identifies each window by a different number for every unit with the same WID
		private float fStartX;
		private float fStartY;
		private FacingTypes facing;
		private SystemSettingList systemsettings;
		private BOMGroupList boms;
		private ZALDETIA.CommonLibrary.MultilevelBomList oMultiLevelBOM = new ZALDETIA.CommonLibrary.MultilevelBomList();
		private GridPositionList gridpositions;
		private int wrapid;
		private PricingModifierList pricingmodifiers;
		private PricingModifierList m_oCostModifiers;
		private LimitationList limitationerrors;
		private float baseprice;
		private bool bStandard;
		private float fROHeight;
		private float fROWidth;
		private float fInteriorFrameWidth;
		private float fInteriorFrameHeight;
		private int m_iDrawingReferenceID = -1;
		private string sWarehouseLocation;
		private string sProductCode;
		private WindowTypes m_iShape;
		private MIREVELLibrary libraryobject;
		private int leadtime = -1;
		private int purchasingleadtime = 0;
		private int numberofunits;
		private ConfigNameValue vConfigNameValues;
		private System.Collections.Hashtable m_ahPropertyBag;
		private clsUser oUser;
		private bool bCustom;
		private StandardList standards;
		private string sUserSecurityXML = "";
		private ZALDETIA.CommonLibrary.ClientInfo oClientInfo;
		private GlassList glglass = new GlassList();
		private AStainedGlass oStainedGlass;
		private GrilleAppList glAllGrilleApps = new GrilleAppList();
		private GrillePatternList glAllGrillePatterns = new GrillePatternList();
		private AGrillePattern grillepattern;
		private AGrilleApp grilleapp;
		private AGrilleEngine oGrilleEngine;
		private GrilleQuestionGroup m_oGrilleQuestionGroup;
		private string sLongDescription = "";
		private string sShortDescription = "";
		private bool bShowFacing = false;
		private bool bShowStartXInDec;
		private MullList leftmulls = new MullList();
		private MullList rightmulls = new MullList();
		private MullList topmulls = new MullList();
		private MullList bottommulls = new MullList();
		private bool bCustomMulling;
		private bool bDebugMode;
		/// <summary>The <see cref="DorroTo.RenderControl.Primes.PrimeContainer"/> for this window.</summary>
		private DorroTo.RenderControl.Primes.PrimeContainer opc;
		/// <summary>Dictionary to contain the names of Prime containers with corresponding groupoptions of a Window. 
		/// The 'key' of the Dictionary is the 'GroupOptionNum' of <see cref="DorroTo.RenderControl.Primes.Prime"/>, 
		/// and the value of that 'key' is that Prime's containers name.</summary>
		private Dictionary<int, DorroTo.RenderControl.Primes.PrimeContainer> m_lPCs;
		private string sCustomUnitType = "";
		private string sMoniker;
		private System.Collections.Generic.List<NameValue> m_oSizingCalculationsList;
		private string m_sPricingBreakdownXML;
		private string m_sProductTypeOverridden;
		private string m_sBaseProductTypeOverridden;
		private string m_sProductConfigurationOverridden;
		private string m_sShapeOverridden;
		private string m_sSeriesNameOverridden;
        private string sProductLine = "";
		private ZALDETIA.CommonLibrary.EmailMessageList alEmailMessages = new ZALDETIA.CommonLibrary.EmailMessageList();
		private int m_iSeqID;
		private SubUnitList m_SubUnits = new SubUnitList();
		private AWindow m_ParentWindow;
		private SubUnitTypes m_iSubUnitType = SubUnitTypes.SubUnit;
		private WindowTemplateCombo m_OriginalTemplates = null;
		private WindowTemplateCombo m_CurrentTemplates = null;
		private bool m_LoadedFromTemplate = false;
		private WindowObjectTypes m_iObjectType = WindowObjectTypes.Modular;
		private ProductTypes m_iProductType = ProductTypes.NotSpecified;
		private ProductTypes m_iBaseProductType = ProductTypes.NotSpecified;
		private ProductConfigurations m_iProductConfiguration = ProductConfigurations.NotSpecified;
		private int m_iSeriesID = 0;
		private DetachedAnswerList m_DetachedAnswers;
		private StandardWindowLocations m_iLocation = StandardWindowLocations.Center;
		private bool m_bApplyImageQuestionVisible;
	    private System.Drawing.Image m_oAppliedImage;
	    private string m_sAppliedImagePath = string.Empty;

		private bool m_SubUnitShownSeparate = false;
		private string m_sSubUnitName = string.Empty;
		private bool bDeleteGlassFlag = true;
		// This flag is used for temporary deletion of glass after loading SP.
		private string m_strVisualIndicator;
		#endregion
		#region public functions
        private WindowGrid m_WindowGrid;
		private System.IDisposable m_ADP = null;
		private string m_sSeriesName;
		private double m_dCurrentCPDealerPrice;
		private bool m_bCurrentCPDealerPriceOverride;
		private bool m_Disposed = false;
		private int m_iEntryDoorGroupID;


		/// <summary>
		/// Creates a new instance of the Window class.
		/// </summary>
		public Window()
		{
			questionGroups = new QuestionGroupList();
			// These properties are assigned through setters rather than fields, so any logic in
			// the setters also runs during construction.
			DimensionGroup = new DimensionGroup();
			dimensions = new DimensionList();
			WrappingQAGroup = new WrappingQAGroup();
			gridpositions = new GridPositionList();
			boms = new BOMGroupList();
			oMultiLevelBOM = new ZALDETIA.CommonLibrary.MultilevelBomList();
			oPC = new DorroTo.RenderControl.Primes.PrimeContainer();
			oPC.TopOrder = true;
			pricingmodifiers = new PricingModifierList();
			m_oCostModifiers = new PricingModifierList();
			limitationerrors = new LimitationList();
			leadtime = -1;
			purchasingleadtime = 0;
			m_dCurrentCPDealerPrice = 0d;
			m_bCurrentCPDealerPriceOverride = false;
			m_oSizingCalculationsList = new System.Collections.Generic.List<NameValue>();
			sWarehouseLocation = "";
			sLongDescription = "";
			sShortDescription = "";
			sCustomUnitType = "";

			glglass = new GlassList();
			AllGrilleApps = new GrilleAppList();
			glAllGrillePatterns = new GrillePatternList();
			bShowFacing = false;

			leftmulls = new MullList();
			rightmulls = new MullList();
			topmulls = new MullList();
			bottommulls = new MullList();

			alEmailMessages = new ZALDETIA.CommonLibrary.EmailMessageList();

			m_iSubUnitType = SubUnitTypes.SubUnit;
			m_ParentWindow = null;
			m_SubUnits = new SubUnitList();
			// Handlers keep parent links and descriptors in sync whenever sub-units are added or
			// removed. Dispose unhooks them.
			m_SubUnits.WindowAdded += new WindowList.OnWindowAddedHandler(SubUnitAdded);
			m_SubUnits.WindowRemoved += new WindowList.OnWindowRemovedHandler(SubUnitRemoved);
			m_SubUnitShownSeparate = false;
			m_sSubUnitName = string.Empty;
			SubUnitDisplayName = string.Empty;
			m_OriginalTemplates = null;
			m_CurrentTemplates = null;
			m_LoadedFromTemplate = false;
			m_iObjectType = WindowObjectTypes.Modular;
			m_iProductType = ProductTypes.NotSpecified;
			m_iBaseProductType = ProductTypes.NotSpecified;
			m_iProductConfiguration = ProductConfigurations.NotSpecified;
			m_iSeriesID = 0;
			m_DetachedAnswers = null;
			m_iLocation = StandardWindowLocations.Center;
			m_Disposed = false;

			m_WindowGrid = new WindowGrid();

			m_ADP = null;
			m_sSeriesName = "";

			m_oGrilleQuestionGroup = new GrilleQuestionGroup();
			//Generate BackendID here for time being. Eventually this is suppose to get generated from server side but for time being have to
			//take care of this.
			gBackendID = System.Guid.NewGuid();
			m_iDrawingReferenceID = -1;
			PerformanceRatingValues = new PerformanceRatingValueList();
			DisplayPerformanceData = PerformanceDataVisibility.AlwaysHide;

			m_iEntryDoorGroupID = 0;

			GrillePatternAnsweredBy = AnsweredBy.Code;
			GrilleAppAnsweredBy = AnsweredBy.Code;
		}

        /// <summary>
        /// Disposes and clears sub-units, then detaches the list handlers. WindowRemoved is
        /// unhooked before Clear so clearing does not rebuild descriptors on a window being torn
        /// down.
        /// </summary>
        public sealed override void Dispose()
        {
            m_Disposed = true;
            AllGrilleApps.Clear();
            AllGrillePatterns.Clear();
            GrilleEngine = null;
            Grilleapp = null;
            grillepattern = null;
            LeftMulls.Clear();
            RightMulls.Clear();
            TopMulls.Clear();
            BottomMulls.Clear();

            StainedGlassObj = null;
            if (!(m_ADP == null))
            {
                m_ADP.Dispose();
                m_ADP = null;
            }

            if ((m_WindowGrid != null))
            {
                m_WindowGrid.Windows.Clear();
                m_WindowGrid = null;
            }

            foreach (AWindow oWindow in m_SubUnits)
            {
                oWindow.Dispose();
            }
            m_SubUnits.WindowRemoved -= SubUnitRemoved;
            m_SubUnits.Clear();
            m_SubUnits.WindowAdded -= SubUnitAdded;
            PerformanceRatingValues = null;
        }

        /// <summary>
        /// Readonly property if the AWindow object is Disposed or not.
        /// </summary>
        public sealed override bool Disposed
        {
            get { return m_Disposed; }
        }

        /// <summary>
        /// Overridden functionn to return a clone of the current instance of AWindow. Let us just return
        /// a clone with subunits.
        /// </summary>
        /// <returns>Returns a clone of the current AWindow instance.</returns>
        public sealed override object Clone()
        {
            return this.Clone(false);
        }

        /// <summary>
        /// Overridden virtual function to return a clone of the current instance
        /// </summary>
        /// <param name="WithoutSubunits">True if we need clone without subunits, false otherwise.</param>
        /// <returns>Returns a clone of the current instance.</returns>
        public sealed override object Clone(bool WithoutSubunits)
        {
            return this.Clone(WithoutSubunits, this.DataAccess);
        }

		/// <summary>
		/// Overridden to return a clone of this window.
		/// </summary>
		/// <param name="WithoutSubunits">Set this to true if you want to set the clone without subunits.</param>
		/// <param name="dataAccess">Data Access Object.</param>        
		public sealed override AWindow Clone(bool WithoutSubunits, WeltaRia.Data.IDataAccess dataAccess)
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Window Clone");

			// The clone starts from a fresh window fetched by WID and moniker from the given data
			// access. Everything below then overwrites its state.
			int window2clone = (int)wid;
			string moniker2clone = (string)Moniker;
			Window newWindow = (Window)dataAccess.GetWindowClass(window2clone, moniker2clone);
			if ((DimensionGroup != null))
			{
				newWindow.DimensionGroup = DimensionGroup.Clone();
			}
			if ((WrappingQAGroup != null))
			{
				newWindow.WrappingQAGroup = WrappingQAGroup.Clone();
			}
            newWindow.AllwaysMirror = AllwaysMirror;
            newWindow.BasePrice = BasePrice;
            newWindow.Facing = facing;
            // GrilleEngine, the parent objects, EmailMessages and the template combos are shared
            // by reference with the source, not copied.
            newWindow.GrilleEngine = GrilleEngine;
            // Every clone gets a new BackendID, since that ID is meant to differ per unit even
            // when WID is the same.
            newWindow.BackendID = System.Guid.NewGuid();
            newWindow.IsStandard = IsStandard;
            newWindow.LeadTime = leadtime;
            newWindow.LongDescription = LongDescription;
            newWindow.NumberOfUnits = numberofunits;
            newWindow.ProductCode = ProductCode;
            newWindow.PurchasingLeadTime = purchasingleadtime;
            newWindow.ROHeight = ROHeight;
            newWindow.ROWidth = ROWidth;
            newWindow.ShortDescription = ShortDescription;
            newWindow.StartX = StartX;
            newWindow.StartY = StartY;
            newWindow.StickyHeight = StickyHeight;
            newWindow.StickyWidth = StickyWidth;
            newWindow.WindowType = m_iShape;
            newWindow.WrapID = wrapid;
            newWindow.WrapUnitSeparately = WrapUnitSeparately;
            newWindow.ProductLine = sProductLine;
            newWindow.Custom = bCustom;
            newWindow.InteriorFrameHeight = InteriorFrameHeight;
            newWindow.InteriorFrameWidth = InteriorFrameWidth;
            newWindow.WarehouseLocation = WarehouseLocation;
            newWindow.ShowFacing = bShowFacing;
            newWindow.ShowStartXInDec = ShowStartXInDec;
            newWindow.LeftMull = LeftMull;
            newWindow.RightMull = RightMull;
            newWindow.TopMull = TopMull;
            newWindow.BottomMull = BottomMull;

            if ((PreviousBox != null))
            {
                newWindow.PreviousBox = new DorroTo.RenderControl.ZALDETIARectangleF(PreviousBox.Location, PreviousBox.Size);
            }
            newWindow.CustomMulling = CustomMulling;

            newWindow.ParentWindowset = oParentWindowset;
            newWindow.ParentCommon = oParentCommon;
            newWindow.ParentWrapping = oParentWrapping;
            newWindow.EmailMessages = EmailMessages;
            newWindow.CustomUnitType = sCustomUnitType;

            if ((questionGroups != null))
            {
                newWindow.QuestionGroups = (QuestionGroupList)questionGroups.Clone();
            }
            if ((standards != null))
            {
                newWindow.Standards = (StandardList)standards.Clone();
            }
            if ((systemsettings != null))
            {
                newWindow.SystemSettings = (SystemSettingList)systemsettings.Clone();
            }
            if (PricingModifiers != null)
            {
                newWindow.PricingModifiers = (PricingModifierList)PricingModifiers.Clone();
            }
            if ((dimensions != null))
            {
                newWindow.Dimensions = (DimensionList)dimensions.Clone();
            }
            if ((gridpositions != null))
            {
                newWindow.GridPositions = (GridPositionList)gridpositions.Clone();
            }

            //Clone all grille if available
            foreach (AGrilleApp instGrilleApp in glAllGrilleApps)
            {
	            newWindow.AllGrilleApps.Add(instGrilleApp.Clone(dataAccess));
            }
            foreach (AGrillePattern instGrillePattern in glAllGrillePatterns)
            {
	            newWindow.AllGrillePatterns.Add(instGrillePattern.Clone(dataAccess));
            }


            //Clone the selected Grille if available.
            if (grilleapp != null)
            {
                newWindow.Grilleapp = grilleapp.Clone(dataAccess);
            }

            if (grillepattern != null)
            {
                newWindow.Grillepattern = grillepattern.Clone(dataAccess);
            }


            if (!WithoutSubunits)
            {
	            //Loop through all the child windows and clone them.
                foreach (AWindow oWindow in m_SubUnits)
                {
                    // Sub-units are always cloned deep, including their own sub-units. Adding them
                    // raises SubUnitAdded, which points their parent at the new window.
                    AWindow newSubWindow = oWindow.Clone(false, dataAccess);
                    newWindow.SubUnits.Add(newSubWindow);
                }
            }

			newWindow.SubUnitType = SubUnitType;
			// Assigned after the sub-unit loop, so the clone shares this window's parent.
			// SubUnitAdded on that parent is not raised, so the clone is not in the parent's
			// SubUnits.
			newWindow.ParentWindow = m_ParentWindow;
			newWindow.SubUnitName = this.m_sSubUnitName;
			newWindow.VisualIndicator = this.m_strVisualIndicator;
			newWindow.SubUnitShownSeparate = this.m_SubUnitShownSeparate;
			newWindow.SubUnitDisplayName = this.SubUnitDisplayName;
			newWindow.WindowLocation = this.m_iLocation;
			newWindow.ObjectType = this.m_iObjectType;
			newWindow.ProductType = this.m_iProductType;
			newWindow.BaseProductType = this.m_iBaseProductType;
			newWindow.ProductConfiguration = this.m_iProductConfiguration;
			newWindow.SeriesID = this.m_iSeriesID;
            newWindow.m_OriginalTemplates = m_OriginalTemplates;
            newWindow.m_LoadedFromTemplate = m_LoadedFromTemplate;
            newWindow.m_CurrentTemplates = m_CurrentTemplates;
            newWindow.m_sSeriesName = m_sSeriesName;
            if ((m_DetachedAnswers != null))
            {
                newWindow.DetachedAnswers = (DetachedAnswerList)m_DetachedAnswers.Clone();
            }
            // GrilleQuestionGroup and PerformanceRatingValues are cloned without a null check, so
            // both must be set before Clone is called. The constructor sets both, but Dispose
            // nulls PerformanceRatingValues.
            newWindow.GrilleQuestionGroup = (GrilleQuestionGroup)this.GrilleQuestionGroup.Clone();
            newWindow.PerformanceRatingValues = PerformanceRatingValues.Clone();
            newWindow.DisplayPerformanceData = DisplayPerformanceData;

            newWindow.ApplyImageQuestionVisible = ApplyImageQuestionVisible;
            if (AppliedImage != null)
            {
                newWindow.AppliedImage = (System.Drawing.Image)AppliedImage.Clone();
            }

            newWindow.AppliedImagePath = AppliedImagePath;

            newWindow.EntryDoorGroupID = EntryDoorGroupID;

            WindowClassLibTraceHelper.EndDebugTrace(this);

			return newWindow;
		}

        /// <summary>
        /// Adds the template's options to this window. A null template is ignored. Merged settings
        /// and detached answers are appended with AddRange, while the other lists go through Merge.
        /// </summary>
        private void MergeWithTemplate(AWindow template, bool SkipDimensions, bool SkipGrilles)
        {
            if ((template == null))
            {
                return;
            }

            questionGroups.Merge(template.QuestionGroups);

            if ((!SkipDimensions))
            {
                dimensions.Merge(template.Dimensions);
            }

            if ((!SkipGrilles))
            {
                glAllGrilleApps.Merge(template.AllGrilleApps);
                glAllGrillePatterns.Merge(template.AllGrillePatterns);
            }

            if ((template.SystemSettings != null))
            {
                if ((systemsettings == null))
                {
                    systemsettings = new SystemSettingList();
                }
                systemsettings.AddRange(template.SystemSettings);
            }
            if ((template.DetachedAnswers != null))
            {
                if ((m_DetachedAnswers == null))
                {
                    m_DetachedAnswers = new DetachedAnswerList(template.DetachedAnswers.Count);
                }
                m_DetachedAnswers.AddRange(template.DetachedAnswers);
            }
        }

        /// <summary>
        /// Gets the stop type (where to stop going to next screens)
        /// </summary>
        public override ZALDETIA.CommonLibrary.StopTypeEnum GetStopType(bool IncludeSubUnits)
        {
            // Combines stop types from questions, grille questions, dimensions, the selected
            // grille app and pattern, glass questions and sub-units, keeping the stricter one at
            // each step. Once the result is ZeroQuestion, every later source is skipped.
            var serverStopType = this.questionGroups.GetStopType();

            var overallWindowStopType = CommonFunctions.GetStricterStopType(serverStopType, this.GrilleQuestionGroup.GetStopType());
            if (overallWindowStopType != CommonLibrary.StopTypeEnum.ZeroQuestion)
            {
                overallWindowStopType = CommonFunctions.GetStricterStopType(overallWindowStopType, this.dimensions.GetStopType());
            }

            if ((grilleapp != null) && overallWindowStopType != CommonLibrary.StopTypeEnum.ZeroQuestion)
            {
                overallWindowStopType = CommonFunctions.GetStricterStopType(overallWindowStopType, this.grilleapp.GetStopType());
            }

            if ((grillepattern != null) && overallWindowStopType != CommonLibrary.StopTypeEnum.ZeroQuestion)
            {
                overallWindowStopType = CommonFunctions.GetStricterStopType(overallWindowStopType, this.grillepattern.GetStopType());

            }

            if (this.glass.Count > 0 && overallWindowStopType != CommonLibrary.StopTypeEnum.ZeroQuestion)
            {
                foreach (Glass item in this.glass)
                {
                    if (item.Questions != null)
                    {
                        overallWindowStopType = CommonFunctions.GetStricterStopType(overallWindowStopType, item.Questions.GetStopType());
                    }


                    if (overallWindowStopType == CommonLibrary.StopTypeEnum.ZeroQuestion)
                    {
                        break;
                    }
                }
            }

            if (overallWindowStopType != CommonLibrary.StopTypeEnum.ZeroQuestion)
            {
                foreach (AWindow oSubWindow in m_SubUnits)
                {
                    // Sub-units shown separately count only when IncludeSubUnits is true. The flag
                    // is passed down through nested sub-units.
                    if ((!oSubWindow.SubUnitShownSeparate) || (IncludeSubUnits))
                    {
                        overallWindowStopType = CommonFunctions.GetStricterStopType(overallWindowStopType, oSubWindow.GetStopType(IncludeSubUnits));
                        if (overallWindowStopType == CommonLibrary.StopTypeEnum.ZeroQuestion)
                        {
                            break;
                        }
                    }
                }
            }

            return overallWindowStopType;
        }

        /// <summary>
        /// This function will load all questions and options (choices) from all windows
        /// in the WindowTemplateCombo object.  Backend code will call this once if there
        /// are more than one wid for each product line.  If there is only one wid for a
        /// product line, this template object will be loaded on creation.
        /// </summary>
        /// <param name="templates">
        /// WindowTemplateCombo object containing all wids for
        /// a particular product line.
        /// </param>
        public sealed override void LoadFromTemplates(WindowTemplateCombo templates)
		{
			if (templates == null)
			{
				return;
			}
			if (!templates.Loaded)
			{
				// Template combos are filled lazily from data access on first use.
				odataaccess.FillWindowTemplateCombo(templates);
			}

			this.DefaultWindowPropertiesFromTemplates(templates);

			m_LoadedFromTemplate = true;
			m_OriginalTemplates = templates;
			m_CurrentTemplates = templates;

			// Sub-unit templates normally skip grilles. Glass sub-units are the exception when the
			// site config enables grilles on glass sub-units.
			bool loadGrilles = !templates.IsSubUnit;

			//Here we need to check if the subunit is of type Glass that is shown separately from the main window
			//we need to pull in grilles as it is showing theobject even when the subunit type is set to glass if the grilles on glass option 
			//is turned on in the site that we are working with
			if (!loadGrilles && (templates.SubUnitType == SubUnitTypes.Glass) && LibraryObject != null && LibraryObject.ParadigmPlusAppConfig != null
				&& LibraryObject.ParadigmPlusAppConfigTyped.GrillesOnGlassSubunits)
			{
				//we need to pull in grilles for the subunit glass so set the boolean variable back to true
				loadGrilles = true;
			}
			
			// Options from every other window ID in the combo are merged into this window. The
			// window's own ID is skipped because its options are already present.
			foreach (int instWindowID in templates.WindowIDs)
			{
				// don't merge yourself
				if (instWindowID != this.wid)
				{
					// Each GetWindow call is a data-access round trip per template window ID.
					AWindow window = (AWindow)odataaccess.GetWindow(instWindowID, oParentWindowset);

					MergeWithTemplate(window, templates.IsSubUnit, !loadGrilles);
				}

			}

			// Detached answers collected during the merge are re-attached to matching questions
			// when the group and question exist and the answer ID is not already present.
			// Unmatched ones are discarded, and the list is set to null afterward.
			if ((m_DetachedAnswers != null))
			{
				foreach (DetachedAnswer item in m_DetachedAnswers)
				{
					QuestionGroup group = questionGroups[item.QuestionGroupID];
					if ((group != null))
					{
						Question question = group.Questions[item.QuestionID];
						if ((question != null))
						{
							if ((question.Answers[item.Answer.ID] == null))
							{
								question.Answers.InsertInOrder(item.Answer);
								question.HasHelp = question.HasHelp || item.Answer.HasHelp;
							}
						}
					}
				}
				m_DetachedAnswers.Clear();
				m_DetachedAnswers = null;
			}

			// For a sub-unit with its own type window, questions are narrowed to that window's
			// groups and dimensions are replaced outright. This must happen after the merge loop
			// so the merged extras are removed.
			if (templates.IsSubUnit && templates.SubUnitTypeWindowID != -1 && templates.SubUnitTypeWindowID != wid)
			{
				AWindow MergeWindow = (AWindow)odataaccess.GetWindow(templates.SubUnitTypeWindowID, oParentWindowset);
				questionGroups.RemoveAllExcept(MergeWindow.QuestionGroups, false);
				dimensions.Clear();
				dimensions.Merge(MergeWindow.Dimensions);
			}

			// Questions from RemoveWindowIDs are stripped after merging. The window's own ID is
			// again skipped so its own questions survive.
			foreach (int instWindowID in templates.RemoveWindowIDs)
			{
				// don't remove questions merged from YOUR OWN windows
				if (instWindowID != this.wid)
				{
					AWindow window = (AWindow)odataaccess.GetWindow(instWindowID, oParentWindowset);
					questionGroups.RemoveAllQuestions(window.QuestionGroups);
				}
			}

			// Grilles already present on the window are also cleared when grilles are not loaded,
			// not just left unmerged.
			if (!loadGrilles)
			{
				//Clear all grilles if grilles are not pulled in
				glAllGrilleApps.Clear();
				glAllGrillePatterns.Clear();
			}

			// Iterates backward so RemoveAt on questions and groups does not shift indexes still
			// to be visited. Check box and combo box questions with no answers are dropped, and so
			// are groups left empty.
			for (int i = questionGroups.Count - 1; i >= 0; i--)
			{
				QuestionGroup newgroup = (QuestionGroup)questionGroups[i];
				for (int j = newgroup.Questions.Count - 1; j >= 0; j += -1)
				{
					Question newquestion = (Question)newgroup.Questions[j];

					// When the library config flag is set, questions reset to unanswered instead
					// of to their default answer. Without a library object or config, the default
					// answer is used.
					newquestion.ResetAnswer(LibraryObject != null && LibraryObject.ParadigmPlusAppConfig != null ? LibraryObject.ParadigmPlusAppConfigTyped.ApplyUnansweredInsteadOfDefaultAnswer : false);

					//Checking for null / empty lists *should not* be necessary
					//but these *nulls* are gettin on my nerves.

					if (newquestion.QuestionType == QuestionTypes.MultiChoiceText || newquestion.QuestionType == QuestionTypes.MultiChoiceNumeric)
					{
						if (newquestion.Answers.Count == 0)
						{
							newgroup.Questions.RemoveAt(j);
						}
					}

				}

				if (newgroup.Questions.Count == 0)
				{ //if group has no more questions
					questionGroups.RemoveAt(i);
				}
			}

			if ((IsSubUnit == false))
			{
				StandardList tempstandardlist;
				if (SeriesID > 0 & ProductTypeID > 0 & ShapeID > 0 & BaseProductTypeID > 0)
				{
					tempstandardlist = (StandardList)odataaccess.GetAllWindowStandards(this.WID, this.SeriesID, this.ProductTypeID, this.ShapeID, this.BaseProductTypeID, this.ProductConfigurationID);
				}
				else
				{
					tempstandardlist = (StandardList)odataaccess.GetAllWindowStandards(this.WID);
				}

				// Uses the non-short-circuit | operator, so the new list replaces the existing one
				// whenever standards was already set or the query returned anything.
				if (standards != null | tempstandardlist.Count > 0)
				{
					standards = tempstandardlist;
				}
			}
		}

        private void DefaultWindowPropertiesFromTemplates(WindowTemplateCombo templates)
        {
            this.sShortDescription = templates.ShortDescription;
            this.m_iShape = templates.Shape;
            this.m_iSeriesID = templates.SeriesID;
            this.m_iBaseProductType = templates.BaseProductType;
            this.m_iProductType = templates.ProductType;
            this.m_iSubUnitType = templates.SubUnitType;
            this.m_iProductConfiguration = templates.ProductConfiguration;
            this.m_sSeriesName = templates.SeriesBackendName;
            // Sub-units never keep standards. The later standards lookups also only run for
            // non-sub-units.
            if ((IsSubUnit && this.standards != null))
            {
                this.standards.Clear();
            }
        }

        /// <summary>
        /// The current template object that is loaded. This can be used to check
        /// if the template for an AWindow is in a specific product line or type of
        /// window.
        /// </summary>
        public sealed override WindowTemplateCombo CurrentTemplates
        {
            get { return m_CurrentTemplates; }
        }

        /// <summary>
        /// Management of 'windows' AWindow templates.  This function is used to replace the
        /// Questions, Choices and possibly Dimensions for an AWindow object.  One use of
        /// this function would be to replace the 'standard' templates that are loaded for a
        /// particular combination of series-wpbd-shape.  Another would be to set a product line
        /// when the range of product lines to select from in a set of AWindows numbers more than one.
        /// example.
        /// 
        /// private sub NotifyProductLineChanged()
        /// 
        ///	aWindow.Transform(new WindowTemplateCombo(aNewProductLine));
        ///
        /// end sub
        /// </summary>
        /// <param name="templates">
        /// WindowTemplateCombo object containing a list of WIDs to load
        /// options from.
        /// </param>
        public sealed override void Transform(WindowTemplateCombo templates)
        {
            Transform(templates, false);
        }

        private void Transform(WindowTemplateCombo templates, bool Loading)
        {
            // Transform only applies to a window that was loaded from templates. Passing the
            // current templates again does nothing.
            if ((!m_LoadedFromTemplate) || templates == null || ((Object)templates).Equals(m_CurrentTemplates))
            {
                return;
            }

            // m_CurrentTemplates is switched before the BeforeWindowTransform hook runs. If the
            // hook returns false, the previous templates are restored before the method exits.
            WindowTemplateCombo OldTemplates = m_CurrentTemplates;
            m_CurrentTemplates = templates;

            if (!templates.Loaded)
            {
                odataaccess.FillWindowTemplateCombo(templates);
            }

            if (!OldTemplates.Loaded)
            {
                odataaccess.FillWindowTemplateCombo(OldTemplates);
            }

            /// <summary>
            /// This is a pertinant touch point for code that needs to run before
            /// the window transform actually occurs.
            /// </summary>
            if ((!Loading) && (LibraryObject != null) && (LibraryObject.BeforeWindowTransform(this, ref templates, OldTemplates) == false))
            {
                //don't do the reset on the count of false
                m_CurrentTemplates = OldTemplates;
                return;
            }

            if (!templates.Loaded)
            {
                odataaccess.FillWindowTemplateCombo(templates);
            }
            m_CurrentTemplates = templates;

            DefaultWindowPropertiesFromTemplates(templates);

            // Options are re-merged and pruned only when the set of window IDs actually differs.
            // Otherwise only the descriptive properties and standards are refreshed.
            if (!templates.SameWindows(OldTemplates))
            {
                AWindow NewWindow = (AWindow)odataaccess.GetWindow(this.wid, this, templates);
                // Merging first and then calling RemoveAllExcept leaves exactly the new template's
                // dimensions, questions, settings and grilles. Existing entries that still apply
                // keep their answers.
                MergeWithTemplate(NewWindow, false, false);

                dimensions.RemoveAllExcept(NewWindow.Dimensions);
                questionGroups.RemoveAllExcept(NewWindow.QuestionGroups, true); //StopAtGroup = True
                if ((systemsettings != null))
                {
                    systemsettings.RemoveAllExcept(NewWindow.SystemSettings);
                }
                glAllGrilleApps.RemoveAllExcept(NewWindow.AllGrilleApps);
                glAllGrillePatterns.RemoveAllExcept(NewWindow.AllGrillePatterns);
                // Answers that no longer match an available choice after pruning are cleared here.
                dimensions.ClearInvalidAnswers();
                questionGroups.ClearInvalidAnswers();

                // A selected grille app or pattern that no longer exists in the pruned lists is
                // dropped, so the selection never points outside the available lists.
                if ((grilleapp != null) && glAllGrilleApps.FindByGAI(grilleapp.GAI) == null)
                {
                    Grilleapp = null;
                }

                if ((grillepattern != null) && glAllGrillePatterns.FindByGPI(grillepattern.GPI) == null)
                {
                    Grillepattern = null;
                }

                ResetCommonDescriptors();
            }

            if ((IsSubUnit == false))
            {
                StandardList tempstandardlist;
                if (SeriesID > 0 & ProductTypeID > 0 & ShapeID > 0 & BaseProductTypeID > 0)
                {
                    tempstandardlist = (StandardList)odataaccess.GetAllWindowStandards(this.WID, this.SeriesID, this.ProductTypeID, this.ShapeID, this.BaseProductTypeID, this.ProductConfigurationID);
                }
                else
                {
                    tempstandardlist = (StandardList)odataaccess.GetAllWindowStandards(this.WID);
                }

                if (standards != null | tempstandardlist.Count > 0)
                {
                    standards = tempstandardlist;
                }
                //Holds the History Data
                if (Opening == false)
                {
                    if (GlassStatus == true)
                    {
                        glglass.BillOfMaterialsDirty = true;
                        glglass.PricingModifiersDirty = true;
                    }
                    else
                    {
                        boms.BillOfMaterialsDirty = true;
                        pricingmodifiers.PricingModifiersDirty = true;
                    }
                }
            }

            /// <summary>
            /// This is the after transform section of the code where the library can 
            /// run whatever code it needs to.
            /// </summary>
            if ((!Loading) && (LibraryObject != null))
            {
                LibraryObject.AfterWindowTransform(this, templates, OldTemplates);
            }
		}

		/// <summary>
		/// Detached answers from a QuestionGroup that is no longer in this window
		/// as the result of a transform.
		/// </summary>
		public sealed override DetachedAnswerList DetachedAnswers
		{
			get { return m_DetachedAnswers; }
			set { m_DetachedAnswers = value; }
		}


		/// <summary>
		/// This is where you initialize all of your variables created in the Libraryobject DocDrawObject
		/// </summary>
		public override void InitializeWindow()
		{
		}

		public override void InitializeWindowAfterLoad()
		{
		}

		public sealed override ZALDETIA.CommonLibrary.ParadigmPerformanceList paradigmPerformanceList
		{ 
			get { return ppl; }
			set { ppl = value; }
		}

		public sealed override double CurrentCPDealerPrice
		{
			get { return m_dCurrentCPDealerPrice; }
			set { m_dCurrentCPDealerPrice = value; }
		}

		public sealed override bool CurrentCPDealerPriceOverride
		{
			get { return m_bCurrentCPDealerPriceOverride; }
			set { m_bCurrentCPDealerPriceOverride = value; }
		}

		/// <summary>
		/// PropertyBag is a hashtable to contain all the properties of an AWindow object which can be used either in
		/// Backend or Client. This is to make AWindow class flexible enough without having to change any functionality in windowclass.
		/// This was initially needed to add the Client Security functionality without changing the functionality of the DALs. 
		/// </summary>
		public sealed override System.Collections.Hashtable PropertyBag
		{
			get { return m_ahPropertyBag; }
			set { m_ahPropertyBag = value; }
		}

		public override System.Collections.Generic.List<NameValue> SizingCalculations
		{
			get
			{
				// Never returns null. A null assigned through the setter is replaced on the next
				// get.
				if (m_oSizingCalculationsList == null)
				{
					m_oSizingCalculationsList = new System.Collections.Generic.List<NameValue>();
				}
				return m_oSizingCalculationsList;
			}
			set
			{
				m_oSizingCalculationsList = value;
			}
		}

		/// <summary>SubUnits of this window</summary>
		public sealed override SubUnitList SubUnits
		{
			get { return m_SubUnits; }
		}

		/// <summary>
		/// Changing the type of a window loaded from templates transforms it to a combo derived
		/// from the current one with the new type.
		/// </summary>
		public sealed override SubUnitTypes SubUnitType
		{
			get { return m_iSubUnitType; }
			set
			{
				if (m_iSubUnitType != value)
				{
					m_iSubUnitType = value;

					// The field is set before Transform so DefaultWindowPropertiesFromTemplates
					// and the hooks see the new type.
					if (m_LoadedFromTemplate)
					{
						Transform(new WindowTemplateCombo(m_CurrentTemplates, value));
					}
				}
			}
		}

        public sealed override WindowGrid WindowsGrid
        {
            get { return m_WindowGrid; }
            set { m_WindowGrid = value; }
        }

        public sealed override System.IDisposable ADP
		{
			get { return m_ADP; }
			set { m_ADP = value; }
		}

		public sealed override bool SubUnitShownSeparate
		{
			get { return m_SubUnitShownSeparate; }
			set
			{
				// Showing a sub-unit separately removes its name from descriptor prefixes, so
				// descriptors are rebuilt.
				if (m_SubUnitShownSeparate != value)
				{
					m_SubUnitShownSeparate = value;
					ResetCommonDescriptors();
				}
			}
		}

		public sealed override string SubUnitName
		{
			get { return m_sSubUnitName; }
			set
			{
				// Setting the name also overwrites SubUnitDisplayName. A custom display name has
				// to be set after the name.
				if (m_sSubUnitName != value)
				{
					m_sSubUnitName = value;
					SubUnitDisplayName = value;
					ResetCommonDescriptors();
				}
			}
		}

		public sealed override string SubUnitDisplayName { get; set; }

		public sealed override string VisualIndicator
		{
			get { return m_strVisualIndicator; }
			set
			{
				if (m_strVisualIndicator != value)
				{
					m_strVisualIndicator = value;
				}
			}
		}

		/// <summary>
		/// Sub-units inherit this window's parent objects and its grille engine. Descriptors are
		/// rebuilt because the sibling count per type may have changed.
		/// </summary>
		private void SubUnitAdded(AWindow w)
		{
			w.ParentWindow = this;
			//Unit the subunit to the parent (this) win
			w.ParentCommon = this.oParentCommon;
			//Set the subunit parent objects
			w.ParentWindowset = this.oParentWindowset;
			w.ParentWrapping = this.oParentWrapping;
			w.GrilleEngine = this.oGrilleEngine;
			//REFERENCED GRID ENGINE FROM MAIN WINDOW because GAI is set as we ref the GE on main window
			ResetCommonDescriptors();
		}

		private void SubUnitRemoved(AWindow w)
		{
			ResetCommonDescriptors();
		}

		private void ResetCommonDescriptors()
		{
			// Descriptors are always rebuilt from the main window down, so one change in any
			// sub-unit renames the whole tree consistently.
			ResetCommonDescriptors(GetMainWindow(), string.Empty, true);
		}

		/// <summary>
		/// Recursively assigns CommonDescriptor to every dimension and question of a window and its
		/// sub-units. A sub-unit adds its SubUnitName to the prefix only when it is not the only
		/// sub-unit of its type, its type is not SubUnit, and it is not shown separately. Example:
		/// two Glass sub-units named "Top" and "Bottom" give descriptors like "Top Width" and
		/// "Bottom Width", while a single Glass sub-unit keeps the plain "Width".
		/// </summary>
		private static void ResetCommonDescriptors(AWindow window, string ParentDescriptorPrefix, bool SingleSubunit)
		{
			string Prefix = ParentDescriptorPrefix;
			if (!SingleSubunit && window.SubUnitType != SubUnitTypes.SubUnit && !window.SubUnitShownSeparate)
			{
				Prefix = ParentDescriptorPrefix + window.SubUnitName + " ";
			}

			foreach (Dimension dim in window.Dimensions)
			{
				dim.CommonDescriptor = Prefix + dim.BackendName;
			}
			foreach (QuestionGroup group in window.QuestionGroups)
			{
				foreach (Question question in group.Questions)
				{
					question.CommonDescriptor = Prefix + question.BackendName;
				}
			}

			foreach (SubUnitTypes type in window.SubUnits.Types)
			{
				var subunits = window.SubUnits.GetByType(type);
				// SingleSubunit is recomputed per type group, so uniqueness is judged among
				// siblings of the same type, not across all sub-units.
				SingleSubunit = subunits.Count == 1;
				foreach (AWindow subwindow in subunits)
				{
					ResetCommonDescriptors(subwindow, Prefix, SingleSubunit);
				}
			}
		}


		/// <summary>
		/// Reference to the Parent Window object if this is a subunit.
		/// </summary>
		public sealed override AWindow ParentWindow
		{
			get { return m_ParentWindow; }
			set { m_ParentWindow = value; }
		}
		public sealed override GrilleQuestionGroup GrilleQuestionGroup
		{
			get { return m_oGrilleQuestionGroup; }
			set { m_oGrilleQuestionGroup = value; }
		}
		#endregion
	}
}
