using System;


namespace ZALDETIA.CommonLibrary.Invoicing
{
    /// <summary>
    /// Other is 0, so an unset package reads as Other.
    /// </summary>
    public enum AccountingPackages
    {
        Other = 0,
        // Define new accounting packages here:
        MAS90 = 1
    }

    /// <summary>
    /// Outputs are paired with loaders: output file with LoadFromFile, extra XML with
    /// LoadExtraDataXml and the serialization with LoadSerialization.
    /// </summary>
    public interface IAccountingPackage
    {
        /// <summary>Generate the file containing the current data for the file to be output. </summary>
        string GenerateOutputFile();
        void LoadFromFile(string input);

        /// <summary>Generate an XML string containing any extra information needed by your serialization/deserialization.</summary>
        string GenerateExtraDataXml();
        void LoadExtraDataXml(string xml);

        string GetSerialization();
        void LoadSerialization(string sSerializedData);

        void AddWorkOrder(WorkOrderInfoForInvoicing order);

        /// <summary>
        /// Takes a connection string, so it should run before data is loaded.
        /// </summary>
        void Initialize(string connString);

        Guid QuoteID {get;set;}
        Guid ClientID { get; set;}
        DateTime ShipDate {get;set;}
        bool IsCredit {get;set;}
        int CurrentInvoiceNumber { get; set;}
        WorkOrderInfoCollection WorkOrders {get;set;}
        AccountingPackages AccountingPackage {get;set;}

    }

    /// <summary>
    /// Quantity and prices are float, so amounts are subject to rounding.
    /// </summary>
    public interface IInvoiceItem
    {
        InvoiceItemTypes ItemType { get; set; }
        float Quantity { get; set; }
        string Desription { get; set; }
        float UnitPrice { get; set; }
    }

    /// <summary>
    /// CreditItem stands for a negative service invoice that pays a customer back.
    /// </summary>
    public enum InvoiceItemTypes
    {
        /// <summary>
        /// Work order that is going to be invoiced or was invoiced
        /// </summary>
        WorkOrder,

        /// <summary>
        /// Item that is to be credited back to the customer as represented by a "negative" service invoice
        /// </summary>
        CreditItem
    }

    public enum WorkOrderInfoEnum
    {
        None,
        ToBeInvoiced,
        Cancel,
        Invoiced
    }

    /// <summary>
    /// Explicit values keep stored sources stable.
    /// </summary>
    public enum InvoiceSources
    {
        Other = 0,
        Integration = 1,
        Calnovio = 2,
        Centerpoint = 3
    }
}
