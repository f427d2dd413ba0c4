/*
 * Writes one quote as an "Order" XML element for reporting: the current culture, signatures, a
 * large Header element holding the quoter, totals, addresses, job and header fields, then
 * promotions, setup charges, attachments, appointments, discounts, payments and line items. Values
 * come from two places, the quote object passed in and string properties already held on this
 * instance, so those properties have to describe the same quote before the method runs. Several
 * sections appear only when an application configuration flag is set or an object is non-null. A
 * few setup calls fill instance state just before it is read. Ready-made XML fragments are spliced
 * in with WriteRaw.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Xml.Serialization;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.User;

namespace WeltaRia
    {
    public partial class BaseInvoiceCreator : ZALDETIA.IInvoiceCreator.IInvoiceCreator
        {
        /// <summary>
        /// Emits the whole Order element for QuoteData through the validation wrapper and leaves
        /// the writer positioned after it. The caller owns the writer and the surrounding document.
        /// ReportOptionsXML is passed on to WriteCustomQuoteFields and, when non-empty, is also
        /// appended raw near the end. QuoteData is dereferenced from the start (ProjectID,
        /// ProjectInfo), so a null quote fails early rather than producing partial output.
        /// </summary>
        private void WriteQuote(ZALDETIA.CommonLibrary.Quotation.clsQuotation QuoteData, ZALDETIA.CommonLibrary.XmlWriterValidationWrapper myXmlTextWriter, String ReportOptionsXML)
            {
            // Root element for this quote. Everything below nests inside it until the single
            // WriteEndElement at the end of the method, so any early return added later would
            // leave the element unclosed.
            myXmlTextWriter.WriteStartElement("Order");

            // Records the current thread culture's name, numeric LCID and display name. Later
            // amounts and dates (ToString("c"), ToShortDateString, plain ToString on dates) are
            // formatted with that same culture, so this element tells a consumer how to read them.
            // For example, under en-US a value of 1234.5 formatted with "c" becomes "$1,234.50".
            myXmlTextWriter.WriteStartElement("CultureInfo");
            myXmlTextWriter.WriteAttributeString("name", CultureInfo.CurrentCulture.Name);
            myXmlTextWriter.WriteAttributeString("id", CultureInfo.CurrentCulture.LCID.ToString());
            myXmlTextWriter.WriteString(CultureInfo.CurrentCulture.DisplayName);
            myXmlTextWriter.WriteEndElement();

            // Signatures are written as the first child after CultureInfo and before Header. That
            // places them at the top of the Order element.
            WriteSignatures(myXmlTextWriter);

            // Header is not closed after the Quoter block. It stays open through the notes,
            // totals, addresses, job info and header fields and is closed only after
            // PrintHeaderLogoOverride. Everything up to that point is therefore a child of Header,
            // and Promotions onward are siblings under Order.
            myXmlTextWriter.WriteStartElement("Header");
            // QuoteID comes from this instance, not from QuoteData. It is only correct if the
            // instance was loaded for the same quote.
            myXmlTextWriter.WriteStartElement("QuoteID");
            myXmlTextWriter.WriteString(this.QuoteID);
            myXmlTextWriter.WriteEndElement();
            
            // Quoter groups the logged-in user's identity and company contact details, all taken
            // from instance string properties and written as text. It closes after the nested
            // Preferences element.
            myXmlTextWriter.WriteStartElement("Quoter");
            myXmlTextWriter.WriteStartElement("Username");
            myXmlTextWriter.WriteString(this.Username);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("UserFullName");
            myXmlTextWriter.WriteString(this.sUserFullName);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("QuoteUsername");
            myXmlTextWriter.WriteString(this.QuoteUserName);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("Firstname");
            myXmlTextWriter.WriteString(this.Firstname);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("Lastname");
            myXmlTextWriter.WriteString(this.Lastname);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("UserID");
            myXmlTextWriter.WriteString(this.UserID);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("EmailAddress");
            myXmlTextWriter.WriteString(this.EmailAddress);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("CompanyName");
            myXmlTextWriter.WriteString(this.CompanyName);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("CompanyAddress1");
            myXmlTextWriter.WriteString(this.CompanyAddress1);
            myXmlTextWriter.WriteEndElement();            
            myXmlTextWriter.WriteStartElement("CompanyAddress2");
            myXmlTextWriter.WriteString(this.CompanyAddress2);
            myXmlTextWriter.WriteEndElement();            
            myXmlTextWriter.WriteStartElement("CompanyAddress3");
            myXmlTextWriter.WriteString(this.CompanyAddress3);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("CompanyCity");
            myXmlTextWriter.WriteString(this.CompanyCity);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("CompanyEmail");
            myXmlTextWriter.WriteString(this.CompanyEmail);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("CompanyFax");
            myXmlTextWriter.WriteString(this.CompanyFax);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("CompanyPhone");
            myXmlTextWriter.WriteString(this.CompanyPhone);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("CompanyState");
            myXmlTextWriter.WriteString(this.CompanyState);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("CompanyZip");
            // CompanyZip is read without the "this." prefix used by its neighbours. It is still
            // the same instance member access.
            myXmlTextWriter.WriteString(CompanyZip);
            myXmlTextWriter.WriteEndElement();
            // Preferences currently holds only the display measurement type returned by
            // GetDisplayMeasurementType. The two WriteEndElement calls that follow close
            // MeasurementDisplay and Preferences, and the third closes Quoter.
            myXmlTextWriter.WriteStartElement("Preferences");
            myXmlTextWriter.WriteStartElement("MeasurementDisplay");
            myXmlTextWriter.WriteString(GetDisplayMeasurementType());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteEndElement();
            
            // The project and quote names come from instance properties, while ProjectID is taken
            // straight from QuoteData and converted with ToString.
            myXmlTextWriter.WriteStartElement("ProjectName");
            myXmlTextWriter.WriteString(this.ProjectName);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ProjectID");
            myXmlTextWriter.WriteString(QuoteData.ProjectID.ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("QuoteName");
            myXmlTextWriter.WriteString(this.QuoteName);
            myXmlTextWriter.WriteEndElement();

            // Project Info
            if (m_oAppConfig.IncludeProjectLevelDataInReportingXML && QuoteData.ProjectInfo != null
                && QuoteData.ProjectInfo.ProjectID >= 0)
                {
                // This block runs only when the configuration flag is on, ProjectInfo exists and
                // its ProjectID is zero or greater. A negative ProjectID suppresses the whole
                // ProjectInfo element, including the questions.
                myXmlTextWriter.WriteStartElement("ProjectInfo");
                // The second argument passes a null namespace, so the element is written with no
                // namespace, the same as the single-argument overload used elsewhere.
                myXmlTextWriter.WriteStartElement("GainedEntry", null);
                // GainedEntry and PriceOnTable are written with their default ToString output, so
                // the text depends on the property type and culture.
                myXmlTextWriter.WriteString(QuoteData.ProjectInfo.GainedEntry.ToString());
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("PriceOnTable", null);
                myXmlTextWriter.WriteString(QuoteData.ProjectInfo.PriceOnTable.ToString());
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("GainedEntryDate", null);
                // DateTime.MinValue is the sentinel for a gained-entry date that was never set.
                // Instead of writing a meaningless date, the localized resource text for "not set"
                // is written.
                if (QuoteData.ProjectInfo.GainedEntryDate.Equals(DateTime.MinValue))
                    {
                    myXmlTextWriter.WriteString(BaseInvoiceCreatorResources.Strings.GainedEntryFlagNotSet);
                    }
                else
                    {
                    // A real date is written in the current culture's short date pattern, for
                    // example 3/7/2024 under en-US.
                    myXmlTextWriter.WriteString(QuoteData.ProjectInfo.GainedEntryDate.ToShortDateString());
                    }
                myXmlTextWriter.WriteEndElement();
                // Questions holds one child per project answer, in the order the Answers
                // collection enumerates.
                myXmlTextWriter.WriteStartElement("Questions", null);

                // The counter produces numbered element names. Because i++ is post-increment, the
                // first answer becomes Question1, the second Question2, and so on. An empty
                // Answers collection yields an empty Questions element.
                int i = 1;
                foreach(ProjectAnswer answer in QuoteData.ProjectInfo.Answers)
                    {
                    // Each QuestionN element holds QuestionID, DisplayName and Answer. The answer
                    // text is written as-is.
                    myXmlTextWriter.WriteStartElement("Question" + i++, null);
                    myXmlTextWriter.WriteStartElement("QuestionID", null);
                    myXmlTextWriter.WriteString(answer.QuestionID.ToString());
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteStartElement("DisplayName", null);
                    myXmlTextWriter.WriteString(answer.DisplayName);
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteStartElement("Answer", null);
                    myXmlTextWriter.WriteString(answer.Answer);
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteEndElement();
                    }

                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteEndElement();
                }
            // End Project Info
            myXmlTextWriter.WriteStartElement("TaxCode");
            // The tax code comes from the instance field sTaxCode and sits between the project
            // info and the extra quote fields.
            myXmlTextWriter.WriteString(this.sTaxCode);
            myXmlTextWriter.WriteEndElement();
            // Extra quote fields are optional. With no ExtraFields collection nothing is written,
            // and no empty container element is produced either.
            if (QuoteData != null && QuoteData.ExtraFields != null)
                {
                // The fields become sibling elements QuoteField1, QuoteField2 and so on, numbered
                // from one in collection order. Three strings give QuoteField1 through
                // QuoteField3.
                int ctr = 1;
                foreach (String extraField in QuoteData.ExtraFields)
                    {
                    myXmlTextWriter.WriteStartElement("QuoteField" + ctr);
                    myXmlTextWriter.WriteString(extraField);
                    myXmlTextWriter.WriteEndElement();
                    ctr++;
                    }
                }

            // Order verification fields are included only when an application configuration exists
            // and its custom order verification tab flag is on.
            if (m_oAppConfig != null
                && m_oAppConfig.ShowCustomOrderVerificationTab)
                {
                // The fields serialize themselves to an XML string, which is spliced in with
                // WriteRaw as markup rather than written as text.
                myXmlTextWriter.WriteRaw(QuoteData.OrderVerificationFields.GetSerialization(true));
                }

            //note fields from the quote
            bool bNoteStructure3 = (m_oAppConfig != null && m_oAppConfig.NoteStructure == NoteStructureVersion.Version3);
            // QuoteNotesTab always contains exactly six fixed QuoteNoteN children, each with a
            // name and text taken from m_oQuoteNotesData. With the version 3 note structure, each
            // note also carries its last-modified date and user.
            myXmlTextWriter.WriteStartElement("QuoteNotesTab");

            // Note 1 reads the "1"-suffixed members of the notes data. Each of the following
            // blocks reads its own numbered members in the same way.
            myXmlTextWriter.WriteStartElement("QuoteNote1");
            myXmlTextWriter.WriteStartElement("QuoteNoteName");
            myXmlTextWriter.WriteString(m_oQuoteNotesData.QuoteNoteName1);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("QuoteNoteText");
            myXmlTextWriter.WriteString(m_oQuoteNotesData.QuoteNote1);
            myXmlTextWriter.WriteEndElement();
            // Only the version 3 note structure adds these two elements. With any other version,
            // or with no configuration, each note holds just its name and text.
            if (bNoteStructure3)
            {
                myXmlTextWriter.WriteStartElement("QuoteNoteLastModifiedDate");
                myXmlTextWriter.WriteString(m_oQuoteNotesData.LastModifiedDate1);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("QuoteNoteLastModifiedUser");
                myXmlTextWriter.WriteString(m_oQuoteNotesData.LastModifiedUser1);
                myXmlTextWriter.WriteEndElement();
            }
            myXmlTextWriter.WriteEndElement();  //QuoteNote1

            // Note 2 follows the same name, text and optional audit layout as note 1.
            myXmlTextWriter.WriteStartElement("QuoteNote2");
            myXmlTextWriter.WriteStartElement("QuoteNoteName");
            myXmlTextWriter.WriteString(m_oQuoteNotesData.QuoteNoteName2);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("QuoteNoteText");
            myXmlTextWriter.WriteString(m_oQuoteNotesData.QuoteNote2);
            myXmlTextWriter.WriteEndElement();
            if (bNoteStructure3)
            {
                myXmlTextWriter.WriteStartElement("QuoteNoteLastModifiedDate");
                myXmlTextWriter.WriteString(m_oQuoteNotesData.LastModifiedDate2);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("QuoteNoteLastModifiedUser");
                myXmlTextWriter.WriteString(m_oQuoteNotesData.LastModifiedUser2);
                myXmlTextWriter.WriteEndElement();
            }
            myXmlTextWriter.WriteEndElement();  //QuoteNote2

            // Note 3 follows the same layout as the other notes.
            myXmlTextWriter.WriteStartElement("QuoteNote3");
            myXmlTextWriter.WriteStartElement("QuoteNoteName");
            myXmlTextWriter.WriteString(m_oQuoteNotesData.QuoteNoteName3);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("QuoteNoteText");
            myXmlTextWriter.WriteString(m_oQuoteNotesData.QuoteNote3);
            myXmlTextWriter.WriteEndElement();
            if (bNoteStructure3)
            {
                myXmlTextWriter.WriteStartElement("QuoteNoteLastModifiedDate");
                myXmlTextWriter.WriteString(m_oQuoteNotesData.LastModifiedDate3);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("QuoteNoteLastModifiedUser");
                myXmlTextWriter.WriteString(m_oQuoteNotesData.LastModifiedUser3);
                myXmlTextWriter.WriteEndElement();
            }
            myXmlTextWriter.WriteEndElement();  //QuoteNote3

            // Note 4 follows the same layout as the other notes.
            myXmlTextWriter.WriteStartElement("QuoteNote4");
            myXmlTextWriter.WriteStartElement("QuoteNoteName");
            myXmlTextWriter.WriteString(m_oQuoteNotesData.QuoteNoteName4);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("QuoteNoteText");
            myXmlTextWriter.WriteString(m_oQuoteNotesData.QuoteNote4);
            myXmlTextWriter.WriteEndElement();
            if (bNoteStructure3)
            {
                myXmlTextWriter.WriteStartElement("QuoteNoteLastModifiedDate");
                myXmlTextWriter.WriteString(m_oQuoteNotesData.LastModifiedDate4);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("QuoteNoteLastModifiedUser");
                myXmlTextWriter.WriteString(m_oQuoteNotesData.LastModifiedUser4);
                myXmlTextWriter.WriteEndElement();
            }
            myXmlTextWriter.WriteEndElement();  //QuoteNote4

            // Note 5 follows the same layout as the other notes.
            myXmlTextWriter.WriteStartElement("QuoteNote5");
            myXmlTextWriter.WriteStartElement("QuoteNoteName");
            myXmlTextWriter.WriteString(m_oQuoteNotesData.QuoteNoteName5);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("QuoteNoteText");
            myXmlTextWriter.WriteString(m_oQuoteNotesData.QuoteNote5);
            myXmlTextWriter.WriteEndElement();
            if (bNoteStructure3)
            {
                myXmlTextWriter.WriteStartElement("QuoteNoteLastModifiedDate");
                myXmlTextWriter.WriteString(m_oQuoteNotesData.LastModifiedDate5);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("QuoteNoteLastModifiedUser");
                myXmlTextWriter.WriteString(m_oQuoteNotesData.LastModifiedUser5);
                myXmlTextWriter.WriteEndElement();
            }
            myXmlTextWriter.WriteEndElement();  //QuoteNote5
            
            // Note 6 is the last fixed note slot. No loop is used, so adding a seventh note means
            // adding another block here.
            myXmlTextWriter.WriteStartElement("QuoteNote6");
            myXmlTextWriter.WriteStartElement("QuoteNoteName");
            myXmlTextWriter.WriteString(m_oQuoteNotesData.QuoteNoteName6);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("QuoteNoteText");
            myXmlTextWriter.WriteString(m_oQuoteNotesData.QuoteNote6);
            myXmlTextWriter.WriteEndElement();
            if (bNoteStructure3)
            {
                myXmlTextWriter.WriteStartElement("QuoteNoteLastModifiedDate");
                myXmlTextWriter.WriteString(m_oQuoteNotesData.LastModifiedDate6);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("QuoteNoteLastModifiedUser");
                myXmlTextWriter.WriteString(m_oQuoteNotesData.LastModifiedUser6);
                myXmlTextWriter.WriteEndElement();
            }
            myXmlTextWriter.WriteEndElement();  //QuoteNote6

            // Closes QuoteNotesTab. Writing resumes at the Header level.
            myXmlTextWriter.WriteEndElement();
            //End quote notes

            myXmlTextWriter.WriteStartElement("Status");
            // From here the header carries quote status, order references, dates and monetary
            // totals as strings held on the instance. They are written verbatim, so any formatting
            // such as currency symbols must already be applied to those strings.
            myXmlTextWriter.WriteString(this.Status);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("PONumber");
            myXmlTextWriter.WriteString(this.PONumber);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DealerPONumber");
            myXmlTextWriter.WriteString(this.DealerPONumber);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ExpirationDate");
            // ExpirationDate is an instance string, not a DateTime, so no formatting is applied
            // here.
            myXmlTextWriter.WriteString(this.ExpirationDate);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TrackingNumber");
            myXmlTextWriter.WriteString(this.TrackingNumber);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("StateSalesTax");
            myXmlTextWriter.WriteString(this.StateSalesTax);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("LocalSalesTax");
            myXmlTextWriter.WriteString(this.LocalSalesTax);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("LaborBucket");
            myXmlTextWriter.WriteString(this.LaborBucket);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("LaborBucketTaxable");
            myXmlTextWriter.WriteString(this.LaborBucketTaxable);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("SubTotal");
            myXmlTextWriter.WriteString(this.SubTotal);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("SubTotalCustomer");
            myXmlTextWriter.WriteString(this.SubTotalCustomer);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("PreSavingsTotal");
            myXmlTextWriter.WriteString(this.PreSavingsTotal);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalSaving");
            myXmlTextWriter.WriteString(this.TotalSaving);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("Carrier");
            myXmlTextWriter.WriteString(this.Carrier);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("SalesPerson");
            myXmlTextWriter.WriteString(this.SalesPerson);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("SalesTerms");
            // The element is named SalesTerms but is filled from the Terms property.
            myXmlTextWriter.WriteString(this.Terms);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("CustomerQuoteNumber");
            myXmlTextWriter.WriteString(this.CustomerQuoteNumber);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("QuoteIntegrationID");
            myXmlTextWriter.WriteString(this.QuoteIntegrationID);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("QuoteNumberOfTimesOrdered");
            myXmlTextWriter.WriteString(this.QuoteNumberOfTimesOrdered);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ChildType");
            myXmlTextWriter.WriteString(this.ChildType);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("Token");
            myXmlTextWriter.WriteString(this.Token);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalCustomerQuoteDiscount");
            myXmlTextWriter.WriteString(this.TotalCustomerQuoteDiscount);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalDealerQuoteDiscount");
            myXmlTextWriter.WriteString(this.TotalDealerQuoteDiscount);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalCustomerQuoteDiscountWithCharges");
            myXmlTextWriter.WriteString(this.TotalCustomerQuoteDiscountWithCharges);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalDealerQuoteDiscountWithCharges");
            myXmlTextWriter.WriteString(this.TotalDealerQuoteDiscountWithCharges);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalCustomerPriceWithoutDiscount");
            myXmlTextWriter.WriteString(this.TotalCustomerPriceWithoutDiscount);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalDealerPriceWithoutDiscount");
            myXmlTextWriter.WriteString(this.TotalDealerPriceWithoutDiscount);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("Labor");
            myXmlTextWriter.WriteString(this.Labor);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("Freight");
            myXmlTextWriter.WriteString(this.Freight);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalTax1");
            myXmlTextWriter.WriteString(this.TotalTax1);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalTax2");
            myXmlTextWriter.WriteString(this.TotalTax2);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalSurTaxAmt");
            myXmlTextWriter.WriteString(this.TotalSurTaxAmt);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("SalesTax");
            myXmlTextWriter.WriteString(this.SalesTax);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalList");
            myXmlTextWriter.WriteString(this.TotalList);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalDiscount");
            myXmlTextWriter.WriteString(this.TotalDiscount);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalDealerFreight");
            myXmlTextWriter.WriteString(this.TotalDealerFreight);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalDealerMisc");
            myXmlTextWriter.WriteString(this.TotalDealerMisc);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalDealerTax1Label");
            // Each dealer tax amount is preceded by its label element, which holds the configured
            // tax name from sTaxOneLabel or sTaxTwoLabel.
            myXmlTextWriter.WriteString(this.sTaxOneLabel);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalDealerTax1");
            myXmlTextWriter.WriteString(this.TotalDealerTax1);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalDealerTax2Label");
            myXmlTextWriter.WriteString(this.sTaxTwoLabel);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalDealerTax2");
            myXmlTextWriter.WriteString(this.TotalDealerTax2);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalDealerHandling");
            myXmlTextWriter.WriteString(this.TotalDealerHandling);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalDealerPrice");
            myXmlTextWriter.WriteString(this.TotalDealerPrice);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalExtended");
            myXmlTextWriter.WriteString(this.TotalExtended);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalCustomer");
            myXmlTextWriter.WriteString(this.TotalCustomer);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalCustomerPrice");
            myXmlTextWriter.WriteString(this.TotalCustomerPrice);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("OriginalTotalCustomerPrice");
            // Unlike its neighbours, this total is formatted here with the currency "c" format
            // from a numeric value on QuoteData. Under en-US, 1500 becomes "$1,500.00".
            myXmlTextWriter.WriteString(QuoteData.OriginalTotalCustomerPrice.ToString("c"));
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalRetention");
            myXmlTextWriter.WriteString(this.TotalRetention);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TotalWeight");
            // TotalWeight is converted with Convert.ToString, which uses the current culture. A
            // weight of 12.5 may therefore appear as "12,5" under a culture that uses a comma as
            // the decimal separator.
            myXmlTextWriter.WriteString(Convert.ToString(this.TotalWeight));
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TeamMember");
            myXmlTextWriter.WriteString(this.TeamMember);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("PromotionName");
            myXmlTextWriter.WriteString(this.PromotionName);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("PayTermCode");
            myXmlTextWriter.WriteString(this.PayTermCode);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("PayTermTerms");
            // The element is named PayTermTerms but is filled from the PayTerm property, while
            // PayTermCode holds the code.
            myXmlTextWriter.WriteString(this.PayTerm);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("CustomerSystemUserID");
            myXmlTextWriter.WriteString(this.CustomerSystemUserID);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("CustomerSystemUserFirstName");
            myXmlTextWriter.WriteString(this.CustomerSystemUserFirstName);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("CustomerSystemUserLastName");
            myXmlTextWriter.WriteString(this.CustomerSystemUserLastName);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("CustomerSystemUserRole");
            myXmlTextWriter.WriteString(this.CustomerSystemUserRole);
            myXmlTextWriter.WriteEndElement();
            // Session-level customer integration details are written only when the quote says it
            // is using them. Otherwise none of these elements appear.
            if (QuoteData.UsingSessionLevelCustomerIntegrationData)
            {
                // Every value in this block is an instance string property written as text,
                // covering the customer number, store details, customer contact and address, order
                // number, design description and email.
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationCustomerNumber");
                myXmlTextWriter.WriteString(this.SessionLevelCustomerIntegrationCustomerNumber);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationStoreNumber");
                myXmlTextWriter.WriteString(this.SessionLevelCustomerIntegrationStoreNumber);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationStoreName");
                myXmlTextWriter.WriteString(this.SessionLevelCustomerIntegrationStoreName);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationStoreNumber");
                myXmlTextWriter.WriteString(this.SessionLevelCustomerIntegrationStoreNumber);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationStoreAddressLine1");
                myXmlTextWriter.WriteString(this.SessionLevelCustomerIntegrationStoreAddressLine1);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationStoreAddressLine2");
                myXmlTextWriter.WriteString(this.SessionLevelCustomerIntegrationStoreAddressLine2);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationStoreCity");
                myXmlTextWriter.WriteString(this.SessionLevelCustomerIntegrationStoreCity);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationStoreNumber");
                myXmlTextWriter.WriteString(SessionLevelCustomerIntegrationStoreNumber);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationStoreState");
                myXmlTextWriter.WriteString(SessionLevelCustomerIntegrationStoreState);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationStoreZipCode");
                myXmlTextWriter.WriteString(SessionLevelCustomerIntegrationStoreZipCode);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationCustomerFirstName");
                myXmlTextWriter.WriteString(SessionLevelCustomerIntegrationCustomerFirstName);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationCustomerLastName");
                myXmlTextWriter.WriteString(SessionLevelCustomerIntegrationCustomerLastName);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationCustomerAddressLine1");
                myXmlTextWriter.WriteString(SessionLevelCustomerIntegrationCustomerAddressLine1);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationCustomerAddressLine2");
                myXmlTextWriter.WriteString(this.SessionLevelCustomerIntegrationCustomerAddressLine2);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationCustomerHomePhoneNumber");
                myXmlTextWriter.WriteString(SessionLevelCustomerIntegrationCustomerHomePhoneNumber);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationCustomerHomePhoneNumberExtension");
                myXmlTextWriter.WriteString(SessionLevelCustomerIntegrationCustomerHomePhoneExtension);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationCustomerWorkPhoneNumber");
                myXmlTextWriter.WriteString(SessionLevelCustomerIntegrationCustomerWorkPhoneNumber);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationCustomerWorkPhoneExtension");
                myXmlTextWriter.WriteString(SessionLevelCustomerIntegrationCustomerWorkPhoneExtension);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationCustomerStorePhoneNumber");
                myXmlTextWriter.WriteString(SessionLevelCustomerIntegrationCustomerStorePhoneNumber);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationCustomerCity");
                myXmlTextWriter.WriteString(SessionLevelCustomerIntegrationCustomerCity);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationCustomerState");
                myXmlTextWriter.WriteString(SessionLevelCustomerIntegrationCustomerState);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationCustomerZipCode");
                myXmlTextWriter.WriteString(SessionLevelCustomerIntegrationCustomerZipCode);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationCustomerOrderNumber");
                myXmlTextWriter.WriteString(SessionLevelCustomerIntegrationCustomerOrderNumber);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationDesignDescription");
                myXmlTextWriter.WriteString(SessionLevelCustomerIntegrationDesignDescription);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SessionLevelCustomerIntegrationCustomerEmail");
                myXmlTextWriter.WriteString(SessionLevelCustomerIntegrationCustomerEmail);
                myXmlTextWriter.WriteEndElement();
            }
            // The remaining header values, from the cash deposit through business segment, are
            // written unconditionally, whatever the session-level block did.
            myXmlTextWriter.WriteStartElement("CashDeposit");
            myXmlTextWriter.WriteString(this.CashDeposit);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("CreationDate");
            myXmlTextWriter.WriteString(this.CreationDate);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DateRequested");
            myXmlTextWriter.WriteString(this.DateRequested);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("FirstOrderDate");
            myXmlTextWriter.WriteString(this.FirstOrderDate);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("OrderDate");
            myXmlTextWriter.WriteString(this.OrderDate);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ShipDate");
            myXmlTextWriter.WriteString(this.ShipDate);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("PriceLockExpiration");
            myXmlTextWriter.WriteString(this.PriceLockExpiration);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DealerDisclaimer");
            myXmlTextWriter.WriteString(this.DealerDisclaimer);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("LastServerUpdate");
            myXmlTextWriter.WriteString(this.LastServerUpdate);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("Rush");
            myXmlTextWriter.WriteString(this.Rush);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("FOB");
            myXmlTextWriter.WriteString(this.FOB);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("CompletionDate");
            myXmlTextWriter.WriteString(this.CompletionDate);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("LoadDate");
            myXmlTextWriter.WriteString(this.LoadDate);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ShippingZone");
            myXmlTextWriter.WriteString(this.ShippingZone);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ShippingBranch");
            myXmlTextWriter.WriteString(this.ShippingBranch);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DropNumber");
            myXmlTextWriter.WriteString(this.DropNumber);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("Discount");
            myXmlTextWriter.WriteString(this.Discount);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("CustomDiscount");
            myXmlTextWriter.WriteString(this.CustomDiscount);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("OrderComment");
            myXmlTextWriter.WriteString(this.OrderComment);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("OrderType");
            myXmlTextWriter.WriteString(this.OrderType);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("BusinessSegment");
            myXmlTextWriter.WriteString(this.BusinessSegment);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ViewPhotos");
            // ViewPhotos is always written, even when the quote has no photos. Each photo becomes
            // one ViewPhoto element with metadata, optional image payloads and an optional
            // message.
            foreach (ZALDETIA.CommonLibrary.FENMEROWebViewPhoto photo in QuoteData.ViewPhotos)
                {
                myXmlTextWriter.WriteStartElement("ViewPhoto");

                myXmlTextWriter.WriteStartElement("Name");
                myXmlTextWriter.WriteString(photo.Name);
                myXmlTextWriter.WriteEndElement();               

                myXmlTextWriter.WriteStartElement("CreationDate");
                // CreatedDate uses its default ToString, so its text follows the current culture's
                // general date format.
                myXmlTextWriter.WriteString(photo.CreatedDate.ToString());
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("Height");
                myXmlTextWriter.WriteString(photo.Height.ToString());
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("Width");
                myXmlTextWriter.WriteString(photo.Width.ToString());
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("Type");
                // PhotoType is written with ToString, which for an enum gives the member name.
                myXmlTextWriter.WriteString(photo.PhotoType.ToString());
                myXmlTextWriter.WriteEndElement();

                // The downloader field may be null. The null-conditional call then yields null,
                // and the Image and Message elements below are still written but left empty.
                var standardPhotoOutputWrapper = _viewPhotoDownloader?.GetPhoto(photo);
                myXmlTextWriter.WriteStartElement("Image");
                // Image bytes are written as Base64 text only when the result and its Image are
                // non-null and non-empty. Otherwise the Image element is empty.
                if (standardPhotoOutputWrapper?.Image != null && standardPhotoOutputWrapper.Image.Length > 0)
                    {
                    myXmlTextWriter.WriteString(Convert.ToBase64String(standardPhotoOutputWrapper.Image));
                    }
                myXmlTextWriter.WriteEndElement();

                // The thumbnail is fetched separately, and its bytes are Base64-encoded the same
                // way into ThumbnailImage.
                var thumbnailPhotoOutputWrapper = _viewPhotoDownloader?.GetThumbnailPhoto(photo);
                myXmlTextWriter.WriteStartElement("ThumbnailImage");
                if (thumbnailPhotoOutputWrapper?.Image != null && thumbnailPhotoOutputWrapper.Image.Length > 0)
                    {
                    myXmlTextWriter.WriteString(Convert.ToBase64String(thumbnailPhotoOutputWrapper.Image));
                    }
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("Message");
                // Message is taken only from the full-size image result, not from the thumbnail
                // result. A null, empty or whitespace-only message leaves the element empty.
                if(standardPhotoOutputWrapper != null && !string.IsNullOrWhiteSpace(standardPhotoOutputWrapper.Message))
                    {
                    myXmlTextWriter.WriteString(standardPhotoOutputWrapper.Message);
                    }
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteEndElement();
                }
            // Closes ViewPhotos.
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ProposalTermsConditions");
            myXmlTextWriter.WriteString(this.ProposalTermsConditions);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ContractTermsConditions");
            myXmlTextWriter.WriteString(this.ContractTermsConditions);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ManufacturerWarranty");
            myXmlTextWriter.WriteString(this.ManufacturerWarranty);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ClientWarranty");
            myXmlTextWriter.WriteString(this.ClientWarranty);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ClientSalesTerritoryID");
            myXmlTextWriter.WriteString(this.ClientSalesTerritoryID);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("ClientCurrencyID");
            myXmlTextWriter.WriteString(this.ClientCurrencyID);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("QuoteHeaderExpandableFieldValue");
            myXmlTextWriter.WriteString(this.QuoteHeaderExpandableFieldValue);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("PriceBookName");
            myXmlTextWriter.WriteString(this.PriceBookName);
            myXmlTextWriter.WriteEndElement();
            // TemplateID and TemplateName are always written. The fuller template info node
            // follows only for quotes created from a template.
            myXmlTextWriter.WriteStartElement("TemplateID");
            myXmlTextWriter.WriteString(this.TemplateID);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("TemplateName");
            myXmlTextWriter.WriteString(this.TemplateName);
            myXmlTextWriter.WriteEndElement();
            if (QuoteData.WasCreatedFromTemplate)
                {
                // WriteTemplateInfoNode receives the instance's TemplateInfoObject together with
                // the quote and writer.
                this.WriteTemplateInfoNode(this.TemplateInfoObject, QuoteData, myXmlTextWriter);
                }
            
            // Computes the maximum LeadTime over every line item inside every line item master.
            // The quote enumerates masters and each master enumerates its line items. Starting at
            // zero means an empty quote, or one whose lead times are all zero or negative, reports
            // 0. Lead times of 3, 10 and 7 report 10.
            int nLongestLeadTime = 0;
            foreach (clsLineItemMaster item in QuoteData)
                {
                foreach (clsLineItem li in item)
                    {
                    if(li.LeadTime > nLongestLeadTime)
                        {
                        nLongestLeadTime = li.LeadTime;
                        }
                    }
                }

            myXmlTextWriter.WriteStartElement("LongestLeadTime");
            // The maximum is written as a plain integer string.
            myXmlTextWriter.WriteString(nLongestLeadTime.ToString());
            myXmlTextWriter.WriteEndElement();
                        
            // Custom quote fields are written at this point in the header and receive
            // ReportOptionsXML.
            WriteCustomQuoteFields(QuoteData, myXmlTextWriter, ReportOptionsXML);
            
            //LineLevelInstallcharges
            if(m_oAppConfig.UseLineLevelInstallation)
                {
                // When line-level installation is configured, SetupQuoteInstallChargeTotals is
                // called first. The sixteen InstallChargesQuote* totals read just below come after
                // it, so the call must stay ahead of those writes.
                SetupQuoteInstallChargeTotals(QuoteData);
                // WriteElementString writes a start tag, text and end tag in one call. The dealer
                // totals come first, then the customer totals, each with labor, material, their
                // taxes, tax total, pre-tax total, total and discount total.
                myXmlTextWriter.WriteElementString("InstallChargesQuoteDealerLaborTotal",        InstallChargesQuoteDealerLaborTotal);
                myXmlTextWriter.WriteElementString("InstallChargesQuoteDealerMaterialTotal",     InstallChargesQuoteDealerMaterialTotal);
                myXmlTextWriter.WriteElementString("InstallChargesQuoteDealerLaborTaxTotal",     InstallChargesQuoteDealerLaborTaxTotal);
                myXmlTextWriter.WriteElementString("InstallChargesQuoteDealerMaterialTaxTotal",  InstallChargesQuoteDealerMaterialTaxTotal);
                myXmlTextWriter.WriteElementString("InstallChargesQuoteDealerTaxTotal",          InstallChargesQuoteDealerTaxTotal);
                myXmlTextWriter.WriteElementString("InstallChargesQuoteDealerPreTaxTotal",       InstallChargesQuoteDealerPreTaxTotal);
                myXmlTextWriter.WriteElementString("InstallChargesQuoteDealerTotal",             InstallChargesQuoteDealerTotal);
                myXmlTextWriter.WriteElementString("InstallChargesQuoteDealerDiscountTotal",     InstallChargesQuoteDealerDiscountTotal);
                myXmlTextWriter.WriteElementString("InstallChargesQuoteCustomerLaborTotal",      InstallChargesQuoteCustomerLaborTotal);
                myXmlTextWriter.WriteElementString("InstallChargesQuoteCustomerMaterialTotal",   InstallChargesQuoteCustomerMaterialTotal);
                myXmlTextWriter.WriteElementString("InstallChargesQuoteCustomerLaborTaxTotal",   InstallChargesQuoteCustomerLaborTaxTotal);
                myXmlTextWriter.WriteElementString("InstallChargesQuoteCustomerMaterialTaxTotal",InstallChargesQuoteCustomerMaterialTaxTotal);
                myXmlTextWriter.WriteElementString("InstallChargesQuoteCustomerTaxTotal",        InstallChargesQuoteCustomerTaxTotal);
                myXmlTextWriter.WriteElementString("InstallChargesQuoteCustomerPreTaxTotal",     InstallChargesQuoteCustomerPreTaxTotal);
                myXmlTextWriter.WriteElementString("InstallChargesQuoteCustomerTotal",           InstallChargesQuoteCustomerTotal);
                myXmlTextWriter.WriteElementString("InstallChargesQuoteCustomerDiscountTotal",   InstallChargesQuoteCustomerDiscountTotal);
                }
            
            #region Parent Client Record
            // The parent client block appears only when ClientReportData has been set. Its bill-to
            // contact, integration IDs, comments and terms are written as text.
            if (ClientReportData != null)
                {
                myXmlTextWriter.WriteStartElement("ParentClient");
                myXmlTextWriter.WriteStartElement("ClientID");
                myXmlTextWriter.WriteString(ClientReportData.ClientID.ToString());
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("ClientName");
                myXmlTextWriter.WriteString(ClientReportData.ClientName);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("BillName");
                myXmlTextWriter.WriteString(ClientReportData.BillName);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("BillAddress1");
                myXmlTextWriter.WriteString(ClientReportData.BillAddress1);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("BillAddress2");
                myXmlTextWriter.WriteString(ClientReportData.BillAddress2);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("BillAddress3");
                myXmlTextWriter.WriteString(ClientReportData.BillAddress3);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("BillCity");
                myXmlTextWriter.WriteString(ClientReportData.BillCity);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("BillState");
                myXmlTextWriter.WriteString(ClientReportData.BillState);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("BillZip");
                myXmlTextWriter.WriteString(ClientReportData.BillZip);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("BillPhone");
                myXmlTextWriter.WriteString(ClientReportData.BillPhone);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("BillMobilePhone");
                myXmlTextWriter.WriteString(ClientReportData.BillMobilePhone);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("BillEmail");
                myXmlTextWriter.WriteString(ClientReportData.BillEmail);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("BillFax");
                myXmlTextWriter.WriteString(ClientReportData.BillFax);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("IntegrationID");
                myXmlTextWriter.WriteString(ClientReportData.IntegrationID);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("IntegrationID2");
                myXmlTextWriter.WriteString(ClientReportData.IntegrationID2);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("IntegrationID3");
                myXmlTextWriter.WriteString(ClientReportData.IntegrationID3);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("ClientComments");
                myXmlTextWriter.WriteString(ClientReportData.ClientComments);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("ClientTerms");
                myXmlTextWriter.WriteString(ClientReportData.ClientTerms);
                myXmlTextWriter.WriteEndElement();

                // ClientNotes is inserted with WriteRaw, so it is expected to be an XML fragment,
                // not plain text, and it lands directly inside ParentClient.
                myXmlTextWriter.WriteRaw(ClientReportData.ClientNotes);

                myXmlTextWriter.WriteStartElement("CurrencyCode");
                // CurrencyCode is converted with ToString, while the dealer tax values after it
                // are already strings.
                myXmlTextWriter.WriteString(ClientReportData.CurrencyCode.ToString());
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("DealerTax1");
                myXmlTextWriter.WriteString(ClientReportData.DealerTax1);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("DealerTax2");
                myXmlTextWriter.WriteString(ClientReportData.DealerTax2);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteEndElement();
                }
            #endregion Parent Client Record

            #region DealerBillingAddress

            // DealerBillingAddress is always written from DBA-prefixed instance values, including
            // three integration IDs, contact details, currency and two tax values.
            myXmlTextWriter.WriteStartElement("DealerBillingAddress");
            myXmlTextWriter.WriteStartElement("DBAIntegrationID");
            myXmlTextWriter.WriteString(DBAIntegrationID);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DBAIntegrationID2");
            myXmlTextWriter.WriteString(this.DBAIntegrationID2);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DBAIntegrationID3");
            myXmlTextWriter.WriteString(this.DBAIntegrationID3);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DBADealerID");
            myXmlTextWriter.WriteString(this.DBADealerID);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DBADealerName");
            myXmlTextWriter.WriteString(this.DBADealerName);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DBAName");
            myXmlTextWriter.WriteString(this.DBAName);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DBAAddress1");
            myXmlTextWriter.WriteString(this.DBAAddress1);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DBAAddress2");
            myXmlTextWriter.WriteString(this.DBAAddress2);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DBAAddress3");
            myXmlTextWriter.WriteString(this.DBAAddress3);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DBACity");
            myXmlTextWriter.WriteString(this.DBACity);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DBAState");
            myXmlTextWriter.WriteString(this.DBAState);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DBAZip");
            myXmlTextWriter.WriteString(this.DBAZip);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DBAPhone");
            myXmlTextWriter.WriteString(this.DBAPhone);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DBAMobilePhone");
            myXmlTextWriter.WriteString(this.DBAMobilePhone);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DBAEmail");
            myXmlTextWriter.WriteString(this.DBAEmail);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DBAFax");
            myXmlTextWriter.WriteString(this.DBAFax);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DBACurrencyCode");
            myXmlTextWriter.WriteString(this.DBACurrencyCode);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DBATax1");
            myXmlTextWriter.WriteString(DBADealerTax1);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DBATax2");
            myXmlTextWriter.WriteString(DBADealerTax2);
            myXmlTextWriter.WriteEndElement();
            // Client extra fields become DBAField1, DBAField2 and so on, numbered from one in list
            // order. The counter j is reused for the shipping fields below.
            int j = 1;
            foreach (String s in m_lstClientExtraFields)
                {
                myXmlTextWriter.WriteStartElement("DBAField" + j);
                myXmlTextWriter.WriteString(s);
                myXmlTextWriter.WriteEndElement();
                j++;
                }
            
            // These two element names are lowercase, unlike the rest of the document.
            myXmlTextWriter.WriteStartElement("clientcomments");
            myXmlTextWriter.WriteString(this.sClientComments);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("clientterms");
            myXmlTextWriter.WriteString(this.sClientTerms);
            myXmlTextWriter.WriteEndElement();

            // sClientNotes is also written raw as markup, as the last child of
            // DealerBillingAddress.
            myXmlTextWriter.WriteRaw(sClientNotes);

            myXmlTextWriter.WriteEndElement();

            #endregion DealerBillingAddress

            #region DealerShippingAddress
            // DealerShippingAddress mirrors the billing block with DSA-prefixed values. It adds
            // country and shipping instructions and drops the second and third integration IDs and
            // the currency and tax values.
            myXmlTextWriter.WriteStartElement("DealerShippingAddress");
            myXmlTextWriter.WriteStartElement("DSAIntegrationID");
            myXmlTextWriter.WriteString(DSAIntegrationID);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DSADealerID");
            myXmlTextWriter.WriteString(this.DSADealerID);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DSADealerName");
            myXmlTextWriter.WriteString(this.DSADealerName);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DSAName");
            myXmlTextWriter.WriteString(this.DSAName);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DSAAddress1");
            myXmlTextWriter.WriteString(this.DSAAddress1);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DSAAddress2");
            myXmlTextWriter.WriteString(this.DSAAddress2);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DSAAddress3");
            myXmlTextWriter.WriteString(this.DSAAddress3);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DSACity");
            myXmlTextWriter.WriteString(this.DSACity);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DSAState");
            myXmlTextWriter.WriteString(this.DSAState);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DSAZip");
            myXmlTextWriter.WriteString(this.DSAZip);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DSACountry");
            myXmlTextWriter.WriteString(DSACountry);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DSAPhone");
            myXmlTextWriter.WriteString(this.DSAPhone);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DSAMobilePhone");
            myXmlTextWriter.WriteString(this.DSAMobilePhone);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DSAEmail");
            myXmlTextWriter.WriteString(this.DSAEmail);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DSAFax");
            myXmlTextWriter.WriteString(this.DSAFax);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DSAInstructions");
            myXmlTextWriter.WriteString(DSAInstructions);
            myXmlTextWriter.WriteEndElement();
            // j is reset to one so the shipping extra fields number DSAField1 onward, independent
            // of how many billing fields were written.
            j = 1;
            foreach (String s in m_lstClientShippingExtraFields)
            {
                myXmlTextWriter.WriteStartElement("DSAField" + j);
                myXmlTextWriter.WriteString(s);
                myXmlTextWriter.WriteEndElement();
                j++;
            }
            myXmlTextWriter.WriteEndElement();
            #endregion DealerShippingAddress

            #region Additional Shipping Addresses
            myXmlTextWriter.WriteStartElement("AdditionalShippingAddresses");
            // AdditionalShippingAddresses is always written. With a null list it stays empty, and
            // otherwise it holds one ClientShippingAddress per entry in list order.
            if (m_lClientShipAddresses != null)
            {
                foreach (ClientAddress shipAddress in m_lClientShipAddresses)
                {
                    myXmlTextWriter.WriteStartElement("ClientShippingAddress");
                    myXmlTextWriter.WriteStartElement("Name");
                    myXmlTextWriter.WriteString(shipAddress.Name);
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteStartElement("Address1");
                    myXmlTextWriter.WriteString(shipAddress.Address1);
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteStartElement("Address2");
                    myXmlTextWriter.WriteString(shipAddress.Address2);
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteStartElement("Address3");
                    myXmlTextWriter.WriteString(shipAddress.Address3);
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteStartElement("City");
                    myXmlTextWriter.WriteString(shipAddress.City);
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteStartElement("Zip");
                    myXmlTextWriter.WriteString(shipAddress.Zip);
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteStartElement("State");
                    myXmlTextWriter.WriteString(shipAddress.State);
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteStartElement("Country");
                    myXmlTextWriter.WriteString(shipAddress.Country);
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteStartElement("Fax");
                    myXmlTextWriter.WriteString(shipAddress.Fax);
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteStartElement("Phone");
                    myXmlTextWriter.WriteString(shipAddress.Phone);
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteStartElement("MobilePhone");
                    myXmlTextWriter.WriteString(shipAddress.MobilePhone);
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteStartElement("Email");
                    myXmlTextWriter.WriteString(shipAddress.Email);
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteStartElement("TwoStep");
                    // TwoStep is converted with ToString, so a bool becomes "True" or "False".
                    myXmlTextWriter.WriteString(shipAddress.TwoStep.ToString());
                    myXmlTextWriter.WriteEndElement();
                    myXmlTextWriter.WriteEndElement();                    
                    }
                }
            myXmlTextWriter.WriteEndElement();
            #endregion Additional Shipping Addresses

            #region DealerCustomerBillingAddress
            // DealerCustomerBillingAddress is always written from DCBA-prefixed instance values,
            // ending with ten fixed custom fields, DCBAField1 to DCBAField10.
            myXmlTextWriter.WriteStartElement("DealerCustomerBillingAddress");
            myXmlTextWriter.WriteStartElement("DCBAName");
            myXmlTextWriter.WriteString(this.DCBAName);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCBAAddress1");
            myXmlTextWriter.WriteString(this.DCBAAddress1);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCBAAddress2");
            myXmlTextWriter.WriteString(this.DCBAAddress2);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCBAAddress3");
            myXmlTextWriter.WriteString(this.DCBAAddress3);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCBACity");
            myXmlTextWriter.WriteString(this.DCBACity);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCBAState");
            myXmlTextWriter.WriteString(this.DCBAState);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCBAZip");
            myXmlTextWriter.WriteString(this.DCBAZip);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCBACountry");
            myXmlTextWriter.WriteString(DCBACountry);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCBAPhone");
            myXmlTextWriter.WriteString(this.DCBAPhone);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCBAMobilePhone");
            myXmlTextWriter.WriteString(DCBAMobilePhone);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCBAEmail");
            myXmlTextWriter.WriteString(this.DCBAEmail);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCBAFax");
            myXmlTextWriter.WriteString(this.DCBAFax);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCBACustomerInfo");
            myXmlTextWriter.WriteString(this.DCBACustomerInfo);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCBACustomerIntegrationID");
            myXmlTextWriter.WriteString(this.DCBACustomerIntegrationID);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCBAField1");
            myXmlTextWriter.WriteString(this.DCBAField1);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCBAField2");
            myXmlTextWriter.WriteString(this.DCBAField2);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCBAField3");
            myXmlTextWriter.WriteString(this.DCBAField3);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCBAField4");
            myXmlTextWriter.WriteString(this.DCBAField4);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCBAField5");
            myXmlTextWriter.WriteString(DCBAField5);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCBAField6");
            myXmlTextWriter.WriteString(this.DCBAField6);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCBAField7");
            myXmlTextWriter.WriteString(this.DCBAField7);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCBAField8");
            myXmlTextWriter.WriteString(this.DCBAField8);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCBAField9");
            myXmlTextWriter.WriteString(this.DCBAField9);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCBAField10");
            myXmlTextWriter.WriteString(this.DCBAField10);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteEndElement();

            #endregion DealerCustomerBillingAddress

            #region DealerCustomerShippingAddress
            // DealerCustomerShippingAddress is always written from DCSA-prefixed values. Compared
            // with the billing block it adds first and last name, county and lot, and it also ends
            // with ten fixed custom fields.
            myXmlTextWriter.WriteStartElement("DealerCustomerShippingAddress");
            myXmlTextWriter.WriteStartElement("DCSAName");
            myXmlTextWriter.WriteString(this.DCSAName);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSAFirstName");
            myXmlTextWriter.WriteString(this.DCSAFirstName);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSALastName");
            myXmlTextWriter.WriteString(this.DCSALastName);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSAEmail");
            myXmlTextWriter.WriteString(this.DCSAEmail);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSAAddress1");
            myXmlTextWriter.WriteString(this.DCSAAddress1);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSAAddress2");
            myXmlTextWriter.WriteString(this.DCSAAddress2);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSAAddress3");
            myXmlTextWriter.WriteString(this.DCSAAddress3);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSACity");
            myXmlTextWriter.WriteString(this.DCSACity);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSAState");
            myXmlTextWriter.WriteString(this.DCSAState);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSACounty");
            myXmlTextWriter.WriteString(this.DCSACounty);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSALot");
            myXmlTextWriter.WriteString(DCSALot);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSACountry");
            myXmlTextWriter.WriteString(this.DCSACountry);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSAZip");
            myXmlTextWriter.WriteString(this.DCSAZip);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSAPhone");
            myXmlTextWriter.WriteString(this.DCSAPhone);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSAMobilePhone");
            myXmlTextWriter.WriteString(DCSAMobilePhone);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSAFax");
            myXmlTextWriter.WriteString(this.DCSAFax);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSACustomerInfo");
            myXmlTextWriter.WriteString(this.DCSACustomerInfo);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSACustomerIntegrationID");
            myXmlTextWriter.WriteString(DCSACustomerIntegrationID);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSAField1");
            myXmlTextWriter.WriteString(DCSAField1);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSAField2");
            myXmlTextWriter.WriteString(this.DCSAField2);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSAField3");
            myXmlTextWriter.WriteString(this.DCSAField3);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSAField4");
            myXmlTextWriter.WriteString(this.DCSAField4);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSAField5");
            myXmlTextWriter.WriteString(DCSAField5);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSAField6");
            myXmlTextWriter.WriteString(this.DCSAField6);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSAField7");
            myXmlTextWriter.WriteString(this.DCSAField7);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSAField8");
            myXmlTextWriter.WriteString(this.DCSAField8);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSAField9");
            myXmlTextWriter.WriteString(this.DCSAField9);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("DCSAField10");
            myXmlTextWriter.WriteString(this.DCSAField10);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteEndElement();
            #endregion DealerCustomerShippingAddress

            #region JobInfo
            // JobInfo is always written and holds the job site contact, address and phone details,
            // a comment and ten fixed JobField values, all instance strings.
            myXmlTextWriter.WriteStartElement("JobInfo");
            myXmlTextWriter.WriteStartElement("JobBidBy");
            myXmlTextWriter.WriteString(this.JobBidBy);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobName");
            myXmlTextWriter.WriteString(this.JobName);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobAddress");
            myXmlTextWriter.WriteString(this.JobAddress);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobCity");
            myXmlTextWriter.WriteString(this.JobCity);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobState");
            myXmlTextWriter.WriteString(this.JobState);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobZip");
            myXmlTextWriter.WriteString(this.JobZip);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobPhone");
            myXmlTextWriter.WriteString(this.JobPhone);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobMobilePhone");
            myXmlTextWriter.WriteString(this.JobMobilePhone);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobMobilePhone2");
            myXmlTextWriter.WriteString(this.JobMobilePhone2);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobEmail");
            myXmlTextWriter.WriteString(this.JobEmail);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobSiteInfo");
            myXmlTextWriter.WriteString(this.JobSiteInfo);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobShipToJobSite");
            myXmlTextWriter.WriteString(this.JobShipToJobSite);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobAddress2");
            myXmlTextWriter.WriteString(this.JobAddress2);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobCounty");
            myXmlTextWriter.WriteString(this.JobCounty);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobCountry");
            myXmlTextWriter.WriteString(this.JobCountry);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobLot");
            myXmlTextWriter.WriteString(this.JobLot);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobBusinessPhone");
            myXmlTextWriter.WriteString(this.JobBusinessPhone);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobBusinessPhone2");
            myXmlTextWriter.WriteString(JobBusinessPhone2);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobFax");
            myXmlTextWriter.WriteString(this.JobFax);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobName2");
            myXmlTextWriter.WriteString(JobName2);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobComment");
            myXmlTextWriter.WriteString(this.JobComment);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobField1");
            myXmlTextWriter.WriteString(this.JobField1);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobField2");
            myXmlTextWriter.WriteString(this.JobField2);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobField3");
            myXmlTextWriter.WriteString(this.JobField3);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobField4");
            myXmlTextWriter.WriteString(this.JobField4);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobField5");
            myXmlTextWriter.WriteString(JobField5);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobField6");
            myXmlTextWriter.WriteString(this.JobField6);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobField7");
            myXmlTextWriter.WriteString(this.JobField7);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobField8");
            myXmlTextWriter.WriteString(this.JobField8);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobField9");
            myXmlTextWriter.WriteString(this.JobField9);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("JobField10");
            myXmlTextWriter.WriteString(this.JobField10);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteEndElement();
            #endregion JobInfo

            #region QuoteHeader
            myXmlTextWriter.WriteStartElement("QuoteHeaderField");
            // The quote header's stored XML is spliced raw inside QuoteHeaderField. A null value
            // becomes an empty string, leaving the element empty. QuoteHeader itself is
            // dereferenced, so it must not be null.
            myXmlTextWriter.WriteRaw(QuoteData.QuoteHeader.QuoteHeaderXML ?? string.Empty);              
            myXmlTextWriter.WriteEndElement();
            #endregion QuoteHeader

            #region Quote Header Fields
            // HeadField1 through HeadField30 are thirty fixed elements, each written from the
            // matching instance property.
            myXmlTextWriter.WriteStartElement("HeadField1");
            myXmlTextWriter.WriteString(this.HeadField1);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField2");
            myXmlTextWriter.WriteString(this.HeadField2);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField3");
            myXmlTextWriter.WriteString(this.HeadField3);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField4");
            myXmlTextWriter.WriteString(this.HeadField4);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField5");
            myXmlTextWriter.WriteString(this.HeadField5);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField6");
            myXmlTextWriter.WriteString(this.HeadField6);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField7");
            myXmlTextWriter.WriteString(this.HeadField7);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField8");
            myXmlTextWriter.WriteString(this.HeadField8);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField9");
            myXmlTextWriter.WriteString(this.HeadField9);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField10");
            myXmlTextWriter.WriteString(this.HeadField10);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField11");
            myXmlTextWriter.WriteString(this.HeadField11);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField12");
            myXmlTextWriter.WriteString(this.HeadField12);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField13");
            myXmlTextWriter.WriteString(this.HeadField13);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField14");
            myXmlTextWriter.WriteString(this.HeadField14);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField15");
            myXmlTextWriter.WriteString(this.HeadField15);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField16");
            myXmlTextWriter.WriteString(this.HeadField16);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField17");
            myXmlTextWriter.WriteString(this.HeadField17);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField18");
            myXmlTextWriter.WriteString(this.HeadField18);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField19");
            myXmlTextWriter.WriteString(this.HeadField19);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField20");
            myXmlTextWriter.WriteString(this.HeadField20);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField21");
            myXmlTextWriter.WriteString(this.HeadField21);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField22");
            myXmlTextWriter.WriteString(this.HeadField22);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField23");
            myXmlTextWriter.WriteString(this.HeadField23);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField24");
            myXmlTextWriter.WriteString(this.HeadField24);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField25");
            myXmlTextWriter.WriteString(this.HeadField25);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField26");
            myXmlTextWriter.WriteString(this.HeadField26);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField27");
            myXmlTextWriter.WriteString(this.HeadField27);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField28");
            myXmlTextWriter.WriteString(this.HeadField28);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField29");
            myXmlTextWriter.WriteString(this.HeadField29);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadField30");
            myXmlTextWriter.WriteString(this.HeadField30);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("HeadFieldXML");
            // HeadFieldXML is written raw inside its wrapper element, so it must already be
            // markup.
            myXmlTextWriter.WriteRaw(this.HeadFieldXML);
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("NewQuoteFormQuestions");
            // The new-quote form question answers are also spliced in raw inside
            // NewQuoteFormQuestions.
            myXmlTextWriter.WriteRaw(this.NewQuoteQuestionsXML);
            myXmlTextWriter.WriteEndElement();
            // ShippingBranchInfo appears only when a shipping branch object is set. The plain
            // ShippingBranch string was written earlier, unconditionally.
            if (ShippingBranchObject != null)
            {
                myXmlTextWriter.WriteStartElement("ShippingBranchInfo");
                myXmlTextWriter.WriteStartElement("Address1");
                myXmlTextWriter.WriteString(ShippingBranchObject.Address1);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("Address2");
                myXmlTextWriter.WriteString(ShippingBranchObject.Address2);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("City");
                myXmlTextWriter.WriteString(ShippingBranchObject.City);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("State");
                myXmlTextWriter.WriteString(ShippingBranchObject.State);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("Zip");
                myXmlTextWriter.WriteString(ShippingBranchObject.Zip);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("Phone");
                myXmlTextWriter.WriteString(ShippingBranchObject.Phone);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("Fax");
                myXmlTextWriter.WriteString(ShippingBranchObject.Fax);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("Email");
                myXmlTextWriter.WriteString(ShippingBranchObject.Email);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteEndElement();
            }
            // Both print-header override elements are always written and left empty when there is
            // no dealer print header.
            myXmlTextWriter.WriteStartElement("PrintHeaderAddressInfoOverride");
            if (DealerPrintHeader != null)
            {
                myXmlTextWriter.WriteString(DealerPrintHeader.FormattedAddressInfomation);
            }
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("PrintHeaderLogoOverride");
            // The logo bytes are Base64-encoded only when the print header exists and its Logo is
            // non-null and non-empty.
            if (DealerPrintHeader != null && DealerPrintHeader.Logo != null && DealerPrintHeader.Logo.Length > 0)
            {
                myXmlTextWriter.WriteString(Convert.ToBase64String(DealerPrintHeader.Logo));
            }
            myXmlTextWriter.WriteEndElement();
            // This closes the Header element opened before QuoteID. Everything after it is a
            // direct child of Order.
            myXmlTextWriter.WriteEndElement();
            #endregion Quote Header Fields

            // Promotion totals are built from the quote using this instance's data access object
            // before any promotion XML is written.
            List<ReportingPromotion> lstReportingPromotions = BuildTotalReportingPromotions(QuoteData, this.DataAccessObject);

            myXmlTextWriter.WriteStartElement("Promotions");
            foreach (ReportingPromotion rp in lstReportingPromotions)
            {
                // Entries without a Promotion are skipped. The remaining ones serialize themselves
                // through the wrapper into the Promotions element.
                if (rp.Promotion != null)
                {
                    rp.GetSerialization(myXmlTextWriter);
                }
            }
            myXmlTextWriter.WriteEndElement();

            // SetupCharges holds one SetupCharge element per charge on the quote, in collection
            // order.
            myXmlTextWriter.WriteStartElement("SetupCharges");
            foreach (SetupCharge setupCharge in QuoteData.SetupCharges)
                {
                // SetupQuoteSetupCharge is called first in each iteration. The SetupCharge*
                // instance values written next are read after it, so each pass reflects the
                // current charge, and moving the call would write the previous charge's values.
                this.SetupQuoteSetupCharge(setupCharge);
                myXmlTextWriter.WriteStartElement("SetupCharge");                                                    
                myXmlTextWriter.WriteStartElement("SetupChargeID");
                myXmlTextWriter.WriteString(this.SetupChargeID);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SetupChargeName");
                myXmlTextWriter.WriteString(this.SetupChargeName);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SetupChargeDescription");
                myXmlTextWriter.WriteString(this.SetupChargeDescription);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SetupChargeListPrice");
                myXmlTextWriter.WriteString(this.SetupChargeListPrice);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SetupChargeDealerPrice");
                myXmlTextWriter.WriteString(this.SetupChargeDealerPrice);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SetupChargeCustomerPrice");
                myXmlTextWriter.WriteString(this.SetupChargeCustomerPrice);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SetupChargeFreightCharge");
                myXmlTextWriter.WriteString(this.SetupChargeFreightCharge);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SetupChargeFreightPct");
                myXmlTextWriter.WriteString(this.SetupChargeFreightPct);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SetupChargeLaborBucketAmt");
                myXmlTextWriter.WriteString(this.SetupChargeLaborBucketAmt);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SetupChargeLaborBucketPct");
                myXmlTextWriter.WriteString(this.SetupChargeLaborBucketPct);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SetupChargeLaborTaxable");
                myXmlTextWriter.WriteString(this.SetupChargeLaborTaxable);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SetupChargeFreightTaxable");
                myXmlTextWriter.WriteString(this.SetupChargeFreightTaxable);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SetupChargeTwoStepPrice");
                myXmlTextWriter.WriteString(this.SetupChargeTwoStepPrice);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SetupChargeTax1");
                myXmlTextWriter.WriteString(this.SetupChargeTax1);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SetupChargeTax2");
                myXmlTextWriter.WriteString(this.SetupChargeTax2);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SetupChargeTax3");
                myXmlTextWriter.WriteString(this.SetupChargeTax3);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SetupChargeTax4");
                myXmlTextWriter.WriteString(this.SetupChargeTax4);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SetupChargeCustom");
                myXmlTextWriter.WriteString(this.SetupChargeCustom);
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("SetupChargeDealerFreight");
                myXmlTextWriter.WriteString(this.SetupChargeDealerFreight);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SetupChargeDealerHandling");
                myXmlTextWriter.WriteString(this.SetupChargeDealerHandling);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("SetupChargeDealerMisc");
                myXmlTextWriter.WriteString(this.SetupChargeDealerMisc);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("DealerVendorID");
                // SetupChargeDealerVendorID is converted with ToString, unlike the string
                // properties around it.
                myXmlTextWriter.WriteString(this.SetupChargeDealerVendorID.ToString());
                myXmlTextWriter.WriteEndElement();
                
                myXmlTextWriter.WriteStartElement("DealerVendorName");
                // The vendor name element is filled from LIMVendorName.
                myXmlTextWriter.WriteString(this.LIMVendorName);
                myXmlTextWriter.WriteEndElement();

                // Quote discount totals are keyed by setup charge ID. The ContainsKey check means
                // a charge with no entry simply has no discount child, and no lookup exception is
                // thrown.
                if (m_oPricingTotals.QuoteDiscountTotals.ContainsKey(setupCharge.SetupChargeID))
                    {
                    // The discount totals serialize against the wrapper's underlying writer,
                    // obtained with GetWriter, so their elements land inside the current
                    // SetupCharge.
                    m_oPricingTotals.QuoteDiscountTotals[setupCharge.SetupChargeID].GetSerialization(myXmlTextWriter.GetWriter());
                    }
                myXmlTextWriter.WriteEndElement();
                }
            myXmlTextWriter.WriteEndElement();

            // The four grand totals are computed by the SetupCharges collection itself and
            // converted with default ToString. They appear after the list even when it is empty.
            myXmlTextWriter.WriteStartElement("SetupChargeTotalListPrice");
            myXmlTextWriter.WriteString(QuoteData.SetupCharges.GetListPrice().ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("SetupChargeTotalDealerPrice");
            myXmlTextWriter.WriteString(QuoteData.SetupCharges.GetDealerPrice().ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("SetupChargeTotalTwoStepPrice");
            myXmlTextWriter.WriteString(QuoteData.SetupCharges.GetTwoStepPrice().ToString());
            myXmlTextWriter.WriteEndElement();
            myXmlTextWriter.WriteStartElement("SetupChargeTotalCustomerPrice");
            myXmlTextWriter.WriteString(QuoteData.SetupCharges.GetCustomerPrice().ToString());
            myXmlTextWriter.WriteEndElement();

            // The extended warranty eligibility and terms are written in one call each.
            myXmlTextWriter.WriteElementString("QuoteEligibleForExtendedWarranty", this.QuoteEligibleForExtendedWarranty);
            myXmlTextWriter.WriteElementString("RetailExtendedWarrantyTerms", this.RetailExtendedWarrantyTerms);

            // Insurance charges are spliced in raw from their own serialization, only when the
            // collection exists and is non-empty.
            if (QuoteData.InsuranceCharges != null && QuoteData.InsuranceCharges.Count > 0)
                {
                myXmlTextWriter.WriteRaw(QuoteData.InsuranceCharges.GetSerialization(true));
                }

            #region Quote Attachments
            // The attachments section is written only when the quote has at least one attachment.
            // It then always yields two containers, QuoteAttachments and QuoteAttachmentsFiltered.
            if (QuoteData.QuoteAttachments != null
                && QuoteData.QuoteAttachments.Count > 0)
            {
                myXmlTextWriter.WriteStartElement("QuoteAttachments");
                foreach (QuoteAttachmentBase qab in QuoteData.QuoteAttachments)
                {
                    // An attachment enters the main list when no user is known, when the user is a
                    // manufacturer, or when its scope is not Dealership. A dealership-scoped
                    // attachment seen by a non-manufacturer user goes to the filtered list
                    // instead.
                    if((m_oAppObject == null || m_oAppObject.User == null || m_oAppObject.User.Manufacturer)
                        || (qab.AccessScope != QuoteAttachmentAccessScope.Dealership))
                        {
                        // Only attachments flagged to show in reports and having a thumbnail are
                        // written.
                        if (qab.ShowInReports && qab.Thumbnail != null)
                            {
                            if(m_oAppObject != null && m_oAppObject.DataAccess != null)
                                {
                                // Attachment bytes are loaded on demand when not yet loaded or
                                // null. The result is stored back on the attachment object, so
                                // later passes, including the filtered loop below, reuse it.
                                if(!qab.DataLoaded || qab.AttachmentData == null)
                                    {
                                    qab.AttachmentData = m_oAppObject.DataAccess.FillQuoteAttachmentData(qab.AttachmentID, qab.QuoteID, qab.AttachmentHashCode);
                                    }
                                }

                            myXmlTextWriter.WriteStartElement("QuoteAttachment");
                            myXmlTextWriter.WriteStartElement("Description");
                            myXmlTextWriter.WriteString(qab.Description);
                            myXmlTextWriter.WriteEndElement();
                            myXmlTextWriter.WriteStartElement("Data");
                            // The whole byte array, from offset 0 to its length, is written as
                            // Base64 inside Data.
                            myXmlTextWriter.WriteBase64(qab.AttachmentData, 0, qab.AttachmentData.GetLength(0));
                            myXmlTextWriter.WriteEndElement();
                            myXmlTextWriter.WriteEndElement();
                            }                       
                        }
                }
                myXmlTextWriter.WriteEndElement();

                // QuoteAttachmentsFiltered collects the dealership-scoped attachments withheld
                // from the main list for a non-manufacturer user.
                myXmlTextWriter.WriteStartElement("QuoteAttachmentsFiltered");
                foreach (QuoteAttachmentBase qab in QuoteData.QuoteAttachments)
                {
                    // This condition is the exact negation of the main list's access test,
                    // combined with the same report and thumbnail check. Each reportable
                    // attachment therefore appears in exactly one of the two containers.
                    if (m_oAppObject != null && m_oAppObject.User != null && !m_oAppObject.User.Manufacturer
                        && qab.AccessScope == QuoteAttachmentAccessScope.Dealership
                        && qab.ShowInReports && qab.Thumbnail != null)
                    {
                        if (m_oAppObject != null && m_oAppObject.DataAccess != null)
                        {
                            if (!qab.DataLoaded || qab.AttachmentData == null)
                            {
                                qab.AttachmentData = m_oAppObject.DataAccess.FillQuoteAttachmentData(qab.AttachmentID, qab.QuoteID, qab.AttachmentHashCode);
                            }
                        }

                        myXmlTextWriter.WriteStartElement("QuoteAttachment");
                        myXmlTextWriter.WriteStartElement("Description");
                        myXmlTextWriter.WriteString(qab.Description);
                        myXmlTextWriter.WriteEndElement();
                        myXmlTextWriter.WriteStartElement("Data");
                        myXmlTextWriter.WriteBase64(qab.AttachmentData, 0, qab.AttachmentData.GetLength(0));
                        myXmlTextWriter.WriteEndElement();
                        myXmlTextWriter.WriteEndElement();
                    }
                }
                myXmlTextWriter.WriteEndElement();
            }
            #endregion Quote Attachments

            #region Quote Appointments
            // Appointments is written only when an appointments collection is set. An empty
            // collection gives an empty Appointments element.
            if (m_oAppointments != null)
                {
                myXmlTextWriter.WriteStartElement("Appointments");

                foreach (ResourceSchedulingClassLibrary.AppointmentObject appt in m_oAppointments)
                    {
                    myXmlTextWriter.WriteStartElement("Appointment");

                    myXmlTextWriter.WriteStartElement("AppointmentID");
                    myXmlTextWriter.WriteString(appt.Id);
                    myXmlTextWriter.WriteEndElement();

                    myXmlTextWriter.WriteStartElement("StartTime");
                    // Start and end times use default ToString, so they follow the current
                    // culture's date and time format.
                    myXmlTextWriter.WriteString(appt.StartTime.ToString());
                    myXmlTextWriter.WriteEndElement();

                    myXmlTextWriter.WriteStartElement("EndTime");
                    myXmlTextWriter.WriteString(appt.EndTime.ToString());
                    myXmlTextWriter.WriteEndElement();

                    myXmlTextWriter.WriteStartElement("Subject");
                    myXmlTextWriter.WriteString(appt.Subject);
                    myXmlTextWriter.WriteEndElement();

                    myXmlTextWriter.WriteStartElement("Details");
                    myXmlTextWriter.WriteString(appt.Details);
                    myXmlTextWriter.WriteEndElement();

                    myXmlTextWriter.WriteStartElement("Type");
                    // Type and Status are converted with ToString, and ConfirmedByUserID is
                    // converted the same way.
                    myXmlTextWriter.WriteString(appt.Type.ToString());
                    myXmlTextWriter.WriteEndElement();

                    myXmlTextWriter.WriteStartElement("Status");
                    myXmlTextWriter.WriteString(appt.Status.ToString());
                    myXmlTextWriter.WriteEndElement();

                    myXmlTextWriter.WriteStartElement("ConfirmedByUserID");
                    myXmlTextWriter.WriteString(appt.ConfirmedByUserID.ToString());
                    myXmlTextWriter.WriteEndElement();

                    // The six cancellation elements appear only for appointments that carry
                    // cancellation information.
                    if(appt.CancellationInformation != null)
                        {
                        myXmlTextWriter.WriteStartElement("AppointmentCancellationReasonID");
                        myXmlTextWriter.WriteString(appt.CancellationInformation.ReasonID.ToString());
                        myXmlTextWriter.WriteEndElement();

                        myXmlTextWriter.WriteStartElement("CancellationReason");
                        myXmlTextWriter.WriteString(appt.CancellationInformation.Reason);
                        myXmlTextWriter.WriteEndElement();

                        myXmlTextWriter.WriteStartElement("CancellingUserName");
                        myXmlTextWriter.WriteString(appt.CancellationInformation.UserName);
                        myXmlTextWriter.WriteEndElement();

                        myXmlTextWriter.WriteStartElement("CancellingUserID");
                        myXmlTextWriter.WriteString(appt.CancellationInformation.UserID.ToString());
                        myXmlTextWriter.WriteEndElement();

                        myXmlTextWriter.WriteStartElement("CancellationNotes");
                        myXmlTextWriter.WriteString(appt.CancellationInformation.Notes);
                        myXmlTextWriter.WriteEndElement();

                        myXmlTextWriter.WriteStartElement("CancellationDate");
                        myXmlTextWriter.WriteString(appt.CancellationInformation.Date.ToString());
                        myXmlTextWriter.WriteEndElement();
                        }

                    myXmlTextWriter.WriteEndElement();
                    }

                myXmlTextWriter.WriteEndElement();
                }

            #endregion Quote Appointments

            //Get Quote Discounts
            myXmlTextWriter.WriteStartElement("QuoteDiscounts");
            // QuoteDiscounts is always written. Each discount lists its flags, price level, value
            // and type, plus the calculated totals, all converted with default ToString.
            foreach (QuoteDiscount qd in QuoteData.QuoteDiscounts)
                {
                myXmlTextWriter.WriteStartElement("QuoteDiscount");
                myXmlTextWriter.WriteStartElement("IncludeCharges");
                myXmlTextWriter.WriteString(qd.IncludeCharges.ToString());
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("IncludeSetupCharges");
                myXmlTextWriter.WriteString(qd.IncludeSetupCharges.ToString());
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("Name");
                myXmlTextWriter.WriteString(qd.Name);
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("PriceLevel");
                myXmlTextWriter.WriteString(qd.PriceLevel.ToString());
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("Value");
                myXmlTextWriter.WriteString(qd.Value.ToString());
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("ValueType");
                myXmlTextWriter.WriteString(qd.ValueType.ToString());
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("CalculatedPercentageFromFixedValue");
                myXmlTextWriter.WriteString(qd.CalculatedPercentageFromFixedValue.ToString());
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("CalculatedDiscountTotal");
                myXmlTextWriter.WriteString(qd.CalculatedDiscountTotal.ToString());
                myXmlTextWriter.WriteEndElement();
                myXmlTextWriter.WriteStartElement("CalculatedDiscountTotalWithCharges");
                myXmlTextWriter.WriteString(qd.CalculatedDiscountTotalWithCharges.ToString());
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteStartElement("CalculatedDiscountTotalForCharges");
                // The portion of the discount attributable to charges is derived as the
                // with-charges total minus the plain total, and only when the with-charges total
                // is positive. For example, 120 and 100 give "20". A with-charges total of zero or
                // less writes "0".
                if(qd.CalculatedDiscountTotalWithCharges > 0)
                    {
                    myXmlTextWriter.WriteString((qd.CalculatedDiscountTotalWithCharges - qd.CalculatedDiscountTotal).ToString());
                    }
                else
                    {
                    myXmlTextWriter.WriteString("0");
                    }
                myXmlTextWriter.WriteEndElement();

                myXmlTextWriter.WriteEndElement();
                }
            myXmlTextWriter.WriteEndElement();

            #region Quote payments
            //Get Quote Payments
            if (QuotePayments != null)
                {
                // QuotePayments is written only when a payments collection exists. Each payment
                // that passes the void-status check becomes one Payment element.
                myXmlTextWriter.WriteStartElement("QuotePayments");
                foreach (QuotePayment qp in QuotePayments)
                    {
                    //Filter out void payments unless client is configured to process cash deposit payments
                    //because we don't want void payments being sent to AccountingX
                    if ((qp.VoidStatus != TransactionStatuses.Processed && qp.VoidStatus != TransactionStatuses.Pending)
                        || m_oAppConfig.ProcessCashDepositsAsPayments)
                        {
                        // A payment is skipped only when its VoidStatus is Processed or Pending
                        // and the process-cash-deposits flag is off. Any other void status is
                        // always included, and with the flag on every payment is included.
                        myXmlTextWriter.WriteStartElement("Payment");

                        myXmlTextWriter.WriteElementString("PaymentID", qp.PaymentID.ToString());
                        // The amount uses the currency format and the date uses the short date
                        // pattern, both in the current culture.
                        myXmlTextWriter.WriteElementString("Amount", qp.Amount.ToString("c"));
                        myXmlTextWriter.WriteElementString("Date", qp.Date.ToShortDateString());
                        myXmlTextWriter.WriteElementString("PaymentType", qp.PaymentType.ToString());
                        myXmlTextWriter.WriteElementString("Description", qp.Description);

                        // The card elements below are added only for credit payments.
                        if (qp.PaymentType == PaymentTypes.Credit)
                            {
                            string strCreditCardType = qp.CreditCardType.ToString();
                            // The enum member name is written for every card type except
                            // AmericanExpress, which is replaced by the spaced display text.
                            if (qp.CreditCardType == CreditCardTypes.AmericanExpress)
                                {
                                strCreditCardType = "American Express";
                                }
                            string strCreditCardLastFourDigits = string.Empty;
                            // Only the last four characters are kept, and only when the number is
                            // longer than four characters. For example, "123456789" gives "6789",
                            // while a number of four or fewer characters gives an empty element.
                            if (!string.IsNullOrEmpty(qp.CreditCardNumber)
                                && qp.CreditCardNumber.Length > 4)
                                {
                                strCreditCardLastFourDigits = qp.CreditCardNumber.Substring(qp.CreditCardNumber.Length - 4);
                                }
                            myXmlTextWriter.WriteElementString("CreditCardType", strCreditCardType);
                            myXmlTextWriter.WriteElementString("CreditCardLastFourDigits", strCreditCardLastFourDigits);
                            myXmlTextWriter.WriteElementString("CreditCardExpirationDate", qp.CreditCardExpirationDate);

                            // The name on the card is included only when the configuration enables
                            // it.
                            if (m_oAppConfig.UseCreditCardNameOnCard)
                                {
                                myXmlTextWriter.WriteElementString("CreditCardNameOnCard", qp.NameOnCard);
                                }
                            }

                        // With cash deposits processed as payments, the refund date, payment
                        // status and void status are appended. This is the same flag that lets
                        // voided payments through the filter above.
                        if (m_oAppConfig.ProcessCashDepositsAsPayments)
                            {
                            myXmlTextWriter.WriteElementString("RefundDate", qp.RefundDate.ToShortDateString());
                            myXmlTextWriter.WriteElementString("PaymentStatus", qp.PaymentStatus.ToString());
                            myXmlTextWriter.WriteElementString("VoidStatus", qp.VoidStatus.ToString());
                            }

                        myXmlTextWriter.WriteEndElement();
                        }
                    }
                myXmlTextWriter.WriteEndElement();
                }
            #endregion Quote payments

            // The applied-customer-promotions flag is written only when promotional customer
            // pricing is enabled.
            if (m_oAppConfig.ShowPromotionalCustomerPricing)
                {
                myXmlTextWriter.WriteStartElement("HasAppliedCustomerPromotions");
                myXmlTextWriter.WriteString(this.HasAppliedCustomerPromotions.ToString());
                myXmlTextWriter.WriteEndElement();
                }
            
            // TouchQuote is written only when it exists and reports data. Its line groups and
            // coupon codes serialize themselves before the optional text fields.
            if(QuoteData.TouchQuote != null && QuoteData.TouchQuote.HasData())
                {
                myXmlTextWriter.WriteStartElement("TouchQuote");

                foreach(TouchQuoteLineGroup lineGroup in QuoteData.TouchQuote.LineGroups)
                    {
                    // The line groups and coupons write through the wrapper's underlying writer,
                    // with a false second argument, so their output nests inside TouchQuote.
                    lineGroup.GetSerialization(myXmlTextWriter.GetWriter(), false);
                    }
                foreach(TouchQuoteCouponCode coupon in QuoteData.TouchQuote.CouponCodes)
                    {
                    coupon.GetSerialization(myXmlTextWriter.GetWriter(), false);
                    }
                // The Notes value is written under the element name Comments, and only when it is
                // non-empty.
                if(!String.IsNullOrEmpty(QuoteData.TouchQuote.Notes))
                    {
                    myXmlTextWriter.WriteStartElement("Comments");
                    myXmlTextWriter.WriteString(QuoteData.TouchQuote.Notes);
                    myXmlTextWriter.WriteEndElement();
                    }
                if(!String.IsNullOrEmpty(QuoteData.TouchQuote.SpecialConsiderations))
                    {
                    myXmlTextWriter.WriteStartElement("SpecialConsiderations");
                    myXmlTextWriter.WriteString(QuoteData.TouchQuote.SpecialConsiderations);
                    myXmlTextWriter.WriteEndElement();
                    }
                // Only the year component of YearBuilt is written. A value in 1987 gives "1987",
                // and a missing value omits the element.
                if(QuoteData.TouchQuote.YearBuilt.HasValue)
                    {
                    myXmlTextWriter.WriteStartElement("YearBuilt");
                    myXmlTextWriter.WriteString(QuoteData.TouchQuote.YearBuilt.Value.Year.ToString());
                    myXmlTextWriter.WriteEndElement();
                    }
                myXmlTextWriter.WriteEndElement();
                }

            // Line item master detail is written after all header-level sections and still inside
            // Order.
            WriteLineItemMasters(myXmlTextWriter, QuoteData);

            // SetupCustomDataXML runs first, so the CustomDataXML string that follows is spliced
            // raw into its wrapper.
            this.SetupCustomDataXML();
            myXmlTextWriter.WriteStartElement("CustomDataXML");
            myXmlTextWriter.WriteRaw(CustomDataXML);
            myXmlTextWriter.WriteEndElement();

            // Report options are appended raw after the custom data, only when the string is
            // non-empty.
            if(!String.IsNullOrEmpty(ReportOptionsXML))
                {
                myXmlTextWriter.WriteRaw(ReportOptionsXML);
                }

            // SetUpABTestCodeXML fills ABTestCodeXML from the quote. The write after it depends on
            // this call coming first.
            SetUpABTestCodeXML(QuoteData);

            myXmlTextWriter.WriteRaw(ABTestCodeXML);

            // Closes the Order element opened at the start. It must stay the last write, so that
            // every section above lies inside the root.
            myXmlTextWriter.WriteEndElement(); //Order
            }
        }
    }
