/*
 * Checks three pieces of the parts configurator's data layer. LocalDataAccess must reject a
 * database file that is missing. ReadPartNodes must turn reader rows into tree nodes.
 * SecurityRestrictionForTree must turn a user's security XML into SQL filters on the part tree.
 * The node and security checks run on in-memory data, so no database is needed.
 */
using System;
using System.Data;
using System.IO;
using Xunit;
using ZALDETIA.PartsConfigurator;
using ZALDETIA.PartsConfigurator.Data;

namespace Suite.Tests
{
    public class PartsConfiguratorDataTests
    {
        [Fact]
        public void TheLocalPartsCatalogueRefusesADatabaseThatIsNotThere()
        {
            IDataAccess data = new LocalDataAccess();
            string missing = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".mdb");

            Assert.Throws<FileNotFoundException>(() => data.Initialize(missing, false, null, null, null, 0, null, false, null, null, null, null, false, null));
        }

        [Fact]
        public void PartRowsBecomePartNodesLabelledByDescriptionAndMarkedWhenObsolete()
        {
            DataTable table = new DataTable();
            // Typing every column as object lets any cell hold DBNull.
            foreach (string column in "ID PartNumber PartExtendedDescription ObsoleteDate Stock".Split(' '))
                table.Columns.Add(column, typeof(object));
            table.Rows.Add(1, "P-1", "Hinge", DBNull.Value, true);
            // This row has no description, an obsolete date of yesterday and no stock flag, so its
            // label falls back to the part number with the obsolete prefix and its tooltip comes
            // from NullDescriptionPartNumber.
            table.Rows.Add(2, "P-2", DBNull.Value, DateTime.Today.AddDays(-1), DBNull.Value);

            // The 3 is carried into each node's AdditionalDatabaseID.
            var nodes = DataAccessCommon.ReadPartNodes(table.CreateDataReader(), 3);

            Assert.Equal(PartTreeNodeType.Part, nodes[0].Type);
            Assert.Equal(3, nodes[0].AdditionalDatabaseID);
            Assert.Equal("Hinge", nodes[0].Label);
            Assert.True(nodes[0].StockItem);
            // If Obsolete were empty, the next check would pass on the bare part number alone and
            // prove nothing about the prefix.
            Assert.False(string.IsNullOrEmpty(Strings.Obsolete));
            Assert.Equal(Strings.Obsolete + "P-2", nodes[1].Label);
            Assert.Equal(string.Format(Strings.NullDescriptionPartNumber, "P-2"), nodes[1].ToolTip);
        }

        [Fact]
        public void TheTreeLeavesOutTheBranchesAndWindowsetsTheUsersSecurityHides()
        {
            // The non-numeric ID "x" is dropped; only 12 reaches the IN list below.
            string security = "<Security><Configurators><Configurator Name=\"ParadigmPlus\">" +
                "<TreeID><ID Value=\"12\"/><ID Value=\"x\"/></TreeID><Windowsets><WS ID=\"4\"/></Windowsets></Configurator></Configurators></Security>";

            Assert.Equal(" AND not exists (SELECT PartTreeID FROM WindowTreeToPartTree WHERE PartTreeID = ID AND WindowTreeID in (12))" +
                " AND not exists (SELECT PartTreeID FROM WindowSetsToPartTree WHERE PartTreeID = ID AND WSID in (4))",
                DataAccessCommon.SecurityRestrictionForTree(security));
            // With no security XML, the tree gets no restriction at all.
            Assert.Equal("", DataAccessCommon.SecurityRestrictionForTree(null));
        }
    }
}
