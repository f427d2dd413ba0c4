using System;
using System.Linq;
namespace WeltaRia
{
    /***********************************************************************\
**    Region represents the size of a gap in a particular dimensional    **
**  axis. In other words, a gap that extends in the X axis would         **
**  represent a design created in paradigm plus. Within that design it   **
**  would have a row that spans from X1 to X2 and a depth of Y.          **
**  The length field is the difference between X1 and X2 it is the       **
**  gap in the design.                                                   **
\***********************************************************************/
     class Region
    {
        public double x1;
        public double x2;
        public double y;
        public double length;
        /// <summary>
        /// x1 and x2 start as NaN until SetLength is called, while y and length keep their default
        /// of zero.
        /// </summary>
        public Region()
        {
            x1 = double.NaN;
            x2 = double.NaN;
        }
        public void SetLength(double x1, double x2)
        {
            this.x1 = x1;
            this.x2 = x2;
            // The absolute value makes the order of the two ends irrelevant: SetLength(5, 2) and
            // SetLength(2, 5) both give a length of 3.
            length = Math.Abs( x1 - x2);
        }
    }
}
