using System.Collections;
using WeltaRia.Data;
using Xunit;

namespace Suite.Tests
{
    public class NormalTreeNodeCloneTests
    {
        // A product tree loaded with its window sets clones with the window sets under their category.
        [Fact]
        public void ACategoryHoldingWindowSetsIsCloned()
        {
            var windowSet = new WindowSetTreeNode { ID = 42, WindowSetID = 42, DisplayName = "Slider 2-Lite" };
            var category = new NormalTreeNode { ID = 7, DisplayName = "Sliders", Children = new ArrayList { windowSet } };

            NormalTreeNode clone = category.Clone();

            Assert.Equal("Sliders", clone.DisplayName);
            Assert.Single(clone.Children);
            Assert.Equal(42, ((WindowSetTreeNode)clone.Children[0]).WindowSetID);
        }
    }
}
