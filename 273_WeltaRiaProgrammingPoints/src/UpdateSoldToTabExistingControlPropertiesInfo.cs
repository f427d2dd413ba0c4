using ZALDETIA.ApplicationObject;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia.ProgrammingPoints
{
    /// <summary>
    /// Lets a hook turn individual Sold To tab controls on or off.
    /// </summary>
    public class UpdateSoldToTabExistingControlPropertiesInfo : BaseQuoteProgrammingPointParams
    {
        /// <summary>
        /// No defaults are set, so every flag starts false, which disables every control unless the
        /// caller or the hook enables it.
        /// </summary>
        public UpdateSoldToTabExistingControlPropertiesInfo(clsApplicationObject appObject, clsQuotation quote)
            : base(appObject, quote)
        {
        }

        /// <summary>
        /// Determines if the dealer is allowed to search and add new customer clients via the "Search/Add" button next to the customer dropdown list
        /// </summary>
        public bool CustomerSearchAndAddEnabled { get; set; }

        /// <summary>
        /// Determines if the dealer is allowed to view and edit the customer via the "Edit" button next to the customer dropdown list
        /// </summary>
        public bool CustomerViewAndEditEnabled { get; set; }

        /// <summary>
        /// Determines if the dealer is allowed to search and add new project owner clients via the "Search/Add" button next to the project owner dropdown list
        /// </summary>
        public bool ProjOwnerSearchAndAddEnabled { get; set; }

        /// <summary>
        /// Determines if the dealer is allowed to view and edit the project owner via the "Edit" button next to the project owner dropdown list
        /// </summary>
        public bool ProjOwnerViewAndEditEnabled { get; set; }

        /// <summary>
        /// Determines if the dealer is allowed to select the "same as customer" in the project owner dropdown list
        /// </summary>
        public bool ProjOwnerSameAsCustomerEnabled { get; set; }

        /// <summary>
        /// Determines if the dealer can select the project owner's job information address
        /// </summary>
        public bool JobInfoAddressControlEnabled { get; set; }

        /// <summary>
        /// Determines if the dealer can select the project owner's job shipping address
        /// </summary>
        public bool ShippingAddressControlEnabled { get; set; }

        /// <summary>
        /// Determines if the dealer can select the project owner's job billing address
        /// </summary>
        public bool BillingAddressControlEnabled { get; set; }

        /// <summary>
        /// Determines if the dealer can search for opportunties and use them in defaulting customer, project owner and dealer defaults
        /// </summary>
        public bool OpportunitySearchEnabled { get; set; }

        /// <summary>
        /// Determines if the dealer can select custom contacts for each role
        /// </summary>
        public bool ContactSelectionEnabled { get; set; }

        /// <summary>
        /// Determines if the dealer can select a PO number
        /// </summary>
        public bool CustomerPONumberControlEnabled { get; set; }

        /// <summary>
        /// Determines if the dealer can change the dealer company
        /// </summary>
        public bool CompanyControlEnabled { get; set; }
    }
}
