/*
 * Builds a quote that carries warranty information, opens the WarrantyInfo window on it, and reads
 * the window's text boxes and grid by control name. The application object is made from a
 * temporary folder that holds the two configuration files it is given. The folder is deleted
 * afterwards whatever the outcome.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.QuoteManagement;

namespace Suite.Tests
{
    public class WarrantyInfoTests
    {
        // The quote's warranty window shows what was saved with the quote: the original order, the vintage month by
        // name and year, and the original order's lines in the grid.
        [Fact]
        public void ShowsTheQuotesSavedWarrantyInformation()
        {
            string dir = Path.Combine(Path.GetTempPath(), "wi-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            // Both files must exist before the application object is made from dir;
            // SkipLocalDataAccessInitialization keeps it from opening a local database.
            new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            try
            {
                var app = new clsApplicationObject(new ApplicationObjectCreationParams
                    { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true });
                var quote = new clsQuotation();
                // VintageMonth 3 is expected to show as the name "March", and VintageYear 2019 as
                // its digits.
                quote.WarrantyInfo = new QuoteWarrantyInfo { OriginalOrderID = "SO-42", VintageMonth = 3, VintageYear = 2019 };
                quote.WarrantyInfo.LineItems.Add(new QuoteWarrantyLineItem { ID = 5, LineNumber = 2, ItemNumber = 1, Description = "Casement" });

                using (var form = new WarrantyInfo(null, quote, app, false))
                {
                    Assert.Equal("SO-42", form.Controls.Find("txtPrevOrderNo", true)[0].Text);
                    Assert.Equal("March", form.Controls.Find("txtVintageMonth", true)[0].Text);
                    Assert.Equal("2019", form.Controls.Find("txtVintageYear", true)[0].Text);
                    // The text boxes are checked before Show, but the grid's rows are read only
                    // after the form is shown.
                    var grid = (DataGridView)form.Controls.Find("dgvLineItems", true)[0];
                    form.Show();
                    // Row 0, column index 2 is where the line's Description is expected.
                    Assert.Equal("Casement", grid.Rows[0].Cells[2].Value.ToString());
                }
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }
    }
}
