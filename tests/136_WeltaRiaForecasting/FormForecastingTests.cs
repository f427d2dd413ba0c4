/*
 * Opens the forecasting form over a temporary application folder on a booked quote and an open
 * quote. It checks that the booked quote's row comes up read-only, and that ticking the open
 * quote's row and accepting closes the dialog with OK. It also checks that only the open quote
 * gets Forecast and TempFlag. The grid field and the accept handler are non-public, so both are
 * reached by reflection.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Xunit;
using WeltaRia.Forecasting;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;

namespace Suite.Tests
{
    public class FormForecastingTests
    {
        [Fact]
        public void ABookedQuotesRowIsLockedAndAcceptTakesTheGridsFlagsIntoTheQuotes()
        {
            string dir = Path.Combine(Path.GetTempPath(), "fc-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            var app = new clsApplicationObject(new ApplicationObjectCreationParams
                { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true });
            // WasBooked is what is expected to lock row 0; nothing sorts the grid here, so the
            // list order keeps this quote first.
            var booked = new clsQuotation { QuotationID = Guid.NewGuid(), UserQuoteNumber = "1001", QuotationName = "Booked", WasBooked = true };
            var open = new clsQuotation { QuotationID = Guid.NewGuid(), UserQuoteNumber = "1002", QuotationName = "Open" };

            using (var form = new FormForecasting(null, app, new List<clsQuotation> { booked, open }, false, new List<Guid>(), null))
            {
                var grid = (DataGridView)typeof(FormForecasting).GetField("grdForecast", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
                Assert.True(grid.Rows[0].ReadOnly);
                // Only the open quote's row is ticked; row 0 is left as it was.
                grid.Rows[1].Cells[0].Value = true;
                typeof(FormForecasting).GetMethod("btnAccept_Click", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { null, EventArgs.Empty });
                // DialogResult is read inside the using block, before the form is disposed.
                Assert.Equal(DialogResult.OK, form.DialogResult);
            }
            Assert.True(open.Forecast && open.TempFlag);
            Assert.False(booked.Forecast || booked.TempFlag);
            Directory.Delete(dir, true);
        }
    }
}
