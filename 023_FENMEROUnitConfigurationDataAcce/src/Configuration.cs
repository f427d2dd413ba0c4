/*
 * Holds the settings DataAccess needs: a SQL connection string and optional blob storage settings.
 * Both are set once through the constructors and exposed as get-only properties. The one-argument
 * constructor leaves BlobConfig null, which switches the blob layer off.
 */
using System;

namespace FENMERO.UnitConfigurationDataAccess
{
	public class Configuration
	{
		public Configuration(SqlConfiguration configuration) : this(configuration, null)
		{
		}

		public Configuration(SqlConfiguration configuration, BlobConfiguration blobConfiguration)
		{
			SqlConfig = configuration;
			BlobConfig = blobConfiguration;
		}

		public SqlConfiguration SqlConfig { get; }

		public BlobConfiguration BlobConfig { get; }

		public class BlobConfiguration
		{
			public enum ProviderTypes
			{
				NotSpecified = 0,
				Azure,
				Disk
			}

			public BlobConfiguration(ProviderTypes type, string location, string token, string key)
			{
				ProviderType = type;
				Location = location;
				Token = token;
				Key = key;
			}

			public string Location { get; }
			public string Token { get; }
			public string Key { get; }

			public ProviderTypes ProviderType { get; }

			public bool IsConfigured
			{
				get
				{
					// Only Azure with a non-empty Location and Token counts as configured, and Key
					// plays no part in this check. Any other provider value, Disk included, falls
					// to the default branch and throws NotImplementedException.
					switch(ProviderType)
					{
						case ProviderTypes.NotSpecified:
							return false;

						case ProviderTypes.Azure:
							return !string.IsNullOrEmpty(Location) && !string.IsNullOrEmpty(Token);

						default:
							throw new NotImplementedException(string.Format("{0}", ProviderType));
					}
				}
			} 
		}

		public class SqlConfiguration
		{
			public SqlConfiguration(string sqlConnection)
			{
				SqlConnectionString = sqlConnection;
			}

			public string SqlConnectionString { get; }
		}
	}
}
