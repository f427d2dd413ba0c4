/*
 * Recomputes a quote's setup charges from the configured setup charge rules.
 * CalculateNewQuantities scans the quote's line items and builds one SetupChargeData per matching
 * rule, summing a quantity or value and keeping a snapshot of each contributing line.
 * CalculateNewPrices then picks each rule's price range from that total and sets list and dealer
 * prices, or flags the entry for removal when no range fits. The same list then goes either to
 * CheckForErrors, which reports minimum-order shortfalls without touching the quote, or to
 * ApplyUpdates, which writes, adds and removes charges on the quote. The calls must run in that
 * order, because pricing reads QtyValue and the last step reads the prices and the Remove flag.
 * Charges marked Custom on the quote are never changed or removed here.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using WeltaRia;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.ApplicationObject;

namespace ZALDETIA.HelperClasses
{
	public class QuoteBasedPricing
	{
		// Temporary object in case we need any data in the future
		private class SetupChargeData
		{
			public string Name;
			public double ListPrice;
			public double DealerPrice;
			/// <summary>
			/// Running total across every matched line for this rule; how much each line adds
			/// depends on the rule type.
			/// </summary>
			public float QtyValue;
			public ArrayList LineItems;
			/// <summary>
			/// Set by CalculateNewPrices when no rule range covers the rounded QtyValue; such
			/// entries are skipped by the error check and drive removal in ApplyUpdates.
			/// </summary>
			public bool Remove;
			/// <summary>
			/// BrandID and ProductCode are overwritten by each matched line, so the last matching
			/// line in quote order wins.
			/// </summary>
			public int BrandID;
			public string ProductCode;

			public SetupChargeData()
			{
				LineItems = new ArrayList();
				Name = "";
				ListPrice = 0;
				DealerPrice = 0;
				QtyValue = 0.0F;
				Remove = false;
				BrandID = 0;
				ProductCode = string.Empty;
			}
		}

		/// <summary>
		/// Snapshot of one contributing line item; LineItemValue is that line's share of the rule's
		/// QtyValue, used for per-line dealer pricing.
		/// </summary>
		private class LineItemData
		{
			public Guid LineItemID;
			public float LineItemValue;
			public double ListPrice;
			public double DealerPrice;
			public float Qty;
		}

		/// <summary>
		/// Entries are matched by name after trimming and upper-casing both sides, so " Grid " and
		/// "grid" are the same entry.
		/// </summary>
		private class SetupChargeDataList : ArrayList
		{
			public SetupChargeData this[string name]
			{
				get
				{
					// Returns the first matching entry, or null when none matches.
					foreach (SetupChargeData oData in this)
					{
						if (oData.Name.Trim().ToUpper() == name.Trim().ToUpper()) 
						{
							return oData;
						}
					}
					return null;
				}
				set
				{
					// Replaces every entry with a matching name; with no match nothing is added.
					for (int i = 0; i < this.Count; i++)
					{
						if (((SetupChargeData)this[i]).Name.Trim().ToUpper() == name.Trim().ToUpper()) 
						{
							this[i] = value;
						}
					}
				}
			}

			public bool HasData(string Name)
			{
				bool HasObj = false;
				foreach (SetupChargeData oData in this)
				{
					if (oData.Name.Trim().ToUpper() == Name.Trim().ToUpper()) 
					{
						HasObj = true;
						break;
					}
				}
				return HasObj;
			}
		}

		#region Properties
		private clsQuotation Quote
		{
			get; set;
		}

		/// <summary>
		/// Percentage off list price (15 means 15%); -1 means no customer discount, which makes
		/// pricing fall back to the range's discount settings.
		/// </summary>
		public float CustomerDiscount
		{
			get; set;
		}

		private clsApplicationObject AppObject
		{
			get; set;
		}

		private AProgrammingPoints ProgrammingPoints
		{
			get; set;
		}
		#endregion

		public QuoteBasedPricing(clsQuotation quote, float customerDiscount, clsApplicationObject appObject, AProgrammingPoints programmingPoints)
		{
			this.Quote = quote;
			this.CustomerDiscount = customerDiscount;
			this.AppObject = appObject;
			this.ProgrammingPoints = programmingPoints;
		}

		// Method to see if setup charges are all met
		public QuoteHeaderErrorList CheckForErrors()
		{
			// Runs quantities and prices but never ApplyUpdates, so the quote is unchanged; unlike
			// the static recomputation it ignores SuppressSCRecomputation.
			if (Quote != null)
			{
				SetupChargeRuleList oRules = AppObject.AppConfig.GetSetupChargeRules();
				SetupChargeDataList dataList = CalculateNewQuantities(Quote, oRules);
				CalculateNewPrices(Quote, CustomerDiscount, AppObject, ProgrammingPoints, oRules, dataList);
				QuoteHeaderErrorList QErrors = CheckForErrors(oRules, dataList);
				return QErrors;
			}
			return new QuoteHeaderErrorList();
		}

		// Method to calculate charges based on the data of the quote
		public bool CalculateSetupCharges()
		{
			return CalculateSetupCharges(Quote, CustomerDiscount, AppObject, ProgrammingPoints);
		}

		// Actual Setup Charge recomputation done in shared method so it can be used from other areas
		public static bool CalculateSetupCharges(clsQuotation quote, float customerDiscount, clsApplicationObject appObject, AProgrammingPoints programmingPoints)
		{
			bool bChanged = false;
			// When recomputation is suppressed nothing is computed, the after-calc event is not
			// fired and false is returned.
			if ((quote != null) && (!quote.SetupCharges.SuppressSCRecomputation))
			{
				SetupChargeRuleList oRules = appObject.AppConfig.GetSetupChargeRules();
				SetupChargeDataList dataList = CalculateNewQuantities(quote, oRules);
				CalculateNewPrices(quote, customerDiscount, appObject, programmingPoints, oRules, dataList);
				bChanged = ApplyUpdates(quote, customerDiscount, appObject, oRules, dataList);

				// Fire after-calc event
				AfterSetupChargesCalculatedInfo info = new AfterSetupChargesCalculatedInfo(appObject, quote);
				// Fired after every recomputation that was not suppressed, even when ApplyUpdates
				// changed nothing.
				programmingPoints.AfterSetupChargesCalculated(info);
			}
			return bChanged;
		}

		/// <summary>
		/// Go through the quote and add each line item that needs setup charges to the setup charge rule
		/// </summary>
		private static SetupChargeDataList CalculateNewQuantities(clsQuotation quote, SetupChargeRuleList rules)
		{
			SetupChargeDataList dataList = new SetupChargeDataList();

			// Find out what we have
			for (int nMaster = 0; nMaster < quote.LineItemMasters.Count; nMaster++)
			{
				clsLineItemMaster oMaster = quote.LineItemMasters[nMaster];

				for (int nLine = 0; nLine < oMaster.LineItems.Count; nLine++)
				{
					clsLineItem oLine = (clsLineItem) oMaster.LineItems[nLine];

					// Make sure it is requesting a ConfiguratorType of 0
					if ((oLine.ConfiguratorType == ConfiguratorTypes.WindowAndDoor) && 
						(oLine.Canceled == CanceledStatus.False))
					{
						// Make sure it has a data field that matches the rule definition
						foreach (SetupChargeRule oRule in rules)
						{
							// Each rule is checked separately, so one line can add to several
							// rules.
							bool bRuleFound = false;
							float retval = 0F;
							foreach (clsNameValue oData in oLine.ExtraDataClass.ExtraFields)
							{
								// Only the first extra field whose name matches the rule is used;
								// later duplicates are ignored.
								if (oData.Name.Trim().ToUpper() == oRule.Name.Trim().ToUpper()) 
								{
									bRuleFound = true;
									try
									{
										// If parsing fails the rule still counts as found with a
										// value of 0, so the line is recorded but adds nothing
										// under value-based rules.
										retval = (float)float.Parse(oData.Value);
										break;
									}
									catch (Exception) 
									{
										break;
									}
								}
							}

							if (bRuleFound)
							{
								// We found one!
								// First add from the SetupChargeRule
								SetupChargeData oData = null;
								if (dataList.HasData(oRule.Name)) 
								{
									oData = dataList[oRule.Name];
								}
								else 
								{
									oData = new SetupChargeData();
									oData.Name = oRule.Name;
									dataList.Add(oData);
								}
								
								LineItemData liData = new LineItemData();
								liData.DealerPrice = oLine.DealerPrice;
								liData.LineItemID = oLine.LineItemID;
								liData.ListPrice = oLine.ListPrice;
								liData.Qty = oLine.Quantity;

								// Example with field value "12" on a line of quantity 3:
								// QtyPerInches adds 3, Qty adds 12, any other type adds 12 × 3 =
								// 36.
								if (oRule.SetupChargeRuleType == SetupChargeRuleTypes.QtyPerInches)
								{
									oData.QtyValue = oData.QtyValue + oLine.Quantity;
									liData.LineItemValue = oLine.Quantity;
								}
								else if (oRule.SetupChargeRuleType == SetupChargeRuleTypes.Qty)
								{
									oData.QtyValue = oData.QtyValue + retval;
									liData.LineItemValue = retval;
								}
								else
								{
									oData.QtyValue = oData.QtyValue + ((float) retval * oLine.Quantity);
									liData.LineItemValue = retval * oLine.Quantity;
								}
								oData.BrandID = oMaster.BrandID;
								oData.ProductCode = oLine.ProductCode;
								oData.LineItems.Add(liData);
								
							}
						}
					}
				}
			}
			return dataList;
		}

		private static void CalculateNewPrices(clsQuotation quote, float customerDiscount, clsApplicationObject appObject, AProgrammingPoints programmingPoints, SetupChargeRuleList rules, SetupChargeDataList dataList)
		{
			// An empty list returns before the discount date lookup.
			if (dataList.Count == 0) 
			{
				return;
			}

			// Fetched once and reused for every client discount lookup below.
			DateTime discountDate = programmingPoints.GetDiscountEffectiveDate(new GetDiscountEffectiveDateParams(appObject, quote));

			foreach (SetupChargeData oData in dataList)
			{
				// Entry names come from rule names in CalculateNewQuantities, so the rule lookup
				// is expected to find a rule.
				SetupChargeRule oRule = rules[oData.Name];
				SetupChargeRuleRange oRange = null;
				// Convert.ToInt32 on a float rounds to the nearest integer, with halves going to
				// the even number: 2.5 selects the range for 2 and 3.5 the range for 4.
				oRange = oRule.SetupChargeRuleRangeList.GetSetupChargeRuleRange(Convert.ToInt32(oData.QtyValue));
				if (oRange != null)
				{
					// Okay, first lets see if we are to use the customer dicount 
					// If we are, then we need to do the discount after we compare all the list add's vs. the dealer add's
					if (oRule.Discount)
					{
						if (oRange.SetupChargePriceType == SetupChargePriceTypes.FixedAmount)
						{
							// A fixed amount ignores quantity: the list price is the range price
							// as it stands.
							oData.ListPrice = oRange.Price;

							if (customerDiscount != -1F)
							{
								// Example: list 200 with a customer discount of 15 gives 200 - 30
								// = 170.
								oData.DealerPrice = oData.ListPrice - (oData.ListPrice * (customerDiscount/100));
							}
							else 
							{
								if (oRange.setupChargeDiscount.DiscountType == SetupChargeDiscountTypes.FromDiscountCode)
								{
									double retval = GetDiscount(appObject.DataAccess.GetDiscountsForClient(quote.ClientID, discountDate), 
																oRange.setupChargeDiscount);
									if (retval > 0)
									{
										// The looked-up value multiplies the list price; when it
										// is not positive DealerPrice keeps the value it already
										// had.
										oData.DealerPrice = oData.ListPrice * retval;
									}
								}
								else if (oRange.setupChargeDiscount.DiscountType == SetupChargeDiscountTypes.CalculatedFromLine)
								{
									double dDiscount = 0;
									double dDealerTotal = 0;
									double dListTotal = 0;
									foreach (LineItemData oLineItem in oData.LineItems) 
									{
										dListTotal = dListTotal + oLineItem.ListPrice;
										dDealerTotal = dDealerTotal + oLineItem.DealerPrice;
									}

									if (dListTotal > 0) 
									{
										// One blended ratio over all contributing lines: list
										// total 1000 and dealer total 800 give 0.2, so a 150
										// charge has a dealer price of 120. With a zero list total
										// the dealer price is left unchanged.
										dDiscount = (dListTotal - dDealerTotal)/dListTotal;
										oData.DealerPrice = oData.ListPrice * (1 - dDiscount);
									}

								}
							}
									
						}
						else
						{
							// Any price type other than FixedAmount is per unit and uses the
							// unrounded QtyValue: 36 × 2.5 = 90.
							oData.ListPrice = oData.QtyValue * oRange.Price;

							if (customerDiscount != -1F)
							{
								oData.DealerPrice = oData.ListPrice - (oData.ListPrice * (customerDiscount/100));
							}
							else
							{
								if (oRange.setupChargeDiscount.DiscountType == SetupChargeDiscountTypes.FromDiscountCode)
								{
									double dDealerTotal = 0;
									double retval = GetDiscount(appObject.DataAccess.GetDiscountsForClient(quote.ClientID, discountDate), 
																oRange.setupChargeDiscount);
									// Here the value is treated as a fraction off list; with no
									// matching discount it is 0 and the dealer price equals the
									// list price.
									dDealerTotal = dDealerTotal + oData.ListPrice - (oData.ListPrice * retval);
									oData.DealerPrice = dDealerTotal;							 
								}
								else if (oRange.setupChargeDiscount.DiscountType == SetupChargeDiscountTypes.CalculatedFromLine)
								{
									double dDealerTotal = 0;
									foreach (LineItemData oLineItem in oData.LineItems) 
									{
										double dDiscount = 0;
										if (oLineItem.ListPrice > 0) 
										{
											dDiscount = (oLineItem.ListPrice - oLineItem.DealerPrice)/oLineItem.ListPrice;
										}
										// Each line carries its own discount ratio: value 12 at
										// price 2 on a line listed at 100 with dealer 75 gives 24
										// × 0.75 = 18. Lines with a zero list price add their
										// value undiscounted.
										dDealerTotal = dDealerTotal + (oLineItem.LineItemValue * oRange.Price) * (1 - dDiscount);
									}
									oData.DealerPrice = dDealerTotal;
								}
							}
						}
					}
					else 
					{
						// Rules that do not allow discounting always set dealer price equal to
						// list price.
						if (oRange.SetupChargePriceType == SetupChargePriceTypes.FixedAmount)
						{
							oData.ListPrice = oRange.Price;
							oData.DealerPrice = oData.ListPrice;
						}
						else
						{
							oData.ListPrice = oData.QtyValue * oRange.Price;
							oData.DealerPrice = oData.ListPrice;
						}
					}
				}
				else
				{
					oData.Remove = true;
				}
			}
		}

		/// <summary>
		/// Entries flagged Remove are skipped; the minimum is compared against the unrounded
		/// QtyValue, not the rounded value used for range lookup.
		/// </summary>
		private static QuoteHeaderErrorList CheckForErrors(SetupChargeRuleList rules, SetupChargeDataList dataList)
		{
			QuoteHeaderErrorList errorList = new QuoteHeaderErrorList();
			foreach (SetupChargeData oData in dataList)
			{
				if (!oData.Remove) 
				{
					SetupChargeRule oRule = rules[oData.Name];
					if (oData.QtyValue < oRule.MinimumOrderQty)
					{
						QuoteHeaderError oError = new QuoteHeaderError();
						if ((oRule.MinimumOrderErrorMessage != null) && (oRule.MinimumOrderErrorMessage.Length > 0))
						{
							oError.ErrorMessage = oRule.MinimumOrderErrorMessage;
						}
						else
						{
							// Used only when the rule has no message of its own (null or empty).
							oError.ErrorMessage = "A minimum order qty/value of " + oRule.MinimumOrderQty.ToString() + " is required.  Your current qty/value is " + oData.QtyValue.ToString();
						}
						oError.ErrorType = ErrorTypes.ClientErrors;
						errorList.Add(oError);
					}
				}
			}
			return errorList;
		}

		/// <summary>
		/// Applies the calculated setup charges to the quote: updates existing non-custom charges,
		/// adds new ones and removes non-custom charges that no longer apply.
		///
		/// Returns boolean if any changes were made to the quote's setup charges
		/// </summary>
		private static bool ApplyUpdates(clsQuotation quote, float customerDiscount, clsApplicationObject appObject, SetupChargeRuleList rules, SetupChargeDataList dataList)
		{
			bool bReturn = false;
			List<SetupCharge> removeList = new List<SetupCharge>();
			if (dataList.Count != 0) 
			{
                // The same flag is passed twice to UpdateMargin below.
                bool bTwoStepUser = appObject.User.ValidateSecurity("TwoStepUser") || appObject.User.ValidateSecurity("TwoStep");

				foreach (SetupChargeData oData in dataList)
				{
					if (quote.SetupCharges.HasCharge(oData.Name))
					{
						// Update existing charge, assuming its not custom
						SetupCharge oSetupCharge = quote.SetupCharges[oData.Name];
						if (!oData.Remove)
						{
							// Make sure its not a custom charge
							if (!oSetupCharge.Custom)
							{
								bReturn = true;
								SetupChargeRule oRule = rules[oData.Name];
								// No matter what we get the description from the rule
								oSetupCharge.DealerPrice = oData.DealerPrice;
								oSetupCharge.Description = oRule.Description;
								oSetupCharge.ListPrice = oData.ListPrice;
								// Resetting the original price and clearing the override discards
								// any manual dealer price override on this charge.
								oSetupCharge.OriginalDealerPrice = oData.DealerPrice;
								oSetupCharge.OverrideDealerPrice = false;
								oSetupCharge.BrandID = oData.BrandID;
								oSetupCharge.ProductCode = oData.ProductCode;
								// The link to line items is rebuilt from this calculation, so
								// lines that no longer match are dropped.
								oSetupCharge.LineItems.Clear();
								foreach (LineItemData oLine in oData.LineItems)
								{
									SetupChargeLineItem oLineItem = new SetupChargeLineItem();

									oLineItem.LineItemID = oLine.LineItemID;
									oSetupCharge.LineItems.Add(oLineItem);
								}

								// -1 tells UpdatePricing there is no customer discount, matching
								// how CalculateNewPrices treats -1.
								if (oRule.Discount)
								{
									Pricing.UpdatePricing(oSetupCharge, customerDiscount, appObject.AppConfig.DiscountUserEnteredParts);
								}
								else
								{
									// Not allowed to use customer discounts so force pricing
									// where the discount = blank
									Pricing.UpdatePricing(oSetupCharge, -1, appObject.AppConfig.DiscountUserEnteredParts);
								}
                                Pricing.UpdateMargin(oSetupCharge, quote.CustomerPriceItems, bTwoStepUser, bTwoStepUser, quote.MarkupType, quote.QuoteType, appObject.AppConfig.UseCustomerListPrice, true, false, false, null, null, false, UserContexts.Desktop, -1, appObject.AppConfig.CopyDealerPriceToCustomerPriceForManualLines, quote.TwoStepCompanyMarkupPriceType, quote.TwoStepCompanyDiscounts, null);

							}
						}
						else 
						{
							if (!oSetupCharge.Custom)
							{
								// I don't believe we can actually remove it here because we are iterating through it
								removeList.Add(oSetupCharge);
							}
						}
					}
					else
					{
						// Add new charge
						if (!oData.Remove)
						{
							SetupCharge oSetupCharge = new SetupCharge();

							SetupChargeRule oRule = rules[oData.Name];
							oSetupCharge.Name = oRule.Name;
							oSetupCharge.DealerPrice = oData.DealerPrice;
							oSetupCharge.Description = oRule.Description;
							oSetupCharge.ListPrice = oData.ListPrice;
							oSetupCharge.OriginalDealerPrice = oData.DealerPrice;
							oSetupCharge.OverrideDealerPrice = false;
							oSetupCharge.BrandID = oData.BrandID;
							oSetupCharge.ProductCode = oData.ProductCode;

							float NewMarkupPctMaxValue = 0f;
							float NewMarkupPctMinValue = 0f;
							float NewMarkupAmtMinValue = 0f;
							float NewMarkupAmtMaxValue = 0f;

							bool isMarkupPctWithinRange = true;
							bool isMarkupAmtWithinRange = true;

							ZALDETIA.IDataAccess.IDataAccess dataAccess = appObject.DataAccess;
							clsPreferencesList PreferenceList = dataAccess.GetQuotePreferences(quote.QuotationID, true);

							// The range checks use the new charge's current markup values; the
							// returned minimum and maximum go on to SetMarginPreferences.
							isMarkupAmtWithinRange = PricingShared.CheckMarginAmtRange(quote.ClientID, quote.TwoStepCompanyID, (float)oSetupCharge.MarkupAmt, out NewMarkupAmtMinValue, out NewMarkupAmtMaxValue, dataAccess);

							isMarkupPctWithinRange = PricingShared.CheckMarginPctRange(quote.ClientID, quote.TwoStepCompanyID, (float)oSetupCharge.MarkupPct, out NewMarkupPctMinValue, out NewMarkupPctMaxValue, dataAccess);

							Pricing.SetMarginPreferences(quote, oSetupCharge, NewMarkupAmtMinValue, NewMarkupAmtMaxValue, NewMarkupPctMinValue, NewMarkupPctMaxValue, isMarkupPctWithinRange, isMarkupAmtWithinRange, PreferenceList);
                            
							// Dealer systems, or configs that price tax codes by customer price,
							// set customer pricing from the tax code; otherwise the quote's Tax3
							// and Tax4 become the dealer taxes before dealer pricing is set from
							// the tax code.
							if ((appObject.AppConfig.DealerSystem) || (appObject.AppConfig.UseCustomerPriceForTaxCodes))
							{
								oSetupCharge.SetCustomerPricingInfoFromTaxCode(appObject.DataAccess.GetClientTaxCode(quote.ClientTaxCodeID));
							}
							else
							{
								oSetupCharge.SetDealerTax1(quote.Tax3);
								oSetupCharge.SetDealerTax2(quote.Tax4);
								oSetupCharge.SetDealerPricingInfoFromTaxCode(appObject.DataAccess.GetClientTaxCode(quote.ClientTaxCodeID));
							}

							oSetupCharge.LineItems.Clear();
							foreach (LineItemData oLine in oData.LineItems)
							{
								SetupChargeLineItem oLineItem = new SetupChargeLineItem();

								oLineItem.LineItemID = oLine.LineItemID;
								oSetupCharge.LineItems.Add(oLineItem);
							}
							bReturn = true;
							// The charge is added to the quote before pricing and margin are
							// updated, so those calls act on the charge as it sits in the quote's
							// collection.
							quote.SetupCharges.Add(oSetupCharge);

							if (oRule.Discount)
							{
								Pricing.UpdatePricing(oSetupCharge, customerDiscount, appObject.AppConfig.DiscountUserEnteredParts);
							}
							else
							{
								// Not allowed to use customer discounts so force pricing
								// where the discount = blank
								Pricing.UpdatePricing(oSetupCharge, -1, appObject.AppConfig.DiscountUserEnteredParts);
							}
                            Pricing.UpdateMargin(oSetupCharge, quote.CustomerPriceItems, bTwoStepUser, bTwoStepUser, quote.MarkupType, quote.QuoteType, appObject.AppConfig.UseCustomerListPrice, true, false, false, null, null, false, UserContexts.Desktop, -1, appObject.AppConfig.CopyDealerPriceToCustomerPriceForManualLines, quote.TwoStepCompanyMarkupPriceType, quote.TwoStepCompanyDiscounts, null);
						}
					}
				}
			}

			// Removal after the loop keeps the collection unchanged while the data list is being
			// processed.
			if (removeList.Count > 0)
			{
				bReturn = true;
				foreach (SetupCharge oSetupCharge in removeList)
				{
					quote.SetupCharges.Remove(oSetupCharge);
				}
			}

			// lastly, we need to check if there are any extra setup charges not in the ruleset/datalist
			// and remove them
			removeList.Clear();
			// This sweep removes non-custom charges whose name matches no entry, such as rules
			// that no longer match any line. With an empty data list every non-custom charge is
			// removed.
			foreach (SetupCharge oSetupCharge in quote.SetupCharges)
			{
				bool found = false;
				foreach (SetupChargeData oData in dataList)
				{
					// Uses the same trimmed, upper-cased comparison as SetupChargeDataList.
					if (oData.Name.Trim().ToUpper() == oSetupCharge.Name.Trim().ToUpper())
					{
						found = true;
						break;
					}
				}
				if (!found && !oSetupCharge.Custom)
				{
					removeList.Add(oSetupCharge);
				}
			}
			if (removeList.Count > 0)
			{
				bReturn = true;
				foreach (SetupCharge oSetupCharge in removeList)
				{
					quote.SetupCharges.Remove(oSetupCharge);
				}

			}
			return bReturn;
		}

		// Runs the discount against the discount code if found, then by discount code name
		private static double GetDiscount(clsNamefValueList alDiscounts, SetupChargeDiscount discount)
		{
			// A result of 0 means no discount found; callers treat it as no discount.
			double retval = 0.0;

			foreach (clsNamefValue oItem in alDiscounts)
			{
				// First check against the ID
				if (oItem.ID == discount.DiscountID)
				{
					retval = oItem.Value;
					break;
				}
			}

			// A matched ID whose value is 0 also falls through to the name search. Names are
			// compared without trimming, and 0 is returned when neither search matches.
			if (retval == 0.0)
			{
				foreach (clsNamefValue oItem in alDiscounts)
				{
					// Then check against the name if the ID didn't match
					if (oItem.Name.ToUpper() == discount.DiscountName.ToUpper())
					{
						retval = oItem.Value;
						break;
					}
				}
			}

			return retval;
		}
	}
}
