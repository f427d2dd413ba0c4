using System;
using System.Linq;
using System.Windows.Forms;
using Moq;
using WeltaRia;
using WeltaRia.Data;
using WeltaRia.DEC;
using Xunit;

namespace Suite.Tests
{
    public class DECFormTests
    {
        // The classic configurator on a group of one one-window unit, whose wrapping line's libraries are the
        // test's own (their members answer empty).
        private static DECForm Open(bool readOnly)
        {
            Mock<IAppDataAccess> da = new Mock<IAppDataAccess> { DefaultValue = DefaultValue.Mock };
            da.Setup(d => d.GetGrilleEngine()).Returns(new Mock<AGrilleEngine>().Object);
            da.Setup(d => d.GetAllWindowSetStandards(It.IsAny<int>(), It.IsAny<ZALDETIA.CommonLibrary.ZALDETIAArrayList>())).Returns(new StandardList());
            WindowGroup group = new WindowGroup(da.Object, null);
            group.LibraryObject = new Mock<MIREVELLibrary> { DefaultValue = DefaultValue.Mock }.Object;
            ParadigmPlusAppConfig config = new ParadigmPlusAppConfig((string)null);
            group.ParadigmPlusAppConfig = config;
            Windowset ws = new Windowset(da.Object);
            ws.Windows.Add(new Window { SubUnitType = SubUnitTypes.Normal, ID = Guid.NewGuid() });
            group.WindowSets.Add(ws);
            MullWindowGroups line = new MullWindowGroups();
            line.CommonDLL = new Mock<MIREVELCommon> { DefaultValue = DefaultValue.Mock }.Object;
            line.WrappingDLL = new Mock<MIREVELWrapping> { DefaultValue = DefaultValue.Mock }.Object;
            group.mullWindowGroups = new MullWindowGroupList { line };
            return new DECForm(group, false, null, null, false, false, null, default(ZALDETIA.CommonLibrary.Quotation.SpecialOrderStatus), 0, readOnly, 0, false, false,
                new ConfiguratorAppObject(AppDomain.CurrentDomain.BaseDirectory, config, null), false, new ZALDETIA.CommonLibrary.PerformanceData.ConfigurationSessionPerformanceInfo(), null);
        }

        [Fact]
        public void TheClassicConfiguratorReportsCancelUntilAcceptedAndAcceptOnlyWhenNotReadOnly()
        {
            foreach (bool readOnly in new[] { false, true })
            {
                using (DECForm form = Open(readOnly))
                {
                    form.Show();
                    Assert.Equal(DecDialogResults.Cancel, ((IDecInterface)form).DecDialogResult);

                    ((Button)form.Controls.Find("btnAccept", true).Single()).PerformClick();

                    Assert.Equal(readOnly ? DecDialogResults.Cancel : DecDialogResults.Accept, ((IDecInterface)form).DecDialogResult);
                }
            }
        }
    }
}
