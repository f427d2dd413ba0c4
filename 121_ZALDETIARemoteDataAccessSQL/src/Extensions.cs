using System;
using ZALDETIA.ApplicationConfiguration;
using BlobConfiguration = FENMERO.UnitConfigurationDataAccess.Configuration.BlobConfiguration;

namespace ZALDETIA.RemoteDataAccessSQL
{
    internal static class Extensions
    {
        /// <summary>
        /// Only Disc and NotSpecified (the SQL database) have a mapping; any other value throws, so a
        /// new storage type needs a case here.
        /// </summary>
        public static BlobConfiguration.ProviderTypes Convert(this BlobStorageType type)
        {
            switch (type)
            {
                case BlobStorageType.Disc:
                    return BlobConfiguration.ProviderTypes.Disk;
                case BlobStorageType.NotSpecified:
                    // no blob store: the unit configurations stay in the SQL database
                    return BlobConfiguration.ProviderTypes.NotSpecified;
                default:
                    throw new NotImplementedException(string.Format("{0}", type));
            }
        }
    }
}
