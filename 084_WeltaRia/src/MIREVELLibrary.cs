using System;
using System.Collections;
using System.ComponentModel;
using System.Linq;
using System.Xml;
using System.Web;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using ZALDETIA.CommonLibrary;
using ClsQuotation = ZALDETIA.CommonLibrary.Quotation.clsQuotation;
using ZALDETIAUser = ZALDETIA.User.clsUser;
using TreeNodeList = WeltaRia.Data.TreeNodeList;
using IDataAccess = WeltaRia.Data.IDataAccess;
using WindowSetImagesList = WeltaRia.Data.WindowSetImagesList;
using BrandList = ZALDETIA.CommonLibrary.Brands.BrandList;

namespace WeltaRia
{
	/// <summary>
	/// Carries the product tree node descriptions to the library hook that orders them, and back
	/// again.
	/// </summary>
	public class OrderProductTreeNodesParams
	{
		public List<ProductNodeInfo> ProductNodeInfos { get; set; }
		/// <summary>
		/// True once any node has an Order value, even if the others have none; this throws if
		/// ProductNodeInfos has been set to null.
		/// </summary>
		public bool IsOrdered => ProductNodeInfos.Any(obj => obj.Order.HasValue);

		public OrderProductTreeNodesParams()
		{
			// Starts with an empty list so IsOrdered reads false instead of throwing when no nodes
			// were added.
			ProductNodeInfos = new List<ProductNodeInfo>();
		}
	}

	public class ProductNodeInfo
	{
		public int BrandId { get; set; }
		public string BrandBackendName { get; set; }
		public int? RetailProductCategoryId { get; set; }
		public int? SeriesFamilyId { get; set; }
		public string SeriesFamilyBackendName { get; set; }
		public string DisplayName { get; set; }
		/// <summary>
		/// Null means no position was assigned; IsOrdered counts only the non-null values.
		/// </summary>
		public int? Order { get; set; }
	}

	public class EnableCopyAndMullSingleUnitParams
	{
		/// <summary>
		/// The group can be set only through the constructor, so the hook sees the group it was
		/// created for.
		/// </summary>
		public AWindowGroup WindowGroup { get; private set; }

		public EnableCopyAndMullSingleUnitParams(AWindowGroup wg)
		{
			WindowGroup = wg;
		}
	}

	public class GetWindowsetIDForCopyAndMullSingleUnitParams
	{
		public AWindowset SelectedWindowSet { get; set; }
		public AWindow SelectedWindow { get; set; }
		/// <summary>
		/// An output slot: the hook writes the windowset ID the copy-and-mull step should use.
		/// </summary>
		public int WindowsetIDToUse { get; set; }
	}

	public class FromTouchQuoteFilterWindowsetsParameters
	{
		public List<int> TargetWindowsets { get; set; }
		public HashSet<WBCProductTypeToPKAttributeRecord> PKAttributeFilters { get; set; }
		public int? WBCProductTypeID { get; set; }
		public int WBCProductCategoryID { get; set; }
	}

	public class FromTakeoffBeforeGenerateUnitParameters
	{
		public List<int> TargetWindowsets { get; set; }
		public ICollection<UnitTakeoffData> TakeoffData { get; set; }
	}

	public class FromTakeoffBeforeLayoutQuestionsParameters
	{
		public AWindowset WindowSet { get; set; }
		public ICollection<UnitTakeoffData> TakeoffData { get; set; }
		public bool AppliedNumberWide { get; set; }
	}

	public class FromTakeoffAfterProductSelectionParameters
	{
		public FromTakeoffAfterProductSelectionParameters()
		{
			// Starts empty so a hook can append supported tip-to-tip types without first creating
			// the list.
			SupportedTipToTipTypes = new List<TipToTipTypes>();
		}

		public AWindowGroup WindowGroup { get; set; }
		public int WindowSetIndex { get; set; }
		public ICollection<UnitTakeoffData> TakeoffData { get; set; }
		/// <summary>
		/// Left unset by the constructor, so it is null until the hook or the caller assigns a
		/// result.
		/// </summary>
		public FromTakeoffAfterProductSelectionResult Result { get; set; }
		public List<TipToTipTypes> SupportedTipToTipTypes { get; set; }
	}

	/// <summary>
	/// Contract for product-specific libraries; the configurator calls these hooks around drawing,
	/// mulling, dimension and question changes, pricing, serialization and takeoff import. Deriving
	/// from MarshalByRefObject lets an instance be used across an application domain boundary
	/// through a proxy.
	/// </summary>
	public abstract class MIREVELLibrary : MarshalByRefObject, IDisposable
	{
		public abstract ClsQuotation Quote { get; set; }

		public abstract object ParadigmPlusAppConfig { get; set; }

		/// <summary>
		/// Typed view of the configuration, next to the object-typed ParadigmPlusAppConfig property
		/// above.
		/// </summary>
		public abstract ParadigmPlusAppConfig ParadigmPlusAppConfigTyped { get; }

		public abstract ZALDETIA.CommonLibrary.ParadigmPerformanceList paradigmPerformanceList { get; set; }
		
		public abstract Hashtable PropertyBag {get; set;}

		/// <summary>
		/// Disposal logic for implementers; Dispose only forwards to this method.
		/// </summary>
		public abstract void DisposeMe();

		public abstract bool RemoteMode {get; set;}

		public abstract bool DebugMode {get; set;}

		public abstract ZALDETIA.CommonLibrary.ClientInfo clientInfo {get; set;}

		public abstract IDataAccess DataAccess { get; set; }

		public abstract ZALDETIAUser UserObject { get; set; }

		public abstract EmailMessageList EmailMessages { get; set; }

		[Obsolete]
		public abstract bool PricingBreakdown { get; set; }
		
		/// <summary>
		/// Gets min and max dimensions for associated windows given params.
		/// </summary>
		/// <param name="param"></param>
		public abstract void GetDimensionPreviewMinMaxValues(GetDimensionPreviewMinMaxValuesParameters param);

		//function for external call processing - should only be used to preview results for an external call 

		public abstract object RunFunction(string Name, object[] parms);

		/// <summary>
		/// Returns a Guid key; the Run, Set and Get external class members and DestoryExternalClass
		/// all address the instance by that key.
		/// </summary>
		public abstract Guid CreateExternalClass(string AssemblyName, string ClassName);

		public abstract Guid CreateExternalClass(string AssemblyName, string AssemblyLocation, string ClassName);

		/// <summary>
		/// Releases the instance behind a key from CreateExternalClass; the key is not meant to be
		/// used after this call.
		/// </summary>
		public abstract void DestoryExternalClass(Guid Key);

		public abstract object RunExternalClassFunction(Guid Key, string FunctionName, object[] parms);

		public abstract bool SelectUnitTestDimensions(SelectUnitTestDimensionsParameters oParams);

		public abstract void SetExternalClassProperty(Guid Key, string PropertyName, object parm);

		public abstract object GetExternalClassProperty(Guid Key, string PropertyName);

		// handled by Custom Logic 10/13/2003

		public abstract void BeforeCalculateSKUHashCode(CalculateSKUHashCodeParameters Params);

		/// <summary>
		/// Returns the string the SKU hash code is computed from, so anything that changes this
		/// string changes the resulting hash codes.
		/// </summary>
		public abstract string GenerateStringForSKUHashCode(CalculateSKUHashCodeParameters calculateSKUHashCodeParameters);

		public abstract PerformanceRatingDefinitionList GetPerformanceRatingDefinitions(AWindowGroup WindowGroup);


		/// <summary>
		/// Paired with BeforeCalculateSKUHashCode and runs around the same hash calculation with
		/// the same parameters.
		/// </summary>
		public abstract void AfterCalculateSKUHashCode(CalculateSKUHashCodeParameters Params);

		//
		// Mulling Methods
		//

		public abstract LimitationList CalcCustomMullingLimitations(AWindowset Windowset);

		public abstract MullingSiteList GenerateMullingSites(GenerateMullingSitesParameters Params);

		public abstract void GetMullingSiteSettings(GenerateMullingSitesParameters Params);

		public abstract void MullCopyWindowsetSetup(MullCopyWindowsetParameters Params);

		public abstract void MullCopyWindowSetup(MullCopyWindowParameters Params);

		public abstract bool CanMullAndCopyWindow(CanWindowBeCopiedParameters Params);

		public abstract void AfterRegenerateMulls(AfterRegenerateMullsParameters Params);

		public abstract void BeforeRebuildWindowGroup(BeforeRebuildWindowGroupParameters Params);

		public abstract void AfterRebuildWindowGroup(AfterRebuildWindowGroupParameters Params);

		// Added 10/29
		public abstract void InitializeMull(Mull mull, AWindowGroup wg, AWindowset wset);

		// Added 09-01-2006
		public abstract void BeforeChangeMullType(Mull OldMull, Mull NewMull, AWindowGroup wg, AWindowset wset);

		public abstract void BeforeChangeMullOption(Mull OldMull, Mull NewMull, AWindowGroup wg, AWindowset wset);

		public abstract void BeforeChangeMullWidth(Mull OldMull, Mull NewMull, AWindowGroup wg, AWindowset wset);

		//
		// Drawing Methods
		//
		
		public abstract void DrawMull(Mull mull, AWindowGroup wg, AWindowset wset);

		/// <summary>
		/// The int and DrawingSection overloads pick the section to draw; the overload without
		/// either leaves that choice to the implementation.
		/// </summary>
		public abstract void DrawMull(Mull mull, AWindowGroup wg, AWindowset wset, int DrawSection);

		public abstract void DrawMull(Mull mull, AWindowGroup wg, AWindowset wset, DrawingSection ds);

		public abstract void DrawGrilleBar(GrilleBar bar, AGrilleApp app, AGrillePattern pat);

		public abstract void DrawGrilleBar(GrilleBar bar, AGrilleApp app, AGrillePattern pat, int DrawSection);

		public abstract void DrawGrilleBar(GrilleBar bar, AGrilleApp app, AGrillePattern pat, DrawingSection ds);

		public abstract void DrawWindow(WeltaRia.AWindow SourceWindow);

		public abstract void DrawWindow(WeltaRia.AWindow SourceWindow, int DrawSection);

		public abstract void DrawWindow(WeltaRia.AWindow SourceWindow, DrawingSection ds);

		public abstract void DrawWindowset(WeltaRia.AWindowset SourceWindowset);

		public abstract void DrawWindowset(WeltaRia.AWindowset SourceWindowset, int DrawSection);

		public abstract void DrawWindowset(WeltaRia.AWindowset SourceWindowset, DrawingSection ds);

		public abstract DrawingSectionList GetAvailableRoomDrawings(ARoom Room);

		public abstract DrawingSectionList GetAvailableDrawingSections(WeltaRia.AWindow SourceWindow);

		// Following a generic Filter function that can be used by any SKU - 01/05/2004
		public abstract void FilterAvailableDrawings(DrawingSectionList SourceSectionList);

		// following lets use filter available drawings for a WindowGroup from duplicate code in Windowset.cs
		public abstract void FilterAvailableDrawingsForWindowGroup(DrawingSectionList SourceSectionList, AWindowGroup WindowGroup);

		public abstract void DrawRoom(ARoom Room, DrawingSection DrawingSection);

		//
		// Window Setup
		// 

		public abstract void BeforeDisplayStackingUI(WindowSetList Windowsets, AWindowset NewWindowset);

		public abstract void BeforeStackingRulesDisplayed(WeltaRia.AWindowset windowset, WeltaRia.Mull mull);

		public abstract void BeforeStackingRulesDisplayed2(BeforeStackingRulesDisplayedParameters Params);

		// Returns a non-Zero value if not custom rules were specified
		public abstract bool BeforeApplyStackingPoints(BeforeApplyStackingPointsParameters Params);

		//
		// WINDOW EVENTS
		//
		public abstract void BeforeWindowDimensionChangeLogic(Dimension NewDimension, Dimension OldDimension, AWindow window);

		public abstract void AfterWindowDimensionChangeLogic(Dimension NewDimension, Dimension OldDimension, AWindow window);

		public abstract void BeforeWindowPricing(AWindow window);

		public abstract void AfterWindowPricing(AWindow window);

		public abstract void BeforeWindowCalculateBOM(AWindow window);

		public abstract void AfterWindowCalculateBOM(AWindow window);

		public abstract void BeforeWindowQuestionChangeLogic(Question NewQuestion, Question OldQuestion, AWindow window);

		public abstract void AfterWindowQuestionChangeLogic(Question NewQuestion, Question OldQuestion, AWindow window);

		/// <summary>
		/// The templates are passed by ref, so the hook may replace the new template combo before
		/// the transform happens; the bool result tells the caller whether to go ahead.
		/// </summary>
		public abstract bool BeforeWindowTransform(AWindow window, ref WindowTemplateCombo NewTemplates, WindowTemplateCombo OldTemplates);

		public abstract void AfterWindowTransform(AWindow window, WindowTemplateCombo NewTemplates, WindowTemplateCombo OldTemplates);

		//
		// WINDOWSET EVENTS
		// 

		public abstract void BeforeWindowSetApplyLayoutChanges(AWindowset windowset);

		public abstract void AfterWindowSetApplyLayoutChanges(AWindowset windowset);

		public abstract void BeforeWindowSetDimensionChangeLogic(Dimension NewDimension, Dimension OldDimension, AWindowset windowset);

		public abstract void AfterWindowSetDimensionChangeLogic(Dimension NewDimension, Dimension OldDimension, AWindowset windowset);

		/// <summary>
		/// The hook fills the output list with the dimensions that result from the tip-to-tip
		/// change.
		/// </summary>
		public abstract void BeforeWindowSetTipToTipDimensionChangeLogic(DimensionList output, Dimension dimension, Dimension olddimension, AWindowset windowset);

		public abstract void AfterWindowSetTipToTipDimensionChangeLogic(DimensionList output, Dimension dimension, Dimension olddimension, AWindowset windowset);

		public abstract void BeforeWindowSetFillWindows(AWindowset windowset);

		public abstract void AfterWindowSetFillWindows(AWindowset windowset);

		public abstract void BeforeWindowSetGrowSizeChanged(AWindowset windowset);

		public abstract void AfterWindowSetGrowSizeChanged(AWindowset windowset);

		public abstract void BeforeWindowSetInitialize(AWindowset windowset);

		public abstract void AfterWindowSetInitialize(AWindowset windowset);


		// Added 12-03-2003, let Libs set visual indicators in various conditions - check in the SKU code for exact uses
		public abstract void SetVisualIndicators(AWindowGroup oAWindowGroup);

		//
		// Serialization methods - 07/27/2006 added new method
		//
		public abstract string GetWindowPKSerialization(AWindow window, XmlWriter XmlWriter, Boolean ForStandard, Boolean ForHashCode);

		/// <summary>
		/// The ForHashCode flag separates serialization used for hash codes from ordinary saves, so
		/// output used for hashing has to stay stable.
		/// </summary>
		public abstract string GetWindowPKSerialization(AWindow window, XmlWriter XmlWriter, Boolean ForStandard, Boolean ForHashCode, PKSerializationParams oParam);

		public abstract string GetWindowsetPKSerialization(AWindowset windowset, XmlWriter XmlWriter, Boolean ForStandard, Boolean ForHashCode);

		public abstract string GetWindowsetPKSerialization(AWindowset windowset, XmlWriter XmlWriter, Boolean ForStandard, Boolean ForHashCode, PKSerializationParams oParam);

		public abstract string GetWindowGroupPKSerialization(AWindowGroup windowgroup, XmlWriter XmlWriter, Boolean ForStandard, Boolean ForHashCode);

		public abstract string GetWindowGroupPKSerialization(AWindowGroup windowgroup, XmlWriter XmlWriter, Boolean ForStandard, Boolean ForHashCode, PKSerializationParams oParams);

		public abstract string GetMullPKSerialization(Mull SourceMull, XmlWriter XmlWriter, Boolean ForStandard, Boolean ForHashCode);

		public abstract string GetMullPKSerialization(Mull SourceMull, XmlWriter XmlWriter, Boolean ForStandard, Boolean ForHashCode, PKSerializationParams oParams);

		[Obsolete("A new overloaded method is available and should be used instead.")]
		public abstract string LoadWindowPKSerialization(AWindow window, XmlNode windownode);

		/// <summary>
		/// Loads any state from PK Serialization. This method is called after unit questions are loaded but before Layout Questions
		/// </summary>
		/// <param name="window">The <see cref="AWindow"/> being loaded</param>
		/// <param name="Params">The <see cref="PKLoadSerializationParams"/> used during load. These parameters contain info to identify the error handling mode as well as the <see cref="XmlNode"/> containing the serialization</param>
		/// <returns>A <see cref="PKConversionError"/> object indicating an error occured during the converion. Null is returned otherwise indicating conversion suceeded.</returns>
		/// <remarks>Conversion Error Handling Notes:
		/// This method will attempt to load all state it can from the PK Serialization, when an error occurs it should be handled in conjunction with the <see cref="PKLoadSerailizationParams.ErrorHandlingMode"/> parameter. The following behaviors are observed between the different error handling modes.
		/// All Error Handling Modes: If an error occurs where state can not be loaded for objects that are below the current object state is not loaded for those sub-objects. An error is returned containing as much details as possible to help identify what was loaded and what failed. This applies to the recursive nature of PK Serialization where the consuming object (i.e. WindowSet) should check for the error being returned and not load its own objects state as well. Sub-class specific behavior is documented below in additon to the error handling mode behavior.
		/// <br /><b>Continue On Error:</b> No matter what the error the code will attempt to load as much of the serialization as possible. A <see cref="PKConversionError"/> object will be returned when an error occurs to enable logging of the error to provide a check for some condition. The relevant editor windows will be opened to resolve the standard product condition for the affected product.
		/// <br /><b>Abort On Error:</b> An error object will be returned when the first error occurs. Execution should stop if conversion fails as indicated, and the relevant editor windows will be opened to resolve the standard product condition for the affected product.
		/// <br /><b>No Editors On Error:</b> No editor windows are opened, no exception is thrown. An error object will be returned for the cases where an error was encountered. Execution may continue (I.E. we want to convert as much as possible.), but will return the error with a list of what was loaded correctly and what resulted in an error.
		/// </remarks>
		public abstract PKConversionErrorList LoadWindowPKSerialization(AWindow window, PKLoadSerializationParams Params);

		[Obsolete("A new overloaded method is available and should be used instead.")]
		public abstract string LoadWindowsetPKSerialization(AWindowset windowset, XmlNode windowsetnode);

		/// <summary>
		/// Returns a list of conversion errors, with null or empty meaning success, unlike the
		/// string-returning overload it replaces.
		/// </summary>
		public abstract PKConversionErrorList LoadWindowsetPKSerialization(AWindowset windowset, PKLoadSerializationParams Params);

		[Obsolete("A new overloaded method is available and should be used instead.")]
		public abstract string LoadWindowGroupPKSerialization(AWindowGroup windowgroup, XmlNode windowgroupnode);

		/// <summary>
		/// Follows the same error handling mode rules as LoadWindowPKSerialization: when a child
		/// object fails, the caller does not load its own state either.
		/// </summary>
		public abstract PKConversionErrorList LoadWindowGroupPKSerialization(AWindowGroup windowgroup, PKLoadSerializationParams Params);

		public abstract string LoadMullPKSerialization(Mull SourceMull, XmlNode MullNode);

		public abstract void BeforeLayoutQuestionChange(AWindowset windowset, WeltaRia.Question question, WeltaRia.Question tempquestion);

		public abstract void AfterLayoutQuestionChange(AWindowset windowset, WeltaRia.Question question, WeltaRia.Question tempquestion);

		// Handled by Custom Logic 10/13/2003
		public abstract void BeforeMullQuestionChange(AWindowset windowset, WeltaRia.Mull mull, WeltaRia.ExtensibleMullQuestion NewQuestion, WeltaRia.ExtensibleMullQuestion OldQuestion);

		public abstract void AfterMullQuestionChange(AWindowset windowset, WeltaRia.Mull mull, WeltaRia.ExtensibleMullQuestion NewQuestion, WeltaRia.ExtensibleMullQuestion OldQuestion);

		public abstract void BeforeMullQuestionChange(AWindowGroup windowgroup, WeltaRia.Mull mull, ExtensibleMullQuestion NewQuestion, ExtensibleMullQuestion OldQuestion);

		public abstract void AfterMullQuestionChange(AWindowGroup windowgroup, WeltaRia.Mull mull, WeltaRia.ExtensibleMullQuestion NewQuestion, WeltaRia.ExtensibleMullQuestion OldQuestion);

		// following used to allow SKUs to access pk System settings, example "FabPanelPercent"
		public abstract float GetGlobalSystemSetting(string Name);

		// Allow SKUs access to ProductCategoryID (thus product type ID too) to change quick codes, which are typically published by the Remote Interface (MapWDBUserToPK), but, we do not want unrelated Remote Interface code to know about how PK scales (SKUs), so send a light copy of the quick list code to external RI libs, see doc:  "Descynced Roof to Sidewall Windows QC" - 01/05/2004
		public abstract QuickCodeList ModifyQuickCodeList(QuickCodeList quickcodes);

		/// <summary>
		/// LowerWSID bounds which windowsets are shown; the tree that comes back is the one
		/// displayed.
		/// </summary>
		public abstract TreeNodeList ModifyProductTree(TreeNodeList tree, int LowerWSID);

		public abstract WindowSetImagesList ModifyWindowSetImagesList(WindowSetImagesList wsImages, int LowerWSID);

		// helper method, SKUs was in charge of upgrading PK, they need to know the name of the UpgradeSwings now but can not access otherwise for the next version displayed for the name comparison
		public abstract string GetWindowSetName(int WindowSetID);

		// helper method, WDB server level custom code had brand name's from here gathering and could use to overwritten what is in Touch and RI as users upload to wdb, but, really libs of PK should be in charge of this, so here is the call for that - 02/28/2004
		public abstract BrandList ModifyBrandList(BrandList lBrands);
		
		//
		// Series Sync Callbacks
		//
		public abstract void BeforeSyncWindowSetData(SyncWindowSetDataParameters Params);

		public abstract void AfterSyncWindowSetData(SyncWindowSetDataParameters Params);

		// new for 4.2 added 3/19/2004 - Force away from Legacy Attribute and towards 40X Attribute mapping
		public abstract void OverrideSeriesChangeMapping(OverrideSeriesChangeMappingParameters args);

		// new for 4.2 added 3/19/2004 - Allow Stacked SKUs to use DisplayOnly and Common Ruleset Code easily
		public abstract void StackingBeforeCopyQuestions(StackingBeforeCopyQuestionsParameters Params);

		//function for CPP Customer library processing - should only be used to preview results for an CPP Library

		public abstract object RunPKLibraryClassFunction(int ID, string ClassName, string FunctionName, params object[] parms);

		public abstract object RunPKLibraryClassFunction(string Name, string ClassName, string FunctionName, params object[] parms);

		public abstract void SetPKLibraryClassProperty(int ID, string ClassName, string PropertyName, object parm);

		public abstract void SetPKLibraryClassProperty(string Name, string ClassName, string PropertyName, object parm);

		public abstract object GetPKLibraryClassProperty(int ID, string ClassName, string PropertyName);

		public abstract object GetPKLibraryClassProperty(string Name, string ClassName, string PropertyName);

		// 4.4.01 - Merged in 2004-12-01 - Allow repeated changes to room questions to allow cascading validation
		public abstract void BeforeRoomQuestionsDisplayed(ARoom room);
		public abstract void BeforeRoomQuestionChange(ARoom Room, WeltaRia.Question NewQuestion, WeltaRia.Question OldQuestion);
		public abstract void AfterRoomQuestionChange(ARoom Room, WeltaRia.Question NewQuestion, WeltaRia.Question OldQuestion);
		// Added 2005-07-25 allow certain custom calcs to occur here
		public abstract bool BuildRoomWalls(ARoom room);
		public abstract void CalcRoomLimitations(ARoom room);

		// 4.4.04 (4.4.05 Merge)
		public abstract bool InSunRoomConfigurator {get; set;}
		/// <summary>
		/// The lead times come back through the ref parameters; the bool result tells whether the
		/// library supplied them.
		/// </summary>
		public abstract bool GetSunroomConfigurationLeadTimes(ARoom Room, ref int LeadTime, ref int PurchasingLeadTime);

		// New methods for 4.4.04 (4.4.05 Merge)
		// Allows custom call sizes, example J-Channel CD Changes
		public abstract void BeforeSunroomCalculateBOM(ARoom TargetRoom);
		public abstract void AfterSunroomCalculateBOM(ARoom TargetRoom);

		// 4.4.04 (4.4.06 Merge) - allow a libs to send additional attributes in for their display formats.
		public abstract string GetWindowDimensionAttributeValue(string CurrentValue, AWindow SourceWindow, Dimension SourceDimension);
		public abstract string GetWindowQuestionAttributeValue(string CurrentValue, AWindow SourceWindow, Question SourceQuestion);
		public abstract string GetWindowsetDimensionAttributeValue(string CurrentValue, AWindowset SourceWindowset, Dimension SourceDimension);
		/// <summary>
		/// Each Get...AttributeValue hook gets the current display value and returns the value to
		/// use; returning CurrentValue unchanged leaves the display as it was.
		/// </summary>
		public abstract string GetWrappingQuestionAttributeValue(string CurrentValue, int MulledGroupIndex, Question SourceQuestion);


		public abstract string GetWindowCommonDimensionAttributeValue(string CurrentValue, WindowList SourceWindows, Dimension SourceDimension);
		public abstract string GetWindowCommonQuestionAttributeValue(string CurrentValue, WindowList SourceWindows, Question SourceQuestion);

		// Mull attributes
		public abstract string GetMullQuestionAttributeValue(string CurrentValue, Mull SourceMull, ExtensibleMullQuestion SourceQuestion);
		public abstract string GetMullCommonQuestionAttributeValue(string CurrentValue, MullList SourceMulls, ExtensibleMullQuestion SourceQuestion);
		public abstract string GetWindowGroupDimensionAttributeValue(string CurrentValue, AWindowGroup SourceWindowGroup, Dimension SourceDimension);
		public abstract string GetMullCommonValueAttributeValue(string CurrentValue, MullList SourceMulls);
		public abstract string GetMullValueAttributeValue(string CurrentValue, Mull SourceMull);


		// Similarly we need to get additional color codes as the mated color country color code are not enough (ei. for my-specific color codes)
		public abstract AdditionalAttribute[] GetWindowDimensionAdditionalAttributes(AWindow SourceWindow, Dimension SourceDimension);

		public abstract AdditionalAttribute[] GetWindowQuestionAdditionalAttributes(AWindow SourceWindow, Question SourceQuestion);

		public abstract AdditionalAttribute[] GetWindowsetDimensionAdditionalAttributes(AWindowset SourceWindowset, Dimension SourceDimension);

		public abstract AdditionalAttribute[] GetWrappingQuestionAdditionalAttributes(int MulledGroupIndex, Question SourceQuestion);

		public abstract AdditionalAttribute[] GetWindowCommonDimensionAdditionalAttributes(WindowList SourceWindows, Dimension SourceDimension);

		public abstract AdditionalAttribute[] GetWindowCommonQuestionAdditionalAttributes(WindowList SourceWindows, Question SourceQuestion);

		// Mull Additional Attributes
		public abstract AdditionalAttribute[] GetMullQuestionAdditionalAttributes(Mull SourceMull, ExtensibleMullQuestion SourceQuestion);
		public abstract AdditionalAttribute[] GetMullCommonQuestionAdditionalAttributes(MullList SourceMulls, ExtensibleMullQuestion SourceQuestion);
		public abstract AdditionalAttribute[] GetWindowGroupDimensionAdditionalAttributes(AWindowGroup SourceWindowGroup, Dimension SourceDimension);
		public abstract AdditionalAttribute[] GetMullValueAdditionalAttributes(Mull SourceMull);
		public abstract AdditionalAttribute[] GetMullCommonValueAdditionalAttributes(MullList SourceMulls);

		// AddOn Custom Unit Level Stained Glass Unit Options
		// enables render controls to be built around unit types and the choice of those types for
		// Stained Glass for Add Ons.
		public abstract SGUnitTypeOptionList GetStainedGlassUnitTypes(AWindowGroup SourceWindowGroup);

		public abstract SGConfigurationOptions GetStainedGlassConfigurationOptions(AStainedGlass SourceStainedGlass);

		public abstract void BeforeWindowGroupDimensionChangeLogic(Dimension NewDimension, Dimension OldDimension, AWindowGroup SourceWindowGroup);

		public abstract void AfterWindowGroupDimensionChangeLogic(Dimension NewDimension, Dimension OldDimension, AWindowGroup SourceWindowGroup);

		// start CD 5.2.05 Pricingbreakdown changes
		[Obsolete]
		public abstract void BeforePricingBreakdown(AWindow sourceWindow);

		[Obsolete]
		public abstract void AfterPricingBreakdown(AWindow sourceWindow);
		// end CD 5.2.05 Pricingbreakdown changes


		//Allow for calling the getAppliedDimensions to determine TC and min options, 1/18/2006
		public abstract void WindowAppliedImageChanged(WeltaRia.AWindow SourceWindow, AppliedImageChangedEventArgs e);

		// Allow for calling the getAppliedDimensions to determine TC and min options, 1/18/2006
		public abstract void WindowAppliedImagePathChanged(WeltaRia.AWindow SourceWindow, AppliedImagePathChangedEventArgs e);

		// Added 12-30-2005 for custom logic during Series Change
		public abstract void BeforeSyncMullData(SeriesChangeSyncMullDataParameters Params);

		// Series Sync Callbacks
		// Added 12-30-2005 for custom logic during Series Change
		public abstract void AfterSyncMullData(SeriesChangeSyncMullDataParameters Params);

		// Called to add search tags for nomenclature 
		public abstract void ApplyNomenclatureDimensions(ApplyNomenclatureDimensionsParameters args);

		// 01-06-2006 - METHOD: Another special needs call back is needed HERE so a TC source window can call the logic of a SishedSlaveWindow to get the TC dims
		public abstract void UpdateNomenclatureDimensions(UpdateNomenclatureDimensionsParameters args);

		// Used to add key\value pair dimensions for PK testing
		/// <summary>
		/// IMPORTANT NOTE: If you add additional dimensions to this collection also check the mapUnitAttributes for PKT, there are several changes that need to be made.
		/// <b>REMINDER:</b>Only use the PKT Custom Dimension when there is information that needs to be passed from PK to PKT and is not stored on a window. 
		/// </summary>
		/// <param name="args"></param>
		public abstract void GetPKTestingCustomDimensions(CustomDimensionsParameters args);

		public abstract void GetBidSheetCustomDimensions(CustomDimensionsParameters args);

		// Set required PKT custom dimension pairs
		public abstract void GetRequiredCustomDimensionAnswersForPKTesting(CustomDimensionRequiredAnswersParameters args);

		public abstract void GetRequiredCustomDimensionAnswersForBidSheet(CustomDimensionRequiredAnswersParameters args);

		public abstract int GetSizingDimensionOrder(AWindowset WindowSet);

		public abstract int GetSizingDimensionOrder(AWindowGroup WindowGroup);

		public abstract void FromTakeoffBeforeGenerateUnit(FromTakeoffBeforeGenerateUnitParameters Parameters);

		public abstract void FromTouchQuoteFilterWindowsets(FromTouchQuoteFilterWindowsetsParameters inputParams);

		public abstract void FromTakeoffBeforeLayoutQuestions(FromTakeoffBeforeLayoutQuestionsParameters Parameters);

		public abstract void FromTakeoffAfterProductSelection(FromTakeoffAfterProductSelectionParameters Parameters);
		public abstract void FromProductListSelectionsBeforeLayoutQuestions(FromProductListSelectionsParameters parameters);
		public abstract void FromProductListSelectionsAfterProductSelection(FromProductListSelectionsParameters parameters);

		// For transformation, the third party needs to be able to pass back parameter selections for specific calculations, use the arguments to do this.
		public abstract void CalculateTransformationMapping(CalculateTransformationMappingArguments Arguments);

		// 2010-08-31 - US11961 Re-do API's in PK to provide consistent user experience for Co-Packing and Costing
		public abstract void GetOverrideDimensionsMapping(OverrideMappingDimensionParameters Parameters);

		public abstract void GetOverrideQuestionsMapping(OverrideMappingQuestionParameters Parameters);

		public abstract void GetOverrideDimensionAnswerMapping(OverrideMappingDimensionAnswerParameters Parameters);

		public abstract void GetOverrideQuestionAnswerMapping(OverrideMappingQuestionAnswerParameters Parameters);

		public abstract void BeforeTransformation(TransformationParameters Parameters);

		public abstract void AfterTransformation(TransformationParameters Parameters);

		// For Custom Logic to be able to calculate all the pricing variables specificly for Co-packing
		public abstract float CalculateArea(MIREVELCommon common, AWindow unit, Glass glass, PricingVariableDimensions dimset, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision);
		/// <summary>
		/// Every pricing variable calculator takes a rounding direction and precision for before
		/// and after the calculation, so implementers apply both steps themselves.
		/// </summary>
		public abstract float CalculateAreaSash(MIREVELCommon common, AWindow unit, Glass glass, PricingVariableDimensions dimset, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision);
		public abstract float CalculateUnitedInch(MIREVELCommon common, AWindow unit, Glass glass, PricingVariableDimensions dimset, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision);
		public abstract float CalculateUnitedInchSash(MIREVELCommon common, AWindow unit, Glass glass, PricingVariableDimensions dimset, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision);
		public abstract float CalculateDiagonal(MIREVELCommon common, AWindow unit, Glass glass, PricingVariableDimensions dimset, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision);
		public abstract float CalculateDiagonalSash(MIREVELCommon common, AWindow unit, Glass glass, PricingVariableDimensions dimset, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision);
		public abstract float CalculateRadiusUnitedInch(MIREVELCommon common, AWindow unit, Glass glass, PricingVariableDimensions dimset, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision);
		/// <summary>
		/// BackendName says which pricing variable to compute when it is not one of the named
		/// calculations above.
		/// </summary>
		public abstract float CalculateOtherPricingVariable(MIREVELCommon common, AWindow unit, Glass glass, PricingVariableDimensions dimset, RoundingDirectionsApplication PreRoundDir, float PreRoundPrecision, RoundingDirectionsApplication PostRoundDir, float PostRoundPrecision, string BackendName);

		public abstract float GetNumberOfLites(AWindow unit, Glass glass);
		public abstract float GetNumberOfLitesRectangle(AWindow unit, Glass glass);
		public abstract float GetNumberOfLitesRadius(AWindow unit, Glass glass);
		public abstract float GetNumberOfLitesSpoke(AWindow unit, Glass glass);
		public abstract float GetNumberOfLitesSpider(AWindow unit, Glass glass);
		public abstract float GetNumberOfLitesGothic(AWindow unit, Glass glass);

		// For Copacking to perform similar as a Special Form Condition BOM Item lookup without all the extra logic, database calls, etc... that Special Form Conditions have in performance
		public abstract float DimensionalLookup(MIREVELCommon common, AWindow unit, Glass glass, PricingVariableDimensions dimset, bool BestFit, Data.RoundFirst RoundFirst, string PriceCode, int PriceGroupID, int PriceBookID, IDataAccess DataAccess);

		// Added so common Libraries can have control what is priced and what is not
		public abstract MullList GetMullsToPrice(MIREVELCommon common);

		// For Costing it is desirable to show a friendly display name for Glass and is desirable to show a review grid
		public abstract string GetGlassName(AWindow Unit, Glass glass);

		// For Costing it is desirable to show a review grid, and to use a specalized API to gather this info.
		public abstract WindowCallSizeAnswerDictionary GetWindowCallSizesForGrid(WindowList windows);

		// Added to support Fiberglass Non-Standard for 11.4
		// Added to support SKUs wanting to take control off routing on select Question Answer choices
		public abstract bool BeforeRunCustomLogicForAnswerSelection(BeforeRunCustomLogicForAnswerSelectionParameters parameters);
		public abstract bool AfterRunCustomLogicForAnswerSelection(AfterRunCustomLogicForAnswerSelectionParameters parameters);

		// Added to support the Compare window
		public abstract void FilterQADifferencesList(QADifferencesList allQADifferences);

		// Added to support displaying Window Level Answers in unique Appearance on Price List
		public abstract void OverrideAnswerDisplayPropertiesWindowAnswer(OverrideAnswerDisplayPropertiesWindowAnswerParam param);

		// Added to support displaying Wrapping Level Answers in unique Appearance on Price List
		public abstract void OverrideAnswerDisplayPropertiesWrappingAnswer(OverrideAnswerDisplayPropertiesWrappingAnswerParam param);

		// Added to support displaying Grille Pattern Level Answers in unique Appearance on Price List
		public abstract void OverrideAnswerDisplayPropertiesGrilleAppPattern(OverrideAnswerDisplayPropertiesGrilleAppPatternParam param);

		// Added to support displaying Grille App Answers in unique Appearance on Price List
		public abstract void OverrideAnswerDisplayPropertiesGrilleAppAnswer(OverrideAnswerDisplayPropertiesGrilleAppAnswerParam param);

		// Added to support Nailfin Flange
		public abstract void AllowEditToApplyGlobally(AllowEditToApplyGloballyParam param);

		// Added to support Stained Glass Call Tables
		public abstract AnswerGrid GetCallSizeGrid(GetCallSizeGridParameters parameters);

		// Looks
		public abstract void GetRecommendedSizes(GetRecommendedSizesParams parameters);

		public abstract void ApplySizeRecommendation(ApplySizeRecommendationsParams parameters);

		/// <summary>
		/// Runs after GetRecommendedSizes and applies award data to the recommendations it
		/// produced.
		/// </summary>
		public abstract void ApplySizeRecommendationAwards(ApplySizeRecommendationAwardsToRecommendationsParams parameters);

		// Returns the lists of tolerances whose keys are the label keys in the 'Filter by Tolerance' dropdown and the value being a new list of exclusion rules
		public abstract ObservableCollection<IStandardSizeRecommendationFilterTolerance> GetStandardSizeRecommendationFilterTolerances();

		public abstract void ApplySizeRecommendationToWindowset(ApplySizeRecommendationToWindowsetParams parameters);

		public abstract bool UsedLookWorkflow(UsedLookWorkflowParams parameters);

		public abstract bool UsedStandardSizeRecommendation(UsedStandardSizeRecommendationParams parameters);

		[Obsolete("Not implemented by standard pk.",false)]
		public abstract void UpdateWindowGrid(AWindowset sourceWindowset);

		/// <summary>
		/// Builds the look that combines a base look with its standard size recommendations, awards
		/// and collection.
		/// </summary>
		public abstract ALook<ABaseLook, IStandardSizeRecommendation, IStandardSizeRecommendationAward, IStandardSizeRecommendationCollection> ConstructLook(ConstructLookParameters parameters);
		public abstract ABaseLook ConstructBaseLook(ConstructBaseLookParameters parameters);

		public abstract void DrawXForWindowCopy(AWindow sourceWindow);

		public abstract void ClearXForWindowCopy(WindowList SourceWindows);

		// 10/23 Added to run products special functions defined via RunPKLib API
		public abstract object RunCustomPKFunction(RunCustomPKFunctionParams parameters);

		public abstract void ApplyFrameSizeForPKTesting(ApplyFrameSizeForPKTestingParams parameters);

		// Get a formatted Header to be used in NFRC History's ListBox Header
		public abstract string GetNFRCHistoryHeader(GetNFRCHistoryHeaderParams parameters);

		public abstract void GetProductMatchDisplayProperties(GetProductMatchDisplayPropertiesParams parameters);
		public abstract void GetNomenclatureSearchSettings(GetNomenclatureSearchSettingsParams parameters);

		// Added for Impact Multiple Lites
		public abstract void OverrideAnswerDisplayPropertiesTreeNodeAnswer(OverrideAnswerDisplayPropertiesTreeNodeAnswerParam param);

		// 2016-07-12 New Abstract for PK Redesign (US17824)
		public abstract void ClassifyNomenclatureQuestions(ClassifyNomenclatureQuestionsParams param);

		//5.3.06.CD - new methods for CopyMullSingleUnit
		public abstract bool EnableCopyAndMullSingleUnit(EnableCopyAndMullSingleUnitParams param);
		public abstract void GetWindowsetIDForCopyAndMullSingleUnit(GetWindowsetIDForCopyAndMullSingleUnitParams param);

		/// <summary>
		/// 6/26/2018 (US24892) - Hook to allow a lib to order the product tree nodes.
		/// </summary>
		/// <param name="orderProductTreeNodesParams"></param>
		/// <returns></returns>
		public abstract OrderProductTreeNodesParams DefineOrderOfProductTreeNodes(OrderProductTreeNodesParams orderProductTreeNodesParams);

		/// <summary>
		/// 6.0.05 (US40039) - Gives the ability for the lib to specify, per windowgroup, what they want the description to be.
		/// </summary>
		public abstract void GenerateWindowgroupDescription(GenerateWindowgroupDescriptionParams param);

		/// <summary>
		/// 6.0.08 (PK-13749) -  For making post configuration data API calls that we may need to make later.
		/// </summary>
		/// <param name="Params"></param>
		/// <returns></returns>
		public abstract GetStepsForConfigurationResults GetStepsForConfiguration(GetStepsForConfigurationParams Params);

		/// <summary>
		/// 6.0.08 (PK-13749) -  For making URL needed for Build More Parameters to 3rd party lib.
		/// </summary>
		/// <param name="buildMoreParams"></param>
		/// <returns></returns>
		public abstract void GetBuildMoreInfo(BuildMoreParameters buildMoreParams);

		/// <summary>
		/// 7.0.03, US58812/PK-20619 -  For making Get More Information data API calls for 3D Rendering to get required pieces of information.
		/// </summary>
		/// <param name="Params"></param>
		/// <returns></returns>
		public abstract Dictionary<string, object> Get3DImageParameters(Get3DImageParametersParam Params);
		
		/// <summary>
		/// Implementers get no state from this base class; every member they use is declared
		/// abstract above.
		/// </summary>
		public MIREVELLibrary()
		{
		}

		/// <summary>
		/// Returning null gives the proxied object an unlimited remoting lease, so it is not
		/// collected on a lease timeout while clients in another domain still hold a reference; it
		/// stays alive until its domain unloads.
		/// </summary>
		public override object InitializeLifetimeService()
		{
			return null;
		}

		// Interface Dispose
		// Following copied from: http://msdn2.microsoft.com/en-us/library/8bw8cbkd.aspx

		public void Dispose() //Implements IDisposable interface [Dispose]
		{
			// ** Totally outside of the Dispose pattern including the Dispose(bool)[aka DisposeMe]
			// ** This code only calls the long Dispose pattern, it does not step outside of it
			DisposeMe();           //Proper place for sepcial Dispose if needed
		} // end of Dispose
	}

}
