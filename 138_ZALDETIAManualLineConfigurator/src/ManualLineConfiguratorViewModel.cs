/*
 * Holds one manual quote line being edited and writes it into a quotation line item master when
 * saved. LoadLine, StartNewLine or CreateNewLine must run first to set the quote, the master and
 * CurrentLine. SaveLine validates, then reuses or creates the master's first line item, copies
 * description, quantity and prices into it, and flags nested document line items for update.
 * ValidateLine combines the line's own field checks with limits from the settings, and CanSave
 * reuses it, so a save proceeds only when ValidateLine returns no text.
 */
using System;
using System.Windows.Input;

using resources = ManualLineConfigurator.resources;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.WPF;

namespace ZALDETIA.ManualLineConfigurator
{
    internal class ManualLineConfiguratorViewModel : IManualLineConfigurator
    {
        #region Private Members
        private clsQuotation _quote;
        private clsLineItemMaster _lineItemMaster;
        private Guid _configuratorId;
        private Guid _configuratorVersion;
        /// <summary>
        /// This number is given to the line item that SaveLine creates when the master has none.
        /// </summary>
        private int _nextMinorLineNumber;
        
        /// <summary>
        /// Only LoadLine sets this flag. StartNewLine and CreateNewLine leave it unchanged, so a
        /// read-only load carries over to later lines.
        /// </summary>
        private bool _lineIsReadOnly;
        private ManualLineConfigurationSettings _settings;

        public bool LineIsReadOnly => _lineIsReadOnly;

        #endregion

        #region Properties
        public IManualLine CurrentLine { get; set; }
        public clsLineItemMaster SavedLine { get; set; }
        public ICommand SaveCommand { get; set; }
        #endregion

        public ManualLineConfiguratorViewModel(ManualLineConfigurationSettings configuration, int nextMinorLineNumber)
        {
            _settings = configuration;
            _nextMinorLineNumber = nextMinorLineNumber;

            //Setup the commands
            this.SaveCommand = new RelayCommand(SaveLine, CanSave);
        }

        #region Public Functions

        /// <summary>
        /// Unlike the other two entry points, this one leaves SavedLine and the read-only flag as
        /// they were and uses the caller's line object directly.
        /// </summary>
        public void CreateNewLine(clsQuotation quote, clsLineItemMaster lineItemMaster, IManualLine line)
        {
            _quote = quote;
            _lineItemMaster = lineItemMaster;
            this.CurrentLine = line;
        }

        public void LoadLine(clsQuotation quote, clsLineItemMaster lineItemMaster, bool isReadOnly)
        {
            SavedLine = null;
            // Only the first line item is read, and an empty master is rejected before any state
            // other than SavedLine changes.
            if (lineItemMaster.LineItems.Count == 0)
            {
                throw new ArgumentException(resources.Strings.NoSourceLineItemProvided);
            }

            _configuratorId = lineItemMaster.ConfiguratorID;
            _configuratorVersion = lineItemMaster.ConfiguratorVersion;
            clsLineItem lineItem = lineItemMaster.LineItems[0] as clsLineItem;

            // The edited line starts as a fresh copy of the stored values, so the master is not
            // touched until SaveLine runs.
            this.CurrentLine = ManualLineFactory.BuildManualLine(lineItem.Description, lineItem.CustomerPrice, lineItem.DealerPrice, lineItem.ListPrice, Convert.ToInt32(lineItem.Quantity));
            _lineItemMaster = lineItemMaster;
            _quote = quote;
            _lineIsReadOnly = isReadOnly;
        }

        public void StartNewLine(clsQuotation quote, clsLineItemMaster lineItemMaster)
        {
            SavedLine = null;
            _quote = quote;
            _lineItemMaster = lineItemMaster;
            IManualLine manualLine = ManualLineFactory.CreateManualLine();

            this.CurrentLine = manualLine;
        }

        public string ValidateLine()
        {
            // Error checks every field at once. The settings checks below run only when it returns
            // nothing, and only the first failing settings check is reported.
            string errors = CurrentLine.Error;
            
            if (string.IsNullOrEmpty(errors))
            {
                //Validate the Quantity against the Maximum allowed
                if (CurrentLine.Quantity > _settings.MaximumQuantity)
                {
                    // For example, with MaximumQuantity 100, a quantity of 150 returns this
                    // message with "100" filled in.
                    errors = string.Format(resources.Strings.QuantityCannotBeGreaterThanP0, _settings.MaximumQuantity.ToString());
                }
                else if (CurrentLine.DealerPrice < 0)
                {
                    // With a lifted comparison, a null price compares false against 0, so a
                    // missing list price passes here; a missing dealer price has already failed in
                    // Error.
                    errors = string.Format(resources.Strings.DealerPriceCannotBeANegativeNumber);
                }
                else if (CurrentLine.ListPrice < 0)
                {
                    errors = string.Format(resources.Strings.ListPriceCannotANegativeNumber);
                }
            }

            return errors;
        }
        
        

        #endregion

        #region Private Functions

        private void SaveLine()
        {
            // The method returns without writing when validation fails or the line was loaded
            // read-only, and SavedLine then keeps its previous value.
            if (!CanSave() || LineIsReadOnly)
            {
                return;
            }
            
            clsLineItem lineItem;

            //Check if we're re-using the line item or if we need a new one
            if (_lineItemMaster.LineItemCount() > 0)
            {
                lineItem = _lineItemMaster.LineItems[0] as clsLineItem;
            }
            else
            {
                // The new item takes the master's configurator ID, order 1, and the minor line
                // number given at construction. It also gets the line type from the settings (-1
                // if unset) and the quote's ship date, so _quote must already be set.
                lineItem = new clsLineItem();
                lineItem.ConfiguratorType = ConfiguratorTypes.ptConfigurator;
                lineItem.ConfiguratorID = _lineItemMaster.ConfiguratorID;
                lineItem.LineItemOrder = 1;
                lineItem.Number = _nextMinorLineNumber;
                lineItem.CustomLineType = _settings.InternalLineTypeId;
                lineItem.ShipDate = _quote.ShipDate;
                lineItem.LineLevel = 0;
                _lineItemMaster.AddLineItem(lineItem);
            }
            _lineItemMaster.ProductKnowledgeVer = 1;

            // Missing prices are stored as 0, so a saved line never carries a null price.
            double dealerPrice = CurrentLine.DealerPrice.HasValue? CurrentLine.DealerPrice.Value: 0;
            int quantity = CurrentLine.Quantity;

            //update the Line Item Master
            _lineItemMaster.Description = CurrentLine.Description;
            _lineItemMaster.Quantity = quantity;
            _lineItemMaster.StopType = StopTypeEnum.None;
            _lineItemMaster.CallConfiguratorOnQtyChange = false;

            //Update the line item
            lineItem.Description = CurrentLine.Description;
            lineItem.Quantity = quantity;
            lineItem.DealerPrice = dealerPrice;
            lineItem.OriginalDealerPrice = dealerPrice;
            // Extended prices are unit price times quantity; for example, 12.5 × 4 gives 50.
            lineItem.DealerExtendedPrice = dealerPrice * quantity;

            double customerPrice = CurrentLine.CustomerPrice.HasValue ? CurrentLine.CustomerPrice.Value : 0;
            lineItem.CustomerPrice = customerPrice;
            // The customer list price mirrors the entered customer price rather than ListPrice.
            lineItem.CustomerListPrice = customerPrice;
            lineItem.CustomerExtendedPrice = customerPrice * quantity;

            // A manual line has no part or manufacturer pricing, so these are reset on every save.
            lineItem.PartNumber = -1;
            lineItem.ManufacturerPrice = 0;
            lineItem.OriginalManufacturerPrice = 0;
            lineItem.ManufacturerExtendedPrice = 0;

            lineItem.ListPrice = CurrentLine.ListPrice.HasValue ? CurrentLine.ListPrice.Value : 0;
            // OriginalListPrice is set to 0 while ListPrice takes the entered value.
            lineItem.OriginalListPrice = 0;
            lineItem.POLineItem.Shippable = true;

            this.SetUpdateLineOnValueAdds(_lineItemMaster);

            // SavedLine refers to the same master object the caller passed in, so the caller's
            // instance already holds the changes.
            SavedLine = _lineItemMaster;
        }

        private bool CanSave()
        {
            // ValidateLine is recomputed on every call, so the result follows the current field
            // values.
            bool hasNoErrors = string.IsNullOrEmpty(ValidateLine());

            return hasNoErrors;
        }
        
        /// <summary>
        /// Walks the master's items: document-type items are flagged and not searched further, and
        /// every other item is searched through the clsLineItem overload.
        /// </summary>
        void SetUpdateLineOnValueAdds(clsLineItemMaster lineItemMaster)
        {
            foreach (clsLineItem lineItem in lineItemMaster.LineItems)
            {
                //For Forms Manager we need to set update line = true for any of our value adds
                if (lineItem.ConfiguratorType == ConfiguratorTypes.ptZALDETIADocument)
                {
                    lineItem.UpdateLine = true;
                }
                else
                {
                    SetUpdateLineOnValueAdds(lineItem);
                }
            }
        }
        /// <summary>
        /// Applies the same rule one level down; recursion stops at items that have no child line
        /// items.
        /// </summary>
        void SetUpdateLineOnValueAdds(clsLineItem lineItem)
        {
            foreach (clsLineItem valueAddLineItem in lineItem.LineItems)
            {
                if (valueAddLineItem.ConfiguratorType == ConfiguratorTypes.ptZALDETIADocument)
                {
                    valueAddLineItem.UpdateLine = true;
                }
                else
                {
                    SetUpdateLineOnValueAdds(valueAddLineItem);
                }
            }
        }

        #endregion
    }
}
