using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Threading.Tasks;
using Azure;
using Azure.Storage.Blobs;
using Azure.Storage.Blobs.Models;

namespace FENMERO.UnitConfigurationDataAccess
{
	/// <summary>
	/// Stores configurations and attribute history as blobs under one container; keys are
	/// "&lt;folder&gt;/unitconfigurations/&lt;hash&gt;-&lt;digit&gt;" and
	/// "&lt;folder&gt;/unitattributes/&lt;hash&gt;-&lt;digit&gt;".
	/// </summary>
	internal class DataAccessAzureBlob : IBlobDataAccess
	{
		#region Fields

		private BlobContainerClient _container;
		private string _folderConfig;
		private string _folderAttribute;
		private readonly Configuration.BlobConfiguration _configuration;
		private bool _setupComplete;
		private readonly object _setup = new object();

		#endregion

		#region Constructors

		public DataAccessAzureBlob(Configuration.BlobConfiguration configuration)
		{
			if(configuration != null && configuration.IsConfigured)
			{
				_configuration = configuration;
				Enabled = true;
			}
		}

		#endregion

		public bool Enabled { get; }

		#region Public Methods

		public bool UnitHashExists(string hashCode, int checkDigit, bool checkAttributeXml)
		{
			if(!Enabled)
				return false;

			if(string.IsNullOrEmpty(hashCode))
				return false;

			SetupContainers();

			BlobClient config = _container.GetBlobClient(GenerateKeyForConfig(hashCode, checkDigit));
			// With checkAttributeXml, both the configuration and attribute blobs must exist for a
			// true result.
			if(!checkAttributeXml)
				return config.Exists();

			BlobClient attribute = _container.GetBlobClient(GenerateKeyForAttribute(hashCode, checkDigit));

			if(config.Exists())
				return attribute.Exists();

			return false;
		}

		public bool UnitHashAttributeXmlExists(string hashCode, int checkDigit)
		{
			if(!Enabled)
				return false;

			if(string.IsNullOrEmpty(hashCode))
				return false;

			SetupContainers();

			var attr =  _container.GetBlobClient(GenerateKeyForAttribute(hashCode, checkDigit));
			return attr.Exists();
		}

		/// <summary>
		/// The whole save runs under the caller's syncLocker, so the existence check and insert are
		/// serialised only among callers sharing that object.
		/// </summary>
		public void SaveUnitConfigHash(bool isUnitConfigurationLoaded, string hashCode, int checkSum, byte[] unitConfigurationNative, 
			Func<byte[]> historyData, string oldHashCode, int oldCheckSum, Action<string, int> updateLastModifiedDateForHash, 
			Action<string, int, string, int> InsertMetaDataRecord, object syncLocker)
		{
			if(!Enabled)
				return;

			if(string.IsNullOrEmpty(hashCode))
				return;

			SetupContainers();

			lock(syncLocker)
			{
				// When the configuration was not freshly loaded, only the SQL date and the blob's
				// lastsave metadata are touched; a missing blob is not created.
				if(!isUnitConfigurationLoaded)   // Only update the last modified date. Unit configuration is loaded from cache.
				{
					updateLastModifiedDateForHash(hashCode, checkSum);

					// Update the Azure blob date.
					BlobClient blob = _container.GetBlobClient(GenerateKeyForConfig(hashCode, checkSum));
					if(blob.Exists())
					{
						var metadata = new Dictionary<string, string>();
						metadata.Add(LastSave, DateTime.UtcNow.ToString("o"));
						// SetMetadata replaces all metadata on the blob, so only lastsave remains
						// afterwards.
						blob.SetMetadata(metadata);
					}
					return;
				}

				//
				// INSERT...
				//

				// Check to make sure the unit config needs to be inserted.  If not other data must be updated.
				if(!UnitHashExists(hashCode, checkSum, false))	// The key will hold the config...
				{
					// Get the xml attributes from unit config.
					byte[] histData = historyData();

					// Insert the unit config hash.
					InsertMetaDataRecord(hashCode, checkSum, oldHashCode, oldCheckSum);
					// The SQL metadata record is written before the blob upload; an upload failure
					// leaves the SQL record without a blob.
					AddUnitConfigHash(hashCode, checkSum, unitConfigurationNative, histData);
					return;
				}

				//
				// UPDATE PROCESSES...
				//

				// Only the last save date needs to be updated on a unit configuration blob.
				BlobClient config = _container.GetBlobClient(GenerateKeyForConfig(hashCode, checkSum));
				if(config.Exists())
				{
					var metadata = new Dictionary<string, string>();
					metadata.Add(LastSave, DateTime.UtcNow.ToString("o"));
					config.SetMetadata(metadata);
				}

				// Update the Unit History Xml -- It is possible to save a unit configuration without history, 
				// then save again with history.
				byte[] xml = historyData();
				// History is added only if non-empty and not already stored, so existing history
				// is never overwritten.
				if(xml != null
					&& xml.Length > 0
					&& !UnitHashAttributeXmlExists(hashCode, checkSum))
				{
					AddAttributeHistoryXmlToUnitConfigHash(hashCode, checkSum, xml);
				}

				// VersionHashDate
				updateLastModifiedDateForHash(hashCode, checkSum);
			}

		}

		public async Task<byte[]> LoadUnitConfigHashAsync(string hashCode, int checkDigit)
		{
			if(!Enabled)
				return null;

			if(string.IsNullOrEmpty(hashCode))
				return null;

			SetupContainers();

			BlobClient blob = _container.GetBlobClient(GenerateKeyForConfig(hashCode, checkDigit));
			if(await blob.ExistsAsync().ConfigureAwait(false))
			{
				using(MemoryStream stream = new MemoryStream())
				{
					await blob.DownloadToAsync(stream).ConfigureAwait(false);
					// A zero-length blob is treated the same as a missing one and yields null.
					if(stream.CanRead
						&& stream.Length > 0)
						return stream.ToArray();
				}
			}
			return null;
		}

		public byte[] LoadUnitConfigHash(string hashCode, int checkDigit)
		{
			if(!Enabled)
				return null;

			if(string.IsNullOrEmpty(hashCode))
				return null;

			SetupContainers();

			BlobClient blob = _container.GetBlobClient(GenerateKeyForConfig(hashCode, checkDigit));
			if(blob.Exists())
			{
				using(MemoryStream stream = new MemoryStream())
				{
					blob.DownloadTo(stream);
					if(stream.CanRead
						&& stream.Length > 0)
						return stream.ToArray();
				}
			}
			return null;
		}

		public byte[] LoadAttributeHistoryXml(string hashCode, int checkDigit)
		{
			if(!Enabled)
				return null;

			if(string.IsNullOrEmpty(hashCode))
				return null;

			SetupContainers();

			BlobClient blob = _container.GetBlobClient(GenerateKeyForAttribute(hashCode, checkDigit));
			if(blob.Exists())
			{
				using(MemoryStream stream = new MemoryStream())
				{
					blob.DownloadTo(stream);
					if(stream.CanRead
						&& stream.Length > 0)
						return stream.ToArray();
				}
			}
			return null;
		}

		public void AddUnitConfigHash(string hashCode, int checkDigit, byte[] unitConfiguration, byte[] historyData)
		{
			if(!Enabled)
				return;

			if(string.IsNullOrEmpty(hashCode))
				return;

			// A null or empty configuration skips both the configuration and the history upload.
			if(unitConfiguration == null
				|| unitConfiguration.Length <= 0)
				return;

			SetupContainers();

			BlobClient blob = _container.GetBlobClient(GenerateKeyForConfig(hashCode, checkDigit));
			if(!blob.Exists())
			{
				// This should stop from the possibility of this happening.  (Race condition) w/o using locks.
				// Using locks -- we are not sure how the blob will be used at the time of coding.
				// WHAT IF -- Two (2) processes try at the same time to save a config to an azure blob.  (
				//	Process A: UnitHashExists returns false
				//	Process B: UnitHashExists returns false
				//	Process A: Saves the unit configuration
				//	Process B: ERROR!! -- It would otherwise overwrite the unit configuration.
				BlobUploadOptions options = new BlobUploadOptions
				{
					Conditions = new BlobRequestConditions()	{IfNoneMatch = new ETag("*")},		// stop it from overwriting if the blob exists
					Metadata = new Dictionary<string, string> { { LastSave, DateTime.UtcNow.ToString("o") } }
				};
				using(MemoryStream stream = new MemoryStream(unitConfiguration))
				{
					blob.Upload(stream, options);
				}
			}
			AddAttributeHistoryXmlToUnitConfigHash(hashCode, checkDigit, historyData);
		}

		public void AddAttributeHistoryXmlToUnitConfigHash(string hashCode, int checkDigit, byte[] data)
		{
			if(!Enabled)
				return;

			if(string.IsNullOrEmpty(hashCode))
				return;

			// As with the configuration, a null or empty history array is not uploaded.
			if(data == null
				|| data.Length <= 0)
				return;

			SetupContainers();
			BlobClient blob = _container.GetBlobClient(GenerateKeyForAttribute(hashCode, checkDigit));
			if(!blob.Exists())
			{
				// This should stop from the possibility of this happening.  (Race condition) w/o using locks.
				// Using locks -- we are not sure how the blob will be used at the time of coding.
				// WHAT IF -- Two (2) processes try at the same time to save a config to an azure blob.  (
				//	Process A: UnitHashExists returns false
				//	Process B: UnitHashExists returns false
				//	Process A: Saves the unit configuration
				//	Process B: ERROR!! -- It would otherwise overwrite the unit configuration.
				BlobUploadOptions options = new BlobUploadOptions
				{
					Conditions = new BlobRequestConditions()	{IfNoneMatch = new ETag("*")},	// Prevents overwriting
					Metadata = new Dictionary<string, string> { { LastSave, DateTime.UtcNow.ToString("o") } }
				};
				using(MemoryStream stream = new MemoryStream(data))
				{
					blob.Upload(stream, options);
				}
			}
		}

		#endregion

		#region Methods

		/// <summary>
		/// Parses the location once, double-checked under a lock; _setupComplete is set last so
		/// other threads never see a half-built container or folder names.
		/// </summary>
		private void SetupContainers()
		{
			if(!Enabled)
				return;

			if(_setupComplete)
				return;

			lock(_setup)
			{
				if(_setupComplete)
					return;

				//
				// Expected Input:  <storage location>/ConfigurationData/werfqwerqaaa/
				// Container:  /ConfigurationData
				// Sub Folder: /werfqwerqaaa/
				//

				string token = _configuration.Token;

				// The token is appended after "?" below, so a leading "?" is stripped to avoid a
				// doubled separator.
				if(token.StartsWith("?"))
					token = token.Substring(1);

				Uri uri = new Uri(_configuration.Location);

				bool throwError = false;
				if(uri.Segments.Length < 3)
				{
					throwError = true;
				}
				else
				{
					if(uri.Segments[0].Trim().Length == 0
						|| uri.Segments[1].Trim().Length == 0
						|| uri.Segments[2].Trim().Length == 0)
					{
						throwError = true;
					}
					else if(uri.Segments[2].Trim() == "/")
					{
						throwError = true;
					}
				}

				if(throwError)
				{
					throw new Exception(string.Format("{0} does not appear to contain a sub-folder to store configurations. A container and a sub folder are required.", uri)
						+ Environment.NewLine
						+ "i.e."
						+ Environment.NewLine
						+ "https://azure/customer/cusomter-dev/");
				}

				// Azure only wants the top level container in the Uri.
				Uri topUri = new Uri(uri.Scheme + ":\\\\" + uri.Host + uri.Segments[0] + uri.Segments[1] + "?" + token);
				_container = new BlobContainerClient(topUri);

				// Create the folder names.  This builds off of the uri and removes the leading / that comes in the segments.
				StringBuilder sb = new StringBuilder();
				for(int i = 2; i < uri.Segments.Length; i++)
				{
					sb.Append(uri.Segments[i]);
				}
				// Joins every segment from the third on, so "a/b/" yields folder "a/b" once the
				// trailing slash is removed.
				string folder = sb.ToString();

				// Remove the tailing / if it exists.
				if(folder.EndsWith("/"))
					folder = folder.Substring(0, folder.Length - 1);

				// Decorate the folder for easier use in the system.
				_folderConfig = folder + UnitConfigurationStorage;
				_folderAttribute = folder + AttributeXmlStorage;
				_setupComplete = true;
			}
		}

		private string GenerateKeyForConfig(string hashCode, int checkDigit)
		{
			// The hash is trimmed so padded values map to the same key; a null hash would throw,
			// which callers prevent by checking for empty first.
			return string.Format("{0}{1}-{2}", _folderConfig, hashCode.Trim(), checkDigit);
		}

		private string GenerateKeyForAttribute(string hashCode, int checkDigit)
		{
			return string.Format("{0}{1}-{2}", _folderAttribute, hashCode.Trim(), checkDigit);
		}

		#endregion

		#region Constants

		private const string LastSave = "lastsave";
		const string UnitConfigurationStorage = "/unitconfigurations/";
		const string AttributeXmlStorage = "/unitattributes/";

		#endregion
	}

}
