/*
 * Builds an application object over a temporary folder that holds an encrypted configuration file
 * and an empty per-site one. It then opens the forecasting form on two quotes listed out of number
 * order, sorts the form's private grid by its second column and ticks the first row. Finally it
 * calls the private accept handler by reflection. The assertions expect the flags on the quote
 * whose number is in the ticked row after the sort, so a row's position before sorting does not
 * decide which quote it flags.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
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
    public class FormForecastingSortedGridTests
    {
        // The user sorts the grid by quote number and ticks the row of quote 1001: accepting flags that quote, not the
        // quote that was first in the list.
        [Fact]
        public void AfterSortingTheGridTheTickedRowsFlagGoesToItsOwnQuote()
        {
            string dir = Path.Combine(Path.GetTempPath(), "fcs-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            var app = new clsApplicationObject(new ApplicationObjectCreationParams
                { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true });
            // Quote 1002 is listed ahead of 1001, so an ascending sort moves 1001 from row 1 up to
            // row 0.
            var second = new clsQuotation { QuotationID = Guid.NewGuid(), UserQuoteNumber = "1002", QuotationName = "Second" };
            var first = new clsQuotation { QuotationID = Guid.NewGuid(), UserQuoteNumber = "1001", QuotationName = "First" };

            using (var form = new FormForecasting(null, app, new List<clsQuotation> { second, first }, false, new List<Guid>(), null))
            {
                var grid = (DataGridView)typeof(FormForecasting).GetField("grdForecast", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
                // Column 1 holds the quote number and column 0 the tick box, as the next two lines
                // show.
                grid.Sort(grid.Columns[1], ListSortDirection.Ascending);
                Assert.Equal("1001", grid.Rows[0].Cells[1].Value);
                grid.Rows[0].Cells[0].Value = true;
                // The handler is private, so it is looked up by reflection and invoked with a null
                // sender.
                typeof(FormForecasting).GetMethod("btnAccept_Click", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, new object[] { null, EventArgs.Empty });
            }
            // Both Forecast and TempFlag are expected set on 1001 and neither on 1002.
            Assert.True(first.Forecast && first.TempFlag);
            Assert.False(second.Forecast || second.TempFlag);
            Directory.Delete(dir, true);
        }
    }
}
