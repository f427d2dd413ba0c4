using ZALDETIA.BOMGenerator.Logic;
using ZALDETIA.BOMGenerator.Logic.DataObjects.Other;
using Xunit;

namespace Suite.Tests
{
    public class BOMGeneratorScriptAndCloneTests
    {
        // A hook whose start and end nodes hold no script tag has no existing script.
        [Fact]
        public void AHookWithoutAScriptTagHasAnEmptyScript()
        {
            HelperClassSettings settings = new HelperClassSettings { ConnectionString = "Data Source=127.0.0.1,1;Initial Catalog=BOM;Connect Timeout=1" };
            AdvancedHelperClass helper = new AdvancedHelperClass(settings);
            PKScriptHook hook = new PKScriptHook { Name = "Init" };

            Assert.Equal("", helper.NewGetExistingHookScript(hook, "Script <CSHook_Init> no tag here </CSHook_Init>"));
        }

        // A cloned assembly keeps a copy of its parent assembly.
        [Fact]
        public void AClonedAssemblyKeepsItsParent()
        {
            var parent = new ZALDETIA.BOMGenerator.Logic.BaseObjects.Assembly("1", "Frame");
            var child = new ZALDETIA.BOMGenerator.Logic.BaseObjects.Assembly("2", "Sash") { ParentAssembly = parent };

            var clone = (ZALDETIA.BOMGenerator.Logic.BaseObjects.Assembly)child.Clone();

            Assert.Equal("1", clone.ParentAssemblyID);
        }
    }
}
