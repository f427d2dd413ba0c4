using System;
using System.Xml;
using ZALDETIA.CommonLibrary.NameValue;

namespace WeltaRia
{
	public class clsGrillePattern : AGrillePattern
	{
		private const int SerializationVersion = 1;

		private bool bCurrentlyInDEC;
		private AGrilleApp grilleapp;
		private AGrilleEngine grilleengine;
		private bool bDebugMode;
		private ZALDETIA.CommonLibrary.ParadigmPerformanceList ppl;
		private GrilleBarList grillebars, grillebarsoriginal;
		private GlassList glglass;
		private int iGPI;
		private AWindow oWindow;
		private ConfigNameValue vConfigNameValues;
		private ZALDETIA.User.clsUser oUser;
		private MIREVELLibrary libraryobject;
		private int iOrder;
		private bool bCustomGrilleBar;
		private ZALDETIA.CommonLibrary.ZALDETIAArrayList alIntersectionSegments;
		private System.Collections.Hashtable m_ahPropertyBag;
		private string m_sHelpImage, m_sHelpDescription;
		private ZALDETIA.CommonLibrary.MultilevelBomList oMultiLevelBOM;
		private WeltaRia.Data.IDataAccess odataaccess;
		private QuestionList questions;
		private bool bVisible, m_DefaultVisible;
		private System.Collections.ArrayList alTruncationHistory;

		private ZALDETIA.CommonLibrary.ZALDETIAArrayList trackChangeOrigQuestions;
		private bool inTrackChangeQuestion;

		private string sDisplayName, sBackendName; //DisplayName is the Name that is displayed in the GUI. BackendName should be used in code for looking up the pattern (in case a client changes the DisplayName).
		private int iParentGrillePatternID;
		private bool bIsStandardPattern;
		private System.Guid gID;
		private string sMoniker;

		private DorroTo.RenderControl.Primes.PrimeContainer opc;
		private System.Collections.Generic.Dictionary<int, DorroTo.RenderControl.Primes.PrimeContainer> m_lPCs;

		private BOMGroupList boms;
		private PricingModifierList pricingmodifiers;
		private PricingModifierList m_oCostModifiers;
		private ZALDETIA.CommonLibrary.ProductGroups.clsProductGroup m_oActiveProductGroup;
		private float baseprice;
		private LimitationList limitationerrors;
		private PointList m_oSelectedConnectionPoints;
		private ZALDETIA.CommonLibrary.ClientInfo oClientInfo;
		private ZALDETIA.CommonLibrary.EmailMessageList alEmailMessages;
		private string sUserSecurityXML = "";
		private ParadigmPlusAppConfig m_oParadigmPlusAppConfig;
		private ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes m_eFilterType;


		public clsGrillePattern()
			: base()
		{
			grillebars = new GrilleBarList();
			grillebarsoriginal = new GrilleBarList();
			bVisible = true;
			m_DefaultVisible = bVisible;
			questions = new QuestionList();

			inTrackChangeQuestion = false;

			this.gID = System.Guid.NewGuid();
			opc = new DorroTo.RenderControl.Primes.PrimeContainer();
			pricingmodifiers = new PricingModifierList();
			limitationerrors = new LimitationList();
			this.m_oSelectedConnectionPoints = new PointList();
			boms = new BOMGroupList();
			oMultiLevelBOM = new ZALDETIA.CommonLibrary.MultilevelBomList();
			m_sHelpDescription = "";
			m_sHelpImage = "";

			bCustomGrilleBar = false;
			alIntersectionSegments = new ZALDETIA.CommonLibrary.ZALDETIAArrayList();
			alEmailMessages = new ZALDETIA.CommonLibrary.EmailMessageList();
			alTruncationHistory = new System.Collections.ArrayList();

			this.m_eFilterType = ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes.NotFiltered;

			m_oCostModifiers = new PricingModifierList();
			// -1 means there is no parent pattern.
			iParentGrillePatternID = -1;
		}

		public sealed override ZALDETIA.CommonLibrary.ParadigmPerformanceList paradigmPerformanceList
		{
			get { return this.ppl; }
			set { this.ppl = value; }
		}

		public override string ToString()
		{
			return DisplayName;
		}

		public sealed override ZALDETIA.CommonLibrary.ProductGroups.clsProductGroup ActiveProductGroup
		{
			get
			{
				return m_oActiveProductGroup;
			}
			set
			{
				m_oActiveProductGroup = value;
			}
		}
		public override ZALDETIA.CommonLibrary.StopTypeEnum GetStopType()
		{
			return questions.GetStopType();
		}

		public sealed override System.Collections.Hashtable PropertyBag
		{
			get { return m_ahPropertyBag; }
			set { m_ahPropertyBag = value; }
		}

		public sealed override object ParadigmPlusAppConfig
		{
			get
			{
				return m_oParadigmPlusAppConfig; 
			}
			set
			{
				if (value != null)
					m_oParadigmPlusAppConfig = (ParadigmPlusAppConfig)value;
				else
					m_oParadigmPlusAppConfig = null;
			}
		}

		public sealed override ParadigmPlusAppConfig ParadigmPlusAppConfigTyped
		{
			get {return m_oParadigmPlusAppConfig;}
		}

		public sealed override object Clone()
		{
			return Clone(DataAccess);
		}

		/// <summary>
		/// Clone the Pattern. This replaces the SerializationFactory
		/// </summary>
		/// <returns></returns>
		public sealed override AGrillePattern Clone(WeltaRia.Data.IDataAccess dataAccess)
		{
			//Handle GP sub-classing: the data access keeps the right class type in its cache
			bool bStandard = this.GetType() == typeof(clsGrillePattern);
			AGrillePattern f = (AGrillePattern)dataAccess.GetGrillePatternClass(GPI, Moniker, bStandard);

			// Questions are cloned, and Grilleapp is cloned when present. The engine, the email
			// list and the product group are shared by reference. Bars, BOM, modifiers and drawing
			// containers are not copied.
			f.BasePrice = baseprice;
			f.CurrentlyInDEC = this.CurrentlyInDEC;
			f.DisplayName = this.DisplayName;
			f.Order = Order;
			if (grilleapp != null)
				f.Grilleapp = grilleapp.Clone(dataAccess);
			f.grilleEngine = this.grilleengine;
			f.ID = ID;
			f.Questions = (QuestionList)questions.Clone();
			f.Visible = bVisible;
			f.EmailMessages = EmailMessages;
			f.HelpDescription = HelpDescription;
			f.HelpImage = HelpImage;
			f.FilterType = FilterType;
			f.DefaultVisible = m_DefaultVisible;
			f.ActiveProductGroup = ActiveProductGroup;
			f.BackendName = BackendName;
			f.IsStandardGrillePattern = IsStandardGrillePattern;
			f.ParentGrillePatternID = ParentGrillePatternID;

			return f;
		}

		public sealed override string HelpDescription
		{
			get { return m_sHelpDescription; }
			set { m_sHelpDescription = value; }
		}

		public sealed override string HelpImage
		{
			get { return m_sHelpImage; }
			set { m_sHelpImage = value; }
		}

		public sealed override bool HasHelp
		{
			get { return m_sHelpImage != null && m_sHelpImage.Length > 0; }
		}

		public sealed override int Order
		{
			get { return iOrder;}
			set { iOrder = value;}
		}

		public sealed override bool RemoteMode
		{
			set;
			get;
		}

		public sealed override bool DebugMode
		{
			set { this.bDebugMode = value; }
			get { return this.bDebugMode;}
		}

		public override ZALDETIA.CommonLibrary.EmailMessageList EmailMessages
		{
			get	{ return alEmailMessages; }
			set { alEmailMessages = value;}
		}


		public sealed override string Moniker
		{
			set { sMoniker = value; }
			get { return sMoniker; }
		}
		public sealed override AGrilleEngine grilleEngine
		{
			set { this.grilleengine = value; }
			get { return this.grilleengine;}
		}

		public override ZALDETIA.CommonLibrary.ClientInfo clientInfo
		{
			get { return this.oClientInfo; }
			set { this.oClientInfo = value; }
		}

		public sealed override System.Guid ID
		{
			set { this.gID = value; }
			get { return this.gID;}
		}

		public override ConfigNameValue ConfigNameValues
		{
			get { return vConfigNameValues; }
			set { vConfigNameValues = value; }
		}

		public override MIREVELLibrary LibraryObject
		{
			get	{ return libraryobject; }
			set	{ libraryobject = value; }
		}

		public override ZALDETIA.User.clsUser UserObject
		{
			get {return oUser;}
			set {oUser = value;}
		}

		public override PointList SelectedConnectionPoints
		{
			get { return m_oSelectedConnectionPoints; }
			set { m_oSelectedConnectionPoints = value; }
		}

		public sealed override void QuestionChange(Question orig, Question newquestion)
		{
			//Grille Engine Compatible Version
			//Called from the Grille Engine on a Question Change.
			//Assumes WebDEC Method of changing questions
			
			if(inTrackChangeQuestion)
			{
				if (trackChangeOrigQuestions == null) trackChangeOrigQuestions = new ZALDETIA.CommonLibrary.ZALDETIAArrayList();

				newquestion.AnsweredBy = AnsweredBy.User;
				trackChangeOrigQuestions.Add(orig);
			}
		}

		[Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
		public sealed override void TrackQuestionChange(Question question, Answer answer)
		{
			TrackQuestionChange(question, answer, AnsweredBy.User);
		}

		public sealed override void TrackQuestionChange(Question question, Answer answer, AnsweredBy answeredBy)
		{
			if (trackChangeOrigQuestions == null) trackChangeOrigQuestions = new ZALDETIA.CommonLibrary.ZALDETIAArrayList();

			// A clone of the question is taken before AnsweredBy and the new answer are set, so
			// QuestionChangeLogic receives the state from before the change.
			Question origquestion = (Question)question.Clone();
			question.AnsweredBy = answeredBy;
			question.CurrentAnswer = answer;

			trackChangeOrigQuestions.Add(origquestion);
			inTrackChangeQuestion = true;
			try
			{
				QuestionChangeLogic(question, origquestion);
			}
			catch (System.Exception oError)
			{
				// When HandleError returns true the exception is swallowed. Either way the
				// tracking state is only cleared when no exception is rethrown, so a rethrow
				// leaves inTrackChangeQuestion set to true.
				if (ZALDETIA.PKError.clsPKError.HandleError(oError)) {}
				else throw;
			}
			// The list is cleared and set to null, so the next tracked change starts with an empty
			// list.
			trackChangeOrigQuestions.Clear();
			this.trackChangeOrigQuestions = null;
			inTrackChangeQuestion = false;
		}

		public sealed override bool ValidateSecurity(string Action)
		{
			bool retval = false;
			XmlDocument oUserSecurity = new XmlDocument();
			// Setting XmlResolver to null stops LoadXml from resolving external entities or DTDs.
			oUserSecurity.XmlResolver = null;

			// With no security XML, every action is denied.
			if (this.sUserSecurityXML != null && this.sUserSecurityXML.Length > 0) 
			{
				oUserSecurity.LoadXml(this.sUserSecurityXML);
				XmlNode oMainNode = oUserSecurity.DocumentElement;
				if (oMainNode != null && oMainNode.HasChildNodes)
				{
					// Only the direct children of the root element are compared with Action by
					// element name. The comparison is exact and case-sensitive.
					oMainNode = oMainNode.FirstChild; //The actual child nodes are	the children of the main node
					while (oMainNode != null)
					{
						if (oMainNode.Name.Equals(Action))
						{
							System.Collections.IEnumerator attribEnumerator = oMainNode.Attributes.GetEnumerator();
							attribEnumerator.Reset();
							while (attribEnumerator.MoveNext())
							{
								XmlAttribute tempAttrib = (XmlAttribute)attribEnumerator.Current;
								if (tempAttrib.Name.Equals("value"))
								{
									// Only the exact strings "true" or "1" grant the action. Any
									// other value, or a missing value attribute, leaves it denied.
									if (tempAttrib.Value.Equals("true") || (tempAttrib.Value.Equals("1")))
									{
										retval = true;
										break;
									}
								}
							}
						}
						oMainNode = oMainNode.NextSibling;
					}
				}
			}

			return retval;
		}

		public sealed override string UserSecurityXML
		{
			get	{ return this.sUserSecurityXML;	}
			set	{ this.sUserSecurityXML	= value; }
		}

		public sealed override WeltaRia.Data.IDataAccess DataAccess
		{
			get {return odataaccess; }
			set {odataaccess = value; }
		}

		[Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
		public sealed override void TrackQuestionChange(Question question, float floatvalue)
		{
			TrackQuestionChange(question, floatvalue, AnsweredBy.User);
		}

		public sealed override void TrackQuestionChange(Question question, float floatvalue, AnsweredBy answeredBy)
		{
			if (trackChangeOrigQuestions == null) trackChangeOrigQuestions = new ZALDETIA.CommonLibrary.ZALDETIAArrayList();

			Question origquestion = (Question)question.Clone();
			question.AnsweredBy = answeredBy;
			question.CurrentFloatValue = floatvalue;
			
			trackChangeOrigQuestions.Add(origquestion);
			inTrackChangeQuestion = true;
			try
			{
				QuestionChangeLogic(question,origquestion);
			}
			catch (System.Exception oError)
			{
				if (ZALDETIA.PKError.clsPKError.HandleError(oError)) {}
				else throw;
			}
			trackChangeOrigQuestions.Clear();
			this.trackChangeOrigQuestions = null;
			inTrackChangeQuestion = false;
		}

		public sealed override DorroTo.RenderControl.Primes.PrimeContainer oPC
		{
			get { return opc; }
			set { opc = value; }
		}

		public override DorroTo.RenderControl.Primes.PrimeContainer GetPC(DrawingSection ds)
		{
			// A null section, a section that draws into the primary container, or section number 0
			// all share opc.
			if (ds == null || ds.DrawsIntoPrimaryPC || ds.DrawMeNumber == 0)
				return opc;

			if (m_lPCs == null)
				m_lPCs = new System.Collections.Generic.Dictionary<int, DorroTo.RenderControl.Primes.PrimeContainer>(4);

			//key is the DrawMeNumber. So should be able to support DrawMeNumber 0-4
			DorroTo.RenderControl.Primes.PrimeContainer pc = null;
			// One container is created lazily for each DrawMeNumber and reused on later calls. The
			// initial capacity of 4 is only a sizing hint, not a limit.
			if (!m_lPCs.TryGetValue(ds.DrawMeNumber, out pc))
			{
				pc = new DorroTo.RenderControl.Primes.PrimeContainer();
				m_lPCs.Add(ds.DrawMeNumber, pc);
			}

			return pc;
		}

		public sealed override AWindow window
		{
			get {return oWindow;}
			set {oWindow = value;}
		}

		public override void Initialize()
		{
		}

		public override void ApplyLayout()
		{
		}

		public override void CalculateBOM()
		{
		}

		public override void InitDatabaseObjects(int WID)
		{
		}

		public override void Pricing()
		{
		}

		public override void CalcLimitations()
		{
		}

		public sealed override LimitationList LimitationErrors
		{
			get { return limitationerrors; }
			set {limitationerrors = value;}
		}

		public sealed override BOMGroupList BOM
		{
			get	{ return boms; }
			set	{ boms = value; }
		}

		public override float BasePrice
		{
			get { return this.baseprice; }
			set { this.baseprice = value; }
		}

		public sealed override PricingModifierList PricingModifiers
		{
			get	{ return pricingmodifiers; }
			set	{ pricingmodifiers = value; }
		}

		public override BOMItem AddBomItem(string GroupName, string BomName, string BomValue)
		{
			// A missing group is created first, so the item is always added.
			if (boms[GroupName] == null) boms.Add(GroupName);
			BOMItem xBom = new BOMItem(BomName, BomValue);
			boms[GroupName].Add(xBom);

			return xBom;
		}

		public override MBOMItem AddMBomItem(string GroupName, string BomName, string Number, float Value)
		{
			MBOMItem mBom = null;
			// When the group or the BOM item is missing, no item is added and null is returned.
			if (boms[GroupName] != null && boms[GroupName][BomName] != null)
			{
				mBom = new MBOMItem(Number, Value);
				boms[GroupName][BomName].Add(mBom);
			}
			return mBom;
		}

		public sealed override ZALDETIA.CommonLibrary.MultilevelBom AddMultiLevelBom(string BomName, float BomValue)
		{
			return oMultiLevelBOM.AddMultiLevelBom(BomName, BomValue);
		}

		public sealed override ZALDETIA.CommonLibrary.MultilevelBomList MultiLevelBOM
		{
			get	{ return oMultiLevelBOM; }
			set	{ oMultiLevelBOM = value; }
		}

		public sealed override void AddPricingModifier(string Name, float Value)
		{
			// The two-argument form adds a hidden modifier; the ItemNumber form adds a visible
			// one.
			AddPricingModifier(Name, Value, false);
		}

		public sealed override void AddPricingModifier(string Name, float Value, bool Visible)
		{
			AddPricingModifier(Name, Value, Visible, string.Empty);	
		}

		public sealed override void AddPricingModifier(string Name, float Value, string ItemNumber)
		{
			AddPricingModifier(Name, Value, true, ItemNumber);
		}

		public sealed override void AddPricingModifier(string Name, float Value, bool Visible, string ItemNumber)
		{
			// The value is stored as text using the current culture's float formatting.
			ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible xPair 
				= new ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible(Name, Value.ToString(), Visible, false, false, string.Empty, ItemNumber);
			this.pricingmodifiers.Add(xPair);
		}

		public sealed override void AddPricingModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity)
		{
			ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible xPair 
				= new ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible(Name, Value.ToString(), Visible, false, false, string.Empty, ItemNumber, Quantity);
			this.pricingmodifiers.Add(xPair);	
		}

        /// <summary>
        /// Adds a <see cref="clsNameValueVisible"/> to the modifiers list. 
        /// The type of modifier added is dependent upon the OverrideType. One way to think of
        /// it is whatever <paramref name="OverrideType"/> you have is what to use instead of <paramref name="Value"/> to calculate the <see cref="clsNameValueVisible.ItemValue"/>
        /// </summary>
        /// <param name="Name"></param>
        /// <param name="Value"></param>
        /// <param name="Visible"></param>
        /// <param name="ItemNumber"></param>
        /// <param name="Quantity"></param>
        /// <param name="OverrideType"></param>
		public sealed override void AddPricingModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity, ZALDETIA.CommonLibrary.PriceModOverrideType OverrideType)
		{
			clsNameValueVisible oNameValue = new ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible(Name, Value.ToString(), Visible, false, false, string.Empty, ItemNumber, Quantity, OverrideType);
			pricingmodifiers.Add(oNameValue);	
		}

		[Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
		public sealed override void AddCustomerPricingModifier(string Name, float Value)
		{
			AddCustomerPricingModifier(Name, Value, false);
		}

		[Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
		public sealed override void AddCustomerPricingModifier(string Name, float Value, bool Visible)
		{
			AddCustomerPricingModifier(Name, Value, Visible, string.Empty);	
		}

		[Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
		public sealed override void AddCustomerPricingModifier(string Name, float Value, string ItemNumber)
		{
			AddCustomerPricingModifier(Name, Value, true, ItemNumber);
		}

		[Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
		public sealed override void AddCustomerPricingModifier(string Name, float Value, bool Visible, string ItemNumber) { }

		[Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
		public sealed override void AddCustomerPricingModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity) { }
		
		[Obsolete("AddCustomerPricingModifier never functioned and should not be used. Add the modifier to the Common instead.")]
		public sealed override void AddCustomerPricingModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity, ZALDETIA.CommonLibrary.PriceModOverrideType OverrideType) { }

        /// <summary>
        /// Adds a <see cref="clsNameValueVisible"/> to the cost modifiers list. 
        /// </summary>
        /// <param name="Name"></param>
        /// <param name="Value"></param>
        /// <param name="Visible"></param>
        /// <param name="ItemNumber"></param>
        /// <param name="Quantity"></param>
		public sealed override void AddCostModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity)
		{
			clsNameValueVisible oNameValue = new ZALDETIA.CommonLibrary.NameValue.clsNameValueVisible(Name, Value.ToString(), Visible, false, false, string.Empty, ItemNumber, Quantity, ZALDETIA.CommonLibrary.PriceModOverrideType.Unknown);
			m_oCostModifiers.Add(oNameValue);
		}
		public override PricingModifierList CostModifiers
		{
			get { return m_oCostModifiers; }
			set { m_oCostModifiers = value; }
		}
		[Obsolete("AddCustomerDiscountableAmountModifier never functioned and should not be used. Add the modifier to the Common instead.")]
		public sealed override void AddCustomerDiscountableAmountModifier(string Name, float Value)
		{
			AddCustomerDiscountableAmountModifier(Name, Value, false);
		}
		[Obsolete("AddCustomerDiscountableAmountModifier never functioned and should not be used. Add the modifier to the Common instead.")]
		public sealed override void AddCustomerDiscountableAmountModifier(string Name, float Value, bool Visible)
		{
			AddCustomerDiscountableAmountModifier(Name, Value, Visible, string.Empty);	
		}
		[Obsolete("AddCustomerDiscountableAmountModifier never functioned and should not be used. Add the modifier to the Common instead.")]
		public sealed override void AddCustomerDiscountableAmountModifier(string Name, float Value, string ItemNumber)
		{
			AddCustomerDiscountableAmountModifier(Name, Value, true, ItemNumber);
		}
		[Obsolete("AddCustomerDiscountableAmountModifier never functioned and should not be used. Add the modifier to the Common instead.")]
		public sealed override void AddCustomerDiscountableAmountModifier(string Name, float Value, bool Visible, string ItemNumber) { }
		[Obsolete("AddCustomerDiscountableAmountModifier never functioned and should not be used. Add the modifier to the Common instead.")]
		public sealed override void AddCustomerDiscountableAmountModifier(string Name, float Value, bool Visible, string ItemNumber, float Quantity) { }
		[Obsolete("You may use the overloaded method which requires to pass in AnsweredBy parameter", false)]
		public sealed override void TrackQuestionChange(Question question, string stringvalue)
		{
			TrackQuestionChange(question, stringvalue, AnsweredBy.User);
		}

		public sealed override void TrackQuestionChange(Question question, string stringvalue, AnsweredBy answeredBy)
		{
			if (trackChangeOrigQuestions == null) trackChangeOrigQuestions = new ZALDETIA.CommonLibrary.ZALDETIAArrayList();

			Question origquestion = (Question)question.Clone();
			question.AnsweredBy = answeredBy;
			question.CurrentStringValue = stringvalue;

			trackChangeOrigQuestions.Add(origquestion);
			inTrackChangeQuestion = true;
			try
			{
				QuestionChangeLogic(question, origquestion);
			}
			catch (System.Exception oError)
			{
				if (ZALDETIA.PKError.clsPKError.HandleError(oError)) {}
				else throw;
			}
			trackChangeOrigQuestions.Clear();
			this.trackChangeOrigQuestions = null;
			inTrackChangeQuestion = false;		
		}

		public override void QuestionChangeLogic(Question changedquestion, Question origquestion)
		{
		}

		public override int GPI
		{
			get { return iGPI; } 
			set { iGPI = value; }
		}

		public override bool CurrentlyInDEC
		{
			get { return bCurrentlyInDEC; }
			set { bCurrentlyInDEC = value;}
		}

		public override AGrilleApp Grilleapp
		{
			get { return grilleapp; }
			set { grilleapp = value; }
		}

		public override GrilleBarList GrilleBars
		{
			get { return grillebars; }
			set { grillebars = value; }
		}

		public override GrilleBarList GrilleBarsOriginal
		{
			get { return grillebarsoriginal; }
			set { grillebarsoriginal = value; }
		}

		public override System.Collections.ArrayList TruncationHistory
		{
			set { alTruncationHistory = value; }
			get	{ return alTruncationHistory; }
		}

		public override GlassList glass
		{
			set { glglass = value; }
			get { return glglass; }
		}

		public override ZALDETIA.CommonLibrary.ZALDETIAArrayList IntersectionSegments
		{
			get { return alIntersectionSegments; }
			set	{ alIntersectionSegments = value; }
		}

		public override bool CustomeGrilleBar
		{
			get { return bCustomGrilleBar; }
			set	{ bCustomGrilleBar = value; }
		}

		public override void CommonLayout()
		{
		}

		public override void DrawMe()
		{
			//Do pattern specific drawing in this method and not in CommonLayout. Right now
			//this uses the old oPC, but in the future, this should use the Draw Sections.
		}

		public override void DrawMe(int DrawSection)
		{
			//Do pattern specific drawing in this method and not in CommonLayout. Right now
			//this uses the old oPC, but in the future, this should use the Draw Sections.
		}

		public override void DrawMe(DrawingSection ds)
		{
			if (ds == null)
			{
				DrawMe();
				return;
			}

			// Sections that draw into their own container get nothing from the base DrawMe.
			if (ds.DrawsIntoPrimaryPC)
				DrawMe(ds.DrawMeNumber);
		}

		/// <summary>
		/// This will store the GrilleBars before truncation for future-proofing
		/// </summary>
		public override void LoadTruncationHistory(bool bResetHistory)
		{
			// When any of the three lists is null the method returns quietly, without snapshotting
			// or resetting.
			if (this.grillebars == null || grillebarsoriginal == null || alTruncationHistory == null) return;

			// The snapshot copies references from grillebars into grillebarsoriginal, so changing
			// a bar object affects both lists.
			grillebarsoriginal.Clear();
			grillebarsoriginal.AddRange(grillebars.ToArray());

			//Adding an initial empty arraylist per line segment to store what needs to be
			//truncated later during a change in question.
			if (bResetHistory || alTruncationHistory.Count <= 0)
			{
				alTruncationHistory.Clear();
				for (int i = 0; i < grillebarsoriginal.Count; i++)
					alTruncationHistory.Add(new System.Collections.ArrayList());
			}
		}


		/// <summary>
		/// Truncates lines that have been divided, the tiny sections are left to be deleted and regenerated on geometry
		/// change result back into their original line segments. May require a FindIntersections method in grille bar.
		/// This should be done before applying any layout so that the GrilleBars are there to be used for layouts.
		/// </summary>
		public override void TruncateGrilleBars()
		{
			//If history is out of sync, reset the history
			if (alTruncationHistory.Count != grillebarsoriginal.Count) 
			{
				// When the history is out of sync it is rebuilt and the method returns without
				// touching grillebars, so no truncation is applied on this call.
				LoadTruncationHistory(true);
				return;
			}

			//Searching Storing Segments to be deleted
			grillebars.Clear();

			//Bool to see if any bars are truncated.
			bool bTruncatedBarsExist = true;

			//Running a loop through the grillebar original list looking for indexes with line segments to be deleted saved.
			for (int i = 0; i < grillebarsoriginal.Count; i++)
			{
				// Each entry of alTruncationHistory is a list of child-bar indexes for the
				// original bar at the same position, so the two lists must stay the same length;
				// the check above resets the history when they differ.
				System.Collections.ArrayList alCurBarTruncations = (System.Collections.ArrayList)alTruncationHistory[i];

				//There are no Truncations to be processed so we just add the grillebar to our new grillebars.
				if (alTruncationHistory.Count == 0 || alCurBarTruncations.Count <= 0) 
				{ 
					grillebars.Add(grillebarsoriginal[i]);
				}

				// The flag reads inverted: it starts true and turns false once any bar has
				// truncations, so the early return below fires only when nothing needs splitting.
				if (alCurBarTruncations.Count > 0) 
				{
					bTruncatedBarsExist = false; 
				}
			}
         
			//Truncation logic idea.
			//First store the grillebar segments to be deleted.
			//Then when iterating between the segments to be deleted check the next segment to see if you have made 
			//   significcant progress to delete the next segment through the current. If so then just remove the first 
			//   grilleBar/grilleBarSegment and continue until in the right line segment.
			//Then old line will be removed.
			//Then when checking a line to see if it belongs in the grillebars check to see if its segment belongs in the
			//  original line truncation history.

			//If there are not bars to be truncated, return.
			if (alTruncationHistory.Count <= 0 || bTruncatedBarsExist) { return; }

			//Arbitrary distance to test if segments being deleted are the same.
			//Variable must be meters because SegmentList compares two segment lists with ZALDETIA.CommonLibrary MaxX etc. which return vars in meters.
			double distToTest = .002;

			//First find the intersections
			//New Method which finds the intersections and caches them on the parentbar and specific child.
			foreach (GrilleBar gb in grillebarsoriginal)
				gb.FindIntersections(grillebarsoriginal);

			//Go back and match the alTruncationHistory to where the grillebarsoriginal and grillebars were truncated
			for(int gboi = 0; gboi < alTruncationHistory.Count; gboi++) //gboi = GrilleBarsOriginal Index
			{
				System.Collections.ArrayList alCurGBarTruncations = (System.Collections.ArrayList)alTruncationHistory[gboi];	//Get the current list of truncations to process for this Grillebar in the Original grillebars.

				//If there are any truncations to perform then proceed.
				if(alCurGBarTruncations.Count > 0 )
				{
					//Get the grillebar that we are operating with
					GrilleBar currentGrilleBar = (GrilleBar)grillebarsoriginal[gboi];

					//Create a list to store the child bars to split
					GrilleBarList childGrillebars = new GrilleBarList();

					//Store the child grillebars to split in our childGrillebars list.
					foreach (int idx in alCurGBarTruncations)
					{
						// The stored indexes refer to ChildGrilles as produced by
						// FindIntersections above, so an index past the end would throw if the
						// child layout changed since the history was recorded.
						childGrillebars.Add(currentGrilleBar.ChildGrilles[idx]);
					}
               
					//Create a list to store the segments that we will split from.
					ZALDETIA.CommonLibrary.ZALDETIAArrayList splitterSegments = new ZALDETIA.CommonLibrary.ZALDETIAArrayList();

					//Find out where we will split the currentGrilleBar.
					//Loop through all the grillebars and then their line segments and place them in split groups based on Top or 
					//   Left to then be split on the orientation.
					foreach (GrilleBar childGrillebar in childGrillebars)
					{
						foreach(SegmentList gbSegmentList in childGrillebar.IntersectionSegments)
						{
							bool bSegmentListExists = false;

							// These counters hold the number of existing splitters that the new
							// segment lies right of or above. They are used as the insert
							// position, which keeps splitterSegments sorted left to right or top
							// to bottom.
							int leftGrillebarSplitterCount = 0, topGrillebarSplitterCount = 0;

							// Preliminary checking to consolidate duplicate splitter segments
							foreach (SegmentList existingSplitter in splitterSegments)
							{ 
								// Both the minimum and the maximum must be strictly greater, so a
								// segment that overlaps an existing splitter on one side only does
								// not move the insert position.
								if (gbSegmentList.GetMinX > existingSplitter.GetMinX && gbSegmentList.GetMaxX > existingSplitter.GetMaxX) { leftGrillebarSplitterCount++; }
								// Y is compared with less-than, so a segment with smaller Y sorts
								// after those above it in this ordering.
								if (gbSegmentList.GetMinY < existingSplitter.GetMinY && gbSegmentList.GetMaxY < existingSplitter.GetMaxY) { topGrillebarSplitterCount++; }
								
								//If the current segment list being compared matches with another segment list within .002 then break.
								if ( ( Math.Sqrt(Math.Pow( (gbSegmentList.GetMinX - existingSplitter.GetMinX), 2) + Math.Pow( (gbSegmentList.GetMinY - existingSplitter.GetMinY), 2)) < distToTest) &&
									( Math.Sqrt(Math.Pow( (gbSegmentList.GetMaxX - existingSplitter.GetMaxX), 2) + Math.Pow( (gbSegmentList.GetMaxY - existingSplitter.GetMaxY), 2)) < distToTest) )
								{
									bSegmentListExists = true;
									break;
								}
							}

							//If segment list does not exist, then we add it (Make sure splitterSegments is not empty too!!)
							if (!(bSegmentListExists && splitterSegments.Count > 0))
							{
								//Figure out which type of orientation this is based on the segment lists current parentGrillebar
								if (childGrillebar.GrilleBarType == GrilleBarTypes.Top || childGrillebar.GrilleBarType == GrilleBarTypes.StraightLine)
								{
									splitterSegments.Insert(topGrillebarSplitterCount, gbSegmentList);
								}
								else if (childGrillebar.GrilleBarType == GrilleBarTypes.Left)
								{
									splitterSegments.Insert(leftGrillebarSplitterCount, gbSegmentList);
								}
							}
						}
					}

					//Split the grillebars on the correct segments
					GrilleBarList finalTruncatedGrillebars = new GrilleBarList();
               
					// Each pass cuts the remaining bar at the next splitter. The left or top piece
					// is kept, and the right or bottom piece becomes the bar for the next cut, so
					// n splitters give n+1 pieces.
					for (int i = 0; i < splitterSegments.Count; i++)
					{
						GrilleBar leftOrTopGrilleBar = new GrilleBar();
						GrilleBar rightOrBottomGrilleBar = new GrilleBar();

						SegmentList curSplitterSegment = (SegmentList)splitterSegments[i];

						// Radius bars use the arc split. Left, Top and StraightLine use the line
						// split. For any other type nothing is split, rightOrBottomGrilleBar stays
						// the empty new bar, and that empty bar becomes the remainder for the next
						// pass.
						switch(currentGrilleBar.GrilleBarType)
						{
							case GrilleBarTypes.Left:
								rightOrBottomGrilleBar = currentGrilleBar.SplitLineGrileBar(leftOrTopGrilleBar, currentGrilleBar, curSplitterSegment);
								break;
							case GrilleBarTypes.Top:
								rightOrBottomGrilleBar = currentGrilleBar.SplitLineGrileBar(leftOrTopGrilleBar, currentGrilleBar, curSplitterSegment);
								break;
							case GrilleBarTypes.Radius:
								rightOrBottomGrilleBar = currentGrilleBar.SplitRadiusGrileBar(leftOrTopGrilleBar, currentGrilleBar, curSplitterSegment);
								break;
							case GrilleBarTypes.StraightLine:
								rightOrBottomGrilleBar = currentGrilleBar.SplitLineGrileBar(leftOrTopGrilleBar, currentGrilleBar, curSplitterSegment);
								break;
							default:
								//Do Nothing
								break;
						}
                  
						//If we lose a reference to the currentGrilleBar bail out now or we will get Null references.
						if (currentGrilleBar == null || leftOrTopGrilleBar == null || rightOrBottomGrilleBar == null) { break; }

						currentGrilleBar = rightOrBottomGrilleBar;

						finalTruncatedGrillebars.Add(leftOrTopGrilleBar);
					
						//Store the last grille bar.
						if( (splitterSegments.Count - i) == 1 )
						{ 
							finalTruncatedGrillebars.Add(rightOrBottomGrilleBar); 
						}
					}

					//For the last bit only lets remove all that match with the initial bar.
					for (int finalIdx = 0; finalIdx < finalTruncatedGrillebars.Count; finalIdx++)
					{
						// Pieces that match a truncated child within 2 mm at their start point, or
						// at their end point, are dropped. Because && binds tighter than ||, one
						// matching end is enough.
						GrilleBar curFinalGB = finalTruncatedGrillebars[finalIdx];

						foreach(GrilleBar childGrillebar in childGrillebars)
						{
							if( (System.Math.Abs(curFinalGB.GrilleBarSegments.GetMinX - childGrillebar.GrilleBarSegments.GetMinX) < .002) &&
								(System.Math.Abs(curFinalGB.GrilleBarSegments.GetMinY - childGrillebar.GrilleBarSegments.GetMinY) < .002) ||
								(System.Math.Abs(curFinalGB.GrilleBarSegments.GetMaxX - childGrillebar.GrilleBarSegments.GetMaxX) < .002) &&
								(System.Math.Abs(curFinalGB.GrilleBarSegments.GetMaxY - childGrillebar.GrilleBarSegments.GetMaxY) < .002) )
							{
								// The decrement keeps finalIdx on the next element after a
								// removal. The inner foreach stops once the piece is removed,
								// so each piece is removed at most once.
								finalTruncatedGrillebars.RemoveAt(finalIdx--);
								break;
							}
						}
					}

					// Pieces of split bars are appended after all the untouched bars, so the order
					// of grillebars differs from the order of grillebarsoriginal.
					grillebars.AddRange(finalTruncatedGrillebars.ToArray());

				} //End if Truncations exist
			} //End for each grillebarsoriginal
		}

		public override void DrawMeLayers()
		{
			//Do pattern specific drawing in this method and not in CommonLayout. Right now
			//this uses the old oPC, but in the future, this should use the Draw Sections.
		}

		public override string DisplayName
		{
			get	{ return sDisplayName; }
			set	{ sDisplayName = value;	}
		}

		public override string BackendName
		{
			set { sBackendName = value; }
			get
			{
				// When no backend name is set, it falls back to DisplayName, so lookups still
				// work.
				if (sBackendName != null)
					return sBackendName;
				else
					return sDisplayName;
			}	
		}

		public override int ParentGrillePatternID
		{
			set { iParentGrillePatternID = value; }
			get { return iParentGrillePatternID; }
		}

		public override bool IsStandardGrillePattern
		{
			set { bIsStandardPattern = value; }
			get { return bIsStandardPattern; }
		}

		public override QuestionList Questions
		{
			set { questions = value; }
			get	{ return questions; }
		}

		public override bool Visible
		{
			get 
			{
                // EvaluationMode shows the pattern even when bVisible is false. Any filter other
                // than Standard or EvaluationMode hides it.
                if (this.m_eFilterType == ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes.FormulaFiltered)
                    return true;

				return bVisible && this.m_eFilterType == ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes.NotFiltered; 
			}
			set	{ bVisible = value; }
		}

		public override bool DefaultVisible
		{
			get { return m_DefaultVisible; }
			set { m_DefaultVisible = value; }
		}

		public virtual GrilleBarList DivideGrilleBar(GrilleBar origBar, GrilleBarList intersectingBars)
		{
			GrilleBarList childrenGrillebar = new GrilleBarList();

			if (origBar == null || intersectingBars == null || intersectingBars.Count == 0) return childrenGrillebar;

			GrilleBar oGrillebar = null;
			// Only a bar that is the same object in grillebars is divided. An equal copy is not
			// found, and then an empty list is returned.
			for (int i = 0; i < grillebars.Count; i++)
			{
				oGrillebar = (GrilleBar)grillebars[i];
				if (oGrillebar == origBar)
					break;

				oGrillebar = null;			//need to clear this each round, so that we only pick it up once.
			}

			if (oGrillebar != null)
			{
				// Intersection segments are appended to the pattern list on each call and never
				// cleared here, so repeated calls pile up duplicates.
				if (oGrillebar.FindIntersections(intersectingBars))
				{
					childrenGrillebar = oGrillebar.ChildGrilles;
					alIntersectionSegments.AddRange(oGrillebar.IntersectionSegments);
				}
			}

			return childrenGrillebar;
		}//end of method

		public virtual GrilleBarList TruncateGrilleBar(GrilleBar origBar, GrilleBar barToBeDeleted)
		{
			GrilleBarList childrenGrillebar = new GrilleBarList();

			if (origBar == null || barToBeDeleted == null) return childrenGrillebar;

			// The search compares references, so the bar to delete must be one of origBar's own
			// child objects.
			for (int i = 0; i < origBar.ChildGrilles.Count; i++)
			{
				if (origBar.ChildGrilles[i] == barToBeDeleted)
				{
					childrenGrillebar = origBar.TruncateGrilleBar(i);
					break;
				}
			}
			return childrenGrillebar;
		}

		public sealed override float GetGlobalSystemSetting(string Name)
		{
			// Throws NullReferenceException when DataAccess has not been set.
			return this.odataaccess.GetGlobalSystemSetting(Name);
		}

        #region EXTERNAL USE ONLY MEMBERS

        /// <summary>
        /// Gets the type of filtering the pattern is using
        /// </summary>
        /// <returns></returns>
        public override ZALDETIA.CommonLibrary.ProductGroups.FilteringTypes FilterType
        {
            get { return m_eFilterType; }
            set { m_eFilterType = value; }
        }

        #endregion


    }
}
