/*
 * Invoicing data objects, some of which render themselves as XML strings.
 * WorkOrderInfoForInvoicing carries a work order's shipment, completion and invoiced state, and
 * WorkOrderInfoCollection is an ArrayList exposing a typed indexer over those objects.
 * LineItemDiscount and LineItemExtraData hold per-line-item values. CreditMemoItem adds display
 * names to CreditMemo and is grouped the same way by CreditMemoItemCollection. Both XML builders
 * write through an XmlWriter over a StringBuilder, using settings from
 * XmlSettingHelper.GetSettings. They must flush and close that writer before reading the builder.
 * CreditMemoItem can emit either its own element or a set of line-item-style elements with the
 * amount negated.
 */
using System;
using System.Collections;
using System.IO;
using System.Xml;
using System.Text;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.CommonLibrary.Invoicing
{
    #region WorkOrderInfoForInvoicing Class

	/// <summary>
	/// A mutable record whose constructor gives each value a known starting point. The record never
	/// validates or derives any value itself.
	/// </summary>
	public class WorkOrderInfoForInvoicing
	{
        /// <summary>
        /// Set to String.Empty both here and in the constructor, so TrackingNumber reads as empty,
        /// not null, unless a caller assigns null.
        /// </summary>
        private string m_TrackingNumber = string.Empty;

		/// <summary>
		/// Picks a start value for every field except m_oReturnedUnit, which stays null.
		/// </summary>
		public WorkOrderInfoForInvoicing()
		{
            m_TrackingNumber = string.Empty;
			m_gWorkOrderID = 0;
			m_sWorkOrderNumber = null;
			m_gShipmentID = 0;
			// Starts at -1 rather than 0, so a ShipmentNumber of 0 can only come from an explicit
			// assignment.
			m_iShipmentNumber = -1;
			// DateTime.MinValue marks both dates as not yet set, since DateTime cannot be null.
			m_dtShipDate = DateTime.MinValue;
			m_bInvoiced = false;
			m_WorkOrderQuantity = 0;
			// Starts at WorkOrderInfoEnum.None until a caller assigns a real status.
			m_Status = WorkOrderInfoEnum.None;
            m_dtWODateCompleted = DateTime.MinValue;
            m_sWOShippingZone = String.Empty; 
            m_sWOShippingMethod = String.Empty; 
		}

        public string TrackingNumber
        {
            get { return m_TrackingNumber; }
            set { m_TrackingNumber = value; }
        }

         // Implement this so we can bind a combobox to a collection of WorkOrderInfo's
		public override string ToString()
		{
			// Returns null until WorkOrderNumber is set, because the constructor leaves that field
			// null.
			return m_sWorkOrderNumber;
		}
		
        private WorkOrderInfoEnum m_Status;
        public WorkOrderInfoEnum Status
        {
            get { return m_Status; }
            set { m_Status = value; }
        }
    
        /// <summary>
        /// Held as a double, so fractional quantities are kept. It starts at 0.
        /// </summary>
        private double m_WorkOrderQuantity;
        public double WorkOrderQuantity
        {
            get { return m_WorkOrderQuantity; }
            set { m_WorkOrderQuantity = value; }
        }
    
		private int m_gWorkOrderID;
		public int WorkOrderID
		{
			get { return m_gWorkOrderID; }
			set	{ m_gWorkOrderID = value; }
		}

        private string m_sWorkOrderNumber;
        public string WorkOrderNumber
        {
            get { return m_sWorkOrderNumber; }
            set { m_sWorkOrderNumber = value; }
        }

		private int m_gShipmentID;
		public int ShipmentID
		{
			get { return m_gShipmentID; }
			set	{ m_gShipmentID = value; }
		}
	
		private int m_iShipmentNumber;
		public int ShipmentNumber
		{
			get { return m_iShipmentNumber; }
			set	{ m_iShipmentNumber = value; }
		}


		private DateTime m_dtShipDate;
		public DateTime ShipDate
		{
			get { return m_dtShipDate; }
			set	{ m_dtShipDate = value; }
		}

        private DateTime m_dtWODateCompleted;
        public DateTime WODateCompleted
        {
            get { return m_dtWODateCompleted; }
            set { m_dtWODateCompleted = value; }
        }

        /// <summary>
        /// This field and the shipping method start as String.Empty rather than null, so string
        /// methods can be called on them without a null check.
        /// </summary>
        private string m_sWOShippingZone; 
        public string WOShippingZone
        {
            get
            {
                return m_sWOShippingZone;
            }
            set
            {
                m_sWOShippingZone = value;
            }
        }

        private string m_sWOShippingMethod; 
        public string WOShippingMethod
        {
            get
            {
                return m_sWOShippingMethod;
            }
            set
            {
                m_sWOShippingMethod = value;
            }
        }

        /// <summary>
        /// Starts false. Nothing in this class sets it to true.
        /// </summary>
        private bool m_bInvoiced;
        public bool Invoiced
        {
            get { return m_bInvoiced; }
            set { m_bInvoiced = value; }
        }

        /// <summary>
        /// Not set by the constructor, so it stays null until a caller assigns a ReturnedUnit.
        /// </summary>
        private ReturnedUnit m_oReturnedUnit;
        public ReturnedUnit ReturnedUnit
        {
            get { return m_oReturnedUnit; }
            set { m_oReturnedUnit = value; }
        }
	}


    #endregion


    #region WorkOrderInfoCollection Class

    /// <summary>
    /// ArrayList subclass that hides the indexer with a typed one. Add and other ArrayList members
    /// still accept any object.
    /// </summary>
    public class WorkOrderInfoCollection : System.Collections.ArrayList
	{
		/// <summary>
		/// The typed getter casts each element. An element that is not a WorkOrderInfoForInvoicing
		/// throws InvalidCastException when read here. Code that reads through an ArrayList
		/// reference gets the base indexer and plain objects instead.
		/// </summary>
		new public WorkOrderInfoForInvoicing this[int index]
		{
			get{return (WorkOrderInfoForInvoicing)(base[index]);}
			set{ base[index] = (ZALDETIA.CommonLibrary.Invoicing.WorkOrderInfoForInvoicing)value; }
		}

	}

    #endregion


    /// <summary>
    /// A named discount amount linked to a line item by LineItemID. Nothing here checks the sign or
    /// size of Value.
    /// </summary>
    public class LineItemDiscount
    {

        /// <summary>
        /// Both Guids start as Guid.Empty and Name starts as null, so an unassigned discount is
        /// linked to no line item.
        /// </summary>
        public LineItemDiscount()
        {
            m_sLineItemDiscountID = System.Guid.Empty;
            m_sName = null;
            m_sLineItemID = System.Guid.Empty;
            // new decimal() yields 0, so a new discount has a value of 0.
            m_dValue = new decimal();
        }

        private Guid m_sLineItemDiscountID;
        public Guid LineItemDiscountID
        {
            get { return m_sLineItemDiscountID; }
            set { m_sLineItemDiscountID = value; }
        }

        private string m_sName;
        public string Name
        {
            get	{ return m_sName; }
            set	{ m_sName = value; }
        }

        private Guid m_sLineItemID;
        public Guid LineItemID
        {
            get { return m_sLineItemID; }
            set { m_sLineItemID = value; }
        }

        private decimal m_dValue;
        public decimal Value
        {
            get { return m_dValue; }
            set { m_dValue = value; }
        }

    }

    /// <summary>
    /// Holds descriptive and measurement values for a line item, all kept as strings with no
    /// parsing. It can serialize them, together with an optional name/value list, into one
    /// ExtraData XML element.
    /// </summary>
    public class LineItemExtraData
    {

        private string m_sRoughOpeningHeight;
        private string m_sRoughOpeningWidth;
        private string m_sOverAllUnitSize;
        private string m_sUValue;
        private string m_sDPRating;
        private string m_sSolarHeatGain;
        private string m_sSolarHeatGain2;
        private string m_sVisibleLightTransmittance;
        private string m_sVisibleLightTransmittance2;
        private string m_sAirInfiltration1;
        private string m_sAirInfiltration2;
        private string m_sShortConfigDesc;
        private string m_sLongConfigDesc;
        private string m_sLongDescription;
        private string m_sWarehouseLocation;
        private string m_sDecTipToTiptype;
        private string m_sDecBrickmouldHeight;
        private string m_sDecBrickmouldWidth;
        private string m_sDecMasonryHeight;
        private string m_sDecMasonryWidth;
        private string m_sDecRoughOpeningHeight;
        private string m_sDecRoughOpeningWidth;
        /// <summary>
        /// Null by default. GenerateXML skips the ExtraFields element entirely while this is null.
        /// </summary>
        private clsNameValueList m_oExtraFields;

        /// <summary>
        /// Sets every field to null. A freshly built object therefore serializes as 22 empty child
        /// elements and no ExtraFields element.
        /// </summary>
        public LineItemExtraData()
        {
            m_sRoughOpeningHeight = null;
            m_sRoughOpeningWidth = null;
            m_sOverAllUnitSize = null;
            m_sUValue = null;
            m_sDPRating = null;
            m_sSolarHeatGain = null;
            m_sSolarHeatGain2 = null;
            m_sVisibleLightTransmittance = null;
            m_sVisibleLightTransmittance2 = null;
            m_sAirInfiltration1 = null;
            m_sAirInfiltration2 = null;
            m_sShortConfigDesc = null;
            m_sLongConfigDesc = null;
            m_sLongDescription = null;
            m_sWarehouseLocation = null;
            m_sDecTipToTiptype = null;
            m_sDecBrickmouldHeight = null;
            m_sDecBrickmouldWidth = null;
            m_sDecMasonryHeight = null;
            m_sDecMasonryWidth = null;
            m_sDecRoughOpeningHeight = null;
            m_sDecRoughOpeningWidth = null;
            m_oExtraFields = null;
        }

        public string RoughOpeningHeight
        {
            get { return m_sRoughOpeningHeight; }
            set { m_sRoughOpeningHeight = value; }
        }

        public string RoughOpeningWidth
        {
            get { return m_sRoughOpeningWidth; }
            set { m_sRoughOpeningWidth = value; }
        }

        public string OverAllUnitSize
        {
            get { return m_sOverAllUnitSize; }
            set { m_sOverAllUnitSize = value; }
        }

        public string UValue
        {
            get { return m_sUValue; }
            set { m_sUValue = value; }
        }

        public string DPRating
        {
            get { return m_sDPRating; }
            set { m_sDPRating = value; }
        }

        public string SolarHeatGain
        {
            get { return m_sSolarHeatGain; }
            set { m_sSolarHeatGain = value; }
        }

        public string SolarHeatGain2
        {
            get { return m_sSolarHeatGain2; }
            set { m_sSolarHeatGain2 = value; }
        }

        public string VisibleLightTransmittance
        {
            get { return m_sVisibleLightTransmittance; }
            set { m_sVisibleLightTransmittance = value; }
        }

        public string VisibleLightTransmittance2
        {
            get { return m_sVisibleLightTransmittance2; }
            set { m_sVisibleLightTransmittance2 = value; }
        }

        public string AirInfiltration1
        {
            get { return m_sAirInfiltration1; }
            set { m_sAirInfiltration1 = value; }
        }

        public string AirInfiltration2
        {
            get { return m_sAirInfiltration2; }
            set { m_sAirInfiltration2 = value; }
        }

        public string ShortConfigDesc
        {
            get { return m_sShortConfigDesc; }
            set { m_sShortConfigDesc = value; }
        }

        public string LongConfigDesc
        {
            get { return m_sLongConfigDesc; }
            set { m_sLongConfigDesc = value; }
        }

        public string LongDescription
        {
            get { return m_sLongDescription; }
            set { m_sLongDescription = value; }
        }
        
        public string WarehouseLocation
        {
            get { return m_sWarehouseLocation; }
            set { m_sWarehouseLocation = value; }
        }

        public string DecTipToTiptype
        {
            get { return m_sDecTipToTiptype; }
            set { m_sDecTipToTiptype = value; }
        }
        
        public string DecBrickmouldHeight
        {
            get { return m_sDecBrickmouldHeight; }
            set { m_sDecBrickmouldHeight = value; }
        }

        public string DecBrickmouldWidth
        {
            get { return m_sDecBrickmouldWidth; }
            set { m_sDecBrickmouldWidth = value; }
        }

        public string DecMasonryHeight
        {
            get { return m_sDecMasonryHeight; }
            set { m_sDecMasonryHeight = value; }
        }
        
        public string DecMasonryWidth
        {
            get { return m_sDecMasonryWidth; }
            set { m_sDecMasonryWidth = value; }
        }
        
        public string DecRoughOpeningHeight
        {
            get { return m_sDecRoughOpeningHeight; }
            set { m_sDecRoughOpeningHeight = value; }
        }
        
        public string DecRoughOpeningWidth
        {
            get { return m_sDecRoughOpeningWidth; }
            set { m_sDecRoughOpeningWidth = value; }
        }

        public clsNameValueList ExtraFields
        {
            get { return m_oExtraFields; }
            set {m_oExtraFields = value;}
        }

        /// <summary>
        /// Writes the fixed properties in a set order, then the name/value pairs, and returns the
        /// XML as a string. Consumers that read the result by element name or position depend on
        /// this order and on these element names.
        /// </summary>
        public string GenerateXML()
        {
            System.Text.StringBuilder oStringBuilder = new System.Text.StringBuilder();
            // The writer buffers its output into oStringBuilder, so the builder is only complete
            // after the Flush and Close at the end.
            System.Xml.XmlWriter oXmlWriter = System.Xml.XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());

            // Root element that wraps everything below. It is closed after ExtraFields, or after
            // the last fixed element when ExtraFields is null.
            oXmlWriter.WriteStartElement("ExtraData");
            
            oXmlWriter.WriteStartElement("RoughOpeningHeight");
            // A null property still produces its element, with empty content. This applies to
            // every fixed field in this method.
            oXmlWriter.WriteString(RoughOpeningHeight);
            oXmlWriter.WriteEndElement();
            
            oXmlWriter.WriteStartElement("RoughOpeningWidth");
            oXmlWriter.WriteString(RoughOpeningWidth);
            oXmlWriter.WriteEndElement();
            
            oXmlWriter.WriteStartElement("OverAllUnitSize");
            oXmlWriter.WriteString(OverAllUnitSize);
            oXmlWriter.WriteEndElement();
            
            oXmlWriter.WriteStartElement("UValue");
            oXmlWriter.WriteString(UValue);
            oXmlWriter.WriteEndElement();
            
            oXmlWriter.WriteStartElement("DPRating");
            oXmlWriter.WriteString(DPRating);
            oXmlWriter.WriteEndElement();
            
            oXmlWriter.WriteStartElement("SolarHeatGain");
            oXmlWriter.WriteString(SolarHeatGain);
            oXmlWriter.WriteEndElement();
            
            oXmlWriter.WriteStartElement("SolarHeatGain2");
            oXmlWriter.WriteString(SolarHeatGain2);
            oXmlWriter.WriteEndElement();
            
            oXmlWriter.WriteStartElement("VisibleLightTransmittance");
            oXmlWriter.WriteString(VisibleLightTransmittance);
            oXmlWriter.WriteEndElement();
            
            oXmlWriter.WriteStartElement("VisibleLightTransmittance2");
            oXmlWriter.WriteString(VisibleLightTransmittance2);
            oXmlWriter.WriteEndElement();
            
            oXmlWriter.WriteStartElement("AirInfiltration1");
            oXmlWriter.WriteString(AirInfiltration1);
            oXmlWriter.WriteEndElement();
            
            oXmlWriter.WriteStartElement("AirInfiltration2");
            oXmlWriter.WriteString(AirInfiltration2);
            oXmlWriter.WriteEndElement();
            
            oXmlWriter.WriteStartElement("ShortConfigDesc");
            oXmlWriter.WriteString(ShortConfigDesc);
            oXmlWriter.WriteEndElement();
            
            oXmlWriter.WriteStartElement("LongConfigDesc");
            oXmlWriter.WriteString(LongConfigDesc);
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("LongDescription");
            oXmlWriter.WriteString(LongDescription);
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("WarehouseLocation");
            oXmlWriter.WriteString(WarehouseLocation);
            oXmlWriter.WriteEndElement();
            
            oXmlWriter.WriteStartElement("DecTipToTiptype");
            oXmlWriter.WriteString(DecTipToTiptype);
            oXmlWriter.WriteEndElement();
            
            oXmlWriter.WriteStartElement("DecBrickmouldHeight");
            oXmlWriter.WriteString(DecBrickmouldHeight);
            oXmlWriter.WriteEndElement();
            
            oXmlWriter.WriteStartElement("DecBrickmouldWidth");
            oXmlWriter.WriteString(DecBrickmouldWidth);
            oXmlWriter.WriteEndElement();
            
            oXmlWriter.WriteStartElement("DecMasonryHeight");
            oXmlWriter.WriteString(DecMasonryHeight);
            oXmlWriter.WriteEndElement();
            
            oXmlWriter.WriteStartElement("DecMasonryWidth");
            oXmlWriter.WriteString(DecMasonryWidth);
            oXmlWriter.WriteEndElement();
            
            oXmlWriter.WriteStartElement("DecRoughOpeningHeight");
            oXmlWriter.WriteString(DecRoughOpeningHeight);
            oXmlWriter.WriteEndElement();
            
            oXmlWriter.WriteStartElement("DecRoughOpeningWidth");
            oXmlWriter.WriteString(DecRoughOpeningWidth);
            oXmlWriter.WriteEndElement();

            // The wrapper and its children are written only when a list exists. An existing list
            // with no entries yields an empty ExtraFields element.
            if (ExtraFields != null)
            {
                oXmlWriter.WriteStartElement("ExtraFields");
                for (int i = 0; i < ExtraFields.Count; i++)
                {
                    clsNameValue nv = ExtraFields[i];
                    string name = nv.Name;
                    // Element names cannot contain spaces, so they are removed first. For example,
                    // a name such as "Grid Pattern" becomes GridPattern. Each entry needs a
                    // non-null Name, because Replace is called on it directly.
                    name = name.Replace(" ", "");
                    // Further cleans the name through XmlUtilities before it is used as an element
                    // name. This applies on top of the space removal.
                    name = XmlUtilities.SanitizeXMLElementName(name);
                    // Two entries whose names match after cleaning produce two sibling elements
                    // with the same name. Nothing here merges or skips them.
                    oXmlWriter.WriteStartElement(name);
                    oXmlWriter.WriteString(nv.Value);
                    oXmlWriter.WriteEndElement();
                }
                // Closes ExtraFields before the outer ExtraData is closed, keeping the nesting
                // balanced.
                oXmlWriter.WriteEndElement();
            }

            oXmlWriter.WriteEndElement();

            // Flushing and closing before ToString pushes any buffered output into the builder.
            // Without this step the returned string could be cut short.
            oXmlWriter.Flush();
            oXmlWriter.Close();

            return (oStringBuilder.ToString());
        }

    }

    

    /// <summary>
    /// Adds display-only names to a CreditMemo, covering the order number, the name of who entered
    /// it, the type name and the quote name. It can write the memo either as its own XML element or
    /// as line-item-style elements.
    /// </summary>
    public class CreditMemoItem : CreditMemo
    {
        
        private string m_sOrderNumber;
        private string m_sEnteredByName;
        private string m_sCreditMemoTypeName;
        private string m_sQuoteName;

        /// <summary>
        /// Starts OrderNumber, CreditMemoTypeName and QuoteName as empty strings, but EnteredByName
        /// as null.
        /// </summary>
        public CreditMemoItem()
        {
            m_sOrderNumber = "";
            m_sEnteredByName = null;
            m_sCreditMemoTypeName = "";
            m_sQuoteName = String.Empty;
        }

        public string CreditMemoTypeName
        {
            get { return m_sCreditMemoTypeName; }
            set { m_sCreditMemoTypeName = value; }
        }

        public string OrderNumber
        {
            get { return m_sOrderNumber; }
            set { m_sOrderNumber = value; }
        }

        public string EnteredByName
        {
            get { return m_sEnteredByName; }
            set { m_sEnteredByName = value; }
        }
        public string QuoteName
        {
            get { return m_sQuoteName; }
            set { m_sQuoteName = value; }
        }

        /// <summary>
        /// Emits sibling elements with no wrapping element of its own. It therefore relies on the
        /// writer settings from GetSettings accepting more than one top-level element, and the
        /// caller supplies any parent element.
        /// </summary>
        public string GenerateLineItemXML()
        {

            System.Text.StringBuilder oStringBuilder = new System.Text.StringBuilder();
            System.Xml.XmlWriter oXmlWriter = System.Xml.XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());

            // The credit memo's own ID fills the LineItemID slot, because a credit has no real
            // line item.
            oXmlWriter.WriteStartElement("LineItemID");
            oXmlWriter.WriteString(this.CreditMemoID.ToString());
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("LineItemName");
            oXmlWriter.WriteString("");
            oXmlWriter.WriteEndElement();

            // A literal word, not a number, marks this row as a credit.
            oXmlWriter.WriteStartElement("LineNumber");
            oXmlWriter.WriteString("Credit");
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("DealerPrice");
            // The amount is negated so the credit lowers totals. For example, an Amount of 25 is
            // written as -25 here and again in DealerExtendedPrice.
            oXmlWriter.WriteString((-this.Amount).ToString());
            oXmlWriter.WriteEndElement();

            // Fixed at 1, so the extended price equals the unit price. Both come from the same
            // negated Amount.
            oXmlWriter.WriteStartElement("Quantity");
            oXmlWriter.WriteString("1");
            oXmlWriter.WriteEndElement();

            // This quantity element and the three after it are written as empty strings, so the
            // elements exist but carry no values for a credit.
            oXmlWriter.WriteStartElement("QuantityShipped");
            oXmlWriter.WriteString("");
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("QuantityInvoiced");
            oXmlWriter.WriteString("");
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("CurrentQuantityInvoiced");
            oXmlWriter.WriteString("");
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("QuantityInThisInvoice");
            oXmlWriter.WriteString("");
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("DealerExtendedPrice");
            oXmlWriter.WriteString((-this.Amount).ToString());
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("Description");
            oXmlWriter.WriteString(this.Description);
            oXmlWriter.WriteEndElement();

            // This and the other LineItemMaster elements are empty, since a credit memo is not
            // tied to a master item.
            oXmlWriter.WriteStartElement("LineItemMasterID");
            oXmlWriter.WriteString("");
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("LineItemMasterName");
            oXmlWriter.WriteString("");
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("LineItemMasterNumber");
            oXmlWriter.WriteString("");
            oXmlWriter.WriteEndElement();

            oXmlWriter.Flush();
            oXmlWriter.Close();

            return (oStringBuilder.ToString());
        }

        /// <summary>
        /// Writes the memo as one CreditMemoItem element whose child elements follow the order
        /// below. CreditMemoTypeName is not included.
        /// </summary>
        public string GenerateXML()
        {

            System.Text.StringBuilder oStringBuilder = new System.Text.StringBuilder();
            System.Xml.XmlWriter oXmlWriter = System.Xml.XmlWriter.Create(oStringBuilder, XmlSettingHelper.GetSettings());

            oXmlWriter.WriteStartElement("CreditMemoItem");

            oXmlWriter.WriteStartElement("CreditMemoID");
            oXmlWriter.WriteString(this.CreditMemoID.ToString());
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("ClientID");
            oXmlWriter.WriteString(this.ClientID.ToString());
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("QuoteID");
            oXmlWriter.WriteString(this.QuoteID.ToString());
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("QuoteName");
            // QuoteName starts as String.Empty. If a caller sets it to null, the ToString call
            // here throws NullReferenceException.
            oXmlWriter.WriteString(this.QuoteName.ToString());
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("DateEntered");
            // Only the date part is written, formatted by the current culture's short date
            // pattern. The same memo can therefore serialize differently on machines with
            // different culture settings.
            oXmlWriter.WriteString(this.DateEntered.ToShortDateString());             
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("Amount");
            // Written unnegated here, unlike in GenerateLineItemXML, so the same memo shows
            // opposite signs in the two outputs.
            oXmlWriter.WriteString(this.Amount.ToString());
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("Description");
            oXmlWriter.WriteString(this.Description);
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("EnteredBy");
            oXmlWriter.WriteString(this.EnteredBy.ToString());
            oXmlWriter.WriteEndElement();

            oXmlWriter.WriteStartElement("Status");
            oXmlWriter.WriteString(Status.ToString());
            oXmlWriter.WriteEndElement();
            
            oXmlWriter.WriteStartElement("OrderNumber");
            oXmlWriter.WriteString(this.OrderNumber);
            oXmlWriter.WriteEndElement();
            
            oXmlWriter.WriteStartElement("EnteredByName");
            // EnteredByName starts as null, so an unset name gives an empty element.
            oXmlWriter.WriteString(this.EnteredByName);
            oXmlWriter.WriteEndElement();         

            oXmlWriter.WriteEndElement();

            oXmlWriter.Flush();
            oXmlWriter.Close();

            return (oStringBuilder.ToString());
        }

    }

    /// <summary>
    /// ArrayList subclass with a typed indexer hiding the base one, the same pattern as
    /// WorkOrderInfoCollection.
    /// </summary>
    public class CreditMemoItemCollection : System.Collections.ArrayList
    {
        new public CreditMemoItem this[int index]
        {
            // Reading an element that is not a CreditMemoItem throws InvalidCastException. Add
            // still accepts any object.
            get { return (CreditMemoItem)(base[index]);  }
            set { base[index] = (ZALDETIA.CommonLibrary.Invoicing.CreditMemoItem)value; }
        }

    }

    
}
