/*
 * Holds the cut geometry for a shape: two line segments and two arc angle ranges, each in a 2x2
 * array indexed as [line or arc number, start or end], with the named properties reading and
 * writing those array cells. Which arrays exist depends on the constructor used, so callers must
 * only use the accessors for the kind they built.
 */
using System.Drawing;

namespace DorroTo.RenderControl.Primes
{
    public class TruncationInfo
    {
        public bool Cut;
        public bool[,] CutPoints;
        public PointF[,] LinePoints;
        public float[,] ArcAngles;
        public PointF Line1Point1
        {
            get { return LinePoints[0, 0]; }
            set { LinePoints[0, 0] = value; }
        }
        public PointF Line1Point2
        {
            get { return LinePoints[0, 1]; }
            set { LinePoints[0, 1] = value; }
        }
        public PointF Line2Point1
        {
            get { return LinePoints[1, 0]; }
            set { LinePoints[1, 0] = value; }
        }
        public PointF Line2Point2
        {
            get { return LinePoints[1, 1]; }
            set { LinePoints[1, 1] = value; }
        }
        public float Arc1StartAngle
        {
            get
            {
                return ArcAngles[0, 0];
            }
            set { ArcAngles[0, 0] = value; }
        }
        public float Arc1EndAngle
        {
            get
            {
                return ArcAngles[0, 1];
            }
            // An end angle below 0.001, including zero and any negative value, is stored as 360,
            // so an arc ending at 0 runs to the full circle; setting 0 stores 360, while setting
            // 90 stores 90.
            set { ArcAngles[0, 1] = (value < 0.001) ? 360.0f : value; }
        }
        public float Arc2StartAngle
        {
            get
            {
                return ArcAngles[1, 0];
            }
            set { ArcAngles[1, 0] = value; }
        }
        public float Arc2EndAngle
        {
            get
            {
                return ArcAngles[1, 1];
            }
            set { ArcAngles[1, 1] = (value < 0.001) ? 360.0f : value; }
        }


        public TruncationInfo()
        {
            Cut = false;
            CutPoints = new bool[2, 2];
            LinePoints = new PointF[2, 2];
            ArcAngles = new float[2, 2];
        }

        /// <summary>
        /// Only CutPoints and ArcAngles are allocated here; LinePoints stays null, so the Line
        /// accessors would throw on this instance.
        /// </summary>
        public TruncationInfo(float sAngle1, float eAngle1, float sAngle2, float eAngle2)
        {
            Cut = false;
            CutPoints = new bool[2, 2];
            ArcAngles = new float[2, 2];
            ArcAngles[0, 0] = sAngle1;
            ArcAngles[0, 1] = (eAngle1 < 0.001) ? 360.0f : eAngle1;
            ArcAngles[1, 0] = sAngle2;
            ArcAngles[1, 1] = (eAngle2 < 0.001) ? 360.0f : eAngle2;
        }

        /// <summary>
        /// Only CutPoints and LinePoints are allocated here; ArcAngles stays null, so the Arc
        /// accessors would throw on this instance.
        /// </summary>
        public TruncationInfo(PointF p11, PointF p12, PointF p21, PointF p22)
        {
            Cut = false;
            CutPoints = new bool[2, 2];
            LinePoints = new PointF[2, 2];
            LinePoints[0, 0] = p11;
            LinePoints[0, 1] = p12;
            LinePoints[1, 0] = p21;
            LinePoints[1, 1] = p22;
        }

        /// <summary>
        /// The arrays are assigned by reference, so the clone shares CutPoints, LinePoints and
        /// ArcAngles with the original, and a point or angle set on one shows on both; only Cut is
        /// independent.
        /// </summary>
        public TruncationInfo Clone()
        {
            TruncationInfo clone = new TruncationInfo()
            {
                Cut = this.Cut,
                CutPoints = this.CutPoints,
                LinePoints = this.LinePoints,
                ArcAngles = this.ArcAngles
            };
            return clone;
        }
    }
}
