/*
 * Serializes the quote header shown on this control into XML and copies the same on-screen
 * selections back onto the quote object. The control also builds and refreshes the header's
 * configurable fields. GenerateQuoteHeaderXML writes one QuoteHeader element in a single pass. The
 * element gets the default ship-to values from the client's shipping data, then one child element
 * per header control, then any configurable fields. After the element is closed, the method
 * assigns shipping, rush, sales, date and tax settings to the quote and pushes shipping and rush
 * down to every line item. AddConfigurableFields creates a label for each configured field and
 * then its control. UpdateConfigurableFields later re-runs the programming point against the
 * controls that already exist, and the XML writer reads those same label and control dictionaries.
 */
using System;
using System.Windows.Forms;
using System.Linq;
using System.Data;
using System.Xml;
using System.Drawing;
using DorroTo.ZALDETIACalendarControl;
using ZALDETIA.BaseQuoteHeaderCustomControl;
using WeltaRia.ProgrammingPoints;
using System.Globalization;
using ApplicationConfiguration = ZALDETIA.ApplicationConfiguration;

namespace WeltaRia
{
    /// <summary>
    /// Summary description for baseMainControl.
    /// </summary>
    public partial class baseMainControl : System.Windows.Forms.UserControl
    {
        #region GenerateXML

        /// <summary>
        /// Generates the quote header XML.
        /// </summary>
        /// <param name="myXmlTextWriter">The writer.</param>
        public void GenerateQuoteHeaderXML(XmlWriter myXmlTextWriter)
        {
            //opening node
            myXmlTextWriter.WriteStartElement("QuoteHeader");
            // Holds the selected shipping method so that its ID and Name can both be written.
            ShippingMethods oShippingMethod;
            // Numbers and dates written with this culture use the same format on every machine.
            // For example, a tax of 7.5 is written as "7.5" and not "7,5" under a comma-decimal
            // locale.
            var invariantCulture = CultureInfo.InvariantCulture;
            //get the shipping information that's checked as the default, to 
            //populate the quote header Route Code and Ship Lead Time
            //do this because the DNA doesn't carry these values, but the Control Center requires them
            _ = appObject.DataAccess.GetClientBilling(oQuote.ClientID);
            // The first table of this DataSet is the only one read. Its rows are scanned for the
            // client's default ship-to entry.
            DataSet dsShipping = appObject.DataAccess.GetClientShipping(oQuote.ClientID);
            // Both values stay empty when the client has no shipping rows or no row is marked as
            // the default. The RouteCode and ShipLeadTime elements are still written in that case,
            // with an empty Value.
            string sShipLeadTime = "";
            string sRouteCode = "";
            if (dsShipping.Tables[0].Rows.Count > 0)
            {
                foreach (DataRow drShipping in dsShipping.Tables[0].Rows)
                {
                    // Only a row whose DefaultShipAddress parses as the integer 1 is chosen. A
                    // value such as "True" or DBNull fails TryParse, so that row is skipped. The
                    // first matching row wins, and the break ignores any later defaults.
                    if (int.TryParse(drShipping["DefaultShipAddress"].ToString(), out int defaultShipAddress) && defaultShipAddress == 1)
                    {
                        sShipLeadTime = drShipping["ShipLeadTime"].ToString();
                        sRouteCode = drShipping["RouteCode"].ToString();
                        break;
                    }
                }
            }
            myXmlTextWriter.WriteStartElement("RouteCode");
            myXmlTextWriter.WriteAttributeString("Value", sRouteCode);
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("QuoteHeaderExpandableDateField");
            // This writes the value already stored on the quote. The quote's expandable date is
            // only updated from dtExpandable near the end of this method, after the XML is
            // written.
            myXmlTextWriter.WriteAttributeString("Value", oQuote.QuoteHeaderExpandableDateField.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ShipLeadTime");
            myXmlTextWriter.WriteAttributeString("Value", sShipLeadTime);
            myXmlTextWriter.WriteEndElement();

            //this is the element that controls what shipping method is selected on the QuoteHeader
            myXmlTextWriter.WriteStartElement("shippingmethod");
            //sets the string used to populate the Shipping Methods drop down menu
            if (comShippingMethod.SelectedItem != null)
            {
                // The combo's items are assumed to be ShippingMethods instances. When nothing is
                // selected, the shippingmethod element is written with no attributes at all.
                oShippingMethod = (ShippingMethods)this.comShippingMethod.SelectedItem;
                myXmlTextWriter.WriteAttributeString("Value", oShippingMethod.ID.ToString());
                myXmlTextWriter.WriteAttributeString("Name", oShippingMethod.Name);
            }

            myXmlTextWriter.WriteEndElement();


            //this is the element that controls what discount is selected on the QuoteHeader
            myXmlTextWriter.WriteStartElement("discount");
            // A null selection and an item whose text is empty are treated alike: both produce an
            // empty Value, not a missing attribute.
            if (comboDiscount.SelectedItem != null && comboDiscount.SelectedItem.ToString() != string.Empty)
            {
                PriceCode oPriceCode = (PriceCode)this.comboDiscount.SelectedItem;
                myXmlTextWriter.WriteAttributeString("Value", oPriceCode.sPriceCode);
            }
            else
            {
                myXmlTextWriter.WriteAttributeString("Value", "");
            }
            myXmlTextWriter.WriteEndElement();

            //this is the element that controls the text in the customdiscount field on the QuoteHeader
            myXmlTextWriter.WriteStartElement("customdiscount");
            myXmlTextWriter.WriteAttributeString("Value", this.textCustomDiscount.Text);
            myXmlTextWriter.WriteEndElement();

            //this is the element that controls the text in the ponumber field on the QuoteHeader
            myXmlTextWriter.WriteStartElement("ponumber");
            myXmlTextWriter.WriteAttributeString("Value", this.PONumber);
            myXmlTextWriter.WriteEndElement();

            //this is the element that controls the text in the tax1 field on the QuoteHeader
            myXmlTextWriter.WriteStartElement("tax1");
            myXmlTextWriter.WriteAttributeString("Value", tax1.ToString(invariantCulture));
            myXmlTextWriter.WriteEndElement();

            //this is the element that controls the text in the tax2 field on the QuoteHeader
            myXmlTextWriter.WriteStartElement("tax2");
            myXmlTextWriter.WriteAttributeString("Value", tax2.ToString(invariantCulture));
            myXmlTextWriter.WriteEndElement();

            //this is the element that controls the text in the tax3 field on the QuoteHeader
            myXmlTextWriter.WriteStartElement("tax3");
            // A null quote yields "0" here and for tax4. Tax1 and tax2 come from fields on this
            // control instead.
            myXmlTextWriter.WriteAttributeString("Value", oQuote == null ? "0" : oQuote.Tax3.ToString(invariantCulture));
            myXmlTextWriter.WriteEndElement();

            //this is the element that controls the text in the tax3name field on the QuoteHeader
            myXmlTextWriter.WriteStartElement("tax3name");
            myXmlTextWriter.WriteAttributeString("Value", txtTaxCode.Text);
            myXmlTextWriter.WriteEndElement();

            //this is the element that controls the text in the tax4 field on the QuoteHeader
            myXmlTextWriter.WriteStartElement("tax4");
            myXmlTextWriter.WriteAttributeString("Value", oQuote == null ? "0" : oQuote.Tax4.ToString(invariantCulture));
            myXmlTextWriter.WriteEndElement();



            myXmlTextWriter.WriteStartElement("Freight");
            //Freight
            var oFreight = GetClientBillingField("Freight");
            // When the client billing field is DBNull, the Freight element is written without any
            // Value attribute. This differs from elements such as discount, which write an empty
            // Value.
            if (oFreight != DBNull.Value)
            {
                var sFreight = Convert.ToString(oFreight);
                myXmlTextWriter.WriteAttributeString("Value", sFreight);
            }
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("ClientExtraField6");
            // Same handling as Freight: the element is always written, but the Value attribute is
            // left out when the billing field is DBNull.
            var oClientExtraField6 = GetClientBillingField("ExtraField6");
            if (oClientExtraField6 != DBNull.Value)
            {
                var sClientExtraField6 = Convert.ToString(oClientExtraField6);
                myXmlTextWriter.WriteAttributeString("Value", sClientExtraField6);
            }
            myXmlTextWriter.WriteEndElement();


            myXmlTextWriter.WriteStartElement("ClientExtraField7");
            var oClientExtraField7 = GetClientBillingField("ExtraField7");
            if (oClientExtraField7 != DBNull.Value)
            {
                var sClientExtraField7 = Convert.ToString(oClientExtraField7);
                myXmlTextWriter.WriteAttributeString("Value", sClientExtraField7);
            }
            myXmlTextWriter.WriteEndElement();

            //this is the element that controls the text in the dateneeded field on the QuoteHeader
            myXmlTextWriter.WriteStartElement("dateneeded");
            // The date is formatted with the invariant culture, so the text can be read back the
            // same way regardless of the user's locale.
            myXmlTextWriter.WriteAttributeString("Value", this.dtNeededBy.Value.ToString(invariantCulture));
            myXmlTextWriter.WriteEndElement();


            //store the settings from "application prefs" and "client settings"
            //regardless which one to use, we should store them in the same 

            myXmlTextWriter.WriteStartElement("ClientTaxCodeSource");
            // The tax code source enum is written as its integer value, and as element text rather
            // than a Value attribute.
            myXmlTextWriter.WriteString(((int)this.m_TaxCodeSource).ToString());
            myXmlTextWriter.WriteEndElement();

            // TaxExempt appears only when the flag is true. Any reader must treat a missing
            // element as not exempt.
            if (this.m_TaxExempt == true)
            {
                myXmlTextWriter.WriteStartElement("TaxExempt");
                    myXmlTextWriter.WriteString("true");
                myXmlTextWriter.WriteEndElement();
            }

            //this is the element that controls what shipping branch is selected on the QuoteHeader
            myXmlTextWriter.WriteStartElement("shippingbranch");
            if (oQuote != null)
            {
                // This selects the quote's stored branch in comboBranch first, so the branch
                // written below reflects the quote. The combo's selection is therefore changed as
                // a side effect of generating XML.
                this.SelectShippingBranch(oQuote.ShippingBranchID);
            }
            if (comboBranch.SelectedItem != null)
            {
                ShippingBranch _shippingBranch = (ShippingBranch)this.comboBranch.SelectedItem;
                myXmlTextWriter.WriteAttributeString("Value", _shippingBranch.ID.ToString());
                myXmlTextWriter.WriteAttributeString("Name", _shippingBranch.Name);
            }
            myXmlTextWriter.WriteEndElement();

            //this is the element that controls the text in the dropnumber field on the QuoteHeader
            myXmlTextWriter.WriteStartElement("dropnumber");
            myXmlTextWriter.WriteAttributeString("Value", this.textDropNumber.Text);
            myXmlTextWriter.WriteEndElement();

            //this is the element that controls the text in the comment field on the QuoteHeader
            myXmlTextWriter.WriteStartElement("comment");
            myXmlTextWriter.WriteAttributeString("Value", this.textComment.Text);
            myXmlTextWriter.WriteEndElement();

            //this is the element that controls what shipping zone is selected on the QuoteHeader
            myXmlTextWriter.WriteStartElement("shippingzone");
            if (comboShippingZone.SelectedItem != null)
            {
                // Only the zone Name goes into the XML. The zone's ID is copied onto the quote
                // later in this method.
                myXmlTextWriter.WriteAttributeString("Value", ((CommonLibrary.Scheduling.ShippingZone)this.comboShippingZone.SelectedItem).Name);
            }
            else
            {
                myXmlTextWriter.WriteAttributeString("Value", "");
            }
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("salespersonID");
            // Two separate elements record the sales person: the rep's ID here, and the combo's
            // display text below.
            if (comboSalesPerson.SelectedItem != null)
            {
                CommonLibrary.SalesRep oSalesRep = (CommonLibrary.SalesRep)this.comboSalesPerson.SelectedItem;
                myXmlTextWriter.WriteAttributeString("Value", oSalesRep.SalesRepID.ToString());
            }
            else
            {
                myXmlTextWriter.WriteAttributeString("Value", "");
            }
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("salesperson");
            if (comboSalesPerson.SelectedItem != null)
            {
                myXmlTextWriter.WriteAttributeString("Value", this.comboSalesPerson.Text);
            }
            else
            {
                myXmlTextWriter.WriteAttributeString("Value", "");
            }
            myXmlTextWriter.WriteEndElement();

            // When the commission list is null, no commission elements and no
            // CommissionSalesRepParsable element are written. An empty list still writes an empty
            // CommissionSalesRepParsable element.
            if (m_oCommissionsSalesList != null)
            {
                String sCommissionSalesRepToParse = "";
                // With several reps, one commission element is written per list entry. A null
                // entry still produces an element, with every attribute empty, but adds nothing to
                // the parsable text.
                if (m_oCommissionsSalesList.Count > 1)
                {
                    foreach (CommonLibrary.SalesRep oCommissionSalesRep in m_oCommissionsSalesList)
                    {
                        myXmlTextWriter.WriteStartElement("commission");
                        if (oCommissionSalesRep != null)
                        {
                            myXmlTextWriter.WriteAttributeString("SalesRep", oCommissionSalesRep.ToString());
                            myXmlTextWriter.WriteAttributeString("Value", oCommissionSalesRep.Commission.ToString(invariantCulture));
                            myXmlTextWriter.WriteAttributeString("ID", oCommissionSalesRep.SalesRepID.ToString());
                            myXmlTextWriter.WriteAttributeString("SalesRepCode", oCommissionSalesRep.SalesRepCode);
                            // Each line of the parsable text has the rep name padded to 50
                            // characters, a tab, the commission padded to 50 characters, and a
                            // newline. For example, two reps produce two such lines.
                            sCommissionSalesRepToParse += oCommissionSalesRep.ToString().PadRight(50) + "\t" + oCommissionSalesRep.Commission.ToString().PadRight(50) + "\n";
                        }
                        else
                        {
                            myXmlTextWriter.WriteAttributeString("SalesRep", "");
                            myXmlTextWriter.WriteAttributeString("Value", "");
                            myXmlTextWriter.WriteAttributeString("ID", "");
                            myXmlTextWriter.WriteAttributeString("SalesRepCode", "");
                        }
                        myXmlTextWriter.WriteEndElement();
                    }
                }
                else if (m_oCommissionsSalesList.Count == 1)
                {
                    // With exactly one entry, the rep written is the one selected in the
                    // sales-person combo, not the list entry. Its Value is fixed at "100" instead
                    // of the rep's Commission.
                    CommonLibrary.SalesRep oCommissionSalesRep = (CommonLibrary.SalesRep)this.comboSalesPerson.SelectedItem;
                    myXmlTextWriter.WriteStartElement("commission");
                    if (oCommissionSalesRep != null)
                    {
                        myXmlTextWriter.WriteAttributeString("SalesRep", oCommissionSalesRep.ToString());
                        myXmlTextWriter.WriteAttributeString("Value", "100");
                        myXmlTextWriter.WriteAttributeString("ID", oCommissionSalesRep.SalesRepID.ToString());
                        myXmlTextWriter.WriteAttributeString("SalesRepCode", oCommissionSalesRep.SalesRepCode);
                        sCommissionSalesRepToParse += oCommissionSalesRep.ToString().PadRight(50) + "\t" + oCommissionSalesRep.Commission.ToString().PadRight(50) + "\n";
                    }
                    else
                    {
                        myXmlTextWriter.WriteAttributeString("SalesRep", "");
                        myXmlTextWriter.WriteAttributeString("Value", "");
                        myXmlTextWriter.WriteAttributeString("ID", "");
                        myXmlTextWriter.WriteAttributeString("SalesRepCode", "");
                    }
                    myXmlTextWriter.WriteEndElement();
                }

                // added so that when the new quote is loaded, the 
                // bug in windows parsing and tab stops is fixed
                myXmlTextWriter.WriteStartElement("CommissionSalesRepParsable");
                // The accumulated tab-separated lines are written as element text after all
                // commission elements.
                myXmlTextWriter.WriteString(sCommissionSalesRepToParse);
                myXmlTextWriter.WriteEndElement();
            }

            //this is the element that controls whether installation is selected on the QuoteHeader
            myXmlTextWriter.WriteStartElement("installation");
            if (comboInstallation.SelectedItem != null)
            {
                // Convert.ToBoolean on the index maps index 0 to "False" and any other index to
                // "True". This means the combo's first item stands for no installation.
                myXmlTextWriter.WriteAttributeString("Value", Convert.ToBoolean(comboInstallation.SelectedIndex).ToString());
            }
            else
            {
                myXmlTextWriter.WriteAttributeString("Value", "False");
            }
            myXmlTextWriter.WriteEndElement();


            //this is the element that controls what sales terms are selected on the QuoteHeader
            myXmlTextWriter.WriteStartElement("salesterms");
            if (comboSalesTerms.SelectedItem != null)
            {
                myXmlTextWriter.WriteAttributeString("Value", this.comboSalesTerms.Text);
            }
            else
            {
                myXmlTextWriter.WriteAttributeString("Value", "");
            }
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement(REQUIRED_DATA_FIELD_HELDITEMDELIVERYMETHOD);
            if (this.cmbHeldItemDeliveryMethod.SelectedItem != null)
            {
                // A selection writes the numeric index. The fallback writes the enum member name,
                // so this Value is either a number or the text "Ship".
                myXmlTextWriter.WriteAttributeString("Value", this.cmbHeldItemDeliveryMethod.SelectedIndex.ToString());
            }
            else
            {
                myXmlTextWriter.WriteAttributeString("Value", ZALDETIA.CommonLibrary.HeldItemDeliveryMethods.Ship.ToString());
            }
            myXmlTextWriter.WriteEndElement();

            //QuoteEffectiveDate
            myXmlTextWriter.WriteStartElement(REQUIRED_DATA_FIELD_QUOTE_EFFECTIVE_DATE);
            string sQuoteEffectiveDate = string.Empty;
            // The date is written only when IsDateEnabled has a value, that value is true, and a
            // date is selected. Every other combination writes an empty Value.
            if (dpQuoteEffectiveDate.IsDateEnabled.HasValue)
            {
                if (dpQuoteEffectiveDate.IsDateEnabled.Value)
                {
                    if (dpQuoteEffectiveDate.SelectedDate.HasValue)
                    {
                        sQuoteEffectiveDate = dpQuoteEffectiveDate.SelectedDate.Value.ToString(invariantCulture);
                    }
                }
            }

            myXmlTextWriter.WriteAttributeString("Value", sQuoteEffectiveDate);
            myXmlTextWriter.WriteEndElement();

            if (this.quoteHeaderCustomInterface != null)
            {
                myXmlTextWriter.WriteStartElement("customcontrol");
                // WriteRaw inserts the custom control's string without escaping. That string must
                // already be well-formed XML for the document to stay valid.
                myXmlTextWriter.WriteRaw(this.quoteHeaderCustomInterface.QuoteHeaderXML);
                myXmlTextWriter.WriteEndElement();
            }

            // The loop walks the label dictionary but looks up each key in the control dictionary.
            // Every label key therefore needs a matching control entry.
            if (m_dctConfigurableFieldControls.Count > 0)
            {
                foreach (var info in m_dctConfigurableFieldLabels)
                {
                    // The element name is the label's Name, which SetConfigurableLabel sets to the
                    // field's InternalName.
                    myXmlTextWriter.WriteStartElement(info.Value.Name);
                    if (m_dctConfigurableFieldControls[info.Key] is TextBox)
                    {
                        myXmlTextWriter.WriteAttributeString("Value", ((TextBox)m_dctConfigurableFieldControls[info.Key]).Text);
                    }
                    else if (m_dctConfigurableFieldControls[info.Key] is ComboBox)
                    {
                        // A combo with no selection writes an empty Value rather than omitting the
                        // attribute.
                        string sCombo_Text = ((ComboBox)m_dctConfigurableFieldControls[info.Key]).SelectedItem == null ? string.Empty : ((ComboBox)m_dctConfigurableFieldControls[info.Key]).SelectedItem.ToString();
                        myXmlTextWriter.WriteAttributeString("Value", sCombo_Text);
                    }
                    else if (m_dctConfigurableFieldControls[info.Key] is CheckBox)
                    {
                        myXmlTextWriter.WriteAttributeString("Value", ((CheckBox)m_dctConfigurableFieldControls[info.Key]).Checked.ToString());
                    }
                    else if (m_dctConfigurableFieldControls[info.Key] is DatePicker)
                    {
                        myXmlTextWriter.WriteAttributeString("Value", ((DatePicker)m_dctConfigurableFieldControls[info.Key]).Value.ToString(invariantCulture));
                    }
                    // The Name attribute comes from the label's Tag, which SetConfigurableLabel
                    // sets to the field's Name. A control of any type not listed above gets only
                    // this attribute.
                    myXmlTextWriter.WriteAttributeString("Name", info.Value.Tag.ToString());
                    myXmlTextWriter.WriteEndElement();
                }
            }
            //closing node
            myXmlTextWriter.WriteEndElement();

            // Everything from here on updates the quote from the controls and writes no XML. The
            // writer is left positioned just after the closed QuoteHeader element.
            if (oQuote != null)
            {
                if (comShippingMethod.SelectedItem != null)
                {
                    oQuote.ShippingMethodID = ((ShippingMethods)this.comShippingMethod.SelectedItem).ID;
                }
                else
                {
                    // Guid.Empty marks that no shipping method is chosen. The same value is then
                    // copied to every line item.
                    oQuote.ShippingMethodID = Guid.Empty;
                }

                if (comboShippingZone.SelectedItem != null)
                {
                    oQuote.ShippingZoneID = ((CommonLibrary.Scheduling.ShippingZone)this.comboShippingZone.SelectedItem).ShippingZoneID;
                }
                else
                {
                    oQuote.ShippingZoneID = Guid.Empty;
                }

                bool? bRush = null;
                // Rush is applied only when the combo exists, has a selection, and that item's
                // text parses as "True" or "False", ignoring case. Otherwise the quote and line
                // items keep their current rush flags.
                if (comboRush != null && comboRush.SelectedItem != null && bool.TryParse(comboRush.SelectedItem.ToString(), out bool bRushValue))
                {
                    bRush = bRushValue;
                }

                if (bRush !=null)
                {
                    oQuote.Rush = bRush.Value;
                }

                // Every line item under every master receives the quote's shipping method and
                // zone. This makes the header's choice override any per-line value.
                foreach (CommonLibrary.Quotation.clsLineItemMaster oLineItemMaster in oQuote.LineItemMasters)
                {
                    foreach (CommonLibrary.Quotation.clsLineItem oLineItem in oLineItemMaster.GetAllLineItems())
                    {
                        oLineItem.ShippingMethodID = oQuote.ShippingMethodID;
                        oLineItem.ShippingZoneID = oQuote.ShippingZoneID;
                        if (bRush != null)
                        {
                            oLineItem.RushOrder = bRush.Value;
                        }
                    }
                }

                //Credit hold override
                oQuote.SkipCreditHold = Convert.ToBoolean(chxCreditHoldOverride.Checked);

                // Index 0 means not alternate and any higher index means alternate. An index of
                // -1, meaning no selection, leaves the quote's flag unchanged.
                if (comboAlternateQuote.SelectedIndex >= 0)
                {
                    oQuote.IsAlternateQuote = Convert.ToBoolean(comboAlternateQuote.SelectedIndex);
                }
        
                // As with discount, an item whose text is empty counts as no selection, and the
                // quote's existing FOB is kept.
                if (comboFOB.SelectedItem != null && comboFOB.SelectedItem.ToString() != string.Empty)
                {
                    oQuote.FOB = (CommonLibrary.FOB)comboFOB.SelectedItem;
                }

                oQuote.DropNumber = textDropNumber.Text;

                // When no promotion is selected, the quote keeps its previous PromotionID.
                if (cmbPromotion.SelectedItem != null)
                {
                    oQuote.PromotionID = ((CommonLibrary.Promotion)cmbPromotion.SelectedItem).ID;
                }

                //SiteMeasursDate
                if (dtSiteMeasureDate.Value == DateTime.MinValue)
                {
                    // An unset date picker reports DateTime.MinValue. That value is replaced with
                    // the smallest date the SQL helper supplies, so it can be stored as a small
                    // datetime.
                    oQuote.SiteMeasurementDate = ZALDETIA.CommonLibrary.SQLHelper.GetMinSmallDateTime();
                }
                else
                {
                    oQuote.SiteMeasurementDate = dtSiteMeasureDate.Value;
                }

                //SiteMeasurementStatus
                if (comboSiteMeasureStatus.SelectedItem != null)
                {
                    // The displayed status item's ID is cast to the library's status enum. The two
                    // numbering schemes must therefore match.
                    oQuote.SiteMeasurementStatus = (CommonLibrary.Quotation.SiteMeasurementStatuses)((baseMainControl.SiteMeasurementStatus)comboSiteMeasureStatus.SelectedItem).ID;
                }



                if (comboBusinessSegment.SelectedItem != null)
                {
                    oQuote.BusinessSegment = ((CommonLibrary.BusinessSegment)comboBusinessSegment.SelectedItem).ID;
                }

                if (comboOrderType.SelectedItem != null)
                {
                    oQuote.OrderType = ((CommonLibrary.OrderType)comboOrderType.SelectedItem).ID;
                }

                // The retention bill date is copied only when its configuration entry exists, is
                // visible, and the picker holds a real date rather than DateTime.MinValue.
                if (ConfigValues.ContainsKey(REQUIRED_DATA_FIELD_RETENTIONBILLDATE))
                {
                    if (ConfigValues[REQUIRED_DATA_FIELD_RETENTIONBILLDATE].Visible == true)
                    {
                        if (this.dtpRetentionBillDate.Value != DateTime.MinValue)
                        {
                            this.oQuote.RetentionBillDate = this.dtpRetentionBillDate.Value;
                        }
                    }
                }

                if (comboBoxQuoteHeaderExpandableField.SelectedItem != null)
                {
                    oQuote.QuoteHeaderExpandableField = ((CommonLibrary.QuoteHeaderExpandableField)comboBoxQuoteHeaderExpandableField.SelectedItem).ID;
                }
                else
                {
                    // Zero marks that no expandable field is selected.
                    oQuote.QuoteHeaderExpandableField = 0;
                }

                if (dtExpandable.Enabled)
                {
                    oQuote.QuoteHeaderExpandableDateField = dtExpandable.Value;
                }
                else
                {
                    // A disabled picker resets the stored date to DateTime.MinValue, and a
                    // disabled checkbox below resets the bit field to false.
                    oQuote.QuoteHeaderExpandableDateField = DateTime.MinValue;
                }

                if (chkExpandable.Enabled)
                {
                    oQuote.QuoteHeaderExpandableBitField = chkExpandable.Checked;
                }
                else
                {
                    oQuote.QuoteHeaderExpandableBitField = false;
                }

                // Both the item count and the selected index are checked, so an empty combo or one
                // with no selection leaves the pay terms and sales rep codes unchanged.
                if (comboSalesTerms.Items.Count > 0 && comboSalesTerms.SelectedIndex >= 0)
                {
                    oQuote.PayTermsCode = ((CommonLibrary.PayTerms)comboSalesTerms.SelectedItem).PayTermsCode;
                }

                if (comboSalesPerson.Items.Count > 0 && comboSalesPerson.SelectedIndex >= 0)
                {
                    oQuote.SalesRepCode = ((ZALDETIA.CommonLibrary.SalesRep)comboSalesPerson.SelectedItem).SalesRepCode;
                }

                if (comboSalesPerson.Items.Count > 0 && comboSalesPerson.SelectedIndex >= 0)
                {
                    Guid gSalesRepID = ((ZALDETIA.CommonLibrary.SalesRep)comboSalesPerson.SelectedItem).SalesRepID;
                    //add this ONLY here so that a put will retrieve the correct SalesRep Based Windowing
                    //Information when doing the Promotion Matrix Retrieval  
                    oQuote.WindowStore = appObject.DataAccess.GetSalesRepWindowStore(gSalesRepID);
                }


                // The load and completion dates are always copied, unlike the ship date below,
                // which depends on configuration.
                oQuote.LoadDate = dtLoadDate.Value;
                oQuote.CompletionDate = dtCompletionDate.Value;

                // The ship date is copied only when its configuration entry exists and the control
                // is shown to the user.
                if (ConfigValues.ContainsKey(REQUIRED_DATA_FIELD_SHIPDATE) && ConfigValues[REQUIRED_DATA_FIELD_SHIPDATE].ShowControlToUser)
                {
                    oQuote.ShipDate = dtShipDate.Value;
                }

                // The selected client tax code object is kept in the text box's Tag. A null Tag
                // stores ID 0.
                if (txtTaxCode.Tag == null)
                {
                    oQuote.ClientTaxCodeID = 0;
                }
                else
                {
                    oQuote.ClientTaxCodeID = ((CommonLibrary.ClientTaxCode)txtTaxCode.Tag).ID;
                }

                // When this flag is set, the name, project and type come from the quote data
                // custom interface rather than from this control.
                if (m_bQuoteDataHere)
                {
                    oQuote.QuotationName = QuoteDataCustomInterface.QuoteName;
                    oQuote.ProjectName = QuoteDataCustomInterface.ProjectName;
                    oQuote.QuoteType = QuoteDataCustomInterface.QuoteType;
                }
            }
        }

        #endregion

        #region Actions

        /// <summary>
        /// Re-runs the configurable-field programming point for fields whose controls already
        /// exist, passing the existing control and true. The |= keeps calling every eligible field
        /// even after one returns true. The result is true if any call returned true, and false
        /// when appConfig is null or no field qualifies.
        /// </summary>
        private bool UpdateConfigurableFields()
        {
            bool bProgramPointCalled = false;
            if (appConfig != null)
            {

                for (int i = 1; i <= m_icMaximumNumberOfConfigurableControls; i++)
                {
                    // Builds two-digit field keys. For example, i = 3 gives "Configurable03" and i
                    // = 12 gives "Configurable12". Numbers without a configuration entry are
                    // skipped.
                    string sFieldName = "Configurable" + ((i <= 9) ? "0" : "") + i.ToString();
                    if (ConfigValues.TryGetValue(sFieldName, out ApplicationConfiguration.BaseQuoteHeaderFieldWriteable oField))
                    {
                        // A field is passed to the programming point only if its control has
                        // already been created, it asks for the programming point, and programming
                        // points are available.
                        if (m_dctConfigurableFieldControls.ContainsKey(oField.InternalName) && oField.RunProgrammingPoint && AlternateProgrammingPoints != null)
                        {
                            BeforeConfigurableFieldAddedInfo oInfo = new BeforeConfigurableFieldAddedInfo(appObject, oQuote, oField, m_dctConfigurableFieldControls[oField.InternalName], true);
                            bProgramPointCalled |= AlternateProgrammingPoints.BeforeConfigurableFieldAdded(oInfo);
                        }
                    }
                }
            }
            return bProgramPointCalled;
        }

        /// <summary>
        /// Creates a label and then a control for each configured field, for numbers 1 up to the
        /// maximum. This fills the dictionaries that UpdateConfigurableFields and the XML writer
        /// read.
        /// </summary>
        private void AddConfigurableFields()
        {
            if (appConfig != null)
            {
                for (int i = 1; i <= m_icMaximumNumberOfConfigurableControls; i++)
                {
                    string sFieldName = "Configurable" + ((i <= 9) ? "0" : "") + i.ToString();
                    if (ConfigValues.TryGetValue(sFieldName, out ApplicationConfiguration.BaseQuoteHeaderFieldWriteable oField))
                    {
                        if (oField.RunProgrammingPoint && AlternateProgrammingPoints != null)
                        {
                            // The programming point runs before the label and control exist, so it
                            // receives a null control and false. It can therefore adjust the field
                            // before anything is built from it.
                            BeforeConfigurableFieldAddedInfo oInfo = new BeforeConfigurableFieldAddedInfo(appObject, oQuote, oField, null, false);
                            AlternateProgrammingPoints.BeforeConfigurableFieldAdded(oInfo);
                        }
                        SetConfigurableLabel(oField);
                        SetConfigurableControl(oField);
                    }
                }
            }
        }

        /// <summary>
        /// Builds the label for one configurable field, registers it under the field's
        /// InternalName, and places it on panelMain. The XML writer later reads the label's Name
        /// and Tag back as the element name and Name attribute.
        /// </summary>
        private void SetConfigurableLabel(ApplicationConfiguration.BaseQuoteHeaderField oBaseField)
        {
            Label oLabel = new Label();
            oLabel.Name = oBaseField.InternalName;
            oLabel.Tag = oBaseField.Name;
            if (oBaseField.ControlType == ApplicationConfiguration.BaseQuoteHeaderConfiguration.BaseQuoteHeaderFieldControlTypes.Checkbox)
            {
                // Checkbox fields get a blank label.
                oLabel.Text = "";
            }
            else
            {
                // LabelText is used when it is set. Otherwise the label falls back to the field's
                // Name.
                oLabel.Text = (string.IsNullOrEmpty(oBaseField.LabelText) ? oBaseField.Name : oBaseField.LabelText);
            }

            // Every configurable label has a fixed size of 120 by 16 pixels and is anchored to the
            // top-left. Its position is not set here.
            oLabel.Size = new Size(120, 16);
            oLabel.Anchor = AnchorStyles.Top | AnchorStyles.Left;
            // The label is stored under the same InternalName key that the control dictionary is
            // expected to use, which the XML writer depends on.
            m_dctConfigurableFieldLabels.Add(oBaseField.InternalName, oLabel);
            panelMain.Controls.Add(oLabel);
        }

        #endregion
    }
}
