// StandardQuote: the dealer integration framework's quote, declared nowhere in the checkout; written from its callers
// (055 ARemoteDataAccessSQL.LoadIntegrationQuoteInfo, 121 RemoteDataAccessSQL.106/107, 216).
namespace ZALDETIA.DealerIntegration.Framework
{
    public class StandardQuote
    {
    }
}
