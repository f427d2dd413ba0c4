/*
 * Checks PKToolsConfig for the BOM generator. LoadConfiguration reads editor.config and
 * bomgenerator.config from the folder of the assembly that holds PKToolsConfig.
 * SetBrandInformation then swaps the database name inside the ParadigmPlus connection string. Both
 * files are written next to that assembly and deleted afterwards, whether or not the assertions
 * pass.
 */
using System.IO;
using WeltaRia;
using Xunit;
using ZALDETIA.CommonLibrary.Brands;

namespace Suite.Tests
{
    public class PKToolsConfigTests
    {
        // The PK tools read editor.config beside them, then their own file (the BOM generator's bomgenerator.config,
        // in Setting Name/Value form), whose connection string wins; a brand switches the PK database by name, and no
        // brand switches back.
        [Fact]
        public void TheBomGeneratorReadsItsSettingsAndSwitchesTheDatabaseByBrand()
        {
            string folder = Path.GetDirectoryName(typeof(PKToolsConfig).Assembly.Location);
            string editorConfig = Path.Combine(folder, "editor.config");
            string bomConfig = Path.Combine(folder, "bomgenerator.config");
            File.WriteAllText(editorConfig, "<config SqlServerConnectionString=\"Server=pk1;Database=ParadigmPlus\" " +
                "CenterPointConnectionString=\"Server=pk1;Database=Centerpoint\" MaximumTreeTags=\"35\" />");
            File.WriteAllText(bomConfig, "<Settings><Setting Name=\"ConnectionString\" Value=\"Server=bom;Database=ParadigmPlus\" />" +
                "<Setting Name=\"MaximumTreeTags\" Value=\"99\" /></Settings>");
            try
            {
                var config = new PKToolsConfig(PKToolsConfig.PKTools.BOMGenerator);
                config.LoadConfiguration();
                // The BOM file's ConnectionString setting replaces editor.config's
                // SqlServerConnectionString.
                Assert.Equal("Server=bom;Database=ParadigmPlus", config.ParadigmPlusConnectionString);
                Assert.Equal("Server=pk1;Database=Centerpoint", config.CenterpointConnectionString);
                // MaximumTreeTags comes from editor.config (35); the 99 in bomgenerator.config is
                // not what MaxTreeTags shows.
                Assert.Equal(35, config.MaxTreeTags);
                // LoadedPKToolsFile stays false here, although the BOM file's connection string
                // was applied.
                Assert.False(config.LoadedPKToolsFile);
                // The local Centerpoint database is the file Centerpoint.mdb in that same folder.
                Assert.Equal(Path.Combine(folder, "Centerpoint.mdb"), config.LocalCenterPointDatabase);

                // Only the Database part changes, from ParadigmPlus to the brand's
                // ParadigmPlusOak; the server bom is kept.
                config.SetBrandInformation(new Brand { DatabaseName = "ParadigmPlusOak" });
                Assert.Equal("Server=bom;Database=ParadigmPlusOak", config.PPlusConnectionString);
                // A null brand restores the database name that was loaded.
                config.SetBrandInformation(null);
                Assert.Equal("Server=bom;Database=ParadigmPlus", config.PPlusConnectionString);
            }
            finally
            {
                File.Delete(editorConfig);
                File.Delete(bomConfig);
            }
        }
    }
}
