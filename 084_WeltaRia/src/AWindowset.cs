using System;
using System.Collections;
using System.Collections.Generic;
using System.Xml;
using DorroTo.RenderControl.Primes;
using WeltaRia.Data;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.ProductGroups;
using DorroTo.RenderControl;

namespace WeltaRia
{
	/// <summary>
	/// Abstract base of a windowset (one opening of a window group, holding its windows and mulls), as the
	/// model's callers use it; Windowset implements it. Its members are those that Windowset overrides.
	/// The questions of a windowset are its layout questions, so it tracks their changes for the loaders.
	/// </summary>
	public abstract class AWindowset : MarshalByRefObject, ICloneable, IMulled, ITrackQuestionChanges2, ZALDETIA.CommonLibrary.ProductGroups.ProductGroupInterface, IProductDefinition
	{
        // A windowset is a product definition too (IDataAccess.IsActionCodeActive takes it as one): its ids are its enums' numbers.
        public int ProductTypeID { get { return (int)ProductType; } }
        public int BaseProductTypeID { get { return (int)BaseProductType; } }
        public int ShapeID { get { return (int)Shape; } }
        public int ProductConfigurationID { get { return (int)ProductConfiguration; } }

		public abstract object Clone();
		public abstract AWindowset Clone(Data.IDataAccess dataAccess);
		public abstract string Moniker { get; set; }
		public abstract TQWinAssessmentTypes SourceAssessment { get; set; }
		public abstract void Dispose();
		public abstract ParadigmPerformanceList paradigmPerformanceList { get; set; }
		public abstract int WindowQuestionCount(string backendName, bool IncludeInvisible);
		public abstract int WindowDimensionCount(string backendName, bool IncludeInvisible);
		public abstract Hashtable PropertyBag { get; set; }
		public abstract AWindowset XOffSetRef { get; set; }
		public abstract bool XOffSetOverRide { get; set; }
		public abstract bool YOffSetOverRide { get; set; }
		public abstract bool TipToTipMasonryVisible { get; set; }
		public abstract bool TipToTipBrickMouldVisible { get; set; }
		public abstract bool TipToTipSashOpeningVisible { get; set; }
		public abstract bool TipToTipGlassVisible { get; set; }
		public abstract bool TipToTipInsideJambVisible { get; set; }
		public abstract bool TipToTipROVisible { get; set; }
		public abstract bool TipToTipScreenVisible { get; set; }
		public abstract bool TipToTipGrilleVisible { get; set; }
		public abstract bool TipToTipUpperSashOnlyVisible { get; set; }
		public abstract bool TipToTipLowerSashOnlyVisible { get; set; }
		public abstract bool TipToTipCustom1Visible { get; set; }
		public abstract bool TipToTipCustom2Visible { get; set; }
		public abstract bool TipToTipCallSizeVisible { get; set; }
		public abstract bool TipToTipVisible { get; set; }
		public abstract bool RemoteMode { get; set; }
		public abstract bool DebugMode { get; set; }
		public abstract FlankerCallSizeAvailability FlankerCallSizeAvailability { get; set; }
		public abstract bool HasFieldMulls();
		public abstract bool HasAlignedWithMulls();
		public abstract MullList TopMulls { get; }
		public abstract MullList BottomMulls { get; }
		public abstract MullList RightMulls { get; set; }
		public abstract MullList LeftMulls { get; set; }
		public abstract Mull LeftMull { get; set; }
		public abstract Mull RightMull { get; set; }
		public abstract void AddMullToWindowSetReferences();
		public abstract WindowTypes Shape { get; set; }
		public abstract string ShapeDisplayName { get; set; }
		public abstract ProductTypes ProductType { get; set; }
		public abstract string ProductTypeDisplayName { get; set; }
		public abstract ProductTypes BaseProductType { get; set; }
		public abstract string BaseProductTypeDisplayName { get; set; }
		public abstract ProductConfigurations ProductConfiguration { get; set; }
		public abstract string ProductConfigurationDisplayName { get; set; }
		public abstract int SeriesID { get; set; }
		public abstract string SeriesName { get; set; }
		public abstract string SeriesDisplayName { get; set; }
		public abstract int SeriesFamilyID { get; set; }
		public abstract string ShortDescription { get; set; }
		public abstract WindowObjectTypes ObjectType { get; set; }
		public abstract bool SelectUnitTestDimensions(SelectUnitTestDimensionsParameters oParams);
		public abstract void SetTestData();
		public abstract void AfterStandardApplied(Standard standard);
		public abstract void CheckStandardStatus();
		public abstract bool OverrideStandard { get; set; }
		public abstract string OverriddenStandardName { get; set; }
		public abstract GrilleQuestionGroup GrilleQuestionGroup { get; set; }
		public abstract bool AutoCalculateWindowStartY { get; set; }
		public abstract ZALDETIA.CommonLibrary.EmailMessageList EmailMessages { get; set; }
		public abstract CommonList ParentCommon { get; set; }
		public abstract WrappingList ParentWrapping { get; set; }
		public abstract AWindowGroup ParentWindowGroup { get; set; }
		public abstract ParadigmPlusAppConfig ParadigmPlusAppConfig { get; set; }
		public abstract ClientInfo clientInfo { get; set; }
		public abstract string GroupName { get; set; }
		public abstract string LoadSerialization(XmlNode windowsetnode, bool CheckPKUpdate, clsPreferencesList oPrefs, bool createMulls, bool EDIImport, bool HasCommonGrilles);
		public abstract void SetVerticalMull(Guid MullID, float Value, MullTypes MullType, bool Mirror);
		public abstract void SetVerticalMull(Guid MullID, Answer answer, MullTypes MullType, bool Mirror);
		public abstract void SetVerticalMull(Guid MullID, MullTypes MullType);
		public abstract void SetVerticalMull(Guid MullID, MullTypes MullType, bool Mirror);
		public abstract bool AllowCenterStack { get; set; }
		public abstract bool CenterStacked { get; set; }
		public abstract Range StackRange { get; set; }
		public abstract bool ShowStartXInDec { get; set; }
		public abstract bool ShowStartYInDec { get; set; }
		public abstract StackingTypes StackingType { get; set; }
		public abstract bool SetFacingAndFacingAnsweredBy(FacingTypes facingType, AnsweredBy answeredBy);
		public abstract AnsweredBy FacingAnsweredBy { get; set; }
		public abstract FacingTypes Facing { get; set; }
		public abstract GridPositionList GridPositions { get; set; }
		public abstract string GetStandardSerialization();
		public abstract string GetSerialization(bool forHashCode);
		public abstract string GetSerialization(bool forHashCode, bool UseBoneyardMatching, int iMatchingLevel, bool BoneyardIncludeMulls);
		public abstract string GetSerialization(PKSerializationParams SerParams);
		public abstract void GetSerialization(PKSerializationParams serParams, XmlWriter myXmlTextWriter);
		public abstract PointList StackingConnectionPoints { get; set; }
		public abstract void LoadStandardSerialization(string windowsetserialization, bool CreateMullWindowGroupsAfterCreatingWindows, Standard s);
		public abstract string LoadSerialization(string windowsetserialization, bool CheckPKUpdate = false);
		public abstract string LoadSerialization(string windowsetserialization, bool CheckPKUpdate, clsPreferencesList oPrefs);
		public abstract string LoadSerialization(XmlNode windowsetnode, bool CheckPKUpdate);
		public abstract bool ContainsWindow(WindowList alWindows);
		public abstract int CalculateWindowSetStandardHashCode();
		public abstract int CalculateWindowSetStandardHashCode(Guid GroupID, bool NoGroups);
		public abstract string WhatIsTheStandardStatus();
		public abstract Guid GetStandardID();
		public abstract void CalcLimitations();
		public abstract void CalcAllLimitationsRunPK();
		public abstract ArrayList CalcAllLimitations(bool RunPKCalculations);
		public abstract ArrayList CalcAllLimitations();
		public abstract Guid ID { get; set; }
		public abstract Guid BackendID { get; set; }
		public abstract void CalculateLeadTime();
		public abstract int LeadTime { get; set; }
		public abstract int PurchasingLeadTime { get; set; }
		public abstract bool UnableToDrawMe();
		public abstract IDisposable ADP { get; set; }
		public abstract void DrawMe();
		public abstract void DrawMe(int DrawSection);
		public abstract void DrawMe(DrawingSection ds);
		public abstract ArrayList GetPrimeContainers();
		public abstract ArrayList GetPrimeContainers(DrawingSection ds);
		public abstract ArrayList GetGrillesPrimeContainers();
		public abstract bool Stackable { get; set; }
		public abstract QuestionList LayoutQuestions { get; set; }
		public abstract UpdateLayoutQuestionList UpdateLayoutQuestionList { get; set; }
		public abstract void LayoutQuestionsChanged();
		public abstract void ApplyLayoutChangesWrap();
		public abstract void ApplyLayoutChanges();
		public abstract void LayoutQuestionChange(Question orig, Question newquestion);
		public abstract void FillWindows();
		public abstract void FillWindowsWrap();
		public abstract void ShowHideQuestionsAndAnswers();
		public abstract void ShowHideQuestionsAndAnswersWrap();
		public abstract void Pricing();
		public abstract void SetWindowWidth(Guid WindowID, float Width, bool Mirror, bool StandardWidth, AnsweredBy answeredBy);
		public abstract void SetWindowWidth(Guid WindowID, float Width, bool Mirror, bool StandardWidth);
		public abstract void SetWindowWidth(Guid WindowID, Answer answer, bool Mirror, bool StandardWidth, AnsweredBy answeredBy);
		public abstract void SetWindowWidth(Guid WindowID, Answer answer, bool Mirror, bool StandardWidth);
		public abstract void SetWindowWidth(Guid WindowID, float Width, bool Mirror, bool StandardWidth, bool RunFillWindows, AnsweredBy answeredBy);
		public abstract void SetWindowWidth(Guid WindowID, float Width, bool Mirror, bool StandardWidth, bool RunFillWindows);
		public abstract void DimensionChange(Dimension orig, Dimension newdimension);
		public abstract void DimensionChangeLogic(Dimension dimension, Dimension tempdimension);
		public abstract void TrackTipToTipDimensionChange(DimensionList output, Dimension dimension, float fvalue);
		public abstract void TrackTipToTipDimensionChange(DimensionList output, Dimension dimension, float fvalue, AnsweredBy answeredBy);
		public abstract void TipToTipDimensionChangeLogic(DimensionList output, Dimension dimension, Dimension olddimension);
		public abstract void TrackLayoutQuestionChange(Question question, Answer answer);
		public abstract void TrackLayoutQuestionChange(Question question, Answer answer, AnsweredBy answeredBy);
		public abstract void TrackLayoutQuestionChange(Question question, string stringvalue);
		public abstract void TrackLayoutQuestionChange(Question question, string stringvalue, AnsweredBy answeredBy);
		public abstract void TrackLayoutQuestionChange(Question question, float floatvalue);
		public abstract void TrackLayoutQuestionChange(Question question, float floatvalue, AnsweredBy answeredBy);
		public abstract float GetGlobalSystemSetting(string Name);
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
		public abstract void SortMe();
		public abstract FilteringTypes FilterType { get; set; }
		public abstract clsProductGroup ActiveProductGroup { get; set; }
		public abstract int AssociatedWID { get; set; }
		public abstract void MullQuestionChange(Mull mull, ExtensibleMullQuestion NewQuestion, ExtensibleMullQuestion OldQuestion);
		public abstract void TrackMullQuestionChange(ExtensibleMullQuestion question, ExtensibleMullAnswer answer, Mull mull);
		public abstract void TrackMullQuestionChange(ExtensibleMullQuestion question, ExtensibleMullAnswer answer, Mull mull, AnsweredBy answeredBy);
		public abstract void TrackMullQuestionChange(ExtensibleMullQuestion question, string stringvalue, Mull mull);
		public abstract void TrackMullQuestionChange(ExtensibleMullQuestion question, string stringvalue, Mull mull, AnsweredBy answeredBy);
		public abstract void TrackMullQuestionChange(ExtensibleMullQuestion question, float floatvalue, Mull mull);
		public abstract void TrackMullQuestionChange(ExtensibleMullQuestion question, float floatvalue, Mull mull, AnsweredBy answeredBy);
		public abstract StopTypeEnum GetStopType();
		public abstract StopTypeEnum GetStopType(bool CheckChildren);
		public abstract Dimension FindDimension(string DimensionName);
		public abstract WindowCallSizeAnswerDictionary GetWindowCallSizesForGrid(WindowList windows);
		public abstract AddWindowsetMessage AddWindowset { get; set; }
		public abstract bool RequestRemoval { get; set; }
		public abstract bool AllowUserDelete { get; set; }
		public abstract Answer GetCallSizeAnswer(MeasurementTypes Type);
		public abstract Answer GetCallSizeAnswer(MeasurementTypes Type, string BackendName);
		public abstract bool HardCodeFacingVisible { get; set; }
		public abstract ALook<ABaseLook, IStandardSizeRecommendation, IStandardSizeRecommendationAward, IStandardSizeRecommendationCollection> Look { get; set; }
		public abstract ProductListSelectionParameters ProductListSelections { get; set; }
		public abstract void SetWindowWidth(Guid WindowID, Answer answer, bool Mirror, bool StandardWidth, bool RunFillWindows, AnsweredBy answeredBy);
		public abstract void SetWindowWidth(Guid WindowID, Answer answer, bool Mirror, bool StandardWidth, bool RunFillWindows);
		public abstract void SetWindowWidth(Guid WindowID, object Value, bool ValueIsAnswer, bool Mirror, bool StandardWidth, bool RunFillWindows, Dimension CommonDimension);
		public abstract void SetWindowWidth(Guid WindowID, Object Value, bool ValueIsAnswer, bool Mirror, bool StandardWidth, bool RunFillWindows, Dimension CommonDimension, AnsweredBy answeredBy);
		public abstract void CreateCustomUnitMulls();
		public abstract void SetWindowHeight(Guid WindowID, float Height, bool RunFillWindows);
		public abstract void SetWindowHeight(Guid WindowID, float Height, bool RunFillWindows, AnsweredBy answeredBy);
		public abstract void SetWindowHeight(Guid WindowID, float Height);
		public abstract void SetWindowHeight(Guid WindowID, float Height, AnsweredBy answeredBy);
		public abstract float GetWidth(int UnitNumber);
		public abstract float GetHeight(int UnitNumber);
		public abstract float GetVerticaMullWidth(int MullNumber);
		public abstract void ResetValues();
		public abstract float Width { get; set; }
		public abstract float Height { get; set; }
		public abstract void Initialize();
		public abstract void InitializeWrap();
		public abstract void TrackDimensionChange(Dimension dimension, Answer answer);
		public abstract void TrackDimensionChange(Dimension dimension, Answer answer, AnsweredBy answeredBy);
		public abstract void TrackDimensionChange(Dimension dimension, float fvalue);
		public abstract void TrackDimensionChange(Dimension dimension, float fvalue, AnsweredBy answeredBy);
		public abstract bool ValidateSecurity(string Action);
		public abstract MirrorMullTypes DefaultMirrorMullType { get; set; }
		public abstract string UserSecurityXML { get; set; }
		public abstract MIREVELLibrary LibraryObject { get; set; }
		public abstract bool CustomMulling { get; set; }
		public abstract WeltaRia.ConfigNameValue ConfigNameValues { get; set; }
		public abstract ZALDETIA.User.clsUser UserObject { get; set; }
		public abstract bool HideCommonFrameMull { set; get; }
		public abstract bool HideAlignedWithMull { set; get; }
		public abstract bool HideHorizontalFactoryMull { set; get; }
		public abstract bool HideVerticalFactoryMull { set; get; }
		public abstract bool HideVerticalFieldMull { set; get; }
		public abstract bool HideHorizontalFieldMull { set; get; }
		public abstract bool MullsDefineStandard { set; get; }
		public abstract QuestionGroupList CommonQuestions { get; set; }
		public abstract DimensionList CommonDimensions { get; set; }
		public abstract GrilleAppList CommonGrilleApps { get; set; }
		public abstract QuestionList CommonGrilleAppQuestions { get; set; }
		public abstract GrillePatternList CommonGrillePatterns { get; set; }
		public abstract AGrilleApp CurrentCommonGrilleApp { get; set; }
		public abstract AGrillePattern CurrentCommonGrillePattern { get; set; }
		public abstract IDataAccess DataAccess { get; set; }
		/// <summary>The brand of the data access the window set was made from (named by 059).</summary>
		public int BrandID { get { return DataAccess == null ? 0 : DataAccess.CurrentBrandID; } }
		public abstract bool AlwaysMirrorMulls { set; get; }
		public abstract bool MirrorMullsVisible { set; get; }
		public abstract string DisplayName { get; set; }
		public abstract string Name { get; set; }
		public abstract bool ShowLayoutQuestions { set; get; }
		public abstract WeltaRia.SubUnitList SubUnits { get; }
		public abstract DimensionList TipToTipDimensions { get; set; }
		public abstract int VisibleLayoutQuestions(bool CountNumberWide);
		public abstract WeltaRia.StandardList Standards { set; get; }
		public abstract WeltaRia.WindowList Windows { set; get; }
		public abstract string LookupAttrDim(string Code, string Group, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst);
		public abstract string LookupAttrDim(string Code, string Group, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst, string bizSegment);
		public abstract string LookupAttrDim(int Code, int Group, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst);
		public abstract string LookupAttrDim(int Code, int Group, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst, string bizSegment);
		public abstract string LookupAttrDim(string Code, string Group, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode);
		public abstract string LookupAttrDim(string Code, string Group, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, string bizSegment);
		public abstract string LookupAttrDim(int Code, int Group, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode);
		public abstract string LookupAttrDim(int Code, int Group, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, string bizSegment);
		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode);
		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, int priceBook);
		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, int priceBook, string bizSegment);
		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst);
		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst, int priceBook);
		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst, int priceBook, string bizSegment);
		public abstract float LookupPricingNonDim(string PriceCode, string PriceGroup);
		public abstract float LookupPricingNonDim(string PriceCode, string PriceGroup, int priceBook);
		public abstract float LookupPricingNonDim(string PriceCode, string PriceGroup, int priceBook, string bizSegment);
		public abstract float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2);
		public abstract float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2, int priceBook);
		public abstract float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2, int priceBook, string bizSegment);
		public abstract string LookupAttribute(string Group, string Attr1, string Attr2, string Attr3);
		public abstract string LookupAttribute(int Group, string Attr1, string Attr2, string Attr3);
		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst);
		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst, int priceBook);
		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst, int priceBook, string bizSegment);
		public abstract float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst);
		public abstract float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst, int priceBook);
		public abstract float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst, int priceBook, string bizSegment);
		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode);
		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, int priceBook);
		public abstract float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, int priceBook, string bizSegment);
		public abstract float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode);
		public abstract float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, int priceBook);
		public abstract float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, int priceBook, string bizSegment);
		public abstract string LookupAttrDim(string Code, string Group, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst);
		public abstract string LookupAttrDim(string Code, string Group, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst, string bizSegment);
		public abstract string LookupAttrDim(int Code, int Group, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst);
		public abstract string LookupAttrDim(int Code, int Group, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst, string bizSegment);
		public abstract string LookupAttrDim(string Code, string Group, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode);
		public abstract string LookupAttrDim(string Code, string Group, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, string bizSegment);
		public abstract string LookupAttrDim(int Code, int Group, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode);
		public abstract string LookupAttrDim(int Code, int Group, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, string bizSegment);
		public abstract int WSID { get; set; }
		public abstract int TreeID { get; set; }
		public abstract int[] TreeParentIDs { get; set; }
		public abstract int TokenID { get; set; }
		public abstract int NumberHigh { set; get; }
		public abstract ZALDETIAArrayList HiddenWindowsetStandardGroups { set; get; }
		public abstract float StartX { get; set; }
		public abstract float EndX { get; set; }
		public abstract float StartY { get; set; }
		public abstract float EndY { get; set; }
		public abstract string VisualIndicator { get; set; }
		public abstract bool OverlapsX(float RangeStartX, float RangeEndX);
		public abstract bool OverlapsY(float RangeStartY, float RangeEndY);
		public abstract ZALDETIARectangleF PreviousBox { get; set; }
		public abstract bool KeepGrowVisible { get; set; }
		public abstract TipToTipTypes TipToTipType { get; set; }
		public abstract bool GrowSize { set; get; }
		public abstract void GrowSizeChanged();
		public abstract int NumberWide { set; get; }
		public abstract bool IsStandard { set; get; }
		public abstract DimensionList Dimensions { get; set; }
		public abstract LimitationList LimitationErrors { get; set; }
		public abstract PricingModifierList PricingModifiers { get; set; }
		public abstract void InitDatabaseObjects();
		public abstract void GenerateBOM();
		public abstract WindowGrid WindowsGrid { get; set; }
		public abstract float BasePrice { get; set; }
		public abstract SystemSettingList SystemSettings { set; get; }
		public abstract MullList mulls { set; get; }
		public abstract MullList HmullsCustom { set; get; }
		public abstract Mull GetMirroredMull(Guid MullID);
		public abstract void SetVerticalMull(Guid MullID, float Value, WeltaRia.MullTypes MullType, bool Mirror, WeltaRia.MullOption SelectedMullOption);
		public abstract void SetVerticalMull(Guid MullID, Answer answer, WeltaRia.MullTypes MullType, bool Mirror, WeltaRia.MullOption SelectedMullOption);
	

		void ITrackQuestionChanges.TrackQuestionChange(Question question, float floatValue) { TrackLayoutQuestionChange(question, floatValue); }
		void ITrackQuestionChanges.TrackQuestionChange(Question question, string stringValue) { TrackLayoutQuestionChange(question, stringValue); }
		void ITrackQuestionChanges.TrackQuestionChange(Question question, Answer answerValue) { TrackLayoutQuestionChange(question, answerValue); }
		void ITrackQuestionChanges2.TrackQuestionChange(Question question, float floatValue, AnsweredBy answeredBy) { TrackLayoutQuestionChange(question, floatValue, answeredBy); }
		void ITrackQuestionChanges2.TrackQuestionChange(Question question, string stringValue, AnsweredBy answeredBy) { TrackLayoutQuestionChange(question, stringValue, answeredBy); }
		void ITrackQuestionChanges2.TrackQuestionChange(Question question, Answer answerValue, AnsweredBy answeredBy) { TrackLayoutQuestionChange(question, answerValue, answeredBy); }
	}
}
