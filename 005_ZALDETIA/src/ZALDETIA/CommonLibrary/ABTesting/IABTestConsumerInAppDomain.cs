/*
 * The same four operations with byte-array payloads and a broker identified by Guid.
 */
using System;

namespace ZALDETIA.CommonLibrary.ABTesting
{
	public interface IABTestConsumerInAppDomain
	{
		byte[] GetSerializedEvaluatedTestCodes();
		void SetABTestDefinitions(byte[] definitions);
		void SetEvaluatedABTestCodes(byte[] evaluatedCodes);
		void SetBroker(Guid brokerID);
	}
}
