namespace WeltaRia
{
    using ZALDETIA.CommonLibrary;
    using ZALDETIA.CommonLibrary.NameValue;
    using ZALDETIA.CommonLibrary.Quotation;
    using DorroTo.RenderControl.Primes;
    using WeltaRia.Data;
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Linq;


    public partial class WindowGroup : AWindowGroup
    {
        private const int SerializationVersion = 2;
        private const string DEBUG_SPACER = "     ";

        private WindowSetList windowSets;
        private MullList hmulls;
        private WeltaRia.Data.IDataAccess odataaccess;
        private int basenumber;
        private bool bCallConfiguratorOnQtyChange;
        private bool debugmode;
        private bool bScreensRequired;
        private bool bTipToTipMasonryVisible = true;
        private bool bTipToTipBrickMouldVisible = true;
        private bool bTipToTipROVisible = true;

        private CalculateStartYsVersions m_eCalculateStartYsVersion;
        private bool m_ForceCalculateStartYs;


        /// <summary>
        /// Paradigm Plus Application configuration information that cannot be stored in Paradigm Plus.
        /// </summary>
        private ParadigmPlusAppConfig m_oParadigmPlusAppConfig;
        private MullingWorkflows m_eMullingWorkflow;

        private System.Collections.Hashtable m_ahPropertyBag;

        private ZALDETIA.CommonLibrary.PricingVersions m_ePricingVersion;
        private ZALDETIA.CommonLibrary.NameValue.clsNameValueList m_alReportValues;
        private ZALDETIA.CommonLibrary.Quotation.AssemblyTypes m_eAssemblyType;
        private LimitationList m_alCustomInclusionLimitations;

        /// <summary>
        /// Special Order Drawings sent from the Log for Expedited or Drawings Only Products
        /// </summary>
        private System.Collections.ArrayList m_oSpecialOrderDrawing;

        /// <summary>
        /// Did the Log send over any special drawing information (Drawings Only product)
        /// </summary>
        private bool m_bHaveSpecialOrderDrawing;

        private System.Collections.Generic.Dictionary<int, System.Collections.ArrayList> m_lSpecialOrderDrawings;

        private int leadtime;
        private float fQuantity;
        /// <summary>
        /// MullWindowGroupList for MullingWorkflow Version 4
        /// </summary>
        private MullWindowGroupList mullwindowgroup;
        private ZALDETIA.CommonLibrary.NameValue.clsNamefValueList m_alDiscounts;
        private ZALDETIA.CommonLibrary.DiscountInfoList m_AvailableDiscounts;
        private ZALDETIA.CommonLibrary.PromotionList m_AvailablePromotions;
        private ZALDETIA.CommonLibrary.WarrantyList m_lWarrantiesAvailable;
        private MIREVELLibrary libraryobject;
        private AGrilleEngine grilleengine;
        private float m_fRotationAngle;
        private bool m_bDisposing;
        private bool m_bGenerateBOM;
        private bool m_bDrawEntireUnitDimensions;
        private bool m_bUpdatePKRunning;
        private ZALDETIA.CommonLibrary.ParadigmPerformanceList ppl;
        private CommonList alAdditionalLines;
        private CommonList m_alAdditionalLinesOriginal;
        private System.Collections.ArrayList alAdditionalLinesIDs;
        private SubUnitList m_oSubUnits = new SubUnitList();
        private string m_sConfiguratorPostProcessData;
        private string m_sDescription;
        private string m_sProductCode;
        private System.Guid m_gID;
        private System.Guid m_gLineItemMasterID = System.Guid.Empty;
        private string m_sOverallRO;
        private string m_sLongDescription;
        private string m_sShortDescription;
        private string m_sLongConfigDescription;
        private string m_sShortConfigDescription;
        private float m_fROHeight;
        private float m_fROWidth;
        private string m_sOverAllUnitSize;
        private string m_sUValue;
        private string m_sDPRating;
        private string m_sSolarHeatGain;
        private string m_sVisibleLightTransmittance;
        private string m_sAirInfiltration1;
        private string m_sAirInfiltration2;
        private string m_sUValue2;
        private string m_sSolarHeatGain2;
        private string m_sVisibleLightTransmittance2;

        private float m_fOABrickmouldWidth;
        private float m_fOABrickmouldHeight;
        private string m_sWarehouseLocation;
        private ZALDETIA.CommonLibrary.NameValue.clsNameValueList m_oExtraFields;


        private string m_gFinishFacilityID;


        private ZALDETIA.CommonLibrary.NameValue.clsNameValueLists m_alCustomFieldCollection;

        private string m_sSeries;
        private string m_sFamily;
        private string m_sUnitType;
        private string m_sCategory1;
        private string m_sCategory2;
        private string m_sCategory3;
        private string m_sCategory4;
        private string m_sCategory5;
        private float m_fWeight;
        private float m_fShippingVolume;
        private string m_sCategoryCode;
        private ArrayList m_alLineColors;
        private System.DateTime m_dtMarkupDate;
        private List<clsBrokenOutDescription> m_oBrokenOutDescriptionList;
        private bool m_isFromQuoteTemplate;
        private string m_sCommentRoomField;

        private bool m_bRapidResponse;
        private int m_iRapidResponseReasonID;

        private ZALDETIA.CommonLibrary.Quotation.clsQuotation m_oQuote;
        private bool m_bNeedsExtraServerProcessing;
        private DimensionList m_oDimensions;
        private bool m_bGrowSize;

        // Tip to Tip screen/stile capabilities
        private bool bTipToTipSashOpeningVisible;
        private bool bTipToTipGlassVisible;
        private bool bTipToTipInsideJambVisible;
        private bool bTipToTipScreenVisible;
        private bool bTipToTipGrilleVisible;
        private bool bTipToTipUpperSashOnlyVisible;
        private bool bTipToTipLowerSashOnlyVisible;
        private TipToTipTypes eTipToTipType;
        private DimensionList m_oTipToTipDimensions;
        private bool bTipToTipVisible;
        private bool bKeepGrowVisible;

        // TFS#18570 Track when the user has overridden the Approval
        private bool m_bOnceSpecialOrderApproved;
        private MullWindowGroupList m_oMWGListIfListenToWrapSeparately;
        private bool m_bLookAtWrapUnitSeparatelyForLastGenerate;
        /// <summary>
        /// TFS - #22163
        /// For changing brands, need to keep track of this bc the
        /// destructor will waste the memory withing the mulls MWGs.
        /// I don't Dispose of the original list as is still used but
        /// I do delelete the entries that are a result of the line 
        /// item being active and geenrated.
        /// </summary>
        private MullWindowGroupList m_oOriginalMWGsDuringBrandChange;

        ///  TFS 25169 - for localization, need the room number and room name so they can be combined
        /// together for consistency on text pdf output.
        private ARoom m_oRoom;

        private System.IDisposable m_ADP;

        // Stored forcable approval value so user can move between PK_Dimension screens if DummyPK has
        // been generated.  If ForceQuoteSpecialOrderApproval is Forceable, then the IsForceForwardable 
        // check clears this flag and prevents the caller from assuming the flag is forced.
        private ZALDETIA.CommonLibrary.QuoteSpecialOrderApprovalChanges m_oForceQuoteSpecialOrderApproval;
        private bool m_bRunningBOMGeneration;
        private bool m_bStackingInProgress;
        private bool m_bChangingUnit;
        private bool m_bDeletingUnit;


        /// <summary>
        /// Indicates the PKManaged (Parameter Keeper managed) calculations
        /// were used to do the StartY calculations.
        /// </summary>
        private bool m_bStartYCalculationsPKManaged;
        /// <summary>
        /// Stores the Wrap Prefs.
        /// For Client UI support.
        /// </summary>
        private int m_iWrapPrefsUsed;

        /// <summary>
        /// Used for the differentiation of Normal WindowGroups and UnitBase and TPA WindowGroups
        /// </summary>
        private WindowGroupContexts m_eContext;

        private IExtraFieldRepository _extraFieldRepo; // used because Managers.ExtraFieldManager needs a line item manager to fuction

        /// <summary>
        /// Gets the Wrap Prefs used.
        /// </summary>
        public override int WrapPrefsUsed
        {
            get
            {
                return this.m_iWrapPrefsUsed;
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="WindowGroup"/> class.
        /// </summary>
        public WindowGroup()
        {
            this.InitVars();
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="WindowGroup"/> class.
        /// </summary>
        /// <param name="oDA">O DA.</param>
        /// <param name="oppl">The oppl.</param>
        public WindowGroup(WeltaRia.Data.IDataAccess oDA,
            ZALDETIA.CommonLibrary.ParadigmPerformanceList oppl)
        {
            this.ppl = oppl;
            this.DataAccess = oDA;
            InitVars();
        }

        /// <summary>
        /// Gets or sets a value indicating whether the window group is going to use
        /// the old schema (based on Mull Objects) or whether this should
        /// use the fenmero schenma (use toolkit to do startys).
        /// </summary>
        [Obsolete("All systems with Calnovio use schema 3", true)]
        public sealed override bool UseFENMEROSchema
        {
            get
            {
                return true;
            }
            set
            {
            }
            
        }

        /// <summary>
        /// Gets or sets the ReportValues for reporting from logistic tables
        /// </summary>
        public sealed override ZALDETIA.CommonLibrary.NameValue.clsNameValueList ReportValues
        {
            get
            {
                return this.m_alReportValues;
            }
            set
            {
                this.m_alReportValues = value;
            }

        }

        /// <summary>
        /// Gets or sets the Version of the mulling workflow to use.
        /// </summary>
        public sealed override MullingWorkflows MullingWorkflow
        {
            get
            {
                return m_eMullingWorkflow;
            }

            set
            {
                m_eMullingWorkflow = value;
            }
        }

        /// <summary>
        /// Gets or sets the StartY Calculation Version to use.
        /// </summary>
        public sealed override CalculateStartYsVersions CalculateStartYsVersion
        {
            get
            {
                return m_eCalculateStartYsVersion;
            }

            set
            {
                m_eCalculateStartYsVersion = value;
            }
        }

        /// <summary>
        /// Gets or sets whether to Force the Calculation of StartYs regardless of other conditions.
        /// </summary>
        public sealed override bool ForceCalculateStartYs
        {
            get
            {
                return m_ForceCalculateStartYs;
            }

            set
            {
                m_ForceCalculateStartYs = value;
            }
        }

        /// <summary>
        /// Gets a value indicating whether cutting information should be updated when a DrawMe is sent down.
        /// </summary>
        public sealed override bool DrawMeUpdatesStartYs
        {
            get
            {
                return (this.CalculateStartYsVersion == CalculateStartYsVersions.StartYsDoneWithDrawMeCalls);
            }
        }

        /// <summary>
        /// Gets a value indicating whether WindowSet Mulls are to be managed by the WindowGroup.
        /// </summary>
        public sealed override bool WSMullsInWindowGroup
        {
            get
            {
                return this.CalculateStartYsVersion != CalculateStartYsVersions.StartYsDoneWithDrawMeCalls;
            }
        }

        public sealed override void Dispose()
        {
            m_bDisposing = true;
            // Runs first because ClearAllData ends by calling UpdateGrilleEngine, which still
            // needs the grille engine that is disposed just below.
            this.ClearAllData();
            if (this.grilleengine != null)
            {
                this.grilleengine.Dispose();
                this.grilleengine = null;
            }
            // Goes through the property, but m_bDisposing is already true, so this cannot lazily
            // create a library only to dispose it again.
            if (this.LibraryObject != null)
            {
                this.LibraryObject.DisposeMe();
                this.libraryobject = null;
            }

            if (this.WriteVerboseDebugMessage != null)
            {
                this.WriteVerboseDebugMessage = null;
            }

            if (this.m_ADP != null)
            {
                this.m_ADP.Dispose();
                this.m_ADP = null;
            }

            // Window group level sub units are disposed before the handlers are detached and the
            // list cleared, so clearing raises no removal callbacks into a half-disposed group.
            foreach (AWindow oWin in this.SubUnits) oWin.Dispose();
            this.SubUnits.WindowRemoved -= SubUnits_WindowRemoved;
            this.SubUnits.WindowAdded -= SubUnits_WindowAdded;
            this.SubUnits.Clear();
        }

        public sealed override Hashtable PropertyBag
        {
            get
            {
                return this.m_ahPropertyBag;
            }
            set
            {
                this.m_ahPropertyBag = value;
            }
        }

        /// <summary>
        /// Gets or sets the performance list.
        /// </summary>
        public sealed override ZALDETIA.CommonLibrary.ParadigmPerformanceList paradigmPerformanceList
        {
            get
            {
                return this.ppl;
            }
            set
            {
                this.ppl = value;
            }
        }

        /// <summary>
        /// Gets or sets the assembly type.
        /// </summary>
        public sealed override ZALDETIA.CommonLibrary.Quotation.AssemblyTypes AssemblyType
        {
            get
            {
                return this.m_eAssemblyType;
            }
            set
            {
                this.m_eAssemblyType = value;
            }
        }

        /// <summary>
        /// Gets or sets the ID of the window group.
        /// </summary>
        public sealed override System.Guid ID
        {
            get
            {
                return this.m_gID;
            }
            set
            {
                this.m_gID = value;
            }
        }

        /// <summary>
        /// Generates the description of the window group through the library object.
        /// </summary>
        public override void GenerateDescription()
        {
            this.m_sDescription = string.Empty;
            this.LibraryObject.GenerateWindowgroupDescription(new GenerateWindowgroupDescriptionParams(this));
        }

        /// <summary>
        /// Gets or sets a value indicating whether screens are required.
        /// </summary>
        public sealed override bool ScreensRequired
        {
            get
            {
                return this.bScreensRequired;
            }
            set
            {
                this.bScreensRequired = value;
            }
        }

        /// <summary>
        /// Gets or sets the configurator post process data.
        /// </summary>
        public sealed override string ConfiguratorPostProcessData
        {
            get
            {
                return this.m_sConfiguratorPostProcessData;
            }
            set
            {
                this.m_sConfiguratorPostProcessData = value;
            }
        }

        /// <summary>
        /// Gets or sets the application configuration information.
        /// </summary>
        public sealed override ParadigmPlusAppConfig ParadigmPlusAppConfig
        {
            get
            {
                return this.m_oParadigmPlusAppConfig;
            }
            set
            {
                this.m_oParadigmPlusAppConfig = value;
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether a BOM can be generated.
        /// </summary>
        public sealed override bool CanGenerateBOM
        {
            get
            {
                return this.m_bGenerateBOM;
            }
            set
            {
                this.m_bGenerateBOM = value;
            }
        }

        public sealed override WeltaRia.WindowList GetAllWindows()
        {
            WindowList owl = new WindowList();
            foreach (AWindowset oWs in this.windowSets)
            {
                foreach (AWindow oWin in oWs.Windows)
                {
                    owl.Add(oWin);
                }
            }
            return owl;
        }

        /// <summary>
        /// Gets a list of all the windows and subunits in this window group.
        /// This list is regenerated for every call so it is more performance efficient to call once
        /// and store the result if you are looping through the results.
        /// </summary>
        /// <returns>A WindowList containing all of the windows and sub units.</returns>
        public sealed override WindowList GetAllWindowsAndSubunits()
        {
            WindowList owl = this.GetAllWindows();
            int iCurrent = 0;
            // The list grows while it is walked, so each sub unit added is itself visited and its
            // own sub units appended; this flattens every depth. A foreach would throw because the
            // list changes during enumeration.
            while (iCurrent < owl.Count)
            {
                owl.AddRange(owl[iCurrent].SubUnits.GetAllSubUnits());
                ++iCurrent;
            }
            return owl;
        }

        /// <summary>
        /// Gets a list of all the windows in the window group and subunits of each specified
        /// with the given flags
        /// This list is regenerated for every call so it is more performance efficient to call once
        /// and store the result if you are looping through the results.
        /// </summary>
        /// <param name="includeWindowsetSubunits">Specifies whether to include subunits below the windowsets.</param>
        /// <param name="includeWindowGroupSubunits">Specifies whether to include subunits at the windowgroup level.</param>
        /// <returns>A WindowList containing all of the windows and the subunits specified with the given flags.</returns>
        public sealed override WindowList GetAllWindowsAndSubunits(bool includeWindowsetSubunits,
            bool includeWindowGroupSubunits)
        {
            WindowList owl = this.GetAllWindowsAndSubunits();

            if (includeWindowsetSubunits)
            {
                //Add windowset level subunits
                foreach (AWindowset oWs in this.windowSets)
                {
                    if (oWs.SubUnits != null)
                    {
                        owl.AddRange(oWs.SubUnits.GetAllSubUnits());
                    }
                }
            }

            //Add Windowgroup level subunits
            if (includeWindowGroupSubunits && (this.m_oSubUnits != null))
            {
                owl.AddRange(this.m_oSubUnits.GetAllSubUnits());
            }
            
            return owl;
        }

        public sealed override AWindow GetWindow(System.Guid ID)
        {
            WeltaRia.AWindowset oWS;
            return this.FindWindowByID(ID, out oWS);
        }

        public sealed override AWindowset GetLowerWindowsetForCenterStack(AWindowset UpperWS)
        {
            // In this workflow stacking follows list order, so the lower section is simply the
            // previous one; the first section (index 0) or one not in the list (index -1) has
            // nothing below it.
            if (this.MullingWorkflow == MullingWorkflows.AddSideBySide)
            {
                int iIndex = this.WindowSets.IndexOf(UpperWS);
                if (iIndex <= 0) return null;
                else return this.WindowSets[iIndex - 1];
            }
            
            AWindowset aResult = null;
            
            // Look through all the bottom mulls for Front sub unit lines
            foreach (Mull oMull in UpperWS.BottomMulls)
            {
                // look only at FrontSubUnit lines
                foreach (IMulled aWS in oMull.BottomWindowSets)
                {
                    if (aResult == null) 
                    {
                        aResult = (AWindowset)aWS;
                    }
                    else if (aResult != aWS)
                    {
                        // Return null to satisfy AT_SST_1_LTD when there are multiple front SubUnits of different widths
                        return null;
                    }
                }
            }

            // Null also comes back when the upper section has no bottom mulls.
            return aResult;
        }

        /// <summary>
        /// Gets or sets the Quantity
        /// </summary>
        public sealed override float Quantity
        {
            get
            {
                return this.fQuantity;
            }
            set
            {
                this.fQuantity = value;
            }
        }

        /// <summary>
        /// Finds a window by its ID.  All WindowSets are searched to find the AWindow attached to it.
        /// </summary>
        /// <param name="ID">The Id.</param>
        /// <param name="ws">The WindowSet containing the AWindow.</param>
        /// <returns>AWindow</returns>
        public sealed override AWindow FindWindowByID(System.Guid ID, out AWindowset ws)
        {
            ws = null;
            // Window sets are searched first, and the window group level sub units only when no
            // window set holds the ID.
            if (this.windowSets == null) return null;

            AWindow w;
            foreach (AWindowset oWs in this.windowSets)
            {   
                // Search in the Subunits of this Windowset
                w = oWs.SubUnits.FindWindowOrSubUnit(ID);
                if (w == null)
                {
                    // Search AWindow level SubUnits if it wasn't found in the Windowset SubUnits.
                    w = oWs.Windows.FindWindowOrSubUnit(ID);
                }
               
                if (w != null)
                {
                    ws = oWs;
                    return w;
                }
            }

            // Also search at the WindowGroup level
            return this.SubUnits.FindWindowOrSubUnit(ID);
        }

        /// <summary>
        /// Finds a Mull by its ID.  All WindowSets are searched to find the AWindow attached to it.
        /// </summary>
        /// <param name="ID">The Id.</param>
        /// <param name="ws">The WindowSet containing the Mull.</param>
        /// <returns>Mull.</returns>
        public sealed override Mull FindMullByID(System.Guid ID, out AWindowset ws)
        {
            ws = null;
            // Window group level horizontal mulls are checked before any window set's own mulls;
            // ws stays null when the mull is found here.
            Mull oMull = hmulls[ID];
            if (oMull != null) return oMull;

            if (this.windowSets == null)
            {
                return null;
            }

            foreach (AWindowset oWs in this.windowSets)
            {
                oMull = oWs.mulls[ID];
                if (oMull != null)
                {
                    ws = oWs;
                    return oMull;
                }
            }

            return null;
        }

        public sealed override WindowSetList GetWindowsetsContainingMull(Mull Mull)
        {
            // Capacity is sized for the worst case, where every window set holds the mull.
            WindowSetList owsList = new WindowSetList(this.WindowSets.Count);
            foreach (AWindowset oWS in this.WindowSets)
            {
                if (oWS.mulls.Contains(Mull))
                {
                    owsList.Add(oWS);
                }
            }
            return owsList;
        }

        private void WindowSetIsAdded(AWindowset w)
        {
            // Force recalculation when a windowset WindowIsAdded
            this.ForceCalculateStartYs = true;

            Windowset ws = (Windowset)w;
            // Event handlers attached here must be detached again in AWindowSetIsDeleted and
            // ClearAllData, or removed sets stay reachable through their events.
            ws.ParentWindowGroup = this;
            ws.WindowAdded += new Windowset.OnWindowAddedHandler(WindowIsAdded);
            ws.HMullAdded += new Windowset.OnHMullAddedHandler(HMullAdded);
        }       

        private System.Collections.ArrayList VertifyHMulls()
        {
            System.Collections.ArrayList alLimitations = new System.Collections.ArrayList();
            // A single window set has no neighbours to misalign with, so nothing is checked.
            if (this.windowSets.Count > 1)
            {
                //Check all windowsets that are only one window wide using height as base for widths
                for (int i = 0; i < this.windowSets.Count; i++)
                {
                    WeltaRia.AWindowset w = this.windowSets[i];
                    if (w.NumberHigh == 1)
                    {
                        //Now check the tops of the mulls vs the bottoms of associated windows
                        double dHeight = -1;
                        for (int j = 0; j < w.Windows.Count; j++)
                        {
                            WeltaRia.AWindow win = w.Windows[j];
                            if (win.TopMull != null)
                            {
                                // -1 marks "no reference height yet"; the first top mull found
                                // sets the height that every later top mull in the same set must
                                // match exactly. For example, StartY 10 plus Height 2 gives 12, so
                                // a neighbour ending at 12.5 adds a limitation.
                                if (dHeight == -1)
                                {
                                    dHeight = win.TopMull.StartY + win.TopMull.Height;
                                }
                                else if (dHeight != (win.TopMull.StartY + win.TopMull.Height))
                                {
                                    Limitations l = new Limitations();
                                    l.LimitationLevel = LimitationLevels.CannotBuild;
                                    l.Message = WindowClassLibraryResources.Strings.ErrorThisHorizontalMullDoesNotLineUpWithTheMullsNextToIt;
                                    l.LimitationType = LimitationTypes.Mull;
                                    l.ReferenceToSource = win.TopMull;
                                    l.DisplayInLimitationPreview = false;
                                    alLimitations.Add(l);
                                }
                            }
                        }
                    }
                }
            }
            return alLimitations;
        }

        /// <summary>
        /// Verify stacking relationships among windowsets.
        /// each windowset much be stackable on each other in ascending order
        /// </summary>
        /// <returns>ArrayList of WeltaRia.Limitations</returns>
        private System.Collections.ArrayList VerifyStackingInclusions()
        {
            System.Collections.ArrayList alLimitations = new System.Collections.ArrayList();
            if (this.windowSets.Count > 1)
            {
                // Each set is checked only against the next one in list order, so the pairs (0,1),
                // (1,2) and so on are compared, and the last set is never checked against anything
                // above it.
                for (int i = 0; i < this.windowSets.Count; i++)
                {
                    if ((i + 1) < this.windowSets.Count)
                    {
                        // Hits the data access object once per adjacent pair; unlike
                        // GenerateCustomInclusionLimitations there is no caching here.
                        var alAllowableStacks =
                            odataaccess.GetIncludes(this.windowSets[i].WSID);
                        if (!alAllowableStacks.Contains(this.windowSets[i + 1].WSID))
                        {
                            WeltaRia.Limitations l = new WeltaRia.Limitations();
                            l.LimitationLevel = WeltaRia.LimitationLevels.CannotBuild;
                            l.Message = string.Format(WindowClassLibraryResources.Strings.AWindowsetCannotStackedOnaWindowset,
                                this.windowSets[i + 1].DisplayName,
                                this.windowSets[i].DisplayName);
                            l.LimitationType = WeltaRia.LimitationTypes.Stack;
                            l.ReferenceToSource = this.windowSets[i + 1];
                            l.DisplayInLimitationPreview = false;
                            alLimitations.Add(l);
                        }
                    }
                }
            }
            return alLimitations;
        }

        /// <summary>
        /// Calculates the custom inclusions limitations
        /// Or
        /// Keeps from recalculating by caching.
        /// </summary>
        /// <returns>A <see cref="LimitationList"/> containing the custom inclusion limitations</returns>
        public override LimitationList CalcCustomInclusionLimitations()
        {
            // The result is cached on first use and a copy is returned, so callers may change the
            // returned list without touching the cache. Nothing shown here resets the cache, so it
            // is built at most once unless it is cleared elsewhere.
            if (m_alCustomInclusionLimitations == null)
            {
                m_alCustomInclusionLimitations = GenerateCustomInclusionLimitations(true);
            }

            return new LimitationList(m_alCustomInclusionLimitations);
        }

        /// <summary>
        /// Generates the stacking limitations for the right and top mulls of each windowset.
        /// </summary>
        /// <param name="SkipAlignedWithMulls">S skip aligned with mulls.</param>
        /// <returns>WeltaRia.LimitationList</returns>
        protected LimitationList GenerateCustomInclusionLimitations(bool SkipAlignedWithMulls)
        {
            LimitationList myList = new LimitationList();

            // Cache the include lists for reuse so they are not repetitively retrieved from the database.
            Dictionary<int, System.Collections.Generic.List<int>> bottomIncludeMap = new Dictionary<int, System.Collections.Generic.List<int>>(Math.Max(0, this.windowSets.Count - 1));
            Dictionary<int, System.Collections.Generic.List<int>> rightIncludeMap = new Dictionary<int, System.Collections.Generic.List<int>>(Math.Max(0, this.windowSets.Count - 1));

            foreach (AWindowset oWS in this.windowSets)
            {
                // Right
                if (oWS.RightMulls.Count != 0)
                {
                    System.Collections.Generic.List<int> allowableStacks;
                    if (!rightIncludeMap.TryGetValue(oWS.WSID, out allowableStacks))
                    {
                        var filter = new StackingInclusionFilter(oWS.WSID, MullingSides.Right);
                        allowableStacks = DataAccess.GetIncludes(new StackingInclusionFilterList(filter));
                        rightIncludeMap.Add(oWS.WSID, allowableStacks);
                    }
                    foreach (Mull oMull in oWS.RightMulls)
                    {
                        // When SkipAlignedWithMulls is true, standard mulls are exempt and only
                        // the other mull types are checked against the include list.
                        if (!SkipAlignedWithMulls || oMull.MullType != MullTypes.FactoryMull)
                        {
                            foreach (AWindowset aWS in oMull.RightWindowSets)
                            {
                                if (!allowableStacks.Contains(aWS.WSID))
                                {
                                    Limitations lim = new Limitations();
                                    lim.LimitationLevel = LimitationLevels.CannotBuild;
                                    lim.Message = String.Format(WindowClassLibraryResources.Strings.AWindowsetCannotMullToTheRightOfaWindowset,
                                        aWS.Name, oWS.Name);
                                    lim.LimitationType = LimitationTypes.Stack;
                                    lim.ReferenceToSource = aWS;
                                    lim.DisplayInLimitationPreview = false;
                                    myList.Add(lim);
                                }
                            }
                        }
                    }
                }
                
                // HT
                MullList topMulls = oWS.TopMulls;
                if (topMulls.Count != 0)
                {
                    System.Collections.Generic.List<int> allowableStacks;
                    if (!bottomIncludeMap.TryGetValue(oWS.WSID, out allowableStacks))
                    {
                        var filter = new StackingInclusionFilter(oWS.WSID, MullingSides.Top);
                        allowableStacks = DataAccess.GetIncludes(new StackingInclusionFilterList(filter));
                        bottomIncludeMap.Add(oWS.WSID, allowableStacks);
                    }
                    foreach (Mull oMull in topMulls)
                    {
                        if (!SkipAlignedWithMulls || oMull.MullType != MullTypes.FactoryMull)
                        {
                            foreach (AWindowset aWS in oMull.TopWindowSets)
                            {
                                if (!allowableStacks.Contains(aWS.WSID))
                                {
                                    Limitations lim = new Limitations();
                                    lim.LimitationLevel = LimitationLevels.CannotBuild;
                                    lim.Message = String.Format(WindowClassLibraryResources.Strings.AWindowsetCannotMullAboveaWindowset,
                                        aWS.Name, oWS.Name);
                                    lim.LimitationType = LimitationTypes.Stack;
                                    lim.ReferenceToSource = aWS;
                                    lim.DisplayInLimitationPreview = false;
                                    myList.Add(lim);
                                }
                            }
                        }
                    }
                }
            }

            return myList;
        }

        /// <summary>
        /// Clears all WindowSets, Windows, and Mulls from the WindowGroup.
        /// </summary>
        public sealed override void ClearAllData()
        {
            // The sets are copied first, because the loop below removes them from windowSets and
            // removing from a collection while enumerating it would throw.
            ArrayList lstWindowSets = new ArrayList();

            foreach (AWindowset w in this.windowSets)
            {
                lstWindowSets.Add(w);
            }

            foreach (AWindowset iWS in lstWindowSets)
            {
                Windowset ws = (Windowset)iWS;
                // The handlers are unhooked before Dispose so the disposed set cannot call back
                // into this group.
                ws.WindowAdded -= new Windowset.OnWindowAddedHandler(WindowIsAdded);
                ws.HMullAdded -= new Windowset.OnHMullAddedHandler(HMullAdded);
                ws.Dispose();
                this.windowSets.Remove(iWS);
            }

            // Clear Additional Lines
            this.AdditionalLines.Clear();

            //Clear Additional Lines Orig
            this.AdditionalLinesOriginal.Clear();

            //Clear Mulls
            this.mulls.Clear();
            this.hmulls.Clear();

            //Reset GWA cache
            if (this.mullwindowgroup != null)
            {
                this.mullwindowgroup.Clear();
                this.mullwindowgroup = null;
            }

            this.UpdateGrilleEngine();
        }

        public void UpdateGrilleEngine()
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup UpdateGrilleEngine");
            //This should be the case which updates the grille engine, but does not have extra UI features.
            if (this.grilleengine != null)
            {
                // Rebuilt from scratch each time, so the engine's lists always mirror windowSets
                // with no stale or duplicate entries. This does nothing until DataAccess has
                // supplied an engine.
                this.grilleengine.Windows.Clear();
                this.grilleengine.WindowSets.Clear();

                foreach (AWindowset oWs in this.windowSets)
                {
                    this.grilleengine.WindowSets.Add(oWs);
                    foreach (AWindow w in oWs.Windows)
                    {
                        // An engine already assigned to a window or pattern is kept; only missing
                        // ones are filled in.
                        if (w.GrilleEngine == null)
                        {
                            w.GrilleEngine = this.grilleengine;
                        }
                        if (null != w.Grillepattern)
                        {
                            if (null == w.Grillepattern.grilleEngine)
                            {
                                w.Grillepattern.grilleEngine = this.grilleengine;
                            }
                        }
                        this.grilleengine.Windows.Add(w);
                    }
                }
            }
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        public override System.Collections.ArrayList CombineGrilleBars(bool AddToWindow)
        {
            return this.CombineGrilleBars(AddToWindow, true);
        }

        public override System.Collections.ArrayList CombineGrilleBars(bool AddToWindow, bool DoDraw)
        {
            System.Collections.ArrayList alPrimeContainers = this.GetPrimeContainers(DoDraw);
            string sName = "";
            for (int wsIndex = 0; wsIndex < this.WindowSets.Count; wsIndex++)
            {
                AWindowset aWS = this.WindowSets[wsIndex];
                for (int winIndex = 0; winIndex < aWS.Windows.Count; winIndex++)
                {
                    AGrillePattern grille = aWS.Windows[winIndex].Grillepattern;
                    if (null != grille)
                    {
                        System.Collections.Generic.List<string> lName = new System.Collections.Generic.List<string>();
                        for (int GrilleBarsIndex = 0; GrilleBarsIndex < grille.GrilleBars.Count; GrilleBarsIndex++)
                        {
                            for (int PrimeContainersIndex = 0; PrimeContainersIndex < grille.GrilleBars[GrilleBarsIndex].oPC.oLayers.Count; PrimeContainersIndex++)
                            {
                                sName = ((DorroTo.RenderControl.Primes.LayerContainer)grille.GrilleBars[GrilleBarsIndex].oPC.oLayers[PrimeContainersIndex]).sLayerName;
                                // Grille bars are merged once per layer name per window, not once
                                // for every bar that carries the layer.
                                if (!lName.Contains(sName))
                                {
                                    lName.Add(sName);
                                    GrilleBarRemoval gbr = new GrilleBarRemoval(this.m_oParadigmPlusAppConfig);
                                    SegmentList upperGrille = null;
                                    upperGrille = gbr.CombineGrilleBars(grille.GrilleBars, sName);

                                    if (upperGrille != null && upperGrille.Count > 0)
                                    {
                                        // Add combined grill bar's into new layer container
                                        DorroTo.RenderControl.Primes.LayerContainer oLayer =
                                            new DorroTo.RenderControl.Primes.LayerContainer("Combined " + sName);
                                        DorroTo.RenderControl.Primes.PrimeContainer oNewPrimeContainer =
                                            new DorroTo.RenderControl.Primes.PrimeContainer();
                                        DorroTo.RenderControl.Primes.DrawRegion oNewDrawRegion =
                                            new DorroTo.RenderControl.Primes.DrawRegion(DorroTo.RenderControl.Primes.PrimeFill.None);
                                        foreach (ISegment oSeg in upperGrille)
                                        {
                                            oLayer.AddPrime(oSeg.GetDrawPrime());
                                        }

                                        if (AddToWindow)
                                        {   //Option to ignore the Combined Layer when drawing is disabled.
                                            grille.oPC.AddLayer(oLayer);
                                        }
                                        else
                                        {   //Place combined primecontainer seperate from window and drawing options are available.
                                            oNewPrimeContainer.AddLayer(oLayer);
                                            alPrimeContainers.Add(oNewPrimeContainer);
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
            }

            // Containers from GetPrimeContainers also hold the original layers. Any container with
            // a layer whose name lacks "Combined" has all its primes cleared, so only merged
            // output remains to be drawn.
            if (!AddToWindow)
            {
                //We created new PC's and moved the combined to those... but it duplicated all layers... need to clear out non combined
                foreach (DorroTo.RenderControl.Primes.PrimeContainer pc in alPrimeContainers)
                {
                    for (int pcIndex = 0; pcIndex < pc.oLayers.Count; pcIndex++)
                    {
                        if (!((DorroTo.RenderControl.Primes.LayerContainer)pc.oLayers[pcIndex]).sLayerName.Contains("Combined"))
                        {
                            pc.ClearPrimes();
                        }
                    }
                }
            }

            return alPrimeContainers;
        }

        public sealed override void SetRotationAngle(bool Enable, System.Collections.ArrayList Angles)
        {
            WindowClassLibTraceHelper.AddDebugTrace(this, "WindowGroup SetRotationAngle");
            //for each window
            foreach (AWindowset w in this.windowSets)
            {
                foreach (WeltaRia.AWindow win in w.Windows)
                {
                    win.oPC.AllowRotation = Enable;
                    if ((Angles != null))
                    {
                        // Angles are appended, not replaced, so calling this repeatedly with the
                        // same list adds duplicate entries to ValidRotationAngles.
                        win.oPC.ValidRotationAngles.AddRange(Angles);
                    }
                    //for glass
                    foreach (WeltaRia.Glass glass in win.glass)
                    {
                        glass.oPC.AllowRotation = Enable;
                        if ((Angles != null))
                        {
                            glass.oPC.ValidRotationAngles.AddRange(Angles);
                        }
                    }
                    //for grilles
                    if (null != win.Grillepattern)
                    {
                        win.Grillepattern.oPC.AllowRotation = Enable;
                        if ((Angles != null))
                        {
                            win.Grillepattern.oPC.ValidRotationAngles.AddRange(Angles);
                        }
                        foreach (WeltaRia.GrilleBar bars in win.Grillepattern.GrilleBars)
                        {
                            bars.oPC.AllowRotation = Enable;
                            if ((Angles != null))
                            {
                                bars.oPC.ValidRotationAngles.AddRange(Angles);
                            }
                        }
                    }
                }
                //for mulls in windowsets
                foreach (WeltaRia.Mull mull in w.mulls)
                {
                    mull.oPC.AllowRotation = Enable;
                    if ((Angles != null))
                    {
                        mull.oPC.ValidRotationAngles.AddRange(Angles);
                    }
                }
            }
            //for mulls in window group
            foreach (WeltaRia.Mull mull in this.mulls)
            {
                mull.oPC.AllowRotation = Enable;
                if ((Angles != null))
                {
                    mull.oPC.ValidRotationAngles.AddRange(Angles);
                }
            }

            foreach (AMullWindowGroup oMWG in this.mullWindowGroups)
            {
                this.SetRotationAngle(oMWG, Enable, Angles);
            }

            // The unit is redrawn once, after every part including the nested mull window groups
            // has the new rotation settings.
            this.DrawMe();
            WindowClassLibTraceHelper.EndDebugTrace(this);
        }

        private void SetRotationAngleAndDraw(AMullWindowGroup oMWG, object DrawingParameter, DrawType DrawingParameterType)
        {
            // The angle is set before drawing so both the common and wrapping drawings use the
            // current rotation. The change then recurses into every child group.
            oMWG.CommonDLL.RotationAngle = this.RotationAngle;

            if (DrawingParameterType == DrawType.Default)
            {
                oMWG.CommonDLL.DrawMe();
                oMWG.WrappingDLL.DrawMe();
            }
            else if (DrawingParameterType == DrawType.DrawingSectionNumber)
            {
                // For DrawingSectionNumber, DrawingParameter must convert to an int; any other
                // type falls through to the cast to DrawingSection below.
                int iSectionNumber = System.Convert.ToInt32(DrawingParameter);
                oMWG.CommonDLL.DrawMe(iSectionNumber);
                oMWG.WrappingDLL.DrawMe(iSectionNumber);
            }
            else
            {
                DrawingSection oDrawingSection = (DrawingSection)DrawingParameter;
                oMWG.CommonDLL.DrawMe(oDrawingSection);
                oMWG.WrappingDLL.DrawMe(oDrawingSection);
            }

            foreach (AMullWindowGroup oChild in oMWG.Children)
            {
                SetRotationAngleAndDraw(oChild, DrawingParameter, DrawingParameterType);
            }
        }

        private void SetRotationAngle(AMullWindowGroup oMWG)
        {
            oMWG.CommonDLL.RotationAngle = this.RotationAngle;
            foreach (AMullWindowGroup oChild in oMWG.Children)
            {
                SetRotationAngle(oChild);
            }
        }

        private void SetRotationAngle(AMullWindowGroup oMWG, bool Enable, System.Collections.ArrayList Angles)
        {
            oMWG.CommonDLL.oPC.AllowRotation = Enable;
            if (Angles != null)
            {
                oMWG.CommonDLL.oPC.ValidRotationAngles.AddRange(Angles);
            }

            oMWG.WrappingDLL.oPC.AllowRotation = Enable;
            if (Angles != null)
            {
                oMWG.WrappingDLL.oPC.ValidRotationAngles.AddRange(Angles);
            }

            // Only the common drawing takes the angle here; the wrapping drawing gets only the
            // rotation permission and angle list.
            oMWG.CommonDLL.RotationAngle = this.RotationAngle;

            foreach (AMullWindowGroup oChild in oMWG.Children)
            {
                SetRotationAngle(oChild, Enable, Angles);
            }
        }

        public sealed override void SetRotationAngle(bool Enable)
        {
            this.SetRotationAngle(Enable, null);
        }

        /// <summary>
        /// Additional lines are used to add more lines to the BoM for a given windowgroup.
        /// This typically applies to length based items like heat strip, handrail, etc.
        /// </summary>
        public sealed override CommonList AdditionalLines
        {
            get
            {
                return this.alAdditionalLines;
            }
            set
            {
                this.alAdditionalLines = value;
            }
        }

        /// <summary>
        /// Additional line IDs for Additional lines
        /// </summary>
        public sealed override ArrayList AdditionalLinesIDs
        {
            get
            {
                return this.alAdditionalLinesIDs;
            }
            set
            {
                this.alAdditionalLinesIDs = value;
            }
        }

        public sealed override CommonList AdditionalLinesOriginal
        {
            get
            {
                return this.m_alAdditionalLinesOriginal;
            }
            set
            {
                this.m_alAdditionalLinesOriginal = value;
            }
        }

        /// <summary>
        /// Set this equal to true to call the configurator and the changeQTy method on quantity changes
        /// This should be false for wrapping code.
        /// </summary>
        public sealed override bool CallConfiguratorOnQtyChange
        {
            get
            {
                return this.bCallConfiguratorOnQtyChange;
            }
            set
            {
                this.bCallConfiguratorOnQtyChange = value;
            }
        }

        /// <summary>
        /// The data access object used to access the database
        /// </summary>
        public sealed override IDataAccess DataAccess
        {
            get { return this.odataaccess; }
            set
            {
                this.odataaccess = value;
                // Temporary bug fix until we can pass the Sunroom workflow info all the way through the system.
                if (this.MullingWorkflow == MullingWorkflows.StandardStacking 
                    && odataaccess != null
                    && odataaccess.InSunRoomConfigurator)
                {
                    this.MullingWorkflow = MullingWorkflows.SunRoom;
                }
                //if the grille engine isn't possibly set yet, attempt to set it once
                if (this.grilleengine == null && this.odataaccess != null)
                {
                    this.grilleengine = (AGrilleEngine)(this.odataaccess.GetGrilleEngine());
                }
            }
        }

        #region WindowSetList and AWindowSetList events

        public void WindowSetIsDeleted()
        {
            // Force recalculation when a Windowset is added/removed
            this.ForceCalculateStartYs = true;

            this.UpdateGrilleEngine();
            this.CalculateSeqID();
        }

        public void AWindowSetIsDeleted(AWindowset aws)
        {
            Windowset ws = (Windowset)aws;
            ws.WindowAdded -= new Windowset.OnWindowAddedHandler(WindowIsAdded);
            ws.HMullAdded -= new Windowset.OnHMullAddedHandler(HMullAdded);
        }

        #endregion

        #region Windowset (Windowlist) event methods

        /// <summary>
        /// placeholder for the hmull AddedEvent args start
        /// </summary>
        /// <param name="mull">mull have been added</param>
        private void HMullAdded(Mull mull)
        {
            // Guarded so the same mull raised twice is kept only once in the group's list.
            if (!this.mulls.Contains(mull))
                this.mulls.Add(mull);
        }

        #endregion

        public sealed override void WindowIsAdded()
        {
            // Force recalculation when a window is added/removed
            this.ForceCalculateStartYs = true;

            this.UpdateGrilleEngine();
            this.CalculateSeqID();
        }

        public sealed override MIREVELLibrary LibraryObject
        {
            get
            {
                // Lazily fetched from the data access object, but never once disposal has begun,
                // so a getter call during or after Dispose cannot create a fresh library that
                // would then never be released.
                if (this.libraryobject == null && this.m_bDisposing == false)
                {
                    // Assumes DataAccess has been set; with a null data access object this line
                    // throws instead of returning null.
                    this.libraryobject = (MIREVELLibrary)this.odataaccess.GetLibrary();
                }

                return this.libraryobject;
            }
            set
            {
                this.libraryobject = value;
            }
        }

        #region MultiLevelBOM serialization/deserialization methods
        private const int MultiLevelBOMSerializationVersion = 1;
        #endregion
    }
}
