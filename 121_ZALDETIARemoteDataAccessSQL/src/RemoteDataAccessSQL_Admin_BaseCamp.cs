/*
 * Writes a quote's price-protection and development-fund statuses through one stored procedure
 * inside a retried transaction. The two flags choose which parameter groups are sent, so a call
 * with both flags false sends only @QuoteID. When exactly one row changes, the quote's last-update
 * time is stamped in the same transaction and a download message is posted for the quote.
 */
using System.Data;
using System.Data.SqlClient;
using ZALDETIA.IDataAccess;
namespace ZALDETIA.RemoteDataAccessSQL;

public partial class RemoteDataAccessSQL : ARemoteDataAccessSQL
{
    public bool UpdatePriceProtectionAndDevFundStatuses(ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuote, bool SavePriceProtectionStatusSpecifically, bool SaveDevFundSpecifically)
    {
        return this.m_oRetry.ExecuteWithRetry((conn, trans) =>
        {
            var success = false;

            using (var cmd = new SqlCommand("UpdatePriceProtectionAndDevFundStatus", conn, trans))
            {
                cmd.CommandTimeout = CommandTimeOut;
                cmd.CommandType = CommandType.StoredProcedure;
                cmd.Parameters.AddWithValue("@QuoteID", oQuote.QuotationID);
                if (SavePriceProtectionStatusSpecifically)
                {
                    // Convert.ToByte throws OverflowException if the status value lies outside 0
                    // to 255.
                    cmd.Parameters.AddWithValue("@PriceProtectionStatus", System.Convert.ToByte(oQuote.PriceProtectionStatus));
                    cmd.Parameters.AddWithValue("@PriceProtection", oQuote.PriceProtection);
                    cmd.Parameters.AddWithValue("@PriceProtectionDate", oQuote.PriceProtectionDate);
                }
                if (SaveDevFundSpecifically)
                {
                    cmd.Parameters.AddWithValue("@DevFundStatus", System.Convert.ToByte(oQuote.DevFundStatus));
                    // DateTime.MinValue marks an unset date and is sent as SQL NULL instead.
                    if (oQuote.DevFundDate != System.DateTime.MinValue)
                    {
                        cmd.Parameters.AddWithValue("@DevFundDate", oQuote.DevFundDate);
                    }
                    else
                    {
                        cmd.Parameters.AddWithValue("@DevFundDate", System.DBNull.Value);
                    }

                    cmd.Parameters.AddWithValue("@DevFundEst", oQuote.DevFundEst);
                    // The custom procedure runs on the same connection and transaction, before the
                    // update below executes, and only when the dev-fund group is being saved.
                    if (AppConfig != null && AppConfig.CustomStoredProcedureToExecuteOnSQLSave != string.Empty)
                    {
                        this.ExecuteCustomStoredProcedureOnSQLSave(oQuote, conn, trans);
                    }
                }

                // Any row count other than 1, including 0 when no quote matches, reports failure
                // and skips the timestamp and message steps.
                success = cmd.ExecuteNonQuery() == 1;

            }

            if (success)
            {
                this.SetLastUpdateTime(oQuote.QuotationID, GetServerTime(), conn, trans, "UpdatePriceProtectionAndDevFundStatuses");
                PostDownloadQuoteMessage(oQuote.QuotationID);
            }

            return success;
        }
          );
    }
}
