/*
 * Describes a rectangular window: it tags itself with WindowTypes.Rectangle and starts with a
 * visible frame-width dimension and a hidden frame-height dimension. It holds one mull reference
 * per side, and each stays null until assigned.
 */
using WeltaRia;
using DorroTo.RenderControl.Primes;

namespace WeltaRia
{
    public class Rectangle : Window
    {



        private Mull leftmull;
        private Mull rightmull;
        private Mull topmull;
        private Mull bottommull;

        /// <summary>
        /// Sets the type and replaces any Dimensions list with a new one. Width goes in at index 0
        /// and height at index 1, so code that reads dimensions by position depends on this order.
        /// </summary>
        public Rectangle()
        {
            WindowType = WindowTypes.Rectangle;

            DimensionList odims = new DimensionList();
            Dimension odim = new Dimension();
            odim.Visible = true;
            odim.DisplayName = "FRAME WIDTH";
            odim.MeasurementKind = MeasurementTypes.Width;
            odims.Add(odim);
            odim = new Dimension();
            // The height dimension exists but is created hidden, so only the width shows by
            // default.
            odim.Visible = false;
            odim.DisplayName = "FRAME HEIGHT";
            odim.MeasurementKind = MeasurementTypes.Height;
            odims.Add(odim);
            this.Dimensions = odims;

        }

        public Mull LeftMull
        {
            set
            {
                leftmull = value;
            }
            get
            {
                return leftmull;
            }
        }

        public Mull RightMull
        {
            set
            {
                rightmull = value;
            }
            get
            {
                return rightmull;
            }
        }

        public Mull TopMull
        {
            set
            {
                topmull = value;
            }
            get
            {
                return topmull;
            }
        }
        public Mull BottomMull
        {
            set
            {
                bottommull = value;
            }
            get
            {
                return bottommull;
            }
        }

    }
}
