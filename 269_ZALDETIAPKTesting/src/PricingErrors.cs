using ZALDETIA.CommonLibrary;
using System.Collections.Generic;

namespace ZALDETIA.PKTesting
{
    /// <summary>
    /// A single pricing error
    /// </summary>
    [System.Serializable]
    public class PricingError
    {
        /// <summary>
        /// The type of pricing error that occurred
        /// </summary>
        public PricingErrorTypes ErrorType;
        /// <summary>
        /// The old price of the task at the time of the error
        /// </summary>
        public double OldPrice;
        /// <summary>
        /// Tne new price of the task at the time of the error
        /// </summary>
        public double NewPrice;
        /// <summary>
        /// Name of the mod the error is about
        /// </summary>
        public string ModName;
        /// <summary>
        /// Full message about the error
        /// </summary>
        public string ErrorMessage = string.Empty;
        
        /// <summary>
        /// Default Constructor
        /// </summary>
        public PricingError()
        {
           
        }
        /// <summary>
        /// Basic constructor
        /// </summary>
        /// <param name="ErrorType">The type of error that occurred</param>
        /// <param name="NewPrice">The new price at the time of the error</param>
        /// <param name="OldPrice">The old price at the time of the error.</param>
        /// <param name="ModName">Name of the model the error is about.</param>
        /// <param name="errorMessage">A full message about the error</param>
        public PricingError(PricingErrorTypes ErrorType, double NewPrice, double OldPrice, string ModName, string errorMessage)
        {
            // The parameters take new price before old price. Swapping arguments at a call site
            // reverses the sign of PriceDifference.
            this.ErrorType = ErrorType;
            this.OldPrice = OldPrice;
            this.NewPrice = NewPrice;
            this.ModName = ModName;
            this.ErrorMessage = errorMessage;
        }

        /// <summary>
        /// The difference of the new price and the old price.
        /// </summary>
        public double PriceDifference
        {
            get
            {
                // Positive when the price went up. For example, old 100 and new 112.5 give 12.5.
                return NewPrice - OldPrice;
            }
        }
    }
    /// <summary>
    /// A list of pricing errors
    /// </summary>
    [System.Serializable]
    public class PricingErrorList : List<PricingError>
    {
        /// <summary>
        /// Default Constructor
        /// </summary>
        public PricingErrorList()
        {
        }
        /// <summary>
        /// Constructor that sets the pre-allocated space reserved for the list
        /// </summary>
        /// <param name="capacity">The capactiy to be reserved for the list</param>
        public PricingErrorList(int capacity):base(capacity)
        {
        }
        /// <summary>
        /// Constructor that sets the values already in the list
        /// </summary>
        /// <param name="e">The values to be set in the list.</param>
        public PricingErrorList(IEnumerable<PricingError> e):base(e)
        {
        }
    }
}
