/*
 * Contract for handing a component AB test definitions, prior codes and a query broker, and
 * reading back its evaluated codes.
 */
namespace ZALDETIA.CommonLibrary.ABTesting
{
	public interface IABTestConsumer
	{
		ABTestCodeCollection GetEvaluatedTestCodes();
		void SetABTestDefinitions(ABTestDefinitionCollection definitions);
		void SetEvaluatedABTestCodes(ABTestCodeCollection evaluatedCodes);
		void SetBroker(ApplicationQuery.Broker.IQueryBroker broker);
	}
}
