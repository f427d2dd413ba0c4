using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.PKTesting;

namespace Suite.Tests
{
    public class PKTestingConfiguratorContextTests
    {
        // A manufacturer imports a quote's lines as PK tests of a group: the import window offers the configurator
        // contexts the tests run in, each once under its name (the PK test editor and the run settings list them so too).
        [Fact]
        public void TheQuoteImportOffersEachConfiguratorContextOnce()
        {
            using (var import = new FormImportQuote(null, new ZALDETIA.ApplicationObject.clsApplicationObject(true), new PKTestGroup()))
            {
                var contexts = ((ComboBox)import.Controls.Find("cboContext", true)[0]).Items.Cast<KeyValuePair<string, int>>().Select(c => c.Value).ToList();

                Assert.Equal(contexts.Distinct(), contexts);
                Assert.Contains((int)WebConfiguratorContext.None, contexts);
                Assert.Contains((int)WebConfiguratorContext.TabletCenterPoint, contexts);
            }
        }
    }
}
