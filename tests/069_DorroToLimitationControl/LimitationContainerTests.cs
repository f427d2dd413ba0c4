/*
 * Drives a LimitationContainer inside a shown form: a soft-warning limitation and a
 * manufacturer-level one are loaded, double-clicks are fed in at chosen points, and the control
 * that the container's LimitationDoubleClick event hands back is checked for its limitation,
 * message and warning type.
 */
using System.Collections;
using System.Drawing;
using System.Windows.Forms;
using DorroTo.LimitationControl;
using WeltaRia;
using Xunit;

namespace Suite.Tests
{
    public class LimitationContainerTests
    {
        /// <summary>
        /// The subclass exists only to reach the protected OnMouseDown, so a click can be fed in
        /// without real mouse input.
        /// </summary>
        class ClickableContainer : LimitationContainer
        {
            public void Click(int x, int y, int clicks)
            {
                // The clicks count goes into MouseEventArgs unchanged; the test passes 2 and
                // expects the double-click event to fire.
                OnMouseDown(new MouseEventArgs(MouseButtons.Left, clicks, x, y, 0));
            }
        }

        [Fact]
        public void DoubleClickedEntryHandsBackItsLimitation()
        {
            using (Form form = new Form { Width = 400, Height = 300 })
            {
                ClickableContainer container = new ClickableContainer { Dock = DockStyle.Fill };
                form.Controls.Add(container);
                form.Show();
                Limitations soft = new Limitations { Message = "Width is below the minimum", LimitationLevel = LimitationLevels.SoftWarning };
                Limitations hard = new Limitations { Message = "Cannot be built", LimitationLevel = LimitationLevels.Manufacturer };
                container.Initialize(new ArrayList { soft, hard }, false);
                container.Refresh();
                LimitationControl clicked = null;
                container.LimitationDoubleClick += control => clicked = (LimitationControl)control;

                container.Click(20, 5, 2);
                Assert.Same(soft, clicked.LimitationObject);
                Assert.Equal(WarningType.SoftWarning, clicked.Warning);
                Assert.True(clicked.Activated);

                // Two pixels below the first entry's EndLocation.Y lands in the next entry, so
                // this relies on the entries being stacked in the ArrayList's order.
                container.Click(20, clicked.EndLocation.Y + 2, 2);
                Assert.Same(hard, clicked.LimitationObject);
                Assert.Equal("Cannot be built", clicked.MessageText);
                // A Manufacturer-level limitation is reported as a HardWarning.
                Assert.Equal(WarningType.HardWarning, clicked.Warning);
            }
        }
    }
}
