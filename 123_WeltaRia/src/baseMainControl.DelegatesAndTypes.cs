using System;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
    public partial class baseMainControl
    {
        /// <summary>
        /// Fires when the client on the current quote changes
        /// </summary>
        /// <param name="gOldClientID">ID of the old client</param>
        /// <param name="Quote">QuotationHeader class containing the current quote information</param>
        public delegate void OnChangeClientHandler(Guid gOldClientID, clsQuotation Quote, System.Boolean DoNotDisplaySelectClientUI);

        /// <summary>
        /// Fires when a quote needs to be saved.
        /// </summary>
        public delegate void OnQuoteSetDirtyHandler();

        /// <summary>
        /// Fires when the installation data needs to be refreshed
        /// </summary>
        public delegate void OnRefreshInstallationHandler(clsQuotation oQuote);

        /// <summary>
        /// Fires when the lines on a quote need to be refreshed (and optionally the quote header)
        /// </summary>
        /// <param name="oQuote">Quote object</param>
        public delegate void OnRefreshLinesHandler(clsQuotation oQuote, bool RefreshQuoteHeader);

        /// <summary>
        /// Fires when a Quote Note changes
        /// </summary>
        /// <param name="NoteBox">ID of the Note Box</param>
        /// <param name="Note">Text of the Note</param>
        public delegate void OnSetQuoteNoteHandler(int NoteBox, string Note);

        /// <summary>
        /// This event fires when the quote header's ship date data control has been changed by the user
        /// </summary>
        /// <param name="ShipDate">New ship date</param>
        /// <param name="ShippingBranchID">Shipping branch ID</param>
        public delegate void OnShipDateSetHandler(DateTime ShipDate, Guid ShippingBranchID);

        /// <summary>
        /// This event fires when the quote header's data controls change
        /// </summary>
        /// <param name="UpdatePricing">
        /// True to indicate the line item pricing must be updated.  Note that there
        /// are few times when the pricing does NOT need to be updated.  Two instances
        /// where it is known to be false is when the discount mode is off and when
        /// the quote is being loaded.
        /// </param>
        public delegate void OnUpdatePricingHandler(bool updatePricing);

        /// <summary>
        /// Valid is zero and each failure reason has a fixed number, so adding or reordering
        /// members must keep the existing values.
        /// </summary>
        public enum PONumberValidationResults
        {
            Valid = 0,
            EmptyAndRequired = 1,
            Duplicate = 2,
            RegExFailure = 3,
            Other = 4
        }

        public enum ValidationType
        {
            Certify,
            Save,
            CashDeposits
        }

        /// <summary>
        /// ToString returns Name so list and combo controls show the status name.
        /// </summary>
        public partial class SiteMeasurementStatus
        {
            public override string ToString()
            {
                return Name;
            }

            public string Name;
        }

        /// <summary>
        /// ToString returns Name so a list control shows the branch name while the item still
        /// carries its ID.
        /// </summary>
        public class ShippingBranch
        {
            public Guid ID;
            public string Name;
            public override string ToString()
            {
                return Name;
            }
        }

        private class ShippingMethods
        {
            public Guid ID;
            public string Name;
            public bool UseCalender;
            /// <summary>
            /// The FOB defaults to Origin unless a loader sets it.
            /// </summary>
            public FOB fob = FOB.Origin;
            public override string ToString()
            {
                return Name;
            }
        }

        /// <summary>
        /// ToString returns the code text so it appears in lists; the discount and custom flag
        /// travel with the item.
        /// </summary>
        public class PriceCode
        {
            public override string ToString()
            {
                return sPriceCode;
            }

            public string sPriceCode;
            public float fDiscount;
            public bool bCustom;
        }

        /// <summary>
        /// Only None and Client are numbered, so the rest follow on: ClientShip is 2, User is 3 and
        /// CustomControl is 4. Inserting a member shifts every value after it.
        /// </summary>
        private enum ClientTaxCodeSource
        {
            None = 0,
            Client = 1,
            ClientShip,
            User,
            CustomControl,
            Address
        }
    }
}
