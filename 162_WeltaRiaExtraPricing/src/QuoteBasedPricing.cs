/*
 * Adds rule-driven setup charges to a quote by reading per-line tag values and pricing them
 * against quantity or value ranges. Initialize loads an encrypted rule list and a two-step flag,
 * and this state is shared by every later call. Each line item event, quote copy and submit
 * validation calls CalculateSetupCharges. That method makes three passes: it totals tag values per
 * rule, prices each total from the matching range, then checks minimums. When asked to, it also
 * adds, refreshes or removes the quote's non-custom setup charges. Initialize must run before any
 * event, because the rule list and error list are only created there.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using WeltaRia.ProgrammingPoints;

namespace WeltaRia.ExtraPricing
{
	using NameValue = ZALDETIA.CommonLibrary.NameValue;
	/// <summary>
	/// Setup charges are recomputed from the whole quote on every trigger rather than adjusted step
	/// by step, so each call rebuilds the full set from the current line items.
	/// </summary>
	public class QuoteBasedPricing : WeltaRia.ExtraPricing.AExtraPricing
	{
		// The 3.0 programming point is not used for this
		// as there are areas, such as RFQs, where
		// there is nowhere to put a setup charge;
		// the line item programming points are used
		// to add the setup charges instead

		private ZALDETIA.CommonLibrary.SetupChargeRuleList m_oRules = null;
		/// <summary>
		/// Folder holding this assembly, used to find the encrypted rules file.
		/// </summary>
		private string sAppPath;
		/// <summary>
		/// Passed to Pricing.UpdateMargin for both of its two-step flags.
		/// </summary>
		private bool m_bTwoStep = false;
		/// <summary>
		/// Minimum order errors from the latest recalculation, exposed through Errors.
		/// </summary>
		private QuoteHeaderErrorList alErrors;

		public QuoteBasedPricing()
		{}

		/// <summary>
		/// Loads the rules from SetupChargesRules.xml.enc next to the assembly. If the file is
		/// missing or decrypts to nothing, the rule list stays empty, and every later recalculation
		/// then strips all non-custom setup charges from the quote.
		/// </summary>
		public override void Initialize()
		{
			Encryption oEncryption = new Encryption();
			string sFile;
			string sFileData = null;

			m_oRules = new SetupChargeRuleList();
			sAppPath = this.GetType().Assembly.Location;
			// Cuts the file name off the assembly path, leaving the folder without a trailing
			// backslash.
			sAppPath = sAppPath.Substring(0, sAppPath.LastIndexOf(@"\"));
			sFile = sAppPath + @"\SetupChargesRules.xml.enc";
			if (System.IO.File.Exists(sFile))
			{
				sFileData = oEncryption.Decrypt(sFile);
			}

			if (sFileData != null && sFileData.Length > 0)
			{
				m_oRules.LoadSerialization(sFileData);
			}
			
			this.alErrors = new QuoteHeaderErrorList();

			// Either permission name marks the user as two-step.
			this.m_bTwoStep = AppObject.User.ValidateSecurity("TwoStepUser") || AppObject.User.ValidateSecurity("TwoStep");
		}

		/// <summary>
		/// Every line item event reruns the full calculation with UpdatePrices true, so the quote's
		/// setup charges change at once.
		/// </summary>
		public override void LineItemAdded(Guid LineItemMasterID)
		{
			this.CalculateSetupCharges(this.Quote, true);
		}

		public override void LineItemAddedValueAdd(Guid LineItemMasterID)
		{
			this.CalculateSetupCharges(this.Quote, true);
		}

		public override void LineItemCancelStatusChanged(Guid LineItemMasterID)
		{
			this.CalculateSetupCharges(this.Quote, true);
		}

		public override void LineItemEdited(Guid LineItemMasterID)
		{
			this.CalculateSetupCharges(this.Quote, true);
		}

		public override void LineItemDeleted(Guid LineItemMasterID)
		{
			this.CalculateSetupCharges(this.Quote, true);
		}

		public override void LineItemQtyChanged(Guid LineItemMasterID)
		{
			this.CalculateSetupCharges(this.Quote, true);
		}
		
		/// <summary>
		/// Works on the quote passed in rather than this.Quote, so the copy gets its own charges.
		/// </summary>
		public override void QuoteCopy(clsQuotation oQuote)
		{
			CalculateSetupCharges(oQuote, true);
		}

		public override QuoteHeaderErrorList Errors
		{
			get
			{
				return this.alErrors;
			}
		}

		/// <summary>
		/// Runs the calculation without touching the quote. It returns false only when a minimum
		/// order check fails, and the reasons are then in Errors.
		/// </summary>
		public override bool ValidateSubmit()
		{
			return CalculateSetupCharges(this.Quote, false);
		}


		/// <summary>
		/// Running total for one rule name across the whole quote, plus the prices worked out for
		/// it and the line items that fed it.
		/// </summary>
		private class SetupChargeData
		{
			public string Name;
			public double ListPrice;
			public double DealerPrice;
			public float QtyValue; //Quantity or Monetary Value
			public ArrayList LineItems;
			/// <summary>
			/// Set when no range matches the total. The charge is then skipped in the minimum check
			/// and dropped from the quote unless it is custom.
			/// </summary>
			public bool Remove;
            public int BrandID;         // 0 for Generic
            public string ProductCode;

			public SetupChargeData()
			{
				this.LineItems = new ArrayList();
				this.Name = "";
				this.ListPrice = 0;
				this.DealerPrice = 0;
				this.QtyValue = 0;
				this.Remove = false;
                this.BrandID = 0;
                this.ProductCode = string.Empty;
			}
		}

		/// <summary>
		/// Snapshot of one contributing line item. The percent-reduction pricing uses its prices,
		/// and the setup charge links use its ID.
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
		/// Returns false only if a priced charge falls below its rule's minimum. A null quote,
		/// missing setup charges or suppressed recomputation all skip the work and return true.
		/// </summary>
		public bool CalculateSetupCharges(clsQuotation oQuote, bool UpdatePrices)
		{
			bool bRet = true;

			if (oQuote != null && oQuote.SetupCharges != null && !oQuote.SetupCharges.SuppressSCRecomputation)
			{			
				// Errors are cleared only when recomputation runs, so a suppressed quote keeps the
				// errors from the previous run.
				this.alErrors.Clear();

				if (oQuote != null && this.m_oRules.Count > 0) 
				{
					// Rebuilt on each call, so no totals carry over between calls.
					SetupChargeDataList alData = new SetupChargeDataList();
					LineItemData oLI;

					for(int i = 0; i < oQuote.LineItemMasters.Count; i++)
					{
						clsLineItemMaster oLineItemMaster;

						oLineItemMaster = oQuote.LineItemMasters[i];

						for(int j = 0 ; j < oLineItemMaster.LineItems.Count; j++)
						{
							clsLineItem oLI2;

							oLI2 = (clsLineItem)oLineItemMaster.LineItems[j];
							// Only plain line items that are not canceled feed setup charges.
							if (oLI2.ConfiguratorType == ConfiguratorTypes.clsLineItem
								&& oLI2.Canceled == CanceledStatus.CanceledStatus_NotCanceled)
							{
								foreach (SetupChargeRule oRule in this.m_oRules)
								{
									float SetupChargeValue = 0;
									bool HaveTagValue = false;

									foreach (NameValue.clsNameValue oExtraField in oLI2.ExtraDataClass.ExtraFields)
									{
										// A rule applies to a line when an extra field has the
										// same name, ignoring case and surrounding spaces. Only
										// the first such field is used.
										if (oExtraField.Name.Trim().ToUpper() == oRule.Name.Trim().ToUpper())
										{
											HaveTagValue = true;

											try
											{
												// Single.Parse uses the current culture. A value
												// that fails to parse leaves 0, but the line still
												// counts because HaveTagValue is already true.
												SetupChargeValue = Single.Parse(oExtraField.Value);
											}
											catch{}

											break;
										}
									}

									if (HaveTagValue)
									{
										SetupChargeData oSCData = null;

										// One entry per rule name for the whole quote, so lines
										// from different masters add into the same total.
										if (alData.HasData(oRule.Name))
										{
											oSCData = (SetupChargeData)alData[oRule.Name];
										}
										else
										{
											oSCData = new SetupChargeData();
											oSCData.Name = oRule.Name;
											alData.Add(oSCData);
										}

										oLI = new LineItemData();
										oLI.DealerPrice = oLI2.DealerPrice;
										oLI.LineItemID = oLI2.LineItemID;
										oLI.ListPrice = oLI2.ListPrice;
										oLI.Qty = oLI2.Quantity;

										// For a line of quantity 4 with tag 3, a Qty rule adds 4,
										// a Tier rule adds 3, and any other type adds 3*4=12.
										if (oRule.SetupChargeRuleType == SetupChargeRuleTypes.Qty)
										{
											oSCData.QtyValue += oLI2.Quantity;
											oLI.LineItemValue = oLI2.Quantity;
										}
										else if (oRule.SetupChargeRuleType == SetupChargeRuleTypes.Tier)
										{
											oSCData.QtyValue += SetupChargeValue;
											oLI.LineItemValue = SetupChargeValue;
										}
										else
										{
											oSCData.QtyValue += SetupChargeValue * oLI2.Quantity;
											oLI.LineItemValue = SetupChargeValue * oLI2.Quantity;
										}

										// Each contributing line overwrites these, so the last
										// line found decides the brand and product code.
										oSCData.BrandID = oLineItemMaster.BrandID;
                                        oSCData.ProductCode = oLI2.ProductCode;

										oSCData.LineItems.Add(oLI);
									}
								}
							}
						}
					}

					// Second pass: prices each total from the rule's range list.
					foreach(SetupChargeData oSetupChargeData in alData)
					{
						SetupChargeRule oRule;
						SetupChargeRuleRange oRuleRange;

						oRule = (SetupChargeRule)this.m_oRules[oSetupChargeData.Name];
						oRuleRange = null;
						// Convert.ToInt32 rounds to the nearest integer, with halves going to the
						// even one, so a total of 12.5 looks up range 12.
						oRuleRange = oRule.SetupChargeRuleRangeList.GetSetupChargeRuleRange(Convert.ToInt32(oSetupChargeData.QtyValue));

						if (oRuleRange != null)
						{
							if (oRule.Discount)
							{
								if (oRuleRange.SetupChargePriceType == SetupChargePriceTypes.Flat)
								{
									oSetupChargeData.ListPrice = oRuleRange.Price;

									// A customer discount of -1 means none is set, and the rule's
									// own discount type decides instead.
									float discPercent = this.CustomerDiscount;
                                        
                                    if (discPercent != -1)
                                    {                                                                               
										// With a flat price of 100 and a customer discount of 20,
										// the dealer price is 100-20=80.
										oSetupChargeData.DealerPrice = oSetupChargeData.ListPrice - oSetupChargeData.ListPrice * (discPercent / 100);
									}
									else if (oRuleRange.setupChargeDiscount.DiscountType == SetupChargeDiscountTypes.ListDiscount)
									{
										double dDis = 0;
										NameValue.clsNamefValueList alDiscounts;

										// Client discounts come from data access, effective as of
										// the quote's discount date.
										alDiscounts = AppObject.DataAccess.GetDiscountsForClient(oQuote.ClientID, oQuote.GetDiscountEffectiveDate());
										dDis = GetDiscount(alDiscounts, oRuleRange.setupChargeDiscount);

										// If no discount is found, DealerPrice keeps its initial
										// 0. With a list price of 50 and a discount of 0.6, the
										// dealer price is 30.
										if (dDis > 0)
										{
											oSetupChargeData.DealerPrice = oSetupChargeData.ListPrice * dDis;
										}
									}
									else if (oRuleRange.setupChargeDiscount.DiscountType == SetupChargeDiscountTypes.PercentReduction)
									{
										double listAmt = 0;
										double dealerAmt = 0;
										double dis = 0;

										foreach(LineItemData oLIData in oSetupChargeData.LineItems)
										{
											listAmt += oLIData.ListPrice;
											dealerAmt += oLIData.DealerPrice;
										}

										if (listAmt > 0)
										{
											// Uses the combined markdown of the contributing
											// lines. List totals of 200 and dealer totals of 150
											// give 0.25, so a flat charge of 40 becomes 30.
											dis = (listAmt - dealerAmt)/listAmt;
											oSetupChargeData.DealerPrice = oSetupChargeData.ListPrice * (1 - dis);
										}
									}
								}
								else
								{
									// Per-unit pricing: a total of 10 at 2.5 gives a list price of
									// 25.
									oSetupChargeData.ListPrice = oSetupChargeData.QtyValue * oRuleRange.Price;

									float discPercent = this.CustomerDiscount;
                                    
                                    if (discPercent != -1)
                                    {                                                                                                                     
                                        oSetupChargeData.DealerPrice = oSetupChargeData.ListPrice - oSetupChargeData.ListPrice * (discPercent / 100);
									}
									else if (oRuleRange.setupChargeDiscount.DiscountType == SetupChargeDiscountTypes.ListDiscount)
									{
										double dealerAmt = 0;
										double dDiscount = 0;
										NameValue.clsNamefValueList alDiscounts;

										alDiscounts = AppObject.DataAccess.GetDiscountsForClient(oQuote.ClientID, oQuote.GetDiscountEffectiveDate());
										
										dDiscount = GetDiscount(alDiscounts, oRuleRange.setupChargeDiscount);

										// Here the found discount is multiplied by both the list
										// price and the quantity or value total before it is
										// subtracted.
										dealerAmt += oSetupChargeData.ListPrice - oSetupChargeData.ListPrice * dDiscount * (double)oSetupChargeData.QtyValue;

										oSetupChargeData.DealerPrice = dealerAmt;
									}
									else if (oRuleRange.setupChargeDiscount.DiscountType == SetupChargeDiscountTypes.PercentReduction)
									{
										double dealerAmt = 0;
										double myListAmt = 0;
										double myDealerAmt = 0;
										double myDis = 0;

                                        // COULD only be one line item...but...
										foreach(LineItemData oLIData in oSetupChargeData.LineItems)
										{
											myListAmt = oLIData.ListPrice;
											myDealerAmt = oLIData.DealerPrice;

											myDis = 0;
											if (myListAmt > 0)
											{
												myDis = (myListAmt - myDealerAmt)/myListAmt;
											}

											// Each line adds the full list price less its own
											// markdown times the total, so the result grows with
											// the number of contributing lines.
											dealerAmt += oSetupChargeData.ListPrice - oSetupChargeData.ListPrice * myDis * (double)oSetupChargeData.QtyValue;
										}
										oSetupChargeData.DealerPrice = dealerAmt;
									}
								}
							}
							else
							{
								if (oRuleRange.SetupChargePriceType == SetupChargePriceTypes.Flat)
								{
									oSetupChargeData.ListPrice = oRuleRange.Price;
									// Rules without Discount charge the dealer the list price.
									oSetupChargeData.DealerPrice = oSetupChargeData.ListPrice;
								}
								else
								{
									oSetupChargeData.ListPrice = oSetupChargeData.QtyValue * oRuleRange.Price;
									oSetupChargeData.DealerPrice = oSetupChargeData.ListPrice;
								}
							}
						}
						else
						{
							// A total outside every range means no charge for this rule.
							oSetupChargeData.Remove = true;
						}
					}

					foreach(SetupChargeData oSetupChargeData in alData)
					{
						if (!oSetupChargeData.Remove)
						{
							SetupChargeRule oRule = (SetupChargeRule)this.m_oRules[oSetupChargeData.Name];

							// The minimum is compared with the unrounded total, not the rounded
							// value used for the range lookup.
							if (oSetupChargeData.QtyValue < oRule.MinimumOrderQty)
							{
								QuoteHeaderError oError = new QuoteHeaderError();

								if (oRule.MinimumOrderErrorMessage != null && oRule.MinimumOrderErrorMessage.Length > 0) 
								{
									oError.ErrorMessage = oRule.MinimumOrderErrorMessage;
								}
								else
								{
									oError.ErrorMessage = "A minimum order qty/value of " + oRule.MinimumOrderQty.ToString() + " is required."
										+ "  Your current qty/value is " + oSetupChargeData.QtyValue.ToString();
								}

								oError.ErrorType = ErrorTypes.ErrorTypes_Error;
								this.alErrors.Add(oError);
								bRet = false;
							}
						}
					}

					// With UpdatePrices false (ValidateSubmit), the quote's charges are left as
					// they are and only errors and the return value are produced.
					if (UpdatePrices) 
					{
						ArrayList alSetupChargesToRemove = new ArrayList();

						//loop thru the generated ones first.
						foreach(SetupChargeData oSetupChargeData in alData)
						{
							// Existing charges are matched by name. Custom charges are never
							// repriced or removed.
							if (oQuote.SetupCharges.HasCharge(oSetupChargeData.Name)) 
							{
								SetupCharge oSC;

								oSC = oQuote.SetupCharges[oSetupChargeData.Name];

								if (!oSetupChargeData.Remove)
								{
									if (!oSC.Custom)
									{
										SetupChargeRule oRule = (SetupChargeRule)this.m_oRules[oSetupChargeData.Name];

										oSC.DealerPrice = oSetupChargeData.DealerPrice;
										oSC.Description = oRule.Description;
										oSC.ListPrice = oSetupChargeData.ListPrice;
										oSC.OriginalDealerPrice = oSetupChargeData.DealerPrice;
										// Clears any manual dealer price override, so the computed
										// price takes effect again.
										oSC.OverrideDealerPrice = false;
										oSC.BrandID = oSetupChargeData.BrandID;
                                        oSC.ProductCode = oSetupChargeData.ProductCode;

										// Link list is rebuilt, so a line that no longer carries
										// the tag drops out.
										oSC.LineItems.Clear();
										foreach(LineItemData oItem in oSetupChargeData.LineItems)
										{
											SetupChargeLineItem oSCItem;

											oSCItem = new SetupChargeLineItem();
											oSCItem.LineItemID = oItem.LineItemID;

											oSC.LineItems.Add(oSCItem);
										}

										if (oRule.Discount)
										{
											// Only Discount rules pass the customer discount to
											// UpdatePricing. The others pass -1.
											Pricing.UpdatePricing(oSC, this.CustomerDiscount, this.AppObject.AppConfig.DiscountUserEnteredParts, oQuote.MarkupType, oQuote.QuoteType, this.AppObject.AppConfig.UseCustomerListPrice);
										}
										else
										{
											Pricing.UpdatePricing(oSC, -1, this.AppObject.AppConfig.DiscountUserEnteredParts, oQuote.MarkupType, oQuote.QuoteType, this.AppObject.AppConfig.UseCustomerListPrice);
										}

										Pricing.UpdateMargin(oSC, oQuote.CustomerPriceItems, this.m_bTwoStep, this.m_bTwoStep, oQuote.MarkupType,
											oQuote.QuoteType, this.AppObject.AppConfig.UseCustomerListPrice, true, false,
											false, null, null, false, UserContexts.clsLineItem, -1, this.AppObject.AppConfig.CopyDealerPriceToCustomerPriceForManualLines, oQuote.TwoStepCompanyMarkupPriceType,
											oQuote.TwoStepCompanyDiscounts, null);
									}
								}
								else
								{
									//just remove this.
									if (!oSC.Custom)
									{
										// Collected here and removed only after the loop has
										// finished.
										alSetupChargesToRemove.Add(oSC);
									}
								}
							}
							else if (!oSetupChargeData.Remove)
							{
								// No existing charge by this name, so a new one is built, given
								// margin limits and tax settings, and added.
								SetupCharge oSC;
								SetupChargeRule oRule = (SetupChargeRule)this.m_oRules[oSetupChargeData.Name];

								oSC = new SetupCharge();
								oSC.Name = oRule.Name;
								oSC.DealerPrice = oSetupChargeData.DealerPrice;
								oSC.Description = oRule.Description;
								oSC.ListPrice = oSetupChargeData.ListPrice;
								oSC.OriginalDealerPrice = oSetupChargeData.DealerPrice;
								oSC.OverrideDealerPrice = false;
								oSC.BrandID = oSetupChargeData.BrandID;
                                oSC.ProductCode = oSetupChargeData.ProductCode;

								//support for MARGIN
								float MarginAmt_Upper = 0;
								float MarginAmt_Lower = 0;
								float MarginPct_Upper = 0;
								float MarginPct_Lower = 0;
								bool bMarginPctRange = true;
								bool bMarginAmtRange = true;
								ZALDETIA.CommonLibrary.Preferences.clsPreferencesList oPrefList = null;
								
								// Quote preferences are fetched again for each new charge.
								oPrefList = AppObject.DataAccess.GetQuotePreferences(oQuote.QuotationID, true);

								bMarginAmtRange =  PricingShared.CheckMarginAmtRange(oQuote.ClientID, oQuote.TwoStepCompanyID,
									(float)oSC.MarkupAmt, ref MarginAmt_Lower, ref MarginAmt_Upper, this.AppObject.DataAccess);
								bMarginPctRange = PricingShared.CheckMarginPctRange(oQuote.ClientID, oQuote.TwoStepCompanyID,
									(float)oSC.MarkupPct, ref MarginPct_Lower, ref MarginPct_Upper, this.AppObject.DataAccess);

								Pricing.SetMarginPreferences(oQuote, oSC, MarginAmt_Lower, MarginAmt_Upper,
									MarginPct_Lower, MarginPct_Upper, bMarginPctRange, bMarginAmtRange, oPrefList);

								// Dealer systems and customer-price tax setups take tax from the
								// client's tax code on the customer side. Other setups set the
								// dealer tax from the quote's Tax3 and Tax4 and then apply the tax
								// code on the dealer side.
								if (this.AppObject.AppConfig.DealerSystem  || this.AppObject.AppConfig.UseCustomerPriceForTaxCodes)
								{
									oSC.SetCustomerPricingInfoFromTaxCode(this.AppObject.DataAccess.GetClientTaxCode(oQuote.ClientTaxCodeID));
								}
								else
								{
									oSC.SetDealerTax1(oQuote.Tax3);
									oSC.SetDealerTax2(oQuote.Tax4);
									oSC.SetDealerPricingInfoFromTaxCode(this.AppObject.DataAccess.GetClientTaxCode(oQuote.ClientTaxCodeID));
								}

								oSC.LineItems.Clear();
								foreach(LineItemData oItem in oSetupChargeData.LineItems)
								{
									SetupChargeLineItem oSCItem;

									oSCItem = new SetupChargeLineItem();
									oSCItem.LineItemID = oItem.LineItemID;

									oSC.LineItems.Add(oSCItem);
								}

								// The charge joins the quote before pricing and margin are run on
								// it.
								oQuote.SetupCharges.Add(oSC);

								if (oRule.Discount)
								{
									Pricing.UpdatePricing(oSC, this.CustomerDiscount, this.AppObject.AppConfig.DiscountUserEnteredParts, oQuote.MarkupType, oQuote.QuoteType, this.AppObject.AppConfig.UseCustomerListPrice);
								}
								else
								{
									Pricing.UpdatePricing(oSC, -1, this.AppObject.AppConfig.DiscountUserEnteredParts, oQuote.MarkupType, oQuote.QuoteType, this.AppObject.AppConfig.UseCustomerListPrice);
								}

								Pricing.UpdateMargin(oSC, oQuote.CustomerPriceItems, this.m_bTwoStep, this.m_bTwoStep, oQuote.MarkupType,
									oQuote.QuoteType, this.AppObject.AppConfig.UseCustomerListPrice, true, false,
									false, null, null, false, UserContexts.clsLineItem, -1, this.AppObject.AppConfig.CopyDealerPriceToCustomerPriceForManualLines, oQuote.TwoStepCompanyMarkupPriceType,
									oQuote.TwoStepCompanyDiscounts, null);

							}
						}

						foreach(SetupCharge oSC in alSetupChargesToRemove)
						{
							oQuote.SetupCharges.Remove(oSC);
						}

						//remove the other non-custom setup charges that no rule generated
						alSetupChargesToRemove.Clear();

						// Final sweep: any non-custom charge whose name matches no tag found on
						// the lines is dropped, comparing names without regard to case or
						// surrounding spaces. Removal waits until after the loop so the collection
						// is not changed while being enumerated.
						foreach(SetupCharge oSC in oQuote.SetupCharges)
						{
							bool bHave = false;

							//are we supposed to remove it?
							foreach(SetupChargeData oSetupChargeData in alData) 
							{
								if (oSetupChargeData.Name.Trim().ToUpper() == oSC.Name.Trim().ToUpper()) 
								{
									bHave = true;
									break;
								}
							}

							if (!bHave && !oSC.Custom)
							{
								alSetupChargesToRemove.Add(oSC);
							}
						}

						foreach(Object o in alSetupChargesToRemove)
						{
							oQuote.SetupCharges.Remove(o);
						}
					}
				}
				else
				{
                    if (oQuote != null)
                    {
                        // No rules are loaded, so every non-custom charge is removed, even when
                        // UpdatePrices is false.
                        ArrayList alSetupChargesToRemove = new ArrayList();

                        foreach (SetupCharge oSC in oQuote.SetupCharges)
                        {
                            if (!oSC.Custom)
                            {
                                alSetupChargesToRemove.Add(oSC);
                            }
                        }

                        foreach (Object o in alSetupChargesToRemove)
                        {
                            oQuote.SetupCharges.Remove(o);
                        }
                    }
				}

				if(oQuote != null)
				{
					// The after-calculation programming point runs on every recalculation,
					// including validation-only runs and runs without rules.
					WeltaRia.ProgrammingPoints.AfterSetupChargesCalculatedInfo oAfterSCCalc = new AfterSetupChargesCalculatedInfo(this.AppObject, oQuote);
					ProgrammingPointsHelper.RunProgrammingPoint(this.ProgrammingPoints, ProgrammingPointTypes.AfterSetupChargesCalculated, oAfterSCCalc);
				}
			}
			return bRet;
		}

		/// <summary>
		/// Looks a discount up by ID first and then by name, ignoring case. An ID match whose value
		/// is 0 also falls through to the name search, and 0 is returned when neither matches.
		/// </summary>
		private double GetDiscount(NameValue.clsNamefValueList alDiscounts, SetupChargeDiscount discount)
		{
			double discVal = 0;
			foreach (NameValue.clsNamefValue nfv in alDiscounts)
			{
				if (nfv.ID == discount.DiscountID) 
				{
					discVal = nfv.Value;
					break;
				}
			}

			if (discVal == 0) 
			{
				foreach (NameValue.clsNamefValue nfv in alDiscounts)
				{
					if (nfv.Name.ToUpper() == discount.DiscountName.ToUpper()) 
					{
						discVal = nfv.Value;
						break;
					}
				}
			}

			return discVal;
		}


		/// <summary>
		/// ArrayList of SetupChargeData with lookup by name, ignoring case and surrounding spaces.
		/// Every lookup is a linear scan.
		/// </summary>
		private class SetupChargeDataList : ArrayList
		{
			public SetupChargeDataList()
			{
				
			}

			/// <summary>
			/// The getter returns the first match or null. The setter replaces every entry whose
			/// name matches.
			/// </summary>
			public SetupChargeData this[string name]
			{
				get
				{
					foreach(SetupChargeData oSCD in this) 
					{
						if (oSCD.Name.Trim().ToUpper() == name.Trim().ToUpper()) 
						{
							return oSCD;
						}
					}

					return null;
				}
				set
				{
					for(int i = 0; i < this.Count; i++)
					{
						SetupChargeData oSCD;

						oSCD = (SetupChargeData)this[i];

						if (oSCD.Name.Trim().ToUpper() == name.Trim().ToUpper()) 
						{
							this[i] = value;
						}
					}
				}
			}

			/// <summary>
			/// Uses the same name matching as the indexer, so a true result means the indexer
			/// returns an entry for that name.
			/// </summary>
			public bool HasData(string Name)
			{
				bool bRet = false;

				foreach(SetupChargeData oItem in this)
				{
					if (oItem.Name.Trim().ToUpper() == Name.Trim().ToUpper())
					{
						bRet = true;
						break;
					}
				}

				return bRet;
			}
		}
	}
}
