// PKToolsVersionValidation, used by formUnitTest, whose brand list checks that a PK database fits these PK tools before
// it is used. A database fits when its schema version (its DBSchema table, read as the PK script generator reads it) is
// the newest one the tools know (the last DBSchemaVersions member).
using System;
using System.Linq;
using System.Windows.Forms;
using ZALDETIA.CommonLibrary.Brands;

namespace WeltaRia
{
    public static class PKToolsVersionValidation
    {
        /// <summary>The schema version these PK tools are built for.</summary>
        public static DBSchemaVersions ToolsSchemaVersion
        {
            get { return Enum.GetValues(typeof(DBSchemaVersions)).Cast<DBSchemaVersions>().Max(); }
        }

        /// <summary>
        /// Whether the database behind the connection string has the tools' schema version. Only a SQL Server database
        /// (remote) is read; the form checks no other.
        /// </summary>
        public static bool Validate(string connectionString, bool remote)
        {
            return !remote || WeltaRiaEditor.PKScriptGenerator.DataAccess.DBSchema(connectionString) == ToolsSchemaVersion;
        }

        public static bool Validate(Brand brand, bool remote)
        {
            return Validate(brand.SqlConnectionString, remote);
        }

        public static void DisplayBrandErrorMessage(string brandName, string caption)
        {
            MessageBox.Show(string.Format("The {0} database does not match this version of the PK tools (schema version {1}).", brandName, (int)ToolsSchemaVersion),
                caption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }

        public static void DisplayBrandErrorMessage(Brand brand, string caption)
        {
            DisplayBrandErrorMessage(brand.DisplayName, caption);
        }

        public static void DisplayNoMatchingBrandsErrorMessage(string caption)
        {
            MessageBox.Show(string.Format("No PK database matches this version of the PK tools (schema version {0}).", (int)ToolsSchemaVersion),
                caption, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }
    }
}
