/*
 * Copies one quotation's header fields into the parameter collection of a SqlCommand that the
 * caller has already created. The caller then runs that command to save the quote header. Most
 * fields become exactly one parameter, and each field's "not set" marker becomes DBNull:
 * DateTime.MinValue, Guid.Empty, zero, -1, a blank string or a None enum value. Some parameters
 * are added only when a value is present, so the parameter set can change from one call to the
 * next. Besides the quote, it reads the instance's gUserID, gMachineID, AppConfig and
 * ConnectionString, and it reads server-side timing from existingData. It writes back to the quote
 * only to shorten an overlong QuotationName.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.CommonLibrary;
using ZALDETIA.IDataAccess;
using WeltaRia;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Scheduling;

namespace ZALDETIA.RemoteDataAccessSQL
{
    public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
    {
        /// <summary>
        /// Adds parameters and never updates or removes them, so each parameter name is added once
        /// per call. Many text and object values are assigned without a null check, and the loop at
        /// the end of the method turns those nulls into DBNull. Any parameter added after that loop
        /// would not get this conversion.
        /// </summary>
        private void FillQuoteParameters(SqlCommand cmd, clsQuotation oQD, QuoteExistingData existingData)
        {
            // Picks the SQL text type from the connection string. The result is used for the
            // fields that may hold international text (PO numbers, integration IDs, names, codes),
            // so those parameters follow the target database's text type. Other text fields stay
            // fixed at VarChar.
            var nVarCharCode = ParadigmPlus.DetermineI18NStatus.GetVarCharType(this.ConnectionString);
            // Counts the numbered @FieldN parameters built from ExtraFields, starting at 1.
            int nCount;

            // A user ID stored on the quote's PIT object takes precedence. When it is Guid.Empty,
            // the instance-level gUserID is sent instead, so @UserID always carries a GUID and is
            // never DBNull.
            if (oQD.PIT.gUserID != Guid.Empty)
            {
                cmd.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier).Value = oQD.PIT.gUserID;
            }
            else
            {
                cmd.Parameters.Add("@UserID", SqlDbType.UniqueIdentifier).Value = gUserID;
            }
            // DateTime.MinValue is this code's marker for "no date", and it becomes NULL here. The
            // same check is repeated for most of the date fields below.
            if (oQD.SiteMeasurementDate != DateTime.MinValue)
                cmd.Parameters.Add("@SiteMeasurementDate", SqlDbType.SmallDateTime).Value = oQD.SiteMeasurementDate;
            else
                cmd.Parameters.Add("@SiteMeasurementDate", SqlDbType.SmallDateTime).Value = System.DBNull.Value;

            // The status is converted to a byte to suit the TinyInt column. A value above 255
            // would make Convert.ToByte throw an OverflowException.
            cmd.Parameters.Add("@SiteMeasurementStatus", SqlDbType.TinyInt).Value = Convert.ToByte(oQD.SiteMeasurementStatus);
            // Flags like this one are sent as the integers 0 or 1 into TinyInt columns. For
            // example, true becomes 1.
            cmd.Parameters.Add("@SkipCreditHoldTiny", SqlDbType.TinyInt).Value = Convert.ToInt32(oQD.SkipCreditHold);

            // An empty TeamMember string counts the same as null and is stored as NULL.
            // Whitespace-only text is not trimmed here, so it is still sent as given.
            if (oQD.TeamMember != null && oQD.TeamMember.Length > 0)
            {
                cmd.Parameters.Add("@TeamMember", SqlDbType.VarChar).Value = oQD.TeamMember;
            }
            else
            {
                cmd.Parameters.Add("@TeamMember", SqlDbType.VarChar).Value = System.DBNull.Value;
            }

            // These two TouchQuote values are converted to Int16 although the parameter type is
            // TinyInt. SqlClient converts the value to the declared type when the command runs.
            cmd.Parameters.Add("@TabletQuoteType", SqlDbType.TinyInt).Value = Convert.ToInt16(oQD.TouchQuote.QuoteType);
            cmd.Parameters.Add("@SecondMeasureStatus", SqlDbType.TinyInt).Value = Convert.ToInt16(oQD.TouchQuote.SecondMeasureStatus);

            // SecondMeasureCompleteDate is compared against null, which means it is a nullable
            // date. Null becomes NULL; otherwise the cast unwraps the value.
            if (oQD.TouchQuote.SecondMeasureCompleteDate != null)
            {
                cmd.Parameters.Add("@SecondMeasureCompleteDate", SqlDbType.SmallDateTime).Value = (DateTime)oQD.TouchQuote.SecondMeasureCompleteDate;
            }
            else
            {
                cmd.Parameters.Add("@SecondMeasureCompleteDate", SqlDbType.SmallDateTime).Value = System.DBNull.Value;
            }

            // Derives the flag from the child list's size rather than a stored field. For example,
            // three child quotes give 1 and none give 0.
            cmd.Parameters.Add("@HasChildQuotes", SqlDbType.Bit).Value = Convert.ToInt32(oQD.ChildQuotes.Count > 0);
            cmd.Parameters.Add("@IsAlternateQuote", SqlDbType.Bit).Value = Convert.ToInt32(oQD.IsAlternateQuote);

            cmd.Parameters.Add("@ClientTaxCodeID", SqlDbType.Int).Value = oQD.ClientTaxCodeID;
            cmd.Parameters.Add("@CustomerPaymentTermsID", SqlDbType.Int).Value = oQD.CustomerPaymentTermsID;
            cmd.Parameters.Add("@RushTiny", SqlDbType.TinyInt).Value = Convert.ToInt32(oQD.Rush);
            // The property name is used as it stands. The boolean becomes 0 or 1 for the TinyInt
            // column.
            cmd.Parameters.Add("@CanceledTiny", SqlDbType.TinyInt).Value = Convert.ToInt32(oQD.Cancled);
            cmd.Parameters.Add("@Hold", SqlDbType.TinyInt).Value = Convert.ToInt32(oQD.Hold);
            cmd.Parameters.Add("@ClientID", SqlDbType.UniqueIdentifier).Value = oQD.ClientID;
            // Unlike DealerPONumber below, PONumber is sent without a blank check. An empty string
            // is stored as empty text, and only null becomes NULL through the final loop.
            cmd.Parameters.Add("@PONumber", nVarCharCode).Value = oQD.PONumber;
            cmd.Parameters.Add("@CPRNumber", SqlDbType.VarChar).Value = oQD.CPRNumber;
            if (oQD.CustomerDeliveryDate != DateTime.MinValue)
            {
                cmd.Parameters.Add("@CustomerDeliveryDate", SqlDbType.SmallDateTime).Value = oQD.CustomerDeliveryDate;
            }
            else
            {
                cmd.Parameters.Add("@CustomerDeliveryDate", SqlDbType.SmallDateTime).Value = System.DBNull.Value;
            }

            // Trimming before the length test means a value of only spaces is stored as NULL. A
            // non-blank value is still sent untrimmed, keeping its leading and trailing spaces.
            if (oQD.DealerPONumber != null && oQD.DealerPONumber.Trim().Length > 0)
            {
                cmd.Parameters.Add("@DealerPONumber", nVarCharCode).Value = oQD.DealerPONumber;
            }
            else
            {
                cmd.Parameters.Add("@DealerPONumber", nVarCharCode).Value = System.DBNull.Value;
            }

            cmd.Parameters.Add("@EventID", SqlDbType.Int).Value = oQD.EventID;

            if (oQD.IntegrationID != null && oQD.IntegrationID.Trim().Length > 0)
            {
                cmd.Parameters.Add("@IntegrationID", nVarCharCode).Value = oQD.IntegrationID;
            }
            else
            {
                cmd.Parameters.Add("@IntegrationID", nVarCharCode).Value = System.DBNull.Value;
            }
            if (oQD.IntegrationID2 != null && oQD.IntegrationID2.Trim().Length > 0)
            {
                cmd.Parameters.Add("@IntegrationID2", nVarCharCode).Value = oQD.IntegrationID2;
            }
            else
            {
                cmd.Parameters.Add("@IntegrationID2", nVarCharCode).Value = System.DBNull.Value;
            }

            // The numeric integration IDs are sent as BigInt with no sentinel check, so zero is
            // stored as zero, not NULL.
            cmd.Parameters.Add("@IntegrationIDINT", SqlDbType.BigInt).Value = oQD.IntegrationIDINT;
            cmd.Parameters.Add("@IntegrationIDINT2", SqlDbType.BigInt).Value = oQD.IntegrationIDINT2;

            // Guid.Empty means "no job site" and becomes NULL. The same Guid.Empty check guards
            // the other optional ID columns further down.
            if (oQD.JobSiteID != Guid.Empty)
            {
                cmd.Parameters.Add("@JobSiteID", SqlDbType.UniqueIdentifier).Value = oQD.JobSiteID;
            }
            else
            {
                cmd.Parameters.Add("@JobSiteID", SqlDbType.UniqueIdentifier).Value = System.DBNull.Value;
            }
            cmd.Parameters.Add("@ReadOnly", SqlDbType.Int).Value = Convert.ToInt32(oQD.ReadOnly);
            cmd.Parameters.Add("@TrackingNumber", SqlDbType.VarChar).Value = oQD.TrackingNumber;
            cmd.Parameters.Add("@CreationDate", SqlDbType.DateTime).Value = oQD.CreationDate;
            cmd.Parameters.Add("@TotalSalesTax", SqlDbType.Money).Value = oQD.TotalSalesTax;
            cmd.Parameters.Add("@TotalFreightCharges", SqlDbType.Money).Value = oQD.TotalFreightCharges;
            cmd.Parameters.Add("@DepositRequiredTiny", SqlDbType.TinyInt).Value = Convert.ToInt32(oQD.DepositRequired);
            cmd.Parameters.Add("@DepositReceivedTiny", SqlDbType.TinyInt).Value = Convert.ToInt32(oQD.DepositReceived);

            // Preferences are compressed with the shared Zip helper and stored in an Image column.
            // A null or empty value stores NULL rather than compressed empty data.
            if (oQD.Preferences != null && oQD.Preferences.Length > 0)
            {
                cmd.Parameters.Add("@PreferencesComp", SqlDbType.Image).Value = ZALDETIA.CommonLibrary.Zip.ZipData(oQD.Preferences);
            }
            else
            {
                cmd.Parameters.Add("@PreferencesComp", SqlDbType.Image).Value = System.DBNull.Value;
            }
            cmd.Parameters.Add("@FlagStatus", SqlDbType.Int).Value = oQD.QuoteFlag;

            // When LastServerUpdate is unset, the parameter is left out entirely instead of being
            // sent as DBNull. The command text therefore has to cope with it being absent.
            if (oQD.LastServerUpdate != DateTime.MinValue)
            {
                // The date is sent as text formatted year-month-day hours:minutes:seconds, so
                // fractional seconds are dropped. SqlClient converts the text to DateTime using
                // the declared parameter type.
                cmd.Parameters.Add("@LastServerUpdate", SqlDbType.DateTime).Value = oQD.LastServerUpdate.ToString("yyyy-MM-dd HH:mm:ss");
            }
            if (oQD.ExpirationDate != DateTime.MinValue)
            {
                cmd.Parameters.Add("@ExpirationDate", SqlDbType.DateTime).Value = oQD.ExpirationDate;
            }
            else
            {
                cmd.Parameters.Add("@ExpirationDate", SqlDbType.DateTime).Value = System.DBNull.Value;
            }

            if (oQD.OrderAcknowledgementDate != DateTime.MinValue)
            {
                cmd.Parameters.Add("@OrderAcknowledgementDate", SqlDbType.DateTime).Value = oQD.OrderAcknowledgementDate;
            }
            else
            {
                cmd.Parameters.Add("@OrderAcknowledgementDate", SqlDbType.DateTime).Value = System.DBNull.Value;
            }
            cmd.Parameters.Add("@SendOrderAcknowledgementTiny", SqlDbType.TinyInt).Value = Convert.ToInt32(oQD.SendOrderAcknowledgement);
            // The acknowledgement type is converted to an integer for the Int column. If it is an
            // enum, its underlying numeric value is stored.
            cmd.Parameters.Add("@OrderAcknowledgementType", SqlDbType.Int).Value = Convert.ToInt32(oQD.OrderAcknowledgementType);

            // Each extra field becomes its own numbered parameter, in list order and starting at
            // @Field1. For example, three entries give @Field1, @Field2 and @Field3. An empty list
            // adds none, and the count of parameters follows the list's length.
            nCount = 1;
            foreach (string oField in oQD.ExtraFields)
            {
                cmd.Parameters.Add("@Field" + nCount.ToString(), nVarCharCode).Value = oField;
                ++nCount;
            }
            // For the six custom TinyInt values, zero means "not set" and is stored as NULL. A
            // real value of zero therefore cannot be stored in these columns.
            if (oQD.Custom1Tiny != 0)
            {
                cmd.Parameters.Add("@Custom1Tiny", SqlDbType.TinyInt).Value = oQD.Custom1Tiny;
            }
            else
            {
                cmd.Parameters.Add("@Custom1Tiny", SqlDbType.TinyInt).Value = System.DBNull.Value;
            }
            if (oQD.Custom2Tiny != 0)
            {
                cmd.Parameters.Add("@Custom2Tiny", SqlDbType.TinyInt).Value = oQD.Custom2Tiny;
            }
            else
            {
                cmd.Parameters.Add("@Custom2Tiny", SqlDbType.TinyInt).Value = System.DBNull.Value;
            }
            if (oQD.Custom3Tiny != 0)
            {
                cmd.Parameters.Add("@Custom3Tiny", SqlDbType.TinyInt).Value = oQD.Custom3Tiny;
            }
            else
            {
                cmd.Parameters.Add("@Custom3Tiny", SqlDbType.TinyInt).Value = System.DBNull.Value;
            }
            if (oQD.Custom4Tiny != 0)
            {
                cmd.Parameters.Add("@Custom4Tiny", SqlDbType.TinyInt).Value = oQD.Custom4Tiny;
            }
            else
            {
                cmd.Parameters.Add("@Custom4Tiny", SqlDbType.TinyInt).Value = System.DBNull.Value;
            }
            if (oQD.Custom5Tiny != 0)
            {
                cmd.Parameters.Add("@Custom5Tiny", SqlDbType.TinyInt).Value = oQD.Custom5Tiny;
            }
            else
            {
                cmd.Parameters.Add("@Custom5Tiny", SqlDbType.TinyInt).Value = System.DBNull.Value;
            }
            if (oQD.Custom6Tiny != 0)
            {
                cmd.Parameters.Add("@Custom6Tiny", SqlDbType.TinyInt).Value = oQD.Custom6Tiny;
            }
            else
            {
                cmd.Parameters.Add("@Custom6Tiny", SqlDbType.TinyInt).Value = System.DBNull.Value;
            }
            // An empty user quote number is stored as NULL. This field is tested only by its
            // length, with no separate null check.
            if (oQD.UserQuoteNumber.Length == 0)
            {
                cmd.Parameters.Add("@QuoteNumber", SqlDbType.VarChar).Value = System.DBNull.Value;
            }
            else
            {
                cmd.Parameters.Add("@QuoteNumber", SqlDbType.VarChar).Value = oQD.UserQuoteNumber;
            }
            // Both null and the empty string become NULL. Unlike the DealerPONumber check,
            // whitespace-only names are kept.
            if (string.IsNullOrEmpty(oQD.ProjectName))
            {
                cmd.Parameters.Add("@ProjectName", nVarCharCode).Value = System.DBNull.Value;
            }
            else
            {
                cmd.Parameters.Add("@ProjectName", nVarCharCode).Value = oQD.ProjectName;
            }
            cmd.Parameters.Add("@ProjectID", SqlDbType.Int).Value = oQD.ProjectID;
            // The quote name is cut to its first 50 characters. For example, a 60-character name
            // keeps only characters 1 to 50.
            if (string.IsNullOrEmpty(oQD.QuotationName))
            {
                cmd.Parameters.Add("@QuoteName", nVarCharCode).Value = System.DBNull.Value;
            }
            else
            {
                // Unlike the address and contact truncations below, this one writes the shortened
                // name back to oQD.QuotationName. The in-memory quote changes as a side effect of
                // filling the command.
                if (oQD.QuotationName.Length > 50) oQD.QuotationName = oQD.QuotationName.Substring(0, 50);
                cmd.Parameters.Add("@QuoteName", nVarCharCode).Value = oQD.QuotationName;
            }
            // Uses the first shipping address line, trimmed, as the quote address. It is NULL when
            // client info is missing or the line is blank, and cut to 50 characters when longer.
            // The truncated value is not written back to clientinfo.
            if (oQD.clientinfo == null || oQD.clientinfo.ShipAddr1.Trim().Length == 0)
            {
                cmd.Parameters.Add("@QuoteAddress", nVarCharCode).Value = System.DBNull.Value;
            }
            else if (oQD.clientinfo.ShipAddr1.Trim().Length > 50)
            {
                cmd.Parameters.Add("@QuoteAddress", nVarCharCode).Value = (oQD.clientinfo.ShipAddr1.Trim().Substring(0, 50));
            }
            else
            {
                cmd.Parameters.Add("@QuoteAddress", nVarCharCode).Value = oQD.clientinfo.ShipAddr1.Trim();
            }
            // The verification fields are sent as they are, with no Guid.Empty to NULL mapping.
            // Empty user IDs are therefore stored as empty GUIDs rather than NULL.
            cmd.Parameters.Add("@QuoteVerificationStatus", System.Data.SqlDbType.TinyInt).Value = oQD.QuoteVerificationStatus;
            cmd.Parameters.Add("@QuoteVerificationCompletedUserID", System.Data.SqlDbType.UniqueIdentifier).Value = oQD.QuoteVerificationCompletedUserID;
            cmd.Parameters.Add("@QuoteVerificationStatusModifiedUserID", System.Data.SqlDbType.UniqueIdentifier).Value = oQD.QuoteVerificationStatusModifiedUserID;
            cmd.Parameters.Add("@ForceQuoteVerification", System.Data.SqlDbType.Bit).Value = Convert.ToByte(oQD.ForceQuoteVerification);
            // NULL is sent only when there is no client info or when all three names are blank
            // after trimming. Otherwise the branches below choose one name.
            if (oQD.clientinfo == null || (oQD.clientinfo.ShipName.Trim().Length == 0 && oQD.clientinfo.ContactName.Trim().Length == 0 && oQD.clientinfo.BillName.Trim().Length == 0))
            {
                cmd.Parameters.Add("@ContactName", nVarCharCode).Value = System.DBNull.Value;
            }
            else if (AppConfig != null && AppConfig.ForceUseOfQuoteContactName)
            {
                // When the application configuration forces it, ContactName is sent even if it is
                // blank. For example, with ContactName "" and BillName "Smith", this branch still
                // sends the empty string.
                cmd.Parameters.Add("@ContactName", nVarCharCode).Value = oQD.clientinfo.ContactName.Trim();
            }
            else if (oQD.clientinfo.BillName.Trim().Length > 0)
            {
                // Without the configuration override, the billing name comes first, then the
                // shipping name, then the contact name. For example, with BillName blank and
                // ShipName "Dock 4", "Dock 4" is sent.
                cmd.Parameters.Add("@ContactName", nVarCharCode).Value = oQD.clientinfo.BillName.Trim();
            }
            else if (oQD.clientinfo.ShipName.Trim().Length > 0)
            {
                cmd.Parameters.Add("@ContactName", nVarCharCode).Value = oQD.clientinfo.ShipName.Trim();
            }
            else
            {
                // This branch is reached only when the billing and shipping names are blank.
                // ContactName must be non-blank here, because the all-blank case went to NULL
                // earlier.
                cmd.Parameters.Add("@ContactName", nVarCharCode).Value = oQD.clientinfo.ContactName.Trim();
            }
            // The client's integration ID becomes @ContactID. It is trimmed, cut to 50 characters
            // and sent as VarChar, and is NULL when client info is missing or the ID is blank.
            if (oQD.clientinfo == null || oQD.clientinfo.IntegrationID.Trim().Length == 0)
            {
                cmd.Parameters.Add("@ContactID", SqlDbType.VarChar).Value = System.DBNull.Value;
            }
            else if (oQD.clientinfo.IntegrationID.Trim().Length > 50)
            {
                cmd.Parameters.Add("@ContactID", SqlDbType.VarChar).Value = (oQD.clientinfo.IntegrationID.Trim().Substring(0, 50));
            }
            else
            {
                cmd.Parameters.Add("@ContactID", SqlDbType.VarChar).Value = oQD.clientinfo.IntegrationID.Trim();
            }

            // Without client info the customer contact is NULL. With client info, that object's
            // ClientID is sent even if it is Guid.Empty.
            if (oQD.clientinfo == null)
            {
                cmd.Parameters.Add("@CustomerContactID", SqlDbType.UniqueIdentifier).Value = System.DBNull.Value;
            }
            else
            {
                cmd.Parameters.Add("@CustomerContactID", System.Data.SqlDbType.UniqueIdentifier).Value = oQD.clientinfo.ClientID;
            }

            cmd.Parameters.Add("@HasNoManufacturerLines", System.Data.SqlDbType.Bit).Value = oQD.HasNoManufacturerLines;
            cmd.Parameters.Add("@HasLinesThatHaveNotBeenOrdered", System.Data.SqlDbType.Bit).Value = oQD.HasLinesThatHaveNotBeenOrdered;

            // NULL is sent when client info is missing or when the flag's text form is empty.
            // Otherwise the flag is assigned directly to the Bit parameter.
            if (oQD.clientinfo == null || oQD.clientinfo.JobShipToJobSite.ToString().Length == 0)
                cmd.Parameters.Add("@JobShipToJobSite", SqlDbType.Bit).Value = DBNull.Value;
            else
                cmd.Parameters.Add("@JobShipToJobSite", SqlDbType.Bit).Value = oQD.clientinfo.JobShipToJobSite;

            // For NextItemID and NextChildNumber below, -1 means "not assigned" and becomes NULL.
            // Zero is a real value and is sent as zero.
            if (oQD.NextItemID != -1)
            {
                cmd.Parameters.Add("@NextItemID", SqlDbType.Int).Value = oQD.NextItemID;
            }
            else
            {
                cmd.Parameters.Add("@NextItemID", SqlDbType.Int).Value = System.DBNull.Value;
            }
            if (oQD.NextChildNumber != -1)
            {
                cmd.Parameters.Add("@NextChildNumber", SqlDbType.Int).Value = oQD.NextChildNumber;
            }
            else
            {
                cmd.Parameters.Add("@NextChildNumber", SqlDbType.Int).Value = System.DBNull.Value;
            }
            // A blank authorization number is stored as NULL. The test looks only at Length and
            // does not trim spaces.
            if (oQD.AuthorizationNumber.Length > 0)
            {
                cmd.Parameters.Add("@AuthorizationNumber", SqlDbType.VarChar).Value = oQD.AuthorizationNumber;
            }
            else
            {
                cmd.Parameters.Add("@AuthorizationNumber", SqlDbType.VarChar).Value = DBNull.Value;
            }
            // For this integer field, zero means "unset" and becomes NULL. The bit field sent
            // right after has no such mapping and is sent as is.
            if (oQD.QuoteHeaderExpandableField != 0)
            {
                cmd.Parameters.Add("@QuoteHeaderExpandableField", SqlDbType.Int).Value = oQD.QuoteHeaderExpandableField;
            }
            else
            {
                cmd.Parameters.Add("@QuoteHeaderExpandableField", SqlDbType.Int).Value = System.DBNull.Value;
            }
            cmd.Parameters.Add("@QuoteHeaderExpandableBitField", SqlDbType.TinyInt).Value = oQD.QuoteHeaderExpandableBitField;
            if (oQD.QuoteHeaderExpandableDateField != DateTime.MinValue)
            {
                cmd.Parameters.Add("@QuoteHeaderExpandableDateField", SqlDbType.DateTime).Value = oQD.QuoteHeaderExpandableDateField;
            }
            else
            {
                cmd.Parameters.Add("@QuoteHeaderExpandableDateField", SqlDbType.DateTime).Value = System.DBNull.Value;
            }

            // For both PriceBook and QuoteTemplateID, zero is the "none" marker and is stored as
            // NULL rather than as ID 0.
            if (oQD.PriceBook != 0)
            {
                cmd.Parameters.Add("@PriceBookID", SqlDbType.Int).Value = oQD.PriceBook;
            }
            else
            {
                cmd.Parameters.Add("@PriceBookID", SqlDbType.Int).Value = System.DBNull.Value;
            }

            if (oQD.QuoteTemplateID != 0)
            {
                cmd.Parameters.Add("@QuoteTemplateID", SqlDbType.Int).Value = oQD.QuoteTemplateID;
            }
            else
            {
                cmd.Parameters.Add("@QuoteTemplateID", SqlDbType.Int).Value = System.DBNull.Value;
            }

            // An empty ShipHash becomes NULL; any non-empty hash text is stored unchanged.
            if (oQD.ShipHash.Length > 0)
            {
                cmd.Parameters.Add("@ShipHash", SqlDbType.VarChar).Value = oQD.ShipHash;
            }
            else
            {
                cmd.Parameters.Add("@ShipHash", SqlDbType.VarChar).Value = DBNull.Value;
            }
            // The booleans WasBooked and Forecast are mapped to the literal integers 0 and 1 for
            // Bit columns.
            if (oQD.WasBooked == false)
            {
                cmd.Parameters.Add("@WasBooked", SqlDbType.Bit).Value = 0;
            }
            else
            {
                cmd.Parameters.Add("@WasBooked", SqlDbType.Bit).Value = 1;
            }

            if (oQD.Forecast == false)
            {
                cmd.Parameters.Add("@Forecast", SqlDbType.Bit).Value = 0;
            }
            else
            {
                cmd.Parameters.Add("@Forecast", SqlDbType.Bit).Value = 1;
            }

            if (oQD.ContractDate != DateTime.MinValue)
            {
                cmd.Parameters.Add("@ContractDate", SqlDbType.SmallDateTime).Value = oQD.ContractDate;
            }
            else
            {
                cmd.Parameters.Add("@ContractDate", SqlDbType.SmallDateTime).Value = System.DBNull.Value;
            }

            if (oQD.BookDate != DateTime.MinValue)
            {
                cmd.Parameters.Add("@BookDate", SqlDbType.SmallDateTime).Value = oQD.BookDate;
            }
            else
            {
                cmd.Parameters.Add("@BookDate", SqlDbType.SmallDateTime).Value = System.DBNull.Value;
            }

            // The test is greater than zero, so for all six discount and tax figures both zero and
            // negative values become NULL. For example, a DiscountPercent of 0 and one of -5 are
            // both stored as NULL.
            if (oQD.DiscountPercent > 0)
            {
                cmd.Parameters.Add("@DiscountPercent", SqlDbType.Float).Value = oQD.DiscountPercent;
            }
            else
            {
                cmd.Parameters.Add("@DiscountPercent", SqlDbType.Float).Value = System.DBNull.Value;
            }

            if (oQD.DiscountAmount > 0)
            {
                cmd.Parameters.Add("@DiscountAmount", SqlDbType.Float).Value = oQD.DiscountAmount;
            }
            else
            {
                cmd.Parameters.Add("@DiscountAmount", SqlDbType.Float).Value = System.DBNull.Value;
            }

            if (oQD.PaymentDiscountPercent > 0)
            {
                cmd.Parameters.Add("@PaymentDiscountPercent", SqlDbType.Float).Value = oQD.PaymentDiscountPercent;
            }
            else
            {
                cmd.Parameters.Add("@PaymentDiscountPercent", SqlDbType.Float).Value = System.DBNull.Value;
            }

            if (oQD.PaymentDiscountAmount > 0)
            {
                cmd.Parameters.Add("@PaymentDiscountAmount", SqlDbType.Float).Value = oQD.PaymentDiscountAmount;
            }
            else
            {
                cmd.Parameters.Add("@PaymentDiscountAmount", SqlDbType.Float).Value = System.DBNull.Value;
            }

            if (oQD.TaxRatePercent > 0)
            {
                cmd.Parameters.Add("@TaxRatePercent", SqlDbType.Float).Value = oQD.TaxRatePercent;
            }
            else
            {
                cmd.Parameters.Add("@TaxRatePercent", SqlDbType.Float).Value = System.DBNull.Value;
            }

            if (oQD.TaxRateAmount > 0)
            {
                cmd.Parameters.Add("@TaxRateAmount", SqlDbType.Float).Value = oQD.TaxRateAmount;
            }
            else
            {
                cmd.Parameters.Add("@TaxRateAmount", SqlDbType.Float).Value = System.DBNull.Value;
            }
            // The boolean is stored as 0 or 1 in a TinyInt column.
            cmd.Parameters.Add("@StartedAsPO", SqlDbType.TinyInt).Value = Convert.ToInt32(oQD.StartedAsPO);

            // Absent opportunities are stored as NULL. This covers a missing Opportunity object
            // and one whose ID is the text "-1".
            if (oQD.Opportunity != null && oQD.Opportunity.ID != "-1")
            {
                cmd.Parameters.Add("@Opportunity", SqlDbType.VarChar).Value = oQD.Opportunity.ID;
            }
            else
            {
                cmd.Parameters.Add("@Opportunity", SqlDbType.VarChar).Value = DBNull.Value;
            }

            // Only positive store numbers are stored. Zero and negative values become NULL.
            if (oQD.WindowStore > 0)
            {
                cmd.Parameters.Add("@WindowStore", SqlDbType.Int).Value = oQD.WindowStore;
            }
            else
            {
                cmd.Parameters.Add("@WindowStore", SqlDbType.Int).Value = DBNull.Value;
            }
            cmd.Parameters.Add("@PrefinishSelected", SqlDbType.Bit).Value = oQD.PrefinishSelected;
            cmd.Parameters.Add("@PrefinishDefaulted", SqlDbType.Bit).Value = oQD.PrefinishDefaulted;

            // The quote header XML is compressed with the same Zip helper as Preferences. It is
            // NULL when there is no header object or when its XML is null or empty.
            if (oQD.QuoteHeader == null || string.IsNullOrEmpty(oQD.QuoteHeader.QuoteHeaderXML))
            {
                cmd.Parameters.Add("@QuoteHeaderComp", SqlDbType.Image).Value = DBNull.Value;
            }
            else
            {
                cmd.Parameters.Add("@QuoteHeaderComp", SqlDbType.Image).Value = ZALDETIA.CommonLibrary.Zip.ZipData(oQD.QuoteHeader.QuoteHeaderXML);
            }

            cmd.Parameters.Add("@QuoteLocation", SqlDbType.Int).Value = oQD.Location;
            cmd.Parameters.Add("@Status", SqlDbType.Int).Value = (int)oQD.Status;
            // A manufacturing status of ScheduledStatus.None is stored as NULL. Any other status
            // is converted to a byte for the TinyInt column.
            if (oQD.ManufacturingStatus != ScheduledStatus.None)
            {
                cmd.Parameters.Add("@ManufacturingStatus", SqlDbType.TinyInt).Value = Convert.ToByte(oQD.ManufacturingStatus);
            }
            else
            {
                cmd.Parameters.Add("@ManufacturingStatus", SqlDbType.TinyInt).Value = DBNull.Value;
            }
            // The processing status is stored as its integer value, with no sentinel mapping.
            cmd.Parameters.Add("@PreServerProcessingStatus", SqlDbType.Int).Value = (int)oQD.PreServerProcessingStatus;

            //For new quotes this parameter is always sent.
            //For existing quotes only send it if it is something other than an empty GUID.
            if ((gUserID != Guid.Empty) || !existingData.QuoteExists)
            {
                // This uses the instance-level gUserID, not the quote's PIT user used for @UserID
                // above. When the parameter is skipped, nothing is sent under this name.
                cmd.Parameters.Add("@LastChangedBy", SqlDbType.UniqueIdentifier).Value = gUserID;
            }

            // The machine ID parameter is added only when the instance knows its machine. With
            // Guid.Empty it is left out entirely rather than sent as NULL.
            if (gMachineID != Guid.Empty)
            {
                cmd.Parameters.Add("@LastChangedByMachineID", SqlDbType.UniqueIdentifier).Value = gMachineID;
            }

            // This is noon on 1 January 1900, which falls at the lower end of SQL Server's
            // smalldatetime range. It stands in for a missing DateRequested.
            DateTime oSmallTime1900 = new DateTime(1900, 1, 1, 12, 0, 0, 0);

            // Unlike most dates here, an unset DateRequested is not sent as NULL. The 1900
            // placeholder is sent instead, so the column receives a date even when none was
            // chosen.
            if (oQD.DateRequested == DateTime.MinValue)
            {
                cmd.Parameters.Add("@DateRequestedSmall", SqlDbType.SmallDateTime).Value = oSmallTime1900;
            }
            else
            {
                cmd.Parameters.Add("@DateRequestedSmall", SqlDbType.SmallDateTime).Value = oQD.DateRequested;
            }

            if (oQD.ShipDate != DateTime.MinValue)
            {
                cmd.Parameters.Add("@ShipDateSmall", SqlDbType.SmallDateTime).Value = oQD.ShipDate;
            }
            else
            {
                cmd.Parameters.Add("@ShipDateSmall", SqlDbType.SmallDateTime).Value = System.DBNull.Value;
            }

            if (oQD.FirstOrderDate != DateTime.MinValue)
            {
                cmd.Parameters.Add("@FirstOrderDate", SqlDbType.DateTime).Value = oQD.FirstOrderDate;
            }
            else
            {
                cmd.Parameters.Add("@FirstOrderDate", SqlDbType.DateTime).Value = System.DBNull.Value;
            }

            if (oQD.EarliestLastRevisionDate != DateTime.MinValue)
            {
                cmd.Parameters.Add("@EarliestLRD", SqlDbType.DateTime).Value = oQD.EarliestLastRevisionDate;
            }
            else
            {
                cmd.Parameters.Add("@EarliestLRD", SqlDbType.DateTime).Value = System.DBNull.Value;
            }
            // The PO status, header-changed flag, order date and the type codes below are sent as
            // they are, with no sentinel checks.
            cmd.Parameters.Add("@POStatus", SqlDbType.Int).Value = oQD.POStatusCode;
            cmd.Parameters.Add("@QuoteHeaderFieldsChangedTiny", SqlDbType.TinyInt).Value = oQD.QuoteHeaderFieldsChanged;
            cmd.Parameters.Add("@OrderDate", SqlDbType.DateTime).Value = oQD.OrderDate;
            cmd.Parameters.Add("@MarkupType", SqlDbType.Int).Value = oQD.MarkupType;
            cmd.Parameters.Add("@QuoteType", SqlDbType.Int).Value = oQD.QuoteType;
            cmd.Parameters.Add("@ChildType", SqlDbType.Int).Value = oQD.ChildType;
            if (oQD.ShippingZoneID != Guid.Empty)
            {
                cmd.Parameters.Add("@ShippingZoneID", SqlDbType.UniqueIdentifier).Value = oQD.ShippingZoneID;
            }
            else
            {
                cmd.Parameters.Add("@ShippingZoneID", SqlDbType.UniqueIdentifier).Value = System.DBNull.Value;
            }

            // Same blank check as DealerPONumber: a whitespace-only drop number becomes NULL, and
            // otherwise the untrimmed text is sent.
            if (oQD.DropNumber != null && oQD.DropNumber.Trim().Length > 0)
            {
                cmd.Parameters.Add("@DropNumber", nVarCharCode).Value = oQD.DropNumber;
            }
            else
            {
                cmd.Parameters.Add("@DropNumber", nVarCharCode).Value = System.DBNull.Value;
            }

            if (oQD.LoadDate != DateTime.MinValue)
            {
                cmd.Parameters.Add("@LoadDateSmall", SqlDbType.SmallDateTime).Value = oQD.LoadDate;
            }
            else
            {
                cmd.Parameters.Add("@LoadDateSmall", SqlDbType.SmallDateTime).Value = System.DBNull.Value;
            }

            if (oQD.CompletionDate != DateTime.MinValue)
            {
                cmd.Parameters.Add("@CompletionDateSmall", SqlDbType.SmallDateTime).Value = oQD.CompletionDate;
            }
            else
            {
                cmd.Parameters.Add("@CompletionDateSmall", SqlDbType.SmallDateTime).Value = System.DBNull.Value;
            }

            if (oQD.TwoStepCompanyID != Guid.Empty)
            {
                cmd.Parameters.Add("@TwoStepCompanyID", SqlDbType.UniqueIdentifier).Value = oQD.TwoStepCompanyID;
            }
            else
            {
                cmd.Parameters.Add("@TwoStepCompanyID", SqlDbType.UniqueIdentifier).Value = System.DBNull.Value;
            }

            if (oQD.ShippingMethodID != Guid.Empty)
            {
                cmd.Parameters.Add("@ShippingMethodID", SqlDbType.UniqueIdentifier).Value = oQD.ShippingMethodID;
            }
            else
            {
                cmd.Parameters.Add("@ShippingMethodID", SqlDbType.UniqueIdentifier).Value = System.DBNull.Value;
            }

            // Null and empty codes become NULL. Whitespace-only codes are not trimmed and are
            // stored as given.
            if (oQD.PayTermsCode != null && oQD.PayTermsCode != string.Empty)
            {
                cmd.Parameters.Add("@PayTermsCode", nVarCharCode).Value = oQD.PayTermsCode;
            }
            else
            {
                cmd.Parameters.Add("@PayTermsCode", nVarCharCode).Value = System.DBNull.Value;
            }

            if (oQD.SalesRepCode != null && oQD.SalesRepCode != string.Empty)
            {
                cmd.Parameters.Add("@SalesRepCode", nVarCharCode).Value = oQD.SalesRepCode;
            }
            else
            {
                cmd.Parameters.Add("@SalesRepCode", nVarCharCode).Value = System.DBNull.Value;
            }

            // FOB and the dealer totals below are sent without sentinel checks, so zero is stored
            // as zero.
            cmd.Parameters.Add("@FOB", SqlDbType.Int).Value = oQD.FOB;

            cmd.Parameters.Add("@TotalDealerSH", SqlDbType.Float).Value = oQD.TotalDealerSH;
            cmd.Parameters.Add("@TotalDealerH", SqlDbType.Float).Value = oQD.TotalDealerH;
            cmd.Parameters.Add("@TotalDealerMisc", SqlDbType.Float).Value = oQD.TotalDealerMisc;
            cmd.Parameters.Add("@TotalDealerTax", SqlDbType.Float).Value = oQD.TotalDealerTax1;
            cmd.Parameters.Add("@TotalDealerTax2", SqlDbType.Float).Value = oQD.TotalDealerTax2;

            cmd.Parameters.Add("@RevisionNumber", SqlDbType.Int).Value = oQD.RevisionNumber;
            cmd.Parameters.Add("@ChangeOrderNumber", SqlDbType.Int).Value = oQD.ChangeOrderNumber;
            cmd.Parameters.Add("@PromotionID", SqlDbType.Int).Value = oQD.PromotionID;

            // The five override flags are converted to integers for Int columns, so true is stored
            // as 1 and false as 0.
            cmd.Parameters.Add("@TotalDealerSHOverRide", SqlDbType.Int).Value = Convert.ToInt32(oQD.TotalDealerSHOverRide);
            cmd.Parameters.Add("@TotalDealerHOverRide", SqlDbType.Int).Value = Convert.ToInt32(oQD.TotalDealerHOverRide);
            cmd.Parameters.Add("@TotalDealerMiscOverRide", SqlDbType.Int).Value = Convert.ToInt32(oQD.TotalDealerMiscOverRide);
            cmd.Parameters.Add("@TotalDealerTaxOverRide", SqlDbType.Int).Value = Convert.ToInt32(oQD.TotalDealerTax1OverRide);
            cmd.Parameters.Add("@TotalDealerTax2OverRide", SqlDbType.Int).Value = Convert.ToInt32(oQD.TotalDealerTax2OverRide);

            cmd.Parameters.Add("@WasCertified", SqlDbType.Int).Value = oQD.WasCertified;

            // The row schema version is always VersionOne, whatever the quote contains.
            cmd.Parameters.Add("@RowVersion", SqlDbType.Int).Value = Convert.ToInt32(QuoteRowSchemaVersions.VersionOne);

            // The routing ID and routing charge are sent as they are. The charge uses the Money
            // type like the other currency totals.
            cmd.Parameters.Add("@POOrderRoutingID", SqlDbType.Int).Value = oQD.POOrderRoutingID;
            cmd.Parameters.Add("@SpecialRoutingCharge", SqlDbType.Money).Value = oQD.SpecialRoutingCharge;

            cmd.Parameters.Add("@ShipFullOrder", SqlDbType.TinyInt).Value = Convert.ToInt32(oQD.ShipFullOrder);
            cmd.Parameters.Add("@PackedforExport", SqlDbType.TinyInt).Value = Convert.ToInt32(oQD.PackedForExport);
            cmd.Parameters.Add("@ClientDisclaimerID", SqlDbType.Int).Value = oQD.ClientDisclaimerID;

            // The parameter name says percent but the value comes from PriceAdjustmentFactor.
            // Whatever scale that property uses is stored without conversion.
            cmd.Parameters.Add("@PriceAdjustmentPct", SqlDbType.Float).Value = oQD.PriceAdjustmentFactor;

            // For CustomerTaxCodeID, -1 means "none" and becomes NULL. Zero is a real ID here,
            // unlike PriceBook and QuoteTemplateID, where zero means none.
            if (oQD.CustomerTaxCodeID != -1)
            {
                cmd.Parameters.Add("@CustomerTaxCodeID", SqlDbType.Int).Value = oQD.CustomerTaxCodeID;
            }
            else
            {
                cmd.Parameters.Add("@CustomerTaxCodeID", SqlDbType.Int).Value = DBNull.Value;
            }

            if (oQD.PriceProtectionDate != DateTime.MinValue)
            {
                cmd.Parameters.Add("@PriceProtectionDate", SqlDbType.SmallDateTime).Value = oQD.PriceProtectionDate;
            }
            else
            {
                cmd.Parameters.Add("@PriceProtectionDate", SqlDbType.SmallDateTime).Value = System.DBNull.Value;
            }

            // The PriceProtection flag is written as 1 or 0, and its status as a byte for the
            // TinyInt column.
            if (oQD.PriceProtection == true)
            {
                cmd.Parameters.Add("@PriceProtection", SqlDbType.Bit).Value = 1;
            }
            else
            {
                cmd.Parameters.Add("@PriceProtection", SqlDbType.Bit).Value = 0;
            }
            cmd.Parameters.Add("@PriceProtectionStatus", SqlDbType.TinyInt).Value = Convert.ToByte(oQD.PriceProtectionStatus);

            // Same Guid.Empty to NULL rule as elsewhere, written as an Equals call.
            if (oQD.ParentClientID.Equals(System.Guid.Empty) == false)
            {
                cmd.Parameters.Add("@ParentClientID", SqlDbType.UniqueIdentifier).Value = oQD.ParentClientID;
            }
            else
            {
                cmd.Parameters.Add("@ParentClientID", SqlDbType.UniqueIdentifier).Value = System.DBNull.Value;
            }

            // The presence check reads NewQuoteQuestionValues, while the value sent is
            // NewQuoteQuestionValuesNative. The Image column is filled only when the first is
            // non-null and non-empty.
            if (oQD.NewQuoteQuestionValues != null && oQD.NewQuoteQuestionValues.Length > 0)
            {
                cmd.Parameters.Add("@NewQuoteQuestionValues", SqlDbType.Image).Value = oQD.NewQuoteQuestionValuesNative;
            }
            else
            {
                cmd.Parameters.Add("@NewQuoteQuestionValues", SqlDbType.Image).Value = System.DBNull.Value;
            }
            // The credit fields are sent without blank or sentinel checks. Null strings among them
            // become NULL through the final loop.
            cmd.Parameters.Add("@RestockPct", SqlDbType.Float).Value = oQD.RestockPct;
            cmd.Parameters.Add("@CreditRGA", SqlDbType.VarChar).Value = oQD.CreditRGA;
            cmd.Parameters.Add("@CreditInternal", SqlDbType.Bit).Value = oQD.CreditInternal;
            cmd.Parameters.Add("@CreditPriorYear", SqlDbType.Bit).Value = oQD.CreditPriorYear;
            cmd.Parameters.Add("@CreditMemoNumber", SqlDbType.VarChar).Value = oQD.CreditMemoNumber;
            cmd.Parameters.Add("@CreditComments", SqlDbType.VarChar).Value = oQD.CreditComments;
            cmd.Parameters.Add("@CreditCashDiscountPct", SqlDbType.Float).Value = oQD.CreditCashDiscountPct;
            cmd.Parameters.Add("@InvoiceID", SqlDbType.VarChar).Value = oQD.InvoiceID;
            cmd.Parameters.Add("@CreditDiffAmt1", SqlDbType.Float).Value = oQD.CreditDiffAmt1;
            cmd.Parameters.Add("@CreditDiffAmt2", SqlDbType.Float).Value = oQD.CreditDiffAmt2;
            cmd.Parameters.Add("@CreditDiffAmt3", SqlDbType.Float).Value = oQD.CreditDiffAmt3;
            cmd.Parameters.Add("@IsInvoiced", SqlDbType.Bit).Value = oQD.IsInvoiced;

            cmd.Parameters.Add("@SpecialOrderEngineerOnOrder", SqlDbType.TinyInt).Value = oQD.SpecialOrderEngineerOnOrder;

            // Null and empty tokens both become NULL.
            if (oQD.Token != null && oQD.Token.Length > 0)
            {
                cmd.Parameters.Add("@Token", SqlDbType.VarChar).Value = oQD.Token;
            }
            else
            {
                cmd.Parameters.Add("@Token", SqlDbType.VarChar).Value = System.DBNull.Value;
            }

            // For this field the "unset" marker is the smalldatetime minimum returned by
            // SQLHelper, not DateTime.MinValue. A DateTime.MinValue value does not match this
            // test.
            if (oQD.FirstSentToEngineeringDate != SQLHelper.GetMinSmallDateTime())
            {
                cmd.Parameters.Add("@FirstSentToEngineeringDate", SqlDbType.SmallDateTime).Value = oQD.FirstSentToEngineeringDate;
            }
            else
            {
                cmd.Parameters.Add("@FirstSentToEngineeringDate", SqlDbType.SmallDateTime).Value = System.DBNull.Value;
            }

            // This is formatted as text in the same way as LastServerUpdate, so fractional seconds
            // are lost. Unlike LastServerUpdate, an unset value is sent as NULL instead of being
            // left out.
            if (oQD.OrderDateTime != DateTime.MinValue)
            {
                cmd.Parameters.Add("@OrderDateTime", SqlDbType.DateTime).Value = oQD.OrderDateTime.ToString("yyyy-MM-dd HH:mm:ss");
            }
            else
            {
                cmd.Parameters.Add("@OrderDateTime", SqlDbType.DateTime).Value = System.DBNull.Value;
            }

            if (oQD.SourceQuoteID != Guid.Empty)
            {
                cmd.Parameters.Add("@SourceQuoteID", SqlDbType.UniqueIdentifier).Value = oQD.SourceQuoteID;
            }
            else
            {
                cmd.Parameters.Add("@SourceQuoteID", SqlDbType.UniqueIdentifier).Value = DBNull.Value;
            }

            if (oQD.EngineeringDate != DateTime.MinValue)
            {
                cmd.Parameters.Add("@EngineeringDate", SqlDbType.SmallDateTime).Value = oQD.EngineeringDate;
            }
            else
            {
                cmd.Parameters.Add("@EngineeringDate", SqlDbType.SmallDateTime).Value = System.DBNull.Value;
            }

            if (oQD.SpecialOrderAssignedToUserID != Guid.Empty)
            {
                cmd.Parameters.Add("@SpecialOrderAssignedToUserID", SqlDbType.UniqueIdentifier).Value = oQD.SpecialOrderAssignedToUserID;
            }
            else
            {
                cmd.Parameters.Add("@SpecialOrderAssignedToUserID", SqlDbType.UniqueIdentifier).Value = DBNull.Value;
            }

            if (oQD.SpecialOrderOwnerUserID != Guid.Empty)
            {
                cmd.Parameters.Add("@SpecialOrderOwnerUserID", SqlDbType.UniqueIdentifier).Value = oQD.SpecialOrderOwnerUserID;
            }
            else
            {
                cmd.Parameters.Add("@SpecialOrderOwnerUserID", SqlDbType.UniqueIdentifier).Value = DBNull.Value;
            }

            // BusinessSegment and OrderType are sent under the column names ConstructionType and
            // ConstructionSubType.
            cmd.Parameters.Add("@ConstructionType", SqlDbType.TinyInt).Value = oQD.BusinessSegment;
            cmd.Parameters.Add("@ConstructionSubType", SqlDbType.TinyInt).Value = oQD.OrderType;
            // A CurrencyID of zero means "no currency" and is stored as NULL.
            if (oQD.CurrencyID == 0)
            {
                cmd.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = System.DBNull.Value;
            }
            else
            {
                cmd.Parameters.Add("@CurrencyID", SqlDbType.Int).Value = oQD.CurrencyID;
            }

            // Only whether the quote's header-change time is set matters here. The value sent is
            // the server time from existingData, not the quote's own timestamp. If the time is
            // unset, the parameter is left out.
            if (oQD.LastQuoteHeaderChange > DateTime.MinValue)
                cmd.Parameters.Add("@LastQuoteHeaderChange", SqlDbType.DateTime).Value = existingData.ServerTime;
            // The surtax total is sent as Money with no sentinel mapping.
            cmd.Parameters.Add("@TotalSurtax", SqlDbType.Money).Value = oQD.TotalSurtaxAmt;
            // The workflow status is compared with QuoteStatus.None cast to int; a match becomes
            // NULL. Any other value is sent as is into a TinyInt column.
            if (oQD.WorkflowQueueQuoteStatus == (int)QuoteStatus.None)
            {
                cmd.Parameters.Add("@WorkflowQueueStatus", SqlDbType.TinyInt).Value = DBNull.Value;
            }
            else
            {
                cmd.Parameters.Add("@WorkflowQueueStatus", SqlDbType.TinyInt).Value = oQD.WorkflowQueueQuoteStatus;
            }

            if (oQD.WorkflowQueueLastChangedDate == DateTime.MinValue)
            {
                cmd.Parameters.Add("@WorkflowQueueLastChangedDate", SqlDbType.DateTime).Value = DBNull.Value;
            }
            else
            {
                cmd.Parameters.Add("@WorkflowQueueLastChangedDate", SqlDbType.DateTime).Value = oQD.WorkflowQueueLastChangedDate;
            }

            // An unspecified service type becomes NULL. Any other value is converted to a byte for
            // the TinyInt column.
            if (oQD.ServiceType == ServiceTypes.NotSpecified)
            {
                cmd.Parameters.Add("@ServiceType", SqlDbType.TinyInt).Value = DBNull.Value;
            }
            else
            {
                cmd.Parameters.Add("@ServiceType", SqlDbType.TinyInt).Value = Convert.ToByte(oQD.ServiceType);
            }


            // Both flags go straight into Bit columns with no mapping.
            cmd.Parameters.Add("@PKCustomSetupChargeRemoved", SqlDbType.Bit).Value = oQD.PKCustomSetupChargeRemoved;
            cmd.Parameters.Add("@AllLinesPastLRD", SqlDbType.Bit).Value = oQD.AllLinesPastLRD;

            //----------------------------------------
            // template info
            //----------------------------------------
            if (oQD.WasCreatedFromTemplate)
            {
                // Template details are stored as the serialized string from TemplateInfo only when
                // the quote was created from a template. Otherwise NULL is stored and TemplateInfo
                // is not read.
                cmd.Parameters.Add("@TemplateInfo", SqlDbType.VarChar).Value = oQD.TemplateInfo.GetSerialization();
            }
            else
            {
                cmd.Parameters.Add("@TemplateInfo", SqlDbType.VarChar).Value = DBNull.Value;
            }

            if (oQD.RetentionBillDate != DateTime.MinValue)
            {
                cmd.Parameters.Add("@RetentionBillDate", SqlDbType.SmallDateTime).Value = oQD.RetentionBillDate;
            }
            else
            {
                cmd.Parameters.Add("@RetentionBillDate", SqlDbType.SmallDateTime).Value = System.DBNull.Value;
            }
            if (oQD.ShippingBranchID != Guid.Empty)
            {
                cmd.Parameters.Add("@ShippingBranchID", SqlDbType.UniqueIdentifier).Value = oQD.ShippingBranchID;
            }
            else
            {
                cmd.Parameters.Add("@ShippingBranchID", SqlDbType.UniqueIdentifier).Value = System.DBNull.Value;
            }

            // The five price totals are sent as Money. No sentinel check is done, so zero totals
            // are stored as zero.
            cmd.Parameters.Add("@TotalDealerPrice", System.Data.SqlDbType.Money).Value = oQD.TotalDealerPrice;
            cmd.Parameters.Add("@TotalTwoStepPrice", System.Data.SqlDbType.Money).Value = oQD.TotalTwoStepPrice;
            cmd.Parameters.Add("@TotalCustomerPrice", System.Data.SqlDbType.Money).Value = oQD.TotalCustomerPrice;
            cmd.Parameters.Add("@TotalCustomerPriceWithoutDiscount", System.Data.SqlDbType.Money).Value = oQD.TotalCustomerPriceWithoutDiscount;
            cmd.Parameters.Add("@TotalDealerPriceWithoutDiscount", System.Data.SqlDbType.Money).Value = oQD.TotalDealerPriceWithoutDiscount;
            // -1 means "no original price". In that case the parameter is left out rather than
            // sent as NULL. Zero passes the test and is sent as a Decimal.
            if (oQD.OriginalTotalCustomerPrice > -1)
            {
                cmd.Parameters.Add("@OriginalTotalCustomerPrice", System.Data.SqlDbType.Decimal).Value = oQD.OriginalTotalCustomerPrice;
            }
            // The last-modified time comes from existingData, so the caller must work out the new
            // timestamp before calling this method.
            cmd.Parameters.Add("@QuoteLastModified", System.Data.SqlDbType.SmallDateTime).Value = existingData.NewQuoteLastModified;
            // The four discount totals are added only after they have been calculated. If
            // CalculatedValues is false, none of these parameters is added.
            if (oQD.QuoteDiscountTotal.CalculatedValues)
            {
                cmd.Parameters.Add("@TotalCustomerQuoteDiscount", System.Data.SqlDbType.Money).Value = oQD.QuoteDiscountTotal.TotalCustomerDiscount;
                cmd.Parameters.Add("@TotalDealerQuoteDiscount", System.Data.SqlDbType.Money).Value = oQD.QuoteDiscountTotal.TotalDealerDiscount;
                cmd.Parameters.Add("@TotalCustomerQuoteDiscountWithCharges", System.Data.SqlDbType.Money).Value = oQD.QuoteDiscountTotal.TotalCustomerDiscountWithCharges;
                cmd.Parameters.Add("@TotalDealerQuoteDiscountWithCharges", System.Data.SqlDbType.Money).Value = oQD.QuoteDiscountTotal.TotalDealerDiscountWithCharges;
            }
            // The lock flag and the development fund status are sent as they are into TinyInt
            // columns.
            cmd.Parameters.Add("@ShipDateLocked", System.Data.SqlDbType.TinyInt).Value = oQD.ShipDateLocked;

            cmd.Parameters.Add("@ExtendedInstallWarranty", System.Data.SqlDbType.Bit).Value = oQD.ExtendedInstallWarranty;
            cmd.Parameters.Add("@DevFundStatus", System.Data.SqlDbType.TinyInt).Value = oQD.DevFundStatus;
            if (oQD.DevFundDate != DateTime.MinValue)
            {
                cmd.Parameters.Add("@DevFundDate", SqlDbType.SmallDateTime).Value = oQD.DevFundDate;
            }
            else
            {
                cmd.Parameters.Add("@DevFundDate", SqlDbType.SmallDateTime).Value = System.DBNull.Value;
            }
            cmd.Parameters.Add("@DevFundEst", System.Data.SqlDbType.Money).Value = oQD.DevFundEst;

            // Both account numbers are read only when client info exists. Null or empty values
            // become NULL.
            if (oQD.clientinfo != null && !string.IsNullOrEmpty(oQD.clientinfo.OracleAccountNumber))
            {
                cmd.Parameters.Add("@OracleAccountNumber", SqlDbType.VarChar).Value = oQD.clientinfo.OracleAccountNumber;
            }
            else
            {
                cmd.Parameters.Add("@OracleAccountNumber", SqlDbType.VarChar).Value = DBNull.Value;
            }

            if (oQD.clientinfo != null && !string.IsNullOrEmpty(oQD.clientinfo.OracleCustomerNumber))
            {
                cmd.Parameters.Add("@OracleCustomerNumber", SqlDbType.VarChar).Value = oQD.clientinfo.OracleCustomerNumber;
            }
            else
            {
                cmd.Parameters.Add("@OracleCustomerNumber", SqlDbType.VarChar).Value = DBNull.Value;
            }
            // TouchQuote is null-checked here, and for the notes, year built and special
            // considerations below. An absent follow-up date becomes NULL.
            if (oQD.TouchQuote != null && oQD.TouchQuote.FollowupDate != null)
            {
                cmd.Parameters.Add("@FollowupDate", System.Data.SqlDbType.DateTime).Value = oQD.TouchQuote.FollowupDate;
            }
            else
            {
                cmd.Parameters.Add("@FollowupDate", System.Data.SqlDbType.DateTime).Value = DBNull.Value;
            }

            // The QuoteShell flag is sent as is into a Bit column.
            cmd.Parameters.Add("@QuoteShell", System.Data.SqlDbType.Bit).Value = oQD.QuoteShell;

            if (oQD.TouchQuote != null && !string.IsNullOrEmpty(oQD.TouchQuote.Notes))
            {
                cmd.Parameters.Add("@IntegrationNotes", System.Data.SqlDbType.VarChar).Value = oQD.TouchQuote.Notes;
            }
            else
            {
                cmd.Parameters.Add("@IntegrationNotes", System.Data.SqlDbType.VarChar).Value = DBNull.Value;
            }

            // When YearBuilt is set, the whole date value is stored in a DateTime column.
            if (oQD.TouchQuote != null && oQD.TouchQuote.YearBuilt != null)
            {
                cmd.Parameters.Add("@YearBuilt", System.Data.SqlDbType.DateTime).Value = oQD.TouchQuote.YearBuilt;
            }
            else
            {
                cmd.Parameters.Add("@YearBuilt", System.Data.SqlDbType.DateTime).Value = DBNull.Value;
            }

            if (oQD.TouchQuote != null && !string.IsNullOrEmpty(oQD.TouchQuote.SpecialConsiderations))
            {
                cmd.Parameters.Add("@IntegrationSpecialConsiderations", System.Data.SqlDbType.VarChar).Value = oQD.TouchQuote.SpecialConsiderations;
            }
            else
            {
                cmd.Parameters.Add("@IntegrationSpecialConsiderations", System.Data.SqlDbType.VarChar).Value = DBNull.Value;
            }

            // NumberOfTimesOrdered is sent as is. WebContainerType is converted to an integer for
            // the TinyInt column.
            cmd.Parameters.Add("@NumberOfTimesOrdered", SqlDbType.Int).Value = oQD.NumberOfTimesOrdered;
            cmd.Parameters.Add("@WebContainerType", SqlDbType.TinyInt).Value = Convert.ToInt32(oQD.WebContainerType);
            // AddWithValue gives no explicit SqlDbType; the parameter type is inferred from the
            // value assigned. A Guid.Empty OrderBy becomes NULL.
            if (oQD.OrderBy != Guid.Empty)
            {
                cmd.Parameters.AddWithValue("@OrderBy", oQD.OrderBy);
            }
            else
            {
                cmd.Parameters.AddWithValue("@OrderBy", DBNull.Value);
            }

            // Replace null values with System.DBNull
            foreach (SqlParameter p in cmd.Parameters)
                if (p.Value == null)
                    p.Value = System.DBNull.Value;
        }
    }
}
