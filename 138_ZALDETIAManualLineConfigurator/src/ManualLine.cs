using System.ComponentModel;
using System.Text;

using resources = ManualLineConfigurator.resources;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation; 
using ZALDETIA.CommonLibrary.Security; 

namespace ZALDETIA.ManualLineConfigurator { 
    /// <summary>
    /// Line item data entered by the user, validated through IDataErrorInfo; an empty error string
    /// means the field or the whole line is valid.
    /// </summary>
    internal class ManualLine : IManualLine {
        
        #region data members

        const int MAX_DESCRIPTION_LENGTH = 8000;

        #endregion
        #region Error Checking
        /// <summary>
        /// Indicates whether the line item data is valid.  An empty string indicates no errors.
        /// </summary>
        public string Error {
            get {
                // A null column name makes the indexer check every field, so this returns all
                // errors joined by line breaks.
                return this[null];
            }
        }

        /// <summary>
        /// Validates a specified field in manual line item.
        /// An empty string indicates no errors.
        /// </summary>
        /// <param name="columnName">
        /// Specifies the name of the field to be validated. </param>
        /// <returns>
        /// Returns any error that was found with the specified field. </returns>
        public string this[string columnName] {
            get {
                // Null means validate everything; any other unknown name matches no field and
                // yields an empty string.
                bool validateAll = (columnName == null);
                StringBuilder errors = new StringBuilder();

                if (validateAll || columnName == nameof(DealerPrice)) {
                    // Only the dealer price is required; customer and list prices may stay null
                    // and are saved as 0.
                    if (!DealerPrice.HasValue) {
                        errors.AppendLine(resources.Strings.DealerPriceInvalid);
                    }
                }

                if (validateAll || columnName == nameof(Quantity)) {
                    // Zero is rejected as well as negatives, so a freshly created line with the
                    // default quantity of 0 is invalid until edited.
                    if (Quantity < 1) {
                        errors.AppendLine(resources.Strings.LineQuantityMustBeAPositiveNumber);
                    }
                }

                if (validateAll || columnName == nameof(Description)) {
                    if (string.IsNullOrEmpty(Description)) {
                        errors.AppendLine(resources.Strings.DescriptionIsRequired);
                    }
                    else if (Description.Length > MAX_DESCRIPTION_LENGTH) {
                        errors.AppendLine(string.Format(resources.Strings.TheDescriptionsMaxLengthIs_P0_Characters, MAX_DESCRIPTION_LENGTH.ToString()));
                    }
                }

                return errors.ToString();
            }
        }
        #endregion
        #region Data Properties
        public double? DealerPrice { get; set; }
        public string Description { get; set; }
        public int Quantity { get; set; }
        public double? CustomerPrice { get; set; }
        public double? ListPrice { get; set; }
        #endregion
    }
}
