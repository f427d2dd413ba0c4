using System.ComponentModel;
using System.Text;

using ProductConfigurator360.resources;

namespace ZALDETIA.ProductConfigurator360
{
    /// <summary>
    /// Editable line values shown in the UI. Validation goes through IDataErrorInfo, which returns
    /// an empty string when there is no error and newline-separated messages when there are.
    /// </summary>
    internal class ProductConfigurator360Line : IProductConfigurator360Line
    {
        #region Public Properties
        /// <summary>
        /// Null marks the value as invalid; 0 is accepted.
        /// </summary>
        public double? DealerPrice { get; set; }

        public string Description { get; set; }

        /// <summary>
        /// A value of 0 fails validation, so a freshly created line is invalid until the user
        /// enters a quantity.
        /// </summary>
        public int Quantity { get; set; }

        /// <summary>
        /// CustomerPrice and ListPrice have no validation rule.
        /// </summary>
        public double? CustomerPrice { get; set; }

        public double? ListPrice { get; set; }

        #endregion

        #region IDataErrorInfo

        /// <summary>
        /// IDataErrorInfo validation
        /// </summary>
        /// <param name="columnName">The property name being validated</param>
        /// <returns></returns>
        /// <remarks>
        /// Be very careful with this. This method will be called multiple times during binding
        /// The reason is that the binding "sees" multiple intermediate states before all the data effecting the error has been bound
        /// Another area where the binding is very unclear is if multiple properties are updated, which 'this[columnName]' will be called first?
        /// So be aware that you may need a more complex validation method to validate more general business rules
        /// </remarks>
        public string this[string columnName]
        {
            get
            {
                // A null column name checks every field. Error uses this to get the combined
                // message.
                bool validateAll = columnName == null;

                StringBuilder sb = new StringBuilder();

                // Column names are compared as exact strings, so renaming a property silently
                // drops its check.
                if (validateAll || columnName == "DealerPrice")
                {
                    if (DealerPrice == null)
                    {
                        sb.AppendLine(Strings.DealerPriceInvalid);
                    }
                }

                if (validateAll || columnName == "Quantity")
                {
                    // Only the lower bound is checked here. The maximum quantity is checked in
                    // ProductConfigurator360ViewModel.ValidateLine.
                    if (Quantity < 1)
                    {
                        sb.AppendLine(Strings.LineQuantityMustBeAPositiveNumber);
                    }
                }

                if (validateAll || columnName == "Description")
                {
                    // A description of only whitespace still passes this check.
                    if (string.IsNullOrEmpty(Description))
                    {
                        sb.AppendLine(Strings.DescriptionIsRequired);
                    }
                }

                // Each message ends with a newline. With two failures the result holds two lines,
                // and with none it is empty.
                return sb.ToString();
            }
        }

        /// <summary>
        /// IDataErrorInfo validation
        /// </summary>
        /// <returns></returns>
        public string Error
        {
            get
            {
                return this[null];
            }
        }

        #endregion
    }
}
