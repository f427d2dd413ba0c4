/*
 * Serializes one quote line item into the invoice XML as a LineItem element, followed by its child
 * lines when the configuration asks for them. Nearly every value comes from instance fields of the
 * creator that must already hold this line's data, so the recursive call at the end refills them
 * through SetupLineItem before each child is written. Along the way the method rebuilds
 * tab-separated summary text for discounts, costs and warranties, which is written beside the
 * structured elements. Some blocks bypass the validating wrapper and write through its underlying
 * writer, so the start and end calls around them must stay paired.
 */
namespace WeltaRia
{
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.Linq;
	using System.Text;

	using CommonLibrary;
	using CommonLibrary.Brands;
	using static CommonLibrary.CustomerPriceItem;
	using CommonLibrary.Inventory;
	using CommonLibrary.NameValue;
	using CommonLibrary.Quotation;
	using Controls.RenderControl.Primes;
	using IInvoiceCreator;

	using ParadigmPlus;

	/// <summary>
	/// A Base Invoice Creator that takes the information required to generate
	/// an invoice from the request object and generates an XML version of that
	/// invoice.
	/// </summary>
	public partial class BaseInvoiceCreator : IInvoiceCreator
	{
		/// <summary>
		/// Writes the LineItem element for oLI and then, after closing it, the elements of its
		/// children. ParentLineItemID is the value written into the ParentLineItemID element, and
		/// each child receives oLI's own ID in that role. The writer is left after the closed
		/// element or elements, so the caller sees a flat run of sibling LineItem elements rather
		/// than a nested tree. DiscountModParsable, CostModsParsable, WarrantiesParsable, NodeName
		/// and NodeValue are overwritten on the way, so after the call they describe the last line
		/// written.
		/// </summary>
		protected virtual void WriteLineItem(clsQuotation QuoteData, clsLineItemMaster oLIM, clsLineItem oLI, XmlWriterValidationWrapper myXmlTextWriter, Guid ParentLineItemID)
		{
			// Brand backend name used as the key into the promotion cache. It stays null until the
			// first discount mod tied to a promotion needs it, and the value found then is reused
			// for every later discount mod in this call.
			string northridgeManufacturerName = null;

			// Write Line Items
			myXmlTextWriter.WriteStartElement("LineItem");
			// The LineItem element has just been opened, and nearly everything up to the matching
			// end call near the bottom of the method sits inside it. Every start call below must
			// be matched by an end call in the same branch, or the remaining elements nest in the
			// wrong place.
			myXmlTextWriter.WriteStartElement("ConfiguratorType");
			myXmlTextWriter.WriteString(ConfiguratorType);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("ConfiguratorPKVersion");
			myXmlTextWriter.WriteString(LIConfiguratorPKVersion);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LineItemNumber");
			myXmlTextWriter.WriteString(LineItemNumber);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LineItemName");
			myXmlTextWriter.WriteString(LineItemName);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LineItemID");
			// When oLI is null the empty GUID text is written in place of an ID, so the element
			// still has content.
			myXmlTextWriter.WriteString(oLI != null ? oLI.LineItemID.ToString() : Guid.Empty.ToString());
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("ParentLineItemID");

			// Check if Line Item Exists, The Parent Item should be Empty
			myXmlTextWriter.WriteString(oLI != null ? ParentLineItemID.ToString() : Guid.Empty.ToString());

			myXmlTextWriter.WriteEndElement();
			// These price and cost fields are already strings and are written exactly as they
			// stand; no rounding or currency formatting is applied here.
			myXmlTextWriter.WriteStartElement("LinePrice");
			myXmlTextWriter.WriteString(LinePrice);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Cost");
			myXmlTextWriter.WriteString(Cost);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("ExtendedCost");
			myXmlTextWriter.WriteString(ExtendedCost);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("PictureFile");
			// The scaling factors are multiplied by 100 and rounded to three decimals, so a factor
			// of 0.755 is written as 75.5 and 0.123456 as 12.346. Convert.ToString uses the
			// current culture, so the decimal separator follows it.
			myXmlTextWriter.WriteAttributeString(
				"ScaledPercentageHeight", Convert.ToString(Math.Round((double)(ImageScalingHeight * 100f), 3)));
			myXmlTextWriter.WriteAttributeString(
				"ScaledPercentageWidth", Convert.ToString(Math.Round((double)(ImageScalingWidth * 100f), 3)));
			myXmlTextWriter.WriteString(PictureFile);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LeadTime");
			myXmlTextWriter.WriteString(LeadTime);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Description");
			myXmlTextWriter.WriteString(Description);
			myXmlTextWriter.WriteEndElement();                
			myXmlTextWriter.WriteStartElement("Room");
			myXmlTextWriter.WriteString(Room);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Quantity");
			myXmlTextWriter.WriteString(Quantity);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("ProductCode");
			myXmlTextWriter.WriteString(ProductCode);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Comment");
			myXmlTextWriter.WriteString(Comment);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("SequenceID");
			myXmlTextWriter.WriteString(SequenceID);
			myXmlTextWriter.WriteEndElement();	
            myXmlTextWriter.WriteStartElement("ProjectName");
			myXmlTextWriter.WriteString(sLIProjectName);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("PONumber");
			myXmlTextWriter.WriteString(sLIPONumber);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("SpecialOrderInstructions");
			myXmlTextWriter.WriteString(sSpecialOrderInstructions);
			myXmlTextWriter.WriteEndElement();
			// Notes made only of whitespace are written as an empty element, so a run of spaces
			// never reaches the report. Unlike its neighbours, this value is read straight from
			// oLI rather than from an instance field.
			myXmlTextWriter.WriteStartElement("SpecialOrderChangesInternalNotes");
			if (string.IsNullOrWhiteSpace(oLI.SpecialOrderChangesInternalNotes))
			{
				myXmlTextWriter.WriteString(string.Empty);
			}
			else
			{
				myXmlTextWriter.WriteString(oLI.SpecialOrderChangesInternalNotes);
			}
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("CustomTextField1");
			myXmlTextWriter.WriteString(m_sLICustomTextField1);
			myXmlTextWriter.WriteEndElement();
			// WriteRaw copies sLIDescriptionXML into the output without escaping, so the field
			// must hold well-formed XML or the whole document becomes malformed. The same string
			// is parsed again below to build the DescriptionXMLParsable text.
			myXmlTextWriter.WriteStartElement("DescriptionXML");
			myXmlTextWriter.WriteRaw(sLIDescriptionXML);
			myXmlTextWriter.WriteEndElement();
			// The null is replaced in the field itself, not only for this write, so later readers
			// of LIClientSKUNumber see an empty string as well.
			if (LIClientSKUNumber == null)
			{
				LIClientSKUNumber = string.Empty;
			}
			myXmlTextWriter.WriteStartElement("ClientSKUNumber");
			myXmlTextWriter.WriteString(LIClientSKUNumber);
			myXmlTextWriter.WriteEndElement();
			// As with the SKU number above, the empty string is stored back into the field before
			// it is written.
			if (LIClientSKUOverrideDescription == null)
			{
				LIClientSKUOverrideDescription = string.Empty;
			}
			myXmlTextWriter.WriteStartElement("ClientSKUOverrideDescription");
			myXmlTextWriter.WriteString(LIClientSKUOverrideDescription);
			myXmlTextWriter.WriteEndElement();

			//Long Config Desc
			myXmlTextWriter.WriteElementString("LongConfigDesc", this.LongConfigDesc);

			//short config desc
			myXmlTextWriter.WriteElementString("ShortConfigDesc", this.ShortConfigDesc);

			// I am writing out descriptionxml as text in addition
			// only if they execute the new flavour of the build serialization methods.
			// in the case of no serializiation check, the only thing that will happen
			// will be the inclusion of the tag DescriptionXMLParsable with no inner text.
			StringBuilder strBldr;
			// When description XML is present it is loaded as a list of broken-out descriptions
			// and flattened into plain text. Each description contributes its Header, Title and
			// Tag as separate lines, then one Name TAB Value line for every pair it holds. A
			// description with header Glass and a single pair Color and Clear yields the lines
			// Glass, its title, its tag, then Color followed by a tab and Clear.
			if (string.IsNullOrEmpty(this.sLIDescriptionXML) == false)
			{
				List<clsBrokenOutDescription> oBOD = clsBrokenOutDescriptionHelper.LoadSerialization(this.sLIDescriptionXML);
				strBldr = new StringBuilder();
				foreach (clsBrokenOutDescription oBO in oBOD)
				{
					strBldr.AppendLine(oBO.Header);
					strBldr.AppendLine(oBO.Title);
					strBldr.AppendLine(oBO.Tag);
					foreach (clsNameValue oNV in oBO.NameValueList)
					{
						// The name and its value are separated by a single tab, and AppendLine
						// ends the pair with the environment's newline sequence.
						strBldr.Append(oNV.Name + "\t");
						strBldr.AppendLine(oNV.Value);
					}
				}
				myXmlTextWriter.WriteStartElement("DescriptionXMLParsable");
				myXmlTextWriter.WriteString(strBldr.ToString());
				myXmlTextWriter.WriteEndElement();
			}
			else
			{
				myXmlTextWriter.WriteStartElement("DescriptionXMLParsable");
				myXmlTextWriter.WriteString("");
				myXmlTextWriter.WriteEndElement();
			}
			// Markup, margin, multiplier and freight charge are string fields written unchanged,
			// in the same way as the price fields earlier.
			myXmlTextWriter.WriteStartElement("MarkupPct");
			myXmlTextWriter.WriteString(MarkupPct);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("MarkupAmt");
			myXmlTextWriter.WriteString(MarkupAmt);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("GrossMargin");
			myXmlTextWriter.WriteString(GrossMargin);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Multiplier");
			myXmlTextWriter.WriteString(Multiplier);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("FreightCharge");
			myXmlTextWriter.WriteString(FreightCharge);
			myXmlTextWriter.WriteEndElement();
			// FreightPct, LaborCharge and LaborPct take their values from the sLI-prefixed fields,
			// so the element names do not match the field names here.
			myXmlTextWriter.WriteStartElement("FreightPct");
			myXmlTextWriter.WriteString(sLIFreightPct);
			myXmlTextWriter.WriteEndElement();	
			myXmlTextWriter.WriteStartElement("LaborCharge");
			myXmlTextWriter.WriteString(sLILaborAmount);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LaborPct");
			myXmlTextWriter.WriteString(sLILaborPct);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("ExtendedPrice");
			myXmlTextWriter.WriteString(ExtendedPrice);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("DealerExtendedPrice");
			myXmlTextWriter.WriteString(DealerExtendedPrice);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("CustomerPrice");
			myXmlTextWriter.WriteString(CustomerPrice);
			myXmlTextWriter.WriteEndElement();			
			myXmlTextWriter.WriteStartElement("OverrideCustomerPrice");
			myXmlTextWriter.WriteString(OverrideCustomerPrice);
			myXmlTextWriter.WriteEndElement();		
			myXmlTextWriter.WriteStartElement("OverrideDealerPrice");
			myXmlTextWriter.WriteString(OverrideDealerPrice);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("CustomerInstallPrice");
			myXmlTextWriter.WriteString(CustomerInstallPrice);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("CustomerListPrice");
			myXmlTextWriter.WriteString(CustomerListPrice);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("ExtendedPromoSavings");
			myXmlTextWriter.WriteString(ExtendedPromoSavings);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("SavingsPercentage");
			myXmlTextWriter.WriteString(SavingsPercentage);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("CustomerPromoText");
			myXmlTextWriter.WriteString(CustomerPromoText);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("DiscountPrice");
			myXmlTextWriter.WriteString(DiscountPrice);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("TwoStepPrice");
			myXmlTextWriter.WriteString(TwoStepPrice);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("TwoStepExtendedPrice");
			myXmlTextWriter.WriteString(TwoStepExtendedPrice);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("DealerMarkupPct");
			myXmlTextWriter.WriteString(DealerMarkupPct);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("DealerMarkupAmt");
			myXmlTextWriter.WriteString(DealerMarkupAmt);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("DealerFreight");
			myXmlTextWriter.WriteString(DealerFreight);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("DealerHandling");
			myXmlTextWriter.WriteString(DealerHandling);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("DealerPackingCharge");
			myXmlTextWriter.WriteString(DealerPackingCharge);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("DealerMisc");
			myXmlTextWriter.WriteString(DealerMisc);
			myXmlTextWriter.WriteEndElement();
			// Each size is written twice: a display form, then a Raw form taken from a separate
			// field. The Dec-prefixed elements that follow read fields whose names drop that
			// prefix.
			myXmlTextWriter.WriteStartElement("RoughOpening");
			myXmlTextWriter.WriteString(RoughOpening);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("RoughOpeningRaw");
			myXmlTextWriter.WriteString(RoughOpeningRaw);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("FrameSize");
			myXmlTextWriter.WriteString(FrameSize);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("FrameSizeRaw");
			myXmlTextWriter.WriteString(FrameSizeRaw);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("BrickmouldSize");
			myXmlTextWriter.WriteString(BrickmouldSize);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("BrickmouldSizeRaw");
			myXmlTextWriter.WriteString(BrickmouldSizeRaw);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("OverallRO");
			myXmlTextWriter.WriteString(OverallRO);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("OverallRORaw");
			myXmlTextWriter.WriteString(OverallRORaw);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("OverallUnitSize");
			myXmlTextWriter.WriteString(OverallUnitSize);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("OverallUnitSizeRaw");
			myXmlTextWriter.WriteString(OverallUnitSizeRaw);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("DecTipToTipType");
			myXmlTextWriter.WriteString(TipToTiptype);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("DecRoughOpeningWidth");
			myXmlTextWriter.WriteString(RoughOpeningWidth);
			myXmlTextWriter.WriteEndElement();	
			myXmlTextWriter.WriteStartElement("DecRoughOpeningHeight");
			myXmlTextWriter.WriteString(RoughOpeningHeight);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("DecBrickmouldHeight");
			myXmlTextWriter.WriteString(BrickmouldHeight);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("DecBrickmouldWidth");
			myXmlTextWriter.WriteString(BrickmouldWidth);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("DecMasonryWidth");
			myXmlTextWriter.WriteString(MasonryWidth);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("DecMasonryHeight");
			myXmlTextWriter.WriteString(MasonryHeight);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("UValue");
			myXmlTextWriter.WriteString(UValue);
			myXmlTextWriter.WriteEndElement();		
			myXmlTextWriter.WriteStartElement("ShippingVolume");
			myXmlTextWriter.WriteString(ShippingVolume);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("PlannedShipDate");
			myXmlTextWriter.WriteString(PlannedShipDate);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("DPRating");
			myXmlTextWriter.WriteString(DPRating);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("DPNegative");
			myXmlTextWriter.WriteString(DPNegative);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("DPPositve");
			myXmlTextWriter.WriteString(DPPositive);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("UOM");
			myXmlTextWriter.WriteString(UOM);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("PKNotes");
			myXmlTextWriter.WriteString(PKNotes);
			myXmlTextWriter.WriteEndElement();
			// The flag is converted with bool.ToString, so the element holds True or False.
			myXmlTextWriter.WriteStartElement("SpecialOrderUnit");
			myXmlTextWriter.WriteString(m_bSpecialOrderUnit.ToString());
			myXmlTextWriter.WriteEndElement();
			// LINotes is written raw, like DescriptionXML, so it must already be well-formed
			// markup and is not escaped.
			myXmlTextWriter.WriteStartElement("LINotes");
			myXmlTextWriter.WriteRaw(LINotes);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LIWeight");
			myXmlTextWriter.WriteString(LIWeight);
			myXmlTextWriter.WriteEndElement();				
			myXmlTextWriter.WriteStartElement("PackageNumber");
			myXmlTextWriter.WriteString(PackageNumber);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("PackageName");
			myXmlTextWriter.WriteString(PackageName);
			myXmlTextWriter.WriteEndElement();

			// This block depends only on the configuration flag. With the flag on, an
			// AppliedCustomerPromotions element is written even when the list is null, and it is
			// then empty. With the flag off, no such element appears at all.
			if (m_oAppConfig.ShowPromotionalCustomerPricing == true)
			{
				myXmlTextWriter.WriteStartElement("AppliedCustomerPromotions");
				if (AppliedCustomerPromotionsList != null)
				{
					int i = 1;

					foreach (AppliedCustomerPromotion _appliedCustomerPromotion in AppliedCustomerPromotionsList)
					{
						// Each applied promotion becomes one AppliedCustomerPromotion element
						// holding its description, start date, end date and savings, in that
						// order.
						myXmlTextWriter.WriteStartElement("AppliedCustomerPromotion", null);
						myXmlTextWriter.WriteStartElement("description", null);
						myXmlTextWriter.WriteString(_appliedCustomerPromotion.Description);
						myXmlTextWriter.WriteEndElement();
						myXmlTextWriter.WriteStartElement("startdate", null);
						myXmlTextWriter.WriteString(_appliedCustomerPromotion.StartDate.ToShortDateString());
						myXmlTextWriter.WriteEndElement();
						myXmlTextWriter.WriteStartElement("enddate", null);
						// An end date equal to the small-date-time maximum is treated as having no
						// end, and the enddate element is left empty. Other dates, like the start
						// date, use the current culture's short date format.
						if (_appliedCustomerPromotion.EndDate != _appliedCustomerPromotion.EndDate.MaxValueForSmallDateTime())
						{
							myXmlTextWriter.WriteString(_appliedCustomerPromotion.EndDate.ToShortDateString());
						}
						myXmlTextWriter.WriteEndElement();
						myXmlTextWriter.WriteStartElement("savings", null);
						// Savings is written through ToString with the current culture, with no
						// currency formatting.
						myXmlTextWriter.WriteString(_appliedCustomerPromotion.Savings.ToString());
						myXmlTextWriter.WriteEndElement();
						myXmlTextWriter.WriteEndElement();
						i++;
					}
				}
				myXmlTextWriter.WriteEndElement();
			}

			// One TieredPromotionalText element is written for each tiered supplementary-discount
			// promotion with a nonzero value, so a line item can hold several. The list price must
			// be positive before it is used as the divisor below.
			if (!m_oAppConfig.AdditionalUnitPromotionalTextIsNullOrEmpty() && AppliedCustomerPromotionsList != null)
			{
				foreach (var _appliedCustomerPromotion in AppliedCustomerPromotionsList)
				{
					if (_appliedCustomerPromotion.IsTieredPromotion && _appliedCustomerPromotion.TieredDiscountType == TieredDiscountTypes.SupplementaryDiscount && _appliedCustomerPromotion.TieredDiscountValue != 0 && oLI.CustomerListPrice > 0)
					{
						// The extra units are the share of the quantity covered by the price
						// reduction. Quantity 10, list price 100 and customer price 80 give 10 ×
						// 20 / 100 = 2. Convert.ToInt32 rounds to the nearest whole number with
						// halves going to the even neighbour, so 2.5 becomes 2 and 3.5 becomes 4.
						var extraUnits = Convert.ToInt32(oLI.Quantity * (oLI.CustomerListPrice - oLI.CustomerPrice) / oLI.CustomerListPrice);
						// The configured text is built from the unit count. The count depends only
						// on the line, so every qualifying promotion gets the same text.
						var tieredPromoText = m_oAppConfig.AdditionalUnitPromotionalText(extraUnits);
						myXmlTextWriter.WriteStartElement("TieredPromotionalText");
						myXmlTextWriter.WriteString(tieredPromoText);
						myXmlTextWriter.WriteEndElement();
					}
				}
			}

			myXmlTextWriter.WriteStartElement("IsTieredPromotionApplied");
			// A null AppliedCustomerPromotionsList is written as False.
			myXmlTextWriter.WriteString((AppliedCustomerPromotionsList != null && AppliedCustomerPromotionsList.Any(appliedCustomerPromotion => appliedCustomerPromotion.IsTieredPromotion)).ToString());
			myXmlTextWriter.WriteEndElement();

			// Write out Drawing Primes.
			if (this.bIncludeDrawingPrimes == true && oLI.SerializedDrawingPrimes != null)
			{
				// Drawing primes are written only when the include flag is set and serialized
				// prime data exists. The stream is converted into prime containers, and each
				// container's own serialization goes in raw inside a child element. Entries that
				// are not PrimeContainer objects are skipped, and a null conversion result leaves
				// the outer element empty.
				myXmlTextWriter.WriteStartElement("PrimeContainers");
				PrimeConverter oPrimeConverter = new PrimeConverter();
				ArrayList alPrimeContainers = oPrimeConverter.ConvertStreamToPrimes(oLI.SerializedDrawingPrimes);
				if (alPrimeContainers != null)
				{
					foreach (object o in alPrimeContainers)
					{
						PrimeContainer oPrimeContainer = o as PrimeContainer;
						if (oPrimeContainer != null)
						{
							myXmlTextWriter.WriteStartElement("PrimeContainers");
							myXmlTextWriter.WriteRaw(oPrimeContainer.GetSerialization());
							myXmlTextWriter.WriteEndElement();
						}
					}
				}
				myXmlTextWriter.WriteEndElement();
			}
			//write out our custom extra fields
			if (ExtraFields != null)
			{
				// Each extra field takes exactly one of four paths, tested in order: names
				// containing XML, raw fields, custom extra fields, then everything else. The order
				// matters, because a name containing XML never reaches the raw or custom checks.
				foreach (clsNameValue oNV in ExtraFields)
				{
					if (oNV.Name.IndexOf("XML") != -1)
					{
						// The element name loses its spaces and every XML occurrence before
						// sanitizing. A field named Line Item XML therefore becomes an element
						// LineItem, and its value is copied into it raw, without escaping.
						string sXMLElementName = oNV.Name.Replace(" ", "").Replace("XML", "");
						sXMLElementName = XmlUtilities.SanitizeXMLElementName(sXMLElementName);
						myXmlTextWriter.WriteStartElement(sXMLElementName);
						myXmlTextWriter.WriteRaw(oNV.Value);
						myXmlTextWriter.WriteEndElement();
					}
					// Special case for write out a raw field
					else if (ShouldWriteRawExtraField(oNV))
					{
						// Unlike the XML path, the field name is used as is, without sanitizing,
						// so ShouldWriteRawExtraField has to accept only names that are valid XML
						// element names.
						myXmlTextWriter.WriteStartElement(oNV.Name);
						myXmlTextWriter.WriteRaw(oNV.Value);
						myXmlTextWriter.WriteEndElement();
					}
					else if (IsCustomExtraField(oNV.Name))
					{
                        // Custom extra fields expand their value into elements through
                        // WriteCustomExtraFields; no wrapping element is opened for them here.
                        WriteCustomExtraFields(myXmlTextWriter, oNV.Value);
                    }
					else
					{
						// Extra Fields need to use a fail safe sanitation to prevent a report from breaking.
						bool bIsMeasurmentRaw = false;
						// NodeName and NodeValue are instance fields reset for every plain extra
						// field, so after the loop they hold the last such field.
						this.NodeName = XmlUtilities.SanitizeXMLElementName(oNV.Name);
						this.NodeValue = oNV.Value;
						string oldNodeValue = this.NodeValue; //the backup in case ConvertMeasurement returns null
						// Conversion happens only when the configuration exists and lists the
						// sanitized node name. In every other case the value stays as read, and
						// the else branches assign the backup value, which leaves NodeValue
						// unchanged.
						if ((this.m_oAppConfig != null) && (this.m_oAppConfig.BaseInvoiceCreatorConfig!=null))
						{
							if (this.m_oAppConfig.BaseInvoiceCreatorConfig.ConvertMeasurementList.Contains(this.NodeName))
							{
								// When a measurement is converted, the converted text goes into
								// the element and the original into a second element whose name
								// adds a Raw suffix. For a listed field Width, the output is Width
								// with the converted value, followed by WidthRaw with the stored
								// value.
								this.NodeValue = this.MeasurementConversion(this.NodeValue);
								bIsMeasurmentRaw = true;
							}
							else
							{
								this.NodeValue = oldNodeValue;
							}
						}
						else
						{
							this.NodeValue = oldNodeValue;
						}
						myXmlTextWriter.WriteStartElement(this.NodeName);
						myXmlTextWriter.WriteString(this.NodeValue);
						myXmlTextWriter.WriteEndElement();
						if (bIsMeasurmentRaw == true)
						{
							myXmlTextWriter.WriteStartElement(this.NodeName + "Raw");
							myXmlTextWriter.WriteString(oldNodeValue);
							myXmlTextWriter.WriteEndElement();
						}
					}
				}
			}

			// CustomFieldCollection is written unconditionally; with a null or empty CustomFields
			// it has no children. Each name-value list becomes one CustomField element.
			myXmlTextWriter.WriteStartElement("CustomFieldCollection");
			if (CustomFields != null)
			{
				foreach (clsNameValueList nvl in CustomFields)
				{
					myXmlTextWriter.WriteStartElement("CustomField");
					foreach (clsNameValue nv in nvl)
					{
						// Names are cleaned in place on the list entries: spaces are removed, and
						// slash, less-than and greater-than become underscores before the usual
						// sanitizing, so Frame/Size becomes Frame_Size. Because the entries
						// themselves are modified, the cleaned names remain in CustomFields after
						// this call.
						nv.Name = nv.Name.Replace(" ", "");
						nv.Name = nv.Name.Replace("/", "_");
						nv.Name = nv.Name.Replace("<", "_");
						nv.Name = nv.Name.Replace(">", "_");
						myXmlTextWriter.WriteStartElement(XmlUtilities.SanitizeXMLElementName(nv.Name));
						myXmlTextWriter.WriteString(nv.Value);
						myXmlTextWriter.WriteEndElement();
					}
					myXmlTextWriter.WriteEndElement();
				}
			}
			myXmlTextWriter.WriteEndElement();
            
            // When the pricing totals hold discount totals for this line's ID, that object
            // serializes itself straight to the underlying writer. The totals land as children of
            // LineItem and bypass the wrapper.
            if (m_oPricingTotals.QuoteDiscountTotals.ContainsKey(oLI.LineItemID))
			{
                m_oPricingTotals.QuoteDiscountTotals[oLI.LineItemID].GetSerialization(myXmlTextWriter.GetWriter());
			}

            // Price mods arrive precomputed in PriceModsCalc with their values already as strings.
            // The matching PriceModParsable text is supplied ready-made as well, unlike the
            // discount, cost and warranty text, which is rebuilt below.
            myXmlTextWriter.WriteStartElement("PriceMods");
			foreach (PriceModCalculated oPriceMod in this.PriceModsCalc)
			{
				myXmlTextWriter.WriteStartElement("PriceMod");
				myXmlTextWriter.WriteStartElement("PRICEName");
				myXmlTextWriter.WriteString(oPriceMod.Name);
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("PRICEValue");
				myXmlTextWriter.WriteString(oPriceMod.Price);
				myXmlTextWriter.WriteEndElement();				
				myXmlTextWriter.WriteStartElement("CPRICEValue");
				myXmlTextWriter.WriteString(oPriceMod.CPrice);
				myXmlTextWriter.WriteEndElement();				
				myXmlTextWriter.WriteStartElement("DPRICEValue");
				myXmlTextWriter.WriteString(oPriceMod.DPrice);
				myXmlTextWriter.WriteEndElement();	
				myXmlTextWriter.WriteElementString("Override", oPriceMod.Override);
				myXmlTextWriter.WriteElementString("Custom", oPriceMod.Custom);
				myXmlTextWriter.WriteStartElement("PRICEDisplayName");
				myXmlTextWriter.WriteString(oPriceMod.DisplayName);
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("CustomerPrice");
				myXmlTextWriter.WriteString(oPriceMod.CustomerPrice);
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteEndElement();
			}
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("PriceModsParsable");		
			myXmlTextWriter.WriteString(this.PriceModParsable);
			myXmlTextWriter.WriteEndElement();
			// Write out Discount Mods
			this.DiscountModParsable = string.Empty;
			// DiscountModParsable was cleared just above and is rebuilt in the loop below, so it
			// reflects only this line's discount mods.
			myXmlTextWriter.WriteStartElement("DiscountMods");
			// With no discount mods, a single placeholder named None with the value $0.00 is
			// written, so the DiscountMods element still has one entry.
			if (this.DiscountMods.Count <= 0)
			{
				myXmlTextWriter.WriteStartElement("DiscountMod");
				myXmlTextWriter.WriteStartElement("DISName");
				myXmlTextWriter.WriteString("None");
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("DISValue");
				myXmlTextWriter.WriteString("$0.00");
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteElementString("Override", bool.FalseString);
				myXmlTextWriter.WriteElementString("Custom", bool.FalseString);
				myXmlTextWriter.WriteEndElement();
			}
			// When mods exist the placeholder is skipped. Each mod is written with its name,
			// value, Override, Custom, display name and, where found, a promotion name.
			foreach (clsNameValueVisible nv in this.DiscountMods)
			{
				myXmlTextWriter.WriteStartElement("DiscountMod");
				myXmlTextWriter.WriteStartElement("DISName");
				myXmlTextWriter.WriteString(nv.Name);
				myXmlTextWriter.WriteEndElement();
				// Each discount mod adds one line to the parsable text: the name padded to 30
				// characters, the value rounded to two decimals, Override, Custom, then the
				// display name padded to 30. The fields are tab-separated and the line ends with a
				// newline. A value of 3.14159 appears in the text as 3.14.
				this.DiscountModParsable = this.DiscountModParsable + nv.Name.PadRight(30) + "\t";
				myXmlTextWriter.WriteStartElement("DISValue");
				myXmlTextWriter.WriteString(nv.Value);
				myXmlTextWriter.WriteEndElement();
				this.DiscountModParsable = this.DiscountModParsable + Math.Round(Convert.ToDouble(nv.Value), 2) + "\t";
				myXmlTextWriter.WriteElementString("Override", nv.Override.ToString());
				this.DiscountModParsable = this.DiscountModParsable + nv.Override + "\t";
				myXmlTextWriter.WriteElementString("Custom", nv.Custom.ToString());
				this.DiscountModParsable = this.DiscountModParsable + nv.Custom + "\t";
				myXmlTextWriter.WriteStartElement("DISDisplayName");
				myXmlTextWriter.WriteString(nv.DisplayName);
				myXmlTextWriter.WriteEndElement();
				this.DiscountModParsable = this.DiscountModParsable + nv.DisplayName.PadRight(30) + "\n";

				// Only mods tied to a promotion, meaning a positive PromotionID, look up a
				// promotion name. The line item master's brand is searched among all brands once
				// per call, and when there is no match the empty string is used as the cache key.
				if (nv.PromotionID > 0)
				{
					if (northridgeManufacturerName == null)
					{
                        CPBrand oCPBrand = m_alAllBrands.FirstOrDefault(cpb => cpb.BrandID == oLIM.BrandID);
						northridgeManufacturerName = oCPBrand != null ? oCPBrand.PKVendorBackendName : string.Empty;
					}

					if (northridgeManufacturerName != null)
					{
						// The promotion cache is indexed by the backend name and searched for the
						// mod's promotion ID. A PromotionName element is added only when a
						// matching promotion is found.
						Promotion oProm = m_oPromotionCache[northridgeManufacturerName].Find(p => p.ID == nv.PromotionID);
						if (oProm != null)
						{
							myXmlTextWriter.WriteStartElement("PromotionName");
							myXmlTextWriter.WriteString(oProm.Name);
							myXmlTextWriter.WriteEndElement();
						}
					}
				}

				myXmlTextWriter.WriteEndElement();
			}
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("DiscountModsParsable");
			myXmlTextWriter.WriteString(this.DiscountModParsable);
			myXmlTextWriter.WriteEndElement();
			// CostModsParsable is rebuilt from empty for this line, and it stays empty whenever
			// costs are hidden.
			this.CostModsParsable = string.Empty;
			myXmlTextWriter.WriteStartElement("CostMods");
			// A single placeholder cost mod is written when the line has no cost mods or when
			// costs are hidden. With costs shown it carries the manufacturer cost; with costs
			// hidden it carries 0, so the hidden cost never reaches the XML.
			if ((oLI.CostMods.Count <= 0) || (this.m_bShowCost == false))
			{

				myXmlTextWriter.WriteStartElement("CostMod");
				myXmlTextWriter.WriteStartElement("PRICEName");
				myXmlTextWriter.WriteString("None");
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("PRICEItemNumber");
				myXmlTextWriter.WriteString("None");
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("PRICEQuantity");
				myXmlTextWriter.WriteString("1");
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("PRICEValue");
				if (this.m_bShowCost == true)
				{
					// The c format uses the current culture's currency symbol and grouping, so
					// 1234.5 under a US culture is written as $1,234.50.
					myXmlTextWriter.WriteString(oLI.ManufacturerCost.ToString("c"));
				}
				else
				{
					myXmlTextWriter.WriteString("0");
				}
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteElementString("Override", bool.FalseString);
				myXmlTextWriter.WriteElementString("Custom", bool.FalseString);
				myXmlTextWriter.WriteEndElement();
			}
			// Real cost mods are written only when costs are shown. Each one adds its name, value,
			// item number, quantity, Override and Custom to the parsable text, separated by tabs
			// and ended with a newline.
			if (this.m_bShowCost)
			{
				foreach (clsNameValueVisible nv in this.CostMods)
				{
					myXmlTextWriter.WriteStartElement("CostMod");
					myXmlTextWriter.WriteStartElement("PRICEName");
					myXmlTextWriter.WriteString(nv.Name);
					myXmlTextWriter.WriteEndElement();
					this.CostModsParsable = this.CostModsParsable + nv.Name + "\t";
					myXmlTextWriter.WriteStartElement("PRICEValue");
					myXmlTextWriter.WriteString(nv.Value);
					myXmlTextWriter.WriteEndElement();
					this.CostModsParsable = this.CostModsParsable + nv.Value + "\t";
					myXmlTextWriter.WriteStartElement("PRICEItemNumber");
					myXmlTextWriter.WriteString(nv.ModItemNumber);
					myXmlTextWriter.WriteEndElement();
					this.CostModsParsable = this.CostModsParsable + nv.ModItemNumber + "\t";
					myXmlTextWriter.WriteStartElement("PRICEQuantity");
					myXmlTextWriter.WriteString(nv.ModQuantity.ToString());
					myXmlTextWriter.WriteEndElement();
					this.CostModsParsable = this.CostModsParsable + nv.ModQuantity + "\t";
					myXmlTextWriter.WriteElementString("Override", nv.Override.ToString());
					this.CostModsParsable = this.CostModsParsable + nv.Override + "\t";
					myXmlTextWriter.WriteElementString("Custom", nv.Custom.ToString());
					this.CostModsParsable = this.CostModsParsable + nv.Custom + "\n";
					myXmlTextWriter.WriteEndElement();
				}
			}
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("CostModsParsable");
			myXmlTextWriter.WriteString(this.CostModsParsable);
			myXmlTextWriter.WriteEndElement();
			// WarrantiesParsable is rebuilt from empty. Each warranty adds a fixed run of eleven
			// tab-terminated fields: ID, name, length ID, length, start, stop, status, payable,
			// notes, expiration and code. The word null stands in for any missing value. No line
			// break separates one warranty from the next, so a warranty's fields are found by
			// position.
			this.WarrantiesParsable = string.Empty;
			myXmlTextWriter.WriteStartElement("Warranties");
			if (LineItemWarranties != null)
			{
				foreach (LineItemWarranty warranty in LineItemWarranties)
				{
					myXmlTextWriter.WriteStartElement("Warranty");
					myXmlTextWriter.WriteStartElement("WarrantyID");
					myXmlTextWriter.WriteString(warranty.WarrantyID.ToString());
					myXmlTextWriter.WriteEndElement();
					this.WarrantiesParsable = this.WarrantiesParsable + warranty.WarrantyID + "\t";

					if (Warranties != null)
					{
						// The name comes from the Warranties catalogue, matched by ID. Without a
						// catalogue or a match, no Name element is written, but null still fills
						// the text slot so the later positions stay aligned.
						Warranty thisWarranty = Warranties.Find(wty => wty.ID == warranty.WarrantyID);
						if (thisWarranty != null)
						{
							myXmlTextWriter.WriteStartElement("Name");
							myXmlTextWriter.WriteString(thisWarranty.Name);
							myXmlTextWriter.WriteEndElement();
							this.WarrantiesParsable = this.WarrantiesParsable + thisWarranty.Name + "\t";
						}
						else
						{
							this.WarrantiesParsable = this.WarrantiesParsable + "null\t";
						}
					}
					else
					{
						this.WarrantiesParsable = this.WarrantiesParsable + "null\t";
					}

					myXmlTextWriter.WriteStartElement("WarrantyLengthID");
					myXmlTextWriter.WriteString(warranty.WarrantyLengthID.ToString());
					myXmlTextWriter.WriteEndElement();
					this.WarrantiesParsable = this.WarrantiesParsable + warranty.WarrantyLengthID + "\t";

					// Length, start and stop come from the WarrantyLengths list. When the list is
					// missing or has no match, none of the three elements is written and three
					// null slots keep the text aligned.
					if (WarrantyLengths != null)
					{
						WarrantyLength thisWarrantyLength = WarrantyLengths.Find(temp => temp.WarrantyID == warranty.WarrantyLengthID);
						if (thisWarrantyLength != null)
						{
							myXmlTextWriter.WriteStartElement("Length");
							myXmlTextWriter.WriteString(thisWarrantyLength.Length.ToString());
							myXmlTextWriter.WriteEndElement();
							this.WarrantiesParsable = this.WarrantiesParsable + thisWarrantyLength.Length + "\t";

							myXmlTextWriter.WriteStartElement("StartDate");
							myXmlTextWriter.WriteString(thisWarrantyLength.StartDate.ToShortDateString());
							myXmlTextWriter.WriteEndElement();
							this.WarrantiesParsable = this.WarrantiesParsable + thisWarrantyLength.StartDate.ToShortDateString() + "\t";

							myXmlTextWriter.WriteStartElement("StopDate");
							myXmlTextWriter.WriteString(thisWarrantyLength.StopDate.ToShortDateString());
							myXmlTextWriter.WriteEndElement();
							this.WarrantiesParsable = this.WarrantiesParsable + thisWarrantyLength.StopDate.ToShortDateString() + "\t";
						}
						else
						{
							this.WarrantiesParsable = this.WarrantiesParsable + "null\t";
							this.WarrantiesParsable = this.WarrantiesParsable + "null\t";
							this.WarrantiesParsable = this.WarrantiesParsable + "null\t";
						}
					}
					else
					{
						this.WarrantiesParsable = this.WarrantiesParsable + "null\t";
						this.WarrantiesParsable = this.WarrantiesParsable + "null\t";
						this.WarrantiesParsable = this.WarrantiesParsable + "null\t";
					}

					myXmlTextWriter.WriteStartElement("Status");
					myXmlTextWriter.WriteString(warranty.Status.ToString());
					myXmlTextWriter.WriteEndElement();
					this.WarrantiesParsable = this.WarrantiesParsable + warranty.Status + "\t";

					myXmlTextWriter.WriteStartElement("Payable");
					myXmlTextWriter.WriteString(warranty.Payable.ToString());
					myXmlTextWriter.WriteEndElement();
					this.WarrantiesParsable = this.WarrantiesParsable + warranty.Payable + "\t";

					if (string.IsNullOrEmpty(warranty.Notes) == false)
					{
						myXmlTextWriter.WriteStartElement("Notes");
						myXmlTextWriter.WriteString(warranty.Notes);
						myXmlTextWriter.WriteEndElement();
						this.WarrantiesParsable = this.WarrantiesParsable + warranty.Notes + "\t";
					}
					else
					{
						this.WarrantiesParsable = this.WarrantiesParsable + "null\t";
					}

					// An expiration equal to DateTime.MinValue is treated as unset: the element is
					// omitted and null goes into the text instead.
					if (warranty.ExpirationDate != DateTime.MinValue)
					{
						myXmlTextWriter.WriteStartElement("ExpirationDate");
						myXmlTextWriter.WriteString(warranty.ExpirationDate.ToShortDateString());
						myXmlTextWriter.WriteEndElement();
						this.WarrantiesParsable = this.WarrantiesParsable + warranty.ExpirationDate.ToShortDateString() + "\t";
					}
					else
					{
						this.WarrantiesParsable = this.WarrantiesParsable + "null\t";
					}

					if (string.IsNullOrEmpty(warranty.Code) == false)
					{
						myXmlTextWriter.WriteStartElement("Code");
						myXmlTextWriter.WriteString(warranty.Code);
						myXmlTextWriter.WriteEndElement();
						this.WarrantiesParsable = this.WarrantiesParsable + warranty.Code + "\t";
					}
					else
					{
						this.WarrantiesParsable = this.WarrantiesParsable + "null\t";
					}

					myXmlTextWriter.WriteEndElement();
				}
			}
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("WarrantiesParsable");
			myXmlTextWriter.WriteString(this.WarrantiesParsable);
			myXmlTextWriter.WriteEndElement();
			// LineItemCostData is written unconditionally; it has content only when the line has
			// cost information.
			myXmlTextWriter.WriteStartElement("LineItemCostData");
			if (oLI.CostInformation != null)
			{
				decimal iTotalOrderCost = default(decimal);
				decimal iTotalActualCost = default(decimal);
				// Both dates are read once, before the windows are walked, and they are written
				// after the totals at the end of the block.
				DateTime dtOrderDate = oLI.CostInformation.GetOrderDate();
				DateTime dtCostDate = oLI.CostInformation.GetCostDate();
				// Cost information is enumerated as pairs keyed by GUID, with one window per pair.
				// Order and current costs are summed over each window's assemblies and then across
				// windows. Assemblies with order costs of 10 and 15 give a window order total of
				// 25, and windows totalling 25 and 40 give a line total of 65.
				foreach (KeyValuePair<Guid, MultiLevelBOMFlat> kvpWindow in oLI.CostInformation)
				{
					myXmlTextWriter.WriteStartElement("Window");
					myXmlTextWriter.WriteStartElement("WindowID");
					myXmlTextWriter.WriteString(kvpWindow.Value.WindowID.ToString());
					myXmlTextWriter.WriteEndElement();
					decimal iWindowTotalOrderCost = default(decimal);
					decimal iWindowTotalActualCost = default(decimal);
					foreach (MultilevelBomWithCostForOutput mlBom in kvpWindow.Value.MultilevelBoms)
					{
						myXmlTextWriter.WriteStartElement("Assembly");
						myXmlTextWriter.WriteStartElement("Name");
						myXmlTextWriter.WriteString(mlBom.BOMName);
						myXmlTextWriter.WriteEndElement();
						myXmlTextWriter.WriteStartElement("TotalCurrentCost");
						myXmlTextWriter.WriteString(mlBom.PartCost.TotalCurrentCost.ToString());
						myXmlTextWriter.WriteEndElement();
						myXmlTextWriter.WriteStartElement("TotalOrderCost");
						myXmlTextWriter.WriteString(mlBom.PartCost.TotalOrderCost.ToString());
						myXmlTextWriter.WriteEndElement();
						iWindowTotalOrderCost += mlBom.PartCost.TotalOrderCost;
						iWindowTotalActualCost += mlBom.PartCost.TotalCurrentCost;
						myXmlTextWriter.WriteStartElement("Parts");
						foreach (PartCost part in mlBom.PartCost.Parts)
						{
							myXmlTextWriter.WriteStartElement("Part");
							myXmlTextWriter.WriteStartElement("Code");
							myXmlTextWriter.WriteString(part.PartCode);
							myXmlTextWriter.WriteEndElement();
							myXmlTextWriter.WriteStartElement("Description");
							myXmlTextWriter.WriteString(part.Description);
							myXmlTextWriter.WriteEndElement();
							myXmlTextWriter.WriteStartElement("UOM");
							myXmlTextWriter.WriteString(part.UOM);
							myXmlTextWriter.WriteEndElement();
							myXmlTextWriter.WriteStartElement("Quantity");
							myXmlTextWriter.WriteString(part.PartQuantity.ToString());
							myXmlTextWriter.WriteEndElement();
							myXmlTextWriter.WriteStartElement("CurrentCost");
							myXmlTextWriter.WriteString(part.CurrentCost.ToString());
							myXmlTextWriter.WriteEndElement();
							myXmlTextWriter.WriteStartElement("OrderCost");
							myXmlTextWriter.WriteString(part.OrderCost.ToString());
							myXmlTextWriter.WriteEndElement();
							myXmlTextWriter.WriteEndElement();
						}
						myXmlTextWriter.WriteEndElement();
						myXmlTextWriter.WriteEndElement();
					}
					// The window totals are added to the line totals before they are written, so
					// each window's figures appear inside its own Window element.
					iTotalOrderCost = iTotalOrderCost + iWindowTotalOrderCost;
					iTotalActualCost = iTotalActualCost + iWindowTotalActualCost;
					myXmlTextWriter.WriteStartElement("TotalWindowCurrentCost");
					myXmlTextWriter.WriteString(iWindowTotalActualCost.ToString());
					myXmlTextWriter.WriteEndElement();
					myXmlTextWriter.WriteStartElement("TotalWindowOrderCost");
					myXmlTextWriter.WriteString(iWindowTotalOrderCost.ToString());
					myXmlTextWriter.WriteEndElement();
					myXmlTextWriter.WriteEndElement();
				}
				// The line totals and the two dates follow all Window elements, as the last
				// children of LineItemCostData.
				myXmlTextWriter.WriteStartElement("TotalCurrentCost");
				myXmlTextWriter.WriteString(iTotalActualCost.ToString());
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("TotalOrderCost");
				myXmlTextWriter.WriteString(iTotalOrderCost.ToString());
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("OrderDate");
				myXmlTextWriter.WriteString(dtOrderDate.ToShortDateString());
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("CostDate");
				myXmlTextWriter.WriteString(dtCostDate.ToShortDateString());
				myXmlTextWriter.WriteEndElement();
			}
			myXmlTextWriter.WriteEndElement();
			// Window data is derived from oLI.ExtraData. Each dictionary becomes one Window
			// element whose keys are used as element names, so every key must be a valid XML name.
			List<Dictionary<string, string>> dictionarylist = this.GetWindowDataForReports(oLI.ExtraData);
			// Hack because many reports expect the windows element to exist
			myXmlTextWriter.WriteStartElement("Windows");
			if (dictionarylist.Count > 0)
			{
				foreach (Dictionary<string, string> dictionary in dictionarylist)
				{
					myXmlTextWriter.WriteStartElement("Window");
					foreach (string key in dictionary.Keys)
					{
						string val = dictionary[key];
						myXmlTextWriter.WriteStartElement(key);
						// An empty value writes no text, so its element closes with no content.
						if (val.Length > 0)
						{
							myXmlTextWriter.WriteString(val);
						}
						myXmlTextWriter.WriteEndElement();
					}
					// Close our Window Tag
					myXmlTextWriter.WriteEndElement();
				}
			}
			else
			{
				// Write out an empty window with all values blank
				myXmlTextWriter.WriteStartElement("Window");
				myXmlTextWriter.WriteStartElement("ID");
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("ProductCode");
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("ProductLine");
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("WarehouseLocation");
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("WID");
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteEndElement();
			}
			// Close the Windows element
			myXmlTextWriter.WriteEndElement();
			//write out our simply configured limitation
			myXmlTextWriter.WriteRaw(Limitations);
			//write out our Line Specific Extra Fields
			for (int i = 0; i < LIExtraFields.Count; i++)
			{
				// Limitations has just been written raw, straight into LineItem with no wrapping
				// element, so it must be a well-formed fragment. The line extra fields are
				// numbered from 1, so index 0 becomes LIExtraField1.
				myXmlTextWriter.WriteStartElement("LIExtraField" + (i + 1));
				myXmlTextWriter.WriteString(LIExtraFields[i]);
				myXmlTextWriter.WriteEndElement();
			}
			// Padding runs up to LIExtraField10. With three values, LIExtraField1 to LIExtraField3
			// carry them and LIExtraField4 to LIExtraField10 are empty. With ten or more values no
			// padding is added, and numbering continues past 10.
			for (int i = LIExtraFields.Count; i < 10; i++)
			{
				myXmlTextWriter.WriteStartElement("LIExtraField" + (i + 1));
				myXmlTextWriter.WriteString("");
				myXmlTextWriter.WriteEndElement();
			}
			// LIField1 to LIField20 are written in fixed order from twenty separate fields, one
			// element each.
			myXmlTextWriter.WriteStartElement("LIField1");
			myXmlTextWriter.WriteString(LIField1);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LIField2");
			myXmlTextWriter.WriteString(LIField2);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LIField3");
			myXmlTextWriter.WriteString(LIField3);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LIField4");
			myXmlTextWriter.WriteString(LIField4);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LIField5");
			myXmlTextWriter.WriteString(LIField5);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LIField6");
			myXmlTextWriter.WriteString(LIField6);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LIField7");
			myXmlTextWriter.WriteString(LIField7);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LIField8");
			myXmlTextWriter.WriteString(LIField8);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LIField9");
			myXmlTextWriter.WriteString(LIField9);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LIField10");
			myXmlTextWriter.WriteString(LIField10);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LIField11");
			myXmlTextWriter.WriteString(LIField11);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LIField12");
			myXmlTextWriter.WriteString(LIField12);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LIField13");
			myXmlTextWriter.WriteString(LIField13);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LIField14");
			myXmlTextWriter.WriteString(LIField14);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LIField15");
			myXmlTextWriter.WriteString(LIField15);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LIField16");
			myXmlTextWriter.WriteString(LIField16);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LIField17");
			myXmlTextWriter.WriteString(LIField17);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LIField18");
			myXmlTextWriter.WriteString(LIField18);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LIField19");
			myXmlTextWriter.WriteString(LIField19);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("LIField20");
			myXmlTextWriter.WriteString(LIField20);
			myXmlTextWriter.WriteEndElement();
			// LIFieldXML is written raw inside its element and must be well-formed markup.
			myXmlTextWriter.WriteStartElement("LIFieldXML");
			myXmlTextWriter.WriteRaw(LIFieldXML);
			myXmlTextWriter.WriteEndElement();
			myXmlTextWriter.WriteStartElement("Backorder");
			myXmlTextWriter.WriteString(sLIBackorder);
			myXmlTextWriter.WriteEndElement();
			
			// Write out any Custom Fields
			myXmlTextWriter.WriteStartElement("LICustomDataXML");
			// WriteCustomLineItemFields writes to the underlying writer, between a start and an
			// end issued through the wrapper. It receives the same quote, master, line and parent
			// ID as this method.
			WriteCustomLineItemFields(myXmlTextWriter.GetWriter(), QuoteData, oLIM, oLI, ParentLineItemID);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIAdditionalDrawings");
			// The LIAdditionalDrawings element is written even when there are no drawings. Each
			// drawing carries its name, its image as base64 text and its Windows string.
			if (LIAdditionalDrawings != null)
			{
				foreach (InvoiceDrawing oDrawing in LIAdditionalDrawings)
				{
					myXmlTextWriter.WriteStartElement("LIAdditionalDrawing");
					myXmlTextWriter.WriteStartElement("DrawingName");
					myXmlTextWriter.WriteString(oDrawing.Name);
					myXmlTextWriter.WriteEndElement();
					myXmlTextWriter.WriteStartElement("B64Drawing");
					myXmlTextWriter.WriteString(oDrawing.DrawingAsB64edByteArray);
					myXmlTextWriter.WriteEndElement();
					myXmlTextWriter.WriteStartElement("Windows");
					myXmlTextWriter.WriteString(oDrawing.Windows);					
					myXmlTextWriter.WriteEndElement();
					myXmlTextWriter.WriteEndElement();
				}
			}
			myXmlTextWriter.WriteEndElement();

			// The cancelled flag is written with bool.ToString, giving True or False.
			myXmlTextWriter.WriteStartElement("Canceled");
			myXmlTextWriter.WriteString(LineItemCancelled.ToString());
			myXmlTextWriter.WriteEndElement();

			// Write LineItemInstallLineModifications
			if (oLI.Installable == CommonLibrary.Quotation.Installable.Yes && m_oLineItemInstallLineModifications != null)
			{
				// Write out Line Item install line modification Data
				myXmlTextWriter.WriteStartElement("InstallLineModifications");
				// Install line modifications are written only for installable lines whose
				// modification list exists. Each modification lists its appointment, charge,
				// comment, an optional installer block, its quantity and any additional charges
				// for that appointment.
				foreach (LineItemInstallLineModification oLIIL in m_oLineItemInstallLineModifications)
				{
					myXmlTextWriter.WriteStartElement("InstallLineModification");
					myXmlTextWriter.WriteStartElement("AppointmentID");
					myXmlTextWriter.WriteString(oLIIL.AppointmentID.ToString());
					myXmlTextWriter.WriteEndElement();
					myXmlTextWriter.WriteStartElement("Charge");
					myXmlTextWriter.WriteString(oLIIL.Charge.ToString());
					myXmlTextWriter.WriteEndElement();
					myXmlTextWriter.WriteStartElement("Comment");
					myXmlTextWriter.WriteString(oLIIL.Comment);
					myXmlTextWriter.WriteEndElement();

					// The installer block, including all its contact fields, is skipped when no
					// installer is set.
					if (oLIIL.Installer != null)
					{
						myXmlTextWriter.WriteStartElement("Installer");
						myXmlTextWriter.WriteStartElement("InstallerID");
						myXmlTextWriter.WriteString(oLIIL.Installer.ID.ToString());
						myXmlTextWriter.WriteEndElement();
						myXmlTextWriter.WriteStartElement("InstallerName");
						myXmlTextWriter.WriteString(oLIIL.Installer.Name);
						myXmlTextWriter.WriteEndElement();
						myXmlTextWriter.WriteStartElement("Address1");
						myXmlTextWriter.WriteString(oLIIL.Installer.Address1);
						myXmlTextWriter.WriteEndElement();
						myXmlTextWriter.WriteStartElement("Address2");
						myXmlTextWriter.WriteString(oLIIL.Installer.Address2);
						myXmlTextWriter.WriteEndElement();
						myXmlTextWriter.WriteStartElement("City");
						myXmlTextWriter.WriteString(oLIIL.Installer.City);
						myXmlTextWriter.WriteEndElement();
						myXmlTextWriter.WriteStartElement("State");
						myXmlTextWriter.WriteString(oLIIL.Installer.State);
						myXmlTextWriter.WriteEndElement();
						myXmlTextWriter.WriteStartElement("Zip");
						myXmlTextWriter.WriteString(oLIIL.Installer.Zip);
						myXmlTextWriter.WriteEndElement();
						myXmlTextWriter.WriteStartElement("Phone");
						myXmlTextWriter.WriteString(oLIIL.Installer.Phone);
						myXmlTextWriter.WriteEndElement();
						myXmlTextWriter.WriteStartElement("Fax");
						myXmlTextWriter.WriteString(oLIIL.Installer.Fax);
						myXmlTextWriter.WriteEndElement();
						myXmlTextWriter.WriteStartElement("Email");
						myXmlTextWriter.WriteString(oLIIL.Installer.Email);
						myXmlTextWriter.WriteEndElement();
						myXmlTextWriter.WriteEndElement();
					}
					myXmlTextWriter.WriteStartElement("Quantity");
					myXmlTextWriter.WriteString(oLIIL.Quantity.ToString());
					myXmlTextWriter.WriteEndElement();

					if (m_oLineItemAdditionalCharges != null)
					{
						// Additional charges are matched to the modification by appointment ID,
						// and the whole charge list is scanned for each modification. The
						// LineItemAdditionalCharges element is opened on the first match only, so
						// an appointment without charges gets no empty wrapper.
						bool bTaxChildrenWritten = false;
						foreach (LineItemAdditionalCharge oLIAC in m_oLineItemAdditionalCharges)
						{
							if (oLIIL.AppointmentID == oLIAC.AppointmentID)
							{
								if (!bTaxChildrenWritten)
								{
									myXmlTextWriter.WriteStartElement("LineItemAdditionalCharges");
									bTaxChildrenWritten = true;
								}
								myXmlTextWriter.WriteStartElement("LineItemAdditionalCharge");
								myXmlTextWriter.WriteStartElement("Amount");
								myXmlTextWriter.WriteString(oLIAC.Amount.ToString());
								myXmlTextWriter.WriteEndElement();
								myXmlTextWriter.WriteStartElement("AppointmentID");
								myXmlTextWriter.WriteString(oLIAC.AppointmentID.ToString());
								myXmlTextWriter.WriteEndElement();
								myXmlTextWriter.WriteStartElement("Description");
								myXmlTextWriter.WriteString(oLIAC.Description);
								myXmlTextWriter.WriteEndElement();
								myXmlTextWriter.WriteStartElement("LineItemAdditionalChargeID");
								myXmlTextWriter.WriteString(oLIAC.LineItemAdditionalChargeID.ToString());
								myXmlTextWriter.WriteEndElement();
								myXmlTextWriter.WriteEndElement();
							}
						}
						// The wrapper is closed only if it was opened, so the start and end calls
						// stay balanced whether or not any charge matched.
						if (bTaxChildrenWritten)
						{
							myXmlTextWriter.WriteEndElement();
						}
					}
					myXmlTextWriter.WriteEndElement();
				}
				myXmlTextWriter.WriteEndElement();
			}

			// Write LineItemRetention
			if (LIRetentions != null)
			{
				// Each retention writes its percentage, quantity, option quote ID, retention value
				// and invoice ID, in that order.
				myXmlTextWriter.WriteStartElement("LineItemRetentions");
				foreach (LineItemRetention oLIR in LIRetentions)
				{
					myXmlTextWriter.WriteStartElement("LineItemRetention");
					myXmlTextWriter.WriteStartElement("Percentage");
					myXmlTextWriter.WriteString(oLIR.Percentage.ToString());
					myXmlTextWriter.WriteEndElement();
					myXmlTextWriter.WriteStartElement("Quantity");
                    // A retention quantity of zero or less falls back to the line's Quantity text.
                    // A retention with quantity 0 on a line of 4 is therefore written as 4.
                    if (oLIR.Quantity > 0)
                    {
                        myXmlTextWriter.WriteString(oLIR.Quantity.ToString());
                    }
                    else
                    {
                        myXmlTextWriter.WriteString(Quantity);
                    }
					myXmlTextWriter.WriteEndElement();
					myXmlTextWriter.WriteStartElement("OptionQuoteID");
					myXmlTextWriter.WriteString(oLIR.OptionQuoteID.ToString());
					myXmlTextWriter.WriteEndElement();
					myXmlTextWriter.WriteStartElement("RetentionValue");
					myXmlTextWriter.WriteString(oLIR.RetentionValue.ToString());
					myXmlTextWriter.WriteEndElement();
					myXmlTextWriter.WriteStartElement("InvoiceID");
					myXmlTextWriter.WriteString(oLIR.InvoiceID.ToString());
					myXmlTextWriter.WriteEndElement();
					myXmlTextWriter.WriteEndElement();
				}
				myXmlTextWriter.WriteEndElement();
			}

			// Write LineItemHeldItem
			if (LIHeldItems != null)
			{
				myXmlTextWriter.WriteStartElement("LineItemHeldItems");
				foreach (LineItemHeldItem oLIR in LIHeldItems)
				{
					// Only held items marked Selected are written, and the name is read through a
					// cast to HeldItemType.
					if (oLIR.Selected == true)
					{
						myXmlTextWriter.WriteStartElement("LineItemHeldItem");
						myXmlTextWriter.WriteStartElement("Name");
						myXmlTextWriter.WriteString(((HeldItemType)oLIR).Name);
						myXmlTextWriter.WriteEndElement();
						myXmlTextWriter.WriteStartElement("DeliveryMethod");
						myXmlTextWriter.WriteString(oLIR.DeliveryMethod.ToString());
						myXmlTextWriter.WriteEndElement();
						myXmlTextWriter.WriteStartElement("TiedToRetention");
						myXmlTextWriter.WriteString(oLIR.TiedToRetention.ToString());
						myXmlTextWriter.WriteEndElement();
						myXmlTextWriter.WriteStartElement("Status");
						myXmlTextWriter.WriteString(oLIR.Status.ToString());
						myXmlTextWriter.WriteEndElement();
						myXmlTextWriter.WriteStartElement("AppointmentID");
						myXmlTextWriter.WriteString(oLIR.AppointmentID.ToString());
						myXmlTextWriter.WriteEndElement();
						myXmlTextWriter.WriteEndElement();
					}
				}
				myXmlTextWriter.WriteEndElement();
			}

			myXmlTextWriter.WriteStartElement("LIManufacturingBranch");
			myXmlTextWriter.WriteString(this.sLIManufacturingBranch);
			myXmlTextWriter.WriteEndElement();

			// WriteElementString writes each of these three string fields as a simple element.
			myXmlTextWriter.WriteElementString("LIEligibleForExtendedWarranty", LIEligibleForExtendedWarranty);
			myXmlTextWriter.WriteElementString("LISpecialOrderCustomField1", LISpecialOrderCustomField1);
			myXmlTextWriter.WriteElementString("LISpecialOrderCustomField2", LISpecialOrderCustomField2);

			//for remakes
			if (oLI != null)
			{
				// IsRemake carries oLI's flag only when oLI is the master's sole line item or the
				// first of several, matched by ID. Every other line, including any when the master
				// has no line items, is written as False. With three line items on the master,
				// only the one matching the first entry reports its remake flag.
				if (((oLIM.LineItems.Count > 1) && (((clsLineItem)oLIM.LineItems[0]).LineItemID == oLI.LineItemID))|| (oLIM.LineItems.Count ==1))
				{
					myXmlTextWriter.WriteElementString("IsRemake", oLI.IsRemake.ToString());
				}
				else
				{
					myXmlTextWriter.WriteElementString("IsRemake", "False");
				}
				// The original order number is written for every non-null line, whatever the
				// remake result.
				myXmlTextWriter.WriteElementString("OriginalOrderNumber", oLI.OriginalOrderNumber);
			}

			// Installation charges are written only when the list exists. The dealer and customer
			// totals for the line come first, then one InstallationCharge element for each charge
			// not marked as deleted.
			if (LIInstallationCharges != null)
			{
				// Write out each charge
				myXmlTextWriter.WriteElementString("InstallationChargeLineWidth", InstallationChargeLineItemWidth);
				myXmlTextWriter.WriteElementString("InstallationChargeLineHeight", InstallationChargeLineItemHeight);
				myXmlTextWriter.WriteElementString("InstallChargesLIDealerLaborTotal", InstallChargesLIDealerLaborTotal);
				myXmlTextWriter.WriteElementString("InstallChargesLIDealerMaterialTotal", InstallChargesLIDealerMaterialTotal);
				myXmlTextWriter.WriteElementString("InstallChargesLIDealerLaborTaxTotal", InstallChargesLIDealerLaborTaxTotal);
				myXmlTextWriter.WriteElementString("InstallChargesLIDealerMaterialTaxTotal", InstallChargesLIDealerMaterialTaxTotal);
				myXmlTextWriter.WriteElementString("InstallChargesLIDealerTaxTotal", InstallChargesLIDealerTaxTotal);
				myXmlTextWriter.WriteElementString("InstallChargesLIDealerPreTaxTotal", InstallChargesLIDealerPreTaxTotal);
				myXmlTextWriter.WriteElementString("InstallChargesLIDealerTotal", InstallChargesLIDealerTotal);
				myXmlTextWriter.WriteElementString("InstallChargesLIDealerQuoteDiscountTotal", InstallChargesLIDealerQuoteDiscountTotal);
				myXmlTextWriter.WriteElementString("InstallChargesLICustomerLaborTotal", InstallChargesLICustomerLaborTotal);
				myXmlTextWriter.WriteElementString("InstallChargesLICustomerMaterialTotal", InstallChargesLICustomerMaterialTotal);
				myXmlTextWriter.WriteElementString("InstallChargesLICustomerLaborTaxTotal", InstallChargesLICustomerLaborTaxTotal);
				myXmlTextWriter.WriteElementString("InstallChargesLICustomerMaterialTaxTotal", InstallChargesLICustomerMaterialTaxTotal);
				myXmlTextWriter.WriteElementString("InstallChargesLICustomerTaxTotal", InstallChargesLICustomerTaxTotal);
				myXmlTextWriter.WriteElementString("InstallChargesLICustomerPreTaxTotal", InstallChargesLICustomerPreTaxTotal);
				myXmlTextWriter.WriteElementString("InstallChargesLICustomerTotal", InstallChargesLICustomerTotal);
				myXmlTextWriter.WriteElementString("InstallChargesLICustomerQuoteDiscountTotal", InstallChargesLICustomerQuoteDiscountTotal);
				myXmlTextWriter.WriteStartElement("InstallationCharges");
				foreach (Charge charge in LIInstallationCharges)
				{
					if (charge.Deleted == false)
					{
						myXmlTextWriter.WriteStartElement("InstallationCharge");
						myXmlTextWriter.WriteElementString("ChargeID", charge.ChargeID.ToString());
						myXmlTextWriter.WriteElementString("ChargeName", charge.ChargeName);
						myXmlTextWriter.WriteElementString("Discountable", charge.Discountable.ToString());
						// Amounts in the c format follow the current culture's currency symbol and
						// decimal places; percentages and counts use plain ToString.
						myXmlTextWriter.WriteElementString("ListPrice", charge.ListPrice.ToString("c"));
						myXmlTextWriter.WriteElementString("DealerPrice", charge.DealerPrice.ToString("c"));
						myXmlTextWriter.WriteElementString("CustomerPrice", charge.CustomerPrice.ToString("c"));
						myXmlTextWriter.WriteElementString("MarkupPct", charge.MarkupPct.ToString());
						myXmlTextWriter.WriteElementString("MarkupAmt", charge.MarkupAmt.ToString("c"));
						myXmlTextWriter.WriteElementString("DealerMarkupPct", charge.DealerMarkupPct.ToString());
						myXmlTextWriter.WriteElementString("DealerMarkupAmt", charge.DealerMarkupAmt.ToString("c"));
						myXmlTextWriter.WriteElementString("Tax1", charge.Tax1.ToString("c"));
						myXmlTextWriter.WriteElementString("Tax2", charge.Tax2.ToString("c"));
						myXmlTextWriter.WriteElementString("Tax3", charge.Tax3.ToString("c"));
						myXmlTextWriter.WriteElementString("Tax4", charge.Tax4.ToString("c"));
						myXmlTextWriter.WriteElementString("DealerExtendedPrice", charge.DealerExtendedPrice.ToString("c"));
						myXmlTextWriter.WriteElementString("CustomerExtendedPrice", charge.CustomerExtendedPrice.ToString("c"));
						myXmlTextWriter.WriteElementString("Quantity", charge.Quantity.ToString());
						myXmlTextWriter.WriteElementString("CustomerIsTaxable", charge.CustomerIsTaxable.ToString());
						myXmlTextWriter.WriteElementString("DealerIsTaxable", charge.DealerIsTaxable.ToString());
						myXmlTextWriter.WriteElementString("UserContext", charge.UserContext.ToString());
						myXmlTextWriter.WriteElementString("ChargeName", charge.ChargeName);
						myXmlTextWriter.WriteElementString("CategoryName", charge.CategoryName);
						myXmlTextWriter.WriteElementString("PriceType", charge.PriceType.ToString());
						myXmlTextWriter.WriteElementString("CreateDate", charge.CreateDate.ToShortDateString());
						myXmlTextWriter.WriteElementString("LastEditDate", charge.LastEditDate.ToShortDateString());
						myXmlTextWriter.WriteElementString("DealerTaxSelection", charge.DealerTaxSelection.ToString());
						myXmlTextWriter.WriteElementString("CustomerTaxSelection", charge.CustomerTaxSelection.ToString());
						myXmlTextWriter.WriteElementString("ApplyMarkups", charge.ApplyMarkups.ToString());
						myXmlTextWriter.WriteElementString("ApplyDealerMarkups", charge.ApplyDealerMarkups.ToString());
						myXmlTextWriter.WriteElementString("TotalDealerPrice", charge.TotalDealerPrice.ToString("c"));
						myXmlTextWriter.WriteElementString("TotalCustomerPrice", charge.TotalCustomerPrice.ToString("c"));
						myXmlTextWriter.WriteElementString("Description", charge.Description);
						myXmlTextWriter.WriteElementString("Invoiceable", charge.Invoiceable.ToString());
						myXmlTextWriter.WriteElementString("Deleted", charge.Deleted.ToString());
						myXmlTextWriter.WriteElementString("DealerMaterialPrice", charge.DealerMaterialPrice.ToString("c"));
						myXmlTextWriter.WriteElementString("DealerLaborPrice", charge.DealerLaborPrice.ToString("c"));
						myXmlTextWriter.WriteElementString("CustomerMaterialPrice", charge.CustomerMaterialPrice.ToString("c"));
						myXmlTextWriter.WriteElementString("CustomerLaborPrice", charge.CustomerLaborPrice.ToString("c"));
						myXmlTextWriter.WriteElementString("CustomerQuoteDiscount", charge.CustomerExtendedPriceQuoteDiscount.ToString("c"));
						myXmlTextWriter.WriteElementString("DealerQuoteDiscount", charge.DealerExtendedPriceQuoteDiscount.ToString("c"));
						myXmlTextWriter.WriteEndElement();
					}
				}
				myXmlTextWriter.WriteEndElement();
			}

			// write out the touchquote data
			if ((oLI.TouchQuote != null) && (oLI.TouchQuote.HasData()))
			{
				// When the touch quote holds data it serializes itself through the underlying
				// writer inside the TouchQuote element, with false passed as its second argument.
				myXmlTextWriter.WriteStartElement("TouchQuote");
				oLI.TouchQuote.GetSerialization(myXmlTextWriter.GetWriter(), false);
				myXmlTextWriter.WriteEndElement();
			}

			// write out the Touch Times to XML
			if
				(
					m_oAppConfig.TouchTimeConfiguration != null
					&& m_oAppConfig.TouchTimeConfiguration.Enabled
					&& oLI.TouchTimes != null
					&& oLI.ConfiguratorType == CommonLibrary.ConfiguratorTypes.TouchTime
				)
			{
				// Touch times are written only with the feature enabled in configuration, a
				// touch-time configurator line and a list on oLI. The detail values come from
				// parallel instance arrays read by position, so every array needs at least as many
				// entries as oLI.TouchTimes.
				myXmlTextWriter.WriteStartElement("TouchTimes");
				myXmlTextWriter.WriteElementString("RemainingTime", RemainingTime);
				myXmlTextWriter.WriteElementString("TotalTime", this.TouchTimes_TotalTime);
				myXmlTextWriter.WriteElementString("TotalCost", this.TouchTimes_TotalCost);

				int i = 0;
				foreach (LineItemTouchTime ltt in oLI.TouchTimes)
				{
					myXmlTextWriter.WriteStartElement("TouchTime");
					// The counter i ties each array entry to the position of the touch time in the
					// list. The list items themselves only set how many rows are written.
					myXmlTextWriter.WriteElementString("Service", Service[i]);
					myXmlTextWriter.WriteElementString("ReasonCode", ReasonCode[i]);
					myXmlTextWriter.WriteElementString("Component", Component[i]);
					myXmlTextWriter.WriteElementString("Type", Type[i]);
					myXmlTextWriter.WriteElementString("Problem", Problem[i]);
					myXmlTextWriter.WriteElementString("NoCharge", NoCharge[i]);
					myXmlTextWriter.WriteElementString("CrewSize", CrewSize[i]);
					myXmlTextWriter.WriteElementString("SkillLevel", SkillLevel[i]);
					myXmlTextWriter.WriteElementString("Qty", Qty[i]);
					myXmlTextWriter.WriteElementString("MultiplyByLineQty", MultiplybyLineQty[i]);
					myXmlTextWriter.WriteElementString("EstimatedTime", EstimatedTime[i]);
					myXmlTextWriter.WriteElementString("Complete", Complete[i]);
					myXmlTextWriter.WriteElementString("Cost", TouchTime_Cost[i]);
					myXmlTextWriter.WriteElementString("TotalTime", TouchTime_TotalTime[i]);
					myXmlTextWriter.WriteElementString("TotalCost", TouchTime_TotalCost[i]);
					myXmlTextWriter.WriteEndElement();
					i++;
				}
				myXmlTextWriter.WriteEndElement();
			}

			// This closes the LineItem element opened at the start, so anything written after it
			// is a sibling.
			myXmlTextWriter.WriteEndElement();

			// When configured, each child line is written after its parent as a separate LineItem
			// element whose parent ID is this line's ID. SetupLineItem must run first, because the
			// recursive call reads the instance fields it fills. The recursion repeats for
			// grandchildren, so each line is followed by its whole subtree in depth-first order.
			if (m_oAppConfig != null && m_oAppConfig.ShowChildLinesOnReports)
			{
				foreach (clsLineItem oTmpLI in oLI.LineItems)
				{
					SetupLineItem(QuoteData, oLIM, oTmpLI);
					WriteLineItem(QuoteData, oLIM, oTmpLI, myXmlTextWriter, oLI.LineItemID);
				}
			}
		}
	}
}
