/*
 * Holds the settings for one parts database: its connection string, schema version, brand
 * exclusions and the client and discount data used with it. SetClientInfoAndDiscounts takes the
 * caller's client and discounts, or uses the entry keyed by PKVendor when vendor clients apply.
 */
using System;
using System.Collections.Generic;
using ZALDETIA.CommonLibrary;

namespace ZALDETIA.PartsConfigurator.Data
{
  internal class PartsDatabaseInfo
  {
    public string DatabaseConnectionString { get; set; }
    public int AdditionalDatabaseID { get; set; }

    public List<int> BrandExclusionsForClientGrouping { get; set; }
    public bool LoadedBrandExclusionForClientGrouping { get; set; }

    /// <summary>
    /// Null means the version is unknown, and HasSchema then reports every version as present.
    /// </summary>
    public PartSchemaVersion? SchemaVersion { get; set; }
    public DataProviderType? DataProviderType { get; set; }

    public ClientInfo ClientInfo { get; private set; }
    public DiscountInfoList Discounts { get; private set; }

    public String PKVendor { get; set; }

    public PartsDatabaseInfo()
    {
      BrandExclusionsForClientGrouping = new List<int>();
      LoadedBrandExclusionForClientGrouping = false;
      SchemaVersion = null;
      AdditionalDatabaseID = 0;
    }

    public bool HasSchema(PartSchemaVersion version)
    {
      // With no version set this returns true for any request; otherwise it is true only when the
      // stored version is at least the requested one.
      return SchemaVersion.HasValue ? SchemaVersion.Value >= version : true;
    }

    public void SetClientInfoAndDiscounts(ClientInfo client, DiscountInfoList discounts, bool vendorPKUsesVendorClients, Dictionary<string, ConfiguratorInfoByPKVendor> pkVendorConfiguratorInfoByBackendName)
    {
      ClientInfo = client;
      Discounts = discounts;
      // The caller's values stay unless vendor clients are used and PKVendor is non-empty.
      if (vendorPKUsesVendorClients && !string.IsNullOrEmpty(PKVendor))
      {
        if (pkVendorConfiguratorInfoByBackendName != null && pkVendorConfiguratorInfoByBackendName.ContainsKey(PKVendor))
        {
          ClientInfo = pkVendorConfiguratorInfoByBackendName[PKVendor].ClientInfo;
          Discounts = pkVendorConfiguratorInfoByBackendName[PKVendor].Discounts;
        }
        else
        {
          // When the map is null or lacks PKVendor, the caller's values are dropped for an empty
          // ClientInfo and null Discounts.
          ClientInfo = new ZALDETIA.CommonLibrary.ClientInfo();
          Discounts = null;
        }
      }
    }
  }
}
