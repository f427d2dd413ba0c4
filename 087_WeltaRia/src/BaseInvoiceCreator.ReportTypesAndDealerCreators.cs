/*
 * Holds the data carriers used when building the invoice report, along with a set of
 * dealer-specific invoice creators built on BaseInvoiceCreator. Each creator overrides
 * SetupInvoiceCreator, SetupLineItem or both, always calling the base method first and then adding
 * or overwriting a few HeadField or LIField slots. Most creators read these values from the custom
 * quote header XML at QuoteHeaderData/QuoteHeader/customcontrol/CustomQuoteHeader. Brivetia reads
 * its header values from attributes under QuoteHeaderData/QuoteHeader, and United reads client
 * billing data. SYVEZA also renders a 500 by 500 drawing per line item as a base64 string.
 */
using System;
using System.Data;
using System.Collections;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.User;
using ZALDETIA.IDataAccess;
using System.ComponentModel;

namespace WeltaRia
{
	/// <summary>
	///	This is the base class for the standard invoice report creator
	/// </summary>
	public partial class BaseInvoiceCreator : ZALDETIA.IInvoiceCreator.IInvoiceCreator
	{
	}

	// Mapping of price mod items as they appear in the price mod format string to 
	// Name/Dprice/Cprice format to be used in the invoice.
	public class PriceModCalculated
	{
		public string Name;
		public string Price;
		public string CPrice;
		public string DPrice;
		// Sequence set here is basically prone to conflict from customers wanting to combine similar data from
		// different services.
		public int SequenceID; // Multiple enabled services is set here by sequence ID of the service.
		public string Override;
		public string Custom;
		public string DisplayName;
		/// <summary>
		/// This field is used by a few to keep track of the original customer price but modified below to a calculated
		/// dollar amount overridden by the dealer.
		/// </summary>
		public string CustomerPrice;

		/// <summary>
		/// Every string field starts as an empty string, so a new instance has no null strings.
		/// SequenceID starts at -1 until a service sequence is assigned.
		/// </summary>
		public PriceModCalculated()
		{
			Name = "";
			Price = "";
			CPrice = "";
			DPrice = "";
			SequenceID = -1;
			this.Override = string.Empty;
			this.Custom = string.Empty;
			this.DisplayName = string.Empty;
			this.CustomerPrice = string.Empty;
		}
	}

	public class WindowData
	{
		/// <summary>
		/// No field in this class has an initializer, so each string stays null until a caller sets
		/// it.
		/// </summary>
		public string ID;
		// Add extra fields here.
		public string WID;
		public string ProductLine;
		public string ProductCode;
		public string WarehouseLocation;
	}

	public class LineItemExtraData
	{
		/// <summary>
		/// CaltatroInvoiceCreator.SetupLineItem reads RoughOpeningWidth and RoughOpeningHeight back
		/// with float.Parse for window line items. For those items both must hold numbers readable
		/// in the current culture, or that call throws.
		/// </summary>
		public string RoughOpeningHeight;
		public string RoughOpeningWidth;
		public string FrameHeight;
		public string FrameWidth;
		public string BrickmouldHeight;
		public string BrickmouldWidth;
		public string OverAllUnitSize;
		public string OverallRO;
		public string UValue;
		public string DPRating;
		public string SolarHeatGain;
		public string SolarHeatGain2;
		public string VisibleLightTransmittance;
		public string VisibleLightTransmittance2;
		public string AirInfiltration1;
		public string AirInfiltration2;
		public string LongConfigDesc;
		public string ShortConfigDesc;
		public string LongDescription;
		public string WarehouseLocation;

		// Extensions for Decontrol.
		public string DecTipToTiptype;
		public string DecBrickmouldHeight;
		public string DecBrickmouldWidth;
		public string DecMasonryHeight;
		public string DecMasonryWidth;
		public string DecRoughOpeningHeight;
		public string DecRoughOpeningWidth;

		// To be added to the end of the invoice column list.
		public clsNameValueList ExtraFields;
		/// <summary>
		/// Development Note: These extra fields are going to be written to the invoice report under <CustomFields> 
		/// Unlike the previously written custom fields under <extrafields> the name and value are saved as child nodes
		/// </summary>
		public clsNameValueLists CustomFieldCollection;

	}

	public class QuoteHeaderData
	{
		/// <summary>
		/// Header values are kept as strings and start null. Inside CreativeInvoiceCreator and
		/// BrivetiaInvoiceCreator, a nested private QuoteHeaderData hides this type, so the name
		/// there refers to the nested class.
		/// </summary>
		public string Carrier;
		public string PONumber;
		public string Tax1;
		public string Tax2;
		public string DateNeeded;
		public string PriceCode;
		public string Discount;
		public string OrderTakenBy;
		public string OrderPlacedBy;
		public string ShippingZone;
		public string ShippingBranch;
		public string ShippingBranchID;
		public string Comment;
		public string CustomDiscount;
		public string SalesTerms;
	}

	public class QuoteNotesData
	{
		/// <summary>
		/// All twenty-four fields are null strings until set. The numeric suffix is the only thing
		/// that groups a note with its name, modified date and modified user.
		/// </summary>
		public string QuoteNote1;
		public string QuoteNote2;
		public string QuoteNote3;
		public string QuoteNote4;
		public string QuoteNote5;
		public string QuoteNote6;
		public string QuoteNoteName1;
		public string QuoteNoteName2;
		public string QuoteNoteName3;
		public string QuoteNoteName4;
		public string QuoteNoteName5;
		public string QuoteNoteName6;
		public string LastModifiedDate1;
		public string LastModifiedDate2;
		public string LastModifiedDate3;
		public string LastModifiedDate4;
		public string LastModifiedDate5;
		public string LastModifiedDate6;
		public string LastModifiedUser1;
		public string LastModifiedUser2;
		public string LastModifiedUser3;
		public string LastModifiedUser4;
		public string LastModifiedUser5;
		public string LastModifiedUser6;
	}

	public class UserCompanyInfo
	{
		public string CompanyName;
		public string CompanyAddress1;
		public string CompanyAddress2;
		public string CompanyAddress3;
		public string CompanyCity;
		public string CompanyState;
		public string CompanyFax;
		public string CompanyPhone;
		public string CompanyZip;
		public string CompanyEmail;
	}

	public class ClientReportData
	{
		/// <summary>
		/// Every field has an initializer: strings start empty, ClientID starts as Guid.Empty and
		/// CurrencyCode as USD. No string field is null on a new instance.
		/// </summary>
		public Guid             ClientID             = Guid.Empty;
		public string           ClientName                	= "";
		public string           BillName                  	= "";
		public string           BillAddress1              	= "";
		public string           BillAddress2              	= "";
		public string           BillAddress3              	= "";
		public string           BillCity                  	= "";
		public string           BillState                 	= "";
		public string           BillZip                   	= "";
		public string           BillPhone                	= "";
		public string           BillMobilePhone             = string.Empty;
		public string           BillEmail                   = string.Empty;
		public string           BillFax                    	= "";
		public string           IntegrationID               = "";
		public string           IntegrationID2              = "";
		public string           IntegrationID3              = "";
		public string           ClientComments              = "";
		public string           ClientNotes                 = "";
		public string           ClientTerms                 = "";
		public CurrencyCodeTypes CurrencyCode				= CurrencyCodeTypes.USD;
		public string			DealerTax1					= "";
		public string			DealerTax2					= "";
	}

	public class WriteLineItemsParams
	{
		/// <summary>
		/// Stores the three references exactly as passed, with no null checks. The bundle lets the
		/// quote, its line item master and the validating XML writer travel together as one
		/// argument.
		/// </summary>
		public WriteLineItemsParams(clsQuotation quote, clsLineItemMaster lineItemMaster, XmlWriterValidationWrapper writer)
		{
			this.QuoteData = quote;
			this.LIM = lineItemMaster;
			this.XmlTextWriter = writer;
		}

		public clsQuotation QuoteData { get; set; }
		public clsLineItemMaster  LIM { get; set; }
		public XmlWriterValidationWrapper XmlTextWriter { get; set; }
	}

    // This is an invoice creator that extends the base invoice creator
    // and provides customization/overrides for it.
    public class CreativeInvoiceCreator : BaseInvoiceCreator
    {
        #region Methods

        public CreativeInvoiceCreator()
        {
        }

        /// <summary>
        /// The base setup runs first, so the general header fields are filled before the Creative
        /// extras are laid over HeadField17 to HeadField19.
        /// </summary>
        public override void SetupInvoiceCreator(clsQuotation QuoteData,
            User.clsUser oUser,
            ZALDETIA.IDataAccess.IDataAccess oDA)
        {
            base.SetupInvoiceCreator(QuoteData, oUser, oDA);

            // Set additional general information that is Creative specific.
            this.SetCreativeExtraHeaderData(QuoteData);
        }

        /// <summary>
        /// The XML is parsed only when it is non-null and non-empty. Otherwise HeadField17 to
        /// HeadField19 keep whatever the base setup left in them.
        /// </summary>
        private void SetCreativeExtraHeaderData(clsQuotation QuoteData)
        {
            if (QuoteData.QuoteHeader.QuoteHeaderXML != null && QuoteData.QuoteHeader.QuoteHeaderXML.Length > 0)
            {
                QuoteHeaderData q = GetCreativeQuoteHeaderData(QuoteData.QuoteHeader.QuoteHeaderXML);
                // These fields are null if the XML lacks the
                // QuoteHeaderData/QuoteHeader/customcontrol/CustomQuoteHeader path, because the
                // returned object is then left unfilled.
                this.HeadField17 = q.CMOOrderNumber;
                this.HeadField18 = q.MarkCarton;
                this.HeadField19 = q.ShippingInstructions;
            }
        }

        /// <summary>
        /// Walks root &gt; QuoteHeaderData &gt; QuoteHeader &gt; customcontrol &gt;
        /// CustomQuoteHeader, stopping quietly with null fields if any step is missing. sXML must
        /// be non-null because Length is read directly. Once CustomQuoteHeader exists,
        /// cmoordernumber, markcarton and shippinginstructions must all be present, or InnerText on
        /// a null node throws.
        /// </summary>
        private QuoteHeaderData GetCreativeQuoteHeaderData(string sXML)
        {
            QuoteHeaderData hd = new QuoteHeaderData();
            System.Xml.XmlDocument d = new System.Xml.XmlDocument();
            if (sXML.Length > 0)
            {
                // LoadXml throws XmlException on malformed text, and that exception reaches
                // SetupInvoiceCreator's caller.
                d.LoadXml(sXML);
                System.Xml.XmlNode Root = d.DocumentElement;
                // A bare name in SelectSingleNode selects a direct child element of that name. The
                // root element's own name is never checked.
                System.Xml.XmlNode QHDNode = Root.SelectSingleNode("QuoteHeaderData");
                if (QHDNode != null)
                {
                    System.Xml.XmlNode sNode = QHDNode.SelectSingleNode("QuoteHeader");
                    if (sNode != null)
                    {
                        System.Xml.XmlNode CCNode = sNode.SelectSingleNode("customcontrol");
                        if (CCNode != null)
                        {
                            System.Xml.XmlNode CNode = CCNode.SelectSingleNode("CustomQuoteHeader");
                            if (CNode != null)
                            {
                                System.Xml.XmlNode fieldNode;
                                fieldNode = CNode.SelectSingleNode("cmoordernumber");
                                hd.CMOOrderNumber = fieldNode.InnerText;
                                fieldNode = CNode.SelectSingleNode("markcarton");
                                hd.MarkCarton = fieldNode.InnerText;
                                fieldNode = CNode.SelectSingleNode("shippinginstructions");
                                hd.ShippingInstructions = fieldNode.InnerText;
                            }
                        }
                    }
                }
            }
            return hd;
        }
        #endregion

        #region Private Types

        /// <summary>
        /// Private nested type that hides the namespace-level QuoteHeaderData inside this class. It
        /// carries only the three Creative header values.
        /// </summary>
        private class QuoteHeaderData
        {
            public string CMOOrderNumber;
            public string MarkCarton;
            public string ShippingInstructions;
        }
        #endregion
    }

    // This is an invoice creator that extends the base invoice creator
    // and provides customization/overrides for it.
    public class LanrevelInvoiceCreator : BaseInvoiceCreator
    {
        #region Methods

        public LanrevelInvoiceCreator()
        {
        }

        /// <summary>
        /// Unlike the Creative creator, this always assigns HeadField17. It becomes an empty string
        /// when the header XML is empty or the path is missing, replacing any base value.
        /// </summary>
        public override void SetupInvoiceCreator(clsQuotation QuoteData,
            User.clsUser oUser,
            ZALDETIA.IDataAccess.IDataAccess oDA)
        {
            base.SetupInvoiceCreator(QuoteData, oUser, oDA);

            // Set additional general information that is Lanrevel specific.
            string sLanrevelQuoteNumber = GetLanrevelExtraData(QuoteData.QuoteHeader.QuoteHeaderXML);
            this.HeadField17 = sLanrevelQuoteNumber;
        }

        private string GetLanrevelExtraData(string sXML)
        {
            // Starts as an empty string, so an empty or absent path yields "" rather than null.
            string LanrevelQuoteNumber = "";
            //Put the Lanrevel stuff
            System.Xml.XmlDocument d = new System.Xml.XmlDocument();
            // Null and empty XML are both handled here, so callers need no guard.
            if (sXML != null && sXML.Length > 0)
            {
                d.LoadXml(sXML);
                System.Xml.XmlNode Root = d.DocumentElement;
                System.Xml.XmlNode QHDNode = Root.SelectSingleNode("QuoteHeaderData");
                if (QHDNode != null)
                {
                    System.Xml.XmlNode sNode = QHDNode.SelectSingleNode("QuoteHeader");
                    if (sNode != null)
                    {
                        System.Xml.XmlNode CCNode = sNode.SelectSingleNode("customcontrol");
                        if (CCNode != null)
                        {
                            System.Xml.XmlNode CNode = CCNode.SelectSingleNode("CustomQuoteHeader");
                            if (CNode != null)
                            {
                                // Once CustomQuoteHeader exists, its hurdquotenumber child must
                                // exist too, or InnerText on a null node throws.
                                LanrevelQuoteNumber = CNode.SelectSingleNode("hurdquotenumber").InnerText;
                            }
                        }
                    }
                }
            }
            return LanrevelQuoteNumber;
        }
        #endregion
    }

    // This is an invoice creator that extends the base invoice creator
    // and provides customization/overrides for it.
    public class ValvoNoInvoiceCreator : BaseInvoiceCreator
    {
        #region Methods

        public ValvoNoInvoiceCreator()
        {
        }

        /// <summary>
        /// HeadField17 receives JobType, which is null when the header XML is empty or the
        /// CustomQuoteHeader path is missing.
        /// </summary>
        public override void SetupInvoiceCreator(clsQuotation QuoteData,
            User.clsUser oUser,
            ZALDETIA.IDataAccess.IDataAccess oDA)
        {
            base.SetupInvoiceCreator(QuoteData, oUser, oDA);

            // Set additional general information that is Valvono specific.
            ValvoNoExtraData kkd = GetValvoNoExtraData(QuoteData.QuoteHeader.QuoteHeaderXML);
            this.HeadField17 = kkd.JobType;
        }

        /// <summary>
        /// Follows the same element path as the other dealer readers. An empty or null string gives
        /// an object whose JobType is null.
        /// </summary>
        private ValvoNoExtraData GetValvoNoExtraData(string sXML)
        {
            ValvoNoExtraData m_ValvoNoData = new ValvoNoExtraData();
            System.Xml.XmlDocument d = new System.Xml.XmlDocument();
            if (sXML != null && sXML.Length > 0)
            {
                d.LoadXml(sXML);
                System.Xml.XmlNode Root = d.DocumentElement;
                System.Xml.XmlNode QHDNode = Root.SelectSingleNode("QuoteHeaderData");
                if (QHDNode != null)
                {
                    System.Xml.XmlNode sNode = QHDNode.SelectSingleNode("QuoteHeader");
                    if (sNode != null)
                    {
                        System.Xml.XmlNode CCNode = sNode.SelectSingleNode("customcontrol");
                        if (CCNode != null)
                        {
                            System.Xml.XmlNode JCNode = CCNode.SelectSingleNode("CustomQuoteHeader");
                            if (JCNode != null)
                            {
                                System.Xml.XmlNode fieldNode;
                                fieldNode = JCNode.SelectSingleNode("jobtype");
                                // Once CustomQuoteHeader exists, a jobtype child is required;
                                // otherwise fieldNode is null and InnerText throws.
                                m_ValvoNoData.JobType = fieldNode.InnerText;
                            }
                        }
                    }
                }
            }
            return m_ValvoNoData;
        }

        //This will record the data from the Custom Quote Header
        private class ValvoNoExtraData
        {
            #region Declarations

            public string JobType;
            #endregion
        }

        #endregion
    }

    // This is an invoice creator that extends the base invoice creator
    // and provides customization/overrides for it.  This one is for SYVEZA!
    public class SYVEZAInvoiceCreator : BaseInvoiceCreator
    {
        // constructor
        public SYVEZAInvoiceCreator()
        {
        }

        /// <summary>
        /// Maps six custom header values onto HeadField17 to HeadField22 after the base setup. Any
        /// value absent from the XML arrives as null.
        /// </summary>
        public override void SetupInvoiceCreator(clsQuotation QuoteData,							User.clsUser oUser,							ZALDETIA.IDataAccess.IDataAccess oDA)
        {
            base.SetupInvoiceCreator(QuoteData, oUser, oDA);

            // Set additional general information that is SYVEZAWindows specific.
            SYVEZAExtraData k = GetSYVEZAExtraData(QuoteData.QuoteHeader.QuoteHeaderXML);
            this.HeadField17 = k.PNumber;
            this.HeadField18 = k.ORDXOrderNumber;
            this.HeadField19 = k.IQOrderNumber;
            this.HeadField20 = k.VariantID;
            this.HeadField21 = k.ORCAID;
            this.HeadField22 = k.LeadTime;
        }

        /// <summary>
        /// Unlike the Creative, Lanrevel and ValvoNo readers, each child element here is optional.
        /// A missing one simply leaves its field null, so partial headers never throw past the path
        /// lookup.
        /// </summary>
        private SYVEZAExtraData GetSYVEZAExtraData(string sXML)
        {
            SYVEZAExtraData m_SYVEZAData = new SYVEZAExtraData();
            System.Xml.XmlDocument d = new System.Xml.XmlDocument();
            if (sXML != null && sXML.Length > 0)
            {
                d.LoadXml(sXML);
                System.Xml.XmlNode Root = d.DocumentElement;
                System.Xml.XmlNode QHDNode = Root.SelectSingleNode("QuoteHeaderData");
                if (QHDNode != null)
                {
                    System.Xml.XmlNode sNode = QHDNode.SelectSingleNode("QuoteHeader");
                    if (sNode != null)
                    {
                        System.Xml.XmlNode CCNode = sNode.SelectSingleNode("customcontrol");
                        if (CCNode != null)
                        {
                            System.Xml.XmlNode CNode = CCNode.SelectSingleNode("CustomQuoteHeader");
                            if (CNode != null)
                            {
                                System.Xml.XmlNode fieldNode;
                                fieldNode = CNode.SelectSingleNode("iqordernumber");
                                if (fieldNode != null)
                                {
                                    m_SYVEZAData.IQOrderNumber = fieldNode.InnerText;
                                }
                                fieldNode = CNode.SelectSingleNode("ordxordernumber");
                                if (fieldNode != null)
                                {
                                    m_SYVEZAData.ORDXOrderNumber = fieldNode.InnerText;
                                }
                                fieldNode = CNode.SelectSingleNode("pnumber");
                                if (fieldNode != null)
                                {
                                    m_SYVEZAData.PNumber = fieldNode.InnerText;
                                }
                                fieldNode = CNode.SelectSingleNode("variantid");
                                if (fieldNode != null)
                                {
                                    m_SYVEZAData.VariantID = fieldNode.InnerText;
                                }
                                fieldNode = CNode.SelectSingleNode("orcaid");
                                if (fieldNode != null)
                                {
                                    m_SYVEZAData.ORCAID = fieldNode.InnerText;
                                }
                                // The lead time comes from an element named kmlleadtime, not
                                // leadtime.
                                fieldNode = CNode.SelectSingleNode("kmlleadtime");
                                if (fieldNode != null)
                                {
                                    m_SYVEZAData.LeadTime = fieldNode.InnerText;
                                }

                            }

                        }
                    }

                }
            }
            return m_SYVEZAData;
        }
        //This will record the data from the Custom Quote Header
        private class SYVEZAExtraData
        {
            #region Declarations

            public string IQOrderNumber;
            public string ORDXOrderNumber;
            public string PNumber;
            public string VariantID;
            public string ORCAID;
            public string LeadTime;
            #endregion


        }

        /// <summary>
        /// Only the extra field named "SYVEZACutList" is written raw; every other extra field goes
        /// through the base handling.
        /// </summary>
        protected override bool ShouldWriteRawExtraField(clsNameValue extraField)
        {
            // The == comparison is ordinal and case-sensitive, so a field named with different
            // casing takes the base path.
            return extraField.Name == "SYVEZACutList";
        }

        /// <summary>
        /// After the base line item setup, LIField20 is replaced with a 500 by 500 base64 image
        /// built for this line item.
        /// </summary>
        protected override void SetupLineItem(clsQuotation QuoteData, clsLineItemMaster oLIM, clsLineItem oLI)
        {
            base.SetupLineItem(QuoteData, oLIM, oLI);

            this.LIField20 = this.GenerateSYVEZAExtraImage(QuoteData, oLIM, oLI);
        }

        /// <summary>
        /// Chooses the image source in priority order: the special unit drawing, then the
        /// serialized drawing primes, then the stored line item image, and finally a blank white
        /// square. Every line item therefore gets some image string.
        /// </summary>
        private string GenerateSYVEZAExtraImage(clsQuotation QuoteData, clsLineItemMaster oLIM, clsLineItem oLI)
        {
            string bits = "";//Need a Value So It isn't null
            // Every branch produces output at 500 by 500, whatever the source size.
            int ImageWidth = 500;
            int ImageHeight = 500;

            if (oLI.SpecialUnitDrawingSet)
            {
                // Write the prime stream
                ArrayList PrimeContainerCollection = (new DorroTo.RenderControl.Primes.PrimeConverter()).ConvertStreamToPrimes(oLI.SpecialUnitDrawing);

                // Both patterns match anywhere in a layer name, ignoring case. The grille check
                // must run first: every name containing "Grille Dimensions" also contains
                // "Dimensions" and would otherwise be hidden.
                System.Text.RegularExpressions.Regex rx = new System.Text.RegularExpressions.Regex("Grille Dimensions", System.Text.RegularExpressions.RegexOptions.IgnoreCase);
                System.Text.RegularExpressions.Regex nx = new System.Text.RegularExpressions.Regex("Dimensions", System.Text.RegularExpressions.RegexOptions.IgnoreCase);

                foreach (DorroTo.RenderControl.Primes.PrimeContainer pc in PrimeContainerCollection)
                {
                    foreach (DorroTo.RenderControl.Primes.LayerContainer l in pc.oLayers)
                    {
                        // Example: "Grille Dimensions Top" is made visible, "Frame dimensions" is
                        // hidden, and "Glass" keeps its current visibility.
                        if (rx.IsMatch(l.sLayerName))
                        {
                            l.Invisible = false;
                        }
                        else if (nx.IsMatch(l.sLayerName))
                        {
                            l.Invisible = true;
                        }
                    }
                }

                // The adjusted containers are rendered and encoded at 500 by 500 in one call, so
                // the layer changes above show in the output.
                bits = (new DorroTo.RenderControl.Primes.PrimeConverter()).PrimesToBase64(PrimeContainerCollection, ImageWidth, ImageHeight);
            }
            else if (oLI.SerializedDrawingPrimesNative != null)
            {
                // Rendering options come from the base creator's LI settings, so this drawing
                // follows the same dimension, text, wire and colour choices as other line item
                // drawings.
                DorroTo.RenderControl.RenderDrawing oRD = new DorroTo.RenderControl.RenderDrawing();
                oRD.HideDimensions = this.LIHideDimensions;
                oRD.HideTextPrimes = this.LIHideTextPrimes;
                oRD.WireOnly = this.LIWireOnly;
                oRD.BlackOnWhite = this.LIBlackOnWhite;
                oRD.IncludeInvisibleLayersLimit = true;
                oRD.ShowInvisibleLayers = true;
                // The converted containers are held by the renderer, so the layer toggles below
                // change what DrawOnMe draws.
                oRD.PrimeContainers = (new DorroTo.RenderControl.Primes.PrimeConverter()).ConvertStreamToPrimes(oLI.SerializedDrawingPrimes);

                System.Text.RegularExpressions.Regex rx = new System.Text.RegularExpressions.Regex("Grille Dimensions", System.Text.RegularExpressions.RegexOptions.IgnoreCase);
                System.Text.RegularExpressions.Regex nx = new System.Text.RegularExpressions.Regex("Dimensions", System.Text.RegularExpressions.RegexOptions.IgnoreCase);

                // Applies the same grille-visible, other-dimensions-hidden rule as the special
                // drawing branch.
                foreach (DorroTo.RenderControl.Primes.PrimeContainer pc in oRD.PrimeContainers)
                {
                    foreach (DorroTo.RenderControl.Primes.LayerContainer l in pc.oLayers)
                    {
                        if (rx.IsMatch(l.sLayerName))
                        {
                            l.Invisible = false;
                        }
                        else if (nx.IsMatch(l.sLayerName))
                        {
                            l.Invisible = true;
                        }
                    }
                }

                // Write the bits
                System.Drawing.Image img;

                // create a thumbnail out of it
                img = new System.Drawing.Bitmap(ImageWidth, ImageHeight);
                // Use the rendering to render the image to the image instead of the graphics control.
                oRD.DrawOnMe(System.Drawing.Graphics.FromImage(img), img.Width, img.Height, oRD.BlackOnWhite, oRD.WireOnly);

                // The rendered bitmap is encoded with ToPngBase64, the same helper the remaining
                // branches use.
                bits = ToPngBase64(img);

                img = null;
            }
            else if (oLI.Image != null)
            {
                // scale the line item image to the thumbnail size
                System.Drawing.Bitmap img = new System.Drawing.Bitmap(oLI.GetImage(), ImageWidth, ImageHeight);
                // The Bitmap(Image, width, height) constructor above stretches the stored image to
                // 500 by 500 regardless of its aspect ratio.
                bits = ToPngBase64(img);
            }
            else
            {
                // create a thumbnail out of it
                System.Drawing.Bitmap img = new System.Drawing.Bitmap(ImageWidth, ImageHeight);
                // With no drawing or image, a blank placeholder of the same size is still
                // produced, so LIField20 is never left unset by this method.
                using (System.Drawing.Graphics memGrfx = System.Drawing.Graphics.FromImage(img))
                {
                    // Paints the new bitmap white before encoding, so the placeholder shows as a
                    // white square.
                    memGrfx.Clear(System.Drawing.Color.White);
                    bits = ToPngBase64(img);
                }
            }

            return bits;

        }

    }

    // This is an invoice creator that extends the base invoice creator
    // and provides customization/overrides for it.
    public class BrivetiaInvoiceCreator : BaseInvoiceCreator
    {
        #region Methods

        public BrivetiaInvoiceCreator()
        {
        }

        public override void SetupInvoiceCreator(clsQuotation QuoteData,
            User.clsUser oUser,
            ZALDETIA.IDataAccess.IDataAccess oDA)
        {
            // The base setup runs first, then the Brivetia attribute-based header values fill
            // HeadField17 to HeadField28.
            base.SetupInvoiceCreator(QuoteData, oUser, oDA);

            // Set additional general information that is Brivetia specific.
            this.SetBrivetiaExtraHeaderData(QuoteData);
        }

        /// <summary>
        /// LIField4 receives this line item's load date from the header XML, or an empty string
        /// when none is found.
        /// </summary>
        protected override void SetupLineItem(clsQuotation QuoteData, clsLineItemMaster oLIM, clsLineItem oLI)
        {
            base.SetupLineItem(QuoteData, oLIM, oLI);

            this.LIField4 = GetLoadDate(QuoteData, oLI);
        }

        /// <summary>
        /// Looks under root &gt; LoadDates &gt; LineItems for the child whose LineItemID text
        /// matches this line item and returns its LoadDate as a short date string. The parse
        /// culture and date format can be set by attributes on LineItems.
        /// </summary>
        private string GetLoadDate(clsQuotation QuoteData, clsLineItem oLI)
        {
            string sLoadDate = "";
            bool useNewDateFormat = false;
            if (QuoteData.QuoteHeader.QuoteHeaderXML != null && QuoteData.QuoteHeader.QuoteHeaderXML.Length > 0)
            {
                System.Xml.XmlDocument d = new System.Xml.XmlDocument();
                d.LoadXml(QuoteData.QuoteHeader.QuoteHeaderXML);
                System.Xml.XmlNode Root = d.DocumentElement;
                // When LoadDates is present, it must contain a LineItems child; otherwise the
                // attribute check below dereferences null.
                System.Xml.XmlNode LoadDatesNode = Root.SelectSingleNode("LoadDates");
                if (LoadDatesNode != null)
                {
                    System.IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;
                    System.Xml.XmlNode LineItemsNode = LoadDatesNode.SelectSingleNode("LineItems");
                    if (LineItemsNode.Attributes != null)
                    {
                        // A CultureInfo attribute names the culture used to parse dates, passed
                        // with useUserOverride set to true. Without it, parsing uses the invariant
                        // culture.
                        System.Xml.XmlNode CulturNode = LineItemsNode.Attributes.GetNamedItem("CultureInfo");
                        if (CulturNode != null)
                        {
                            provider = new System.Globalization.CultureInfo(CulturNode.Value, true);
                        }
                        // Only the presence of NewDateFormat matters; its value is never read.
                        CulturNode = LineItemsNode.Attributes.GetNamedItem("NewDateFormat");
                        if (CulturNode != null)
                        {
                            useNewDateFormat = true;
                        }
                    }
                    // Each child must have a LineItemID element. The matching child must also have
                    // a LoadDate element, or InnerText on null throws.
                    foreach (System.Xml.XmlNode LoadNode in LineItemsNode.ChildNodes)
                    {
                        // The comparison is textual, so the XML must store the ID in exactly the
                        // form LineItemID.ToString() produces.
                        if (LoadNode.SelectSingleNode("LineItemID").InnerText == oLI.LineItemID.ToString())
                        {
                            // An empty LoadDate leaves the result as an empty string, but the loop
                            // still stops at the matching child.
                            if (LoadNode.SelectSingleNode("LoadDate").InnerText.Length > 0)
                            {
                                DateTime dt = DateTime.MinValue;
                                if (useNewDateFormat)
                                {
                                    // The exact format requires a four-digit year, two-digit month
                                    // and two-digit day joined by hyphens. Any other shape throws
                                    // FormatException.
                                    dt = DateTime.ParseExact(LoadNode.SelectSingleNode("LoadDate").InnerText, "yyyy-MM-dd", provider);
                                }
                                else
                                {
                                    // Free-form parse whose day/month order and separators follow
                                    // the provider's culture.
                                    dt = DateTime.Parse(LoadNode.SelectSingleNode("LoadDate").InnerText, provider);
                                }
                                // Output uses the current thread culture's short date pattern, not
                                // the provider used for parsing.
                                sLoadDate = dt.ToShortDateString();
                            }
                            // The first matching child wins; later duplicates for the same line
                            // item are ignored.
                            break;
                        }
                    }
                }
            }
            return sLoadDate;
        }

        /// <summary>
        /// Runs only when the header XML is non-empty, because GetBrivetiaQuoteHeaderData itself
        /// does no null or empty check.
        /// </summary>
        private void SetBrivetiaExtraHeaderData(clsQuotation QuoteData)
        {
            if (QuoteData.QuoteHeader.QuoteHeaderXML != null && QuoteData.QuoteHeader.QuoteHeaderXML.Length > 0)
            {
                QuoteHeaderData q = GetBrivetiaQuoteHeaderData(QuoteData.QuoteHeader.QuoteHeaderXML);
                // A missing orderplacedby element, or one without attributes, leaves OrderPlacedBy
                // null, which is turned into an empty string here.
                if (q.OrderPlacedBy == null)
                {
                    this.HeadField17 = "";
                }
                else
                {
                    this.HeadField17 = q.OrderPlacedBy;
                }
                this.HeadField18 = q.OrderType;
                this.HeadField19 = q.Tag;
                // Booleans become "True" or "False", and the floats are formatted in the current
                // culture. An absent loaddate leaves DateTime.MinValue, so HeadField21 then shows
                // that value's short date rather than an empty string.
                this.HeadField20 = q.ShipComplete.ToString();
                this.HeadField21 = q.LoadDate.ToShortDateString();
                this.HeadField22 = q.RouteCode;
                this.HeadField23 = q.Discount1.ToString();
                this.HeadField24 = q.Discount2.ToString();
                this.HeadField25 = q.Discount3.ToString();
                this.HeadField26 = q.Freight.ToString();
                this.HeadField27 = q.LabelType;
                this.HeadField28 = q.Rebateable.ToString();
            }
        }

        /// <summary>
        /// Reads each value from the first attribute of its element under
        /// QuoteHeaderData/QuoteHeader; the attribute's name is ignored. When QuoteHeaderData
        /// exists, QuoteHeader must exist too, since sNode is used without a null check.
        /// </summary>
        private QuoteHeaderData GetBrivetiaQuoteHeaderData(string sXML)
        {
            QuoteHeaderData hd = new QuoteHeaderData();
            System.Xml.XmlDocument d = new System.Xml.XmlDocument();
            d.LoadXml(sXML);
            System.Xml.XmlNode Root = d.DocumentElement;
            System.Xml.XmlNode QHDNode = Root.SelectSingleNode("QuoteHeaderData");
            if (QHDNode != null)
            {
                System.Xml.XmlNode sNode = QHDNode.SelectSingleNode("QuoteHeader");
                System.Xml.XmlNode fieldNode;
                System.IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;
                // An optional CultureInfo attribute on QuoteHeader sets the culture for number and
                // date parsing; the invariant culture is the default.
                if (sNode.Attributes != null)
                {
                    fieldNode = sNode.Attributes.GetNamedItem("CultureInfo");
                    if (fieldNode != null)
                    {
                        provider = new System.Globalization.CultureInfo(fieldNode.Value, true);
                    }
                }
                fieldNode = sNode.SelectSingleNode("ordertype");
                if (fieldNode != null)
                {
                    // Elements read through Attributes[0] must carry at least one attribute, or
                    // the index throws. Only orderplacedby, ordertakenby and rebateable check
                    // Count first.
                    hd.OrderType = fieldNode.Attributes[0].Value;
                }
                fieldNode = sNode.SelectSingleNode("routecode");
                if (fieldNode != null)
                {
                    hd.RouteCode = fieldNode.Attributes[0].Value;
                }
                fieldNode = sNode.SelectSingleNode("discount1");
                if (fieldNode != null)
                {
                    // Parsing uses the chosen culture, so "12,5" gives 12.5 under a comma-decimal
                    // culture but throws or misreads under the invariant one.
                    hd.Discount1 = Single.Parse(fieldNode.Attributes[0].Value, provider);
                }
                fieldNode = sNode.SelectSingleNode("discount2");
                if (fieldNode != null)
                {
                    hd.Discount2 = Single.Parse(fieldNode.Attributes[0].Value, provider);
                }
                fieldNode = sNode.SelectSingleNode("discount3");
                if (fieldNode != null)
                {
                    hd.Discount3 = Single.Parse(fieldNode.Attributes[0].Value, provider);
                }
                fieldNode = sNode.SelectSingleNode("freightamount");
                if (fieldNode != null)
                {
                    // An empty freightamount value becomes 0 instead of failing Single.Parse.
                    if (fieldNode.Attributes[0].Value.Length > 0)
                    {
                        hd.Freight = Single.Parse(fieldNode.Attributes[0].Value, provider);
                    }
                    else
                    {
                        hd.Freight = 0;
                    }
                }
                fieldNode = sNode.SelectSingleNode("comment");
                if (fieldNode != null)
                {
                    hd.Comment = fieldNode.Attributes[0].Value;
                }
                fieldNode = sNode.SelectSingleNode("tag");
                if (fieldNode != null)
                {
                    hd.Tag = fieldNode.Attributes[0].Value;
                }
                fieldNode = sNode.SelectSingleNode("loaddate");
                if (fieldNode != null)
                {
                    // An absent loaddate element leaves LoadDate at DateTime.MinValue.
                    hd.LoadDate = DateTime.Parse(fieldNode.Attributes[0].Value, provider);
                }
                fieldNode = sNode.SelectSingleNode("shipcomplete");
                if (fieldNode != null)
                {
                    // Boolean.Parse accepts "True" or "False" in any casing, with surrounding
                    // whitespace; "1" or "yes" throw FormatException.
                    hd.ShipComplete = Boolean.Parse(fieldNode.Attributes[0].Value);
                }
                fieldNode = sNode.SelectSingleNode("labeltype");
                if (fieldNode != null)
                {
                    hd.LabelType = fieldNode.Attributes[0].Value;
                }
                fieldNode = sNode.SelectSingleNode("orderplacedby");
                if (fieldNode != null)
                {
                    // A bare element with no attributes is tolerated here and leaves the field
                    // null.
                    if (fieldNode.Attributes.Count > 0)
                    {
                        hd.OrderPlacedBy = fieldNode.Attributes[0].Value;
                    }
                }
                fieldNode = sNode.SelectSingleNode("ordertakenby");
                if (fieldNode != null)
                {
                    if (fieldNode.Attributes.Count > 0)
                    {
                        hd.OrderTakenBy = fieldNode.Attributes[0].Value;
                    }
                }
                fieldNode = sNode.SelectSingleNode("rebateable");
                if (fieldNode != null)
                {
                    if (fieldNode.Attributes.Count > 0)
                    {
                        hd.Rebateable = Boolean.Parse(fieldNode.Attributes[0].Value);
                    }
                }
            }
            return hd;
        }
        #endregion

        #region Types

        /// <summary>
        /// Private nested type that hides the namespace-level QuoteHeaderData inside this class.
        /// Unparsed floats stay 0, LoadDate stays DateTime.MinValue, and ShipComplete stays false.
        /// </summary>
        private class QuoteHeaderData
        {
            public float Freight;
            public float Discount1;
            public float Discount2;
            public float Discount3;
            public string RouteCode;
            public string OrderType;
            public string Comment;
            public string Tag;
            public DateTime LoadDate;
            public bool ShipComplete;
            public string LabelType;
            public string OrderPlacedBy;
            public string OrderTakenBy;
            public QuoteHeaderData()
            {
                this.m_Rebateable = false;
            }
            private Boolean m_Rebateable;
            public Boolean Rebateable
            {
                get { return this.m_Rebateable; }
                set { this.m_Rebateable = value; }
            }
        }
        #endregion
    }

    //This is used to handle the changes for the Lux Report
    public class LuxInvoiceCreator : BaseInvoiceCreator
    {
        /// <summary>
        /// Hides line item dimensions and replaces TotalDiscount with the amount from
        /// CalculateQuoteTotalDiscount. The cash deposit counts incomplete payments only when the
        /// app config setting says so.
        /// </summary>
        public override void SetupInvoiceCreator(clsQuotation QuoteData, User.clsUser oUser, ZALDETIA.IDataAccess.IDataAccess oDA)
        {
            base.SetupInvoiceCreator(QuoteData, oUser, oDA);
            this.LIHideDimensions = true;
            decimal decCashDeposit = QuoteData.CashDepositsTotal(m_oAppConfig.IncludeIncompletePaymentsInTotals);
            QuotePricingTotals oQP = this.GetQuoteTotals(QuoteData);
            // The override below runs here, so TotalDiscount holds the remaining balance string
            // rather than the base calculation.
            this.TotalDiscount = this.CalculateQuoteTotalDiscount(oQP, QuoteData, decCashDeposit);

        }
        /// <summary>
        /// Adds the dealer subtotal and the customer freight, tax and labour charges, subtracts the
        /// cash deposit, and formats the result as currency in the current culture. Example: 100 +
        /// 10 + 8 + 20 - 50 = 88, shown as $88.00 under a US English culture. QuoteData is not
        /// read.
        /// </summary>
        public override string CalculateQuoteTotalDiscount(QuotePricingTotals TotalPricingValues, clsQuotation QuoteData, Decimal CashDeposit)
        {
            return (TotalPricingValues.DealerSubTotal +
                TotalPricingValues.CustomerTotalFreightCharge +
                TotalPricingValues.CustomerTotalSalesTax +
                TotalPricingValues.CustomerTotalLaborCharge -
                Decimal.ToDouble(CashDeposit)).ToString("c");
        }
    }

    public class CaltatroInvoiceCreator : BaseInvoiceCreator
    {
        #region Methods

        public CaltatroInvoiceCreator()
        {
        }

        #endregion Methods

        #region Protected Methods

        /// <summary>
        /// After the base setup, window line items get RoughOpening as width and height fractions
        /// joined by " X ". Every other configurator type gets an empty string.
        /// </summary>
        protected override void SetupLineItem(clsQuotation QuoteData, clsLineItemMaster oLIM, clsLineItem oLI)
        {
            base.SetupLineItem(QuoteData, oLIM, oLI);
            // Only ZALDETIAWindow items have their extra data read, so the float.Parse calls below
            // never run for other types.
            if (oLI.ConfiguratorType == ConfiguratorTypes.ZALDETIAWindow)
            {
                LineItemExtraData lied = this.GetLineItemExtraData(oLI);
                // The precision 0.015625 equals 1/64, so each dimension is rounded to the nearest
                // sixty-fourth before conversion to a fraction.
                float width, height, precision = 0.0156250000f;
                string W, H;

                // float.Parse uses the current culture and throws if the rough opening value is
                // null, empty or not a number.
                width = float.Parse(lied.RoughOpeningWidth);
                height = float.Parse(lied.RoughOpeningHeight);

                W = ZALDETIA.CommonLibrary.GeneralMath.ConvertDecimalToFraction(width, precision, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Nearest);
                H = ZALDETIA.CommonLibrary.GeneralMath.ConvertDecimalToFraction(height, precision, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Nearest);
                // Width always comes first, for example the fraction for 35.5 then " X " then the
                // fraction for 59.25.
                this.RoughOpening = W + " X " + H;
            }
            else
            {
                // Non-window line items get an empty rough opening rather than whatever the field
                // held before.
                this.RoughOpening = string.Empty;
            }
        }

        #endregion Protected Methods
    }

    // This is an invoice creator that extends the base invoice creator
    // and provides customization/overrides for it.
    public class UnitedInvoiceCreator : BaseInvoiceCreator
    {
        #region Methods

        public UnitedInvoiceCreator()
        {
        }

        public override void SetupInvoiceCreator(clsQuotation QuoteData,
            User.clsUser oUser,
            ZALDETIA.IDataAccess.IDataAccess oDA)
        {
            // The base setup runs first, then HeadField17 may receive the client's deposit flag
            // from billing data.
            base.SetupInvoiceCreator(QuoteData, oUser, oDA);

            // Set additional general information that is United specific.
            this.SetUnitedExtraHeaderData(QuoteData);
        }

        /// <summary>
        /// Reads the first row of the first table returned for the quote's client. At least one
        /// table with one row must come back, or the indexers throw.
        /// </summary>
        private void SetUnitedExtraHeaderData(clsQuotation QuoteData)
        {
            DataSet ds = this.DataAccessObject.GetClientBilling2(QuoteData.ClientID);
            // A DBNull ExtraData column skips the XML entirely, leaving HeadField17 as the base
            // set it.
            if (!ds.Tables[0].Rows[0].IsNull("ExtraData"))
            {
                string extraxml = (string)ds.Tables[0].Rows[0]["ExtraData"];
                System.Xml.XmlDocument d = new System.Xml.XmlDocument();
                d.LoadXml(extraxml);
                System.Xml.XmlNode Root = d.DocumentElement;
                // depositrequired must be a direct child of the ExtraData root. Without it,
                // HeadField17 is left unchanged.
                System.Xml.XmlNode depositNode = Root.SelectSingleNode("depositrequired");
                if (depositNode != null)
                {
                    // The text is parsed as an integer and any non-zero value counts as true. For
                    // example, "1" or "2" give "True", "0" gives "False", and non-numeric text
                    // throws FormatException.
                    this.HeadField17 = Convert.ToBoolean(Int32.Parse(depositNode.InnerText)).ToString();
                }
            }
        }
        #endregion
    }
}
