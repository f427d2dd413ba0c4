/*
 * Defines the abstract contract for a configurable window unit that can be used through remoting.
 * Derived classes supply its questions and answers, dimensions, mulls to neighboring units,
 * grilles, glass, sub-units, standards, pricing and attribute lookups, bill of materials, XML
 * serialization and drawing. Only a few members have code here: relaying the stained glass
 * configurator event, keeping the remoting lease from expiring, reading the app config through
 * LibraryObject, and an NFRC history log kept in one non-serialized field. That log needs its
 * calls in order: NFRCPrepHistoryLog first, then the add and set methods, then
 * NFRCPrintHistoryCSV, which also needs LibraryObject and DataAccess to be set by the derived
 * class.
 */
using TraceTool;
using System;
using ZALDETIA.CommonLibrary;
using System.Collections;
using System.Collections.Generic;
using DorroTo.RenderControl.Primes;
using WeltaRia.Data;
using ZALDETIA.User;
using System.Xml;
using System.Drawing;
using DorroTo.RenderControl;
using ZALDETIA.CommonLibrary.Preferences;
using System.IO;
using System.Text;

namespace WeltaRia
{
	/// <summary>
	/// Deriving from MarshalByRefObject means that callers across an AppDomain or remoting boundary
	/// get a proxy, and every call runs on this one instance rather than on a copy. The ICloneable
	/// requirement is met by the abstract Clone overloads, so each concrete window decides how deep
	/// a copy goes.
	/// </summary>
	public abstract class AWindow : System.MarshalByRefObject, ICloneable, IMulled, ITrackQuestionChanges2, ITrackQuestionChanges, IProductDefinition
	{
		/// <summary>
		/// Holds the NFRC rule and lookup history that the NFRC* methods at the end of the class
		/// read and write. It starts as null and is created only by NFRCPrepHistoryLog. The
		/// attribute leaves it out of formatter-based serialization, so a deserialized window comes
		/// back with null here and must be prepped again before any history is added.
		/// </summary>
		[NonSerialized]
		private NFRCHistoryLog m_nfrcHistory = null;

		/// <summary>
		/// Three overloads ask for the same kind of answer with more context each time: measurement
		/// type only, then a backend name, then a size override. The nullable float lets a caller
		/// say "no override value" with null instead of picking a sentinel number.
		/// </summary>
		public abstract Answer GetCallSizeAnswer(MeasurementTypes measurementType);
		public abstract Answer GetCallSizeAnswer(MeasurementTypes measurementType, string backendName);
		public abstract Answer GetCallSizeAnswer(MeasurementTypes measurementType, string backendName, float? overrideSizeValue);

		/// <summary>
		/// Both the stained glass object and the cancel flag are passed by ref, so a handler can
		/// replace the object or set UserCanceled, and the caller of OnRunStainedGlass sees those
		/// changes in its own variables once the call returns.
		/// </summary>
		public delegate void OnRunStainedGlassConfigurator(ref AStainedGlass stainedglass, ref bool UserCanceled, System.Guid WindowID);
        /// <summary>
        /// If several handlers subscribe, they run in subscription order on the same ref variables.
        /// A later handler therefore sees what an earlier one wrote, and the caller gets the last
        /// values written.
        /// </summary>
        public event OnRunStainedGlassConfigurator RunStainedGlassConfig;
		/// <summary>
		/// Public entry point for raising RunStainedGlassConfig from outside the event's declaring
		/// scope. The window ID is passed by the caller and is not read from this object's ID
		/// property.
		/// </summary>
		public void OnRunStainedGlass(ref AStainedGlass stainedglass, ref bool UserCanceled, Guid WindowID)
		{
			// With no subscribers the event field is null, and invoking it would throw. Skipping
			// the call leaves stainedglass and UserCanceled exactly as the caller passed them, so
			// no handler means no change and no cancel.
			if (RunStainedGlassConfig != null)
				RunStainedGlassConfig(ref stainedglass, ref UserCanceled, WindowID);
		}

		#region Framework Methods
		/// <summary>
		/// Under .NET Remoting, returning null instead of a lease gives the object an infinite
		/// lifetime. Remote proxies to a window then never fail because a lease timed out, and the
		/// instance stays alive until it is disconnected or its AppDomain unloads.
		/// </summary>
		public override object InitializeLifetimeService()
		{
			// never expires!!
			return null;
		}
		/// <summary>
		/// The base version does nothing. It is virtual, so concrete windows can override it to
		/// release their own resources.
		/// </summary>
		public virtual void Dispose()
		{
		}
		#endregion


		#region Lists / NoGet Base Stuff

		public abstract bool Disposed{get;}		// Base
		/// <summary>
		/// The flag chooses whether sub-units are taken into account when the stop type is worked
		/// out.
		/// </summary>
		public abstract StopTypeEnum GetStopType(bool IncludeSubUnits);

		
		public abstract double CurrentCPDealerPrice {get; set;}
		public abstract bool CurrentCPDealerPriceOverride {get; set;}
		public abstract void AfterStandardApplied(Standard standard);

		public abstract ZALDETIA.CommonLibrary.ParadigmPerformanceList paradigmPerformanceList {get; set;}
		/// <summary>
		/// A Hashtable holds untyped keys and values, so anything read back from it must be cast by
		/// the caller, and a missing key reads as null rather than throwing.
		/// </summary>
		public abstract System.Collections.Hashtable PropertyBag {get;set;}
		
		// Remote mode: local, for SpawnItem.
		public abstract bool RemoteMode {set;get;}
		public abstract bool DebugMode {set;get;}
        /// <summary>
        /// Because this is a field-like event declared in AWindow, only code inside AWindow itself
        /// can invoke it. Derived classes can add and remove handlers but cannot raise it directly.
        /// </summary>
        public event WindowQuestionChangeHandler WindowQuestionChange;

        public abstract int DrawingReferenceID
        {
            get;
            set;
        }

		/// <summary>
		/// The three parent links (windowset, common and wrapping) are plain settable abstract
		/// properties. Nothing in this class ties them to each other or to ParentWindow, so keeping
		/// them consistent is up to the implementations and callers.
		/// </summary>
		public abstract AWindowset ParentWindowset
		{
			get;
			set;
		}

		public abstract MIREVELCommon ParentCommon
		{
			get;
			set;
		}
		
		public abstract MIREVELWrapping ParentWrapping
		{
			get;
			set;
		}
		
		

		
		#endregion

		#region Framework Methods
		/// <summary>
		/// The object-returning overloads satisfy ICloneable. The WithoutSubunits flag lets a
		/// caller ask for a copy that leaves out sub-units.
		/// </summary>
		public abstract object Clone();
		public abstract object Clone(bool WithoutSubunits);
		/// <summary>
		/// Unlike the other two, this overload returns AWindow, so callers need no cast, and it
		/// also takes an IDataAccess to go with the copy.
		/// </summary>
		public abstract AWindow Clone(bool WithoutSubunits, IDataAccess dataAccess);
		/// <summary>
		/// There are two separate initialization hooks: one for a window being set up and one to
		/// run after a window has been loaded. The base class calls neither, so the caller must
		/// pick the right one.
		/// </summary>
		public abstract void InitializeWindow();
		public abstract void InitializeWindowAfterLoad();
        /// <summary>
        /// The parameter order here is old then new, while QuestionChangeLogic takes new then old.
        /// DimensionChange and DimensionChangeLogic differ the same way, so check the order when
        /// calling between these pairs.
        /// </summary>
        public abstract void QuestionChange(Question OldQuestion, Question NewQuestion);

        /// <summary>
        /// Forwards to the library object's typed config. It is read-only and computed on every
        /// access, so it always reflects whatever LibraryObject currently holds.
        /// </summary>
        public ParadigmPlusAppConfig ParadigmPlusAppConfig
        {
            get
            {
                // A window whose LibraryObject has not been set returns null instead of throwing,
                // so callers must allow for a null config.
                if (LibraryObject == null) return null;
                else return LibraryObject.ParadigmPlusAppConfigTyped;
            }
        }


		public abstract void CreateGlass();
		public abstract void DeleteGlass();
		/// <summary>
		/// Looks up a setting by name and returns it as a float, so callers get a number rather
		/// than the raw setting.
		/// </summary>
		public abstract float GetGlobalSystemSetting(string Name);
		public abstract void SortMe();

        #endregion

        #region Questions

        public abstract string CustomUnitType { get; set; }

        #endregion

        #region Grille

        /// <summary>
        /// Track whether the GrillePattern Question was changed by the program or user.
        /// If not set by a user, allow defaults to be changed when the GrillePattern list changes.
        /// </summary>
        public AnsweredBy GrillePatternAnsweredBy { get; set; }

        /// <summary>
        /// Track whether the GrilleApp Question was changed by the program or user.
        /// If not set by a user, allow defaults to be changed when the GrilleApp list changes.
        /// </summary>
        public AnsweredBy GrilleAppAnsweredBy { get; set; }

        /// <summary>
        /// GAI and GPI are int keys used to fetch one grille app or pattern. AllGrilleApps and
        /// AllGrillePatterns hold the full lists, and Grilleapp and Grillepattern hold the current
        /// selection.
        /// </summary>
        public abstract AGrilleApp GetGrilleApp(int GAI);
        public abstract AGrillePattern GetGrillePattern(int GPI);

        /// <summary>
		/// Determine the valid security actions against a question.
		/// </summary>
		/// <param name="Action"></param>
		/// <returns></returns>
		public abstract bool ValidateSecurity(string Action);
		#endregion
		#region Base Shared

		public abstract StandardWindowLocations WindowLocation{get;set;}
		public abstract WindowObjectTypes ObjectType{get;set;}
		/// <summary>
		/// SeriesID can be read and set, while SeriesName is get-only. The name therefore follows
		/// from the ID in the implementation and cannot be used to change the series, unlike
		/// SeriesDisplayName below.
		/// </summary>
		public abstract int SeriesID{get;set;}
		public abstract string SeriesName{get;}
		public abstract int ShapeID{get;set;}
		public abstract bool IsSubUnit{get;}
		public abstract WindowTypes Shape{get;set;}
		/// <summary>
		/// Each product attribute comes both as an int ID and as a typed value (ProductTypeID and
		/// ProductType, BaseProductTypeID and BaseProductType, ProductConfigurationID and
		/// ProductConfiguration). The display-name properties below add a third, string view, so an
		/// implementation has to keep all of them describing the same choice.
		/// </summary>
		public abstract int ProductTypeID{get;set;}
		public abstract ProductTypes ProductType{get;set;}
		public abstract int BaseProductTypeID{get;set;}
		public abstract ProductTypes BaseProductType{get;set;}
		public abstract int ProductConfigurationID{get;set;}
		public abstract ProductConfigurations ProductConfiguration{get;set;}

		#region Name-only/Display Properties

		/// <summary>
		/// Get/set the BaseProductTypeID using a text string name.
		/// Convenience function mainly for .NET web-control bound lists.
		/// </summary>
		public abstract string BaseProductTypeDisplayName { get; set; }

		/// <summary>
		/// Get/set the ProductTypeID using a text string name.
		/// Convenience function mainly for .NET web-control bound lists.
		/// </summary>
		public abstract string ProductTypeDisplayName { get; set; }

		/// <summary>
		/// Get/set the ProductConfigurationID using a text string name.
		/// Convenience function mainly for .NET web-control bound lists.
		/// </summary>
		public abstract string ProductConfigurationDisplayName { get; set; }

		/// <summary>
		/// Get/set the SeriesID using a text string name.
		/// Convenience function mainly for .NET web-control bound lists.
		/// </summary>
		public abstract string SeriesDisplayName { get; set; }

		/// <summary>
		/// Get/set the ShapeID using a text string name.
		/// Convenience function mainly for .NET web-control bound lists.
		/// </summary>
		public abstract string ShapeDisplayName { get; set; }
		#endregion
        /// <summary>
        /// CurrentTemplates can only be read. Templates come in only through LoadFromTemplates or
        /// Transform, and both take a WindowTemplateCombo.
        /// </summary>
        public abstract WindowTemplateCombo CurrentTemplates { get; }
        public abstract void LoadFromTemplates(WindowTemplateCombo templates);
        public abstract void Transform(WindowTemplateCombo templates);

        public abstract DetachedAnswerList DetachedAnswers { get; set; }


		/// <summary>
		/// An Obsolete attribute with the error flag set makes any compiled call to these members a
		/// build error. They are still abstract, though, so every concrete subclass must still
		/// override them.
		/// </summary>
		[Obsolete("This has been replaced with binary serialization", true)]
        public abstract string GetVSAScript(ref int Counter, ref System.Text.StringBuilder sbFunctions);
		[Obsolete("This has been replaced with binary serialization", true)]
		public abstract string GetVSAScript(ref int Counter, Translator oTranslator, ref StringBuilder sbFunctions);

		public abstract bool DeleteGlassFlag{get;set;}
		public abstract string UserSecurityXML{get;set;}
		/// <summary>
		/// Both ParadigmPlusAppConfig and NFRCPrintHistoryCSV read this property. The first handles
		/// null, but the CSV export dereferences it directly.
		/// </summary>
		public abstract MIREVELLibrary LibraryObject{get;set;}
		public abstract ClientInfo clientInfo{get;set;}
		public abstract bool CustomMulling{get;set;}
		public abstract bool WrapUnitSeparately{get;set;}
		public abstract string ProductLine{get;set;}
		public abstract bool Custom{get;set;}
		public abstract ConfigNameValue ConfigNameValues{get;set;}
		public abstract clsUser UserObject{get;set;}
		public abstract GrilleAppList AllGrilleApps{get;set;}
		public abstract AGrillePattern Grillepattern{get;set;}
		public abstract GrillePatternList AllGrillePatterns{get;set;}
		public abstract AGrilleApp Grilleapp{get;set;}
		public abstract AGrilleEngine GrilleEngine{get;set;}
		public abstract int PurchasingLeadTime{get;set;}
		public abstract QuestionGroupList QuestionGroups{get;set;}
		/// <summary>
		/// These are the window's own glass entries. GetGlassObjects can also gather glass from
		/// descendants and ancestors into a caller-supplied list.
		/// </summary>
		public abstract GlassList glass{get;set;}
		
		public abstract PricingModifierList CostModifiers{get;set;}
		public abstract AStainedGlass StainedGlassObj{get;set;}

        /// <summary>
        /// Keep track of the assembly location of each window
        /// </summary>
        public abstract AssemblyTypes AssemblyType { get; set; }
        
        
		/// <summary>
		/// Limitation results come back in two forms: this typed LimitationErrors list, and the
		/// untyped ArrayList that CalcAllLimitations returns.
		/// </summary>
		public abstract LimitationList LimitationErrors{get;set;}
		public abstract DorroTo.RenderControl.Primes.PrimeContainer oPC{get;set;}

		/// <summary>
		/// Gives the prime container for one drawing section, while oPC exposes a single container
		/// as a property. GetPrimeContainers returns several at once.
		/// </summary>
		public abstract PrimeContainer GetPC(DrawingSection ds);


		#region Pricing
		public abstract int NumberOfUnits{get;set;}
		public abstract string Moniker{get;set;}
		public abstract int EntryDoorGroupID{get;set;}
		/// <summary>
		/// Each BOM helper returns the item type it adds (BOMItem, MBOMItem or MultilevelBom), so
		/// the caller can keep working with that entry. The multilevel-BOM helper takes a float
		/// value, while the plain BOM helper takes a string.
		/// </summary>
		public abstract BOMItem AddBomItem(string GroupName, string BomName, string BomValue);
		public abstract MBOMItem AddMBomItem(string GroupName, string BomName, string Number, float Value);
		public abstract MultilevelBom AddMultiLevelBom(string BomName, float BomValue);
		public abstract string LongDescription{get;set;}
		/// <summary>
		/// Converts a lead-time code string into its int value, which fits the int LeadTime and
		/// PurchasingLeadTime properties.
		/// </summary>
		public abstract int GetLeadTimeCodeValue(string LeadTimeCode);

		public abstract string ShortDescription{get;set;}

		public abstract int WID{get;set;}

		public abstract string ProductCode{get;set;}
		/// <summary>
		/// There are two hash overloads: one with no arguments and one scoped to a group Guid.
		/// </summary>
		public abstract int CalculateWindowStandardHashCode();
		public abstract void InitDatabaseObjects();
		
		public abstract int CalculateWindowStandardHashCode(Guid GroupID);
		
		public abstract void CalcAllLimitationsRunPK();
		/// <summary>
		/// Results come back in a non-generic ArrayList, so each element must be cast by the
		/// caller. The bool says whether PK calculations run as part of the pass, and
		/// CalcAllLimitationsRunPK is a separate entry point for that case.
		/// </summary>
		public abstract ArrayList CalcAllLimitations(bool RunPKCalculations);
		public abstract ArrayList CalcAllLimitations();
		public abstract string WhatIsTheStandardStatus();

		/// <summary>
		/// The standard's identity is a Guid, while IsStandard only records whether the window
		/// counts as a standard. CustomToStandard and StandardToCustom switch between the two
		/// states.
		/// </summary>
		public abstract Guid GetStandardID();
		public abstract	bool IsStandard{get;set;}

		public abstract int WrapID{get;set;}
		
		public abstract int LeadTime{get;set;}
		/// <summary>
		/// NFRCPrintHistoryCSV reads this property to fetch NFRC lookup data for each history
		/// entry, so it must be set before that export runs.
		/// </summary>
		public abstract WeltaRia.Data.IDataAccess DataAccess{get ; set ;}
		#endregion

		public abstract DimensionGroup DimensionGroup{get;set;}
		public abstract DimensionList Dimensions{get;set;}

		public abstract WrappingQAGroup WrappingQAGroup{get;set;}
		public abstract StandardList Standards{get;set;}
		/// <summary>
		/// This is a get-only counterpart of Standards whose name warns that it can be null, so
		/// callers must check before using it.
		/// </summary>
		public abstract StandardList StandardsCouldBeNull{get;} // debug

		public abstract bool StickyWidth{get;set;}
		public abstract bool AllwaysMirror{get;set;}
        public abstract bool StickyHeight { get; set; }

		/// <summary>
		/// Width and Height are plain floats. The RO and interior-frame pairs below are separate
		/// abstract properties, and nothing here derives one set from another.
		/// </summary>
		public abstract float Width{
			get;
			set;
		}

		public abstract float Height{
			get;
			set;
		}

		public abstract float ROHeight
		{
			get;
			set;
		}
		public abstract float ROWidth
		{
			get;
			set;
		}
		// for interior hardscape measurements
        public abstract float InteriorFrameHeight
        {
            get;
            set;
        }

        public abstract float InteriorFrameWidth
        {
            get;
            set;
        }


		// this member holds the warehouse filter location for a given warehouse
		public abstract string WarehouseLocation{get;set;}


		
		/// <summary>
		/// Each side has both a single Mull and a MullList, so an implementation has to keep the
		/// single property and the list for the same side consistent.
		/// </summary>
		public abstract Mull TopMull{get;set;}
		public abstract Mull BottomMull{get;set;}
		public abstract Mull RightMull{get;set;}
		public abstract Mull LeftMull{get;set;}


		public abstract MullList TopMulls{get;set;}
		public abstract MullList BottomMulls{get;set;}
		public abstract MullList RightMulls{get;set;}
		public abstract MullList LeftMulls{get;set;}


	
		/// <summary>
		/// Each query returns a WindowList of the units joined on one side.
		/// AddMullToWindowReferences is the separate step that sets up those mull-to-window
		/// references.
		/// </summary>
		public abstract WindowList GetWindowsMulledToBottom();
		public abstract WindowList GetWindowsMulledToTop();
		public abstract WindowList GetWindowsMulledToLeft();
		public abstract WindowList GetWindowsMulledToRight();
        	public abstract void AddMullToWindowReferences();

		public abstract BOMGroupList BOM{get;set;}
		public abstract MultilevelBomList MultiLevelBOM{get;set;}
		public abstract GridPositionList GridPositions{get;set;}
		/// <summary>
		/// OnRunStainedGlass takes its window ID as an argument instead of reading this property,
		/// so the two are not linked by this class.
		/// </summary>
		public abstract Guid ID{get;set;}

        // this is only needed for drawing a sub unit with windows.
        public abstract Guid BackendID { get; set; }
		
		public abstract float StartX{get;set;}
		public abstract float EndX{get;set;}
		public abstract string VisualIndicator{get;set;}
		/// <summary>
		/// These checks pair with StartX/EndX and StartY/EndY, testing this window's extent against
		/// a caller-given start and end on one axis.
		/// </summary>
		public abstract bool OverlapsX(float RangeStartX,float RangeEndX);
		public abstract bool OverlapsY(float RangeStartY, float RangeEndY);
		public abstract ZALDETIARectangleF PreviousBox{get;set;}
		public abstract bool ShowStartXInDec{get;set;}
		public abstract FacingTypes Facing{get;set;}
		public abstract bool ShowFacing{get;set;}
		public abstract float StartY{get;set;}
		public abstract float EndY{get;set;}

		/// <summary>
		/// Base price and the pricing modifier list are separate inputs. PricingModifiers,
		/// CostModifiers and the AddPricingModifier and AddCostModifier overloads below feed them.
		/// </summary>
		public abstract float BasePrice{get;set;}
		
		

		public abstract PricingModifierList PricingModifiers{get;set;}
		public abstract SystemSettingList SystemSettings{get;set;}

		public abstract WindowTypes WindowType{get;set;}
		public abstract int SeqID{get;set;}
		/// <summary>
		/// The overload with a flag decides whether hidden sub-units are checked too.
		/// </summary>
		public abstract bool HasUnAnsweredQuestion();
		public abstract bool HasUnAnsweredQuestion(bool CheckHiddenSubunits);
		
		public abstract EmailMessageList EmailMessages{get;set;}

		
		/// <summary>
		/// The no-argument overload has no question or answer parameters. The typed overloads that
		/// follow record a specific change.
		/// </summary>
		public abstract void TrackQuestionChange();
		/// <summary>
		/// These overloads only give a compiler warning, not an error. The replacements taking an
		/// AnsweredBy argument are declared further down, next to GetParentWindowAndAllSubUnits.
		/// </summary>
		[Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
		public abstract void TrackQuestionChange(Question question, Answer answer);
		[Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
		public abstract void TrackQuestionChange(Question question, string stringvalue);
		[Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
		public abstract void TrackQuestionChange(Question question, float floatvalue);
		// For dimens
		[Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
		public abstract void TrackDimensionChange(Dimension dimension, Answer answer);
		[Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
		public abstract void TrackDimensionChange(Dimension question, float fvalue);
		/// <summary>
		/// These AnsweredBy overloads replace the two obsolete ones above. The string overload
		/// without AnsweredBy carries no Obsolete attribute, so it compiles cleanly.
		/// </summary>
		public abstract void TrackDimensionChange(Dimension dimension, Answer answer, AnsweredBy answeredBy);
		public abstract void TrackDimensionChange(Dimension question, float fvalue, AnsweredBy answeredBy);
		public abstract void TrackDimensionChange(Dimension question, string svalue);
		public abstract void TrackDimensionChange(Dimension question, string svalue, AnsweredBy answeredBy);
		/// <summary>
		/// This is the second pair whose argument order flips: DimensionChange takes the original
		/// and then the new dimension, while DimensionChangeLogic takes the new one first.
		/// </summary>
		public abstract void DimensionChange(Dimension orig, Dimension newdimension);
		public abstract void DimensionChangeLogic(Dimension NewDimension, Dimension OldDimension);

		/// <summary>
		/// There are three string-returning overloads: two bools, two bools with boneyard-matching
		/// options, and a PKSerializationParams object. The XmlWriter overload below writes into a
		/// writer the caller owns instead of returning a string.
		/// </summary>
		public abstract string GetSerialization(bool ForStandard, bool forHashCode);
		public abstract string GetSerialization(bool ForStandard, bool forHashCode, bool UseBoneyardMatching, int iMatchingLevel, bool BoneyardIncludeMulls);
		public abstract string GetSerialization(bool ForStandard, PKSerializationParams SerParams);
		
		/// <summary>
		/// Turn the window and all descendant windows and answers into a single XML string.
		/// </summary>
		/// <param name="ForStandard">Boolean.  
		/// Modes: 
		/// if false add CostModifierList, BOM, BOMGroupList, MultilevelBomList, exact path
		/// if true, diff, as in standard
		/// </param>
		/// <returns></returns>
		public abstract void GetSerialization(bool ForStandard, PKSerializationParams SerParams, XmlWriter myXmlTextWriter);

        /// <summary>
        /// Writes into the writer the caller passes in, so opening, closing and flushing that
        /// writer stay with the caller.
        /// </summary>
        public abstract void WriteRecordID(XmlWriter writer);

		public abstract void CalculateLeadTime();
		public abstract void CustomToStandard();
		public abstract void StandardToCustom();
		/// <summary>
		/// Serialized windows can be loaded from an XmlNode or from a raw string. The longest
		/// overload also takes preferences and flags for EDI import and for loading grilles, and
		/// each overload returns a string.
		/// </summary>
		public abstract string LoadSerialization(XmlNode windownode, bool CheckPKUpdate);
		public abstract string LoadSerialization(XmlNode windownode, bool CheckPKUpdate, clsPreferencesList oPrefs, bool bEDIImport, bool LoadGrilles);
		public abstract string LoadSerialization(string windowserialization, bool CheckPKUpdate);
        public abstract QuestionGroupList GetStandardWrappingQuestions(string windowserialization);
        /// <summary>
        /// The bool chooses whether history is cleared when grille truncations are reloaded.
        /// </summary>
        public abstract void LoadGrillesTruncations(bool bClearHistory);
		/// <summary>
		/// Prime containers come back in a non-generic ArrayList, so callers must cast each
		/// element. The DrawingSection overload limits the result to one section.
		/// </summary>
		public abstract ArrayList GetGrillesPrimeContainers();
		
        public abstract ArrayList GetPrimeContainers();
		public abstract ArrayList GetPrimeContainers(DrawingSection ds);
		
		/// <summary>
		/// This can be checked before DrawMe. The DrawMe and DrawGrilleBars overloads each accept
		/// no section, an int section, or a DrawingSection.
		/// </summary>
		public abstract bool UnableToDrawMe();
		public abstract void DrawMe();
		public abstract void DrawGrilleBars();
		public abstract void DrawMe(int DrawSection);
		public abstract void DrawGrilleBars(int DrawSection);
		public abstract void DrawMe(DrawingSection ds);
		public abstract void DrawGrilleBars(DrawingSection ds);

		/// <summary>
		/// Each overload adds the next optional detail in a fixed order: Visible, ItemNumber,
		/// Quantity, then OverrideType. AddCostModifier uses the same five-argument signature as
		/// the matching pricing overload.
		/// </summary>
		public abstract void AddPricingModifier(string Name, float Value);
		public abstract void AddPricingModifier(string Name, float Value, bool Visible);
		public abstract void AddPricingModifier(string Name, float Value, string ItemNumber);
		public abstract void AddPricingModifier(string Name, float Value, bool Visible, string ItemNumber);
		public abstract void AddPricingModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity);
        public abstract void AddPricingModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity, PriceModOverrideType OverrideType);
        public abstract void AddCostModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity);

        /// <summary>
        /// These are marked obsolete with a warning only, so calls still compile. They remain
        /// abstract, so subclasses must still provide them.
        /// </summary>
        [Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
        public abstract void AddCustomerPricingModifier(string Name, float Value);
        [Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
        public abstract void AddCustomerPricingModifier(string Name, float Value, bool Visible);
        [Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
        public abstract void AddCustomerPricingModifier(string Name, float Value, string ItemNumber);
        [Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
        public abstract void AddCustomerPricingModifier(string Name, float Value, bool Visible, string ItemNumber);
        [Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
        public abstract void AddCustomerPricingModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity);
        [Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
        public abstract void AddCustomerPricingModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity, PriceModOverrideType OverrideType);

        /// <summary>
        /// These, too, are warnings only, and this family has no PriceModOverrideType overload.
        /// </summary>
        [Obsolete("AddCustomerDiscountableAmountModifier never functioned and should not be used. Add the modifier to the Common instead.")]
        public abstract void AddCustomerDiscountableAmountModifier(string Name, float Value);
        [Obsolete("AddCustomerDiscountableAmountModifier never functioned and should not be used. Add the modifier to the Common instead.")]
        public abstract void AddCustomerDiscountableAmountModifier(string Name, float Value, bool Visible);
        [Obsolete("AddCustomerDiscountableAmountModifier never functioned and should not be used. Add the modifier to the Common instead.")]
        public abstract void AddCustomerDiscountableAmountModifier(string Name, float Value, string ItemNumber);
        [Obsolete("AddCustomerDiscountableAmountModifier never functioned and should not be used. Add the modifier to the Common instead.")]
        public abstract void AddCustomerDiscountableAmountModifier(string Name, float Value, bool Visible, string ItemNumber);
        [Obsolete("AddCustomerDiscountableAmountModifier never functioned and should not be used. Add the modifier to the Common instead.")]
        public abstract void AddCustomerDiscountableAmountModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity);

		
		/// <summary>
		/// GenerateBOM, CalculateBOM and Pricing take no arguments and return nothing, so they work
		/// through the window's own state such as BOM, MultiLevelBOM and PricingModifiers.
		/// CalculateRoutings returns its results as an untyped ArrayList.
		/// </summary>
		public abstract void GenerateBOM();
		
		public abstract void CalculateBOM();

		public abstract ArrayList CalculateRoutings();

		public abstract void Pricing();
		public abstract void PricingWrap(); // group not exposing access for wrapping under nwe structure.
		public abstract void CalcLimitations();
		/// <summary>
		/// A non-dimensional lookup needs only a price code and price group, given as strings or
		/// ints. Price book and business segment can be added in that order.
		/// </summary>
		public abstract float LookupPricingNonDim(string PriceCode, string PriceGroup);
		public abstract float LookupPricingNonDim(string PriceCode, string PriceGroup, int priceBook);
		public abstract float LookupPricingNonDim(string PriceCode, string PriceGroup, int priceBook, string bizSegment);

		public abstract float LookupPricingNonDim(int PriceCode, int PriceGroup);
		public abstract float LookupPricingNonDim(int PriceCode, int PriceGroup, int priceBook);
		public abstract float LookupPricingNonDim(int PriceCode, int PriceGroup, int priceBook, string bizSegment);

		/// <summary>
		/// Dimensional lookups return the price as a float and report status through the ref
		/// PricingReturnCodes, so callers must check ReturnCode and not rely on the returned number
		/// alone.
		/// </summary>
		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode);
		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook);
		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment);

		public abstract float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode);
		public abstract float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook);
		public abstract float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment);


		/// <summary>
		/// These overloads add a RoundFirst argument ahead of the price book and segment. Otherwise
		/// they match the float-dimension lookups above.
		/// </summary>
		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook);
		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment);

		public abstract float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
		public abstract float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook);
		public abstract float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment);

		/// <summary>
		/// Width and height can also be passed as strings, with the same RoundFirst, price book and
		/// segment options as the float versions.
		/// </summary>
		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook);
		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment);

		public abstract float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
		public abstract float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook);
		public abstract float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment);

		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode);
		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook);
		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment);

		public abstract float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode);
		public abstract float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook);
		public abstract float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment);


		/// <summary>
		/// Attribute lookups return a string instead of a price, report status through the same ref
		/// code, and have no price-book argument, only an optional business segment.
		/// </summary>
		public abstract string LookupAttrDim(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
		public abstract string LookupAttrDim(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment);

		public abstract string LookupAttrDim(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
		public abstract string LookupAttrDim(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment);

		public abstract string LookupAttrDim(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode);
		public abstract string LookupAttrDim(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode, string bizSegment);

		public abstract string LookupAttrDim(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode);
		public abstract string LookupAttrDim(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode, string bizSegment);

		public abstract string LookupAttrDim(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
		public abstract string LookupAttrDim(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment);

		public abstract string LookupAttrDim(int Code, int Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
		public abstract string LookupAttrDim(int Code, int Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment);

		public abstract string LookupAttrDim(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode);
		public abstract string LookupAttrDim(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode, string bizSegment);

		public abstract string LookupAttrDim(int Code, int Group, string Width, string Height, ref PricingReturnCodes ReturnCode);
		public abstract string LookupAttrDim(int Code, int Group, string Width, string Height, ref PricingReturnCodes ReturnCode, string bizSegment);

		/// <summary>
		/// Prices by two attribute strings instead of a size, with the same int or string code and
		/// group and the same optional price book and segment.
		/// </summary>
		public abstract float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2);
		public abstract float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2, int priceBook);
		public abstract float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2, int priceBook, string bizSegment);

		public abstract float LookupPricingAttr(int PriceCode, int PriceGroup, string Attr1, string Attr2);
		public abstract float LookupPricingAttr(int PriceCode, int PriceGroup, string Attr1, string Attr2, int priceBook);
		public abstract float LookupPricingAttr(int PriceCode, int PriceGroup, string Attr1, string Attr2, int priceBook, string bizSegment);

		/// <summary>
		/// Takes a group and three attribute strings and returns a string. This is the only lookup
		/// family here without a return code or segment.
		/// </summary>
		public abstract string LookupAttribute(string Group, string Attr1, string Attr2, string Attr3);
		public abstract string LookupAttribute(int Group, string Attr1, string Attr2, string Attr3);


		/// <summary>
		/// The BestFit variants have the same argument combinations and ref status code as
		/// LookupPricingDim.
		/// </summary>
		public abstract float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode);
		public abstract float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook);
		public abstract float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment);

		public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode);
		public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook);
		public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment);

		public abstract float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
		public abstract float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook);
		public abstract float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment);

		public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
		public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook);
		public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment);

		public abstract float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
		public abstract float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook);
		public abstract float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment);

		public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
		public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook);
		public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment);

		public abstract float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode);
		public abstract float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook);
		public abstract float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment);

		public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode);
		public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook);
		public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment);


		/// <summary>
		/// The BestFit attribute variants match the LookupAttrDim argument combinations, with an
		/// optional RoundFirst and segment.
		/// </summary>
		public abstract string LookupAttrDimBestFit(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
		public abstract string LookupAttrDimBestFit(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment);

		public abstract string LookupAttrDimBestFit(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
		public abstract string LookupAttrDimBestFit(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment);

		public abstract string LookupAttrDimBestFit(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode);
		public abstract string LookupAttrDimBestFit(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode, string bizSegment);

		public abstract string LookupAttrDimBestFit(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode);
		public abstract string LookupAttrDimBestFit(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode, string bizSegment);

		public abstract string LookupAttrDimBestFit(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
		public abstract string LookupAttrDimBestFit(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment);

		public abstract string LookupAttrDimBestFit(int Code, int Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
		public abstract string LookupAttrDimBestFit(int Code, int Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment);

		public abstract string LookupAttrDimBestFit(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode);
		public abstract string LookupAttrDimBestFit(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode, string bizSegment);

		public abstract string LookupAttrDimBestFit(int Code, int Group, string Width, string Height, ref PricingReturnCodes ReturnCode);
		public abstract string LookupAttrDimBestFit(int Code, int Group, string Width, string Height, ref PricingReturnCodes ReturnCode, string bizSegment);




		/// <summary>
		/// Takes the same ref pair as the OnRunStainedGlassConfigurator delegate but no window ID.
		/// OnRunStainedGlass is the public member here that takes an ID and reaches the event's
		/// subscribers.
		/// </summary>
		public abstract void RunStainedGlassConfigurator(ref AStainedGlass stainedglass, ref bool UserCanceled);


       // Question Logic
       //
		public abstract void QuestionChangeLogic( Question NewQuestion, Question  OldQuestion);
		/// <summary>
		/// These take no arguments, so they act on the window's current Grilleapp and
		/// Grillepattern.
		/// </summary>
		public abstract void GrilleAppChange();
        public abstract void GrillePatternChange();

        /// <summary>
        /// AWindow::LoadGrilleData, when set to false will retain instance of grilleheight/width/count questionsgroups
        /// But empty the QG items + question items, not sure why we want to do this though
        /// </summary>
        /// <param name="initGrillePattern"></param>
        /// <param name="clearData"></param>
        public abstract void LoadGrilleData(bool initGrillePattern, bool clearData);

        /// <summary>
        /// Reports through a bool whether grille data exists for the glass.
        /// </summary>
        public abstract bool HaveGlassGrilleData();
        /// <summary>
        /// SetGrilleQuestionToAnswer
        /// Find a grille question and set it to a specified value.  If the option exists for our Grille App/Pattern 
        /// it will be set to the value passed in.  If the option does not exist, the default value will be set.  This
        /// will not work for options that can be entered, those are alwasy set to the default.
        /// </summary>
        /// <param name="questionToSet">string constant defined at the top of this class, same as the question in the Grille_App file</param>
        /// <param name="answerValue">the value to attempt to set the question to</param>
        /// <param name="isGrilleAppQuestion">bool - true calls the GrilleApp.DefaultQuetion() method, else calls the GrillePattern one</param>
        /// <param name="answerMustBeVisible">bool - default true</param>
        /// <param name="answeredBy">enum AnsweredBy - Trade Up or Retail</param>
        /// <returns></returns>
        public abstract bool SetGrilleQuestionToAnswer(Question questionToSet, string answerValue, bool isGrilleAppQuestion, bool answerMustBeVisible, AnsweredBy answeredBy);
        /// <summary>
        /// SetGrilleQuestionToAnswer
        /// Find a grille question and set it to a specified value.  If the option exists for our Grille App/Pattern 
        /// it will be set to the value passed in.  If the option does not exist, the default value will be set.  This
        /// will not work for options that can be entered, those are alwasy set to the default.
        /// </summary>
        /// <param name="questionToSet">string constant defined at the top of this class, same as the question in the Grille_App file</param>
        /// <param name="answerValue">the value to attempt to set the question to</param>
        /// <param name="isGrilleAppQuestion">bool - true calls the GrilleApp.DefaultQuetion() method, else calls the GrillePattern one</param>
        /// <param name="answerMustBeVisible">bool - default true</param>
        /// <returns></returns>
        [Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
        public abstract bool SetGrilleQuestionToAnswer(Question questionToSet, string answerValue, bool isGrilleAppQuestion, bool answerMustBeVisible);

		public abstract void ShowHideQuestionsAndAnswers();
		public abstract void ShowHideQuestionsAndAnswersWrap();
		
		#endregion



        /// <summary>
        /// WindowsGrid and GridPositions are separate abstract properties.
        /// </summary>
        public abstract WindowGrid WindowsGrid { get; set; }

        /// <summary>
        /// The type is only IDisposable, so callers know just that it can be disposed.
        /// </summary>
        public abstract IDisposable ADP { get; set; }

        public abstract bool SubUnitShownSeparate { get; set; }
		

        /// <summary>
        /// This carries an Obsolete attribute with no message and no error flag, so uses compile
        /// with a warning only.
        /// </summary>
        [Obsolete]
        public abstract string PricingBreakdownXML { get; set; }
        public abstract List<NameValue> SizingCalculations { get; set; }

        /// <summary>
        /// Get-only: callers can change the list's contents but cannot swap in a new list.
        /// </summary>
        public abstract SubUnitList SubUnits { get; }
        
        public abstract SubUnitTypes SubUnitType { get; set; }
        
        public abstract string SubUnitName { get; set; }

        public abstract string SubUnitDisplayName { get; set; }

        /// <summary>
        /// This link is separate from the windowset, common and wrapping parents above.
        /// GetMainWindow and the FromThisOrParent lookups are the abstract members that go up from
        /// a sub-unit.
        /// </summary>
        public abstract AWindow ParentWindow { get; set; }

        
        public abstract GrilleQuestionGroup GrilleQuestionGroup { get; set; }

        /// <summary>
        /// Find a question with a given groupname and question name within this unit.
        /// This will not be done recursivly, all questions at the top level of the window should
        /// be available in order to find the answers to additional and default questions.
        /// If you are having trouble finding the question, be sure and look in the RulesList.xml
        /// file to make sure the question name is an exact match (no typos, no spaces, etc)
        /// </summary>
        /// <param name="GroupName">string name of the group, system name, not display name</param>
        /// <param name="QuestionName">string name of the question</param>
        /// <param name="QGOut">QuestionGroup object found, else null</param>
        /// <param name="QOut">Question object found, else null</param>
        /// <returns>null if not found, or this object if found</returns>
        public abstract AWindow FindQuestion(string GroupName, string QuestionName, out QuestionGroup QGOut, out Question QOut);

		/// <summary>
		/// Find a question with a given groupname and question name within this unit.
		/// This will not be done recursivly, all questions at the top level of the window should
		/// be available in order to find the answers to additional and default questions.
		/// If you are having trouble finding the question, be sure and look in the RulesList.xml
		/// file to make sure the question name is an exact match (no typos, no spaces, etc)
		/// </summary>
		/// <param name="DimensionName">string name of the question</param>
		/// <param name="DOut">Dimension object found, else null</param>
		/// <returns>null if not found, or this object if found</returns>
		public abstract AWindow FindDimension(string DimensionName, out Dimension DOut);
        /// <summary>
        /// These return a grille app or pattern from this window or, by their contract, from its
        /// parent.
        /// </summary>
        public abstract AGrilleApp GetGrilleAppFromThisOrParent();
        public abstract AGrillePattern GetGrillePatternFromThisOrParent();
        
        public abstract AWindow GetMainWindow();
        /// <summary>
        /// Fills the caller's GlassList rather than returning a new one. The two flags widen the
        /// search to descendants and ancestors, and the bool result comes from the implementation.
        /// </summary>
        public abstract bool GetGlassObjects(GlassList output, bool searchDescendants, bool searchAncestors);

        public abstract PerformanceRatingValueList PerformanceRatingValues { get; set; }

        public abstract PerformanceDataVisibility DisplayPerformanceData { get; set; }


        public abstract bool ApplyImageQuestionVisible { get; set; }
        public abstract Image AppliedImage { get; set; }
        public abstract string AppliedImagePath { get; set; }
        /// <summary>
        /// SetAppliedImage takes a URL string and returns a bool, while ResetAppliedImage clears
        /// with no arguments. TrackAppliedImageChanged records a change from both an Image and its
        /// path.
        /// </summary>
        public abstract bool SetAppliedImage(string ImageURL);
        public abstract void ResetAppliedImage();
        public abstract void TrackAppliedImageChanged(Image SourceImage, string SourceImagePath);

        //Question history object
        public PkScriptHistoryList QAHistoryLogs { get; set; }

        /// <summary>
        /// Returns one WindowList for the parent window together with all its sub-units.
        /// </summary>
        public abstract WindowList GetParentWindowAndAllSubUnits();
        /// <summary>
        /// These are the non-obsolete TrackQuestionChange overloads that replace the warned ones
        /// above. They carry who answered through AnsweredBy, as the grille AnsweredBy properties
        /// do.
        /// </summary>
        public abstract void TrackQuestionChange(Question question, float floatValue, AnsweredBy answeredBy);

        public abstract void TrackQuestionChange(Question question, string stringValue, AnsweredBy answeredBy);

        public abstract void TrackQuestionChange(Question question, Answer answer, AnsweredBy answeredBy);

        /// <summary>
        /// Gets the history log ready for a new run and must be called before any of the add or set
        /// methods below. Calling it twice is harmless, since either way the log ends up empty.
        /// </summary>
        public void NFRCPrepHistoryLog()
        {
            // An existing log is reused and emptied instead of being replaced, so any code already
            // holding that same log object sees it cleared.
            if (null != this.m_nfrcHistory)
            {
                this.m_nfrcHistory.ClearHistory();
            }
            else
            {
                // The first call creates the log, because the field starts as null and is not
                // restored by serialization.
                this.m_nfrcHistory = new NFRCHistoryLog();
            }
        }

        /// <summary>
        /// Forwards one rule's attribute, action and result to the log. The field is not
        /// null-checked here, so NFRCPrepHistoryLog must have run first.
        /// </summary>
        public void NFRCAddRuleHistoryEntry(int ruleId, string attributeName, string actionText,
            string actionValue, string resultValue)
        {
            this.m_nfrcHistory.AddRuleHistoryEntry(ruleId, attributeName, actionText,
                actionValue, resultValue);
        }
        /// <summary>
        /// Sets the log's lookup parameters in one assignment instead of adding to them. It needs
        /// the log created by NFRCPrepHistoryLog.
        /// </summary>
        public void NFRCSetLookupParamtersHistory(
            Dictionary<NFRCFields, NFRCFieldInfo> lookupParameters)
        {
            this.m_nfrcHistory.LookupParameters = lookupParameters;
        }

        /// <summary>
        /// Adds one NFRC lookup row to the log's lookup history, which NFRCPrintHistoryCSV later
        /// walks and enriches. Like the other add methods, it requires a prepped log.
        /// </summary>
        public void NFRCAddLookupHistoryEntry(NFRCAnswerValues nfrcRow)
        {
            this.m_nfrcHistory.AddLookupKeysHistoryEntry(nfrcRow);
        }
        public bool NFRCHasHistoryData()
        {
            // The null check comes first so that && short-circuits. A window that was never
            // prepped, or was deserialized, reports false instead of throwing.
            return (null != this.m_nfrcHistory && this.m_nfrcHistory.HasHistoryData());
        }

        /// <summary>
        /// Writes one window's history to a CSV stream the caller owns: a header line built by the
        /// library object, then the log's rows after each lookup entry has been given its related
        /// data. It requires a prepped log and set LibraryObject and DataAccess. The stream is
        /// written but neither flushed nor closed here.
        /// </summary>
        public void NFRCPrintHistoryCSV(StreamWriter csvFileStream, int windowIndex)
        {
            // The header request carries this window and the caller's index, so each window's
            // block in a shared CSV file can be told apart, for example window 0, then window 1.
            var getNfrcHistoryHeaderParams = new GetNFRCHistoryHeaderParams()
            {
                SourceWindow = this,
                WindowIndex = windowIndex
            };
            var headerRow =
                this.LibraryObject.GetNFRCHistoryHeader(getNfrcHistoryHeaderParams);
            // The header goes out before the history is enriched or printed, so it always comes
            // first in the block. It is written even when the history is empty.
            csvFileStream.WriteLine(headerRow);
            // Each lookup entry's performance values are sent to DataAccess, and the returned row
            // is attached to that entry. This means one data-access call per entry, all completed
            // before printing, so the CSV rows include the related data.
            foreach (var entry in this.m_nfrcHistory.LookupHistory)
            {
                // add more data
                var nfrcRow = this.DataAccess.GetNFRCLookupDataForRow(entry.PerformanceValues);
                this.m_nfrcHistory.SetRelatedLookupData(entry, nfrcRow);
            }
            // Printing happens only after every entry has its related data attached. The log
            // itself decides the row layout written after the header.
            this.m_nfrcHistory.PrintHistoryLogCSV(csvFileStream);
        }

    }
}
