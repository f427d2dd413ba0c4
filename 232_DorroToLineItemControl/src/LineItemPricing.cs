using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ProgrammingPoints;
using System;

namespace DorroTo.LineItemControl
{
   public class LineItemPricing
   {
      //*********************************
      #region Constructor
      //*********************************
      /// <summary>
      /// Constructor
      /// </summary>
      public LineItemPricing(clsLineItem lineItem, clsLineItemMaster lineItemMaster, LineItemControlSettings settings)
      {
         // The result objects are created first so the calculation methods never meet a null
         // Calculated or Display.
         this.Calculated = new LineItemPricingCalculated();
         this.Display = new LineItemPricingDisplay();

         this.LineItem = lineItem;
         this.LineItemMaster = lineItemMaster;
         this.Settings = settings;

         // Determine if we have any incomplete pricings
         this.LineItemPricingComplete = GetLineItemPricingComplete(lineItem);
         // The master check runs even when a line item is given, so lineItemMaster must not be
         // null here, or it throws.
         this.LineItemMasterPricingComplete = GetLineItemMasterPricingComplete(lineItemMaster);
      }

      //*********************************
      /// <summary>
      /// Dispose
      /// </summary>
      public void Dispose()
      {
         this.Calculated = null;
         this.Display = null;
         this.LineItem = null;
         this.LineItemMaster = null;
         this.Settings = null;
      }

      #endregion

      //*********************************
      #region Public Properties
      //*********************************

      /// <summary>
      /// LineItemPricingComplete
      /// </summary>
      public Boolean LineItemPricingComplete { get; private set; }

      /// <summary>
      /// LineItemMasterPricingComplete
      /// </summary>
      public Boolean LineItemMasterPricingComplete { get; private set; }

      /// <summary>
      /// "Public" Properties
      /// </summary>
      public LineItemPricingCalculated Calculated { get; set; }
      public LineItemPricingDisplay Display { get; set; }

      /// <summary>
      /// "Private" Properties
      /// </summary>
      private clsLineItem LineItem { get; set; }
      private clsLineItemMaster LineItemMaster { get; set; }
      private LineItemControlSettings Settings { get; set; }

      #endregion

      //*********************************
      #region Public Methods
      //*********************************
      /// <summary>
      /// CalculatePrices
      /// </summary>
      public void CalculatePrices()
      {
         // Calculate the prices
         this.SetBasePrices();
         // Value adds and install charges are set after the base prices because SetBasePrices
         // zeroes every field, install charges included; run in a different order, they would be
         // wiped.
         this.SetLineItemValueAddAmounts();
         this.SetLineItemInstallChargesAmounts();

         // Set the calculation in to the display
         this.SetPricingStringValues();
      }

      #endregion

      //*********************************
      #region Private Methods
      //*********************************
      /// <summary>
      /// SetBasePrices
      /// </summary>
      private void SetBasePrices()
      {
         // Zeroing first lets CalculatePrices run again without the sums adding onto the previous
         // totals.
         this.Calculated.ResetPricesToZero();

         // If in LineItem mode, get that base prices add them up from the LineItem
         if (this.LineItem != null)
         {
            this.SetLineItemBasePrice(this.Calculated, this.LineItem);
         }
         else if (this.LineItemMaster != null)
         {
            // For pricing, add the base prices using SetLineItemBasePrice per LineItem
            foreach (clsLineItem lineItem in this.LineItemMaster.LineItems)
            {
               this.SetLineItemBasePrice(this.Calculated, lineItem);
            }
         }
      }

      //*********************************
      /// <summary>
      /// SetLineItemBasePrice
      /// </summary>
      private void SetLineItemBasePrice(LineItemPricingCalculated prices, clsLineItem lineItem)
      {
         // Manufacturer prices
         prices.MfrListPrice += lineItem.ListPrice;
         prices.MfrCost += lineItem.ManufacturerCost;
         prices.MfrExtdCost += lineItem.ManufacturerExtendedCost;
         prices.MfrPrice += lineItem.ManufacturerPrice;
         prices.MfrExtdPrice += lineItem.ManufacturerExtendedPrice;

         // Dealer prices
         prices.DlrPrice += lineItem.DealerPrice;
         // The dealer list price is the list price times the configured multiplier, for example
         // 100.00 × 0.9 = 90.00; with no config it is left as is.
         if (this.Settings.AppObject != null && this.Settings.AppObject.AppConfig != null)
         {
            prices.DlrListPrice += lineItem.ListPrice * this.Settings.AppObject.AppConfig.DealerListPriceMultiplier;
         }
         else
         {
            prices.DlrListPrice += lineItem.ListPrice;
         }
         prices.DlrExtdPrice += lineItem.DealerExtendedPrice;
         prices.DlrPackingCharge += lineItem.PackingCharge;

         // Customer prices
         prices.CtrPrice += lineItem.CustomerPrice;
         // Mark the CustomerListPrice by the div multiplier
         if (this.Settings.AppObject != null && this.Settings.AppObject.AppConfig != null)
         {
            // The customer list price uses the same dealer multiplier as the dealer list price.
            prices.CtrListPrice += lineItem.CustomerListPrice * this.Settings.AppObject.AppConfig.DealerListPriceMultiplier;
         }
         else
         {
            prices.CtrListPrice += lineItem.CustomerListPrice;
         }
         prices.CtrExtdPrice += lineItem.CustomerExtendedPrice;
         prices.TwoStepPrice += lineItem.TwoStepPrice;
         prices.TwoStepExtdPrice += lineItem.TwoStepExtendedPrice;
      }


      //*********************************
      /// <summary>
      /// SetPricingStringValues
      /// </summary>
      private void SetPricingStringValues()
      {
         // Manufacturer prices are handled a bit differently
         //
         // If the user HAS NOT hidden the unit cost, then...
         if (this.Settings.AppObject != null && this.Settings.AppObject.User.ValidateSecurity("DisplayUnitCost"))
         {
            // Users allowed to see unit cost get cost figures in the manufacturer price columns
            // instead of price figures.
            this.Display.MfrPrice = this.Calculated.MfrCost.ToString("C");
            this.Display.MfrExtdPrice = this.Calculated.MfrExtdCost.ToString("C");
         }
         // If the user HAS hidden the unit cost but we're looking at a LineItem, then we want the
         // LineItem's ManufacturerPrice and ManufacturerExtendedPrice values, because those would
         // be the correct markup if the user can't see unit cost.
         else if (this.LineItem != null)
         {
            this.Display.MfrPrice = this.LineItem.ManufacturerPrice.ToString("C");
            this.Display.MfrExtdPrice = this.LineItem.ManufacturerExtendedPrice.ToString("C");
         }
         // If the user HAS hidden the unit cost and we're looking at a LineItemMaster, then we want
         // the LineItemMaster's sum of the MfrListPrices, because if the user can't see unit cost
         // the LineItems will not have been loaded with the correct amount!
         else
         {
            // For a master the unit column shows the summed list price, while the extended column
            // still shows the summed extended price.
            this.Display.MfrPrice = this.Calculated.MfrListPrice.ToString("C");
            this.Display.MfrExtdPrice = this.Calculated.MfrExtdPrice.ToString("C");
         }

         // Other prices can all be handled the same, show the calculated value(s).
         this.Display.MfrListPrice = (this.Calculated.MfrListPrice + this.Calculated.ValueAddListPrice).ToString("C");

         // Dealer prices are all same
         this.Display.DlrPrice = (this.Calculated.DlrPrice + this.Calculated.ValueAddDealerPrice).ToString("C");
         // The dealer list price uses the manufacturer-side value-add list sum, not the customer
         // list value adds.
         this.Display.DlrListPrice = (this.Calculated.DlrListPrice + this.Calculated.ValueAddListPrice).ToString("C");
         // For Dealer we need to add the install charges to the dealer's extended price    
         this.Display.DlrExtdPrice = (this.Calculated.DlrExtdPrice + this.Calculated.ValueAddDealerExtendedPrice + this.Calculated.InstallChargesDealerPrice).ToString("C");

         // Customer prices are all same
         this.Display.CtrPrice = (this.Calculated.CtrPrice + this.Calculated.ValueAddCustomerPrice).ToString("C");        

         // Use the "normal" customer list price
         if (this.Settings.AppObject != null && this.Settings.AppObject.AppConfig != null && this.Settings.AppObject.AppConfig.UseCustomerListPrice)
         {
            // Only this branch adds value adds to the customer list price; every other branch
            // shows the base sum alone.
            this.Display.CtrListPrice = (this.Calculated.CtrListPrice + this.Calculated.ValueAddCustomerListPrice).ToString("C");
         }
         else if (Settings.UseCustomerListPriceCodes == true)
         {
            this.Display.CtrListPrice = this.Calculated.CtrListPrice.ToString("C");
         }
         else if (this.Settings.AppObject != null &&
         this.Settings.AppObject.AppConfig != null &&
         this.Settings.AppObject.AppConfig.AllowSKUFileLookup &&
         this.LineItemMaster.ClientSKU != null)
         {
            this.Display.CtrListPrice = (this.Calculated.CtrListPrice).ToString("C");
         }
         else
         {
            this.Display.CtrListPrice = this.Calculated.CtrListPrice.ToString("C");
         }


         // For Customer we need to add the install charges to the customer's extended price
         this.Display.CtrExtdPrice = (this.Calculated.CtrExtdPrice + this.Calculated.ValueAddCustomerExtendedPrice + this.Calculated.InstallChargesCustomerPrice).ToString("C");

         // In line-item mode the two-step figures come straight from the line item rather than
         // from the calculated sum, which holds the same values in that mode.
         if (this.LineItem != null)
         {
            //  Added in the Value Adds together like we do above for regular list price
            this.Display.TwoStepPrice = (this.LineItem.TwoStepPrice + this.Calculated.ValueAddTwoStepPrice).ToString("C");
            this.Display.TwoStepExtdPrice = (this.LineItem.TwoStepExtendedPrice + this.Calculated.ValueAddTwoStepExtendedPrice).ToString("C");
         }
         else
         {
            //  Added in the Value Adds together like we do above for regular list price
            this.Display.TwoStepPrice = (this.Calculated.TwoStepPrice + this.Calculated.ValueAddTwoStepPrice).ToString("C");
            this.Display.TwoStepExtdPrice = (this.Calculated.TwoStepExtdPrice + this.Calculated.ValueAddTwoStepExtendedPrice).ToString("C");
         }
      }

      //*********************************
      /// <summary>
      /// Calculate the Value Add adjustments
      /// </summary>
      private void SetLineItemValueAddAmounts()
      {
         // Reset values
         this.Calculated.ValueAddDealerPrice = 0.00;
         this.Calculated.ValueAddCustomerPrice = 0.00;
         this.Calculated.ValueAddDealerExtendedPrice = 0.0;
         this.Calculated.ValueAddCustomerExtendedPrice = 0.0;
         this.Calculated.ValueAddCustomerListPrice = 0.0;
         this.Calculated.ValueAddListPrice = 0.0;
         this.Calculated.ValueAddTwoStepPrice = 0.00;
         this.Calculated.ValueAddTwoStepExtendedPrice = 0.00;

         // Trim off Value Add prices per line item (note: Should add support at LIM level if we ever want to do this...)
         if (this.LineItem != null)
         {
            // Value adds are children of the line item, so in master mode every value-add total
            // stays zero.
            for (int i = 0; i < this.LineItem.LineItems.Count; i++)
            {
               clsLineItem option = this.LineItem.LineItems[i];
               // Only process value add values
               if (option.ConfiguratorType == ConfiguratorTypes.ValueAdd)
               {
                  // Sub-total  is calculated based on parent extended price
                  this.Calculated.ValueAddCustomerPrice += Pricing.ComputeExtendedPrice(option.Quantity, option.CustomerPrice);
                  // Extended value adds scale by the parent quantity as well, so an option of
                  // quantity 2 on a parent of quantity 3 is priced for 6 units.
                  this.Calculated.ValueAddCustomerExtendedPrice += Pricing.ComputeExtendedPrice(option.Quantity * this.LineItem.Quantity, option.CustomerPrice);
                  this.Calculated.ValueAddListPrice += (option.ListPrice * option.Quantity);
                  this.Calculated.ValueAddCustomerListPrice += (option.CustomerListPrice * option.Quantity);
                  this.Calculated.ValueAddDealerPrice += Pricing.ComputeExtendedPrice(option.Quantity, option.DealerPrice);
                  this.Calculated.ValueAddDealerExtendedPrice += Pricing.ComputeExtendedPrice(option.Quantity * this.LineItem.Quantity, option.DealerPrice);
                  this.Calculated.ValueAddTwoStepPrice += Pricing.ComputeExtendedPrice(option.Quantity, option.TwoStepPrice);
                  this.Calculated.ValueAddTwoStepExtendedPrice += Pricing.ComputeExtendedPrice(option.Quantity * this.LineItem.Quantity, option.TwoStepPrice);
               }
            }
         }
      }

      //*********************************
      /// <summary>
      /// SetLineItemInstallChargesAmounts
      /// </summary>
      private void SetLineItemInstallChargesAmounts()
      {
         // Look at each of the LineItems to total up Install Charges
         if (this.LineItem != null)
         {
            ChargeList charges = this.LineItem.InstallationCharges;
            // Assigned, not added: line-item mode totals one item, so any earlier value is
            // replaced.
            this.Calculated.InstallChargesDealerPrice = charges.DealerExtendedPrice(this.LineItem, false);
            this.Calculated.InstallChargesCustomerPrice = charges.CustomerExtendedPrice(this.LineItem, false);
         }
         else
         {
            // Master mode adds onto the zeros set by SetBasePrices, so LineItemMaster must be
            // non-null whenever LineItem is null.
            foreach (clsLineItem li in this.LineItemMaster.LineItems)
            {
               ChargeList charges = li.InstallationCharges;
               this.Calculated.InstallChargesDealerPrice += charges.DealerExtendedPrice(li, false);
               this.Calculated.InstallChargesCustomerPrice += charges.CustomerExtendedPrice(li, false);
            }
         }
      }

      //*********************************
      /// <summary>
      /// Check for pricing environment
      /// </summary>
      private Boolean GetLineItemMasterPricingComplete(clsLineItemMaster lineItemMaster)
      {
         // Check each LineItem
         foreach (clsLineItem lineItem in lineItemMaster.LineItems)
         {
            // Walks the whole tree, line items and nested masters, and stops at the first
            // incomplete price.
            if (!GetLineItemPricingComplete(lineItem))
            {
               return false;
            }
         }

         // Check LineItemMasters
         foreach (clsLineItemMaster lim in lineItemMaster.LineItemMasters)
         {
            if (!GetLineItemMasterPricingComplete(lim))
            {
               return false;
            }
         }

         return true;
      }

      //*********************************
      /// <summary>
      /// Check for pricing environment
      /// </summary>
      private Boolean GetLineItemPricingComplete(clsLineItem lineItem)
      {
         // A null line item counts as complete, which makes master-level rows with no LineItem
         // pass.
         if (lineItem != null)
         {
            // Check this guy
            if (lineItem.PricingComplete == false)
            {
               return false;
            }
            // Look for child LineItems
            foreach (clsLineItem childLi in lineItem.LineItems)
            {
               // Check this LineItem
               if (!GetLineItemPricingComplete(childLi))
               {
                  return false;
               }
            }
         }
         return true;
      }

      #endregion
   }

   /// <summary>
   /// LineItemPricingDisplay class
   /// </summary>
   public class LineItemPricingDisplay
   {
      public String MfrPrice { get; set; }
      public String MfrListPrice { get; set; }
      public String MfrExtdPrice { get; set; }

      public String DlrPrice { get; set; }
      public String DlrListPrice { get; set; }
      public String DlrExtdPrice { get; set; }

      public String CtrPrice { get; set; }
      public String CtrListPrice { get; set; }
      public String CtrExtdPrice { get; set; }

      public String TwoStepPrice { get; set; }
      public String TwoStepExtdPrice { get; set; }
   }

   /// <summary>
   /// LineItemPricingCalculated class
   /// </summary>
   public class LineItemPricingCalculated
   {
      //*********************************
      #region Public Methods
      //*********************************
      /// <summary>
      /// ResetPricesToZero
      /// </summary>
      public void ResetPricesToZero()
      {
         CtrExtdPrice = 0.0;
         CtrListPrice = 0.0;
         CtrPrice = 0.0;
         DlrExtdPrice = 0.0;
         DlrListPrice = 0.0;
         DlrPackingCharge = 0.0;
         DlrPrice = 0.0;
         InstallChargesCustomerPrice = 0.0;
         InstallChargesDealerPrice = 0.0;
         MfrCost = 0.0;
         MfrExtdCost = 0.0;
         MfrExtdPrice = 0.0;
         MfrListPrice = 0.0;
         MfrPrice = 0.0;
         TwoStepExtdPrice = 0.0;
         TwoStepPrice = 0.0;
         ValueAddCustomerExtendedPrice = 0.0;
         ValueAddCustomerListPrice = 0.0;
         ValueAddCustomerPrice = 0.0;
         ValueAddDealerExtendedPrice = 0.0;
         ValueAddDealerPrice = 0.0;
         ValueAddListPrice = 0.0;
         ValueAddTwoStepPrice = 0.0;
         ValueAddTwoStepExtendedPrice = 0.0;
      }

      #endregion

      //*********************************
      #region Public Properties
      //*********************************

      //*********************************
      // Value Add 
      //*********************************
      public Double ValueAddTwoStepPrice { get; set; }
      public Double ValueAddTwoStepExtendedPrice { get; set; }
      public Double ValueAddDealerPrice { get; set; }
      public Double ValueAddCustomerPrice { get; set; }
      public Double ValueAddDealerExtendedPrice { get; set; }
      public Double ValueAddCustomerExtendedPrice { get; set; }
      public Double ValueAddCustomerListPrice { get; set; }
      public Double ValueAddListPrice { get; set; }

      //*********************************
      // Install charges
      //*********************************
      public Double InstallChargesDealerPrice { get; set; }
      public Double InstallChargesCustomerPrice { get; set; }

      //*********************************
      // Manufacturer
      //*********************************
      public Double MfrCost { get; set; }
      public Double MfrPrice { get; set; }
      public Double MfrListPrice { get; set; }
      public Double MfrExtdPrice { get; set; }
      public Double MfrExtdCost { get; set; }

      //*********************************
      // Dealer
      //*********************************
      public Double DlrPrice { get; set; }
      public Double DlrListPrice { get; set; }
      public Double DlrExtdPrice { get; set; }

      //*********************************
      // Customer
      //*********************************
      public Double CtrPrice { get; set; }
      public Double CtrListPrice { get; set; }
      public Double CtrExtdPrice { get; set; }

      //*********************************
      // TwoStep
      //*********************************
      public Double TwoStepPrice { get; set; }
      public Double TwoStepExtdPrice { get; set; }

      //*********************************
      // DlrPackingCharge
      //*********************************
      public Double DlrPackingCharge { get; set; }

      #endregion
   }
}
