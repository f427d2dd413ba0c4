/*
 * Holds one grille bar's profile as lists of line and arc segments, kept as separate outline, BOM,
 * internal and air space sets, plus scalar placement values. DrawMe turns the segment lists into
 * DrawRegion primes on named layers of a PrimeContainer, which GetPC picks per drawing section.
 * FindIntersections tests the outline against other bars, sorts the hits along the bar and cuts
 * the bar into child bars with SplitLineGrileBar; ConstructChildGrillePrimes then draws those
 * children, and TruncateGrilleBar later removes a child and rebuilds through GrilleBarHelper.
 * GetCutAngles derives end cut angles from the outline, and GetSerialization and LoadSerialization
 * write and read the whole state as XML.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Windows;
using System.Xml;
using ZALDETIA.CommonLibrary;
using DorroTo.RenderControl.Primes;
using PointF = System.Drawing.PointF;

namespace WeltaRia
{
/// <summary>
/// GrilleBar holds the profile of a grille bar.
/// All types of grille bars can be produced from this.
/// Its segments are divided into grille bar, internal and air space areas.
/// </summary>
	public class GrilleBar : MarshalByRefObject
    {
        /// <summary>
        /// Public lists with no backing field. The constructors leave all three null, and CloneMe
        /// copies each one only when it is not null, so code reading them has to allow for null.
        /// </summary>
        public List<Point> Positions { get; set; }
        public List<Int32> TriangleIndices { get; set; }
        public List<Point> RelativeTextureCoordinates { get; set; }


        //Variables
        private const int SerializationVersion = 3; //Upped for new Grille BOM segments

        /// <summary>
        /// Outline segments of the bar. They are drawn on the Grille layer, cut at intersections,
        /// measured by GetCutAngles, used as the sorting reference point and written under the
        /// segments element.
        /// </summary>
        private SegmentList slGBSegments;
        /// <summary>
        /// BOM segment set. In this class it is only cloned, written under bomsegments and loaded
        /// back; no drawing or splitting code reads it.
        /// </summary>
        private SegmentList m_oGBSegmentsBOM;
        /// <summary>
        /// Chooses the DrawRegion fill for every layer DrawMe builds. It defaults to SOLIDHATCH and
        /// is written and read as an integer.
        /// </summary>
        private GrilleBarFillType eFillType;
        /// <summary>
        /// Primary prime container. It is used when no drawing section is given, when the section
        /// draws into the primary container, or when the section's number is 0.
        /// </summary>
        private PrimeContainer opc;
        /// <summary>
        /// Per-section containers keyed by DrawMeNumber. The dictionary stays null until GetPC
        /// first needs a non-primary container, and CloneMe does not copy it.
        /// </summary>
        private Dictionary<Int32, PrimeContainer> m_lPCs;

        /// <summary>
        /// Drawn on an Internal Grille layer, but only when non-empty; serialized under
        /// internalsegments.
        /// </summary>
        private SegmentList m_oGBInternal;
        /// <summary>
        /// Drawn on an Air Space Grille layer, but only when non-empty; serialized under
        /// airspacesegments.
        /// </summary>
        private SegmentList m_oGBAirSpace;

        /// <summary>
        /// The bar type picks the sort direction and the split method in ConstructChildGrille, and
        /// the cut-angle rule in GetCutAngles.
        /// </summary>
        private GrilleBarTypes grillebartype;
        /// <summary>
        /// The placement fields from here down to the center values are only stored, cloned and
        /// serialized in this class. None of the drawing, intersection or splitting code reads
        /// them.
        /// </summary>
        private float fDrawStartX;
        private float fDrawStartY;
        private float fDrawEndX;
        private float fDrawEndY;
        private float fLength;
        private float fRadius;
        private float fStartRad;
        private float fEndRad;
        private bool bStartTouch;
        private bool bEndTouch;
        private float fCenterX;
        private float fCenterY;

        /// <summary>
        /// Set only by FindIntersections, when at least one other bar produced intersection
        /// segments.
        /// </summary>
        private bool m_bHasIntersection = false;
        /// <summary>
        /// One SegmentList per intersecting bar, first in the order FindIntersections met the bars,
        /// then reordered in place by the sort in ConstructChildGrille.
        /// </summary>
        private ZALDETIAArrayList m_alIntersectionSegments;
        /// <summary>
        /// Child bars cut from this bar at its intersections, in the order along the bar that the
        /// sort produced. TruncateGrilleBar removes entries from this list.
        /// </summary>
        private GrilleBarList m_alGrilleBars;

        /// <summary>
        /// Default Constructors
        /// </summary>

        public GrilleBar() : this(GrilleBarTypes.Horizontal)
        {

        }

        /// <summary>
        /// Every placement value starts at zero, both touch flags start false, and the fill starts
        /// as SOLIDHATCH. Each segment list, the primary container, the children list and the
        /// intersection list start empty, so a new bar draws an empty region and has no children
        /// until segments are added.
        /// </summary>
        public GrilleBar(GrilleBarTypes type)
        {
            grillebartype = type;
            fDrawStartX = 0;
            fDrawStartY = 0;
            fDrawEndX = 0;
            fDrawEndY = 0;
            fLength = 0;
            fRadius = 0;
            fStartRad = 0;
            fEndRad = 0;
            bStartTouch = false;
            bEndTouch = false;
            fCenterX = 0;
            fCenterY = 0;
            // SOLIDHATCH is also what DrawMe falls back to for any fill value it does not list by
            // name.
            eFillType = GrilleBarFillType.SOLIDHATCH;
            slGBSegments = new SegmentList();
            m_oGBSegmentsBOM = new SegmentList();
            m_oGBInternal = new SegmentList();
            m_oGBAirSpace = new SegmentList();
            // The primary container is created here, so DrawMe(oGA) and GetPC have a target
            // without any further setup.
            opc = new PrimeContainer();

            m_bHasIntersection = false;
            // ChildGrilles and IntersectionSegments hand out these same list objects, and
            // FindIntersections clears them in place instead of replacing them.
            m_alGrilleBars = new GrilleBarList();
            m_alIntersectionSegments = new ZALDETIAArrayList();
        }


        /// <summary>
        /// For a MarshalByRefObject, returning null from InitializeLifetimeService gives remote
        /// proxies to this object an infinite lifetime lease.
        /// </summary>
        public override object InitializeLifetimeService()
        {
            return null;
        }

        #region CloneMe

        /// <summary>
        /// Copies the scalar values and the four segment lists into a new bar. The clone gets its
        /// own empty primary container, no section containers, no intersection data and no child
        /// bars, so anything drawn or found for the source has to be built again for the clone.
        /// </summary>
        public GrilleBar CloneMe()
        {
            // The parameterless constructor makes a Horizontal bar. GrilleBarType is then
            // overwritten below with the source's type, so clones of vertical or radius bars keep
            // their type.
            GrilleBar clone = new GrilleBar();

            //Clone Variables
            clone.CenterX = this.CenterX;
            clone.CenterY = this.CenterY;
            clone.DrawEndX = this.DrawEndX;
            clone.DrawEndY = this.DrawEndY;
            clone.DrawStartX = this.DrawStartX;
            clone.DrawStartY = this.DrawStartY;
            clone.EndRad = this.EndRad;
            clone.EndTouch = this.EndTouch;
            clone.FillType = this.FillType;
            clone.GrilleBarType = this.GrilleBarType;
            clone.Length = this.Length;
            clone.Radius = this.Radius;
            clone.StartRad = this.StartRad;
            clone.StartTouch = this.StartTouch;

            // Each list is replaced by its own CloneMe result, so the clone does not share the
            // source's SegmentList objects.
            clone.GrilleBarSegments = this.GrilleBarSegments.CloneMe();
            clone.GrilleBarSegmentsAirSpace = this.GrilleBarSegmentsAirSpace.CloneMe();
            clone.GrilleBarSegmentsForBOM = this.GrilleBarSegmentsForBOM.CloneMe();
            clone.GrilleBarSegmentsInternal = this.GrilleBarSegmentsInternal.CloneMe();

            //Clone the vertices
            if (this.RelativeTextureCoordinates != null) clone.RelativeTextureCoordinates = new List<Point>(this.RelativeTextureCoordinates);
            // Point is a value type, so these new lists hold copies of the points and indices.
            // Adding to or changing one bar's list leaves the other bar's list intact.
            if (this.TriangleIndices != null) clone.TriangleIndices = new List<int>(this.TriangleIndices);
            if (this.Positions != null) clone.Positions = new List<Point>(this.Positions);

            return clone;
        }
        #endregion CloneMe

        //Properties
        public SegmentList GrilleBarSegments
        {
            get { return slGBSegments; }
            // The setters in these list properties store the caller's SegmentList itself. Later
            // edits made through either reference are seen by both the caller and this bar.
            set { slGBSegments = value; }
        }

        public SegmentList GrilleBarSegmentsForBOM
        {
            get { return m_oGBSegmentsBOM; }
            set { m_oGBSegmentsBOM = value; }
        }

        public SegmentList GrilleBarSegmentsInternal
        {
            get { return m_oGBInternal; }
            set { m_oGBInternal = value; }
        }

        public SegmentList GrilleBarSegmentsAirSpace
        {
            get { return m_oGBAirSpace; }
            set { m_oGBAirSpace = value; }
        }

        public GrilleBarFillType FillType
        {
            get { return eFillType; }
            set { eFillType = value; }
        }

        public GrilleBarTypes GrilleBarType
        {
            get { return grillebartype; }
            set { grillebartype = value; }
        }

        /// <summary>
        /// Gets or sets the prime container for this GrilleBar object.
        /// </summary>
        /// <value>The opc.</value>
        public PrimeContainer oPC
        {
            get { return opc; }
            // Replacing the container changes the target of DrawMe(oGA), and of GetPC in its
            // primary case, from then on. Section containers already held in m_lPCs are kept.
            set { opc = value; }
        }

        /// <summary>
        /// Grill bars are drawn to different prime containers based on which section they are in.  
        /// This method will find the right graphics primes container
        /// </summary>
        /// <param name="ds"></param>
        /// <returns></returns>
        public PrimeContainer GetPC(DrawingSection ds)
        {
            //Retrieve the graphics prime container, default is the primary PC if no section is specified
            if (ds == null || ds.DrawsIntoPrimaryPC || ds.DrawMeNumber == 0) return this.opc;

            //If the PC list has not been initialized, do so now
            if (m_lPCs == null) m_lPCs = new Dictionary<int, PrimeContainer>(4);

            //Look for this section in the PCs dictionary
            PrimeContainer PC = null;
            // Each DrawMeNumber gets one container, created on the first request and returned
            // again afterwards. For example, two calls with sections numbered 2 return the same
            // container, while a section numbered 3 gets a second one.
            if (!m_lPCs.TryGetValue(ds.DrawMeNumber, out PC))
            {
                PC = new PrimeContainer();
                // Stored so that later draws for the same section reuse this container and its
                // layers instead of starting a new one.
                m_lPCs.Add(ds.DrawMeNumber, PC);
            }

            return PC;
        }

        public float DrawStartX
        {
            get { return fDrawStartX; }
            set { fDrawStartX = value; }
        }

        public float DrawStartY
        {
            get { return fDrawStartY; }
            set { fDrawStartY = value; }
        }

        public float DrawEndX
        {
            get { return fDrawEndX; }
            set { fDrawEndX = value; }
        }

        public float DrawEndY
        {
            get { return fDrawEndY; }
            set { fDrawEndY = value; }
        }

        public float Length
        {
            get { return fLength; }
            set { fLength = value; }
        }

        public float Radius
        {
            get { return fRadius; }
            set { fRadius = value; }
        }

        public float StartRad
        {
            get { return fStartRad; }
            set { fStartRad = value; }
        }

        public float EndRad
        {
            get { return fEndRad; }
            set { fEndRad = value; }
        }

        public bool StartTouch
        {
            get { return bStartTouch; }
            set { bStartTouch = value; }
        }

        public bool EndTouch
        {
            get { return bEndTouch; }
            set { bEndTouch = value; }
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


        /// <summary>
        /// DrawMe 
        /// Overloaded function:
        /// without a section, will draw grillebar to the oPC container for this grillebar
        /// with a section, it will draw it to the prime container of that section.
        /// </summary>
        public void DrawMe(AGrilleApp oGA)
        {
            // Draws into the primary container, the same target that GetPC picks for a null
            // section.
            DrawMe(oGA, this.oPC);
        }

        public void DrawMe(AGrilleApp oGA, DrawingSection ds)
        {
            // A null section, a section that draws into the primary container and a section
            // numbered 0 all end up in oPC.
            DrawMe(oGA, GetPC(ds));
        }

        /// <summary>
        /// Builds up to three layers in pcTarget: Grille from the outline, and Internal Grille and
        /// Air Space Grille from their lists when those are non-empty. Each layer is looked up by
        /// exact name and reused when found. Otherwise it is created and appended only after its
        /// region has been added. oGA is passed in here but is not read.
        /// </summary>
        private void DrawMe(AGrilleApp oGA, PrimeContainer pcTarget)
        {

            DrawRegion dr;
            bool bFound = false;
            LayerContainer lc = null;

            // Takes the first layer whose name is exactly Grille. Any later layers with the same
            // name are left untouched.
            foreach (LayerContainer lcs in pcTarget.oLayers)
            {
                if (lcs.sLayerName == "Grille")
                {
                    bFound = true;
                    lc = lcs;
                    break;
                }
            }

            if (!bFound)
            {
                // A new layer is not attached to pcTarget until its region has been added further
                // down.
                lc = new LayerContainer("Grille");
            }

            // Clearing the outline layer first makes a repeated DrawMe replace the previous
            // outline region instead of adding a second one to the same layer.
            lc.oPrimes.Clear();

            // FILLED maps to Grille fill, HOLLOW to no fill, and SOLIDHATCH or any other value to
            // SolidGrille. The same mapping is repeated for the internal and air space layers.
            switch (eFillType)
            {
                case GrilleBarFillType.FILLED:
                    dr = new DrawRegion(PrimeFill.Grille);
                    break;
                case GrilleBarFillType.HOLLOW:
                    dr = new DrawRegion(PrimeFill.None);
                    break;
                case GrilleBarFillType.SOLIDHATCH:
                default:
                    dr = new DrawRegion(PrimeFill.SolidGrille);
                    break;
            }

            // With more than three outline segments, null entries are skipped. In both branches
            // only Line and Radius segments are added to the region; other segment types are
            // ignored.
            if (this.slGBSegments.Count > 3)
            {
                foreach (ISegment s in this.slGBSegments)
                {
                    if (s != null)
                    {
                        switch (s.SegmentType)
                        {
                            case SegmentTypes.Line:
                                // The cast relies on SegmentType matching the object's actual
                                // class. If it does not, the cast throws InvalidCastException.
                                LineSegment ls = (LineSegment)s;
                                dr.AddLine(ls.StartX, ls.StartY, ls.EndX, ls.EndY);
                                break;
                            case SegmentTypes.Radius:
                                RadiusSegment rs = (RadiusSegment)s;
                                // Arcs are passed the segment's StartAngle and EndAngle unchanged,
                                // in whatever units RadiusSegment stores them.
                                dr.AddArc(rs.CenterX, rs.CenterY, rs.Radius, rs.StartAngle, rs.EndAngle);
                                break;
                        }
                    }
                }
            }
            else
            {
                if (this.slGBSegments != null)
                {
                    foreach (ISegment s in this.slGBSegments)
                    {
                        switch (s.SegmentType)
                        {
                            case SegmentTypes.Line:
                                LineSegment ls = (LineSegment)s;
                                dr.AddLine(ls.StartX, ls.StartY, ls.EndX, ls.EndY);
                                break;
                            case SegmentTypes.Radius:
                                RadiusSegment rs = (RadiusSegment)s;
                                dr.AddArc(rs.CenterX, rs.CenterY, rs.Radius, rs.StartAngle, rs.EndAngle);
                                break;
                        }
                    }
                }
            }

            // The region is added to the layer even when no line or arc went into it.
            lc.AddPrime(dr);
            if (!bFound)
            {
                // The layer is appended only when it was created in this call, so pcTarget never
                // receives a second copy of a layer it already holds.
                pcTarget.AddLayer(lc);
                bFound = true;
            }

            //Internal Segments
            if (this.m_oGBInternal.Count > 0)
            {
                // The lookup state is reset so the Internal Grille search does not reuse the
                // Grille layer found above.
                bFound = false;
                lc = null;
                foreach (LayerContainer lcs in pcTarget.oLayers)
                {
                    if (lcs.sLayerName == "Internal Grille")
                    {
                        bFound = true;
                        lc = lcs;
                        break;
                    }
                }

                if (!bFound)
                {
                    lc = new LayerContainer("Internal Grille");
                }

                switch (eFillType)
                {
                    case GrilleBarFillType.FILLED:
                        dr = new DrawRegion(PrimeFill.Grille);
                        break;
                    case GrilleBarFillType.HOLLOW:
                        dr = new DrawRegion(PrimeFill.None);
                        break;
                    case GrilleBarFillType.SOLIDHATCH:
                    default:
                        dr = new DrawRegion(PrimeFill.SolidGrille);
                        break;
                }

                foreach (ISegment s in this.m_oGBInternal)
                {
                    switch (s.SegmentType)
                    {
                        case SegmentTypes.Line:
                            LineSegment ls = (LineSegment)s;
                            dr.AddLine(ls.StartX, ls.StartY, ls.EndX, ls.EndY);
                            break;
                        case SegmentTypes.Radius:
                            RadiusSegment rs = (RadiusSegment)s;
                            dr.AddArc(rs.CenterX, rs.CenterY, rs.Radius, rs.StartAngle, rs.EndAngle);
                            break;
                    }
                }

                // The existing primes on this layer are kept, and the new region is added next to
                // them rather than replacing them.
                lc.AddPrime(dr);
                
                if (!bFound)
                {
                    pcTarget.AddLayer(lc);
                }
            }

            //Air Space Segments
            if (this.m_oGBAirSpace.Count > 0)
            {
                // The same lookup-or-create pattern as above, this time for the Air Space Grille
                // layer.
                bFound = false;
                lc = null;
                foreach (LayerContainer lcs in pcTarget.oLayers)
                {
                    if (lcs.sLayerName == "Air Space Grille")
                    {
                        bFound = true;
                        lc = lcs;
                        break;
                    }
                }

                if (!bFound)
                {
                    lc = new LayerContainer("Air Space Grille");
                }

                switch (eFillType)
                {
                    case GrilleBarFillType.FILLED:
                        dr = new DrawRegion(PrimeFill.Grille);
                        break;
                    case GrilleBarFillType.HOLLOW:
                        dr = new DrawRegion(PrimeFill.None);
                        break;
                    case GrilleBarFillType.SOLIDHATCH:
                    default:
                        dr = new DrawRegion(PrimeFill.SolidGrille);
                        break;
                }

                foreach (ISegment s in this.m_oGBAirSpace)
                {
                    switch (s.SegmentType)
                    {
                        case SegmentTypes.Line:
                            LineSegment ls = (LineSegment)s;
                            dr.AddLine(ls.StartX, ls.StartY, ls.EndX, ls.EndY);
                            break;
                        case SegmentTypes.Radius:
                            RadiusSegment rs = (RadiusSegment)s;
                            dr.AddArc(rs.CenterX, rs.CenterY, rs.Radius, rs.StartAngle, rs.EndAngle);
                            break;
                    }
                }

                // As with Internal Grille, any earlier primes on this layer stay in place next to
                // the new region.
                lc.AddPrime(dr);
                if (!bFound)
                {
                    pcTarget.AddLayer(lc);
                }
            }

        }

        /// <summary>
        /// This function should be used to calculate the transit angle for segments.
        /// This function will calculate all the cut angles for all four segments of the grillebar.
        /// </summary>
        /// <returns></returns>
        public ZALDETIAArrayList GetCutAngles()
        {
            ZALDETIAArrayList alRetVal = new ZALDETIAArrayList();

            // Exactly four outline segments are required. Any other count, including an empty
            // outline, returns an empty list.
            if (this.GrilleBarSegments.Count == 4)
            {
                RadiusSegment rPcs;
                // Radius bars use the arc with the largest radius. When radii are equal the first
                // arc found is kept, because only a strictly larger radius replaces it.
                if (this.GrilleBarType == GrilleBarTypes.Radius)
                {
                    rPcs = null;
                    foreach (ISegment s in this.GrilleBarSegments)
                    {
                        if (s is RadiusSegment)
                        {
                            if (rPcs == null)
                            {
                                rPcs = (RadiusSegment)s;
                            }
                            else
                            {
                                RadiusSegment temp = (RadiusSegment)s;
                                if (temp.Radius > rPcs.Radius)
                                {
                                    rPcs = temp;
                                }
                            }
                        }
                    }
                    // A Radius bar whose outline holds no arc gets no angles.
                    if (rPcs != null)
                    {
                        // Adds two values: the cut angles at the chosen arc's start point and end
                        // point.
                        alRetVal.AddRange(this.CalculateRadiusCutAngles(rPcs));
                    }
                }
                else
                {
                    // Bars of other types are measured only when all four segments are lines. A
                    // single arc among them leaves the list empty.
                    bool isLinear = true;
                    foreach (ISegment s in this.GrilleBarSegments)
                    {
                        if (s.SegmentType == SegmentTypes.Radius)
                        {
                            isLinear = false;
                        }
                    }

                    if (isLinear)
                    {

                        // Segments 0 and 1 give the first angle and segments 2 and 3 give the
                        // second, so the order of the outline decides which edges are paired.
                        LineSegment line1 = (LineSegment)this.GrilleBarSegments[0];
                        LineSegment line2 = (LineSegment)this.GrilleBarSegments[1];

                        alRetVal.Add(this.CalculateLineCutAngle(line1, line2));

                        line1 = (LineSegment)this.GrilleBarSegments[2];
                        line2 = (LineSegment)this.GrilleBarSegments[3];

                        alRetVal.Add(this.CalculateLineCutAngle(line1, line2));
                    }
                }
            }

            // The list holds zero entries, two angles from an arc, or two angles from the four
            // lines.
            return alRetVal;
        }

        /// <summary>
        /// Will return true if grillebar has intersections
        /// </summary>
        public bool HasIntersection
        {
            get
            {
                // Reset and set only inside FindIntersections, so it reflects the most recent
                // call.
                return m_bHasIntersection;
            }
        }

        /// <summary>
        /// Holds the segments that intersect on the Grillebar.
        /// </summary>
        public ZALDETIAArrayList IntersectionSegments
        {
            get
            {
                // The live list is returned, not a copy. Adding or removing entries through it
                // changes the data that ConstructChildGrille and TruncateGrilleBar work on.
                return m_alIntersectionSegments;
            }
        }
        public GrilleBarList ChildGrilles
        {
            get
            {
                // Also the live list; TruncateGrilleBar indexes into it, so outside edits shift
                // the positions it uses.
                return m_alGrilleBars;
            }
        }

        /// <summary>
        /// Finds childBar by reference among the children and truncates at its index. The first
        /// matching position is used, and a bar that is not a child of this one gives an empty
        /// list.
        /// </summary>
        public GrilleBarList TruncateGrilleBar(GrilleBar childBar)
        {
            GrilleBarList alRetVal = new GrilleBarList();

            for (int i = 0; i < this.m_alGrilleBars.Count; i++)
            {
                if (this.m_alGrilleBars[i] == childBar)
                {
                    alRetVal = TruncateGrilleBar(i);
                    break;
                }
            }

            return alRetVal;
        }

        /// <summary>
        /// This function will truncate the grille bar from the index of the original profile.
        /// NOTE: This function will truncate the Grille bar into much smaller ones if it has
        /// NOT sequential intersections. 
        /// This function works well with a Horizontal grille bar, vertical and radius grille bars do not hold well.
        /// </summary>
        /// <param name="index"></param>
        /// <returns></returns>
        public GrilleBarList TruncateGrilleBar(int index)
        {
            GrilleBarList alRetVal = new GrilleBarList();

            // GrilleBarHelper.IsGrilleBarSplit judges the children list as it stands before the
            // removal, and its answer chooses between the dividing path and the single-bar path.
            if (GrilleBarHelper.IsGrilleBarSplit(this.m_alGrilleBars, index))
            {
                // The child is removed before the helper runs. The helper therefore sees the list
                // without it, while index still names the position the child occupied.
                this.m_alGrilleBars.RemoveAt(index);
                alRetVal = GrilleBarHelper.TruncateNDevideGrilleBar(this.grillebartype, index, m_alGrilleBars, m_alIntersectionSegments);
            }
            else
            {
                this.m_alGrilleBars.RemoveAt(index);
                // The single-bar path always returns a one-element list that holds whatever the
                // helper returned.
                GrilleBar grille = GrilleBarHelper.TruncateGrilleBar(this.grillebartype, index, m_alGrilleBars, m_alIntersectionSegments);
                alRetVal.Add(grille);
            }
            return alRetVal;
        }

        /// <summary>
        /// This function will find all the intersections of the GrileBars. 
        /// Then break the column into Child Grille Bars using those intersections.
        /// </summary>
        /// <param name="alGrilles"></param>
        public bool FindIntersections(GrilleBarList alGrilles)
        {
            // Intersection data and children from any earlier call are cleared first, so the
            // result reflects only the alGrilles passed in now.
            m_bHasIntersection = false;
            ((ArrayList)m_alGrilleBars).Clear();
            ((ArrayList)m_alIntersectionSegments).Clear();

            for (int i = 0; i < ((ArrayList)alGrilles).Count; i++)
            {

                // Every entry is cast to GrilleBar, so the list must hold only grille bars.
                GrilleBar gb = (GrilleBar)((ArrayList)alGrilles)[i];
                if (gb == this)  // If same object, skip.
                {
                    continue;
                }

                if (gb.GrilleBarSegments.Count == 0)  //Do not check grillebars without segments
                {
                    continue;
                }

                // GrilleBarHelper.WillIntersect decides from the two bar types alone whether the
                // pair is tested. Only then are the two outlines intersected.
                if (GrilleBarHelper.WillIntersect(this.GrilleBarType, gb.GrilleBarType))
                {
                    SegmentList slIntersections = GrilleBarHelper.FindIntersections(this.slGBSegments, gb.GrilleBarSegments, this.GrilleBarType);
                    // Each other bar contributes at most one SegmentList, and only when the helper
                    // returned a non-empty one.
                    if (slIntersections != null && slIntersections.Count > 0)
                    {
                        this.m_alIntersectionSegments.Add(slIntersections);
                    }
                }
            }

            // Children are built before their primes, because ConstructChildGrillePrimes draws
            // from the list that ConstructChildGrille fills.
            if (m_alIntersectionSegments.Count > 0)
            {
                m_bHasIntersection = true;
                ConstructChildGrille(m_alIntersectionSegments);
                ConstructChildGrillePrimes();
            }
            // True whenever any other bar produced intersections, even if the split loop ended
            // before adding a child.
            return m_bHasIntersection;
        }

        /// <summary>
        /// Cuts origBar along two cutting lines taken from alSegments. The one from
        /// GrilleBarHelper.FindClosestSegment bounds topBar, and the one from FindFarthestSegment
        /// bounds the returned new bar. topBar is filled in place, so callers pass a bar with an
        /// empty segment list. Each pass walks origBar's segments in order. bLastCollided records
        /// whether the previous segment met the cutting line, and that decides whether a segment
        /// that misses the cut is kept or replaced by the reversed cutting line.
        /// </summary>
        public GrilleBar SplitLineGrileBar(GrilleBar topBar, GrilleBar origBar, SegmentList alSegments)
        {
            GrilleBar botBar = new GrilleBar();

            botBar.GrilleBarType = origBar.grillebartype;
            topBar.GrilleBarType = origBar.grillebartype;

            ISegment IntersectionSegmentInTopBar;
            ISegment IntersectionSegmentInBotBar;

            LineSegment topIntersSegment = null;
            LineSegment botIntersSegment = null;

            bool bLastCollided = false;

            // Both cutting segments come from the same alSegments. If the helpers return the same
            // segment, both halves are cut along that one line.
            IntersectionSegmentInTopBar = GrilleBarHelper.FindClosestSegment(origBar, alSegments);
            IntersectionSegmentInBotBar = GrilleBarHelper.FindFarthestSegment(origBar, alSegments);
            
            switch (IntersectionSegmentInTopBar.SegmentType)
            {
                case SegmentTypes.Line:
                    // Reset so the first segment of origBar is never treated as following a
                    // crossing.
                    bLastCollided = false;
                    topIntersSegment = (LineSegment)IntersectionSegmentInTopBar;

                    // Trace: if origBar is [a, b, c, d] and only a and c meet the cut, the top
                    // half gets a trimmed, the reversed cut in place of b, c trimmed, and the
                    // reversed cut in place of d.
                    for (int iSegCount = 0; iSegCount < origBar.GrilleBarSegments.Count; iSegCount++)
                    {
                        LineSegment topSegment = null;
                        LineSegment newTopSegment = new LineSegment();
                        RadiusSegment topRSegment = null;
                        RadiusSegment newTopRSegment = new RadiusSegment();

                        ISegment oToAdd = origBar.GrilleBarSegments[iSegCount];

                        if (oToAdd.SegmentType == SegmentTypes.Line)
                        {
                            topSegment = (LineSegment)oToAdd;
                        }
                        else
                        {
                            topRSegment = (RadiusSegment)oToAdd;
                        }

                        PointF ptIntersection = PointF.Empty;

                        if (oToAdd.SegmentType == SegmentTypes.Line)
                        {
                            float newTopSegmentAngle = Geometry.GetAngle(topSegment.StartX, topSegment.StartY, topSegment.EndX, topSegment.EndY);
                            // Both lines are rounded to four decimals before the test, so points
                            // that differ only by float noise meet at the same spot. For example,
                            // 3.99999 becomes 4.0.
                            if (Geometry.GetLineLineConnection(ref ptIntersection, (float)Math.Round(topSegment.StartX, 4), (float)Math.Round(topSegment.StartY, 4), (float)Math.Round(topSegment.EndX, 4), (float)Math.Round(topSegment.EndY, 4), (float)Math.Round(topIntersSegment.StartX, 4), (float)Math.Round(topIntersSegment.StartY, 4), (float)Math.Round(topIntersSegment.EndX, 4), (float)Math.Round(topIntersSegment.EndY, 4)))
                            {
                                bLastCollided = true;
                                // When the hit equals the cutting line's end point, the top half
                                // keeps the segment from its start up to the hit. Otherwise it
                                // keeps the part from the hit to the segment's end. For example,
                                // segment (0,0)-(10,0) hit at (4,0) gives either (0,0)-(4,0) or
                                // (4,0)-(10,0).
                                if (Geometry.ComparePointF(topIntersSegment.GetEndPoint(), ptIntersection) == 0)
                                {
                                    newTopSegment.StartX = topSegment.StartX;
                                    newTopSegment.StartY = topSegment.StartY;
                                    newTopSegment.EndX = ptIntersection.X;
                                    newTopSegment.EndY = ptIntersection.Y;
                                }
                                else
                                {
                                    newTopSegment.StartX = ptIntersection.X;
                                    newTopSegment.StartY = ptIntersection.Y;
                                    newTopSegment.EndX = topSegment.EndX;
                                    newTopSegment.EndY = topSegment.EndY;
                                }
                            }
                            else
                            {
                                // A segment that misses the cut but follows one that met it is
                                // replaced by the cutting line, run from its end point back to its
                                // start point. This closes the top half along the cut.
                                if (bLastCollided)
                                {
                                    newTopSegment.StartX = topIntersSegment.EndX;
                                    newTopSegment.StartY = topIntersSegment.EndY;
                                    newTopSegment.EndX = topIntersSegment.StartX;
                                    newTopSegment.EndY = topIntersSegment.StartY;
                                }
                                else
                                {
                                    // Otherwise the original segment object itself is added, not a
                                    // copy, so topBar and origBar share it.
                                    newTopSegment = topSegment;
                                }
                                bLastCollided = false;
                            }

                            topBar.GrilleBarSegments.Add(newTopSegment);
                        }
                        else
                        {
                            // For an arc, the cutting line's start point and its own angle are
                            // passed to the line-arc test, along with the arc's rounded center,
                            // radius and angles.
                            float newTopSegmentAngle = Geometry.GetAngle(topIntersSegment.StartX, topIntersSegment.StartY, topIntersSegment.EndX, topIntersSegment.EndY);
                            if (Geometry.GetLineRadiusConnection(ref ptIntersection, (float)Math.Round(topIntersSegment.StartX, 4), (float)Math.Round(topIntersSegment.StartY, 4), newTopSegmentAngle, false, (float)Math.Round(topIntersSegment.EndX, 4), (float)Math.Round(topIntersSegment.EndY, 4), (float)Math.Round(topRSegment.CenterX, 4), (float)Math.Round(topRSegment.CenterY, 4), (float)Math.Round(topRSegment.Radius, 4), (float)Math.Round(topRSegment.StartAngle, 4), (float)Math.Round(topRSegment.EndAngle, 4)))
                            {
                                // An arc that meets the cut adds nothing to the top half. The flag
                                // makes the next segment be replaced by the reversed cut.
                                bLastCollided = true;
                            }
                            else
                            {
                                if (bLastCollided)
                                {
                                    // As with lines, an arc right after a crossing is swapped for
                                    // the reversed cutting line.
                                    LineSegment newTopSegment2 = new LineSegment();
                                    newTopSegment2.StartX = topIntersSegment.EndX;
                                    newTopSegment2.StartY = topIntersSegment.EndY;
                                    newTopSegment2.EndX = topIntersSegment.StartX;
                                    newTopSegment2.EndY = topIntersSegment.StartY;
                                    topBar.GrilleBarSegments.Add(newTopSegment2);
                                }
                                else
                                {
                                    // Otherwise the arc object itself goes into the top half,
                                    // shared with origBar.
                                    newTopRSegment = topRSegment;
                                    topBar.GrilleBarSegments.Add(newTopRSegment);
                                }
                                bLastCollided = false;
                            }
                        }

                    }
                    break;
                case SegmentTypes.Radius:
                    RadiusSegment topRadiusSegment = (RadiusSegment)IntersectionSegmentInTopBar;
                    break;
            }

            switch (IntersectionSegmentInBotBar.SegmentType)
            {
                case SegmentTypes.Line:
                    // The bottom pass mirrors the top one, with the roles of kept and replaced
                    // segments swapped relative to bLastCollided.
                    bLastCollided = false;
                    botIntersSegment = (LineSegment)IntersectionSegmentInBotBar;
                    
                    // Trace with the same [a, b, c, d], where only a and c meet the cut: the
                    // bottom half gets a trimmed, the original b, c trimmed and the original d. A
                    // missing segment that does not follow a crossing would become the reversed
                    // cut.
                    for (int iSegCount = 0; iSegCount < origBar.GrilleBarSegments.Count; iSegCount++)
                    {
                        LineSegment topSegment = null;
                        LineSegment newTopSegment = new LineSegment();
                        RadiusSegment topRSegment = null;
                        RadiusSegment newTopRSegment = new RadiusSegment();

                        ISegment oToAdd = origBar.GrilleBarSegments[iSegCount];

                        if (oToAdd.SegmentType == SegmentTypes.Line)
                        {
                            topSegment = (LineSegment)oToAdd;
                        }
                        else
                        {
                            topRSegment = (RadiusSegment)oToAdd;
                        }

                        PointF ptIntersection = PointF.Empty;
                        
                        if (oToAdd.SegmentType == SegmentTypes.Line)
                        {
                            float newTopSegmentAngle = Geometry.GetAngle(topSegment.StartX, topSegment.StartY, topSegment.EndX, topSegment.EndY);
                            if (Geometry.GetLineLineConnection(ref ptIntersection, (float)Math.Round(topSegment.StartX, 4), (float)Math.Round(topSegment.StartY, 4), (float)Math.Round(topSegment.EndX, 4), (float)Math.Round(topSegment.EndY, 4), (float)Math.Round(botIntersSegment.StartX, 4), (float)Math.Round(botIntersSegment.StartY, 4), (float)Math.Round(botIntersSegment.EndX, 4), (float)Math.Round(botIntersSegment.EndY, 4)))
                            {
                                bLastCollided = true;
                                // Here the test is against the cutting line's start point. A hit
                                // there keeps the part from the hit to the segment's end, and any
                                // other hit keeps the part from the segment's start to the hit.
                                if (Geometry.ComparePointF(botIntersSegment.GetStartPoint(), ptIntersection) == 0)
                                {
                                    newTopSegment.StartX = ptIntersection.X;
                                    newTopSegment.StartY = ptIntersection.Y;
                                    newTopSegment.EndX = topSegment.EndX;
                                    newTopSegment.EndY = topSegment.EndY;
                                }
                                else
                                {
                                    newTopSegment.StartX = topSegment.StartX;
                                    newTopSegment.StartY = topSegment.StartY;
                                    newTopSegment.EndX = ptIntersection.X;
                                    newTopSegment.EndY = ptIntersection.Y;
                                }
                            }
                            else
                            {
                                // Unlike the top pass, a segment right after a crossing is kept as
                                // the original object.
                                if (bLastCollided)
                                {
                                    newTopSegment = topSegment;
                                }
                                else
                                {
                                    // A segment that neither meets the cut nor follows a crossing
                                    // becomes the cutting line from its end point to its start
                                    // point.
                                    newTopSegment.StartX = botIntersSegment.EndX;
                                    newTopSegment.StartY = botIntersSegment.EndY;
                                    newTopSegment.EndX = botIntersSegment.StartX;
                                    newTopSegment.EndY = botIntersSegment.StartY;
                                }
                                bLastCollided = false;
                            }

                            botBar.GrilleBarSegments.Add(newTopSegment);
                        }
                        else
                        {
                            float newTopSegmentAngle = Geometry.GetAngle(botIntersSegment.StartX, botIntersSegment.StartY, botIntersSegment.EndX, botIntersSegment.EndY);
                            // The arc's own values are passed unrounded here, while the cutting
                            // line is still rounded to four decimals.
                            if (Geometry.GetLineRadiusConnection(ref ptIntersection, (float)Math.Round(botIntersSegment.StartX, 4), (float)Math.Round(botIntersSegment.StartY, 4), newTopSegmentAngle, false, (float)Math.Round(botIntersSegment.EndX, 4), (float)Math.Round(botIntersSegment.EndY, 4), topRSegment.CenterX, topRSegment.CenterY, topRSegment.Radius, topRSegment.StartAngle, topRSegment.EndAngle))
                            {
                                // An arc that meets the cut adds nothing to the bottom half
                                // either.
                                bLastCollided = true;
                            }
                            else
                            {
                                if (bLastCollided)
                                {
                                    newTopRSegment = topRSegment;
                                    botBar.GrilleBarSegments.Add(newTopRSegment);
                                }
                                else
                                {
                                    LineSegment newTopSegment2 = new LineSegment();
                                    newTopSegment2.StartX = botIntersSegment.EndX;
                                    newTopSegment2.StartY = botIntersSegment.EndY;
                                    newTopSegment2.EndX = botIntersSegment.StartX;
                                    newTopSegment2.EndY = botIntersSegment.StartY;
                                    botBar.GrilleBarSegments.Add(newTopSegment2);
                                }
                                bLastCollided = false;
                            }
                        }

                    }
                    break;
                case SegmentTypes.Radius:
                    RadiusSegment botRadiusSegment = (RadiusSegment)IntersectionSegmentInBotBar;
                    break;
            }

            // The new bottom bar is returned, and topBar has been filled through its reference.
            return botBar;
        }

        public GrilleBar SplitRadiusGrileBar(GrilleBar rightBar, GrilleBar origBar, SegmentList alSegments)
        {
            GrilleBar leftBar = new GrilleBar();

            ISegment IntersectionSegmentInRightBar;
            ISegment IntersectionSegmentInLeftBar;

            IntersectionSegmentInRightBar = GrilleBarHelper.FindClosestSegment(origBar, alSegments);
            IntersectionSegmentInLeftBar = GrilleBarHelper.FindFarthestSegment(origBar, alSegments);

            return leftBar;
        }


        /// <summary>
        /// Builds a bar of arcs from origBar's arcs and two cutting lines. Only a line
        /// IntersectionSegment is handled; for an arc the returned bar has no segments.
        /// OtherSegment is cast to LineSegment, so it has to be a line whenever IntersectionSegment
        /// is one. Each arc met by the first line gets a chord between the two lines' hits on its
        /// circle and is split into two arcs running from its ends to the chord's ends.
        /// </summary>
        public GrilleBar GetRadiusBarSide(GrilleBar origBar, ISegment IntersectionSegment, ISegment OtherSegment)
        {
            GrilleBar alRetVal = new GrilleBar();

            PointF pntIntersection = PointF.Empty;
            LineSegment intersectionLine1 = null, intersectionLine2 = null;

            // Maps each arc of origBar to the chord between the points where the two cutting lines
            // cross that arc's full circle.
            Dictionary<RadiusSegment, LineSegment> radiusLines = new Dictionary<RadiusSegment, LineSegment>();

            switch (IntersectionSegment.SegmentType)
            {
                case SegmentTypes.Radius:
                    break;

                case SegmentTypes.Line:

                    pntIntersection = PointF.Empty;
                    intersectionLine1 = (LineSegment)IntersectionSegment;
                    intersectionLine2 = (LineSegment)OtherSegment;
                    {
                        for (int i = 0; i < origBar.GrilleBarSegments.Count; i++)
                        {
                            RadiusSegment radiusBaseSeg = null;
                            ISegment oToAdd = origBar.GrilleBarSegments[i];
                            if (oToAdd.SegmentType == SegmentTypes.Radius)
                            {
                                radiusBaseSeg = (RadiusSegment)oToAdd;
                            }

                            PointF ptIntersection = PointF.Empty;
                            PointF[] intersections = new PointF[2];

                            // This overload intersects the line with the whole circle given by
                            // center and radius, not with the arc's angle range. It writes into a
                            // two-point array, and only the first entry is used.
                            if (oToAdd.SegmentType == SegmentTypes.Radius && Geometry.GetLineRadiusConnection(ref intersections, intersectionLine1.StartX, intersectionLine1.StartY, intersectionLine1.EndX, intersectionLine1.EndY, radiusBaseSeg.CenterX, radiusBaseSeg.CenterY, radiusBaseSeg.Radius))
                            {
                                ptIntersection = intersections[0];

                                PointF[] intersections2 = new PointF[2];
                                // The second line is intersected with the same circle, and its
                                // first point becomes the chord's other end.
                                Geometry.GetLineRadiusConnection(ref intersections2, intersectionLine2.StartX, intersectionLine2.StartY, intersectionLine2.EndX, intersectionLine2.EndY, radiusBaseSeg.CenterX, radiusBaseSeg.CenterY, radiusBaseSeg.Radius);
                                PointF ptIntersection2 = intersections2[0];
                                // An arc that is already in the map is not added again, so the
                                // first chord found for it is the one used.
                                if (!radiusLines.ContainsKey((RadiusSegment)oToAdd))
                                {
                                    radiusLines.Add((RadiusSegment)oToAdd, new LineSegment(ptIntersection.X, ptIntersection.Y, ptIntersection2.X, ptIntersection2.Y));
                                }


                            }

                        }

                        foreach (RadiusSegment baseSeg in radiusLines.Keys)
                        {
                            RadiusSegment LeftChildSeg = new RadiusSegment();
                            LineSegment Line = radiusLines[baseSeg];

                            // The four distances pair the arc's ends with the chord's ends: start
                            // to start, end to end, start to end, and end to start.
                            float[] arrDistances = new float[] { Geometry.Distance(baseSeg.GetStartPoint(), Line.GetStartPoint()), Geometry.Distance(baseSeg.GetEndPoint(), Line.GetEndPoint()), Geometry.Distance(baseSeg.GetStartPoint(), Line.GetEndPoint()), Geometry.Distance(baseSeg.GetEndPoint(), Line.GetStartPoint()) };

                            int iMaxDistanceIndex = -1;
                            float maxDistance = -1;
                            // Picks the largest distance. Ties keep the earlier index, because
                            // only a strictly greater value replaces the current one. For example,
                            // distances [3, 1, 7, 2] give index 2.
                            for (int i = 0; i < 4; i++)
                            {
                                if (arrDistances[i] > maxDistance)
                                {
                                    maxDistance = arrDistances[i];
                                    iMaxDistanceIndex = i;
                                }
                            }

                            float startAngle = -1;
                            float endAngle = -1;
                            // Indices 0 and 1 join the arc start to the chord start and the arc
                            // end to the chord end. Indices 2 and 3 cross them over, joining arc
                            // start to chord end and arc end to chord start. Each new arc keeps
                            // the base radius and center, and takes the angles of its two points
                            // as seen from the center.
                            switch (iMaxDistanceIndex)
                            {
                                case 0:
                                case 1:
                                    startAngle = Geometry.GetAngle(baseSeg.CenterX, baseSeg.CenterY, baseSeg.GetStartPoint().X, baseSeg.GetStartPoint().Y);
                                    endAngle = Geometry.GetAngle(baseSeg.CenterX, baseSeg.CenterY, Line.GetStartPoint().X, Line.GetStartPoint().Y);
                                    // The last argument is endAngle minus startAngle. For example,
                                    // angles 0.5 and 1.2 give 0.7, and a reversed pair gives a
                                    // negative value.
                                    alRetVal.GrilleBarSegments.Add(new RadiusSegment(baseSeg.Radius, baseSeg.CenterX, baseSeg.CenterY, startAngle, endAngle - startAngle));
                                    startAngle = Geometry.GetAngle(baseSeg.CenterX, baseSeg.CenterY, baseSeg.GetEndPoint().X, baseSeg.GetEndPoint().Y);
                                    endAngle = Geometry.GetAngle(baseSeg.CenterX, baseSeg.CenterY, Line.GetEndPoint().X, Line.GetEndPoint().Y);
                                    alRetVal.GrilleBarSegments.Add(new RadiusSegment(baseSeg.Radius, baseSeg.CenterX, baseSeg.CenterY, startAngle, endAngle - startAngle));
                                    break;
                                case 2:
                                case 3:
                                    startAngle = Geometry.GetAngle(baseSeg.CenterX, baseSeg.CenterY, baseSeg.GetStartPoint().X, baseSeg.GetStartPoint().Y);
                                    endAngle = Geometry.GetAngle(baseSeg.CenterX, baseSeg.CenterY, Line.GetEndPoint().X, Line.GetEndPoint().Y);
                                    alRetVal.GrilleBarSegments.Add(new RadiusSegment(baseSeg.Radius, baseSeg.CenterX, baseSeg.CenterY, startAngle, endAngle - startAngle));
                                    startAngle = Geometry.GetAngle(baseSeg.CenterX, baseSeg.CenterY, baseSeg.GetEndPoint().X, baseSeg.GetEndPoint().Y);
                                    endAngle = Geometry.GetAngle(baseSeg.CenterX, baseSeg.CenterY, Line.GetStartPoint().X, Line.GetStartPoint().Y);
                                    alRetVal.GrilleBarSegments.Add(new RadiusSegment(baseSeg.Radius, baseSeg.CenterX, baseSeg.CenterY, startAngle, endAngle - startAngle));
                                    break;
                            }
                        }
                    }
                    break;

            }


            return alRetVal;
        }

        /// <summary>
        /// Returns two angles: the direction from the arc's center to its start point and to its
        /// end point, each reduced modulo a right angle.
        /// </summary>
        private ArrayList CalculateRadiusCutAngles(RadiusSegment radius)
        {
            ArrayList alRetVal = new ArrayList();

            float cutAngle;
            PointF start = radius.GetStartPoint();
            PointF end = radius.GetEndPoint();

            cutAngle = Geometry.GetAngle(radius.CenterX, radius.CenterY, start.X, start.Y);
            // The float remainder keeps the sign of the angle. An angle of 2.0 becomes about 0.429
            // (2.0 minus 1.5708), while a negative angle stays negative.
            cutAngle = cutAngle % (float)(Math.PI / 2);
            alRetVal.Add(cutAngle);

            cutAngle = Geometry.GetAngle(radius.CenterX, radius.CenterY, end.X, end.Y);
            cutAngle = cutAngle % (float)(Math.PI / 2);
            alRetVal.Add(cutAngle);

            return alRetVal;
        }
        /// <summary>
        /// Returns the complement of the acute angle between two lines, worked out from their
        /// slopes. Lines at a right angle to each other give 0, and parallel lines give a right
        /// angle.
        /// </summary>
        private float CalculateLineCutAngle(LineSegment line1, LineSegment line2)
        {
            float retVal = 0;

            // Slopes come from LineSegment.CalculateSlope. The checks below handle the value
            // -1000000000 as separate cases before the general formula is applied.
            float slope1 = line1.CalculateSlope();
            float slope2 = line2.CalculateSlope();

            // Ordering the slopes puts the smaller one in slope1. The general formula takes an
            // absolute value, so the order matters only for which special case matches.
            if (slope1 > slope2)
            {
                float temp = slope1;
                slope1 = slope2;
                slope2 = temp;
            }

            // A pair with one slope of 0 and the other equal to the value of a right angle is
            // treated as lines at a right angle, and the final result becomes 0.
            if ((Geometry.CompareFloat(slope1, 0) == 0 && Geometry.CompareFloat(slope2, (float)(Math.PI / 2)) == 0) || (Geometry.CompareFloat(slope2, 0) == 0 && Geometry.CompareFloat(slope1, (float)(Math.PI / 2)) == 0))
            {
                retVal = (float)(Math.PI / 2);
            }
            else if (slope1 == -1000000000 && slope2 == -1000000000)
            {
                // Both slopes at -1000000000 count as parallel. That gives 0 here, and a right
                // angle as the result.
                retVal = 0;
            }
            else if (slope1 == -1000000000)
            {
                // With one slope at -1000000000, the angle is atan(1 / other slope). For a slope
                // of 1 that is about 0.785, and the result is 1.571 minus 0.785, also about 0.785.
                retVal = (float)Math.Abs(Math.Atan(1 / slope2));
            }
            else if (slope2 == -1000000000)
            {
                retVal = (float)Math.Abs(Math.Atan(1 / slope1));
            }
            else
            {
                // General case: the angle is atan of the absolute value of (m2 - m1) / (1 +
                // m1*m2). Slopes 0 and 1 give atan(1) = 0.785 and a result of 0.785. Slopes -1 and
                // 1 make the denominator 0; the float division then gives infinity, atan gives a
                // right angle, and the result is 0.
                retVal = (float)Math.Abs(Math.Atan((slope2 - slope1) / (1 + (slope1 * slope2))));
            }

            // An angle that CompareFloat judges equal to a right angle returns exactly 0. Any
            // other angle returns its complement, a right angle minus the angle.
            if (Geometry.CompareFloat(retVal, (float)(Math.PI / 2)) == 0)
            {
                return 0;
            }
            else
            {
                return (float)((Math.PI / 2) - retVal);
            }

        }

        /// <summary>
        /// Cuts this bar at each intersection in turn. The list is sorted along the bar, then each
        /// split keeps one half as a child and carries the other half forward to the next cut, so n
        /// intersections give at most n + 1 children.
        /// </summary>
        private void ConstructChildGrille(ZALDETIAArrayList alIntersections)
        {
            if (alIntersections.Count > 0)
            {
                GrilleBar gb = this;

                // Horizontal bars sort the farthest intersection first, measured from the start of
                // their first outline segment. Vertical, radius, polygon and any other type sort
                // the nearest first.
                if (gb.grillebartype == GrilleBarTypes.Horizontal)
                {
                    this.SortIntersectionsDesc(alIntersections);
                }
                else if (gb.grillebartype == GrilleBarTypes.Vertical)
                {
                    this.SortIntersectionsAsc(alIntersections);
                }
                else
                {
                    this.SortIntersectionsAsc(alIntersections);
                }

                for (int i = 0; i < alIntersections.Count; i++)
                {
                    // Both halves start as new bars of this bar's type. For linear splits,
                    // SplitLineGrileBar sets the type again from the bar being cut.
                    GrilleBar topGrilleBar = new GrilleBar(grillebartype);
                    GrilleBar botGrilleBar = new GrilleBar(grillebartype);
                    // Each entry is one other bar's SegmentList, passed whole as the cutting
                    // segments for this split.
                    SegmentList alIntersections1List = (SegmentList)((ArrayList)alIntersections)[i];
                    switch (this.grillebartype)
                    {
                        case GrilleBarTypes.Horizontal:
                            // For horizontal bars the halves are swapped after splitting. The bar
                            // SplitLineGrileBar returns becomes the child kept here, and the bar
                            // it filled in is carried forward.
                            botGrilleBar = SplitLineGrileBar(topGrilleBar, gb, alIntersections1List);
                            GrilleBar swap = botGrilleBar;
                            botGrilleBar = topGrilleBar;
                            topGrilleBar = swap;
                            break;
                        case GrilleBarTypes.Vertical:
                            botGrilleBar = SplitLineGrileBar(topGrilleBar, gb, alIntersections1List);
                            break;
                        case GrilleBarTypes.Radius:
                            botGrilleBar = this.SplitRadiusGrileBar(topGrilleBar, gb, alIntersections1List);
                            break;
                        case GrilleBarTypes.POLYGON:
                            botGrilleBar = SplitLineGrileBar(topGrilleBar, gb, alIntersections1List);
                            break;
                    }

                    // A step counts only when the bar being cut and both halves have segments. The
                    // first empty one ends the loop, and the children already added are kept.
                    if (gb != null && gb.GrilleBarSegments.Count > 0 && topGrilleBar != null && topGrilleBar.GrilleBarSegments.Count > 0 && botGrilleBar != null && botGrilleBar.GrilleBarSegments.Count > 0)
                    {
                        // Both halves record the intersection they were cut at. A top half after
                        // the first split also records the previous cut, which bounds it on its
                        // other side.
                        botGrilleBar.IntersectionSegments.Add(alIntersections1List);
                        topGrilleBar.IntersectionSegments.Add(alIntersections1List);

                        if (i > 0)
                        {
                            topGrilleBar.IntersectionSegments.Add(alIntersections[i - 1]);
                        }

                        // The next intersection cuts the half carried forward, not this bar again.
                        gb = botGrilleBar;

                        this.m_alGrilleBars.Add(topGrilleBar);
                        // Trace with intersections A and B: the first pass adds top T0 and carries
                        // B0 forward. The second pass cuts B0 into T1 and B1, adds T1 with B and A
                        // recorded, and, being the last pass, also adds B1, for three children in
                        // all.
                        if (i == alIntersections.Count - 1)
                            this.m_alGrilleBars.Add(botGrilleBar);

                    }
                    else
                    {
                        break;
                    }


                }

            }
        }

        /// <summary>
        /// Draws each child's outline as one region on a new Grille layer added to that child's
        /// primary container.
        /// </summary>
        private void ConstructChildGrillePrimes()
        {
            for (int i = 0; i < m_alGrilleBars.Count; i++)
            {
                GrilleBar gb = m_alGrilleBars[i];

                LayerContainer lc = new LayerContainer("Grille");

                // The region uses the parameterless DrawRegion constructor, so the FillType
                // mapping used by DrawMe is not applied here.
                DrawRegion dr = new DrawRegion();

                for (int j = 0; j < gb.GrilleBarSegments.Count; j++)
                {
                    ISegment seg = gb.GrilleBarSegments[j];

                    LineSegment ls = new LineSegment();
                    RadiusSegment rs = new RadiusSegment();
                    switch (seg.SegmentType)
                    {
                        case SegmentTypes.Line:
                            ls = (LineSegment)seg;
                            dr.AddLine(ls.StartX, ls.StartY, ls.EndX, ls.EndY);
                            break;
                        case SegmentTypes.Radius:
                            rs = (RadiusSegment)seg;
                            dr.AddArc(rs.CenterX, rs.CenterY, rs.Radius, rs.StartAngle, rs.EndAngle);
                            break;
                        // Segment types other than line and arc are skipped.
                        default:
                            continue;
                    }
                }

                lc.AddPrime(dr);

                // A new layer is added on every call, without searching for an existing Grille
                // layer first.
                gb.oPC.AddLayer(lc);
            }

        }

        /// <summary>
        /// Insertion sort, nearest first. The distance runs from the start of this bar's first
        /// outline segment to the start of each entry's first segment, both points taken from
        /// GrilleBarHelper.FindStartSegment. A binary search finds each entry's slot and adjacent
        /// swaps move it there. Lists with fewer than two entries are left as they are.
        /// </summary>
        private void SortIntersectionsAsc(ZALDETIAArrayList alIntersections)
        {

            if (alIntersections.Count > 1)
            {
                // This reference point is fixed for the whole sort, while each compared point is
                // computed again on every probe.
                PointF startPoint = GrilleBarHelper.FindStartSegment((ISegment)this.slGBSegments[0]);
                for (int i = 1; i < alIntersections.Count; i++)
                {
                    PointF pt2 = GrilleBarHelper.FindStartSegment(((SegmentList)((ArrayList)alIntersections)[i])[0]);
                    int mid;
                    int low = 0;
                    int high = i;

                    // The search stops at the first earlier entry that is not strictly nearer, so
                    // an entry at the same distance goes in front of it. For example, distances
                    // [2, 5, 9] and a new 4 give mid 1 (5 is not nearer, high becomes 1), then mid
                    // 0 (2 is nearer, low becomes 1), so 4 lands at index 1.
                    while (low < high)
                    {
                        mid = (low + high) / 2;
                        PointF pt1 = GrilleBarHelper.FindStartSegment(((SegmentList)((ArrayList)alIntersections)[mid])[0]);
                        if (Geometry.Distance(startPoint, pt1) < Geometry.Distance(startPoint, pt2))
                        {
                            low = mid + 1;
                        }
                        else
                        {
                            high = mid;
                        }
                    }

                    // Swapping downward from i to low shifts the entries in between one place to
                    // the right. For low 1 and i 3, the entry moves from index 3 to index 1 in two
                    // swaps.
                    for (int j = i; j > low; j--)
                    {
                        this.Swap(alIntersections, j - 1, j);
                    }

                }
            }
        }

        /// <summary>
        /// The same insertion sort as SortIntersectionsAsc with the comparison reversed, so the
        /// farthest entry comes first.
        /// </summary>
        private void SortIntersectionsDesc(ZALDETIAArrayList alIntersections)
        {

            if (alIntersections.Count > 1)
            {
                PointF startPoint = GrilleBarHelper.FindStartSegment((ISegment)this.slGBSegments[0]);
                for (int i = 1; i < alIntersections.Count; i++)
                {
                    PointF pt2 = GrilleBarHelper.FindStartSegment(((SegmentList)((ArrayList)alIntersections)[i])[0]);
                    int mid;
                    int low = 0;
                    int high = i;

                    while (low < high)
                    {
                        mid = (low + high) / 2;
                        PointF pt1 = GrilleBarHelper.FindStartSegment(((SegmentList)((ArrayList)alIntersections)[mid])[0]);
                        // Moves past entries that are strictly farther away. For distances [9, 5,
                        // 2] and a new 4, the entry lands at index 2, in front of the 2.
                        if (Geometry.Distance(startPoint, pt1) > Geometry.Distance(startPoint, pt2))
                        {
                            low = mid + 1;
                        }
                        else
                        {
                            high = mid;
                        }
                    }

                    for (int j = i; j > low; j--)
                    {
                        this.Swap(alIntersections, j - 1, j);
                    }

                }
            }
        }

        /// <summary>
        /// Exchanges two entries in place. The entry at index is cast to SegmentList on the way
        /// out, so it has to be one.
        /// </summary>
        private void Swap(ZALDETIAArrayList alIntersections, int index, int index2)
        {
            SegmentList temp = (SegmentList)((ArrayList)alIntersections)[index];
            ((ArrayList)alIntersections)[index] = ((ArrayList)alIntersections)[index2];
            ((ArrayList)alIntersections)[index2] = temp;
        }
        #region BOM
        /// <summary>
        /// Returns a serialization based on the actual 3D, not the current bom as set.
        /// </summary>
        /// <param name="forHashCode"></param>
        /// <returns></returns>
        public string GetSerialization(bool forHashCode)
        {
            // Writes into a StringBuilder. The writer is flushed and closed before ToString so
            // that buffered output is included in the returned text.
            StringBuilder strDdxt = new StringBuilder();
            XmlWriter myXmlTextWriter = XmlWriter.Create(strDdxt, XmlSettingHelper.GetSettings());

            GetSerialization(forHashCode, myXmlTextWriter);
            myXmlTextWriter.Flush();
            myXmlTextWriter.Close();

            return strDdxt.ToString();
        }

        /// <summary>
        /// Writes one grillebar element: the scalar values as child elements that each carry a
        /// Value attribute, then the outline, BOM, internal and air space segment lists. Numbers
        /// use the invariant culture and enums are written as integers. LoadSerialization reads
        /// these same element names back.
        /// </summary>
        public void GetSerialization(bool forHashCode, XmlWriter myXmlTextWriter)
        {
            myXmlTextWriter.WriteStartElement("grillebar");

            IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;

            //Attributes
            if (!forHashCode)
            {
                // The Version attribute is left out of hash-code text, so a change to
                // SerializationVersion alone does not change that text.
                myXmlTextWriter.WriteAttributeString("Version", SerializationVersion.ToString());
            }

            //Elements
            myXmlTextWriter.WriteStartElement("endtouch");
            // Booleans are written with ToString, as True or False, which Convert.ToBoolean
            // accepts on load.
            myXmlTextWriter.WriteAttributeString("Value", EndTouch.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("starttouch");
            myXmlTextWriter.WriteAttributeString("Value", StartTouch.ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("centerx");
            myXmlTextWriter.WriteAttributeString("Value", CenterX.ToString(format));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("centery");
            myXmlTextWriter.WriteAttributeString("Value", CenterY.ToString(format));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("drawendx");
            myXmlTextWriter.WriteAttributeString("Value", DrawEndX.ToString(format));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("drawendy");
            myXmlTextWriter.WriteAttributeString("Value", DrawEndY.ToString(format));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("drawstartx");
            myXmlTextWriter.WriteAttributeString("Value", DrawStartX.ToString(format));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("drawstarty");
            myXmlTextWriter.WriteAttributeString("Value", DrawStartY.ToString(format));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("endrad");
            myXmlTextWriter.WriteAttributeString("Value", EndRad.ToString(format));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("grillebartype");
            // Enum values go out as integers. Renaming enum members keeps stored text readable,
            // but renumbering them changes what the stored numbers load as.
            myXmlTextWriter.WriteAttributeString("Value", Convert.ToInt32(GrilleBarType).ToString());
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("length");
            myXmlTextWriter.WriteAttributeString("Value", Length.ToString(format));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("radius");
            myXmlTextWriter.WriteAttributeString("Value", Radius.ToString(format));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("startrad");
            myXmlTextWriter.WriteAttributeString("Value", StartRad.ToString(format));
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("filltype");
            myXmlTextWriter.WriteAttributeString("Value", Convert.ToInt32(FillType).ToString());
            myXmlTextWriter.WriteEndElement();


            myXmlTextWriter.WriteStartElement("segments");
            {
                foreach (ISegment s in GrilleBarSegments)
                {
                    // Null entries in the outline are skipped. Each written segment carries its
                    // type first, then four coordinates for a line, or center, angles and radius
                    // for an arc.
                    if (s != null)
                    {
                        myXmlTextWriter.WriteStartElement("segment");

                        //type
                        myXmlTextWriter.WriteStartElement("type");
                        myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)s.SegmentType));
                        myXmlTextWriter.WriteEndElement();

                        // Segment types other than line and arc are written with their type
                        // element only.
                        switch (s.SegmentType)
                        {
                            case SegmentTypes.Line:

                                LineSegment ls = (LineSegment)s;

                                myXmlTextWriter.WriteStartElement("startx");
                                myXmlTextWriter.WriteAttributeString("Value", ls.StartX.ToString(format));
                                myXmlTextWriter.WriteEndElement();

                                myXmlTextWriter.WriteStartElement("starty");
                                myXmlTextWriter.WriteAttributeString("Value", ls.StartY.ToString(format));
                                myXmlTextWriter.WriteEndElement();

                                myXmlTextWriter.WriteStartElement("endx");
                                myXmlTextWriter.WriteAttributeString("Value", ls.EndX.ToString(format));
                                myXmlTextWriter.WriteEndElement();

                                myXmlTextWriter.WriteStartElement("endy");
                                myXmlTextWriter.WriteAttributeString("Value", ls.EndY.ToString(format));
                                myXmlTextWriter.WriteEndElement();

                                break;
                            case SegmentTypes.Radius:

                                RadiusSegment rs = (RadiusSegment)s;

                                myXmlTextWriter.WriteStartElement("centerx");
                                myXmlTextWriter.WriteAttributeString("Value", rs.CenterX.ToString(format));
                                myXmlTextWriter.WriteEndElement();

                                myXmlTextWriter.WriteStartElement("centery");
                                myXmlTextWriter.WriteAttributeString("Value", rs.CenterY.ToString(format));
                                myXmlTextWriter.WriteEndElement();

                                myXmlTextWriter.WriteStartElement("startangle");
                                myXmlTextWriter.WriteAttributeString("Value", rs.StartAngle.ToString(format));
                                myXmlTextWriter.WriteEndElement();

                                myXmlTextWriter.WriteStartElement("endangle");
                                myXmlTextWriter.WriteAttributeString("Value", rs.EndAngle.ToString(format));
                                myXmlTextWriter.WriteEndElement();

                                myXmlTextWriter.WriteStartElement("radius");
                                myXmlTextWriter.WriteAttributeString("Value", rs.Radius.ToString(format));
                                myXmlTextWriter.WriteEndElement();

                                break;
                        }

                        myXmlTextWriter.WriteEndElement();
                    }
                }
            }
            myXmlTextWriter.WriteEndElement();

            //BOM Segments
            myXmlTextWriter.WriteStartElement("bomsegments");
            {
                // The BOM, internal and air space lists are written in the same segment format as
                // the outline.
                foreach (ISegment s in this.m_oGBSegmentsBOM)
                {
                    myXmlTextWriter.WriteStartElement("segment");

                    //type
                    myXmlTextWriter.WriteStartElement("type");
                    myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)s.SegmentType));
                    myXmlTextWriter.WriteEndElement();

                    switch (s.SegmentType)
                    {
                        case SegmentTypes.Line:

                            LineSegment ls = (LineSegment)s;

                            myXmlTextWriter.WriteStartElement("startx");
                            myXmlTextWriter.WriteAttributeString("Value", ls.StartX.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            myXmlTextWriter.WriteStartElement("starty");
                            myXmlTextWriter.WriteAttributeString("Value", ls.StartY.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            myXmlTextWriter.WriteStartElement("endx");
                            myXmlTextWriter.WriteAttributeString("Value", ls.EndX.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            myXmlTextWriter.WriteStartElement("endy");
                            myXmlTextWriter.WriteAttributeString("Value", ls.EndY.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            break;
                        case SegmentTypes.Radius:

                            RadiusSegment rs = (RadiusSegment)s;

                            myXmlTextWriter.WriteStartElement("centerx");
                            myXmlTextWriter.WriteAttributeString("Value", rs.CenterX.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            myXmlTextWriter.WriteStartElement("centery");
                            myXmlTextWriter.WriteAttributeString("Value", rs.CenterY.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            myXmlTextWriter.WriteStartElement("startangle");
                            myXmlTextWriter.WriteAttributeString("Value", rs.StartAngle.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            myXmlTextWriter.WriteStartElement("endangle");
                            myXmlTextWriter.WriteAttributeString("Value", rs.EndAngle.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            myXmlTextWriter.WriteStartElement("radius");
                            myXmlTextWriter.WriteAttributeString("Value", rs.Radius.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            break;
                    }

                    myXmlTextWriter.WriteEndElement();
                }
            }
            myXmlTextWriter.WriteEndElement();


            myXmlTextWriter.WriteStartElement("internalsegments");
            {
                foreach (ISegment s in this.m_oGBInternal)
                {
                    myXmlTextWriter.WriteStartElement("segment");

                    //type
                    myXmlTextWriter.WriteStartElement("type");
                    myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)s.SegmentType));
                    myXmlTextWriter.WriteEndElement();

                    switch (s.SegmentType)
                    {
                        case SegmentTypes.Line:

                            LineSegment ls = (LineSegment)s;

                            myXmlTextWriter.WriteStartElement("startx");
                            myXmlTextWriter.WriteAttributeString("Value", ls.StartX.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            myXmlTextWriter.WriteStartElement("starty");
                            myXmlTextWriter.WriteAttributeString("Value", ls.StartY.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            myXmlTextWriter.WriteStartElement("endx");
                            myXmlTextWriter.WriteAttributeString("Value", ls.EndX.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            myXmlTextWriter.WriteStartElement("endy");
                            myXmlTextWriter.WriteAttributeString("Value", ls.EndY.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            break;
                        case SegmentTypes.Radius:

                            RadiusSegment rs = (RadiusSegment)s;

                            myXmlTextWriter.WriteStartElement("centerx");
                            myXmlTextWriter.WriteAttributeString("Value", rs.CenterX.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            myXmlTextWriter.WriteStartElement("centery");
                            myXmlTextWriter.WriteAttributeString("Value", rs.CenterY.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            myXmlTextWriter.WriteStartElement("startangle");
                            myXmlTextWriter.WriteAttributeString("Value", rs.StartAngle.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            myXmlTextWriter.WriteStartElement("endangle");
                            myXmlTextWriter.WriteAttributeString("Value", rs.EndAngle.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            myXmlTextWriter.WriteStartElement("radius");
                            myXmlTextWriter.WriteAttributeString("Value", rs.Radius.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            break;
                    }

                    myXmlTextWriter.WriteEndElement();
                }
            }
            myXmlTextWriter.WriteEndElement();

            myXmlTextWriter.WriteStartElement("airspacesegments");
            {
                foreach (ISegment s in this.m_oGBAirSpace)
                {
                    myXmlTextWriter.WriteStartElement("segment");

                    //type
                    myXmlTextWriter.WriteStartElement("type");
                    myXmlTextWriter.WriteAttributeString("Value", Convert.ToString((int)s.SegmentType));
                    myXmlTextWriter.WriteEndElement();

                    switch (s.SegmentType)
                    {
                        case SegmentTypes.Line:

                            LineSegment ls = (LineSegment)s;

                            myXmlTextWriter.WriteStartElement("startx");
                            myXmlTextWriter.WriteAttributeString("Value", ls.StartX.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            myXmlTextWriter.WriteStartElement("starty");
                            myXmlTextWriter.WriteAttributeString("Value", ls.StartY.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            myXmlTextWriter.WriteStartElement("endx");
                            myXmlTextWriter.WriteAttributeString("Value", ls.EndX.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            myXmlTextWriter.WriteStartElement("endy");
                            myXmlTextWriter.WriteAttributeString("Value", ls.EndY.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            break;
                        case SegmentTypes.Radius:

                            RadiusSegment rs = (RadiusSegment)s;

                            myXmlTextWriter.WriteStartElement("centerx");
                            myXmlTextWriter.WriteAttributeString("Value", rs.CenterX.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            myXmlTextWriter.WriteStartElement("centery");
                            myXmlTextWriter.WriteAttributeString("Value", rs.CenterY.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            myXmlTextWriter.WriteStartElement("startangle");
                            myXmlTextWriter.WriteAttributeString("Value", rs.StartAngle.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            myXmlTextWriter.WriteStartElement("endangle");
                            myXmlTextWriter.WriteAttributeString("Value", rs.EndAngle.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            myXmlTextWriter.WriteStartElement("radius");
                            myXmlTextWriter.WriteAttributeString("Value", rs.Radius.ToString(format));
                            myXmlTextWriter.WriteEndElement();

                            break;
                    }

                    myXmlTextWriter.WriteEndElement();
                }
            }
            myXmlTextWriter.WriteEndElement();


            // Closes the grillebar element. The caller's writer is left open for further content.
            myXmlTextWriter.WriteEndElement();
        }

        /// <summary>
        /// Parses the serialization into this object.
        /// </summary>
        /// <param name="grillebarserialization"></param>
        /// <returns></returns>
        public string LoadSerialization(string grillebarserialization)
        {
            // Clearing XmlResolver stops the document from fetching external resources such as
            // DTDs while it loads.
            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;
            doc.LoadXml(grillebarserialization);

            // The root element is expected to be the grillebar element itself.
            return LoadSerialization(doc.DocumentElement);
        }

        /// <summary>
        /// Parses the serialization into this object
        /// </summary>
        /// <param name="grillebarnode"></param>
        /// <returns></returns>
        public string LoadSerialization(XmlNode grillebarnode)
        {
            System.IFormatProvider format = System.Globalization.CultureInfo.InvariantCulture;
            // Numbers default to the invariant culture. A CultureInfo attribute on the root
            // replaces it with the named culture, created with user overrides enabled, and that
            // culture is also passed to the segment lists.
            if (grillebarnode.Attributes != null )
            {
                XmlNode cultInfo;
                cultInfo = grillebarnode.Attributes.GetNamedItem("CultureInfo");
                if (cultInfo != null)
                {
                    format = new System.Globalization.CultureInfo(cultInfo.Value, true);
                }
            }
            // Unknown element names and non-element nodes are ignored. Elements that are missing
            // leave their current values unchanged, so loading onto a bar already in use mixes old
            // and new state.
            foreach (XmlNode childnode in grillebarnode.ChildNodes)
            {
                if (childnode.NodeType == XmlNodeType.Element)
                {
                    switch (childnode.Name)
                    {

                        case "endtouch":
                            // Each value is read from the element's first attribute, whatever that
                            // attribute is named.
                            EndTouch = Convert.ToBoolean(childnode.Attributes.Item(0).Value);
                            break;
                        case "starttouch":
                            StartTouch = Convert.ToBoolean(childnode.Attributes.Item(0).Value);
                            break;
                        // Only direct children of the grillebar node reach this switch, so the
                        // centerx inside a segment element is never matched here.
                        case "centerx":
                            CenterX = float.Parse(childnode.Attributes.Item(0).Value, format);
                            break;
                        case "centery":
                            CenterY = float.Parse(childnode.Attributes.Item(0).Value, format);
                            break;
                        case "drawendx":
                            DrawEndX = float.Parse(childnode.Attributes.Item(0).Value, format);
                            break;
                        case "drawendy":
                            DrawEndY = float.Parse(childnode.Attributes.Item(0).Value, format);
                            break;
                        case "drawstartx":
                            DrawStartX = float.Parse(childnode.Attributes.Item(0).Value, format);
                            break;
                        case "drawstarty":
                            DrawStartY = float.Parse(childnode.Attributes.Item(0).Value, format);
                            break;
                        case "endrad":
                            EndRad = float.Parse(childnode.Attributes.Item(0).Value, format);
                            break;
                        case "grillebartype":
                            // The type and fill are written straight to their fields, with the
                            // same effect as the property setters.
                            grillebartype = (GrilleBarTypes)Convert.ToInt32(childnode.Attributes.Item(0).Value);
                            break;
                        case "filltype":
                            eFillType = (GrilleBarFillType)Convert.ToInt32(childnode.Attributes.Item(0).Value);
                            break;
                        case "length":
                            Length = float.Parse(childnode.Attributes.Item(0).Value, format);
                            break;
                        case "radius":
                            Radius = float.Parse(childnode.Attributes.Item(0).Value, format);
                            break;
                        case "startrad":
                            StartRad = float.Parse(childnode.Attributes.Item(0).Value, format);
                            break;
                        case "segments":
                            // Segment lists are loaded into the existing SegmentList objects
                            // through their own LoadSerialization, using the same culture.
                            slGBSegments.LoadSerialization(childnode, format);
                            break;
                        case "bomsegments":
                            m_oGBSegmentsBOM.LoadSerialization(childnode, format);
                            break;
                        case "internalsegments":
                            this.m_oGBInternal.LoadSerialization(childnode, format);
                            break;
                        case "airspacesegments":
                            this.m_oGBAirSpace.LoadSerialization(childnode, format);
                            break;

                    }
                }
            }

            // Always returns an empty string.
            return string.Empty;
        }
        #endregion BOM
    }
}
