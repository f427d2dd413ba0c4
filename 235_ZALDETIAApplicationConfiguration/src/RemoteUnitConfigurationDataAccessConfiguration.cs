/*
 * Bundles a connection string, the blob location kind, and the location, token and key strings for
 * unit configuration, plus the EnablePOFunctionality flag. Each value is set once in the
 * constructor and exposed through a get-only property.
 */
namespace ZALDETIA.ApplicationConfiguration
{
    public class RemoteUnitConfigurationDataAccessConfiguration
	{
		public RemoteUnitConfigurationDataAccessConfiguration(
			string connectionString,
            RemoteUnitConfigurationDataAccessConfiguration.UnitConfigurationBlobLocations unitConfigurationProvider,
			string unitConfigurationLocation,
			string unitConfigurationToken,
			string unitConfigurationKey,
			bool enablePoFunctionality)
		{
			ConnectionString = connectionString;
			UnitConfigurationProvider = unitConfigurationProvider;
			UnitConfigurationLocation = unitConfigurationLocation;
			UnitConfigurationToken = unitConfigurationToken;
			UnitConfigurationKey = unitConfigurationKey;
			EnablePOFunctionality = enablePoFunctionality;
		}

		public string ConnectionString { get; }

		public UnitConfigurationBlobLocations UnitConfigurationProvider { get; }

		public string UnitConfigurationLocation { get; }

		public string UnitConfigurationToken { get; }

		public string UnitConfigurationKey { get; }

		public bool EnablePOFunctionality { get; }

		/// <summary>
		/// Nested list of blob location kinds: zero is Unspecified and Azure is one.
		/// </summary>
		public enum UnitConfigurationBlobLocations
		{
			Unspecified = 0,

			Azure = 1
		}
	}
}
