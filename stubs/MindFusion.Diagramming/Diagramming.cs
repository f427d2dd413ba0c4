// Stand-in for MindFusion.Diagramming (see the project file): the diagram, its items and their events.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using Brush = MindFusion.Drawing.Brush;
using Pen = MindFusion.Drawing.Pen;

namespace MindFusion.Diagramming
{
    public enum LinkCrossings { Straight, Arcs, Cut }
    public enum LinkStyle { Bezier, Polyline, Cascading }
    public enum RestrictToBounds { NoRestriction, Intersection, InsideControl, InsideDiagram, DrawingArea }
    [Flags]
    public enum RerouteLinks { Never = 0, WhenModified = 1, WhileCreating = 2, WhileModifying = 4, WhenCreated = 8 }
    public enum ShadowsStyle { None, OneLevel, ZOrder }
    public enum HandlesStyle { SquareHandles, DashFrame, HatchFrame, Custom, HatchHandles, HatchHandles2, HatchHandles3, MoveOnly, EasyMove, InvisibleMove, Invisible, Soft }
    public enum ShowAnchors { Always, Auto, Never, Selected }
    public enum SnapToAnchor { OnCreate, OnCreateOrModify }
    public enum Behavior { DoNothing, Modify, Edit, LinkShapes, DrawShapes, DrawLinks, Pan }
    public enum ControlMouseAction { ForwardToControl, ForwardMouseEvents, SelectNode, PanAndZoom }
    public enum DelKeyAction { None, DeleteSelectedItems, DeleteActiveItem, Prompt }
    public enum MouseButtonActions { None, Cancel, Pan, Panning, Selecting }
    public enum ModificationStart { SelectedOnly, AutoHandles, SingleClick }
    public enum AutoResize { None, RightAndDown, AllDirections }
    public enum MarkStyle { None, Cross, X, Circle, Rectangle, ArrowIn, ArrowOut, LightningIn, Custom }

    [Flags]
    public enum AdjustmentHandles
    {
        None = 0, ResizeTopLeft = 1, ResizeTopRight = 2, ResizeBottomRight = 4, ResizeBottomLeft = 8, ResizeTopCenter = 16,
        ResizeMiddleRight = 32, ResizeBottomCenter = 64, ResizeMiddleLeft = 128, Move = 256, Rotate = 512, All = 1023
    }

    public delegate void NodeEventHandler(object sender, NodeEventArgs e);
    public delegate void LinkEventHandler(object sender, LinkEventArgs e);
    public delegate void NodeValidationEventHandler(object sender, NodeValidationEventArgs e);
    public delegate void LinkValidationEventHandler(object sender, LinkValidationEventArgs e);
}

namespace MindFusion.Diagramming
{
    /// <summary>The diagram: its items (nodes and links), the lane grid behind them and the settings of the designer.</summary>
    public class Diagram : Component
    {
        private readonly DiagramItemCollection m_items;
        private readonly DiagramNodeCollection m_nodes = new DiagramNodeCollection();
        private readonly DiagramLinkCollection m_links = new DiagramLinkCollection();

        public Diagram()
        {
            m_items = new DiagramItemCollection(this);
            LaneGrid = new Lanes.Grid();
            RoutingOptions = new RoutingOptions();
            Factory = new Factory(this);
            Selection = new Selection();
            Bounds = new RectangleF(0, 0, 297, 210);
            LinkPen = new Pen(Color.Black, 1);
        }

        public DiagramItemCollection Items { get { return m_items; } }
        /// <summary>
        /// Nodes and Links are plain lists in this stub, so calling Nodes.Add or Links.Add sets no
        /// Parent and leaves Items unchanged. Only Items.Add and the Factory reach the diagram's
        /// Add. In the library, Nodes.Add puts the node into the diagram.
        /// </summary>
        public DiagramNodeCollection Nodes { get { return m_nodes; } }
        public DiagramLinkCollection Links { get { return m_links; } }
        public Lanes.Grid LaneGrid { get; private set; }
        public RoutingOptions RoutingOptions { get; private set; }
        public Factory Factory { get; private set; }
        public Selection Selection { get; private set; }
        public RectangleF Bounds { get; set; }

        /// <summary>The topmost node whose bounds hold the point, or null.</summary>
        public DiagramNode GetNodeAt(PointF point)
        {
            for (int i = m_nodes.Count - 1; i >= 0; i--)
                if (m_nodes[i].Bounds.Contains(point))
                    return m_nodes[i];
            return null;
        }

        public void ClearAll()
        {
            m_links.Clear();
            m_nodes.Clear();
            m_items.Clear();
        }

        public void Clear()
        {
            ClearAll();
        }

        internal void Add(DiagramItem item)
        {
            item.Parent = this;
            if (item is DiagramNode)
                m_nodes.Add((DiagramNode)item);
            else if (item is DiagramLink)
                m_links.Add((DiagramLink)item);
        }

        public Color ActiveItemHandlesColor { get; set; }
        public Color SelectedItemHandlesColor { get; set; }
        public Color DisabledHandlesColor { get; set; }
        public float AdjustmentHandlesSize { get; set; }
        public bool AllowLinksRepeat { get; set; }
        public bool AllowSelfLoops { get; set; }
        public bool AllowUnanchoredLinks { get; set; }
        public AutoResize AutoResize { get; set; }
        public Shape DefaultShape { get; set; }
        public bool DynamicLinks { get; set; }
        public bool EnableLanes { get; set; }
        public Color GridColor { get; set; }
        public float GridOffsetX { get; set; }
        public float GridOffsetY { get; set; }
        public float GridSizeX { get; set; }
        public float GridSizeY { get; set; }
        public LinkCrossings LinkCrossings { get; set; }
        public bool LinkEndsMovable { get; set; }
        public HandlesStyle LinkHandlesStyle { get; set; }
        public float LinkHeadShapeSize { get; set; }
        public Pen LinkPen { get; set; }
        public short LinkSegments { get; set; }
        public LinkStyle LinkStyle { get; set; }
        public GraphicsUnit MeasureUnit { get; set; }
        public RestrictToBounds RestrictItemsToBounds { get; set; }
        public bool RoundedLinks { get; set; }
        public bool RouteLinks { get; set; }
        public bool SelectAfterCreate { get; set; }
        public ShadowsStyle ShadowsStyle { get; set; }
        public Brush ShapeBrush { get; set; }
        public HandlesStyle ShapeHandlesStyle { get; set; }
        public ShowAnchors ShowAnchors { get; set; }
        public bool ShowDisabledHandles { get; set; }
        public bool ShowGrid { get; set; }
        public SnapToAnchor SnapToAnchor { get; set; }
        public bool SortGroupsByZ { get; set; }
        public int TableRowCount { get; set; }

        // Raised by the view as the user works; the stand-in's plain view raises none of them.
        public event NodeEventHandler NodeSelected, NodeDeselected, NodeDeleted, NodeModified, NodeDoubleClicked, NodeClicked;
        public event LinkEventHandler LinkDeleted, LinkCreated, LinkDoubleClicked;
        public event NodeValidationEventHandler NodeModifying, NodeStartModifying, NodeDeleting;
        public event LinkValidationEventHandler LinkCreating, LinkStartModifying, LinkDeleting;
    }

    public class Selection
    {
        public bool AllowMultipleSelection { get; set; }
    }

    public class RoutingOptions
    {
        public byte CrossingCost { get; set; }
        public bool DontOptimizeLongRoutes { get; set; }
        public float GridSize { get; set; }
        public byte LengthCost { get; set; }
        public float NodeVicinitySize { get; set; }
        public int NodeVicinityCost { get; set; }
        public RerouteLinks TriggerRerouting { get; set; }
        public byte TurnCost { get; set; }
        public void SetMinSegmentsMode() { }
    }

    /// <summary>Creates links between two nodes and adds them to the diagram.</summary>
    public class Factory
    {
        private readonly Diagram m_diagram;
        internal Factory(Diagram diagram) { m_diagram = diagram; }

        public DiagramLink CreateDiagramLink(DiagramNode origin, DiagramNode destination)
        {
            DiagramLink link = new DiagramLink(m_diagram, origin, destination);
            m_diagram.Add(link);
            return link;
        }
    }

    public abstract class DiagramItem
    {
        public Diagram Parent { get; internal set; }
        public object Tag { get; set; }
        public string Text { get; set; }
        public string ToolTip { get; set; }
        public Pen Pen { get; set; }
        public Brush Brush { get; set; }
        public bool Selected { get; set; }
        public bool Locked { get; set; }
        public bool Visible { get; set; } = true;
    }

    public class DiagramNode : DiagramItem
    {
        protected RectangleF bounds;

        public DiagramNode() { Constraints = new NodeConstraints(); }

        public RectangleF Bounds { get { return bounds; } set { SetBounds(value); } }

        public RectangleF GetBounds() { return bounds; }

        /// <summary>Moves the node's top left corner to the point, keeping its size.</summary>
        public void Move(float x, float y)
        {
            SetBounds(new RectangleF(x, y, bounds.Width, bounds.Height));
        }

        /// <summary>The diagram's links that end at this node.</summary>
        public List<DiagramLink> IncomingLinks
        {
            get { return Parent == null ? new List<DiagramLink>() : Parent.Links.FindAll(l => l.Destination == this); }
        }

        /// <summary>The diagram's links that start at this node.</summary>
        public List<DiagramLink> OutgoingLinks
        {
            get { return Parent == null ? new List<DiagramLink>() : Parent.Links.FindAll(l => l.Origin == this); }
        }

        public void SetBounds(RectangleF rect)
        {
            bounds = rect;
            OnUpdateBounds();
        }

        public AnchorPattern AnchorPattern { get; set; }
        public NodeConstraints Constraints { get; private set; }
        public AdjustmentHandles EnabledHandles { get; set; }
        public HandlesStyle HandlesStyle { get; set; }

        protected virtual void OnUpdateBounds() { }
    }

    public class NodeConstraints
    {
        public bool KeepInsideParent { get; set; }
        public float MaxHeight { get; set; }
        public float MinHeight { get; set; }
        public float MaxWidth { get; set; }
        public float MinWidth { get; set; }
    }

    public class ShapeNode : DiagramNode
    {
        public ShapeNode() { TextFormat = new StringFormat(); }
        public ShapeNode(Diagram parent) : this() { Parent = parent; }
        public Shape Shape { get; set; }
        public StringFormat TextFormat { get; set; }
    }

    public class DiagramLink : DiagramItem
    {
        public DiagramLink(Diagram parent, DiagramNode origin, DiagramNode destination)
        {
            Parent = parent;
            Origin = origin;
            Destination = destination;
        }

        public DiagramNode Origin { get; set; }
        public DiagramNode Destination { get; set; }
        public Pen HeadPen { get; set; }
    }

    public class DiagramItemCollection : List<DiagramItem>
    {
        private readonly Diagram m_diagram;
        internal DiagramItemCollection(Diagram diagram) { m_diagram = diagram; }

        /// <summary>Adding a node or link puts it in the diagram's nodes or links.</summary>
        public new void Add(DiagramItem item)
        {
            base.Add(item);
            m_diagram.Add(item);
        }
    }

    public class DiagramNodeCollection : List<DiagramNode> { }
    public class DiagramLinkCollection : List<DiagramLink> { }

    public class AnchorPoint
    {
        public AnchorPoint(float x, float y, bool allowIncoming, bool allowOutgoing, MarkStyle markStyle)
        {
            X = x; Y = y; AllowIncoming = allowIncoming; AllowOutgoing = allowOutgoing; MarkStyle = markStyle;
        }
        public float X { get; set; }
        public float Y { get; set; }
        public bool AllowIncoming { get; set; }
        public bool AllowOutgoing { get; set; }
        public MarkStyle MarkStyle { get; set; }
    }

    public class AnchorPattern
    {
        public AnchorPattern() { Points = new List<AnchorPoint>(); }
        public List<AnchorPoint> Points { get; private set; }
    }

    /// <summary>
    /// Both template classes below drop their constructor arguments in this stub, so a shape built
    /// from them has no geometry. The library's templates keep those values to draw the shape.
    /// </summary>
    public abstract class ElementTemplate { }

    public class ArcTemplate : ElementTemplate
    {
        public ArcTemplate(float x, float y, float width, float height, float startAngle, float sweepAngle) { }
    }

    public class LineTemplate : ElementTemplate
    {
        public LineTemplate(float x1, float y1, float x2, float y2) { }
        public LineTemplate(float x1, float y1, float x2, float y2, Color color, System.Drawing.Drawing2D.DashStyle dashStyle, float width) { }
    }

    /// <summary>A node's outline, decorations and text area, by element templates; FromId gives a named stock shape.</summary>
    public class Shape
    {
        public Shape(ElementTemplate[] outline, ElementTemplate[] decorations, ElementTemplate[] textArea, System.Drawing.Drawing2D.FillMode fillMode)
        {
            Outline = outline;
            Decorations = decorations;
            TextArea = textArea;
        }

        private Shape(string id) { Id = id; }

        /// <summary>
        /// In this stub any id, known or not, gives a new Shape with only Id set and no templates.
        /// The library looks the id up among its shapes.
        /// </summary>
        public static Shape FromId(string id) { return new Shape(id); }

        public string Id { get; private set; }
        public ElementTemplate[] Outline { get; set; }
        public ElementTemplate[] Decorations { get; set; }
        public ElementTemplate[] TextArea { get; set; }
        public Image Image { get; set; }
        public RectangleF ImageRectangle { get; set; }
    }

    public class NodeEventArgs : EventArgs
    {
        public NodeEventArgs(DiagramNode node) { Node = node; }
        public NodeEventArgs(DiagramNode node, System.Windows.Forms.MouseButtons button, PointF position) : this(node)
        {
            MouseButton = button;
            MousePosition = position;
        }
        public DiagramNode Node { get; private set; }
        public System.Windows.Forms.MouseButtons MouseButton { get; private set; }
        public PointF MousePosition { get; private set; }
    }

    public class LinkEventArgs : EventArgs
    {
        public LinkEventArgs(DiagramLink link) { Link = link; }
        public DiagramLink Link { get; private set; }
    }

    public class NodeValidationEventArgs : NodeEventArgs
    {
        public NodeValidationEventArgs(DiagramNode node) : base(node) { }
        public bool Cancel { get; set; }
    }

    public class LinkValidationEventArgs : LinkEventArgs
    {
        public LinkValidationEventArgs(DiagramLink link) : base(link)
        {
            if (link != null)
            {
                Origin = link.Origin;
                Destination = link.Destination;
            }
        }
        public DiagramNode Origin { get; set; }
        public DiagramNode Destination { get; set; }
        public bool Cancel { get; set; }
    }
}
