/*
 * Holds the state of one set of windows arranged in a grid, and lets callers read, edit and price
 * it. Most members are plain accessors over backing fields. A few forward to the window grid and
 * need `grid` set first: `Windows`, `NumberHigh`, `NumberWide`, `WindowsGrid` and `GenerateBOM`.
 * The many `Lookup*` overloads all delegate to `odataaccess`, so it must be assigned before any
 * pricing or attribute lookup. `ValidateSecurity` reads permissions from the stored user-security
 * XML. The two `SetVerticalMull` overloads change a vertical mull and, when asked, its mirror
 * partner. They notify `libraryobject` before each change, then refill the windows and recalculate
 * the parent group unless a load is in progress.
 */
using System;
using System.Collections;
using System.Xml;
using WeltaRia.Data;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary;
using ZALDETIA.User;
using ZALDETIA.PKError;
using DorroTo.RenderControl;
using F = System.Windows.Forms;
namespace WeltaRia
{
	/// <summary> 
	/// Windowset object
	/// </summary>
	public partial class Windowset : AWindowset
	{

		#region ' Windowset implementation

		/// <summary>
		/// Grants `Action` when some direct child of the security XML's root element has exactly
		/// that name and carries a `value` attribute equal to "true" or "1". Both the name match
		/// and the value match are case-sensitive. For example, `&lt;S&gt;&lt;Edit
		/// value="1"/&gt;&lt;/S&gt;` grants "Edit" but not "edit", and `value="True"` grants
		/// nothing. Null or empty XML returns false without parsing. Malformed XML makes `LoadXml`
		/// throw an `XmlException`, which this method does not catch.
		/// </summary>
		public sealed override bool ValidateSecurity(string Action) {
			bool ret;
			ret = false;
			XmlDocument doc;
			XmlNode node;
			IEnumerator myEnumerator;
			doc = new XmlDocument();
			// With no resolver, `LoadXml` does not fetch external DTDs or entities named in the
			// permission XML.
			doc.XmlResolver = null;
			if ((((this.sUserSecurityXML != null)) && this.sUserSecurityXML.Length > 0)) {
				// load user sedcurity into XML doc
				doc.LoadXml(this.sUserSecurityXML);
				// get top node
				node = doc.DocumentElement;
				// A root element with no children leaves `ret` false, so the action is denied.
				if ((((node != null)) && node.HasChildNodes)) {
					// get first node
					node = node.FirstChild;
					// The `break` below leaves only the attribute loop, so later siblings are
					// still scanned. `ret` is never set back to false, so one granting node is
					// enough even if a later node with the same name says "false".
					while ((node != null)) {
						if (node.Name.Equals(Action)) {
							// we have action
							myEnumerator = node.Attributes.GetEnumerator();
							myEnumerator.Reset();
							// Attributes are checked in document order. Only the attribute named
							// `value` matters, and any other attributes on the node are ignored.
							while (myEnumerator.MoveNext()) {
								 XmlAttribute s = (XmlAttribute)myEnumerator.Current;
								if (s.Name.Equals("value")) {
									if (s.Value.Equals("true") || s.Value.Equals("1")) {
										ret = true;
										break;
									}
								}
							}
						}
						// next node
						node = node.NextSibling;
					}
				}
			}
			// Stays false unless a matching node with a granting value was found.
			return ret;
		}
		#endregion
		
		// Windowset implementation
		public sealed override MirrorMullTypes DefaultMirrorMullType
		{
			get
			{
				return this.eDefaultMirrorMullType;
			}
			set
			{
				this.eDefaultMirrorMullType = value;
			}
		}

		public sealed override string UserSecurityXML
		{
			get
			{
				return this.sUserSecurityXML;
			}
			set
			{
				this.sUserSecurityXML = value;
			}
		}

		public override MIREVELLibrary LibraryObject
		{
			get
			{
				return this.libraryobject;
			}
			set
			{
				this.libraryobject = value;
			}
		}

		public override bool CustomMulling
		{
			get
			{
				return this.bCustomMulling;
			}
			set
			{
				this.bCustomMulling = value;
			}
		}

		public override WeltaRia.ConfigNameValue ConfigNameValues
		{
			get
			{
				return this.vConfigNameValues;
			}
			set
			{
				this.vConfigNameValues = value;
			}
		}

		public override ZALDETIA.User.clsUser UserObject
		{
			get
			{
				return this.oUser;
			}
			set
			{
				this.oUser = value;
			}
		}

		#region Hide Mull Properties
		public sealed override bool HideCommonFrameMull
		{
			set
			{
				this.bHideCommonFrameMull = value;
			}
			get
			{
				return this.bHideCommonFrameMull;
			}
		}

		public sealed override bool HideAlignedWithMull {
			set {
				this.bHideAlignedWithMull = value;
			}
			get {
				return this.bHideAlignedWithMull;
			}
		}

		public sealed override bool HideHorizontalFactoryMull {
			set {
				this.m_bHideHorizontalFactoryMull = value;
			}
			get {
				return this.m_bHideHorizontalFactoryMull;
			}
		}

		public sealed override bool HideVerticalFactoryMull {
			set {
				this.m_bHideVerticalFactoryMull = value;
			}
			get {
				return this.m_bHideVerticalFactoryMull;
			}
		}

		public sealed override bool HideVerticalFieldMull {
			set {
				this.m_bHideVerticalFieldMull = value;
			}
			get {
				return this.m_bHideVerticalFieldMull;
			}
		}

		public sealed override bool HideHorizontalFieldMull {
			set {
				this.m_bHideHorizontalFieldMull = value;
			}
			get {
				return this.m_bHideHorizontalFieldMull;
			}
		}
		#endregion

		public sealed override bool MullsDefineStandard {
			set {
				this.bMullsDefineStandard = value;
			}
			get {
				return this.bMullsDefineStandard;
			}
		}
		
		public sealed override QuestionGroupList CommonQuestions
		{
			get
			{
				return this.commonQuestions;
			}
			set
			{
				this.commonQuestions = value;
			}
		}

		public sealed override DimensionList CommonDimensions
		{
			get
			{
				return this.commonDimensions;
			}
			set
			{
				this.commonDimensions = value;
			}
		}

		public sealed override GrilleAppList CommonGrilleApps
		{
			get
			{
				return this.commonGrilleApps;
			}
			set
			{
				this.commonGrilleApps = value;
			}
		}

		/// <summary>
		/// The getter builds a new empty list on every call and the setter discards its value.
		/// Items added to the returned list are therefore lost, and no stored state is read or
		/// written.
		/// </summary>
		[Obsolete("This property should no longer be used. Common grille app questions are generated as needed.")]
		public sealed override QuestionList CommonGrilleAppQuestions
		{
			get
			{
				return new QuestionList();
			}
			set
			{
			}
		}

		public sealed override GrillePatternList CommonGrillePatterns
		{
			get
			{
				return this.commonGrillePatterns;
			}
			set
			{
				this.commonGrillePatterns = value;
			}
		}

		public sealed override AGrilleApp CurrentCommonGrilleApp
		{
			get
			{
				return this.currentCommonGrilleApp;
			}
			set
			{
				this.currentCommonGrilleApp = value;
			}
		}

		public sealed override AGrillePattern CurrentCommonGrillePattern
		{
			get
			{
				return this.currentCommonGrillePattern;
			}
			set
			{
				this.currentCommonGrillePattern = value;
			}
		}

		public sealed override IDataAccess DataAccess
		{
			get
			{
				return this.odataaccess;
			}
			set
			{
				this.odataaccess = value;
			}
		}

		public override bool AlwaysMirrorMulls {
			set {
				this.bAlwaysMirrorMulls = value;
			}
			get {
				return this.bAlwaysMirrorMulls;
			}
		}

		public override bool MirrorMullsVisible {
			set {
				this.bMirrorMullsVisible = value;
			}
			get {
				return this.bMirrorMullsVisible;
			}
		}

		public override string DisplayName
		{
			get
			{
				return this.sDisplayName;
			}
			set
			{
				this.sDisplayName = value;
			}
		}

		public override string Name
		{
			get
			{
				return this.sName;
			}
			set
			{
				this.sName = value;
			}
		}

		public sealed override bool ShowLayoutQuestions
		{
			set
			{
				this.bShowLayoutQuestions = value;
			}
			get
			{
				return this.bShowLayoutQuestions;
			}
		}

		/// <summary>
		/// Read-only. Callers can change the returned list's contents but cannot replace the list.
		/// </summary>
		public sealed override WeltaRia.SubUnitList SubUnits
		{
			get
			{
				return this.m_SubUnits;
			}
		}

		public override DimensionList TipToTipDimensions {
			get {
				return this.m_oTipToTipDimensions;
			}
			set {
				this.m_oTipToTipDimensions = value;
			}
		}

		/// <summary>
		/// Counts the layout questions whose `Visible` is true. Questions of type `NumberWide` are
		/// counted only when `CountNumberWide` is true. For example, with three visible questions,
		/// one of them `NumberWide`, passing false gives 2 and passing true gives 3. Hidden
		/// questions are never counted. `layoutQuestions` must be non-null, because `foreach` over
		/// null throws.
		/// </summary>
		public sealed override int VisibleLayoutQuestions(bool CountNumberWide)
		{
			int ret;
			ret = 0;
			foreach (Question q in this.layoutQuestions)
			{
				if (q.Visible == true)
				{
					if (q.LayoutQuestionType == LayoutQuestionTypes.NumberWide)
					{
						if (CountNumberWide)
						{
							ret += 1;
						}
					}
					else
					{
						ret += 1;
					}
				}
			}
			return ret;
		}

		public sealed override WeltaRia.StandardList Standards
		{
			set
			{
				this.standards = value;
			}
			get
			{
				return this.standards;
			}
		}

		/// <summary>
		/// The setter stores nothing and only shows a message box, so assigning this property has
		/// no effect on the windows. The getter reads from `grid` and throws if `grid` is null.
		/// </summary>
		public sealed override WeltaRia.WindowList Windows
		{
			set
			{
				F.MessageBox.Show(WeltaRia.WindowClassLibraryResources.Strings.TheSetPropertyNeedsToBeRemovedFromThisClassYouShouldUseTheGridInstead);
			}
			get
			{
				//returns all windows created for this windowset
				return this.grid.Windows;
			}
		}

		/// <summary>
		/// Each `LookupAttrDim` overload forwards to `odataaccess.LookupDimAttr`. The integer forms
		/// turn `Code` and `Group` into strings with `ToString()` first, so 12 and 3 reach the data
		/// layer as "12" and "3".
		/// </summary>
		public sealed override string LookupAttrDim(string Code, string Group, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst)
		{
			return this.odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, roundFirst);
		}

		public sealed override string LookupAttrDim(string Code, string Group, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst, string bizSegment)
		{
			return this.odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, roundFirst, bizSegment);
		}

		public sealed override string LookupAttrDim(int Code, int Group, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst)
		{
			return this.odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, roundFirst);
		}

		public sealed override string LookupAttrDim(int Code, int Group, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst, string bizSegment)
		{
			return this.odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, roundFirst, bizSegment);
		}

		public sealed override string LookupAttrDim(string Code, string Group, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode)
		{
			return this.odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode);
		}

		/// <summary>
		/// Overloads that take a business segment but no rounding mode pass `RoundFirst.None`
		/// explicitly. Overloads without either call the shorter data-access overload, whose
		/// default lives in the data layer.
		/// </summary>
		public sealed override string LookupAttrDim(string Code, string Group, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, string bizSegment)
		{
			return this.odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, WeltaRia.Data.RoundFirst.None, bizSegment);
		}

		public sealed override string LookupAttrDim(int Code, int Group, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode)
		{
			return this.odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode);
		}

		public sealed override string LookupAttrDim(int Code, int Group, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, string bizSegment)
		{
			return this.odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, WeltaRia.Data.RoundFirst.None, bizSegment);
		}

		/// <summary>
		/// When no price book is given, the pricing overloads pass 0 as the price book. The
		/// exception is the float overload that takes `roundFirst` without a price book, which
		/// calls the data layer's own overload.
		/// </summary>
		public sealed override float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode)
		{
			return this.odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, 0);
		}

		public sealed override float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, int priceBook)
		{
			return this.odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook);
		}

		public sealed override float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
		{
			return this.odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook, bizSegment);
		}

		public sealed override float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst)
		{
			return this.odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst);
		}

		public sealed override float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst, int priceBook)
		{
			return this.odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst, priceBook);
		}

		public sealed override float LookupPricingDim(string PriceCode, string PriceGroup, float Width, float Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst, int priceBook, string bizSegment)
		{
			return this.odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst, priceBook, bizSegment);
		}

		/// <summary>
		/// The non-dimensional price lookup with no price book forwards 0, the same as the
		/// dimensional forms.
		/// </summary>
		public sealed override float LookupPricingNonDim(string PriceCode, string PriceGroup)
		{
			return this.odataaccess.LookupPricingNonDim(PriceCode, PriceGroup, 0);
		}

		public sealed override float LookupPricingNonDim(string PriceCode, string PriceGroup, int priceBook)
		{
			return this.odataaccess.LookupPricingNonDim(PriceCode, PriceGroup, priceBook);
		}

		public sealed override float LookupPricingNonDim(string PriceCode, string PriceGroup, int priceBook, string bizSegment)
		{
			return this.odataaccess.LookupPricingNonDim(PriceCode, PriceGroup, priceBook, bizSegment);
		}

		/// <summary>
		/// The attribute price lookup follows the same rule: a missing price book becomes 0.
		/// </summary>
		public sealed override float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2)
		{
			return this.odataaccess.LookupPricingAttr(PriceCode, PriceGroup, Attr1, Attr2, 0);
		}

		public sealed override float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2, int priceBook)
		{
			return this.odataaccess.LookupPricingAttr(PriceCode, PriceGroup, Attr1, Attr2, priceBook);
		}

		public sealed override float LookupPricingAttr(string PriceCode, string PriceGroup, string Attr1, string Attr2, int priceBook, string bizSegment)
		{
			return this.odataaccess.LookupPricingAttr(PriceCode, PriceGroup, Attr1, Attr2, priceBook, bizSegment);
		}

		/// <summary>
		/// The argument order changes here. The `Group` that callers pass first is passed last to
		/// the data layer, after the three attributes.
		/// </summary>
		public sealed override string LookupAttribute(string Group, string Attr1, string Attr2, string Attr3)
		{
			return this.odataaccess.LookupAttribute(Attr1, Attr2, Attr3, Group);
		}

		/// <summary>
		/// An integer group is turned into its decimal string before the call, for example 7
		/// becomes "7".
		/// </summary>
		public sealed override string LookupAttribute(int Group, string Attr1, string Attr2, string Attr3)
		{
			return this.odataaccess.LookupAttribute(Attr1, Attr2, Attr3, Group.ToString());
		}

		/// <summary>
		/// These overloads take width and height as strings and hand them through unparsed. Unlike
		/// the float form at 474, the `roundFirst` form here passes price book 0 explicitly.
		/// </summary>
		public sealed override float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst)
		{
			return this.odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst, 0);
		}

		public sealed override float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst, int priceBook)
		{
			return this.odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst, priceBook);
		}

		public sealed override float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst, int priceBook, string bizSegment)
		{
			return this.odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, roundFirst, priceBook, bizSegment);
		}

		public sealed override float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst)
		{
			return this.odataaccess.LookupPricingDim(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, roundFirst, 0);
		}

		public sealed override float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst, int priceBook)
		{
			return this.odataaccess.LookupPricingDim(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, roundFirst, priceBook);
		}

		public sealed override float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst, int priceBook, string bizSegment)
		{
			return this.odataaccess.LookupPricingDim(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, roundFirst, priceBook, bizSegment);
		}

		/// <summary>
		/// Without a rounding mode or price book, the call goes to the shortest data-access
		/// overload, so both defaults come from the data layer.
		/// </summary>
		public sealed override float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode)
		{
			return this.odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode);
		}

		public sealed override float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, int priceBook)
		{
			return this.odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook);
		}

		public sealed override float LookupPricingDim(string PriceCode, string PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
		{
			return this.odataaccess.LookupPricingDim(PriceCode, PriceGroup, Width, Height, ref ReturnCode, priceBook, bizSegment);
		}

		public sealed override float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode)
		{
			return this.odataaccess.LookupPricingDim(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode);
		}

		public sealed override float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, int priceBook)
		{
			return this.odataaccess.LookupPricingDim(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook);
		}

		public sealed override float LookupPricingDim(int PriceCode, int PriceGroup, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, int priceBook, string bizSegment)
		{
			return this.odataaccess.LookupPricingDim(PriceCode.ToString(), PriceGroup.ToString(), Width, Height, ref ReturnCode, priceBook, bizSegment);
		}

		/// <summary>
		/// This is the string-dimension version of `LookupAttrDim`. It uses the same forwarding and
		/// defaulting rules as the float forms at 419 to 456.
		/// </summary>
		public sealed override string LookupAttrDim(string Code, string Group, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst)
		{
			return this.odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, roundFirst);
		}

		public sealed override string LookupAttrDim(string Code, string Group, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst, string bizSegment)
		{
			return this.odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, roundFirst, bizSegment);
		}

		public sealed override string LookupAttrDim(int Code, int Group, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst)
		{
			return this.odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, roundFirst);
		}

		public sealed override string LookupAttrDim(int Code, int Group, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, WeltaRia.Data.RoundFirst roundFirst, string bizSegment)
		{
			return this.odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, roundFirst, bizSegment);
		}

		public sealed override string LookupAttrDim(string Code, string Group, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode)
		{
			return this.odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode);
		}

		public sealed override string LookupAttrDim(string Code, string Group, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, string bizSegment)
		{
			return this.odataaccess.LookupDimAttr(Code, Group, Width, Height, ref ReturnCode, WeltaRia.Data.RoundFirst.None, bizSegment);
		}

		public sealed override string LookupAttrDim(int Code, int Group, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode)
		{
			return this.odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode);
		}

		public sealed override string LookupAttrDim(int Code, int Group, string Width, string Height, ref WeltaRia.Data.PricingReturnCodes ReturnCode, string bizSegment)
		{
			return this.odataaccess.LookupDimAttr(Code.ToString(), Group.ToString(), Width, Height, ref ReturnCode, WeltaRia.Data.RoundFirst.None, bizSegment);
		}

		public sealed override int WSID
		{
			get
			{
				return this.wsid;
			}
			set
			{
				this.wsid = value;
			}
		}

		public sealed override int TreeID
		{
			get
			{
				return this.m_iTreeID;
			}
			set
			{
				this.m_iTreeID = value;
			}
		}

		/// <summary>
		/// The array reference itself is returned and stored, so changes a caller makes to its
		/// elements are seen through this property.
		/// </summary>
		public override int[] TreeParentIDs
		{
			get
			{
				return this.m_iTreeParentIDs;
			}
			set
			{
				this.m_iTreeParentIDs = value;
			}
		}

		public sealed override int TokenID
		{
			get
			{
				return this.m_iTokenID;
			}
			set
			{
				this.m_iTokenID = value;
			}
		}

		/// <summary>
		/// The row count is kept on the grid rather than in a field here, so it throws if `grid` is
		/// null.
		/// </summary>
		public sealed override int NumberHigh
		{
			set
			{
				this.grid.NumberHigh = value;
			}
			get
			{
				return this.grid.NumberHigh;
			}
		}

		public sealed override ZALDETIAArrayList HiddenWindowsetStandardGroups {
			set{
				this.alHiddenWindowsetStandardGroups = value;
			}
			get{
				return this.alHiddenWindowsetStandardGroups;
			}
		}

		public override float StartX {
			get {
				return this.fStartX;
			}
			set {
				this.fStartX = value;
			}
		}

		/// <summary>
		/// Derived from the start position plus `Width`. Setting it moves the start and keeps the
		/// width. For example, with `Width` 36, setting `EndX` to 100 makes `fStartX` 64.
		/// </summary>
		public sealed override float EndX {
			get {
				return fStartX + Width;
			}
			set {
				fStartX = value - Width;
			}
		}

		public override float StartY {
			get {
				return this.fStartY;
			}
			set {
				this.fStartY = value;
			}
		}

		/// <summary>
		/// Works the same way vertically. With `Height` 20, setting `EndY` to 50 makes `fStartY`
		/// 30.
		/// </summary>
		public sealed override float EndY {
			get {
				return fStartY + Height;
			}
			set {
				fStartY = value - Height;
			}
		}

		public sealed override string VisualIndicator{
			get{
				return this.m_strVisualIndicator;
			}
			set{
				if (m_strVisualIndicator != value){
					this.m_strVisualIndicator = value;
				}
			}
		}

		/// <summary>
		/// Reads `StartX` and `EndX` through the properties rather than the fields, so a subclass
		/// override of the non-sealed `StartX` changes the range tested.
		/// </summary>
		public sealed override bool OverlapsX(float RangeStartX, float RangeEndX)
		{
			return GeneralMath.RangesOverlap(this.StartX, this.EndX, RangeStartX, RangeEndX);
		}

		public sealed override bool OverlapsY(float RangeStartY, float RangeEndY)
		{
			return GeneralMath.RangesOverlap(this.StartY, this.EndY, RangeStartY, RangeEndY);
		}

		public sealed override ZALDETIARectangleF PreviousBox {
			get ;
			set ;
		}

        public override bool KeepGrowVisible
        {
            get
            {
                return bKeepGrowVisible;
            }
            set
            {
                bKeepGrowVisible = value;
            }
        }

		public sealed override TipToTipTypes TipToTipType
        {
            get
            {
                return this.eTipToTipType;
            }
            set
            {
                this.eTipToTipType = value;
            }
        }

		/// <summary>
		/// Does nothing when the value is unchanged, so setting the same value fires no hooks. The
		/// field is updated before `BeforeWindowSetGrowSizeChanged`, so that hook already sees the
		/// new value. After that come the `GrowSizeChanged` virtual hook and then the after-hook.
		/// </summary>
		public override bool GrowSize {
			set {
				if (this.bGrowSize != value) {
					WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset GrowSize Set");
					ParadigmPerformance oCounter = null;
					if ((this.ppl != null)) {
						oCounter = ppl.AddCounter("Windowset GrowSize Changed", "Windowset GrowSize Changed");
						oCounter.Start();
					}
					this.bGrowSize = value;

					try {
						if ((this.libraryobject != null)) {
							this.libraryobject.BeforeWindowSetGrowSizeChanged(this);
						}
						this.GrowSizeChanged();
						if ((this.libraryobject != null)) {
							this.libraryobject.AfterWindowSetGrowSizeChanged(this);
						}
					} catch (Exception ex) {
						if (! clsPKError.HandleError(ex)) {
							throw;
						}
					}
					if ((oCounter != null)) {
						oCounter.Stop();
					}

					WindowClassLibTraceHelper.EndDebugTrace(this);
				}
			}
			get {
				return this.bGrowSize;
			}
		}

		/// <summary>
		/// An empty hook that the `GrowSize` setter calls between the library's before- and
		/// after-notifications. Subclasses can override it to react to the change.
		/// </summary>
		public override void GrowSizeChanged() {}

		public sealed override int NumberWide
		{
			set
			{
				this.grid.NumberWide = value;
			}
			get
			{
				return this.grid.NumberWide;
			}
		}

		public override bool IsStandard
		{
			set
			{
				this.bStandard = value;
			}
			get
			{
				return this.bStandard;
			}
		}

		public sealed override DimensionList Dimensions
		{
			get
			{
				return this.dimensions;
			}
			set
			{
				this.dimensions = value;
			}
		}

		public sealed override LimitationList LimitationErrors
		{
			get
			{
				return this.limitationerrors;
			}
			set
			{
				this.limitationerrors = value;
			}
		}

		public sealed override PricingModifierList PricingModifiers
		{
			get
			{
				return this.pricingmodifiers;
			}
			set
			{
				this.pricingmodifiers = value;
			}
		}

        public override void InitDatabaseObjects() { 
        }

		/// <summary>
		/// Runs only when the parent window group allows BOM generation, so `ParentWindowGroup`
		/// must be non-null. Each window in the grid then generates its own BOM in grid order.
		/// </summary>
		public sealed override void GenerateBOM()
		{
			if (this.ParentWindowGroup.CanGenerateBOM)
			{
				WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset GenerateBOM");
				ParadigmPerformance CounterCalc = null;
				if ((this.ppl != null))
				{
					CounterCalc = this.ppl.AddCounter("Windowset Generate BOM", "Windowset Generate BOM");
					CounterCalc.Start();
				}
				foreach (AWindow w in this.grid.Windows)
				{
					try
					{
						w.GenerateBOM();
					}
					catch (Exception ex)
					{
						if (! clsPKError.HandleError(ex))
						{
							throw;
						}
					}
				}
				if ((CounterCalc != null))
				{
					CounterCalc.Stop();
				}
				WindowClassLibTraceHelper.EndDebugTrace(this);
			}
		}

		public sealed override WindowGrid WindowsGrid
		{
			get
			{
				return this.grid;
			}
			set
			{
				this.grid = value;
			}
		}

		public override float BasePrice
		{
			get
			{
				return baseprice;
			}
			set
			{
				this.baseprice = value;
			}
		}

		public sealed override SystemSettingList SystemSettings
		{
			set {
				this.systemsettings = value;
			}
			get {
				return this.systemsettings;
			}
		}

		/// <summary>
		/// This is the vertical mull list. `GetMirroredMull` and both `SetVerticalMull` overloads
		/// search this list.
		/// </summary>
		public sealed override MullList mulls
		{
			set
			{
				this.vmulls = value;
			}
			get
			{
				return this.vmulls;
			}
		}

		public sealed override MullList HmullsCustom
		{
			set
			{
				this.hmullscustom = value;
			}
			get
			{
				return this.hmullscustom;
			}
		}

		/// <summary>
		/// Returns the mull at the mirror position in the vertical list, or null. Mirroring applies
		/// only to a single row (`NumberHigh` of 1 or less) with at least two mulls.
		/// </summary>
		public override Mull GetMirroredMull(Guid MullID)
		{
			if (this.NumberHigh > 1 || this.mulls.Count < 2)
			{
				return null;
			}
			// `i` is kept after the loop. If the ID is not found, the loop ends with `i` equal to
			// `Count`, and the check below then returns null.
			int i;
			for (i = 0; i < this.vmulls.Count; i++)
			{
				if (this.vmulls[i].MullID == MullID)
				{
					break;
				}
			}
			if (i < this.vmulls.Count)
			{
				// The mirror index counts from the other end. With 5 mulls, index 1 pairs with 3
				// and index 0 pairs with 4. Index 2 pairs with itself, so the middle mull has no
				// mirror and null is returned.
				int i2 = this.vmulls.Count - i - 1;
				if (i2 != i)
				{
					return (Mull)this.vmulls[i2];
				}
			}
			return null;
		}

		/// <summary>
		/// Gives the mull with `MullID` a fixed custom width. `Value` and `Width` get the same
		/// number, the answer is cleared, and the answered-by markers are set back to `None`. If
		/// the ID is not found, no mull changes, but the refresh at the end still runs.
		/// </summary>
		public override void SetVerticalMull(Guid MullID, float Value, WeltaRia.MullTypes MullType, bool Mirror, WeltaRia.MullOption SelectedMullOption)
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset SetVerticalMull");
			int i;
			i = 0;
			WeltaRia.MullTypes type;
			// Holds the edited mull's type so the mirror can take it on. If the ID is not found,
			// it keeps `FieldMull`, but `GetMirroredMull` also returns null in that case, so this
			// default never reaches a mirror.
			type = MullTypes.FieldMull;
			foreach (Mull m in vmulls)
			{
			    if (m.MullID == MullID)
			    {
			        WeltaRia.Mull mOriginal;
			        // The clone is taken before any change, so `BeforeChangeMullWidth` receives
			        // the old state and the new state together.
			        mOriginal = (WeltaRia.Mull) m.Clone();
			        m.Value = Value;
			        m.Width = Value;
			        m.CurrentAnswer = null;
					m.MullValueAnsweredBy = AnsweredBy.None;
					m.IsCustom = true;
					m.SelectedMullOption = SelectedMullOption;
					m.MullOptionAnsweredBy = AnsweredBy.None;
					m.AnsweredBy = AnsweredBy.None;
			        if (this.libraryobject != null)
			        {
			            this.libraryobject.BeforeChangeMullWidth(mOriginal, m, this.oParentWindowGroup, this);
			        }
					type = m.MullType;
					break;
			    }
			    i++;
			}
			// The mirror partner takes the edited mull's type, not the `MullType` parameter. A
			// type change fires `BeforeChangeMullType` first.
			if (Mirror)
			{
			    Mull m2;
				m2 = this.GetMirroredMull(MullID);
			    if (m2 != null)
			    {
			        Mull origMullM2;
			        origMullM2 = (Mull) m2.Clone();
			        m2.MullType = type;
			        if (origMullM2.MullType != m2.MullType && this.libraryobject != null)
			        {
			            this.libraryobject.BeforeChangeMullType(origMullM2, m2, this.oParentWindowGroup, this);
			            // The clone is taken again after the type hook, so the later width hook's
			            // "original" already has the new type and differs only in width and
			            // answer.
			            origMullM2 = (Mull) m2.Clone();
			        }
			        m2.Value = Value;
			        m2.Width = Value;
			        m2.IsCustom = true;
					m2.SelectedMullOption = SelectedMullOption;
					m2.MullOptionAnsweredBy = AnsweredBy.None;
					m2.CurrentAnswer = null;
					m2.MullValueAnsweredBy = AnsweredBy.None;
					// Only the mirror partner has its `MullMirrorAnsweredBy` reset. The directly
					// edited mull keeps its value.
					m2.MullMirrorAnsweredBy = AnsweredBy.None;
					m2.AnsweredBy = AnsweredBy.None;
			        if (this.libraryobject != null)
			        {
			            this.libraryobject.BeforeChangeMullWidth(origMullM2, m2, this.oParentWindowGroup, this);
			        }
			    }
			}
			// While `bLoadingWindowset` is set, the windows are not refilled and the parent
			// group's mull window groups are not recalculated. They stay as they were until
			// another refresh runs.
			if (! this.bLoadingWindowset)
			{
			    this.FillWindowsWrap();
			    if (this.oParentWindowGroup != null)
			    {
			        this.oParentWindowGroup.CalcMullWindowGroups(false);
			    }
			}
			WindowClassLibTraceHelper.EndDebugTrace(this);
		}

		/// <summary>
		/// Answers the mull with a question answer instead of a fixed width. It marks the mull as
		/// not custom and leaves `Value` and `Width` untouched. The answered-by resets and library
		/// notifications follow the width overload.
		/// </summary>
		public override void SetVerticalMull(Guid MullID, Answer answer, WeltaRia.MullTypes MullType, bool Mirror, WeltaRia.MullOption SelectedMullOption)
		{
			WindowClassLibTraceHelper.AddDebugTrace(this, "Windowset SetVerticalMull");
			int i;
			i = 0;
			foreach (Mull m in this.vmulls)
			{
				if (m.MullID == MullID)
				{
					WeltaRia.Mull mOriginal;
					mOriginal = (WeltaRia.Mull)m.Clone();
					m.CurrentAnswer = answer;
					m.MullValueAnsweredBy = AnsweredBy.None;
					m.IsCustom = false;
					m.SelectedMullOption = SelectedMullOption;
					m.MullOptionAnsweredBy = AnsweredBy.None;
					m.AnsweredBy = AnsweredBy.None;
					if (libraryobject != null)
					{
						libraryobject.BeforeChangeMullWidth(mOriginal, m, oParentWindowGroup, this);
					}
					break;
				}
				i++;
			}
			if (Mirror)
			{
				WeltaRia.Mull m2;
				m2 = GetMirroredMull(MullID);
				if (m2 != null)
				{
					WeltaRia.Mull origMullM2;
					origMullM2 = (WeltaRia.Mull)m2.Clone();
					// Unlike the width overload, the mirror here takes the `MullType` argument, so
					// the two mulls of a pair can end up with different types.
					m2.MullType = MullType;
					// The single `&` evaluates both comparisons. Neither has side effects, so the
					// result is the same as with `&&`.
					if (origMullM2.MullType != m2.MullType & libraryobject != null)
					{
						libraryobject.BeforeChangeMullType(origMullM2, m2, oParentWindowGroup, this);
						// The clone is taken again after the type hook, so the width hook's
						// original already carries the new type.
						origMullM2 = (WeltaRia.Mull)m2.Clone();
					}
					m2.CurrentAnswer = answer;
					m2.MullValueAnsweredBy = AnsweredBy.None;
					m2.MullMirrorAnsweredBy = AnsweredBy.None;
					m2.IsCustom = false;
					m2.SelectedMullOption = SelectedMullOption;
					m2.MullOptionAnsweredBy = AnsweredBy.None;
					m2.AnsweredBy = AnsweredBy.None;
					m2.MullMirrorAnsweredBy = AnsweredBy.None;
					if (libraryobject != null)
					{
						libraryobject.BeforeChangeMullWidth(origMullM2, m2, oParentWindowGroup, this);
					}
				}
			}
			// The refresh is the same as in the width overload and is skipped while a load is in
			// progress.
			if (!bLoadingWindowset)
			{
				FillWindowsWrap();
				if (oParentWindowGroup != null)
				{
					oParentWindowGroup.CalcMullWindowGroups(false);
				}
			}
			WindowClassLibTraceHelper.EndDebugTrace(this);
		} 

    }

}
