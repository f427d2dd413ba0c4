/*
 * Builds truncation outlines, meaning width offsets with their end couplings, around the line and
 * arc primes in the first layer of a prime container. The constructor wraps each line and arc of
 * layer 0 in a TruncationPiece and sorts the pieces into groups by their Group number. The Width,
 * Extend, Remove and ReferencePoint setters push their value into every piece. SetWidth and
 * SetDistance both run SetWidthAndDistance: it recomputes the reference point, replaces the second
 * layer, has each pair of pieces record intersections through SetTruncationInfo, truncates the
 * pieces and adds couples, then draws the result. Other members cover XML round-tripping,
 * closed-area detection, pruning of hanging pairs and pieces, splitting of crossing origins, label
 * placement and solder-point counting.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Text;
using System.Xml;
using ZALDETIA.CommonLibrary;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using WeltaRia;

namespace WeltaRia
{
    /// <summary>
    /// Truncation is a collection of chords and the generator of Truncation based on chords 
    /// which could also be given for counting. All the methods in this class can be used for
    /// all types (Top, Bottom, Caming, Stone caming, Lead board, Lead strip...). Generic types
    /// such as type 'Dado', type in certain shape such as arc or spiral could use this class 
    /// and derive their own class based on this one if certain traits are peculiar
    /// to the entity they used.
    /// </summary>
    public class Truncation : MarshalByRefObject, IDisposable, System.ICloneable
    {
        /// <summary>
        /// Written as the Version attribute by GetSerialization and set to 0 by the full
        /// constructor; LoadSerialization does not read it back.
        /// </summary>
        protected int SerializationVersion;
        /// <summary>
        /// Starts as a new Guid, is replaced by the container's ID when a container is given, and
        /// is replaced by the TruncationID node on load; each piece is built with it as its parent
        /// ID.
        /// </summary>
        protected Guid m_oID;
        /// <summary>
        /// Holds the same list object as layer 0's oPrimes, assigned by reference, so pieces point
        /// at the container's own primes rather than at copies.
        /// </summary>
        protected ArrayList m_alPrimes;
        /// <summary>
        /// Assigning a new list does not regroup; GroupList keeps referring to the old pieces until
        /// GroupPieces runs again.
        /// </summary>
        public ArrayList PieceList { get { return m_alPieceList; } set { m_alPieceList = value; } }
        public ArrayList GroupList { get { return m_alGroupList; } set { m_alGroupList = value; } }
        /// <summary>
        /// Holds one TruncationPiece per line or arc prime at construction; DivideOriginToSegments
        /// can replace entries with shorter segments and RemoveHangingPieces can drop them.
        /// </summary>
        protected ArrayList m_alPieceList;
        /// <summary>
        /// Holds one TruncationGroup per distinct piece Group number, in the order those numbers
        /// first appear; rebuilt from scratch by GroupPieces.
        /// </summary>
        protected ArrayList m_alGroupList;
        /// <summary>
        /// Besides the truncation width, this value is the neighbour threshold in IsNeighbor and
        /// the default length limit in RemovePairsThatCrossedOrigin.
        /// </summary>
        protected float m_fWidth;
        /// <summary>
        /// Layer 0 holds the source primes; SetWidthLayer trims the container back to layer 0 and
        /// appends a width layer, and SetID appends a label layer.
        /// </summary>
        protected PrimeContainer m_oPC;
        /// <summary>
        /// The only source of render parameters for GetPointOnPiece; while it is null that method
        /// returns false without testing anything.
        /// </summary>
        protected RenderControl m_oRD;
        /// <summary>
        /// Refreshed from m_oRD on each GetPointOnPiece call, or built there with fixed values when
        /// the control supplies none.
        /// </summary>
        protected RenderParams m_oRP;
        protected PointF m_oReferencePoint;
        /// <summary>
        /// Passed as the truncation distance for pieces in group 0 or below during grouped pair
        /// generation.
        /// </summary>
        protected double m_dGap;
        protected ExtendFrom m_eExtendFrom;
        protected RemovePair m_eRemovePair;
        /// <summary>
        /// Chooses the coupling scheme in AddCouples and, for non-caming layers, whether
        /// SetWidthAndDistance closes the ends with piece primes or with mitered detail primes.
        /// </summary>
        protected bool m_bClosedEnds;
        /// <summary>
        /// The exact value "GenerateGlass" switches SetTruncationInfo to its first branch; any
        /// other value, the empty default included, takes the second.
        /// </summary>
        protected string m_sTag;
        public string Tag { get { return m_sTag; } set { m_sTag = value; } }
        /// <summary>
        /// Used as the intersection tolerance in the second branch of SetTruncationInfo; defaults
        /// to 0.004 both in the constructor and when the XML has no Tolerance node.
        /// </summary>
        protected float m_fTolerance;

        protected object m_oParent;
        /// <summary>
        /// The class itself reads this only in GetClone, which hands the same parent object to the
        /// clone.
        /// </summary>
        public virtual object Parent { get { return m_oParent; } set { m_oParent = value; } }

        public object Clone()
        {
            return null;
        }

        public void Dispose()
        {
        }

        /// <summary>
        /// The unique ID of the truncation
        /// </summary>
        public Guid ID
        {
            get { return m_oID; }
            set { m_oID = value; }
        }

        /// <summary>
        /// The container of the original primes set
        /// </summary>
        public PrimeContainer PC
        {
            get { return m_oPC; }
            set
            {
                m_oPC = value;
            }
        }

        /// <summary>
        /// The truncation direction
        /// </summary>
        public ExtendFrom Extend
        {
            get { return m_eExtendFrom; }
            set
            {
                // The value is stored and then pushed into every existing piece; pieces created
                // later by DivideOriginIfIntersect copy Extend from the piece they were split
                // from.
                m_eExtendFrom = value;
                // Needs an existing piece list; after the parameterless constructor the list is
                // null until PieceList is assigned or LoadSerialization runs, so the loop would
                // throw.
                foreach (TruncationPiece oTP in m_alPieceList)
                {
                    oTP.Extend = value;
                }
            }
        }

        /// <summary>
        /// Which pair gets removed
        /// </summary>
        public RemovePair Remove
        {
            get { return m_eRemovePair; }
            set
            {
                // Like Extend, the stored value is copied into every current piece; AddToDrawings
                // and GetClosedAreas read each piece's own Remove, not this field.
                m_eRemovePair = value;
                foreach (TruncationPiece oTP in m_alPieceList)
                {
                    oTP.Remove = m_eRemovePair;
                }
            }
        }

        /// <summary>
        /// A plain flag that touches no piece; AddCouples and SetWidthAndDistance read it when they
        /// run.
        /// </summary>
        public bool CloseBothEnds
        {
            get { return m_bClosedEnds; }
            set { m_bClosedEnds = value; }
        }

        /// <summary>
        /// Gap at set joints such as top and bottom members join 
        /// where truncation should be extended for fabrication.
        /// </summary>
        public double Gap
        {
            // Only takes effect on the next SetWidth or SetDistance, when GeneratePairs passes it
            // as the distance for group 0 pieces.
            get { return m_dGap; }
            set { m_dGap = value; }
        }

        /// <summary>
        /// Tolerance for setting glass width
        /// </summary>
        public float Tolerance
        {
            get { return m_fTolerance; }
            set { m_fTolerance = value; }
        }

        /// <summary>
        /// The width of truncaton to set
        /// </summary>
        public float Width
        {
            get { return m_fWidth; }
            set
            {
                // Pushes the width into every piece; SetWidthLayer writes the field directly
                // instead and gives the pieces their width through TruncationPiece.SetWidth.
                m_fWidth = value;
                foreach (TruncationPiece oTP in m_alPieceList)
                {
                    oTP.Width = m_fWidth;
                }
            }
        }

        /// <summary>
        /// The common reference point to set the truncation direction
        /// </summary>
        public PointF ReferencePoint
        {
            get { return m_oReferencePoint; }
            set
            {
                // SetWidthAndDistance goes through this setter, so every piece receives the
                // freshly computed reference point before ModifyPieces runs.
                m_oReferencePoint = value;
                foreach (TruncationPiece oTP in m_alPieceList)
                {
                    oTP.ReferencePoint = m_oReferencePoint;
                }
            }
        }

        /// <summary>
        /// The conetrol container
        /// </summary>
        public RenderControl RD
        {
            // Write-only; GetPointOnPiece is the only reader of the stored control.
            set
            {
                m_oRD = value;
            }
        }

        /// <summary>
        /// Empty constructor
        /// </summary>
        public Truncation()
        { }

        /// <summary>
        /// Constructor
        /// Sets the Truncation to have loosely matched placement between pairs
        /// and have the width of 0 between them
        /// </summary>
        /// <param name="oRD">RenderControl</param>
        public Truncation(RenderControl oRD)
            : this(null, oRD, ExtendFrom.Center)
        {
        }

        /// <summary>
        /// Constructor create truncation based on drawings and tolerance
        /// </summary>
        /// <param name="oPC">Member drawings</param>
        /// <param name="oRD">Control container for drawing</param>
        /// <param name="Direction">Extend inside/outside/center</param>
        public Truncation(PrimeContainer oPC, RenderControl oRD, ExtendFrom Direction)
            : this(oPC, oRD, Direction, false)
        {
        }

        /// <summary>
        /// Constructor create truncation based on drawings and tolerance
        /// </summary>
        /// <param name="oPC">Member drawings</param>
        /// <param name="oRD">Control container for drawing</param>
        /// <param name="Direction">Extend inside/outside/center</param>
        public Truncation(PrimeContainer oPC, RenderControl oRD, ExtendFrom Direction, bool ForceCloseBothEnds)
            : this(oPC, oRD, Direction, ForceCloseBothEnds, TruncationPiece.ParentTypes.Default)
        {
        }

        /// <summary>
        /// Constructor create truncation based on drawings and tolerance
        /// </summary>
        /// <param name="oPC">Member drawings</param>
        /// <param name="oRD">Control container for drawing</param>
        /// <param name="Direction">Extend inside/outside/center</param>
        public Truncation(PrimeContainer oPC, RenderControl oRD, ExtendFrom Direction, bool ForceCloseBothEnds, TruncationPiece.ParentTypes ParentType)
        {
            // The fields are set before the container check, so a null container still yields a
            // truncation with a fresh ID, empty lists, zero width and gap, and the default
            // tolerance.
            SerializationVersion = 0;
            m_oID = Guid.NewGuid();
            m_oRD = oRD;
            m_oPC = null;
            m_alPrimes = new ArrayList();
            m_alPieceList = new ArrayList();
            m_alGroupList = new ArrayList();
            m_fWidth = 0f;
            m_dGap = 0d;
            m_oReferencePoint = new PointF(0f, 0f);
            m_sTag = "";
            // The same 0.004 default is applied by LoadSerialization when the Tolerance node is
            // missing.
            m_fTolerance = 0.004f;

            if (oPC != null)
            {
                // The truncation takes the container's ID, so its pieces and its saved XML carry
                // the same identifier as the container.
                m_oID = oPC.ID;
                m_oPC = oPC;
                m_oRD = oRD;
                // A fresh empty layer stands in when the container has no layers, leaving the
                // piece list empty instead of failing on index 0.
                LayerContainer lcPrime = new LayerContainer();
                if (oPC.oLayers.Count > 0)
                {
                    // Only the first layer is read; any later layers, such as an earlier width
                    // layer, are ignored here.
                    lcPrime = (LayerContainer)oPC.oLayers[0];
                }
                // Limits must be current before they are used for the reference point below.
                PrimeHelper.RecalculateLimits(lcPrime);
                m_alPrimes = lcPrime.oPrimes;
                m_eRemovePair = RemovePair.None;
                m_eExtendFrom = Direction;
                // The reference point is the centre of the layer's bounding box; for limits X=0,
                // Y=0, Width=4, Height=2 it is (2, 1).
                m_oReferencePoint = new PointF(lcPrime.Limits.X + lcPrime.Limits.Width / 2,
                                               lcPrime.Limits.Y + lcPrime.Limits.Height / 2);

                for (int i = 0; i < m_alPrimes.Count; i++)
                {
                    // Prime kinds are matched by the suffix of the runtime type name, so text and
                    // other prime types get no piece.
                    string s = m_alPrimes[i].GetType().ToString();
                    if (s.EndsWith("DrawLine") || s.EndsWith("DrawArc"))
                    {
                        // Every piece receives the truncation ID, the parent type, its prime, the
                        // shared reference point and the extend direction.
                        m_alPieceList.Add(new TruncationPiece(m_oID, ParentType, m_alPrimes[i], m_oReferencePoint, Direction));
                    }
                }
                // Grouping has to run after every piece exists, because it reads each piece's
                // Group number.
                GroupPieces();
            }

            // A forced close always wins; otherwise the CloseEnds setting is read from the
            // application config object, built here with an empty string argument.
            if (ForceCloseBothEnds)
            {
                m_bClosedEnds = true;
            }
            else
            {
                ParadigmPlusAppConfig oAppConfig = new ParadigmPlusAppConfig(string.Empty);
                m_bClosedEnds = oAppConfig.CloseEnds;
            }
        }

        /// <summary>
        /// Needs a container: m_oPC.GetClone() is called with no null check, so a truncation built
        /// without one throws NullReferenceException here.
        /// </summary>
        public virtual object GetClone()
        {
            // The clone is built from a cloned container, so its pieces and groups are made again.
            // The pieces are then replaced by clones of this instance's pieces, and its groups are
            // rebuilt from those clones.
            Truncation oT = new Truncation(m_oPC.GetClone(), m_oRD, m_eExtendFrom, m_bClosedEnds);
            // The clone gets the same parent object by reference.
            oT.Parent = m_oParent;
            // The settings and pieces are copied after construction, because the constructor
            // rebuilds pieces from the cloned container with default width and removal settings.
            CopyStateToClone(oT);
            return oT;
        }

        /// <summary>
        /// Gives a clone built from a cloned container this instance's settings, then replaces the
        /// pieces its constructor made with clones of this instance's pieces and regroups them.
        /// </summary>
        protected void CopyStateToClone(Truncation oClone)
        {
            // The Width, ReferencePoint and Remove setters push into the pieces the clone's
            // constructor made; those pieces are discarded a few lines later, and the cloned
            // pieces carry their own state.
            oClone.Width = m_fWidth;
            oClone.ReferencePoint = m_oReferencePoint;
            oClone.Remove = m_eRemovePair;
            oClone.Gap = m_dGap;
            oClone.Tolerance = m_fTolerance;
            oClone.Tag = m_sTag;
            oClone.CloseBothEnds = m_bClosedEnds;
            // Cleared before the clones are added so the clone does not end up holding both the
            // constructor's pieces and the copies.
            oClone.PieceList.Clear();
            foreach (TruncationPiece oTP in m_alPieceList)
            {
                oClone.PieceList.Add(oTP.GetClone());
            }
            // Regrouping is required, because the clone's groups still refer to the pieces that
            // were just cleared.
            oClone.GroupPieces();
        }

        /// <summary>
        /// Get Truncation serialization
        /// </summary>
        /// <returns>Truncation serialization</returns>
        public string GetSerialization()
        {
            StringBuilder sb = new StringBuilder();
            // The writer fills the StringBuilder; its output is only complete once the writer is
            // flushed and closed at the end.
            XmlWriter xml = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

            xml.WriteStartElement("Truncation");
            xml.WriteAttributeString("Version", this.SerializationVersion.ToString());
            // Numbers are written with the invariant culture, so the decimal separator is always a
            // point; LoadSerialization reads them with the same culture unless the root carries a
            // CultureInfo attribute.
            IFormatProvider oFP = System.Globalization.CultureInfo.InvariantCulture;

            xml.WriteStartElement("TruncationID");
            xml.WriteAttributeString("Value", m_oID.ToString());
            xml.WriteEndElement();

            xml.WriteStartElement("PieceList");
            foreach (TruncationPiece oTP in m_alPieceList)
            {
                // Each piece's XML string is inserted raw without escaping, so it must already be
                // a well-formed fragment for LoadSerialization to find it as a child node of
                // PieceList.
                xml.WriteRaw(oTP.GetSerialization());
            }
            xml.WriteEndElement();

            xml.WriteStartElement("GroupList");
            foreach (TruncationGroup oTG in m_alGroupList)
            {
                // Groups are written after the pieces; on load they are rebuilt against the
                // already-loaded piece list.
                xml.WriteRaw(oTG.GetSerialization());
            }
            xml.WriteEndElement();

            xml.WriteStartElement("Width");
            xml.WriteAttributeString("Value", m_fWidth.ToString(oFP));
            xml.WriteEndElement();

            xml.WriteStartElement("Tolerance");
            xml.WriteAttributeString("Value", m_fTolerance.ToString(oFP));
            xml.WriteEndElement();

            xml.WriteStartElement("ReferencePointX");
            xml.WriteAttributeString("Value", m_oReferencePoint.X.ToString(oFP));
            xml.WriteEndElement();

            xml.WriteStartElement("ReferencePointY");
            xml.WriteAttributeString("Value", m_oReferencePoint.Y.ToString(oFP));
            xml.WriteEndElement();

            xml.WriteStartElement("Gap");
            xml.WriteAttributeString("Value", m_dGap.ToString(oFP));
            xml.WriteEndElement();

            xml.WriteStartElement("ExtendFrom");
            // Enums are stored as their integer values and read back with Int32.Parse.
            xml.WriteAttributeString("Value", ((int)m_eExtendFrom).ToString());
            xml.WriteEndElement();

            xml.WriteStartElement("RemovePair");
            xml.WriteAttributeString("Value", ((int)m_eRemovePair).ToString());
            xml.WriteEndElement();

            xml.WriteStartElement("ClosedEnds");
            // Boolean.ToString gives "True" or "False", which Boolean.Parse accepts on load.
            xml.WriteAttributeString("Value", m_bClosedEnds.ToString());
            xml.WriteEndElement();

            xml.WriteStartElement("Tag");
            xml.WriteAttributeString("Value", m_sTag);
            xml.WriteEndElement();

            xml.WriteEndElement();

            // Flushing and closing before reading the builder makes sure the end tags and any
            // buffered text reach the string.
            xml.Flush();
            xml.Close();

            return sb.ToString();
        }

        /// <summary>
        /// Load Truncation from its serialization
        /// </summary>
        /// <param name="truncationnode">XML format of truncation</param>
        /// <param name="oPC">Layer of prime to present</param>
        /// <returns>Empty = OK or Error</returns>
        public string LoadSerialization(XmlNode truncationnode, PrimeContainer oPC)
        {
            // Any exception is logged and its text returned; success returns an empty string.
            // Fields set before the failing step keep their new values, so a failed load can leave
            // the object partly updated.
            try
            {
                XmlNode oNode;

                IFormatProvider oFP = System.Globalization.CultureInfo.InvariantCulture;
                // A CultureInfo attribute on the root, which GetSerialization never writes,
                // switches number parsing from the invariant culture to that culture for Width,
                // Tolerance, the reference point and Gap.
                if (truncationnode.Attributes != null)
                {
                    oNode = truncationnode.Attributes.GetNamedItem("CultureInfo");
                    if (oNode != null)
                    {
                        oFP = new System.Globalization.CultureInfo(oNode.Value, true);
                    }
                }

                oNode = truncationnode.SelectSingleNode("TruncationID");
                // TruncationID is read unconditionally, from attribute 0 of its node, and replaces
                // the current ID.
                m_oID = new Guid(MyUtility.GetAttrValue(oNode, 0));

                // The container is taken as given and needs at least one layer; layer 0 supplies
                // the outer primes that the pieces are loaded against.
                m_oPC = oPC;
                LayerContainer lcOuter = (LayerContainer)oPC.oLayers[0];
                m_alPrimes = lcOuter.oPrimes;
                // The inner list defaults to layer 0; when a second layer exists, such as the
                // width layer SetWidthLayer adds, its primes are passed instead.
                LayerContainer lcInner = (LayerContainer)oPC.oLayers[0];

                if (oPC.oLayers.Count > 1)
                {
                    lcInner = (LayerContainer)oPC.oLayers[1];
                }

                oNode = truncationnode.SelectSingleNode("PieceList");
                // A new list replaces any pieces made by a constructor, so loading into a
                // constructed object does not mix the two sets.
                m_alPieceList = new ArrayList();
                foreach (XmlNode xmlPiece in oNode.ChildNodes)
                {
                    TruncationPiece oTP = new TruncationPiece();
                    // Each piece gets both the outer and the inner prime list while it reads its
                    // own node.
                    oTP.LoadSerialization(xmlPiece, m_alPrimes, lcInner.oPrimes);
                    m_alPieceList.Add(oTP);
                }

                oNode = truncationnode.SelectSingleNode("GroupList");
                m_alGroupList = new ArrayList();
                foreach (XmlNode xmlGroup in oNode.ChildNodes)
                {
                    TruncationGroup oTG = new TruncationGroup();
                    // Groups are loaded after the pieces because each group receives the loaded
                    // piece list to resolve its members.
                    oTG.LoadSerialization(xmlGroup, m_alPieceList);
                    m_alGroupList.Add(oTG);
                }

                oNode = truncationnode.SelectSingleNode("Width");
                // Width is optional: when the node is missing the current width is kept, unlike
                // Tolerance, which falls back to a fixed default.
                if (oNode != null)
                {
                    m_fWidth = Convert.ToSingle(MyUtility.GetAttrValue(oNode, 0), oFP);
                }

                oNode = truncationnode.SelectSingleNode("Tolerance");
                if (oNode != null)
                {
                    m_fTolerance = Convert.ToSingle(MyUtility.GetAttrValue(oNode, 0), oFP);
                }
                else
                {
                    m_fTolerance = .004f;
                }

                oNode = truncationnode.SelectSingleNode("ReferencePointX");
                // The reference point, Gap, ExtendFrom, RemovePair and ClosedEnds are read without
                // null checks, so their nodes must be present.
                float fRefX = Convert.ToSingle(MyUtility.GetAttrValue(oNode, 0), oFP);

                oNode = truncationnode.SelectSingleNode("ReferencePointY");
                float fRefY = Convert.ToSingle(MyUtility.GetAttrValue(oNode, 0), oFP);
                m_oReferencePoint = new PointF(fRefX, fRefY);

                oNode = truncationnode.SelectSingleNode("Gap");
                m_dGap = Convert.ToDouble(MyUtility.GetAttrValue(oNode, 0), oFP);

                oNode = truncationnode.SelectSingleNode("ExtendFrom");
                // These values go straight into the fields, not through the setters, so the pieces
                // keep whatever Extend and Remove their own XML gave them.
                m_eExtendFrom = (ExtendFrom)System.Int32.Parse(MyUtility.GetAttrValue(oNode, 0));

                oNode = truncationnode.SelectSingleNode("RemovePair");
                m_eRemovePair = (RemovePair)System.Int32.Parse(MyUtility.GetAttrValue(oNode, 0));

                oNode = truncationnode.SelectSingleNode("ClosedEnds");
                m_bClosedEnds = System.Boolean.Parse(MyUtility.GetAttrValue(oNode, 0));

                oNode = truncationnode.SelectSingleNode("Tag");
                // Tag is optional and falls back to an empty string, which keeps SetTruncationInfo
                // off the GenerateGlass branch.
                if (oNode != null)
                {
                    m_sTag = MyUtility.GetAttrValue(oNode, 0);
                }
                else
                {
                    m_sTag = "";
                }
            }
            catch (Exception oExcep)
            {
                SGFunctions.Log(oExcep.ToString());
                return oExcep.ToString();
            }
            return "";
        }

        /// <summary>
        /// Detect closed area and generate truncation based on these area and tolerance.
        /// Ignore hanging pairs which belong to adjacent Truncation object, and close the
        /// areas of other pairs
        /// </summary>
        /// <param name="Tolerance">Tolerance</param>
        /// <param name="EntityName">Entity name</param>
        /// <returns>Drawings of truncation</returns>
        public ArrayList GetClosedAreas(float Tolerance, string EntityName)
        {
            ArrayList alClosePrimes = new ArrayList();
            ArrayList alPoints = new ArrayList();
            foreach (TruncationPiece oT in this.PieceList)
            {
                // ignore pieces which has no truncation
                if (oT.Pair.Count > 0)
                {
                    object oOriginPrime = null;
                    oT.GetOrigin(out oOriginPrime);
                    alPoints.Add(oOriginPrime);
                    // When a piece removes nothing, both of its non-null pair primes join the
                    // candidate edges; otherwise only the single prime chosen by PickPair is used.
                    if (oT.Remove == RemovePair.None)
                    {
                        // for all pair involved
                        if (oT.Pair.Count >= 1 && oT.Pair[0] != null)
                        {
                            alClosePrimes.Add(oT.Pair[0]);
                        }

                        if (oT.Pair.Count >= 2 && oT.Pair[1] != null)
                        {
                            alClosePrimes.Add(oT.Pair[1]);
                        }
                    }
                    else
                    {
                        // pick one
                        int intPick = oT.PickPair(TruncationPiece.PickType.Remove);
                        // The count check keeps a pick index past the end of the pair list from
                        // being read.
                        if (oT.Pair.Count > intPick && oT.Pair[intPick] != null)
                        {
                            alClosePrimes.Add(oT.Pair[intPick]);
                        }
                    }
                }
            }

            // The collected pair primes are handed to the static overload, which joins them at
            // shared endpoints and keeps only the closed loops.
            ArrayList alClosedPrimes = GetClosedAreas(alClosePrimes, Tolerance, EntityName);

            return alClosedPrimes;


        }

        /// <summary>
        /// Joins primes into a graph of endpoint nodes, walks chains of edges from node to node,
        /// and returns one layer per closed loop, named after EntityName.
        /// </summary>
        public static ArrayList GetClosedAreas(ArrayList alDrawPrimes, float Tolerance, string EntityName)
        {
            // This value is compared directly with a Euclidean distance computed by a square root,
            // so it acts as a plain distance, not a squared one.
            float squareTolerance = Tolerance;
            ArrayList alPointChain = new ArrayList();
            // find all points in given primes and place all other primes accordingly
            foreach (IDrawItems oPrime in alDrawPrimes)
            {
                PointF p1 = new PointF(oPrime.X1, oPrime.Y1);
                PointF p2 = new PointF(oPrime.X2, oPrime.Y2);
                Node n1 = null, n2 = null;

                // find the right points node 1 and 2
                foreach (Node oNode in alPointChain)
                {
                    // Each endpoint merges with an existing node within the tolerance; for
                    // example, points (0,0) and (0.003,0.004) are 0.005 apart and share a node
                    // when the tolerance is 0.01. A later matching node replaces an earlier one
                    // until both ends have a match.
                    if (System.Math.Sqrt((double)((p1.X - oNode.point.X) * (p1.X - oNode.point.X)) + System.Math.Pow(p1.Y - oNode.point.Y, 2)) < squareTolerance)
                        n1 = oNode;

                    if (System.Math.Sqrt((double)((p2.X - oNode.point.X) * (p2.X - oNode.point.X)) + System.Math.Pow(p2.Y - oNode.point.Y, 2)) < squareTolerance)
                        n2 = oNode;

                    // if we found both, stop
                    if (n1 != null && n2 != null)
                        break;
                }

                //if no point was found, create it
                if (n1 == null)
                {
                    // Unmatched endpoints become new nodes; a prime shorter than the tolerance can
                    // land both ends on one node, which then lists the prime twice.
                    n1 = new Node(p1);
                    alPointChain.Add(n1);
                }

                if (n2 == null)
                {
                    n2 = new Node(p2);
                    alPointChain.Add(n2);
                }

                // After this loop each node lists the primes that meet at it; a node with exactly
                // two is an ordinary joint on a chain.
                n1.LinesPrime.Add(oPrime);
                n2.LinesPrime.Add(oPrime);
            }

            ArrayList alRetPrimes = new ArrayList();
            // find closed areas, add points to container as we go
            while (alPointChain.Count > 0)
            {
                // Each outer round starts a new candidate area; rounds that do not close still add
                // a layer, and the filter at the end removes it.
                LayerContainer lcV = new LayerContainer();
                alRetPrimes.Add(lcV);
                IDrawItems oEndLine = null, OldoEndLine = null;
                bool bClosed = false;
                bool bFound = true;
                bool bFoundLast = false;
                // The walk stops when the loop closes, when the start node was not a two-prime
                // joint, or when a full pass over the nodes consumes nothing.
                while (!bClosed && bFound && !bFoundLast)
                {
                    bFoundLast = true;
                    // Visited nodes are removed, and i-- keeps the index on the element that
                    // slides into the removed slot. Every round removes at least its start node,
                    // so the outer loop always ends.
                    for (int i = 0; i < alPointChain.Count; i++)
                    {
                        Node n = (Node)alPointChain[i];
                        if (oEndLine == null && OldoEndLine == null)  // first time
                        {
                            // A start node that is not a two-prime joint gives its first prime as
                            // the current end. The pass still goes on over the remaining nodes,
                            // but bFound ends the walk after it.
                            if (n.LinesPrime.Count != 2)
                            {
                                oEndLine = (IDrawItems)n.LinesPrime[0];
                                alPointChain.RemoveAt(i--);
                                bFound = false;
                            }
                            else
                            {
                                // At a two-prime start node, the first prime is held as the stop
                                // marker and the second becomes the current end; the loop counts
                                // as closed when the walk returns to the marker.
                                OldoEndLine = (IDrawItems)n.LinesPrime[0];
                                oEndLine = (IDrawItems)n.LinesPrime[1];
                                alPointChain.RemoveAt(i--);
                                bFoundLast = false;
                            }
                        }
                        else
                        {
                            // Only the first two primes at a joint are looked at: if one of them
                            // is the current end, it is added to the area and the walk moves on
                            // along the other.
                            if (n.LinesPrime.Count > 1)
                            {
                                IDrawItems oNewPrime1 = (IDrawItems)n.LinesPrime[0];
                                IDrawItems oNewPrime2 = (IDrawItems)n.LinesPrime[1];

                                if (oEndLine.Equals(oNewPrime1))
                                {
                                    lcV.AddPrime(oNewPrime1);
                                    oEndLine = oNewPrime2;
                                    alPointChain.RemoveAt(i--);
                                    bFoundLast = false;
                                }
                                else if (oEndLine.Equals(oNewPrime2))
                                {
                                    lcV.AddPrime(oNewPrime2);
                                    oEndLine = oNewPrime1;
                                    alPointChain.RemoveAt(i--);
                                    bFoundLast = false;
                                }
                                // Reaching the marker prime adds it to the area and closes the
                                // loop; at a start node without a marker this never matches, since
                                // the marker stays null.
                                if (oEndLine.Equals(OldoEndLine))
                                {
                                    lcV.AddPrime(OldoEndLine);
                                    bClosed = true;
                                    break;
                                }
                            }
                            else
                            {
                                // A node with fewer than two primes is a dead end: if it holds the
                                // current end, that prime is added, the pass ends, and another
                                // pass is allowed.
                                IDrawItems oNewPrime1 = null;
                                if (n.LinesPrime.Count > 0)
                                {
                                    oNewPrime1 = (IDrawItems)n.LinesPrime[0];
                                }

                                if (oEndLine.Equals(oNewPrime1))
                                {
                                    lcV.AddPrime(oNewPrime1);
                                    alPointChain.RemoveAt(i--);
                                    bFoundLast = false;
                                    break;
                                }
                            }

                        }
                    }
                }
            }
            // Only closed areas are kept and numbered from 1; with EntityName "Glass" the kept
            // areas become "Glass 1", "Glass 2" and so on.
            int intUniqueNo = 1;
            for (int i = 0; i < alRetPrimes.Count; i++)
            {
                // remove open area
                LayerContainer oL = (LayerContainer)alRetPrimes[i];
                int iOrigin;
                // Closure is checked with a fixed 0.05 argument, independent of the Tolerance
                // passed in; open chains are removed, and i-- keeps the next entry from being
                // skipped.
                if (PrimeHelper.IsClosedArea(oL.oPrimes, .05f, out iOrigin))
                {
                    oL.sLayerName = EntityName + " " + intUniqueNo++;
                }
                else
                {
                    alRetPrimes.RemoveAt(i--);
                }
            }
            return alRetPrimes;
        }

        /// <summary>
        /// used to find hanging pairs, this is for fixed primes only
        /// since they have a fixed structure that can be manipulated easier.        
        /// it also allows for a tolernace to close hanging and match up couples.
        /// </summary>
        /// <param name="Tolerance">Tolerance</param>
        public void RemoveHangingPairs(float Tolerance)
        {
            // Repeats until a pass removes nothing, because dropping one hanging prime can leave
            // the prime next to it hanging in turn.
            bool bLoop = true;
            while (bLoop)
            {
                bLoop = false;
                // These two lists run in parallel: alPiecesIndex[k] is the PieceList index of the
                // piece that owns alPairs[k].
                ArrayList alPairs = new ArrayList();
                ArrayList alPiecesIndex = new ArrayList();
                int intCounter = 0;
                foreach (TruncationPiece oT in this.PieceList)
                {
                    if (oT.Pair.Count > 0)
                    {
                        if (oT.Remove == RemovePair.None)
                        {
                            // for all pair involved
                            if (oT.Pair.Count >= 1 && oT.Pair[0] != null)
                            {
                                alPairs.Add(oT.Pair[0]);
                                alPiecesIndex.Add(intCounter);
                            }

                            if (oT.Pair.Count >= 2 && oT.Pair[1] != null)
                            {
                                alPairs.Add(oT.Pair[1]);
                                alPiecesIndex.Add(intCounter);
                            }
                        }
                        else
                        {
                            // Unlike GetClosedAreas, this path also rejects a negative pick index
                            // before reading the pair.
                            int intPick = oT.PickPair(TruncationPiece.PickType.Remove);
                            if (intPick >= 0 && oT.Pair.Count > intPick && oT.Pair[intPick] != null)
                            {
                                alPairs.Add(oT.Pair[intPick]);
                                alPiecesIndex.Add(intCounter);
                            }
                        }
                    }
                    // The counter advances for every piece, including those skipped, so it always
                    // matches the piece's position in PieceList.
                    ++intCounter;
                }
                ArrayList alPointChain = new ArrayList();

                // find all points in given primes and place all other primes accordingly
                float SquareTolerance = Tolerance;
                for (int DrawPrimesIndex = 0; DrawPrimesIndex < alPairs.Count; DrawPrimesIndex++)
                {
                    IDrawItems oPrime = (IDrawItems)alPairs[DrawPrimesIndex];
                    PointF p1 = new PointF(oPrime.X1, oPrime.Y1);
                    PointF p2 = new PointF(oPrime.X2, oPrime.Y2);
                    bool bN1 = false, bN2 = false;
                    Node n1 = null, n2 = null;

                    // find the right points node 1 and 2
                    foreach (Node oNode in alPointChain)
                    {
                        // Every existing node within the distance tolerance receives the prime at
                        // once, not just the last match; n1 and n2 end up as the last matching
                        // nodes.
                        if (System.Math.Sqrt(System.Math.Pow(p1.X - oNode.point.X, 2) + System.Math.Pow(p1.Y - oNode.point.Y, 2)) < SquareTolerance)
                        {
                            n1 = oNode;
                            bN1 = true;
                        }
                        if (System.Math.Sqrt(System.Math.Pow(p2.X - oNode.point.X, 2) + System.Math.Pow(p2.Y - oNode.point.Y, 2)) < SquareTolerance)
                        {
                            n2 = oNode;
                            bN2 = true;
                        }
                        if (bN1 == true)
                        {
                            n1.LinesPrime.Add(oPrime);
                            bN1 = false;
                        }
                        if (bN2 == true)
                        {
                            n2.LinesPrime.Add(oPrime);
                            bN2 = false;
                        }
                    }

                    //if no point was found, create it
                    if (n1 == null)
                    {
                        // Only a node created here records the owning piece's index, stored in
                        // ArcsPrime; a node that later absorbs other primes keeps the index of the
                        // piece that created it.
                        n1 = new Node(p1);
                        n1.ArcsPrime.Add(alPiecesIndex[DrawPrimesIndex]);
                        n1.LinesPrime.Add(oPrime);
                        alPointChain.Add(n1);
                    }
                    if (n2 == null)
                    {
                        n2 = new Node(p2);
                        n2.ArcsPrime.Add(alPiecesIndex[DrawPrimesIndex]);
                        n2.LinesPrime.Add(oPrime);
                        alPointChain.Add(n2);
                    }
                }

                foreach (Node n in alPointChain)
                {
                    // A node that touches exactly one prime marks a hanging end: no other pair
                    // prime reaches that point within the tolerance.
                    if (n.LinesPrime.Count == 1)
                    {
                        // ArcsPrime[0] holds the index of the piece whose prime created this node,
                        // which is also the owner of that single prime.
                        int intIndex = (int)n.ArcsPrime[0];

                        TruncationPiece oT = (TruncationPiece)PieceList[intIndex];

                        // Index 1 is checked before index 0 so that removing it does not shift the
                        // prime at index 0; any removal triggers another full pass.
                        if (oT.Pair.Count > 1 && oT.Pair[1].Equals(n.LinesPrime[0]))
                        {
                            oT.Pair.RemoveAt(1);
                            bLoop = true;
                        }

                        if (oT.Pair.Count > 0 && oT.Pair[0].Equals(n.LinesPrime[0]))
                        {
                            oT.Pair.RemoveAt(0);
                            bLoop = true;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// If a piece is removed from all end and is too short in length 
        /// it gets removed, this allows for keeping the truncated pieces
        /// adhering to the correct shape profile, but doesn't extend the
        /// lines for length using tolerance but not guranteed to work correctly
        /// if the base primes are not set correctly.
        /// </summary>
        /// <param name="MaxLengthOfRemovedPieces">Maximum length of a piece that may be removed</param>
        /// <param name="Tolerance">Tolerance</param>
        public void RemoveHangingPieces(float MaxLengthOfRemovedPieces, float Tolerance)
        {
            for (int i = 0; i < PieceList.Count; i++)
            {
                TruncationPiece oTP = (TruncationPiece)PieceList[i];
                // Only pieces no longer than the limit may be removed; for example, with a limit
                // of 0.5 a piece of length 0.3 is tested and one of length 0.8 is always kept.
                if (oTP.CenterLength <= MaxLengthOfRemovedPieces)
                {
                    bool bFoundX1 = false, bFoundX2 = false;
                    // Each end of the piece must lie within Tolerance of some end of another
                    // piece; the two ends may be matched by different pieces.
                    for (int j = 0; j < PieceList.Count; j++)
                    {
                        if (i != j)
                        {
                            TruncationPiece oCompTP = (TruncationPiece)PieceList[j];
                            if (System.Math.Sqrt(System.Math.Pow(oTP.X1 - oCompTP.X1, 2) + System.Math.Pow(oTP.Y1 - oCompTP.Y1, 2)) < Tolerance)
                                bFoundX1 = true;
                            else if (System.Math.Sqrt(System.Math.Pow(oTP.X1 - oCompTP.X2, 2) + System.Math.Pow(oTP.Y1 - oCompTP.Y2, 2)) < Tolerance)
                                bFoundX1 = true;

                            if (System.Math.Sqrt(System.Math.Pow(oTP.X2 - oCompTP.X1, 2) + System.Math.Pow(oTP.Y2 - oCompTP.Y1, 2)) < Tolerance)
                                bFoundX2 = true;
                            else if (System.Math.Sqrt(System.Math.Pow(oTP.X2 - oCompTP.X2, 2) + System.Math.Pow(oTP.Y2 - oCompTP.Y2, 2)) < Tolerance)
                                bFoundX2 = true;

                            if (bFoundX1 && bFoundX2)
                                break;
                        }
                    }
                    // A short piece with either end unmatched is dropped, and i-- makes the piece
                    // that moves into slot i the next one tested.
                    if (!(bFoundX1 && bFoundX2))
                        PieceList.RemoveAt(i--);
                }
            }
        }

        /// <summary>
        /// Set truncation by extend from inner/outer/center
        /// The width depends on chords
        /// </summary>
        /// <returns>Truncation drawings</returns>
        public LayerContainer SetWidth()
        {
            // Runs without groups and without a passed width: each piece works out its own width,
            // and every ordered pair of pieces is intersected with distance 0.
            return SetWidthAndDistance(false, false, null, 0f, false, m_fWidth, false, true);
        }

        /// <summary>
        /// Set truncation by extend from inner/ outer/ center, using the width parameter
        /// as width.
        /// </summary>
        /// <param name="width">Truncation width</param>
        /// <returns>Truncation drawings</returns>
        public LayerContainer SetWidth(float width)
        {
            // Outward extension truncates at the closest point without ignoring double
            // intersections; inner and centre extension flip both flags. Both cases use groups and
            // the given width.
            if (m_eExtendFrom == ExtendFrom.Outside)
            {
                return SetWidth(true, width, false, true);
            }
            else
            {
                return SetWidth(true, width, true, false);
            }
        }

        /// <summary>
        /// Set truncation by extend from inner/outer/center
        /// The width could be preset or depends on chords
        /// </summary>
        /// <param name="UsePassedWidth">Whether to use the passed width</param>
        /// <param name="Width">The assigned width</param>
        /// <returns>Truncation drawings</returns>
        public LayerContainer SetWidth(bool UsePassedWidth, float Width, bool IgnoreIfIntersectBoth, bool TruncateClosestPoint)
        {
            // Grouped mode: pieces are intersected within their groups and then across groups, as
            // laid out in GeneratePairs.
            return SetWidthAndDistance(true, false, null, 0f, UsePassedWidth, Width, IgnoreIfIntersectBoth, TruncateClosestPoint);
        }

        /// <summary>
        /// Set distance based on another truncation piece
        /// </summary>
        /// <param name="oTruncation">Calculate truncation pair distance from another truncation</param>
        /// <param name="Distance">Distance from another truncation</param>
        public void SetDistance(Truncation oTruncation, float Distance)
        {
            // Uses the current width and also intersects every piece with the other truncation's
            // pieces at Distance; the resulting layer is still added to the container even though
            // nothing is returned.
            SetWidthAndDistance(true, true, oTruncation, Distance, true, m_fWidth, true, false);
        }

        /// <summary>
        /// Set the truncation layer
        /// </summary>
        /// <param name="UsePassedWidth">Width used</param>
        /// <param name="Width">Truncation width if needed</param>
        /// <returns>All truncation pairs</returns>
        private LayerContainer SetWidthLayer(float Width, bool UsePassedWidth)
        {
            // remove previously set second layer
            if (m_oPC.oLayers.Count > 1)
            {
                // Removes layers from the end until only layer 0 is left; with three layers, index
                // 2 goes first, then index 1.
                int i = m_oPC.oLayers.Count - 1;
                while (m_oPC.oLayers.Count > 1)
                {
                    m_oPC.oLayers.RemoveAt(i);
                    --i;
                }
            }
            // The field is set directly, without the Width setter; the pieces receive the width in
            // the loop below when UsePassedWidth is true.
            m_fWidth = Width;

            // truncate it
            LayerContainer oLCOuter = (LayerContainer)m_oPC.oLayers[0];
            LayerContainer oLCWidth = new LayerContainer();
            ArrayList alWidthPrimes = new ArrayList();
            oLCWidth.sLayerName = oLCOuter.sLayerName;
            // The name comes from layer 0 with "single" swapped for "width" in three casings, for
            // example "Top single" becomes "Top width"; the later CAMING test upper-cases the name
            // anyway.
            oLCWidth.sLayerName = oLCWidth.sLayerName.Replace("single", "width");
            oLCWidth.sLayerName = oLCWidth.sLayerName.Replace("Single", "Width");
            oLCWidth.sLayerName = oLCWidth.sLayerName.Replace("SINGLE", "WIDTH");
            // alWidthPrimes is the layer's own prime list, so anything added to it appears in the
            // layer.
            oLCWidth.oPrimes = alWidthPrimes;
            // The layer is added before any early return, so even an empty truncation leaves an
            // empty width layer in the container.
            m_oPC.AddLayer(oLCWidth);

            // if there's nothing, it will be fine
            if (m_alPieceList == null || m_alPieceList.Count <= 0)
            {
                return oLCWidth;
            }

            if (UsePassedWidth)
            {
                foreach (TruncationPiece oTP in m_alPieceList)
                {
                    // A passed width overrides whatever width each piece would work out from its
                    // own chords.
                    oTP.SetWidth(Width);
                }
            }
            else
            {
                foreach (TruncationPiece oTP in m_alPieceList)
                {
                    oTP.SetWidth();
                }
            }

            return oLCWidth;
        }

        /// <summary>
        /// Given information could cause the temporary lists of pairs happen.
        /// Get distance list from another truncation instance if SetDistance is true.
        /// Get a new width if UsePassedWidth is false.
        /// Get the final pair if UsePassedWidth is true.
        /// </summary>
        /// <param name="oT">Another truncation instance</param>
        /// <param name="SetDistance">To use or not to use another truncation piece's pair as reference for DistanceList</param>
        /// <param name="Distance">If no, what distance to set width for</param>
        /// <param name="UseGroup">UseGroup</param>
        private void GeneratePairs(Truncation oT, bool SetDistance, float Distance, bool UseGroup, ref ArrayList alWidthPrimes, bool IgnoreIfIntersectBoth, bool TruncateClosestPoint)
        {
            // In grouped mode every ordered pair of distinct pieces inside a group is visited, so
            // A against B and B against A both record information.
            if (UseGroup)
            {
                foreach (TruncationGroup oTG in m_alGroupList)
                {
                    foreach (TruncationPiece oTPThis in oTG.Pieces)
                    {
                        foreach (TruncationPiece oTPOthers in oTG.Pieces)
                        {
                            // all pieces are assumed to be connected in those groups. 2d challenge.
                            Guid g = oTPThis.ID;
                            if (!g.Equals(oTPOthers.ID))
                            {
                                // Groups numbered above 0 truncate at distance 0; group 0 and any
                                // negative group use the Gap setting.
                                if (oTG.Number > 0)
                                {
                                    SetTruncationInfo(oTPThis, oTPOthers, 0d, ref alWidthPrimes, IgnoreIfIntersectBoth, TruncateClosestPoint);
                                }
                                else
                                {
                                    SetTruncationInfo(oTPThis, oTPOthers, m_dGap, ref alWidthPrimes, IgnoreIfIntersectBoth, TruncateClosestPoint);
                                }
                            }
                        }
                    }
                }

                // if group 0 is in pair, they should be left alone
                foreach (TruncationGroup oTGThis in m_alGroupList)
                {
                    // Across groups, every piece meets every piece of each other group with fixed
                    // flags (do not ignore double intersections, truncate at the closest point);
                    // the distance depends on the first piece's own Group.
                    foreach (TruncationGroup oTGOthers in m_alGroupList)
                    {
                        if (oTGThis.Number != oTGOthers.Number)
                        {
                            foreach (TruncationPiece oTPThis in oTGThis.Pieces)
                            {
                                foreach (TruncationPiece oTPOthers in oTGOthers.Pieces)
                                {
                                    if (oTPThis.Group > 0)
                                    {
                                        SetTruncationInfo(oTPThis, oTPOthers, 0d, ref alWidthPrimes, false, true);
                                    }
                                    else
                                    {
                                        SetTruncationInfo(oTPThis, oTPOthers, m_dGap, ref alWidthPrimes, false, true);
                                    }
                                }
                            }
                        }
                    }
                }

            }
            else
            {
                // Without groups, every ordered pair of distinct pieces is intersected at distance
                // 0 with the caller's flags.
                foreach (TruncationPiece oTP1 in m_alPieceList)
                {
                    foreach (TruncationPiece oTP2 in m_alPieceList)
                    {
                        Guid g = oTP1.ID;
                        if (!g.Equals(oTP2.ID))
                        {
                            SetTruncationInfo(oTP1, oTP2, 0d, ref alWidthPrimes, IgnoreIfIntersectBoth, TruncateClosestPoint);
                        }
                    }
                }
            }

            if (SetDistance)
            {
                // The other truncation is known to be non-null with pieces here, because
                // SetWidthAndDistance returns early otherwise.
                foreach (TruncationPiece oTP1 in m_alPieceList)
                {
                    foreach (TruncationPiece oTP2 in oT.PieceList)
                    {
                        SetTruncationInfo(oTP1, oTP2, Distance, ref alWidthPrimes, false, true);
                    }
                }
            }

            foreach (TruncationPiece oTP in m_alPieceList)
            {
                // Truncation runs only after every pair has passed through SetTruncationInfo, so
                // each piece can apply all the intersections recorded for it.
                oTP.Truncate();
            }

            // AdjustPairs and ModifyCoupling are hooks for derived classes, empty in this class;
            // AdjustPairs sees the truncated pairs before any couples exist.
            AdjustPairs();

            // if both ends are not closed, such as only one truncation channel, or upper truncations, no coupling is necessary
            if (this.Remove == RemovePair.None)
            {
                AddCouples();
            }
            ModifyCoupling();
        }

        /// <summary>
        /// Hook run after every piece has been truncated and before couples are added; the base
        /// does nothing.
        /// </summary>
        protected virtual void AdjustPairs()
        {
        }

        /// <summary>
        /// Hook run after the width layer is rebuilt and before pair generation, a place to change
        /// piece grouping; the base does nothing.
        /// </summary>
        protected virtual void PiecesGrouping()
        {
        }

        /// <summary>
        /// Hook run after the new reference point reaches the pieces and before the width layer is
        /// rebuilt; the base does nothing.
        /// </summary>
        protected virtual void ModifyPieces()
        {
        }

        /// <summary>
        /// Hook run last in GeneratePairs, whether or not AddCouples ran; the base does nothing.
        /// </summary>
        protected virtual void ModifyCoupling()
        {
        }

        private void AddToDrawings(ref LayerContainer lcWidthLayer)
        {
            ArrayList alWidthPrimes = lcWidthLayer.oPrimes;

            int i = 0;
            foreach (TruncationPiece oTP in m_alPieceList)
            {
                i++;
                if (oTP.Remove == RemovePair.None)
                {
                    // A piece that removes nothing contributes its whole pair list; otherwise only
                    // the prime PickPair chooses is drawn.
                    alWidthPrimes.AddRange(oTP.Pair.ToArray());
                }
                else
                {
                    int intPick = oTP.PickPair(TruncationPiece.PickType.Remove);
                    alWidthPrimes.Add(oTP.Pair[intPick]);
                }
            }

            // Couples are added in a second loop, so they follow all pair primes in the layer's
            // list.
            foreach (TruncationPiece oTP in m_alPieceList)
            {
                alWidthPrimes.AddRange(oTP.Couple.ToArray());
            }
            // The layer's colour is set from its primes after all of them have been added.
            SGFunctions.SetLCColorFromPrime(lcWidthLayer);
        }

        /// <summary>
        /// Set the truncation to have a certain width
        /// </summary>
        /// <param name="UsePassedWidth">Whether to use the passed width</param>
        /// <param name="Width">The width to set</param>
        /// <returns>The truncation drawings</returns>
        private LayerContainer SetWidthAndDistance(bool UseGroup, bool SetDistance, Truncation oT, float Distance, bool UsePassedWidth, float Width, bool IgnoreIfIntersectBoth, bool TruncateClosestPoint)
        {
            // two checks for whether to perform this task
            if (SetDistance)
            {
                // SetDistance without another truncation, or with one that has no pieces, returns
                // null before anything is changed, so the container keeps its current layers.
                if (oT == null || oT.PieceList.Count <= 0)
                {
                    return null;
                }
            }

            PointF fReference = PointF.Empty;
            // Needs a container with layer 0; the reference point is recalculated from it on every
            // call.
            LayerContainer oLCOuter = (LayerContainer)this.PC.oLayers[0];
            fReference = CalculateReferencePoint(oLCOuter);
            // The setter passes the new point to every piece before ModifyPieces and pair
            // generation use it.
            ReferencePoint = fReference;
            ModifyPieces();
            LayerContainer oLCWidth = SetWidthLayer(Width, UsePassedWidth);
            ArrayList alWidthPrimes = oLCWidth.oPrimes;

            PiecesGrouping();
            GeneratePairs(oT, SetDistance, Distance, UseGroup, ref alWidthPrimes, IgnoreIfIntersectBoth, TruncateClosestPoint);

            // Layers whose name contains CAMING in any casing, such as "Caming width", are drawn
            // straight from the pieces' pairs and couples.
            if (oLCWidth.sLayerName.ToUpper().Contains("CAMING"))
            {
                AddToDrawings(ref oLCWidth);
            }
            else
            {
                // Other layers are redrawn from the outline instead: layer 0's primes are
                // corrected, sorted, simplified and offset by Width, using fixed numeric
                // arguments.
                ADrawItems[] arrInput = SGFunctions.GetPrimes(oLCOuter);

                foreach (ADrawItems oPrime in arrInput)
                {
                    SGFunctions.CorrectZALDETIAPrimeErrors(oPrime, 0.01, 0.00001);
                }

                ADrawItems[] arrSortedPrimes = SGFunctions.GetSortedPrimes(arrInput, 0.01, 0.00001, null, null);
                ADrawItems[] arrSimplifiedPrimes = SGFunctions.GetSimplifiedPrimes(arrSortedPrimes, 0.01, 0.00001);
                ADrawItems[] arrOffsettedPrimes = SGFunctions.GetOffsettedPrimes(arrSimplifiedPrimes, Width, 0.01, 0.00001, null, null);

                // If simplification or offsetting yields nothing, the pieces' own pairs and
                // couples are drawn instead.
                if (arrSimplifiedPrimes.Length != 0 && arrOffsettedPrimes.Length != 0)
                {
                    foreach (ADrawItems oPrime in arrOffsettedPrimes)
                    {
                        oLCWidth.AddPrime(SGFunctions.GetNormallizedPrime(oPrime));
                    }
                    // Closing both ends joins the outline and the offset with end primes, and the
                    // first prime of layer 0 is passed along; without it, mitered detail primes
                    // are added instead.
                    if (CloseBothEnds)
                    {
                        ADrawItems[] arrResult = SGFunctions.GetPiecePrimes(arrSimplifiedPrimes, arrOffsettedPrimes, oLCOuter.oPrimes[0] as ADrawItems, 0.01, 0.00001);
                        foreach (ADrawItems oPrime in arrResult)
                        {
                            oLCWidth.AddPrime(SGFunctions.GetNormallizedPrime(oPrime));
                        }
                    }
                    else
                    {
                        ADrawItems[] arrDetails = SGFunctions.GetMiteredDetailPrimes(arrSimplifiedPrimes, arrOffsettedPrimes, oLCOuter.oPrimes[0] as ADrawItems);
                        foreach (ADrawItems oPrime in arrDetails)
                        {
                            oLCWidth.AddPrime(SGFunctions.GetNormallizedPrime(oPrime));
                        }
                    }
                }
                else
                {
                    AddToDrawings(ref oLCWidth);
                }
            }

            // The returned layer is already part of the container, added in SetWidthLayer.
            return oLCWidth;
        }

        private PointF CalculateReferencePoint(LayerContainer oLC)
        {
            PointF oReferencePoint;
            bool bNoArc = true;
            float fX = 0f, fY = 0f;
            // Only a layer of exactly three primes is treated as a possible triangle; any arc
            // among them, or any other prime count, falls back to the bounding-box centre.
            if (oLC.oPrimes.Count == 3)
            {
                foreach (ADrawItems p in oLC.oPrimes)
                {
                    if (p is DrawArc)
                    {
                        bNoArc = false;
                        break;
                    }
                    else if (p is DrawLine)
                    {
                        fX = fX + p.X1 + p.X2;
                        fY = fY + p.Y1 + p.Y2;
                    }
                }
            }
            else
            {
                bNoArc = false;
            }
            if (bNoArc)
            {
                // Each vertex of a closed triangle appears in two lines, so dividing the six
                // endpoint sums by 6 gives the centroid; for (0,0)-(3,0), (3,0)-(0,3) and
                // (0,3)-(0,0) the sums are 6 and 6, giving (1,1).
                oReferencePoint = new PointF(fX / 6, fY / 6);
            }
            else
            {
                // Relies on Limits already being current; they are not recalculated here.
                oReferencePoint = new PointF(oLC.Limits.X + oLC.Limits.Width / 2, oLC.Limits.Y + oLC.Limits.Height / 2);
            }
            return oReferencePoint;
        }

        /// <summary>
        /// Set the id of truncation
        /// </summary>
        /// <param name="LayerName">The name of layer to be set</param>
        /// <returns>Id outlines</returns>
        public LayerContainer SetID(string LayerName)
        {
            LayerContainer oLC = new LayerContainer();
            oLC.sLayerName = LayerName;
            // One counter numbers both the single pieces and then the groups; three ungrouped
            // pieces get 1 to 3 and the first group above 0 gets 4.
            int i = 1;
            foreach (TruncationPiece oT in m_alPieceList)
            {
                // Only pieces in group 0 or below get a label each; pieces in numbered groups
                // share one label per group, made in the loop below.
                if (oT.Group <= 0)
                {
                    RectangleF r = new RectangleF(0f, 0f, 0f, 0f);
                    Color c = Color.Red;
                    object oOrigin;
                    // GetOrigin returns the origin prime's type name, which decides how to read
                    // its colour.
                    string s = oT.GetOrigin(out oOrigin);

                    if (oOrigin != null)
                    {
                        bool bFoundOrigin = false;
                        if (s.EndsWith("DrawArc"))
                        {
                            r = ((DrawArc)oOrigin).GetThisPrimeRect();
                            c = ((DrawArc)oOrigin).LineColor;
                            bFoundOrigin = true;
                        }
                        if (s.EndsWith("DrawLine"))
                        {
                            r = ((DrawLine)oOrigin).GetThisPrimeRect();
                            c = ((DrawLine)oOrigin).LineColor;
                            bFoundOrigin = true;
                        }

                        if (bFoundOrigin)
                        {
                            // A piece's label sits at the scan-based centre of its pair primes,
                            // while a group's label further down uses the group's origin primes.
                            PointF p = GetCenterPoint(oT.Pair);

                            DrawText s1 = new DrawText();
                            FontFamily family = new FontFamily(System.Drawing.Text.GenericFontFamilies.Monospace);
                            s1.Face = family.ToString();
                            s1.Style = 0;
                            s1.X1 = p.X;
                            s1.Y1 = p.Y;
                            // The label text is the counter's current value, which is then
                            // incremented.
                            s1.TextToDraw = "" + i++;
                            s1.Angle = 0;
                            s1.RotateAtCorner = true;
                            s1.Size = .12f;
                            s1.FontColor = c;
                            s1.ScaleSize = true;
                            // Shifting by half the text box puts the label's centre on the
                            // computed point.
                            s1.X1 -= s1.GetThisPrimeRect().Width / 2;
                            s1.Y1 -= s1.GetThisPrimeRect().Height / 2;

                            oLC.AddPrime(s1);
                        }
                    }
               }
            }

            foreach (TruncationGroup oTG in m_alGroupList)
            {
                // Each group numbered above 0 gets one label; its colour comes from the first
                // member whose origin is a line or an arc.
                if (oTG.Number > 0)
                {
                    RectangleF r = new RectangleF(0f, 0f, 0f, 0f);
                    Color c = Color.Red;
                    object oOrigin;
                    bool bFirst = true;
                    ArrayList alWorkingPrimes = new ArrayList();
                    foreach (TruncationPiece oT in oTG.Pieces)
                    {
                        string s = oT.GetOrigin(out oOrigin);
                        alWorkingPrimes.Add(oOrigin);
                        if (s.EndsWith("DrawArc"))
                        {
                            if (bFirst)
                            {
                                r = ((DrawArc)oOrigin).GetThisPrimeRect();
                                c = ((DrawArc)oOrigin).LineColor;
                                bFirst = false;
                            }
                            else
                            {
                                r = RectangleF.Union(r, ((DrawArc)oOrigin).GetThisPrimeBounds());
                            }
                        }
                        if (s.EndsWith("DrawLine"))
                        {
                            if (bFirst)
                            {
                                r = ((DrawLine)oOrigin).GetThisPrimeRect();
                                c = ((DrawLine)oOrigin).LineColor;
                                bFirst = false;
                            }
                            else
                            {
                                r = RectangleF.Union(r, ((DrawLine)oOrigin).GetThisPrimeRect());
                            }
                        }
                    }

                    PointF p = GetCenterPoint(alWorkingPrimes);

                    DrawText s1 = new DrawText();
                    FontFamily family = new FontFamily(System.Drawing.Text.GenericFontFamilies.Monospace);
                    s1.Face = family.ToString();
                    s1.Style = 0;
                    s1.X1 = p.X;
                    s1.Y1 = p.Y;
                    s1.TextToDraw = "" + i++;
                    s1.Angle = 0;
                    s1.RotateAtCorner = true;
                    s1.Size = .12f;
                    s1.FontColor = c;
                    s1.ScaleSize = true;
                    s1.X1 -= s1.GetThisPrimeRect().Width / 2;
                    s1.Y1 -= s1.GetThisPrimeRect().Height / 2;

                    oLC.AddPrime(s1);
                 }
            }

            SGFunctions.SetLCColorFromPrime(oLC);
            // The label layer is appended on every call, so repeated calls add more label layers
            // to the container.
            m_oPC.AddLayer(oLC);
            return oLC;
        }

        /// <summary>
        /// Group all individual pieces within a truncation object if they are connected with each other by external primes.
        /// </summary>
        protected void GroupPieces()
        {
            // Groups are rebuilt from scratch in the order their numbers first appear; pieces with
            // groups 0, 2, 0, 1 give group 0 with the first and third pieces, then groups 2 and 1.
            m_alGroupList.Clear();
            ArrayList alExistGroups = new ArrayList();
            foreach (TruncationPiece oTP in m_alPieceList)
            {
                // ArrayList.Contains compares the boxed group numbers with Equals, so the match is
                // by value.
                if (!alExistGroups.Contains(oTP.Group))
                {
                    alExistGroups.Add(oTP.Group);
                    m_alGroupList.Add(new TruncationGroup(oTP.Group));
                }
                foreach (TruncationGroup oTG in this.m_alGroupList)
                {
                    if (oTG.Number == oTP.Group)
                    {
                        oTG.Pieces.Add(oTP);
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// add couples via rendercontrol methods
        /// </summary>
        protected void AddCouples()
        {
            // Nothing is coupled when there are no groups, so each piece's existing Couple list is
            // left as it is.
            if (m_alGroupList.Count <= 0)
            {
                return;
            }

            // top truncation so two ends are open ended.
            if (m_bClosedEnds) // for caming                
            {
                // Finds the first group numbered 0; its pieces are coupled with 0 and are not
                // cleared first, while every other group goes through the neighbour test.
                TruncationGroup oTG0 = null;
                int iExceptGroup = -1;
                // group 0 is for open ends.
                for (int i = 0; i < m_alGroupList.Count; i++)
                {
                    TruncationGroup oTG = (TruncationGroup)m_alGroupList[i];
                    if (oTG.Number == 0)
                    {
                        oTG0 = oTG;
                        iExceptGroup = i;
                        break;
                    }
                }
                // if group 0 is in pair, they should be left alone                
                if (oTG0 != null)
                {
                    foreach (TruncationPiece oTP in oTG0.Pieces)
                    {
                        oTP.AddCouples(0);
                    }
                }

                // group from 1 to the last are glass groups.
                for (int i = 0; i < m_alGroupList.Count; i++)
                {
                    if (i != iExceptGroup)
                    {
                        foreach (TruncationPiece oTP in ((TruncationGroup)m_alGroupList[i]).Pieces)
                        {
                            // Couples are cleared before being recomputed, so repeated width runs
                            // do not stack them.
                            oTP.Couple.Clear();
                            int iNeighborEnd;
                            HasNeighbor(oTP, true, out iNeighborEnd);
                            // A neighbour at end 1 or 2 puts the couple on the other end (3 - 1 =
                            // 2, 3 - 2 = 1); both ends joined (3) adds nothing; -1, left when no
                            // neighbour is found, couples with 0; any other value adds nothing.
                            if (iNeighborEnd > 0 && iNeighborEnd != 3)
                            {
                                oTP.AddCouples(3 - iNeighborEnd);
                            }
                            else if (iNeighborEnd == -1)
                            {
                                oTP.AddCouples(0);
                            }
                        }
                    }
                }
            }
            else // for member (top or bottom)
            {
                // Without closed ends, every group, group 0 included, gets the same
                // neighbour-based coupling.
                for (int i = 0; i < m_alGroupList.Count; i++)
                {
                    foreach (TruncationPiece oTP in ((TruncationGroup)m_alGroupList[i]).Pieces)
                    {
                        oTP.Couple.Clear();
                        int iNeighborEnd;
                        HasNeighbor(oTP, true, out iNeighborEnd);
                        if (iNeighborEnd > 0 && iNeighborEnd != 3)
                        {
                            oTP.AddCouples(3 - iNeighborEnd);
                        }
                        else if (iNeighborEnd == -1)
                        {
                            oTP.AddCouples(0);
                        }
                    }
                }
            }
        }

        private bool HasNeighbor(TruncationPiece Piece, bool WithinItsGroup, out int NeighborEnd)
        {
            bool bRet = false;
            // -1 means no neighbour; 1 and 2 are end codes passed on from IsNeighbor, and 3 marks
            // neighbours at both ends.
            NeighborEnd = -1;
            if (WithinItsGroup)
            {
                TruncationGroup oTGTmp = null;
                foreach (TruncationGroup oTG in m_alGroupList)
                {
                    if (oTG.Number == Piece.Group)
                    {
                        oTGTmp = oTG;
                        break;
                    }
                }
                if (oTGTmp != null)
                {
                    foreach (TruncationPiece oTP in oTGTmp.Pieces)
                    {
                        if (!Piece.ID.Equals(oTP.ID))
                        {
                            int iTmpEnd;
                            if (IsNeighbor(Piece, oTP, out iTmpEnd))
                            {
                                bRet = true;
                                // Neighbours reported at end 1 and at end 2 combine into 3 and
                                // stop the search; otherwise each new neighbour's end replaces the
                                // previous one.
                                if ((NeighborEnd == 1 && iTmpEnd == 2) || (NeighborEnd == 2 && iTmpEnd == 1))
                                {
                                    NeighborEnd = 3;
                                    break;
                                }
                                else
                                {
                                    NeighborEnd = iTmpEnd;
                                }
                            }
                        }
                    }
                }
            }
            else
            {
                // This branch keeps scanning after reaching 3, so a later neighbour's end can
                // replace it; AddCouples only calls the in-group branch.
                foreach (TruncationPiece oTP in m_alPieceList)
                {
                    if (!Piece.ID.Equals(oTP.ID))
                    {
                        int iTmpEnd;
                        if (IsNeighbor(Piece, oTP, out iTmpEnd))
                        {
                            if ((NeighborEnd == 1 && iTmpEnd == 2) || (NeighborEnd == 2 && iTmpEnd == 1))
                            {
                                NeighborEnd = 3;
                            }
                            else
                            {
                                NeighborEnd = iTmpEnd;
                            }
                            bRet = true;
                        }
                    }
                }
            }
            return bRet;
        }

        private bool IsNeighbor(TruncationPiece pSelf, TruncationPiece pFriend, out int NeighborEnd)
        {
            bool bIsNeighbor = false;
            NeighborEnd = -1;
            // Two pieces are neighbours when any prime in one pair comes closer than the current
            // width to any prime in the other; the end code comes from the first such match.
            foreach (object oSelf in pSelf.Pair)
            {
                foreach (object oFriend in pFriend.Pair)
                {
                    // The out value is written by every GetClosestDistance call, so when no match
                    // is found it holds the last call's result; HasNeighbor reads it only when
                    // this method returns true.
                    if (PrimeHelper.GetClosestDistance(oSelf, oFriend, out NeighborEnd) < m_fWidth)
                    {
                        bIsNeighbor = true;
                        break;
                    }
                }
                if (bIsNeighbor)
                {
                    break;
                }
            }
            return bIsNeighbor;
        }

        protected virtual object SetTruncationInfo(TruncationPiece cpSelf, TruncationPiece cpFriend, double distance, ref ArrayList curPrimes2, bool IgnoreIfIntersectBoth, bool TruncateClosestPoint)
        {
            // ignore those which have no pair.
            if (cpSelf.Pair.Count <= 0 || cpFriend.Pair.Count <= 0)
            {
                // Pieces with an empty pair are skipped; every path in this method returns null.
                return null;
            }

            if (m_sTag.Equals("GenerateGlass"))
            {
                PointF iPoint1P = new PointF(0f, 0f);
                PointF iPoint2P = new PointF(0, 0);
                PointF cPoint1P = new PointF(0, 0);
                PointF cPoint2P = new PointF(0, 0);
                PointF referencePoint = new PointF(0, 0);
                float d1P = 0f;
                float d2P = 0f;
                IntersectPoint iRet = IntersectPoint.None;
                IntersectPoint iRet2 = IntersectPoint.None;
                int found = 0;

                int i;
                // Both branches index pair entries 0 and 1 directly, so they need two pair primes
                // on each piece.
                for (i = 0; i < 2; i++)
                {
                    object oOriginPrime;
                    cpFriend.GetOrigin(out oOriginPrime);
                    // The switch tests the full runtime type name of the chord; types other than
                    // the line and arc primes fall to the empty default case.
                    string s = cpSelf.Pair[i].GetType().ToString();
                    object oChord = cpSelf.Pair[i];
                    // TInfo is cloned once per chord, so the arc angles read below are the values
                    // from before this call's own updates.
                    TruncationInfo ti = cpSelf.TInfo.Clone();
                    for (int k = 0; k < 2; k++)
                    {
                        // they must intersect for this part.
                        iRet = PrimeHelper.DoTheyIntersect(oChord, cpFriend.Pair[k], out iPoint1P, out iPoint2P, out d1P, 0.008f);
                        PointF curPoint = PointF.Empty;
                        PointF curPoint2 = PointF.Empty;
                        bool both = false;
                        switch (s)
                        {
                            case "DorroTo.RenderControl.Primes.DrawLine":
                                // The intersection result picks one point or two; None makes
                                // continue move on to the friend's next pair prime, because
                                // continue inside a switch applies to the enclosing for loop.
                                if (iRet == IntersectPoint.OnOne)
                                {
                                    curPoint = iPoint1P;
                                }
                                else if (iRet == IntersectPoint.OnTwo)
                                {
                                    curPoint = iPoint2P;
                                }
                                else if (iRet == IntersectPoint.OnBoth)
                                {
                                    curPoint = iPoint1P;
                                    curPoint2 = iPoint2P;
                                    both = true;
                                }
                                else
                                {
                                    continue;
                                }

                                // if everything points or end point was used, truncation should use external end
                                if (!both && GetPointOnPiece(oChord, cpFriend, out found, out referencePoint))
                                {
                                    cpSelf.SetTruncationInfo(i, found, curPoint, d1P, distance);
                                }
                                else
                                {
                                    if (TruncateClosestPoint)
                                    {
                                        PrimeHelper.FindClosestEnd(oChord, curPoint, out referencePoint, out found);
                                        cpSelf.SetTruncationInfo(i, found, curPoint, d1P, distance);
                                        if (both)
                                        {
                                            PrimeHelper.FindClosestEnd(oChord, curPoint2, out referencePoint, out found);
                                            cpSelf.SetTruncationInfo(i, found, curPoint2, d1P, distance);
                                        }
                                    }
                                }

                                break;
                            case "DorroTo.RenderControl.Primes.DrawArc":
                                if (iRet == IntersectPoint.OnOne)
                                {
                                    curPoint = iPoint1P;
                                }
                                else if (iRet == IntersectPoint.OnTwo)
                                {
                                    curPoint = iPoint2P;
                                }
                                else if (iRet == IntersectPoint.OnBoth)
                                {
                                    curPoint = iPoint1P;
                                    curPoint2 = iPoint2P;
                                    both = true;
                                }
                                else
                                {
                                    continue;
                                }

                                // For arcs, a second intersection with the friend's origin prime
                                // decides which arc end gets truncated.
                                iRet2 = PrimeHelper.DoTheyIntersect(oChord, oOriginPrime, out cPoint1P, out cPoint2P, out d2P, 0.008f);
                                // One crossing with the origin truncates the arc end nearest that
                                // crossing, at the pair intersection point, through the arc form
                                // of SetTruncationInfo.
                                if (iRet2 == IntersectPoint.OnOne)
                                {
                                    // intersection was too tiny, clean it up.
                                    PrimeHelper.FindClosestEnd(oChord, cPoint1P, out referencePoint, out found);
                                    cpSelf.SetTruncationInfo(true, i, found, curPoint, d1P, distance);
                                }
                                else if (iRet2 == IntersectPoint.OnTwo)
                                {
                                    PrimeHelper.FindClosestEnd(oChord, cPoint2P, out referencePoint, out found);
                                    cpSelf.SetTruncationInfo(true, i, found, curPoint, d1P, distance);
                                }
                                else if (iRet2 == IntersectPoint.OnBoth)
                                {
                                    float start;
                                    float end;

                                    if (i == 0)
                                    {
                                        start = ti.Arc1StartAngle;
                                        end = ti.Arc1EndAngle;
                                    }
                                    else
                                    {
                                        start = ti.Arc2StartAngle;
                                        end = ti.Arc2EndAngle;
                                    }

                                    // With two crossings, half of the start and end angle sum
                                    // splits the angle range; for start 10 and end 80, total is 90
                                    // and half is 45.
                                    float total = start + end;
                                    float half = total / 2;
                                    
                                    PrimeHelper.FindClosestEnd(oChord, cPoint1P, out referencePoint, out found);
                                    if (found == 0)
                                    {
                                        // A distance on the same side of half as the chosen end's
                                        // angle is kept; one on the other side is mirrored to
                                        // |total - d1P|; with the numbers above, d1P of 30 stays
                                        // 30 and 60 becomes |90 - 60| = 30.
                                        if ((start < half && d1P < half) || (start > half && d1P > half))
                                        {
                                            d2P = d1P;
                                        }
                                        else
                                        {
                                            d2P = (float)System.Math.Abs(total - d1P);
                                        }
                                    }
                                    else
                                    {
                                        if ((end < half && d1P < half)|| (end > half && d1P > half))
                                        {
                                            d2P = d1P;
                                        }
                                        else
                                        {
                                            d2P = (float)System.Math.Abs(total - d1P);
                                        }
                                    }

                                    cpSelf.SetTruncationInfo(true, i, found, curPoint, d2P, distance);

                                    PrimeHelper.FindClosestEnd(oChord, cPoint2P, out referencePoint, out found);
                                    if (found == 0)
                                    {
                                        if ((start < half && d1P < half) || (start > half && d1P > half))
                                        {
                                            d2P = d1P;
                                        }
                                        else
                                        {
                                            d2P = (float)System.Math.Abs(total - d1P);
                                        }
                                    }
                                    else
                                    {
                                        if ((end < half && d1P < half) || (end > half && d1P > half))
                                        {
                                            d2P = d1P;
                                        }
                                        else
                                        {
                                            d2P = (float)System.Math.Abs(total - d1P);
                                        }
                                    }

                                    cpSelf.SetTruncationInfo(true, i, found, curPoint2, d2P, distance);
                                }
                                else
                                {
                                    // if everything points or end point was used, truncation should use external end
                                    if (GetPointOnPiece(oChord, cpFriend, out found, out referencePoint))
                                    {
                                        cpSelf.SetTruncationInfo(i, found, curPoint, d1P, distance);
                                    }
                                    else
                                    {
                                        if (TruncateClosestPoint)
                                        {
                                            PrimeHelper.FindClosestEnd(oChord, curPoint, out referencePoint, out found);
                                            cpSelf.SetTruncationInfo(i, found, curPoint, d1P, distance);
                                        }
                                    }
                                }

                                break;
                            default:
                                break;
                        }
                    }
                }
            }
            else  // only for glazing code.
            {
                // Both chords of this piece are intersected with both chords of the friend using
                // m_fTolerance; recIP, pPoints and pfD are indexed [own chord, friend chord].
                IntersectPoint[,] recIP = new IntersectPoint[2, 2];
                PointF[,,] pPoints = new PointF[2, 2, 2];
                float[,] pfD = new float[2, 2];
                bool[] bIP = new bool[2];
                bool bIPoint = false;
                for (int i = 0; i < 2; i++)
                {
                    object oChord = cpSelf.Pair[i];
                    for (int j = 0; j < 2; j++)
                    {
                        recIP[i, j] = PrimeHelper.DoTheyIntersect(oChord, cpFriend.Pair[j], out pPoints[i, j, 0], out pPoints[i, j, 1], out pfD[i, j], m_fTolerance);
                    }

                    bIP[i] = recIP[i, 0] > IntersectPoint.OnTwo || recIP[i, 1] > IntersectPoint.OnTwo ? false : true;
                    // bIPoint is set when one chord's results against both friend chords are at or
                    // below OnTwo in the enum's order; a caming friend then records nothing.
                    if (recIP[i, 0] <= IntersectPoint.OnTwo && recIP[i, 1] <= IntersectPoint.OnTwo)
                    {
                        bIPoint = true;
                    }
                }

                if (bIPoint)
                {
                    if (cpFriend.ParentType.Equals(TruncationPiece.ParentTypes.Caming))
                    {
                        return null;
                    }
                }

                int[,] iChangedPair = new int[2, 4];
                bool bFoundOne = false;
                for (int i = 0; i < 2; i++)
                {
                    for (int j = 0; j < 2; j++)
                    {
                        int k = 0;
                        bool bSet = false;
                        // Only an exact OnOne or OnTwo result counts as found here; with none of
                        // them, nothing is recorded.
                        if (recIP[i, j].Equals(IntersectPoint.OnOne))
                        {
                            k = 0;
                            bSet = true;
                        }
                        if (recIP[i, j].Equals(IntersectPoint.OnTwo))
                        {
                            k = 1;
                            bSet = true;
                        }
                        if (bSet)
                        {
                            iChangedPair[i, 0] = 1;
                            iChangedPair[i, 1] = i;
                            iChangedPair[i, 2] = j;
                            iChangedPair[i, 3] = k;
                            bFoundOne = true;
                        }
                    }
                }

                if (bFoundOne == false)
                {
                    return null;
                }

                // having found everything, truncate it now.
                object oOriginPrime;
                // The friend's origin is fetched before recording begins; recording then covers
                // every combination at or below OnTwo.
                cpFriend.GetOrigin(out oOriginPrime);
                PointF n = new PointF(0f, 0f);
                int whichPoint = 0;
                PointF rP = new PointF(0f, 0f);
                bool[] bAllDone = new bool[2];
                for (int i = 0; i < 2; i++)
                {
                    for (int j = 0; j < 2; j++)
                    {
                        if (recIP[i, j] <= IntersectPoint.OnTwo)
                        {
                            // for lines it's easy - point1 and point2
                            if (cpSelf.Pair[i] is DrawLine)
                            {
                                // The enum's integer value selects which of the two intersection
                                // points to use; for lines, the chord end nearest that point is
                                // truncated.
                                PrimeHelper.FindClosestEnd(cpSelf.Pair[i], pPoints[i, j, (int)recIP[i, j]], out rP, out whichPoint);
                                cpSelf.SetTruncationInfo(i, whichPoint, pPoints[i, j, (int)recIP[i, j]], pfD[i, j], distance);
                            }
                            // for arcs it's complicated...
                            else if (cpSelf.Pair[i] is DrawArc)
                            {
                                // For arcs, whichPoint comes from GetPointOnPiece, which leaves it
                                // at 0 whenever no end of the arc lies inside the friend's band.
                                if (GetPointOnPiece(cpSelf.Pair[i], cpFriend, out whichPoint, out n))
                                {
                                    cpSelf.SetTruncationInfo(false, true, i, whichPoint, pPoints[i, j, (int)recIP[i, j]], pfD[i, j], distance);
                                }
                                else
                                {
                                    cpSelf.SetTruncationInfo(false, true, i, whichPoint, pPoints[i, j, (int)recIP[i, j]], pfD[i, j], distance);
                                }
                            }
                            iChangedPair[i, 0] = 2;
                            iChangedPair[i, 1] = i;
                            iChangedPair[i, 2] = j;
                            iChangedPair[i, 3] = (int)recIP[i, j];
                            bAllDone[i] = true;
                        }
                    }
                }
            }
            return null;
        }

        protected bool GetPointOnPiece(object oPrime, TruncationPiece cpFriend, out int whichPoint, out PointF oPoint)
        {
            // These defaults are what every false return hands back.
            whichPoint = 0;
            oPoint = new PointF(0f, 0f);

            // Without a render control the test cannot map units to pixels, so it reports no
            // point.
            if (m_oRD != null)
            {
                m_oRP = m_oRD.RenderControlParams;
            }
            else
            {
                return false;
            }

            if (m_oRP == null)
            {
                m_oRP = new RenderParams(10f, 10f, 10f, 400, new PointF(0f, 0f), false, false, true);
            }
            // The friend's two pair primes are turned into a GraphicsPath in pixel space so that
            // IsVisible can test whether a point falls between them.
            ArrayList curCouple = cpFriend.Pair;
            GraphicsPath oGP = new GraphicsPath();
            for (int k = 0; k <= 1; k++)
            {


                if (curCouple[k] is DrawLine)
                {
                    DrawLine a = (DrawLine)curCouple[k];
                    // Units become pixels by scaling and adding the side margin; y is flipped
                    // against the canvas height and the top margin removed; the origin offset is
                    // subtracted in x and added in y.
                    float ax = a.X1 * m_oRP.PixelsPerUnitOfMeasurment + m_oRP.MarginPixelsSide;
                    float ay = new PrimeHelper().ReturnCorrectYPos((float)(a.Y1 * m_oRP.PixelsPerUnitOfMeasurment), m_oRP.TotalCanvasHeight) - m_oRP.MarginPixelsTop;

                    float bx = a.X2 * m_oRP.PixelsPerUnitOfMeasurment + m_oRP.MarginPixelsSide;
                    float by = new PrimeHelper().ReturnCorrectYPos((float)(a.Y2 * m_oRP.PixelsPerUnitOfMeasurment), m_oRP.TotalCanvasHeight) - m_oRP.MarginPixelsTop;
                    float tmpOX = m_oRP.Origin.X * m_oRP.PixelsPerUnitOfMeasurment;
                    float tmpOY = m_oRP.Origin.Y * m_oRP.PixelsPerUnitOfMeasurment;

                    if (k == 0)
                    {
                        oGP.AddLine(ax - tmpOX, ay + tmpOY, bx - tmpOX, by + tmpOY);
                    }
                    if (k == 1)
                    {
                        // The second line is added in reverse, so the figure runs along the first
                        // prime and back along the second, enclosing the band between them;
                        // IsVisible treats the open figure as closed.
                        oGP.AddLine(bx - tmpOX, by + tmpOY, ax - tmpOX, ay + tmpOY);
                    }
                }

                if (curCouple[k] is DrawArc)
                {
                    DrawArc a = (DrawArc)curCouple[k];

                    // the start point doesn't match the vertices. Use the corner point instead.
                    float ry = a.Height * m_oRP.PixelsPerUnitOfMeasurment;

                    // Arcs are placed from their corner point, with the height subtracted after
                    // the y flip, and added as pie slices.
                    float cx = a.CornerX * m_oRP.PixelsPerUnitOfMeasurment + m_oRP.MarginPixelsSide;
                    float cy = new PrimeHelper().ReturnCorrectYPos(a.CornerY * m_oRP.PixelsPerUnitOfMeasurment, m_oRP.TotalCanvasHeight) - ry - m_oRP.MarginPixelsTop;
                    float tmpOX = m_oRP.Origin.X * m_oRP.PixelsPerUnitOfMeasurment;
                    float tmpOY = m_oRP.Origin.Y * m_oRP.PixelsPerUnitOfMeasurment;
                    try
                    {
                        oGP.AddPie((float)(cx - tmpOX), (float)(cy + tmpOY), (float)Math.Abs(a.Height * m_oRP.PixelsPerUnitOfMeasurment), (float)Math.Abs(a.Width * m_oRP.PixelsPerUnitOfMeasurment), (float)a.StartAngle, (float)a.EndAngle);
                    }
                    catch
                    {
                        // there are too many ways arcs can be set which cause odd results;
                        // arcs that can't be added to the path are ignored.
                    }
                }
            }

            // The chord's own endpoints are mapped with the same scale, margins and y flip before
            // being tested against the path.
            float fX1 = 0f, fY1 = 0f, fX2 = 0f, fY2 = 0f;
            if (oPrime is DrawLine)
            {
                DrawLine oDLine = (DrawLine)oPrime;
                fX1 = oDLine.X1;
                fY1 = oDLine.Y1;
                fX2 = oDLine.X2;
                fY2 = oDLine.Y2;
            }
            else if (oPrime is DrawArc)
            {
                DrawArc oDArc = (DrawArc)oPrime;
                fX1 = oDArc.X1;
                fY1 = oDArc.Y1;
                fX2 = oDArc.X2;
                fY2 = oDArc.Y2;
            }

            PointF p = new System.Drawing.PointF(0f, 0f);
            for (int k = 0; k < 2; k++)
            {

                if (k == 0)
                {
                    p = new System.Drawing.PointF(fX1 * m_oRP.PixelsPerUnitOfMeasurment + m_oRP.MarginPixelsSide, new PrimeHelper().ReturnCorrectYPos(fY1 * m_oRP.PixelsPerUnitOfMeasurment, m_oRP.TotalCanvasHeight) - m_oRP.MarginPixelsTop);
                }
                if (k == 1)
                {
                    p = new System.Drawing.PointF(fX2 * m_oRP.PixelsPerUnitOfMeasurment + m_oRP.MarginPixelsSide, new PrimeHelper().ReturnCorrectYPos(fY2 * m_oRP.PixelsPerUnitOfMeasurment, m_oRP.TotalCanvasHeight) - m_oRP.MarginPixelsTop);
                }

                try
                {
                    // The first end found inside the path wins: the first end gives whichPoint 0
                    // and the second gives 1, and the point is returned in unit coordinates.
                    if (oGP.IsVisible(p))
                    {
                        if (k == 0)
                        {
                            oPoint = new PointF(fX1, fY1);
                            whichPoint = 0;
                        }
                        if (k == 1)
                        {
                            oPoint = new PointF(fX2, fY2);
                            whichPoint = 1;
                        }
                        return true;
                    }
                }
                catch
                {
                    // path works only with certain shapes and could throw errors of not specifical type
                    return false;
                }
            }
            return false;
        }

        public void DivideOriginToSegments(double MinSegmentLength)
        {
            // Uses a default tolerance of 0.01 and no exception list.
            DivideOriginToSegments(MinSegmentLength, 0.01f, null);
        }

        public void DivideOriginToSegments(double MinSegmentLength, float Tolerance)
        {
            DivideOriginToSegments(MinSegmentLength, Tolerance, null);
        }

        /// <param name="alExceptionPiecesID">Element that should not used for checking.
        /// For arbitrary shape entities such as stone caming which has no chance of detecting adjacent relationship using methods other than arbitrary numbers.</param>
        public void DivideOriginToSegments(double MinSegmentLength, float Tolerance, ArrayList alExceptionPiecesID)
        {
            // The number of rounds is capped at n to the fourth power of the starting piece count,
            // so 3 pieces allow at most 81 rounds even if splits keep happening.
            double nin = (double)m_alPieceList.Count * (double)m_alPieceList.Count;
            nin *= nin;
            bool bExitLoop = false;

            for (double dinx = 0; !bExitLoop && dinx <= nin; dinx++)
            {
                // Each round makes at most one split and then starts over, because the list has
                // changed under both loop indices.
                bExitLoop = true;
                bool bAnyChanged = false;

                for (int i = m_alPieceList.Count - 1; i >= 0; i--)
                {
                    // Pieces in the exception list are never split themselves, but they can still
                    // split other pieces as the cutting piece j.
                    if (alExceptionPiecesID == null || !alExceptionPiecesID.Contains(((TruncationPiece)m_alPieceList[i]).ID))
                    {
                        for (int j = m_alPieceList.Count - 1; j >= 0; j--)
                        {
                            if (i != j)
                            {
                                ArrayList alNewSegments = new ArrayList();
                                if (DivideOriginIfIntersect((TruncationPiece)m_alPieceList[i], (TruncationPiece)m_alPieceList[j], alNewSegments, MinSegmentLength, Tolerance))
                                {
                                    bExitLoop = false;
                                    // The split piece is removed and its segments are added at the
                                    // end, where the next round, scanning from the end, tests them
                                    // first.
                                    m_alPieceList.RemoveAt(i);
                                    m_alPieceList.AddRange(alNewSegments.ToArray());
                                    bAnyChanged = true;
                                    break;
                                }
                            }
                        }
                        if (bAnyChanged)
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Get center of all primes in a layer container
        /// </summary>
        /// <param name="LC">Layer container to locate</param>
        /// <returns>The location of center point</returns>
        public static PointF GetCenterPoint(LayerContainer LC)
        {
            // Uses the layer's own limits as the search window.
            RectangleF previousBox = LC.Limits;
            return GetCenterPoint(LC, previousBox.X, previousBox.X + previousBox.Width, previousBox.Y, previousBox.Y + previousBox.Height);
        }

        public static PointF GetCenterPoint(LayerContainer LC, float minX, float maxX, float minY, float maxY)
        {
            PointF oRV = PointF.Empty;
            float dY = 0f;
            float dX = 0f;
            float X1 = 0f, Y1 = 0f, X2 = 0f, Y2 = 0f;

            // The scan lines always span the layer's Limits, whatever window is passed; the window
            // only bounds where scanning starts and stops and which candidates count.
            X1 = LC.Limits.X;
            X2 = LC.Limits.X + LC.Limits.Width;
            Y1 = LC.Limits.Y + LC.Limits.Height;
            Y2 = LC.Limits.Y;
            // Scans run at 0.1 steps; epsi, twice the step, keeps candidates away from the window
            // edges.
            float inc = .1f;
            float incy = inc, incx = inc;
            float u = 0f, v = 0f;
            float ax = 0f, bx = 0f, ay = 0f, by = 0f;
            float x = 0f, y = 0f;
            float dist, sdista, sdistb;
            PointF start, end;
            Hashtable hasPoints = new Hashtable();
            bool bfirst;
            ArrayList alRetPointMinY = new ArrayList();
            ArrayList alRetPointMinX = new ArrayList();
            float epsi = inc * 2;
            for (float ui = minX; ui <= maxX; )
            {
                // Rounding to 3 decimals stops float drift in the step from breaking later
                // comparisons; 0.1 added three times can give 0.30000001, which rounds to 0.3.
                ui = (float)System.Math.Round(ui, 3);
                y = float.NaN;
                v = float.NaN;
                bfirst = true;
                for (int i = 0; i < LC.oPrimes.Count; i++)
                {
                    bool bOkDone = true;
                    if (LC.oPrimes[i] is DrawLine)
                    {
                        DrawLine aLine = (DrawLine)LC.oPrimes[i];
                        ax = (float)System.Math.Round(aLine.X1, 3);
                        bx = (float)System.Math.Round(aLine.X2, 3);
                        ay = (float)System.Math.Round(aLine.Y1, 3);
                        by = (float)System.Math.Round(aLine.Y2, 3);
                    }
                    else if (LC.oPrimes[i] is DrawArc)
                    {
                        DrawArc aArc = (DrawArc)LC.oPrimes[i];
                        RectangleF r = new PrimeHelper().GetArcBounds(aArc);
                        ax = (float)System.Math.Round(r.X, 3);
                        bx = (float)System.Math.Round(r.X + r.Width, 3);
                        ay = (float)System.Math.Round(r.Y, 3);
                        by = (float)System.Math.Round(r.Y + r.Height, 3);
                    }
                    else
                    {
                        bOkDone = false;
                    }

                    // always make sure there's a real intersection
                    if (bOkDone)
                    {
                        // A prime with horizontal extent is cut by the vertical scan line; a
                        // vertical prime contributes the centre y of Limits instead.
                        if (System.Math.Abs(ax - bx) > 0f)
                        {
                            // get intersection with vertical line at ui.
                            IntersectPoint iRet = PrimeHelper.DoTheyIntersect(new DrawLine(ui, Y2, ui, Y1, 0f, Color.Beige, 0), LC.oPrimes[i], out start, out end, out dist, .04f);
                            // reset point to intersect point
                            if (iRet == IntersectPoint.OnOne || iRet == IntersectPoint.OnTwo)
                            {
                                // When the scan line misses the prime, ay keeps the prime's own
                                // first y, or the top of an arc's bounds, so every line or arc
                                // still counts toward the range.
                                if (iRet == IntersectPoint.OnOne)
                                {
                                    ay = start.Y;
                                }
                                else if (iRet == IntersectPoint.OnTwo)
                                {
                                    ay = end.Y;
                                }
                            }
                        }
                        // or its center 
                        else
                        {
                            ay = (Y1 + Y2) / 2;
                        }

                        // set min and max for y
                        if (bfirst)
                        {
                            bfirst = false;
                            y = ay;
                            v = ay;
                        }
                        else
                        {
                            if (ay < y)
                            {
                                y = ay;
                            }
                            if (ay > v)
                            {
                                v = ay;
                            }
                        }
                    }
                }

                // keep record
                if (!float.IsNaN(y) && !float.IsNaN(v))
                {
                    // The midpoint between the lowest and highest y at this x is recorded for the
                    // averaged fallback and stored by x, rounded to 0.1, for matching later.
                    alRetPointMinY.Add((y + v) / 2);
                    u += (y + v) / 2;
                    sdista = (float)System.Math.Round(ui, 1);
                    sdistb = (float)System.Math.Round((y + v) / 2, 1);
                    // The Hashtable key is a boxed float, so lookups match only exactly equal
                    // rounded values.
                    if (hasPoints.ContainsKey(sdista))
                    {
                        ((ArrayList)hasPoints[sdista]).Add(sdistb);
                    }
                    else
                    {
                        ArrayList alDDD = new ArrayList();
                        alDDD.Add(sdistb);
                        hasPoints.Add(sdista, alDDD);
                    }
                }
                ui += incx;
            }

            ArrayList alRetPointMinX1 = new ArrayList();
            for (float uj = minY; uj < maxY; )
            {
                uj = (float)System.Math.Round(uj, 3);
                y = float.NaN;
                v = float.NaN;
                bfirst = true;
                for (int i = 0; i < LC.oPrimes.Count; i++)
                {
                    bool bDone = true;
                    if (LC.oPrimes[i] is DrawLine)
                    {
                        DrawLine aLine = (DrawLine)LC.oPrimes[i];
                        ax = (float)System.Math.Round(aLine.X1, 3);
                        bx = (float)System.Math.Round(aLine.X2, 3);
                        ay = (float)System.Math.Round(aLine.Y1, 3);
                        by = (float)System.Math.Round(aLine.Y2, 3);
                    }
                    else if (LC.oPrimes[i] is DrawArc)
                    {
                        DrawArc aArc = (DrawArc)LC.oPrimes[i];
                        RectangleF r = new PrimeHelper().GetArcBounds(aArc);
                        ax = (float)System.Math.Round(r.X, 3);
                        bx = (float)System.Math.Round(r.X + r.Width, 3);
                        ay = (float)System.Math.Round(r.Y, 3);
                        by = (float)System.Math.Round(r.Y + r.Height, 3);
                    }
                    else
                    {
                        bDone = false;
                    }
                    if (bDone)
                    {
                        if (System.Math.Abs(ay - by) > 0f)
                        {
                            // The horizontal scan mirrors the vertical one: a horizontal line at
                            // uj across Limits gives each prime's crossing x, and a horizontal
                            // prime contributes the centre x.
                            IntersectPoint iRet = PrimeHelper.DoTheyIntersect(new DrawLine(X1, uj, X2, uj, 0f, Color.Beige, 0), LC.oPrimes[i], out start, out end, out dist, .04f);
                            if (iRet == IntersectPoint.OnOne || iRet == IntersectPoint.OnTwo)
                            {
                                if (iRet == IntersectPoint.OnOne)
                                {
                                    ax = start.X;
                                }
                                else if (iRet == IntersectPoint.OnTwo)
                                {
                                    ax = end.X;
                                }
                            }
                        }
                        else
                        {
                            ax = (X1 + X2) / 2;
                        }
                        if (bfirst)
                        {
                            bfirst = false;
                            y = ax;
                            v = ax;
                        }
                        else
                        {
                            if (ax < y)
                            {
                                y = ax;
                            }
                            if (ax > v)
                            {
                                v = ax;
                            }
                        }
                    }
                }

                // keep record
                if (!float.IsNaN(y) && !float.IsNaN(v))
                {
                    alRetPointMinX.Add((y + v) / 2);
                    dY += (y + v) / 2;
                    sdista = (float)System.Math.Round((y + v) / 2, 1);
                    // A horizontal midpoint x is a candidate only if it sits inside the window by
                    // more than epsi and the vertical scan produced a midpoint list at that same
                    // rounded x.
                    if (sdista > minX + epsi && sdista < maxX - epsi && hasPoints.Contains(sdista))
                    {
                        foreach (float dd in ((ArrayList)hasPoints[sdista]))
                        {
                            if (dd < maxY - epsi && dd > minY + epsi)
                            {
                                // The point counts when the vertical scan's midpoint at that x
                                // lies within one step of the current y, making it central in both
                                // directions; for a 0..2 square, x = 1.0 and y = 1.0 agree, giving
                                // (1.0, 1.0).
                                if (System.Math.Abs(uj - dd) < inc)
                                {
                                    alRetPointMinX1.Add(new PointF(sdista, dd));
                                }
                            }
                        }
                    }
                }
                uj += incy;
            }
            if (alRetPointMinX1.Count > 0)
            {
                // Among the candidates, the one nearest the window centre is returned.
                PointF pText = new PointF((maxX + minX) / 2, (maxY + minY) / 2);
                PointF pCenter = PointF.Empty;
                float iDist = 0f, tmpDist = float.MaxValue;
                foreach (PointF p in alRetPointMinX1)
                {
                    iDist = Geometry.Distance(pText, p);
                    if (iDist < tmpDist)
                    {
                        tmpDist = iDist;
                        pCenter = p;
                    }
                }
                oRV = pCenter;
            }
            else
            {
                // With no candidate, x is the average of the horizontal-scan midpoints and y the
                // average of the vertical-scan midpoints; an empty scan gives 0.
                if (alRetPointMinX.Count > 0)
                {
                    dY /= (float)alRetPointMinX.Count;
                }
                else
                {
                    dY = 0f;
                }
                if (alRetPointMinY.Count > 0)
                {
                    u /= (float)alRetPointMinY.Count;
                }
                else
                {
                    u = 0f;
                }
                oRV.X = dY;
                oRV.Y = u;
            }
            return oRV;
        }

        public static PointF GetCenterPoint(ArrayList alPrimes)
        {
            LayerContainer lc = new LayerContainer();
            foreach (object o in alPrimes)
            {
                lc.AddPrime(o);
            }
            // Limits are recalculated so the scan window covers exactly the given primes.
            PrimeHelper.RecalculateLimits(lc);
            return GetCenterPoint(lc);
        }

        /// <summary>
        /// Get primes width at Y value, using default increment
        /// </summary>
        /// <param name="LC">Layer container to measure</param>
        /// <param name="Y">Y value to measure at</param>
        /// <returns>Width at Y</returns>
        public static float GetWidthAt(LayerContainer LC, float Y)
        {
            float start = LC.Limits.X;
            float end = LC.Limits.X + LC.Limits.Width;
            bool bfirst = true;
            // A horizontal test line at Y across the layer's Limits is intersected with each prime
            // whose vertical span includes Y.
            DrawLine lTestPrime = new DrawLine(start, Y, end, Y, 0f, Color.Beige, 0);

            PointF startPoint = PointF.Empty;
            PointF endPoint = PointF.Empty;
            float dist = 0f;
            float X1 = 0f, X2 = 0f, Y1 = 0f, Y2 = 0f;
            for (int i = 0; i < LC.oPrimes.Count; i++)
            {
                bool bOkDone = true;
                if (LC.oPrimes[i] is DrawLine)
                {
                    DrawLine aLine = (DrawLine)LC.oPrimes[i];
                    X1 = (float)System.Math.Round(aLine.X1, 3);
                    X2 = (float)System.Math.Round(aLine.X2, 3);
                    Y1 = (float)System.Math.Round(aLine.Y1, 3);
                    Y2 = (float)System.Math.Round(aLine.Y2, 3);
                }
                else if (LC.oPrimes[i] is DrawArc)
                {
                    DrawArc aArc = (DrawArc)LC.oPrimes[i];
                    RectangleF r = new PrimeHelper().GetArcBounds(aArc);
                    X1 = (float)System.Math.Round(r.X, 3);
                    X2 = (float)System.Math.Round(r.X + r.Width, 3);
                    Y1 = (float)System.Math.Round(r.Y, 3);
                    Y2 = (float)System.Math.Round(r.Y + r.Height, 3);
                }
                else
                {
                    bOkDone = false;
                }
                // Horizontal primes are skipped; other primes widen the range with their crossing
                // x, or with their own x extent when there is no single crossing.
                if (bOkDone && System.Math.Abs(Y1 - Y2) > 0f)
                {
                    // For all line shoved in
                    // the first intersects or not, if Y = 0f, we'd still have something to fall upon
                    if (Y1 <= Y && Y <= Y2 || Y2 <= Y && Y <= Y1)
                    {
                        IntersectPoint iRet = PrimeHelper.DoTheyIntersect(lTestPrime, LC.oPrimes[i], out startPoint, out endPoint, out dist, .04f);

                        // reset point
                        if (iRet == IntersectPoint.OnOne)
                        {
                            X1 = startPoint.X;
                            X2 = startPoint.X;
                        }
                        else if (iRet == IntersectPoint.OnTwo)
                        {
                            X1 = endPoint.X;
                            X2 = endPoint.X;
                        }

                        if (bfirst)
                        {
                            bfirst = false;
                            start = X1 < X2 ? X1 : X2;
                            end = X1 > X2 ? X1 : X2;
                        }
                        else
                        {
                            // reset start and end
                            if (X1 < start)
                            {
                                start = X1;
                            }
                            if (X2 < start)
                            {
                                start = X2;
                            }

                            if (X1 > end)
                            {
                                end = X1;
                            }
                            if (X2 > end)
                            {
                                end = X2;
                            }
                        }
                    }
                }
            }
            // With no prime spanning Y, the full Limits width is returned; for a rectangle from x
            // 0 to 4, the sides cross at 0 and 4, giving 4.
            return end - start;
        }

        public static double SqrDistance(PointF p1, PointF p2)
        {
            // Squared distance, so callers take the square root; (0,0) and (3,4) give 25.
            return (p1.X - p2.X) * (p1.X - p2.X) + (p1.Y - p2.Y) * (p1.Y - p2.Y);
        }

        private static bool DivideOriginIfIntersect(TruncationPiece oP1, TruncationPiece oP2, ArrayList NewSegments, double MinSegmentLength, float Tolerance)
        {
            bool bRet = false;
            PointF ptOut1 = new PointF(0f, 0f);
            PointF ptOut2 = new PointF(0f, 0f);
            float f;

            object oOriginPrime1;
            oP1.GetOrigin(out oOriginPrime1);
            object oOriginPrime2;
            oP2.GetOrigin(out oOriginPrime2);
            // The two origin primes are intersected with the tolerance passed in; for arcs, the
            // returned f is used below as the split angle.
            IntersectPoint iRet2 = PrimeHelper.DoTheyIntersect(oOriginPrime1, oOriginPrime2, out ptOut1, out ptOut2, out f, Tolerance);

            bool bFound = false;
            bool bBothPoint = false;
            if (oOriginPrime1 is DrawLine)
            {
                PointF ptSplitPoint1C1 = new PointF(0f, 0f);
                PointF ptSplitPoint2C1 = new PointF(0f, 0f);
                DrawLine oDLA = (DrawLine)oOriginPrime1;
                switch (iRet2)
                {
                    case IntersectPoint.OnOne:
                        bFound = true;
                        ptSplitPoint1C1 = ptOut1;
                        break;
                    case IntersectPoint.OnTwo:
                        bFound = true;
                        ptSplitPoint1C1 = ptOut2;
                        break;
                    case IntersectPoint.OnBoth:
                        // With two crossings, the points are ordered by distance from the line's
                        // first end.
                        double d1 = System.Math.Sqrt(SqrDistance(new PointF(oDLA.X1, oDLA.Y1), ptOut1));
                        double d2 = System.Math.Sqrt(SqrDistance(new PointF(oDLA.X1, oDLA.Y1), ptOut2));
                        if (d1 < d2)
                        {
                            ptSplitPoint1C1 = ptOut1;
                            ptSplitPoint2C1 = ptOut2;
                        }
                        else
                        {
                            ptSplitPoint1C1 = ptOut2;
                            ptSplitPoint2C1 = ptOut1;
                        }
                        bFound = true;
                        bBothPoint = true;
                        break;
                }
                if (bFound)
                {
                    float X1 = oDLA.X1, Y1 = oDLA.Y1, X2 = oDLA.X2, Y2 = oDLA.Y2;
                    // The line is made to run left to right, or bottom to top when nearly vertical
                    // within 0.001, and two split points are swapped to match; for example,
                    // (5,0)-(1,0) becomes (1,0)-(5,0).
                    if (oDLA.X1 > oDLA.X2 || (Math.Abs(oDLA.X1 - oDLA.X2) < .001 && oDLA.Y1 > oDLA.Y2))
                    {
                        X1 = oDLA.X2;
                        Y1 = oDLA.Y2;
                        X2 = oDLA.X1;
                        Y2 = oDLA.Y1;
                        if (bBothPoint)
                        {
                            PointF ptTmp = ptSplitPoint1C1;
                            ptSplitPoint1C1 = ptSplitPoint2C1;
                            ptSplitPoint2C1 = ptTmp;
                        }
                    }

                    if (bBothPoint)
                    {
                        DrawLine a1 = new DrawLine(X1, Y1, ptSplitPoint1C1.X, ptSplitPoint1C1.Y, oDLA.LineWidth, oDLA.LineColor, oDLA.LineStyle);
                        DrawLine a2 = new DrawLine(ptSplitPoint1C1.X, ptSplitPoint1C1.Y, ptSplitPoint2C1.X, ptSplitPoint2C1.Y, oDLA.LineWidth, oDLA.LineColor, oDLA.LineStyle);
                        DrawLine a3 = new DrawLine(ptSplitPoint2C1.X, ptSplitPoint2C1.Y, X2, Y2, oDLA.LineWidth, oDLA.LineColor, oDLA.LineStyle);

                        // A segment is kept only if it is longer than the minimum and shorter than
                        // the original; a split at an endpoint yields a zero-length piece and a
                        // full-length copy, neither kept, so no split is reported. A 4-long line
                        // cut at 1 gives segments of 1 and 3.
                        if (a1.Length > MinSegmentLength && a1.Length < oDLA.Length)
                        {
                            // New pieces inherit the parent ID, reference point, extend direction,
                            // removal mode, width and parent type of the piece they replace.
                            TruncationPiece oT = new TruncationPiece(oP1.ParentID, a1, oP1.ReferencePoint, oP1.Extend);
                            oT.Remove = oP1.Remove;
                            oT.Width = oP1.Width;
                            NewSegments.Add(oT);
                            oT.ParentType = oP1.ParentType;
                            bRet = true;
                        }
                        if (a2.Length > MinSegmentLength && a2.Length < oDLA.Length)
                        {
                            TruncationPiece oT = new TruncationPiece(oP1.ParentID, a2, oP1.ReferencePoint, oP1.Extend);
                            oT.Remove = oP1.Remove;
                            oT.Width = oP1.Width;
                            NewSegments.Add(oT);
                            oT.ParentType = oP1.ParentType;
                            bRet = true;
                        }
                        if (a3.Length > MinSegmentLength && a3.Length < oDLA.Length)
                        {
                            TruncationPiece oT = new TruncationPiece(oP1.ParentID, a3, oP1.ReferencePoint, oP1.Extend);
                            oT.Remove = oP1.Remove;
                            oT.Width = oP1.Width;
                            oT.ParentType = oP1.ParentType;
                            NewSegments.Add(oT);
                            bRet = true;
                        }
                    }
                    else
                    {
                        DrawLine a1 = new DrawLine(X1, Y1, ptSplitPoint1C1.X, ptSplitPoint1C1.Y, oDLA.LineWidth, oDLA.LineColor, oDLA.LineStyle);
                        DrawLine a2 = new DrawLine(ptSplitPoint1C1.X, ptSplitPoint1C1.Y, X2, Y2, oDLA.LineWidth, oDLA.LineColor, oDLA.LineStyle);

                        // the problem with this is if it intersects two or more other chords it won't be part of the backup chords at all
                        // for now this should be used only when they intersect 1 truncation at 2 points, if it intersects 2 trunctions
                        // at 1 point - ignore for now.
                        if (a1.Length > MinSegmentLength && a1.Length < oDLA.Length)
                        {
                            TruncationPiece oT = new TruncationPiece(oP1.ParentID, a1, oP1.ReferencePoint, oP1.Extend);
                            oT.Remove = oP1.Remove;
                            oT.Width = oP1.Width;
                            oT.ParentType = oP1.ParentType;
                            NewSegments.Add(oT);
                            bRet = true;
                        }
                        if (a2.Length > MinSegmentLength && a2.Length < oDLA.Length)
                        {
                            TruncationPiece oT = new TruncationPiece(oP1.ParentID, a2, oP1.ReferencePoint, oP1.Extend);
                            oT.Remove = oP1.Remove;
                            oT.Width = oP1.Width;
                            oT.ParentType = oP1.ParentType;
                            NewSegments.Add(oT);
                            bRet = true;
                        }
                    }
                }
            }
            else if (oOriginPrime1 is DrawArc)
            {
                float f2 = 0f;
                // Arcs split only at a single crossing, into two arcs sharing the centre and the
                // radius (half of Height), divided at angle f.
                if (iRet2 == IntersectPoint.OnOne || iRet2 == IntersectPoint.OnTwo)
                {
                    bFound = true;
                    f2 = f;
                }
                if (bFound)
                {
                    DrawArc oDA = (DrawArc)oOriginPrime1;
                    DrawArc a1 = new DrawArc(oDA.CenterX, oDA.CenterY, oDA.Height / 2, oDA.StartAngleRaw, f2, oDA.LineWidth, oDA.LineColor, oDA.LineStyle);
                    DrawArc a2 = new DrawArc(oDA.CenterX, oDA.CenterY, oDA.Height / 2, f2, oDA.EndAngleRaw, oDA.LineWidth, oDA.LineColor, oDA.LineStyle);
                    if (a1.Length > MinSegmentLength && a1.Length < oDA.Length)
                    {
                        // Each new arc's bounds are recalculated before a piece is built from it.
                        a1.RectF = new PrimeHelper().GetArcBounds(a1);
                        TruncationPiece oT = new TruncationPiece(oP1.ParentID, a1, oP1.ReferencePoint, oP1.Extend);
                        oT.Remove = oP1.Remove;
                        oT.Width = oP1.Width;
                        oT.ParentType = oP1.ParentType;
                        NewSegments.Add(oT);
                        bRet = true;
                    }
                    if (a2.Length > MinSegmentLength && a2.Length < oDA.Length)
                    {
                        a2.RectF = new PrimeHelper().GetArcBounds(a2);
                        TruncationPiece oT = new TruncationPiece(oP1.ParentID, a2, oP1.ReferencePoint, oP1.Extend);
                        oT.Remove = oP1.Remove;
                        oT.Width = oP1.Width;
                        oT.ParentType = oP1.ParentType;
                        NewSegments.Add(oT);
                        bRet = true;
                    }
                }
            }
            return bRet;
        }

        /// <summary>
        /// Remove pair that crossed origin
        /// This fucntion is essential for complex shapes.
        /// </summary>        
        public void RemovePairsThatCrossedOrigin()
        {
            // The current width serves as the length limit for pair primes that may be removed.
            RemovePairsThatCrossedOrigin(this.Width);
        }

        public void RemovePairsThatCrossedOrigin(float LengthTolerance)
        {
            // For every ordered pair of distinct pieces, short pair primes of the first that cross
            // the second piece's origin are removed.
            for (int i = 0; i < m_alPieceList.Count; i++)
            {
                for (int j = 0; j < m_alPieceList.Count; j++)
                {
                    if (i != j)
                    {
                        TruncationPiece oP1 = (TruncationPiece)m_alPieceList[i];
                        TruncationPiece oP2 = (TruncationPiece)m_alPieceList[j];
                        object oOriginal1;
                        oP1.GetOrigin(out oOriginal1);
                        object oOriginal2;
                        oP2.GetOrigin(out oOriginal2);
                        for (int k = 0; k < oP1.Pair.Count; k++)
                        {
                            object oChord = oP1.Pair[k];

                            // don't remove pairs that are too big.
                            if (oChord is DrawLine)
                            {
                                // Pair primes longer than the limit are always kept.
                                if (((DrawLine)oChord).Length > LengthTolerance)
                                {
                                    continue;
                                }
                            }
                            else if (oChord is DrawArc)
                            {
                                if ((((DrawArc)oChord).Length) > LengthTolerance)
                                {
                                    continue;
                                }
                            }

                            PointF ptOut1 = new PointF(0f, 0f);
                            PointF ptOut2 = new PointF(0f, 0f);
                            float f;
                            IntersectPoint iRet = IntersectPoint.None;
                            iRet = PrimeHelper.DoTheyIntersect(oChord, oOriginal2, out ptOut1, out ptOut2, out f);
                            // Any result at or below OnTwo in the enum's order counts as a
                            // crossing; k-- keeps the next pair prime from being skipped after a
                            // removal.
                            if (iRet <= IntersectPoint.OnTwo)
                            {
                                oP1.Pair.RemoveAt(k--);
                            }
                        }
                    }
                }
            }
        }

        public int GetSolderPointsCount(bool bDrawPoints)
        {
            ArrayList alPoints = new ArrayList();

            foreach (TruncationPiece oPiece in m_alPieceList)
            {
                // Endpoint nodes are collected from every piece into one shared list.
                Node.AddPoints(alPoints, oPiece);
            }

            // With drawing enabled, blue markers for every node are added to the container itself,
            // so they stay in it after the call.
            if (bDrawPoints)
            {
                foreach (Node n in alPoints)
                {
                    this.PC.AddPrime(new DrawArc(n.point.X, n.point.Y, .1f, 0, 359.99f, .05f, Color.Blue, 0));
                }
            }

            foreach (TruncationPiece oPiece in m_alPieceList)
            {
                object oOriginPrime;
                oPiece.GetOrigin(out oOriginPrime);

                // The 0.02 value is passed as the width argument to the point-on-prime tests
                // below.
                float fSegmentWidth = .02f;
                foreach (Node n in alPoints)
                {
                    float fOnPrime = 0f;
                    // A node already flagged is not tested again, and a piece's origin is skipped
                    // for nodes that already list it.
                    if (!n.bOnAnotherLine && !n.ArcsPrime.Contains(oOriginPrime) && !n.LinesPrime.Contains(oOriginPrime))
                    {
                        if (oOriginPrime is DrawLine)
                        {
                            n.bOnAnotherLine = PrimeHelper.IsPointOnLine((DrawLine)oOriginPrime, n.point, fSegmentWidth);
                        }
                        else if (oOriginPrime is DrawArc)
                        {
                            n.bOnAnotherLine = PrimeHelper.IsPointOnArc((DrawArc)oOriginPrime, n.point, ref fOnPrime, fSegmentWidth);
                        }
                    }
                }
            }

            if (bDrawPoints)
            {
                foreach (Node n in alPoints)
                {
                    if (n.bOnAnotherLine)
                    {
                        this.PC.AddPrime(new DrawArc(n.point.X, n.point.Y, .2f, 0, 359.99f, .06f, Color.Yellow, 0));
                    }
                }
            }

            for (int i = 0; i < alPoints.Count; i++)
            {
                Node n = (Node)alPoints[i];
                // Nodes that are not solder points are removed, with i-- keeping the index right;
                // only the remaining count is returned.
                if (!n.IsSolderPoint())
                {
                    alPoints.RemoveAt(i--);
                }
            }

            if (bDrawPoints)
            {
                foreach (Node n in alPoints)
                {
                    PC.AddPrime(new DrawArc(n.point.X, n.point.Y, .2f, 0, 359.99f, .05f, Color.Red, 0));
                }
            }

            return alPoints.Count;
        }
    }
}
