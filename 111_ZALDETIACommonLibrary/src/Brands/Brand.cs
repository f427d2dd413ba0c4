// Brand: one product brand and its PK database. BrandsHelper fills it from the Brands table and the HotFixDatabases
// table; performance data, preferences and the quote read it.
using System.Data.SqlClient;

namespace ZALDETIA.CommonLibrary.Brands
{
    public class Brand
    {
        public int BrandID { get; set; }
        public BrandStatus Status { get; set; }
        public string BackendName { get; set; }
        public string DisplayName { get; set; }
        public string DatabaseName { get; set; }
        public string Description { get; set; }
        public string ProductTreeImageLocation { get; set; }
        public string PKVendorBackendName { get; set; }
        public int PublishBrandID { get; set; }
        public bool IsTopLevel { get; set; }
        public string InfoLinkURL { get; set; }
        public string InfoLinkIconURL { get; set; }
        public string InfoLinkToolTipMessage { get; set; }
        public bool UseRandomBaseAddresses { get; set; }
        public int StartingBaseAddress { get; set; }
        public bool DefinesNomenclature { get; set; }
        public bool IsHotFix { get; set; }
        public bool IsHotFixMainDB { get; set; }
        public int PKVersion { get; set; }
        /// <summary>The path of the brand's local product knowledge database file.</summary>
        public string LocalDatabaseLocation { get; set; }
        /// <summary>The connection string of the brand's SQL Server database (named by 147's BOM generator).</summary>
        public string SqlConnectionString { get; set; }

        /// <summary>
        /// A hotfix database gets an ID of its own, above every real brand's (BrandsHelper.SetHotFixBrandIDs).
        /// </summary>
        public void SetHotFixBrandID(int brandID)
        {
            BrandID = brandID;
        }

        /// <summary>
        /// The brand's connection: the Paradigm Plus connection (its server and login) pointed at the brand's database.
        /// </summary>
        public void SetSqlConnectionFromParadigmConnection(string paradigmPlusConnectionString)
        {
            SqlConnectionString = CreateBrandedParadigmPlusConnectionStringFromParadigmPlusConnectionString(paradigmPlusConnectionString, DatabaseName);
        }

        /// <summary>
        /// The same SQL Server connection string pointed at the brand's database.
        /// </summary>
        public static string CreateBrandedParadigmPlusConnectionStringFromParadigmPlusConnectionString(string connectionString, string databaseName)
        {
            SqlConnectionStringBuilder builder = new SqlConnectionStringBuilder(connectionString);
            builder.InitialCatalog = databaseName;
            return builder.ConnectionString;
        }

        // Named by 059's window and door configurator: the main PK brand (ID 0, BrandsHelper.GetDefaultBrand), a brand's
        // copy for one configurator session with its connections cleared, and a connection to a brand's versioned database.
        public bool IsMainDB { get { return BrandID == 0; } }

        public Brand Clone()
        {
            return (Brand)MemberwiseClone();
        }

        public void ClearConnectionStrings()
        {
            SqlConnectionString = null;
            LocalDatabaseLocation = null;
        }

        /// <summary>The versioned database's name is the catalog with the version appended ("DemoPK" at 23 is "DemoPK23").</summary>
        public static string CreateVersionedParadigmPlusConnectionStringFromUnversionedParadigmPlusConnectionString(string connectionString, int pkVersion)
        {
            SqlConnectionStringBuilder builder = new SqlConnectionStringBuilder(connectionString);
            builder.InitialCatalog = builder.InitialCatalog + pkVersion.ToString();
            return builder.ConnectionString;
        }
    }
}
