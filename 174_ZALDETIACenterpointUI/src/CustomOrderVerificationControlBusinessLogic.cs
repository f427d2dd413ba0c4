/*
 * Treats a quotation as booked or ordered when its book date or its first order date is later than
 * DateTime.MinValue.
 */
using ZALDETIA.CommonLibrary.Quotation;

namespace ZALDETIA.CenterpointUI
{
    public static class CustomOrderVerificationControlBusinessLogic
    {
        public static bool QuoteWasBookedOrOrdered(clsQuotation quote)
        {
            return quote.BookDate > System.DateTime.MinValue || quote.FirstOrderDate > System.DateTime.MinValue;
        }
    }
}
