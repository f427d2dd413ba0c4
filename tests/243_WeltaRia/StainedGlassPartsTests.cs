using System;
using System.Collections;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Moq;
using WeltaRia;
using WeltaRia.Data;
using WeltaRia.DEC;
using ZALDETIA.CommonLibrary;
using Xunit;
using SGTitleBlock = WeltaRia.DEC.SGTitleBlock;

namespace Suite.Tests
{
    // The stained glass configurator's backer and title block tabs on a product database, opened through LocalDataAccess
    // as the configurator opens it.
    public class StainedGlassPartsTests
    {
        private static void WithStainedGlass(string[] sql, AStainedGlass design, Action test)
        {
            StainedGlassTests.WithStainedGlassData(
                new[] { "CREATE TABLE SG_Backer (Width text, Name text, PartNumber text, Description text, Type text)" }.Concat(sql).ToArray(), () =>
                {
                    SGHelper.oSG = design;
                    test();
                });
        }

        private static Mock<AStainedGlass> Design()
        {
            var design = new Mock<AStainedGlass>();
            design.Setup(d => d.Name).Returns("Rose");
            design.Setup(d => d.PrimeContainers).Returns(new ArrayList());
            design.Setup(d => d.SGList).Returns(new SGLayerList());
            design.Setup(d => d.ClusterList).Returns(new ClusterLayerList());
            return design;
        }

        // A backer part number that begins another catalogue number keeps its own catalogue entry when the design is
        // checked against the database.
        [Fact]
        public void ABackerKeepsItsOwnCatalogueEntryWhenAnotherNumberBeginsWithIt()
        {
            Backer backer = new Backer { Name = "Backer", PartNumber = "BK-10", Thickness = "0.125" };
            Mock<AStainedGlass> design = Design();
            design.Setup(d => d.Backer).Returns(backer);
            WithStainedGlass(new[]
            {
                "INSERT INTO SG_Backer VALUES ('0.25', 'Wide backer', 'BK-100', 'Quarter inch', 'Board')",
                "INSERT INTO SG_Backer VALUES ('0.125', 'Backer', 'BK-10', 'Eighth inch', 'Board')",
            }, design.Object, () =>
            {
                using (SGBacker tab = new SGBacker())
                {
                    tab.UpdateStatus += s => { };
                    tab.Initialize();

                    Assert.False(tab.CheckPartNumber());
                    Assert.Equal("BK-10", backer.PartNumber);
                    Assert.Equal("Eighth inch", backer.Description);
                }
            });
        }

        // The title block's ticks are stored as one number, backer first: with the backer unticked and the spacer ticked,
        // the reopened tab lists the spacer.
        [Fact]
        public void TheReopenedTitleBlockListsTheSpacerTickedWithTheBackerUnticked()
        {
            Spacer spacer = new Spacer { PartName = "Lead spacer", WidthInch = "1/4" };
            Mock<AStainedGlass> design = Design();
            design.Setup(d => d.Spacer).Returns(spacer);
            WithStainedGlass(new[] { "INSERT INTO SG_Dimension VALUES (1, 'TitleBlock', '11000')" }, design.Object, () =>
            {
                using (SGTitleBlock tab = new SGTitleBlock())
                {
                    tab.UpdateStatus += s => { };
                    tab.Initialize();
                    typeof(SGTitleBlock).GetMethod("btnRefresh_Click", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(tab, new object[] { null, EventArgs.Empty });

                    string text = ((TextBox)typeof(SGTitleBlock).GetField("txtText", BindingFlags.Instance | BindingFlags.NonPublic).GetValue(tab)).Text;
                    Assert.Equal("Rose\r\n\r\nSPACER: 1/4 Lead spacer\r\n", text);
                }
            });
        }

        // The common tab lists each cluster layer's part number; a layer with no pieces reads "Empty", as a glass
        // layer does.
        [Fact]
        public void AClusterLayerWithNoPiecesReadsEmpty()
        {
            ClusterLayer cluster = new ClusterLayer { Name = "Cluster 1", Pieces = new ClusterPieceList() };
            Mock<AStainedGlass> design = Design();
            design.Object.ClusterList.Add(cluster);
            SGHelper.oSG = design.Object;
            try
            {
                Assert.Equal("Empty", SGHelper.CheckClusterPartNumber("Cluster 1"));
            }
            finally
            {
                SGHelper.oSG = null;
            }
        }
    }
}
