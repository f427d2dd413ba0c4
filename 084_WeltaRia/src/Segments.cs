/*
 * Models profile outlines as ordered runs of straight and circular-arc segments, and converts them
 * to and from the renderer's DrawLine and DrawArc primitives. LineSegment and RadiusSegment both
 * implement ISegment; a segment list switches on each segment's fixed SegmentType to cast it and
 * compute the list's X and Y extents. SegmentList can also deep-clone itself and append segments
 * read from XML. OffsetList groups several SegmentLists and looks them up by position or by
 * case-insensitive name. Arc angles are held in radians as a start angle plus a signed sweep, and
 * are converted to degrees only when a DrawArc is built.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Security;

using ZALDETIA.CommonLibrary;

using DorroTo;
using DorroTo.RenderControl.Primes;
using System.Xml;

namespace WeltaRia
{
    /// <summary>
    /// Summary description for Segments.
    /// </summary>
    /// Line Segment
    public class LineSegment : MarshalByRefObject, ISegment
    {
        #region Members

        /// <summary>
        /// Endpoint coordinates, plus an index that every constructor sets to 0 and only the Index
        /// property changes.
        /// </summary>
        private float fStartX;
        private float fStartY;
        private float fEndX;
        private float fEndY;
        private int nIndex;

        #endregion

        #region Contructors

        /// <summary>
        /// Builds a zero-length segment at the origin; CloneMe and LoadSerialization start from
        /// this and then fill in the coordinates.
        /// </summary>
        public LineSegment() : this(0, 0, 0, 0)
        {
        }

        public LineSegment(float startx, float starty, float endx, float endy)
        {
            fStartX = startx;
            fStartY = starty;
            fEndX = endx;
            fEndY = endy;
            nIndex = 0;
        }
        
        /// <summary>
        /// Copies only the endpoints of the DrawLine; the index starts at 0.
        /// </summary>
        public LineSegment(DrawLine line)
        {
            fStartX = line.X1;
            fStartY = line.Y1;
            fEndX = line.X2;
            fEndY = line.Y2;
            nIndex = 0;
        }

        #endregion

        #region Methods

        /// <summary>
        /// Only the geometry goes across: colour is fixed to White and the other DrawLine arguments
        /// are 0.
        /// </summary>
        public object GetDrawPrime()
        {
            return new DrawLine(StartX, StartY, EndX, EndY, 0, Color.White, 0);
        }

        /// <summary>
        /// A null lifetime lease means a remoted instance is not disconnected when a lease times
        /// out.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            return null;
        }

        /// <summary>
        /// Copies the coordinates and Index; the SegmentType assignment has no effect because that
        /// setter discards its value.
        /// </summary>
        public ISegment CloneMe()
        {
            return new LineSegment()
            {
                EndX = EndX,
                EndY = EndY,
                Index = Index,
                SegmentType = SegmentType,
                StartX = StartX,
                StartY = StartY
            };            
        }

        public ISegment GetIntersectedSegment(PointF p1, PointF p2)
        {
            return new LineSegment();
        }

        #endregion

        #region Properties

        /// <summary>
        /// Euclidean distance between the endpoints, e.g. (0,0) to (3,4) gives 5.
        /// </summary>
        public float Length
        {
            get
            {
                return (float)Math.Sqrt(Math.Pow(StartX - EndX, 2) + Math.Pow(StartY - EndY, 2));
            }

        }

        public PointF GetStartPoint()
        {
            return new PointF(fStartX, fStartY);
        }

        public PointF GetEndPoint()
        {
            return new PointF(fEndX, fEndY);
        }

        /// <summary>
        /// Always reports Line, whatever is assigned, so SegmentList can safely cast on this value.
        /// </summary>
        public SegmentTypes SegmentType
        {
            get { return SegmentTypes.Line; }
            set { }
        }

        public float StartX
        {
            get { return fStartX; }
            set { fStartX = value; }
        }

        public float StartY
        {
            get { return fStartY; }
            set { fStartY = value; }
        }

        public float EndX
        {
            get { return fEndX; }
            set { fEndX = value; }
        }

        public float EndY
        {
            get { return fEndY; }
            set { fEndY = value; }
        }

        public int Index
        {
            get { return nIndex; }
            set { nIndex = value; }
        }

        #endregion

        #region 51120

        /// <summary>
        /// The deltas are rounded to 4 decimals before the vertical test. A vertical line returns
        /// -1.0E9 as a marker value that CalculateAngle checks for. Example: (0,0) to (2,1) gives 1
        /// / 2 = 0.5.
        /// </summary>
        public float CalculateSlope()
        {
            float fSlope = 0.0f;
            float xDist = fEndX - fStartX;
            float yDist = fEndY - fStartY;

            xDist = (float)Math.Round(xDist, 4);
            yDist = (float)Math.Round(yDist, 4);

            if (CommonLibrary.Geometry.CompareFloat(xDist, 0.0f) == 0)
            {
                fSlope = -1.0E9f;
            }
            else
            {
                fSlope = yDist / xDist;
            }
            return fSlope;
        }

        /// <summary>
        /// Returns radians from Atan, between -π/2 and π/2, or 3π/2 for a vertical line. Direction
        /// is not distinguished: (0,0) to (2,1) and (0,0) to (-2,-1) both have slope 0.5 and get
        /// the same angle.
        /// </summary>
        public float CalculateAngle()
        {
            float angle = 0.0f;
            float slope = CalculateSlope();
            if (CommonLibrary.Geometry.CompareFloat(slope, -1.0E9f) == 0)
            {
                angle = (float)(Math.PI + (Math.PI / 2));
            }
            else
            {
                angle = (float)Math.Atan(slope);
            }
            return angle;
        }

        #endregion
    }

    /// <summary>
    /// Radius Segment
    /// </summary>
    public class RadiusSegment : MarshalByRefObject, ISegment
    {
        #region Members

        /// <summary>
        /// Angles are in radians. fStartAngle is one end of the arc, and fEndAngle is the signed
        /// sweep from it rather than an absolute end angle, as Length and GetStartPoint show.
        /// </summary>
        private float fRadius;
        private float fCenterX;
        private float fCenterY;
        private float fStartAngle;
        private float fEndAngle;
        private int nIndex;

        #endregion

        #region Constructors

        public RadiusSegment()
            : this(0, 0, 0, 0, 0)
        { }

        /// <summary>
        /// Takes the angles as they are, with no unit conversion, so they must already be in
        /// radians (start plus signed sweep).
        /// </summary>
        public RadiusSegment(float radius, float centerX, float centerY, float startAngle, float endAngle)
        {
            fRadius = radius;
            fCenterX = centerX;
            fCenterY = centerY;
            fStartAngle = startAngle;
            fEndAngle = endAngle;
            nIndex = 0;
        }

        /// <summary>
        /// The radius is half the arc's Height. For Group &lt; 0, the raw start is converted from
        /// degrees and EndAngleR is added, and the stored sweep is the negated EndAngleR. Example:
        /// raw 90, EndAngleR 0.5 gives start ≈ 2.0708 and sweep -0.5. Otherwise the start is just
        /// converted and EndAngleR is copied as the sweep.
        /// </summary>
        public RadiusSegment(DrawArc arc)
        {
            fRadius = arc.Height / 2.0f;
            fCenterX = arc.CenterX;
            fCenterY = arc.CenterY;

            // 51035
            if (arc.Group < 0)
            {
                fStartAngle = (float)(arc.StartAngleRaw * Math.PI / 180 + arc.EndAngleR);
                fEndAngle = (float)(-arc.EndAngleR);
            }
            else
            {
                fStartAngle = (float)(arc.StartAngleRaw * Math.PI / 180);
                fEndAngle = (float)arc.EndAngleR;
            }

            nIndex = 0;
        }

        #endregion

        #region Methods

        /// <summary>
        /// A negative sweep is turned into an ordered degree range and marked Group -1; 57.2957795
        /// is 180/π. Example: Start π/2 with sweep -0.5 gives start ≈ 1.0708 rad ≈ 61.35° and end
        /// 90°. A non-negative sweep keeps Start as the first angle and Group 0.
        /// </summary>
        public object GetDrawPrime()
        {
            int nGroup = 0;
            double dbStartAngle;
            double dbEndAngle;
            if (EndAngle < 0)
            {
                dbEndAngle = StartAngle;
                dbStartAngle = StartAngle + EndAngle;
                nGroup = -1;
            }
            else
            {
                dbStartAngle = StartAngle;
                dbEndAngle = StartAngle + EndAngle;
            }

            return new DrawArc(CenterX, CenterY, Radius, (float)(dbStartAngle * 57.2957795),
                (float)(dbEndAngle * 57.2957795), 0, Color.White, 0) { Group = nGroup };
        }

        public override object InitializeLifetimeService()
        {
            return null;
        }

        public ISegment CloneMe()
        {
            return new RadiusSegment()
            {
                CenterX = CenterX,
                CenterY = CenterY,
                EndAngle = EndAngle,
                Radius = Radius,
                Index = Index,
                SegmentType = SegmentType,
                StartAngle = StartAngle
            };
        }

        public ISegment GetIntersectedSegment(PointF p1, PointF p2)
        {
            return new RadiusSegment();
        }

        #endregion

        #region Properties

        /// <summary>
        /// Arc length is radius times the absolute sweep, e.g. radius 2 with sweep -π/2 gives π ≈
        /// 3.14.
        /// </summary>
        public float Length
        {
            get { return Radius * Math.Abs(EndAngle); }
        }

        /// <summary>
        /// GetStartPoint evaluates the circle at StartAngle + EndAngle, and GetEndPoint evaluates
        /// it at StartAngle.
        /// </summary>
        public PointF GetStartPoint()
        {
            return GetPoint(fStartAngle + fEndAngle);
        }

        public PointF GetEndPoint()
        {
            return GetPoint(fStartAngle);
        }

        /// <summary>
        /// Polar to Cartesian about the centre, e.g. centre (0,0), radius 2, angle π/2 gives about
        /// (0,2), with float rounding in X.
        /// </summary>
        private PointF GetPoint(float angle)
        {
            PointF retPoint = PointF.Empty;
            if (this != null)
            {
                retPoint.X = fCenterX + fRadius * (float)Math.Cos(Convert.ToDouble(angle));
                retPoint.Y = fCenterY + fRadius * (float)Math.Sin(Convert.ToDouble(angle));
            }
            return retPoint;
        }

        /// <summary>
        /// Always reports Radius; assignments are ignored.
        /// </summary>
        public SegmentTypes SegmentType
        {
            get { return SegmentTypes.Radius; }
            set { }
        }

        public float Radius
        {
            get { return fRadius; }
            set { fRadius = value; }
        }

        public float CenterX
        {
            get { return fCenterX; }
            set { fCenterX = value; }
        }

        public float CenterY
        {
            get { return fCenterY; }
            set { fCenterY = value; }
        }

        public float StartAngle
        {
            get { return fStartAngle; }
            set { fStartAngle = value; }
        }

        public float EndAngle
        {
            get { return fEndAngle; }
            set { fEndAngle = value; }
        }

        public int Index
        {
            get { return nIndex; }
            set { nIndex = value; }
        }

        #endregion
    }

    /// <summary>
    /// The segment list contains multiple segments, such as stile segments.
    /// </summary>
    public class SegmentList : ZALDETIAArrayList
    {
        #region Members

        /// <summary>
        /// Read by OffsetList's string indexer; it stays null unless set, and lists with no name
        /// cannot be found by name.
        /// </summary>
        private string m_sListName;

        #endregion

        #region Constructors

        public SegmentList() : base() { }

        public SegmentList(int capacity) : base(capacity) { }

        public SegmentList(ICollection collection) : base(collection) { }
        
        /// <summary>
        /// Hides the base indexer so items come back typed; an item that is not an ISegment makes
        /// the get throw InvalidCastException.
        /// </summary>
        public new ISegment this[int indexin]
        {
            get
            {
                return (ISegment)base[indexin];
            }
            set
            {
                base[indexin] = value;
            }
        }

        #endregion

        #region Methods

        /// <summary>
        /// Each segment clones itself, so the copy shares no segments with this list; Name is not
        /// copied.
        /// </summary>
        public SegmentList CloneMe()
        {
            SegmentList temp = new SegmentList();
            foreach (ISegment seg in this)
            {
                temp.Add(seg.CloneMe());
            }
            return temp;

        }

        #endregion

        #region Properties

        public string Name
        {
            get { return m_sListName; }
            set { m_sListName = value; }
        }

        #region 52086
        /// <summary>
        /// GetMaxX for a SegmentList
        /// </summary>
        public float GetMaxX
        {
            // Lines contribute both endpoints. Arcs contribute centre plus radius, i.e. the full
            // circle's extent whatever the sweep. The running maximum starts at 0, so an empty
            // list, or one lying wholly at negative X, returns 0.
            get
            {
                float fMaxX = 0.0f;
                foreach (ISegment seg in this)
                {
                    switch (seg.SegmentType)
                    {
                        case SegmentTypes.Line:
                            LineSegment line = (LineSegment)seg;
                            if (line.EndX > fMaxX)
                                fMaxX = line.EndX;
                            if (line.StartX > fMaxX)
                                fMaxX = line.StartX;
                            break;
                        case SegmentTypes.Radius:
                            RadiusSegment arc = (RadiusSegment)seg;
                            if (arc.CenterX + arc.Radius > fMaxX)//xc+r
                                fMaxX = arc.CenterX + arc.Radius;
                            break;
                    }
                }
                return fMaxX;
            }
        }

        /// <summary>
        /// GetMinX for a SegmentList
        /// </summary>
        public float GetMinX
        {
            get
            {
                // Starts from the 999999 marker and falls back to 0 if nothing lowered it, for
                // example on an empty list. Example: a line (5,1)-(3,2) plus an arc centred at x 4
                // with radius 2 gives 2.
                float fMinX = 999999.0f;
                foreach (ISegment seg in this)
                {
                    switch (seg.SegmentType)
                    {
                        case SegmentTypes.Line:
                            LineSegment line = (LineSegment)seg;
                            if (line.EndX < fMinX)
                                fMinX = line.EndX;
                            if (line.StartX < fMinX)
                                fMinX = line.StartX;
                            break;
                        case SegmentTypes.Radius:
                            RadiusSegment arc = (RadiusSegment)seg;
                            if (arc.CenterX - arc.Radius < fMinX)//xc-r
                                fMinX = arc.CenterX - arc.Radius;
                            break;
                    }
                }
                if (fMinX == 999999.0f)
                    fMinX = 0.0f;
                return fMinX;
            }
        }

        /// <summary>
        /// GetMaxY for a SegmentList
        /// </summary>
        public float GetMaxY
        {
            get
            {
                // Same rule as GetMaxX on the Y axis: arcs add their full radius, and the result
                // never drops below 0.
                float fMaxY = 0.0f;
                foreach (ISegment seg in this)
                {
                    switch (seg.SegmentType)
                    {
                        case SegmentTypes.Line:
                            LineSegment line = (LineSegment)seg;
                            if (line.EndY > fMaxY)
                                fMaxY = line.EndY;
                            if (line.StartY > fMaxY)
                                fMaxY = line.StartY;
                            break;
                        case SegmentTypes.Radius:
                            RadiusSegment arc = (RadiusSegment)seg;
                            if (arc.CenterY + arc.Radius > fMaxY)//yc+r
                                fMaxY = arc.CenterY + arc.Radius;
                            break;
                    }
                }
                return fMaxY;
            }
        }
        /// <summary>
        /// GetMinY for a SegmentList
        /// </summary>
        public float GetMinY
        {
            get
            {
                // Mirrors GetMinX on the Y axis, including the 999999 marker and the fallback to
                // 0.
                float fMinY = 999999.0f;
                foreach (ISegment seg in this)
                {
                    switch (seg.SegmentType)
                    {
                        case SegmentTypes.Line:
                            LineSegment line = (LineSegment)seg;
                            if (line.EndY < fMinY)
                                fMinY = line.EndY;
                            if (line.StartY < fMinY)
                                fMinY = line.StartY;
                            break;
                        case SegmentTypes.Radius:
                            RadiusSegment arc = (RadiusSegment)seg;
                            if (arc.CenterY - arc.Radius < fMinY)//yc-r
                                fMinY = arc.CenterY - arc.Radius;
                            break;
                    }
                }
                if (fMinY == 999999.0f)
                    fMinY = 0.0f;
                return fMinY;
            }
        }
        #endregion

        /// <summary>
        /// Returns the new segment so the caller can adjust it further, e.g. set Index, after it is
        /// already in the list.
        /// </summary>
        public LineSegment AddLineSegment(float startx, float starty, float endx, float endy)
        {
            LineSegment segment = new LineSegment(startx, starty, endx, endy);
            this.Add(segment);
            return segment;
        }

        public void AddLineSegment(LineSegment segment)
        {
            this.Add(segment);
        }

        /// <summary>
        /// Angles must be in radians, with endAngle as the signed sweep from startAngle.
        /// </summary>
        public RadiusSegment AddRadiusSegment(float radius, float centerX, float centerY, float startAngle, float endAngle)
        {
            RadiusSegment segment = new RadiusSegment(radius, centerX, centerY, startAngle, endAngle);
            this.Add(segment);
            return segment;
        }

        public void AddRadiusSegment(RadiusSegment segment)
        {
            this.Add(segment);
        }

        #endregion

        #region Serializations

        //68037
        public void LoadSerialization(XmlNode segmentsNode, IFormatProvider format)
        {
            // Each element child becomes one segment, appended after any existing contents. Its
            // element children name a field, whose value is the first attribute parsed with the
            // given format; unknown names are ignored. A line and an arc are both filled in, and
            // "type" decides which one is kept, with Line as the default. A parse failure throws
            // midway and leaves the segments already added in place.
            foreach (XmlNode segmentNode in segmentsNode.ChildNodes)
            {
                if (segmentNode.NodeType == XmlNodeType.Element)
                {
                    LineSegment line = new LineSegment();
                    RadiusSegment arc = new RadiusSegment();
                    SegmentTypes segType = SegmentTypes.Line;

                    foreach (XmlNode node in segmentNode.ChildNodes)
                    {
                        if (node.NodeType == XmlNodeType.Element)
                        {
                            switch (node.Name)
                            {
                                case "type":
                                    // Type is stored as the enum's integer value; a value that
                                    // matches neither case falls to the default branch below, and
                                    // that segment is dropped.
                                    segType = (SegmentTypes)Convert.ToInt32(node.Attributes.Item(0).Value);
                                    break;
                                case "startx":
                                    line.StartX = float.Parse(node.Attributes.Item(0).Value, format);
                                    break;
                                case "starty":
                                    line.StartY = float.Parse(node.Attributes.Item(0).Value, format);
                                    break;
                                case "endx":
                                    line.EndX = float.Parse(node.Attributes.Item(0).Value, format);
                                    break;
                                case "endy":
                                    line.EndY = float.Parse(node.Attributes.Item(0).Value, format);
                                    break;
                                case "centerx":
                                    arc.CenterX = float.Parse(node.Attributes.Item(0).Value, format);
                                    break;
                                case "centery":
                                    arc.CenterY = float.Parse(node.Attributes.Item(0).Value, format);
                                    break;
                                case "radius":
                                    arc.Radius = float.Parse(node.Attributes.Item(0).Value, format);
                                    break;
                                case "startangle":
                                    arc.StartAngle = float.Parse(node.Attributes.Item(0).Value, format);
                                    break;
                                case "endangle":
                                    arc.EndAngle = float.Parse(node.Attributes.Item(0).Value, format);
                                    break;
                                default:
                                    break;
                            }
                        }
                    }

                    // Only the object matching the parsed type is added, so line fields on an arc
                    // element, or the reverse, are discarded.
                    switch (segType)
                    {
                        case SegmentTypes.Line:
                            Add(line);
                            break;
                        case SegmentTypes.Radius:
                            Add(arc);
                            break;
                        default:
                            break;
                    }
                }
            }
        }

        #endregion
    }

    /// <summary>
    /// The Offset List is a container for Segment Lists.  It contains the inner and
    /// outer boundaries of a given profile such as a stile.
    /// </summary>
    public class OffsetList : ZALDETIAArrayList
    {
        #region Constructors

        /// <summary>
        /// Holds SegmentLists, e.g. the inner and outer boundaries of one profile.
        /// </summary>
        public OffsetList() : base() { }

        public OffsetList(int capacity)
            : base(capacity)
        { }

        public OffsetList(ICollection collection)
            : base(collection)
        { }

        #endregion

        #region Methods

        /// <summary>
        /// Typed access by position; the get throws InvalidCastException if an item is not a
        /// SegmentList.
        /// </summary>
        public new SegmentList this[int indexin]
        {
            get { return (SegmentList)base[indexin]; }
            set { base[indexin] = value; }
        }

        //include indexer overload to look up by name
        public SegmentList this[string name]
        {
            // Returns the first list whose Name equals name, compared after ToUpper, or null if
            // none matches; lists with a null Name are skipped.
            get
            {
                SegmentList lstFound = null;
                foreach (SegmentList lstSegments in this)
                {
                    if (lstSegments.Name != null && lstSegments.Name.ToUpper() == name.ToUpper())
                    {
                        lstFound = lstSegments;
                        break;
                    }
                }

                return lstFound;
            }
            set
            {
                // Replaces every list whose name matches, not just the first; if none matches,
                // nothing is added. The new list's own Name is not checked, so later lookups by
                // this name may no longer find it.
                for (int i = 0; i < this.Count; i++)
                {
                    if (this[i].Name != null && this[i].Name.ToUpper() == name.ToUpper())
                        this[i] = value;
                }
            }
        }

        #endregion
    }
}
