using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Serialization;



using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia;

namespace WeltaRia.BusinessLogic
{
    public partial class Convertor
    {
        #region this section builds a line item structure
        /// <summary>
        /// Numeric ratings are written with the invariant culture so the decimal separator does not
        /// depend on the machine's locale. Free text goes in CDATA so markup characters in
        /// descriptions survive unescaped.
        /// </summary>
        private string GenerateLineItemExtraData( MIREVELCommon CommonDLL, bool bIsParentLine,
            ParadigmPlusAppConfig appConfig)
        {
            StringBuilder sbNB = new StringBuilder();
            XmlWriter xw = XmlWriter.Create(sbNB, XmlSettingHelper.GetSettings());
            xw.WriteStartElement("extradata");
            IFormatProvider ifp = System.Globalization.CultureInfo.InvariantCulture;

            xw.WriteStartElement("roheight");
            xw.WriteAttributeString("Value", CommonDLL.ROHeight.ToString(ifp));
            xw.WriteEndElement();

            xw.WriteStartElement("rowidth");
            xw.WriteAttributeString("Value", CommonDLL.ROWidth.ToString(ifp));
            xw.WriteEndElement();

            xw.WriteStartElement("overallunitsize");
            xw.WriteAttributeString("Value", CommonDLL.OverAllUnitSize);
            xw.WriteEndElement();

            xw.WriteStartElement("uvalue");
            xw.WriteAttributeString("Value", CommonDLL.UValue);
            xw.WriteEndElement();

            xw.WriteStartElement("uvalue2");
            xw.WriteAttributeString("Value", CommonDLL.UValue2);
            xw.WriteEndElement();

            xw.WriteStartElement("dprating");
            xw.WriteAttributeString("Value", CommonDLL.DPRating);
            xw.WriteEndElement();

            xw.WriteStartElement("solarheatgain");
            xw.WriteAttributeString("Value", CommonDLL.SolarHeatGain);
            xw.WriteEndElement();

            xw.WriteStartElement("solarheatgain2");
            xw.WriteAttributeString("Value", CommonDLL.SolarHeatGain2);
            xw.WriteEndElement();

            xw.WriteStartElement("visiblelighttransmittance");
            xw.WriteAttributeString("Value", CommonDLL.VisibleLightTransmittance);
            xw.WriteEndElement();

            xw.WriteStartElement("visiblelighttransmittance2");
            xw.WriteAttributeString("Value", CommonDLL.VisibleLightTransmittance2);
            xw.WriteEndElement();

            xw.WriteStartElement("airinfiltration1");
            xw.WriteAttributeString("Value", CommonDLL.AirInfiltration1);
            xw.WriteEndElement();

            xw.WriteStartElement("airinfiltration2");
            xw.WriteAttributeString("Value", CommonDLL.AirInfiltration2);
            xw.WriteEndElement();

            xw.WriteStartElement("longconfigdesc");
            xw.WriteCData(CommonDLL.LongConfigDescription);
            xw.WriteEndElement();

            xw.WriteStartElement("shortconfigdesc");
            xw.WriteCData(CommonDLL.ShortConfigDescription);
            xw.WriteEndElement();

            xw.WriteStartElement("longdescription");
            xw.WriteCData(CommonDLL.LongDescription);
            xw.WriteEndElement();

            xw.WriteStartElement("warehouselocation");
            xw.WriteCData(CommonDLL.WarehouseLocation);
            xw.WriteEndElement();

            xw.WriteStartElement("finishfacilityid");
            xw.WriteString(CommonDLL.FinishFacilityID.ToString());
            xw.WriteEndElement();

            xw.WriteStartElement("oabrickmouldwidth");
            xw.WriteCData(CommonDLL.OABrickmouldWidth.ToString(ifp));
            xw.WriteEndElement();

            xw.WriteStartElement("oabrickmouldheight");
            xw.WriteCData(CommonDLL.OABrickmouldHeight.ToString(ifp));
            xw.WriteEndElement();

            // Extra fields are left out only for a parent line, and only when the configuration
            // asks for it.
            if (!bIsParentLine || !appConfig.SkipExtraFieldsOnParentLine)
            {
                xw.WriteStartElement("extrafields");
                xw.WriteCData(CommonDLL.ExtraFields.GetSerialization());
                xw.WriteEndElement();
            }

            xw.WriteStartElement("customfields");
            xw.WriteCData(CommonDLL.CustomFieldCollection.GetSerialization());
            xw.WriteEndElement();

            // Empty windowsets and windows elements are always written, so readers can rely on
            // both existing.
            xw.WriteStartElement("windowsets");
            xw.WriteEndElement();

            xw.WriteStartElement("windows");
            xw.WriteEndElement();

            xw.WriteEndElement();

            // The writer must be flushed and closed before reading the builder, or buffered output
            // would be missing from the result.
            xw.Flush();
            xw.Close();
            return sbNB.ToString();
        }

        /// <summary>
        /// The ref values are the caller's starting prices, and modifiers are added on top of them.
        /// Discounts are subtracted from the list price after its modifiers are applied. Example:
        /// list 100, modifiers +20 and discounts of 15 give a dealer price of 105. Values are
        /// parsed with the current culture, and a non-numeric value throws FormatException.
        /// </summary>
        private void CalculatePrice(ref float listPrice, ref float discountedPrice,
            ref float customerListPrice, ref double Cost, MIREVELCommon common)
        {
            //get discounted price for the line item
            //for each pricing modifier in line item's Pricingmodifier array, add the value to price
            foreach (clsNameValueVisible nv in common.PricingModifiers)
            {
                listPrice = listPrice + System.Convert.ToSingle(nv.Value);
            }

            float discountValue= 0;
            foreach (clsNameValueVisible nv in common.Discounts)
            {
                discountValue += System.Convert.ToSingle(nv.Value);
            }
            discountedPrice = listPrice - discountValue;

            foreach (clsNameValueVisible nv in common.CustomerPricingModifiers)
            {
                customerListPrice = customerListPrice + System.Convert.ToSingle(nv.Value);
            }

            foreach (clsNameValueVisible nv in common.CostModifiers)
            {
                // double.Parse throws on a null value, while Convert.ToSingle above returns 0 for
                // one.
                Cost = Cost + double.Parse(nv.Value);
            }

        }

        private void FillLineItemPrice( clsLineItem oLI, float listPrice, float discountedPrice,
            float customerListPrice, clsLineItemMaster oOldLIM, float fManufacturerPrice,
            bool KeepOverRidePricing, bool respectLockSetting, float dealerQuotePrice, 
            bool KeepOverriddenCustomerPricing, double Cost)
        {
            float dlrPrice = 0, customerPrice = 0, origCustomerPrice = 0, dealerQuote = 0;

            // With no previous line items there is nothing to preserve, so every current and
            // original price comes from the new calculation.
            if (oOldLIM == null || oOldLIM.LineItems.Count <= 0)
            {
                // if there was not an old LI, then there is nothing to use for the dealer price
                // and manufacture price.  Use what is passed in. If mfr price is zero, it is not
                // initalized yet and needs to equal the list price
                if (fManufacturerPrice == 0)
                {
                    fManufacturerPrice = listPrice;
                }
                dlrPrice = discountedPrice;
                customerPrice = customerListPrice;
                origCustomerPrice = customerPrice;
                dealerQuote = dealerQuotePrice;
                SetLineItemPrice(oLI, listPrice, fManufacturerPrice, dlrPrice, 
                    customerPrice, listPrice, fManufacturerPrice, dlrPrice,
                    customerListPrice, dealerQuote, origCustomerPrice, Cost);
                return;
            }

            // Line items are matched to the previous master by LineItemID. A new ID falls through
            // to fresh pricing just like an empty master.
            clsLineItem oldLI = oOldLIM.GetLineItem(oLI.LineItemID);
            // if we didn't find an old LI, then we need to set the original list
            // price the orginal dealer Price, and the mfr price to what the
            // mullion common dll told us to.
            if (oldLI == null)
            {
                if (fManufacturerPrice == 0)
                {
                    fManufacturerPrice = listPrice;
                }
                dlrPrice = discountedPrice;
                customerPrice = customerListPrice;
                origCustomerPrice = customerPrice;
                dealerQuote = dealerQuotePrice;
                SetLineItemPrice(oLI, listPrice, fManufacturerPrice, dlrPrice,
                    customerPrice, listPrice, fManufacturerPrice, discountedPrice, customerListPrice,
                    dealerQuote, origCustomerPrice, Cost);
                return;
            }

            // Dealer price can follow more than one path
            // 1.  Check to see if the old li was overriden, if so, we use the old 
            //     price for the dealer price. 
            //     - Set the original list, original dealer price/mfrprice to the 
            //       new list/dlr/mfr Price
            // 2.  If price isn't overriden for the ADMIN user AND the line item is overrriding discount for the dealer, 
            //     calculate the dealer price based on the old list price/ % discount and new list price. 
            //     - Set the original list, original dealer price/mfrprice to the new list/dlr/mfr Price
            // 3.  If price isn't overriden for the ADMIN user AND the line item is NOT overriding discount for the dealer, 
            //     use the quick config dealer price. 
            //     - Set the original list, original dealer price/mfrprice to the new list/dlr/mfr Price

            if (respectLockSetting && oldLI.DealerQuotePriceLocked)
            {
                dealerQuote = System.Convert.ToSingle(oldLI.DealerQuotePrice);
            }
            else
            {
                dealerQuote = dealerQuotePrice;
            }

            if (respectLockSetting && oldLI.CustomerListPriceLocked)
            {
                // locked prices just come from the old line item
                customerPrice = System.Convert.ToSingle(oldLI.CustomerListPrice);
                origCustomerPrice = customerPrice;
            }
            else
            {
                // keep calculated prices if line item was overridden to keep the calculated prices
                if (KeepOverriddenCustomerPricing && oldLI.OverrideCustomerPrice)
                {
                    oLI.OverrideCustomerPrice = oldLI.OverrideCustomerPrice;
                    customerPrice = System.Convert.ToSingle(oldLI.CustomerPrice);
                    // The customer price keeps the old override, while the customer list price is
                    // still refreshed from the new calculation.
                    origCustomerPrice = customerListPrice;
                }
                else
                {
                    customerPrice = customerListPrice;
                    origCustomerPrice = customerPrice;
                }
            }

            // A manufacturer price of zero is treated as not yet set and takes the list price.
            if (fManufacturerPrice == 0)
            {
                fManufacturerPrice = listPrice;
            }


            // The old dealer price survives when its override is kept or when a respected lock is
            // set. Otherwise the override flag is cleared and the freshly discounted price is
            // used.
            if ((KeepOverRidePricing && oldLI.OverrideDealerPrice) || (respectLockSetting && oldLI.DealerPriceLocked))
            {
                dlrPrice = Convert.ToSingle(oldLI.DealerPrice);
                oLI.OverrideDealerPrice = oldLI.OverrideDealerPrice;
            }
            else
            {
                oLI.OverrideDealerPrice = false;
                dlrPrice = discountedPrice;
                discountedPrice = dlrPrice;
            }
            SetLineItemPrice(oLI, listPrice, fManufacturerPrice, dlrPrice, 
                customerPrice, listPrice, fManufacturerPrice, discountedPrice,
                customerListPrice, dealerQuote, origCustomerPrice, Cost);

            // is we are overriding the dealer discount, we need to calculate a new dealer price
            // based on the old list price, old dealer discount and new list price.
            // Need to do this after all the pricing has been entered for the mfr and original list
            //prices.
            if (!KeepOverRidePricing)
            {
                // Only reached when overrides are not being kept and the old line had an
                // overridden dealer discount with at least one discount entry.
                if (oldLI.OverrideDealerDiscount && oldLI.Discounts != null && oldLI.Discounts.Count > 0)
                {
                    clsNameValueVisible nv = FindOverriddenDiscount(oldLI.Discounts);
                    if (nv != null)
                    {
                        float dealerPriceWithNewDiscount;
                        if (oldLI.ListPrice == 0)
                        {
                            // An old list price of zero leaves no percentage to work from, so the
                            // discount amount is subtracted from the new list price as a flat
                            // value.
                            dealerPriceWithNewDiscount = (float)(listPrice - nv.ValueD);
                        }
                        else  
                        {
                            // The discount is rescaled as a percentage of the old list price and
                            // applied to the new one. Example: old list 200 with an overridden
                            // discount of 20 gives 10%; a new list of 300 gives a dealer price of
                            // 270 and the discount value is rewritten as 30.
                            float thePercent = float.Parse(nv.Value) / (float)oldLI.ListPrice * 100;
                            dealerPriceWithNewDiscount = ((1 - thePercent / 100) * (float)listPrice);
                            double correctedValue = listPrice - dealerPriceWithNewDiscount;
                            correctedValue = Math.Round(correctedValue, 2);
                            // This rewrites the discount object found on the old line, and that
                            // same object is then added to the new line's discounts.
                            nv.Value = correctedValue.ToString();
                        }
                        dlrPrice = dealerPriceWithNewDiscount;
                        oLI.OverrideDealerDiscount = oldLI.OverrideDealerDiscount;
                        oLI.Discounts.Add(nv);
                        // Runs after the first SetLineItemPrice so the rescaled dealer price
                        // replaces the one stored above. The original list, manufacturer and
                        // dealer prices are still the newly calculated ones.
                        SetLineItemPrice(oLI, listPrice, fManufacturerPrice, dlrPrice,
                            customerPrice, listPrice, fManufacturerPrice,
                            discountedPrice, customerListPrice, dealerQuote, origCustomerPrice,Cost);
                    }
                }
            }
        }

        /// <summary>
        /// Returns the first discount whose name starts with the overridden-discount prefix, or
        /// null if there is none.
        /// </summary>
        private clsNameValueVisible FindOverriddenDiscount(clsNameValueVisibleList discounts)
        {
            clsNameValueVisible returnDiscount = null;
            for (int count = 0; count < discounts.Count; count++)
            {
                clsNameValueVisible nv = discounts[count];
                if (nv.Name.StartsWith(OVERRIDDEN_DISCOUNT))
                {
                    returnDiscount = nv;
                    break;
                }
            }
            return returnDiscount;
        }

        /// <summary>
        /// Any failure while regenerating the BOM that the error handler accepts yields a cost of
        /// 0, which cannot be told apart from a genuine zero cost.
        /// </summary>
        private float CalculateCost(AMullWindowGroup oMWG, string sItemMasterConnectionString, 
            string sCalculateCostAssembly, string sCalculateCostClass)
        {
            ACostDataAccess oDA;
            float fCost = 0;

            // If we have bad connection string, assembly or class, we cannot run this block
            // so return zero cost (bad behavior as that seems zero is a valid cost, but we 
            // used to do it, and people may have come to depend on it.) 
            try
            {
                // don't forget to generate the boms again, the user may have made some
                // changes.
                oMWG.GenerateBOM();
            }
            catch (Exception ex)
            {
                if (ZALDETIA.PKError.clsPKError.HandleError(ex)) return 0;
                else throw;
            }

            // Figure out if we need to calculate flat bom cost or multilevel bom cost 
            // first load the assembly
            // Create an instance of the costing dll
            oDA = CreateCostDataAccess(sCalculateCostAssembly, sCalculateCostClass, sItemMasterConnectionString);
           
            // If the multi-level bom is selected do that, else calculate the
            // flat bom normally.
            if (HaveMultiLevelBom(oMWG))
            {
                fCost = GenerateCostMultiLevelBom(oMWG, oDA);
            }
            else
            {
                fCost = GenerateCostFlatBom(oMWG, oDA);
            }
            return fCost;
        }

        private ACostDataAccess CreateCostDataAccess(string sCalculateCostAssembly, string sCalculateCostClass, 
            string sItemMasterConnectionString)
        {
            // Figure out if we need to calculate flat bom cost or multilevel bom cost 
            // first load the assembly
            ACostDataAccess oDA = null;
            // Assembly.Load throws if the assembly cannot be found, so the cost lookup never
            // starts with a missing assembly.
            System.Reflection.Assembly assem =
                    System.Reflection.Assembly.Load(sCalculateCostAssembly);
            if (assem != null)
            {
                // Create an instance of the costing dll
                oDA = (ACostDataAccess)assem.CreateInstance( sCalculateCostClass, true);
                if (oDA == null)
                {
                    throw (new ApplicationException("Could not create object " + sCalculateCostAssembly + "." + sCalculateCostClass));
                }
            }

            // initialize the interface using the connection string paased to us
            oDA.Initialize(sItemMasterConnectionString);
            return oDA;
        }

        private float GenerateCostFlatBom(AMullWindowGroup oMWG, ACostDataAccess oDA)
        {
            ArrayList arrBOMs = new ArrayList();
            foreach (BOMGroup bg in oMWG.CommonDLL.BOM)
            {
                foreach (BOMItem bi in bg)
                {
                    foreach (MBOMItem mbi in bi.MBOMItems)
                    {
                        // Only a copy is handed to costing, because costing rounds and accumulates
                        // quantities in place.
                        MBOMItem mbiClone = new MBOMItem();
                        mbiClone.ID = mbi.ID;
                        mbiClone.Value = mbi.Value;
                        arrBOMs.Add(mbiClone);
                    }
                }
            }

            // The flat path reads windows from the group, while the multi-level path reads them
            // from CommonDLL.
            foreach (AWindow oW in oMWG.Windows)
            {
                foreach (BOMGroup bg in oW.BOM)
                {
                    foreach (BOMItem bi in bg)
                    {
                        foreach (MBOMItem mbi in bi.MBOMItems)
                        {
                            MBOMItem mbiClone = new MBOMItem();
                            mbiClone.ID = mbi.ID;
                            mbiClone.Value = mbi.Value;
                            arrBOMs.Add(mbiClone);
                        }
                    }
                }
            }
            return CalculateCost(arrBOMs, oDA);
        }

        /// <summary>
        /// Merges entries with the same ID by summing their quantities, each rounded to 5 decimals,
        /// and then prices each distinct ID once. Example: part A with 1.123456 and 2 becomes
        /// 3.12346 times A's looked-up price. An empty list costs 0.
        /// </summary>
        private float CalculateCost(ArrayList alParts, ACostDataAccess oDA)
		{
            float result = 0;

            ArrayList con = new ArrayList();

			foreach (MBOMItem bi in alParts)
			{
				bool bFound = false;
				// Check for part in cons and update quan

				foreach (MBOMItem o in con)
				{
					if (o.ID == bi.ID)
					{
						bFound = true;
						o.Value += Convert.ToSingle(Math.Round(bi.Value, 5));
                        break;
                    }
				}

				// All parts have to have the part added if it is not found
				if (bFound == false)
				{
					// The first entry for an ID is kept and accumulates later quantities, so
					// callers pass copies rather than their live BOM items.
					bi.Value = Convert.ToSingle(Math.Round(bi.Value, 5));
					con.Add(bi);
				}
			}

            foreach (MBOMItem o in con)
            {
                float currentPartCost = oDA.LookupPrice(o.ID);
                currentPartCost = currentPartCost * Convert.ToSingle(o.Value);
                result += currentPartCost;
            }

			// Update Cost
			return result;
        }

        private float GenerateCostMultiLevelBom(AMullWindowGroup oMWG, ACostDataAccess oDA)
        {
            ArrayList arrBOMs = new ArrayList();
            // Add the parts for the Mullion

            foreach (MultilevelBom mlb in oMWG.CommonDLL.MultiLevelBOM)
            {
                foreach (MultilevelBomPart part in mlb.Parts)
                {
                    MBOMItem mbi = new MBOMItem();
                    mbi.ID = part.ID;
                    mbi.Value = part.Value;
                    arrBOMs.Add(mbi);
                }

                // Now see if there are any child bom's, process recursivly
                arrBOMs.AddRange(GetChildParts(mlb));
            }


            // Add the parts for all the Windows
            foreach (AWindow oW in oMWG.CommonDLL.Windows)
            {
                foreach (MultilevelBom mlb in oW.MultiLevelBOM)
                {
                    foreach (MultilevelBomPart part in mlb.Parts)
                    {
                        MBOMItem mbi = new MBOMItem();
                        mbi.ID = part.ID;
                        mbi.Value = part.Value;
                        arrBOMs.Add(mbi);
                    }

                    // Now see if there are any child bom's, process recursivly
                    arrBOMs.AddRange(GetChildParts(mlb));
                }
            }
            return CalculateCost(arrBOMs, oDA);
        }

        /// <summary>
        /// Walks child BOMs depth-first. Each child's own parts come before its descendants' parts,
        /// and every level is flattened into one list.
        /// </summary>
        private ArrayList GetChildParts(MultilevelBom mlb)
        {
            ArrayList alRet = new ArrayList();
            foreach (MultilevelBom child in mlb)
            {
                foreach (MultilevelBomPart childPart in child.Parts)
                {
                    MBOMItem mbi = new MBOMItem();
                    mbi.ID = childPart.ID;
                    mbi.Value = childPart.Value;
                    alRet.Add(mbi);
                }

                // Recurse
                alRet.AddRange(GetChildParts(child));
            }
            return alRet;
        }

        /// <summary>
        /// Only the windows are checked. A multi-level BOM on the group alone still leaves the flat
        /// path in use.
        /// </summary>
        private bool HaveMultiLevelBom(AMullWindowGroup oMWG)
        {
            bool bRetVal = false;
            foreach (AWindow oW in oMWG.CommonDLL.Windows)
            {
                if (oW.MultiLevelBOM.Count > 0)
                {
                    bRetVal = true;
                    break;
                }
            }
            return bRetVal;
        }

        private void SetLineItemPrice(clsLineItem oLI, float listPrice, float mfrPrice, float dlrPrice, 
                                    float ctrPrice, float OrigListPrice, float OrigMfrPrice, float OrigDlrPrice,
                                    float OrigCustListPrice, float DealerQuotePrice, float CurrentCustomerListPrice,
                                    double Cost)
        {
            // This is a static quotation-wide switch. When it is set, every stored value is
            // rounded to 2 decimals with Math.Round's default to-even midpoint rule.
            if (clsQuotation.RoundPricesBeforeStoring)
            {
                int decimals = 2;// always round two decimals
                oLI.ListPrice = Math.Round(System.Convert.ToDouble(listPrice), decimals);
                oLI.ManufacturerPrice = Math.Round(System.Convert.ToDouble(mfrPrice), decimals);
                oLI.DealerPrice = Math.Round(System.Convert.ToDouble(dlrPrice), decimals);
                // The customer list price stored here is the current value passed in. The value
                // held for the service field is the original customer list price.
                oLI.CustomerListPrice = Math.Round(System.Convert.ToDouble(CurrentCustomerListPrice), decimals);
                oLI.CustomerPrice = Math.Round(System.Convert.ToDouble(ctrPrice), decimals);
                // The two-step price always mirrors the dealer price.
                oLI.TwoStepPrice = Math.Round(System.Convert.ToDouble(dlrPrice), decimals);
                oLI.CustomerListPriceService = Math.Round(System.Convert.ToDouble(OrigCustListPrice), decimals);
                oLI.DealerQuotePrice = Math.Round(System.Convert.ToDouble(DealerQuotePrice), decimals);

                // now extended prices
                oLI.ManufacturerExtendedPrice = Math.Round((double)(mfrPrice * oLI.Quantity), decimals);
                oLI.DealerExtendedPrice = Math.Round((double)(dlrPrice * oLI.Quantity), decimals);
                oLI.CustomerExtendedPrice = Math.Round((double)(ctrPrice * oLI.Quantity), decimals);
                oLI.TwoStepExtendedPrice = Math.Round((double)(dlrPrice * oLI.Quantity),decimals);

                // always store the original prices.
                oLI.OriginalDealerPrice = Math.Round(System.Convert.ToDouble(OrigDlrPrice), decimals);
                oLI.OriginalListPrice = Math.Round(System.Convert.ToDouble(OrigListPrice), decimals);
                oLI.OriginalManufacturerPrice = Math.Round(System.Convert.ToDouble(OrigMfrPrice), decimals);

                //Cost
                oLI.ManufacturerCost = Math.Round(Cost, decimals);
                oLI.ManufacturerExtendedCost = Math.Round(Cost * oLI.Quantity, decimals);
                return;
            }

            // don't round anything
            oLI.ListPrice = System.Convert.ToDouble(listPrice);
            oLI.ManufacturerPrice = System.Convert.ToDouble(mfrPrice);
            oLI.DealerPrice = System.Convert.ToDouble(dlrPrice);
            oLI.CustomerListPrice = System.Convert.ToDouble(CurrentCustomerListPrice);
            oLI.CustomerPrice = System.Convert.ToDouble(ctrPrice);
            oLI.TwoStepPrice = System.Convert.ToDouble(dlrPrice);
            oLI.CustomerListPriceService = System.Convert.ToDouble(OrigCustListPrice);
            oLI.DealerQuotePrice = System.Convert.ToDouble(DealerQuotePrice);

            oLI.ManufacturerExtendedPrice = (mfrPrice * oLI.Quantity);
            oLI.DealerExtendedPrice = (dlrPrice * oLI.Quantity);
            oLI.CustomerExtendedPrice = (ctrPrice * oLI.Quantity);
            oLI.TwoStepExtendedPrice = (dlrPrice * oLI.Quantity);


            // always store the original prices.
            oLI.OriginalDealerPrice = System.Convert.ToDouble(OrigDlrPrice);
            oLI.OriginalListPrice = System.Convert.ToDouble(OrigListPrice);
            oLI.OriginalManufacturerPrice = System.Convert.ToDouble(OrigMfrPrice);

            //Cost
            oLI.ManufacturerCost = Cost;
            oLI.ManufacturerExtendedCost = Cost * oLI.Quantity;
        }
        #endregion
    }
}
