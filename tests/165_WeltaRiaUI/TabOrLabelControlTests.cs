using System;
using System.Windows.Forms;
using WeltaRia.UI;
using Xunit;

namespace Suite.Tests
{
    public class TabOrLabelControlTests
    {
        // The configurator's tab strip: each added tab shows its control; removing a tab (with no release handler)
        // disposes that tab's control and leaves the others.
        [Fact]
        public void RemovingATabDisposesItsControlAndKeepsTheOthers()
        {
            using (var form = new Form())
            using (var tabs = new TabOrLabelControl())
            {
                form.Controls.Add(tabs);
                tabs.Initialize(false, false, false);
                var first = new Label();
                var second = new Label();
                tabs.AddTab(new TabOrLabelControl.TabInfo(first, "Windows", "Windows", Guid.NewGuid()));
                tabs.AddTab(new TabOrLabelControl.TabInfo(second, "Doors", "Doors", Guid.NewGuid()));
                form.Show();
                Assert.Equal(2, tabs.TabCount);

                tabs.RemoveTabAt(0);

                Assert.Equal(1, tabs.TabCount);
                Assert.True(first.IsDisposed);
                Assert.False(second.IsDisposed);
                Assert.Same(second, tabs.Tabs[0].ControlA);
            }
        }
    }
}
