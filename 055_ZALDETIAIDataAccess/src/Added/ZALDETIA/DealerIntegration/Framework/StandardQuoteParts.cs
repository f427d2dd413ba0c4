// The dealer integration framework's quote parts (line item masters, line items, payments, additional fields), declared
// nowhere in the checkout; written from their callers (121 RemoteDataAccessSQL.106/107 fill them for StandardQuote).
using System.Collections.Generic;

namespace ZALDETIA.DealerIntegration.Framework
{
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
        public byte[] SerializedDrawingPrimesNative { get; set; }
        public byte[] UnitConfigurationNative { get; set; }
    }

    public class StandardLineItemMasterList : List<StandardLineItemMaster>
    {
    }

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
    }

    public class StandardLineItemList : List<StandardLineItem>
    {
    }

    public class StandardQuotePayment
    {
        public float Amount { get; set; }
        public System.DateTime Date { get; set; }
        public string Description { get; set; }
        public string IntegrationID { get; set; }
        public int PaymentStatus { get; set; }
        public int PaymentType { get; set; }
        public int VoidStatus { get; set; }
    }

    public class StandardQuotePaymentList : List<StandardQuotePayment>
    {
    }

    public class AdditionalField
    {
        public string FieldName { get; set; }
        public string Value { get; set; }
    }

    public class AdditionalFieldList : List<AdditionalField>
    {
    }
}
