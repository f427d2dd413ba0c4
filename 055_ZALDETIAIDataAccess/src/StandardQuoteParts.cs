// The dealer integration framework's quote parts (line item masters, line items, payments, additional fields), declared
// nowhere in the checkout; written from their callers (121 RemoteDataAccessSQL.DeleteClientSupport/.IntegrationLineItems fill them for StandardQuote; 216's
// quote processor fills them with its totals, custom fields, installation charges and line item options).
using System.Collections.Generic;

namespace ZALDETIA.DealerIntegration.Framework
{
    /// <summary>
    /// A quote's line item master holds its own LineItems, a quantity, price totals and brand
    /// names. Both list properties start empty, so code that fills a master can call Add on them at
    /// once.
    /// </summary>
    public class StandardLineItemMaster
    {
        public AdditionalFieldList AdditionalFields { get; set; } = new AdditionalFieldList();
        public bool Canceled { get; set; }
        public bool Deleted { get; set; }
        public int ItemID { get; set; }
        public System.Guid LineItemMasterID { get; set; }
        public StandardLineItemList LineItems { get; set; } = new StandardLineItemList();
        public int LineNumber { get; set; }
        public double Quantity { get; set; }
        /// <summary>
        /// Both byte arrays start null. XmlSerializer writes a byte array as base64 text and writes
        /// no element for a null one.
        /// </summary>
        public byte[] SerializedDrawingPrimesNative { get; set; }
        public byte[] UnitConfigurationNative { get; set; }
        public double TotalDealerPrice { get; set; }
        public double TotalExtendedDealerPrice { get; set; }
        public double TotalCustomerPrice { get; set; }
        public double TotalExtendedCustomerPrice { get; set; }
        public double TotalListPrice { get; set; }
        /// <summary>
        /// The two installation charge totals are decimal while the other totals are double, so
        /// adding them to those totals needs an explicit conversion.
        /// </summary>
        public decimal InstallationChargeDealerTotal { get; set; }
        public decimal InstallationChargeCustomerTotal { get; set; }
        public int BrandID { get; set; }
        public string BrandBackendName { get; set; }
        public string BrandDisplayName { get; set; }
    }

    /// <summary>
    /// Adds nothing to List&lt;StandardLineItemMaster&gt;, and XmlSerializer writes it as the
    /// sequence of its items.
    /// </summary>
    public class StandardLineItemMasterList : List<StandardLineItemMaster>
    {
    }

    /// <summary>
    /// One quote line. ChildLineItems holds further StandardLineItem objects, each with its own
    /// ChildLineItems, so lines form a tree and the serialized XML nests as deep as that tree goes.
    /// </summary>
    public class StandardLineItem
    {
        public AdditionalFieldList AdditionalFields { get; set; } = new AdditionalFieldList();
        public bool Canceled { get; set; }
        public int ConfiguratorType { get; set; }
        public double CustomerDiscountableAmount { get; set; }
        public double CustomerExtendedPrice { get; set; }
        public double CustomerListPrice { get; set; }
        public double CustomerPrice { get; set; }
        public System.DateTime DateInvoiced { get; set; }
        public System.DateTime DateShipped { get; set; }
        public double DealerExtendedPrice { get; set; }
        public double DealerHandling { get; set; }
        public double DealerMisc { get; set; }
        public double DealerPrice { get; set; }
        public double DealerQuotePrice { get; set; }
        public bool Deleted { get; set; }
        public string Description { get; set; }
        /// <summary>
        /// ExtraDataNative is the input of ExtraDataXML below, which passes it to Zip.UnZipData on
        /// every read.
        /// </summary>
        public byte[] ExtraDataNative { get; set; }
        public double FreightCharge { get; set; }
        public string IntegrationID { get; set; }
        public System.Guid LineItemID { get; set; }
        public int LineItemOrder { get; set; }
        public int LineNumber { get; set; }
        public double ListPrice { get; set; }
        public double ManufacturerCost { get; set; }
        public double ManufacturerExtendedCost { get; set; }
        public double ManufacturerExtendedPrice { get; set; }
        public double ManufacturerFreight { get; set; }
        public double ManufacturerPrice { get; set; }
        public double MarkupAmt { get; set; }
        public double MarkupPct { get; set; }
        public double OriginalDealerPrice { get; set; }
        public double OriginalListPrice { get; set; }
        public double OriginalManufacturerPrice { get; set; }
        public string ProductCode { get; set; }
        public double Quantity { get; set; }
        public string Room { get; set; }
        public int SeqID { get; set; }
        public byte[] SerializedDrawingPrimesNative { get; set; }
        public System.DateTime ShipDate { get; set; }
        public bool SpecialOrderUnit { get; set; }
        public double Tax1 { get; set; }
        public double Tax2 { get; set; }
        public double Tax3 { get; set; }
        public double Tax4 { get; set; }
        public AdditionalFieldList LineItemCustomFields { get; set; } = new AdditionalFieldList();
        public AdditionalFieldList LineItemExtraDataFields { get; set; } = new AdditionalFieldList();
        /// <summary>
        /// LineItemOptions and InstallationCharges use List&lt;T&gt; directly rather than a named
        /// list class, and both start empty.
        /// </summary>
        public List<LineItemOptionsDatum> LineItemOptions { get; set; } = new List<LineItemOptionsDatum>();
        public List<StandardInstallationCharge> InstallationCharges { get; set; } = new List<StandardInstallationCharge>();
        /// <summary>
        /// Starts as an empty list, so a line without children still serializes an empty
        /// ChildLineItems element.
        /// </summary>
        public StandardLineItemList ChildLineItems { get; set; } = new StandardLineItemList();

        /// <summary>The extra data's XML (ExtraDataNative unzipped).</summary>
        public string ExtraDataXML
        {
            // Computed on each read with nothing cached, so a change to ExtraDataNative shows at
            // the next read. Because the property has only a getter, XmlSerializer does not write
            // it.
            get { return ZALDETIA.CommonLibrary.Zip.UnZipData(ExtraDataNative); }
        }
    }

    /// <summary>A line's installation charge, with its totals.</summary>
    public class StandardInstallationCharge
    {
        public string Name { get; set; }
        public double TotalDealerPrice { get; set; }
        public double DealerExtendedPrice { get; set; }
        public double TotalCustomerPrice { get; set; }
        public double CustomerExtendedPrice { get; set; }
        /// <summary>
        /// CustomerChargeType and DealerTaxSelection are plain int codes; nothing in this class
        /// gives them a meaning or checks their range.
        /// </summary>
        public int CustomerChargeType { get; set; }
        public int DealerTaxSelection { get; set; }
    }

    /// <summary>One question and answer of a window of the line (line item options): where it stands and its names.</summary>
    public class LineItemOptionsDatum
    {
        /// <summary>
        /// XmlSerializer refuses a type that has no parameterless constructor. Declaring the
        /// eleven-argument constructor below removes the implicit one, so this empty constructor
        /// must stay.
        /// </summary>
        public LineItemOptionsDatum()
        {
        }

        /// <summary>
        /// Assigns each argument to the property of the same name, in parameter order. The int
        /// positions sit on both sides of the question and answer strings, so two int arguments
        /// swapped at a call still compile but land in the wrong properties.
        /// </summary>
        public LineItemOptionsDatum(int windowSetNumber, int windowNumber, int glassNumber, string question, string answer, int grilleBarNumber,
            int mullNumber, int subUnitNumber, bool? answerVisible, string questionBackendName, string answerBackendName)
        {
            WindowSetNumber = windowSetNumber;
            WindowNumber = windowNumber;
            GlassNumber = glassNumber;
            Question = question;
            Answer = answer;
            GrilleBarNumber = grilleBarNumber;
            MullNumber = mullNumber;
            SubUnitNumber = subUnitNumber;
            AnswerVisible = answerVisible;
            QuestionBackendName = questionBackendName;
            AnswerBackendName = answerBackendName;
        }

        public int WindowSetNumber { get; set; }
        public int WindowNumber { get; set; }
        public int GlassNumber { get; set; }
        public string Question { get; set; }
        public string Answer { get; set; }
        public int GrilleBarNumber { get; set; }
        public int MullNumber { get; set; }
        public int SubUnitNumber { get; set; }
        /// <summary>
        /// AnswerVisible is nullable, so it holds one of three states: true, false, or null when no
        /// value was given.
        /// </summary>
        public bool? AnswerVisible { get; set; }
        public string QuestionBackendName { get; set; }
        public string AnswerBackendName { get; set; }
    }

    /// <summary>
    /// Adds nothing to List&lt;StandardLineItem&gt;. The same type serves both as a master's
    /// LineItems and as a line's ChildLineItems.
    /// </summary>
    public class StandardLineItemList : List<StandardLineItem>
    {
    }

    public class StandardQuotePayment
    {
        /// <summary>
        /// Amount is a float, unlike the double amounts elsewhere, and keeps only about seven
        /// significant digits. For example, 123456.78 is stored as 123456.78125.
        /// </summary>
        public float Amount { get; set; }
        public System.DateTime Date { get; set; }
        public string Description { get; set; }
        public string IntegrationID { get; set; }
        /// <summary>
        /// PaymentStatus, PaymentType and VoidStatus are plain int codes and are not interpreted
        /// here.
        /// </summary>
        public int PaymentStatus { get; set; }
        public int PaymentType { get; set; }
        public int VoidStatus { get; set; }
    }

    public class StandardQuotePaymentList : List<StandardQuotePayment>
    {
    }

    /// <summary>
    /// One named extra value, held either as plain text in Value or as an XML node in XMLValue,
    /// with IsXML telling which. Nothing here keeps the three properties consistent with each
    /// other.
    /// </summary>
    public class AdditionalField
    {
        public string FieldName { get; set; }
        public string Value { get; set; }
        public bool IsXML { get; set; }
        public System.Xml.XmlNode XMLValue { get; set; }
    }

    /// <summary>
    /// Adds nothing to List&lt;AdditionalField&gt;. The quote, each master and each line carry
    /// their own separate lists of this type.
    /// </summary>
    public class AdditionalFieldList : List<AdditionalField>
    {
    }
}
