// The dealer integration framework's standard quote generation (the interface the quote processor implements and its
// return codes), used by QuoteProcessor; Program writes the code's number to Outputs.xml, where 0 is success and 1 a
// failure, the value it starts from.
namespace ZALDETIA.DealerIntegration.Framework
{
    public enum StandardQuoteGenerationReturnCode
    {
        Success = 0,
        FatalError = 1,
        UnableToFindApplicationVersion,
        ApplicationVersionMatches,
        UnableToRetrieveQuote,
        UnableToGetClients,
        UserDoesNotHavePermissionsToClient,
        UserDoesNotHavePermissionToImportAllQuotes,
        UnableToRetrieveStrayInfo,
        UnableToUpdateQuoteDealerIntegrationFlag,
        UnableToRetrieveLineItemInfo
    }

    /// <summary>Makes the standard quote XML of a quote: the code, the serialization and the error text.</summary>
    public interface IApplicationStandardQuoteGeneration
    {
        StandardQuoteGenerationReturnCode ReturnCode { get; }
        string StandardQuoteSerialization { get; }
        string Error { get; }
    }
}
