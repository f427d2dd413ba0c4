/*
 * Builds an ABTestEvaluator for a quote from its test codes, the application's A/B test
 * definitions, and a new CachingBraberenQueryBroker that answers data queries against that quote
 * and programming points, caching in MemoryCache.Default.
 */
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.ABTesting;
using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;
using System.Runtime.Caching;

namespace ApplicationQuery.Broker
{
    public static class ABTestHelper
    {
        public static ABTestEvaluator CreateABTestEvaluator(clsApplicationObject appObject, AProgrammingPoints programmingPoints, clsQuotation quote)
        {
            return (new ABTestEvaluator(
                quote.TestCodes,
                appObject.GetABTestDefinitions(),
                new CachingBraberenQueryBroker(appObject, quote, programmingPoints)
                ));
        }

        /// <summary>
        /// Extension form with the quote as the receiver; it only reorders the arguments and
        /// forwards to the overload above.
        /// </summary>
        public static ABTestEvaluator CreateABTestEvaluator(this clsQuotation quote, clsApplicationObject appObject, AProgrammingPoints programmingPoints)
        {
            return (CreateABTestEvaluator(appObject, programmingPoints, quote));
        }
    }
}
