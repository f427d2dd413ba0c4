/*
 * Turns quotation data into report-ready values and XML for an invoice creator. Touch times on a
 * line item are priced and timed into the instance's per-position string arrays and totals. Line
 * item master totals are formatted as currency, with "T.B.D." substituted according to
 * configuration, and the first client billing row is copied into a fresh ClientReportData.
 * Separate writers emit TemplateInfo, Window question-and-answer and Promotion elements onto a
 * caller-supplied writer wrapper; each closes every element it opens, so they nest inside whatever
 * the caller has open. The nested InvoiceDrawing renders serialized drawing primes to a bitmap it
 * owns until disposed, and the calculation methods report only through shared instance members, so
 * callers read those members after the matching call.
 */
using System;
using System.Xml;
using System.Drawing;
using System.Data;
using System.Xml.Serialization;
using ZALDETIA.IInvoiceCreator;
using ZALDETIA.CommonLibrary;
using ZALDETIA.ApplicationObject;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;

namespace WeltaRia
{
    public partial class BaseInvoiceCreator : ZALDETIA.IInvoiceCreator.IInvoiceCreator
    {
        #region Methods

        /// <summary>
        /// Prices and times every touch time on one line item, storing results by position into the
        /// instance arrays Service, Component, Problem, ReasonCode, TouchTime_Cost,
        /// TouchTime_TotalCost and TouchTime_TotalTime, then setting RemainingTime,
        /// TouchTimes_TotalTime and TouchTimes_TotalCost as strings. The instance arrays must
        /// already hold at least oLineItem.TouchTimes.Count slots, because index runs from 0 to
        /// Count-1.
        /// </summary>
        private void CalculateTouchTimesValues(CommonLibrary.Quotation.clsQuotation oQuote, CommonLibrary.Quotation.clsLineItem oLineItem)
        {
            // Running sums over all touch times: remaining time counts only incomplete entries and
            // includes the line-quantity multiplier, while i_TTTotalTime counts every entry
            // without that multiplier.
            int i_RemainingTime = 0;
            int i_TTTotalTime = 0;
            float TouchTimesTotalCost = 0;
            float ItemTouchTimesTotalCost = 0;
            int index = 0;
            // The local arrays hold one slot per touch time; a slot whose name lookup finds no
            // match stays null.
            int Count = oLineItem.TouchTimes.Count;
            string[] TouchTime_Cost = new string[Count];
            string[] TouchTime_TotalCost = new string[Count];
            string[] TouchTime_TotalTime = new string[Count];
            string[] Service = new string[Count];
            string[] Comonent = new string[Count];
            string[] Problem = new string[Count];
            string[] ReasonCode = new string[Count];

            // License value for the TouchTimes module, passed to the catalogue and pricing queries
            // below.
            int m_iLicenseUser = clsApplicationObject.GetUserLicense(CommonLibrary.LicensedModules.TouchTimes.ToString(), UserObject, m_oAppConfig);
            // Empty lists are the defaults, so without data access every name lookup finds nothing
            // and each entry ends with zero time and zero cost.
            TouchTimeDataList oService = new TouchTimeDataList();
            TouchTimeDataList oComponent = new TouchTimeDataList();
            TouchTimeDataList oProblem = new TouchTimeDataList();
            ReasonCodeList oReasonCode = new ReasonCodeList();
            if (m_oDataAccess != null)
            {
                // The service, component and problem catalogues and the reason codes are fetched
                // once per call, then searched in memory for each touch time.
                oService = m_oDataAccess.GetAllTouchTimeData(TouchTimesContext.TouchTimeServices, m_iLicenseUser);
                oComponent = m_oDataAccess.GetAllTouchTimeData(TouchTimesContext.TouchTimeComponents, m_iLicenseUser);
                oProblem = m_oDataAccess.GetAllTouchTimeData(TouchTimesContext.TouchTimeProblems, m_iLicenseUser);
                oReasonCode = m_oDataAccess.GetReasonCodes(false, false, false, false, true, false);
            }
            foreach (CommonLibrary.LineItemTouchTime lTTime in oLineItem.TouchTimes)
            {
                // iTime is the catalogue time for one unit of this touch time; it stays 0 when no
                // relationship matches.
                int iTime = 0;
                TouchTimeRelationshipList cttr = new TouchTimeRelationshipList();
                TouchTimePricingList cttp = new TouchTimePricingList();
                if (m_oDataAccess != null)
                {
                    // Relationship lookup by the component, service and problem combination; only
                    // its first match decides the time.
                    cttr = m_oDataAccess.GetTouchTimeRelationships(lTTime.ComponentID, lTTime.ServiceID, lTTime.ProblemID, 0);
                    // RateType is converted to TouchTimeRateType by name, ignoring case, and then
                    // to its integer value for the pricing query; a name with no matching member
                    // makes Enum.Parse throw.
                    cttp = m_oDataAccess.GetTouchTimePricing(lTTime.CrewSize, Convert.ToInt32(Enum.Parse(typeof(TouchTimeRateType), lTTime.RateType.ToString(), true)), m_iLicenseUser);
                }
                // Reading Count works even without data access, because cttr was initialised as an
                // empty list above.
                if (cttr.Count > 0)
                {
                    if (m_oDataAccess != null)
                    {
                        iTime = m_oDataAccess.GetTouchTime(cttr[0].TouchTimeID).Time;
                    }
                }
                // Example: iTime 30 and Quantity 2 give 60, which is added to i_TTTotalTime before
                // any line multiplier.
                int TotalTimeBeforeMultiplyByLineQty = iTime * lTTime.Quantity;
                i_TTTotalTime += TotalTimeBeforeMultiplyByLineQty;
                if (lTTime.MultiplyByLineQty == true)
                {
                    // The line quantity is floored first, so a quantity of 2.7 turns the 60 into
                    // 120, and that figure feeds only the remaining time.
                    TotalTimeBeforeMultiplyByLineQty *= Convert.ToInt32(System.Math.Floor(oLineItem.Quantity));
                }
                // Completed entries add nothing to remaining time but still count in
                // i_TTTotalTime.
                if (!lTTime.Complete)
                {
                    i_RemainingTime += TotalTimeBeforeMultiplyByLineQty;
                }
                // Reset per entry so a NoCharge entry, or one without pricing, reports 0 instead
                // of the previous entry's cost.
                ItemTouchTimesTotalCost = 0f;
                // As with cttr, the empty default list makes this check valid when no data access
                // exists.
                if (!lTTime.NoCharge && cttp.Count > 0)
                {
                    // Unit cost is the per-interval rate times MinChargeFactor as a minimum
                    // charge, plus the rate for each time unit past MinChargeCutoff. Example: Rate
                    // 120, Interval 60, MinChargeFactor 15, MinChargeCutoff 15 and iTime 40 give 2
                    // × 15 = 30 plus 2 × 25 = 50, so 80.
                    ItemTouchTimesTotalCost = cttp[0].Rate / cttp[0].Interval * cttp[0].MinChargeFactor;
                    int i_All = iTime - cttp[0].MinChargeCutoff;
                    // When iTime does not exceed the cutoff, including the zero time of an
                    // unmatched relationship, only the minimum charge applies.
                    if (i_All > 0)
                    {
                        ItemTouchTimesTotalCost += (cttp[0].Rate / cttp[0].Interval) * i_All;
                    }
                }
                // The reported time is the entry's own TotalTime, not the figure computed above,
                // and it shows 0 once the entry is complete.
                int TTotalTime = lTTime.TotalTime;
                if (lTTime.Complete)
                {
                    TTotalTime = 0;
                }
                // Extended cost: continuing the example, Quantity 2 gives 160, and with the
                // multiplier a line quantity of 3 gives 480; here the line quantity is used
                // without flooring.
                float TouchTime_Cost_Tmp = ItemTouchTimesTotalCost * lTTime.Quantity;
                if (lTTime.MultiplyByLineQty == true)
                {
                    TouchTime_Cost_Tmp *= oLineItem.Quantity;
                }
                // All stored values are strings formatted with the current culture.
                TouchTime_Cost[index] = ItemTouchTimesTotalCost.ToString();
                TouchTime_TotalCost[index] = TouchTime_Cost_Tmp.ToString();
                TouchTime_TotalTime[index] = TTotalTime.ToString();
                // Each lookup takes the first catalogue entry whose ID matches and stops there.
                foreach (TouchTimeData ttData in oService)
                {
                    if (ttData.ID == lTTime.ServiceID)
                    {
                        Service[index] = ttData.Name;
                        break;
                    }
                }
                foreach (TouchTimeData ttData in oComponent)
                {
                    if (ttData.ID == lTTime.ComponentID)
                    {
                        Comonent[index] = ttData.Name;
                        break;
                    }
                }
                foreach (TouchTimeData ttData in oProblem)
                {
                    if (ttData.ID == lTTime.ProblemID)
                    {
                        Problem[index] = ttData.Name;
                        break;
                    }
                }
                foreach (ReasonCode rc in oReasonCode)
                {
                    if (rc.ID == lTTime.ReasonCodeID)
                    {
                        ReasonCode[index] = rc.DisplayName;
                        break;
                    }
                }
                // Only the extended cost enters the grand total; the unit cost is kept for display
                // in its own array.
                TouchTimesTotalCost += TouchTime_Cost_Tmp;
                // Copies the entry's results into the instance arrays at the same position, where
                // the rest of the class reads them.
                this.Service[index] = Service[index];
                this.Component[index] = Comonent[index];
                this.Problem[index] = Problem[index];
                this.ReasonCode[index] = ReasonCode[index];
                this.TouchTime_Cost[index] = TouchTime_Cost[index];
                this.TouchTime_TotalCost[index] = TouchTime_TotalCost[index];
                this.TouchTime_TotalTime[index] = TouchTime_TotalTime[index];
                index++;
            }
            // Totals are written once after the loop, so an empty TouchTimes list sets all three
            // to "0".
            RemainingTime = i_RemainingTime.ToString();
            TouchTimes_TotalTime = i_TTTotalTime.ToString();
            TouchTimes_TotalCost = TouchTimesTotalCost.ToString();
        }
        /// <summary>
        /// Formats the totals of one line item master into the LIM strings. QuotePricingTotals
        /// computes the raw figures and reports whether any line is still awaiting pricing; the
        /// SpecialOrderBeforePricingSetDisplayTBD setting then decides which strings show "T.B.D."
        /// instead of currency.
        /// </summary>
        private void CalculateTotalPricesForLIM(CommonLibrary.Quotation.clsLineItemMaster lim)
        {
            double dTLPG = 0;
            double dTLPB = 0;
            double dTLP2S = 0;
            double dTLP1S = 0;
            double dTP = 0;
            double dTDP = 0;
            double dTLPPrice = 0;
            double dTLPGpp = 0;

            QuotePricingTotals.CalculateTotalPricesForLIM(lim, out dTLPG, out dTLPB, out dTLP2S, out dTLP1S, 
                out dTP, out dTLPPrice, out dTLPGpp, out dTDP, out bool bHasAnyTBDLines, m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD);
            // Stored on the instance next to the strings whose content it governs.
            LIMHasAnyTBDLines = bHasAnyTBDLines;
            if (LIMHasAnyTBDLines)
            {
                // With TBD lines the setting picks per field: always shows every figure; later
                // replaces all five with "T.B.D."; any other value replaces total, gross and
                // dealer net but still shows company and customer net.
                if (m_oReportOptions.LineItemPrices)
                {
                    // LIMTotalPrice is only assigned when the report shows line item prices;
                    // otherwise it keeps its earlier value.
                    LIMTotalPrice = m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != CommonLibrary.SpecialOrderBeforePricingSetDisplayTBD.always ? "T.B.D." : lim.Price.ToString("c");
                }
                LIMTotalGrossPrice = m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != CommonLibrary.SpecialOrderBeforePricingSetDisplayTBD.always ? "T.B.D." : dTLPG.ToString("c");
                LIMDealerNetPrice = m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD != CommonLibrary.SpecialOrderBeforePricingSetDisplayTBD.always ? "T.B.D." : dTLPGpp.ToString("c");
                // Company net and customer net both come from dTLPB.
                LIMCompanyNetPrice = m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD == CommonLibrary.SpecialOrderBeforePricingSetDisplayTBD.later ? "T.B.D." : dTLPB.ToString("c");
                LIMCustomerNetPrice = m_oAppConfig.SpecialOrderBeforePricingSetDisplayTBD == CommonLibrary.SpecialOrderBeforePricingSetDisplayTBD.later ? "T.B.D." : dTLPB.ToString("c");
            }
            else
            {
                // Without TBD lines every figure is shown as currency, whatever the setting.
                LIMTotalGrossPrice = dTLPG.ToString("c");
                LIMDealerNetPrice = dTLPGpp.ToString("c");
                LIMCompanyNetPrice = dTLPB.ToString("c");
                if (m_oReportOptions.LineItemPrices)
                {
                    LIMTotalPrice = lim.Price.ToString("c");
                }
                LIMCustomerNetPrice = dTLPB.ToString("c");

                // calculate promo savings
                double dPromoSavings = (dTLPPrice - dTLPGpp) * lim.Quantity;
                // Promo savings are set only in this branch, so with any TBD line
                // LIMPromoSavingsTotal keeps its earlier value. Example: dTLPPrice 500 and dTLPGpp
                // 450 with Quantity 2 give 100, formatted as currency.
                LIMPromoSavingsTotal = dPromoSavings.ToString("c");
            }
        }

        /// <summary>
        /// Sums list price times quantity over the master's line items. Each extension is rounded
        /// to two decimals before adding, so 1.004 and 1.004 give 2.00 rather than the 2.01 that
        /// rounding the sum would give; an empty list yields zero formatted as currency in the
        /// current culture.
        /// </summary>
        private string CalculateTotalGrossPrice(CommonLibrary.Quotation.clsLineItemMaster lim)
        {
            double totalGrossPrice = 0;
            foreach (CommonLibrary.Quotation.clsLineItem lineItem in lim.LineItems)
            {
                totalGrossPrice += Math.Round(lineItem.ListPrice * lineItem.Quantity, 2);
            }
            return totalGrossPrice.ToString("c");
        }
        /// <summary>
        /// Same per-line rounding and summing as the gross total, applied to CustomerPrice.
        /// </summary>
        private string CalculateTotalCustomerNetPrice(CommonLibrary.Quotation.clsLineItemMaster lim)
        {
            double totalCustomerNetPrice = 0;
            foreach (CommonLibrary.Quotation.clsLineItem lineItem in lim.LineItems)
            {
                totalCustomerNetPrice += Math.Round(lineItem.CustomerPrice * lineItem.Quantity, 2);
            }
            return totalCustomerNetPrice.ToString("c");
        }
        /// <summary>
        /// Same per-line rounding and summing, applied to TwoStepPrice.
        /// </summary>
        private string CalculateTotalCompanyNetPrice(CommonLibrary.Quotation.clsLineItemMaster lim)
        {
            double totalCompanyNetPrice = 0;
            foreach (CommonLibrary.Quotation.clsLineItem lineItem in lim.LineItems)
            {
                totalCompanyNetPrice += Math.Round(lineItem.TwoStepPrice * lineItem.Quantity, 2);
            }
            return totalCompanyNetPrice.ToString("c");
        }
        /// <summary>
        /// Same per-line rounding and summing, applied to DealerPrice.
        /// </summary>
        private string CalculateTotalDealerNetPrice(CommonLibrary.Quotation.clsLineItemMaster lim)
        {
            double totalPrice = 0;
            foreach (CommonLibrary.Quotation.clsLineItem lineItem in lim.LineItems)
            {
                totalPrice += Math.Round(lineItem.DealerPrice * lineItem.Quantity, 2);
            }
            return totalPrice.ToString("c");
        }


        /// <summary>
        /// Gets all client abd client billing information for the quote
        /// </summary>
        private void GetClientReportData(Guid gParentClientID, IDataAccess.IDataAccess oDA)
        {
            // Replacing the object means fields not found in this call stay at their defaults
            // instead of keeping an earlier client's values.
            ClientReportData = null;
            ClientReportData = new ClientReportData();

            DataSet dtsDealerBilling;

            //return the ClientBilling ONLY, not the full dataset. Right now, the quote renderers only look at the ClientBilling table
            //so no need to return the entire dataset
            dtsDealerBilling = oDA.GetClientBilling2(gParentClientID);

            // Notes are loaded before the row check, so they are set even when no billing row
            // exists.
            ClientReportData.ClientNotes = GetClientNotes(gParentClientID);

            //if there are entry(ies) in the ClientBilling table
            if (dtsDealerBilling.Tables[0].Rows.Count > 0)
            {
                // Only the first row of the first table is read, and ClientID is set only when
                // such a row exists. Each DBNull column leaves its property at the default; the
                // string casts expect these columns to hold text.
                ClientReportData.ClientID = gParentClientID;
                if (dtsDealerBilling.Tables[0].Rows[0]["ClientName"] != System.DBNull.Value)
                {
                    ClientReportData.ClientName = (string)dtsDealerBilling.Tables[0].Rows[0]["ClientName"];
                }
                if (dtsDealerBilling.Tables[0].Rows[0]["BillName"] != System.DBNull.Value)
                {
                    ClientReportData.BillName = (string)dtsDealerBilling.Tables[0].Rows[0]["BillName"];
                }
                if (dtsDealerBilling.Tables[0].Rows[0]["BillAddress1"] != System.DBNull.Value)
                {
                    ClientReportData.BillAddress1 = (string)dtsDealerBilling.Tables[0].Rows[0]["BillAddress1"];
                }
                if (dtsDealerBilling.Tables[0].Rows[0]["BillAddress2"] != System.DBNull.Value)
                {
                    ClientReportData.BillAddress2 = (string)dtsDealerBilling.Tables[0].Rows[0]["BillAddress2"];
                }
                if (dtsDealerBilling.Tables[0].Rows[0]["BillAddress3"] != System.DBNull.Value)
                {
                    ClientReportData.BillAddress3 = (string)dtsDealerBilling.Tables[0].Rows[0]["BillAddress3"];
                }
                if (dtsDealerBilling.Tables[0].Rows[0]["BillCity"] != System.DBNull.Value)
                {
                    ClientReportData.BillCity = (string)dtsDealerBilling.Tables[0].Rows[0]["BillCity"];
                }
                if (dtsDealerBilling.Tables[0].Rows[0]["BillState"] != System.DBNull.Value)
                {
                    ClientReportData.BillState = (string)dtsDealerBilling.Tables[0].Rows[0]["BillState"];
                }
                if (dtsDealerBilling.Tables[0].Rows[0]["BillZip"] != System.DBNull.Value)
                {
                    ClientReportData.BillZip = (string)dtsDealerBilling.Tables[0].Rows[0]["BillZip"];
                }
                if (dtsDealerBilling.Tables[0].Rows[0]["BillPhone"] != System.DBNull.Value)
                {
                    ClientReportData.BillPhone = (string)dtsDealerBilling.Tables[0].Rows[0]["BillPhone"];
                }
                if (dtsDealerBilling.Tables[0].Rows[0]["BillMobilePhone"] != System.DBNull.Value)
                {
                    ClientReportData.BillMobilePhone = (string)dtsDealerBilling.Tables[0].Rows[0]["BillMobilePhone"];
                }
                if (dtsDealerBilling.Tables[0].Rows[0]["Email"] != System.DBNull.Value)
                {
                    // Source column and target property names differ here: Email fills BillEmail,
                    // and Comment below fills ClientComments.
                    ClientReportData.BillEmail = (string)dtsDealerBilling.Tables[0].Rows[0]["Email"];
                }
                if (dtsDealerBilling.Tables[0].Rows[0]["BillFax"] != System.DBNull.Value)
                {
                    ClientReportData.BillFax = (string)dtsDealerBilling.Tables[0].Rows[0]["BillFax"];
                }
                if (dtsDealerBilling.Tables[0].Rows[0]["IntegrationID"] != System.DBNull.Value)
                {
                    ClientReportData.IntegrationID = (string)dtsDealerBilling.Tables[0].Rows[0]["IntegrationID"];
                }
                if (dtsDealerBilling.Tables[0].Rows[0]["IntegrationID2"] != System.DBNull.Value)
                {
                    ClientReportData.IntegrationID2 = (string)dtsDealerBilling.Tables[0].Rows[0]["IntegrationID2"];
                }
                if (dtsDealerBilling.Tables[0].Rows[0]["IntegrationID3"] != System.DBNull.Value)
                {
                    ClientReportData.IntegrationID3 = (string)dtsDealerBilling.Tables[0].Rows[0]["IntegrationID3"];
                }
                if (dtsDealerBilling.Tables[0].Rows[0]["Comment"] != System.DBNull.Value)
                {
                    ClientReportData.ClientComments = (string)dtsDealerBilling.Tables[0].Rows[0]["Comment"];
                }
                if (dtsDealerBilling.Tables[0].Rows[0]["Tax1"] != System.DBNull.Value)
                {
                    ClientReportData.DealerTax1 = System.Convert.ToString(System.Convert.ToDouble(dtsDealerBilling.Tables[0].Rows[0]["Tax1"]));
                }
                if (dtsDealerBilling.Tables[0].Rows[0]["Tax2"] != System.DBNull.Value)
                {
                    ClientReportData.DealerTax2 = System.Convert.ToString(System.Convert.ToDouble(dtsDealerBilling.Tables[0].Rows[0]["Tax2"]));
                }
                if (dtsDealerBilling.Tables[0].Rows[0]["ClientTerms"] != System.DBNull.Value)
                {
                    ClientReportData.ClientTerms = (string)dtsDealerBilling.Tables[0].Rows[0]["ClientTerms"];
                }
                if (dtsDealerBilling.Tables[0].Rows[0]["CurrencyCode"] != System.DBNull.Value)
                {
                    try
                    {
                        // CurrencyCode is first read as a numeric enum value, so "1" becomes
                        // (CurrencyCodeTypes)1; text that int.Parse rejects falls into the catch.
                        ClientReportData.CurrencyCode = (CurrencyCodeTypes)int.Parse((string)dtsDealerBilling.Tables[0].Rows[0]["CurrencyCode"]);
                    }
                    catch
                    {
                        // Only "US" and "CDN" are recognised as text; any other value leaves
                        // CurrencyCode unchanged.
                        switch ((string)dtsDealerBilling.Tables[0].Rows[0]["CurrencyCode"])
                        {
                            case "US":
                                ClientReportData.CurrencyCode = CurrencyCodeTypes.US;
                                break;
                            case "CDN":
                                ClientReportData.CurrencyCode = CurrencyCodeTypes.CDN;
                                break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Builds the portion of the XML that contains the template/window, option, etc info
        /// </summary>
        private void WriteTemplateInfoNode(TemplateInfo oTemplateInfo, CommonLibrary.Quotation.clsQuotation oQuote, CommonLibrary.XmlWriterValidationWrapper myXmlTextWriter)
        {
            // Writes one TemplateInfo element and calls itself for each selected option, so option
            // TemplateInfo elements nest inside an Options element of their parent.
            myXmlTextWriter.WriteStartElement("TemplateInfo");

            myXmlTextWriter.WriteStartElement("QuoteName", null);
            myXmlTextWriter.WriteString(oTemplateInfo.QuoteName.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("RolledUp", null);
            myXmlTextWriter.WriteString(oTemplateInfo.RolledUp.ToString());
            myXmlTextWriter.WriteEndElement();


            // Retention appears only when positive; a zero or negative total omits the element.
            if (oTemplateInfo.RetentionTotal > 0)
            {
                myXmlTextWriter.WriteStartElement("TotalRetention", null);
                myXmlTextWriter.WriteString(oTemplateInfo.RetentionTotal.ToString("c"));
                myXmlTextWriter.WriteEndElement();
            }

            // write out the linitem info
            if (oTemplateInfo.LineItems.Count > 0)
            {
                // Line items supply their own XML string, which is inserted through WriteRaw
                // instead of being built element by element.
                myXmlTextWriter.WriteRaw(oTemplateInfo.LineItems.GetSerialization());
            }

            //write the options and option level prices
            if (oTemplateInfo.Options.Count > 0)
            {
                // The Options element is written whenever options exist, so it is empty when none
                // is selected.
                myXmlTextWriter.WriteStartElement("Options");
                foreach (TemplateInfo myOptionInfo in oTemplateInfo.Options)
                {
                    if (myOptionInfo.Selected == true)
                    {
                        WriteTemplateInfoNode(myOptionInfo, oQuote, myXmlTextWriter);
                    }
                }
                myXmlTextWriter.WriteEndElement();
            }

            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// This will go thru the window Q&A data Xml and rebuild as much Xml as it can to be 
        /// InvoiceCreator friendly for a price proposal report (an Invoice).
        /// </summary>
        protected void WriteWindowQandA(XmlNode WindowNode, CommonLibrary.XmlWriterValidationWrapper myXmlTextWriter)
        {
            // tempNode is reused for every lookup; reassigning it inside the loops leaves the
            // running foreach over its earlier ChildNodes intact, because that enumerator was
            // obtained before the loop body ran.
            XmlNode tempNode = null;
            // write out the window node
            myXmlTextWriter.WriteStartElement("Window");

            // The name check is case-sensitive; a node not named "window" still produces an empty
            // Window element.
            if (WindowNode.Name == "window")
            {
                // write out the window shortdescription
                tempNode = WindowNode.SelectSingleNode("shortdescription");
                // Values are read from a Value attribute; elements without one are skipped.
                if (tempNode != null && tempNode.Attributes["Value"] != null)
                {
                    myXmlTextWriter.WriteStartElement(tempNode.Name);
                    myXmlTextWriter.WriteString(tempNode.Attributes["Value"].Value.ToString());
                    myXmlTextWriter.WriteEndElement();
                }

                // write out the UI's question groups
                tempNode = WindowNode.SelectSingleNode("questiongroups");
                if (tempNode != null)
                {
                    // Each child of questiongroups is copied under its own element name, with its
                    // name and questions beneath it.
                    foreach (XmlNode QuestionGroup in tempNode.ChildNodes)
                    {
                        myXmlTextWriter.WriteStartElement(QuestionGroup.Name);
                        // write out the name of the question group
                        XmlNode tempChildNode = QuestionGroup.SelectSingleNode("name");
                        if (tempChildNode != null)
                        {
                            myXmlTextWriter.WriteElementString("name", tempChildNode.Attributes["Value"].Value.ToString());
                        }
                        // write out the group of questions
                        tempChildNode = QuestionGroup.SelectSingleNode("questions");
                        if (tempChildNode != null)
                        {
                            myXmlTextWriter.WriteStartElement(tempChildNode.Name);
                            // for each question, write its display name short name and the answer if there is one
                            foreach (XmlNode ChildQuestionNode in tempChildNode.ChildNodes)
                            {
                                // Each question keeps its source element name and gets only the
                                // fields below that carry a value.
                                myXmlTextWriter.WriteStartElement(ChildQuestionNode.Name);

                                // write q&a's display name
                                tempNode = ChildQuestionNode.SelectSingleNode("displayname");
                                if (tempNode != null && tempNode.Attributes["Value"] != null)
                                {
                                    myXmlTextWriter.WriteStartElement(tempNode.Name);
                                    myXmlTextWriter.WriteString(tempNode.Attributes["Value"].Value.ToString());
                                    myXmlTextWriter.WriteEndElement();
                                }

                                //write q&a's answer name
                                tempNode = ChildQuestionNode.SelectSingleNode("answername");
                                if (tempNode != null && tempNode.Attributes["Value"] != null)
                                {
                                    myXmlTextWriter.WriteStartElement(tempNode.Name);
                                    myXmlTextWriter.WriteString(tempNode.Attributes["Value"].Value.ToString());
                                    myXmlTextWriter.WriteEndElement();
                                }

                                // write the current answer if it exists as a float
                                tempNode = ChildQuestionNode.SelectSingleNode("currentfloatvalue");
                                // "-1" marks an unanswered float question, so that value is not
                                // written.
                                if (tempNode != null && tempNode.Attributes["Value"].Value != "-1")
                                {
                                    myXmlTextWriter.WriteStartElement(tempNode.Name);
                                    myXmlTextWriter.WriteString(tempNode.Attributes["Value"].Value.ToString());
                                    myXmlTextWriter.WriteEndElement();
                                }

                                // write the current answer if it exists as a string
                                tempNode = ChildQuestionNode.SelectSingleNode("currentstringvalue");
                                // An empty string marks a missing text answer, and likewise for
                                // visible and answeredby below.
                                if (tempNode != null && tempNode.Attributes["Value"].Value != "")
                                {
                                    myXmlTextWriter.WriteStartElement(tempNode.Name);
                                    myXmlTextWriter.WriteString(tempNode.Attributes["Value"].Value.ToString());
                                    myXmlTextWriter.WriteEndElement();
                                }

                                // write if the q&a is visible to client VS internal only
                                tempNode = ChildQuestionNode.SelectSingleNode("visible");
                                if (tempNode != null && tempNode.Attributes["Value"].Value != "")
                                {
                                    myXmlTextWriter.WriteStartElement(tempNode.Name);
                                    myXmlTextWriter.WriteString(tempNode.Attributes["Value"].Value.ToString());
                                    myXmlTextWriter.WriteEndElement();
                                }

                                // write who answered the question
                                tempNode = ChildQuestionNode.SelectSingleNode("answeredby");
                                if (tempNode != null && tempNode.Attributes["Value"].Value != "")
                                {
                                    int tempInt;
                                    // answeredby holds a number written out as the AnsweredBy
                                    // member name; non-integer text is skipped, and an integer
                                    // with no named member prints as its digits.
                                    if (int.TryParse(tempNode.Attributes["Value"].Value, out tempInt))
                                    {
                                        myXmlTextWriter.WriteStartElement(tempNode.Name);
                                        myXmlTextWriter.WriteString(((AnsweredBy)tempInt).ToString());
                                        myXmlTextWriter.WriteEndElement();
                                    }
                                }

                                myXmlTextWriter.WriteEndElement();
                            }
                            myXmlTextWriter.WriteEndElement();
                        }

                        myXmlTextWriter.WriteEndElement();  //</questiongroup>
                    }
                }

                // write out the grille design app question(s)/answer(s)
                tempNode = WindowNode.SelectSingleNode("grilleapp");
                // Grille app questions carry the same per-question fields as the question groups,
                // but sit under a single questions child of grilleapp.
                if (tempNode != null)
                {
                    myXmlTextWriter.WriteStartElement(tempNode.Name);
                    // The questions child's own name is reused for the wrapping element.
                    XmlNode tempChildNode = tempNode.SelectSingleNode("questions");
                    myXmlTextWriter.WriteStartElement(tempChildNode.Name);
                    foreach (XmlNode ChildQuestionNode in tempChildNode.ChildNodes)
                    {
                        myXmlTextWriter.WriteStartElement(ChildQuestionNode.Name);

                        // write q&a's display name
                        tempChildNode = ChildQuestionNode.SelectSingleNode("displayname");
                        if (tempChildNode != null && tempChildNode.Attributes["Value"] != null)
                        {
                            myXmlTextWriter.WriteStartElement(tempChildNode.Name);
                            myXmlTextWriter.WriteString(tempChildNode.Attributes["Value"].Value.ToString());
                            myXmlTextWriter.WriteEndElement();
                        }

                        //write q&a's answer name
                        tempChildNode = ChildQuestionNode.SelectSingleNode("answername");
                        if (tempChildNode != null && tempChildNode.Attributes["Value"] != null)
                        {
                            myXmlTextWriter.WriteStartElement(tempChildNode.Name);
                            myXmlTextWriter.WriteString(tempChildNode.Attributes["Value"].Value.ToString());
                            myXmlTextWriter.WriteEndElement();
                        }

                        // write the current answer if it exists as a float
                        tempChildNode = ChildQuestionNode.SelectSingleNode("currentfloatvalue");
                        if (tempChildNode != null && tempChildNode.Attributes["Value"].Value != "-1")
                        {
                            myXmlTextWriter.WriteStartElement(tempChildNode.Name);
                            myXmlTextWriter.WriteString(tempChildNode.Attributes["Value"].Value.ToString());
                            myXmlTextWriter.WriteEndElement();
                        }

                        // write the current answer if it exists as a string
                        tempChildNode = ChildQuestionNode.SelectSingleNode("currentstringvalue");
                        if (tempChildNode != null && tempChildNode.Attributes["Value"].Value != "")
                        {
                            myXmlTextWriter.WriteStartElement(tempChildNode.Name);
                            myXmlTextWriter.WriteString(tempChildNode.Attributes["Value"].Value.ToString());
                            myXmlTextWriter.WriteEndElement();
                        }

                        // write if the q&a is visible to client VS internal only
                        tempChildNode = ChildQuestionNode.SelectSingleNode("visible");
                        if (tempChildNode != null && tempChildNode.Attributes["Value"].Value != "")
                        {
                            myXmlTextWriter.WriteStartElement(tempChildNode.Name);
                            myXmlTextWriter.WriteString(tempChildNode.Attributes["Value"].Value.ToString());
                            myXmlTextWriter.WriteEndElement();
                        }

                        // write who answered the question
                        tempChildNode = ChildQuestionNode.SelectSingleNode("answeredby");
                        if (tempChildNode != null && tempChildNode.Attributes["Value"].Value != "")
                        {
                            int tempInt;
                            if (int.TryParse(tempChildNode.Attributes["Value"].Value, out tempInt))
                            {
                                myXmlTextWriter.WriteStartElement(tempChildNode.Name);
                                myXmlTextWriter.WriteString(((AnsweredBy)tempInt).ToString());
                                myXmlTextWriter.WriteEndElement();
                            }
                        }

                        myXmlTextWriter.WriteEndElement();
                    }
                    myXmlTextWriter.WriteEndElement();

                    myXmlTextWriter.WriteEndElement();
                }

                // write out the glasses
                tempNode = WindowNode.SelectSingleNode("glasses");
                if (tempNode != null)
                {
                    // Each glass child is written under its own name with only its height and
                    // width.
                    foreach (XmlNode lite in tempNode.ChildNodes)
                    {
                        myXmlTextWriter.WriteStartElement(lite.Name);
                        // write out the height of the glass
                        XmlNode tempChildNode = lite.SelectSingleNode("height");
                        if (tempChildNode != null && tempChildNode.Attributes["Value"] != null)
                        {
                            myXmlTextWriter.WriteStartElement(tempChildNode.Name);
                            myXmlTextWriter.WriteString(tempChildNode.Attributes["Value"].Value.ToString());
                            myXmlTextWriter.WriteEndElement();
                        }
                        // write out the width of the glass
                        tempChildNode = lite.SelectSingleNode("width");
                        if (tempChildNode != null && tempChildNode.Attributes["Value"] != null)
                        {
                            myXmlTextWriter.WriteStartElement(tempChildNode.Name);
                            myXmlTextWriter.WriteString(tempChildNode.Attributes["Value"].Value.ToString());
                            myXmlTextWriter.WriteEndElement();
                        }

                        myXmlTextWriter.WriteEndElement();
                    }
                }

                // write out the subunit(s)
                tempNode = WindowNode.SelectSingleNode("subunits");
                // Each subunit goes through a recursive call, producing a nested Window element
                // inside subunits.
                if (tempNode != null)
                {
                    myXmlTextWriter.WriteStartElement(tempNode.Name);
                    foreach (XmlNode subunit in tempNode.ChildNodes)
                    {
                        WriteWindowQandA(subunit, myXmlTextWriter);
                    }
                    myXmlTextWriter.WriteEndElement();
                }
            }
            myXmlTextWriter.WriteEndElement();  // </window>
        }

        /// <summary>
        /// Hook for subclasses; the base returns false without touching the parameter object.
        /// </summary>
        public virtual bool TranslateCustomerPromotionText(CustomerPromotionsInfoParam customerPromotionsInfo)
        {
            return false;
        }

        /// <summary>
        /// Encodes the image as PNG and returns the written bytes as base64 text.
        /// </summary>
        protected static string ToPngBase64(Image image)
        {
            // The using block disposes the stream after its bytes have been copied out.
            using (System.IO.MemoryStream ms = new System.IO.MemoryStream())
            {
                image.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                return System.Convert.ToBase64String(ms.ToArray());
            }
        }

        #endregion

        #region Classes

        /// <summary>
        /// Renders a serialized drawing to a fixed-size bitmap during construction and owns that
        /// bitmap until Dispose.
        /// </summary>
        public class InvoiceDrawing : IDisposable
        {
            #region Constructors

            public InvoiceDrawing(System.IO.Stream SerializedDrawingPrimes, string Name, string windows, bool HideDimensions, bool HideTextOnlyPrimes, bool WireOnly, bool BlackOnWhite, int DesiredWidth, int DesiredHeight, ref IDisposable drawingCache)
            {

                PrimeConverter oPrimeConverter = new PrimeConverter();
                RenderDrawing oRenderDrawing = new RenderDrawing();
                oRenderDrawing.HideDimensions = HideDimensions;
                oRenderDrawing.HideTextPrimes = HideTextOnlyPrimes;
                oRenderDrawing.WireOnly = WireOnly;
                oRenderDrawing.BlackOnWhite = BlackOnWhite;
                // The caller's cache variable is passed by reference, so the renderer can reuse or
                // replace the shared cache object across drawings.
                oRenderDrawing.UseDirect3DCache(ref drawingCache);
                try
                {
                    // Conversion exceptions are caught and discarded; the bitmap is still created
                    // and drawn below.
                    oRenderDrawing.PrimeContainers = oPrimeConverter.ConvertStreamToPrimes(SerializedDrawingPrimes);
                }
                catch (Exception)
                {
                }

                // DesiredWidth and DesiredHeight must be positive, because the Bitmap constructor
                // rejects zero or negative sizes.
                Image Drawing = new Bitmap(DesiredWidth, DesiredHeight);

                // Hiding, wire and colour options set above apply during this draw; WireOnly is
                // also passed explicitly.
                oRenderDrawing.DrawOnMe(Graphics.FromImage(Drawing), Drawing.Width, Drawing.Height, true, oRenderDrawing.WireOnly);

                m_iImage = Drawing;

                this.Name = Name;
                this.Windows = windows;
            }

            #endregion

            public string Name { get; set; }
            public string Windows { get; set; }

            #region Fields

            private Image m_iImage;
            #endregion

            #region Properties

            public Image DrawingAsImage
            {
                get
                {
                    return m_iImage;
                }
            }
            /// <summary>
            /// Encodes a fresh PNG on every read, so repeated reads repeat the encoding.
            /// </summary>
            public byte[] DrawingAsByteArray
            {
                get
                {
                    System.IO.MemoryStream ms = new System.IO.MemoryStream();
                    m_iImage.Save(ms, System.Drawing.Imaging.ImageFormat.Png);
                    Byte[] ba = ms.ToArray();
                    ms.Close();
                    ms = null;
                    return ba;
                }
            }
            /// <summary>
            /// Base64 text of the same PNG encoding, produced by ToPngBase64.
            /// </summary>
            public string DrawingAsB64edByteArray
            {
                get
                {
                    return ToPngBase64(m_iImage);
                }
            }
            #endregion

            #region IDisposable Members
            /// <summary>
            /// Only the bitmap is released here; the drawing cache given to the constructor stays
            /// with the caller.
            /// </summary>
            public void Dispose()
            {
                if (m_iImage != null)
                {
                    m_iImage.Dispose();
                }
            }

            #endregion
        }

        /// <summary>
        /// Holds a promotion, its application counts and the discounts it produced, and writes them
        /// as a single Promotion element.
        /// </summary>
        internal class ReportingPromotion
        {
            /// <summary>
            /// All three members start as new objects, so a fresh instance can be serialized
            /// without null members.
            /// </summary>
            public ReportingPromotion()
            {
                Promotion = new CommonLibrary.Promotion();
                AppliedPromotion = new CommonLibrary.AppliedPromotion();
                Discounts = new CommonLibrary.NameValue.clsNameValueVisibleList();
            }
            public CommonLibrary.Promotion Promotion { get; set; }
            public CommonLibrary.AppliedPromotion AppliedPromotion { get; set; }
            public CommonLibrary.NameValue.clsNameValueVisibleList Discounts { get; set; }
            internal void GetSerialization(CommonLibrary.XmlWriterValidationWrapper myXmlTextWriter)
            {
                myXmlTextWriter.WriteStartElement("Promotion");

                myXmlTextWriter.WriteStartElement("PromotionName");
                myXmlTextWriter.WriteString(Promotion.Name);
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("PromotionDescription");
                myXmlTextWriter.WriteString(Promotion.Description);
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("PromotionStartDate");
                // Dates use ToShortDateString and counts use ToString, both following the current
                // culture.
                myXmlTextWriter.WriteString(Promotion.StartDate.ToShortDateString());
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("PromotionEndDate");
                myXmlTextWriter.WriteString(Promotion.StopDate.ToShortDateString());
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("NumberOfQualifyingUnits");
                myXmlTextWriter.WriteString(AppliedPromotion.QualifyingUnitCount.ToString());
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("NumberOfAppliedUnits");
                myXmlTextWriter.WriteString(AppliedPromotion.AppliedUnitCount.ToString());
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("PromotionDiscounts");
                // One PromotionDiscount is written per discount; with no discounts the
                // PromotionDiscounts element is empty.
                foreach (CommonLibrary.NameValue.clsNameValueVisible lp in Discounts)
                {
                    myXmlTextWriter.WriteStartElement("PromotionDiscount");
                    myXmlTextWriter.WriteStartElement("DiscountName");
                    myXmlTextWriter.WriteString(lp.Name);
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteStartElement("TotalValue");
                    myXmlTextWriter.WriteString(lp.ValueD.ToString());
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteEndElement();
                }
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("TotalDiscountedAmount");
                // The total comes from the list's TotalAmount rather than from summing the values
                // written above.
                myXmlTextWriter.WriteString(Discounts.TotalAmount.ToString());
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteEndElement();
            }
        }



        /// <summary>
        /// Parameter object for TranslateCustomerPromotionText, carrying prices, quantity and
        /// applied promotions together with string fields an override can set.
        /// </summary>
        public class CustomerPromotionsInfoParam
        {
            public CustomerPromotionsInfoParam() : base() { }
            public double CustomerListPriceExt { get; set; }
            public double CalcListPrice { get; set; }
            public CommonLibrary.AppliedCustomerPromotionList Promotions { get; set; }
            public double Quantity { get; set; }
            public string CustomerPriceExt { get; set; }
            public string PromotionDescription { get; set; }
        }


        #endregion
    }
}
