/*
 * Tests the CommissionSplit dialog without showing it. Each test builds the dialog with an
 * application configuration on a fresh temp folder and sets its rep list. It then invokes one
 * private event handler by reflection and reads the result from public properties or, through
 * Field, from private controls. The folder is deleted after the using block has disposed the
 * dialog.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using WeltaRia;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;

namespace Suite.Tests
{
    public class CommissionSplitTests
    {
        // A split whose first row has no commission yet and whose other two reps make the 100 percent: Accept keeps both reps.
        [Fact]
        public void Accept_KeepsTheRepsAfterARowWithoutCommission()
        {
            string folder = Path.Combine(Path.GetTempPath(), "cs" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            Guid bob = Guid.NewGuid();
            using (var dialog = new CommissionSplit(null, new clsApplicationConfiguration(folder, true)))
            {
                // Commissions 0, 60 and 40: the last two make the 100 percent and Ann's row has
                // none yet.
                dialog.SalesRepList = new List<SalesRep>
                {
                    new SalesRep { RepName = "Ann", SalesRepCode = "A1", SalesRepID = Guid.NewGuid(), Commission = 0 },
                    new SalesRep { RepName = "Bob", SalesRepCode = "B1", SalesRepID = bob, Commission = 60 },
                    new SalesRep { RepName = "Cy", SalesRepCode = "C1", SalesRepID = Guid.NewGuid(), Commission = 40 },
                };
                // Calling the handler directly skips the form's message loop and whether the
                // button is enabled.
                typeof(CommissionSplit).GetMethod("butAccept_Click", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(dialog, new object[] { dialog, EventArgs.Empty });

                // Ann's zero-commission row is dropped, and Bob and Cy keep their order.
                Assert.Equal(new[] { "Bob", "Cy" }, dialog.SalesRepList.ConvertAll(r => r.RepName));
                // Bob's 60 is the largest share, so he is the major rep.
                Assert.Equal(bob, dialog.MajorSalesRep.SalesRepID);
            }
            Directory.Delete(folder, true);
        }

        // The dialog opens on a saved split whose commissions total 60 percent: it shows 60% and Accept stays off.
        [Fact]
        public void Opening_ASplitThatIsNotAHundredPercent_DisablesAccept()
        {
            string folder = Path.Combine(Path.GetTempPath(), "cs" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            using (var dialog = new CommissionSplit(null, new clsApplicationConfiguration(folder, true)))
            {
                dialog.SalesRepList = new List<SalesRep> { new SalesRep { RepName = "Bob", SalesRepCode = "B1", SalesRepID = Guid.NewGuid(), Commission = 60 } };
                // The form is never shown, so its Load handler is invoked by hand to fill the
                // labels and buttons.
                typeof(CommissionSplit).GetMethod("CommissionSplit_Load", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(dialog, new object[] { dialog, EventArgs.Empty });

                // A single rep at 60 gives a total of 60, shown as "60%".
                Assert.Equal("60%", Field<Label>(dialog, "lblPercentage").Text);
                // A total of 60, not 100, leaves Accept disabled.
                Assert.False(Field<Button>(dialog, "butAccept").Enabled);
            }
            Directory.Delete(folder, true);
        }

        /// <summary>
        /// Reads a private instance field by name; a wrong name makes GetField return null and
        /// GetValue throw, and a wrong T makes the cast throw.
        /// </summary>
        private static T Field<T>(CommissionSplit dialog, string name)
        {
            return (T)typeof(CommissionSplit).GetField(name, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(dialog);
        }
    }
}
