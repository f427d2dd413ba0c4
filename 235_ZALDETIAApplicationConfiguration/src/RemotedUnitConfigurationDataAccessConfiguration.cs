/*
 * Stores a connection string and the EnablePOFunctionality flag, both fixed at construction and
 * exposed through get-only properties.
 */
namespace ZALDETIA.ApplicationConfiguration
{
    public class RemotedUnitConfigurationDataAccessConfiguration
	{
		public  RemotedUnitConfigurationDataAccessConfiguration(
			string connectionString,
			bool enablePOFunctionality)
		{
			ConnectionString = connectionString;
			EnablePOFunctionality = enablePOFunctionality;
		}

		public string ConnectionString { get; }

		public bool EnablePOFunctionality { get; }
	}
}
