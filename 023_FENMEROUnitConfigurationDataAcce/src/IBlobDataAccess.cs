/*
 * Declares storage for unit configuration blobs keyed by a hash code plus check digit, each of
 * which can also carry attribute history XML. Implementations report whether they are enabled.
 * Saving takes the history data as a delegate, along with callbacks that update a hash's
 * last-modified date and insert a metadata record, plus a lock object for the caller's
 * synchronisation.
 */
using System;
using System.Data.SqlClient;
using System.Threading.Tasks;

using Azure.Core;
using Azure.Storage.Blobs;
using Azure.Storage.Blobs.Models;


namespace FENMERO.UnitConfigurationDataAccess
{
    public interface IBlobDataAccess
    {
        bool Enabled { get; }

        /// <summary>
        /// The flag lets an existence check also require the attribute history XML to be present.
        /// </summary>
        bool UnitHashExists(string hashCode, int checkDigit, bool checkAttributeXml);
        bool UnitHashAttributeXmlExists(string hashCode, int checkDigit);
        void SaveUnitConfigHash(bool isUnitConfigurationLoaded, string hashCode, int checkSum, byte[] unitConfigurationNative, Func<byte[]> historyData, string oldHashCode, int oldCheckSum, Action<string, int> updateLastModifiedDateForHash, Action<string, int, string, int> InsertMetaDataRecord, object syncLocker);
        Task<byte[]> LoadUnitConfigHashAsync(string hashCode, int checkDigit);
        byte[] LoadUnitConfigHash(string hashCode, int checkDigit);
        byte[] LoadAttributeHistoryXml(string hashCode, int checkDigit);
        void AddUnitConfigHash(string hashCode, int checkDigit, byte[] unitConfiguration, byte[] historyData);
        void AddAttributeHistoryXmlToUnitConfigHash(string hashCode, int checkDigit, byte[] data);
    }
}
