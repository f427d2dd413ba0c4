/*
 * Opens the store view form over a Moq data access with one client and one rule for it, picks the
 * client and calls the private Submit handler twice by reflection. The grid must then hold that
 * rule once and one grouping, on the brand column, so a second submit replaces the rows and
 * grouping instead of adding to them. The application object comes from ServerLogsTests.App with
 * this folder and the mock.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Moq;
using TenTec.Windows.iGridLib;
using Xunit;
using ZALDETIA.AdministrativeUI;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.CentralizedProductFiltering;
using ZALDETIA.IDataAccess;

namespace Suite.Tests
{
    public class CentralizedFilteringRulesStoreViewTests
    {
        // The store view of the centralized product filter rules: submitting a client shows its rules grouped by
        // brand, once, however often the user submits.
        [Fact]
        public void SubmitGroupsTheRulesByBrandOnce()
        {
            string dir = Path.Combine(Path.GetTempPath(), "sv-" + Guid.NewGuid().ToString("N"));
            // With DefaultValue.Mock, calls that are not set up return a mock for mockable return
            // types instead of null, so the form can call members the test does not configure.
            var data = new Mock<ARemoteDataAccessSQL> { DefaultValue = DefaultValue.Mock };
            var app = ServerLogsTests.App(dir, data.Object);
            Guid clientId = Guid.NewGuid();
            // Returns a new DataSet on each call, so every read by the form gets its own table
            // rather than one shared and possibly changed instance.
            DataSet Clients()
            {
                var clients = new DataSet();
                DataTable table = clients.Tables.Add();
                table.Columns.Add("ClientID", typeof(Guid));
                table.Columns.Add("ClientName", typeof(string));
                table.Columns.Add("IntegrationID", typeof(string));
                table.Columns.Add("IntegrationID2", typeof(string));
                table.Rows.Add(clientId, "Harbor Windows", "H1", "");
                return clients;
            }
            // Both GetAllClients overloads are set up, so the form gets the same client table
            // whichever one it calls.
            data.Setup(d => d.GetAllClients(true, ClientFilter.ShowActive)).Returns(Clients);
            data.Setup(d => d.GetAllClients(true, It.IsAny<ClientFilter>(), false)).Returns(Clients);
            data.Setup(d => d.GetBrandsAllowed(It.IsAny<BrandFilterType>(), It.IsAny<Guid>(), null, true)).Returns((List<int>)null);
            data.Setup(d => d.LoadCentralizedProductFilterRulesForClient(clientId, CentralizedProductFilterRulesSearchType.Clients))
                .Returns(() => new List<CentralizedProductFilterRuleForStoreView> {
                    new CentralizedProductFilterRuleForStoreView { RuleID = 5, BrandID = 1, BrandName = "Northline", TargetActionDescription = "Hide grilles", ConditionDescription = "For Harbor Windows" } });

            using (var form = new FormCentralizedFilteringRulesStoreView(app, null))
            {
                T Field<T>(string name) => (T)typeof(FormCentralizedFilteringRulesStoreView).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
                // Setting index 1 needs at least two entries in the combo; the test relies on the
                // client being the second.
                Field<ComboBox>("cboClients").SelectedIndex = 1;
                MethodInfo submit = typeof(FormCentralizedFilteringRulesStoreView).GetMethod("btnSubmit_Click", BindingFlags.NonPublic | BindingFlags.Instance);
                // The handler is private, so it is found by name and invoked with the form as
                // sender.
                submit.Invoke(form, new object[] { form, EventArgs.Empty });
                submit.Invoke(form, new object[] { form, EventArgs.Empty });

                iGrid grid = Field<iGrid>("iGridItems");
                // One row after two submits shows the second did not append the rule again.
                Assert.Equal(1, grid.Rows.Count);
                Assert.Equal(1, grid.GroupObject.Count);
                // The single grouping must sit on the BRAND column's index.
                Assert.Equal(grid.Cols["BRAND"].Index, grid.GroupObject[0].ColIndex);
            }
        }
    }
}
