/*
 * Writes the line item sections of an invoice XML document and totals applied promotions across a
 * quote for reporting. The writer methods take every master or line item in turn and run verify,
 * setup, write and dispose on it, in that order. Empty virtual hooks let subclasses add custom
 * fields. BuildTotalReportingPromotions groups applied promotions by vendor key and walks each
 * line item tree recursively. It merges counts and quantity-scaled discounts per promotion ID and
 * fetches Promotion details through m_oPromotionCache, a field that persists between calls.
 */
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.IDataAccess;
using ZALDETIA.IInvoiceCreator;
using System;
using System.Collections.Generic;
using System.Xml;
using ZALDETIA.CommonLibrary.Quotation;

namespace WeltaRia
{
	public partial class BaseInvoiceCreator : ZALDETIA.IInvoiceCreator.IInvoiceCreator
	{
		/// <summary>
		/// Only masters that pass VerifyLineItemMaster are written, all inside one LineItemMasters
		/// element; a quote with no masters still produces the empty element.
		/// </summary>
		protected virtual void WriteLineItemMasters(XmlWriterValidationWrapper myXmlTextWriter, clsQuotation QuoteData)
		{
			myXmlTextWriter.WriteStartElement("LineItemMasters");
			foreach (clsLineItemMaster oLineItemMaster in QuoteData)
			{
				if (VerifyLineItemMaster(oLineItemMaster, QuoteData))
				{
					SetupLineItemMaster(QuoteData, oLineItemMaster);
					WriteLineItemMaster(QuoteData, oLineItemMaster, myXmlTextWriter);
					DisposeLineItemMaster();
				}
			}
			myXmlTextWriter.WriteEndElement();
		}
		
		/// <summary>
		/// Returns an empty list when the quote has no applied promotions. Brands are loaded once;
		/// a master whose brand is not found gets an empty vendor name, so all such masters fall
		/// into one shared group. Masters with null LineItems are skipped.
		/// </summary>
		internal List<ReportingPromotion> BuildTotalReportingPromotions(clsQuotation quote, IDataAccess.IDataAccess masterDataAccess)
		{
			Dictionary<string, List<ReportingPromotion>> rpsByPKVendor = new Dictionary<string, List<ReportingPromotion>>();
			CPBrandList oAllBrands = masterDataAccess.GetAllBrands(false);
			List<ReportingPromotion> totalReportingPromotions;

			if (quote.HasAppliedPromotions())
			{
				foreach (clsLineItemMaster oLIM in quote.LineItemMasters)
				{
					if (oLIM.LineItems != null)
					{
						CPBrand brand = oAllBrands.Find(cpb => cpb.BrandID == oLIM.BrandID);
						string pkVendorBackendName = (brand != null) ? brand.PKVendorBackendName : string.Empty;
						IDataAccess.IDataAccess dataAccessVendor = IDataAccess.HelperFunctions.GetVendorDataAccessFromBrandID(oLIM.BrandID, masterDataAccess);

						foreach (clsLineItem lineItem in oLIM.LineItems)
						{
							BuildDictionaryOfReportingPromotionsRecursively(lineItem, rpsByPKVendor, dataAccessVendor, pkVendorBackendName);
						}
					}
				}
			}

			// Flattens the groups in dictionary key order, giving one ReportingPromotion per
			// promotion ID per vendor.
			totalReportingPromotions = new List<ReportingPromotion>();
			if (rpsByPKVendor.Count > 0)
			{
				foreach (string pkVendorBackendName in rpsByPKVendor.Keys)
				{
					totalReportingPromotions.AddRange(rpsByPKVendor[pkVendorBackendName]);
				}
			}

			return totalReportingPromotions;
		}

		/// <summary>
		/// A canceled or deleted line returns before the recursion below, so its whole subtree is
		/// left out of the totals.
		/// </summary>
		internal void BuildDictionaryOfReportingPromotionsRecursively(clsLineItem lineItem, Dictionary<string, List<ReportingPromotion>> rpsByPKVendor, IDataAccess.IDataAccess dataAccessVendor, string pkVendorBackendName)
		{
			if (lineItem.Canceled == CanceledStatus.True || lineItem.Deleted)
			{
				return;
			}
			
			foreach (AppliedPromotion ap in (List<AppliedPromotion>)lineItem.AppliedPromotions)
			{
				ReportingPromotion rp = null;

				if (rpsByPKVendor.ContainsKey(pkVendorBackendName))
				{
					rp = rpsByPKVendor[pkVendorBackendName].Find(rpItem => rpItem.AppliedPromotion.PromotionID == ap.PromotionID);
					// The same promotion ID seen again for this vendor is summed into the existing
					// entry, e.g. applied counts of 2 and 3 on two lines give 5.
					if (rp != null)
					{
						rp.AppliedPromotion.AppliedUnitCount += ap.AppliedUnitCount;
						rp.AppliedPromotion.QualifyingUnitCount += ap.QualifyingUnitCount;
					}
					else
					{
						rp = new ReportingPromotion();
						// Cloned so that later accumulation changes the report copy and not the
						// line item's own AppliedPromotion.
						rp.AppliedPromotion = (AppliedPromotion)ap.Clone();
						rpsByPKVendor[pkVendorBackendName].Add(rp);
					}
				}
				else
				{
					rp = new ReportingPromotion();
					rp.AppliedPromotion = (AppliedPromotion)ap.Clone();
					rpsByPKVendor.Add(pkVendorBackendName, new List<ReportingPromotion>() { rp });
				}

				Promotion promo;
				// The cache is keyed by vendor and then searched by promotion ID. Misses go to the
				// vendor data access, and a null result is not cached, so it is fetched again next
				// time and rp.Promotion stays null.
				if (!m_oPromotionCache.ContainsKey(pkVendorBackendName))
				{
					promo = dataAccessVendor.GetPromotion(ap.PromotionID);
					if (promo != null)
					{
						m_oPromotionCache.Add(pkVendorBackendName, new List<Promotion>() { promo });
					}
				}
				else
				{
					promo = m_oPromotionCache[pkVendorBackendName].Find(p => p.ID == ap.PromotionID);
					if (promo == null)
					{
						promo = dataAccessVendor.GetPromotion(ap.PromotionID);
						if (promo != null)
						{
							m_oPromotionCache[pkVendorBackendName].Add(dataAccessVendor.GetPromotion(ap.PromotionID));
						}
					}
				}
				rp.Promotion = promo;

				// Only discounts tagged with this promotion's ID are merged, each multiplied by
				// the line quantity, e.g. 1.50 on a quantity of 4 adds 6.00.
				foreach (clsNameValueVisible oDiscount in (List<clsNameValueVisible>)lineItem.Discounts)
				{
					if (oDiscount.PromotionID == ap.PromotionID)
					{
						clsNameValueVisible discount = ((List<clsNameValueVisible>)rp.Discounts).Find(d => d.PromotionID == oDiscount.PromotionID);
						if (discount != null)
						{
							discount.ValueD += oDiscount.ValueD * lineItem.Quantity;
						}
						else
						{
							clsNameValueVisible promoDiscount = (clsNameValueVisible)oDiscount.Clone();
							promoDiscount.ValueD *= lineItem.Quantity;
							((List<clsNameValueVisible>)rp.Discounts).Add(promoDiscount);
						}						
					}
				}
			}

			// Child lines use the vendor data access and vendor key of their top-level master.
			foreach (clsLineItem childLineItem in (List<clsLineItem>)lineItem.LineItems)
			{
				BuildDictionaryOfReportingPromotionsRecursively(childLineItem, rpsByPKVendor, dataAccessVendor, pkVendorBackendName);
			}
		}

		/// <summary>
		/// Runs the same verify, setup, write and dispose sequence for each line item, passing
		/// Guid.Empty as the last argument.
		/// </summary>
		protected virtual void WriteLineItems(WriteLineItemsParams writeLineItemsParams)
		{
			foreach (clsLineItem oLineItem in writeLineItemsParams.LIM)
			{
				if (VerifyLineItem(oLineItem, writeLineItemsParams.QuoteData))
				{
					SetupLineItem(writeLineItemsParams.QuoteData, writeLineItemsParams.LIM, oLineItem);
					WriteLineItem(writeLineItemsParams.QuoteData, writeLineItemsParams.LIM, oLineItem, writeLineItemsParams.XmlTextWriter, Guid.Empty);
					DisposeLineItem();
				}
			}
		}
		
		protected virtual void WriteCustomExtraFields(XmlWriterValidationWrapper myXmlTextWriter, string ratings)
		{
		}

		/// <summary>
		/// Returning false means no extra field counts as custom unless a subclass overrides this.
		/// </summary>
		protected virtual bool IsCustomExtraField(string extraFieldName)
		{
			return false;
		}

		protected virtual void WriteCustomQuoteFields(clsQuotation quoteData, XmlWriterValidationWrapper myXmlTextWriter, string reportOptionsXML)
		{
		}

		/// <summary>
		/// Each pair becomes an element named by its Name, with its Value as CDATA, so every Name
		/// must be a valid XML element name.
		/// </summary>
		protected virtual void WriteReportValue(clsNameValueList reportValue, XmlWriterValidationWrapper myXmlTextWriter)
		{
			myXmlTextWriter.WriteStartElement("ReportValues");
			foreach (clsNameValue nameValuePair in reportValue)
			{
				myXmlTextWriter.WriteStartElement(nameValuePair.Name);
				myXmlTextWriter.WriteCData(nameValuePair.Value);
				myXmlTextWriter.WriteEndElement();
			}
			myXmlTextWriter.WriteEndElement();
		}

	}
}
