/*
 * Builds a ClientsToInstallers table with one listed client and calls the form's private static
 * AddClients through reflection. The picked clients are that same client again and a new one.
 */
using System;
using System.Data;
using System.Reflection;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.StockUnits;
using ZALDETIA.GeneralUI;

namespace Suite.Tests
{
    public class FormClientsToInstallerTests
    {
        // Clients picked for an installer join its list with no charges, for windows; one already listed is not added twice.
        [Fact]
        public void PickedClientsJoinTheInstallersListOnce()
        {
            var clients = new DataTable("ClientsToInstallers");
            // Column types mirror what the assertions compare: text for names and IDs, Guid for
            // ClientID, and int for the charges and installer type, so the boxed int comparisons
            // match.
            foreach (var col in new[] { "ClientName", "IntegrationID" }) clients.Columns.Add(col, typeof(string));
            clients.Columns.Add("ClientID", typeof(Guid));
            foreach (var col in new[] { "Charge", "CustomerCharge", "ManufacturerCharge", "InstallerType" }) clients.Columns.Add(col, typeof(int));
            var listed = Guid.NewGuid();
            // The listed row has Charge 25 and InstallerType 5, so an unchanged 25 after the call
            // shows that the repeated ClientID neither overwrote the row nor added one.
            clients.Rows.Add("Listed", "L1", listed, 25, 1, 0, 5);

            var add = typeof(FormClientsToInstaller).GetMethod("AddClients", BindingFlags.NonPublic | BindingFlags.Static);
            add.Invoke(null, new object[] { clients, new[] {
                new ClientSearchInformation { ClientID = listed, ClientName = "Listed" },
                new ClientSearchInformation { ClientID = Guid.NewGuid(), ClientName = "New", IntegrationID = "N1" } } });

            Assert.Equal(2, clients.Rows.Count);
            Assert.Equal(25, clients.Rows[0]["Charge"]);
            Assert.Equal("New", clients.Rows[1]["ClientName"]);
            // The new row gets Charge 0 and the Windows line type, cast to int because the column
            // holds int.
            Assert.Equal(0, clients.Rows[1]["Charge"]);
            Assert.Equal((int)InstallationLineType.Windows, clients.Rows[1]["InstallerType"]);
        }
    }
}
