/*
 * Bundles an OLE DB connection with an additional-database ID, a vendor key and a brand ID, set
 * together by the constructor or one at a time through the properties.
 */
using System.Data.OleDb;

namespace ZALDETIA.PartsConfigurator.Data
{
    internal class PartsLocalDatabaseInfo
    {
        public OleDbConnection OleDbCon { get; set; }
        public int AdditionalDatabaseID { get; set; }
        public string PKVendor { get; set; }
        public int BrandID { get; set; }

        public PartsLocalDatabaseInfo(OleDbConnection oOleDbCon, int iAdditionalDatabaseID, string sPKVendor, int iBrandID)
        {
            OleDbCon = oOleDbCon;
            AdditionalDatabaseID = iAdditionalDatabaseID;
            PKVendor = sPKVendor;
            BrandID = iBrandID;
        }

        /// <summary>
        /// Starts with a new, unconfigured connection so OleDbCon is never null, while both IDs
        /// stay 0 and PKVendor stays null.
        /// </summary>
        public PartsLocalDatabaseInfo()
        {
            OleDbCon = new OleDbConnection();
        }
    }
}
