/*
 * Three user kinds, each with an alias: Manufacturer, Client and Dealer equal Internal, External
 * and Disconnected.
 */
namespace ZALDETIA.CommonLibrary.PerformanceData
{
	public enum UserTypes
	{
		Internal,
		External,
		Disconnected,
		Manufacturer = Internal, Client = External, Dealer = Disconnected
	}
}
