/*
 * Routes unit configuration reads and writes between an optional blob store and SQL Server. When
 * the blob layer reports Enabled, reads try blob first and fall back to SQL on a null result, and
 * existence checks accept a hit in either store. Otherwise every call goes straight to SQL. A save
 * goes wholly to one store: with blob enabled, the blob layer writes the bytes and calls back into
 * the SQL layer to record metadata and dates.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Threading.Tasks;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.History;

namespace FENMERO.UnitConfigurationDataAccess
{
	public class DataAccess
	{
		private Action<UnitDataAccessLoggingMessage> _loggingAction;

		public DataAccess(Configuration configuration, Action<UnitDataAccessLoggingMessage> loggingAction = null)
		{
			_loggingAction = loggingAction;
			SqlDataAccess = new DataAccessSql(configuration.SqlConfig);
			// A null BlobConfig, as left by the one-argument Configuration constructor, or an
			// unconfigured one leaves the blob layer with Enabled false, so every call below uses
			// SQL alone.
			BlobDataAccess = new DataAccessAzureBlob(configuration.BlobConfig);
		}

		public DataAccess(Configuration.SqlConfiguration sqlConfiguration, UnitConfigurationBlobStorageConfiguration configuration, Action<UnitDataAccessLoggingMessage> loggingAction = null)
		{
			_loggingAction = loggingAction;
			SqlDataAccess = new DataAccessSql(sqlConfiguration);
			// StorageType is cast straight to ProviderTypes, so its numeric values must line up
			// with NotSpecified 0, Azure 1 and Disk 2.
			BlobDataAccess = new DataAccessAzureBlob(new Configuration.BlobConfiguration((Configuration.BlobConfiguration.ProviderTypes)configuration.StorageType, configuration.StorageLocation, configuration.Token, configuration.UnitConfigurationKey));
		}


		public IBlobDataAccess BlobDataAccess { get; }
		private DataAccessSql SqlDataAccess { get; }

		#region Methods

		public UnitConfigurationResult ObtainUnitConfiguration(Guid lineItemMasterId)
		{
			if(BlobDataAccess.Enabled)
			{
				// The blob loader is handed to the SQL layer as a delegate, while the overload
				// below gets none.
				return SqlDataAccess.ObtainUnitConfiguration(lineItemMasterId, BlobDataAccess.LoadUnitConfigHash);
			}
			return SqlDataAccess.ObtainUnitConfiguration(lineItemMasterId);
		}

		public async Task<UnitConfigurationResult> ObtainUnitConfigurationAsync(Guid lineItemMasterId)
		{
			if(BlobDataAccess.Enabled)
			{
				return await SqlDataAccess.ObtainUnitConfigurationAsync(lineItemMasterId, BlobDataAccess.LoadUnitConfigHash).ConfigureAwait(false);
			}
			return await SqlDataAccess.ObtainUnitConfigurationAsync(lineItemMasterId).ConfigureAwait(false);
		}

		/// <summary>
		/// Aquires all line item ids for a given line item master.
		/// </summary>
		/// <param name="lineItemMasterId">Unique id for any line item in the master</param>
		public Dictionary<Guid, List<Guid>> AcquireLineItemIDsForLineItemMaster(Guid lineItemMasterId)
		{
			return SqlDataAccess.AcquireLineItemIDsForLineItemMaster(lineItemMasterId);
		}

		public void SaveUnitConfigHash(bool isUnitConfigurationLoaded, string hashCode, int checkSum, string oldHashCode,
			int oldCheckSum, byte[] unitConfigurationNative, Func<byte[]> historyData, object syncLocker)
		{
			if(BlobDataAccess.Enabled)
			{
				// The SQL date update and metadata insert are passed in as callbacks, and the blob
				// layer runs them inside a lock on syncLocker, so syncLocker must not be null
				// here. The argument order differs from the SQL overload: the byte data comes
				// before the old hash and checksum.
				BlobDataAccess.SaveUnitConfigHash(isUnitConfigurationLoaded, hashCode, checkSum, unitConfigurationNative, historyData, 
					oldHashCode, oldCheckSum, SqlDataAccess.UpdateUnitConfigHashDate, SqlDataAccess.AddUnitConfigHash, syncLocker);
			}
			else
			{
				SqlDataAccess.SaveUnitConfigHash(isUnitConfigurationLoaded, hashCode, checkSum, oldHashCode, 
					oldCheckSum,	unitConfigurationNative, historyData, syncLocker);
			}
		}

		public byte[] LoadAttributeHistoryXml(Guid lineitemMasterId, string hashCode, int checkDigit, SqlConnection conn, SqlTransaction trans)
		{
			if(BlobDataAccess.Enabled && lineitemMasterId == Guid.Empty) // line item is only Guid.Empty if it was a pplus config
			{
				byte[] data = BlobDataAccess.LoadAttributeHistoryXml(hashCode, checkDigit);
				if(data != null)
					return data;
			}
			// Reached when blob storage is off, when the id is not Guid.Empty, or when the blob
			// returned no data. A new HistoryService is built on each call from the SQL connection
			// string and uses the caller's connection and transaction.
			HistoryServiceConfiguration hsConfig = new HistoryServiceConfiguration(null, SqlDataAccess.ConnectionString);
			HistoryService hs = new HistoryService(hsConfig);
			return hs.LoadAttributeHistoryXml(lineitemMasterId, hashCode, checkDigit, conn, trans);
		}

		public byte[] LoadUnitConfigHash(string hashCode, int checkDigit)
		{
			if(BlobDataAccess.Enabled)
			{
				byte[] data = BlobDataAccess.LoadUnitConfigHash(hashCode, checkDigit);
				// Null covers both a missing blob and a zero-length one, and either case falls
				// through to SQL.
				if(data != null)
					return data;
			}
			return SqlDataAccess.LoadUnitConfigHash(hashCode, checkDigit);
		}

		public bool UnitHashAttributeXmlExists(string hashCode, int checkDigit)
		{
			if(BlobDataAccess.Enabled)
			{
				if(BlobDataAccess.UnitHashAttributeXmlExists(hashCode, checkDigit))
					return true;
			}
			return SqlDataAccess.UnitHashAttributeXmlExists(hashCode, checkDigit);
		}

		public bool UnitHashAttributeXmlExists(string hashCode, int checkDigit, SqlConnection pplusConn, SqlTransaction trans)
		{
			if(BlobDataAccess.Enabled)
			{
				if(BlobDataAccess.UnitHashAttributeXmlExists(hashCode, checkDigit))
					return true;
			}
			return SqlDataAccess.UnitHashAttributeXmlExists(hashCode, checkDigit, pplusConn, trans);
		}

		public bool UnitHashExists(string hashCode, int checkDigit, bool checkAttributeXml)
		{
			if(BlobDataAccess.Enabled)
			{
				if(BlobDataAccess.UnitHashExists(hashCode, checkDigit, checkAttributeXml))
					return true;
			}
			return SqlDataAccess.UnitHashExists(hashCode, checkDigit, checkAttributeXml);
		}

		public bool UnitHashExists(string hashCode, int checkDigit, bool checkAttributeXml, SqlConnection pplusConn, int commandTimeOut, SqlTransaction trans)
		{
			bool blob = false;
			if(BlobDataAccess.Enabled)
			{
				blob = BlobDataAccess.UnitHashExists(hashCode, checkDigit, checkAttributeXml);
			}
			// Unlike the overloads above, SQL is queried even when the blob already answered true,
			// so the command always runs on the caller's connection and transaction.
			bool sql = SqlDataAccess.UnitHashExists(hashCode, checkDigit, checkAttributeXml, pplusConn, commandTimeOut, trans);
			return blob || sql;
		}

		#endregion
	}

}
