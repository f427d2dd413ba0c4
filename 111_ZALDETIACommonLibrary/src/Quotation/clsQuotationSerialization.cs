/*
 * Builds the XML text of a quote as a `quote` element that holds header fields, collections, line
 * item masters and trailing fields, and returns it as a string. Most header fields are compared
 * with a freshly constructed default quote, and written only when they differ from it or when the
 * caller asks for empty fields too. Some elements are written unconditionally, and others are
 * tested against null, zero, empty or `DateTime.MinValue` instead. Line item masters are written
 * in full or filtered against hash codes the caller supplies, and their hash codes are regenerated
 * on the way. The method changes shared state: the hash code fields of each line item master it
 * touches, and the contents of `AllLineItemMasters`, which it refills with every master ID.
 */
using System;
using System.Collections;
using System.Linq;
using System.Text;
using System.Xml;
using System.Globalization;
using WeltaRia.WebCommon;

namespace ZALDETIA.CommonLibrary.Quotation
{
    public partial class clsQuotation
    {
        /// <summary>
        /// Returns the quote as one XML string. `ForExport` switches line items to their export
        /// form and enables the "empty" placeholder handling for the certificate and order
        /// acknowledgement. `SerializeLineItems` and `alLineItemMasters` choose between writing
        /// every line item master, writing only the ones whose hash differs from the caller's list,
        /// or writing none. `SerializeEmptyFields` forces every baseline-guarded field out whether
        /// or not it differs. The comparison objects, flags and the two unit configuration
        /// arguments are passed through to the line item master serializers.
        /// </summary>
        private string GetSerial(bool ForExport, ArrayList alLineItemMasters, bool isTwoSteper, bool SerializeLineItems,
            bool IncludeCustomerPricing, bool SerializeEmptyFields, bool IncludeUnitConfiguration,
            QuoteUnitDrawingComparison QUDC, QuoteUnitConfigurationComparison QUCC, bool IgnoreAttachmentData, bool SaveToServer,
            bool FixUnitConfigIfAppropriate, bool GenerateLineItemMasterHashCodes)
        {
            // The writer below writes into this builder. Its text is read only after the writer is
            // flushed and closed at the end, so everything before that point is buffered output.
            StringBuilder sb = new StringBuilder();
            XmlWriter w = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());
            clsQuotation oRaw;
            IFormatProvider culture;
            // Running position used to name the `field1`, `field2`, … elements built from
            // `ExtraFields`. It advances for every entry, including entries that are skipped.
            int x;
            PersonalInfoTag pit;

            // The baseline quote is built with a fresh tag rather than this quote's `PIT`. Its
            // property values are the defaults that most of the `oRaw.X != this.X` tests compare
            // against. For example, a quote whose `QuotationName` still equals the default
            // produces no `quotename` element unless `SerializeEmptyFields` is set.
            pit = new PersonalInfoTag();
            oRaw = new clsQuotation(pit);
            
            // The baseline is pinned to Legacy, so the HashCodeTypeVersion element near the end
            // is written whenever this quote uses any other hash version, whatever the constructor
            // default is.
            oRaw.HashCodeTypeVersion = QuoteHashCodeTypeVersion.Legacy;

            // Root element for everything that follows. It stays open until the single
            // `WriteEndElement` just before the flush at the end of the method.
            w.WriteStartElement("quote");
            //write out an attribute for the datetime
            w.WriteAttributeString("NewDateFormat", "True");

            // Invariant culture is used for the date and numeric text below, so the output does
            // not depend on the current thread's culture. For example, a freight charge of 12.5 is
            // written as "12.5", never "12,5". Integer and Guid values are converted with plain
            // `ToString()` instead.
            culture = System.Globalization.CultureInfo.InvariantCulture;

            // Chooses where the project name comes from. It uses the quote's own `ProjectName`
            // when `ProjectInfo` compares equal to the baseline's, or when the opportunity's ID
            // matches `ProjectInfo.OpportunityID`. Otherwise it uses `ProjectInfo.ProjectName`.
            // Both branches compare against the baseline's `ProjectName` and write the same
            // element.
            if (this.ProjectInfo == oRaw.ProjectInfo || 
                ((this.Opportunity != null) && (this.ProjectInfo!=null) && (this.Opportunity.ID == this.ProjectInfo.OpportunityID)))
            {
                if (SerializeEmptyFields || oRaw.ProjectName != this.ProjectName)
                {
                    w.WriteStartElement("projectname");
                    w.WriteAttributeString("Value", this.ProjectName);
                    w.WriteEndElement();
                }
            }
            else
            {
                // This branch is reached only when `ProjectInfo` differs from the baseline's and
                // the opportunity test failed. It reads the name through `ProjectInfo` directly.
                if (SerializeEmptyFields || oRaw.ProjectName != this.ProjectInfo.ProjectName)
                {
                    w.WriteStartElement("projectname");
                    w.WriteAttributeString("Value", this.ProjectInfo.ProjectName);
                    w.WriteEndElement();
                }
            }

            if (SerializeEmptyFields || oRaw.ProjectID != this.ProjectID)
            {
                w.WriteStartElement("projectid");
                w.WriteString(this.ProjectID.ToString());
                w.WriteEndElement();
            }

            // `WriteString` escapes the serialized project info, so it travels as element text
            // rather than as nested XML. Several later members use `WriteRaw` or `WriteCData`
            // instead.
            if (SerializeEmptyFields || this.ProjectInfo != oRaw.ProjectInfo)
            {
                w.WriteStartElement("projectinfo");
                w.WriteString(this.ProjectInfo.GetSerialization());
                w.WriteEndElement();
            }

            // The quote ID is written unconditionally, with no baseline test.
            w.WriteStartElement("id");
            w.WriteAttributeString("Value", this.QuotationID.ToString());
            w.WriteEndElement();

            if (SerializeEmptyFields || this.OrderVerificationFields != oRaw.OrderVerificationFields)
            {
                w.WriteStartElement("orderverificationfields");
                w.WriteString(this.OrderVerificationFields.GetSerialization());
                w.WriteEndElement();
            }                  
            
            // The deletion list is emitted when either source is non-empty, and it is independent
            // of `SerializeEmptyFields`. IDs from master objects come first, then the bare Guid
            // list, each as its own `ID` child, with no de-duplication. For example, two master
            // objects and one Guid produce three `ID` elements.
            if (alLineItemMasterListToDelete.Count>0 || m_alDeleteLineItemMasterIDs.Count>0)
            {
                w.WriteStartElement("LineItemMasterListToDelete");
                foreach (clsLineItemMaster oLineItemMaster in alLineItemMasterListToDelete)
                {
                    w.WriteStartElement("ID");
                    w.WriteString(oLineItemMaster.LineItemMasterID.ToString());
                    w.WriteEndElement();
                }
                foreach(Guid gLineItemMasterID in m_alDeleteLineItemMasterIDs)
                {
                    w.WriteStartElement("ID");
                    w.WriteString(gLineItemMasterID.ToString());
                    w.WriteEndElement();
                }
                w.WriteEndElement();
            }

            // The data version is compared with the baseline's default, so a quote still at the
            // default version writes nothing here unless `SerializeEmptyFields` is set.
            if (SerializeEmptyFields || oRaw.QuoteDataVersion != this.QuoteDataVersion)
            {
                w.WriteStartElement("quotedataversion");
                w.WriteAttributeString("Value", this.QuoteDataVersion.ToString());
                w.WriteEndElement();
            }   

            if (SerializeEmptyFields || this.QuotationName != oRaw.QuotationName)
            {
                w.WriteStartElement("quotename");
                w.WriteAttributeString("Value", this.QuotationName);
                w.WriteEndElement();
            }
                        
            if (SerializeEmptyFields || this.UserQuoteNumber != oRaw.UserQuoteNumber)
            {
                w.WriteStartElement("userquotenumber");
                w.WriteAttributeString("Value", this.UserQuoteNumber);
                w.WriteEndElement();
            }            
            
            // The user ID is always written and is read from this quote's `PIT`, not from the
            // baseline's fresh tag.
            w.WriteStartElement("userid");
            w.WriteAttributeString("Value", PIT.gUserID.ToString());
            w.WriteEndElement();

            // The client ID is written unconditionally.
            w.WriteStartElement("clientid");
            w.WriteAttributeString("Value", this.ClientID.ToString());
            w.WriteEndElement();           

            if (SerializeEmptyFields || this.OrderBy != oRaw.OrderBy)
            {
                w.WriteStartElement("OrderBy");
                w.WriteAttributeString("Value", this.OrderBy.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || this.ParentClientID != oRaw.ParentClientID)
            {
                w.WriteStartElement("parentclientid");
                w.WriteAttributeString("Value", this.ParentClientID.ToString());
                w.WriteEndElement();
            }            

            // This test uses the photo count rather than the baseline. The collection writes its
            // children straight into the open writer, inside the `ViewPhotos` wrapper.
            if (SerializeEmptyFields || this.ViewPhotos.Count > 0)
            {
                w.WriteStartElement("ViewPhotos");
                this.ViewPhotos.GetSerialization(w);
                w.WriteEndElement();
            }

            // The test compares the backing field with the baseline's `Token` property, and the
            // property value is what gets written.
            if (SerializeEmptyFields || this.m_sToken != oRaw.Token)
            {
                w.WriteStartElement("token");
                w.WriteString(this.Token);
                w.WriteEndElement();
            }
       
            if (SerializeEmptyFields || this.PromotionID != oRaw.PromotionID)
            {
                w.WriteStartElement("PromotionID");
                w.WriteString(this.PromotionID.ToString());
                w.WriteEndElement();
            }

            // The dealer vendor list is emitted only when it has entries, regardless of
            // `SerializeEmptyFields`. `WriteRaw` inserts the returned string unescaped, so that
            // string must itself be a well-formed XML fragment, because the writer does not check
            // it.
            if (this.m_alDealerVendors.Count > 0)
            {
                w.WriteStartElement("DealerVendorList");
                w.WriteRaw(this.m_alDealerVendors.GetSerialization());
                w.WriteEndElement();
            }

            // Attachments are emitted only when present. The `IgnoreAttachmentData` and
            // `SaveToServer` flags are handed to the collection, which writes directly into `w`.
            if (this.m_alQuoteAttachments.Count > 0)
            {
                w.WriteStartElement("QuoteAttachmentList");
                this.m_alQuoteAttachments.GetSerialization(IgnoreAttachmentData, SaveToServer, w);                
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || this.CustomerDeliveryDate != oRaw.CustomerDeliveryDate)
            {
                w.WriteStartElement("CustomerDeliveryDate");
                // The date is written as `yyyy-MM-dd`, so any time-of-day part is dropped.
                w.WriteString(this.CustomerDeliveryDate.ToString("yyyy-MM-dd", culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || this.MyBuildTokenId != oRaw.MyBuildTokenId)
            {
                w.WriteStartElement("MyBuildTokenId");
                w.WriteString(this.MyBuildTokenId.ToString());
                w.WriteEndElement();
            }

            // This element is written unconditionally. Its body is Base64 of the stored bytes only
            // when the array is non-null and non-empty, so a null array and a zero-length array
            // both yield an empty element.
            w.WriteStartElement("newquotequestionvalues");
            if (this.m_btNewQuoteQuestionValues != null && this.m_btNewQuoteQuestionValues.GetLength(0) > 0)
            {
                w.WriteBase64(this.m_btNewQuoteQuestionValues, 0, this.m_btNewQuoteQuestionValues.GetLength(0));
            }
            w.WriteEndElement();

            if (SerializeEmptyFields || oRaw.Cancled != this.Cancled)
            {
                w.WriteStartElement("canceled");
                // Written as the numeric value of the enum field, for example "1" rather than a
                // name. The test uses the `Cancled` property.
                w.WriteString(Convert.ToInt32(this.m_eCanceled).ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.FOB != this.FOB)
            {
                w.WriteStartElement("fob");
                // Enum-valued fields such as this one are written as their integer value through
                // `Convert.ToInt32`, not as their names.
                w.WriteAttributeString("Value", Convert.ToInt32(this.FOB).ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.ClientTaxCodeID != this.ClientTaxCodeID)
            {
                w.WriteStartElement("ClientTaxCodeID");
                w.WriteString(this.m_iClientTaxCodeID.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.HasNoManufacturerLines != this.HasNoManufacturerLines)
            {
                w.WriteStartElement("HasNoManufacturerLines");
                w.WriteString(this.HasNoManufacturerLines.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.Custom1Tiny != this.Custom1Tiny)
            {
                w.WriteStartElement("Custom1Tiny");
                w.WriteString(this.Custom1Tiny.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.Custom2Tiny != this.Custom2Tiny)
            {
                w.WriteStartElement("Custom2Tiny");
                w.WriteString(this.Custom2Tiny.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.Custom3Tiny != this.Custom3Tiny)
            {
                w.WriteStartElement("Custom3Tiny");
                w.WriteString(this.Custom3Tiny.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.Custom4Tiny != this.Custom4Tiny)
            {
                w.WriteStartElement("Custom4Tiny");
                w.WriteString(this.Custom4Tiny.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.Custom5Tiny != this.Custom5Tiny)
            {
                w.WriteStartElement("Custom5Tiny");
                w.WriteString(this.Custom5Tiny.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.Custom6Tiny != this.Custom6Tiny)
            {
                w.WriteStartElement("Custom6Tiny");
                w.WriteString(this.Custom6Tiny.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.CustomerPaymentTermsID != this.CustomerPaymentTermsID)
            {
                w.WriteStartElement("CustomerPaymentTermsID");
                w.WriteString(this.CustomerPaymentTermsID.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.NextItemID != this.NextItemID)
            {
                // `nextitemid` and `nextchildnumber` are written under the same baseline rule as
                // the other scalars, so counters still at their default are omitted.
                w.WriteStartElement("nextitemid");
                w.WriteString(this.NextItemID.ToString());
                w.WriteEndElement();
            }
            if (SerializeEmptyFields || oRaw.m_iNextChildNumber != this.m_iNextChildNumber)
            {
                w.WriteStartElement("nextchildnumber");
                w.WriteString(m_iNextChildNumber.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.IsInvoiced != this.IsInvoiced)
            {
                w.WriteStartElement("isinvoiced");
                w.WriteString(this.IsInvoiced.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.ReadOnly != this.ReadOnly)
            {
                w.WriteStartElement("readonly");
                // The test uses the `ReadOnly` property, but the text comes from the `bReadOnly`
                // field. `bool.ToString()` produces "True" or "False".
                w.WriteAttributeString("Value", this.bReadOnly.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.TwoStepCompanyID != this.TwoStepCompanyID)
            {
                w.WriteStartElement("twostepcompanyid");
                // Guid-valued fields such as this one are written with the default Guid text
                // format.
                w.WriteAttributeString("Value", this.gTwoStepCompanyID.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.ShippingMethodID != this.ShippingMethodID)
            {
                w.WriteStartElement("shippingmethodid");
                w.WriteAttributeString("Value", this.gShippingMethodID.ToString());
                w.WriteEndElement();
            }
            if (SerializeEmptyFields || oRaw.IsAlternateQuote != this.IsAlternateQuote)
            {
                w.WriteStartElement("IsAlternateQuote");
                w.WriteAttributeString("Value", this.IsAlternateQuote.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.PreServerProcessingStatus != this.PreServerProcessingStatus)
            {
                //Write out the current Pre-Server Processing Status
                w.WriteStartElement("preserverprocessingstatus");
                // The enum is written as its integer value.
                w.WriteAttributeString("Value", Convert.ToInt32(this.PreServerProcessingStatus).ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.EarliestLastRevisionDate != this.EarliestLastRevisionDate)
            {
                w.WriteStartElement("earliestlastrevisiondate");
                // Written as a date only, in `yyyy-MM-dd` form.
                w.WriteAttributeString("Value", this.EarliestLastRevisionDate.ToString("yyyy-MM-dd", culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.PONumber != this.PONumber)
            {
                w.WriteStartElement("ponumber");
                // String fields such as this one are written as an attribute value. A value equal
                // to the baseline's default string is skipped.
                w.WriteAttributeString("Value", this.PONumber);
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.CPRNumber != this.CPRNumber)
            {
                w.WriteStartElement("CPRNumber");
                w.WriteAttributeString("Value", this.CPRNumber);
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.DealerPONumber != this.DealerPONumber)
            {
                w.WriteStartElement("dealerponumber");
                w.WriteAttributeString("Value", this.DealerPONumber);
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.IntegrationID != this.IntegrationID)
            {
                w.WriteStartElement("IntegrationID");
                w.WriteAttributeString("Value", this.IntegrationID);
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.JobSiteID != this.JobSiteID)
            {
                w.WriteStartElement("jobsiteid");
                w.WriteAttributeString("Value", this.gJobSiteID.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.markupType != this.markupType)
            {
                w.WriteStartElement("markuptype");
                // The markup type and the markup type taken from the dealer point are separate
                // fields, each compared on its own against the baseline.
                w.WriteAttributeString("Value", Convert.ToInt32(this.markupType).ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.m_eMarkupTypeFromDealerPoint != this.m_eMarkupTypeFromDealerPoint)
            {
                w.WriteStartElement("MarkupTypeFromDealerPoint");
                w.WriteAttributeString("Value", Convert.ToInt32(this.m_eMarkupTypeFromDealerPoint).ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.QuoteType != this.QuoteType)
            {
                w.WriteStartElement("quotetype");
                // The test uses the `QuoteType` property, but the number comes from the
                // `qtQuoteType` field.
                w.WriteAttributeString("Value", Convert.ToInt32(this.qtQuoteType).ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.QuoteVerificationStatus != this.QuoteVerificationStatus)
            {
                w.WriteStartElement("QuoteVerificationStatus");
                w.WriteAttributeString("Value", Convert.ToInt32(this.m_eQuoteVerificationStatus).ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.QuoteVerificationCompletedUserID != this.QuoteVerificationCompletedUserID)
            {
                w.WriteStartElement("QuoteVerificationCompletedUserID");
                w.WriteAttributeString("Value", this.m_gQuoteVerificationCompletedUserID.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.QuoteVerificationStatusModifiedUserID != this.QuoteVerificationStatusModifiedUserID)
            {
                w.WriteStartElement("QuoteVerificationStatusModifiedUserID");
                w.WriteAttributeString("Value", this.m_gQuoteVerificationStatusModifiedUserID.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.ForceQuoteVerification != this.ForceQuoteVerification)
            {
                w.WriteStartElement("ForceQuoteVerification");
                w.WriteAttributeString("Value", this.m_bForceQuoteVerification.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.WorkflowQueueQuoteStatus != this.WorkflowQueueQuoteStatus)
            {
                w.WriteStartElement("WorkflowQueueStatus");
                w.WriteAttributeString("Value", this.WorkflowQueueQuoteStatus.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.WorkflowQueueLastChangedDate != this.WorkflowQueueLastChangedDate)
            {
                w.WriteStartElement("WorkflowQueueLastChangedDate");
                // Unlike most dates in this method, this one keeps the time, using the `yyyy-MM-dd
                // HH:mm:ss` pattern with 24-hour hours.
                w.WriteAttributeString("Value", this.WorkflowQueueLastChangedDate.ToString("yyyy-MM-dd HH:mm:ss", culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.TotalSurtaxAmt != this.TotalSurtaxAmt)
            {
                w.WriteStartElement("TotalSurtaxAmt");
                // The surtax amount, limit and rate are written with the invariant culture so the
                // decimal point is always a dot.
                w.WriteAttributeString("Value", this.m_mTotalSurtaxAmt.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.TotalSurtaxLimit != this.TotalSurtaxLimit)
            {
                w.WriteStartElement("TotalSurtaxLimit");
                w.WriteAttributeString("Value", this.m_mTotalSurtaxLimit.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.TotalSurtaxRate != this.TotalSurtaxRate)
            {
                w.WriteStartElement("TotalSurtaxRate");
                w.WriteAttributeString("Value", this.m_mTotalSurtaxRate.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.ChildType != this.ChildType)
            {
                w.WriteStartElement("childtype");
                // The child type is written as element text holding its integer value, not as a
                // `Value` attribute.
                w.WriteString(((int)this.ChildType).ToString());
                w.WriteEndElement();
            }

            // The creation date is written unconditionally, date only.
            w.WriteStartElement("creationdate");
            w.WriteAttributeString("Value", this.CreationDate.ToString("yyyy-MM-dd", culture));
            w.WriteEndElement();

            if (SerializeEmptyFields || oRaw.FirstOrderDate != this.FirstOrderDate)
            {
                w.WriteStartElement("firstorderdate");
                // The first order date keeps its time part. The `NewFormat` attribute set to
                // "True" sits on this element alongside the value.
                w.WriteAttributeString("Value", dtFirstOrderDate.ToString("yyyy-MM-dd HH:mm:ss", culture));
                w.WriteAttributeString("NewFormat", "True");
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.POStatusCode != this.POStatusCode)
            {
                w.WriteStartElement("POStatusCode");
                w.WriteAttributeString("Value", this.POStatusCode.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.OrderDate != this.OrderDate)
            {
                w.WriteStartElement("orderdate");
                w.WriteAttributeString("Value", this.OrderDate.ToString("yyyy-MM-dd", culture));
                w.WriteEndElement();
            }

            // The last server update time is written unconditionally, with seconds.
            w.WriteStartElement("lastserverupdate");
            w.WriteAttributeString("Value", this.LastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss", culture));
            w.WriteEndElement();

            if (SerializeEmptyFields || oRaw.DateRequested != this.DateRequested)
            {
                w.WriteStartElement("daterequested");
                w.WriteAttributeString("Value", this.DateRequested.ToString("yyyy-MM-dd", culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.ShipDate != this.ShipDate)
            {
                w.WriteStartElement("shipdate");
                w.WriteAttributeString("Value", this.ShipDate.ToString("yyyy-MM-dd", culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.LoadDate != this.LoadDate)
            {
                w.WriteStartElement("loaddate");
                w.WriteAttributeString("Value", this.LoadDate.ToString("yyyy-MM-dd", culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.CompletionDate != this.CompletionDate)
            {
                w.WriteStartElement("completiondate");
                w.WriteAttributeString("Value", this.CompletionDate.ToString("yyyy-MM-dd", culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.PriceLockExpiration != this.PriceLockExpiration)
            {
                w.WriteStartElement("pricelockexpiration");
                w.WriteAttributeString("Value", this.PriceLockExpiration.ToString("yyyy-MM-dd", culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.PriceLockReference != this.PriceLockReference)
            {
                w.WriteStartElement("pricelockreference");
                w.WriteAttributeString("Value", this.PriceLockReference.ToString("yyyy-MM-dd", culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.WebCustomerID != this.WebCustomerID)
            {
                w.WriteStartElement("webcustomerid");
                w.WriteAttributeString("Value", this.WebCustomerID.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.Location != this.Location)
            {
                w.WriteStartElement("location");
                w.WriteAttributeString("Value", Convert.ToInt32(this.Location).ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.ShippingZoneID != this.ShippingZoneID)
            {
                w.WriteStartElement("shippingzoneid");
                w.WriteAttributeString("Value", this.ShippingZoneID.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.DropNumber != this.DropNumber)
            {
                w.WriteStartElement("dropnumber");
                // The drop number is written directly as its string.
                w.WriteAttributeString("Value", DropNumber);
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.QuoteError != this.QuoteError)
            {
                w.WriteStartElement("quoteerror");
                w.WriteAttributeString("Value", Convert.ToInt32(this.QuoteError).ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.QuoteErrorMessage != this.QuoteErrorMessage)
            {
                w.WriteStartElement("quoteerrormessage");
                // The error message goes into element text, which the writer escapes, while the
                // error code above is an attribute.
                w.WriteString(QuoteErrorMessage);
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.QuoteFlag != this.QuoteFlag)
            {
                w.WriteStartElement("quoteflag");
                w.WriteAttributeString("Value", Convert.ToInt32(this.QuoteFlag).ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.QuoteFlagMessage != this.QuoteFlagMessage)
            {
                w.WriteStartElement("quoteflagmessage");
                w.WriteString(this.QuoteFlagMessage);
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.OrderAcknowledgementDate != this.OrderAcknowledgementDate)
            {
                w.WriteStartElement("orderacknowledgementdate");
                // The test uses the `OrderAcknowledgementDate` property, but the value comes from
                // the `dtOrderAcknowledgementDate` field.
                w.WriteAttributeString("Value", dtOrderAcknowledgementDate.ToString("yyyy-MM-dd", culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.OrderAcknowledgementType != this.OrderAcknowledgementType)
            {
                w.WriteStartElement("orderacknowledgementtype");
                w.WriteAttributeString("Value", Convert.ToInt32(etOrderAcknowledgementType).ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.SendOrderAcknowledgement != this.SendOrderAcknowledgement)
            {
                w.WriteStartElement("sendorderacknowledgement");
                w.WriteAttributeString("Value", this.bSendOrderAcknowledgement.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.DepositRequired != this.DepositRequired)
            {
                w.WriteStartElement("depositrequired");
                w.WriteAttributeString("Value", this.bDepositRequired.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.DepositReceived != this.DepositReceived)
            {
                w.WriteStartElement("depositreceived");
                w.WriteAttributeString("Value", this.bDepositReceived.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.Rush != this.Rush)
            {
                w.WriteStartElement("rush");
                w.WriteAttributeString("Value", this.bRush.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.Hold != this.Hold)
            {
                w.WriteStartElement("Hold");
                w.WriteAttributeString("Value", this.Hold.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.RemoveOrderHolds != this.RemoveOrderHolds)
            {
                w.WriteStartElement("RemoveOrderHolds");
                w.WriteAttributeString("Value", this.RemoveOrderHolds.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.SkipCreditHold != this.SkipCreditHold)
            {
                w.WriteStartElement("skipcredithold");
                w.WriteAttributeString("Value", this.bSkipCreditHold.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.QuoteHeaderFieldsChanged != this.QuoteHeaderFieldsChanged)
            {
                // The element name is written exactly as it appears here. A reader must match this
                // spelling to find the flag.
                w.WriteStartElement("quoteheaderfieldsshanged");
                w.WriteAttributeString("Value", this.bQuoteHeaderFieldsChanged.ToString());
                w.WriteEndElement();
            }

            // This field is tested for null rather than against the baseline. When
            // `SerializeEmptyFields` forces it out with a null profile, the attribute is written
            // as an empty string. Otherwise it holds the profile's `ToString()` text.
            if (SerializeEmptyFields || this.PricingProfileID != null)
            {
                w.WriteStartElement("pricingprofileid");
                w.WriteAttributeString("Value", this.PricingProfileID != null ? this.PricingProfileID.ToString() : string.Empty);
                w.WriteEndElement();
            }

            // The `preferences` element is written unconditionally. Its CDATA body appears only
            // when the preferences text is non-null.
            w.WriteStartElement("preferences");
            if (this.sPreferences != null)
            {
                w.WriteCData(this.sPreferences);
            }
            w.WriteEndElement();

            // The null guard comes first, so a null payments collection is skipped even when
            // `SerializeEmptyFields` is true.
            if (this.QuotePayments != null && (SerializeEmptyFields || this.QuotePayments.Count > 0))
            {
                w.WriteStartElement("QuotePayments");
                w.WriteCData(this.QuotePayments.GetSerialization());
                w.WriteEndElement();
            }

            // Floating-point totals are compared by absolute difference against `Single.Epsilon`,
            // the smallest positive float. In practice any nonzero difference triggers the write.
            // For example, a baseline of 0 and a value of 12.5 differ by 12.5, which is not below
            // epsilon, so the element is written. A NaN difference also fails the `<` test and is
            // written.
            if (SerializeEmptyFields || !(Math.Abs(oRaw.TotalFreightCharges - this.TotalFreightCharges) < Single.Epsilon))
            {
                w.WriteStartElement("totalfreightcharges");
                w.WriteAttributeString("Value", this.TotalFreightCharges.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || !(Math.Abs(oRaw.TotalSalesTax - this.TotalSalesTax) < Single.Epsilon))
            {
                w.WriteStartElement("totalsalestax");
                w.WriteAttributeString("Value", this.TotalSalesTax.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.RevisionNumber != this.RevisionNumber)
            {
                w.WriteStartElement("RevisionNumber");
                w.WriteString(this.RevisionNumber.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.ChangeOrderNumber != this.ChangeOrderNumber)
            {
                w.WriteStartElement("ChangeOrderNumber");
                w.WriteString(this.ChangeOrderNumber.ToString());
                w.WriteEndElement();
            }

            // The element names `totaldealertax` and `totaldealertax2` carry `TotalDealerTax1` and
            // `TotalDealerTax2`.
            if (SerializeEmptyFields || !(Math.Abs(oRaw.TotalDealerTax1 - this.TotalDealerTax1) < Single.Epsilon))
            {
                w.WriteStartElement("totaldealertax");
                w.WriteAttributeString("Value", this.TotalDealerTax1.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || !(Math.Abs(oRaw.TotalDealerTax2 - this.TotalDealerTax2) < Single.Epsilon))
            {
                w.WriteStartElement("totaldealertax2");
                w.WriteAttributeString("Value", this.TotalDealerTax2.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || !(Math.Abs(oRaw.TotalDealerSH - this.TotalDealerSH) < Single.Epsilon))
            {
                w.WriteStartElement("totaldealerSH");
                w.WriteAttributeString("Value", this.TotalDealerSH.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || !(Math.Abs(oRaw.TotalDealerH - this.TotalDealerH) < Single.Epsilon))
            {
                w.WriteStartElement("totaldealerH");
                w.WriteAttributeString("Value", this.TotalDealerH.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || !(Math.Abs(oRaw.TotalDealerMisc - this.TotalDealerMisc) < Single.Epsilon))
            {
                w.WriteStartElement("totaldealermisc");
                w.WriteAttributeString("Value", this.TotalDealerMisc.ToString(culture));
                w.WriteEndElement();
            }

            // The override flags use plain inequality against the baseline, unlike the epsilon
            // comparison used for the amounts above.
            if (SerializeEmptyFields || oRaw.TotalDealerHOverRide != this.TotalDealerHOverRide)
            {
                w.WriteStartElement("TotalDealerHOverRide");
                w.WriteAttributeString("Value", this.TotalDealerHOverRide.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.TotalDealerMiscOverRide != this.TotalDealerMiscOverRide)
            {
                w.WriteStartElement("TotalDealerMiscOverRide");
                w.WriteAttributeString("Value", this.TotalDealerMiscOverRide.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.TotalDealerSHOverRide != this.TotalDealerSHOverRide)
            {
                w.WriteStartElement("TotalDealerSHOverRide");
                w.WriteAttributeString("Value", this.TotalDealerSHOverRide.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.TotalDealerTax1OverRide != this.TotalDealerTax1OverRide)
            {
                w.WriteStartElement("TotalDealerTax1OverRide");
                w.WriteAttributeString("Value", this.TotalDealerTax1OverRide.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.TotalDealerTax2OverRide != this.TotalDealerTax2OverRide)
            {
                w.WriteStartElement("TotalDealerTax2OverRide");
                w.WriteAttributeString("Value", this.TotalDealerTax2OverRide.ToString());
                w.WriteEndElement();
            }

            // Precalculated totals are written only when neither export nor line items are
            // requested. A header-only payload then still carries the total manufacturer price and
            // door count, both computed on the spot by `ComputeAggregateValues`.
            if (!ForExport && !SerializeLineItems)
            {
                double mTotalManufacturerPrice;
                int iTotalNumberOfDoors;

                ComputeAggregateValues(out mTotalManufacturerPrice, out iTotalNumberOfDoors);

                w.WriteStartElement("PrecalculatedTotalManufacturerPrice");
                w.WriteAttributeString("Value", mTotalManufacturerPrice.ToString(culture));
                w.WriteEndElement();

                w.WriteStartElement("PrecalculatedTotalNumberOfDoors");
                w.WriteAttributeString("Value", iTotalNumberOfDoors.ToString());
                w.WriteEndElement();
            }

            // The test uses the `status` member, but the number comes from the `Status` property.
            if (SerializeEmptyFields || oRaw.status != this.status)
            {
                w.WriteStartElement("status");
                w.WriteAttributeString("Value", Convert.ToInt32(this.Status).ToString());
                w.WriteEndElement();
            }

            // An expiration date equal to `DateTime.MinValue` is written as an empty `Value`
            // attribute instead of the `0001-01-01` text the format would give.
            if (SerializeEmptyFields || oRaw.ExpirationDate != this.ExpirationDate)
            {
                w.WriteStartElement("expirationdate");
                if (this.ExpirationDate != DateTime.MinValue)
                {
                    w.WriteAttributeString("Value", this.ExpirationDate.ToString("yyyy-MM-dd", culture));
                }
                else
                {
                    w.WriteAttributeString("Value", "");
                }

                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.TrackingNumber != this.TrackingNumber)
            {
                w.WriteStartElement("trackingnumber");
                w.WriteAttributeString("Value", this.TrackingNumber);
                w.WriteEndElement();
            }

            // Element names follow the position in `ExtraFields`, not the count of written
            // entries. For example, entries ["A", "", "C"] give `field1` and `field3`. The blank
            // second entry is skipped unless `SerializeEmptyFields` is set, because `x` still
            // advances.
            x = 1;
            foreach (string sFieldData in this.ExtraFields)
            {
                // Whitespace-only entries count as empty here, since the test trims before
                // checking the length.
                if (SerializeEmptyFields || (sFieldData != null && sFieldData.Trim().Length > 0))
                {
                    w.WriteStartElement("field" + x.ToString());
                    w.WriteAttributeString("Value", sFieldData);
                    w.WriteEndElement();
                }
                x++;
            }

            // The machine ID is written unconditionally, read from this quote's `PIT`.
            w.WriteStartElement("machineid");
            w.WriteAttributeString("Value", PIT.gMachineID.ToString());
            w.WriteEndElement();

            // `QuoteHeader` itself is dereferenced without a check. Only its XML text is tested
            // for null before being wrapped in CDATA.
            if (this.QuoteHeader.QuoteHeaderXML!=null)
            {
                w.WriteStartElement("quoteheader");
                w.WriteCData(this.QuoteHeader.QuoteHeaderXML);
                w.WriteEndElement();
            }

            // Additional fields are written only when the text is non-null and non-empty.
            if (this.AdditionalFields != null && this.AdditionalFields.Length > 0)
            {
                w.WriteStartElement("additionalfields");
                w.WriteCData(this.AdditionalFields);
                w.WriteEndElement();
            }

            // Nested objects such as client info, project owner and notes are emitted only when
            // present. Their serialized text is wrapped in CDATA.
            if (this.clientinfo != null)
            {
                w.WriteStartElement("clientinfo");
                w.WriteCData(this.clientinfo.GetSerialization());
                w.WriteEndElement();
            }

            if (m_oProjOwner != null)
            {
                w.WriteStartElement("projectowner");
                w.WriteCData(m_oProjOwner.GetSerialization());
                w.WriteEndElement();

            }

            if (this.LinePKAttributes != null && this.LinePKAttributes.Count > 0)
            {
                w.WriteStartElement("linepkattributes");
                w.WriteCData(LinePKAttributes.GetSerialization());
                w.WriteEndElement();
            }

            if (m_sNotes != null)
            {
                w.WriteStartElement("notes");
                w.WriteCData(m_sNotes);
                w.WriteEndElement();
            }

            // The opportunity is skipped when it is null or when its ID is the string "-1".
            if (m_oOpportunity != null && m_oOpportunity.ID != "-1")
            {
                w.WriteStartElement("OpportunityClass");
                w.WriteCData(m_oOpportunity.GetSerialization());
                w.WriteEndElement();
            }

            // The null test reads `m_ManagedAccessories`, and the count check reads the
            // `ManagedAccessories` property. Each accessory gets its own `ManagedAccessoriesClass`
            // element with its text in CDATA.
            if (m_ManagedAccessories != null && this.ManagedAccessories.Count > 0)
            {
                w.WriteStartElement("ManagedAccessories");
                foreach (ManagedAccessory map in m_ManagedAccessories)
                {
                    w.WriteStartElement("ManagedAccessoriesClass");
                    w.WriteCData(map.GetSerialization());
                    w.WriteEndElement();
                }
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.PrefinishSelected != this.PrefinishSelected)
            {
                w.WriteStartElement("PrefinishSelected");
                w.WriteString(this.PrefinishSelected.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.PrefinishDefaulted != this.PrefinishDefaulted)
            {
                w.WriteStartElement("PrefinishDefaulted");
                w.WriteString(this.PrefinishDefaulted.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || this.m_iWindowStore != oRaw.WindowStore)
            {
                w.WriteStartElement("windowstore");
                w.WriteString(this.m_iWindowStore.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || this.StartedAsPO != oRaw.StartedAsPO)
            {
                w.WriteStartElement("StartedAsPO");
                w.WriteString(StartedAsPO.ToString());
                w.WriteEndElement();
            }

            if (this.m_oWarrantyInfo!=null)
            {
                w.WriteStartElement("WarrantyInfo");
                w.WriteCData(WarrantyInfo.GetSerialization());
                w.WriteEndElement();
            }

            // The comparison is written the other way round from the totals above, with a
            // difference greater than epsilon, but it has the same effect. The value goes into
            // CDATA rather than an attribute.
            if (SerializeEmptyFields || Math.Abs(this.SpecialRoutingCharge - oRaw.SpecialRoutingCharge) > Single.Epsilon)
            {
                w.WriteStartElement("SpecialRoutingCharge");
                w.WriteCData(SpecialRoutingCharge.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || this.ShipFullOrder != oRaw.ShipFullOrder)
            {
                w.WriteStartElement("ShipFullOrder");
                w.WriteCData(ShipFullOrder.ToString());
                w.WriteEndElement();
            }

            // The disclaimer ID follows the usual baseline rule and is written as escaped element
            // text.
            if (SerializeEmptyFields || this.ClientDisclaimerID != oRaw.ClientDisclaimerID)
            {
                w.WriteStartElement("ClientDisclaimerID");
                w.WriteString(this.ClientDisclaimerID.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || this.PackedForExport != oRaw.PackedForExport)
            {
                w.WriteStartElement("PackedForExport");
                w.WriteCData(PackedForExport.ToString());
                w.WriteEndElement();
            }

            // The price adjustment factor uses the same epsilon comparison as the totals and is
            // written as an invariant-culture attribute.
            if (SerializeEmptyFields || !(Math.Abs(oRaw.PriceAdjustmentFactor - this.PriceAdjustmentFactor) < Single.Epsilon))
            {
                w.WriteStartElement("PriceAdjustmentFactor");
                w.WriteAttributeString("Value", PriceAdjustmentFactor.ToString(culture));
                w.WriteEndElement();

            }
            
            // Insurance charges are inserted with `WriteRaw`, so their serialization must already
            // be well-formed XML.
            if (this.InsuranceCharges.Count != 0 || SerializeEmptyFields)
            {
                w.WriteStartElement("InsuranceCharges");
                w.WriteRaw(InsuranceCharges.GetSerialization());
                w.WriteEndElement();
            }

            // Quote discounts write their own children into the open writer. The discount total
            // below depends only on being non-null, regardless of `SerializeEmptyFields`.
            if (QuoteDiscounts.Count > 0 || SerializeEmptyFields)
            {
                w.WriteStartElement("QuoteDiscounts");
                QuoteDiscounts.GetSerialization(w);
                w.WriteEndElement();
            }
            if (QuoteDiscountTotal != null)
            {
                w.WriteStartElement("QuoteDiscountTotal");
                QuoteDiscountTotal.GetSerialization(w);
                w.WriteEndElement();
            }


            // `TouchQuote` is emitted when it reports data or when empty fields are forced. The
            // `false` argument is passed through to its serializer.
            if (this.TouchQuote.HasData() || SerializeEmptyFields)
            {
                w.WriteStartElement("TouchQuote");
                TouchQuote.GetSerialization(w, false);
                w.WriteEndElement();
            }
            
            if (this.SetupCharges.Count != 0 || SerializeEmptyFields)
            {
                w.WriteStartElement("setupcharges");
                w.WriteCData(SetupCharges.GetSerialization());
                w.WriteEndElement();                
            }

            // The `Shipping` and `Billing` elements are written unconditionally, so both info
            // objects are dereferenced without a null check.
            w.WriteStartElement("Shipping");
            w.WriteCData(m_oQuoteShippingInfo.GetSerialization());
            w.WriteEndElement();

            w.WriteStartElement("Billing");
            w.WriteCData(m_oQuoteBillingInfo.GetSerialization());
            w.WriteEndElement();

            // On export, a certificate whose text is "empty" in any letter case is written as an
            // empty CDATA section. Outside export, the stored text is written as it is, including
            // that placeholder.
            if (this.XMLCertificate != null)
            {
                w.WriteStartElement("certificate");
                
                if (ForExport && this.XMLCertificate.ToLower() == "empty")
                {
                    w.WriteCData("");
                }
                else
                {
                    w.WriteCData(XMLCertificate);
                }

                w.WriteEndElement();
            }
            // The order acknowledgement follows the same rule as the certificate: the "empty"
            // placeholder becomes empty CDATA only when exporting.
            if (this.XMLAcknowledgement != null)
            {
                w.WriteStartElement("orderack");
                
                if (ForExport && this.XMLAcknowledgement.ToLower()=="empty")
                {
                    w.WriteCData("");
                }
                else
                {
                    w.WriteCData(XMLAcknowledgement);
                }

                w.WriteEndElement();
            }

            // Each relationship's serialization is concatenated raw inside the wrapper. An empty
            // list still produces an empty wrapper when `SerializeEmptyFields` is set.
            if (this.alParentQuotes.Count != 0 || SerializeEmptyFields)
            {
                w.WriteStartElement("parentquotes");
                foreach (QuoteRelationShip oPQRS in this.alParentQuotes)
                {
                    w.WriteRaw(oPQRS.GetSerialization());
                }
                w.WriteEndElement();
            }

            if (this.alChildQuotes.Count != 0 || SerializeEmptyFields)
            {
                w.WriteStartElement("childquotes");
                foreach (QuoteRelationShip oCQRS in this.alChildQuotes)
                {
                    w.WriteRaw(oCQRS.GetSerialization());
                }
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.SalesRepCode != this.SalesRepCode)
            {
                w.WriteStartElement("salesrepcode");
                w.WriteAttributeString("Value", this.SalesRepCode);
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.PayTermsCode != this.PayTermsCode)
            {
                w.WriteStartElement("paytermscode");
                w.WriteAttributeString("Value", this.PayTermsCode);
                w.WriteEndElement();
            }

            // The start and stop dates are tested against `DateTime.MinValue` rather than the
            // baseline, so any set date is written, date only.
            if (SerializeEmptyFields || (this.m_dtStartQuoteDate != DateTime.MinValue))
            {
                w.WriteStartElement("startquotedate");
                w.WriteAttributeString("Value", this.m_dtStartQuoteDate.ToString("yyyy-MM-dd", culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || (this.m_dtStartOrderDate != DateTime.MinValue))
            {
                w.WriteStartElement("startorderdate");
                w.WriteAttributeString("Value", this.m_dtStartOrderDate.ToString("yyyy-MM-dd", culture));
                w.WriteEndElement();
            }
            if (SerializeEmptyFields || (this.m_dtStartShipDate != DateTime.MinValue))
            {
                w.WriteStartElement("startshipdate");
                w.WriteAttributeString("Value", this.m_dtStartShipDate.ToString("yyyy-MM-dd", culture));
                w.WriteEndElement();
            }
            if (SerializeEmptyFields || (this.m_dtStopQuoteDate != DateTime.MinValue))
            {
                w.WriteStartElement("stopquotedate");
                w.WriteAttributeString("Value", this.m_dtStopQuoteDate.ToString("yyyy-MM-dd", culture));
                w.WriteEndElement();
            }
            if (SerializeEmptyFields || (this.m_dtStopOrderDate != DateTime.MinValue))
            {
                w.WriteStartElement("stoporderdate");
                w.WriteAttributeString("Value", this.m_dtStopOrderDate.ToString("yyyy-MM-dd", culture));
                w.WriteEndElement();
            }
            if (SerializeEmptyFields || (this.m_dtStopShipDate != DateTime.MinValue))
            {
                w.WriteStartElement("stopshipdate");
                w.WriteAttributeString("Value", this.m_dtStopShipDate.ToString("yyyy-MM-dd", culture));
                w.WriteEndElement();
            }
            // The `WasCertified` test uses the property, but the text comes from the
            // `m_iWasCertified` field.
            if (SerializeEmptyFields || oRaw.WasCertified != this.WasCertified)
            {
                w.WriteStartElement("WasCertified");
                w.WriteAttributeString("Value", this.m_iWasCertified.ToString());
                w.WriteEndElement();
            }
            if (SerializeEmptyFields || oRaw.AuthorizationNumber != this.AuthorizationNumber)
            {
                w.WriteStartElement("AuthorizationNumber");
                w.WriteAttributeString("Value", this.m_sAuthorizationNumber);
                w.WriteEndElement();
            }
            

            // The three expandable header fields are tested against zero, `DateTime.MinValue` and
            // `false` respectively, rather than against the baseline.
            if (SerializeEmptyFields || (this.m_iQuoteHeaderExpandableField != 0))
            {
                w.WriteStartElement("QuoteHeaderExpandableField");
                w.WriteAttributeString("Value", this.m_iQuoteHeaderExpandableField.ToString());
                w.WriteEndElement();
            }
            if (SerializeEmptyFields || (this.m_dtQuoteHeaderExpandableDateField != DateTime.MinValue))
            {
                w.WriteStartElement("QuoteHeaderExpandableDateField");
                // No format string is passed here, so the culture-invariant default date-and-time
                // text is written rather than the `yyyy-MM-dd` form used for most other dates.
                w.WriteAttributeString("Value", this.m_dtQuoteHeaderExpandableDateField.ToString(culture));
                w.WriteEndElement();
            }
            if (SerializeEmptyFields || this.m_bQuoteHeaderExpandableBitField)
            {
                w.WriteStartElement("QuoteHeaderExpandableBitField");
                w.WriteAttributeString("Value", this.m_bQuoteHeaderExpandableBitField.ToString());
                w.WriteEndElement();
            }
            if (SerializeEmptyFields || this.m_iPriceBookID != oRaw.PriceBook)
            {
                w.WriteStartElement("PriceBook");
                w.WriteAttributeString("Value", this.m_iPriceBookID.ToString());
                w.WriteEndElement();
            }

            // The back-end name is written unless it is exactly the empty string, and the baseline
            // is not consulted.
            if (SerializeEmptyFields || this.m_sPriceBookBackendName != "")
            {
                w.WriteStartElement("PriceBookBackendName");
                w.WriteAttributeString("Value", this.m_sPriceBookBackendName);
                w.WriteEndElement();
            }
            
            if (SerializeEmptyFields || this.QuoteTemplateID != oRaw.QuoteTemplateID)
            {
                w.WriteStartElement("QuoteTemplateID");
                w.WriteAttributeString("Value", this.m_iQuoteTemplateID.ToString());
                w.WriteEndElement();
            }
            
            // `Forecast` and `WasBooked` are written as "1" or "0", unlike the other booleans in
            // this method, which use "True" and "False".
            if (SerializeEmptyFields || this.Forecast != oRaw.Forecast)
            {
                w.WriteStartElement("Forecast");
                if (this.m_bForecast)
                {
                    w.WriteAttributeString("Value", "1");
                }
                else
                {
                    w.WriteAttributeString("Value", "0");
                }
                w.WriteEndElement();
            }
            
            if (SerializeEmptyFields || this.WasBooked != oRaw.WasBooked)
            {
                w.WriteStartElement("WasBooked");
                if (this.m_bWasBooked)
                {
                    w.WriteAttributeString("Value", "1");
                }
                else
                {
                    w.WriteAttributeString("Value", "0");
                }
                w.WriteEndElement();
            }

            // The test compares the baseline's `EventID` property with this quote's backing field
            // directly.
            if (SerializeEmptyFields || oRaw.EventID != this.m_iEventID)
            {
                w.WriteStartElement("EventID");
                w.WriteAttributeString("Value", this.m_iEventID.ToString());
                w.WriteEndElement();
            }

            // The element is opened whenever the date differs or empty fields are forced. The
            // `Value` attribute is added inside only when the field tests non-null.
            if (SerializeEmptyFields || this.ContractDate != oRaw.ContractDate)
            {
                w.WriteStartElement("ContractDate");
                if (this.m_dtContractDate != null)
                {
                    w.WriteAttributeString("Value", this.m_dtContractDate.ToString("yyyy-MM-dd", culture));
                }
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || this.BookDate != oRaw.BookDate)
            {
                w.WriteStartElement("BookDate");
                if (this.m_dtBookDate != null)
                {
                    // The book date keeps its time, using the 24-hour `yyyy-MM-dd HH:mm:ss`
                    // pattern.
                    w.WriteAttributeString("Value", this.m_dtBookDate.ToString("yyyy-MM-dd HH:mm:ss", culture));
                }
                w.WriteEndElement();
            }

            // The discount and tax rate values compare properties but write the matching backing
            // fields, formatted with the invariant culture.
            if (SerializeEmptyFields || this.DiscountPercent != oRaw.DiscountPercent)
            {
                w.WriteStartElement("DiscountPercent");
                w.WriteAttributeString("Value", this.m_dDiscountPercent.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || this.DiscountAmount != oRaw.DiscountAmount)
            {
                w.WriteStartElement("DiscountAmount");
                w.WriteAttributeString("Value", this.m_dDiscountAmount.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || this.PaymentDiscountPercent != oRaw.PaymentDiscountPercent)
            {
                w.WriteStartElement("PaymentDiscountPercent");
                w.WriteAttributeString("Value", this.m_dPaymentDiscountPercent.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || this.PaymentDiscountAmount != oRaw.PaymentDiscountAmount)
            {
                w.WriteStartElement("PaymentDiscountAmount");
                w.WriteAttributeString("Value", this.m_dPaymentDiscountAmount.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || this.TaxRatePercent != oRaw.TaxRatePercent)
            {
                w.WriteStartElement("TaxRatePercent");
                w.WriteAttributeString("Value", this.m_dTaxRatePercent.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || this.TaxRateAmount != oRaw.TaxRateAmount)
            {
                w.WriteStartElement("TaxRateAmount");
                w.WriteAttributeString("Value", this.m_dTaxRateAmount.ToString(culture));
                w.WriteEndElement();
            }

            // Deposit and payment information supply their own XML through `Serialize()`. It is
            // inserted unescaped and only when the object exists.
            if (this.m_oDepositInformation != null)
            {
                w.WriteStartElement("DepositInformation");
                w.WriteRaw(this.m_oDepositInformation.Serialize());
                w.WriteEndElement();
            }
            if (this.m_oPaymentInformation != null)
            {
                w.WriteStartElement("PaymentInformation");
                w.WriteRaw(this.m_oPaymentInformation.Serialize());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.SpecialOrderApproval != SpecialOrderApproval)
            {
                w.WriteStartElement("SpecialOrderApproval");
                // Special order flags are written as CDATA text from `ToString()`.
                w.WriteCData(SpecialOrderApproval.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.SpecialOrderQuote != SpecialOrderQuote)
            {
                w.WriteStartElement("SpecialOrderQuote");
                w.WriteCData(SpecialOrderQuote.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.SpecialOrderUserRequestedReview != SpecialOrderUserRequestedReview)
            {
                w.WriteStartElement("SpecialOrderUserRequestedReview");
                w.WriteCData(SpecialOrderUserRequestedReview.ToString());
                w.WriteEndElement();
            }
            
            
            if (SerializeEmptyFields || oRaw.SpecialOrderStatusID != SpecialOrderStatusID)
            {
                w.WriteStartElement("SpecialOrderStatusID");
                w.WriteCData(SpecialOrderStatusID.ToString());
                w.WriteEndElement();
            }
            
            if (SerializeEmptyFields || oRaw.SpecialOrderWorkStatus != SpecialOrderWorkStatus)
            {
                w.WriteStartElement("SpecialOrderWorkStatus");
                // The work status is written as the integer value of the enum, inside CDATA.
                w.WriteCData(((int)SpecialOrderWorkStatus).ToString());
                w.WriteEndElement();
            }

            // This is the only block here that `SerializeEmptyFields` does not force. It is
            // written only when the text differs from the baseline, and it must then parse as XML,
            // because `LoadXml` throws on malformed input.
            if (oRaw.SpecialOrderExtraFieldsXml != SpecialOrderExtraFieldsXml)
            {
                XmlDocument sDocument = new XmlDocument();
                sDocument.LoadXml(SpecialOrderExtraFieldsXml);

                XmlNode oSOExtraFields = sDocument.DocumentElement;
                // The loop strips nested wrappers. Starting at the root, it descends while the
                // first child is named `SpecialOrderExtraFieldsXml`. For example, a wrapper
                // containing a wrapper containing `<F/>` stops at the inner wrapper, and its inner
                // XML `<F/>` is written inside one fresh wrapper. The root's own name is not
                // checked, so a root with any other name contributes its whole inner XML.
                while (oSOExtraFields != null && oSOExtraFields.FirstChild != null && oSOExtraFields.FirstChild.Name != null && oSOExtraFields.FirstChild.Name == "SpecialOrderExtraFieldsXml")
                {
                    oSOExtraFields = oSOExtraFields.FirstChild;
                }

                w.WriteStartElement("SpecialOrderExtraFieldsXml");
                w.WriteRaw(oSOExtraFields.InnerXml);
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.SpecialOrderProcessComplete != SpecialOrderProcessComplete)
            {
                w.WriteStartElement("SpecialOrderProcessComplete");
                w.WriteCData(SpecialOrderProcessComplete.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.SpecialOrderApprovalNotes != SpecialOrderApprovalNotes)
            {
                w.WriteStartElement("SpecialOrderApprovalNotes");
                w.WriteCData(SpecialOrderApprovalNotes.ToString());
                w.WriteEndElement();
            }
            
            if (SerializeEmptyFields || oRaw.SpecialOrderAttachmentFileName != SpecialOrderAttachmentFileName)
            {
                w.WriteStartElement("SpecialOrderAttachmentFileName");
                w.WriteString(SpecialOrderAttachmentFileName);
                w.WriteEndElement();
            }
            
            // The attachment bytes are Base64-encoded inside the element. With
            // `SerializeEmptyFields` set and no data, the element is written empty.
            if (SerializeEmptyFields || (this.SpecialOrderAttachmentData != null && this.SpecialOrderAttachmentData.Length > 0))
            {
                w.WriteStartElement("SpecialOrderAttachmentData");
                if (this.SpecialOrderAttachmentData != null && this.SpecialOrderAttachmentData.Length > 0)
                {
                    w.WriteBase64(this.SpecialOrderAttachmentData, 0, this.SpecialOrderAttachmentData.GetLength(0));
                }
                w.WriteEndElement();
            }
            
            // Each file name gets its own child element. A null array under `SerializeEmptyFields`
            // yields an empty wrapper.
            if (SerializeEmptyFields || (this.SpecialOrderAttachmentFileNameMulti != null && this.SpecialOrderAttachmentFileNameMulti.Length>0))
            {
                w.WriteStartElement("SpecialOrderAttachmentFileNameMulti");
                if (this.SpecialOrderAttachmentFileNameMulti != null)
                {
                    foreach(string fn in SpecialOrderAttachmentFileNameMulti)
                    {
                        w.WriteStartElement("SpecialOrderAttachmentFileName");
                        w.WriteString(fn);
                        w.WriteEndElement();

                    }
                }
                w.WriteEndElement();
            }            

            // Each array entry yields one child element, left empty when the entry is null or
            // zero-length, so the number of children equals the array length.
            if (SerializeEmptyFields || (this.SpecialOrderAttachmentDataMulti != null && this.SpecialOrderAttachmentDataMulti.Length>0))
            {
                w.WriteStartElement("SpecialOrderAttachmentDataMulti");
                if (this.SpecialOrderAttachmentDataMulti != null)
                {
                    foreach (byte[] bAttach in SpecialOrderAttachmentDataMulti)
                    {
                        w.WriteStartElement("SpecialOrderAttachmentData");
                        if (bAttach != null && bAttach.Length > 0)
                        {
                       
                            w.WriteBase64(bAttach, 0, bAttach.GetLength(0));
                        }
                        w.WriteEndElement();
                    }
                }
                w.WriteEndElement();
            }

            // The ship hash is written as an attribute and compared as a plain value against the
            // baseline.
            if (SerializeEmptyFields || oRaw.ShipHash != this.ShipHash)
            {
                w.WriteStartElement("ShipHash");
                w.WriteAttributeString("Value", this.ShipHash);
                w.WriteEndElement();
            }
            
            if (SerializeEmptyFields || oRaw.SpecialOrderQuoteSoft != SpecialOrderQuoteSoft)
            {
                w.WriteStartElement("SpecialOrderQuoteSoft");
                w.WriteCData(SpecialOrderQuoteSoft.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.SpecialOrderExpireDate != SpecialOrderExpireDate)
            {
                w.WriteStartElement("specialorderexpiredate");
                w.WriteAttributeString("Value", SpecialOrderExpireDate.ToString("yyyy-MM-dd", culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.SpecialOrderQuantityReapproval != SpecialOrderQuantityReapproval)
            {
                w.WriteStartElement("specialorderquantityreapproval");
                w.WriteAttributeString("Value", SpecialOrderQuantityReapproval.ToString());
                w.WriteEndElement();
            }

            //*** Price Changes
            if (SerializeEmptyFields || oRaw.CustomerTaxCodeID != this.CustomerTaxCodeID)
            {
                w.WriteStartElement("CustomerTaxCodeID");
                w.WriteAttributeString("Value", this.CustomerTaxCodeID.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.PriceProtectionDate != this.PriceProtectionDate)
            {
                w.WriteStartElement("PriceProtectionDate");
                // No format string is passed, so the culture-invariant default text of the value
                // is written instead of a fixed date pattern.
                w.WriteAttributeString("Value", this.PriceProtectionDate.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.PriceProtection != this.PriceProtection)
            {
                w.WriteStartElement("PriceProtection");
                w.WriteAttributeString("Value", this.PriceProtection.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.PriceProtectionStatus != this.PriceProtectionStatus)
            {
                w.WriteStartElement("PriceProtectionStatus");
                // The price protection status is written as its integer value.
                w.WriteAttributeString("Value", Convert.ToInt32(this.PriceProtectionStatus).ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.CreditRGA != this.CreditRGA)
            {
                w.WriteStartElement("CreditRGA");
                w.WriteAttributeString("Value", this.CreditRGA.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.RestockPct != this.RestockPct)
            {
                w.WriteStartElement("RestockPct");
                w.WriteAttributeString("Value", this.RestockPct.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.CreditCashDiscountPct != this.CreditCashDiscountPct)
            {
                w.WriteStartElement("CreditCashDiscountPct");
                w.WriteAttributeString("Value", this.CreditCashDiscountPct.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.CreditInternal != this.CreditInternal)
            {
                w.WriteStartElement("CreditInternal");
                w.WriteAttributeString("Value", this.CreditInternal.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.CreditPriorYear != this.CreditPriorYear)
            {
                w.WriteStartElement("CreditPriorYear");
                w.WriteAttributeString("Value", this.CreditPriorYear.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.CreditMemoNumber != this.CreditMemoNumber)
            {
                w.WriteStartElement("CreditMemoNumber");
                w.WriteAttributeString("Value", this.CreditMemoNumber.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.CreditComments != this.CreditComments)
            {
                w.WriteStartElement("CreditComments");
                // `ToString()` is called on the comments value, so it must be non-null whenever
                // this element is written.
                w.WriteAttributeString("Value", this.CreditComments.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.InvoiceID != this.InvoiceID)
            {
                w.WriteStartElement("InvoiceID");
                w.WriteAttributeString("Value", this.InvoiceID.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.CreditDiffAmt1 != this.CreditDiffAmt1)
            {
                w.WriteStartElement("CreditDiffAmt1");
                w.WriteAttributeString("Value", this.CreditDiffAmt1.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.CreditDiffAmt2 != this.CreditDiffAmt2)
            {
                w.WriteStartElement("CreditDiffAmt2");
                w.WriteAttributeString("Value", this.CreditDiffAmt2.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.CreditDiffAmt3 != this.CreditDiffAmt3)
            {
                w.WriteStartElement("CreditDiffAmt3");
                w.WriteAttributeString("Value", this.CreditDiffAmt3.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.SpecialOrderEngineerOnOrder != this.SpecialOrderEngineerOnOrder)
            {
                w.WriteStartElement("SpecialOrderEngineerOnOrder");
                w.WriteAttributeString("Value", this.SpecialOrderEngineerOnOrder.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.SpecialOrderAssignedToUserID != this.SpecialOrderAssignedToUserID)
            {
                w.WriteStartElement("SpecialOrderAssignedToUserID");
                w.WriteAttributeString("Value", this.SpecialOrderAssignedToUserID.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.EngineeringDate != this.EngineeringDate)
            {
                w.WriteStartElement("EngineeringDate");
                // Engineering-related dates keep hours, minutes and seconds. The site measurement
                // date further down keeps only hours and minutes.
                w.WriteAttributeString("Value", this.EngineeringDate.ToString("yyyy-MM-dd HH:mm:ss", culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.SpecialOrderOwnerUserID != this.SpecialOrderOwnerUserID)
            {
                w.WriteStartElement("SpecialOrderOwnerUserID");
                w.WriteAttributeString("Value", this.SpecialOrderOwnerUserID.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.FirstSentToEngineeringDate != this.FirstSentToEngineeringDate)
            {
                w.WriteStartElement("FirstSentToEngineeringDate");
                w.WriteAttributeString("Value", this.FirstSentToEngineeringDate.ToString("yyyy-MM-dd HH:mm:ss", culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.SourceQuoteID != this.SourceQuoteID)
            {
                w.WriteStartElement("SourceQuoteID");
                w.WriteAttributeString("Value", this.SourceQuoteID.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.OrderDateTime != this.OrderDateTime)
            {
                w.WriteStartElement("OrderDateTime");
                w.WriteAttributeString("Value", this.OrderDateTime.ToString("yyyy-MM-dd HH:mm:ss", culture));
                w.WriteEndElement();
            }
            // The test reads the baseline's `m_iSiteMeasurementStatus` field directly and compares
            // it with this quote's property.
            if (SerializeEmptyFields || oRaw.m_iSiteMeasurementStatus != this.SiteMeasurementStatus)
            {
                w.WriteStartElement("SiteMeasurementStatus");
                w.WriteAttributeString("Value", Convert.ToInt32(this.SiteMeasurementStatus).ToString());
                w.WriteEndElement();
            }
            if (SerializeEmptyFields || oRaw.m_dtSiteMeasurementDate != this.SiteMeasurementDate)
            {
                w.WriteStartElement("SiteMeasurementDate");
                w.WriteAttributeString("Value", this.SiteMeasurementDate.ToString("yyyy-MM-dd HH:mm", culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.PartialDataOnly != this.PartialDataOnly)
            {
                w.WriteStartElement("PartialDataOnly");
                w.WriteAttributeString("Value", this.PartialDataOnly.ToString());
                w.WriteEndElement();
            }

            // The construction type and subtype, business segment and order type are each written
            // as the integer of their enum.
            if (SerializeEmptyFields || oRaw.ConstructionType != this.ConstructionType)
            {
                w.WriteStartElement("ConstructionType");
                w.WriteAttributeString("Value", Convert.ToInt32(this.ConstructionType).ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.ConstructionSubType != this.ConstructionSubType)
            {
                w.WriteStartElement("ConstructionSubType");
                w.WriteAttributeString("Value", Convert.ToInt32(this.ConstructionSubType).ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.BusinessSegment != this.BusinessSegment)
            {
                w.WriteStartElement("BusinessSegment");
                w.WriteAttributeString("Value", Convert.ToInt32(this.BusinessSegment).ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.OrderType != this.OrderType)
            {
                w.WriteStartElement("OrderType");
                w.WriteAttributeString("Value", Convert.ToInt32(this.OrderType).ToString());
                w.WriteEndElement();
            }
            
            // The test codes write their own element into the writer, so no wrapper is opened
            // here.
            if (SerializeEmptyFields || (this.TestCodes != null && this.TestCodes.Count > 0))
            {
                TestCodes.WriteSerialization(w);
            }

            // The `lineitemmasters` wrapper is written unconditionally. With `SerializeLineItems`
            // false it stays empty.
            w.WriteStartElement("lineitemmasters");
            // This is the full mode. It is entered when the caller gave no hash list and wants
            // line items, and it writes every master.
            if (alLineItemMasters == null && SerializeLineItems)
            {
                if (this.LineItemMasters != null && this.LineItemMasters.Count>0)
                {
                    foreach (clsLineItemMaster oLineItemMaster in LineItemMasters)
                    {
                        
                        // When regeneration is requested, the three hash fields are cleared first.
                        // A string is then built (the export form, or `GetSerialization` with
                        // `true` as its second argument) and fed to `GenerateStandardHashCodes`
                        // with this quote's hash version. That string is used only for hashing and
                        // is not written.
                        if (GenerateLineItemMasterHashCodes)
                        {
                            string sHashCode = null;
                            oLineItemMaster.HashCode = null;
                            oLineItemMaster.HashCodeNoLineNumbers = null;
                            oLineItemMaster.HashCodeLineItemNumbers = null;

                            if (ForExport)
                            {
                                sHashCode = oLineItemMaster.GetExportSerialization(isTwoSteper);
                            }
                            else
                            {
                                LineItemMasterUnitDrawingComparison oLIMUDC = null;
                                // Comparison objects are optional. When a quote-level comparison
                                // is null, the per-master lookup is skipped and null is passed on.
                                if (QUDC != null)
                                {
                                    oLIMUDC = QUDC.FindLIMUnitDrawingComparison(oLineItemMaster.LineItemMasterID);
                                }

                                LineItemMasterUnitConifgurationComparison oLIMUCC = null;
                                if (QUCC != null)
                                {
                                    oLIMUCC = QUCC.FindLIMUnitConfigurationComparison(oLineItemMaster.LineItemMasterID);
                                }

                                sHashCode = oLineItemMaster.GetSerialization(IncludeCustomerPricing, true, IncludeUnitConfiguration, oLIMUDC, oLIMUCC);
                            }
                            oLineItemMaster.GenerateStandardHashCodes(sHashCode, this.HashCodeTypeVersion);
                        }


                        // The output form is separate from the hashing form. Export text is
                        // inserted raw, and the normal form is streamed straight into `w` through
                        // the overload that also takes `FixUnitConfigIfAppropriate`.
                        if (ForExport)
                        {
                            w.WriteRaw(oLineItemMaster.GetExportSerialization(isTwoSteper));
                        }
                        else
                        {
                            LineItemMasterUnitDrawingComparison oLIMUDC = null;
                            if (QUDC != null)
                            {
                                oLIMUDC = QUDC.FindLIMUnitDrawingComparison(oLineItemMaster.LineItemMasterID);
                            }

                            LineItemMasterUnitConifgurationComparison oLIMUCC = null;
                            if (QUCC != null)
                            {
                                oLIMUCC = QUCC.FindLIMUnitConfigurationComparison(oLineItemMaster.LineItemMasterID);
                            }

                            oLineItemMaster.GetSerialization(IncludeCustomerPricing, false, IncludeUnitConfiguration, oLIMUDC, oLIMUCC, w, FixUnitConfigIfAppropriate);
                        }
                    }
                }
            }
            else
            {
                // This is the filtered mode. In this branch, with `SerializeLineItems` true,
                // `alLineItemMasters` is non-null, because the null case went to the full mode
                // above. With `SerializeLineItems` false, nothing is written.
                if (this.LineItemMasters != null && this.LineItemMasters.Count > 0 && SerializeLineItems)
                {
                    foreach (clsLineItemMaster oLineItemMaster in LineItemMasters)
                    {
                        // `bLeaveOut` starts true, and the master is written unless a later match
                        // clears it.
                        bool bLeaveOut = true;
                        string sAll = null;
                        // In this mode the hashes are regenerated for every master, whatever the
                        // value of `GenerateLineItemMasterHashCodes`.
                        oLineItemMaster.HashCode = null;
                        oLineItemMaster.HashCodeNoLineNumbers = null;
                        oLineItemMaster.HashCodeLineItemNumbers = null;
                        if (ForExport)
                        {
                            sAll = oLineItemMaster.GetExportSerialization(isTwoSteper);
                        }
                        else
                        {
                            LineItemMasterUnitDrawingComparison oLIMUDC = null;
                            if (QUDC!=null)
                            {
                                oLIMUDC = QUDC.FindLIMUnitDrawingComparison(oLineItemMaster.LineItemMasterID);
                            }

                            LineItemMasterUnitConifgurationComparison oLIMUCC = null;
                            if (QUCC != null)
                            {
                                oLIMUCC = QUCC.FindLIMUnitConfigurationComparison(oLineItemMaster.LineItemMasterID);
                            }            
                    
                            sAll = oLineItemMaster.GetSerialization(IncludeCustomerPricing, true, IncludeUnitConfiguration, oLIMUDC, oLIMUCC);
                        }
                        oLineItemMaster.GenerateStandardHashCodes(sAll, this.HashCodeTypeVersion);

                        // The string is built a second time, with `false` as the second argument
                        // for the normal form. This version, not the one just hashed, is what gets
                        // written.
                        if(ForExport)
                        {
                            sAll = oLineItemMaster.GetExportSerialization(isTwoSteper);
                        }
                        else
                        {
                            LineItemMasterUnitDrawingComparison oLIMUDC = null;
                            if (QUDC != null)
                            {
                                oLIMUDC = QUDC.FindLIMUnitDrawingComparison(oLineItemMaster.LineItemMasterID);
                            }

                            LineItemMasterUnitConifgurationComparison oLIMUCC = null;
                            if (QUCC != null)
                            {
                                oLIMUCC = QUCC.FindLIMUnitConfigurationComparison(oLineItemMaster.LineItemMasterID);
                            }

                            sAll = oLineItemMaster.GetSerialization(IncludeCustomerPricing, false, IncludeUnitConfiguration, oLIMUDC, oLIMUCC);
                        }

                        // Only the first entry with the same master ID decides. An equal hash
                        // clears `bLeaveOut`, so the master is omitted, and a different hash
                        // writes it. A master missing from the list is written. For example, with
                        // a caller list {A: h1, B: h2} and current hashes A=h1, B=h3 plus a new
                        // master C, masters B and C are written and A is left out.
                        foreach (LineItemMasterHashCode lmhc in alLineItemMasters)
                        {
                            if (lmhc.LineItemMasterID == oLineItemMaster.LineItemMasterID)
                            {
                                if (lmhc.HashCode == oLineItemMaster.HashCode)
                                {
                                    bLeaveOut = false;
                                }
                                break;
                            }
                        }

                        if (bLeaveOut)
                        {
                            w.WriteRaw(sAll);
                        }
                    }
                }  
            }
            w.WriteEndElement();

            // `AllLineItemMasters` is emptied and refilled with every master ID in list order,
            // including masters left out above. This element therefore lists every master even
            // when its body was skipped.
            AllLineItemMasters.Clear();
            w.WriteStartElement("alllineitemmasters");
            if (this.LineItemMasters != null && this.LineItemMasters.Count > 0)
            {
                foreach (clsLineItemMaster lm in this.LineItemMasters)
                {
                    w.WriteStartElement("lineitemmasterid");
                    w.WriteAttributeString("Value", lm.LineItemMasterID.ToString());
                    w.WriteEndElement();
                    AllLineItemMasters.Add(lm.LineItemMasterID);
                }
            }

            w.WriteEndElement();

            // Even when empty fields are forced, a null client integration ID writes nothing,
            // because of the inner null test.
            if (SerializeEmptyFields || oRaw.ClientIntegrationID != this.ClientIntegrationID)
            {
                if (this.ClientIntegrationID != null)
                {
                    w.WriteStartElement("clientintegrationid");
                    w.WriteAttributeString("Value", this.ClientIntegrationID);
                    w.WriteEndElement();
                }
            }

            if (SerializeEmptyFields || oRaw.ClientIntegrationID2 != this.ClientIntegrationID2)
            {
                if (this.ClientIntegrationID2 != null)
                {
                    w.WriteStartElement("clientintegrationid2");
                    w.WriteAttributeString("Value", this.ClientIntegrationID2);
                    w.WriteEndElement();
                }
            }

            // The first three `ExtraFields` entries are also written as `lot`, `block` and
            // `model`. This needs at least three entries. Only null is tested here, so a
            // whitespace entry appears under these names even though the trimmed test above omits
            // it as `fieldN`.
            if (this.ExtraFields[0] != null)
            {
                w.WriteStartElement("lot");
                w.WriteAttributeString("Value", this.ExtraFields[0].ToString());
                w.WriteEndElement();
            }

            if (this.ExtraFields[1] != null)
            {
                w.WriteStartElement("block");
                w.WriteAttributeString("Value", this.ExtraFields[1].ToString());
                w.WriteEndElement();
            }

            if (this.ExtraFields[2] != null)
            {
                w.WriteStartElement("model");
                w.WriteAttributeString("Value", this.ExtraFields[2].ToString());
                w.WriteEndElement();
            }

            // The team member is written unless its value is exactly the empty string.
            if (this.TeamMember != "")
            {
                w.WriteStartElement("teammember");
                w.WriteAttributeString("Value", this.TeamMember);
                w.WriteEndElement();
            }

            // The currency ID is omitted at zero, with no baseline test.
            if (this.CurrencyID != 0)
            {
                w.WriteStartElement("CurrencyID");
                w.WriteAttributeString("Value", this.CurrencyID.ToString());
                w.WriteEndElement();
            }

            // The last header change is written with time when it is not `DateTime.MinValue`, and
            // the baseline is not consulted.
            if (this.m_dtLastQuoteHeaderChange != DateTime.MinValue)
            {
                w.WriteStartElement("LastQuoteHeaderChange");
                w.WriteAttributeString("Value", LastQuoteHeaderChange.ToString("yyyy-MM-dd HH:mm:ss", culture));
                w.WriteEndElement();
            }
            
            if (SerializeEmptyFields || this.ServiceType != oRaw.ServiceType)
            {
                w.WriteStartElement("ServiceType");
                w.WriteString(((int)ServiceType).ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.PKCustomSetupChargeRemoved != this.PKCustomSetupChargeRemoved)
            {
                w.WriteStartElement("PKCustomChargeRemoved");
                w.WriteString(PKCustomSetupChargeRemoved.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.AllLinesPastLRD != this.AllLinesPastLRD)
            {
                w.WriteStartElement("AllLinesPastLRD");
                w.WriteString(AllLinesPastLRD.ToString());
                w.WriteEndElement();
            }

            // Workflow info is written only for a positive workflow ID. Template info is written
            // only for quotes created from a template.
            if (this.QuoteWFInfo.WorkflowID > 0)
            {
                w.WriteStartElement("QuoteWFInfo");
                w.WriteRaw(this.QuoteWFInfo.GetSerialization());
                w.WriteEndElement();
            }

            if (this.WasCreatedFromTemplate)
            {
                w.WriteStartElement("TemplateInfo");
                w.WriteRaw(this.TemplateInfo.GetSerialization());
                w.WriteEndElement();
            }
            
            if (SerializeEmptyFields || oRaw.RetentionBillDate != this.RetentionBillDate)
            {
                w.WriteStartElement("RetentionBillDate");
                // No format string is passed, so the culture-invariant default text of the value
                // is written.
                w.WriteString(RetentionBillDate.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.ShippingBranchID != this.ShippingBranchID)
            {
                w.WriteStartElement("ShippingBranchID");
                w.WriteString(this.ShippingBranchID.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.TwoStepCompanyMarkupPriceType != this.TwoStepCompanyMarkupPriceType)
            {
                w.WriteStartElement("TwoStepCompanyMarkupPriceType");
                w.WriteString(((int)TwoStepCompanyMarkupPriceType).ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.ManufacturingStatus != this.ManufacturingStatus)
            {
                w.WriteStartElement("ManufacturingStatus");
                w.WriteString(Convert.ToInt32(this.ManufacturingStatus).ToString());
                w.WriteEndElement();
            }

            // Two-step company discounts are written only when present, as raw XML.
            if (this.TwoStepCompanyDiscounts.Count > 0)
            {
                w.WriteStartElement("TwoStepCompanyDiscounts");
                w.WriteRaw(this.TwoStepCompanyDiscounts.GetSerialization());
                w.WriteEndElement();
            }

            // The total prices are compared exactly against the baseline, unlike the epsilon
            // comparison used for the totals earlier, and are written with the invariant culture.
            if (SerializeEmptyFields || oRaw.TotalDealerPrice != this.TotalDealerPrice)
            {
                w.WriteStartElement("TotalDealerPrice");
                w.WriteAttributeString("Value", this.TotalDealerPrice.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.TotalTwoStepPrice != this.TotalTwoStepPrice)
            {
                w.WriteStartElement("TotalTwoStepPrice");
                w.WriteAttributeString("Value", this.TotalTwoStepPrice.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.TotalCustomerPrice != this.TotalCustomerPrice)
            {
                w.WriteStartElement("TotalCustomerPrice");
                w.WriteAttributeString("Value", this.TotalCustomerPrice.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.OriginalTotalCustomerPrice != this.OriginalTotalCustomerPrice)
            {
                w.WriteStartElement("OriginalTotalCustomerPrice");
                w.WriteAttributeString("Value", this.OriginalTotalCustomerPrice.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.TotalCustomerPriceWithoutDiscount != this.TotalCustomerPriceWithoutDiscount)
            {
                w.WriteStartElement("TotalCustomerPriceWithoutDiscount");
                w.WriteAttributeString("Value", this.TotalCustomerPriceWithoutDiscount.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.TotalDealerPriceWithoutDiscount != this.TotalDealerPriceWithoutDiscount)
            {
                w.WriteStartElement("TotalDealerPriceWithoutDiscount");
                w.WriteAttributeString("Value", this.TotalDealerPriceWithoutDiscount.ToString(culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || this.ShipDateExclusions.Count > 0)
            {
                // The exclusions are inserted raw with no wrapper element opened here, so their
                // serialization supplies its own element.
                w.WriteRaw(ShipDateExclusions.GetSerialization());
            }

            if (SerializeEmptyFields || oRaw.ShipDateLocked != this.ShipDateLocked)
            {
                w.WriteStartElement("ShipDateLocked");
                w.WriteAttributeString("Value", this.ShipDateLocked.ToString());
                w.WriteEndElement();
            }


            if (SerializeEmptyFields || oRaw.IntegrationID2 != this.IntegrationID2)
            {
                w.WriteStartElement("IntegrationID2");
                w.WriteAttributeString("Value", this.IntegrationID2);
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.IntegrationIDINT != this.IntegrationIDINT)
            {
                w.WriteStartElement("IntegrationIDINT");
                w.WriteString(this.IntegrationIDINT.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.IntegrationIDINT2 != this.IntegrationIDINT2)
            {
                w.WriteStartElement("IntegrationIDINT2");
                w.WriteString(this.IntegrationIDINT2.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.ForceReorderFromVendor != this.ForceReorderFromVendor)
            {
                w.WriteStartElement("ForceReorderFromVendor");
                w.WriteString(ForceReorderFromVendor.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.ExtendedInstallWarranty != this.ExtendedInstallWarranty)
            {
                w.WriteStartElement("ExtendedInstallWarranty");
                w.WriteString(ExtendedInstallWarranty.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.DevFundStatus != this.DevFundStatus)
            {
                w.WriteStartElement("DevFundStatus");
                // The "d" format on an int gives plain decimal digits, the same as `ToString()`.
                w.WriteString(((int)DevFundStatus).ToString("d"));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.DevFundDate != this.DevFundDate)
            {
                w.WriteStartElement("DevFundDate");
                w.WriteString(DevFundDate.ToString("yyyy-MM-dd", culture));
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || oRaw.DevFundEst != this.DevFundEst)
            {
                w.WriteStartElement("DevFundEst");
                w.WriteString(DevFundEst.ToString(culture));
                w.WriteEndElement();
            }

            // The groups are written when this quote holds more entries than the baseline's list.
            // For example, a baseline count of 0 and two groups here gives two
            // `AssociatedProductGroup` children. Equal or smaller counts are skipped unless empty
            // fields are forced.
            if (SerializeEmptyFields || this.AssociatedProductGroups.Count > oRaw.AssociatedProductGroups.Count)
            {
                w.WriteStartElement("AssociatedProductGroups");
                foreach (var group in this.AssociatedProductGroups)
                {
                    w.WriteStartElement("AssociatedProductGroup");
                    w.WriteString(group);
                    w.WriteEndElement();
                }
                w.WriteEndElement();
            }

            // Base product groups use the same count-based rule as the associated groups above.
            if (SerializeEmptyFields || this.BaseProductGroups.Count > oRaw.BaseProductGroups.Count)
            {
                w.WriteStartElement("BaseProductGroups");
                foreach (var group in this.BaseProductGroups)
                {
                    w.WriteStartElement("BaseProductGroup");
                    w.WriteString(group);
                    w.WriteEndElement();
                }
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || this.QuoteShell != oRaw.QuoteShell)
            {
                w.WriteStartElement("QuoteShell");
                w.WriteString(QuoteShell.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || this.NumberOfTimesOrdered != oRaw.NumberOfTimesOrdered)
            {
                w.WriteStartElement("NumberOfTimesOrdered");
                w.WriteString(this.NumberOfTimesOrdered.ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || this.WebContainerType != oRaw.WebContainerType)
            {
                w.WriteStartElement("WebContainerType");
                w.WriteString(Convert.ToInt32(this.WebContainerType).ToString());
                w.WriteEndElement();
            }

            if (SerializeEmptyFields || this.POOrderRoutingID != oRaw.POOrderRoutingID)
            {
                w.WriteStartElement("POOrderRoutingID");
                w.WriteString(this.POOrderRoutingID.ToString());
                w.WriteEndElement();
            }
            // The effective date is written only when it has a value, and `.Value` is read only
            // after that null test.
            if (this.EffectiveDate != null)
            {
                w.WriteStartElement("QuoteEffectiveDate");
                w.WriteString(this.EffectiveDate.Value.ToString("yyyy-MM-dd", culture));
                w.WriteEndElement();
            }
            if (SerializeEmptyFields || oRaw.m_bIsEffectiveDateOverridden != this.m_bIsEffectiveDateOverridden)
            {
                w.WriteStartElement("QuoteEffectiveDateOverridden");
                w.WriteString(this.m_bIsEffectiveDateOverridden.ToString());
                w.WriteEndElement();
            }

            // The hash version written here is the same value used above to generate the line item
            // master hash codes.
            if (SerializeEmptyFields || this.HashCodeTypeVersion != oRaw.HashCodeTypeVersion)
            {
                w.WriteStartElement("HashCodeTypeVersion");
                w.WriteString(Convert.ToInt32(this.HashCodeTypeVersion).ToString());
                w.WriteEndElement();
            }
            
            // This closes the `quote` root. The flush and close push all buffered output into `sb`
            // before its text is read.
            w.WriteEndElement();
            w.Flush();
            w.Close();

            // The complete XML document text accumulated in the builder.
            return sb.ToString();
        }
    }
}
