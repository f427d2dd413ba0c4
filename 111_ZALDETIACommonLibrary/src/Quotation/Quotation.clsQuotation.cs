/*
 * Rebuilds a quotation's state from its XML form. LoadSerialization parses the string and reads
 * culture and date-format switches from the root element's attributes. It then walks the root's
 * direct child elements and sends each one, by its exact name, to a field, a property or a nested
 * object's own LoadSerialization. Single values overwrite what the object held, while list
 * sections append to collections that may already hold items from an earlier load. Personal info
 * and the quote header are gathered in locals and assigned only after the loop, and the
 * managed-accessory dirty flag is raised last. A parse exception that is not caught locally ends
 * the load partway, and every field set before it keeps its new value.
 */
using System;
using System.IO;
using System.Xml;
using System.Data.OleDb;
using System.Globalization;
using System.Collections;

using ZALDETIA.CommonLibrary;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
	public partial class clsQuotation : WELLERIABinarySerialization
	{
		/// <summary>
		/// sXML must be a single well-formed XML document whose root element holds the quote fields
		/// as direct children. Deeper elements are read only by the cases that handle their parent,
		/// and element names the switch does not know are ignored rather than rejected.
		/// </summary>
		public void LoadSerialization(string sXML)
		{
			// Numbers and most dates are parsed with this provider, which stays invariant unless
			// the root carries a CultureInfo attribute. Calls that pass no provider, such as the
			// plain Int32.Parse, Convert.ToInt32 and a few DateTime.Parse cases, use the current
			// thread culture instead.
			System.IFormatProvider FormatProvider = System.Globalization.CultureInfo.InvariantCulture;
			// Set by the mere presence of a NewDateFormat attribute; its value is never read, so
			// NewDateFormat="false" still selects the fixed yyyy-MM-dd patterns in the date cases
			// below.
			bool bNewDateFormat = false;

			// Declared once but given a fresh instance for every child of lineitemmasters, so no
			// line item shares state with the previous one.
			clsLineItemMaster oLineItemMaster;

			// create a new header
			clsQuoteHeader oQuoteHeader = new clsQuoteHeader();
			// Scratch text shared by many cases; each case assigns it before testing it, so
			// nothing carries over from one element to the next.
			string strValue = "";

			// machineid and userid fill this local rather than PIT. It is assigned to PIT after
			// the loop, so PIT is replaced with a new tag even when neither element is present.
			PersonalInfoTag oPIT = new PersonalInfoTag();

			XmlDocument xmlDoc = new XmlDocument();
			// LoadXml throws on malformed input before ClearExtraFields or any field assignment
			// runs, so a document that is not well-formed leaves the object untouched.
			xmlDoc.LoadXml(sXML);
			// The root element's own name is never checked; only its attributes and direct
			// children matter.
			XmlNode bodyElement = xmlDoc.DocumentElement;

			if (bodyElement.Attributes != null)
			{
				// The second constructor argument lets user overrides apply when this is the
				// current user's culture. Example: with CultureInfo="de-DE", TotalSurtaxAmt "1,5"
				// parses as 1.5, while under the invariant default the comma is a group separator
				// and the same text yields 15.
				XmlNode cultureAttribute = bodyElement.Attributes.GetNamedItem("CultureInfo");
				if (cultureAttribute != null)
					FormatProvider = new System.Globalization.CultureInfo(cultureAttribute.Value, true);

				XmlNode newDateFormatAttribute = bodyElement.Attributes.GetNamedItem("NewDateFormat");
				if (newDateFormatAttribute != null)
					bNewDateFormat = true;
			}

			// Runs before the loop so that field1 to field10 start from whatever ClearExtraFields
			// leaves; slots with no matching element in this document keep that state.
			ClearExtraFields();

            // Default for documents that carry no HashCodeTypeVersion element; that element,
            // wherever it appears among the children, overwrites this value during the loop.
            HashCodeTypeVersion = QuoteHashCodeTypeVersion.Legacy;

			//we only want to create this collection the first time around, not if we load this quote based on another quote.
			if (this.alAllLineItemMasters == null)
				this.alAllLineItemMasters = new ArrayList();

			// Children are handled in document order, so when the same name appears twice a
			// single-value field keeps the last one, while list sections add to their collections
			// both times.
			foreach (XmlNode oNode in bodyElement.ChildNodes)
			{
				// Text, comment and processing-instruction nodes directly under the root are
				// skipped here.
				if (oNode.NodeType == XmlNodeType.Element)
				{
					// The string switch compares exactly and case-sensitively: "Hold" matches, but
					// "hold" falls to default and is silently dropped. Names mix lowercase and
					// PascalCase and must match the writer character for character.
					switch (oNode.Name)
					{
						case "machineid":
							// new Guid throws FormatException on text that is not a GUID, which
							// ends the load at this element.
							oPIT.gMachineID = new Guid(GetAttrValue(oNode, 0));
							break;
						case "userid":
							oPIT.gUserID = new Guid(GetAttrValue(oNode, 0));
							break;

						case "OrderBy":
							this.OrderBy = new Guid(GetAttrValue(oNode, 0));
							break;

						case "token":
							this.Token = oNode.InnerText;
							break;
						case "PromotionID":
							// Int32.Parse without a provider uses the current culture; surrounding
							// whitespace is allowed, but empty text throws.
							this.PromotionID = Int32.Parse(oNode.InnerText);
							break;
						case "CustomerDeliveryDate":
							// Always exact yyyy-MM-dd, whatever NewDateFormat says, so a value
							// carrying a time part throws.
							this.CustomerDeliveryDate = DateTime.ParseExact(oNode.InnerText, "yyyy-MM-dd", FormatProvider);
							break;

						case "userquotenumber":
							UserQuoteNumber = GetAttrValue(oNode, 0);
							break;

						case "DealerVendorList":
							// The vendor list parses the element's inner markup, not its text
							// content.
							m_alDealerVendors.LoadSerialization(oNode.InnerXml);
							break;
						case "QuoteAttachmentList":
							// Each element child is handed as a node to the attachment collection;
							// non-element children are filtered out here, unlike the
							// lineitemmasters case.
							foreach (XmlNode xmlNode in oNode.ChildNodes)
							{
								if (xmlNode.NodeType == XmlNodeType.Element)
								{
									m_alQuoteAttachments.LoadSerialization(xmlNode);
								}
							}
							break;

						case "id":
							this.QuotationID = new Guid(GetAttrValue(oNode, 0));
							break;

                        case "MyBuildTokenId":
							// Read from the element's text rather than through GetAttrValue,
							// unlike most GUID fields in this switch.
							this.MyBuildTokenId = new Guid(oNode.InnerText);
							break;


						case "twostepcompanyid":
							TwoStepCompanyID = new Guid(GetAttrValue(oNode, 0));
							break;

						case "shippingmethodid":
							this.gShippingMethodID = new Guid(GetAttrValue(oNode, 0));
							break;

						case "IsAlternateQuote":
							// bool.Parse accepts only True or False, in any letter case and with
							// surrounding whitespace; text such as 1 or yes throws.
							this.IsAlternateQuote = bool.Parse(GetAttrValue(oNode, 0));
							break;

						case "preserverprocessingstatus":
							// Enum casts do not check that the number is a defined member, so any
							// int value is stored as given.
							m_oPreServerProcessingStatus = (QuoteStatus)(Convert.ToInt32(GetAttrValue(oNode, 0)));
							break;

						case "canceled":
							Cancled = (CanceledStatus)Int32.Parse(oNode.InnerText);
							break;

						case "childtype":
							ChildType = (ChildQuoteTypes)Int32.Parse(oNode.InnerText);
							break;

						case "clientid":
							ClientID = new Guid(GetAttrValue(oNode, 0));
							break;
						case "parentclientid":
							ParentClientID = new Guid(GetAttrValue(oNode, 0));
							break;

                        case "newquotequestionvalues":
                            // Trimmed before the empty test, so whitespace-only text leaves the
                            // previous byte array in place. Otherwise the text is decoded as
                            // Base64, and invalid Base64 throws FormatException.
                            strValue = oNode.InnerText.Trim();
                            if (strValue.Length > 0)
                            {
                                this.m_btNewQuoteQuestionValues = Convert.FromBase64String(strValue);
                            }
                            break;

						case "ClientTaxCodeID":
							ClientTaxCodeID = Int32.Parse(oNode.InnerText);
							break;

                        case "CustomerPaymentTermsID":
                            CustomerPaymentTermsID = Int32.Parse(oNode.InnerText);
                            break;

						case "nextitemid":
							NextItemID = Int32.Parse(oNode.InnerText);
							break;

						case "nextchildnumber":
							// Convert.ToInt32 on a string behaves like Int32.Parse with the
							// current culture.
							m_iNextChildNumber = Convert.ToInt32(oNode.InnerText);
							break;

						case "isinvoiced":
							IsInvoiced = System.Convert.ToBoolean(oNode.InnerText);
							break;

						case "QuoteDiscounts":
							// QuoteDiscounts, QuoteDiscountTotal and TouchQuote receive the whole
							// element node and parse it themselves; each object must already
							// exist, since nothing here creates it.
							QuoteDiscounts.LoadSerialization(oNode);
							break;

						case "QuoteDiscountTotal":
							QuoteDiscountTotal.LoadSerialization(oNode);
							break;

						case "TouchQuote":
							TouchQuote.LoadSerialization(oNode);
							break;

						case "HasNoManufacturerLines":
							// The null provider is ignored for Boolean conversion; the text must
							// be True or False just as for bool.Parse.
							HasNoManufacturerLines = Convert.ToBoolean(oNode.InnerText, null);
							break;

						case "Custom1Tiny":
							// Convert.ToByte limits each custom tiny field to 0 through 255; 256
							// or -1 throws OverflowException.
							Custom1Tiny = Convert.ToByte(oNode.InnerText);
							break;

						case "Custom2Tiny":
							Custom2Tiny = Convert.ToByte(oNode.InnerText);
							break;

						case "Custom3Tiny":
							Custom3Tiny = Convert.ToByte(oNode.InnerText);
							break;

						case "Custom4Tiny":
							Custom4Tiny = Convert.ToByte(oNode.InnerText);
							break;

						case "Custom5Tiny":
							Custom5Tiny = Convert.ToByte(oNode.InnerText);
							break;

						case "Custom6Tiny":
							Custom6Tiny = Convert.ToByte(oNode.InnerText);
							break;

						case "projectname":
							ProjectName = GetAttrValue(oNode, 0);
							break;

						case "projectid":
							ProjectID = Convert.ToInt32(oNode.InnerText);
							break;

						case "projectinfo":
							// The ProjectData loader returns the object stored here. When the
							// project's ID is above -1 and it has no OpportunityID, its name
							// replaces ProjectName. A projectname element later in the document
							// overwrites it again, so element order decides the final name.
							ProjectInfo = new ProjectData().LoadSerialization(oNode.InnerText);
							if(ProjectInfo.ProjectID > -1 && String.IsNullOrEmpty(ProjectInfo.OpportunityID))
							{
								ProjectName = ProjectInfo.ProjectName;
							}
							break;
						
						case "orderverificationfields":
							// As with projectinfo, the loader's return value becomes the stored
							// object.
							OrderVerificationFields = new CustomOrderVerificationFields().LoadSerialization(oNode.InnerText);
							break;

						case "quotedataversion":
							QuoteDataVersion = Convert.ToInt32(GetAttrValue(oNode, 0));
							break;

						case "quotename":
							QuotationName = GetAttrValue(oNode, 0);
							break;

						case "location":
							Location = (QuoteLocations)Convert.ToInt32(GetAttrValue(oNode, 0));
							break;

						case "markuptype":
							markupType = (MarkupTypes)Convert.ToInt32(GetAttrValue(oNode, 0));
							break;

						case "MarkupTypeFromDealerPoint":
							m_eMarkupTypeFromDealerPoint = (MarkupTypes)Convert.ToInt32(GetAttrValue(oNode, 0));
							break;


						case "fob":
							// Int32.TryParse writes 0 to iFOB when parsing fails, so unreadable
							// text sets FOB to the member whose value is 0. Only a parsed negative
							// number, such as -1, leaves FOB unchanged.
							int iFOB = -1;

							Int32.TryParse(GetAttrValue(oNode, 0), out iFOB);

							if (iFOB >= 0)
							{
								this.FOB = (FOB)iFOB;
							}
							break;
						case "quotetype":
							QuoteType = (QuoteTypes)Convert.ToInt32(GetAttrValue(oNode, 0));
							break;
						case "shippingzoneid":
							ShippingZoneID = new Guid(GetAttrValue(oNode, 0));
							break;

						case "dropnumber":
							DropNumber = GetAttrValue(oNode, 0);
							break;

						case "depositrequired":
							DepositRequired = bool.Parse(GetAttrValue(oNode, 0));
							break;

						case "depositreceived":
							DepositReceived = bool.Parse(GetAttrValue(oNode, 0));
							break;

						case "preferences":
							this.Preferences = oNode.InnerText;
							break;

						case "pricingprofileid":
							// Empty text gives null rather than 0: "" becomes null, and "7"
							// becomes 7. Non-numeric text throws.
							strValue = GetAttrValue(oNode, 0);
							if (string.IsNullOrEmpty(strValue))
							{
								PricingProfileID = null;
							}
							else
							{
								PricingProfileID = new int?(Int32.Parse(strValue));
							}
							break;

						case "cashdeposits":
							// Both cashdeposits and QuotePayments feed the same QuotePayments
							// object. Only the latter skips empty text, and a document holding
							// both runs QuotePayments.LoadSerialization once per element, in
							// document order.
							QuotePayments.LoadSerialization(oNode.InnerText);
							break;

						case "QuotePayments":
							strValue = oNode.InnerText;
							if (strValue.Length > 0)
								QuotePayments.LoadSerialization(strValue);
							break;

						case "QuoteVerificationStatus":
							m_eQuoteVerificationStatus = (QuoteVerificationStatuses)Convert.ToInt32(GetAttrValue(oNode, 0));
							break;

						case "QuoteVerificationCompletedUserID":
							m_gQuoteVerificationCompletedUserID = new Guid(GetAttrValue(oNode, 0));
							break;

						case "QuoteVerificationStatusModifiedUserID":
							m_gQuoteVerificationStatusModifiedUserID = new Guid(GetAttrValue(oNode, 0));
							break;

						case "ForceQuoteVerification":
							m_bForceQuoteVerification = Convert.ToBoolean(GetAttrValue(oNode, 0));
							break;

						case "WorkflowQueueStatus":
							WorkflowQueueQuoteStatus = Int32.Parse(GetAttrValue(oNode, 0));
							break;

						case "WorkflowQueueLastChangedDate":
							// With NewDateFormat the value must include seconds, in yyyy-MM-dd
							// HH:mm:ss form; otherwise any form the provider's culture accepts is
							// taken. There is no empty check, so an empty value throws.
							strValue = GetAttrValue(oNode, 0);
							if (bNewDateFormat)
								WorkflowQueueLastChangedDate = DateTime.ParseExact(strValue, "yyyy-MM-dd HH:mm:ss", FormatProvider);
							else
								WorkflowQueueLastChangedDate = DateTime.Parse(strValue, FormatProvider);
							break;

						case "TotalSurtaxAmt":
							// decimal keeps these surtax figures exact in base ten, unlike the
							// float and double totals parsed further down.
							TotalSurtaxAmt = Decimal.Parse(GetAttrValue(oNode, 0), FormatProvider);
							break;

						case "TotalSurtaxLimit":
							TotalSurtaxLimit = Decimal.Parse(GetAttrValue(oNode, 0), FormatProvider);
							break;

						case "TotalSurtaxRate":
							TotalSurtaxRate = Decimal.Parse(GetAttrValue(oNode, 0), FormatProvider);
							break;
						case "ConstructionType":
							m_eConstructionType = (QuoteConstructionType)Convert.ToInt32(GetAttrValue(oNode, 0));
							break;
						case "ConstructionSubType":
							m_eConstructionSubType = (QuoteConstructionSubType)Convert.ToInt32(GetAttrValue(oNode, 0));
							break;
						case "BusinessSegment":
							m_iBusinessSegmentID = Int32.Parse(GetAttrValue(oNode, 0));
							break;
						case "OrderType":
							m_iOrderType = Int32.Parse(GetAttrValue(oNode, 0));
							break;
						case "parentquotes":
							//just xml file, no jobsite numbers to extract.
							foreach (XmlNode parentquote in oNode.ChildNodes)
							{
								QuoteRelationShip qs = new QuoteRelationShip();
								qs.LoadSerialization(parentquote.OuterXml);
								alParentQuotes.Add(qs);
							}
							break;

						case "childquotes":
							// Same handling as parentquotes, appending to alChildQuotes.
							foreach (XmlNode childquote in oNode.ChildNodes)
							{
								QuoteRelationShip qs = new QuoteRelationShip();
								qs.LoadSerialization(childquote.OuterXml);
								alChildQuotes.Add(qs);
							}
							break;
						case "quoteheaderfieldsshanged":
							// The element name is matched exactly as spelled here, so the writer
							// must use the same spelling.
							bQuoteHeaderFieldsChanged = bool.Parse(GetAttrValue(oNode, 0));
							break;
						case "quoteerror":
							QuoteError = (QuoteErrors)Convert.ToInt32(GetAttrValue(oNode, 0));
							break;
						case "quoteerrormessage":
							QuoteErrorMessage = oNode.InnerText;
							break;
						case "quoteflag":
							QuoteFlag = (QuoteFlags)Convert.ToInt32(GetAttrValue(oNode, 0));
							break;
						case "quoteflagmessage":
							QuoteFlagMessage = oNode.InnerText;
							break;

						case "orderacknowledgementdate":
							// Date-only under NewDateFormat, with no empty guard, so an empty or
							// timed value throws.
							strValue = GetAttrValue(oNode, 0);
							if (bNewDateFormat)
								dtOrderAcknowledgementDate = DateTime.ParseExact(strValue, "yyyy-MM-dd", FormatProvider);
							else
								dtOrderAcknowledgementDate = DateTime.Parse(strValue, FormatProvider);
							break;

						case "earliestlastrevisiondate":
							this.EarliestLastRevisionDateFromServer = DateTime.ParseExact(GetAttrValue(oNode, 0), "yyyy-MM-dd", FormatProvider);
							break;

						case "orderacknowledgementtype":
							etOrderAcknowledgementType = (OrderAcknowledgementTypes)int.Parse(GetAttrValue(oNode, 0));
							break;

						case "sendorderacknowledgement":
							bSendOrderAcknowledgement = bool.Parse(GetAttrValue(oNode, 0));
							break;

						case "RevisionNumber":
							this.RevisionNumber = Int32.Parse(oNode.InnerText);
							break;

						case "ChangeOrderNumber":
							this.ChangeOrderNumber = Int32.Parse(oNode.InnerText);
							break;

						case "readonly":
							bReadOnly = bool.Parse(GetAttrValue(oNode, 0));
							break;

						case "totalfreightcharges":
							// Parsed as double with the document culture, then narrowed to float,
							// which keeps only about seven significant digits of the stored total.
							TotalFreightCharges = (float)Convert.ToDouble(GetAttrValue(oNode, 0), FormatProvider);
							break;

						case "totalsalestax":
							TotalSalesTax = (float)Convert.ToDouble(GetAttrValue(oNode, 0), FormatProvider);
							break;

						case "totaldealertax":
							// The dealer totals below stay double; their OverRide flags are
							// separate elements read a few cases later.
							TotalDealerTax1 = Convert.ToDouble(GetAttrValue(oNode, 0), FormatProvider);
							break;

						case "totaldealertax2":
							TotalDealerTax2 = Convert.ToDouble(GetAttrValue(oNode, 0), FormatProvider);
							break;

						case "totaldealerSH":
							TotalDealerSH = Convert.ToDouble(GetAttrValue(oNode, 0), FormatProvider);
							break;

						case "totaldealerH":
							TotalDealerH = Convert.ToDouble(GetAttrValue(oNode, 0), FormatProvider);
							break;

						case "totaldealermisc":
							TotalDealerMisc = Convert.ToDouble(GetAttrValue(oNode, 0), FormatProvider);
							break;

						case "TotalDealerHOverRide":
							this.TotalDealerHOverRide = bool.Parse(GetAttrValue(oNode, 0));
							break;
						case "TotalDealerMiscOverRide":
							this.TotalDealerMiscOverRide = bool.Parse(GetAttrValue(oNode, 0));
							break;
						case "TotalDealerSHOverRide":
							this.TotalDealerSHOverRide = bool.Parse(GetAttrValue(oNode, 0));
							break;
						case "TotalDealerTax1OverRide":
							this.TotalDealerTax1OverRide = bool.Parse(GetAttrValue(oNode, 0));
							break;
						case "TotalDealerTax2OverRide":
							this.TotalDealerTax2OverRide = bool.Parse(GetAttrValue(oNode, 0));
							break;

						case "PrecalculatedTotalManufacturerPrice":
							m_dPrecalculatedTotalManufacturerPrice = Double.Parse(GetAttrValue(oNode, 0), FormatProvider);
							break;
						case "PrecalculatedTotalNumberOfDoors":
							m_iPrecalculatedTotalNumberOfDoors = Convert.ToInt32(GetAttrValue(oNode, 0));
							break;
					
						case "status":
							Status = (QuoteStatus)Convert.ToInt32(GetAttrValue(oNode, 0));
							break;
						case "ponumber":
							PONumber = GetAttrValue(oNode, 0);
							break;

						case "CPRNumber":
							CPRNumber = GetAttrValue(oNode, 0);
							break;

						case "dealerponumber":
							DealerPONumber = GetAttrValue(oNode, 0);
							break;

						case "IntegrationID":
							IntegrationID = GetAttrValue(oNode, 0);
							break;

						case "IntegrationID2":
							IntegrationID2 = GetAttrValue(oNode, 0);
							break;

						case "IntegrationIDINT":
							// Convert.ToInt64 uses the current culture, and values outside the
							// long range throw OverflowException.
							IntegrationIDINT = Convert.ToInt64(GetAttrValue(oNode, 0));
							break;

						case "IntegrationIDINT2":
							IntegrationIDINT2 = Convert.ToInt64(GetAttrValue(oNode, 0));
							break;
						case "jobsiteid":
							gJobSiteID = new Guid(GetAttrValue(oNode, 0));
							break;
						case "lastserverupdate":
							strValue = GetAttrValue(oNode, 0);
							// An empty attribute leaves LastServerUpdate as it was; under
							// NewDateFormat the value must also carry HH:mm:ss.
							if (strValue.Length > 0)
							{
								if (bNewDateFormat)
									LastServerUpdate = DateTime.ParseExact(strValue, "yyyy-MM-dd HH:mm:ss", FormatProvider);
								else
									LastServerUpdate = DateTime.Parse(strValue, FormatProvider);
							}
							break;

						case "expirationdate":
							strValue = GetAttrValue(oNode, 0);
							// Same empty guard as lastserverupdate, but date-only under
							// NewDateFormat; a value with a time part then fails ParseExact and
							// throws. The date cases that follow use this same pattern.
							if (strValue.Length > 0)
							{
								if (bNewDateFormat)
									ExpirationDate = DateTime.ParseExact(strValue, "yyyy-MM-dd", FormatProvider);
								else
									ExpirationDate = DateTime.Parse(strValue, FormatProvider);
							}
							break;

						case "creationdate":
							strValue = GetAttrValue(oNode, 0);
							if (strValue.Length > 0)
							{
								if (bNewDateFormat)
									CreationDate = DateTime.ParseExact(strValue, "yyyy-MM-dd", FormatProvider);
								else
									CreationDate = DateTime.Parse(strValue, FormatProvider);
							}
							break;

						case "daterequested":
							strValue = GetAttrValue(oNode, 0);
							if (strValue.Length > 0)
							{
								if (bNewDateFormat)
									DateRequested = DateTime.ParseExact(strValue, "yyyy-MM-dd", FormatProvider);
								else
									DateRequested = DateTime.Parse(strValue, FormatProvider);
							}
							break;

						case "loaddate":
							strValue = GetAttrValue(oNode, 0);
							if (strValue.Length > 0)
							{
								if (bNewDateFormat)
									LoadDate = DateTime.ParseExact(strValue, "yyyy-MM-dd", FormatProvider);
								else
									LoadDate = DateTime.Parse(strValue, FormatProvider);
							}
							break;

						case "pricelockexpiration":
							strValue = GetAttrValue(oNode, 0);

							// Always exact yyyy-MM-dd, ignoring NewDateFormat; only an empty value
							// is skipped.
							if (strValue.Length > 0)
								PriceLockExpiration = DateTime.ParseExact(strValue, "yyyy-MM-dd", FormatProvider);

							break;
						case "pricelockreference":
							strValue = GetAttrValue(oNode, 0);

							if (strValue.Length > 0)
								PriceLockReference = DateTime.ParseExact(strValue, "yyyy-MM-dd", FormatProvider);

							break;
						case "webcustomerid":
							WebCustomerID = Int32.Parse(GetAttrValue(oNode, 0));
							break;
						case "completiondate":
							strValue = GetAttrValue(oNode, 0);

							if (strValue.Length > 0)
							{
								if (bNewDateFormat)
									CompletionDate = DateTime.ParseExact(strValue, "yyyy-MM-dd", FormatProvider);
								else
									CompletionDate = DateTime.Parse(strValue, FormatProvider);
							}
							break;

						case "rush":
							strValue = GetAttrValue(oNode, 0);

							// An empty attribute keeps the previous Rush value; any other text
							// must be True or False, or bool.Parse throws. Hold, RemoveOrderHolds
							// and skipcredithold follow the same rule.
							if (strValue.Length > 0)
								this.Rush = bool.Parse(strValue);
							
							break;

						case "Hold":
							strValue = GetAttrValue(oNode, 0);

							if (strValue.Length > 0)
								this.Hold = bool.Parse(strValue);

							break;

						case "RemoveOrderHolds":
							strValue = GetAttrValue(oNode, 0);

							if (strValue.Length > 0)
								this.RemoveOrderHolds = bool.Parse(strValue);

							break;

						case "skipcredithold":
							strValue = GetAttrValue(oNode, 0);

							if (strValue.Length > 0)
								this.SkipCreditHold = bool.Parse(strValue);

							break;

						case "firstorderdate":
							strValue = GetAttrValue(oNode, 0);
							// There is no empty guard in this case. Under NewDateFormat the
							// attribute count, not the text, picks the pattern: two or more
							// attributes require HH:mm:ss, and a single attribute requires a bare
							// date.
							if (bNewDateFormat)
							{
								// quotes saved in the new date format may specify only a date (no time)
								if (oNode.Attributes.Count > 1)
								{
									this.dtFirstOrderDate = DateTime.ParseExact(strValue, "yyyy-MM-dd HH:mm:ss", FormatProvider);
								}
								else
								{
									this.dtFirstOrderDate = DateTime.ParseExact(strValue, "yyyy-MM-dd", FormatProvider);
								}
							}
							else
								this.dtFirstOrderDate = DateTime.Parse(strValue, FormatProvider);
							break;

						case "POStatusCode":
							POStatusCode = Int32.Parse(GetAttrValue(oNode, 0));
							break;
						
						case "orderdate":
							strValue = GetAttrValue(oNode, 0);
							if (strValue.Length > 0)
							{
								if (bNewDateFormat)
									OrderDate = DateTime.ParseExact(strValue, "yyyy-MM-dd", FormatProvider);
								else
									OrderDate = DateTime.Parse(strValue, FormatProvider);
							}
							break;

						case "shipdate":
							strValue = GetAttrValue(oNode, 0);
							if (strValue.Length > 0)
							{
								if (bNewDateFormat)
									ShipDate = DateTime.ParseExact(strValue, "yyyy-MM-dd", FormatProvider);
								else
									ShipDate = DateTime.Parse(strValue, FormatProvider);
							}
							break;

						case "trackingnumber":
							TrackingNumber = GetAttrValue(oNode, 0);
							break;

						// extra fields
						case "field1":
							// Indexed writes into the ArrayList need alExtraFields to hold at
							// least ten items, or ArgumentOutOfRangeException is thrown; field1
							// maps to index 0 and field10 to index 9.
							alExtraFields[0] = GetAttrValue(oNode, 0);
							break;

						case "field2":
							alExtraFields[1] = GetAttrValue(oNode, 0);
							break;

						case "field3":
							alExtraFields[2] = GetAttrValue(oNode, 0);
							break;

						case "field4":
							alExtraFields[3] = GetAttrValue(oNode, 0);
							break;

						case "field5":
							alExtraFields[4] = GetAttrValue(oNode, 0);
							break;

						case "field6":
							alExtraFields[5] = GetAttrValue(oNode, 0);
							break;

						case "field7":
							alExtraFields[6] = GetAttrValue(oNode, 0);
							break;

						case "field8":
							alExtraFields[7] = GetAttrValue(oNode, 0);
							break;

						case "field9":
							alExtraFields[8] = GetAttrValue(oNode, 0);
							break;

						case "field10":
							alExtraFields[9] = GetAttrValue(oNode, 0);
							break;

						case "quoteheader":
							// Stored on the local header, which replaces QuoteHeader after the
							// loop.
							oQuoteHeader.QuoteHeaderXML = oNode.InnerText;
							break;

						case "certificate":
							XMLCertificate = oNode.InnerText;
							break;

						case "orderack":
							XMLAcknowledgement = oNode.InnerText;
							break;

						case "salesrepcode":
							SalesRepCode = GetAttrValue(oNode, 0);
							break;

						case "paytermscode":
							PayTermsCode = GetAttrValue(oNode, 0);
							break;
						case "setupcharges":
							strValue = oNode.InnerText;
							if (strValue.Length > 0)
								SetupCharges.LoadSerialization(strValue);
							break;

						case "InsuranceCharges":
							// Unlike setupcharges and Shipping, InsuranceCharges and ViewPhotos
							// get their inner markup with no empty check.
							InsuranceCharges.LoadSerialization(oNode.InnerXml);
							break;

						case "ViewPhotos":
							ViewPhotos.LoadSerialization(oNode.InnerXml);
							break;

						case "Shipping":
							strValue = oNode.InnerText;
							if (strValue.Length > 0)
								m_oQuoteShippingInfo.LoadSerialization(strValue);
							break;
						case "Billing":
							strValue = oNode.InnerText;
							if (!string.IsNullOrEmpty(strValue))
							{
								m_oQuoteBillingInfo.LoadSerialization(strValue);
							}
							break;

						case "clientinfo":
							strValue = oNode.InnerText;
							// A new ClientsStruct replaces clientinfo only when the text is
							// non-empty; empty text keeps whatever object was there before.
							// projectowner and linepkattributes follow the same rule.
							if (strValue.Length > 0)
							{
								clientinfo = new ClientsStruct();
								clientinfo.LoadSerialization(strValue);
							}
							break;

						case "projectowner":
							strValue = oNode.InnerText;
							if (strValue.Length > 0)
							{
								ProjectOwner = new ClientsStruct();
								ProjectOwner.LoadSerialization(strValue);
							}
							break;

						case "linepkattributes":
							strValue = oNode.InnerText;
							if (strValue.Length > 0)
							{
								LinePKAttributes = new ZALDETIA.CommonLibrary.NameValue.clsNameValueList();
								LinePKAttributes.LoadSerialization(strValue);
							}
							break;

						case "notes":
							strValue = oNode.InnerText;
							// Empty text keeps the existing Notes instead of clearing them.
							if (strValue.Length > 0)
								this.Notes = strValue;
							break;

						case "OpportunityClass":
							strValue = oNode.InnerText;
							if (strValue.Length > 0)
							{
								// Any exception here is swallowed, including one raised because
								// Opportunity itself is null, and the loop moves on to the next
								// element.
								try
								{
									this.Opportunity.LoadSerialization(strValue);
								}
								catch
								{
									//fail silently, eat exception on a corrupt opp XML
								}
							}
							break;

                        case "ManagedAccessories":
                            // Each child's text is one serialized accessory appended to
                            // m_ManagedAccessories; children with empty text are skipped. The
                            // dirty flag set after the loop depends on this list having been
                            // filled.
                            foreach (XmlNode ManagedAccessoryFields in oNode.ChildNodes)
							{
                                strValue = ManagedAccessoryFields.InnerText;
								if (strValue.Length > 0)
								{
                                    ManagedAccessory OneManagedAccessory;
                                    OneManagedAccessory = new ManagedAccessory();
                                    OneManagedAccessory.LoadSerialization(strValue);
                                    this.m_ManagedAccessories.Add(OneManagedAccessory);
								}
							}
							break;

						case "windowstore":
							strValue = oNode.InnerText;
							if (strValue.Length > 0)
								int.TryParse(strValue, out m_iWindowStore);
							break;

                        case "PrefinishSelected":
                            PrefinishSelected = bool.Parse(oNode.InnerText);
                            break;

                        case "PrefinishDefaulted":
                            PrefinishDefaulted = bool.Parse(oNode.InnerText);
                            break;

						case "WasCertified":
							m_iWasCertified = Convert.ToInt32(GetAttrValue(oNode, 0));
							break;

						case "AuthorizationNumber":
							this.m_sAuthorizationNumber = GetAttrValue(oNode, 0);
							break;

						case "QuoteHeaderExpandableField":
							m_iQuoteHeaderExpandableField = Int32.Parse(GetAttrValue(oNode, 0));
							break;

						case "QuoteHeaderExpandableDateField":
							// DateTime.Parse without a provider reads this value in the current
							// thread culture, not the document's culture.
							m_dtQuoteHeaderExpandableDateField = DateTime.Parse(GetAttrValue(oNode, 0));
							break;

						case "QuoteHeaderExpandableBitField":
							m_bQuoteHeaderExpandableBitField = bool.Parse(GetAttrValue(oNode, 0));
							break;

						case "PriceBook":
							m_iPriceBookID = Int32.Parse(GetAttrValue(oNode, 0));
							break;

						case "PriceBookBackendName":
							m_sPriceBookBackendName = GetAttrValue(oNode, 0);
							break;

						case "QuoteTemplateID":
							m_iQuoteTemplateID = Int32.Parse(GetAttrValue(oNode, 0));
							break;

						case "startquotedate":
							m_dtStartQuoteDate = DateTime.ParseExact(GetAttrValue(oNode, 0), "yyyy-MM-dd", FormatProvider);
							break;

						case "startorderdate":
							m_dtStartOrderDate = DateTime.ParseExact(GetAttrValue(oNode, 0), "yyyy-MM-dd", FormatProvider);
							break;

						case "startshipdate":
							m_dtStartShipDate = DateTime.ParseExact(GetAttrValue(oNode, 0), "yyyy-MM-dd", FormatProvider);
							break;

						case "stopquotedate":
							m_dtStopQuoteDate = DateTime.ParseExact(GetAttrValue(oNode, 0), "yyyy-MM-dd", FormatProvider);
							break;

						case "stoporderdate":
							m_dtStopOrderDate = DateTime.ParseExact(GetAttrValue(oNode, 0), "yyyy-MM-dd", FormatProvider);
							break;

						case "stopshipdate":
							m_dtStopShipDate = DateTime.ParseExact(GetAttrValue(oNode, 0), "yyyy-MM-dd", FormatProvider);
							break;

						case "Forecast":
							// Only the exact text "1" gives true; "true", "True" or "0" all give
							// false. WasBooked uses the same test.
							m_bForecast = ( GetAttrValue(oNode, 0) == "1" ) ? true : false;
							break;

						case "WasBooked":
							m_bWasBooked = ( GetAttrValue(oNode, 0) == "1" ) ? true : false;
							break;

						case "EventID":
							m_iEventID = Int32.Parse(GetAttrValue(oNode, 0));
							break;

						case "StartedAsPO":
							strValue = oNode.InnerText;

							if (strValue.Length > 0)
								bool.TryParse(strValue, out m_bStartedAsPO);

							break;

						case "WarrantyInfo":
							// Loaded only when WarrantyInfo already exists; otherwise the element
							// is ignored.
							if (WarrantyInfo != null)
							{
								strValue = oNode.InnerText;

								if (strValue.Length > 0)
									WarrantyInfo.LoadSerialization(strValue);
							}

							break;

						case "POOrderRouting":
							strValue = oNode.InnerText;

							if (strValue.Length > 0)
							{
								// The text is itself an XML document, parsed separately after
								// trimming, and the number comes from the first attribute of the
								// ID element under a POOrderRouting root. If ID has no attributes,
								// MoveToFirstAttribute returns false and the navigator stays on
								// the element, so Value is then the element's text. The
								// POOrderRoutingID element writes the same property, and whichever
								// comes later in the document wins.
								System.Xml.XPath.XPathDocument orXPDoc = new System.Xml.XPath.XPathDocument(new StringReader(strValue.Trim()));
								System.Xml.XPath.XPathNavigator orXPNav;

								orXPNav = orXPDoc.CreateNavigator().SelectSingleNode("/POOrderRouting/ID");

								if (orXPNav != null)
								{
									//move to the ID atribute
									orXPNav.MoveToFirstAttribute();

									//set the variable
									POOrderRoutingID = Int32.Parse(orXPNav.Value);
								}
							}

							break;
						case "SpecialRoutingCharge":
							// NumberStyles.Float does not allow group separators, so text like
							// "1,000" under the invariant culture fails, and TryParse then sets
							// the charge to 0.
							double.TryParse(oNode.InnerText, NumberStyles.Float, FormatProvider, out m_dSpecialRoutingCharge);
							break;

						case "ClientDisclaimerID":
							this.ClientDisclaimerID = Int32.Parse(oNode.InnerText);
							break;

						case "ShipFullOrder":
							strValue = oNode.InnerText;

							if (strValue.Length > 0)
								bool.TryParse(strValue, out m_bShipFullOrder);
							break;

						case "PackedForExport":
							strValue = oNode.InnerText;

							if (strValue.Length > 0)
								bool.TryParse(strValue, out m_bPackedForExport);
							break;

						case "PriceAdjustmentFactor":
							m_fPriceAdjustmentFactor = float.Parse(GetAttrValue(oNode, 0), FormatProvider);
							break;

						case "CustomerTaxCodeID":
							m_iCustomerTaxCodeID = Int32.Parse(GetAttrValue(oNode, 0));
							break;

						case "PriceProtectionDate":
							// Parsed with the current thread culture, not FormatProvider.
							m_dtPriceProtectionDate = DateTime.Parse(GetAttrValue(oNode, 0));
							break;

						case "PriceProtection":
							m_PriceProtection = bool.Parse(GetAttrValue(oNode, 0));
							break;

						case "PriceProtectionStatus":
							m_ePriceProtectionStatus = (PriceProtectionStatuses)Int32.Parse(GetAttrValue(oNode, 0));
							break;
						case "RestockPct":
							m_dRestockPct = Double.Parse(GetAttrValue(oNode, 0), FormatProvider);
							break;

						case "CreditRGA":
							this.m_sCreditRGA = GetAttrValue(oNode, 0);
							break;

						case "CreditPriorYear":
							m_CreditPriorYear = bool.Parse(GetAttrValue(oNode, 0));
							break;
						case "CreditInternal":
							m_CreditInternal = bool.Parse(GetAttrValue(oNode, 0));
							break;

						case "CreditMemoNumber":
							this.m_sCreditMemoNumber = GetAttrValue(oNode, 0);
							break;

						case "CreditComments":
							this.m_sCreditComments = GetAttrValue(oNode, 0);
							break;

						case "CreditCashDiscountPct":
							this.m_dCreditCashDiscountPct = Double.Parse(GetAttrValue(oNode, 0), FormatProvider);
							break;

						case "InvoiceID":
							this.m_sInvoiceID = GetAttrValue(oNode, 0);
							break;

						case "CreditDiffAmt1":
							this.m_dCreditDiffAmt1 = Double.Parse(GetAttrValue(oNode, 0), FormatProvider);
							break;

						case "CreditDiffAmt2":
							this.m_dCreditDiffAmt2 = Double.Parse(GetAttrValue(oNode, 0), FormatProvider);
							break;

						case "CreditDiffAmt3":
							this.m_dCreditDiffAmt3 = Double.Parse(GetAttrValue(oNode, 0), FormatProvider);
							break;

						case "SpecialOrderEngineerOnOrder":
							m_SpecialOrderEngineerOnOrder = bool.Parse(GetAttrValue(oNode, 0));
							break;

						case "SpecialOrderAssignedToUserID":
							m_gSpecialOrderAssignedToUserID = new Guid(GetAttrValue(oNode, 0));
							break;

						case "EngineeringDate":
							// These engineering and order timestamps always need the full
							// yyyy-MM-dd HH:mm:ss form, whatever NewDateFormat says.
							m_dtEngineeringDate = DateTime.ParseExact(GetAttrValue(oNode, 0), "yyyy-MM-dd HH:mm:ss", FormatProvider);
							break;

						case "SpecialOrderOwnerUserID":
							m_gSpecialOrderOwnerUserID = new Guid(GetAttrValue(oNode, 0));
							break;

						case "FirstSentToEngineeringDate":
							m_dtFirstSentToEngineeringDate = DateTime.ParseExact(GetAttrValue(oNode, 0), "yyyy-MM-dd HH:mm:ss", FormatProvider);
							break;

						case "SourceQuoteID":
							m_gSourceQuoteID = new Guid(GetAttrValue(oNode, 0));
							break;

						case "OrderDateTime":
							m_dtOrderDateTime = DateTime.ParseExact(GetAttrValue(oNode, 0), "yyyy-MM-dd HH:mm:ss", FormatProvider);
							break;
						case "ContractDate":
							strValue = GetAttrValue(oNode, 0);

							if (strValue.Length > 0)
							{
								try
								{
									// A malformed date is swallowed and m_dtContractDate keeps its
									// previous value, whereas most date cases throw.
									m_dtContractDate = DateTime.ParseExact(strValue, "yyyy-MM-dd", FormatProvider);
								}
								catch
								{
									// eat it
								}
							}
							break;
						case "BookDate":
							strValue = GetAttrValue(oNode, 0);

							if (strValue.Length > 0)
							{
								try
								{
									// The exact timestamp pattern is tried first, then a
									// culture-based parse; if both fail, m_dtBookDate keeps its
									// previous value.
									m_dtBookDate = DateTime.ParseExact(strValue, "yyyy-MM-dd HH:mm:ss", FormatProvider);
								}
								catch
								{
									try
									{
										m_dtBookDate = DateTime.Parse(strValue, FormatProvider);
									}
									catch
									{
									}
								}
							}
							break;
						case "SpecialOrderApproval":
							strValue = oNode.InnerText;

							if (strValue.Length > 0)
								bool.TryParse(strValue, out m_bSpecialOrderApproval);

							break;
						case "SpecialOrderQuote":
							strValue = oNode.InnerText;

							if (strValue.Length > 0)
								bool.TryParse(strValue, out m_bSpecialOrderQuote);

							break;

						case "SpecialOrderUserRequestedReview":
							strValue = oNode.InnerText;

							if (strValue.Length > 0)
								bool.TryParse(strValue, out m_bSpecialOrderUserRequestedReview);

							break;

						case "SpecialOrderStatusID":
							strValue = oNode.InnerText;

							if (strValue.Length > 0)
								int.TryParse(strValue, out m_iSpecialOrderStatusID);

							break;

						case "SpecialOrderWorkStatus":
							strValue = oNode.InnerText;
							int iSpecialOrderWorkStatus;

							if (strValue.Length > 0)
							{
								// Parsed into a local, so non-numeric text leaves
								// SpecialOrderWorkStatus as it was instead of resetting it.
								if (int.TryParse(strValue, out iSpecialOrderWorkStatus))
								{
									this.SpecialOrderWorkStatus = (SpecialOrderWorkStatuses)iSpecialOrderWorkStatus;
								}
							}

							break;

						case "SpecialOrderExtraFieldsXml":
							// OuterXml keeps the SpecialOrderExtraFieldsXml wrapper element
							// itself, not just its contents.
							this.SpecialOrderExtraFieldsXml = oNode.OuterXml;
							break;

						case "SpecialOrderProcessComplete":
							strValue = oNode.InnerText;

							if (strValue.Length > 0)
								bool.TryParse(strValue, out m_bSpecialOrderProcessComplete);

							break;

						case "SpecialOrderApprovalNotes":
							this.SpecialOrderApprovalNotes = oNode.InnerText;
							break;

						case "SpecialOrderAttachmentFileName":
							this.SpecialOrderAttachmentFileName = oNode.InnerText;
							break;

						case "SpecialOrderAttachmentData":
							strValue = oNode.InnerText;

							if (strValue.Length > 0)
								this.SpecialOrderAttachmentData = Convert.FromBase64String(strValue);
							break;

						case "SpecialOrderAttachmentFileNameMulti":
							// A bare name selects only direct children with that name. The array
							// is sized from the match count, so with no matching children it
							// becomes an empty array that replaces the old one.
							XmlNodeList oXmlNodeListFileNames = oNode.SelectNodes("SpecialOrderAttachmentFileName");
							if (oXmlNodeListFileNames != null)
							{
								this.SpecialOrderAttachmentFileNameMulti = new string[oXmlNodeListFileNames.Count];

								for (int iFileName = 0; iFileName < oXmlNodeListFileNames.Count; iFileName++)
								{
									this.SpecialOrderAttachmentFileNameMulti[iFileName] = oXmlNodeListFileNames[iFileName].InnerText;
								}
							}
							break;

						case "SpecialOrderAttachmentDataMulti":
							XmlNodeList oXmlNodeListFileData = oNode.SelectNodes("SpecialOrderAttachmentData");
							if (oXmlNodeListFileData != null)
							{
								// Entries whose text is empty stay null in the jagged array, so
								// positions still follow the order of the
								// SpecialOrderAttachmentData children.
								this.SpecialOrderAttachmentDataMulti = new byte[oXmlNodeListFileData.Count][];

								for (int iFileData = 0; iFileData < oXmlNodeListFileData.Count; iFileData++)
								{
									strValue = oXmlNodeListFileData[iFileData].InnerText;

									if (strValue.Length > 0)
										this.SpecialOrderAttachmentDataMulti[iFileData] = Convert.FromBase64String(strValue);
								}
							}
							break;

						case "ShipHash":
							m_sShipHash = GetAttrValue(oNode, 0);
							break;

						case "SpecialOrderQuoteSoft":
							strValue = oNode.InnerText;

							if (strValue.Length > 0)
								bool.TryParse(strValue, out m_bSpecialOrderQuoteSoft);

							break;
						case "specialorderexpiredate":
							SpecialOrderExpireDate = DateTime.ParseExact(GetAttrValue(oNode, 0), "yyyy-MM-dd", FormatProvider);
							break;
						case "specialorderquantityreapproval":
							SpecialOrderQuantityReapproval = bool.Parse(GetAttrValue(oNode, 0));
							break;
						case "PartialDataOnly":
							this.PartialDataOnly = bool.Parse(GetAttrValue(oNode, 0));
							break;
						case "lineitemmasters":
							// Every child node is passed with no element-type filter, and each
							// result goes through AddLineItemMaster rather than straight into a
							// list.
							foreach (XmlNode xmlNode in oNode.ChildNodes)
							{
								oLineItemMaster = new clsLineItemMaster(0);
								oLineItemMaster.LoadSerialization(xmlNode);
								this.AddLineItemMaster(oLineItemMaster);
							}
							break;
						case "DiscountPercent":
							m_dDiscountPercent = Convert.ToDouble(GetAttrValue(oNode, 0), FormatProvider);
							break;
						case "DiscountAmount":
							m_dDiscountAmount = Convert.ToDouble(GetAttrValue(oNode, 0), FormatProvider);
							break;
						case "PaymentDiscountPercent":
							m_dPaymentDiscountPercent = Convert.ToDouble(GetAttrValue(oNode, 0), FormatProvider);
							break;
						case "PaymentDiscountAmount":
							m_dPaymentDiscountAmount = Convert.ToDouble(GetAttrValue(oNode, 0), FormatProvider);
							break;
						case "TaxRatePercent":
							m_dTaxRatePercent = Convert.ToDouble(GetAttrValue(oNode, 0), FormatProvider);
							break;
						case "TaxRateAmount":
							m_dTaxRateAmount = Convert.ToDouble(GetAttrValue(oNode, 0), FormatProvider);
							break;
						case "DepositInformation":
							// The rounding settings passed in are whatever
							// m_RoundPricesBeforeStoring and m_iPercentRoundingPrecision hold when
							// this element is reached; this method never sets them.
							// PaymentInformation below is built the same way.
							m_oDepositInformation = new PaymentInformation(oNode.OuterXml, m_RoundPricesBeforeStoring, m_iPercentRoundingPrecision);
							break;
						case "PaymentInformation":
							m_oPaymentInformation = new PaymentInformation(oNode.OuterXml, m_RoundPricesBeforeStoring, m_iPercentRoundingPrecision);
							break;
						case "alllineitemmasters":
							// Because alAllLineItemMasters survives across loads, these GUIDs are
							// appended to any already in the list, including duplicates.
							foreach (XmlNode lineItemMasterNode in oNode.ChildNodes)
							{
								this.alAllLineItemMasters.Add(new Guid(GetAttrValue(lineItemMasterNode, 0)));
							}
							break;
						case "SiteMeasurementDate":
							// Minutes without seconds here, yyyy-MM-dd HH:mm, unlike the other
							// timestamps.
							this.m_dtSiteMeasurementDate = DateTime.ParseExact(GetAttrValue(oNode, 0), "yyyy-MM-dd HH:mm", FormatProvider);
							break;
						case "SiteMeasurementStatus":
							int iSiteMeasurementStatus = -1;
							// As with fob, failed parsing leaves 0 in the local, so the status
							// becomes the member with value 0; only a negative number leaves it
							// unchanged.
							int.TryParse(GetAttrValue(oNode, 0), out iSiteMeasurementStatus);
							if (iSiteMeasurementStatus >= 0)
							{
								this.m_iSiteMeasurementStatus = (SiteMeasurementStatuses)iSiteMeasurementStatus;
							}
							break;
						case "clientintegrationid":
							this.ClientIntegrationID = GetAttrValue(oNode, 0);
							break;
						case "clientintegrationid2":
							this.ClientIntegrationID2 = GetAttrValue(oNode, 0);
							break;
						case "lot":
							this.Lot = GetAttrValue(oNode, 0);
							break;
						case "block":
							this.Block = GetAttrValue(oNode, 0);
							break;
						case "model":
							this.Model = GetAttrValue(oNode, 0);
							break;
						case "teammember":
							this.TeamMember = GetAttrValue(oNode, 0);
							break;
						case "CurrencyID":
							this.CurrencyID = Convert.ToInt32(GetAttrValue(oNode, 0));
							break;
						case "LastQuoteHeaderChange":
							strValue = GetAttrValue(oNode, 0);
                            try
                            {
                                // The exact timestamp pattern is tried first; the fallback Parse
                                // is not guarded, so text that neither accepts throws out of the
                                // load.
                                this.LastQuoteHeaderChange = System.DateTime.ParseExact(strValue, "yyyy-MM-dd HH:mm:ss", FormatProvider);
                            }
                            catch
                            {
                                this.LastQuoteHeaderChange = System.DateTime.Parse(strValue, FormatProvider);
                            }
							break;
						case "ServiceType":
                            this.ServiceType = (ServiceTypes)System.Convert.ToInt32(oNode.InnerText);
							break;
						case "PKCustomSetupChargeRemoved":
                            this.PKCustomSetupChargeRemoved = System.Convert.ToBoolean(GetAttrValue(oNode, 0));
							break;
						case "AllLinesPastLRD":
                            this.AllLinesPastLRD = System.Convert.ToBoolean(GetAttrValue(oNode, 0));
							break;
						case "QuoteWFInfo":
							this.QuoteWFInfo.LoadSerialization(oNode.InnerXml);
							break;
						case "TemplateInfo":
							this.TemplateInfo.LoadSerialization(oNode.InnerXml);
							break;
						case "RetentionBillDate":
							// Parsed with the document culture and no fixed pattern, regardless of
							// NewDateFormat.
							this.RetentionBillDate = DateTime.Parse(oNode.InnerText, FormatProvider);
							break;
						case "ShippingBranchID":
							strValue = oNode.InnerText;
							// Empty text keeps the previous ShippingBranchID; any other text must
							// be a valid GUID.
							if (string.IsNullOrEmpty(strValue))
							{
								// no op
							}
							else
							{
								this.ShippingBranchID = new Guid(strValue);
							}
							break;
                        case "TwoStepCompanyMarkupPriceType":
                            int iTwoStepCompanyMarkupPriceType;
                            // Parsed into a local, so unparseable text leaves the markup price
                            // type unchanged.
                            if (int.TryParse(oNode.InnerText, out iTwoStepCompanyMarkupPriceType))
                            {
                                this.TwoStepCompanyMarkupPriceType = (TwoStepCompanyMarkupPriceTypes)iTwoStepCompanyMarkupPriceType;
                            }
							break;
                        case "TwoStepCompanyDiscounts":
                            this.TwoStepCompanyDiscounts.LoadSerialization(oNode.InnerXml);
							break;

                        case "ManufacturingStatus":
                            this.ManufacturingStatus = (ZALDETIA.CommonLibrary.Scheduling.ScheduledStatus)Convert.ToInt32(oNode.InnerText);
                            break;

                        case "TotalDealerPrice":
                            // These totals are stored as double and parsed with the document
                            // culture; a missing or non-numeric value throws.
                            m_dTotalDealerPrice = Double.Parse(GetAttrValue(oNode, 0), FormatProvider);
                            break;
                        case "TotalTwoStepPrice":
                            m_dTotalTwoStepPrice = Double.Parse(GetAttrValue(oNode, 0), FormatProvider);
                            break;
                        case "TotalCustomerPrice":
                            m_dTotalCustomerPrice = Double.Parse(GetAttrValue(oNode, 0), FormatProvider);
                            break;
                        case "OriginalTotalCustomerPrice":
                            m_dbOriginalTotalCustomerPrice = Double.Parse(GetAttrValue(oNode, 0), FormatProvider);
                            break;
                        case "TotalCustomerPriceWithoutDiscount":
                            this.TotalCustomerPriceWithoutDiscount = Double.Parse(GetAttrValue(oNode, 0), FormatProvider);
                            break;
                        case "TotalDealerPriceWithoutDiscount":
                            this.TotalDealerPriceWithoutDiscount = Double.Parse(GetAttrValue(oNode, 0), FormatProvider);
                            break;
                        case "ShipDateExclusionDictionary":
                            // The exclusion dictionary receives the whole node and parses it
                            // itself.
                            this.ShipDateExclusions.LoadSerialization(oNode);
                            break;
                        case "ShipDateLocked":
                            this.ShipDateLocked = bool.Parse(GetAttrValue(oNode, 0));
                            break;
                        case "ForceReorderFromVendor":
                            this.ForceReorderFromVendor = bool.Parse(oNode.InnerText); 
                            break;
                        case "ExtendedInstallWarranty":
                            this.ExtendedInstallWarranty = bool.Parse(oNode.InnerText);
                            break;
                        case "DevFundStatus":
                            this.DevFundStatus = (DevFundStatuses)Convert.ToInt32(oNode.InnerText);
                            break;
                        case "DevFundDate":
                            DateTime parseDate;
                            // TryParse without a provider reads the current culture, and on
                            // failure DevFundDate is left unchanged.
                            if(DateTime.TryParse(oNode.InnerText, out parseDate))
                                this.DevFundDate = parseDate;
                            break;
						case "DevFundEst":
                            decimal parseDecimalResult;
						    // The recorded culture in FormatProvider applies. A value that
						    // does not parse keeps the previous DevFundEst.
						    if(decimal.TryParse(oNode.InnerText, NumberStyles.Number, FormatProvider, out parseDecimalResult))
						        this.DevFundEst = parseDecimalResult;
						    break;
                        case "AssociatedProductGroups":
                            foreach (XmlNode productGroupNode in oNode.ChildNodes)
                            {
                                strValue = productGroupNode.InnerText;
                                // Duplicates and empty entries are skipped here, while
                                // BaseProductGroups below drops only empty entries and keeps
                                // repeats.
                                if (strValue.Length > 0 && !this.AssociatedProductGroups.Contains(strValue))
                                {
                                    this.AssociatedProductGroups.Add(strValue);
                                }
                            }
                            break;
                        case "BaseProductGroups":
                            foreach (XmlNode productGroupNode in oNode.ChildNodes)
                            {
                                strValue = productGroupNode.InnerText;
                                if (strValue.Length > 0)
                                {
                                    this.BaseProductGroups.Add(strValue);
                                }
                            }
                            break;
                        case "QuoteShell":
                            this.QuoteShell = bool.Parse(oNode.InnerText);
                            break;
                        case "NumberOfTimesOrdered":
                            strValue = oNode.InnerText;
                            int iNumberOfTimesOrdered;
                            // Both an empty value and a non-numeric value leave
                            // NumberOfTimesOrdered unchanged.
                            if (strValue.Length > 0 && int.TryParse(strValue, out iNumberOfTimesOrdered))
                            {
                                this.NumberOfTimesOrdered = iNumberOfTimesOrdered;
                            }
                            break;
                        case "WebContainerType":
                            this.WebContainerType = (WebContainerType)System.Convert.ToInt32(oNode.InnerText);
                            break;
						case "POOrderRoutingID":
							POOrderRoutingID = Int32.Parse(oNode.InnerText);
							break;
                        case "ABTestCodes":
                            this.TestCodes.LoadSerialization(oNode);
                            break;
                        case "QuoteEffectiveDate":
                            // Uses InvariantCulture directly instead of FormatProvider, so the
                            // document's CultureInfo attribute has no effect here.
                            this.EffectiveDate = new DateTime?(System.DateTime.ParseExact(oNode.InnerText, "yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture));
                            break;
                        case "QuoteEffectiveDateOverridden":
                            this.m_bIsEffectiveDateOverridden = bool.Parse(oNode.InnerText);
                            break;
                    case "HashCodeTypeVersion":
                        // Overrides the Legacy default set before the loop.
                        this.HashCodeTypeVersion = (QuoteHashCodeTypeVersion)Convert.ToInt32(oNode.InnerText);
                        break;
						default:
							// Unknown element names land here and are ignored.
							break;
					}
				}
			}

			// Reached only when every element parsed or had its error swallowed; an exception
			// earlier leaves PIT and QuoteHeader as they were before the call.
			this.PIT = oPIT;
			// The header is always a new object, so a document with no quoteheader element still
			// replaces the previous header with an empty one.
			this.QuoteHeader = oQuoteHeader;

			//Now that the managed accessory items have been parsed, set this to true
			//to ensure that we recalculate the data for the DataXML column.
			this.m_bManagedAccessoriesDirty = true;
		}
	}
}
