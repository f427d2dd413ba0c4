/*
 * Calls the price-protection form's private CalcAndUpdate for one line whose invoice date is a
 * year before the last protected day. It then reads the credit cell of the first grid row through
 * private fields and expects NONE. A helper writes the encrypted and plain config files that the
 * application object reads from a temporary folder.
 */
using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CenterpointUI;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;

namespace Suite.Tests
{
    public class PriceProtectionCreditWindowTests
    {
        /// <summary>
        /// Creates the folder itself, so callers may pass a path that does not exist yet.
        /// </summary>
        private static clsApplicationObject NewAppObject(string dir)
        {
            Directory.CreateDirectory(dir);
            new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            return new clsApplicationObject(new ApplicationObjectCreationParams
                { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true });
        }

        // An invoice from a year before the last protected day is outside the six-month window: its line gets no credit.
        [Fact]
        public void AnInvoiceAYearBeforeTheLastProtectedDayGetsNoCredit()
        {
            string dir = Path.Combine(Path.GetTempPath(), "pp-" + Guid.NewGuid().ToString("N"));
            DateTime lastProtectedDay = new DateTime(2024, 6, 30);
            // One door at a dealer price of 80, ordered once.
            var line = new clsLineItem { Number = 1, Description = "Door", DealerPrice = 80 };
            line.POLineItem.OrderQty = 1;

            using (var form = new FormPriceProtectionCalculation(new clsQuotation(), NewAppObject(dir), null, lastProtectedDay, null, false))
            {
                // The arguments are the line, 1, a new GUID, 100.0 and the invoice date; the date,
                // set one year before the last protected day, is what decides the credit here.
                typeof(FormPriceProtectionCalculation).GetMethod("CalcAndUpdate", BindingFlags.NonPublic | BindingFlags.Instance)
                    .Invoke(form, new object[] { line, 1, Guid.NewGuid(), 100.0, lastProtectedDay.AddYears(-1) });

                // Both members are private, so reflection reads the grid and the credit column;
                // the column's Index picks the cell within the row.
                var grid = (DataGridView)typeof(FormPriceProtectionCalculation).GetField("dgvProtectedItems", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
                var credit = (DataGridViewColumn)typeof(FormPriceProtectionCalculation).GetField("clmCredit", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
                // The line's row is read at index 0, so the call is expected to have put a row in
                // the grid even though no credit applies.
                Assert.Equal("NONE", grid.Rows[0].Cells[credit.Index].Value);
            }
            Directory.Delete(dir, true);
        }
    }
}
