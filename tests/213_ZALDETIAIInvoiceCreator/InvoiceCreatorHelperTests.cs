/*
 * Writes a report through the stream InvoiceCreatorHelper returns for a file ending in .ENC, then
 * checks the file holds none of the plain text and that Encryption.Decrypt gives back exactly what
 * was written.
 */
using System.IO;
using System.Text;
using Xunit;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.IInvoiceCreator;

namespace Suite.Tests
{
    public class InvoiceCreatorHelperTests
    {
        [Fact]
        public void AnEncPackageIsWrittenEncryptedWithTheSuitesKey()
        {
            string path = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".ENC");
            byte[] report = Encoding.UTF8.GetBytes("<QuotePackage>quote 1001</QuotePackage>");
            // Disposing the stream finishes the write before the file is read back below.
            using (Stream s = InvoiceCreatorHelper.GetReportSaveToFileStream(new FileInfo(path)))
                s.Write(report, 0, report.Length);

            Assert.DoesNotContain("quote 1001", File.ReadAllText(path));
            Assert.Equal("<QuotePackage>quote 1001</QuotePackage>", new Encryption().Decrypt(path));
            File.Delete(path);
        }
    }
}
