/*
 * Carries two values set once in the constructor, a database location and the
 * EnablePOFunctionality flag, through get-only properties.
 */
namespace ZALDETIA.ApplicationConfiguration
{
    public class LocalUnitConfigurationDataAccessConfiguration
	{
		public LocalUnitConfigurationDataAccessConfiguration(
			string databaseLocation,
			bool enablePOFunctionality)
		{
			DatabaseLocation = databaseLocation;

			EnablePOFunctionality = enablePOFunctionality;
		}

		public string DatabaseLocation { get; }

		public bool EnablePOFunctionality { get; }
	}
}
