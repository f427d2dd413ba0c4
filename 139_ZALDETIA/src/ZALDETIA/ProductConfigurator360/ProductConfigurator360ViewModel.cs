using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.WPF;
using ProductConfigurator360.resources;
using System;
using System.Windows.Input;

namespace ZALDETIA.ProductConfigurator360
{
    /// <summary>
    /// <see cref="ProductConfigurator360"/> interface
    /// </summary>
    public interface IProductConfigurator360
    {
        /// <summary>
        /// Represents the current user line values.
        /// </summary>
        IProductConfigurator360Line CurrentLine { get; set; }

        /// <summary>
        /// The last line item saved.
        /// </summary>
        clsLineItemMaster SavedLine { get; set; }

        /// <summary>
        /// Command to call to save the user line values.
        /// </summary>
        ICommand SaveCommand { get; set; }

        /// <summary>
        /// Load available line values from a saved line item.
        /// </summary>
        /// <param name="quote">Quote that the line item is associated with.</param>
        /// <param name="lineItemMaster">The saved line item.</param>
        /// <param name="isReadOnly">Is line in read only mode?</param>
        void LoadLine(clsQuotation quote, clsLineItemMaster lineItemMaster, bool isReadOnly);

        /// <summary>
        /// Prepare the objects to start a line item.
        /// This is called when saving off a line item.
        /// </summary>
        void StartNewLine(clsQuotation quote, clsLineItemMaster lineItemMaster);

        /// <summary>
        /// Initializes the line item from user input.
        /// </summary>
        /// <param name="quote"></param>
        /// <param name="lineItemMaster"></param>
        /// <param name="line"></param>
        void CreateNewLine(clsQuotation quote, clsLineItemMaster lineItemMaster, IProductConfigurator360Line line);

        /// <summary>
        /// Validate the current line
        /// </summary>
        /// <returns></returns>
        string ValidateLine();
    }

    /// <summary>
    /// Builds one custom quote line from user input. The line item master keeps the pricing on its
    /// first child line item.
    /// </summary>
    internal class ProductConfigurator360ViewModel : IProductConfigurator360
    {
        private clsQuotation _quote;
        private clsLineItemMaster _lineItemMaster;
        private Guid _configuratorId;
        private Guid _configuratorVersion;
        /// <summary>
        /// Fixed at construction and used as the Number of every child line created by this
        /// instance.
        /// </summary>
        private int _nextMinorLineNumber;
        private bool _lineIsReadOnly;
        private ProductConfigurator360Settings _settings;

        #region Public Properties

        /// <summary>
        /// DataContext for the UI
        /// </summary>
        /// <remarks>
        /// These values get turned into a line item. 
        /// </remarks>
        public IProductConfigurator360Line CurrentLine { get; set; }

        /// <summary>
        /// The result of "saving" the user line.
        /// </summary>
        public clsLineItemMaster SavedLine { get; set; }

        public ICommand SaveCommand { get; set; }

        /// <summary>
        /// Returns the value of the _lineIsReadOnly variable
        /// </summary>
        public bool LineIsReadOnly
        {
            get
            {
                return _lineIsReadOnly;
            }
        }
        #endregion

        /// <summary>
        /// The save command is only enabled while ValidateLine returns no error.
        /// </summary>
        public ProductConfigurator360ViewModel(ProductConfigurator360Settings configuration, int nextMinorLineNumber)
        {
            _settings = configuration;
            _nextMinorLineNumber = nextMinorLineNumber;
            SaveCommand = new RelayCommand(SaveLine, CanSave);
        }

        /// <summary>
        /// Adds a new child line item on every call, so calling it again on the same master adds
        /// another line. quote must not be null.
        /// </summary>
        public void CreateNewLine(clsQuotation quote, clsLineItemMaster lineItemMaster, IProductConfigurator360Line line)
        {
            _quote = quote;
            _lineItemMaster = lineItemMaster;

            clsLineItem lineItem = new clsLineItem();
            lineItem.ConfiguratorType = ConfiguratorTypes.ProjectConfigurator;
            lineItem.ConfiguratorID = _lineItemMaster.ConfiguratorID;
            lineItem.LineItemOrder = 1;
            lineItem.Number = _nextMinorLineNumber;
            lineItem.CustomLineType = _settings.InternalLineTypeId;
            lineItem.ShipDate = _quote.ShipDate;
            lineItem.LineLevel = 0;
            _lineItemMaster.AddLineItem(lineItem);

            CurrentLine = line;
        }

        /// <summary>
        /// Throws when the master has no line items. Only the first child line is read.
        /// </summary>
        public void LoadLine(clsQuotation quote, clsLineItemMaster lineItemMaster, bool isReadOnly)
        {
            // Cleared first so a previous save is not reported for this line.
            SavedLine = null;

            if (lineItemMaster.LineItems.Count == 0)
            {
                throw new ArgumentException(Strings.NoSourceLineItemProvided);
            }

            _configuratorId = lineItemMaster.ConfiguratorID;
            _configuratorVersion = lineItemMaster.ConfiguratorVersion;

            clsLineItem childLine = (clsLineItem)lineItemMaster.LineItems[0];
            CurrentLine = ProductConfigurator360LineFactory.BuildProductConfigurator360Line(
                description: childLine.Description,
                customerPrice: childLine.CustomerPrice,
                dealerPrice: childLine.DealerPrice,
                quantity: Convert.ToInt32(childLine.Quantity),
                listPrice: childLine.ListPrice
                );
            _lineItemMaster = lineItemMaster;
            _quote = quote;
            _lineIsReadOnly = isReadOnly;
        }

        public void StartNewLine(clsQuotation quote, clsLineItemMaster lineItemMaster)
        {
            // Cleared so that an earlier saved line is not reported for the new one.
            SavedLine = null;

            _quote = quote;
            _lineItemMaster = lineItemMaster;

            // lineItemMaster must have 1 clsLineItem to save pricing
            // we create that line item here.
            clsLineItem lineItem = new clsLineItem();
            lineItem.ConfiguratorType = ConfiguratorTypes.ProjectConfigurator;
            lineItem.ConfiguratorID = _lineItemMaster.ConfiguratorID;
            lineItem.LineItemOrder = 1;
            lineItem.Number = _nextMinorLineNumber;
            lineItem.CustomLineType = _settings.InternalLineTypeId;
            lineItem.ShipDate = _quote.ShipDate;
            lineItem.LineLevel = 0;
            _lineItemMaster.AddLineItem(lineItem);

            // create empty data
            IProductConfigurator360Line line = ProductConfigurator360LineFactory.CreateProductConfigurator360Line();
            // The new line has quantity 0 and no dealer price, so Save stays disabled until the
            // user fills them in.
            CurrentLine = line;
        }

        /// <summary>
        /// Validates the ViewModel
        /// </summary>
        /// <returns>Error text</returns>
        public string ValidateLine()
        {
            // The maximum is only checked once the basic field checks pass. At a limit of 99999, a
            // quantity of 100000 gives only the limit message.
            string errorString = CurrentLine.Error;
            if (string.IsNullOrEmpty(errorString) && CurrentLine.Quantity > _settings.MaximumQuantity)
            {
                errorString = string.Format(Strings.QuantityCannotBeGreaterThanP0, _settings.MaximumQuantity.ToString());
            }
            return errorString;
        }

        private void SaveLine()
        {
            // defensive
            if (!CanSave() || LineIsReadOnly)
            {
                return;
            }

            clsLineItem childLine;
            // there should always be at least 1 child line.
            if (_lineItemMaster.LineItemCount() > 0)
            {
                // Only the first child line receives the entered values.
                childLine = (clsLineItem)_lineItemMaster.LineItems[0];
            }
            else
            {
                //in this scenario we are going to emulate behavior of the product configurator of a blank product. 
                //We create a line item which will get filled in and save the line item.
                childLine = new clsLineItem();
                childLine.ConfiguratorType = ConfiguratorTypes.ProjectConfigurator;
                childLine.ConfiguratorID = _lineItemMaster.ConfiguratorID;
                childLine.LineItemOrder = 1;
                childLine.Number = _nextMinorLineNumber;
                childLine.CustomLineType = _settings.InternalLineTypeId;
                childLine.ShipDate = _quote.ShipDate;
                childLine.LineLevel = 0;
                _lineItemMaster.AddLineItem(childLine);
            }

            // setting this to something lets ProductManager know to re-display the summary tree.
            // This is important when 'saving' a line after edit, without this logic this code will crash later in ShowProductKnowledgeTree (ProjectManager_ProductNode.cs)
            _lineItemMaster.ProductKnowledgeVer = 1;

            // The quantity is written to both the master and the child line so the two stay equal.
            int quantity = CurrentLine.Quantity;
            _lineItemMaster.Quantity = quantity;
            _lineItemMaster.StopType = StopTypeEnum.StopBeforeAndAfter;
            _lineItemMaster.CallConfiguratorOnQtyChange = false;

            childLine.Description = CurrentLine.Description;
            childLine.Quantity = quantity;
            // -1 marks the line as having no part number.
            childLine.PartNumber = -1;

            // The entered prices are stored, a blank one as 0. ListPrice must be set before
            // ManufacturerPrice is copied from it.
            childLine.CustomerPrice = CurrentLine.CustomerPrice ?? 0;
            childLine.DealerPrice = CurrentLine.DealerPrice ?? 0;
            childLine.ListPrice = CurrentLine.ListPrice ?? 0;
            childLine.ManufacturerPrice = childLine.ListPrice;
            // The line is always marked shippable.
            childLine.POLineItem.Shippable = true;

            // Value-add lines anywhere under the master are flagged for update, so their pricing
            // follows the new values.
            SetUpdateLineOnValueAdds(_lineItemMaster);

            // saving line
            SavedLine = _lineItemMaster;
        }

        /// <summary>
        /// Non-public Boolean method that checks the validate line state.
        /// </summary>
        /// <returns></returns>
        private bool CanSave()
        {
            // This runs validation, so an error message is built on each check.
            return String.IsNullOrEmpty(ValidateLine());
        }

        private void SetUpdateLineOnValueAdds(clsLineItemMaster lineItemMaster)
        {
            foreach (clsLineItem item in lineItemMaster.LineItems)
            {
                //if the configurator type is ValueAdd(12) update the line.
                if (item.ConfiguratorType == ConfiguratorTypes.ValueAdd)
                {
                    item.UpdateLine = true;
                }
                else
                {
                    SetUpdateLineOnValueAdds(item);
                }
            }
        }

        private void SetUpdateLineOnValueAdds(clsLineItem lineItem)
        {
            foreach (clsLineItem item in lineItem.LineItems)
            {
                //if the configurator type is ValueAdd(12) update the line.
                if (item.ConfiguratorType == ConfiguratorTypes.ValueAdd)
                {
                    item.UpdateLine = true;
                }
                else
                {
                    SetUpdateLineOnValueAdds(item);
                }
            }
        }
    }
}
