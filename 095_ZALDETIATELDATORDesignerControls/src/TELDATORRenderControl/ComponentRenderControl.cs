/*
 * A WinForms canvas that draws line and arc components and keyed points from bindable lists in a
 * y-up world space, and lets the user select, drag, snap and pan them with the mouse. Each paint
 * stacks a chain of transforms: mirroring, optional auto-focus fit, centering offset, zoom and
 * view origin. Mouse handlers build the inverse of the same chain to turn pixel positions into
 * world positions. The hit radii are recomputed on every paint and then reused by hit testing and
 * snapping. A 50 ms timer repaints continuously, so state changes show up without an explicit
 * invalidate. Selection works in two stages whenever render groups exist: a first click picks a
 * group, and later clicks pick items inside it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;

using WeltaRia.PKLibrary;
using static WeltaRia.PKLibrary.SharedLibrary;
using IComponent = WeltaRia.PKLibrary.IComponent;

namespace ZALDETIA.TELDATORDesigner.Controls.TELDATORRenderControl
{
    public partial class ComponentRenderControl : UserControl
    {
        #region Constructors

        /// <summary>
        /// Runs the designer setup first, so the timer and context menu exist before any handler
        /// can touch them.
        /// </summary>
        public ComponentRenderControl()
        {
            InitializeComponent();

            // The designer code wires only Paint and the button and move handlers, so wheel
            // zooming has to be attached here.
            this.MouseWheel += new MouseEventHandler(ComponentRenderControl_MouseWheel);

            // These forward only additions and deletions on the source lists as public events.
            // Drag updates replace items through the indexer and raise ItemChanged, so they are
            // not forwarded.
            oSourceComponents.ListChanged += new ListChangedEventHandler(oSourceComponents_ListChanged);
            oSourcePoints.ListChanged += new ListChangedEventHandler(oSourcePoints_ListChanged);

            // Initialize snap info
            SnapPoints.Add(new PointF(0.0f, 0.0f));
        }

        #endregion

        #region Members

        #region Source Members

        /// <summary>
        /// The components that are drawn, hit-tested and measured for auto-focus bounds. Dragging a
        /// grouped point replaces entries in this list with transformed copies.
        /// </summary>
        private BindingList<IComponent> oSourceComponents = new BindingList<IComponent>();
        /// <summary>
        /// Keyed world-space points. The key identifies a point for selection and render-group
        /// membership, and the value is its position. A move replaces the whole pair, because a
        /// KeyValuePair cannot be modified in place.
        /// </summary>
        private BindingList<KeyValuePair<string, PointF>> oSourcePoints = new BindingList<KeyValuePair<string, PointF>>();
        /// <summary>
        /// The groups that link points and components together. Moving a point in a group carries
        /// every other member of that group with it.
        /// </summary>
        private RenderGroupCollection oRenderGroups = new RenderGroupCollection();

        #endregion

        #region Render Options

        private bool bShowGuide = true;

        private bool bAutoFocus = false;
        private float fAutoFocusMargin = 2.0f;

        /// <summary>
        /// A pen width of 0 makes GDI+ draw the thinnest possible line. These outlines therefore
        /// stay one pixel wide whatever zoom or auto-focus scale is in effect.
        /// </summary>
        private Pen oDefaultPen = new Pen(Color.White, 0.0f);
        private Pen oSelectedComponentPen = new Pen(Color.Red, 0.0f);
        private Pen oRenderGroupSelectedComponentPen = new Pen(Color.OrangeRed, 0.0f);
        private Pen oGuidePen = new Pen(Color.White, 0.0f);

        /// <summary>
        /// Chooses where GetViewMatrix puts the world origin: the control's centre or one of its
        /// corners. With y mirrored upward and no centering offset, only the named quadrant of the
        /// world is visible.
        /// </summary>
        public enum StandardViewQuadrants
        {
            Centered,
            BottomLeftOnly,
            TopLeftOnly,
            TopRightOnly,
            BottomRightOnly,
        }
        private StandardViewQuadrants oViewQuadrant = StandardViewQuadrants.Centered;

        #endregion

        #region World Transform Members

        /// <summary>
        /// Uniform scale applied between the centering offset and the view origin. Wheel input
        /// changes it linearly, and UpdateZoomFactor keeps it at 0.001 or above.
        /// </summary>
        private float fZoomFactor = 1.0f;
        /// <summary>
        /// A translation in pre-zoom units, applied after the auto-focus fit. Panning adds mouse
        /// deltas to it, and ResetView sets it back to zero.
        /// </summary>
        private PointF oCenteringVector = new PointF(0.0f, 0.0f);
        /// <summary>
        /// The last middle-button position, expressed in the frame with only view and zoom undone.
        /// Each move adds the difference from this point to the centering vector.
        /// </summary>
        private PointF oPanStart = new PointF();
        /// <summary>
        /// The world position of the cursor at the last left-button down or move event.
        /// </summary>
        private PointF oDragStart = new PointF();

        #endregion

        #region Selection Members

        /// <summary>
        /// IDs of the directly selected components. A component is drawn with the selected pen only
        /// if its ID is here and it is also present in SourceComponents.
        /// </summary>
        private List<string> oSelectedComponentIDs = new List<string>();
        public List<string> SelectedComponentIDs
        {
            get { return oSelectedComponentIDs; }
        }
        private List<string> oSelectedPointKeys = new List<string>();
        public List<string> SelectedPointKeys
        {
            get { return oSelectedPointKeys; }
        }

        /// <summary>
        /// The world position of the last left-button press, drawn as text in the top-left corner
        /// on every paint.
        /// </summary>
        private PointF oLastClickedPoint = new PointF();
        public PointF LastClickedPoint
        {
            get { return oLastClickedPoint; }
            set { oLastClickedPoint = value; }
        }

        /// <summary>
        /// The render groups currently focused. Once any group is selected, clicks can only select
        /// items inside these groups.
        /// </summary>
        private RenderGroupCollection oSelectedRenderGroups = new RenderGroupCollection();
        private RenderGroupCollection SelectedRenderGroups
        {
            get { return oSelectedRenderGroups; }
        }

        #endregion

        #region Point Member

        /// <summary>
        /// Base sizes in units of one tenth of a pixel's world width. Draw multiplies them into the
        /// matching Current fields, so a dot keeps the same pixel size at any zoom.
        /// </summary>
        private float fPointRadius = 0.5f;
        private float fSelectionRadius = 1.0f;
        private float fSnapPointRadius = 1.0f;
        /// <summary>
        /// These are written only by Draw, so they stay zero until the first paint. Between paints,
        /// hit testing and snapping use the values from the most recent paint.
        /// </summary>
        private float fCurrentPointRadius;
        private float fCurrentSelectionRadius;
        private float fCurrentSnapPointRadius;

        #endregion

        #region Snap Members

        /// <summary>
        /// Fixed world positions that a dragged point jumps to when the cursor comes within
        /// CurrentSnapPointRadius of one. The constructor seeds this list with the origin.
        /// </summary>
        private BindingList<PointF> oSnapPoints = new BindingList<PointF>();

        private float fSnapLineTolerance = 1.0f;
        /// <summary>
        /// Components that a dragged point is pulled onto. Only Line entries take effect; Radius
        /// entries produce no search vector.
        /// </summary>
        private BindingList<IComponent> oSnapLines = new BindingList<IComponent>();

        /// <summary>
        /// SnappingEnabled is the user's setting. AllowSnapping is turned off while Shift is held.
        /// Snapping happens only when both are true.
        /// </summary>
        private bool bSnappingEnabled = true;
        private bool bAllowSnapping = true;
        /// <summary>
        /// True while the left button is held after a press. While it is set, GetAutoFocusBounds
        /// returns cached bounds, so the view does not rescale under the drag.
        /// </summary>
        private bool bPointMoving = false;
        /// <summary>
        /// Set when a drag actually displaces a point. The left mouse-up then raises PointMoved for
        /// each selected point and clears this flag.
        /// </summary>
        private bool bPointWasMoved = false;

        private float fCurrentSnapLineTolerance;
        #endregion

        #region Auto Focus Members

        /// <summary>
        /// The auto-focus rectangle from the last computation made while no drag was in progress.
        /// </summary>
        private RectangleF oLastAutoFocusBounds = RectangleF.Empty;

        #endregion

        #endregion

        #region Properties

        #region Source Properties

        public BindingList<IComponent> SourceComponents
        {
            get { return oSourceComponents; }
        }

        public BindingList<KeyValuePair<string, PointF>> SourcePoints
        {
            get { return oSourcePoints; }
        }

        public RenderGroupCollection RenderGroups
        {
            get { return oRenderGroups; }
        }

        #endregion

        #region Render Properties

        /// <summary>
        /// Changes the repaint timer directly. Smaller values repaint more often; the designer sets
        /// 50 ms.
        /// </summary>
        public int RedrawInterval
        {
            get { return tmrRedraw.Interval; }
            set { tmrRedraw.Interval = value; }
        }


        /// <summary>
        /// A value set here skips the 0.001 floor that UpdateZoomFactor keeps. A zero scale cannot
        /// be inverted, and InvertMatrix then returns it unchanged.
        /// </summary>
        public float ZoomFactor
        {
            get { return fZoomFactor; }
            set { fZoomFactor = value; }
        }

        [DefaultValue(true)]
        public bool ShowGuide
        {
            get { return bShowGuide; }
            set { bShowGuide = value; }
        }


        #region Auto Focus Properties

        /// <summary>
        /// When on, each paint scales and translates the drawing so that the component bounds plus
        /// AutoFocusMargin fill the control, keeping their aspect ratio.
        /// </summary>
        [DefaultValue(false)]
        public bool AutoFocus
        {
            get { return bAutoFocus; }
            set { bAutoFocus = value; }
        }

        [DefaultValue(1.0f)]
        public float AutoFocusMargin
        {
            get { return fAutoFocusMargin; }
            set { fAutoFocusMargin = value; }
        }

        /// <summary>
        /// The cached fit rectangle that is reused during drags. Its height is negative because top
        /// holds the larger y value.
        /// </summary>
        private RectangleF LastAutoFocusBounds
        {
            get { return oLastAutoFocusBounds; }
            set { if (oLastAutoFocusBounds != value) oLastAutoFocusBounds = value; }
        }

        #endregion

        public Pen DefaultPen
        {
            get { return oDefaultPen; }
            set { oDefaultPen = value; }
        }
        public Pen SelectedComponentPen
        {
            get { return oSelectedComponentPen; }
            set { oSelectedComponentPen = value; }
        }
        public Pen RenderGroupSelectedComponentPen
        {
            get { return oRenderGroupSelectedComponentPen; }
            set { oRenderGroupSelectedComponentPen = value; }
        }

        public Pen GuidePen
        {
            get { return oGuidePen; }
            set { oGuidePen = value; }
        }

        [DefaultValue(StandardViewQuadrants.Centered)]
        public StandardViewQuadrants ViewQuadrant
        {
            get { return oViewQuadrant; }
            set { oViewQuadrant = value; }
        }

        #endregion

        #region Point Properties

        [DefaultValue(1.0f)]
        public float SnapPointRadius
        {
            get { return fSnapPointRadius; }
            set
            {
                if (fSnapPointRadius != value)
                    fSnapPointRadius = value;
            }
        }

        private float CurrentSnapPointRadius
        {
            get { return fCurrentSnapPointRadius; }
            set
            {
                if (fCurrentSnapPointRadius != value)
                    fCurrentSnapPointRadius = value;
            }
        }

        #endregion

        #region Snap Properties

        public BindingList<PointF> SnapPoints
        {
            get { return oSnapPoints; }
        }

        [DefaultValue(1.0f)]
        public float SnapLineTolerance
        {
            get { return fSnapLineTolerance; }
            set
            {
                if (fSnapLineTolerance != value)
                    fSnapLineTolerance = value;
            }
        }

        public BindingList<IComponent> SnapLines
        {
            get { return oSnapLines; }
        }

        [DefaultValue(true)]
        public bool SnappingEnabled
        {
            get { return bSnappingEnabled; }
            set
            {
                if (bSnappingEnabled != value)
                    bSnappingEnabled = value;
            }
        }

        protected bool AllowSnapping
        {
            get { return bAllowSnapping; }
            set
            {
                if (bAllowSnapping != value)
                    bAllowSnapping = value;
            }
        }

        private float CurrentSnapLineTolerance
        {
            get { return fCurrentSnapLineTolerance; }
            set
            {
                if (fCurrentSnapLineTolerance != value)
                    fCurrentSnapLineTolerance = value;
            }
        }

        [Browsable(false)]
        public bool PointMoving
        {
            get { return bPointMoving; }
            protected set
            {
                if (bPointMoving != value)
                    bPointMoving = value;
            }
        }

        private bool PointWasMoved
        {
            get { return bPointWasMoved; }
            set
            {
                if (bPointWasMoved != value)
                    bPointWasMoved = value;
            }
        }

        #endregion

        #endregion

        #region Event Wrappers

        /// <summary>
        /// Event triggered when a component is added to the source
        /// </summary>
        public delegate void ComponentAddedHandler(object sender, EventArgs e);
        public event ComponentAddedHandler ComponentAdded;

        /// <summary>
        /// Combines the user setting with the Shift-key state. Both must be true for drags to snap.
        /// </summary>
        public bool IsSnappingAllowed()
        {
            return SnappingEnabled && AllowSnapping;
        }


        protected void OnComponentAdded()
        {
            // Raise ComponentAdded only if it has subscribers
            if (ComponentAdded != null)
                ComponentAdded(this, new EventArgs());
        }

        /// <summary>
        /// Event triggered when a component is removed from the source
        /// </summary>
        public delegate void ComponentRemovedHandler(object sender, EventArgs e);
        public event ComponentRemovedHandler ComponentRemoved;

        protected void OnComponentRemoved()
        {
            // Raise ComponentRemoved only if it has subscribers
            if (ComponentRemoved != null)
                ComponentRemoved(this, new EventArgs());
        }


        /// <summary>
        /// Event triggered when a point is added to the source
        /// </summary>
        public delegate void PointAddedHandler(object sender, EventArgs e);
        public event PointAddedHandler PointAdded;

        protected void OnPointAdded()
        {
            // Raise PointAdded only if it has subscribers
            if (PointAdded != null)
                PointAdded(this, new EventArgs());
        }

        /// <summary>
        /// Event triggered when a point is removed from the source
        /// </summary>
        public delegate void PointRemovedHandler(object sender, EventArgs e);
        public event PointRemovedHandler PointRemoved;

        protected void OnPointRemoved()
        {
            // Raise PointRemoved only if it has subscribers
            if (PointRemoved != null)
                PointRemoved(this, new EventArgs());
        }


        /// <summary>
        /// Event triggered when a component is selected with the intent to edit
        /// </summary>
        public delegate void EditComponentClickedHandler(object sender, EventArgs e);
        public event EditComponentClickedHandler EditComponentClicked;

        protected void OnEditComponentClicked()
        {
            // Raise EditComponentClicked only if it has subscribers
            if (EditComponentClicked != null)
                EditComponentClicked(this, new EventArgs());
        }

        /// <summary>
        /// Event triggered when the selected component(s) changes
        /// </summary>
        public delegate void SelectionChangedHandler(object sender, EventArgs e);
        public event SelectionChangedHandler SelectionChanged;

        protected void OnSelectionChanged()
        {
            // Raise SelectionChanged only if it has subscribers
            if (SelectionChanged != null)
                SelectionChanged(this, new EventArgs());
        }


        /// <summary>
        /// Event triggered when the draw region is clicked
        /// </summary>
        public delegate void DrawRegionClickedHandler(object sender, DrawRegionLocationEventArgs e);
        public event DrawRegionClickedHandler DrawRegionClicked;

        /// <summary>
        /// Converts the pixel click position into world space, then raises DrawRegionClicked with
        /// both positions. The auto-focus terms are added only when the bounds guard passes, which
        /// matches how ApplyWorldTransforms builds the forward transform.
        /// </summary>
        protected void OnDrawRegionClicked(PointF ClickLocation)
        {
            // Calculate the world transformed point
            PointF WorldPoint = new PointF();

            PointF[] TempPoints = new PointF[] { ClickLocation };
            Matrix TransformMatrix = new Matrix();
            // Matrix.Multiply prepends by default. The inverse added last is therefore applied to
            // the point first, so a pixel is undone in this order: view, zoom, centering,
            // auto-focus scale, auto-focus translate, mirror. That is the exact reverse of the
            // paint chain.
            TransformMatrix.Multiply(InvertMatrix(GetMirroringMatrix()));
            if (AutoFocus)
            {
                RectangleF DrawingBounds = GetAutoFocusBounds();

                // When there are no components, the bounds keep their MaxValue and MinValue
                // starting values. After inflation the left edge still equals MaxValue, so this
                // test fails and the auto-focus terms are left out.
                if ((DrawingBounds.Left < Single.MaxValue)
                    && (DrawingBounds.Top > Single.MinValue)
                    && (DrawingBounds.Right > Single.MinValue)
                    && (DrawingBounds.Bottom < Single.MaxValue))
                {
                    TransformMatrix.Multiply(InvertMatrix(GetAutoFocusTranslateMatrix(DrawingBounds)));
                    TransformMatrix.Multiply(InvertMatrix(GetAutoFocusScaleMatrix(DrawingBounds)));
                }
            }
            TransformMatrix.Multiply(InvertMatrix(GetCenteringMatrix()));
            TransformMatrix.Multiply(InvertMatrix(GetZoomFactorMatrix()));
            TransformMatrix.Multiply(InvertMatrix(GetViewMatrix()));

            // TransformPoints writes into the array in place, so the world position is read back
            // from index 0.
            TransformMatrix.TransformPoints(TempPoints);
            WorldPoint = TempPoints[0];


            if (DrawRegionClicked != null)
                DrawRegionClicked(this, new DrawRegionLocationEventArgs(ClickLocation, WorldPoint));
        }

        /// <summary>
        /// Event triggered when the mouse is released over the draw region
        /// </summary>
        public delegate void DrawRegionMouseUpHandler(object sender, DrawRegionLocationEventArgs e);
        public event DrawRegionMouseUpHandler DrawRegionMouseUp;

        /// <summary>
        /// The same pixel-to-world conversion as OnDrawRegionClicked, used for button releases. Any
        /// changes to the transform chain must be made in both methods and in DetectComponentClick.
        /// </summary>
        protected void OnDrawRegionMouseUp(PointF ClickLocation)
        {
            // Calculate the world transformed point
            PointF WorldPoint = new PointF();

            PointF[] TempPoints = new PointF[] { ClickLocation };
            Matrix TransformMatrix = new Matrix();
            TransformMatrix.Multiply(InvertMatrix(GetMirroringMatrix()));
            if (AutoFocus)
            {
                RectangleF DrawingBounds = GetAutoFocusBounds();

                if ((DrawingBounds.Left < Single.MaxValue)
                    && (DrawingBounds.Top > Single.MinValue)
                    && (DrawingBounds.Right > Single.MinValue)
                    && (DrawingBounds.Bottom < Single.MaxValue))
                {
                    TransformMatrix.Multiply(InvertMatrix(GetAutoFocusTranslateMatrix(DrawingBounds)));
                    TransformMatrix.Multiply(InvertMatrix(GetAutoFocusScaleMatrix(DrawingBounds)));
                }
            }
            TransformMatrix.Multiply(InvertMatrix(GetCenteringMatrix()));
            TransformMatrix.Multiply(InvertMatrix(GetZoomFactorMatrix()));
            TransformMatrix.Multiply(InvertMatrix(GetViewMatrix()));

            TransformMatrix.TransformPoints(TempPoints);

            WorldPoint = TempPoints[0];


            if (DrawRegionMouseUp != null)
                DrawRegionMouseUp(this, new DrawRegionLocationEventArgs(ClickLocation, WorldPoint));
        }

        #endregion

        #region Paint Methods

        /// <summary>
        /// The order of steps matters. The clicked-point text is drawn before any transform, so it
        /// stays at pixel position (10,10). The guide is drawn before mirroring. Components and
        /// points are drawn last, in the full y-up world transform.
        /// </summary>
        private void Draw(Graphics SourceGraphics)
        {
            // Clear the canvas
            SourceGraphics.Clear(this.BackColor);

            // Draw Text Items
            DrawLastClickedPoint(SourceGraphics);

            // Apply world transforms
            ApplyWorldTransforms(SourceGraphics);

            // Apply Guide
            if (ShowGuide)
                DrawGuide(SourceGraphics);

            // Apply model transforms
            ApplyModelTransform(SourceGraphics);

            #region Calculate Current Radius

            // After the transforms are applied, ClipBounds is in world units. The expression
            // therefore gives world units per pixel times 10. For example, at zoom 2 with no
            // auto-focus and the whole control clipped, 0.5 / 0.1 = 5, so a 0.5 point radius
            // becomes 2.5 world units, or 5 pixels.
            float TempScale = SourceGraphics.ClipBounds.Width / this.Width / 0.10f;
            fCurrentSelectionRadius = fSelectionRadius * TempScale;
            fCurrentPointRadius = fPointRadius * TempScale;
            fCurrentSnapPointRadius = fSnapPointRadius * TempScale;
            fCurrentSnapLineTolerance = fSnapLineTolerance * TempScale;
            #endregion

            // Draw the shapes
            DrawComponents(SourceGraphics);
            DrawPoints(SourceGraphics);
        }


        /// <summary>
        /// Draws two axes from -2500 to 2500 units through the origin, with a tick every 5 units.
        /// The axes lie on the coordinate lines, so the guide looks the same with or without
        /// mirroring.
        /// </summary>
        private void DrawGuide(Graphics SourceGraphics)
        {
            // Create coordinates of each line
            int GuideLineMajLength = 5000;
            int GuideLineMajLength2 = GuideLineMajLength / 2;
            int CanvasCenterAddedSpace = 10;
            int CanvasCenterMajAddedSpaceTimes2 = 20;
            int TicIncSize = 5;
            int MajIncSize = 5;
            int TicTotalSize = MajIncSize * TicIncSize;

            // Main Axis'
            SourceGraphics.DrawLine(GuidePen
                ,new PointF(0, -GuideLineMajLength2)
                ,new PointF(0, GuideLineMajLength2));
            SourceGraphics.DrawLine(GuidePen
                ,new PointF(-GuideLineMajLength2, 0)
                ,new PointF(GuideLineMajLength2, 0));

            // X Lines
            for (int i = -GuideLineMajLength2; i <= GuideLineMajLength2; i += TicIncSize)
            {
                // Every fifth tick, where i is a multiple of 25, is a major tick reaching 10 units
                // each side of the axis. The others reach 5 units each side.
                if (i % TicTotalSize == 0)
                {
                    SourceGraphics.DrawLine(GuidePen
                        , new PointF(i, -CanvasCenterMajAddedSpaceTimes2 / 2)
                        , new PointF(i, (CanvasCenterMajAddedSpaceTimes2 / 2)));
                }
                else
                {
                    SourceGraphics.DrawLine(GuidePen
                        , new PointF(i, -CanvasCenterAddedSpace / 2)
                        , new PointF(i, CanvasCenterAddedSpace / 2));
                }
            }

            // Y Lines
            for (int i = -GuideLineMajLength2; i <= GuideLineMajLength2; i += TicIncSize)
            {
                if (i % TicTotalSize == 0)
                {
                    SourceGraphics.DrawLine(GuidePen
                        , new PointF( -CanvasCenterMajAddedSpaceTimes2 / 2, i)
                        , new PointF( (CanvasCenterMajAddedSpaceTimes2 / 2), i));
                }
                else
                {
                    SourceGraphics.DrawLine(GuidePen
                        , new PointF( -CanvasCenterAddedSpace / 2, i)
                        , new PointF( CanvasCenterAddedSpace / 2, i));
                }
            }
        }

        private void DrawComponents(Graphics SourceGraphics)
        {
            Pen oCurrentPen = null;
            // The pen is chosen per component in this order: directly selected, then member of a
            // selected render group, then default. Each selection check rebuilds the
            // selected-component array, so a paint does work proportional to the square of the
            // component count.
            foreach (IComponent CurrentComponent in SourceComponents)
            {
                oCurrentPen = null;

                // Determine how the object should be drawn

                // Is it selected?
                if (IsComponentSelected(CurrentComponent))
                {
                    oCurrentPen = SelectedComponentPen;
                }
                    // Is it part of a current selected render group, but is not selected?
                else if (oSelectedRenderGroups.ContainsComponent(CurrentComponent))
                {
                    oCurrentPen = RenderGroupSelectedComponentPen;
                }
                    // Render normal
                else
                {
                    oCurrentPen = DefaultPen;
                }

                // Change drawing based on geometry
                switch (CurrentComponent.ComponentType)
                {
                    // Component types other than Line and Radius are skipped, so they are never
                    // drawn.
                    case ComponentTypes.Line:
                        LineComponent CurrentLine = (LineComponent)CurrentComponent;

                        // Draw
                        SourceGraphics.DrawLine(oCurrentPen, CurrentLine.StartPoint.GeneratePointF(), CurrentLine.EndPoint.GeneratePointF());

                        break;

                    case ComponentTypes.Radius:
                        RadiusComponent CurrentRadius = (RadiusComponent)CurrentComponent;

                        // Arcs with a radius of zero or less are skipped. Start and sweep angles
                        // are stored in radians and converted to the degrees that DrawArc expects.
                        // The bounding square is centered on CenterPoint.
                        if (CurrentRadius.Radius > 0)
                            // Draw
                            SourceGraphics.DrawArc(oCurrentPen,
                                new RectangleF(
                                    (float)(CurrentRadius.CenterPoint.X - CurrentRadius.Radius),
                                    (float)(CurrentRadius.CenterPoint.Y - CurrentRadius.Radius),
                                    (float)(CurrentRadius.Radius * 2.0f),
                                    (float)(CurrentRadius.Radius * 2.0f)),
                                (float)MathHelpers.ConvertRadiansToDegrees(CurrentRadius.StartAngle),
                                (float)MathHelpers.ConvertRadiansToDegrees(CurrentRadius.SweepAngle));

                        break;
                }
            }
        }

        /// <summary>
        /// Points are filled discs of radius fCurrentPointRadius, using the same pen-choice
        /// precedence as components. Only the pen's brush is used, so its width has no effect here.
        /// </summary>
        private void DrawPoints(Graphics SourceGraphics)
        {
            Pen oCurrentPen = null;
            foreach (KeyValuePair<string, PointF> CurrentPoint in SourcePoints)
            {
                oCurrentPen = null;

                // Determine how the object should be drawn

                // Is it selected?
                if (IsPointSelected(CurrentPoint))
                {
                    oCurrentPen = SelectedComponentPen;
                }
                    // Is it part of a current selected render group, but is not selected?
                else if (oSelectedRenderGroups.ContainsPoint(CurrentPoint))
                {
                    oCurrentPen = RenderGroupSelectedComponentPen;
                }
                    // Render normal
                else
                {
                    oCurrentPen = DefaultPen;
                }

                // Draw
                SourceGraphics.FillEllipse(oCurrentPen.Brush
                    , CurrentPoint.Value.X - fCurrentPointRadius, CurrentPoint.Value.Y - fCurrentPointRadius
                    , fCurrentPointRadius * 2.0f, fCurrentPointRadius * 2.0f);

            }
        }


        /// <summary>
        /// Called before any transform is applied, so the text sits at a fixed pixel position
        /// whatever the pan or zoom.
        /// </summary>
        private void DrawLastClickedPoint(Graphics SourceGraphics)
        {
            SourceGraphics.DrawString(LastClickedPoint.ToString()
                , new Font("Arial", 12), Brushes.Red, new PointF(10.0f, 10.0f));
        }

        /// <summary>
        /// Graphics.MultiplyTransform prepends by default, so the transform added last is applied
        /// to world points first. Drawn geometry therefore passes through auto-focus translate,
        /// auto-focus scale, centering, zoom, and finally view.
        /// </summary>
        private void ApplyWorldTransforms(Graphics SourceGraphics)
        {
            SourceGraphics.MultiplyTransform(GetViewMatrix());
            SourceGraphics.MultiplyTransform(GetZoomFactorMatrix());
            SourceGraphics.MultiplyTransform(GetCenteringMatrix());

            if (AutoFocus)
            {
                RectangleF DrawingBounds = GetAutoFocusBounds();

                if ((DrawingBounds.Left < Single.MaxValue)
                    && (DrawingBounds.Top > Single.MinValue)
                    && (DrawingBounds.Right > Single.MinValue)
                    && (DrawingBounds.Bottom < Single.MaxValue))
                {

                    // Scale is added before translate, so translate is applied first. It moves the
                    // bounds' centre to the origin, and the scale then fits it around that origin.
                    SourceGraphics.MultiplyTransform(GetAutoFocusScaleMatrix(DrawingBounds));
                    SourceGraphics.MultiplyTransform(GetAutoFocusTranslateMatrix(DrawingBounds));
                }
            }
        }
        /// <summary>
        /// Added after the guide has been drawn, so only components and points get the y flip.
        /// </summary>
        private void ApplyModelTransform(Graphics SourceGraphics)
        {
            SourceGraphics.MultiplyTransform(GetMirroringMatrix());
        }

        /// <summary>
        /// Outside a drag it recomputes and caches the bounds. During a drag it returns the cached
        /// rectangle, so moving a point to the edge of the model does not rescale the view under
        /// the cursor.
        /// </summary>
        private RectangleF GetAutoFocusBounds()
        {
            if (!PointMoving)
            {
                RectangleF NewBounds = GetSourceComponentsBounds();

                // The bounds have a negative height because top is the larger y value. Inflating y
                // by the negated margin therefore grows both edges. Example: left 0, right 10, top
                // 5, bottom -5, margin 2 gives left -2, right 12, top 7, bottom -7.
                NewBounds = RectangleF.Inflate(NewBounds, AutoFocusMargin, 0 - AutoFocusMargin);

                LastAutoFocusBounds = NewBounds;

                return NewBounds;
            }

            return LastAutoFocusBounds;
        }

        #endregion

        #region Transform Methods

        /// <summary>
        /// Translates by whole pixels derived from the control size, computed on each call, so
        /// resizing moves the origin. Centered uses integer halves, so a width of 577 puts the
        /// origin at x 288.
        /// </summary>
        private Matrix GetViewMatrix()
        {
            Matrix ReturnMatrix = new Matrix();

            switch (ViewQuadrant)
            {
                case StandardViewQuadrants.Centered:
                    ReturnMatrix.Translate(this.Width / 2, this.Height / 2);
                    break;
                case StandardViewQuadrants.BottomLeftOnly:
                    ReturnMatrix.Translate(this.Width, 0);
                    break;
                case StandardViewQuadrants.TopLeftOnly:
                    ReturnMatrix.Translate(this.Width, this.Height);
                    break;
                case StandardViewQuadrants.TopRightOnly:
                    ReturnMatrix.Translate(0, this.Height);
                    break;
                case StandardViewQuadrants.BottomRightOnly:
                    ReturnMatrix.Translate(0, 0);
                    break;
            }
            return ReturnMatrix;
        }

        /// <summary>
        /// Uniform scale, so x and y share one zoom level.
        /// </summary>
        private Matrix GetZoomFactorMatrix()
        {
            Matrix ReturnMatrix = new Matrix();
            ReturnMatrix.Scale(ZoomFactor, ZoomFactor);
            return ReturnMatrix;
        }

        /// <summary>
        /// A pure translation by the centering vector. It sits inside the zoom, so one unit here
        /// becomes ZoomFactor pixels.
        /// </summary>
        private Matrix GetCenteringMatrix()
        {
            Matrix ReturnMatrix = new Matrix();
            ReturnMatrix.Translate(oCenteringVector.X, oCenteringVector.Y);
            return ReturnMatrix;
        }

        /// <summary>
        /// Picks a single scale for both axes so the bounds fit while keeping their aspect ratio.
        /// Example: bounds 100 by 50 in a 577 by 442 control have a ratio of 2, which exceeds 1.31,
        /// so width limits the fit and the scale is 5.77, giving a drawn height of 288.5. Abs is
        /// needed because the bounds' height is negative.
        /// </summary>
        private Matrix GetAutoFocusScaleMatrix(RectangleF SourceBounds)
        {
            Matrix ReturnMatrix = new Matrix();

            #region Using Keep Ratio Transformation
            if (SourceBounds.Width > Math.Abs(SourceBounds.Height))
            {
                // For bounds wider than tall, the bounds' width-to-height ratio is compared with
                // the control's. If the bounds are relatively wider, width limits the scale;
                // otherwise height does.
                if (SourceBounds.Width / Math.Abs(SourceBounds.Height) > (float)Width / (float)Height)
                    ReturnMatrix.Scale(Math.Abs(this.Width / SourceBounds.Width), Math.Abs(this.Width / SourceBounds.Width));
                else
                    ReturnMatrix.Scale(Math.Abs(this.Height / SourceBounds.Height), Math.Abs(this.Height / SourceBounds.Height));
            }
            else // Height is more dominant
            {
                // For bounds taller than wide, the bounds' height to width ratio is compared with
                // the control's: if it is larger, the height limits, otherwise the width does.
                if (Math.Abs(SourceBounds.Height) / SourceBounds.Width > (float)Height / (float)Width)
                    ReturnMatrix.Scale(Math.Abs(this.Height / SourceBounds.Height), Math.Abs(this.Height / SourceBounds.Height));
                else
                    ReturnMatrix.Scale(Math.Abs(this.Width / SourceBounds.Width), Math.Abs(this.Width / SourceBounds.Width));
            }
            #endregion

            return ReturnMatrix;
        }

        /// <summary>
        /// Moves the bounds' centre to the origin. Because this runs after mirroring, y values are
        /// already negated, so adding the y midpoint, not subtracting it, cancels it. Example: x
        /// from 0 to 10 and y from -7 to 7 gives a translation of (-5, 0).
        /// </summary>
        private Matrix GetAutoFocusTranslateMatrix(RectangleF SourceBounds)
        {
            Matrix ReturnMatrix = new Matrix();

            // Center the image
            ReturnMatrix.Translate(
                -(SourceBounds.Left + Math.Abs(SourceBounds.Width) / 2),
                +(SourceBounds.Bottom + Math.Abs(SourceBounds.Height) / 2)
            );

            return ReturnMatrix;
        }

        /// <summary>
        /// Negates y and leaves x alone, so world y increases upward on screen. The matrix is its
        /// own inverse.
        /// </summary>
        private Matrix GetMirroringMatrix()
        {
            return new Matrix(1, 0, 0, -1, 0, 0);
        }

        /// <summary>
        /// Random.Next excludes its upper bound, so each offset is either -0.1 or 0.
        /// </summary>
        private Matrix GetShakeEffectMatrix()
        {
            Matrix ReturnMatrix = new Matrix();
            Random oRandom = new Random();
            ReturnMatrix.Translate(((float)oRandom.Next(-1, 1) * 0.1f), (float)(oRandom.Next(-1, 1) * 0.1f));
            return ReturnMatrix;
        }

        #region Public Conversion

        /// <summary>
        /// Undoes the paint transforms for a pixel position. It is used for drag positions. The
        /// auto-focus inverses are applied whenever AutoFocus is on, using the cached bounds during
        /// a drag, so the frame stays fixed while a point moves.
        /// </summary>
        private Matrix GetReverseConversionMatrix()
        {
            Matrix ReturnMatrix = new Matrix();
            ReturnMatrix.Multiply(InvertMatrix(GetMirroringMatrix()));
            if (AutoFocus)
            {
                RectangleF DrawingBounds = GetAutoFocusBounds();
                ReturnMatrix.Multiply(InvertMatrix(GetAutoFocusTranslateMatrix(DrawingBounds)));
                ReturnMatrix.Multiply(InvertMatrix(GetAutoFocusScaleMatrix(DrawingBounds)));
            }
            ReturnMatrix.Multiply(InvertMatrix(GetCenteringMatrix()));
            ReturnMatrix.Multiply(InvertMatrix(GetZoomFactorMatrix()));
            ReturnMatrix.Multiply(InvertMatrix(GetViewMatrix()));
            return ReturnMatrix;
        }

        #endregion

        #region Reverse Centering
        /// <summary>
        /// Undoes only view and zoom, leaving positions in the frame where the centering vector is
        /// added. The difference between two such positions can then be added to the vector
        /// directly. For example, a 10-pixel drag at zoom 2 pans by 5.
        /// </summary>
        private Matrix GetReverseCenteringMatrix()
        {
            Matrix ReturnMatrix = new Matrix();
            ReturnMatrix.Multiply(InvertMatrix(GetZoomFactorMatrix()));
            ReturnMatrix.Multiply(InvertMatrix(GetViewMatrix()));
            return ReturnMatrix;
        }

        #endregion



        private PointF GetTransformedPoint(PointF SourcePoint, Matrix ConversionMatrix)
        {
            PointF[] TransformedPoint = { SourcePoint };
            ConversionMatrix.TransformPoints(TransformedPoint);
            return TransformedPoint[0];
        }

        /// <summary>
        /// The integer overload of TransformPoints rounds its results. This version loses any
        /// fractional world position.
        /// </summary>
        private System.Drawing.Point GetTransformedPoint(System.Drawing.Point SourcePoint, Matrix ConversionMatrix)
        {
            System.Drawing.Point[] TransformedPoint = { SourcePoint };
            ConversionMatrix.TransformPoints(TransformedPoint);
            return TransformedPoint[0];
        }

        #endregion

        #region Component Geometry Detection

        /// <summary>
        /// Results follow the order of SourceComponents, not the order of selection. Selected IDs
        /// with no matching component are dropped.
        /// </summary>
        public IComponent[] GetSelectedComponents()
        {
            List<IComponent> SelectedComponents = new List<IComponent>();
            foreach (IComponent CurrentComponent in SourceComponents)
            {
                if (SelectedComponentIDs.Contains(CurrentComponent.ID))
                    SelectedComponents.Add(CurrentComponent);
            }
            return SelectedComponents.ToArray();
        }

        /// <summary>
        /// Keys are matched against SelectedPointKeys, and results follow SourcePoints order.
        /// Duplicate keys in the source would all be returned.
        /// </summary>
        public KeyValuePair<string, PointF>[] GetSelectedPoints()
        {
            List<KeyValuePair<string, PointF>> SelectedPoints = new List<KeyValuePair<string, PointF>>();
            foreach (KeyValuePair<string, PointF> CurrentPoint in SourcePoints)
            {
                if (SelectedPointKeys.Contains(CurrentPoint.Key))
                    SelectedPoints.Add(CurrentPoint);
            }
            return SelectedPoints.ToArray();
        }

        #region Selection Detection

        /// <summary>
        /// Because this goes through GetSelectedComponents, an ID counts as selected only if it is
        /// both listed and present in SourceComponents.
        /// </summary>
        public bool IsComponentSelected(string ComponentID)
        {
            foreach (IComponent CurrentComponent in GetSelectedComponents())
            {
                if (CurrentComponent.ID == ComponentID)
                    return true;
            }
            return false;
        }
        public bool IsComponentSelected(IComponent SourceComponent)
        {
            return IsComponentSelected(SourceComponent.ID);
        }

        public bool IsPointSelected(string PointKey)
        {
            foreach (KeyValuePair<string, PointF> CurrentPoint in GetSelectedPoints())
            {
                if (CurrentPoint.Key == PointKey)
                    return true;
            }
            return false;
        }
        public bool IsPointSelected(KeyValuePair<string, PointF> SourcePoint)
        {
            return IsPointSelected(SourcePoint.Key);
        }
        #endregion

        #region Dragging Component Moving

        /// <summary>
        /// Works on a clone, so the caller's matrix is unchanged. A singular matrix, such as one
        /// with a zero zoom scale, comes back as-is rather than inverted.
        /// </summary>
        private Matrix InvertMatrix(Matrix SourceMatrix)
        {
            Matrix ReturnMatrix = SourceMatrix.Clone();
            if (ReturnMatrix.IsInvertible)
                ReturnMatrix.Invert();
            return ReturnMatrix;
        }

        /// <summary>
        /// Determines if two points are equal with regards to a specified tolerance
        /// </summary>
        public bool ArePointsEqual(PointF PointOne, PointF PointTwo, float Tolerance)
        {
            // Tests a square tolerance box with strict inequality, not a circular distance. A
            // tolerance of zero never matches. For example, points 0.9 apart on both axes match at
            // tolerance 1, which is a diagonal distance of about 1.27.
            if ((Math.Abs(PointOne.X - PointTwo.X) < Tolerance) && (Math.Abs(PointOne.Y - PointTwo.Y) < Tolerance))
                return true;

            return false;
        }

        #endregion
        #endregion

        #region Code Optimization Methods

        /// <summary>
        /// Builds a y-up bounding box in which top is the largest y and bottom the smallest. It
        /// starts from sentinels, so with no Line or Radius components, MaxValue and MinValue come
        /// back unchanged.
        /// </summary>
        private RectangleF GetSourceComponentsBounds()
        {
            float fLeftBounds = Single.MaxValue;
            float fTopBounds = Single.MinValue;
            float fRightBounds = Single.MinValue;
            float fBottomBounds = Single.MaxValue;

            foreach (IComponent CurrentComponent in SourceComponents)
            {
                switch (CurrentComponent.ComponentType)
                {
                    #region Line
                    case ComponentTypes.Line:
                        // Only endpoints are compared, which is exact for a straight segment. Each
                        // branch orders the two coordinates before updating the running extremes.
                        LineComponent CurrentLine = (LineComponent)CurrentComponent;

                        #region X Coordinate Tests
                        // StartX is to the left of EndX
                        if (CurrentLine.StartX < CurrentLine.EndX)
                        {
                            // Is StartX less than left bounds?
                            if (CurrentLine.StartX < fLeftBounds)
                                fLeftBounds = (float)CurrentLine.StartX;
                            // Is EndX more than right bounds?
                            if (CurrentLine.EndX > fRightBounds)
                                fRightBounds = (float)CurrentLine.EndX;
                        }
                        else
                        {
                            // Is EndX less than left bounds?
                            if (CurrentLine.EndX < fLeftBounds)
                                fLeftBounds = (float)CurrentLine.EndX;
                            // Is StartX more than right bounds?
                            if (CurrentLine.StartX > fRightBounds)
                                fRightBounds = (float)CurrentLine.StartX;
                        }
                        #endregion


                        #region Y Coordinate Tests
                        // StartY is to the bottom of EndY
                        if (CurrentLine.StartY < CurrentLine.EndY)
                        {
                            // Is StartY less than bottom bounds?
                            if (CurrentLine.StartY < fBottomBounds)
                                fBottomBounds = (float)CurrentLine.StartY;
                            // Is EndY more than the top bounds?
                            if (CurrentLine.EndY > fTopBounds)
                                fTopBounds = (float)CurrentLine.EndY;
                        }
                        else
                        {
                            // Is EndY less than the bottom bounds?
                            if (CurrentLine.EndY < fBottomBounds)
                                fBottomBounds = (float)CurrentLine.EndY;
                            // Is StartY more than the top bounds?
                            if (CurrentLine.StartY > fTopBounds)
                                fTopBounds = (float)CurrentLine.StartY;
                        }
                        #endregion

                        break;
                    #endregion

                    #region Radius
                    case ComponentTypes.Radius:

                        // Arcs with a sweep above 0.0001 radians use the box from GetRadiusBox.
                        // Near-zero sweeps fall back to their start and end points.
                        RadiusComponent CurrentRadius = (RadiusComponent)CurrentComponent;

                        // Special case for full circles
                        if (CurrentRadius.SweepAngle > 0.0001)
                        {
                            RectangleF RadiusBoundingBox = CurrentRadius.GetRadiusBox();

                            if (RadiusBoundingBox.Left < fLeftBounds)
                                fLeftBounds = RadiusBoundingBox.Left;
                            if (RadiusBoundingBox.Right > fRightBounds)
                                fRightBounds = RadiusBoundingBox.Right;

                            if (RadiusBoundingBox.Bottom < fBottomBounds)
                                fBottomBounds = RadiusBoundingBox.Bottom;
                            if (RadiusBoundingBox.Top > fTopBounds)
                                fTopBounds = RadiusBoundingBox.Top;
                        }
                        else
                        {
                            #region X Coordinate Tests
                            // StartX is to the left of EndX
                            if (CurrentRadius.StartPoint.X < CurrentRadius.EndPoint.X)
                            {
                                // Is StartX less than left bounds?
                                if (CurrentRadius.StartPoint.X < fLeftBounds)
                                    fLeftBounds = (float)CurrentRadius.StartPoint.X;
                                // Is EndX more than right bounds?
                                if (CurrentRadius.EndPoint.X > fRightBounds)
                                    fRightBounds = (float)CurrentRadius.EndPoint.X;
                            }
                            else
                            {
                                // Is EndX less than left bounds?
                                if (CurrentRadius.EndPoint.X < fLeftBounds)
                                    fLeftBounds = (float)CurrentRadius.EndPoint.X;
                                // Is StartX more than right bounds?
                                if (CurrentRadius.StartPoint.X > fRightBounds)
                                    fRightBounds = (float)CurrentRadius.StartPoint.X;
                            }
                            #endregion

                            #region Y Coordinate Tests
                            // StartY is to the bottom of EndY
                            if (CurrentRadius.StartPoint.Y < CurrentRadius.EndPoint.Y)
                            {
                                // Is StartY less than bottom bounds?
                                if (CurrentRadius.StartPoint.Y < fBottomBounds)
                                    fBottomBounds = (float)CurrentRadius.StartPoint.Y;
                                // Is EndY more than the top bounds?
                                if (CurrentRadius.EndPoint.Y > fTopBounds)
                                    fTopBounds = (float)CurrentRadius.EndPoint.Y;
                            }
                            else
                            {
                                // Is EndY less than the bottom bounds?
                                if (CurrentRadius.EndPoint.Y < fBottomBounds)
                                    fBottomBounds = (float)CurrentRadius.EndPoint.Y;
                                // Is StartY more than the top bounds?
                                if (CurrentRadius.StartPoint.Y > fTopBounds)
                                    fTopBounds = (float)CurrentRadius.StartPoint.Y;
                            }
                            #endregion
                        }
                        break;
                    #endregion
                }
            }

            // Top is passed as the rectangle's Y, so the result has a negative height when top
            // exceeds bottom. The auto-focus code compensates for this with Abs and Inflate.
            return RectangleF.FromLTRB(fLeftBounds, fTopBounds, fRightBounds, fBottomBounds);
        }

        #endregion

        #region Render Group Methods

        /// <summary>
        /// True if any currently focused group lists the component ID.
        /// </summary>
        public bool IsComponentInSelectedRenderGroup(string ComponentID)
        {
            foreach (RenderGroup CurrentGroup in SelectedRenderGroups)
            {
                if (CurrentGroup.ContainsComponent(ComponentID))
                {
                    return true;
                }
            }
            return false;
        }

        public bool IsPointInSelectedRenderGroup(string PointKey)
        {
            foreach (RenderGroup CurrentGroup in SelectedRenderGroups)
            {
                if (CurrentGroup.ContainsPoint(PointKey))
                {
                    return true;
                }
            }
            return false;
        }
        #endregion

        #region Drawing Methods

        /// <summary>
        /// Only zoom and centering are reset. View quadrant, auto-focus and selections are left as
        /// they are, and the timer shows the change on the next tick.
        /// </summary>
        public void ResetView()
        {
            // Reset the zoom factor
            fZoomFactor = 1.0f;

            // Reset the center vector
            oCenteringVector = new PointF(0.0f, 0.0f);
        }

        /// <summary>
        /// Zoom changes linearly, not multiplicatively: one 120-step wheel notch changes it by
        /// 0.12. Example: zoom 0.05 with delta -120 gives -0.07, which is clamped to 0.001, and the
        /// next notch up gives 0.121.
        /// </summary>
        private void UpdateZoomFactor(int SourceDelta)
        {

            // A non-positive zoom set through the property skips the increment and is raised to
            // the floor by the next test.
            if (ZoomFactor > 0.0f)
                ZoomFactor = ZoomFactor + ((float)SourceDelta * 0.0010f);
            if (ZoomFactor <= 0.0f)
                ZoomFactor = 0.001f;

        }

        /// <summary>
        /// Using world transformed points, reset the centering vector to center the point
        /// </summary>
        private void UpdateCenteredPoint(PointF SourcePoint)
        {
            // Canvas center in view coordinates
            PointF CanvasCenter = new PointF((float)(Width / 2), (float)(Height / 2));

            // The centering vector becomes the canvas centre minus the point, so the point lands
            // where the centre sits in the frame the vector is added in.
            oCenteringVector.X = CanvasCenter.X - SourcePoint.X;
            oCenteringVector.Y = CanvasCenter.Y - SourcePoint.Y;
        }


        /// <summary>
        /// Adds the cursor's movement in the reverse-centering frame, so the drawing follows the
        /// mouse one-to-one at any zoom.
        /// </summary>
        private void UpdateCenterVectorFromPan(PointF PanStartLocation, PointF PanEndLocation)
        {
            oCenteringVector.X += (PanEndLocation.X - PanStartLocation.X);
            oCenteringVector.Y += (PanEndLocation.Y - PanStartLocation.Y);
        }
        #endregion

        #region Modifiers

        /// <summary>
        /// This method uses the point dragging start and end points
        /// </summary>
        private void UpdateSelectedPointsFromDrag(PointF DragStartLocation, PointF DragEndLocation)
        {
            // Each selected point jumps to the snapped cursor position, not to its old position
            // plus the drag delta. Any render groups containing it are carried along by the same
            // displacement. Nothing moves while SourceComponents is empty.
            if (SourceComponents.Count > 0)
            {
                // Update each source point individually
                KeyValuePair<string, PointF>[] CurrentSelectedPoints = GetSelectedPoints();
                // Each selected point is handled on its own, with its own snap search and
                // displacement.
                for (int i = 0; i < CurrentSelectedPoints.Length; i++)
                {

                    PointF Displacement = new PointF(0.0f, 0.0f);

                    Matrix NewTransform = new Matrix();

                    // KeyValuePair equality compares both key and value, so the pair just read
                    // from the list is found at its current index.
                    int CurrentArrayIndex = oSourcePoints.IndexOf(CurrentSelectedPoints[i]);

                    PointF oSnappedDragEndLocation = DragEndLocation;
                    // Snap points are checked first, and the first one within the radius wins.
                    // Snap lines are then tried starting from that result, so a line hit can still
                    // override it.
                    if (IsSnappingAllowed())
                    {
                        // Search for point by being equal to the center
                        foreach (PointF SnapPoint in SnapPoints)
                        {
                            if (ArePointsEqual(DragEndLocation, SnapPoint, CurrentSnapPointRadius))
                            {
                                oSnappedDragEndLocation = SnapPoint;
                                break;
                            }
                        }

                        // Search for point via snap lines
                        foreach (IComponent CurrentSnapLine in SnapLines)
                        {
                            VectorComponent PointVector = null;
                            // For a Line, a vector perpendicular to it with length
                            // CurrentSnapLineTolerance is built. If the segment from the cursor
                            // along that vector crosses the line, the crossing becomes the new
                            // position.
                            switch (CurrentSnapLine.ComponentType)
                            {
                                case ComponentTypes.Line:
                                    // Find normal line
                                    PointVector = CurrentSnapLine.GetPerpendicularNormalComponent(CurrentSnapLineTolerance, 0.0).GetVector();
                                    break;
                                case ComponentTypes.Radius:
                                    break;
                            }

                            // Radius snap lines leave the vector null and are skipped entirely.
                            if (PointVector != null)
                            {
                                // Find the interesection point and translate it to the free moving pointer
                                LineComponent SnapLine = new LineComponent(new PointD(oSnappedDragEndLocation), PointVector.GetDestinationPoint(new PointD(oSnappedDragEndLocation)));

                                // The first intersection wins and ends the search over snap lines.
                                List<PointD> SnapPoints = SnapLine.GetIntersectionPoints(CurrentSnapLine);
                                if (SnapPoints.Count > 0)
                                {
                                    PointD SnapPoint = SnapPoints[0];
                                    oSnappedDragEndLocation = SnapPoint.GeneratePointF();
                                    break;
                                }

                                // Flipped by 180 degrees
                                PointVector.Direction = PointVector.Direction - Math.PI;

                                // Find the interesection point and translate it to the free moving pointer
                                SnapLine = new LineComponent(new PointD(oSnappedDragEndLocation), PointVector.GetDestinationPoint(new PointD(oSnappedDragEndLocation)));

                                // This is the second try, with the vector turned by pi, so a
                                // cursor on the other side of the line, within the same tolerance,
                                // also snaps.
                                SnapPoints = SnapLine.GetIntersectionPoints(CurrentSnapLine);
                                if (SnapPoints.Count > 0)
                                {
                                    oSnappedDragEndLocation = SnapPoints[0].GeneratePointF();
                                    break;
                                }
                            }
                        }
                    }
                    // The displacement is measured from the point's current stored position. A
                    // point already at the snapped spot gives zero and stays put.
                    Displacement.X = oSnappedDragEndLocation.X - oSourcePoints[CurrentArrayIndex].Value.X;
                    Displacement.Y = oSnappedDragEndLocation.Y - oSourcePoints[CurrentArrayIndex].Value.Y;

                    NewTransform.Translate(Displacement.X, Displacement.Y);

                    // Move only if displacement is non-zero
                    if ((Displacement.X != 0) || (Displacement.Y != 0))
                    {
                        // Every group that contains this point is moved, along with all of its
                        // components and its unselected points.
                        foreach (RenderGroup CurrentRenderGroup in RenderGroups)
                        {
                            if (CurrentRenderGroup.ContainsPoint(oSourcePoints[CurrentArrayIndex]))
                            {
                                for (int j = 0; j < SourceComponents.Count; j++)
                                {
                                    if (CurrentRenderGroup.ContainsComponent(SourceComponents[j]))
                                    {
                                        // The list gets a transformed copy through the indexer.
                                        // This raises ItemChanged, which the ListChanged handler
                                        // ignores.
                                        SourceComponents[j] = SourceComponents[j].GetTransformedComponent(NewTransform);
                                    }
                                }
                                for (int j = 0; j < SourcePoints.Count; j++)
                                {
                                    // Selected points are skipped here because each one is moved
                                    // by its own pass of the outer loop. Moving them here as well
                                    // would shift them twice.
                                    if ((!IsPointSelected(SourcePoints[j]))
                                        && (CurrentRenderGroup.ContainsPoint(SourcePoints[j])))
                                    {
                                        PointF[] TransformedPoint = { SourcePoints[j].Value };
                                        NewTransform.TransformPoints(TransformedPoint);

                                        SourcePoints[j] = new KeyValuePair<string, PointF>(SourcePoints[j].Key, TransformedPoint[0]);
                                    }
                                }
                            }
                        }

                        // Finally update the selected point
                        PointF[] TransformedLocation = { SourcePoints[CurrentArrayIndex].Value };
                        NewTransform.TransformPoints(TransformedLocation);
                        SourcePoints[CurrentArrayIndex] = new KeyValuePair<string, PointF>(SourcePoints[CurrentArrayIndex].Key, TransformedLocation[0]);
                        // Recorded so the left mouse-up knows to report the final positions
                        // through PointMoved.
                        PointWasMoved = true;
                    }

                }
            }
        }




        #endregion

        #region Selection Methods

        /// <summary>
        /// Runs on left-button down. It converts the pixel position to world space with the same
        /// inverse chain as OnDrawRegionClicked, stores it as LastClickedPoint, then rebuilds the
        /// selection. Render groups change the rules: a first hit selects a whole group, and later
        /// clicks select items only inside it.
        /// </summary>
        private void DetectComponentClick(PointF ClickLocation)
        {
            // Get clicked point
            PointF[] TempPoints = new PointF[] { ClickLocation };
            Matrix TransformMatrix = new Matrix();
            TransformMatrix.Multiply(InvertMatrix(GetMirroringMatrix()));
            if (AutoFocus)
            {
                RectangleF DrawingBounds = GetAutoFocusBounds();

                if ((DrawingBounds.Left < Single.MaxValue)
                    && (DrawingBounds.Top > Single.MinValue)
                    && (DrawingBounds.Right > Single.MinValue)
                    && (DrawingBounds.Bottom < Single.MaxValue))
                {

                    TransformMatrix.Multiply(InvertMatrix(GetAutoFocusTranslateMatrix(DrawingBounds)));
                    TransformMatrix.Multiply(InvertMatrix(GetAutoFocusScaleMatrix(DrawingBounds)));
                }
            }
            TransformMatrix.Multiply(InvertMatrix(GetCenteringMatrix()));
            TransformMatrix.Multiply(InvertMatrix(GetZoomFactorMatrix()));
            TransformMatrix.Multiply(InvertMatrix(GetViewMatrix()));

            TransformMatrix.TransformPoints(TempPoints);


            LastClickedPoint = TempPoints[0];

            // Update the selection area
            List<RenderGroup> PreviousSelectedRenderGroups = new List<RenderGroup>(SelectedRenderGroups);
            // Both item lists are emptied before hit testing. A click that hits nothing with no
            // groups defined leaves them empty without raising SelectionChanged.
            SelectedPointKeys.Clear();
            SelectedComponentIDs.Clear();

            // Point hits use the drawn dot radius. Component hits use the shrinking selection
            // circle, so at most one component is usually returned.
            KeyValuePair<string, PointF>[] HitPoints = GetHitPoints(LastClickedPoint);
            IComponent[] HitComponents = GetHitComponents(LastClickedPoint);

            // With groups defined and at least one already focused, hits are filtered to members
            // of those groups. Any hit point in a group suppresses component selection for that
            // group.
            if (RenderGroups.Count > 0)
            {
                // First try to detect overlapping render group
                if (SelectedRenderGroups.Count > 0)
                {
                    // Check to see if user is selecting within selected render group range or outside
                    SelectedPointKeys.Clear();
                    SelectedComponentIDs.Clear();
                    bool bMadeSelection = false;
                    foreach (RenderGroup CurrentRenderGroup in SelectedRenderGroups)
                    {
                        // Select Points
                        if (HitPoints.Length > 0)
                        {
                            foreach (KeyValuePair<string, PointF> CurrentPoint in HitPoints)
                            {
                                if (CurrentRenderGroup.ContainsPoint(CurrentPoint))
                                {
                                    bMadeSelection = true;
                                    SelectedPointKeys.Add(CurrentPoint.Key);
                                    // SelectionChanged fires once per item added, not once per
                                    // click.
                                    OnSelectionChanged();
                                }
                            }
                        }
                            // Select components
                        else
                        {
                            foreach (IComponent CurrentComponent in HitComponents)
                            {
                                if (CurrentRenderGroup.ContainsComponent(CurrentComponent))
                                {
                                    bMadeSelection = true;
                                    SelectedComponentIDs.Add(CurrentComponent.ID);
                                    OnSelectionChanged();
                                }
                            }
                        }
                    }
                    // Was selection made?
                    if (!bMadeSelection)
                    {
                        // A click that picks nothing inside the focused groups drops focus from
                        // them. This lets a click outside the group return to group-picking mode.
                        SelectedRenderGroups.Clear();
                        OnSelectionChanged();
                        return;
                    }
                }
                else
                {
                    // Choose the first component or point if found
                    foreach (RenderGroup CurrentRenderGroup in RenderGroups)
                    {
                        // Component Test
                        foreach (IComponent CurrentComponent in HitComponents)
                        {
                            if (CurrentRenderGroup.ContainsComponent(CurrentComponent))
                            {
                                SelectedRenderGroups.Add(CurrentRenderGroup);
                                break;
                            }
                        }

                        if (SelectedRenderGroups.Count > 0)
                            break;

                        // Point Test
                        foreach (KeyValuePair<string, PointF> CurrentPoint in HitPoints)
                        {
                            if (CurrentRenderGroup.ContainsPoint(CurrentPoint))
                            {
                                SelectedRenderGroups.Add(CurrentRenderGroup);
                                break;
                            }
                        }

                        if (SelectedRenderGroups.Count > 0)
                            break;
                    }

                    OnSelectionChanged();
                    return;
                }
            }
            else
            {
                // With no render groups, points take priority over components, and only the first
                // hit of each kind is selected.
                if (HitPoints.Length > 0)
                {
                    SelectedPointKeys.Add(HitPoints[0].Key);
                    OnSelectionChanged();
                    return;
                }
                else if (HitComponents.Length > 0)
                {
                    SelectedComponentIDs.Add(HitComponents[0].ID);
                    OnSelectionChanged();
                    return;
                }
            }
        }
        #endregion

        #region Code Optimization Methods

        #region Hit Detection

        /// <summary>
        /// Hit testing intersects each component with a circle around the click. While more than
        /// one component is hit, the radius shrinks to 75 percent and the test repeats, up to 100
        /// rounds. Example: 10, then 7.5, then 5.625. If one shrink drops from several hits
        /// straight to none, the empty result is returned.
        /// </summary>
        private IComponent[] GetHitComponents(PointF SourcePoint)
        {
            List<IComponent> TempComponents = new List<IComponent>();

            float fTempSelectionRadius = fCurrentSelectionRadius;

            // Reduce selection radius until only one item is selected
            int detecteditemstotal = 0;
            int maxitemstotal = 100;
            do
            {
                detecteditemstotal++;
                #region form selection circle geometry

                // A full circle from 0 to 2 pi radians, built fresh on each round, so every
                // intersection test uses the current radius.
                RadiusComponent SelectionCircle = new RadiusComponent(fTempSelectionRadius, new PointD(SourcePoint), 0.0, 2 * Math.PI);
                TempComponents.Clear();

                foreach (IComponent Component in SourceComponents)
                {
                    List<PointD> IntersectionPoints = Component.GetIntersectionPoints(SelectionCircle);

                    if (IntersectionPoints.Count > 0)
                    {
                        TempComponents.Add(Component);
                    }
                }

                fTempSelectionRadius *= 0.75f;

                #endregion
            }
            while ((TempComponents.Count > 1) && (detecteditemstotal < maxitemstotal));

            return TempComponents.ToArray();
        }

        /// <summary>
        /// Returns every point whose Euclidean distance from the click is within the drawn dot
        /// radius, in SourcePoints order. The radius comes from the last paint.
        /// </summary>
        private KeyValuePair<string, PointF>[] GetHitPoints(PointF SourcePoint)
        {
            List<KeyValuePair<string, PointF>> TempPointKeys = new List<KeyValuePair<string, PointF>>();

            foreach (KeyValuePair<string, PointF> TempPoint in SourcePoints)
            {
                double TempDistance = Math.Sqrt(Math.Pow((double)(SourcePoint.X - TempPoint.Value.X), 2) +
                    Math.Pow((double)(SourcePoint.Y - TempPoint.Value.Y), 2));
                if (TempDistance <= fCurrentPointRadius)
                {
                    TempPointKeys.Add(TempPoint);
                }
            }
            return TempPointKeys.ToArray();
        }

        #endregion



        #endregion

        #region Event Handlers

        #region Override Event Handlers
        /// <summary>
        /// This method manages hotkey processing for this control
        /// </summary>
        protected override void OnKeyDown(KeyEventArgs e)
        {
            // Holding Shift suspends snapping until it is released. Key events reach this control
            // only while it has focus.
            base.OnKeyDown(e);

            switch (e.KeyCode)
            {
                case Keys.ShiftKey:
                    AllowSnapping = false;
                    break;
            }
        }
        protected override void OnKeyUp(KeyEventArgs e)
        {
            // Releasing Shift turns snapping back on. It still stays off if SnappingEnabled is
            // false.
            base.OnKeyUp(e);

            switch (e.KeyCode)
            {
                case Keys.ShiftKey:
                    AllowSnapping = true;
                    break;
            }
        }
        #endregion


        /// <summary>
        /// Only ItemAdded and ItemDeleted are forwarded. BindingList.Clear raises Reset, so
        /// clearing the list raises no ComponentRemoved events.
        /// </summary>
        private void oSourceComponents_ListChanged(object sender, ListChangedEventArgs e)
        {
            if (e.ListChangedType == ListChangedType.ItemAdded)
                OnComponentAdded();
            else if (e.ListChangedType == ListChangedType.ItemDeleted)
                OnComponentRemoved();
        }

        /// <summary>
        /// Same mapping as for components. Replacing a point during a drag raises ItemChanged,
        /// which falls into the default case.
        /// </summary>
        private void oSourcePoints_ListChanged(object sender, ListChangedEventArgs e)
        {
            switch (e.ListChangedType)
            {
                case ListChangedType.ItemAdded:
                    OnPointAdded();
                    break;
                case ListChangedType.ItemDeleted:
                    OnPointRemoved();
                    break;
                default:
                    break;
            }
        }

        #region Mouse Events
        /// <summary>
        /// All drawing goes through Draw, which also refreshes the current hit radii used between
        /// paints.
        /// </summary>
        private void ComponentRenderControl_Paint(object sender, PaintEventArgs e)
        {
            Draw(e.Graphics);
        }

        /// <summary>
        /// Repaints on every tick, whether or not anything changed. This is what makes selection,
        /// drags and zoom show up without any other invalidation.
        /// </summary>
        private void tmrRedraw_Tick(object sender, EventArgs e)
        {
            Refresh();
        }

        /// <summary>
        /// Only left clicks raise DrawRegionClicked. Selection itself is handled earlier, in
        /// MouseDown.
        /// </summary>
        private void ComponentRenderControl_MouseClick(object sender, MouseEventArgs e)
        {
            switch (e.Button)
            {
                case MouseButtons.Left:
                    OnDrawRegionClicked((PointF)e.Location);
                    break;
            }
        }

        /// <summary>
        /// A zero delta would not change the zoom, so it is skipped.
        /// </summary>
        private void ComponentRenderControl_MouseWheel(object sender, MouseEventArgs e)
        {

            if (e.Delta != 0)
                UpdateZoomFactor(e.Delta);
        }

        private void ComponentRenderControl_MouseDown(object sender, MouseEventArgs e)
        {
            switch (e.Button)
            {
                case MouseButtons.Left:
                    // Selection runs before PointMoving is set. The auto-focus bounds are
                    // therefore recomputed and cached now and stay frozen for the rest of the
                    // drag.
                    DetectComponentClick((PointF)e.Location);
                    oDragStart = GetTransformedPoint(new PointF(e.Location.X, e.Location.Y), GetReverseConversionMatrix());
                    // From here until mouse-up, GetAutoFocusBounds returns the cached rectangle.
                    PointMoving = true;

                    break;

                case MouseButtons.Middle:
                    // A middle press only records the pan anchor. Panning happens on move.
                    oPanStart = GetTransformedPoint(new PointF(e.Location.X, e.Location.Y), GetReverseCenteringMatrix());
                    break;
            }
        }

        /// <summary>
        /// The final positions are reported only on release, so listeners get one PointMoved per
        /// selected point per drag rather than one per mouse move. DrawRegionMouseUp fires for
        /// every button.
        /// </summary>
        private void ComponentRenderControl_MouseUp(object sender, MouseEventArgs e)
        {
            switch (e.Button)
            {
                case MouseButtons.Left:
                    if (PointWasMoved) // Fire off events issued to the calling control
                    {
                        foreach (KeyValuePair<string, PointF> CurrentPoint in GetSelectedPoints())
                        {
                            OnPointMoved(CurrentPoint.Key, CurrentPoint.Value);
                        }
                        PointWasMoved = false;
                    }
                    PointMoving = false;
                    break;
            }

            OnDrawRegionMouseUp((PointF)e.Location);
        }

        /// <summary>
        /// With the left button held, each move drags the selected points to the snapped cursor and
        /// then re-reads the cursor's world position as the next start. With the middle button
        /// held, the view pans.
        /// </summary>
        private void ComponentRenderControl_MouseMove(object sender, MouseEventArgs e)
        {
            switch (e.Button)
            {
                case MouseButtons.Left:
                    // Get the drag end location
                    PointF DragEndLocation = GetTransformedPoint(new PointF(e.Location.X, e.Location.Y), GetReverseConversionMatrix());

                    // Snap to end point
                    UpdateSelectedPointsFromDrag(oDragStart, DragEndLocation);

                    // Update start point for next dragging operation
                    oDragStart = GetTransformedPoint(new PointF(e.Location.X, e.Location.Y), GetReverseConversionMatrix());
                    // The reverse-conversion matrix does not depend on point positions, and
                    // auto-focus bounds are frozen during the drag. The start recomputed just
                    // above is therefore the same world position as DragEndLocation.
                    break;
                case MouseButtons.Middle:
                    // Get the drag end location
                    PointF PanEndLocation = GetTransformedPoint(new PointF(e.Location.X, e.Location.Y), GetReverseCenteringMatrix());
                    UpdateCenterVectorFromPan(oPanStart, PanEndLocation);
                    // The reverse-centering matrix ignores the centering vector, so this equals
                    // PanEndLocation. The next move measures from the current cursor.
                    oPanStart = GetTransformedPoint(new PointF(e.Location.X, e.Location.Y), GetReverseCenteringMatrix());
                    break;
            }
        }
        #endregion

        #region Context Menu Event Handlers

        /// <summary>
        /// The context-menu item only resets zoom and centering; see ResetView.
        /// </summary>
        private void mmuiResetView_Click(object sender, EventArgs e)
        {
            ResetView();
        }

        /// <summary>
        /// Raises EditComponentClicked with empty arguments. Listeners read the current selection
        /// themselves.
        /// </summary>
        private void mmuiEditComponent_Click(object sender, EventArgs e)
        {
            OnEditComponentClicked();
        }
        #endregion
        #endregion

        #region Public Methods

        /// <summary>
        /// Reset all selections including selected render groups, selected points, and selected components
        /// </summary>
        public void ClearAllSelections()
        {
            // Clear ComponentIDs
            SelectedComponentIDs.Clear();
            // Clear PointKeys
            SelectedPointKeys.Clear();
            // Clear SelectedRenderGroups
            SelectedRenderGroups.Clear();
        }

        /// <summary>
        /// Select a render group from a hit-checked componentID
        /// </summary>
        public void SelectRenderGroupFromComponent(string ComponentID)
        {
            // Focuses the first group in RenderGroups order that lists the component ID. If none
            // does, no group is focused. SelectionChanged is not raised.
            SelectedRenderGroups.Clear();
            // Attempt to identify the render group from a component ID
            foreach (RenderGroup CurrentRenderGroup in RenderGroups)
            {
                if (CurrentRenderGroup.ContainsComponent(ComponentID))
                {
                    SelectedRenderGroups.Add(CurrentRenderGroup);
                    break;
                }
            }
        }

        /// <summary>
        /// Select a render group from a hit-checked point key
        /// </summary>
        public void SelectRenderGroupFromPoint(string PointKey)
        {
            // Same as SelectRenderGroupFromComponent, but the group is matched by point key.
            SelectedRenderGroups.Clear();
            // Attempt to identify the render group from a point key
            foreach (RenderGroup CurrentRenderGroup in RenderGroups)
            {
                if (CurrentRenderGroup.ContainsPoint(PointKey))
                {
                    SelectedRenderGroups.Add(CurrentRenderGroup);
                    break;
                }
            }
        }
        #endregion

        #region Events

        #region PointMoved

        /// <summary>
        /// This event is raised after the left mouse button is released from being held down
        /// This event is raised once for every point that moves passing the key and orgin point to the destination
        /// </summary>
        public event EventHandler<PointMovedEventArgs> PointMoved;
        /// <summary>
        /// Carries the point's key and its final world position after the drag. It is virtual so
        /// subclasses can intercept the notification.
        /// </summary>
        protected virtual void OnPointMoved(string Name, PointF Point)
        {
            if (PointMoved != null)
                PointMoved(this, new PointMovedEventArgs(Name, Point));
        }

        #endregion
        #endregion
    }
}
