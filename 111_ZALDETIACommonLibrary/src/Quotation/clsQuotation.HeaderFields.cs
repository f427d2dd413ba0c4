/*
 * Holds the header-level fields of a quotation and the logic around them. Free-form special header
 * values live in a name/value list, read and written by case-insensitive name with typed parse and
 * format helpers. Two status properties scan the line item masters and their direct line items for
 * lines that still need ordering. Header preferences are kept as an XML string in sPreferences:
 * LoadPreferences first calls ResetPreferences, then parses that string into typed fields and
 * lists, rounding amounts and percentages by the quote's rounding settings.
 * RegeneratePreferencesXML writes the current values back into the same string.
 */
using System;
using System.Collections.Generic;
using System.Xml;
using System.Linq;

namespace ZALDETIA.CommonLibrary.Quotation
	{
	public partial class clsQuotation:WELLERIABinarySerialization
		{
		#region Header Fields

		#region SpecialHeaderData Property
		/// <summary>
		/// Backing list for every GetSpecialHeaderData* and SetSpecialHeaderData* call below.
		/// Assigning a new list here changes the entries all of those methods see.
		/// </summary>
		[DealerXMLExport(false, false, false, "")]
		public ZALDETIA.CommonLibrary.NameValue.clsNameValueList SpecialHeaderData
			{
			get
				{
				return this.alSpecialHeaderData;
				}
			set
				{
				this.alSpecialHeaderData = value;
				}
			}
		#endregion

		#region Ordering Status Properties
		/// <summary>
		/// True as soon as any direct line item of any master has PO line data whose
		/// IntegrationStatus2 is false. Both loops stop at the first hit. With no masters or no
		/// line items the result is false. Nested sub-lines are not visited.
		/// </summary>
		public bool HasLinesThatHaveNeverBeenOrdered
			{
			get
				{
				bool bFound = false;
				foreach (clsLineItemMaster oLIM in this.LineItemMasters)
					{
					foreach (clsLineItem oLI in oLIM.LineItems)
						{
						// HaveData is tested first, so IntegrationStatus2 is read only for lines
						// that actually carry PO line data.
						if (oLI.POLineItem.HaveData() && !oLI.POLineItem.IntegrationStatus2)
							{
							bFound = true;
							break;
							}
						}
					if (bFound)
						break;
					}
				return bFound;
				}
			}

		/// <summary>
		/// Plain stored flag; nothing in this part of the class computes or updates it.
		/// </summary>
		public bool HasNoManufacturerLines
			{
			get
				{
				return this.m_bHasNoManufacturerLines;
				}
			set
				{
				this.m_bHasNoManufacturerLines = value;
				}
			}

		/// <summary>
		/// Setting this to true makes the getter return true without scanning. While the stored
		/// flag is false, every read rescans the lines, so the result follows the current line
		/// data.
		/// </summary>
		public bool HasLinesThatHaveNotBeenOrdered
			{
			get
				{
				bool bFound = false;
				if (!this.m_bHasLinesThatHaveNotBeenOrdered)
					{
					foreach (clsLineItemMaster oLIM in this.LineItemMasters)
						{
						foreach (clsLineItem oLI in oLIM.LineItems)
							{
							if (oLI.POLineItem.HaveData())
								{
								// A line with PO data counts as not ordered when any of these
								// holds: it is not integrated, its order date is set and falls
								// before the PO book date, or it is canceled while the PO status
								// code is 4.
								if (!oLI.POLineItem.IntegrationStatus2
									|| ((oLI.OrderDate > DateTime.MinValue && oLI.OrderDate < oLI.POLineItem.BookDate)
										|| (oLI.Canceled == CanceledStatus.True && oLI.POLineItem.StatusCode1 == 4)))
									{
									// Lines whose configurator type is Catalog, ValueAdd or
									// ManualLineForContractor never make the result true, whatever
									// their PO state.
									if (oLI.ConfiguratorType != ConfiguratorTypes.Catalog
										&& oLI.ConfiguratorType != ConfiguratorTypes.ValueAdd
										&& oLI.ConfiguratorType != ConfiguratorTypes.Catalog
										&& oLI.ConfiguratorType != ConfiguratorTypes.ManualLineForContractor)
										{
										// Manual lines count only when an internal user created
										// them; all other remaining configurator types count
										// unconditionally.
										if (oLI.ConfiguratorType != ConfiguratorTypes.ManualLineType || oLI.CreatedByInternalUser)
											{
											bFound = true;
											break;
											}
										}
									}
								}
							}
						if (bFound)
							break;
						}
					return bFound;
					}
				// Reached only when the stored flag is true, so the scan above is skipped
				// entirely.
				bFound = this.m_bHasLinesThatHaveNotBeenOrdered;
				return bFound;
				}
			set
				{
				this.m_bHasLinesThatHaveNotBeenOrdered = value;
				}
			}
		#endregion

		#region Special Header Data Methods
		/// <summary>
		/// Linear search that compares upper-cased names, so "Region" and "REGION" match the same
		/// entry; the first match wins. Returns null when no entry has the name.
		/// </summary>
		public string GetSpecialHeaderData(string Name)
			{
			string sValue = null;
			foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValue oNV in this.alSpecialHeaderData)
				{
				if (oNV.Name.ToUpper() == Name.ToUpper())
					{
					sValue = oNV.Value;
					break;
					}
				}
			return sValue;
			}

		/// <summary>
		/// Returns 0 both when the name is missing and when the stored value is "0", so callers
		/// cannot tell the two apart. int.Parse uses the current culture and throws FormatException
		/// on non-numeric text.
		/// </summary>
		public int GetSpecialHeaderDataInt(string Name)
			{
			int iValue = 0;
			foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValue oNV in this.alSpecialHeaderData)
				{
				if (oNV.Name.ToUpper() == Name.ToUpper())
					{
					iValue = int.Parse(oNV.Value);
					break;
					}
				}
			return iValue;
			}

		/// <summary>
		/// A missing name yields false. bool.Parse accepts "true"/"false" in any letter case and
		/// throws FormatException for anything else, such as "1" or "yes".
		/// </summary>
		public bool GetSpecialHeaderDataBool(string Name)
			{
			bool bValue = false;
			foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValue oNV in this.alSpecialHeaderData)
				{
				if (oNV.Name.ToUpper() == Name.ToUpper())
					{
					bValue = bool.Parse(oNV.Value);
					break;
					}
				}
			return bValue;
			}

		/// <summary>
		/// Values must be exactly in yyyy-MM-dd form under the invariant culture, the same form
		/// SetSpecialHeaderDataDate writes. Any other text makes ParseExact throw. A missing name
		/// returns DateTime.MinValue.
		/// </summary>
		public DateTime GetSpecialHeaderDataDate(string Name)
			{
			DateTime dtValue = DateTime.MinValue;
			System.IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;
			foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValue oNV in this.alSpecialHeaderData)
				{
				if (oNV.Name.ToUpper() == Name.ToUpper())
					{
					dtValue = DateTime.ParseExact(oNV.Value, "yyyy-MM-dd", provider);
					break;
					}
				}
			return dtValue;
			}

		/// <summary>
		/// Updates the first case-insensitive match in place, keeping that entry's original name
		/// casing. Only when no entry matches is a new pair appended, so repeated calls with the
		/// same name never create duplicates.
		/// </summary>
		public void SetSpecialHeaderData(string Name, string Value)
			{
			bool bFound = false;
			foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValue oNV in this.alSpecialHeaderData)
				{
				if (oNV.Name.ToUpper() == Name.ToUpper())
					{
					oNV.Value = Value;
					bFound = true;
					break;
					}
				}
			if (!bFound)
				{
				this.SpecialHeaderData.Add(new ZALDETIA.CommonLibrary.NameValue.clsNameValue(Name, Value));
				}
			}

		/// <summary>
		/// Stores only the date part, formatted as invariant yyyy-MM-dd, so any time of day is
		/// lost. The value round-trips through GetSpecialHeaderDataDate regardless of the current
		/// culture.
		/// </summary>
		public void SetSpecialHeaderDataDate(string Name, DateTime Value)
			{
			bool bFound = false;
			System.IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;
			foreach (ZALDETIA.CommonLibrary.NameValue.clsNameValue oNV in this.alSpecialHeaderData)
				{
				if (oNV.Name.ToUpper() == Name.ToUpper())
					{
					oNV.Value = Value.ToString("yyyy-MM-dd", provider);
					bFound = true;
					break;
					}
				}
			if (!bFound)
				{
				this.SpecialHeaderData.Add(new ZALDETIA.CommonLibrary.NameValue.clsNameValue(Name, Value.ToString("yyyy-MM-dd", provider)));
				}
			}
		#endregion

		#region LoadDate Property
		/// <summary>
		/// Plain stored date with no validation; DateTime.MinValue is the unset default.
		/// </summary>
		[DealerXMLExport(true, false, true, "Load Date")]
		public DateTime LoadDate
		{ 
			get
			{ 
				return dtLoadDate;
			} 
			set
			{
				dtLoadDate = value; 
				}
			} 
		#endregion

		#region CompletionDate Property
		[DealerXMLExport(true, false, true, "Completion Date")]
		public DateTime CompletionDate
		{ 
			get
			{
				return this.dtCompletionDate;
			} 
			set
			{ 
				dtCompletionDate = value; 
			} 
		}
		#endregion


		#region Header Preferences Fields/properties
		
		#region Two Step Markup

		#region TwoStepMarginAmtPreference Property
		/// <summary>
		/// When m_RoundPricesBeforeStoring is set, the value is widened to double and rounded to 2
		/// decimals away from zero; for example 7.125 is stored as 7.13. Otherwise it is stored as
		/// given.
		/// </summary>
		[DealerXMLExport(false, false, true, "")]
		public float TwoStepMarginAmtPreference
			{ 
			get
				{
				return this.fTwoStepMarginAmtPreference; 
				} 
			set
				{ 
				if( m_RoundPricesBeforeStoring )
					{
					this.fTwoStepMarginAmtPreference = (float)Math.Round( (double) value, 2, MidpointRounding.AwayFromZero ); 
					}
				else
					{
					this.fTwoStepMarginAmtPreference = value; 
					}
				} 
			}
		#endregion

		#region TwoStepMarginPctPreference Property
		/// <summary>
		/// A precision of -1 turns rounding off. Any other value is the number of decimals kept,
		/// rounding away from zero; with a precision of 1, 2.25 becomes 2.3.
		/// </summary>
		[DealerXMLExport(false, false, true, "")]
		public float TwoStepMarginPctPreference
			{ 
			get
				{
				return this.fTwoStepMarginPctPreference; 
				} 
			set
				{ 
				if( m_iPercentRoundingPrecision != -1 )
					{
					this.fTwoStepMarginPctPreference = (float)Math.Round( (double) value,  m_iPercentRoundingPrecision, MidpointRounding.AwayFromZero ); 
					}
				else
					{
					this.fTwoStepMarginPctPreference = value; 
					}
				}
			} 
		#endregion

		#endregion

		#region MarginAmtPreference Property	
		/// <summary>
		/// Read-only, like the margin, tax, freight and labor preferences below. ResetPreferences
		/// zeroes it and LoadPreferences fills it from the centerpointpreferences element.
		/// </summary>
		[DealerXMLExport(false, false, true, "")]
		public float MarginAmtPreference
			{ 
			get
				{ 
				return this.fMarginAmtPreference;
				} //will only be settable through the LoadPreferences method
			} 
		#endregion

		#region MarginPctPreference Property
		[DealerXMLExport(false, false, true, "")]
		public float MarginPctPreference
			{ 
			get
				{
				return this.fMarginPctPreference; 
				} //will only be settable through the LoadPreferences method
			} 
		#endregion

        #region CPCMarginAmtPreference Property	
        /// <summary>
        /// Filled from the cpcmarginamt element and rounded like MarginAmtPreference.
        /// </summary>
        [DealerXMLExport(false, false, true, "")]
        public float CPCMarginAmtPreference
        {
            get
            {
                return this.fCPCMarginAmtPreference;
            } //will only be settable through the LoadPreferences method
        }
        #endregion

        #region CPCMarginPctPreference Property
        [DealerXMLExport(false, false, true, "")]
        public float CPCMarginPctPreference
        {
            get
            {
                return this.fCPCMarginPctPreference;
            } //will only be settable through the LoadPreferences method
        }
        #endregion
		#region Tax1Preference Property
		/// <summary>
		/// Taxes are kept as doubles and rounded with the percent precision, not the 2-decimal
		/// price rule.
		/// </summary>
		[DealerXMLExport(false, false, true, "")]
		public double Tax1Preference
			{ 
			get
				{
				return dTax1Preference; 
				} //will only be settable through the LoadPreferences method
			} 
		#endregion

		#region Tax2Preference Property
		[DealerXMLExport(false, false, true, "")]
		public double Tax2Preference
			{ 
			get
				{
				return dTax2Preference; 
				} //will only be settable through the LoadPreferences method
			} 
		#endregion

		#region FreightPctPreference Property
		[DealerXMLExport(false, false, true, "")]
		public float FreightPctPreference
			{ 
			get
				{ 
				return fFreightPctPreference;
				} //will only be settable through the LoadPreferences method
			} 
		#endregion

		#region FreightAmtPreference Property
		[DealerXMLExport(false, false, true, "")]
		public float FreightAmtPreference
			{ 
			get
				{ 
				return this.fFreightAmtPreference;
				} //will only be settable through the LoadPreferences method
			} 
		#endregion

		#region LaborAmtPreference Property
		[DealerXMLExport(false, false, true, "")]
		public float LaborAmtPreference
			{ 
			get
				{ 
				return this.fLaborAmtPreference;
				} //will only be settable through the LoadPreferences method
			} 
		#endregion

		#region LaborPctPreference Property
		[DealerXMLExport(false, false, true, "")]
		public float LaborPctPreference
			{ 
			get
				{
				return this.fLaborPctPreference; 
				} //will only be settable through the LoadPreferences method
			} 
		#endregion

		#region FreightTaxablePreference Property
		/// <summary>
		/// Defaults to false through ResetPreferences; when loaded, it takes the value of the
		/// freighttaxable element.
		/// </summary>
		[DealerXMLExport(false, false, true, "")]
		public bool FreightTaxablePreference
			{ 
			get
				{ 
				return this.bFreightTaxablePreference;
				} //will only be settable through the LoadPreferences method
			} 
		#endregion

		#region LaborTaxablePreference Property
		[DealerXMLExport(false, false, true, "")]
		public bool LaborTaxablePreference
			{ 
			get
				{ 
				return this.bLaborTaxablePreference;
				} //will only be settable through the LoadPreferences method
			} 
		#endregion

		#region DisclaimerPreference Property
		/// <summary>
		/// The setter assigns the field first and then rebuilds sPreferences. If that order were
		/// reversed, the regenerated XML would still hold the old disclaimer.
		/// </summary>
		[DealerXMLExport(false, false, true, "")]
		public string DisclaimerPreference
			{ 
			get
				{ 
				return this.sDisclaimerPreference; 
				}
			set
				{
				this.sDisclaimerPreference = value;
				RegeneratePreferencesXML();
				}
			} 
		#endregion

		#region ConfiguratorPreferences Property
		/// <summary>
		/// Unlike DisclaimerPreference, assigning here does not call RegeneratePreferencesXML, so
		/// sPreferences keeps its previous content until a later regeneration.
		/// </summary>
		[DealerXMLExport(false, true, true, "")]
		public ZALDETIA.CommonLibrary.Preferences.clsPreferencesList ConfiguratorPreferences
			{ 
			get
				{ 
				return this.alConfiguratorPreferences; 
				}
			set
				{ 
				this.alConfiguratorPreferences = value; 
				}
			} 
		#endregion

		#region DiscountCodePreferences Property
		/// <summary>
		/// Filled from the discountcodes element; ResetPreferences replaces it with an empty list.
		/// </summary>
		[DealerXMLExport(false, true, true, "")]
		public ZALDETIA.CommonLibrary.NameValue.DiscountCodeList DiscountCodePreferences
			{ 
			get
				{ 
				return this.alDiscountCodePreferences; 
				} 
			set
				{ 
				this.alDiscountCodePreferences = value;
				}
			} 
		#endregion

        #region CustomerListPriceCodePreferences Property
        /// <summary>
        /// Uses the same DiscountCodeList type as DiscountCodePreferences but is loaded from the
        /// separate customerlistpricecodes element.
        /// </summary>
        [DealerXMLExport(false, true, true, "")]
        public ZALDETIA.CommonLibrary.NameValue.DiscountCodeList CustomerListPriceCodePreferences
            {
            get
                {
                return this.alCustomerListPriceCodePreferences;
                }
            set
                {
                this.alCustomerListPriceCodePreferences = value;
                }
            }
        #endregion

		#region TouchTimePreferences Property
		/// <summary>
		/// Assigning a new list rebuilds sPreferences right away, so the serialized preferences
		/// include it.
		/// </summary>
		[DealerXMLExport(false, true, true, "")]
		public LineItemTouchTimeList TouchTimePreferences
			{ 
			get
				{ 
				return this.m_alTouchTimePreferences; 
				} 
			set
				{ 
				this.m_alTouchTimePreferences = value; 
				RegeneratePreferencesXML();
				}
			} 
		#endregion

		#endregion

		#region Summary - Tax Fields Including IN with some special preferences


		#region CreditDiffAmt1
		/// <summary>
		/// Rounded to 2 decimals away from zero when RoundPricesBeforeStoring is set; for example
		/// 10.125 becomes 10.13. CreditDiffAmt2 and CreditDiffAmt3 follow the same rule.
		/// </summary>
		[DealerXMLExport(true, false, true, "")]
		public double CreditDiffAmt1
			{ 
			get
				{ 
				return m_dCreditDiffAmt1;
				}
			set
				{ 
				if( RoundPricesBeforeStoring )
					{
					m_dCreditDiffAmt1 = Math.Round(value, 2, MidpointRounding.AwayFromZero);
					}
				else
					{
					m_dCreditDiffAmt1 = value;
					}
				}
			} 
		#endregion

		#region CreditDiffAmt2
		[DealerXMLExport(true, false, true, "")]
		public double CreditDiffAmt2
			{ 
			get
				{ 
				return m_dCreditDiffAmt2;
				} 
			set
				{ 
				if( RoundPricesBeforeStoring )
					{
					m_dCreditDiffAmt2 = Math.Round(value, 2, MidpointRounding.AwayFromZero);
					}
				else
					{
					m_dCreditDiffAmt2 = value;
					}
				}
			} 
		#endregion

		#region CreditDiffAmt3
		[DealerXMLExport(true, false, true, "")]
		public double CreditDiffAmt3
			{ 
			get
				{ 
				return m_dCreditDiffAmt3;
				} 
			set
				{ 
				if( RoundPricesBeforeStoring )
					{
					m_dCreditDiffAmt3 = Math.Round(value, 2, MidpointRounding.AwayFromZero);
					}
				else
					{
					m_dCreditDiffAmt3 = value;
					}
				}
			} 
		#endregion

		#endregion

		#endregion

		#region Human Accessible - Them should be MUCH LESS of them now, unless we need more accessability

		#region SendOrderAcknowledgement Property
		/// <summary>
		/// The acknowledgement flag, type and date are independent stored values; setting one does
		/// not change the others.
		/// </summary>
		[DealerXMLExport(false, false, true, "")]
		public bool SendOrderAcknowledgement
			{ 
			get
				{ 
				return this.bSendOrderAcknowledgement; 
				}
			set
				{ 
				this.bSendOrderAcknowledgement = value; 
				}
			} 
		#endregion

		#region OrderAcknowledgementType Property
		[DealerXMLExport(false, false, true, "")]
		public OrderAcknowledgementTypes OrderAcknowledgementType
			{ 
			get
				{ 
				return this.etOrderAcknowledgementType; 
				}
			set
				{ 
				this.etOrderAcknowledgementType = value; 
				}
			} 
		#endregion

		#region OrderAcknowledgementDate Property
		[DealerXMLExport(false, false, true, "")]
		public DateTime OrderAcknowledgementDate
			{ 
			get
				{ 
				return this.dtOrderAcknowledgementDate;
				}
			set
				{ 
				this.dtOrderAcknowledgementDate = value; 
				}
			} 
		#endregion

		#region DepositRequired Property
		/// <summary>
		/// Stored flag only; nothing here links it to DepositReceived.
		/// </summary>
		[DealerXMLExport(true, false, false, "Deposit Required")]
		public bool DepositRequired
			{ 
			get
				{ 
				return this.bDepositRequired; 
				}
			set
				{ 
				this.bDepositRequired = value; 
				}
			} 
		#endregion

		#region DepositReceived Property
		[DealerXMLExport(true, false, false, "Deposit Recevied")]
		public bool DepositReceived
			{ 
			get
				{ 
				return this.bDepositReceived; 
				}
			set
				{ 
				this.bDepositReceived = value; 
				}
			} 
		#endregion

		#region ShippingInfo Property
		[DealerXMLExport(false, false, true, "")]
		public ClientShippingInfo ShippingInfo
			{ 
			get
				{ 
				return this.oShippingInfo; 
				}
			set
				{ 
				this.oShippingInfo = value; 
				}
			} 
		#endregion

		#region PriceAdjustmentFactor Property
		/// <summary>
		/// Stored as given, with no rounding, unlike the amount and percent properties.
		/// </summary>
		[DealerXMLExport(true, false, true, "")]
		public float PriceAdjustmentFactor
			{ 
			get
				{ 
				return this.m_fPriceAdjustmentFactor;
				}
			set
				{ 
				this.m_fPriceAdjustmentFactor = value; 
				}
			} 
		#endregion

		#region CustomerTaxCodeID Property
		[DealerXMLExport(true, false, true, "")]
		public int CustomerTaxCodeID
			{ 
			get
				{ 
				return this.m_iCustomerTaxCodeID;
				} 
			set
				{ 
				this.m_iCustomerTaxCodeID = value; 
				}
			} 
		#endregion

		#region PriceProtectionDate Property
		/// <summary>
		/// Stored independently of PriceProtection and PriceProtectionStatus; none of the three
		/// setters touches the others.
		/// </summary>
		[DealerXMLExport(true, false, true, "")]
		public DateTime PriceProtectionDate
			{ 
			get
				{ 
				return this.m_dtPriceProtectionDate;
				} 
			set
				{ 
				this.m_dtPriceProtectionDate = value; 
				} 
			} 
		#endregion

		#region PriceProtection Property
        [DealerXMLExport(true, false, true, "")]
        public bool PriceProtection
            { 
            get
                { 
                return this.m_PriceProtection;
                } 
            set
                { 
                this.m_PriceProtection = value; 
                } 
            } 
        #endregion

		#region PriceProtectionStatus Property
		[DealerXMLExport(true, false, true, "")]
		public PriceProtectionStatuses PriceProtectionStatus
			{ 
			get
				{ 
				return this.m_ePriceProtectionStatus;
				} 
			set
				{ 
				this.m_ePriceProtectionStatus = value; 
				} 
			} 
		#endregion

		#region Credit Properties
		#region CreditInternal Property
		[DealerXMLExport(true, false, true, "")]
		public bool CreditInternal
			{ 
			get
				{ 
				return this.m_CreditInternal;
				} 
			set
				{ 
				this.m_CreditInternal = value; 
				} 
			} 
		#endregion

		#region CreditPriorYear Property
		[DealerXMLExport(true, false, true, "")]
		public bool CreditPriorYear
			{ 
			get
				{ 
				return this.m_CreditPriorYear;
				} 
			set
				{ 
				this.m_CreditPriorYear = value; 
				} 
			} 
		#endregion

		#region RestockPct Property
		/// <summary>
		/// Rounded with PercentRoundingPrecision unless it is -1; with a precision of 2, 0.125
		/// becomes 0.13.
		/// </summary>
		[DealerXMLExport(true, false, true, "")]
		public double RestockPct
			{ 
			get
				{ 
				return this.m_dRestockPct;
				} 
			set
				{
				if( PercentRoundingPrecision != -1 )
					{
					this.m_dRestockPct = Math.Round( value, PercentRoundingPrecision, MidpointRounding.AwayFromZero ); 
					}
				else
					{
					this.m_dRestockPct = value;
					}
				}
			} 
		#endregion
		
		#region CreditCashDiscountPct Property
		/// <summary>
		/// Follows the same percent rounding rule as RestockPct.
		/// </summary>
		[DealerXMLExport(true, false, true, "")]
		public double CreditCashDiscountPct
			{ 
			get
				{ 
				return this.m_dCreditCashDiscountPct;
				} 
			set
				{ 
				if( PercentRoundingPrecision != -1 )
					{
					this.m_dCreditCashDiscountPct = Math.Round( value, PercentRoundingPrecision, MidpointRounding.AwayFromZero );
					}
				else
					{
					this.m_dCreditCashDiscountPct = value; 
					}
				} 
			} 
		#endregion

		#region CreditRGA Property
		[DealerXMLExport(true, false, true, "")]
		public string CreditRGA
			{ 
			get
				{ 
				return this.m_sCreditRGA; 
				} 
			set
				{ 
				this.m_sCreditRGA = value; 
				} 
			} 
		#endregion

		#region CreditMemoNumber Property
		[DealerXMLExport(true, false, true, "")]
		public string CreditMemoNumber
			{ 
			get
				{ 
				return this.m_sCreditMemoNumber; 
				} 
			set
				{ 
				this.m_sCreditMemoNumber = value; 
				} 
			} 
		#endregion

		#region CreditComments Property
		[DealerXMLExport(true, false, true, "")]
		public string CreditComments
			{ 
			get
				{ 
				return this.m_sCreditComments;
				} 
			set
				{ 
				this.m_sCreditComments = value; 
				} 
			} 
		#endregion

		#region InvoiceID Property
		[DealerXMLExport(true, false, true, "")]
		public string InvoiceID
			{ 
			get
				{ 
				return this.m_sInvoiceID;
				} 
			set
				{ 
				this.m_sInvoiceID = value;
				} 
			} 
		#endregion
		#endregion

		#region Special Order Properties
		#region PreServerProcessingStatus Property
		/// <summary>
		/// Plain stored status; nothing in this part reads or updates it.
		/// </summary>
		[DealerXMLExport(false, false, true, "")]
		public QuoteStatus PreServerProcessingStatus
			{
			get
				{
				return this.m_oPreServerProcessingStatus;
				}
			set
				{
				this.m_oPreServerProcessingStatus = value;
				}
			}
		#endregion

		#region SpecialOrderEngineerOnOrder Property
		[DealerXMLExport(true, false, true, "")]
		public bool SpecialOrderEngineerOnOrder
			{
			get
				{
				return this.m_SpecialOrderEngineerOnOrder;
				}
			set
				{
				this.m_SpecialOrderEngineerOnOrder = value;
				}
			}
		#endregion

		#region SpecialOrderAssignedToUserID Property
		/// <summary>
		/// Guid.Empty is the unset default for both special-order user IDs.
		/// </summary>
		[DealerXMLExport(true, false, true, "")]
		public Guid SpecialOrderAssignedToUserID
			{
			get
				{
				return this.m_gSpecialOrderAssignedToUserID;
				}
			set
				{
				this.m_gSpecialOrderAssignedToUserID = value;
				}
			}
		#endregion

		#region EngineeringDate Property
		[DealerXMLExport(true, false, true, "")]
		public DateTime EngineeringDate
			{
			get
				{
				return this.m_dtEngineeringDate;
				}
			set
				{
				this.m_dtEngineeringDate = value;
				}
			}
		#endregion

		#region SpecialOrderOwnerUserID Property
		[DealerXMLExport(true, false, true, "")]
		public Guid SpecialOrderOwnerUserID
			{
			get
				{
				return this.m_gSpecialOrderOwnerUserID;
				}
			set
				{
				this.m_gSpecialOrderOwnerUserID = value;
				}
			}
		#endregion
		#endregion

		public List<InvalidLineItemMaster> InvalidLineItems(bool UseProductGroupDates, ProductGroupStages ePGStage)
			{
			List<InvalidLineItemMaster> ltInvalidLineItems = new List<InvalidLineItemMaster>();
			if (!UseProductGroupDates)
				return ltInvalidLineItems;

			// Only the Quote stage checks the master's UseablePermission. At the Order and Ship
			// stages every master goes straight to the per-line date checks.
			for (int i = 0; i < this.LineItemMasters.Count; i++)
				{
				bool LineItemMasterIDAdded = false;
				if (ePGStage == ProductGroupStages.Quote)
					{
					if (((clsLineItemMaster)this.LineItemMasters[i]).UseablePermission == UseablePermissions.NotValidForProductGroup
						|| ((clsLineItemMaster)this.LineItemMasters[i]).UseablePermission == UseablePermissions.PricingNotValid
						|| ((clsLineItemMaster)this.LineItemMasters[i]).UseablePermission == UseablePermissions.NotValidForStartStopDate)
						{
						InvalidLineItemMaster oRec = new InvalidLineItemMaster();
						oRec.LineItemMasterID = ((clsLineItemMaster)this.LineItemMasters[i]).LineItemMasterID;
						// The master description is preferred. If it is empty, the first line
						// item's description is used; if there are no line items either, the
						// record keeps its default description.
						if (((clsLineItemMaster)this.LineItemMasters[i]).Description != null && ((clsLineItemMaster)this.LineItemMasters[i]).Description.Length > 0)
							{
							//This is only set when the sales team first creates a quote and before it's saved.  It doesn't ever get
							//loaded from the XML so we rely on the description in the actual Line Item to retain the correct description.
							oRec.LineItemDescription = ((clsLineItemMaster)this.LineItemMasters[i]).Description;
							}
						else if (((clsLineItemMaster)this.LineItemMasters[i]).LineItems.Count > 0)
							{
							oRec.LineItemDescription = ((clsLineItem)((clsLineItemMaster)this.LineItemMasters[i]).LineItems[0]).Description;
							}
						// A master-level record carries only the master number, with no "-line"
						// suffix.
						oRec.LineItemNumber = ((clsLineItemMaster)this.LineItemMasters[i]).Number.ToString();
						ltInvalidLineItems.Add(oRec);
						LineItemMasterIDAdded = true;
						}
					}

				// Line-level checks run only for masters not already reported, so a master is
				// never listed both as a whole and line by line.
				if (LineItemMasterIDAdded == false)

					{
					// Only the master's direct LineItems are examined; nested sub-lines are not.
					for (int x = 0; x < ((clsLineItemMaster)this.LineItemMasters[i]).LineItems.Count; x++)
						{
						switch (ePGStage)
							{
							case ProductGroupStages.Quote:
								// A date window is enforced only when both its start and stop
								// dates are set. If either is DateTime.MinValue, the line is
								// treated as valid for this stage.
								if (((clsLineItem)((clsLineItemMaster)this.LineItemMasters[i]).LineItems[x]).StartQuoteDate != DateTime.MinValue
									&&
									((clsLineItem)((clsLineItemMaster)this.LineItemMasters[i]).LineItems[x]).StopQuoteDate != DateTime.MinValue)
									{
									// Compared with DateTime.Today, which is midnight, so a stop
									// date of today at midnight is still in range.
									if (((clsLineItem)((clsLineItemMaster)this.LineItemMasters[i]).LineItems[x]).StartQuoteDate > DateTime.Today
										||
										((clsLineItem)((clsLineItemMaster)this.LineItemMasters[i]).LineItems[x]).StopQuoteDate < DateTime.Today)
										{
										InvalidLineItemMaster oRec = new InvalidLineItemMaster();
										oRec.LineItemMasterID = ((clsLineItemMaster)this.LineItemMasters[i]).LineItemMasterID;
										oRec.LineItemDescription = ((clsLineItem)((clsLineItemMaster)this.LineItemMasters[i]).LineItems[x]).Description;
										oRec.LineItemNumber = ((clsLineItemMaster)this.LineItemMasters[i]).Number.ToString() + "-" + ((clsLineItem)((clsLineItemMaster)this.LineItemMasters[i]).LineItems[x]).Number.ToString();
										ltInvalidLineItems.Add(oRec);
										}
									}
								break;
							case ProductGroupStages.Order:                                
								// Same rule as the Quote case, using the order start and stop
								// dates.
								if (((clsLineItem)((clsLineItemMaster)this.LineItemMasters[i]).LineItems[x]).StartOrderDate != DateTime.MinValue
									&&
									((clsLineItem)((clsLineItemMaster)this.LineItemMasters[i]).LineItems[x]).StopOrderDate != DateTime.MinValue)
									{
									if (((clsLineItem)((clsLineItemMaster)this.LineItemMasters[i]).LineItems[x]).StartOrderDate > DateTime.Today
										||
										((clsLineItem)((clsLineItemMaster)this.LineItemMasters[i]).LineItems[x]).StopOrderDate < DateTime.Today)
										{
										InvalidLineItemMaster oRec = new InvalidLineItemMaster();
										oRec.LineItemMasterID = ((clsLineItemMaster)this.LineItemMasters[i]).LineItemMasterID;
										oRec.LineItemDescription = ((clsLineItem)((clsLineItemMaster)this.LineItemMasters[i]).LineItems[x]).Description;
										oRec.LineItemNumber = ((clsLineItemMaster)this.LineItemMasters[i]).Number.ToString() + "-" + ((clsLineItem)((clsLineItemMaster)this.LineItemMasters[i]).LineItems[x]).Number.ToString();
										ltInvalidLineItems.Add(oRec);
										}
									}
								break;
							case ProductGroupStages.Ship:                                
								// Same rule again, using the ship start and stop dates. Any other
								// stage value matches no case and adds nothing.
								if (((clsLineItem)((clsLineItemMaster)this.LineItemMasters[i]).LineItems[x]).StartShipDate != DateTime.MinValue
									&&
									((clsLineItem)((clsLineItemMaster)this.LineItemMasters[i]).LineItems[x]).StopShipDate != DateTime.MinValue)
									{
									if (((clsLineItem)((clsLineItemMaster)this.LineItemMasters[i]).LineItems[x]).StartShipDate > DateTime.Today
										||
										((clsLineItem)((clsLineItemMaster)this.LineItemMasters[i]).LineItems[x]).StopShipDate < DateTime.Today)
										{
										InvalidLineItemMaster oRec = new InvalidLineItemMaster();
										oRec.LineItemMasterID = ((clsLineItemMaster)this.LineItemMasters[i]).LineItemMasterID;
										oRec.LineItemDescription = ((clsLineItem)((clsLineItemMaster)this.LineItemMasters[i]).LineItems[x]).Description;
										oRec.LineItemNumber = ((clsLineItemMaster)this.LineItemMasters[i]).Number.ToString() + "-" + ((clsLineItem)((clsLineItemMaster)this.LineItemMasters[i]).LineItems[x]).Number.ToString();
										ltInvalidLineItems.Add(oRec);
										}
									}
								break;
							}
						}
					}
				}
			return ltInvalidLineItems;
			}

		/// <summary>
		/// Passes the call to every master; any cache clearing happens inside clsLineItemMaster.
		/// </summary>
		public void ResetCachedQuotePrices()
			{
			foreach(clsLineItemMaster oLIM in this.LineItemMasters)
				{
				oLIM.ResetCachedQuotePrices();
				}
			}
		/// <summary>
		/// Counterpart of ResetCachedQuotePrices, again passed to each master in list order.
		/// </summary>
		public void CacheQuotePrices()
			{
			foreach(clsLineItemMaster oLIM in this.LineItemMasters)
				{
				oLIM.CacheQuotePrices();
				}
			}

		//used when loading seriailizeed format (xml) of the quote object
		private string GetAttrValue(XmlNode node, int Count)
		{
			// Returns the value of the attribute at the zero-based position Count, or null when
			// the node has no attributes at all.
			XmlNamedNodeMap nnmList = node.Attributes;
			if(nnmList.Count > 0)
				{
				return nnmList.Item(Count).Value;
				}
			else
				{
				return null;
				}
		}

		#region Line Item Numbering Helpers

        /// <summary>
        /// Recursively finds the largest Number among all descendants of oLI, not counting oLI
        /// itself. For children numbered 1 and 4, where 4 has a grandchild numbered 7, the result
        /// is 7. A line with no children gives 0.
        /// </summary>
        private int CalculateMaxMinorNumber(clsLineItem oLI)
			{
			int iMaxMinorNumber = 0;
			foreach(clsLineItem oSubLI in oLI.LineItems)
				{
				int OrigCount = Math.Max(oSubLI.Number, CalculateMaxMinorNumber(oSubLI));
				if (OrigCount > iMaxMinorNumber)
					iMaxMinorNumber = OrigCount;
				}
			return iMaxMinorNumber;
			}

        /// <summary>
        /// Walks the tree depth-first, parent before children, giving each line the next counter
        /// value. Because counter is passed by ref, numbering continues across siblings and the
        /// caller sees the final value.
        /// </summary>
        private void SetLineItemNumber(ref int counter, clsLineItem oLI)
            {
			// Lines numbered 0 or -1 keep their number and do not use up a counter value, but
			// their children are still renumbered. Starting at 1 with A(5) and children B(0) and
			// C(9), the result is A=1, B=0, C=2, and counter ends at 3.
			if( oLI.Number != 0 && oLI.Number != -1 ) 
                {
				oLI.Number = counter;  //Line Item Numbers cannot be 0 or -1
				counter++;
                }

			foreach( clsLineItem oSubLI in oLI.LineItems )
                {
				SetLineItemNumber( ref counter, oSubLI );
                }
            }

		#endregion


		#region Header Preferences Methods
		/// <summary>
		/// Writes the backing fields directly instead of going through the setters, so no rounding
		/// or XML regeneration happens here. The lists are replaced with new empty instances, not
		/// cleared.
		/// </summary>
		private void ResetPreferences()
			{
			fMarginAmtPreference = 0;
			fMarginPctPreference = 0;

            fCPCMarginAmtPreference = 0;
            fCPCMarginPctPreference = 0;

			fTwoStepMarginAmtPreference = 0;
			fTwoStepMarginPctPreference = 0;

			dTax1Preference = 0.0;
			dTax2Preference = 0.0;

			fFreightPctPreference = 0;
			fFreightAmtPreference = 0;

			fLaborAmtPreference = 0;
			fLaborPctPreference = 0;

			bFreightTaxablePreference = false;
			bLaborTaxablePreference = false;

			sDisclaimerPreference = "";

			alConfiguratorPreferences = new ZALDETIA.CommonLibrary.Preferences.clsPreferencesList();
			alDiscountCodePreferences = new ZALDETIA.CommonLibrary.NameValue.DiscountCodeList();
            alCustomerListPriceCodePreferences = new ZALDETIA.CommonLibrary.NameValue.DiscountCodeList();
			m_alTouchTimePreferences = new LineItemTouchTimeList();
			this.m_eMarkupTypeFromDealerPoint = MarkupTypes.Neither;
			this.PricingProfile = null;
			} //end of ResetPreferences method

		/// <summary>
		/// Always resets first, so preferences missing from the XML fall back to their defaults
		/// instead of keeping values from an earlier load. An empty or null sPreferences leaves
		/// only the defaults. Malformed XML makes LoadXml throw, after the reset has already
		/// happened.
		/// </summary>
		public void LoadPreferences()
			{
			ResetPreferences();
			
			//Don't need to do anything if the quote preferences are empty.
			if(sPreferences != null && sPreferences.Length > 0)
				{
				//parse as Xml to create child nodes for each preference type...
				XmlDocument quoteDocument = new XmlDocument();
				quoteDocument.LoadXml(this.sPreferences);

				// Each of these holds the last matching child element found in the first pass;
				// null means that section is absent.
				XmlNode quoteNode = quoteDocument.DocumentElement;
				XmlNode cpcNode = null;
				XmlNode quotePrefs = null;
				XmlNode discountCodePrefs = null;
                XmlNode customerListPriceCodePrefs = null;
				XmlNode ltouchtimenodes = null;
				XmlNode ltPPnodes = null;

				float fTemp;
				double dTemp;

				// Get the culture info if exists
		        System.IFormatProvider provider = System.Globalization.CultureInfo.InvariantCulture;
		        // Numbers are parsed with the invariant culture unless the root element has a
		        // CultureInfo attribute. With a culture whose decimal separator is a comma, "1,5"
		        // then parses as 1.5. Boolean values ignore this provider.
		        if (quoteNode.Attributes != null && quoteNode.Attributes.Count > 0)
                    {
			        XmlNode ciNode = quoteNode.Attributes.GetNamedItem("CultureInfo");

			        if (ciNode != null)
                        {
				        provider = new System.Globalization.CultureInfo(ciNode.Value,true);
                        }
                    }

				// First pass: only collects the known section elements by exact, case-sensitive
				// name. Unknown elements and non-element nodes are skipped; if a name repeats, the
				// last one wins.
				foreach (XmlNode childNode in quoteNode.ChildNodes)
					{
					if (childNode.NodeType == XmlNodeType.Element)
						{
						switch(childNode.Name)
							{
							case "centerpointpreferences":
								cpcNode = childNode;
								continue;
							case "quotepreferences":
								quotePrefs = childNode;
								continue;
							case "discountcodes":
								discountCodePrefs = childNode;
								continue;
                            case "customerlistpricecodes":
                                customerListPriceCodePrefs = childNode;
                                continue;
							case "TouchTimePreferences":
								ltouchtimenodes = childNode;
								continue;
							case "PricingProfilePreferences":
								ltPPnodes = childNode;
								continue;
							default:
								continue;
							}
						}
					}
				
				// Second pass: parses each recognised centerpointpreferences child into its field.
				// Unrecognised element names fall through the switch unchanged.
				if(cpcNode != null)
					{
					foreach(XmlNode prefXNode in cpcNode.ChildNodes)
						{
						if (prefXNode.NodeType == XmlNodeType.Element)
							{
							switch(prefXNode.Name)
								{
								// Amounts use the 2-decimal rule when m_RoundPricesBeforeStoring
								// is true; percentages below use m_iPercentRoundingPrecision,
								// where -1 means no rounding.
								case "marginamt":
									fTemp = float.Parse(prefXNode.InnerText, provider);
									if ( m_RoundPricesBeforeStoring != true	)
										{ 
										fMarginAmtPreference = fTemp;
										}
									else
										{
										fMarginAmtPreference = (float)Math.Round(fTemp, 2, MidpointRounding.AwayFromZero);
										}
									break;
								
								case "marginpct":
									fTemp = float.Parse(prefXNode.InnerText, provider);
									if ( m_iPercentRoundingPrecision != -1 )
										{ 
										fMarginPctPreference = (float)Math.Round(fTemp,  m_iPercentRoundingPrecision, MidpointRounding.AwayFromZero);
										}
									else
										{
										fMarginPctPreference = fTemp;
										}
									break;
                                #region CPCMarginAmtPreference - Preference
                                case "cpcmarginamt":
                                    fTemp = float.Parse(prefXNode.InnerText, provider);
                                    if (m_RoundPricesBeforeStoring != true)
                                        {
                                        fCPCMarginAmtPreference = fTemp;
                                        }
                                    else
                                        {
                                        fCPCMarginAmtPreference = (float)Math.Round(fTemp, 2, MidpointRounding.AwayFromZero);
                                        }
                                    break;
                                #endregion

                                #region CPCMarginPctPreference - Preference
                                case "cpcmarginpct":
                                    fTemp = float.Parse(prefXNode.InnerText, provider);
                                    if (m_iPercentRoundingPrecision != -1)
                                        {
                                        fCPCMarginPctPreference = (float)Math.Round(fTemp, m_iPercentRoundingPrecision, MidpointRounding.AwayFromZero);
                                        }
                                    else
                                        {
                                        fCPCMarginPctPreference = fTemp;
                                        }
                                    break;
                                #endregion

								// Tax values are parsed as double, so they keep more precision
								// than the float fields when rounding is off.
								case "tax1":
									dTemp = double.Parse(prefXNode.InnerText, provider);
									if ( m_iPercentRoundingPrecision != -1 )
										{ 
										dTax1Preference = Math.Round( dTemp, m_iPercentRoundingPrecision, MidpointRounding.AwayFromZero ); 
										}
									else
										{
										dTax1Preference = dTemp;
										}
									break;

								case "tax2":
									dTemp = double.Parse(prefXNode.InnerText, provider);
									if ( m_iPercentRoundingPrecision != -1 )
										{ 
										dTax2Preference = Math.Round( dTemp,  m_iPercentRoundingPrecision, MidpointRounding.AwayFromZero ); 
										}
									else
										{
										dTax2Preference = dTemp;
										}
									break;

								case "freightpct":
									fTemp = float.Parse(prefXNode.InnerText, provider);
									if ( m_iPercentRoundingPrecision != -1 )
										{
										fFreightPctPreference = (float)Math.Round( fTemp, m_iPercentRoundingPrecision, MidpointRounding.AwayFromZero );
										}
									else
										{
										fFreightPctPreference = fTemp;
										}
									break;
								
								case "freightamt":
									fTemp = float.Parse(prefXNode.InnerText, provider);
									if ( m_RoundPricesBeforeStoring )
										{
										fFreightAmtPreference = (float)Math.Round( fTemp, 2, MidpointRounding.AwayFromZero );
										}
									else
										{
										fFreightAmtPreference = fTemp;
										}
									break;
								
								case "laboramt":
									fTemp = float.Parse(prefXNode.InnerText, provider);
									if ( m_RoundPricesBeforeStoring )
										{
										fLaborAmtPreference = (float)Math.Round( fTemp, 2, MidpointRounding.AwayFromZero );
										}
									else
										{
										fLaborAmtPreference = fTemp;
										}
									break;

								case "laborpct":
									fTemp = float.Parse(prefXNode.InnerText, provider);
									if ( m_iPercentRoundingPrecision != -1 )
										{
										fLaborPctPreference = (float)Math.Round( fTemp, m_iPercentRoundingPrecision, MidpointRounding.AwayFromZero );
										}
									else
										{
										fLaborPctPreference = fTemp;
										}
									break;

								// Boolean.Parse ignores the culture and throws on text other than
								// true/false.
								case "freighttaxable":
									bFreightTaxablePreference = Boolean.Parse(prefXNode.InnerText);
									break;

								case "labortaxable":
									bLaborTaxablePreference = Boolean.Parse(prefXNode.InnerText);
									break;

								// Taken as raw inner text and stored straight into the field, so
								// RegeneratePreferencesXML is not triggered during loading.
								case "disclaimer":
									sDisclaimerPreference = prefXNode.InnerText;
									break;

								// Goes through the property setter, which applies the same
								// rounding rule again; a value already rounded to that precision
								// is unchanged by the second pass.
								case "twostepmarkuppct":
									fTemp = float.Parse(prefXNode.InnerText, provider);
									if ( m_iPercentRoundingPrecision != -1 )
										{ 
										this.TwoStepMarginPctPreference = (float)Math.Round( fTemp,  m_iPercentRoundingPrecision, MidpointRounding.AwayFromZero );
										}
									else
										{
										this.TwoStepMarginPctPreference = fTemp;
										}
									break;

								case "twostepmarkupamt":
									fTemp = float.Parse(prefXNode.InnerText, provider);
									if( m_RoundPricesBeforeStoring )
										{
										this.TwoStepMarginAmtPreference = (float)Math.Round( fTemp, 2, MidpointRounding.AwayFromZero );
										}
									else
										{
										this.TwoStepMarginAmtPreference = fTemp;
										}
									break;
								// The element text is converted to an integer and cast to
								// MarkupTypes; without this element the value stays Neither from
								// ResetPreferences.
								case "MarkupTypeFromDealerPoint":
									this.m_eMarkupTypeFromDealerPoint = (MarkupTypes)Convert.ToInt32(prefXNode.InnerText, provider);
									break;
								}
							} //end if child node is an element node
						
						} //end of foreach node in cpcNode child nodes
					
					} //end of if cpcNode != null
				
				// After ResetPreferences the list is never null, so in practice it is cleared.
				// Unlike the earlier loops, every child node is loaded without a NodeType check.
				if(quotePrefs != null)
					{			
					if(alConfiguratorPreferences != null)
						alConfiguratorPreferences.Clear();
					else
						alConfiguratorPreferences = new ZALDETIA.CommonLibrary.Preferences.clsPreferencesList();

					foreach(XmlNode node in quotePrefs.ChildNodes)
						{
						ZALDETIA.CommonLibrary.Preferences.clsPreferences preference = new ZALDETIA.CommonLibrary.Preferences.clsPreferences();
						preference.LoadSerialization(node);
						alConfiguratorPreferences.Add(preference);
						}
					// When translation is enabled, the loaded list is replaced by the list
					// TranslatePreferenceList returns.
					if (ZALDETIA.CommonLibrary.Preferences.QuotingPreferences.CheckForTranslation)
						alConfiguratorPreferences = ZALDETIA.CommonLibrary.Preferences.QuotingPreferences.TranslatePreferenceList(alConfiguratorPreferences, true);
					}
				else
					{ //if there aren't any existing preferences, create a new CLS object.  Otherwise a client side error will occur.
					alConfiguratorPreferences = new ZALDETIA.CommonLibrary.Preferences.clsPreferencesList();
					}

				// Each child element's full OuterXml, tag included, is handed to
				// DiscountCode.LoadSerialization.
				if(discountCodePrefs != null)
					{
					if(alDiscountCodePreferences != null)
						alDiscountCodePreferences.Clear();
					else
						alDiscountCodePreferences = new ZALDETIA.CommonLibrary.NameValue.DiscountCodeList();

					foreach(XmlNode node in discountCodePrefs.ChildNodes)
						{
						ZALDETIA.CommonLibrary.NameValue.DiscountCode nv = new ZALDETIA.CommonLibrary.NameValue.DiscountCode();
						nv.LoadSerialization(node.OuterXml);
						alDiscountCodePreferences.Add(nv);
						}
					}
				else
					{ //if there aren't any existing preferences, create a new CLS object.  Otherwise a client side error will occur.
					alDiscountCodePreferences = new ZALDETIA.CommonLibrary.NameValue.DiscountCodeList();
					}
                #region ALCustomerListPriceCodePreferences
                // Parsed exactly like the discount codes, but into the separate customer list
                // price code list.
                if (customerListPriceCodePrefs != null)
                    {
                    if (alCustomerListPriceCodePreferences != null)
                        {
                        alCustomerListPriceCodePreferences.Clear();
                        }
                    else
                        {
                        alCustomerListPriceCodePreferences = new ZALDETIA.CommonLibrary.NameValue.DiscountCodeList();
                        }

                    foreach (XmlNode listPriceCodeNode in customerListPriceCodePrefs.ChildNodes)
                        {
                        ZALDETIA.CommonLibrary.NameValue.DiscountCode nv = new ZALDETIA.CommonLibrary.NameValue.DiscountCode();
                        nv.LoadSerialization(listPriceCodeNode.OuterXml);
                        alCustomerListPriceCodePreferences.Add(nv);
                        }
                    }
                else
                    {
                    //if there aren't any existing preferences, create a new CLS object.  Otherwise a client side error will occur.
                    alCustomerListPriceCodePreferences = new ZALDETIA.CommonLibrary.NameValue.DiscountCodeList();
                    }
                #endregion
				// The whole section's InnerXml is passed to the list in one call. When the section
				// is absent, the empty list from ResetPreferences remains.
				if(ltouchtimenodes != null)
					{
					if(m_alTouchTimePreferences != null)
						m_alTouchTimePreferences.Clear();
					else
						m_alTouchTimePreferences = new LineItemTouchTimeList();

					m_alTouchTimePreferences.LoadSerialization(ltouchtimenodes.InnerXml);
					}

				// Only the first PricingProfile child is loaded. PricingProfileID is overwritten
				// only when the loaded profile has a positive ID; otherwise the previous ID is
				// kept.
				this.PricingProfile = null;
				if (ltPPnodes != null)
					{
					XmlNode xn = ltPPnodes.SelectSingleNode("PricingProfile");
					if (xn != null)
						{
						this.PricingProfile = new ZALDETIA.CommonLibrary.Preferences.PricingProfile();
						this.PricingProfile.LoadSerialization(xn);
						if (this.PricingProfile.ProfileID > 0)
							this.PricingProfileID = this.PricingProfile.ProfileID;
						}
					}
				} //end of if we loaded any preferences
			}//end of Load Preferences method

		/// <summary>
		/// Rebuilds sPreferences, the same string LoadPreferences parses, from the current fields
		/// and lists. The arguments are positional, so their order must match
		/// GeneratePreferencesXML's parameter list.
		/// </summary>
		private void RegeneratePreferencesXML()
            {
			sPreferences = GeneratePreferencesXML(this.alConfiguratorPreferences
												, this.MarginAmtPreference
												, this.MarginPctPreference
												, this.Tax1Preference
												, this.Tax2Preference
												, this.FreightPctPreference
												, this.FreightAmtPreference
												, this.LaborAmtPreference
												, this.LaborPctPreference
												, this.FreightTaxablePreference
												, this.LaborTaxablePreference
												, this.sDisclaimerPreference
												, this.TwoStepMarginAmtPreference
												, this.TwoStepMarginPctPreference
												, this.alDiscountCodePreferences
                                                , this.alCustomerListPriceCodePreferences
                                                , this.CPCMarginAmtPreference
                                                , this.CPCMarginPctPreference
												, this.m_alTouchTimePreferences
												, this.m_eMarkupTypeFromDealerPoint
												, this.PricingProfile
												);
			}
		#endregion

		#endregion
		}
    }
