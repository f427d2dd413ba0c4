using System;
using System.Collections.Generic;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Parameters for creating a service order from a child quote, including the parent link and
    /// the line-selection options.
    /// </summary>
    public class CreateServiceOrderInfo : BaseProgrammingPointParams
    {
        public CreateServiceOrderInfo(clsApplicationObject appObject, clsQuotation childQuote)
            : base(appObject)
        {
            ChildQuote = childQuote;
            // Set up here so a hook can use these without checking for null.
            LISelectSetup = new FormLISelectSetup();
            HiddenLineItemIDs = new List<Guid>();
        }

        public clsQuotation ChildQuote { get; set; }
        public clsQuotation ParentQuote { get; set; }
        /// <summary>
        /// The empty Guid until a caller assigns it, and ParentQuote starts null.
        /// </summary>
        public Guid ParentQuoteID { get; set; }
        public FormLISelectSetup LISelectSetup { get; set; }

        /// <summary>
        /// This flag is used when creating a new service order. By default the system calls ProcessNewQuote_WorkOrderSection method to create/update the service order.
        /// Setting this value to true, tells the system that the service order has been created within your programming point, so the system will not call the ProcessNewQuote_WorkOrderSection method.
        /// </summary>
        public bool ServiceOrderCreatedInProgrammingPoint { get; set; }
        public ServiceTypes ServiceType { get; set; }

        public List<Guid> HiddenLineItemIDs { get; set; }

        /// <summary>
        /// Defaults to false.
        /// </summary>
        public bool MustHaveParentQuote { get; set; }

        /// <summary>
        /// This flag is used when updating an existing service order (i.e this service order has a parent quote) and want to update its line configurations.
        /// You should set it to be true in your programming point if you are updating an existing service order.        
        /// </summary>
        public bool UpdatingExistingServiceOrder { get; set; }
    }
}
