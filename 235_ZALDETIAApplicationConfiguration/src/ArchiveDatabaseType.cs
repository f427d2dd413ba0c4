/*
 * Enumerates archive database kinds, each with an explicit integer value from zero to six.
 */
namespace ZALDETIA.ApplicationConfiguration
{
	public enum ArchiveDatabaseType
	{
		CenterPoint = 0,

		CalnoVio = 1,

		TrackPoint = 2,

		FENMERO = 3,
		ProductionDatabase = 4,
		Warehouse = 5,
		Tablet = 6,
	}
}
