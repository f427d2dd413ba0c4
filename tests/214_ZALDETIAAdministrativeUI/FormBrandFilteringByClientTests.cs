/*
 * Creates an application object from a temp configuration with local data access skipped, gives it
 * a Moq data access offering three brands of which two are allowed and an empty client table, and
 * opens the brand filtering form. Reflection on the inner control then checks the brand combo: the
 * prompt first, the allowed brands in display-name order, the prompt selected, and the save button
 * disabled.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Moq;
using Xunit;
using ZALDETIA.AdministrativeUI;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.IDataAccess;

namespace Suite.Tests
{
    public class FormBrandFilteringByClientTests
    {
        // The main window's brand filtering by client: the brand list holds the prompt, then the brands the user may
        // see, by display name; nothing is editable until a brand is chosen.
        [Fact]
        public void OpensWithThePromptThenTheAllowedBrandsByNameAndSaveDisabled()
        {
            string dir = Path.Combine(Path.GetTempPath(), "bf-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            // Local data access initialization is skipped, so only the remote data access set
            // below is used.
            var app = new clsApplicationObject(new ApplicationObjectCreationParams
                { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true });
            var data = new Mock<ARemoteDataAccessSQL> { DefaultValue = DefaultValue.Mock };
            data.Setup(d => d.GetCPBrands(true)).Returns(new CPBrandList {
                new CPBrand { BrandID = 2, DisplayName = "Zeta" }, new CPBrand { BrandID = 3, DisplayName = "Mid" }, new CPBrand { BrandID = 1, DisplayName = "Alpha" } });
            // Allowed IDs 1 and 2 keep Alpha and Zeta; Mid, with ID 3, must be left out.
            data.Setup(d => d.GetBrandsAllowed(It.IsAny<BrandFilterType>(), It.IsAny<Guid>(), null, true)).Returns(new List<int> { 1, 2 });
            var clients = new System.Data.DataSet();
            // The client data set holds one table with no columns or rows.
            clients.Tables.Add();
            data.Setup(d => d.GetAllClients(true, It.IsAny<ClientFilter>(), false)).Returns(clients);
            app.RemoteDataAccessSQL = data.Object;

            using (var form = new FormBrandFilteringByClient(app, null))
            {
                var ctrl = (CtrlBrandFilteringByClient)typeof(FormBrandFilteringByClient)
                    .GetField("ctrlBrandFilteringByClient", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
                T Field<T>(string name) => (T)typeof(CtrlBrandFilteringByClient).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(ctrl);
                var brands = Field<ToolStripComboBox>("cboBrands");
                Assert.Equal(new[] { "<Select a brand>", "Alpha", "Zeta" },
                    brands.Items.Cast<object>().Select(i => i is CPBrand b ? b.DisplayName : i.ToString()).ToArray());
                // Index 0 is the prompt, so no brand is chosen when the form opens.
                Assert.Equal(0, brands.SelectedIndex);
                Assert.False(Field<Button>("btnSaveBrand").Enabled);
            }
        }
    }
}
