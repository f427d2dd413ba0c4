using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.StockUnits;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary.Preferences;
using System.Xml;

namespace WeltaRia
{
    /// <summary>
    /// Root of a configured line item. It derives from MarshalByRefObject, so a remoting client
    /// holds a proxy to the instance and every member call crosses to the owning domain. Concrete
    /// subclasses supply nearly all behaviour. This base only raises its two events, gathers
    /// drawings and fixes the remoting lease.
    /// </summary>
    public abstract class AWindowGroup : MarshalByRefObject
    {
        public delegate void OnMullWindowGroupsGenerated();

        public event OnMullWindowGroupsGenerated MullWindowGroupsGenerated;

        /// <summary>
        /// This is a plain delegate field, not an event. Any holder of the object can invoke it or
        /// overwrite it with =, which replaces every earlier target. It is null until assigned.
        /// </summary>
        public OnWriteVerboseDebugMessageHandler WriteVerboseDebugMessage;
        public event OnRunStainedGlassConfigurator RunStainedGlassConfig;
        public abstract void ClearAllData();
        public abstract void WindowIsAdded();
        /// <summary>
        /// Obsolete with error set to true: any code that reads or writes this property through
        /// AWindowGroup fails to compile. Because it is still abstract, every concrete subclass
        /// must still override it.
        /// </summary>
        [Obsolete("Calnovio systems always use the FENMERO schema 3", true)]
        public abstract bool UseFENMEROSchema { get; set; }
        public abstract MullingWorkflows MullingWorkflow { get; set; }

        public bool VerboseDebugging { get; set; }

        public abstract CalculateStartYsVersions CalculateStartYsVersion { get; set; }

        /// <summary>
        ///  Indicates if start Ys need to be recalculated for this Window Group,
        ///  regardless of whether or not calculateStartYs is explicitly called.
        /// </summary>
        public abstract bool ForceCalculateStartYs { get; set; }

        /// <summary>
        /// Indicates whether start Ys are calculated during a call to DrawMe in the
        /// specific window group implementation
        /// </summary>
        public abstract bool DrawMeUpdatesStartYs { get; }

        public abstract bool WSMullsInWindowGroup { get; }


        /// <summary>
        ///     Returns a list of name value pairs. This gets filled in the event ObjectDone is called.
        ///     This information will then be used to pre-fill the column pieces in PKDraw.
        /// </summary>
        public abstract ZALDETIA.CommonLibrary.NameValue.clsNameValueList ReportValues { get; set; }


        /// <summary>
        /// Returns only the windows whose IDs are in the list passed in. Contrast with
        /// GetAllWindows, which takes no filter.
        /// </summary>
        public abstract WindowList GetWindows(List<Guid> Windows);
        public abstract List<WindowAndWindowset> GetWindowSetGroup(List<Guid> Windows);
        public abstract void GenerateExtraLines();

        public abstract Guid ID { get; set; }
        public abstract ZALDETIA.CommonLibrary.Quotation.AssemblyTypes AssemblyType { get; set; }
        public abstract string Description { get; set; }
        public abstract string ProductCode { get; set; }
        public virtual WebConfiguratorContext WebContext { get; set; }
        public abstract int GlassCount();
        public abstract int WindowCount();
        public abstract void GenerateDescription();
        public abstract void LoadGrillesTruncations(bool bClearHistory);
        public abstract ArrayList CombineGrilleBars(bool AddToWindow);
        public abstract ArrayList CombineGrilleBars(bool AddToWindow, bool DoDraw);

        public abstract ParadigmPlusAppConfig ParadigmPlusAppConfig { get; set; }
        public abstract string ConfiguratorPostProcessData { get; set; }
        public abstract bool CallConfiguratorOnQtyChange { get; set; }
        public abstract bool CanGenerateBOM { get; set; }


        public abstract AWindowset GetParentWindowSet(AWindow Win);
        public abstract WindowList GetAllWindows();
        /// <summary>
        /// The parameterless overload and the two-flag overload let callers choose whether subunits
        /// from window sets and from the window group are included.
        /// </summary>
        public abstract WindowList GetAllWindowsAndSubunits();
        public abstract WindowList GetAllWindowsAndSubunits(bool includeWindowsetSubunits, bool includeWindowGroupSubunits);

        public abstract AWindowset GetLowerWindowsetForCenterStack(AWindowset UpperWS);

        public abstract float Quantity { get; set; }
        public abstract bool ScreensRequired { get; set; }

        public abstract ArrayList SpecialOrderDrawing { get; set; }
        public abstract bool HaveSpecialOrderDrawing { get; set; }
        public abstract ArrayList GetSpecialOrderDrawing(DrawingSection ds);
        public abstract void SetSpecialOrderDrawing(DrawingSection ds, ArrayList oPCS);
        public abstract bool HasSpecialOrderDrawing(DrawingSection ds);

        /// <summary>
        ///     List of performance results gathered when performance measuring was enabled during the calculation.
        /// </summary>
        public abstract ParadigmPerformanceList paradigmPerformanceList { get; set; }

        /// <summary>
        ///     Used to temporarily store properties on a window group to make it vb.net compatible since vb.net classes cannot
        ///     contain dynamic properties but need to be able to store arbitrary values on a window group.
        /// </summary>
        public abstract Hashtable PropertyBag { get; set; }

        public abstract MIREVELLibrary LibraryObject { get; set; }
        public abstract AGrilleEngine GrilleEngine { get; set; }
        public abstract WindowSetList WindowSets { get; set; }
        public abstract IDataAccess DataAccess { get; set; }
        /// <summary>The brand of the group's first window set (059's parts catalog path sets it for the drawing's context).</summary>
        public int FirstBrandID { get; set; }
        public abstract ZALDETIA.CommonLibrary.NameValue.clsNamefValueList AvailableDiscounts { get; set; }
        public abstract DiscountInfoList AvailableDiscountInfos { get; set; }
        public abstract PromotionList AvailablePromotions { get; set; }
        public abstract WarrantyList WarrantiesAvailable { get; set; }
        public abstract CommonList AdditionalLines { get; set; }
        public abstract ArrayList AdditionalLinesIDs { get; set; }
        public abstract CommonList AdditionalLinesOriginal { get; set; }

        /// <summary>
        /// Looks up a mull window grouping by ID. An old ID is also accepted so that a grouping can
        /// be found after its ID has been reset.
        /// </summary>
        public abstract AMullWindowGroup FindWindowGrouping(Guid ID, Guid OldID);
        public abstract int BaseNumber { get; set; }
        public abstract MullList mulls { get; set; }
        /// <summary>
        /// The out parameter reports the window set that holds the found mull, so callers need no
        /// second search.
        /// </summary>
        public abstract Mull FindMullByID(Guid ID, out AWindowset ws);
        /// <summary>
        /// Like FindMullByID, the out parameter returns the containing window set of the found
        /// window.
        /// </summary>
        public abstract AWindow FindWindowByID(Guid ID, out AWindowset ws);
        public abstract WindowSetList GetWindowsetsContainingMull(Mull Mull);

        public abstract float RotationAngle { get; set; }
        /// <summary>
        /// Check this before calling the DrawMe overloads.
        /// </summary>
        public abstract bool UnableToDrawMe();
        public abstract void DrawMe();
        public abstract void DrawMe(int DrawSection);
        public abstract void DrawMe(DrawingSection ds);
        public abstract void SetRotationAngle(bool Enable, ArrayList Angles);
        public abstract void SetRotationAngle(bool Enable);
        public abstract ArrayList GetGrillesPrimeContainers();
        public abstract ArrayList GetPrimeContainers();
        public abstract ArrayList GetPrimeContainers(bool DoDraw);
        public abstract ArrayList GetPrimeContainers(int DrawSection);
        public abstract ArrayList GetPrimeContainers(DrawingSection ds);

        public abstract void CalculateLeadTime();
        /// <summary>
        /// Copies configuration from ASource into this group. CheckAnswerVis controls whether
        /// answer visibility is taken into account.
        /// </summary>
        public abstract void SyncWindowGroups(AWindowGroup ASource, bool CheckAnswerVis);

        /// <summary>
        /// Resets all the GUID IDs for objects under the window group (window sets, mulls, windows). This is
        /// typically to be used after new ID values have been copied for referenced objects that are NOT
        /// in the window group to ensure that ONLY IDs for reference objects are changed, and not actual IDs under
        /// the window group. For example, this is used when converting S4/5/B manufactured products under spec when
        /// quoting the products.
        /// </summary>
        /// <param name="topLevelMullWindowGroupIDsToTrack">Top level mull window group IDs that need to be mapped to the new values (for level mullgroups).
        /// If this is set to null, nothing will be tracked and no exceptions will be thrown on null references.</param>
        /// <param name="newTopLevelMullWindowGroupIDs">New IDs for top level mull window groups. If this isn't null,
        /// the new IDs passed in will be used for new IDs instead of assigning new ones. This is required when copying mullwindowgroups from
        /// a line item in an old quote with a new quote, since the IDs of the mullwindowgroups need to match for level mull stacks so when
        /// this method is used for the new window group, they need to be reset with the original IDs when the quote was created (not the new
        /// quote's IDs).</param>
        public abstract void ResetIDs(List<Guid> topLevelMullWindowGroupIDsToTrack = null, List<Guid> newTopLevelMullWindowGroupIDs = null);

        public abstract void CopyLineItemInfoOnBrandChange(AWindowGroup original);

        public abstract MIREVELCommon GetCommonObject();

        public abstract int LeadTime { get; set; }

        /// <summary>
        /// The date to price the quote on. If left as <b>null</b> then the current date on
        /// the calling process machine is used.
        /// </summary>
        public abstract DateTime PricingDate { get; set; }

        /// <summary>
        /// The date to make the calls to markup service
        /// </summary>
        public abstract DateTime MarkupDate { get; set; }

        public abstract IDisposable ADP { get; set; }
        public abstract bool DrawEntireUnitDimensions { get; set; }

        /// <summary>
        /// 	On either a facing change event either by the questions or through the API,
        /// fire this method to update the associated questions and limitations.
        /// </summary>
        public abstract void FacingChanged(Guid WindowSetID);
        public abstract void GenerateBOM();
        public abstract void CalculateBOM();

        /// <summary>
        /// Produces the XML form of the group. forHashCode lets the same path feed
        /// CalculateHashCode, and RecalculateGrouping controls whether mull groupings are rebuilt
        /// before writing.
        /// </summary>
        public abstract string GetSerialization(bool LookAtWrapUnitSeparately, int PKVersion, bool forHashCode = false,
                                                bool RecalculateGrouping = false);
        /// <summary>
        /// This overload adds boneyard matching controls: a matching level and whether mulls take
        /// part in the match.
        /// </summary>
        public abstract string GetSerialization(bool LookAtWrapUnitSeparately, int PKVersion, bool forHashCode,
                                                bool RecalculateGrouping, bool UseBoneyardMatching, int iMatchingLevel,
                                                bool BoneyardIncludeMulls);
        public abstract string GetSerialization(bool LookAtWrapUnitSeparately, bool RecalculateGroupings,
                                                int PKVersion);
        public abstract string GetSerialization(bool LookAtWrapUnitSeparately, bool RecalculateGrouping, int PKVersion,
                                                PKSerializationParams SerParams);


        /// <summary>
        /// Loads XML produced by GetSerialization and returns a string result. CheckPKUpdate
        /// requests a schema update check before loading.
        /// </summary>
        public abstract string LoadSerialization(string sXML, bool CheckPKUpdate);

        public abstract string LoadSerialization(string sXML, bool CheckPKUpdate, bool NewLineItemIDs);


        /// <summary>
        /// Load a window group serialization also include a set of preference, it will overrrid current applied
        /// preference with the set of preference to the window group.
        /// </summary>
        /// <param name="sXML">The serialized xml</param>
        /// <param name="CheckPKUpdate">Check to update the xml schema</param>
        /// <param name="NewLineItemIDs">Indicate if this serialization shoul generate a new lineitem id if logic indicated a new line item is required</param>
        /// <param name="oPrefs">The new set of preferences need to overwrite the preference group before loading the serialization, if null ,then no apply</param>
        /// <returns></returns>
        public abstract string LoadSerialization(string sXML, bool CheckPKUpdate, bool NewLineItemIDs, clsPreferencesList oPrefs);

        /// <summary>
        /// Load window group serialization with parameter which allow to specify if generate messages node for limitations
        /// </summary>
        /// <param name="sXML"></param>
        /// <param name="CheckPKUpdate"></param>
        /// <param name="NewLineItemIDs"></param>
        /// <param name="oPrefs"></param>
        /// <param name="writeMessagesNode"></param>
        /// <returns></returns>
        public abstract string LoadSerialization(string sXML, bool CheckPKUpdate, bool NewLineItemIDs, clsPreferencesList oPrefs, bool writeMessagesNode);

        /// <summary>
        /// Load window group serialization with parameter which allow to specify if generate messages node for limitations
        /// </summary>
        /// <param name="xml"></param>
        /// <param name="CheckPKUpdate"></param>
        /// <param name="NewLineItemIDs"></param>
        /// <param name="oPrefs"></param>
        /// <param name="writeMessagesNode"></param>
        /// <returns></returns>
        public abstract string LoadSerialization(XmlDocument xml, bool CheckPKUpdate, bool NewLineItemIDs, clsPreferencesList oPrefs, bool writeMessagesNode);

        /// <summary>
        /// Builds and returns groupings. The mullWindowGroups property, by contrast, holds a stored
        /// list that can be set.
        /// </summary>
        public abstract MullWindowGroupList GetMullWindowGroups(bool LookAtWrapUnitSeparately = false);

        public abstract MullWindowGroupList aMullWindowGroups { get; }
        public abstract MullWindowGroupList mullWindowGroups { get; set; }
        /// <summary>
        /// Overloads accept either a numeric value or an Answer for the mull. The shorter ones
        /// leave out the value and the mull option.
        /// </summary>
        public abstract void SetHorizontalMull(Guid MullID, float Value, MullTypes MullType, MullOption SelectedMullOption);
        public abstract void SetHorizontalMull(Guid MullID, Answer answer, MullTypes MullType, MullOption SelectedMullOption);
        public abstract void SetHorizontalMull(Guid MullID, float Value, MullTypes MullType);
        public abstract void SetHorizontalMull(Guid MullID, Answer answer, MullTypes MullType);
        public abstract void SetHorizontalMull(Guid MullID, MullTypes MullType);
        /// <summary>
        /// Recomputes mull window groups in place. Subclasses then call OnMullGroupsGenerated.
        /// </summary>
        public abstract void CalcMullWindowGroups(bool LookAtWrapUnitSeparately = false); // For core questions
        public abstract void QuestionChange(Question orig, Question newquestion);
        /// <summary>
        /// Obsolete with error set to false only warns. The old overloads still compile, but record
        /// no AnsweredBy, so prefer the overload that takes it.
        /// </summary>
        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public abstract void TrackQuestionChange(Question question, Answer answer);
        public abstract void TrackQuestionChange(Question question, Answer answer, AnsweredBy answeredBy);

        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public abstract void TrackQuestionChange(Question question, String stringvalue);
        public abstract void TrackQuestionChange(Question question, String stringvalue, AnsweredBy answeredBy);

        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public abstract void TrackQuestionChange(Question question, float floatvalue);
        public abstract void TrackQuestionChange(Question question, float floatvalue, AnsweredBy answeredBy);

        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public abstract void TrackMullQuestionChange(ExtensibleMullQuestion question, ExtensibleMullAnswer answer, Mull mull);
        public abstract void TrackMullQuestionChange(ExtensibleMullQuestion question, ExtensibleMullAnswer answer, Mull mull, AnsweredBy answeredBy);

        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public abstract void TrackMullQuestionChange(ExtensibleMullQuestion question, String stringvalue, Mull mull);
        public abstract void TrackMullQuestionChange(ExtensibleMullQuestion question, String stringvalue, Mull mull, AnsweredBy answeredBy);

        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public abstract void TrackMullQuestionChange(ExtensibleMullQuestion question, float floatvalue, Mull mull);
        public abstract void TrackMullQuestionChange(ExtensibleMullQuestion question, float floatvalue, Mull mull, AnsweredBy answeredBy);
        public abstract void MullQuestionChange(Mull mull, ExtensibleMullQuestion OldQuestion, ExtensibleMullQuestion NewQuestion);


        /// <summary>
        ///    call calcalllimitations and also PK logic in winodwgroup level.
        /// </summary>
        /// <param name="CalculateWindowGroupLimitations">calculate window group level limitations</param>
        public abstract void CalcAllLimitationsRunPK(bool CalculateWindowGroupLimitations);

        /// <summary>
        /// The shorter overloads give fewer switches, and their defaults for Edit and RunPKLogic
        /// come from the subclass. The returned ArrayList holds the limitation results.
        /// </summary>
        public abstract ArrayList CalcAllLimitations(bool LookAtWrapUnitSeparately, bool GenerateMullWindowGroups, bool Edit, bool RunPKLogic);
        public abstract ArrayList CalcAllLimitations(bool LookAtWrapUnitSeparately, bool GenerateMullWindowGroups, bool Edit);
        public abstract ArrayList CalcAllLimitations(bool LookAtWrapUnitSeparately, bool GenerateMullWindowGroups = false);

        public abstract LimitationList CalcCustomInclusionLimitations();

        /// <summary>
        /// The Before and After hooks below bracket this calculation. ForceCalculateStartYs and
        /// DrawMeUpdatesStartYs decide whether it also runs implicitly.
        /// </summary>
        public abstract void CalculateStartYs();
        public abstract bool HasCustomMullUnits();
        public abstract bool DebugMode { get; set; }

        public abstract void QuestionChangeLogic(Question changedquestion, Question origquestion);
        public abstract void BeforeCalculateStartYs();
        public abstract void AfterCalculateStartYs();
        public abstract bool UpdatePKRunning { get; set; }

        public abstract bool AllWindowSetsAreOneHigh();
        public abstract bool AllWindowsHaveHeightAndWidth();

        public abstract bool BothMullInSameGroup(Mull m1, Mull m2);

        public abstract ArrayList GetAllWindowsetsTouchingBottomMull(Mull m);
        public abstract ArrayList GetAllWindowsetsTouchingTopMull(Mull m);
        public abstract AWindowset GetBelowUnit(int row, int column, AWindowset aSource);
        public abstract AWindowset GetLeftUnit(int row, int column, AWindowset aSource);
        public abstract int GetLeftWindowCount(AWindowset w);
        public abstract ArrayList GetLeftWindowSets(int row, int Column);
        public abstract int GetMaxColumns(WindowSetList WindowSets);
        public abstract int GetMaxRows(WindowSetList WindowSets);
        public abstract int GetMinCols(WindowSetList WindowSets);
        public abstract AWindowset GetNextWindowSet(AWindowset aw);
        public abstract int GetRightWindowSetHMullCount(AWindowset aw);
        public abstract int GetRightWindowSetMullCount(AWindowset aw, ArrayList alTypes);
        public abstract int GetRightWindowSetMullCount(AWindowset aw, List<MullTypes> alTypes);
        public abstract ArrayList GetRightWindowSets(ArrayList Rows, int Column);
        public abstract AWindow GetTopWindow(AWindowset TopWindowset, AWindow w);
        public abstract AWindowset GetTopWindowset(AWindowset aw);
        public abstract AWindowset GetTopWindowsetCustom(AWindowset aw);
        public abstract AWindowset GetTopWindowsetCustom(AWindowset aw, AWindow w);
        public abstract ArrayList GetTopWindowsetsCustom(AWindowset aw);
        public abstract AWindowset GetWindowSetInBelowRow(AWindowset ws, int row, ArrayList Columns);
        public abstract bool HasAlignedVMulls();
        public abstract bool HasAlignedWithMulls(bool VerticalMullsOnly);
        public abstract bool HasBottomMull(AWindowset aw, Mull mull);
        public abstract bool HasLeftWindowSet(AWindowset aw);
        public abstract bool HasRightWindowSet(AWindowset aw);
        public abstract bool HasUpperWindowset(AWindowset aw);
        public abstract bool HaveWindowBelowMe(Mull m, AWindowset ws);
        public abstract int HorizontalMullsCount();
        public abstract bool IsBelowWindowSet(AWindowset w, AWindowset xRef);
        public abstract bool IsFirstWindow(AWindow w, AWindowset aw);
        public abstract bool IsLastWindow(AWindow w, AWindowset aw);
        public abstract bool IsLeftWindowSet(AWindowset w, AWindowset xRef);
        public abstract bool TopMostWindowSet(AWindowset aw);
        /// <summary>
        /// Stock unit hash computed with the chosen method. DoStockUnitReverseLookup and
        /// ClearClientStockUnitID work on the matching stock unit identity.
        /// </summary>
        public abstract StockUnitHashCode CalculateSKUHashCode(StockUnitHashMethods HashMethod);
        public abstract bool DoStockUnitReverseLookup();
        public abstract void ClearClientStockUnitID();
        /// <summary>
        /// hashSourceSize is passed by ref so the implementation can report the size of the data
        /// the hash was built from.
        /// </summary>
        public abstract string CalculateHashCode(bool LookAtWrapUnitSeparately, int pkVersion, ref int hashSourceSize);

        /// <summary>
        /// Clones the current window group and also clones data from IDataAccess objects.
        /// </summary>
        /// <param name="PKVersion"></param>
        /// <returns></returns>
        public abstract AWindowGroup Clone(int PKVersion);

        /// <summary>
        /// Clones the current window group based on the snapshot supplied and also clones data from IDataAccess objects.
        /// </summary>
        /// <param name="PKVersion"></param>
        /// <returns></returns>
        public abstract AWindowGroup Clone(int PKVersion, IDataAccess dataAccess);

        /// <summary>
        /// Gets all the values from the current window group that are need to create a clone for multi-threaded
        /// paradigm objects. This snapshot only contains simple values with no references.
        /// </summary>
        /// <returns></returns>
        public abstract WindowGroupCloneSnapshot GetSnapshotForClone ();

        /// <summary>
        /// Applies the snapshot in the parameter to the current object. This can be used with the 
        /// GetSnapshotForClone function to take a snapshot of a window group and then apply the snapshot
        /// to another window group object when the property values are simple settings. This is primarily done
        /// to get window groups set for multi-threaded cloning.
        /// </summary>
        /// <param name="snapshot"></param>
        public abstract void ApplySnapshotForClone (WindowGroupCloneSnapshot snapshot);       
        public abstract void Sort();
        public abstract AWindow GetWindow(Guid ID);

        /// <summary>
        ///     Round Opening Height.
        /// </summary>
        public abstract float ROHeight { get; set; }

        /// <summary>
        ///     Round Opening Width.
        /// </summary>
        public abstract float ROWidth { get; set; }

        /// <summary>
        /// Overall RO.
        /// </summary>
        public abstract string OverallRO { get; set; }

        /// <summary>
        /// This is the primary reporting field for Window Groups which stores the overall physical size 
        /// of the window group/item, typically comprising of one or more window sets. This is typically
        /// used on a unit or multi-unit line item and is configurable by the factories as to whether or 
        /// not to include frame and/or screen. For example, a single tilt wash unit that is 2'0" W x 3'6" H
        /// that includes a screen when configured to include screen would have an OAS of 2'0" W x 3'7" H.
        /// 
        /// Use this field (i.e. as opposed to TipToTip fields) if you are selling or reporting on units & multiunits.
        /// Typically, you will do this on slabs, although it can still be used if you want to report on
        /// the frame.
        /// </summary>
        public abstract string OverAllUnitSize { get; set; }

        /// <summary>
        ///  Window Group U Value, If Contains more than one window set, the results are the
        ///  sum of all U values, regardless of the size
        /// </summary>
        public abstract string UValue { get; set; }

        /// <summary>
        ///     Window Group Design Pressure, If Contains more than one window set, the
        ///     results are based on which design pressure comes first
        /// </summary>
        public abstract string DPRating { get; set; }

        /// <summary>
        ///     Window Group Solar Heat Gain, If Contains more than one window set, the results
        ///     are the sum of all SHGC values, regardless of the size
        /// </summary>
        public abstract string SolarHeatGain { get; set; }

        /// <summary>
        ///     Window Visible Light Transmittance Value, If Contains more than one window set, the results are the sum of all
        ///     VLT values, regardless of the size
        /// </summary>
        public abstract string VisibleLightTransmittance { get; set; }

        /// <summary>
        ///     Secondary Window Solar Heat Gain Value. This Solar Heat Gain is used when the primary heat gain for NFRC fails
        ///     For example, used for custom IGU configurations
        /// </summary>
        public abstract string SolarHeatGain2 { get; set; }
        public abstract string AirInfiltration1 { get; set; }
        public abstract string AirInfiltration2 { get; set; }

        /// <summary>
        ///     Secondary Window Visible Light Transmittance Value. This Visible Light Transmittance is used when the primary
        ///     Visible Light Transmittance for NFRC fails
        ///     For example, used for custom IGU configurations
        /// </summary>
        public abstract string VisibleLightTransmittance2 { get; set; }

        /// <summary>
        ///     Secondary Window U Value. This U Value is used when the primary U Value for NFRC fails
        ///     For example, used for custom IGU configurations
        /// </summary>
        public abstract string UValue2 { get; set; }

        /// <summary>
        /// Warehouse Locatin for the window group
        /// </summary>
        public abstract string WarehouseLocation { get; set; }

        public abstract ZALDETIA.CommonLibrary.NameValue.clsNameValueList ExtraFields { get; set; }



        public abstract string LongDescription { get; set; }
        public abstract string ShortDescription { get; set; }

        public abstract List<clsBrokenOutDescription> BrokenOutDescriptions { get; set; }

        /// <summary>
        ///     Contains the ToD that this room/construction is located. Mostly used with VLS in warehouses. When a unit is
        ///     "placed" in a construction, the parent construction's ToD is copied to the unit so the warehouse person
        ///     knows where to put the unit.
        /// </summary>
        public abstract string CommentRoomField { get; set; }

        public abstract bool FromQuoteTemplate { get; set; }

        public abstract string LongConfigDescription { get; set; }
        public abstract string ShortConfigDescription { get; set; }

        /// <summary>
        /// This method has been replaced by FinishFacilityIdentifier, which allows tied S4 BPIDs to be used
        /// when specified instead of just using the local curve type. Users should stop using this method if at all possible.
        /// </summary>
        [Obsolete("FinishFacilityID should no longer be used. Use FinishFacilityIdentifier instead.")]
        public abstract Guid FinishFacilityID { get; }


        /// <summary>
        /// This method returns an identifier for the Finish Facility which should be used for sizing. By default,
        /// this is the Finish Facility's ID, however, if the Tied BPID (i.e. enterprise ID) is specified on the curve,
        /// it will be used instead, with a "BPID#{ID}" prepended to the string to differentiate. This can be used to tie
        /// various dipped sashes together with either aluminum or the same glasspak if they are both tied to
        /// a given S4 finish space.
        /// </summary>
        public abstract string FinishFacilityIdentifier { get; }

        /// <summary>
        /// Contains the Client-provided Stock Unit ID when provided (using the Client HashCode option) or the Dealer ID
        /// </summary>
        public abstract Int32 ClientStockUnitID { get; set; }

        public abstract float OABrickmouldWidth { get; set; }
        public abstract float OABrickmouldHeight { get; set; }

        public abstract ZALDETIA.CommonLibrary.NameValue.clsNameValueLists CustomFieldCollection { get; set; }
        public abstract string UnitType { get; set; }

        // APK-12124 Product filter
        public abstract string Category1 { get; set; }
        public abstract string Category2 { get; set; }
        public abstract string Category3 { get; set; }
        public abstract string Category4 { get; set; }
        public abstract string Category5 { get; set; }
        public abstract string Series { get; set; }
        public abstract string Family { get; set; }

        public abstract float ShippingVolume { get; set; }
        public abstract float Weight { get; set; }
        public abstract string CategoryCode { get; set; }

        public abstract ArrayList LineColors { get; set; }

        /// <summary>
        /// Set when the user gave the group's objects an accent color other than the defaults; a
        /// brand change then puts the colors back (ResetObjectColorsToDefault).
        /// </summary>
        public bool AccentColorChanged { get; set; }

        /// <summary>Puts the objects' colors back to the defaults and clears AccentColorChanged.</summary>
        public virtual void ResetObjectColorsToDefault()
        {
            AccentColorChanged = false;
        }


        public abstract bool ComputingPricingForDisplay { get; set; }
        public abstract bool LoadingConfiguration { get; set; }

        public abstract bool RapidResponse { get; set; }
        public abstract int RapidResponseReasonID { get; set; }


        public abstract PricingVersions PricingVersion { get; set; }


        public abstract clsQuotation Quote { get; set; }

        public abstract LineItemMasterList ChildLineItemMasters { get; set; }
        public abstract Guid LineItemMasterID { get; set; }

        // Added for subconfigurator manager
        public abstract Nullable<ConfiguratorTypes> ParentConfiguratorType { get; set; }
        public abstract bool NeedsExtraServerProcessing { get; set; }

        #region Custom Option methods
        public abstract void ApplyCustomOptions(string CustomOptionsXml, ref string ErrorMessage);
        public abstract void SetDefaultFacingCustom();
        public abstract void SetStartXReferenceCustom();
        public abstract void AddHorizontalMullsCustom();
        public abstract void AddVerticalMullsCustom();
        public abstract void ResetMullToWindowReferences();
        #endregion

        #region Dimension Methods

        public abstract DimensionList Dimensions { get; set; }
        public abstract bool GrowSize { get; set; }
        public abstract bool KeepGrowVisible { get; set; }
        public abstract bool TipToTipVisible { get; set; }
        public abstract bool TipToTipROVisible { get; set; }
        public abstract bool TipToTipMasonryVisible { get; set; }
        public abstract bool TipToTipBrickMouldVisible { get; set; }
        public abstract bool TipToTipSashOpeningVisible { get; set; }
        public abstract bool TipToTipGlassVisible { get; set; }
        public abstract bool TipToTipInsideJambVisible { get; set; }
        public abstract bool TipToTipScreenVisible { get; set; }
        public abstract bool TipToTipGrilleVisible { get; set; }
        public abstract bool TipToTipUpperSashOnlyVisible { get; set; }
        public abstract bool TipToTipLowerSashOnlyVisible { get; set; }
        public abstract bool TipToTipCustom1Visible { get; set; }
        public abstract bool TipToTipCustom2Visible { get; set; }
        public abstract bool TipToTipCallSizeVisible { get; set; }
        public abstract bool GetTipToTipFromFrame(DimensionList inputDimensions, DimensionList outputDimensions, TipToTipTypes TipToTipType);
        public abstract bool GetFrameFromTipToTip(DimensionList inputDimensions, DimensionList outputDimensions, TipToTipTypes TipToTipType);

        /// <summary>
        /// The out flag tells the caller whether the ordinary dimension change handling must still
        /// run after the tip-to-tip handling.
        /// </summary>
        public abstract void TrackTipToTipDimensionChange(DimensionList output, Dimension dimension, float fvalue, out bool CallRegularDimensionChanges);

        public abstract bool OnceSpecialOrderApproved { get; set; }
        public abstract TipToTipTypes TipToTipType { get; set; }
        public abstract DimensionList TipToTipDimensions { get; set; }

        /// <summary>
        /// Obsolete with no error flag: uses give a compiler warning, not an error, and subclasses
        /// must still implement the property.
        /// </summary>
        [Obsolete("Replaced by the ManufacturingBranchName property on the MIREVELCommon class.")]
        public abstract string ManufacturingBranchID
        {
            get;
            set;
        }
        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public abstract void TrackDimensionChange(Dimension ChangedDimension, Answer NewAnswer);
        public abstract void TrackDimensionChange(Dimension ChangedDimension, Answer NewAnswer, AnsweredBy answeredBy);

        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public abstract void TrackDimensionChange(Dimension ChangedDimension, float NewValue);
        public abstract void TrackDimensionChange(Dimension ChangedDimension, float NewValue, AnsweredBy answeredBy);

        public abstract void GrowSizeChanged();

        public abstract void DimensionChangeLogic(Dimension NewDimension, Dimension OldDimension);
        public abstract void CalcLimitations();
        /// <summary>
        /// The overload without the out flag is kept for older callers. The newer one reports
        /// whether regular dimension changes should follow.
        /// </summary>
        public abstract void TipToTipDimensionChangeLogic(DimensionList output, Dimension dimension, Dimension olddimension); // For backward compatibilty

        public abstract void TipToTipDimensionChangeLogic(DimensionList output, Dimension dimension, Dimension olddimension, out bool CallRegularDimensionChanges);
        #endregion
        public abstract void InitDatabaseObjects();
        public abstract void BeforeRebuildWindowGroup();
        public abstract void AfterRebuildWindowGroup();

        public abstract ARoom Room { get;  set; }

        /// <summary>
        /// Derived class to return an XML string usually calls a stored procedure,
        /// similar to the template xml's retrieved for the configurator.
        /// </summary>
        /// <returns></returns>
        public abstract string CustomReportingXML();

        /// <summary>
        /// Allow the server to force an Special order Quote to required
        /// custom solution or approval even when there is no special changes.
        /// </summary>
        public abstract QuoteSpecialOrderApprovalChanges ForceQuoteSpecialOrderApproval { get; set; }

        /// <summary>
        /// This will be set when running the BOM regeneration process
        /// in the configurator such that things like setting of default
        /// factory do not run during the validation and custom option
        /// processes.
        /// </summary>
        public abstract bool RunningBOMGeneration { get; set; }

        public abstract bool StackingInProgress { get; set; }
        public abstract bool ChangingUnit { get; set; }
        public abstract bool DeletingUnit { get; set; }

        public abstract bool StartYCalculationsPKManaged { get; set; }
        public abstract int WrapPrefsUsed { get; }

        public abstract void AfterConfigurationLoaded();
        public abstract SubUnitList SubUnits { get; }

        /// <summary>
        /// Flag indicating whether Start Y Calculations are managed by PK or are being managed 
        /// externally (via API) for performance reasons
        /// </summary>
        public abstract bool StartYCalculationsMullGenerationPKManaged { get; set; }

        public abstract StopTypeEnum GetStopType();

        /// <summary>
        /// This is the primary way that the outside overall dimensions of a window group should be calculated. Factors in
        /// items such as grows.
        /// </summary>
        /// <param name="GetWidth"></param>
        /// <param name="GetHeight"></param>
        /// <param name="OAWidth"></param>
        /// <param name="OAHeight"></param>
        public abstract void GetOverallDimensions(bool GetWidth, bool GetHeight, out float OAWidth, out float OAHeight);

        /// <summary>
        /// Area Calculations on Uncalculated Values. Override these methods to provide specific implementations
        /// </summary>
        public abstract float CalculateArea(RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision);
        /// <summary>
        /// Same rounding contract as CalculateArea: a direction and precision applied before the
        /// calculation, and another applied after it.
        /// </summary>
        public abstract float CalculateUnitedInch(RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision);
        public abstract float CalculateDiagonal(RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision);

        /// <summary>
        /// Generic call to find a particular dimension. May not be implemented by all window group classes.
        /// </summary>
        /// <param name="DimensionName"></param>
        /// <returns></returns>
        public abstract Dimension FindDimension(string DimensionName);

        /// <summary>
        /// Single-axis counterparts to GetOverallDimensions.
        /// </summary>
        public abstract float GetWidth();
        public abstract float GetHeight();

        public abstract bool ShowWindowSetDimensionsFirstOnUXConfigurator { get; set; }

        public abstract WindowGroupContexts Context { get; set; }

        /// <summary>
        /// This will return the value of a specific question extra field.
        /// </summary>
        /// <param name="fieldType">The type of extra field (question, answer, subquestion, etc.)</param>
        /// <param name="guidId">The unique identifier of the parent as a guid (Use id or name if applicable to fieldType)</param>
        /// <param name="intId">The unique identifier of the parent as an integer (Used with olemphiaId and answerId)</param>
        /// <param name="name">The name of the extra field</param>
        /// <returns>The extra field's value as a string</returns>
        public abstract String GetQuestionExtraFieldValue(QuestionExtraFieldType fieldType, Guid guidId, int intId, String name);

        /// <summary>
        /// This will update a specific question extra field's value. If it doesnt exist, then it will do nothing.
        /// </summary>
        /// <param name="fieldType">The type of extra field (question, answer, subquestion, etc.)</param>
        /// <param name="guidId">The unique identifier of the parent as a guid (Use id or name if applicable to fieldType)</param>
        /// <param name="intId">The unique identifier of the parent as an integer (Used with olemphiaId and answerId)</param>
        /// <param name="name">The name of the extra field</param>
        /// <param name="value">The value of the extra field as a string</param>
        /// <returns></returns>
        public abstract bool UpdateQuestionExtraFieldValue(QuestionExtraFieldType fieldType, Guid guidId, int intId, String name, String value);

        /// <summary>
        /// This will remove an existing question extra field's value.
        /// </summary>
        /// <param name="fieldType">The type of extra field (question, answer, subquestion, etc.)</param>
        /// <param name="guidId">The unique identifier of the parent as a guid (Use id or name if applicable to fieldType)</param>
        /// <param name="intId">The unique identifier of the parent as an integer (Used with olemphiaId and answerId)</param>
        /// <param name="name">The name of the extra field</param>
        /// <returns></returns>
        public abstract bool RemoveQuestionExtraFieldValue(QuestionExtraFieldType fieldType, Guid guidId, int intId, String name);

        /// <summary>
        /// This will add a question extra field's values. If the name already exists, then the value will be
        /// updated.
        /// </summary>
        /// <param name="fieldType">The type of extra field (question, answer, subquestion, etc.)</param>
        /// <param name="guidId">The unique identifier of the parent as a guid (Use id or name if applicable to fieldType)</param>
        /// <param name="intId">The unique identifier of the parent as an integer (Used with olemphiaId and answerId)</param>
        /// <param name="name">The name of the extra field</param>
        /// <param name="value">The value of the extra field as a string</param>
        /// <returns></returns>
        public abstract bool AddQuestionExtraFieldValue(QuestionExtraFieldType fieldType, Guid guidId, int intId, String name, String value);

        /// <summary>
        /// This will add a question extra field's values. If the name already exists, then the value will be
        /// updated.
        /// </summary>
        /// <param name="fieldType">The type of extra field (question, answer, subquestion, etc.)</param>
        /// <param name="guidId">The unique identifier of the parent as a guid (Use id or name if applicable to fieldType)</param>
        /// <param name="intId">The unique identifier of the parent as an integer (Used with olemphiaId and answerId)</param>
        /// <param name="name">The name of the extra field</param>
        /// <param name="value">The value of the extra field as a string</param>
        public abstract void AddOrUpdateQuestionExtraFieldValue(QuestionExtraFieldType fieldType, Guid guidId, int intId, String name, String value);

        /// <summary>
        /// This will return a key/value pair collection of all extra field values for a certain question.
        /// </summary>
        /// <param name="fieldType">The type of extra field (question, answer, subquestion, etc.)</param>
        /// <param name="guidId">The unique identifier of the parent as a guid (Use id or name if applicable to fieldType)</param>
        /// <param name="intId">The unique identifier of the parent as an integer (Used with olemphiaId and answerId)</param>
        /// <returns>IEnumerable<KeyValuePair<string, string>></returns>
        public abstract IEnumerable<KeyValuePair<String, String>> GetQuestionExtraFieldValues(QuestionExtraFieldType fieldType, Guid guidId, int intId);

        /// <summary>
        /// Set extra field values on the question and it's answers.
        /// </summary>
        /// <param name="extraFields">An IEnumerable<QuestionExtraField> collection to set</param>
        public abstract void InitializeQuestionExtraFieldValues(IEnumerable<QuestionExtraField> extraFields);

        #region Events
        /// <summary>
        /// Subclasses call this after building the mull window groups, so subscribers can react to
        /// the new groupings.
        /// </summary>
        public void OnMullGroupsGenerated()
        {
            // With no subscribers the event field is null, so raising it is a no-op instead of a
            // NullReferenceException.
            if (MullWindowGroupsGenerated != null)
            {
                MullWindowGroupsGenerated();
            }
        }


        /// <summary>
        /// Both arguments are ref so a handler can swap in a different stained glass object and
        /// report a cancel. The caller reads both back after the call.
        /// </summary>
        public delegate void OnRunStainedGlassConfigurator(ref AStainedGlass stainedglass, ref bool UserCanceled, Guid WindowID);

        /// <summary>
        /// Runs the handler subscribed to RunStainedGlassConfig for the window identified by
        /// WindowID.
        /// </summary>
        public void OnRunStainedGlass(ref AStainedGlass stainedglass, ref bool UserCanceled, Guid WindowID)
        {
            // With no handler attached, stainedglass and UserCanceled come back exactly as passed
            // in. Callers must not read a false UserCanceled as a user confirmation.
            if (RunStainedGlassConfig != null)
            {
                RunStainedGlassConfig(ref stainedglass, ref UserCanceled, WindowID);
            }
        }

        /// <summary>
        /// The base implementation does nothing. Subclasses that own resources override it. The
        /// class does not implement IDisposable, so a using block will not call it.
        /// </summary>
        public virtual void Dispose()
        {

        }
        #endregion

        /// <summary>
        /// Signature for the verbose debug sink assigned to WriteVerboseDebugMessage.
        /// </summary>
        public delegate void OnWriteVerboseDebugMessageHandler (string message);
        #region Statics and Extra Stuff

        /// <summary>
        /// Returning null gives the object an infinite lease. Remote proxies to a window group are
        /// never dropped by the lease manager, so the instance lives as long as something
        /// references it.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            return null; //Never expire
        }

        // Used to get drawings for the UX Configurator
        public virtual DrawingSectionList GetAvailableDrawings()
        {
            // Drawing sections from every window in every window set are added to one list.
            // Duplicates from different windows are kept at this stage, and the filters below see
            // them.
            var Drawings = new DrawingSectionList();
            foreach (AWindowset aw in WindowSets)
            {
                foreach (AWindow w in aw.Windows)
                {
                    DrawingSectionList windowDrawings = LibraryObject.GetAvailableDrawingSections(w);
                    // A window that returns null or an empty list adds nothing, so a group with no
                    // drawable windows reaches the filters with an empty list.
                    if (windowDrawings != null && windowDrawings.Count > 0)
                        Drawings.AddRange(windowDrawings);
                }
            }
            // Filter down the drawings
            LibraryObject.FilterAvailableDrawings(Drawings);
            // The general library filter runs first, and the group-specific filter then sees its
            // result together with this group. Swapping the two calls would change what the
            // group-level filter receives.
            LibraryObject.FilterAvailableDrawingsForWindowGroup(Drawings, this);
            // The same list instance that both filter calls received is returned, so any in-place
            // removal they make shows up here.
            return Drawings;
        }

        /// <summary>
        /// The default is false, so the grid stays visible unless a subclass opts to hide it.
        /// </summary>
        public virtual bool RoomConfiguratorHidesGrid()
        {
            return false;
        }
        #endregion
    }
    
    #region Common List Stuff
    /// <summary>
    /// Pairs one window set with a subset of its windows, as returned by GetWindowSetGroup.
    /// </summary>
    public class WindowAndWindowset
    {
        public AWindowset Windowset;
        public WindowList Windows;
        /// <summary>
        /// Windows is created here, so it is never null on a new instance. Windowset stays null
        /// until the caller assigns it.
        /// </summary>
        public WindowAndWindowset() { Windows = new WindowList(); }
    }

    /// <summary>
    /// Named list type for collections of window groups.
    /// </summary>
    public class WindowGroupList : List<AWindowGroup>{}
    #endregion
}
