/*
 * Initializes the client grouping hierarchy control from a temp configuration and a Moq data
 * access with no hierarchies and one client, so the membership grid has a single row. The row's
 * assign cell is set to false and HandleCellSelection is called twice on it with no grid element
 * hit, checking that each call flips the value.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using Moq;
using TenTec.Windows.iGridLib;
using Xunit;
using ZALDETIA.AdministrativeUI;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.IDataAccess;

namespace Suite.Tests
{
    public class ClientGroupingHierarchyClickTests
    {
        // The client tree with its assign column: a click in the assign cell beside the box ticks an unticked client,
        // and a second click unticks it again.
        [Fact]
        public void ClickBesideTheBoxTogglesTheClient()
        {
            string dir = Path.Combine(Path.GetTempPath(), "cg-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            // The encrypted base configuration gives RemoteServer1; paradigmIP.config is left
            // empty.
            new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            var data = new Mock<ARemoteDataAccessSQL> { DefaultValue = DefaultValue.Mock };
            // An empty hierarchy list leaves the client with no existing grouping, so its assign
            // state comes only from what the test sets.
            data.Setup(d => d.GetAllClientGroupingHierarchies()).Returns(new ClientGroupingHierarchyList());
            var clients = new DataSet();
            DataTable table = clients.Tables.Add();
            table.Columns.Add("ClientID", typeof(Guid));
            table.Columns.Add("ClientName", typeof(string));
            table.Columns.Add("IntegrationID", typeof(string));
            table.Columns.Add("IntegrationID2", typeof(string));
            table.Rows.Add(Guid.NewGuid(), "Harbor Windows", "H1", "");
            data.Setup(d => d.GetAllClients(true, It.IsAny<ClientFilter>(), false)).Returns(clients);

            using (var ctrl = new CtrlClientGroupingHierarchy())
            {
                ctrl.Initialize(new clsApplicationConfiguration(dir), data.Object, false, false, false, false, false, false, true);
                iGrid grid = ctrl.iGridMembership;
                Assert.Equal(1, grid.Rows.Count);
                iGCell cell = grid.Rows[0].Cells[CtrlClientGroupingHierarchy.COLKEY_ASSIGNED];
                // Starting from false makes the first call's expected result known, whatever the
                // control set when it built the row.
                cell.Value = false;

                // Passing iGElemControl.None tells the handler no element inside the cell was hit,
                // the path for a click beside the box.
                ctrl.HandleCellSelection(0, cell.ColIndex, iGElemControl.None);
                Assert.Equal(true, cell.Value);
                ctrl.HandleCellSelection(0, cell.ColIndex, iGElemControl.None);
                Assert.Equal(false, cell.Value);
            }
        }
    }
}
