using System;
using System.Collections;
using System.Collections.Generic;
using WeltaRia.Data;
using DorroTo.RenderControl.Primes;
using RenderControl = DorroTo.RenderControl;
using ZALDETIA.CommonLibrary;

namespace WeltaRia
{

	/// <summary>
	/// This is the base class for all configurators.  It declares all available properties
	/// and methods so that calling routines know exactly what is possible.
	/// </summary>
	/// <seealso cref="WeltaRia.MIREVELConfigurator"/>   
	public abstract class MIREVELCommon: MarshalByRefObject
	{
		#region Confirmed Methods
        /// <summary>
        /// Links a nested configurator to the one that contains it. It may be null for a top-level
        /// item, so code walking upward must check for null before using it.
        /// </summary>
        public abstract MIREVELCommon ParentCommon {get;set;}
        /// <summary>
        /// This is a plain string, so nothing here enforces its format or uniqueness. That is left
        /// to the implementing configurator.
        /// </summary>
        public abstract string PKGeneratedLineID { get; set; }
		/// <summary>
		/// Bill of material kept as an XML string alongside the typed BOM and MultiLevelBOM lists.
		/// Nothing in this contract keeps the three in step, so code that edits one must refresh
		/// the others itself.
		/// </summary>
		public abstract string BOMXML { get; set; }		
		/// <summary>
		/// Child configurators held by this item. Pair each child's ParentCommon with this object
		/// so either direction can be walked.
		/// </summary>
		public abstract CommonList Children			{get;set;}
        /// <summary>
        /// An untyped ArrayList, so element types are not checked at compile time. Readers must
        /// cast each entry and should expect an InvalidCastException if a wrong type was stored.
        /// </summary>
        public abstract ArrayList AdditionalLinesIDs {get;set;}
		
		/// <summary>
		/// Passing true makes any use of this member a compile error, not a warning. Derived
		/// classes must still override it, since it is abstract, but no caller can read or set it.
		/// </summary>
		[Obsolete("Calnovio systems always use the FENMERO schema 3", true)]
		public abstract bool UseFENMEROSchema {get;set;}
			
		/// <summary>
		/// Kept separate from ShippingBranchName because an item may be built in one branch and
		/// shipped from another.
		/// </summary>
		public abstract string ManufacturingBranchName{get;set;}
		public abstract string ShippingBranchName{get;set;}
			
		/// <summary>
		/// Returned as float, while the dimension conversion methods below work in double. Widening
		/// float to double adds no precision, so round-trip comparisons should allow a tolerance.
		/// </summary>
		public abstract float GetHeight();
		public abstract float GetWidth();
			
        /// <summary>
        /// Flag for the pricing pass that runs at the top level. It is settable from outside, so
        /// code that sets it during pricing must clear it afterwards, or later pricing calls will
        /// still see it as set.
        /// </summary>
        public abstract bool RunningTopLevelPricing { get; set; }
        /// <summary>
        /// Holds a second copy of the additional lines next to AdditionalLines. This lets changes
        /// made during a run be compared against the lines as first loaded.
        /// </summary>
        public abstract CommonList AdditionalLinesOriginal { get; set; }
        /// <summary>
        /// Double here, while BasePrice and DealerQuotePrice are float. Moving values between them
        /// loses precision on the float side.
        /// </summary>
        public abstract double CurrentCPDealerPrice { get; set; }
        /// <summary>
        /// When true, CurrentCPDealerPrice is meant to stand as entered instead of being
        /// recalculated.
        /// </summary>
        public abstract bool CurrentCPDealerPriceOverride { get; set; }
        /// <summary>
        /// Set this before CreateExtraLines or pricing if the generated lines should receive line
        /// numbers.
        /// </summary>
        public abstract bool GenerateLineNumber { get; set; }
        /// <summary>
        /// Builds the extra line items. Run it again after any change that affects them, since this
        /// contract keeps no cached result up to date.
        /// </summary>
        public abstract void CreateExtraLines();

        /// <summary>
        /// Returns the current common object.
        /// </summary>
        public abstract MIREVELCommon GetCommonObject();
        /// <summary>
		/// List of additional line items which can be returned with this item (eventually, sub components and so on)
		/// </summary>
		public abstract CommonList AdditionalLines		{get;set;}

			/// <summary>
			/// The lowercase name is part of the public contract. Renaming it breaks every derived
			/// class and every caller.
			/// </summary>
			public abstract ZALDETIA.CommonLibrary.ParadigmPerformanceList paradigmPerformanceList{get;set;}
			public abstract ZALDETIA.CommonLibrary.PricingHistoryList PricingHistoryList{get;set;}


		/// <summary>This holds any random "extra" information that the user doesnt need to see and that doesnt fit anywhere else.</summary>
		public abstract System.Collections.Hashtable PropertyBag{get;set;}
		
		/// <summary>When web service configurators are created, this is set to specifically be THIS programs App config</summary>
		public abstract object ParadigmPlusAppConfig{get;set;}
        
		/// <summary>Strongly typed...read-only...payback to ParadigmPlusAppConfig object for those who are not sure what that is</summary>
		public abstract WeltaRia.ParadigmPlusAppConfig ParadigmPlusAppConfigTyped{get;}
		/// <summary>A collection of all the performance ratings</summary>
		public abstract PerformanceRatingValueList PerformanceRatingValues{get;set;}

		/// <summary>Replaces the call to retrieve performance ratings by allowing you to pass in a pre-built definition set</summary>
		public abstract void GeneratePerformanceRatingValues(PerformanceRatingDefinitionList Definitions);

		/// <summary>This is the date that all pricing calculations will be done for</summary>
		public abstract DateTime PricingDate{get;set;}

		/// <summary>This is the date that all Markup calculations will be done for</summary>
		public abstract DateTime MarkupDate{get;set;}

		/// <summary>When set, this causes all objects to run in remote mode and not reference any objects that dont exist for remote mode (ie. Drawing screens)</summary>
		public abstract bool RemoteMode{get;set;}

		/// <summary>
		/// A float quantity, so fractional counts such as 2.5 are allowed for extra lines.
		/// </summary>
		public abstract float ExtraLineQuantity{get;set;}
		/// <summary>
		/// Settable per object, so one configurator can run in debug mode while others in the same
		/// process do not.
		/// </summary>
		public abstract bool DebugMode{get;set;}
		
        /// <summary>Sent to the backend system (yes/no)</summary>
		public abstract bool SentToBackendSystem{get;set;}
        
		/// <summary>Info aboout the client machine that is being worked on</summary>
		public abstract ZALDETIA.CommonLibrary.ClientInfo clientInfo{get;set;}
        
		/// <summary>The unique ID of this item</summary>
		public abstract System.Guid ID{get;set;}

		/// <summary>Email messages to be sent when the object is persisted</summary>
		public abstract ZALDETIA.CommonLibrary.EmailMessageList EmailMessages{get;set;}

        /// <summary>UDF's!!!</summary>
		public abstract ZALDETIA.CommonLibrary.NameValue.clsNameValueLists CustomFieldCollection{get;set;}

		/// <summary>
		/// Holds the integer key of the client stock unit. A value of zero carries no special
		/// meaning in this contract.
		/// </summary>
		public abstract int ClientStockUnitID{get;set;}

		/// <summary>
		/// A generic List, unlike most collections here, so its elements are typed and need no
		/// casts.
		/// </summary>
		public abstract List<clsBrokenOutDescription> BrokenOutDescriptions{get;set;}

        /// <summary>
        /// Executes validation of all dimensional inputs.
        /// </summary>
		public abstract void ValidateQuestionDimensions();
        /// <summary>
        /// Validates the outputs of the configurator.
        /// </summary>
		public abstract void ValidateOutput();
		#endregion

		// Properties:
		// Methods:
		/// <summary>
		/// Executes a special function
		/// </summary>
		/// <param name="Name">Name of the function to execute.</param>
		public abstract String SpecialFunction(String Name);
		/// <summary>
		/// Returns the list of special functions which are defined
		/// </summary>
		public abstract String[] SpecialFunctions{get;set;}
		/// <summary>
		/// Product series
		/// </summary>
		public abstract String Series{get;set;}
		/// <summary>
		/// Product family
		/// </summary>
		public abstract String Family{get;set;}
		/// <summary>
		/// Volume in terms of space it takes up for shipping.  Depreciated, don't use
		/// </summary>
		public abstract float ShippingVolume{get;set;}
        /// <summary>
		/// Whether the product can be shipped
		/// </summary>
		public abstract Boolean Shippable{get;set;}
		/// <summary>
		/// Type of priduct abstract Unit1, Unit2, Unit3, etc
		/// </summary>
		public abstract String UnitType{get;set;}
		/// <summary>
		/// Category1
		/// </summary>
		public abstract String Category1{get;set;}
		/// <summary>
		/// Category2
		/// </summary>
		public abstract String Category2{get;set;}
		/// <summary>
		/// Category3
		/// </summary>
		public abstract String Category3{get;set;}
		/// <summary>
		/// Category4
		/// </summary>
		public abstract String Category4{get;set;}
		/// <summary>
		/// Category5
		/// </summary>
		public abstract String Category5{get;set;}
		/// <summary>
		/// Whether to send information to the manufacturing facility
		/// </summary>
		public abstract Boolean SendToManufacturing{get;set;}
		/// <summary>
		/// Unit weight
		/// </summary>
		public abstract float Weight{get;set;}
		/// <summary>
		/// Draws the current object.
		/// </summary>
		public abstract void DrawMe();
		/// <summary>
		/// Draws the current object.
		/// </summary>
		public abstract void DrawMe(int DrawSection);

		/// <summary>
		/// Draws the current object based on specific section
		/// </summary>
		public abstract void DrawMe(DrawingSection ds);
		/// <summary>
		/// Executes pricing for an item.
		/// </summary>
		public abstract void Pricing();
		/// <summary>
		/// Generates the bill of material for an item.
		/// </summary>
		public abstract void GenerateBOM();
		/// <summary>
		/// Executes a script to determine how windows fit within an item.
		/// This is used to determine if a configuration is valid and also generates
		/// material cut lists.
		/// </summary>
		public abstract void StackingScript();
		/// <summary>Executes a script to determine how windows fit within an item prior to the windows being laid out</summary>
		public abstract void StackingScriptBeforeLayout(AWindowset Windowset);
		/// <summary>
		/// Executes a script to determine routing assignments for all the windows
		/// </summary>
		/// <param name="parentMullGroup">If it is passed in, the items are checked in routing will be for that mull group, otherwise it will be for current level.</param>
		public abstract System.Collections.ArrayList CalculateRoutings(AMullWindowGroup parentMullGroup);
		/// <summary>
		/// Calls scripts that are needed to pass descriptions back to ParadigmPlus.
		/// </summary>
		public abstract void GenerateDescriptions();
		/// <summary>
		/// Returns the number of days lead time the item has.
		/// </summary>
		public abstract int GetLeadTime(int BaseLeadTime);
		/// <summary>
		/// Returns the number of days lead time for purchasing the item.
		/// </summary>
		public abstract int GetPurchasingLeadTimeLeadTime();
		/// <summary>
		/// Gets the workcenter information.
		/// </summary>
		/// <param name="name">Name of the workcenter.</param>
		/// <returns>The workcenter information.</returns>
		public abstract AWorkCenter GetWorkcenter(String name);

		/// <summary>
		/// Gets the new workcenter.
		/// </summary>
		/// <param name="name">The name.</param>
		/// <returns></returns>
		public abstract ZALDETIA.CommonLibrary.Scheduling.Workstation GetWorkcenterForMultilevelBom(String name);

		/// <summary>
		/// Checks if the user action is valid for the current item.
		/// </summary>
		/// <param name="Action">Security action to check.</param>
		public abstract bool ValidateSecurity(string Action);

		#region May be IMPLEMENTED in Derivative Class

        /// <summary>
        /// Calculates the dp ratings.
        /// </summary>
        /// <param name="DPNegative">The DP negative.</param>
        /// <param name="DPPostive">The DP postive.</param>
        public abstract void CalculateDPRatings(ref float DPNegative, ref float DPPostive);
        /// <summary>
        /// Security settings for the current user, held as an XML string. ValidateSecurity may read
        /// from it, depending on the implementation.
        /// </summary>
        public abstract String UserSecurityXML{get;set;}

		/// <summary>
        /// Custom process...abstract true or false
		/// </summary>
		public abstract Boolean CustomProcess { get; set; }
        /// <summary>
        /// Free text that goes with CustomProcess. Keep it consistent with the flags below when
        /// either one changes.
        /// </summary>
        public abstract String CustomProcessComment{get;set;}
		/// <summary>
		/// If the user selected the custom or atypical process options (this is for reporting only)
		/// </summary>
		public abstract Boolean UserSelectedCustomProcess{get;set;}
		/// <summary>
		/// If the item being Custom process was completed or not
		/// </summary>
		public abstract Boolean CustomProcessComplete { get; set; }
		/// <summary>
		/// If the item being Custom process was approved or not
		/// </summary>
		public abstract Boolean CustomProcessApproved{get;set;}
		/// <summary>
		/// Plain facility name. FinishFacilityIdentifier is the value to use for historical keys.
		/// </summary>
		public abstract String FinishFacility { get; set; }
		/// <summary>
		/// Generates the finish facility historical key.
		/// </summary>
		/// <value></value>
		/// <returns>The Finish Facility historical key.</returns>
		/// <remarks>Finish Facility historical key is [Facility].[UID] where UID is a netcool unique identifier by branchcode or a calnovio Branch.GUID</remarks>
		[Obsolete("FinishFacilityID should no longer be used. Use FinishFacilityIdentifier instead.")]
		public abstract Guid FinishFacilityID { get;}
		/// <summary>
		/// Generates the Finish Facility Identifier
		/// </summary>
		/// <value></value>
		/// <returns></returns>
		public abstract String FinishFacilityIdentifier { get;}

        /// <summary>Discrete items list (for products sold by foot...or the most recent unit of measure)</summary>
        public abstract DiscreteProductList DiscreteItems { get; set; }
        /// <summary>
        /// Connection string for the scheduler, set on the configurator itself. Handle it as
        /// connection data and keep it out of logs and exported text.
        /// </summary>
        public abstract string SchedulerConnectionString { get; set; }
        #endregion
        /// <summary>Category code for admin reporting</summary>
		public abstract string CategoryCode{get;set;}
		/// <summary>Number of glasses in windows</summary>
		public abstract int GlassCount{get;set;}
        /// <summary>
        /// An untyped ArrayList, so each color entry must be cast when it is read.
        /// </summary>
        public abstract ArrayList LineColors { get; set; }

        /// <summary>
        /// Drawing container for the whole item. GetPC returns a container for a single section.
        /// </summary>
        public abstract PrimeContainer oPC {get;set;}
		/// <summary>
		/// Drawing sections from the configurators
		/// </summary>
		/// <returns></returns>
		public abstract PrimeContainer GetPC(DrawingSection ds);

        /// <summary>
        /// Shared library object for the configurator. It is settable, so it may be swapped or left
        /// null before pricing runs.
        /// </summary>
        public abstract MIREVELLibrary LibraryObject { get; set; }
        /// <summary>
        /// Name and value configuration read during configuration. Keep the instance on the object
        /// so lookups see the same set.
        /// </summary>
        public abstract ConfigNameValue ConfigNameValues { get; set; }
        /// <summary>
        /// The current user. Security and pricing decisions may depend on it, so set it before
        /// calling them.
        /// </summary>
        public abstract ZALDETIA.User.clsUser UserObject {get;set;}
        /// <summary>
        /// The type name clsNamefValueList is spelled as it stands and differs from
        /// clsNameValueList. Keep the exact name when referring to it.
        /// </summary>
        public abstract ZALDETIA.CommonLibrary.NameValue.clsNamefValueList AvailableDiscounts { get; set; }
        /// <summary>
        /// Structured companion to AvailableDiscounts. Keep the two in step if both are filled.
        /// </summary>
        public abstract DiscountInfoList AvailableDiscountInfos { get; set; }
        /// <summary>
        /// Gets or sets the available promotions.
        /// </summary>
		public abstract PromotionList AvailablePromotions{get;set;}
		/// <summary>
        /// Available warranties for this item type...should be set or lazy loaded at configurator instantiation if the configurator uses warranties
		/// </summary>
        public abstract WarrantyList WarrantiesAvailable{get;set;}
        /// <summary>
        /// Warranties actually put on this line. WarrantiesAvailable is the pool they are chosen
        /// from.
        /// </summary>
        public abstract LineItemWarrantyList WarrantiesAssigned { get; set; }

        //Winset Stuff
        public abstract WindowSetList WindowSets { get; set; }

        /// <summary>
        /// Data access for lookups. Every Lookup call depends on it, so set it before pricing
        /// starts.
        /// </summary>
        public abstract WeltaRia.Data.IDataAccess DataAccess { get; set; }

		#region Base Price????? Formerly used to support something
		/// <summary>
		/// Base price of items before modifiers
		/// </summary>
		public abstract PricingModifierList PricingModifiers { get; set; }
        /// <summary>
        /// Customer Pricing Modifiers
        /// </summary>
		public abstract PricingModifierList CustomerPricingModifiers { get; set; }
        /// <summary>
        /// Cost Pricing modifiers
        /// </summary>
		public abstract PricingModifierList CostModifiers { get; set; }
        /// <summary>
        /// Customers Discount able modifiers
        /// </summary>
        public abstract PricingModifierList CustomerDiscountableAmountMods { get; set; } 

		/// <summary>
		/// Base price of item before modifiers
		/// </summary>
		public abstract float BasePrice{get;set;}
		/// <summary>
		/// Quote price to dealer
		/// </summary>
		public abstract float DealerQuotePrice{get;set;}
		#endregion
		/// <summary>Safe (lock and lad) java script'd BOM section</summary>
		public abstract ZALDETIA.CommonLibrary.MultilevelBom AddMultiLevelBom(string BomName, float BomValue);
		/// <summary>Custom price versions of this data used for exporting</summary>
		public abstract WeltaRia.BOMItem AddBomItem(string GroupName, string BomName, string BomValue);
        /// <summary>
        /// Unlike AddBomItem, this takes a float value and a separate item number.
        /// </summary>
        public abstract WeltaRia.MBOMItem AddMBomItem(string GroupName, string BomName, string Number, float Value);
		/// <summary>MutliLevelBom List</summary>
		public abstract ZALDETIA.CommonLibrary.MultilevelBomList MultiLevelBOM { get; set; }
		/// <summary>
		/// Grouped BOM. AddBomItem adds entries to it by group name.
		/// </summary>
		public abstract WeltaRia.BOMGroupList BOM{get;set;}
		/// <summary>
		/// List of windows within item
		/// </summary>
		public abstract WindowList Windows{get;set;}
		/// <summary>
		/// List of Mulls within item
		/// </summary>
		public abstract MullList Mulls{get;set;}
		/// <summary>
		/// List of Question question groups for wrapping pricing
		/// </summary>
		public abstract QuestionGroupList WrappingQuestionGroups{get;set;}
		/// <summary>
		/// Long description of item
		/// </summary>
		public abstract String LongDescription{get;set;}
		/// <summary>
		/// Short description of item
		/// </summary>
		public abstract String ShortDescription{get;set;}
		/// <summary>
		/// Room comment field. CommentRoomFieldEdited records whether the user changed it.
		/// </summary>
		public abstract String CommentRoomField{get;set;}
		/// <summary>
		/// Set this when the user edits the room comment. The generated text can then check the
		/// flag before overwriting the edit.
		/// </summary>
		public abstract bool CommentRoomFieldEdited{get;set;}
		/// <summary>
		/// Long product config description of item.  Includes more detail "attributes" of the item
		/// </summary>
		public abstract String LongConfigDescription{get;set;}
		/// <summary>
		/// Short product config description of item.  Excludes extra attributes and only lists large categories/features
		/// </summary>
		public abstract String ShortConfigDescription{get;set;}
		/// <summary>
		/// Product code of item
		/// </summary>
		public abstract String ProductCode{get;set;}
		/// <summary>
		/// Dealer packing charges
		/// </summary>
		public abstract double PackingCharge{get;set;}
		/// <summary>
		/// Dealer shipping charges
		/// </summary>
		public abstract double DealerShippingCharge{get;set;}
		/// <summary>
		/// Dealer handling charges
		/// </summary>		
		public abstract double DealerHandlingCharge { get; set; }
		/// <summary>
		/// Dealer Misc charges
		/// </summary>		
		public abstract double DealerMiscCharge { get; set; }

		/// <summary>
		/// Available discounts for this product table
		/// </summary>
		public abstract ArrayList Discounts{get;set;}

		/// <summary>
		/// Collection of limitation errors
		/// </summary>
		public abstract LimitationList LimitationErrors {get;set;}
		/// <summary>
		/// Calculate Limitations;
		/// </summary>
		public abstract void CalcLimitations();

		/// <summary>
		/// Mulling limits are calculated separately from CalcLimitations. Call both to get a
		/// complete set of limitation errors.
		/// </summary>
		public abstract void CalcMullingLimitations();



		/// <summary>
		/// Rough opening size as numbers. OverallRO below carries the same information as text.
		/// </summary>
		public abstract float ROHeight{get;set;}
		/// <summary>
		/// Use the same units as ROHeight. GetROFromFrame can produce both values.
		/// </summary>
		public abstract float ROWidth{get;set;}
		/// <summary>
		/// Text form of the rough opening. Nothing here keeps it in step with ROWidth and ROHeight.
		/// </summary>
		public abstract String OverallRO{get;set;}
		/// <summary>
		/// Overall unit size as display text, not a number.
		/// </summary>
		public abstract String OverAllUnitSize{get;set;}
        
		/// <summary>
		/// Performance values are stored as strings, so they must be parsed before any numeric
		/// comparison.
		/// </summary>
		public abstract String UValue{get;set;}
		/// <summary>
		/// Text form of the DP rating. CalculateDPRatings produces the numeric negative and
		/// positive values.
		/// </summary>
		public abstract String DPRating{get;set;}
		/// <summary>
		/// Second and alternate performance values follow below. Each one is text.
		/// </summary>
		public abstract String SolarHeatGain{get;set;}
		/// <summary>
		/// Text value. Parse it before doing any arithmetic with it.
		/// </summary>
		public abstract String VisibleLightTransmittance{get;set;}
		/// <summary>
		/// Alternate solar heat gain, kept next to the primary value.
		/// </summary>
		public abstract String SolarHeatGain2{get;set;}
		/// <summary>
		/// Air infiltration is kept as two text values.
		/// </summary>
		public abstract String AirInfiltration1{get;set;}
		/// <summary>
		/// Second air infiltration value.
		/// </summary>
		public abstract String AirInfiltration2{get;set;}
		/// <summary>
		/// Alternate visible light transmittance.
		/// </summary>
		public abstract String VisibleLightTransmittance2{get;set;}
		/// <summary>
		/// Alternate U value.
		/// </summary>
		public abstract String UValue2{get;set;}
		/// <summary>
		/// Warehouse location as text.
		/// </summary>
		public abstract String WarehouseLocation{get;set;}
		/// <summary>
		/// Extra fields for future modification
		/// </summary>
		public abstract ZALDETIA.CommonLibrary.NameValue.clsNameValueList ExtraFields{get;set;}
		/// <summary>
		/// Custom program data (shared for quotes only)
		/// </summary>
		public abstract ZALDETIA.CommonLibrary.NameValue.clsNameValueList SharedCustomAppData{get;set;}
		/// <summary>
		/// Whether item is being loaded for a copy or not
		/// </summary>
		public abstract Boolean ForCopy{get;set;}
		/// <summary>
		/// Taxable extra fields
		/// </summary>
		public abstract float Tax1{get;set;}
		/// <summary>
		/// Tax slots two to four follow the same float form as Tax1.
		/// </summary>
		public abstract float Tax2{get;set;}
		/// <summary>
		/// Float tax slot.
		/// </summary>
		public abstract float Tax3{get;set;}
		/// <summary>
		/// Float tax slot.
		/// </summary>
		public abstract float Tax4{get;set;}
        /// <summary>
		/// Charge back to mfg. facility freight charge
		/// </summary>
        public abstract float ManufacturerFreight{get;set;}
		/// <summary>
		/// O/A Dimensions for transition horizons
		/// </summary>
		public abstract float OABrickmouldWidth{get;set;}
		/// <summary>
		/// Pairs with OABrickmouldWidth.
		/// </summary>
		public abstract float OABrickmouldHeight{get;set;}
		/// <summary>
		/// Rotation angle as a float. Units are set by the implementing class.
		/// </summary>
		public abstract float RotationAngle{get;set;}
		/// <summary>
		/// Discount codes (used in order entry only)
		/// </summary>
		public abstract ZALDETIA.CommonLibrary.NameValue.DiscountCodeList DiscountCodes{get;set;}
		/// <summary>
		/// Maximum quantity as a float, so fractional limits are possible.
		/// </summary>
		public abstract float MaximumQty{get;set;}
		/// <summary>
		/// Pairs with RapidResponseReasonId.
		/// </summary>
		public abstract Boolean RapidResponseAllowed{get;set;}
		/// <summary>
		/// Reason key for the rapid response choice.
		/// </summary>
		public abstract Int32 RapidResponseReasonId{get;set;}
		/// <summary>
		/// Integer key for the special order status.
		/// </summary>
		public abstract int SpecialOrderStatusID{get;set;}
		/// <summary>
		/// Notes text for the line.
		/// </summary>
		public abstract String PKNotes{get;set;}
		/// <summary>
		/// Installable setting. InstallationCharge only applies when the item is installable.
		/// </summary>
		public abstract ZALDETIA.CommonLibrary.Quotation.Installable Installable{get;set;}
		
		/// <summary>
		/// Number of items an installation job needs to be scheduled for
		/// <remarks>For two window configurators this should always be 1</remarks>
		/// </summary>
		public abstract int OSMCount{get;set;}
		/// <summary>
		/// Cost of installing the unit
		/// <remarks>This is only valid for installable items</remarks>
		/// </summary>
		public abstract double InstallationCharge{get;set;}
		/// <summary>
		/// To identify lines as screens
		/// </summary>
		/// <remarks>Needed so warranty can be applied at the screen level.</remarks>
		public abstract bool IsScreen{get;set;}
        /// <summary>
        /// Marks the line as a remake. OriginalOrderNumber records the order it remakes.
        /// </summary>
        public abstract Boolean IsRemake { get; set; }
        /// <summary>
        /// Order number that a remake refers back to.
        /// </summary>
        public abstract String OriginalOrderNumber { get; set; }
        /// <summary>
        /// Set for door products.
        /// </summary>
        public abstract Boolean IsDoor { get; set; }
        /// <summary>
        /// Set to true and the next property is used in reporting
        /// </summary>
		public abstract Boolean HasPKCustomSetupCharge{get;set;}
        /// <summary>
        /// I.E. Tooling Charge or Custom Color Option
        /// </summary>
		public abstract String PKCustomSetupChargeName{get;set;}
        /// <summary>
        /// Records if the order included ANY line that includes the rapid reponse option.
        /// </summary>
        public abstract bool RapidResponse { get; set; }
		/// <summary>
		/// Group name for grouping lineitems together in a common order group
		/// </summary>
		public abstract String GroupName{get;set;}
		/// <summary>
		/// Allows an user to disable service chargers
		/// </summary>
		public abstract Boolean CanHaveServiceCharge{get;set;}
		/// <summary>
		/// The value of service charges
		/// </summary>
		public abstract Double ServiceCharge{get;set;}

        //managed accessory List (For this item)
        public abstract List<string> ManagedAccessoryCodeList { get; set; }
        /// <summary>
        /// Indication whether this line item is a managed accessory or not.
        /// </summary>
        public abstract bool IsManagedAccessory { get; set; }
        /// <summary>
        /// Extra Field for LineItem
        /// </summary>
        public abstract string LineItemExtraField3 { get; set; }
        /// <summary>
        /// Extra Field for LineItem
        /// </summary>
        public abstract string LineItemExtraField4 { get; set; }
        /// <summary>
        /// List of Managed Accessory Objects (Only outermost LineItem will have managed accessories
        /// </summary>
        public abstract List<LineItemManagedAccessoryInformation> ManagedAccessoryInformationList { get; set; }

        /// <summary>
        /// Pairs with CustomColorType.
        /// </summary>
        public abstract bool NeedsCustomColor { get; set;}
        /// <summary>
        /// Type of custom color, used when NeedsCustomColor is true.
        /// </summary>
        public abstract String CustomColorType { get; set;}
        /// <summary>
        /// Line data in EDI form, held as a string.
        /// </summary>
        public abstract String EDIString { get; set; }
        /// <summary>
        /// Calculates the outside lines
        /// </summary>
        /// <param name="Windows">the window list</param>
        /// <returns></returns>
		public abstract ArrayList  GetOuterLines(ArrayList Windows);

		/// <summary>
		/// Calculates the outside lines
		/// </summary>
		/// <param name="Windows">the window list</param>
		/// <returns></returns>
		public abstract ArrayList GetOuterLines(ArrayList Windows, bool SortSegments, float SortTolerance);

		/// <summary>
		/// Same as the SortSegments overload with an extra Keyword filter.
		/// </summary>
		public abstract ArrayList GetOuterLines(ArrayList Windows, bool SortSegments, float SortTolerance, String Keyword);


        #region Methods to Add Object Properties

        #region Discrete Items

        /// <summary>
        /// The overloads differ only by QTY type and optional parameters, so the compiler picks one
        /// from the argument's static type. A literal 3 binds to the int version, 3.0 to the double
        /// version and 3f to the float version. Passing a float variable always binds to the float
        /// version.
        /// </summary>
        public abstract void AddDiscreteItem(Guid ConfiguratorID, String ProductCode, float QTY, bool CalculatePrice, string OrderGroup);
        /// <summary>
        /// Without OrderGroup. Whether the item then lands in any group is decided by the
        /// implementation.
        /// </summary>
        public abstract void AddDiscreteItem(Guid ConfiguratorID, String ProductCode, float QTY, bool CalculatePrice);
        /// <summary>
        /// Integer quantity variant.
        /// </summary>
        public abstract void AddDiscreteItem(Guid ConfiguratorID, String ProductCode, int QTY, bool CalculatePrice, string OrderGroup);
        /// <summary>
        /// Integer quantity, without an order group.
        /// </summary>
        public abstract void AddDiscreteItem(Guid ConfiguratorID, String ProductCode, int QTY, bool CalculatePrice);
        /// <summary>
        /// Double quantity variant.
        /// </summary>
        public abstract void AddDiscreteItem(Guid ConfiguratorID, String ProductCode, double QTY, bool CalculatePrice, string OrderGroup);
        /// <summary>
        /// Double quantity, without an order group.
        /// </summary>
        public abstract void AddDiscreteItem(Guid ConfiguratorID, String ProductCode, double QTY, bool CalculatePrice);
        /// <summary>
        /// LineItemQTY is a separate float from QTY. For example, QTY 4 with LineItemQTY 2 passes
        /// both counts through unchanged.
        /// </summary>
        public abstract void AddDiscreteItem(Guid ConfiguratorID, String ProductCode, float QTY, bool CalculatePrice, string OrderGroup, float LineItemQTY);
        /// <summary>
        /// Float quantity with LineItemQTY and no order group.
        /// </summary>
        public abstract void AddDiscreteItem(Guid ConfiguratorID, String ProductCode, float QTY, bool CalculatePrice, float LineItemQTY);
        /// <summary>
        /// Integer quantity with a line item quantity.
        /// </summary>
        public abstract void AddDiscreteItem(Guid ConfiguratorID, String ProductCode, int QTY, bool CalculatePrice, string OrderGroup, float LineItemQTY);
        /// <summary>
        /// Integer quantity with a line item quantity and no order group.
        /// </summary>
        public abstract void AddDiscreteItem(Guid ConfiguratorID, String ProductCode, int QTY, bool CalculatePrice, float LineItemQTY);
        /// <summary>
        /// Double quantity with a line item quantity.
        /// </summary>
        public abstract void AddDiscreteItem(Guid ConfiguratorID, String ProductCode, double QTY, bool CalculatePrice, string OrderGroup, float LineItemQTY);
        /// <summary>
        /// Double quantity with a line item quantity and no order group.
        /// </summary>
        public abstract void AddDiscreteItem(Guid ConfiguratorID, String ProductCode, double QTY, bool CalculatePrice, float LineItemQTY);

        #endregion


        #region Discount Codes

        /// <summary>
        /// Adds a code by name to DiscountCodes.
        /// </summary>
        public abstract void AddDiscountCode(String Name);

        #endregion


        #region Pricing Modifiers


        /// <summary>
        /// Value is a Single. Each longer overload adds Visible, ItemNumber, Quantity and then
        /// OverrideType, in that order.
        /// </summary>
        public abstract void AddPricingModifier(String Name, Single Value);
        /// <summary>
        /// Visible controls whether the modifier is shown.
        /// </summary>
        public abstract void AddPricingModifier(String Name, Single Value, Boolean Visible);
        /// <summary>
        /// Ties the modifier to an item number.
        /// </summary>
        public abstract void AddPricingModifier(String Name, Single Value, String ItemNumber);
        /// <summary>
        /// Visible plus an item number.
        /// </summary>
        public abstract void AddPricingModifier(String Name, Single Value, Boolean Visible, String ItemNumber);
        /// <summary>
        /// Adds a float quantity.
        /// </summary>
        public abstract void AddPricingModifier(String Name, Single Value, Boolean Visible, String ItemNumber, Single Quantity);
        /// <summary>
        /// OverrideType chooses how this modifier interacts with others of the same name.
        /// </summary>
        public abstract void AddPricingModifier(String Name, Single Value, Boolean Visible, String ItemNumber, Single Quantity, PriceModOverrideType OverrideType);


        /// <summary>
        /// Same pattern as AddPricingModifier, but adds to CustomerPricingModifiers.
        /// </summary>
        public abstract void AddCustomerPricingModifier(String Name, Single Value);
        /// <summary>
        /// Customer modifier with visibility.
        /// </summary>
        public abstract void AddCustomerPricingModifier(String Name, Single Value, Boolean Visible);
        /// <summary>
        /// Customer modifier with an item number.
        /// </summary>
        public abstract void AddCustomerPricingModifier(String Name, Single Value, String ItemNumber);
        /// <summary>
        /// Customer modifier with visibility and an item number.
        /// </summary>
        public abstract void AddCustomerPricingModifier(String Name, Single Value, Boolean Visible, String ItemNumber);
        /// <summary>
        /// Customer modifier with a quantity.
        /// </summary>
        public abstract void AddCustomerPricingModifier(String Name, Single Value, Boolean Visible, String ItemNumber, Single Quantity);
        /// <summary>
        /// Customer modifier with an override type.
        /// </summary>
        public abstract void AddCustomerPricingModifier(String Name, Single Value, Boolean Visible, String ItemNumber, Single Quantity, PriceModOverrideType OverrideType);


        /// <summary>
        /// This is the only cost modifier overload, so every argument must be supplied.
        /// </summary>
        public abstract void AddCostModifier(String Name, Single Value, Boolean Visible, String ItemNumber, Single Quantity);


        /// <summary>
        /// Adds to CustomerDiscountableAmountMods.
        /// </summary>
        public abstract void AddCustomerDiscountableAmountModifier(String Name, Single Value);
        /// <summary>
        /// Discountable amount modifier with visibility.
        /// </summary>
        public abstract void AddCustomerDiscountableAmountModifier(String Name, Single Value, Boolean Visible);
        /// <summary>
        /// Discountable amount modifier with an item number.
        /// </summary>
        public abstract void AddCustomerDiscountableAmountModifier(String Name, Single Value, String ItemNumber);
        /// <summary>
        /// Discountable amount modifier with visibility and an item number.
        /// </summary>
        public abstract void AddCustomerDiscountableAmountModifier(String Name, Single Value, Boolean Visible, String ItemNumber);
        /// <summary>
        /// Discountable amount modifier with a quantity.
        /// </summary>
        public abstract void AddCustomerDiscountableAmountModifier(String Name, Single Value, Boolean Visible, String ItemNumber, Single Quantity);

        #endregion


        #region Pricing Table Lookups


        /// <summary>
        /// Each lookup comes in string-key and int-key forms. An int argument binds to the int
        /// form, so a code held as "12" and one held as 12 reach different overloads.
        /// </summary>
        public abstract float LookupPricingNonDim(String PriceCode, String PriceGroup, Int32 priceBook);
        /// <summary>
        /// Without priceBook. The price book is then chosen by the implementation.
        /// </summary>
        public abstract float LookupPricingNonDim(String PriceCode, String PriceGroup);
        /// <summary>
        /// bizSegment narrows the lookup to a business segment.
        /// </summary>
        public abstract float LookupPricingNonDim(String PriceCode, String PriceGroup, Int32 priceBook, string bizSegment);

        /// <summary>
        /// Integer-key form.
        /// </summary>
        public abstract float LookupPricingNonDim(int PriceCode, int PriceGroup, Int32 priceBook);
        /// <summary>
        /// Integer key without a price book.
        /// </summary>
        public abstract float LookupPricingNonDim(int PriceCode, int PriceGroup);
        /// <summary>
        /// Integer key with a segment.
        /// </summary>
        public abstract float LookupPricingNonDim(int PriceCode, int PriceGroup, Int32 priceBook, string bizSegment);



        /// <summary>
        /// ReturnCode is passed by ref, so the caller must initialize it first. Check it after the
        /// call before trusting the returned price.
        /// </summary>
        public abstract float LookupPricingDim(String PriceCode, String PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, Int32 priceBook);
        /// <summary>
        /// Dimension lookup without a price book.
        /// </summary>
        public abstract float LookupPricingDim(String PriceCode, String PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
        /// <summary>
        /// Note the parameter order differs from nearby overloads. This one has priceBook and
        /// bizSegment but no roundFirst.
        /// </summary>
        public abstract float LookupPricingDim(String PriceCode, String PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, Int32 priceBook, string bizSegment);

        /// <summary>
        /// Integer-key form with roundFirst and a price book.
        /// </summary>
        public abstract float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, Int32 priceBook);
        /// <summary>
        /// Integer key with roundFirst.
        /// </summary>
        public abstract float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
        /// <summary>
        /// Integer key with a price book and segment.
        /// </summary>
        public abstract float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, Int32 priceBook, string bizSegment);



        /// <summary>
        /// Dimension lookup without roundFirst.
        /// </summary>
        public abstract float LookupPricingDim(String PriceCode, String PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, Int32 priceBook);
        /// <summary>
        /// Minimal dimension lookup.
        /// </summary>
        public abstract float LookupPricingDim(String PriceCode, String PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode);
        /// <summary>
        /// Full form with roundFirst, a price book and a segment.
        /// </summary>
        public abstract float LookupPricingDim(String PriceCode, String PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, Int32 priceBook, string bizSegment);

        /// <summary>
        /// Integer key with a price book.
        /// </summary>
        public abstract float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, Int32 priceBook);
        /// <summary>
        /// Minimal integer-key form.
        /// </summary>
        public abstract float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode);
        /// <summary>
        /// Full integer-key form.
        /// </summary>
        public abstract float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, Int32 priceBook, string bizSegment);



        /// <summary>
        /// The string Width and Height are parsed by the implementation. A value that cannot be
        /// read is reported through ReturnCode or an exception, depending on the implementation.
        /// </summary>
        public abstract float LookupPricingDim(String PriceCode, String PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, Int32 priceBook);
        /// <summary>
        /// String dimensions with roundFirst.
        /// </summary>
        public abstract float LookupPricingDim(String PriceCode, String PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
        /// <summary>
        /// String dimensions, full form.
        /// </summary>
        public abstract float LookupPricingDim(String PriceCode, String PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, Int32 priceBook, string bizSegment);

        /// <summary>
        /// Integer key with string dimensions.
        /// </summary>
        public abstract float LookupPricingDim(int PriceCode, int PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, Int32 priceBook);
        /// <summary>
        /// Integer key with string dimensions and roundFirst.
        /// </summary>
        public abstract float LookupPricingDim(int PriceCode, int PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
        /// <summary>
        /// Integer key with string dimensions, full form.
        /// </summary>
        public abstract float LookupPricingDim(int PriceCode, int PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, Int32 priceBook, string bizSegment);



        /// <summary>
        /// String dimensions without roundFirst.
        /// </summary>
        public abstract float LookupPricingDim(String PriceCode, String PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode, Int32 priceBook);
        /// <summary>
        /// Minimal form with string dimensions.
        /// </summary>
        public abstract float LookupPricingDim(String PriceCode, String PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode);
        /// <summary>
        /// String dimensions with a price book and segment.
        /// </summary>
        public abstract float LookupPricingDim(String PriceCode, String PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode, Int32 priceBook, string bizSegment);

        /// <summary>
        /// Integer key with string dimensions and a price book.
        /// </summary>
        public abstract float LookupPricingDim(int PriceCode, int PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode, Int32 priceBook);
        /// <summary>
        /// Minimal integer-key form with string dimensions.
        /// </summary>
        public abstract float LookupPricingDim(int PriceCode, int PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode);
        /// <summary>
        /// Integer key with string dimensions and a segment.
        /// </summary>
        public abstract float LookupPricingDim(int PriceCode, int PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode, Int32 priceBook, string bizSegment);



        /// <summary>
        /// Lookup by two attribute strings instead of by size.
        /// </summary>
        public abstract float LookupPricingAttr(String PriceCode, String PriceGroup, String Attr1, String Attr2, Int32 priceBook);
        /// <summary>
        /// Attribute lookup without a price book.
        /// </summary>
        public abstract float LookupPricingAttr(String PriceCode, String PriceGroup, String Attr1, String Attr2);
        /// <summary>
        /// Attribute lookup with a segment.
        /// </summary>
        public abstract float LookupPricingAttr(String PriceCode, String PriceGroup, String Attr1, String Attr2, Int32 priceBook, string bizSegment);

        /// <summary>
        /// Integer-key attribute lookup.
        /// </summary>
        public abstract float LookupPricingAttr(int PriceCode, int PriceGroup, String Attr1, String Attr2, Int32 priceBook);
        /// <summary>
        /// Minimal integer-key attribute lookup.
        /// </summary>
        public abstract float LookupPricingAttr(int PriceCode, int PriceGroup, String Attr1, String Attr2);
        /// <summary>
        /// Integer-key attribute lookup with a segment.
        /// </summary>
        public abstract float LookupPricingAttr(int PriceCode, int PriceGroup, String Attr1, String Attr2, Int32 priceBook, string bizSegment);



        /// <summary>
        /// Best-fit counterpart of LookupPricingDim, with the same overload pattern and ref
        /// ReturnCode rule.
        /// </summary>
        public abstract float LookupPricingDimBestFit(String PriceCode, String PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, Int32 priceBook);
        /// <summary>
        /// Best-fit lookup without a price book.
        /// </summary>
        public abstract float LookupPricingDimBestFit(String PriceCode, String PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode);
        /// <summary>
        /// Best-fit lookup with a segment.
        /// </summary>
        public abstract float LookupPricingDimBestFit(String PriceCode, String PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, Int32 priceBook, string bizSegment);

        /// <summary>
        /// Integer-key best fit.
        /// </summary>
        public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, Int32 priceBook);
        /// <summary>
        /// Minimal integer-key best fit.
        /// </summary>
        public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode);
        /// <summary>
        /// Integer-key best fit with a segment.
        /// </summary>
        public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, Int32 priceBook, string bizSegment);


        /// <summary>
        /// Best fit with roundFirst.
        /// </summary>
        public abstract float LookupPricingDimBestFit(String PriceCode, String PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, Int32 priceBook);
        /// <summary>
        /// Best fit with roundFirst and no price book.
        /// </summary>
        public abstract float LookupPricingDimBestFit(String PriceCode, String PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
        /// <summary>
        /// Full best-fit form.
        /// </summary>
        public abstract float LookupPricingDimBestFit(String PriceCode, String PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, Int32 priceBook, string bizSegment);

        /// <summary>
        /// Integer-key best fit with roundFirst.
        /// </summary>
        public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, Int32 priceBook);
        /// <summary>
        /// Integer-key best fit with roundFirst and no price book.
        /// </summary>
        public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
        /// <summary>
        /// Full integer-key best fit.
        /// </summary>
        public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, Int32 priceBook, string bizSegment);


        /// <summary>
        /// Best fit with string dimensions.
        /// </summary>
        public abstract float LookupPricingDimBestFit(String PriceCode, String PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, Int32 priceBook);
        /// <summary>
        /// String dimensions with roundFirst.
        /// </summary>
        public abstract float LookupPricingDimBestFit(String PriceCode, String PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
        /// <summary>
        /// String dimensions, full form.
        /// </summary>
        public abstract float LookupPricingDimBestFit(String PriceCode, String PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, Int32 priceBook, string bizSegment);

        /// <summary>
        /// Integer key with string dimensions.
        /// </summary>
        public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, Int32 priceBook);
        /// <summary>
        /// Integer key with string dimensions and roundFirst.
        /// </summary>
        public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
        /// <summary>
        /// Integer key with string dimensions, full form.
        /// </summary>
        public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, Int32 priceBook, string bizSegment);


        /// <summary>
        /// String dimensions without roundFirst.
        /// </summary>
        public abstract float LookupPricingDimBestFit(String PriceCode, String PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode, Int32 priceBook);
        /// <summary>
        /// Minimal form with string dimensions.
        /// </summary>
        public abstract float LookupPricingDimBestFit(String PriceCode, String PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode);
        /// <summary>
        /// String dimensions with a segment.
        /// </summary>
        public abstract float LookupPricingDimBestFit(String PriceCode, String PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode, Int32 priceBook, string bizSegment);

        /// <summary>
        /// Integer key with string dimensions.
        /// </summary>
        public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode, Int32 priceBook);
        /// <summary>
        /// Minimal integer-key form with string dimensions.
        /// </summary>
        public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode);
        /// <summary>
        /// Integer key with string dimensions and a segment.
        /// </summary>
        public abstract float LookupPricingDimBestFit(int PriceCode, int PriceGroup, String Width, String Height, ref PricingReturnCodes ReturnCode, Int32 priceBook, string bizSegment);

        #endregion


        #region Attributes Lookups
        /// <summary>
        /// Lookup attribute values
        /// </summary>
        /// <param name="Group">Name of group containing attribute</param>
        /// <param name="Attr1">Attribute 1</param>
        /// <param name="Attr2">Attribute 2</param>
        /// <param name="Attr3">Attribute 3</param>
        /// <returns>Value of attribute</returns>
        public abstract String LookupAttribute(String Group, String Attr1, String Attr2, String Attr3);
        /// <summary>
        /// Integer-group form of LookupAttribute.
        /// </summary>
        public abstract String LookupAttribute(int Group, String Attr1, String Attr2, String Attr3);


        /// <summary>
        /// Returns a string attribute. ReturnCode is by ref and must be initialized by the caller.
        /// </summary>
        public abstract String LookupAttrDim(String Code, String Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
        /// <summary>
        /// With a segment.
        /// </summary>
        public abstract String LookupAttrDim(String Code, String Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment);

        /// <summary>
        /// Integer key.
        /// </summary>
        public abstract String LookupAttrDim(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
        /// <summary>
        /// Integer key with a segment.
        /// </summary>
        public abstract String LookupAttrDim(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment);

        /// <summary>
        /// Without roundFirst.
        /// </summary>
        public abstract String LookupAttrDim(String Code, String Group, float Width, float Height, ref PricingReturnCodes ReturnCode);
        /// <summary>
        /// Without roundFirst, with a segment.
        /// </summary>
        public abstract String LookupAttrDim(String Code, String Group, float Width, float Height, ref PricingReturnCodes ReturnCode, string bizSegment);

        /// <summary>
        /// Integer key without roundFirst.
        /// </summary>
        public abstract String LookupAttrDim(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode);
        /// <summary>
        /// Integer key without roundFirst, with a segment.
        /// </summary>
        public abstract String LookupAttrDim(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode, string bizSegment);


        /// <summary>
        /// String dimensions.
        /// </summary>
        public abstract String LookupAttrDim(String Code, String Group, String Width, String Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
        /// <summary>
        /// String dimensions with a segment.
        /// </summary>
        public abstract String LookupAttrDim(String Code, String Group, String Width, String Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment);

        /// <summary>
        /// Integer key with string dimensions.
        /// </summary>
        public abstract String LookupAttrDim(int Code, int Group, String Width, String Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
        /// <summary>
        /// Integer key with string dimensions and a segment.
        /// </summary>
        public abstract String LookupAttrDim(int Code, int Group, String Width, String Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment);

        /// <summary>
        /// String dimensions without roundFirst.
        /// </summary>
        public abstract String LookupAttrDim(String Code, String Group, String Width, String Height, ref PricingReturnCodes ReturnCode);
        /// <summary>
        /// String dimensions without roundFirst, with a segment.
        /// </summary>
        public abstract String LookupAttrDim(String Code, String Group, String Width, String Height, ref PricingReturnCodes ReturnCode, string bizSegment);

        /// <summary>
        /// Integer key with string dimensions, no roundFirst.
        /// </summary>
        public abstract String LookupAttrDim(int Code, int Group, String Width, String Height, ref PricingReturnCodes ReturnCode);
        /// <summary>
        /// Integer key with string dimensions and a segment.
        /// </summary>
        public abstract String LookupAttrDim(int Code, int Group, String Width, String Height, ref PricingReturnCodes ReturnCode, string bizSegment);


        /// <summary>
        /// Best-fit counterpart of LookupAttrDim.
        /// </summary>
        public abstract String LookupAttrDimBestFit(String Code, String Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
        /// <summary>
        /// Best fit with a segment.
        /// </summary>
        public abstract String LookupAttrDimBestFit(String Code, String Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment);

        /// <summary>
        /// Integer-key best fit.
        /// </summary>
        public abstract String LookupAttrDimBestFit(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
        /// <summary>
        /// Integer-key best fit with a segment.
        /// </summary>
        public abstract String LookupAttrDimBestFit(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment);

        /// <summary>
        /// Best fit without roundFirst.
        /// </summary>
        public abstract String LookupAttrDimBestFit(String Code, String Group, float Width, float Height, ref PricingReturnCodes ReturnCode);
        /// <summary>
        /// Best fit without roundFirst, with a segment.
        /// </summary>
        public abstract String LookupAttrDimBestFit(String Code, String Group, float Width, float Height, ref PricingReturnCodes ReturnCode, string bizSegment);

        /// <summary>
        /// Integer-key best fit without roundFirst.
        /// </summary>
        public abstract String LookupAttrDimBestFit(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode);
        /// <summary>
        /// Integer-key best fit with a segment.
        /// </summary>
        public abstract String LookupAttrDimBestFit(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode, string bizSegment);


        /// <summary>
        /// Best fit with string dimensions.
        /// </summary>
        public abstract String LookupAttrDimBestFit(String Code, String Group, String Width, String Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
        /// <summary>
        /// String dimensions with a segment.
        /// </summary>
        public abstract String LookupAttrDimBestFit(String Code, String Group, String Width, String Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment);

        /// <summary>
        /// Integer key with string dimensions.
        /// </summary>
        public abstract String LookupAttrDimBestFit(int Code, int Group, String Width, String Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst);
        /// <summary>
        /// Integer key with string dimensions and a segment.
        /// </summary>
        public abstract String LookupAttrDimBestFit(int Code, int Group, String Width, String Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment);

        /// <summary>
        /// String dimensions without roundFirst.
        /// </summary>
        public abstract String LookupAttrDimBestFit(String Code, String Group, String Width, String Height, ref PricingReturnCodes ReturnCode);
        /// <summary>
        /// String dimensions without roundFirst, with a segment.
        /// </summary>
        public abstract String LookupAttrDimBestFit(String Code, String Group, String Width, String Height, ref PricingReturnCodes ReturnCode, string bizSegment);

        /// <summary>
        /// Integer key with string dimensions, no roundFirst.
        /// </summary>
        public abstract String LookupAttrDimBestFit(int Code, int Group, String Width, String Height, ref PricingReturnCodes ReturnCode);
        /// <summary>
        /// Integer key with string dimensions and a segment.
        /// </summary>
        public abstract String LookupAttrDimBestFit(int Code, int Group, String Width, String Height, ref PricingReturnCodes ReturnCode, string bizSegment);
        #endregion


        #region Economy Wood Discounts
        /// <summary>
        /// Value is a float. Visible and OverrideType follow the same pattern as the pricing
        /// modifiers.
        /// </summary>
        public abstract void AddDiscount(String Name, float Value);
        /// <summary>
        /// Discount with visibility.
        /// </summary>
        public abstract void AddDiscount(String Name, float Value, Boolean Visible);
        /// <summary>
        /// Discount with an override type.
        /// </summary>
        public abstract void AddDiscount(String Name, float Value, Boolean Visible, PriceModOverrideType OverrideType);

        #endregion

        /// <summary>
        /// Lookup global setting
        /// </summary>
        /// <param name="Name">Name of setting</param>
        /// <returns>Value of setting</returns>
        public abstract float GetGlobalSystemSetting(String Name);

        #region Dimension Calculations

        /// <summary>
        /// Calculates the RO from frame opening
        /// </summary>
        /// <param name="Width">The width.</param>
        /// <param name="Height">The height.</param>
        /// <param name="WidthOut">The width out.</param>
        /// <param name="HeightOut">The height out.</param>
        /// <returns></returns>
        public abstract bool GetROFromFrame(double Width, double Height, ref double WidthOut, ref double HeightOut);
        /// <summary>
        /// Calculates the opening from roughs rpening
        /// </summary>
        /// <param name="Width">The width.</param>
        /// <param name="Height">The height.</param>
        /// <param name="WidthOut">The width out.</param>
        /// <param name="HeightOut">The height out.</param>
        /// <returns></returns>
        public abstract bool GetFrameFromRO(double Width, double Height, ref double WidthOut, ref double HeightOut);
        /// <summary>
        /// Calculates the masonry from frame opening
        /// </summary>
        /// <param name="Width">The width.</param>
        /// <param name="Height">The height.</param>
        /// <param name="WidthOut">The width out.</param>
        /// <param name="HeightOut">The height out.</param>
        /// <returns></returns>
        public abstract bool GetMasonryFromFrame(double Width, double Height, ref double WidthOut, ref double HeightOut);
        /// <summary>
        /// Calculates the masonry from rough opening
        /// </summary>
        /// <param name="Width">The width.</param>
        /// <param name="Height">The height.</param>
        /// <param name="WidthOut">The width out.</param>
        /// <param name="HeightOut">The height out.</param>
        /// <returns></returns>
        public abstract bool GetMasonryFromRO(double Width, double Height, ref double WidthOut, ref double HeightOut);

        /// <summary>
        /// Calculates the RO from masonry.
        /// </summary>
        /// <param name="Width">The width.</param>
        /// <param name="Height">The height.</param>
        /// <param name="WidthOut">The width out.</param>
        /// <param name="HeightOut">The height out.</param>
        /// <returns></returns>
        public abstract bool GetROFromMasonry(double Width, double Height, ref double WidthOut, ref double HeightOut);

        /// <summary>
        /// Calculates the frame from masonry.
        /// </summary>
        /// <param name="Width">The width.</param>
        /// <param name="Height">The height.</param>
        /// <param name="WidthOut">The width out.</param>
        /// <param name="HeightOut">The height out.</param>
        /// <returns></returns>
        public abstract bool GetFrameFromMasonry(double Width, double Height, ref double WidthOut, ref double HeightOut);
        /// <summary>
        /// Same shape as the other conversions: WidthOut and HeightOut are ref, so the caller must
        /// initialize them. Check the bool result before using them.
        /// </summary>
        public abstract bool GetBrickMouldFromFrame(double Width, double Height, ref double WidthOut, ref double HeightOut);
        /// <summary>
        /// Reverse of GetBrickMouldFromFrame.
        /// </summary>
        public abstract bool GetFrameFromBrickMould(double Width, double Height, ref double WidthOut, ref double HeightOut);
        /// <summary>
        /// Sash opening from frame, using the same ref and bool pattern.
        /// </summary>
        public abstract bool GetSashOpeningFromFrame(double Width, double Height, ref double WidthOut, ref double HeightOut);
        /// <summary>
        /// Reverse of GetSashOpeningFromFrame.
        /// </summary>
        public abstract bool GetFrameFromSashOpening(double Width, double Height, ref double WidthOut, ref double HeightOut);
        /// <summary>
        /// Glass size from frame.
        /// </summary>
        public abstract bool GetGlassFromFrame(double Width, double Height, ref double WidthOut, ref double HeightOut);
        /// <summary>
        /// Reverse of GetGlassFromFrame.
        /// </summary>
        public abstract bool GetFrameFromGlass(double Width, double Height, ref double WidthOut, ref double HeightOut);
        /// <summary>
        /// Get tip to tip dimensions.
        /// </summary>
        /// <param name="inputDimensions">The input dimensions.</param>
        /// <param name="outputDimensions">The output dimensions.</param>
        /// <param name="TipToTipType">The Tip-to-Tip type.</param>
        /// <param name="windowset">The window set that the tip-to-tips are measured on.</param>
        /// <returns></returns>
        public abstract bool GetTipToTipFromFrame(DimensionList inputDimensions, DimensionList outputDimensions, TipToTipTypes TipToTipType, AWindowset windowset);
        /// <summary>
        /// Reverse of GetTipToTipFromFrame. Results go into the outputDimensions list that the
        /// caller passes in.
        /// </summary>
        public abstract bool GetFrameFromTipToTip(DimensionList inputDimensions, DimensionList outputDimensions, TipToTipTypes TipToTipType, AWindowset windowset);
        #endregion

        /// <summary>
        /// Returns the visual indicator as a string.
        /// </summary>
        public abstract String GetVisualIndicator();

        /// <summary>
        /// Called after a configuration's properties are loaded.
        /// </summary>
        public abstract void AfterConfigurationLoaded();

        /// <summary>
        /// Whether the line is taxable for dealer or not
        /// </summary>
        public abstract bool DealerTaxable { get; set; }
        /// <summary>
        /// Whether the line is taxable for the customer or not
        /// </summary>
        public abstract bool CustomerTaxable { get; set; }
        /// <summary>
        /// Lock of the dealer taxable setting
        /// </summary>
        public abstract bool DealerTaxableLocked { get; set; }
        /// <summary>
        /// Lock of the customer taxable setting
        /// </summary>
        public abstract bool CustomerTaxableLocked { get; set; }
        /// <summary>
        /// Commissionable
        /// </summary>
        public abstract bool Commissionable { get; set; }
        /// <summary>
        /// Stores the specail order BOM for the line
        /// </summary>
        public abstract string SpecialOrderBOM { get; set; }

        /// <summary>
		/// Whether item is cancelled
		/// </summary>
		public abstract ZALDETIA.CommonLibrary.Quotation.CanceledStatus Cancelled { get; set; }
        /// <summary>
        /// Prefinished flag for the line.
        /// </summary>
        public abstract bool PKPreFinished { get; set; }
        /// <summary>
        /// Collection of promotions that have been applied to this item
        /// </summary>
        public abstract AppliedPromotionList AppliedPromotions { get; set; }
        /// <summary>
        /// Pricing Complete
        /// </summary>
        public abstract bool PricingComplete { get; set; }
        /// <summary>
        /// Determines if the install warranty should be extended.
        /// </summary>
        /// <value><c>true</c> if [PK extended install warranty]; otherwise, <c>false</c>.</value>
        public abstract bool PKExtendedInstallWarranty { get; set; }

        #endregion

        /// <summary>
		/// Returns the window group for the current item.
		/// </summary>
		/// <returns>The window group for the current item.</returns>
		public abstract AWindowGroup GetWindowGroup();

		/// <summary>
		/// Remoting lease control: returning null from this override gives every configurator an
		/// infinite lease, so a proxy held by a client never expires while idle. The server keeps
		/// the object alive until it is disconnected or its application domain unloads. Derived
		/// configurators inherit this unless they override it again.
		/// </summary>
		public override object InitializeLifetimeService()
		{
			// A null lease keeps the object alive for the whole life of the server. With the
			// default lease it could be collected mid-quote, and a later call through the proxy
			// would fail with a remoting exception.
			return null;
		}
        /// <summary>
        /// This method does nothing. It is neither virtual nor abstract, so a derived class can
        /// only hide it with new. A call through an MIREVELCommon reference always runs this empty
        /// body and releases nothing held by the derived configurator.
        /// </summary>
        public void Dispose()
        {
        }
    }
}
