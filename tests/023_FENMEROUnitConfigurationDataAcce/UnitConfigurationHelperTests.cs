/*
 * Zips a small unit configuration XML and reads it back through the helper in two formats. XML is
 * expected to give the unzipped text, and Native the stored bytes unchanged with the XML output
 * empty.
 */
using FENMERO.UnitConfigurationDataAccess;
using ZALDETIA.CommonLibrary.Quotation;
using Xunit;

namespace Suite.Tests
{
    public class UnitConfigurationHelperTests
    {
        [Fact]
        public void AStoredZippedUnitConfigurationIsGivenBackAsItsXmlOrAsStored()
        {
            const string xml = "<UnitConfiguration><Unit ID=\"1\" /></UnitConfiguration>";
            byte[] stored = ZALDETIA.CommonLibrary.Zip.ZipData(xml);

            UnitConfigurationHelper.LoadUnitConfigurationFromBinaryData(stored, new clsLineItemMaster(), null, DesiredUnitConfigurationFormat.XML, false, out string asXml, out byte[] native);
            Assert.Equal(xml, asXml);

            // The out variables are reused, so the Native call must itself set asXml to an empty
            // string.
            UnitConfigurationHelper.LoadUnitConfigurationFromBinaryData(stored, new clsLineItemMaster(), null, DesiredUnitConfigurationFormat.Native, false, out asXml, out native);
            Assert.Equal(stored, native);
            Assert.Equal(string.Empty, asXml);
        }
    }
}
