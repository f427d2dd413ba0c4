/*
 * Writes one line item master into the report XML as a LineItemMaster element, decides which line
 * items a report should include, and formats quote pricing totals as currency strings.
 * WriteLineItemMaster reads most of its text from instance fields such as LIMDescription and the
 * LIM price fields, which must be filled for this master before the call, and reads the rest from
 * the clsLineItemMaster passed in. Depending on ShowUnitConfig and ShowQA it either copies the
 * unit configuration XML unchanged or writes a question-and-answer summary built from it. It then
 * adds up weight for the lines that pass VerifyLineItem, which VerifyLineItemMaster also uses, and
 * hands the lines to WriteLineItems. Each Calculate method formats values taken from a
 * QuotePricingTotals object.
 */
#region Using Directives
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.Quotation;
using DorroTo.RenderControl.Primes;
using ZALDETIA.IDataAccess;
using ZALDETIA.IInvoiceCreator;
using ZALDETIA.User;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;
#endregion

namespace WeltaRia
{
	public partial class BaseInvoiceCreator : ZALDETIA.IInvoiceCreator.IInvoiceCreator
	{
		#region Protected MemberVariables and Commonly Used Strings
		/// <summary>
		/// Used to convert the Line Item Master details to the Report XML
		/// </summary>
		/// <param name="QuoteData">Header of the Quote and all associated data</param>
		/// <param name="oLIM">Line Item Master we are writing</param>
		/// <param name="myXmlTextWriter">Writer to append data to</param>
		protected virtual void WriteLineItemMaster(clsQuotation QuoteData, clsLineItemMaster oLIM, XmlWriterValidationWrapper myXmlTextWriter)
		{
			// Opens the LineItemMaster element that the last WriteEndElement of this method
			// closes; every start call below is paired with an end call, so adding an element
			// means adding both or the nesting shifts.
			myXmlTextWriter.WriteStartElement("LineItemMaster");
			myXmlTextWriter.WriteStartElement("LIMDescription");
			// The text comes from the LIMDescription field of this creator, not from oLIM, so the
			// caller must set these fields for the current master before calling.
			myXmlTextWriter.WriteString(this.LIMDescription);
			myXmlTextWriter.WriteEndElement();

            // The raw branch needs all four conditions: ShowUnitConfig set, a non-empty native
            // configuration, at least one line item, and the first line item (only the first is
            // checked) being a UnitConfigurator line. When it is taken the QA branch below is
            // skipped even if ShowQA is also set.
            if (ShowUnitConfig
				&& oLIM.UnitConfigurationNative != null && oLIM.UnitConfigurationNative.Length > 0
				&& oLIM.LineItems.Count > 0 && ((ZALDETIA.CommonLibrary.Quotation.clsLineItem)oLIM.LineItems[0]).ConfiguratorType == ZALDETIA.CommonLibrary.ConfiguratorTypes.UnitConfigurator)
            {
                // Stops processing of XML on my end.  Rely on the Unit Configuration being the best source of truth
                myXmlTextWriter.WriteRaw(oLIM.UnitConfiguration);
            }
			else if (ShowQA
				&& oLIM.UnitConfigurationNative != null && oLIM.UnitConfigurationNative.Length > 0
				&& oLIM.LineItems.Count > 0 && ((ZALDETIA.CommonLibrary.Quotation.clsLineItem)oLIM.LineItems[0]).ConfiguratorType == ZALDETIA.CommonLibrary.ConfiguratorTypes.UnitConfigurator)
            {
                // The parsed text is UnitConfiguration, while the branch test looked at
                // UnitConfigurationNative; LoadXml throws XmlException on malformed text, and
                // nothing here catches it.
                XmlDocument UnitXml = new XmlDocument();
                UnitXml.LoadXml(oLIM.UnitConfiguration);
                XmlNode oUnitNode = UnitXml.DocumentElement;
				if (oUnitNode != null)
				{
					// WindowSets is written whenever the document has a root, so a configuration
					// without a windowsets node still yields an empty WindowSets element carrying
					// only the Description attribute.
					myXmlTextWriter.WriteStartElement("WindowSets");
					myXmlTextWriter.WriteAttributeString("Description", "Taken from the unit XML.");
					// The relative XPath selects the first direct child element named windowsets
					// under the root.
					XmlNode oWindowSetsNode = oUnitNode.SelectSingleNode("windowsets");
					if (oWindowSetsNode != null && oWindowSetsNode.Name == "windowsets")
					{
						foreach (XmlNode oWindowSetNode in oWindowSetsNode.ChildNodes)
						{
							// Only children named windowset are written; other elements, text and
							// comments under windowsets are passed over.
							if (oWindowSetNode.Name == "windowset")
							{
								myXmlTextWriter.WriteStartElement("WindowSet");

								// Each child of the windows node is handed to WriteWindowQandA,
								// which writes its output inside the Windows element opened here.
								XmlNode oWindowsNode = oWindowSetNode.SelectSingleNode("windows");
								myXmlTextWriter.WriteStartElement("Windows");
								foreach (XmlNode oWindowNode in oWindowsNode.ChildNodes)
								{
									WriteWindowQandA(oWindowNode, myXmlTextWriter);
								}
								myXmlTextWriter.WriteEndElement();

								myXmlTextWriter.WriteEndElement();
							}
						}
					}
					myXmlTextWriter.WriteEndElement();

					// Same pattern as WindowSets: the WindowGroupings element is always written
					// once a root exists, and is empty when no windowgroupings node is found.
					myXmlTextWriter.WriteStartElement("WindowGroupings");
					myXmlTextWriter.WriteAttributeString("Description", "Taken from the unit XML.");
					XmlNode oWindowGroupingsNode = oUnitNode.SelectSingleNode("windowgroupings");
					if (oWindowGroupingsNode != null && oWindowGroupingsNode.Name == "windowgroupings")
					{
						foreach (XmlNode oWindowGroupingNode in oWindowGroupingsNode.ChildNodes)
						{
							if (oWindowGroupingNode.Name == "windowgrouping")
							{
								myXmlTextWriter.WriteStartElement("WindowGrouping");

								XmlNode oQuestionGroupsNode = oWindowGroupingNode.SelectSingleNode("questiongroups");
								if (oQuestionGroupsNode != null)
								{
									foreach (XmlNode oQuestionGroupNode in oQuestionGroupsNode.ChildNodes)
									{
										// The output element takes the source node's own name, so
										// every child of questiongroups is copied under whatever
										// element name it has, with no filtering by name.
										myXmlTextWriter.WriteStartElement(oQuestionGroupNode.Name);
										XmlNode oNode = oQuestionGroupNode.SelectSingleNode("name");
										if (oNode != null)
										{
											// The group name becomes element text taken from the
											// Value attribute of the name child.
											myXmlTextWriter.WriteElementString("name", oNode.Attributes["Value"].Value.ToString());
										}

										XmlNode oQuestionsNode = oQuestionGroupNode.SelectSingleNode("questions");
										if (oQuestionsNode != null)
										{
											// The questions element and each question element
											// below it also keep their source names.
											myXmlTextWriter.WriteStartElement(oQuestionsNode.Name);
											foreach (XmlNode oQuestionNode in oQuestionsNode.ChildNodes)
											{
												myXmlTextWriter.WriteStartElement(oQuestionNode.Name);
												oNode = oQuestionNode.SelectSingleNode("displayname");
												// Each question field is read from the Value
												// attribute of a child node; displayname and
												// answername are skipped when the node or its Value
												// attribute is absent.
												if (oNode != null && oNode.Attributes["Value"] != null)
												{
													myXmlTextWriter.WriteStartElement(oNode.Name);
													myXmlTextWriter.WriteString(oNode.Attributes["Value"].Value.ToString());
													myXmlTextWriter.WriteEndElement();
												}

												oNode = oQuestionNode.SelectSingleNode("answername");
												if (oNode != null && oNode.Attributes["Value"] != null)
												{
													myXmlTextWriter.WriteStartElement(oNode.Name);
													myXmlTextWriter.WriteString(oNode.Attributes["Value"].Value.ToString());
													myXmlTextWriter.WriteEndElement();
												}

												oNode = oQuestionNode.SelectSingleNode("currentfloatvalue");
												if (oNode != null)
												{
													// We print out the value if it isn't an answer with a value of -1
													// which is our NOP - No Placeholder
													if (oNode.Attributes["Value"].Value != "-1")
													{
														myXmlTextWriter.WriteStartElement(oNode.Name);
														myXmlTextWriter.WriteString(oNode.Attributes["Value"].Value.ToString());
														myXmlTextWriter.WriteEndElement();
													}
												}

												oNode = oQuestionNode.SelectSingleNode("currentstringvalue");
												if (oNode != null)
												{
													// An empty string value is left out entirely rather
													// than written as an empty element; visible below
													// follows the same rule.
													if (oNode.Attributes["Value"].Value != "")
													{
														myXmlTextWriter.WriteStartElement(oNode.Name);
														myXmlTextWriter.WriteString(oNode.Attributes["Value"].Value.ToString());
														myXmlTextWriter.WriteEndElement();
													}
												}

												oNode = oQuestionNode.SelectSingleNode("visible");
												if (oNode != null)
												{
													if (oNode.Attributes["Value"].Value != "")
													{
														myXmlTextWriter.WriteStartElement(oNode.Name);
														myXmlTextWriter.WriteString(oNode.Attributes["Value"].Value.ToString());
														myXmlTextWriter.WriteEndElement();
													}
												}

												oNode = oQuestionNode.SelectSingleNode("answeredby");
												// answeredby must parse as an int; the number is
												// cast to AnsweredBy and written by enum name, so a
												// value of "abc" writes nothing, and a number with
												// no matching enum member is written as its digits.
												int Lvalue;
												if (oNode != null)
												{
													if (oNode.Attributes["Value"].Value != "")
													{
														if (int.TryParse(oNode.Attributes["Value"].Value, out Lvalue))
														{
															myXmlTextWriter.WriteStartElement(oNode.Name);
															myXmlTextWriter.WriteString(((AnsweredBy)Lvalue).ToString());
															myXmlTextWriter.WriteEndElement();
														}
													}
												}
												// question end
												myXmlTextWriter.WriteEndElement();
											}
											// questions end
											myXmlTextWriter.WriteEndElement();
										}
										// questiongroup end
										myXmlTextWriter.WriteEndElement();
									}
								}
								// windowgrouping end
								myXmlTextWriter.WriteEndElement();
							}
						}
					}
					// Windowgroupings end
					myXmlTextWriter.WriteEndElement();
				}
			}
			// The price elements are written whichever branch ran above; each value is a string
			// field written as-is with no formatting here.
			myXmlTextWriter.WriteStartElement("LIMTotalPrice");
			myXmlTextWriter.WriteString(this.LIMTotalPrice);
			myXmlTextWriter.WriteEndElement();

			//
			// Additional pricing fields for each  Line item master
			//

			myXmlTextWriter.WriteStartElement("LIMTotalGrossPrice");
			myXmlTextWriter.WriteString(this.LIMTotalGrossPrice);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMDealerNetPrice");
			myXmlTextWriter.WriteString(this.LIMDealerNetPrice);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMCompanyNetPrice");
			myXmlTextWriter.WriteString(this.LIMCompanyNetPrice);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMCustomerNetPrice");
			myXmlTextWriter.WriteString(this.LIMCustomerNetPrice);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMPromoSavingsTotal");
			myXmlTextWriter.WriteString(this.LIMPromoSavingsTotal);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMImageFilename");
			// Scaling factors become percentages rounded to three decimals, e.g. 0.123456 times
			// 100 is 12.3456, written as 12.346; Convert.ToString uses the current culture for the
			// decimal separator.
			myXmlTextWriter.WriteAttributeString("ScaledPercentageHeight", Convert.ToString(Math.Round((this.ImageScalingHeight * 100), 3)));
			myXmlTextWriter.WriteAttributeString("ScaledPercentageWidth", Convert.ToString(Math.Round((this.ImageScalingWidth * 100), 3)));

			myXmlTextWriter.WriteString(this.LIMImageFilename);
			myXmlTextWriter.WriteEndElement();

			// LIMAdditionalDrawings is always written and stays empty when the drawings list is
			// null.
			myXmlTextWriter.WriteStartElement("LIMAdditionalDrawings");
			if (LimAdditionalDrawings != null)
			{
				foreach (InvoiceDrawing drawing in LimAdditionalDrawings)
				{
					myXmlTextWriter.WriteStartElement("LIMAdditionalDrawing");

					myXmlTextWriter.WriteStartElement("DrawingName");
					myXmlTextWriter.WriteString(drawing.Name);
					myXmlTextWriter.WriteEndElement();

					myXmlTextWriter.WriteStartElement("B64Drawing");
					// The drawing is already a base64 string and is written as plain element text.
					myXmlTextWriter.WriteString(drawing.DrawingAsB64edByteArray);
					myXmlTextWriter.WriteEndElement();

					myXmlTextWriter.WriteStartElement("Windows");
					myXmlTextWriter.WriteString(drawing.Windows);
					myXmlTextWriter.WriteEndElement();

					myXmlTextWriter.WriteEndElement();
				}
			}

			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMQTY");
			myXmlTextWriter.WriteString(this.LIMQTY);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMLeadtime");
			myXmlTextWriter.WriteString(this.LIMLeadtime);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMRoom");
			myXmlTextWriter.WriteString(this.LIMRoom);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMLineNumber");
			myXmlTextWriter.WriteString(this.LIMLineNumber);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMLineQuantity");
			myXmlTextWriter.WriteString(this.LIMLineQuantity);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("ConfiguratorPKVersion");
			myXmlTextWriter.WriteString(this.LIMConfiguratorPKVersion);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMItemID");
			myXmlTextWriter.WriteString(this.LIMItemID);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMToken");
			myXmlTextWriter.WriteString(this.LIMToken);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("DescriptionXML");
			// WriteRaw inserts the description XML unescaped, so the field must hold a well-formed
			// fragment or the report XML is broken.
			myXmlTextWriter.WriteRaw(this.sLIMDescriptionXML);
			myXmlTextWriter.WriteEndElement();

			// LIMDescriptionXMLParsable is always emitted; it is empty when there is no
			// description XML.
			if (!string.IsNullOrEmpty(sLIMDescriptionXML))
			{
				// The serialized descriptions are flattened to text: each one gives its Header,
				// Title and Tag lines, then one line per pair as name, tab, value, e.g. Color and
				// White become "Color\tWhite".
				List<clsBrokenOutDescription> OutList = clsBrokenOutDescriptionHelper.LoadSerialization(sLIMDescriptionXML);
				StringBuilder sDescription = new StringBuilder();
				foreach (clsBrokenOutDescription oBroke in OutList)
				{
					sDescription.AppendLine(oBroke.Header);
					sDescription.AppendLine(oBroke.Title);
					sDescription.AppendLine(oBroke.Tag);
					foreach (clsNameValue oNameValue in oBroke.NameValueList)
					{
						sDescription.Append(oNameValue.Name + "\t");
						sDescription.AppendLine(oNameValue.Value);
					}
				}
				myXmlTextWriter.WriteStartElement("LIMDescriptionXMLParsable");
				myXmlTextWriter.WriteString(sDescription.ToString());
				myXmlTextWriter.WriteEndElement();
			}
			else
			{
				myXmlTextWriter.WriteStartElement("LIMDescriptionXMLParsable");
				myXmlTextWriter.WriteString("");
				myXmlTextWriter.WriteEndElement();
			}

			// A null SKU is replaced by an empty string and stored back into the field, so the
			// field is changed as a side effect of writing.
			if (this.LIMClientSKUNumber == null)
				this.LIMClientSKUNumber = string.Empty;
			myXmlTextWriter.WriteStartElement("LIMClientSKUNumber");
			myXmlTextWriter.WriteString(this.LIMClientSKUNumber);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("FromQuoteTemplate");
			myXmlTextWriter.WriteString(this.sFromQuoteTemplate);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("BrandID");
			myXmlTextWriter.WriteString(this.BrandID);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("BrandName");
			myXmlTextWriter.WriteString(this.BrandName);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("VendorName");
			myXmlTextWriter.WriteString(this.LIMVendorName);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("VendorIndependentPricing");
			myXmlTextWriter.WriteString(this.LIMVendorIndependentPricing);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("ViewOpenings");
			// Each view opening writes its geometry, type, photo and confirmation fields as
			// ToString text, which follows the current culture for numbers.
			foreach (FENMEROWebViewOpening webViewOpening in oLIM.ViewOpenings)
			{
				myXmlTextWriter.WriteStartElement("ViewOpening");
				myXmlTextWriter.WriteStartElement("ViewOpeningHeight");
				myXmlTextWriter.WriteString(webViewOpening.Height.ToString());
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("ViewOpeningLowerLeftX");
				myXmlTextWriter.WriteString(webViewOpening.LowerLeftX.ToString());
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("ViewOpeningLowerLeftY");
				myXmlTextWriter.WriteString(webViewOpening.LowerLeftY.ToString());
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("ViewOpeningLowerRightX");
				myXmlTextWriter.WriteString(webViewOpening.LowerRightX.ToString());
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("ViewOpeningLowerRightY");
				myXmlTextWriter.WriteString(webViewOpening.LowerRightY.ToString());
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("ViewOpeningMeasurementType");
				myXmlTextWriter.WriteString(webViewOpening.MeasurementType.ToString());
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("ViewOpeningName");
				myXmlTextWriter.WriteString(webViewOpening.Name);
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("ViewOpeningPhotoID");
				myXmlTextWriter.WriteString(webViewOpening.PhotoID.ToString());
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("ViewOpeningType");
				myXmlTextWriter.WriteString(webViewOpening.OpeningType.ToString());
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("ViewOpeningUpperLeftX");
				myXmlTextWriter.WriteString(webViewOpening.UpperLeftX.ToString());
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("ViewOpeningUpperLeftY");
				myXmlTextWriter.WriteString(webViewOpening.UpperLeftY.ToString());
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("ViewOpeningUpperRightX");
				myXmlTextWriter.WriteString(webViewOpening.UpperRightX.ToString());
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("ViewOpeningUpperRightY");
				myXmlTextWriter.WriteString(webViewOpening.UpperRightY.ToString());
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("ViewOpeningWidth");
				myXmlTextWriter.WriteString(webViewOpening.Width.ToString());
				myXmlTextWriter.WriteEndElement();
				myXmlTextWriter.WriteStartElement("ViewOpeningConfirmed");
				myXmlTextWriter.WriteString(webViewOpening.Confirmed.ToString());
				myXmlTextWriter.WriteEndElement();

				myXmlTextWriter.WriteEndElement();
			}
			myXmlTextWriter.WriteEndElement();

            // PKVendorBackendName is written only when it holds text; otherwise the element is
            // left out.
            if (!string.IsNullOrEmpty(PKVendorBackendName))
            {
                myXmlTextWriter.WriteElementString("PKVendorBackendName", PKVendorBackendName);
            }

            WriteReportValue(oLIM.ReportValues, myXmlTextWriter);
            
            // Drawing primes are written only when bIncludeDrawingPrimes is set and serialized
            // data exists; if conversion returns null, an empty PrimeContainers element is still
            // written.
            if (bIncludeDrawingPrimes)
            {
                if (oLIM.SerializedDrawingPrimes != null)
                {
                    myXmlTextWriter.WriteStartElement("PrimeContainers");

                    PrimeConverter converter = new PrimeConverter();

                    ArrayList primes = converter.ConvertStreamToPrimes(oLIM.SerializedDrawingPrimes);
                    if (primes != null)
                    {
                        foreach (object oPrime in primes)
                        {
                            // Entries that are not PrimeContainer objects are skipped silently.
                            PrimeContainer prime = oPrime as PrimeContainer;
                            if (prime != null)
                            {
                                myXmlTextWriter.WriteStartElement("PrimeContainer");
                                // Each container's own serialization is inserted raw inside its
                                // PrimeContainer element.
                                myXmlTextWriter.WriteRaw(prime.GetSerialization());
                                myXmlTextWriter.WriteEndElement();
                            }
                        }
                    }

                    myXmlTextWriter.WriteEndElement();
                }
            }

			myXmlTextWriter.WriteStartElement("LineItems");

			// Adds Weight times Quantity to the LIMWeight field for each line that passes
			// VerifyLineItem, e.g. weight 12.5 and quantity 2 add 25. This method never resets
			// LIMWeight, so its starting value comes from the creator's state before the call.
			foreach (clsLineItem oLI in oLIM)
			{
				if (VerifyLineItem(oLI, QuoteData))
				{
					LIMWeight += ((oLI.Weight * (float)(oLI.Quantity)));
				}
			}

			// WriteLineItems writes the individual lines inside the LineItems element opened
			// above.
			this.WriteLineItems(new WriteLineItemsParams(QuoteData, oLIM, myXmlTextWriter));
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMField1");
			myXmlTextWriter.WriteString(this.LIMField1);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMField2");
			myXmlTextWriter.WriteString(this.LIMField2);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMField3");
			myXmlTextWriter.WriteString(this.LIMField3);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMField4");
			myXmlTextWriter.WriteString(this.LIMField4);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMField5");
			myXmlTextWriter.WriteString(this.LIMField5);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMField6");
			myXmlTextWriter.WriteString(this.LIMField6);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMField7");
			myXmlTextWriter.WriteString(this.LIMField7);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMField8");
			myXmlTextWriter.WriteString(this.LIMField8);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMField9");
			myXmlTextWriter.WriteString(this.LIMField9);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMField10");
			myXmlTextWriter.WriteString(this.LIMField10);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMWeight");
			// Written after the line loop so that it includes the weight added above.
			myXmlTextWriter.WriteString(Convert.ToString(LIMWeight));
			myXmlTextWriter.WriteEndElement();

			// Custome Supplied Data
			myXmlTextWriter.WriteStartElement("LIMFieldXML");
			// The custom field XML is inserted raw and must be well formed.
			myXmlTextWriter.WriteRaw(this.LIMFieldXML);
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteStartElement("LIMCustomDataXML");
			// The hook receives the inner XmlWriter from GetWriter, so its output goes past the
			// wrapper; the base hook writes nothing, which leaves LIMCustomDataXML empty unless a
			// subclass overrides it.
			WriteCustomLineItemMasterFields(myXmlTextWriter.GetWriter(), QuoteData, oLIM);
			myXmlTextWriter.WriteEndElement();

            if (m_oAppConfig.ShowPublishVersion == true)
            {
                // A publish version of -1 is written as an empty element.
                int nPublishVersion = DataAccessObject.GetPublishVersion(oLIM.BrandID, oLIM.ProductKnowledgeVer);
                string sVal = nPublishVersion.ToString();
                if (sVal == "-1") { sVal = ""; }
				myXmlTextWriter.WriteStartElement("PublishVersion");
				myXmlTextWriter.WriteString(sVal);
				myXmlTextWriter.WriteEndElement();
            }
            
            // TouchQuote is written only when it exists and reports data; tablet information,
            // takeoff data and mismatches each serialize themselves straight to the inner writer.
            if (oLIM.TouchQuote != null && oLIM.TouchQuote.HasData())
            {
				myXmlTextWriter.WriteStartElement("TouchQuote");
                if (oLIM.TouchQuote.TabletInformation != null)
                {
                    oLIM.TouchQuote.TabletInformation.GetSerialization(myXmlTextWriter.GetWriter(), false);
                }
                foreach (TouchQuoteLineItemMasterTakeoffData oData in oLIM.TouchQuote.TakeoffData)
                {
                    oData.GetSerialization(myXmlTextWriter.GetWriter(), false);
                }
                foreach (TouchQuoteLineItemMasterMisMatch oData in oLIM.TouchQuote.MisMatches)
                {
                    oData.GetSerialization(myXmlTextWriter.GetWriter(), false);
                }
				myXmlTextWriter.WriteEndElement();
            }

			myXmlTextWriter.WriteStartElement("SourceLineItemMaster");
			// SourceLineItemMaster is written through ToString, and this element is the last one
			// before LineItemMaster closes.
			myXmlTextWriter.WriteString(oLIM.SourceLineItemMaster.ToString());
			myXmlTextWriter.WriteEndElement();

			myXmlTextWriter.WriteEndElement();
		}

		/// <summary>
		/// Override points for custom master and line fields; both base bodies are empty, so by
		/// default they add nothing.
		/// </summary>
		protected virtual void WriteCustomLineItemMasterFields(System.Xml.XmlWriter myXmlTextWriter, clsQuotation QuoteData, clsLineItemMaster oLIM) { }
		protected virtual void WriteCustomLineItemFields(System.Xml.XmlWriter myXmlTextWriter, clsQuotation QuoteData, clsLineItemMaster oLIM, clsLineItem oLI, Guid ParentLineItemID) { }
		/// <summary>
		/// Verify that a Line Item Master is valid as a whole based on the criteria of the LIM and its Quote
		/// </summary>
		/// <param name="LIM">LIM we are verifying</param>
		/// <param name="QuoteData">Quote/Order header this LIM is under</param>
		/// <returns>TRUE if the Line Item Master has a line that is in agreement that what the report needs</returns>
		public bool VerifyLineItemMaster(clsLineItemMaster LIM, clsQuotation QuoteData)
		{
            // The brand check runs first, so a master with a disallowed brand is hidden whatever
            // its lines contain.
            if(m_bHideLinesForInaccessibleBrands && QuoteData.LineHasDisallowedBrand(LIM))
                return false;

			// Stays false for a master with no line items, so an empty master is never reported.
			bool lineItemWasValid = false;

			foreach (clsLineItem LI in LIM.LineItems)
			{
				// Stops at the first line that passes, since one printable line is enough to print
				// the master.
				if (VerifyLineItem(LI, QuoteData))
				{
					lineItemWasValid = true;
					break;
				}
			}

			return lineItemWasValid;
		}
        /// <summary>
        /// Check and return any line item that needs to be printed
        /// </summary>
        /// <param name="LI">Line Item </param>
        /// <param name="QuoteData">Header of the Quote/Order of this line item</param>
        /// <returns>TRUE if the line item is valid to be printed.</returns>
        public bool VerifyLineItem(clsLineItem LI, clsQuotation QuoteData)
        {
            // With PrintLinesByDate, lines last modified before LastEditDate are dropped; a line
            // modified exactly at that date still passes.
            if (m_oReportOptions.PrintLinesByDate)
            {
                if (LI.LastModified < m_oReportOptions.LastEditDate)
                    return false;
            }

            // Make sure hidden components are NOT printed
            if (LI.HiddenLine)
                return false;

            // Allow Reports to exclude canceled lines
            if (LI.Canceled == CanceledStatus.True)
            {
                // Canceled lines print when m_bIncludeCanceledLines is set or the app config
                // exists and does not exclude them; with no app config and the flag off they are
                // dropped. This check comes before the quantity check, so a canceled zero-quantity
                // line is decided here.
                if (m_bIncludeCanceledLines || (m_oAppConfig != null && !m_oAppConfig.ExcludeCancelledLineItemsInInvoiceReport))
                    return true;
                else
                    return false;
            }

            // Allow a +/- Qty to print in a PROD invoice.
            if (LI.Quantity == 0f)
            {
                // This Site Preference allows +/- 0 QTY line items.
                if (m_oAppConfig != null && m_oAppConfig.EnableLineItemZeroQtyOnReports)
                    return true;
                // Some special cases for +/- Qty.
                if (LI.POLineItem != null && LI.POLineItem.OrderQty > 0f)
                    return true;
                // Zero-quantity add-to-order lines print.
                if (LI.ConfiguratorType == ConfiguratorTypes.AddToOrderConfigurator && LI.Canceled != CanceledStatus.True)
                    return true;
                // A zero-quantity line whose PO line has a book date later than DateTime.MinValue
                // prints only when it is a unit or final site line that is neither canceled nor
                // deleted.
                if (LI.POLineItem != null && LI.POLineItem.BookDate > DateTime.MinValue)
                {
                    if (LI.ConfiguratorType == ConfiguratorTypes.UnitConfigurator || LI.ConfiguratorType == ConfiguratorTypes.FinalSite)
                        if (LI.Canceled != CanceledStatus.True && LI.Deleted == false)
                            return true;
                }
                // They've disabled any +- 0 QTY line items.  Skip.
                return false;
            }

            // Any other visible line with a nonzero quantity, negative ones included, prints.
            return true;
        }

        /// <summary>
        /// Calculates the quote freight total.
        /// </summary>
        /// <param name="QuoteData">The quote data.</param>
        /// <returns></returns>
        public string CalculateQuoteFreightTotal(QuotePricingTotals TotalPricingValues, clsQuotation QuoteData)
        {
            // The "c" format uses the current culture's currency symbol and separators, e.g.
            // 1234.5 becomes "$1,234.50" under en-US; the other Calculate methods format the same
            // way.
            return TotalPricingValues.CustomerTotalFreightCharge.ToString("c");
        }

        public string CalculateQuoteLaborTotal(QuotePricingTotals TotalPricingValues, clsQuotation QuoteData)
        {
            return TotalPricingValues.CustomerTotalLaborCharge.ToString("c");
        }

        /// <summary>
        /// Virtual so subclasses can change the discount figure; the base version formats
        /// DealerSubTotal.
        /// </summary>
        public virtual string CalculateQuoteTotalDiscount(QuotePricingTotals TotalPricingValues, clsQuotation QuoteData, decimal CashDeposit)
        {
            return TotalPricingValues.DealerSubTotal.ToString("c");
        }

        public string CalculateQuoteTotalCustomer(QuotePricingTotals TotalPricingValues, clsQuotation QuoteData)
        {
            return TotalPricingValues.CustomerSubTotalExtended.ToString("c");
        }

        public string CalculateQuoteTotalProfit(QuotePricingTotals TotalPricingValues, clsQuotation QuoteData)
        {
            return TotalPricingValues.TotalProfit.ToString("c");
        }

        /// <summary>
        /// Returns Sales Tax Customer Total
        /// </summary>
        /// <param name="TotalPricingValues"></param>
        /// <param name="QuoteData"></param>
        /// <returns></returns>
        public string CalculateQuoteSalesTax(QuotePricingTotals TotalPricingValues, clsQuotation QuoteData)
        {
			return TotalPricingValues.CustomerTotalSalesTax.ToString("c");
        }
		/// <summary>
		/// should be Customer
		/// </summary>
		/// <param name="TotalPricingValues"></param>
		/// <param name="QuoteData"></param>
		/// <returns></returns>
        public string CalculateQuoteSubTotal(QuotePricingTotals TotalPricingValues, clsQuotation QuoteData)
        {

            // The value formatted is DealerSubTotal.
            return TotalPricingValues.DealerSubTotal.ToString("c");

        }

		/// <summary>
		/// Should be Dealer List Price
		/// </summary>
		/// <param name="TotalPricingValues"></param>
		/// <param name="QuoteData"></param>
		/// <returns></returns>
        public string CalculateQuoteTotalListPrice(QuotePricingTotals TotalPricingValues, clsQuotation QuoteData)
        {
            return TotalPricingValues.TotalListPrice.ToString("c");
        }

        /// <summary>
        /// Sums Weight times Quantity over every line of every master with no VerifyLineItem
        /// filtering, so hidden or canceled lines count too and the result can differ from the sum
        /// of the LIMWeight values.
        /// </summary>
        public float CalculateQuoteTotalWeight(clsQuotation QuoteData)
		{
			float LIMWeight = 0f;
			foreach (clsLineItemMaster LIM in QuoteData)
			{
				foreach (clsLineItem oLI in LIM)
				{
					LIMWeight += ((oLI.Weight * (float)(oLI.Quantity)));
				}
			}

			return LIMWeight;
		}


		/// <summary>
		/// total Component items - dealer
		/// </summary>
		/// <param name="TotalPricingValues"></param>
		/// <param name="QuoteData"></param>
		/// <returns></returns>
        public string CalculateTotalComponentItemsDealer(QuotePricingTotals TotalPricingValues, clsQuotation QuoteData)
        {
            return TotalPricingValues.DealerNonConfigPartsTotal.ToString("c");
        }

		/// <summary>
		/// total Component items - customer
		/// </summary>
		/// <param name="TotalPricingValues"></param>
		/// <param name="QuoteData"></param>
		/// <returns></returns>
        public string CalculateTotalComponentItems(QuotePricingTotals TotalPricingValues, clsQuotation QuoteData)
        {
            return TotalPricingValues.CustomerNonConfigPartsTotal.ToString("c");
        }

		/// <summary>
		/// total unit items - dealer
		/// </summary>
		/// <param name="TotalPricingValues"></param>
		/// <param name="QuoteData"></param>
		/// <returns></returns>
        public string CalculateTotalUnitItemsDealer(QuotePricingTotals TotalPricingValues, clsQuotation QuoteData)
        {
            return TotalPricingValues.DealerUnitTotal.ToString("c");
        }

		/// <summary>
		/// total uniot items - customer
		/// </summary>
		/// <param name="TotalPricingValues"></param>
		/// <param name="QuoteData"></param>
		/// <returns></returns>
        public string CalculateTotalUnitItems(QuotePricingTotals TotalPricingValues, clsQuotation QuoteData)
        {
            return TotalPricingValues.CustomerUnitTotal.ToString("c");
        }

		/// <summary>
		/// QuoteTotal
		/// </summary>
		/// <param name="TotalPricingValues"></param>
		/// <param name="QuoteData"></param>
		/// <returns></returns>
        public string CalculateQuoteTotalCustomerFinal(QuotePricingTotals TotalPricingValues, clsQuotation QuoteData)
        {
            return TotalPricingValues.CustomerGrandTotal.ToString("c");
        }

		/// <summary>
		/// Quote total dealer
		/// </summary>
		/// <param name="TotalPricingValues"></param>
		/// <param name="QuoteData"></param>
		/// <returns></returns>
        public string CalculateQuoteTotalDealer(QuotePricingTotals TotalPricingValues, clsQuotation QuoteData)
        {
            // Adds five totals before formatting, e.g. dealer subtotal 1000, freight 50, labor
            // 100, tax 80 and profit 200 give 1430, written as "$1,430.00" under en-US.
            return (TotalPricingValues.DealerSubTotal + TotalPricingValues.CustomerTotalFreightCharge +
                TotalPricingValues.CustomerTotalLaborCharge + TotalPricingValues.CustomerTotalSalesTax + TotalPricingValues.TotalProfit).ToString("c");
        }

		/// <summary>
		/// Quote SubTotal
		/// </summary>
		/// <param name="TotalPricingValues"></param>
		/// <param name="QuoteData"></param>
		/// <returns></returns>

        public string CalculateQuoteSubTotalDealer(QuotePricingTotals TotalPricingValues, clsQuotation QuoteData)
        {
            return TotalPricingValues.DealerSubTotal.ToString("c");
        }

		/// <summary>
		/// Quote total dealer final
		/// </summary>
		/// <param name="TotalPricingValues"></param>
		/// <param name="QuoteData"></param>
		/// <returns></returns>
        public string CalculateQuoteTotalDealerFinal(QuotePricingTotals TotalPricingValues, clsQuotation QuoteData)
        {
            // Formats DealerGrandTotal as it is, with no extra amounts added.
            return TotalPricingValues.DealerGrandTotal.ToString("c");
        }

		/// <summary>
		/// Quote total extended
		/// </summary>
		/// <param name="TotalPricingValues"></param>
		/// <param name="QuoteData"></param>
		/// <returns></returns>
        public string CalculateQuoteTotalExtended(QuotePricingTotals TotalPricingValues, clsQuotation QuoteData)
        {
            // Returns the same figure as CalculateQuoteTotalCustomer, the extended customer
            // subtotal.
            return TotalPricingValues.CustomerSubTotalExtended.ToString("c");
        }
		
		#endregion
	}
}
