/*
 * Holds a quote's setup charges and totals their prices, taxes, freight, labor and dealer charges
 * across the list. Most totals have two paths. When QuoteDiscountTotals has been set and
 * IncludeQuoteDiscounts is true, each charge's figures are reduced by the discounts looked up for
 * that charge; otherwise the raw figures are used. Dealer tax and surtax are worked out per charge
 * by Pricing. The list also writes XML by wrapping each charge's own fragment, loads it back by
 * appending one charge per child element, and builds a reduced copy with SmartClone.
 */
namespace ZALDETIA.CommonLibrary.Quotation
{
   using System;
   using System.Xml;
   using System.Text;
   using WeltaRia.WebCommon;
   
   public class SetupChargeList : ZALDETIAArrayList
   {
         private const int SerializationVersion = 1;
      protected override short BinarySerializeVersion { get { return 1;} }

      private const short m_iBinarySerializeVersion = 1;

      private bool m_bSuppressSCRecomputation = false;
      public bool SuppressSCRecomputation
      {
         get{return m_bSuppressSCRecomputation;}
         set{m_bSuppressSCRecomputation=value;}
      }

      private QuoteDiscountTotals m_oQuoteDiscountTotals;
      /// <summary>
      /// Discounts apply only when this is true and QuoteDiscountTotals is non-null; either
      /// condition alone leaves every total undiscounted.
      /// </summary>
      public bool IncludeQuoteDiscounts { get; set; }

      public SetupCharge this[int indexin]
      {
         get
         {
            return (SetupCharge)base[indexin];
         }
         set
         {
            base[indexin] = value;
         }
      }

      /// <summary>
      /// Exact, case-sensitive name match. The getter returns the first matching charge, or null if
      /// none matches.
      /// </summary>
      public SetupCharge this[string name]
      {
         get
         {
            foreach(SetupCharge sc in this)
            {
               if (sc.Name == name)
                  return sc;
            }
            return null;
         }
         set
         {
            // Replaces every charge whose name matches, not just the first one, and does nothing
            // when no name matches.
            for(int i = 0; i < this.Count; i++)
            {
               if (this[i].Name == name)
                  this[i] = value;
            }
            
         }
      }

      protected override Type ChildObjectType { get {return typeof(SetupCharge);}}

      /// <summary>
      /// Both sides are trimmed and upper-cased, unlike the name indexer, so " setup " matches
      /// "SETUP".
      /// </summary>
      public bool HasCharge(string Name)
      {
         bool retVal = false;
         foreach (object o in this)
         {
            if (((SetupCharge) o).Name.Trim().ToUpper() == Name.Trim().ToUpper())
            {
               retVal = true;
               break;
            }
         }
         return retVal;
      }

      public QuoteDiscountTotals QuoteDiscountTotals
      {
         // The getter is private, so outside code can set the totals but not read them back.
         private get{return m_oQuoteDiscountTotals;}
         set
         {
            m_oQuoteDiscountTotals = value;
            // Pushed to the charges in the list at the time of the call.
            foreach (SetupCharge sc in this)
            {
               sc.QuoteDiscountTotals = value;
            }
         }
      }

      //Returns the ListPrice by Adding each of Setup Charge's ListPrices
      public double GetListPrice()
      {
         // An empty list totals 0, as do all the sums below.
         double total = 0;
         foreach(SetupCharge oSC in this)
         {
            total += oSC.ListPrice;
         }
         return total;   
      }

      //Returns the DealerPrice by Adding each of Setup Charge's DealerPrice
      public double GetDealerPrice()
      {
         double total = 0;
         foreach (SetupCharge oSC in this)
         {
            total += oSC.DealerPrice;
         }
         return total;
      }

      //Returns the TwoStepPrice by Adding each of Setup Charge's TwoStepPrice
      public double GetTwoStepPrice()
      {
         double total = 0;
         foreach (SetupCharge oSC in this)
         {
            total += oSC.TwoStepPrice;
         }
         return total;
      }

      //Returns the CustomerPrice by Adding each of Setup Charge's CustomerPrice
      public double GetCustomerPrice()
      {
         double total = 0;
         foreach (SetupCharge oSC in this)
         {
            total += oSC.CustomerPrice;
         }
         return total;
      }

      //Returns the customer sales tax by Adding each of Setup Charge's customer sales taxes
      public double GetCustomerSalesTax()
      {
         double total=0;
         foreach (SetupCharge oSC in this)
         { 
            if (m_oQuoteDiscountTotals != null && this.IncludeQuoteDiscounts)
            {
               // Worked case: Tax1 0.05, Tax2 0.02, CustomerPrice 100 and CustomerPriceDiscount 10
               // add 0.07 × 90 = 6.3.
               total += (oSC.Tax1 + oSC.Tax2) * (oSC.CustomerPrice - Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].CustomerPriceDiscount));
            }
            else
            {
               total += (oSC.Tax1 + oSC.Tax2) * oSC.CustomerPrice;
            }
         }
         return total;
      }

      //Returns the customer sales tax by Adding each of Setup Charge's customer sales taxes
      public double GetCustomerSalesTax1()
      {
         // Same as GetCustomerSalesTax with Tax1 alone, so this result and GetCustomerSalesTax2's
         // add up to that combined total.
         double total=0;
         foreach (SetupCharge oSC in this)
         { 
            if (m_oQuoteDiscountTotals != null && this.IncludeQuoteDiscounts)
            {
               total += oSC.Tax1*(oSC.CustomerPrice - Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].CustomerPriceDiscount));
            }
            else
            {
               total += oSC.Tax1*oSC.CustomerPrice;
            }
         }
         return total;
      }

      //Returns the customer sales tax by Adding each of Setup Charge's customer sales taxes
      public double GetCustomerSalesTax2()
      {
         double total=0;
         foreach (SetupCharge oSC in this)
         { 
            if (m_oQuoteDiscountTotals != null && this.IncludeQuoteDiscounts)
            {
               total += oSC.Tax2 * (oSC.CustomerPrice - Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].CustomerPriceDiscount));
            }
            else
            {
               total += oSC.Tax2 * oSC.CustomerPrice;
            }
         }
         return total;
      }

      /// <summary>
      /// Only charges with FreightTaxable count. Freight is FreightPct times the price less
      /// CustomerPriceDiscountForChargeCalculation, plus FreightCharge less
      /// CustomerFreightAmountDiscount. Example: 0.1 × (200 − 20) + (15 − 5) = 28, and with tax
      /// rates summing to 0.07 the charge adds 1.96.
      /// </summary>
      public double GetTaxableCustomerFreightCharge()
      {
         double total=0;
         foreach (SetupCharge oSC in this)
         { 
            if(oSC.FreightTaxable)
            {
               double dFreightCharge = 0;
               if (m_oQuoteDiscountTotals != null && this.IncludeQuoteDiscounts)
               {
                  dFreightCharge = oSC.FreightPct * (oSC.CustomerPrice - Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].CustomerPriceDiscountForChargeCalculation));
                  dFreightCharge += oSC.FreightCharge - Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].CustomerFreightAmountDiscount);
               }
               else
               {
                  dFreightCharge = oSC.FreightPct * oSC.CustomerPrice;
                  dFreightCharge += oSC.FreightCharge;
               }
               total+= (oSC.Tax1 + oSC.Tax2) * dFreightCharge;
            }
         }
         return total;
      }

      /// <summary>
      /// Same freight amount as GetTaxableCustomerFreightCharge, taxed with Tax1 only.
      /// </summary>
      public double GetTaxableCustomerFreightCharge1() //Tax1
      {
         double total=0;
         foreach (SetupCharge oSC in this)
         { 
            if(oSC.FreightTaxable)
            {
               double dFreightCharge = 0;
               if (m_oQuoteDiscountTotals != null && this.IncludeQuoteDiscounts)
               {
                  dFreightCharge = oSC.FreightPct * (oSC.CustomerPrice - Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].CustomerPriceDiscountForChargeCalculation));
                  dFreightCharge += oSC.FreightCharge - Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].CustomerFreightAmountDiscount);
               }
               else
               {
                  dFreightCharge = oSC.FreightPct * oSC.CustomerPrice;
                  dFreightCharge += oSC.FreightCharge;
               }
               total+= oSC.Tax1 * dFreightCharge;
            }
         }
         return total;
      }

      /// <summary>
      /// Same freight amount, taxed with Tax2 only.
      /// </summary>
      public double GetTaxableCustomerFreightCharge2() //Tax2
      {
         double total=0;
         foreach (SetupCharge oSC in this)
         { 
            if(oSC.FreightTaxable)
            {
               double dFreightCharge = 0;
               if (m_oQuoteDiscountTotals != null && this.IncludeQuoteDiscounts)
               {
                  dFreightCharge = oSC.FreightPct * (oSC.CustomerPrice - Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].CustomerPriceDiscountForChargeCalculation));
                  dFreightCharge += oSC.FreightCharge - Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].CustomerFreightAmountDiscount);
               }
               else
               {
                  dFreightCharge = oSC.FreightPct * oSC.CustomerPrice;
                  dFreightCharge += oSC.FreightCharge;
               }
               total+= oSC.Tax2 * dFreightCharge;
            }
         }
         return total;
      }

      /// <summary>
      /// Only charges with LaborTaxable count. Labor is LaborBucketPct times the discounted price,
      /// plus LaborBucketAmt less CustomerLaborAmountDiscount, taxed at Tax1 + Tax2.
      /// </summary>
      public double GetTaxableCustomerLaborCharge()
      {
         double total=0;
         foreach (SetupCharge oSC in this)
         { 
            if(oSC.LaborTaxable)
            { 
               double dLaborCharge = 0;
               if (m_oQuoteDiscountTotals != null && this.IncludeQuoteDiscounts)
               {
                  dLaborCharge = oSC.LaborBucketPct * (oSC.CustomerPrice - Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].CustomerPriceDiscountForChargeCalculation));
                  dLaborCharge += oSC.LaborBucketAmt -  Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].CustomerLaborAmountDiscount);
               }
               else
               {
                  dLaborCharge = oSC.LaborBucketPct * oSC.CustomerPrice;
                  dLaborCharge += oSC.LaborBucketAmt;
               }
               total+= (oSC.Tax1 + oSC.Tax2) * dLaborCharge;
            }
         }
         return total;
      }

      /// <summary>
      /// Same labor amount as GetTaxableCustomerLaborCharge, taxed with Tax1 only.
      /// </summary>
      public double GetTaxableCustomerLaborCharge1() //Tax1
      {
         double total=0;
         foreach (SetupCharge oSC in this)
         { 
            if(oSC.LaborTaxable)
            { 
               double dLaborCharge = 0;
               if (m_oQuoteDiscountTotals != null && this.IncludeQuoteDiscounts)
               {
                  dLaborCharge = oSC.LaborBucketPct * (oSC.CustomerPrice - Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].CustomerPriceDiscountForChargeCalculation));
                  dLaborCharge += oSC.LaborBucketAmt -  Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].CustomerLaborAmountDiscount);
               }
               else
               {
                  dLaborCharge = oSC.LaborBucketPct * oSC.CustomerPrice;
                  dLaborCharge += oSC.LaborBucketAmt;
               }
               total+= oSC.Tax1 * dLaborCharge;
            }
         }
         return total;
      }

      /// <summary>
      /// Same labor amount, taxed with Tax2 only.
      /// </summary>
      public double GetTaxableCustomerLaborCharge2()//Tax2
      {
         double total=0;
         foreach (SetupCharge oSC in this)
         { 
            if(oSC.LaborTaxable)
            { 
               double dLaborCharge = 0;
               if (m_oQuoteDiscountTotals != null && this.IncludeQuoteDiscounts)
               {
                  dLaborCharge = oSC.LaborBucketPct * (oSC.CustomerPrice - Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].CustomerPriceDiscountForChargeCalculation));
                  dLaborCharge += oSC.LaborBucketAmt -  Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].CustomerLaborAmountDiscount);
               }
               else
               {
                  dLaborCharge = oSC.LaborBucketPct * oSC.CustomerPrice;
                  dLaborCharge += oSC.LaborBucketAmt;
               }
               total+= oSC.Tax2 * dLaborCharge;
            }
         }
         return total;
      }

      /// <summary>
      /// Untaxed freight for every charge, whatever its FreightTaxable flag, using the same formula
      /// as the taxable version.
      /// </summary>
      public double GetCustomerFreightCharge()
      {
         double total=0;
         foreach (SetupCharge oSC in this)
         { 
            double dFreightCharge = 0;
            if (m_oQuoteDiscountTotals != null && this.IncludeQuoteDiscounts)
            {
               dFreightCharge = oSC.FreightPct * (oSC.CustomerPrice - Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].CustomerPriceDiscountForChargeCalculation));
               dFreightCharge += oSC.FreightCharge - Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].CustomerFreightAmountDiscount);
            }
            else
            {
               dFreightCharge = oSC.FreightPct * oSC.CustomerPrice;
               dFreightCharge += oSC.FreightCharge;
            }
            total+= dFreightCharge;
         }
         return total;
      }

      /// <summary>
      /// Untaxed labor for every charge, whatever its LaborTaxable flag.
      /// </summary>
      public double GetCustomerLaborCharge()
      {
         double total=0;
         foreach (SetupCharge oSC in this)
         {
            double dLaborCharge = 0;
            if (m_oQuoteDiscountTotals != null && this.IncludeQuoteDiscounts)
            {
               dLaborCharge = oSC.LaborBucketPct * (oSC.CustomerPrice - Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].CustomerPriceDiscountForChargeCalculation));
               dLaborCharge += oSC.LaborBucketAmt -  Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].CustomerLaborAmountDiscount);
            }
            else
            {
               dLaborCharge = oSC.LaborBucketPct * oSC.CustomerPrice;
               dLaborCharge += oSC.LaborBucketAmt;
            }
            total+= dLaborCharge;
         }
         return total;
      }

      /// <summary>
      /// Two-step taxes never take quote discounts into account, whatever IncludeQuoteDiscounts
      /// says.
      /// </summary>
      public double GetTwoStepSalesTax()
      {
         double total=0;
         foreach (SetupCharge oSC in this)
         {
            total += (oSC.Tax1 + oSC.Tax2) * oSC.TwoStepPrice;
         }
         return total;
      }

      public double GetTwoStepSalesTax1()
      {
         double total=0;
         foreach (SetupCharge oSC in this)
         {
            total += oSC.Tax1 * oSC.TwoStepPrice;
         }
         return total;
      }

      public double GetTwoStepSalesTax2()
      {
         double total=0;
         foreach (SetupCharge oSC in this)
         {
            total += oSC.Tax2 * oSC.TwoStepPrice;
         }
         return total;
      }

      //Returns the dealer sales tax by summing up each of Setup Charge's dealer sales taxes
      public double GetDealerTax1()
      {
         double total = 0;
         foreach (SetupCharge oSC in this)
         {
            // With discounts, Pricing receives the charge's dealer price, shipping, handling and
            // misc discounts; without them, all four are zero.
            if (m_oQuoteDiscountTotals != null && this.IncludeQuoteDiscounts)
            {
               total += Pricing.CalculateDealerTax1(oSC, Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].DealerPriceDiscount), Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].DealerShippingChargeDiscount), Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].DealerHandlingChargeDiscount), Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].DealerMiscChargeDiscount));
            }
            else
            {
               total += Pricing.CalculateDealerTax1(oSC, 0, 0, 0, 0);;
            }
         }
         return total;
      }

      //Sets the dealer sales tax by calling each of Setup Charge's dealer sales taxes
      public bool SetDealerTax1(double dDealerTax1)
      {
         bool retVal = false;
         foreach (SetupCharge oSC in this)
         {
            // The non-short-circuit |= calls every charge even after one has reported a change,
            // and the result is true if any charge did. An empty list gives false.
            retVal |= oSC.SetDealerTax1(dDealerTax1);
         }
         return retVal;
      }

      //Returns the dealer sales tax by summing up each of Setup Charge's dealer sales taxes
      public double GetDealerTax2()
      {
         double total = 0;
         foreach (SetupCharge oSC in this)
         {
            // Same discount handling as GetDealerTax1, for the second dealer tax.
            if (m_oQuoteDiscountTotals != null && this.IncludeQuoteDiscounts)
            {
               total += Pricing.CalculateDealerTax2(oSC, Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].DealerPriceDiscount), Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].DealerShippingChargeDiscount), Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].DealerHandlingChargeDiscount), Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.SetupChargeID].DealerMiscChargeDiscount));
            }
            else
            {
               total += Pricing.CalculateDealerTax2(oSC, 0, 0, 0, 0);;
            }
         }
         return total;
      }

      //Sets the dealer sales tax by calling each of Setup Charge's dealer sales taxes
      public bool SetDealerTax2(double dDealerTax2)
      {
         bool retVal = false;
         foreach (SetupCharge oSC in this)
         {
            // As in SetDealerTax1, every charge is called, and the result is true if any charge
            // reported a change.
            retVal |= oSC.SetDealerTax2(dDealerTax2);
         }
         return retVal;
      }

      /// <summary>
      /// Combines the quote's surtax so far with the setup charges' surtax under a cap of
      /// TotalSurtaxRate × TotalSurtaxLimit / 100. With a rate of 5 and a limit of 1000 the cap is
      /// 50. Each charge's TotalSurtaxAmt is recomputed and stored, even when the early return
      /// below is taken.
      /// </summary>
      public decimal GetDealerSurTaxAmt(clsQuotation oQuote,decimal mSurTaxAmt)
      {
         decimal setupChargeSurTax = 0.0M;
         decimal maxSurTaxAmtAllowed = 0.0M;

         //Works alongwith GetSetupChargeCustomerSurTaxAmt when setup charges has surtax for month/list
         maxSurTaxAmtAllowed = oQuote.TotalSurtaxRate * oQuote.TotalSurtaxLimit / 100; 

         foreach (SetupCharge sc in this)
         {
            //Below Check when sell price changes due to discount we should calculate the surtax with discounted price.
            if (m_oQuoteDiscountTotals != null && this.IncludeQuoteDiscounts)
            {
               sc.TotalSurtaxAmt = Pricing.CalculateDealerSurTaxAmt(sc, oQuote, m_oQuoteDiscountTotals);               
            }
            else
            {
               sc.TotalSurtaxAmt = Pricing.CalculateDealerSurTaxAmt(sc, oQuote, null);               
            }
            setupChargeSurTax = setupChargeSurTax + sc.TotalSurtaxAmt;           
         }

         // An incoming amount already at or above the cap is returned unchanged, even if it
         // exceeds the cap. Example with a cap of 50: 60 returns 60, 30 plus 25 of setup surtax
         // returns 50, and 30 plus 10 returns 40.
         if (mSurTaxAmt >= maxSurTaxAmtAllowed)
         {
            return mSurTaxAmt;
         }
         else
         {
            mSurTaxAmt = mSurTaxAmt + setupChargeSurTax;
            if(mSurTaxAmt > maxSurTaxAmtAllowed)
            {
               return (maxSurTaxAmtAllowed);
            }
            return mSurTaxAmt;
         }        
      }

      /// <summary>
      /// Dealer misc total; when discounts apply, DealerMiscChargeDiscount, looked up by each
      /// charge's ID, is subtracted.
      /// </summary>
      public double GetDealerMisc()
      {
         double total=0;
         foreach (SetupCharge oSC in this)
         {
            if (m_oQuoteDiscountTotals != null && this.IncludeQuoteDiscounts)
            {
               total += oSC.DealerMisc - Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.ID].DealerMiscChargeDiscount);
            }
            else
            {
               total += oSC.DealerMisc;
            }
         }
         return total;
      }

      /// <summary>
      /// Dealer handling total; when discounts apply, DealerHandlingChargeDiscount, looked up by
      /// each charge's ID, is subtracted.
      /// </summary>
      public double GetDealerHandling()
      {
         double total=0;
         foreach (SetupCharge oSC in this)
         {
            if (m_oQuoteDiscountTotals != null && this.IncludeQuoteDiscounts)
            {
               total += oSC.DealerHandling - Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.ID].DealerHandlingChargeDiscount);
            }
            else
            {
               total += oSC.DealerHandling;
            }
         }
         return total;
      }

      /// <summary>
      /// Dealer freight total; when discounts apply, DealerShippingChargeDiscount, looked up by
      /// each charge's ID, is subtracted.
      /// </summary>
      public double GetDealerFreight()
      {
         double total=0;
         foreach (SetupCharge oSC in this)
         {
            if (m_oQuoteDiscountTotals != null && this.IncludeQuoteDiscounts)
            {
               total += oSC.DealerFreight - Convert.ToDouble(this.m_oQuoteDiscountTotals[oSC.ID].DealerShippingChargeDiscount);
            }
            else
            {
               total += oSC.DealerFreight;
            }
         }
         return total;
      }

      //Sets the Customer pricing info for all the SetupCharge items associated with the
      //Quote based on the Customer's Tax code. if any of the values in the SetupCharge has 
      //changed as a result of this update return true else return false.
      public bool SetCustomerPricingInfoFromTaxCode(ClientTaxCode oTaxCode)
      {
         bool retVal = false;
         foreach(SetupCharge oSC in this)
         {
            // |= keeps calling every charge after the first change, so all charges are updated.
            retVal |= oSC.SetCustomerPricingInfoFromTaxCode(oTaxCode);  
         }
         return retVal;
      }

      //Sets the Dealer pricing info for all the SetupCharge items associated with the
      //Quote based on the Customer's Tax code. if any of the values in the SetupCharge has 
      //changed as a result of this update return true else return false.
      public bool SetDealerPricingInfoFromTaxCode(ClientTaxCode oTaxCode)
      {
         bool retVal = false;
         foreach(SetupCharge oSC in this)
         {
            retVal |= oSC.SetDealerPricingInfoFromTaxCode(oTaxCode);  
         }
         return retVal;
      }

      public string GetSerialization()
      {
         StringBuilder returnValue = new StringBuilder();
         XmlWriter xw = XmlWriter.Create(returnValue, XmlSettingHelper.GetSettings());
         xw.WriteStartElement("SetupChargeList");
         // The version comes from SerializationVersion, currently 1.
         xw.WriteAttributeString("Version", SerializationVersion.ToString());

         foreach (SetupCharge oSC in this)
         {
            // Each charge's XML goes in as raw markup, so LoadSerialization can walk the child
            // elements directly.
            xw.WriteRaw(oSC.GetSerialization());
         }

         xw.WriteEndElement();

         xw.Flush();
         xw.Close();

         return returnValue.ToString();
      }

      public void LoadSerialization(string sXML)
      {
         XmlDocument xmlDoc = new XmlDocument();
         xmlDoc.LoadXml(sXML);


         // Loaded charges are appended after any already in the list, one new SetupCharge per
         // child node of the root.
         foreach (XmlNode node in xmlDoc.DocumentElement.ChildNodes)
            {
               SetupCharge oSetupCharge = new SetupCharge();
               oSetupCharge.LoadSerialization(node);
               this.Add(oSetupCharge);
            }

      }
      
      public bool HasCustomCharge(int iCustomSetupChargeID)
      {
         // Returns true on the first charge whose CustomSetupChargeID matches, and false for an
         // empty list.
         foreach (object o in this)
         {
            if (((SetupCharge)o).CustomSetupChargeID == iCustomSetupChargeID)
               return true;  //it exists
         }
            return false;
      }

      /// <summary>
      /// Creates a clone of this object, with only the properties
      /// viewable by the server (i.e. skips property & method attached
      /// objects).  Use this clone method in any remoting serverals to 
      /// insure that the minimal # of bytes are being sent across the
      /// go.
      /// </summary>
      /// <returns>Clone of this object with only server-viewable objects copied</returns>
      public SetupChargeList SmartClone()
      {
         // Only the charges are copied, each through its own SmartClone. QuoteDiscountTotals,
         // IncludeQuoteDiscounts and SuppressSCRecomputation start at their defaults on the copy.
         SetupChargeList retVal = new SetupChargeList();
         foreach (SetupCharge oSC in this)
         {
            retVal.Add(oSC.SmartClone());
         }
         return retVal;
      }    
   }
}
