/*
 * Holds the state of one configured line item (windows, mulls, windowsets, pricing lists, BOM
 * groups, discrete items, charges and tax flags) and supplies default behavior that a
 * product-specific subclass can override. Geometry queries such as GetWidth, GetHeight,
 * GetOuterLines and GetVisualIndicator read the Windows, Mulls and WindowSets collections that
 * configurators fill. Pricing and attribute lookups are thin overloads that turn int codes into
 * strings and pass everything on to the data-access object. The Add* methods append to lists the
 * constructor creates, so those lists are ready at once, though any setter can replace them, null
 * included. Child lines come from GetCommonObject, which links each new object back to this one
 * and hands out stored IDs in order, while ValidateSecurity and CalculateDPRatings parse or match
 * data rather than just store it.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using WeltaRia.Data;
using WeltaRia;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Scheduling;
using DorroTo.RenderControl.Primes;
using ZALDETIA.User;
using System.Xml;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
	/// <summary>
	/// Default line-item implementation of MIREVELCommon. Most configurator hooks here are no-ops or
	/// identity conversions, and the lookups delegate to the IDataAccess held in DataAccess. That
	/// access object must be set before any lookup, BOM workstation call or child creation, because
	/// the delegating members dereference it without a null check.
	/// </summary>
	public class VSACommon: MIREVELCommon
	{
		#region Class Variables
		/// <summary>
		/// Identity of this line item. The constructor gives it a fresh Guid, and the ID setter can
		/// overwrite it, as GetCommonObject does on the children it creates.
		/// </summary>
		private Guid gID;
		/// <summary>
		/// Primary drawing container, exposed through oPC and returned by GetPC for null,
		/// primary-drawing or section-zero drawing sections.
		/// </summary>
		private PrimeContainer opc;
        /// <summary>
        /// Extra drawing containers keyed by DrawMeNumber. This stays null until GetPC first
        /// receives a section that does not draw into the primary container, and after that it
        /// holds one container per distinct section number.
        /// </summary>
        private Dictionary<int, PrimeContainer> m_lPCs;	    
		/// <summary>
		/// Null after construction. SpecialFunctions returns it unchanged, and
		/// SpecialFunction(name) never consults it.
		/// </summary>
		private string[] sarSpecialFunctions;
		private string m_sBOMXML;
		private BOMGroupList boms;
        private PricingModifierList pricingmodifiers;
        private PricingModifierList m_oCustomerPricingModifiers;
        private PricingModifierList m_oCustomerDiscountableMods;
        private PricingModifierList m_oCostModifiers;
		private DiscountCodeList discountcodes;
		private float baseprice;
		private float m_fDealerQuotePrice;
		/// <summary>
		/// Not created in this class. The FinishFacility setter is the one member here that checks
		/// it for null before use; every lookup overload, GetWorkcenter, GetGlobalSystemSetting,
		/// CalculateDPRatings and GetCommonObject dereference it directly.
		/// </summary>
		private IDataAccess odataaccess;
		private WindowList windows;
		private MullList mulls;
		private ArrayList discounts;
        /// <summary>
        /// General form of the available-discount list. AvailableDiscountInfos keeps it pointing at
        /// the same object as m_AvailableDiscounts, while the AvailableDiscounts setter can leave
        /// the two different.
        /// </summary>
        private clsNamefValueList m_alDiscounts;
        /// <summary>
        /// Typed view of the available discounts. It is only updated by the AvailableDiscounts
        /// setter when the assigned list really is a DiscountInfoList.
        /// </summary>
        private DiscountInfoList m_AvailableDiscounts;
        private ZALDETIA.CommonLibrary.PromotionList m_AvailablePromotions;
		private WarrantyList m_lWarrantiesAvailable;
		private LineItemWarrantyList	m_lWarrantiesAssigned;
		private LimitationList limitationerrors;
		private WindowSetList windowSets;
		private ConfigNameValue vConfigNameValues;
		private clsUser oUser;
		/// <summary>
		/// Security XML read by ValidateSecurity. With the initial empty string, every action check
		/// returns false without any parsing.
		/// </summary>
		private string sUserSecurityXML = "";
		private bool bUserSelectedCustomProcess;
		private bool bCustomProcessComplete;
		private bool bCustomProcessApproved;
		private string sCustomProcessComment = "";
        private ParadigmPlusAppConfig m_oParadigmPlusAppConfig;
		private float m_fExtraLineQuantity;
		private Hashtable m_ahPropertyBag;
		private string m_sOverallRO;
        private bool m_bRunningTopLevelPricing;
        /// <summary>
        /// Dealer price that the CurrentCPDealerPrice setter also copies to the sole window when
        /// the line has exactly one.
        /// </summary>
        private double m_dCurrentCPDealerPrice;
        private bool m_bCurrentCPDealerPriceOverride;
        private CommonList		m_alChildren;
		private MIREVELCommon		m_oParentCommon;
		private CommonList		alAdditionalLines;
		/// <summary>
		/// Queue of Guids that GetCommonObject hands out front-first to newly created child
		/// objects, removing each one as it is used.
		/// </summary>
		private ArrayList		alAdditionalLinesIDs;
		private CommonList		m_alAdditionalLinesOriginal;
		private string	sSeries;
		private	string sFamily;
		private string	sUnitType;
		private string	sCategory1;
		private string	sCategory2;
		private string	sCategory3;
		private	string	sCategory4;
		private string	sCategory5;
		private bool	bSendToManufacturing;
		private float	fWeight;
		private bool	m_bShippable;
		private string	sFinishFacility;
		/// <summary>
		/// Branch identifier resolved by the FinishFacility setter and kept as text. It reads "0"
		/// until a non-empty facility name has been resolved through data access.
		/// </summary>
		private string	gFinishFacilityID;
		private ParadigmPerformanceList ppl;
		private bool	bDebugMode;
		private bool	bCustomProcess;
		private MultilevelBomList oMultiLevelBOM;
		private ArrayList alLineColors;
		private DiscreteProductList alDiscreteItems;
		private string	sLongDescription;
		private string	sShortDescription;
		private string	sLongConfigDescription;
		private string	sShortConfigDescription;
		private string	sProductCode;
		private string	sCategoryCode;
		private float   fROHeight;
		private float   fROWidth;
        private bool    m_bDealerTaxable;
        private bool    m_bDealerTaxableLocked;
        private bool    m_bCustomerTaxable;
        private bool    m_bCustomerTaxableLocked;
        private bool    m_bCommissionable;
        private float	fManufacturerFreight;
		private float   fTax1;
		private float	fTax2;
		private float   fTax3;
		private float   fTax4;
		private float   fShippingVolume;
		private double fPackingCharge;
        private double m_dDealerShippingCharge;
        private double m_dDealerHandlingCharge;
        private double m_dDealerMiscCharge;
		private QuestionGroupList questionGroups;
		private MIREVELLibrary libraryobject;
		private int	iGlassCount;
		private bool m_bGenerateLineNumber;
		private string sOverAllUnitSize;
		private string sUValue;
		private string sDPRating;
		private string sSolarHeatGain;
		private string sVisibleLightTransmittance;
		string sAirInfiltration1;
		string sAirInfiltration2;
		string sUValue2;
		string sSolarHeatGain2;
		string sVisibleLightTransmittance2;
		private clsNameValueLists alCustomFieldCollection;
		private clsNameValueList m_oExtraFields;
		private string m_sSchedulerConnectionString;
		private ClientInfo oClientInfo;
		private string sWarehouseLocation;
		private float m_fOABrickmouldWidth;
		private float m_fOABrickmouldHeight;
		private EmailMessageList alEmailMessages;
        private PricingHistoryList m_PricingHistory;        
		private float m_fRotationAngle;
        /// <summary>
        /// Backing field for both PricingDate and MarkupDate, so assigning either one changes what
        /// the other returns.
        /// </summary>
        private DateTime m_dtMarkupDate;
        private bool m_bRapidResponseAllowed;
        private int m_iRapidResponseReasonId;
        private float m_fMaximumQty;
        private bool m_bRapidResponseSelected;
        private int m_iSpecialOrderStatusID;
        private string m_sPKNotes;
        private Installable m_oInstallable;
        private int m_iOSMCount;
        private double m_dInstallationCharge;
        private bool m_bIsScreen;
        private bool m_bIsDoor;
        private bool m_bHasPKCustomSetupCharge;
        private string m_sPKCustomSetupChargeName;
        private bool m_bCanHaveServiceCharge;
        private double m_dServiceCharge;
        private bool m_bIsManagedAccessory;
        private string m_sPKGeneratedLineID;
        /// <summary>
        /// Upper bound enforced by the PKGeneratedLineID setter: a 20-character ID is accepted and
        /// a 21-character one throws.
        /// </summary>
        private const int m_iPKGeneratedLineIDLength = 20;
        private bool m_bNeedsCustomColor;
		/// <summary>
		/// Created at declaration rather than in the constructor, so ManagedAccessoryCodeList is
		/// non-null from the start unless a caller assigns null.
		/// </summary>
		private List<string> m_oManagedAccessoryCodeList = new List<string>();
        private List<LineItemManagedAccessoryInformation> m_oManagedAccessoryInformationList = new List<LineItemManagedAccessoryInformation>();
		private string m_sLineItemExtraField3 = "";
		private string m_sLineItemExtraField4 = "";
		private string m_sCustomColorType = "";

        private List<clsBrokenOutDescription> m_oBrokenOutDescriptionList;
		private string m_sCommentRoomField;
        /// <summary>
        /// Becomes true when CommentRoomField receives a value that differs from the current one.
        /// Apart from the constructor, only the CommentRoomFieldEdited setter clears it.
        /// </summary>
        private bool m_CommentRoomFieldEdited;
	    private string m_sShippingBranchName;
	    private string m_sManufacturingBranchName;
        private CanceledStatus m_eCancelledStatus;
        private bool bSentToBackendSystem;
        private clsNameValueList m_oSharedCustomAppData;

        private bool m_bForCopy;
        #endregion

        /// <summary>
        /// Creates every collection the Add* methods and the geometry queries write into or read,
        /// then sets defaults: both taxable flags and Commissionable true, with their locks off,
        /// line-number generation and SendToManufacturing on, strings empty and charges zero.
        /// PropertyBag, WrappingQuestionGroups, the two warranty lists, AvailableDiscounts,
        /// AvailableDiscountInfos, AvailablePromotions and ConfigNameValues stay null until
        /// assigned, so code reading them must expect null.
        /// </summary>
        public VSACommon()
		{
			gID = Guid.NewGuid();
            m_alChildren = new CommonList();
			boms = new BOMGroupList();
			oMultiLevelBOM = new MultilevelBomList();
			alAdditionalLines = new CommonList();
			alAdditionalLinesIDs = new ArrayList();
			m_alAdditionalLinesOriginal = new CommonList();
            pricingmodifiers = new PricingModifierList();
            m_oCustomerPricingModifiers = new PricingModifierList();
            m_oCostModifiers = new PricingModifierList();
            m_oCustomerDiscountableMods = new PricingModifierList();
            discountcodes = new DiscountCodeList();
            discounts = new ArrayList();
			limitationerrors = new LimitationList();
			alCustomFieldCollection = new clsNameValueLists();
            m_PricingHistory = new PricingHistoryList();            
			windowSets = new WindowSetList();
			// The handler subscribed here makes every windowset added to this list register this
			// line item with the windowset's ParentCommon. A list installed later through the
			// WindowSets setter does not carry this subscription.
			windowSets.WindowSetAdded +=new WindowSetList.OnWindowSetAddedHandler(OnWindowsetAdded);
			windows = new WindowList();
			mulls = new MullList();
			opc = new PrimeContainer();
			alLineColors = new ArrayList();
			alDiscreteItems = new DiscreteProductList();
			sCategoryCode = "";
			iGlassCount = 0;
            fPackingCharge = 0;
            m_dDealerShippingCharge = 0;
            m_dDealerHandlingCharge = 0;
            m_dDealerMiscCharge = 0;
			m_fExtraLineQuantity = 1.0f;
			sarSpecialFunctions = null;
            m_bCustomerTaxable = true;
            m_bDealerTaxable = true;
            m_bCustomerTaxableLocked = false;
            m_bDealerTaxableLocked = false;
            m_bCommissionable = true;
			m_bGenerateLineNumber = true;
            m_dCurrentCPDealerPrice = 0.0;
            m_bCurrentCPDealerPriceOverride = false;
			sOverAllUnitSize = "";
			m_sOverallRO = "";
			sUValue = "";
			sDPRating = "";
			sSolarHeatGain = "";
			m_bShippable = false;
			sVisibleLightTransmittance = "";
			sSeries = "";
			sFamily = "";
			sUnitType = "";
			sCategory1 = "";
			sCategory2 = "";
			sCategory3 = "";
			sCategory4 = "";
			sCategory5 = "";
			bSendToManufacturing = true;
			fWeight = 0.0f;
			fShippingVolume = 0;
			m_bRunningTopLevelPricing = false;
			sUValue2 = "";
			sSolarHeatGain2 = "";
			sVisibleLightTransmittance2 = "";
			// FinishFacilityIdentifier returns this "0" until the FinishFacility setter resolves a
			// workcenter branch.
			gFinishFacilityID = "0";
			bUserSelectedCustomProcess = false;
			bCustomProcessApproved = false;
			bCustomProcessComplete = false;
			sWarehouseLocation = "";
			m_oExtraFields = new clsNameValueList();
			alEmailMessages = new EmailMessageList();
			m_fRotationAngle = 0;
            m_bRapidResponseAllowed = false;
            m_fMaximumQty = -1;
            m_bRapidResponseSelected = false;
            m_iRapidResponseReasonId = 0;
            // Writes the backing field directly, so the length check in the PKGeneratedLineID
            // setter does not run for this empty default.
            m_sPKGeneratedLineID = string.Empty;
            m_iSpecialOrderStatusID = 0;
            m_sPKNotes = "";

            m_oInstallable = Installable.NotSet;           
            m_iOSMCount = 0;
            m_dInstallationCharge = 0;

            m_bIsScreen = false;
            m_bIsDoor = false;

            m_bHasPKCustomSetupCharge = false;
            m_sPKCustomSetupChargeName = string.Empty;

            m_bCanHaveServiceCharge = false;
            m_dServiceCharge = 0;

            m_oBrokenOutDescriptionList = new List<clsBrokenOutDescription>();

            m_sCommentRoomField = "";
            m_CommentRoomFieldEdited = false;

            // PerformanceRatingValues and the other auto-properties below start as empty lists or
            // strings so callers can read them without a null check.
            PerformanceRatingValues = new PerformanceRatingValueList();

            SpecialOrderBOM = string.Empty;

            AppliedPromotions = new AppliedPromotionList();

            EDIString = string.Empty;

            // Starts true, and nothing in this class changes it afterwards.
            PricingComplete = true;

            m_oSharedCustomAppData = new clsNameValueList();
        }

        public override bool PricingComplete { get; set; }

		public override bool NeedsCustomColor
		{
			get
			{
				return m_bNeedsCustomColor;
			}

			set
			{
				m_bNeedsCustomColor = value;
			}
		}

        /// <summary>
        /// The setter rejects IDs longer than m_iPKGeneratedLineIDLength. For example, a
        /// 25-character ID throws with a message reporting length 25 and maximum 20.
        /// </summary>
        public sealed override string PKGeneratedLineID
        {
            get { return m_sPKGeneratedLineID; }

            set
            {
                m_sPKGeneratedLineID = value;
                if (m_sPKGeneratedLineID.Length > m_iPKGeneratedLineIDLength)
                {
                    throw new Exception("PKGeneratedLineID has an invalid length. Length is " + m_sPKGeneratedLineID.Length.ToString() + ". Max Length is " + m_iPKGeneratedLineIDLength.ToString() + ".");
                }
            }
        }

        public sealed override PerformanceRatingValueList PerformanceRatingValues { get; set; }

        /// <summary>
        /// Empty hook. PerformanceRatingValues keeps the empty list from the constructor unless a
        /// subclass or a caller replaces it.
        /// </summary>
        public override void GeneratePerformanceRatingValues(PerformanceRatingDefinitionList Definitions)
        {
        }

		public override string CustomColorType
		{
			get
			{
				return m_sCustomColorType;
			}

			set
			{
				m_sCustomColorType = value;
			}
		}

        /// <summary>
        /// The attribute is marked as an error, so any code that references this property fails to
        /// compile. At run time the getter returns true and assignments are discarded.
        /// </summary>
        [Obsolete("Calnovio systems always use the FENMERO schema 3", true)]
        public sealed override bool UseFENMEROSchema
        {
            get
            {
                return true;
            }

            set
            {
                //nothing
            }
        }
		public sealed override string ManufacturingBranchName
		{
		    get 
            { 
                return m_sManufacturingBranchName; 
            }
	        set
	        {
                m_sManufacturingBranchName = value; 
	        }
		}

        public sealed override string ShippingBranchName
		{
		    get { return m_sShippingBranchName; }
		    set { m_sShippingBranchName = value; }
		}

        public sealed override Guid ID
		{
			get{return gID;}
			set{gID = value;}
		}

        /// <summary>
        /// The setter casts the incoming object to ParadigmPlusAppConfig, so assigning an object of
        /// any other type throws InvalidCastException, while null clears the field.
        /// ParadigmPlusAppConfigTyped returns the same field already typed.
        /// </summary>
        public sealed override object ParadigmPlusAppConfig 
        {
            get { return m_oParadigmPlusAppConfig; }
            set
            {
                if (value != null) m_oParadigmPlusAppConfig = (ParadigmPlusAppConfig)value;
                else               m_oParadigmPlusAppConfig = null;
            }
        }
        public sealed override ParadigmPlusAppConfig ParadigmPlusAppConfigTyped { get { return m_oParadigmPlusAppConfig; } }
        public sealed override bool GenerateLineNumber { get { return m_bGenerateLineNumber; } set { m_bGenerateLineNumber = value; } }
        public sealed override CommonList Children { get { return m_alChildren; } set { m_alChildren = value; } }
        /// <summary>
        /// GetCommonObject sets this on each child it creates, pointing back to the line item that
        /// made it.
        /// </summary>
        public sealed override MIREVELCommon ParentCommon { get { return m_oParentCommon; } set { m_oParentCommon = value; } }
        public sealed override CommonList AdditionalLines { get { return alAdditionalLines; } set { alAdditionalLines = value; } }
        public sealed override CommonList AdditionalLinesOriginal { get { return m_alAdditionalLinesOriginal; } set { m_alAdditionalLinesOriginal = value; } }
        public sealed override string BOMXML { get { return m_sBOMXML; } set { m_sBOMXML = value; } }

        /// <summary>
        /// The setter also pushes the price onto the line's window when there is exactly one. With
        /// zero or several windows, only this object's value changes.
        /// </summary>
        public sealed override double CurrentCPDealerPrice 
        { 
            get 
            { 
                return m_dCurrentCPDealerPrice; 
            } 
            set 
            { 
                m_dCurrentCPDealerPrice = value;
                if (Windows.Count == 1)
                    windows[0].CurrentCPDealerPrice = value;
            }
        }

        /// <summary>
        /// Follows the same one-window mirroring rule as CurrentCPDealerPrice, so the override flag
        /// and the price reach the window together when both are set.
        /// </summary>
        public sealed override bool CurrentCPDealerPriceOverride 
        { 
            get 
            { 
                return m_bCurrentCPDealerPriceOverride; 
            } 
            set 
            { 
                m_bCurrentCPDealerPriceOverride = value;
                if (Windows.Count == 1)
                    windows[0].CurrentCPDealerPriceOverride = value;
            }
        }

        public sealed override bool RunningTopLevelPricing { get { return m_bRunningTopLevelPricing; } set { m_bRunningTopLevelPricing = value; } }

        public sealed override ArrayList AdditionalLinesIDs { get { return alAdditionalLinesIDs; } set { alAdditionalLinesIDs = value; } }
        /// <summary>
        /// Asks the data access for a new common object, makes this line its parent and, if stored
        /// IDs remain, gives it the first one and removes that ID from the queue. Example: with [A,
        /// B] queued, the first call yields a child with ID A and leaves [B], the second yields B,
        /// and a third keeps whatever ID the data access produced.
        /// </summary>
        public sealed override MIREVELCommon GetCommonObject()
		{
			MIREVELCommon CommonTemp = (MIREVELCommon)odataaccess.GetCommonObject();
			CommonTemp.ParentCommon = this;

			if(alAdditionalLinesIDs.Count > 0)
			{
				// The cast expects the queue to hold boxed Guids; an entry of any other type
				// throws InvalidCastException here.
				CommonTemp.ID = (Guid)alAdditionalLinesIDs[0];
				alAdditionalLinesIDs.Remove(CommonTemp.ID);
			}
			return CommonTemp;
		}

		public override void CreateExtraLines(){}
		public override string Series { get { return sSeries; } set { sSeries = value; } }
		public override string Family { get { return sFamily; } set { sFamily = value; } }

		/// <summary>
		/// Returns the empty string for any name, and the SpecialFunctions array is not consulted.
		/// </summary>
		public override string SpecialFunction(string Name)
		{
			return "";
		}

		public override string[] SpecialFunctions { get { return sarSpecialFunctions; } set { sarSpecialFunctions = value; } }

		public override float ShippingVolume { get { return fShippingVolume; } set { fShippingVolume = value; } }
		public override string UnitType { get { return sUnitType; } set { sUnitType = value; } }
		public override bool Shippable { get { return m_bShippable; } set { m_bShippable = value; } }
		public override string Category1 { get { return sCategory1; } set { sCategory1 = value; } }
		public override string Category2 { get { return sCategory2; } set { sCategory2 = value; } }
		public override string Category3 { get { return sCategory3; } set { sCategory3 = value; } }
		public override string Category4 {get { return sCategory4; } set { sCategory4 = value; } }
		public override string Category5 { get { return sCategory5; } set { sCategory5 = value; } }
		public override bool SendToManufacturing { get { return bSendToManufacturing; } set { bSendToManufacturing = value; } }
		public override float Weight { get { return fWeight; } set { fWeight = value; } }

		/// <summary>
		/// Empty validation hook: by default, question dimensions are never rejected.
		/// </summary>
		public override void ValidateQuestionDimensions(){}

		public override void ValidateOutput(){}
    
		public sealed override clsNameValueLists CustomFieldCollection { get { return alCustomFieldCollection; } set { alCustomFieldCollection = value; } }
        public sealed override int ClientStockUnitID { get; set; }
		public sealed override ParadigmPerformanceList paradigmPerformanceList { get { return ppl; } set { ppl = value; } }
		public sealed override Hashtable PropertyBag {	get { return m_ahPropertyBag; } set { m_ahPropertyBag = value; } }
        public sealed override bool RemoteMode { get; set; }
		public sealed override bool DebugMode { get { return bDebugMode; } set { bDebugMode = value; } }

        public sealed override bool SentToBackendSystem { get { return bSentToBackendSystem; } set { bSentToBackendSystem = value; } }

        /// <summary>
        /// Grants an action when a direct child of the root element has exactly the Action name and
        /// carries a value attribute equal to "true" or "1". Example: for &lt;sec&gt;&lt;Edit
        /// value="1"/&gt;&lt;/sec&gt;, ValidateSecurity("Edit") returns true, while "edit" or
        /// value="yes" returns false. A null or empty security string returns false.
        /// </summary>
        public sealed override bool ValidateSecurity(string Action)
		{
#region Trace            
			// add debug trace
			InterfaceTraceHelper.AddDebugTrace(this, m_cTracePrefix + "ValidateSecurity");
#endregion Trace
			bool bValidAccess = false;

			XmlDocument oDoc = new XmlDocument();
			// Clearing the resolver stops LoadXml from fetching external DTDs or entities that the
			// security text refers to.
			oDoc.XmlResolver = null;
			
			if (sUserSecurityXML != null && sUserSecurityXML.Length > 0)
			{
				// Malformed XML makes LoadXml throw an XmlException, which passes straight to the
				// caller instead of producing false.
				oDoc.LoadXml(sUserSecurityXML);

				XmlNode oRoot = oDoc.DocumentElement;

				if (oRoot!=null && oRoot.HasChildNodes)
				{
					oRoot = oRoot.FirstChild;

					// Only siblings at the first level below the root are walked, so an element
					// with the action name nested deeper is ignored. Names and values are compared
					// case-sensitively with string.Equals.
					for(; oRoot!=null; oRoot = oRoot.NextSibling)
					{
						if (oRoot.Name.Equals(Action))
						{
							System.Collections.IEnumerator Attrs = oRoot.Attributes.GetEnumerator();
							Attrs.Reset();

							while (Attrs.MoveNext())
							{
								XmlAttribute oAttr = (XmlAttribute)Attrs.Current;
								if (oAttr.Name.Equals("value"))
								{
									if (oAttr.Value.Equals("true") || oAttr.Value.Equals("1"))
									{
										bValidAccess = true;
										// This break leaves only the attribute loop, so later
										// siblings are still scanned. Because bValidAccess never
										// returns to false, a single granting element is enough
										// even if another element with the same name denies.
										break;
									}
								}
							}
						}
					}
				}
			}
			// add debug trace
			InterfaceTraceHelper.EndDebugTrace(this);

			return bValidAccess;
		}

        public override EmailMessageList EmailMessages { get { return alEmailMessages; } set { alEmailMessages = value; } }
        public override PricingHistoryList PricingHistoryList { get { return m_PricingHistory; } set { m_PricingHistory = value; } }          
		public sealed override string UserSecurityXML { get {return sUserSecurityXML;} set{sUserSecurityXML = value;}}
		public sealed override string SchedulerConnectionString
		{
			get{return m_sSchedulerConnectionString;}
			set{m_sSchedulerConnectionString = value;}
		}
		public override MIREVELLibrary LibraryObject { get { return libraryobject; } set { libraryobject = value; } }
		public override ClientInfo clientInfo { get { return oClientInfo; } set { oClientInfo = value; } }
        /// <summary>
        /// The setter always stores the general list, then tries to keep the typed copy in step.
        /// When the value is some other list type, the cast throws, the exception is swallowed, and
        /// AvailableDiscountInfos keeps its previous list. A null value casts cleanly and clears
        /// both.
        /// </summary>
        public override clsNamefValueList AvailableDiscounts
        {
            get { return m_alDiscounts; }
            set 
            { 
                m_alDiscounts = value; 
                try
                {
                    m_AvailableDiscounts = (DiscountInfoList)value;
                }
                catch (Exception)
                {

                }
            }
        }

	    /// <summary>
	    /// Setting the typed list also sets the general one, so AvailableDiscounts and
	    /// AvailableDiscountInfos return the same object afterwards.
	    /// </summary>
	    public override DiscountInfoList AvailableDiscountInfos
	    {
            get { return m_AvailableDiscounts; }
            set { m_AvailableDiscounts = value; m_alDiscounts = value; }
	    }

	    public override PromotionList AvailablePromotions { get { return m_AvailablePromotions; } set { m_AvailablePromotions = value; } }
        public override WarrantyList WarrantiesAvailable { get { return m_lWarrantiesAvailable; } set { m_lWarrantiesAvailable = value; } }
        public override LineItemWarrantyList WarrantiesAssigned { get { return m_lWarrantiesAssigned; } set { m_lWarrantiesAssigned = value; } }
        public override PrimeContainer oPC { get { return opc; } set { opc = value; } }

        /// <summary>
        /// Picks the drawing container for a section. Null, primary-drawing and section-zero
        /// requests share opc, while every other DrawMeNumber gets its own container, created on
        /// first request and reused after that. Example: sections numbered 2, 3, 2 create two new
        /// containers, and the third call returns the one made for 2.
        /// </summary>
        public override PrimeContainer GetPC(DrawingSection ds)
        {
            if (ds== null || ds.DrawsIntoPrimaryPC || ds.DrawMeNumber == 0)
                return opc;

            // The dictionary is created only when first needed. The capacity of 4 is initial
            // sizing, and it grows past four sections as needed.
            if (m_lPCs == null)
                m_lPCs = new Dictionary<int, PrimeContainer>(4);

            PrimeContainer pc;
            if (!m_lPCs.TryGetValue(ds.DrawMeNumber, out pc))
            {
                pc = new PrimeContainer();
                m_lPCs.Add(ds.DrawMeNumber, pc);
            }
            return pc;
        }

        public override bool UserSelectedCustomProcess { get { return bUserSelectedCustomProcess; } set { bUserSelectedCustomProcess = value; } }
        public override bool CustomProcessApproved { get { return bCustomProcessApproved; } set { bCustomProcessApproved = value; } }
        public override bool CustomProcessComplete { get { return bCustomProcessComplete; } set { bCustomProcessComplete = value; } }
        public override bool CustomProcess { get { return bCustomProcess; } set { bCustomProcess = value; } }
        public override string CustomProcessComment { get { return sCustomProcessComment; } set { sCustomProcessComment = value; } }
        public override ArrayList LineColors { get { return alLineColors; } set { alLineColors = value; } }
        public override void StackingScript() { }
        public override void StackingScriptBeforeLayout(AWindowset Windowset) {} 
        public override void DrawMe() {}
        public override void DrawMe(int DrawSection) { DrawMe(); }
        /// <summary>
        /// A null section uses the plain DrawMe. A primary-drawing section goes through
        /// DrawMe(int), which by default also ends in DrawMe(). A section that draws into its own
        /// container does nothing here, so subclasses must override this overload to draw into
        /// GetPC(ds).
        /// </summary>
        public override void DrawMe(DrawingSection ds)
        {
            if (ds == null)
                DrawMe();
            else if (ds.DrawsIntoPrimaryPC)
                DrawMe(ds.DrawMeNumber);
        }
        public override void Pricing() { }
        public override void CalcLimitations() { }
        public override void CalcMullingLimitations() { }
        [Obsolete("FinishFacilityID should no longer be used. Use FinishFacilityIdentifier instead.")]
        public sealed override Guid FinishFacilityID { get { return Guid.Empty; } }
        public sealed override string FinishFacilityIdentifier { get { return gFinishFacilityID; } }

        /// <summary>
        /// The setter always stores the name. A non-empty name is resolved only when data access
        /// exists and its mode is not None; otherwise FinishFacilityIdentifier keeps its previous
        /// value, "0" on a new object. A resolved workcenter's branch is looked up by its ID and
        /// kept as text.
        /// </summary>
        public sealed override string FinishFacility
        {
            get { return sFinishFacility; }
            set
            {
                sFinishFacility = value;
                if ((sFinishFacility != null) && (sFinishFacility.Length > 0))
                {
                    if ((DataAccess != null) && (DataAccess.DataAccessMode != DataAccessModes.None))
                    {
                        Workstation workCenter = (Workstation)odataaccess.GetWorkstationForMultiLevelBom(sFinishFacility);
                        // An unknown workcenter name raises an exception that includes the name,
                        // and the identifier is then left as it was before.
                        if (workCenter == null)
                            throw new Exception("ERROR (FinishFacility) - can't find workcenter " + sFinishFacility);

                        gFinishFacilityID = Convert.ToString(odataaccess.GetWorkStationBranchV2(workCenter.ID));
                    }
                }
            }
        }

        /// <summary>
        /// The default returns a new empty list, so callers get an empty routing list rather than
        /// null.
        /// </summary>
        public override ArrayList CalculateRoutings(AMullWindowGroup parentMullGroup)
        {
            return new ArrayList();
        }
		/// <summary>
		/// Casts whatever the data access returns: null passes through, and an object of another
		/// type throws InvalidCastException.
		/// </summary>
		public sealed override AWorkCenter GetWorkcenter(string name)
		{
			return (AWorkCenter)odataaccess.GetWorkstation(name);
		}
        public sealed override Workstation GetWorkcenterForMultilevelBom(string name)
        {
            return (Workstation)odataaccess.GetWorkstationForMultiLevelBom(name);
        }

		public override string SolarHeatGain { get { return sSolarHeatGain; } set { sSolarHeatGain = value; } }

		public override string VisibleLightTransmittance { get { return sVisibleLightTransmittance; } set { sVisibleLightTransmittance = value; } }
		public override string SolarHeatGain2 { get { return sSolarHeatGain2; } set { sSolarHeatGain2 = value; } }
		public override string VisibleLightTransmittance2 { get { return sVisibleLightTransmittance2; } set { sVisibleLightTransmittance2 = value; } }
		public override string UValue2 {get {	return sUValue2;}set{sUValue2 = value;}}
        public sealed override MullList Mulls { get { return mulls; } set { mulls = value; } }
        public sealed override WindowSetList WindowSets { get { return windowSets; } set { windowSets = value; } }
        public sealed override LimitationList LimitationErrors { get { return limitationerrors; } set { limitationerrors = value; } }
        public sealed override DiscreteProductList DiscreteItems { get { return alDiscreteItems; } set { alDiscreteItems = value; } }
		public override string OverAllUnitSize { get { return sOverAllUnitSize; } set { sOverAllUnitSize  = value; } }
		public override ConfigNameValue ConfigNameValues { get { return vConfigNameValues; } set { vConfigNameValues = value; } }
		public override clsUser UserObject { get { return oUser; } set { oUser = value; } }
		public override float ExtraLineQuantity { get { return m_fExtraLineQuantity; } set { m_fExtraLineQuantity = value; } }
		public override string UValue { get { return sUValue; } set { sUValue = value; } }
		public override int GlassCount { get { return iGlassCount; } set { iGlassCount = value; } }
		public override string DPRating { get { return sDPRating; } set { sDPRating = value; } }
		public override string AirInfiltration1 { get { return sAirInfiltration1; } set { sAirInfiltration1 = value; } }
		public override string AirInfiltration2 { get { return sAirInfiltration2; } set { sAirInfiltration2 = value; } }

	    public override double PackingCharge { get { return fPackingCharge; } set { fPackingCharge = value; } }

	    public override double DealerShippingCharge { get { return m_dDealerShippingCharge; } set { m_dDealerShippingCharge = value; } }
        public override double DealerHandlingCharge { get { return m_dDealerHandlingCharge; } set { m_dDealerHandlingCharge = value; } }
        public override double DealerMiscCharge { get { return m_dDealerMiscCharge; } set { m_dDealerMiscCharge = value; } }

	    /// <summary>
	    /// Returns the largest BaseLeadTime + window lead time over all windows, each window
	    /// recalculating its lead time just before it is read. Example: base 5 with windows of 3
	    /// and 7 days gives max(8, 12) = 12. The running maximum starts at 0, so a line with no
	    /// windows returns 0 rather than BaseLeadTime, and a negative sum never wins.
	    /// </summary>
	    public override int GetLeadTime(int BaseLeadTime)
		{
#region Trace
			// add debug trace
			InterfaceTraceHelper.AddDebugTrace(this, m_cTracePrefix + "GetLeadTime");
#endregion Trace
			int iLeadTime = 0;
			foreach (AWindow oWindow in windows)
			{
				// Recalculating first ensures the LeadTime compared below reflects the window's
				// current configuration.
				oWindow.CalculateLeadTime();
				if (oWindow.LeadTime + BaseLeadTime > iLeadTime)
					iLeadTime = BaseLeadTime + oWindow.LeadTime;
			}
#region Trace
			// add debug trace
			InterfaceTraceHelper.EndDebugTrace(this);
#endregion Trace
			return iLeadTime;
		}
		/// <summary>
		/// Runs the same scan as GetLeadTime without a base value, returning the largest
		/// PurchasingLeadTime. The result is 0 when there are no windows or when all values are
		/// negative.
		/// </summary>
		public override int GetPurchasingLeadTimeLeadTime()
		{
#region Trace
			// add debug trace
			InterfaceTraceHelper.AddDebugTrace(this, m_cTracePrefix + "GetPurchasingLeadTimeLeadTime");
#endregion Trace
			int iLeadTime = 0;
			foreach (AWindow oWindow in windows)
			{
				oWindow.CalculateLeadTime();
				if (oWindow.PurchasingLeadTime > iLeadTime)
					iLeadTime = oWindow.PurchasingLeadTime;
			}
#region Trace
			// add debug trace
			InterfaceTraceHelper.EndDebugTrace(this);
#endregion Trace
			return iLeadTime;
		}
		/// <summary>
		/// Short forms supply the defaults: segment sorting on, a sort tolerance of 0.02 and no
		/// keyword filter.
		/// </summary>
		public override ArrayList GetOuterLines(ArrayList ListOfWindows){return GetOuterLines(ListOfWindows, true, 0.02f, "");}
		public override ArrayList GetOuterLines(ArrayList ListOfWindows, bool SortSegments, float SortTolerance){return GetOuterLines(ListOfWindows, SortSegments, SortTolerance, "");}
		/// <summary>
		/// Flattens the mixed list into drawing containers: a window adds its own, a windowset adds
		/// one per window, and a window group adds one per window of every windowset. Elements of
		/// other types are skipped. Example: [window, windowset of 3 windows] yields 4 containers.
		/// A non-empty Keyword filters the outer primes, and a null Keyword throws at the Length
		/// check.
		/// </summary>
		public override ArrayList GetOuterLines(ArrayList ListOfWindows, bool SortSegments, float SortTolerance, string Keyword)
		{
			ArrayList allpcs = new ArrayList();
			for (int i=0; i<ListOfWindows.Count;i++)
			{
				if (ListOfWindows[i] is AWindow)
				{
					PrimeContainer pc = ((AWindow)ListOfWindows[i]).oPC;
					allpcs.Add(pc);
				}
				else if (ListOfWindows[i] is AWindowset)
				{
					foreach (AWindow w in ((AWindowset)ListOfWindows[i]).Windows)
					{
						PrimeContainer pc = w.oPC;
						allpcs.Add(pc);
					}
				}
				else if (ListOfWindows[i] is AWindowGroup)
				{
					foreach (AWindowset ws in ((AWindowGroup)ListOfWindows[i]).WindowSets)
					{
						foreach (AWindow w in ws.Windows)
						{
							PrimeContainer pc = w.oPC;
							allpcs.Add(pc);
						}
					}
				}
			}
		
			// This local variable shadows the opc field, so the line's primary container is
			// neither read nor changed here.
			ArrayList opc = new ArrayList();
			if (Keyword.Length > 0)
				opc = PrimeHelper.GetOuterPrimes(allpcs, new ArrayList(new string[] {Keyword}), false, SortSegments, SortTolerance);
			else
				opc = PrimeHelper.GetOuterPrimes(allpcs, false, SortSegments, SortTolerance);

			return opc;
		}

		public sealed override void AddDiscreteItem(Guid ConfiguratorID, string ProductCode, float QTY, bool CalculatePrice, string OrderGroup)
		{
			AddDiscreteItem(ConfiguratorID, ProductCode, QTY, CalculatePrice, OrderGroup, 0);
		}
		public sealed override void AddDiscreteItem(Guid ConfiguratorID, string ProductCode, int QTY, bool CalculatePrice, string OrderGroup)
		{
			AddDiscreteItem(ConfiguratorID, ProductCode, QTY, CalculatePrice, OrderGroup, 0);
		}
		/// <summary>
		/// Builds and appends one DiscreteProduct; this overload and its int twin do the actual
		/// work. The trim is used only for the emptiness test, so " AB " is stored with its spaces.
		/// A null, empty or whitespace-only code throws before anything is added.
		/// </summary>
		public sealed override void AddDiscreteItem(Guid ConfiguratorID, string ProductCode, float QTY, bool CalculatePrice, string OrderGroup, float LineItemQTY)
		{
#region Trace
			// add debug trace
			InterfaceTraceHelper.AddDebugTrace(this, m_cTracePrefix + "AddDiscreteItem");
#endregion Trace
			DiscreteProduct di;
			if ((ProductCode != null) && (ProductCode.Trim().Length > 0))
			{
				di = new DiscreteProduct();
				di.ConfiguratorID = ConfiguratorID;
				di.ProductCode = ProductCode;
				di.CalculatePrice = CalculatePrice;
				di.OrderGroup = OrderGroup;
				di.Qty = QTY;
				di.LineItemQTY = LineItemQTY;
				alDiscreteItems.Add(di);
			}
			else throw new Exception("ProductCode cannot be null or an empty string");
#region Trace
			// add debug trace
			InterfaceTraceHelper.EndDebugTrace(this);
#endregion Trace
		}

		/// <summary>
		/// Fills in an empty order group and forwards to the worker overload.
		/// </summary>
		public sealed override void AddDiscreteItem(Guid ConfiguratorID, string ProductCode, float QTY, bool CalculatePrice, float LineItemQTY)
		{AddDiscreteItem(ConfiguratorID, ProductCode, QTY, CalculatePrice, "", LineItemQTY);}
		/// <summary>
		/// Same work as the float worker except that QTY arrives as an int. The two are kept
		/// separate, so a change to one must be repeated in the other.
		/// </summary>
		public sealed override void AddDiscreteItem(Guid ConfiguratorID, string ProductCode, int QTY, bool CalculatePrice, string OrderGroup, float LineItemQTY)
		{
#region Trace
			// add debug trace
			InterfaceTraceHelper.AddDebugTrace(this, m_cTracePrefix + "AddDiscreteItem");
#endregion Trace
			DiscreteProduct di;
			if ((ProductCode != null) && (ProductCode.Trim().Length > 0))
			{
				di = new DiscreteProduct();
				di.ConfiguratorID = ConfiguratorID;
				di.ProductCode = ProductCode;
				di.CalculatePrice = CalculatePrice;
				di.OrderGroup = OrderGroup;
				di.Qty = QTY;
				di.LineItemQTY = LineItemQTY;
				alDiscreteItems.Add(di);
			}
			else throw new Exception("ProductCode cannot be null or an empty string");
#region Trace
			// add debug trace
			InterfaceTraceHelper.EndDebugTrace(this);
#endregion Trace
		}
		public sealed override void AddDiscreteItem(Guid ConfiguratorID, string ProductCode, int QTY, bool CalculatePrice, float LineItemQTY)
		{AddDiscreteItem(ConfiguratorID, ProductCode, QTY, CalculatePrice, "", LineItemQTY);}
		/// <summary>
		/// Double quantities become floats through Convert.ToSingle, which rounds to the nearest
		/// float; values outside float range become infinity.
		/// </summary>
		public sealed override void AddDiscreteItem(Guid ConfiguratorID, string ProductCode, double QTY, bool CalculatePrice, string OrderGroup, float LineItemQTY)
		{AddDiscreteItem(ConfiguratorID, ProductCode, Convert.ToSingle(QTY), CalculatePrice, OrderGroup, LineItemQTY);}
		public sealed override void AddDiscreteItem(Guid ConfiguratorID, string ProductCode, double QTY, bool CalculatePrice, float LineItemQTY)
		{AddDiscreteItem(ConfiguratorID, ProductCode, Convert.ToSingle(QTY), CalculatePrice, "", LineItemQTY);}
		/// <summary>
		/// Routes through the float overloads, which add an empty order group and a LineItemQTY of
		/// 0. Example: (id, code, 2.5, true) becomes the float 2.5f call, then the call with order
		/// group "", then the worker with line quantity 0.
		/// </summary>
		public sealed override void AddDiscreteItem(Guid ConfiguratorID, string ProductCode, double QTY, bool CalculatePrice, string OrderGroup)
		{AddDiscreteItem(ConfiguratorID, ProductCode, Convert.ToSingle(QTY), CalculatePrice, OrderGroup);}
		public sealed override void AddDiscreteItem(Guid ConfiguratorID, string ProductCode, double QTY, bool CalculatePrice)
		{AddDiscreteItem(ConfiguratorID, ProductCode, Convert.ToSingle(QTY), CalculatePrice);}
		public sealed override void AddDiscreteItem(Guid ConfiguratorID, string ProductCode, float QTY, bool CalculatePrice)
		{AddDiscreteItem(ConfiguratorID, ProductCode, QTY, CalculatePrice, "");}
		public sealed override void AddDiscreteItem(Guid ConfiguratorID, string ProductCode, int QTY, bool CalculatePrice)
		{AddDiscreteItem(ConfiguratorID, ProductCode, QTY, CalculatePrice, "");}
		/// <summary>
		/// Empty hook: by default, no BOM entries are produced.
		/// </summary>
		public override void GenerateBOM(){}

		public override void GenerateDescriptions(){}
		public override string CategoryCode { get { return sCategoryCode; } set { sCategoryCode = value; } }
		public override float ROHeight { get { return fROHeight; } set { fROHeight = value; } }
		public override float ROWidth { get { return fROWidth; } set { fROWidth = value; } }
        public sealed override string OverallRO { get { return m_sOverallRO; } set { m_sOverallRO = value; } }

        /// <summary>
        /// Discounts are hidden by default, and the value is stored as text produced by
        /// float.ToString under the current culture.
        /// </summary>
        public override void AddDiscount(string Name, float Value)                  { AddDiscount(Name, Value, false); }
        public override void AddDiscount(string Name, float Value, bool Visible)    { clsNameValueVisible oDiscount = new clsNameValueVisible(Name, Value.ToString(), Visible); discounts.Add(oDiscount);}
        /// <summary>
        /// This variant passes the formatted value a second time in a later constructor argument,
        /// along with an empty string, 0 and the override type.
        /// </summary>
        public override void AddDiscount(string Name, float Value, bool Visible, PriceModOverrideType OverrideType) { clsNameValueVisible oDiscount = new clsNameValueVisible(Name, Value.ToString(), Visible, false, false, Value.ToString(), string.Empty, 0.0f, OverrideType); discounts.Add(oDiscount); }
        /// <summary>
        /// Delegates to the multi-level BOM list and returns the entry that list creates.
        /// </summary>
        public sealed override MultilevelBom AddMultiLevelBom(string BomName, float BomValue) {    return oMultiLevelBOM.AddMultiLevelBom(BomName, BomValue); }
        public sealed override MultilevelBomList MultiLevelBOM { get { return oMultiLevelBOM; } set { oMultiLevelBOM = value; } }
        public override IDataAccess DataAccess { get { return odataaccess; } set { odataaccess = value; } }
        public override BOMGroupList BOM { get { return boms; } set { boms = value; } }
        public override float BasePrice { get { return baseprice; } set { baseprice = value; } }        
		public override float DealerQuotePrice { get { return m_fDealerQuotePrice; } set { m_fDealerQuotePrice = value; } }
        public override float Tax1 { get { return fTax1; } set { fTax1 = value; } }
        public override float Tax2 { get { return fTax2; } set { fTax2 = value; } }
        public override float Tax3 { get { return fTax3; } set { fTax3 = value; } }
        public override float Tax4 { get { return fTax4; } set { fTax4 = value; } }
        public override float ManufacturerFreight { get { return fManufacturerFreight; } set { fManufacturerFreight = value; } }
		public override PricingModifierList PricingModifiers { get { return pricingmodifiers; } set { pricingmodifiers = value; } }
        public override DateTime PricingDate { get { return m_dtMarkupDate; } set { m_dtMarkupDate = value; } }
        public override DateTime MarkupDate { get { return m_dtMarkupDate; } set { m_dtMarkupDate = value; } }
        public override PricingModifierList CustomerPricingModifiers { get { return m_oCustomerPricingModifiers; } set { m_oCustomerPricingModifiers = value; } }
        public override PricingModifierList CustomerDiscountableAmountMods { get { return m_oCustomerDiscountableMods; } set { m_oCustomerDiscountableMods = value; } }
        public override PricingModifierList CostModifiers { get { return m_oCostModifiers; } set { m_oCostModifiers = value; } }
		public override DiscountCodeList DiscountCodes { get { return discountcodes; } set { discountcodes = value; } }
		public override string LongDescription { get { return sLongDescription; } set { sLongDescription = value; } }
		public override string ShortDescription {	get { return sShortDescription; } set { sShortDescription = value; } }
		public override string LongConfigDescription { get { return sLongConfigDescription; } set { sLongConfigDescription = value; } }
		public override string ShortConfigDescription { get { return sShortConfigDescription; } set { sShortConfigDescription = value; } }
		public override string ProductCode { get { return sProductCode; } set { sProductCode = value; } }
		/// <summary>
		/// Null becomes "" and values longer than 50 characters keep only their first 50. Example:
		/// a 60-character location is stored as characters 1 to 50.
		/// </summary>
		public override string WarehouseLocation { get { return sWarehouseLocation; } set { if (value != null) { if (value.Length>50) sWarehouseLocation = value.Substring(0, 50);else sWarehouseLocation = value;} else sWarehouseLocation = "";} }
        public override clsNameValueList ExtraFields { get { return m_oExtraFields; } set { m_oExtraFields = value; } }
        public override clsNameValueList SharedCustomAppData { get { return m_oSharedCustomAppData; } set { m_oSharedCustomAppData = value; } }
        public override bool ForCopy { get { return m_bForCopy; } set { m_bForCopy = value; } }
		public override float OABrickmouldWidth { get { return m_fOABrickmouldWidth; } set { m_fOABrickmouldWidth = value; } }
		public override float OABrickmouldHeight { get { return m_fOABrickmouldHeight; } set { m_fOABrickmouldHeight = value; } }
        public override float RotationAngle { get { return m_fRotationAngle; } set { m_fRotationAngle = value; } }
        public override ArrayList Discounts { get { return discounts; } set { discounts = value; } }
		public override WindowList Windows { get { return windows; } set { windows = value; } }
		public override QuestionGroupList WrappingQuestionGroups { get { return questionGroups; } set { questionGroups = value; } }
		public override float MaximumQty { get { return m_fMaximumQty; } set { m_fMaximumQty = value; } }     
        public override bool RapidResponseAllowed { get { return m_bRapidResponseAllowed; } set { m_bRapidResponseAllowed = value; } }
        public override int RapidResponseReasonId { get { return m_iRapidResponseReasonId; } set { m_iRapidResponseReasonId = value; } }
        public override bool RapidResponse { get { return m_bRapidResponseSelected; } set { m_bRapidResponseSelected = value; } }
		private string m_sGroupName = "";
        public override string GroupName { get { return m_sGroupName; } set { m_sGroupName = value; } }
        public override int SpecialOrderStatusID { get { return m_iSpecialOrderStatusID; } set { m_iSpecialOrderStatusID = value; } }
        public override string PKNotes { get { return m_sPKNotes; } set { m_sPKNotes = value; } }
        public override Installable Installable { get { return m_oInstallable; } set { m_oInstallable = value; } }
        public override int OSMCount { get { return m_iOSMCount; } set { m_iOSMCount = value; } }
        public override double InstallationCharge { get { return m_dInstallationCharge; } set { m_dInstallationCharge = value; } }
        public override bool IsScreen { get { return m_bIsScreen; } set { m_bIsScreen = value; } }
        public override bool IsDoor { get { return m_bIsDoor; } set { m_bIsDoor = value; } }
        public override bool IsRemake { get; set; }
        public override string OriginalOrderNumber { get; set; }
        public override bool HasPKCustomSetupCharge { get { return m_bHasPKCustomSetupCharge; } set { m_bHasPKCustomSetupCharge = value; } }
        public override string PKCustomSetupChargeName { get { return m_sPKCustomSetupChargeName; } set { m_sPKCustomSetupChargeName = value; } }
        public override bool CanHaveServiceCharge { get { return m_bCanHaveServiceCharge; } set { m_bCanHaveServiceCharge = value; } }
        public override double ServiceCharge { get { return m_dServiceCharge; } set { m_dServiceCharge = value; } }

		public override List<string> ManagedAccessoryCodeList
		{
			get { return m_oManagedAccessoryCodeList; }
			set { m_oManagedAccessoryCodeList = value; }
		}

		public override bool IsManagedAccessory
		{
			get{return m_bIsManagedAccessory;}
			set{m_bIsManagedAccessory = value;}
		}

		public override string LineItemExtraField3
		{
			get{return m_sLineItemExtraField3;}
			set{m_sLineItemExtraField3 = value;}
		}

		public override string LineItemExtraField4
		{
			get{return m_sLineItemExtraField4;}
			set{m_sLineItemExtraField4 = value;}
		}

		public override List<LineItemManagedAccessoryInformation> ManagedAccessoryInformationList
		{
			get { return m_oManagedAccessoryInformationList; }
			set { m_oManagedAccessoryInformationList = value; }
		}

		/// <summary>
		/// Attribute-by-dimension lookups forward to the data access method named LookupDimAttr.
		/// Int codes and groups are converted with ToString, so 12 becomes "12".
		/// </summary>
		public sealed override string LookupAttrDim(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
        {return odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, roundFirst);}

		public sealed override string LookupAttrDim(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment)
        {return odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, roundFirst, bizSegment);}

		public sealed override string LookupAttrDim(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{return odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, roundFirst);}

		public sealed override string LookupAttrDim(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment)
		{return odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, roundFirst, bizSegment);}

		/// <summary>
		/// Creates the group on first use, appends a new item to it and returns that item so
		/// callers can attach multi-level entries. Example: two calls with group "G" produce one
		/// group holding two items.
		/// </summary>
		public sealed override BOMItem AddBomItem(string GroupName, string BomName, string BomValue)
        {
#region Trace
			// add debug trace
			InterfaceTraceHelper.AddDebugTrace(this, m_cTracePrefix + "AddBomItem");
#endregion Trace
			if(boms[GroupName] == null)
				boms.Add(GroupName);
			BOMItem b = new BOMItem(BomName, BomValue);
			boms[GroupName].Add(b);
#region Trace
			// add debug trace
			InterfaceTraceHelper.EndDebugTrace(this);
#endregion Trace
			return b;
		}
		/// <summary>
		/// Attaches a multi-level entry to an item that already exists. When the group or the named
		/// item is missing, it adds nothing and returns null, so AddBomItem must come first.
		/// </summary>
		public sealed override MBOMItem AddMBomItem(string GroupName, string BomName, string Number, float Value)
        {
#region Trace
			// add debug trace
			InterfaceTraceHelper.AddDebugTrace(this, m_cTracePrefix + "AddMBomItem");
#endregion Trace
			MBOMItem mb = null;
			BOMGroup b = boms[GroupName];
			if (b != null)
			{
				BOMItem bm = b[BomName];
				if (bm != null)
				{
					mb = bm.addMBomItem(Number, Value);
				}
			}
#region Trace
			// add debug trace
			InterfaceTraceHelper.EndDebugTrace(this);
#endregion Trace
			return mb;
		}

		/// <summary>
		/// Overloads without a rounding argument either leave rounding to the data access default
		/// or, in the bizSegment forms, pass RoundFirst.None explicitly.
		/// </summary>
		public sealed override string LookupAttrDim(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode)
        {return odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode);}

		public sealed override string LookupAttrDim(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode, string bizSegment)
        {return odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, RoundFirst.None, bizSegment);}

		public sealed override string LookupAttrDim(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode)
		{return odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode);}

		public sealed override string LookupAttrDim(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode, string bizSegment)
		{return odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height,ref ReturnCode, RoundFirst.None, bizSegment);}

        /// <summary>
        /// Dimensional price lookups with string codes forward unchanged. Unlike the RoundFirst
        /// forms below, these three are virtual, so a subclass can override them.
        /// </summary>
        public override float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode)
        {return odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode);}

        public override float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook)
        {return odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook);}
        
        public override float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
		{return odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook, bizSegment);}
        
        /// <summary>
        /// Int-code overloads call the virtual string overloads rather than the data access, so a
        /// subclass override of the string version also handles int calls. This form passes price
        /// book 0.
        /// </summary>
        public sealed override float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode)
		{return LookupPricingDim(Convert.ToString(PriceCode), Convert.ToString(PriceGroup), Width, Height, ref ReturnCode, 0);}
        
        public sealed override float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook)
		{return LookupPricingDim(Convert.ToString(PriceCode), Convert.ToString(PriceGroup), Width, Height, ref ReturnCode, priceBook);}
        
        public sealed override float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
		{return LookupPricingDim(Convert.ToString(PriceCode), Convert.ToString(PriceGroup), Width, Height, ref ReturnCode, priceBook, bizSegment);}

		public sealed override float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{return odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst);}
		public sealed override float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook)
		{return odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst, priceBook);}
		public sealed override float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment)
		{return odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst, priceBook, bizSegment);}
		/// <summary>
		/// Int-code overloads with RoundFirst go straight to the data access, bypassing any
		/// subclass override of the string overloads.
		/// </summary>
		public sealed override float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{return odataaccess.LookupPricingDim(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, roundFirst);}
		public sealed override float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook)
		{return odataaccess.LookupPricingDim(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, roundFirst, priceBook);}
		public sealed override float LookupPricingDim(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment)
		{return odataaccess.LookupPricingDim(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, roundFirst, priceBook, bizSegment);}

        /// <summary>
        /// Price book 0 is used when none is given.
        /// </summary>
        public override float LookupPricingNonDim(string PriceCode, string PriceGroup)
        {return odataaccess.LookupPricingNonDim(PriceCode, PriceGroup, 0);}

        public override float LookupPricingNonDim(string PriceCode, string PriceGroup, int priceBook)
        {return odataaccess.LookupPricingNonDim(PriceCode, PriceGroup, priceBook);}

        public override float LookupPricingNonDim(string PriceCode, string PriceGroup, int priceBook, string bizSegment)
	    {return odataaccess.LookupPricingNonDim(PriceCode, PriceGroup, priceBook, bizSegment);}

        /// <summary>
        /// Like the dimensional int forms, these convert the codes and call the overridable string
        /// overloads.
        /// </summary>
        public sealed override float LookupPricingNonDim(int PriceCode, int PriceGroup)
		{return LookupPricingNonDim(Convert.ToString(PriceCode), Convert.ToString(PriceGroup), 0);}

        public sealed override float LookupPricingNonDim(int PriceCode, int PriceGroup, int priceBook)
		{return LookupPricingNonDim(Convert.ToString(PriceCode), Convert.ToString(PriceGroup), priceBook);}

        public sealed override float LookupPricingNonDim(int PriceCode, int PriceGroup, int priceBook, string bizSegment)
		{return LookupPricingNonDim(Convert.ToString(PriceCode), Convert.ToString(PriceGroup), priceBook, bizSegment);}

        /// <summary>
        /// Attribute-priced lookups follow the same pattern: the short form passes price book 0,
        /// and the int forms convert codes and go through these string overloads.
        /// </summary>
        public override float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2)
        {return odataaccess.LookupPricingAttr(PriceCode, PriceGroup, Attr1, Attr2, 0);}

        public override float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2, int priceBook)
        {return odataaccess.LookupPricingAttr(PriceCode, PriceGroup, Attr1, Attr2, priceBook);}

        public override float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2, int priceBook, string bizSegment)
        {return odataaccess.LookupPricingAttr(PriceCode, PriceGroup, Attr1, Attr2, priceBook, bizSegment);}

        public sealed override float LookupPricingAttr(int PriceCode, int PriceGroup, string Attr1, string Attr2)
		{return LookupPricingAttr(Convert.ToString(PriceCode), Convert.ToString(PriceGroup), Attr1, Attr2, 0);}

        public sealed override float LookupPricingAttr(int PriceCode, int PriceGroup, string Attr1, string Attr2, int priceBook)
		{return LookupPricingAttr(Convert.ToString(PriceCode), Convert.ToString(PriceGroup), Attr1, Attr2, priceBook);}

        public sealed override float LookupPricingAttr(int PriceCode, int PriceGroup, string Attr1, string Attr2, int priceBook, string bizSegment)
		{return LookupPricingAttr(Convert.ToString(PriceCode), Convert.ToString(PriceGroup), Attr1, Attr2, priceBook, bizSegment);}

        /// <summary>
        /// The data access expects the group last, so the arguments are reordered rather than
        /// passed straight through.
        /// </summary>
        public sealed override string LookupAttribute(string Group, string Attr1, string Attr2, string Attr3)
		{return odataaccess.LookupAttribute(Attr1, Attr2, Attr3, Group);}
        public sealed override string LookupAttribute(int Group, string Attr1, string Attr2, string Attr3)
		{return odataaccess.LookupAttribute(Attr1, Attr2, Attr3, Convert.ToString(Group));}

		/// <summary>
		/// Overloads that take Width and Height as strings pass the text to the data access without
		/// parsing it here.
		/// </summary>
		public sealed override float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{return odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst);}
		public sealed override float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook)
		{return odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst, priceBook);}
		public sealed override float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment)
		{return odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst, priceBook, bizSegment);}
		public sealed override float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{return odataaccess.LookupPricingDim(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, roundFirst);}
		public sealed override float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook)
		{return odataaccess.LookupPricingDim(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, roundFirst, priceBook);}
		public sealed override float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment)
		{return odataaccess.LookupPricingDim(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, roundFirst, priceBook, bizSegment);}
		public sealed override float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode)
		{return odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode);}
		public sealed override float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook)
		{return odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook);}
		public sealed override float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
		{return odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook, bizSegment);}
		public sealed override float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode)
		{return odataaccess.LookupPricingDim(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode);}
		public sealed override float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook)
		{return odataaccess.LookupPricingDim(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook);}
		public sealed override float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
		{return odataaccess.LookupPricingDim(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook, bizSegment);}
		public sealed override string LookupAttrDim(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{return odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, roundFirst);}
		public sealed override string LookupAttrDim(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment)
		{return odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, roundFirst, bizSegment);}
		public sealed override string LookupAttrDim(int Code, int Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{return odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, roundFirst);}
		public sealed override string LookupAttrDim(int Code, int Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment)
		{return odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, roundFirst, bizSegment);}
		public sealed override string LookupAttrDim(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode)
		{return odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode);}
		public sealed override string LookupAttrDim(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode, string bizSegment)
		{return odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, RoundFirst.None, bizSegment);}
		public sealed override string LookupAttrDim(int Code, int Group, string Width, string Height, ref PricingReturnCodes ReturnCode)
		{return odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode);}
		public sealed override string LookupAttrDim(int Code, int Group, string Width, string Height, ref PricingReturnCodes ReturnCode, string bizSegment)
		{return odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, RoundFirst.None, bizSegment);}
        /// <summary>
        /// Default visibility differs by overload: (Name, Value) and (Name, Value, Visible) default
        /// to hidden, but (Name, Value, ItemNumber) makes the modifier visible. Example:
        /// AddPricingModifier("X", 5) adds a hidden entry, while AddPricingModifier("X", 5, "I1")
        /// adds a visible one.
        /// </summary>
        public sealed override void AddPricingModifier(string Name, float Value){AddPricingModifier(Name, Value, false);}
        public sealed override void AddPricingModifier(string Name, float Value, bool Visible){AddPricingModifier(Name, Value, Visible, string.Empty);}
        public sealed override void AddPricingModifier(string Name, float Value, string ItemNumber){AddPricingModifier(Name, Value, true, ItemNumber);}
        /// <summary>
        /// The value is stored as text from float.ToString, alongside two false flags and an empty
        /// string.
        /// </summary>
        public sealed override void AddPricingModifier(string Name, float Value, bool Visible, string ItemNumber){clsNameValueVisible oModifier = new clsNameValueVisible(Name, Value.ToString(), Visible, false, false, string.Empty, ItemNumber);pricingmodifiers.Add(oModifier);}
        public sealed override void AddPricingModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity) { clsNameValueVisible oModifier = new clsNameValueVisible(Name, Value.ToString(), Visible, false, false, string.Empty, ItemNumber, Quantity); pricingmodifiers.Add(oModifier); }
        public sealed override void AddPricingModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity, PriceModOverrideType OverrideType) { clsNameValueVisible oModifier = new clsNameValueVisible(Name, Value.ToString(), Visible, false, false, string.Empty, ItemNumber, Quantity, OverrideType); pricingmodifiers.Add(oModifier); }

        /// <summary>
        /// Customer modifiers use the same default-visibility rules as AddPricingModifier but go
        /// into the CustomerPricingModifiers list.
        /// </summary>
        public sealed override void AddCustomerPricingModifier(string Name, float Value){AddCustomerPricingModifier(Name, Value, false);}
        public sealed override void AddCustomerPricingModifier(string Name, float Value, bool Visible){AddCustomerPricingModifier(Name, Value, Visible, String.Empty);}
        public sealed override void AddCustomerPricingModifier(string Name, float Value, string ItemNumber){AddCustomerPricingModifier(Name, Value, true, ItemNumber);}
        public sealed override void AddCustomerPricingModifier(string Name, float Value, bool Visible, string ItemNumber) { clsNameValueVisible oModifier = new clsNameValueVisible(Name, Value.ToString(), Visible, false, false, string.Empty, ItemNumber); m_oCustomerPricingModifiers.Add(oModifier); }
        public sealed override void AddCustomerPricingModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity) { clsNameValueVisible oModifier = new clsNameValueVisible(Name, Value.ToString(), Visible, false, false, string.Empty, ItemNumber, Quantity); m_oCustomerPricingModifiers.Add(oModifier); }
        public sealed override void AddCustomerPricingModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity, PriceModOverrideType OverrideType) { clsNameValueVisible oModifier = new clsNameValueVisible(Name, Value.ToString(), Visible, false, false, string.Empty, ItemNumber, Quantity, OverrideType); m_oCustomerPricingModifiers.Add(oModifier); }

        /// <summary>
        /// Cost modifiers have this single overload, so callers must give visibility, item number
        /// and quantity explicitly.
        /// </summary>
        public sealed override void AddCostModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity) { clsNameValueVisible oModifier = new clsNameValueVisible(Name, Value.ToString(), Visible, false, false, string.Empty, ItemNumber, Quantity); m_oCostModifiers.Add(oModifier); }

        /// <summary>
        /// Discountable-amount modifiers follow the same default-visibility chain and go into
        /// CustomerDiscountableAmountMods.
        /// </summary>
        public sealed override void AddCustomerDiscountableAmountModifier(string Name, float Value){AddCustomerDiscountableAmountModifier(Name, Value, false);}
        public sealed override void AddCustomerDiscountableAmountModifier(string Name, float Value, bool Visible){AddCustomerDiscountableAmountModifier(Name, Value, Visible, String.Empty);}
        public sealed override void AddCustomerDiscountableAmountModifier(string Name, float Value, string ItemNumber) { AddCustomerDiscountableAmountModifier(Name, Value, true, ItemNumber); }
        public sealed override void AddCustomerDiscountableAmountModifier(string Name, float Value, bool Visible, string ItemNumber) { clsNameValueVisible oModifier = new clsNameValueVisible(Name, Value.ToString(), Visible, false, false, string.Empty, ItemNumber); m_oCustomerDiscountableMods.Add(oModifier); }
        public sealed override void AddCustomerDiscountableAmountModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity) { clsNameValueVisible oModifier = new clsNameValueVisible(Name, Value.ToString(), Visible, false, false, String.Empty, ItemNumber, Quantity); m_oCustomerDiscountableMods.Add(oModifier); }
        /// <summary>
        /// Names longer than 50 characters throw with the name in the message; a 50-character name
        /// is accepted. A null name throws NullReferenceException at the length check.
        /// </summary>
        public sealed override void AddDiscountCode(string Name)
        {
            if (Name.Length > 50) throw new Exception("Discount code name (" + Name + ") cannot be longer than 50 characters");
            DiscountCode oDiscountCode = new DiscountCode();
            oDiscountCode.Name = Name;
            discountcodes.Add(oDiscountCode);
        }
		public sealed override float GetGlobalSystemSetting(string Name){return odataaccess.GetGlobalSystemSetting(Name);}
		/// <summary>
		/// Raised by WindowSets when a windowset is added, registering this line item with that
		/// windowset.
		/// </summary>
		private void OnWindowsetAdded(AWindowset w){w.ParentCommon.Add(this);}
		// default behavior of this method is to do nothing and return true
		public override bool GetBrickMouldFromFrame(double Width, double Height, ref double WidthOut, ref double HeightOut){	WidthOut = Width; HeightOut = Height; return true;}
		/// <summary>
		/// Each frame, rough-opening, masonry, sash and glass conversion below copies the input
		/// dimensions unchanged and reports success. Example: 36 x 48 in gives 36 x 48 out.
		/// </summary>
		public override bool GetFrameFromBrickMould(double Width, double Height, ref double WidthOut, ref double HeightOut){	WidthOut = Width; HeightOut = Height; return true;}
		public override bool GetROFromFrame(double Width, double Height, ref double WidthOut, ref double HeightOut){	WidthOut = Width; HeightOut = Height; return true;}
		public override bool GetFrameFromRO(double Width, double Height, ref double WidthOut, ref double HeightOut){	WidthOut = Width; HeightOut = Height; return true;}
		public override bool GetMasonryFromFrame(double Width, double Height, ref double WidthOut, ref double HeightOut){	WidthOut = Width; HeightOut = Height; return true;}
		public override bool GetMasonryFromRO(double Width, double Height, ref double WidthOut, ref double HeightOut){	WidthOut = Width; HeightOut = Height; return true;}
		public override bool GetROFromMasonry(double Width, double Height, ref double WidthOut, ref double HeightOut){	WidthOut = Width; HeightOut = Height; return true;}
		public override bool GetFrameFromMasonry(double Width, double Height, ref double WidthOut, ref double HeightOut){	WidthOut = Width; HeightOut = Height; return true;}
		public override bool GetSashOpeningFromFrame(double Width, double Height, ref double WidthOut, ref double HeightOut){	WidthOut = Width; HeightOut = Height; return true;}
		public override bool GetFrameFromSashOpening(double Width, double Height, ref double WidthOut, ref double HeightOut){	WidthOut = Width; HeightOut = Height; return true;}
		public override bool GetGlassFromFrame(double Width, double Height, ref double WidthOut, ref double HeightOut){	WidthOut = Width; HeightOut = Height; return true;}
		public override bool GetFrameFromGlass(double Width, double Height, ref double WidthOut, ref double HeightOut){	WidthOut = Width; HeightOut = Height; return true;}
		public override bool GetTipToTipFromFrame(DimensionList inputDimensions, DimensionList outputDimensions, TipToTipTypes TipToTipType, AWindowset windowset)
		{
			// The input is cast to ZALDETIAArrayList3 to read its count. The output list must have
			// at least as many entries, or the indexer will fail. The identity copy is the default
			// with no tip-to-tip adjustment.
			for (int i=0; i<((ZALDETIAArrayList3)inputDimensions).Count; i++)
				outputDimensions[i].Value = inputDimensions[i].Value;
			return true;
		}

		/// <summary>
		/// Copies the dimensions in the reverse direction. As in GetTipToTipFromFrame, the output
		/// list must have at least as many entries as the input.
		/// </summary>
		public override bool GetFrameFromTipToTip(DimensionList inputDimensions, DimensionList outputDimensions, TipToTipTypes TipToTipType, AWindowset windowset)
		{
			for (int i=0; i<((ZALDETIAArrayList3)inputDimensions).Count; i++)
				outputDimensions[i].Value = inputDimensions[i].Value;
			return true;
		}
		/// <summary>
		/// Picks a window and returns its visual indicator. It starts with the first window and
		/// switches only to a window that is both higher and further left, with strictly smaller
		/// StartY and StartX. Example: for windows at (x 0, y 10) and (x 5, y 0), the second is
		/// higher but not further left, so the first is kept. No windows gives null.
		/// </summary>
		public override string GetVisualIndicator()
		{
			AWindow oFirstWindow = null;

			foreach (AWindow oWindow in Windows)
			{
				// set object to initial value
				if (oFirstWindow == null)
					oFirstWindow = oWindow;

				// move backwards through the least inclusive loop
				// --> windows
				if (oWindow.StartY < oFirstWindow.StartY && 
					oWindow.StartX < oFirstWindow.StartX)
					oFirstWindow = oWindow;
			}

			if (oFirstWindow == null) return null;
			return oFirstWindow.VisualIndicator;
		}
		public override void AfterConfigurationLoaded(){}
		/// <summary>
		/// Fills the design-pressure ratings from the first stored test result whose questions
		/// match this line's answers. The ref arguments are written only when a match is found, so
		/// callers must preset them.
		/// </summary>
		public override void CalculateDPRatings(ref float DPNegative, ref float DPPostive)
		{
#region Trace
			// add debug trace
			InterfaceTraceHelper.AddDebugTrace(this, m_cTracePrefix + "CalculateDPRatings");
#endregion Trace
			// Only a line with exactly one windowset is rated; with none or several, the ratings
			// are left untouched.
			if (WindowSets.Count == 1)
			{
				// get all results with matching OverallSize and matching QuestionsAndAnswers
				int iWSID = WindowSets[0].WSID;
				// Candidates come from the data access by windowset ID and the overall size from
				// GetWidth and GetHeight, and they are checked in the order returned.
				foreach (Result oResult in odataaccess.GetResults(iWSID, GetWidth(), GetHeight()))
				{
					// Every configuration must match, including whether or not each ws has unique question values
					if (oResult.WindowQuestions.Count > 0)
					{
						// bMatch works as a mismatch flag: it turns true as soon as one question
						// disagrees, so !bMatch below means the result fits. A result with no
						// window questions is skipped entirely.
						bool bMatch = false;
						AWindowset oWS = WindowSets[0];
						foreach (Question oQuestion in oResult.WindowsetQuestions)
						{
							// look for a matching layout question (based on question ID, and question value)
							// --> if one isn't found, this result doesn't match!  
							//  --> keep checking window questions
							bool bLayoutMatch = false;
							// If the windowset has no layout question with the same ID,
							// bLayoutMatch stays false and the result is rejected. Question types
							// other than the four handled also never match.
							foreach (Question oLayQuestion in oWS.LayoutQuestions)
							{
								if (oQuestion.QuestionID == oLayQuestion.QuestionID)
								{
									//match question type
									switch(oLayQuestion.QuestionType)
									{
										case QuestionTypes.FreeNumeric:
											if (oQuestion.CurrentFloatValue == oLayQuestion.CurrentFloatValue)
												bLayoutMatch = true;
											break;
										case QuestionTypes.FreeText:
											if (oQuestion.CurrentStringValue == oLayQuestion.CurrentStringValue)
												bLayoutMatch = true;
											break;
										case QuestionTypes.MultiChoiceNumeric:
										case QuestionTypes.MultiChoiceText:
											// A multi-choice question matches when any answer
											// listed on the result has the ID of the selected
											// answer, so one result can accept several answers.
											if (oLayQuestion.CurrentAnswer != null)
												foreach (Answer oAnswer in oQuestion.Answers)
													if (oAnswer.ID == oLayQuestion.CurrentAnswer.ID)
														bLayoutMatch = true;
											break;
									}
									// Stops at the first layout question with the same ID, matched
									// or not.
									break;
								}
							} // look through matching layout questions
							if (!bLayoutMatch) // found an unmatched layout question value!
							{
								bMatch = true;
								break;  // don't need to look through the rest of them
							}
						}
						// look through matching count window questions
						if (!bMatch)
						{
							// Every window must satisfy every window question in the result, and
							// each question is searched for across all of the window's question
							// groups.
							foreach (AWindow oWindow in windows)
								#region Don't really care about window Q's for DP Calcs; Pressure is Global
								foreach (Question oQuestion in oResult.WindowQuestions)
								{
									bool bWindowMatch = false;
									foreach (QuestionGroup oGroup in oWindow.QuestionGroups)
									foreach (Question oWQuestion in oGroup.Questions)
									{
										if (oQuestion.QuestionID == oWQuestion.QuestionID)
										{
											//match question type
											switch(oWQuestion.QuestionType)
											{
												case QuestionTypes.FreeNumeric:
													if (oQuestion.CurrentFloatValue == oWQuestion.CurrentFloatValue)
														bWindowMatch = true;
													break;
												case QuestionTypes.FreeText:
													if (oQuestion.CurrentStringValue == oWQuestion.CurrentStringValue)
														bWindowMatch = true;
													break;
												case QuestionTypes.MultiChoiceNumeric:
												case QuestionTypes.MultiChoiceText:
													if (oWQuestion.CurrentAnswer != null)
														foreach (Answer oAnswer in oQuestion.Answers)
															if (oAnswer.ID == oWQuestion.CurrentAnswer.ID)
																bWindowMatch = true;
													break;
											}
											// This break leaves only the current group's question
											// loop, so later groups are still searched. Once
											// bWindowMatch is true, it is never reset.
											break;
										}
									} // look through matching window questions
									if (!bWindowMatch) // found an unmatched window question value!
									{
										bMatch = true;
										break;  // don't need to look through the rest of them
									}
								} // for each count question
							#endregion
						}
						// The first fitting result supplies the ratings and the search ends, even
						// if later results would also match.
						if (!bMatch) // found a match!
						{
							DPNegative = oResult.DPNegative;
							DPPostive = oResult.DPPositive;
							break;  // done looking for matching configs, if there was more than one, oh well...
						}
					}
				} // for each result
			}
#region Trace
			// add debug trace
			InterfaceTraceHelper.EndDebugTrace(this);
#endregion Trace
		}

		/// <summary>
		/// Best-fit price lookups forward to the data access; int codes and groups are converted
		/// with ToString.
		/// </summary>
		public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode)
		{return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode);}
		public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook)
		{return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook);}
		public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
	    {return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook, bizSegment);}
		public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode)
		{return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode);}
		public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook)
		{return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook);}
		public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
		{return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook, bizSegment);}
		public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode);}
		public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook)
		{return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook);}
		public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment)
		{return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook, bizSegment);}
		public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode);}
		public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook)
		{return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook);}
		public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment)
		{return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook, bizSegment);}
		public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode);}
		public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook)
		{return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook);}
		public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment)
		{return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook, bizSegment);}
		public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode);}
		public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook)
		{return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook);}
		public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, int priceBook, string bizSegment)
		{return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook, bizSegment);}
		public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode)
		{return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode);}
		public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook)
		{return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook);}
		public override float LookupPricingDimBestFit(string PriceCode, string PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
		{return odataaccess.LookupPricingDimBestFit(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook, bizSegment);}
		public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode)
		{return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode);}
		public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook)
		{return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook);}
		public override float LookupPricingDimBestFit(int PriceCode, int PriceGroup, string Width, string Height, ref PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
		{return odataaccess.LookupPricingDimBestFit(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook, bizSegment);}
		/// <summary>
		/// Best-fit attribute lookups forward to LookupDimAttrBestFit, passing bizSegment on where
		/// given.
		/// </summary>
		public override string LookupAttrDimBestFit(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{return odataaccess.LookupDimAttrBestFit(Code, Group, Width, Height, ref ReturnCode);}
		public override string LookupAttrDimBestFit(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment)
		{return odataaccess.LookupDimAttrBestFit(Code, Group, Width, Height, ref ReturnCode, bizSegment);}
		public override string LookupAttrDimBestFit(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode);}
		public override string LookupAttrDimBestFit(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment)
		{return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, bizSegment);}
		public override string LookupAttrDimBestFit(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode)
		{return odataaccess.LookupDimAttrBestFit(Code, Group, Width, Height, ref ReturnCode);}
		public override string LookupAttrDimBestFit(string Code, string Group, float Width, float Height, ref PricingReturnCodes ReturnCode, string bizSegment)
		{return odataaccess.LookupDimAttrBestFit(Code, Group, Width, Height, ref ReturnCode, bizSegment);}
		public override string LookupAttrDimBestFit(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode)
		{return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode);}
		public override string LookupAttrDimBestFit(int Code, int Group, float Width, float Height, ref PricingReturnCodes ReturnCode, string bizSegment)
		{return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, bizSegment);}
		public override string LookupAttrDimBestFit(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{return odataaccess.LookupDimAttrBestFit(Code, Group, Width, Height, ref ReturnCode);}
		public override string LookupAttrDimBestFit(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment)
		{return odataaccess.LookupDimAttrBestFit(Code, Group, Width, Height, ref ReturnCode, bizSegment);}
		public override string LookupAttrDimBestFit(int Code, int Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst)
		{return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode);}
		public override string LookupAttrDimBestFit(int Code, int Group, string Width, string Height, ref PricingReturnCodes ReturnCode, RoundFirst roundFirst, string bizSegment)
		{return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, bizSegment);}
		public override string LookupAttrDimBestFit(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode)
		{return odataaccess.LookupDimAttrBestFit(Code, Group, Width, Height, ref ReturnCode);}
		public override string LookupAttrDimBestFit(string Code, string Group, string Width, string Height, ref PricingReturnCodes ReturnCode, string bizSegment)
		{return odataaccess.LookupDimAttrBestFit(Code, Group, Width, Height, ref ReturnCode, bizSegment);}
		public override string LookupAttrDimBestFit(int Code, int Group, string Width, string Height, ref PricingReturnCodes ReturnCode)
		{return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode);}
		public override string LookupAttrDimBestFit(int Code, int Group, string Width, string Height, ref PricingReturnCodes ReturnCode, string bizSegment)
		{return odataaccess.LookupDimAttrBestFit(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, bizSegment);}


		/// <summary>
		/// Width is the span from the leftmost StartX to the furthest StartX + Width over all
		/// windows and mulls. Example: a window at x 10, width 30 and a mull at x 40, width 2 give
		/// 42 - 10 = 32.
		/// </summary>
		public override float GetWidth()
		{
			float left = Single.MaxValue;
			float right = Single.MinValue;
			foreach (AWindow Window in Windows)
			{
				if (Window.StartX<left)
					left = Window.StartX;
				float Width = Window.StartX + Window.Width;
				if (Width > right)
					right = Width;
			}
			foreach (Mull Mull in Mulls)
			{
				if (Mull.StartX < left)
					left = Mull.StartX;
				float Width = Mull.StartX + Mull.Width;
				if (Width > right)
					right = Width;
			}

			// left still holds Single.MaxValue only when there are no windows or mulls, and then
			// the width is 0.
			if (Math.Abs(left-Single.MaxValue)<float.Epsilon)
				return 0;
			else
				return right-left;
		}
		/// <summary>
		/// Height uses the same extent rule on StartY and Height. Example: windows at y 0, height
		/// 24 and y 25, height 24 give 49, and an empty line gives 0.
		/// </summary>
		public override float GetHeight()
		{
			float top = Single.MaxValue;
			float bottom = Single.MinValue;
			foreach (AWindow Window in Windows)
			{
				if (Window.StartY<top)
					top = Window.StartY;
				float Height0 = Window.StartY + Window.Height;
				if (Height0 > bottom)
					bottom = Height0;
			}
			foreach (Mull Mull in Mulls)
			{
				if (Mull.StartY < top)
					top = Mull.StartY;
				float Height0 = Mull.StartY + Mull.Height;
				if (Height0 > bottom)
					bottom = Height0;
			}

			if (Math.Abs(top-Single.MaxValue) < float.Epsilon)
				return 0;
			else
				return bottom-top;
		}
        
        public override List<clsBrokenOutDescription> BrokenOutDescriptions{get{return m_oBrokenOutDescriptionList;} set{m_oBrokenOutDescriptionList = value;}}

		/// <summary>
		/// Assigning the current value changes nothing, so the edited flag stays false unless the
		/// text really changes.
		/// </summary>
		public override string CommentRoomField
		{
			get
			{
				return m_sCommentRoomField;
			}

			set
			{
				if(m_sCommentRoomField != value)
				{
					m_sCommentRoomField = value;
					m_CommentRoomFieldEdited = true;
				}				
			}
		}
        public sealed override bool CommentRoomFieldEdited
        {
            get{return m_CommentRoomFieldEdited;}
            set{m_CommentRoomFieldEdited = value;}
        }

        public sealed override bool DealerTaxable { get { return m_bDealerTaxable; } set { m_bDealerTaxable = value; } }
        public sealed override bool CustomerTaxable { get { return m_bCustomerTaxable; } set { m_bCustomerTaxable = value; } }
        public sealed override bool DealerTaxableLocked { get { return m_bDealerTaxableLocked; } set { m_bDealerTaxableLocked = value; } }
        public sealed override bool CustomerTaxableLocked { get { return m_bCustomerTaxableLocked; } set { m_bCustomerTaxableLocked = value; } }
        public sealed override bool Commissionable { get { return m_bCommissionable; } set { m_bCommissionable = value; } }
        public sealed override string SpecialOrderBOM { get; set; }

        public sealed override CanceledStatus Cancelled { get { return m_eCancelledStatus; } set { m_eCancelledStatus = value; } }

        public sealed override bool PKPreFinished { get; set; }

        public sealed override AppliedPromotionList AppliedPromotions { get; set; }
        
        public override string EDIString { get; set; }
        
        /// <summary>
        /// Delegates to the static form using this line item.
        /// </summary>
        public override AWindowGroup GetWindowGroup()
        {
            return GetWindowGroup(this);
        }

        public sealed override bool PKExtendedInstallWarranty { get; set; }

	    /// <summary>
	    /// Finds the window group through the first windowset or, when there is none, the parent
	    /// windowset of the first window. It returns null for a null common object, an empty line,
	    /// or a windowset with no parent group.
	    /// </summary>
	    public static AWindowGroup GetWindowGroup(MIREVELCommon CommonMullGroup)
	    {
	        AWindowGroup groupObject = null;
	        if (CommonMullGroup != null)
	        {
		        AWindowset windowsetObject = null;
		        if (CommonMullGroup.WindowSets.Count != 0)
		        {
			        windowsetObject = CommonMullGroup.WindowSets[0];
		        }
		        else if (CommonMullGroup.Windows.Count != 0)
		        {
			        windowsetObject = CommonMullGroup.Windows[0].ParentWindowset;
		        }
		        if (windowsetObject != null)
		        {
			        groupObject = windowsetObject.ParentWindowGroup;
		        }
	        }
	        return groupObject;
	    }


	    #region Trace
		/// <summary>
		/// Prepended to method names in trace entries, for example "Common - AddBomItem".
		/// </summary>
		private const string m_cTracePrefix = "Common - ";
		#endregion Trace
	}
}
