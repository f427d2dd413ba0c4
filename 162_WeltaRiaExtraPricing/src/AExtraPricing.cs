/*
 * Defines the base type for a pricing extension that is loaded by reflection and chosen by
 * application configuration. Subclasses are told about line item changes by master ID, about quote
 * copies, and about submit validation, and they report header errors. They hold the current Quote
 * and AppObject, which callers set. They can raise RefreshLineItems so the host redraws lines and,
 * optionally, the quote header. CreateExtraPricingClass builds the configured subclass and gives
 * it the AppObject, and Initialize is called only after that.
 */
using System;
using System.Reflection;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;
using ZALDETIA.ApplicationObject;
using WeltaRia;

namespace WeltaRia.ExtraPricing
{
    public abstract class AExtraPricing
    {
        public delegate void OnRefreshLinesHandler(clsQuotation oQuote, Boolean RefreshQuoteHeader);
        /// <summary>
        /// Raised only through OnRefreshLineItems, and each handler receives the quote plus a flag
        /// saying whether the header needs refreshing as well.
        /// </summary>
        public event OnRefreshLinesHandler RefreshLineItems;

        public AExtraPricing()
        {
        }

        public void OnRefreshLineItems(clsQuotation oQuote, Boolean RefreshQuoteHeader)
        {
            // When no handler is attached, the call does nothing, so subclasses can raise it
            // without checking for subscribers.
            if (RefreshLineItems != null)
            {
                RefreshLineItems(oQuote, RefreshQuoteHeader);
            }
        }

        public abstract void Initialize();
        public abstract void LineItemAdded(System.Guid LineItemMasterID);
        public abstract void LineItemAddedValueAdd(System.Guid LineItemMasterID);
        public abstract void LineItemCancelStatusChanged(System.Guid LineItemMasterID);
        public abstract void LineItemEdited(System.Guid LineItemMasterID);
        public abstract void LineItemDeleted(System.Guid LineItemMasterID);
        public abstract void LineItemQtyChanged(System.Guid LineItemMasterID);
        public abstract void QuoteCopy(clsQuotation NewQuote);
        /// <summary>
        /// Each subclass supplies its own error list, which is presumably filled while
        /// ValidateSubmit runs.
        /// </summary>
        public abstract QuoteHeaderErrorList Errors { get; }
        public abstract bool ValidateSubmit();

        private clsQuotation oQuote;
        public clsQuotation Quote
        {
            get { return oQuote; }
            set { oQuote = value; }
        }

        private clsApplicationObject oAppObject;
        public clsApplicationObject AppObject
        {
            get { return oAppObject; }
            set { oAppObject = value; }
        }

        /// <summary>
        /// Creates the ExtraPricing object defined in the application configuration
        /// </summary>
        /// <param name="AppObject">The oAppObject reference, must be valid</param>
        /// <returns>An instance of the ExtraPricing object.</returns>
        public static AExtraPricing CreateExtraPricingClass(ZALDETIA.ApplicationObject.clsApplicationObject AppObject)
        {
            // Stays null when no assembly name is configured, so a null return means no extension
            // is in use rather than a failure.
            AExtraPricing oEP = null;

            //does the assembly exist
            if (AppObject.AppConfig.ExtraPricingAssembly.Length > 0)
            {
                Assembly extraPricingAssembly = Assembly.Load(AppObject.AppConfig.ExtraPricingAssembly);
                if (extraPricingAssembly != null)
                {
                    //load the extra pricing class, Initialize requires ApplicationObject so has to wait.
                    oEP = (AExtraPricing)extraPricingAssembly.CreateInstance(AppObject.AppConfig.ExtraPricingClass, true);
                    // The second CreateInstance argument makes the class name lookup
                    // case-insensitive. A null result means the type was not found, which is
                    // turned into an ApplicationException naming assembly.class.
                    if (oEP == null)
                    {
                        throw new ApplicationException(
                            "Could not create Extra Pricing Object " +
                            AppObject.AppConfig.ExtraPricingAssembly +
                            "." +
                            AppObject.AppConfig.ExtraPricingClass);
                    }
                }
            }

            // AppObject is assigned here before the instance is returned, so the caller can run
            // Initialize next.
            if (oEP != null) oEP.AppObject = AppObject;
            return oEP;
        }
    }
}
