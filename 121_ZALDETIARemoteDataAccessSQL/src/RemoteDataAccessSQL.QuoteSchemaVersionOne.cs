/*
 * Loads one quote's header from SQL Server into a clsQuotation. A single parameterised query reads
 * the Quotes table, left-joined to QuoteNotes and Clients, and each non-NULL column is copied onto
 * the quotation; a NULL column mostly leaves the property as it was. After the reader closes, the
 * same connection is reused for helper loads: extra quote fields, parent and child quotes, setup
 * charges, warranty info, managed accessories and product groups. Two more lookups run only when
 * there is a price book or a two-step company. The caller supplies an open connection and a
 * quotation whose QuotationID is already set. The method returns true only when the header query
 * returned a row, but the follow-up loads run either way.
 */
using System;
using System.Collections;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IDataAccess;

namespace ZALDETIA.RemoteDataAccessSQL
{
	public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
	{
        /// <summary>
        /// Fills oQD in place and returns whether a Quotes row matched oQD.QuotationID. pplusConn
        /// is used as given and never opened here, so it must already be open. Most columns are
        /// copied only when non-NULL, so a value already on oQD survives a NULL column. ShipDate
        /// and WasCertified are reset instead.
        /// </summary>
        private bool LoadQuoteSchemaVersionOne(clsQuotation oQD, System.Data.SqlClient.SqlConnection pplusConn)
		{
			string strSQL;
			// Stays false unless the reader yields a row. A missing quote therefore returns false,
			// while oQD still gets an empty header object and all the follow-up loads.
			bool bRtn = false;
			// Collects field1 through field10 as strings. It is created once, before the read
			// loop, so each row read appends another ten entries.
			ArrayList ExtraField = new ArrayList();
		    string Fld;
		    // One tag object serves the whole method. Each row overwrites its gUserID and assigns
		    // the same object to oQD.PIT.
		    PersonalInfoTag PIT = new PersonalInfoTag();

			// Columns that exist in Quotes and in a joined table are written as Quotes.X so the
			// names are not ambiguous. The Clients integration ids are aliased so they don't
			// collide with the quote's own IntegrationID and IntegrationID2 in the result. Adding
			// a property read below means adding its column to this list.
			strSQL = "Select Quotes.QuoteID, UserID, SkipCreditHold, Rush, Hold, Quotes.ClientID, Note," + 
				" PONumber, CPRNumber, CustomerDeliveryDate, DealerPONumber, Quotes.IntegrationID, JobSiteID, ReadOnly, " +
				" TrackingNumber, CreationDate, TotalSalesTax, TotalFreightCharges, HasNoManufacturerLines, " +
				" DepositRequired, DepositReceived, Preferences, ErrorStatus, " +
				" ErrorStatusMessage, FlagStatus, FlagMessage, LastServerUpdate, ExpirationDate, " +
				" OrderAcknowledgementDate, SendOrderAcknowledgement, OrderAcknowledgementType, " +
				" field1, field2, field3, field4, field5, field6, field7, field8, field9, field10, " +
				" Contact, QuoteNumber, ProjectName, QuoteName, QuoteHeader, AdditionalFields, " +
				" QuoteLocation, Quotes.Status, LastChangedBy, DateRequested, ShipDate, FirstOrderDate, " +
				" QuoteHeaderFieldsChanged, OrderDate, Certification, OrderAck, Quotes.MarkupType, QuoteType, ChildType, " +
				" ShippingZoneID, Quotes.DropNumber, LoadDate, CompletionDate, TwoStepCompanyID, ShippingMethodID, " +
				" PayTermsCode, SalesRepCode, FOB, TotalDealerSH, TotalDealerH, TotalDealerMisc, TotalDealerTax, " +
				" TotalDealerTax2, TotalDealerSHOverRide, TotalDealerHOverRide, TotalDealerMiscOverRide, TotalDealerTaxOverRide, " +
				" TotalDealerTax2OverRide, WasCertified, Quotes.ClientTaxCodeID, CustomerPaymentTermsID, WasBooked, NextItemID, Forecast, ContractDate, BookDate, Opportunity, WindowStore, " +
				" DiscountPercent, DiscountAmount, PaymentDiscountPercent, PaymentDiscountAmount, TaxRatePercent, TaxRateAmount, StartedAsPO, eventid, " +
				" POOrderRoutingID, SpecialRoutingCharge, ShipFullOrder, PackedforExport, POStatus, PrefinishSelected, PrefinishDefaulted, PriceAdjustmentPct, " +
				" CustomerTaxCodeID, PriceProtectionDate, PriceProtection, Quotes.ContactName, HasLinesThatHaveNotBeenOrdered, ParentClientID, NewQuoteQuestionValues, Token " +
				" ,RestockPct, CreditRGA, CreditInternal, CreditPriorYear, CreditMemoNumber, CreditComments, CreditCashDiscountPct, InvoiceID, CreditDiffAmt1, CreditDiffAmt2, CreditDiffAmt3 " +
				" ,SpecialOrderEngineerOnOrder, SpecialOrderAssignedToUserID, EngineeringDate,FirstSentToEngineeringDate, SourceQuoteID  " +
				" ,IsInvoiced, NextChildNumber, AuthorizationNumber, ShipHash, RevisionNumber, PromotionID, ChangeOrderNumber, QuoteHeaderExpandableField, PriceBookID, QuoteTemplateID, QuoteHeaderExpandableBitField, QuoteHeaderExpandableDateField   " +
				" ,OrderDateTime,ContactID, SpecialOrderOwnerUserID " +
				" , Quotes.IntegrationID2, Quotes.IntegrationIDINT, Quotes.IntegrationIDINT2 " +
				" , SiteMeasurementStatus, SiteMeasurementDate, Clients.IntegrationID As ClientIntegrationID, Clients.IntegrationID2 As ClientIntegrationID2" +
				" , QuoteVerificationStatus, QuoteVerificationCompletedUserID, QuoteVerificationStatusModifiedUserID, ForceQuoteVerification, Quotes.PreServerProcessingStatus, Quotes.EarliestLRD, Quotes.ConstructionType, Quotes.ConstructionSubType, Quotes.CurrencyID" +
				" , LastQuoteHeaderChange, TotalSurtax" +
				" , WorkflowQueueStatus, WorkflowQueueLastChangedDate, Quotes.ServiceType " +
				" , PKCustomSetupChargeRemoved" +
				" , AllLinesPastLRD" +
				" , Custom1Tiny, Custom2Tiny, Custom3Tiny, Custom4Tiny, Custom5Tiny, Custom6Tiny" +
				" , TemplateInfo" +
				" , IsAlternateQuote, HasChildQuotes" +
				" , ClientDisclaimerID" +
				" , RetentionBillDate" +
				" , ShippingBranchID" +
				" , TeamMember" +
				" , Canceled"+
				" from Quotes " +
				" left outer join QuoteNotes on QuoteNotes.quoteid = quotes.quoteid LEFT OUTER JOIN Clients on Quotes.clientID = Clients.clientID";

			// The quote id goes in as a parameter, not as concatenated text. Because both joins
			// are outer joins, a quote with no note row or no client still returns its row, with
			// those columns NULL.
			strSQL += " where quotes.Quoteid = @QuoteID";

            // The command and the reader are both disposed by their using blocks before any of the
            // helper loads at the end of the method run.
            using (System.Data.SqlClient.SqlCommand cmd = new System.Data.SqlClient.SqlCommand(strSQL, pplusConn))
            {
                // Uses the class-wide CommandTimeOut value for this query.
                cmd.CommandTimeout = CommandTimeOut;
                cmd.CommandType = System.Data.CommandType.Text;
                // AddWithValue infers the SQL parameter type from the runtime type of
                // oQD.QuotationID.
                cmd.Parameters.AddWithValue("@QuoteID", oQD.QuotationID);
                // ExecuteReader requires pplusConn to be open already; the reader holds the
                // connection until this block ends.
                using (System.Data.SqlClient.SqlDataReader myDR = cmd.ExecuteReader())
                {
                    // The header object is created before any row is read, so oQD.QuoteHeader is
                    // non-null even when no row matches. Its QuoteHeaderXML is filled only when
                    // the column has a value.
                    oQD.QuoteHeader = new clsQuoteHeader();
                    // The WHERE clause targets one quote, but every row the joins return passes
                    // through this block. Later rows overwrite the scalar values set by earlier
                    // ones.
                    while (myDR.Read())
                    {
                        // UserID is unboxed without a DBNull check, so the column must hold a
                        // uniqueidentifier. A NULL here would make the cast throw
                        // InvalidCastException.
                        PIT.gUserID = (Guid)myDR["UserID"];

                        oQD.PIT = PIT;

                        // Each block below follows one pattern: a NULL column leaves the matching
                        // property as it was, and a non-NULL one is converted and assigned.
                        if (myDR["ErrorStatus"] != System.DBNull.Value)
                        {
                            // The value is unboxed exactly as int and then cast to the enum. An
                            // int with no named member still converts; it just has no name.
                            oQD.QuoteError = (QuoteErrors)(int)myDR["ErrorStatus"];
                        }
                        if (myDR["ErrorStatusMessage"] != System.DBNull.Value)
                        {
                            oQD.QuoteErrorMessage = (string)myDR["ErrorStatusMessage"];
                        }
                        if (myDR["IsAlternateQuote"] != System.DBNull.Value)
                        {
                            // Convert.ToBoolean accepts a bit value or any numeric type and treats
                            // non-zero as true, so this works whatever integer width the column
                            // has.
                            oQD.IsAlternateQuote = Convert.ToBoolean(myDR["IsAlternateQuote"]);
                        }
                        if (myDR["ClientTaxCodeID"] != System.DBNull.Value)
                        {
                            // ClientTaxCodeID is selected as Quotes.ClientTaxCodeID, but the
                            // result column is named ClientTaxCodeID, which is what the reader
                            // looks up.
                            oQD.ClientTaxCodeID = (int)myDR["ClientTaxCodeID"];
                        }
                        if (myDR["TeamMember"] != System.DBNull.Value)
                        {
                            oQD.TeamMember = (string)myDR["TeamMember"];
                        }
                        if (myDR["EventID"] != System.DBNull.Value)
                        {
                            // The SELECT names this column eventid. SqlDataReader's name lookup
                            // falls back to a case-insensitive match, so EventID still finds it.
                            oQD.EventID = (int)myDR["EventID"];
                        }
                        if (myDR["CustomerPaymentTermsID"] != System.DBNull.Value)
                        {
                            oQD.CustomerPaymentTermsID = (int)myDR["CustomerPaymentTermsID"];
                        }
                        if (myDR["FlagStatus"] != System.DBNull.Value)
                        {
                            oQD.QuoteFlag = (QuoteFlags)(int)myDR["FlagStatus"];
                        }
                        if (myDR["FlagMessage"] != System.DBNull.Value)
                        {
                            oQD.QuoteFlagMessage = (string)myDR["FlagMessage"];
                        }
                        // rush and Rush address the same column because the reader's name lookup
                        // falls back to a case-insensitive search.
                        if (myDR["rush"] != System.DBNull.Value)
                        {
                            // The value is unboxed as int first, so Rush must come back as an int
                            // column. 0 gives false and any other value, for example 2, gives
                            // true.
                            oQD.Rush = Convert.ToBoolean((int)myDR["Rush"]);
                        }
                        if (myDR["Hold"] != System.DBNull.Value)
                        {
                            oQD.Hold = Convert.ToBoolean(myDR["Hold"]);
                        }
                        if (myDR["SkipCreditHold"] != System.DBNull.Value)
                        {
                            // Like Rush, SkipCreditHold is unboxed as int before the boolean
                            // conversion, so a bit-typed column would fail the unbox.
                            oQD.SkipCreditHold = Convert.ToBoolean((int)myDR["SkipCreditHold"]);
                        }
                        if (myDR["Custom1Tiny"] != System.DBNull.Value)
                        {
                            // Each CustomNTiny column is unboxed straight to byte, so it must
                            // arrive as tinyint. A wider integer type would fail the unbox.
                            oQD.Custom1Tiny = (byte)myDR["Custom1Tiny"];
                        }
                        if (myDR["Custom2Tiny"] != System.DBNull.Value)
                        {
                            oQD.Custom2Tiny = (byte)myDR["Custom2Tiny"];
                        }
                        if (myDR["Custom3Tiny"] != System.DBNull.Value)
                        {
                            oQD.Custom3Tiny = (byte)myDR["Custom3Tiny"];
                        }
                        if (myDR["Custom4Tiny"] != System.DBNull.Value)
                        {
                            oQD.Custom4Tiny = (byte)myDR["Custom4Tiny"];
                        }
                        if (myDR["Custom5Tiny"] != System.DBNull.Value)
                        {
                            oQD.Custom5Tiny = (byte)myDR["Custom5Tiny"];
                        }
                        if (myDR["Custom6Tiny"] != System.DBNull.Value)
                        {
                            oQD.Custom6Tiny = (byte)myDR["Custom6Tiny"];
                        }
                        if (myDR["LastServerUpdate"] != System.DBNull.Value)
                        {
                            // Direct (DateTime) unboxes like this one need a date-typed column.
                            // Convert.ToDateTime, used further down, also accepts text.
                            oQD.LastServerUpdate = (System.DateTime)myDR["LastServerUpdate"];
                        }
                        if (myDR["MarkupType"] != System.DBNull.Value)
                        {
                            // The value is unboxed directly into the enum. The runtime allows this
                            // only when the boxed value's type matches the enum's underlying type,
                            // so the column type must match MarkupTypes.
                            oQD.MarkupType = (MarkupTypes)myDR["MarkupType"];
                        }
                        if (myDR["ReadOnly"] != System.DBNull.Value)
                        {
                            oQD.ReadOnly = Convert.ToBoolean(myDR["ReadOnly"]);
                        }
                        if (myDR["QuoteType"] != System.DBNull.Value)
                        {
                            oQD.QuoteType = (QuoteTypes)myDR["QuoteType"];
                        }
                        if (myDR["ChildType"] != System.DBNull.Value)
                        {
                            oQD.ChildType = (ChildQuoteTypes)myDR["ChildType"];
                        }
                        if (myDR["TwoStepCompanyID"] != System.DBNull.Value)
                        {
                            // uniqueidentifier columns unbox straight to Guid. The markup price
                            // type lookup after the reader closes depends on this value not being
                            // Guid.Empty.
                            oQD.TwoStepCompanyID = (Guid)myDR["TwoStepCompanyID"];
                        }
                        if (myDR["ShippingMethodID"] != System.DBNull.Value)
                        {
                            oQD.ShippingMethodID = (System.Guid)myDR["ShippingMethodID"];
                        }
                        if (myDR["PayTermsCode"] != System.DBNull.Value)
                        {
                            oQD.PayTermsCode = (string)myDR["PayTermsCode"];
                        }
                        if (myDR["SalesRepCode"] != System.DBNull.Value)
                        {
                            oQD.SalesRepCode = (string)myDR["SalesRepCode"];
                        }
                        if (myDR["FOB"] != System.DBNull.Value)
                        {
                            // The int is cast to the FOB enum; the property and the enum share the
                            // name FOB.
                            oQD.FOB = (FOB)(int)myDR["FOB"];
                        }
                        if (myDR["DepositRequired"] != System.DBNull.Value)
                        {
                            oQD.DepositRequired = Convert.ToBoolean(myDR["DepositRequired"]);
                        }
                        if (myDR["DepositReceived"] != System.DBNull.Value)
                        {
                            oQD.DepositReceived = Convert.ToBoolean(myDR["DepositReceived"]);
                        }
                        if (myDR["Preferences"] != System.DBNull.Value)
                        {
                            oQD.Preferences = (string)myDR["Preferences"];
                        }
                        if (myDR["OrderAcknowledgementDate"] != System.DBNull.Value)
                        {
                            // The order acknowledgement date, flag and type are read
                            // independently, so any of them can be set while the others remain
                            // unchanged.
                            oQD.OrderAcknowledgementDate = (DateTime)myDR["OrderAcknowledgementDate"];
                        }
                        if (myDR["SendOrderAcknowledgement"] != System.DBNull.Value)
                        {
                            // SendOrderAcknowledgement must arrive as int because of the unbox;
                            // non-zero becomes true.
                            oQD.SendOrderAcknowledgement = Convert.ToBoolean((int)myDR["SendOrderAcknowledgement"]);
                        }
                        if (myDR["OrderAcknowledgementType"] != System.DBNull.Value)
                        {
                            oQD.OrderAcknowledgementType = (OrderAcknowledgementTypes)(int)myDR["OrderAcknowledgementType"];
                        }
                        if (myDR["ClientID"] != System.DBNull.Value)
                        {
                            // This value comes from Quotes.ClientID, which the SELECT qualifies;
                            // the result column is still named ClientID.
                            oQD.ClientID = (System.Guid)myDR["ClientID"];
                        }
                        if (myDR["QuoteNumber"] != System.DBNull.Value)
                        {
                            // Here and below, column names differ from property names: QuoteNumber
                            // feeds UserQuoteNumber and QuoteName feeds QuotationName.
                            oQD.UserQuoteNumber = (string)myDR["QuoteNumber"];
                        }
                        if (myDR["ProjectName"] != System.DBNull.Value)
                        {
                            oQD.ProjectName = (string)myDR["ProjectName"];
                        }
                        if (myDR["QuoteName"] != System.DBNull.Value)
                        {
                            oQD.QuotationName = (string)myDR["QuoteName"];
                        }

                        // The next two money columns are unboxed as decimal and then narrowed to
                        // double. The column must return a decimal-mapped SQL type, and the double
                        // keeps only about 15 to 17 significant digits.
                        if (myDR["TotalSalesTax"] != System.DBNull.Value)
                        {
                            oQD.TotalSalesTax = (double)(decimal)myDR["TotalSalesTax"];
                        }
                        if (myDR["TotalFreightCharges"] != System.DBNull.Value)
                        {
                            oQD.TotalFreightCharges = (double)(decimal)myDR["TotalFreightCharges"];
                        }
                        if (myDR["QuoteHeader"] != System.DBNull.Value)
                        {
                            // Stored as raw text on the header object created before the loop.
                            oQD.QuoteHeader.QuoteHeaderXML = (string)myDR["QuoteHeader"];
                        }
                        if (myDR["CreationDate"] != System.DBNull.Value)
                        {
                            // CreationDate, OrderDate and FirstOrderDate all use direct unboxing,
                            // so each column must be a date type.
                            oQD.CreationDate = (DateTime)myDR["CreationDate"];
                        }

                        if (myDR["OrderDate"] != System.DBNull.Value)
                        {
                            oQD.OrderDate = (DateTime)myDR["OrderDate"];
                        }
                        if (myDR["FirstOrderDate"] != System.DBNull.Value)
                        {
                            oQD.FirstOrderDate = (DateTime)myDR["FirstOrderDate"];
                        }
                        if (myDR["POStatus"] != System.DBNull.Value)
                        {
                            oQD.POStatusCode = (int)myDR["POStatus"];
                        }

                        // QuoteHeaderFieldsChanged is unboxed as int, so non-zero means true and
                        // the column cannot be bit-typed.
                        if (myDR["QuoteHeaderFieldsChanged"] != System.DBNull.Value)
                        {
                            oQD.QuoteHeaderFieldsChanged = Convert.ToBoolean((int)myDR["QuoteHeaderFieldsChanged"]);
                        }
                        if (myDR["DateRequested"] != System.DBNull.Value)
                        {
                            // The sentinel is noon on the first day SQL Server's datetime type can
                            // hold. A stored date equal to it is turned back into
                            // DateTime.MinValue, which that column type cannot store.
                            System.DateTime TestLegacyDate = new DateTime(1753, 1, 1, 12, 0, 0, 0);
                            oQD.DateRequested = (DateTime)myDR["DateRequested"];
                            // Only an exact match, including the 12:00 time, is translated. The
                            // same day at any other time is kept as read.
                            if (oQD.DateRequested == TestLegacyDate)
                            {
                                oQD.DateRequested = DateTime.MinValue;
                            }
                        }
                        // Unlike most columns, a NULL ShipDate resets the property to
                        // DateTime.MinValue instead of keeping the earlier value.
                        if (myDR["ShipDate"] != System.DBNull.Value)
                        {
                            oQD.ShipDate = (DateTime)myDR["ShipDate"];
                        }
                        else
                        {
                            oQD.ShipDate = DateTime.MinValue;
                        }
                        if (myDR["ShippingZoneID"] != System.DBNull.Value)
                        {
                            oQD.ShippingZoneID = (System.Guid)myDR["ShippingZoneID"];
                        }
                        if (myDR["DropNumber"] != System.DBNull.Value)
                        {
                            // The value is read from Quotes.DropNumber under its unqualified
                            // result name.
                            oQD.DropNumber = (string)myDR["DropNumber"];
                        }
                        if (myDR["LoadDate"] != System.DBNull.Value)
                        {
                            // LoadDate and CompletionDate are unboxed directly and stay unchanged
                            // when NULL, unlike ShipDate above.
                            oQD.LoadDate = (DateTime)myDR["LoadDate"];
                        }
                        if (myDR["CompletionDate"] != System.DBNull.Value)
                        {
                            oQD.CompletionDate = (DateTime)myDR["CompletionDate"];
                        }
                        if (myDR["Certification"] != System.DBNull.Value)
                        {
                            // Certification and OrderAck hold text that is stored as
                            // XMLCertificate and XMLAcknowledgement.
                            oQD.XMLCertificate = (string)myDR["Certification"];
                        }
                        if (myDR["OrderAck"] != System.DBNull.Value)
                        {
                            oQD.XMLAcknowledgement = (string)myDR["OrderAck"];
                        }
                        if (myDR["AdditionalFields"] != System.DBNull.Value)
                        {
                            oQD.AdditionalFields = (string)myDR["AdditionalFields"];
                        }
                        if (myDR["Contact"] != System.DBNull.Value)
                        {
                            // A fresh ClientsStruct replaces any existing clientinfo and is
                            // rebuilt from the serialized text in Contact. When Contact is NULL,
                            // clientinfo keeps whatever it had.
                            oQD.clientinfo = new ZALDETIA.CommonLibrary.ClientsStruct();
                            oQD.clientinfo.LoadSerialization((string)myDR["Contact"]);
                        }
                        if (myDR["WindowStore"] != System.DBNull.Value)
                        {
                            // Preset to -1 so that if the conversion throws, the empty catch
                            // leaves -1. For example, a text value such as abc makes
                            // Convert.ToInt32 throw FormatException, and WindowStore ends at -1.
                            oQD.WindowStore = -1;
                            try
                            {
                                oQD.WindowStore = System.Convert.ToInt32(myDR["WindowStore"]);
                            }
                            catch
                            {
                            }
                        }
                        if (myDR["HasNoManufacturerLines"] != System.DBNull.Value)
                        {
                            // HasNoManufacturerLines and the two prefinish flags go through
                            // Convert.ToBoolean, so bit or integer columns both work.
                            oQD.HasNoManufacturerLines = System.Convert.ToBoolean(myDR["HasNoManufacturerLines"]);
                        }
                        if (myDR["PrefinishSelected"] != System.DBNull.Value)
                        {
                            oQD.PrefinishSelected = System.Convert.ToBoolean(myDR["PrefinishSelected"]);
                        }
                        if (myDR["PrefinishDefaulted"] != System.DBNull.Value)
                        {
                            oQD.PrefinishDefaulted = System.Convert.ToBoolean(myDR["PrefinishDefaulted"]);
                        }

                        // PONumber, CPRNumber and DealerPONumber are unboxed as string, so they
                        // must be text columns.
                        if (myDR["PONumber"] != System.DBNull.Value)
                        {
                            oQD.PONumber = (string)myDR["PONumber"];
                        }
                        if (myDR["CPRNumber"] != System.DBNull.Value)
                        {
                            oQD.CPRNumber = (string)myDR["CPRNumber"];
                        }
                        if (myDR["CustomerDeliveryDate"] != System.DBNull.Value)
                        {
                            oQD.CustomerDeliveryDate = (DateTime)myDR["CustomerDeliveryDate"];
                        }
                        if (myDR["DealerPONumber"] != System.DBNull.Value)
                        {
                            oQD.DealerPONumber = (string)myDR["DealerPONumber"];
                        }
                        if (myDR["IntegrationID"] != System.DBNull.Value)
                        {
                            // Convert.ToString accepts whatever type the quote's IntegrationID
                            // column holds. The client's IntegrationID is read separately under
                            // its alias.
                            oQD.IntegrationID = Convert.ToString(myDR["IntegrationID"]);
                        }
                        if (myDR["IntegrationID2"] != System.DBNull.Value)
                        {
                            oQD.IntegrationID2 = Convert.ToString(myDR["IntegrationID2"]);
                        }
                        // IntegrationID2, IntegrationIDINT and IntegrationIDINT2 are in the
                        // SELECT list; the reader throws IndexOutOfRangeException for a column
                        // name it does not return, so these lookups depend on the column list
                        // above.
                        if (myDR["IntegrationIDINT"] != System.DBNull.Value)
                        {
                            // Convert.ToInt64 accepts int or bigint columns, so either width loads
                            // into a long.
                            oQD.IntegrationIDINT = Convert.ToInt64(myDR["IntegrationIDINT"]);
                        }
                        if (myDR["IntegrationIDINT2"] != System.DBNull.Value)
                        {
                            oQD.IntegrationIDINT2 = Convert.ToInt64(myDR["IntegrationIDINT2"]);
                        }
                        if (myDR["JobSiteID"] != System.DBNull.Value)
                        {
                            oQD.JobSiteID = (System.Guid)myDR["JobSiteID"];
                        }
                        if (myDR["TrackingNumber"] != System.DBNull.Value)
                        {
                            oQD.TrackingNumber = (string)myDR["TrackingNumber"];
                        }
                        if (myDR["ExpirationDate"] != System.DBNull.Value)
                        {
                            // Convert.ToDateTime is used here instead of an unbox, so a date value
                            // or a date string is accepted.
                            oQD.ExpirationDate = Convert.ToDateTime(myDR["ExpirationDate"]);
                        }
                        if (myDR["RevisionNumber"] != System.DBNull.Value)
                        {
                            // RevisionNumber, ChangeOrderNumber and PromotionID go through
                            // Convert.ToInt32, so smaller integer column types load too.
                            oQD.RevisionNumber = Convert.ToInt32(myDR["RevisionNumber"]);
                        }
                        if (myDR["ChangeOrderNumber"] != System.DBNull.Value)
                        {
                            oQD.ChangeOrderNumber = Convert.ToInt32(myDR["ChangeOrderNumber"]);
                        }
                        if (myDR["PromotionID"] != System.DBNull.Value)
                        {
                            oQD.PromotionID = Convert.ToInt32(myDR["PromotionID"]);
                        }
                        if (myDR["TotalDealerSH"] != System.DBNull.Value)
                        {
                            oQD.TotalDealerSH = Convert.ToDouble(myDR["TotalDealerSH"]);
                        }
                        if (myDR["TotalDealerH"] != System.DBNull.Value)
                        {
                            oQD.TotalDealerH = Convert.ToDouble(myDR["TotalDealerH"]);
                        }
                        if (myDR["TotalDealerMisc"] != System.DBNull.Value)
                        {
                            oQD.TotalDealerMisc = Convert.ToDouble(myDR["TotalDealerMisc"]);
                        }
                        if (myDR["TotalDealerTax"] != System.DBNull.Value)
                        {
                            // The TotalDealerTax column maps to TotalDealerTax1; its override flag
                            // is mapped the same way further down.
                            oQD.TotalDealerTax1 = Convert.ToDouble(myDR["TotalDealerTax"]);
                        }
                        if (myDR["TotalDealerTax2"] != System.DBNull.Value)
                        {
                            oQD.TotalDealerTax2 = Convert.ToDouble(myDR["TotalDealerTax2"]);
                        }

                        // The override flags use Convert.ToBoolean, so bit or integer columns
                        // work, with non-zero meaning true.
                        if (myDR["TotalDealerSHOverRide"] != System.DBNull.Value)
                        {
                            oQD.TotalDealerSHOverRide = Convert.ToBoolean(myDR["TotalDealerSHOverRide"]);
                        }
                        if (myDR["TotalDealerMiscOverRide"] != System.DBNull.Value)
                        {
                            oQD.TotalDealerMiscOverRide = Convert.ToBoolean(myDR["TotalDealerMiscOverRide"]);
                        }
                        if (myDR["TotalDealerTaxOverRide"] != System.DBNull.Value)
                        {
                            oQD.TotalDealerTax1OverRide = Convert.ToBoolean(myDR["TotalDealerTaxOverRide"]);
                        }
                        if (myDR["TotalDealerHOverRide"] != System.DBNull.Value)
                        {
                            oQD.TotalDealerHOverRide = Convert.ToBoolean(myDR["TotalDealerHOverRide"]);
                        }
                        if (myDR["TotalDealerTax2OverRide"] != System.DBNull.Value)
                        {
                            oQD.TotalDealerTax2OverRide = Convert.ToBoolean(myDR["TotalDealerTax2OverRide"]);
                        }
                        // Runs i from 1 to 10, reading field1 through field10. A NULL becomes an
                        // empty string so every slot is filled and positions stay aligned: index 0
                        // holds field1 and index 9 holds field10.
                        for (int i = 1; i < 11; i++)
                        {
                            if (myDR["field" + i.ToString()] != System.DBNull.Value)
                            {
                                Fld = (string)myDR["field" + i.ToString()];
                            }
                            else
                            {
                                Fld = "";
                            }
                            ExtraField.Add(Fld);
                        }
                        // The property receives the list itself, so it holds every entry appended
                        // across all rows read.
                        oQD.ExtraFields = ExtraField;
                        if (myDR["QuoteLocation"] != System.DBNull.Value)
                        {
                            // Direct unbox into QuoteLocations, so the column type must match that
                            // enum's underlying type.
                            oQD.Location = (ZALDETIA.CommonLibrary.Quotation.QuoteLocations)myDR["QuoteLocation"];
                        }
                        // Status and PreServerProcessingStatus have no DBNull check. Each row must
                        // carry values in both, since a NULL cannot be unboxed to QuoteStatus.
                        // Both columns use the same enum.
                        oQD.Status = (QuoteStatus)myDR["status"];
                        oQD.PreServerProcessingStatus = (QuoteStatus)myDR["preserverprocessingstatus"];
                        if (myDR["WasCertified"] != DBNull.Value)
                        {
                            // WasCertified must arrive as int. Like ShipDate, it is reset (to 0)
                            // on NULL rather than keeping an earlier value.
                            oQD.WasCertified = (int)myDR["WasCertified"];
                        }
                        else
                        {
                            oQD.WasCertified = 0;
                        }
                        if (myDR["NextItemID"] != System.DBNull.Value)
                        {
                            // NextItemID must arrive as int because of the direct unbox.
                            // NextChildNumber below goes through Convert.ToInt32 and accepts other
                            // numeric types.
                            oQD.NextItemID = (int)myDR["NextItemID"];
                        }
                        if (myDR["NextChildNumber"] != System.DBNull.Value)
                        {
                            oQD.NextChildNumber = Convert.ToInt32(myDR["NextChildNumber"]);
                        }
                        if (myDR["AuthorizationNumber"] != System.DBNull.Value)
                        {
                            // AuthorizationNumber is taken through ToString, so any column type
                            // yields text.
                            oQD.AuthorizationNumber = myDR["AuthorizationNumber"].ToString();
                        }

                        if (myDR["QuoteHeaderExpandableField"] != System.DBNull.Value)
                        {
                            oQD.QuoteHeaderExpandableField = (int) myDR["QuoteHeaderExpandableField"];
                        }
                        if (myDR["QuoteHeaderExpandableDateField"] != System.DBNull.Value)
                        {
                            // The value is turned into text and parsed back with DateTime.Parse,
                            // both using the current culture. The default text form drops
                            // fractional seconds, so a time of 10:15:30.250 comes back as
                            // 10:15:30.
                            oQD.QuoteHeaderExpandableDateField = DateTime.Parse(myDR["QuoteHeaderExpandableDateField"].ToString());
                        }
                        if (myDR["QuoteHeaderExpandableBitField"] != System.DBNull.Value)
                        {
                            oQD.QuoteHeaderExpandableBitField = Convert.ToBoolean(myDR["QuoteHeaderExpandableBitField"]);
                        }
                        
                        if (myDR["PriceBookID"] != System.DBNull.Value)
                        {
                            // The PriceBookID column lands in PriceBook. A value of 0 skips the
                            // backend name lookup after the reader closes.
                            oQD.PriceBook = (int) myDR["PriceBookID"];
                        }
                        if (myDR["QuoteTemplateID"] != System.DBNull.Value)
                        {
                            // QuoteTemplateID and ClientDisclaimerID further down are unboxed as
                            // int.
                            oQD.QuoteTemplateID = (int)myDR["QuoteTemplateID"];
                        }
                        if (myDR["Note"] != System.DBNull.Value)
                        {
                            // Note comes from the left-joined QuoteNotes table as compressed bytes
                            // and is expanded with Zip.UnZipData. A quote with no note row leaves
                            // Notes unchanged.
                            oQD.Notes = ZALDETIA.CommonLibrary.Zip.UnZipData((byte[])myDR["Note"]);
                        }
                        if (myDR["ShipHash"] != System.DBNull.Value)
                        {
                            oQD.ShipHash = myDR["ShipHash"].ToString();
                        }
                        if (myDR["WasBooked"] != System.DBNull.Value)
                        {
                            oQD.WasBooked = Convert.ToBoolean(myDR["WasBooked"]);
                        }
                        if (myDR["Forecast"] != System.DBNull.Value)
                        {
                            oQD.Forecast = Convert.ToBoolean(myDR["Forecast"]);
                        }
                        if (myDR["ContractDate"] != System.DBNull.Value)
                        {
                            // ContractDate and BookDate are unboxed directly, so they must be
                            // date-typed columns.
                            oQD.ContractDate = (System.DateTime)myDR["ContractDate"];
                        }
                        if (myDR["BookDate"] != System.DBNull.Value)
                        {
                            oQD.BookDate = (System.DateTime)myDR["BookDate"];
                        }
                        if (myDR["PaymentDiscountPercent"] != System.DBNull.Value)
                        {
                            // The value is parsed from its text form. ToString and double.Parse
                            // both follow the current culture, so a value like 2.5 survives the
                            // round trip even where the decimal separator is a comma.
                            oQD.PaymentDiscountPercent = double.Parse(myDR["PaymentDiscountPercent"].ToString());
                        }
                        if (myDR["PaymentDiscountAmount"] != System.DBNull.Value)
                        {
                            oQD.PaymentDiscountAmount = double.Parse(myDR["PaymentDiscountAmount"].ToString());
                        }
                        if (myDR["TaxRatePercent"] != System.DBNull.Value)
                        {
                            oQD.TaxRatePercent = double.Parse(myDR["TaxRatePercent"].ToString());
                        }
                        if (myDR["TaxRateAmount"] != System.DBNull.Value)
                        {
                            oQD.TaxRateAmount = double.Parse(myDR["TaxRateAmount"].ToString());
                        }
                        if (myDR["StartedAsPO"] != System.DBNull.Value)
                        {
                            oQD.StartedAsPO = Convert.ToBoolean(myDR["StartedAsPO"]);
                        }
                        if (myDR["POOrderRoutingID"] != System.DBNull.Value)
                        {
                            oQD.POOrderRoutingID = (int)myDR["POOrderRoutingID"];
                        }
                        if (myDR["SpecialRoutingCharge"] != System.DBNull.Value)
                        {
                            oQD.SpecialRoutingCharge = Convert.ToDouble(myDR["SpecialRoutingCharge"]);
                        }
                        if (myDR["ShipFullOrder"] != System.DBNull.Value)
                        {
                            oQD.ShipFullOrder = Convert.ToBoolean(myDR["ShipFullOrder"]);
                        }
                        if (myDR["PackedforExport"] != System.DBNull.Value)
                        {
                            oQD.PackedForExport = Convert.ToBoolean(myDR["PackedforExport"]);
                        }
                        if (myDR["ClientDisclaimerID"] != System.DBNull.Value)
                        {
                            oQD.ClientDisclaimerID = (int)myDR["ClientDisclaimerID"];
                        }
                        if (myDR["PriceAdjustmentPct"] != System.DBNull.Value)
                        {
                            // PriceAdjustmentPct is stored in PriceAdjustmentFactor as a float
                            // parsed from text, so it keeps only float precision, about 7
                            // significant digits.
                            oQD.PriceAdjustmentFactor = float.Parse(myDR["PriceAdjustmentPct"].ToString());
                        }
                        if (myDR["CustomerTaxCodeID"] != System.DBNull.Value)
                        {
                            // The value is parsed from text, so CustomerTaxCodeID may be any
                            // integer column whose value fits in int. A larger value throws
                            // OverflowException.
                            oQD.CustomerTaxCodeID = int.Parse( myDR["CustomerTaxCodeID"].ToString()); 
                        }
                        if (myDR["PriceProtectionDate"] != System.DBNull.Value)
                        {
                            // The same text round trip as QuoteHeaderExpandableDateField applies,
                            // so fractional seconds are dropped.
                            oQD.PriceProtectionDate = DateTime.Parse(myDR["PriceProtectionDate"].ToString());
                        }
                        if (myDR["PriceProtection"] != System.DBNull.Value)
                        {
                            oQD.PriceProtection = Convert.ToBoolean(myDR["PriceProtection"]);
                        }
                        if (myDR["ParentClientID"] != System.DBNull.Value)
                        {
                            oQD.ParentClientID = (Guid)myDR["ParentClientID"];
                        }
                        if (myDR["NewQuoteQuestionValues"] != System.DBNull.Value)
                        {
                            // Kept as the raw binary column, without the decompression applied to
                            // Note.
                            oQD.NewQuoteQuestionValuesNative = (byte[])myDR["NewQuoteQuestionValues"];
                        }
                        if (myDR["Token"] != System.DBNull.Value)
                        {
                            oQD.Token = (string)myDR["Token"];
                        }
                        if (myDR["RestockPct"] != System.DBNull.Value)
                        {
                            oQD.RestockPct = Convert.ToDouble(myDR["RestockPct"]);
                        }
                        if (myDR["CreditRGA"] != System.DBNull.Value)
                        {
                            oQD.CreditRGA = myDR["CreditRGA"].ToString();
                        }
                        if (myDR["CreditInternal"] != System.DBNull.Value)
                        {
                            oQD.CreditInternal = Convert.ToBoolean(myDR["CreditInternal"]);
                        }
                        if (myDR["CreditPriorYear"] != System.DBNull.Value)
                        {
                            oQD.CreditPriorYear = Convert.ToBoolean(myDR["CreditPriorYear"]);
                        }
                        if (myDR["CreditMemoNumber"] != System.DBNull.Value)
                        {
                            oQD.CreditMemoNumber = myDR["CreditMemoNumber"].ToString();
                        }
                        if (myDR["CreditComments"] != System.DBNull.Value)
                        {
                            oQD.CreditComments = myDR["CreditComments"].ToString();
                        }
                        if (myDR["CreditCashDiscountPct"] != System.DBNull.Value)
                        {
                            oQD.CreditCashDiscountPct = Convert.ToDouble(myDR["CreditCashDiscountPct"]);
                        }
                        if (myDR["InvoiceID"] != System.DBNull.Value)
                        {
                            oQD.InvoiceID = myDR["InvoiceID"].ToString();
                        }
                        if (myDR["IsInvoiced"] != System.DBNull.Value)
                        {
                            // Converted through text: a bit column's ToString gives True or False,
                            // which Convert.ToBoolean(string) parses.
                            oQD.IsInvoiced = Convert.ToBoolean(myDR["IsInvoiced"].ToString());
                        }
                        if (myDR["CreditDiffAmt1"] != System.DBNull.Value)
                        {
                            oQD.CreditDiffAmt1 = Convert.ToDouble(myDR["CreditDiffAmt1"]);
                        }
                        if (myDR["CreditDiffAmt2"] != System.DBNull.Value)
                        {
                            oQD.CreditDiffAmt2 = Convert.ToDouble(myDR["CreditDiffAmt2"]);
                        }
                        if (myDR["CreditDiffAmt3"] != System.DBNull.Value)
                        {
                            oQD.CreditDiffAmt3 = Convert.ToDouble(myDR["CreditDiffAmt3"]);
                        }
                        if (myDR["SpecialOrderEngineerOnOrder"] != System.DBNull.Value)
                        {
                            oQD.SpecialOrderEngineerOnOrder = Convert.ToBoolean(myDR["SpecialOrderEngineerOnOrder"]);
                        }
                        if (myDR["SpecialOrderAssignedToUserID"] != System.DBNull.Value)
                        {
                            oQD.SpecialOrderAssignedToUserID = (Guid)myDR["SpecialOrderAssignedToUserID"];
                        }
                        if (myDR["EngineeringDate"] != System.DBNull.Value)
                        {
                            // EngineeringDate, FirstSentToEngineeringDate and OrderDateTime use
                            // Convert.ToDateTime, so text dates are accepted as well as date
                            // columns.
                            oQD.EngineeringDate = Convert.ToDateTime(myDR["EngineeringDate"]);
                        }
                        if (myDR["SpecialOrderOwnerUserID"] != System.DBNull.Value)
                        {
                            oQD.SpecialOrderOwnerUserID = (Guid)myDR["SpecialOrderOwnerUserID"];
                        }
                        if (myDR["FirstSentToEngineeringDate"] != System.DBNull.Value)
                        {
                            oQD.FirstSentToEngineeringDate = Convert.ToDateTime(myDR["FirstSentToEngineeringDate"]);
                        }
                        if (myDR["OrderDateTime"] != System.DBNull.Value)
                        {
                            oQD.OrderDateTime = Convert.ToDateTime(myDR["OrderDateTime"]);
                        }
                        if (myDR["SourceQuoteID"] != System.DBNull.Value)
                        {
                            oQD.SourceQuoteID = (Guid)myDR["SourceQuoteID"];
                        }

                        if (myDR["SiteMeasurementDate"] != DBNull.Value)
                        {
                            oQD.SiteMeasurementDate = Convert.ToDateTime(myDR["SiteMeasurementDate"]);
                        }

                        if (myDR["SiteMeasurementStatus"] != DBNull.Value)
                        {
                            // Convert.ToInt32 before the enum cast lets the column be tinyint,
                            // smallint or int, unlike the direct enum unboxes earlier.
                            oQD.SiteMeasurementStatus = (SiteMeasurementStatuses) Convert.ToInt32(myDR["SiteMeasurementStatus"]);
                        }
                        if (myDR["ClientIntegrationID"] != System.DBNull.Value)
                        {
                            // ClientIntegrationID and ClientIntegrationID2 are the aliased Clients
                            // columns. Both are NULL when the quote has no matching client row.
                            oQD.ClientIntegrationID = myDR["ClientIntegrationID"].ToString();
                        }

                        if (myDR["ClientIntegrationID2"] != System.DBNull.Value)
                        {
                            oQD.ClientIntegrationID2 = myDR["ClientIntegrationID2"].ToString();
                        }

                        // field1 to field3 are read a second time here, into Lot, Block and Model.
                        // Field1 matches field1 through the reader's case-insensitive fallback,
                        // and these values also stay in ExtraFields.
                        if (myDR["Field1"] != System.DBNull.Value)
                        {
                            oQD.Lot = myDR["Field1"].ToString();
                        }

                        if (myDR["Field2"] != System.DBNull.Value)
                        {
                            oQD.Block = myDR["Field2"].ToString();
                        }

                        if (myDR["Field3"] != System.DBNull.Value)
                        {
                            oQD.Model = myDR["Field3"].ToString();
                        }

                        if (myDR["QuoteVerificationStatus"] != System.DBNull.Value)
                        {
                            // Convert.ToInt32 lets the verification status come from any integer
                            // column before the enum cast.
                            oQD.QuoteVerificationStatus = (QuoteVerificationStatuses) Convert.ToInt32(myDR["QuoteVerificationStatus"]);
                        }
                        if (myDR["QuoteVerificationCompletedUserID"] != System.DBNull.Value)
                        {
                            oQD.QuoteVerificationCompletedUserID = (Guid)myDR["QuoteVerificationCompletedUserID"];
                        }
                        if (myDR["QuoteVerificationStatusModifiedUserID"] != System.DBNull.Value)
                        {
                            oQD.QuoteVerificationStatusModifiedUserID = (Guid)myDR["QuoteVerificationStatusModifiedUserID"];
                        }
                        if (myDR["ForceQuoteVerification"] != System.DBNull.Value)
                        {
                            // The value goes through Convert.ToByte first, so it must fit 0 to 255
                            // (a bool also converts). Any non-zero byte, for example 1, becomes
                            // true.
                            oQD.ForceQuoteVerification = Convert.ToBoolean(Convert.ToByte(myDR["ForceQuoteVerification"]));
                        }
                        if (myDR["ConstructionType"] != System.DBNull.Value)
                        {
                            // ConstructionType is stored as BusinessSegment and
                            // ConstructionSubType as OrderType; column and property names differ.
                            oQD.BusinessSegment = Convert.ToInt32(myDR["ConstructionType"]);
                        }
                        if (myDR["ConstructionSubType"] != System.DBNull.Value)
                        {
                            oQD.OrderType = Convert.ToInt32(myDR["ConstructionSubType"]);
                        }
                        if (myDR["CurrencyID"] != System.DBNull.Value)
                        {
                            oQD.CurrencyID = Convert.ToInt32(myDR["CurrencyID"]);
                        }

                        if (myDR["TotalSurTax"] != System.DBNull.Value)
                        {
                            // TotalSurtax is kept as decimal, unlike the other totals here, which
                            // become double. The SELECT spells it TotalSurtax, and the
                            // case-insensitive lookup still matches TotalSurTax.
                            oQD.TotalSurtaxAmt = Convert.ToDecimal(myDR["TotalSurTax"]);
                        }
                        if (myDR["WorkflowQueueStatus"] != System.DBNull.Value)
                        {
                            oQD.WorkflowQueueQuoteStatus = Convert.ToInt32(myDR["WorkflowQueueStatus"]);
                        }
                        if (myDR["WorkflowQueueLastChangedDate"] != System.DBNull.Value)
                        {
                            // WorkflowQueueLastChangedDate accepts a date column or text via
                            // Convert.ToDateTime.
                            oQD.WorkflowQueueLastChangedDate = Convert.ToDateTime(myDR["WorkflowQueueLastChangedDate"]);
                        }
                        if (myDR["ServiceType"] != System.DBNull.Value)
                        {
                            oQD.ServiceType = (ServiceTypes) Convert.ToInt32(myDR["ServiceType"]);
                        }
                        if (myDR["PKCustomSetupChargeRemoved"] != System.DBNull.Value)
                        {
                            oQD.PKCustomSetupChargeRemoved = Convert.ToBoolean(myDR["PKCustomSetupChargeRemoved"]);
                        }
                        if (myDR["AllLinesPastLRD"] != System.DBNull.Value)
                        {
                            oQD.AllLinesPastLRD = Convert.ToBoolean(myDR["AllLinesPastLRD"]);
                        }

                        if (myDR["RetentionBillDate"] != System.DBNull.Value)
                        {
                            // RetentionBillDate, like the other dates read here, keeps its earlier
                            // value when the column is NULL.
                            oQD.RetentionBillDate = Convert.ToDateTime(myDR["RetentionBillDate"]);
                        }

                        if (myDR["ShippingBranchID"] != System.DBNull.Value)
                        {
                            // ShippingBranchID is unboxed as Guid, so it must be a
                            // uniqueidentifier column.
                            oQD.ShippingBranchID = (Guid)myDR["ShippingBranchID"];
                        }

						if (myDR["Canceled"] != System.DBNull.Value)
						{
							// Cancled and PreviousCancelledStatus get the same value, so right
							// after a load the previous status equals the stored one.
							oQD.Cancled = (CanceledStatus)Convert.ToInt32(myDR["Canceled"]);
							oQD.PreviousCancelledStatus = oQD.Cancled;
						}

                        // Set at the end of each row, so an exception from any conversion above
                        // leaves the method before bRtn becomes true.
                        bRtn = true;
                    }
                }
            }

            // These loads run after the using blocks have closed the reader. An open SqlDataReader
            // blocks other commands on the same connection unless multiple active result sets are
            // enabled. They run even when bRtn is false.
            LoadQuotes2Fields(oQD, pplusConn);

			// Each related collection is loaded by oQD.QuotationID and replaces the property
			// outright.
			oQD.ParentQuotes = LoadParentQuotes(oQD.QuotationID, pplusConn);
			oQD.ChildQuotes = LoadChildQuotes(oQD.QuotationID, null, pplusConn);
			oQD.SetupCharges = LoadSetupCharges(oQD.QuotationID, pplusConn);
			oQD.WarrantyInfo = LoadWarrantyInfo(oQD.QuotationID, pplusConn);
			oQD.ManagedAccessories = LoadManagedAccessories(oQD.QuotationID, pplusConn);


            // A PriceBook of 0 means no lookup. GetPriceBookObjectWithConnection is called only
            // for a non-zero id, and only its BackendName is kept.
            if (oQD.PriceBook != 0)
			{
				oQD.PriceBookBackendName = GetPriceBookObjectWithConnection(oQD.PriceBook, pplusConn).BackendName;
			}

            // The markup price type lookup runs only when TwoStepCompanyID is not Guid.Empty.
            if (oQD.TwoStepCompanyID != Guid.Empty)
            {
                oQD.TwoStepCompanyMarkupPriceType = GetTwoStepCompanyMarkupPriceType(oQD.TwoStepCompanyID, pplusConn);
            }

			// Product groups load last; the return value still reports only whether the header row
			// was found.
			oQD.AssociatedProductGroups = GetAssociatedProductGroups(oQD.QuotationID, pplusConn);
		    return bRtn;
		}
	}
}
