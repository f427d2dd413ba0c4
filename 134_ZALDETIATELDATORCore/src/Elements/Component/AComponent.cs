/*
 * Holds the state and XML plumbing shared by model components: an ID and a flag for linking the
 * start point to the previous end point, both raising change notices. Loading runs through static
 * factories: GetFromTELDATOR reads the Type attribute and hands the first child node to the line
 * or radius factory. Writing builds the Component node here, and the shown line subclasses call
 * this first and then nest their own nodes below it. The code-generation and drawing hooks return
 * empty results here for subclasses to fill.
 */
using System;
using System.CodeDom;
using System.Drawing;
using System.Xml;

using ZALDETIA.TELDATORCore.Elements.Component.LineComponent;
using ZALDETIA.TELDATORCore.Elements.Component.RadiusComponent;
using ZALDETIA.TELDATORCore.Elements.Point;
using ZALDETIA.TELDATORCore.Elements.Value;
using DorroTo.RenderControl.Primes;

namespace ZALDETIA.TELDATORCore.Elements.Component
{
    /// <summary>
    /// The base of a model's drawn parts (lines and arcs). The "Component" node holds the ID and the
    /// Type; the line or radius node is its child, and the concrete form's node the child of that.
    /// </summary>
    public abstract class AComponent : AEDMLElement
    {
        /// <summary>
        /// Each shown subclass hides this with a const of the same name, so code inside a subclass
        /// sees that subclass's node name, while checks in this class always test for "Component".
        /// </summary>
        public const string TELDATORRootNodeName = "Component";

        private string sID = "";
        private bool bLinkStartPointToLastEndPoint = false;

        /// <summary>
        /// Creates the component that the Type attribute of the "Component" node names, or null.
        /// </summary>
        public static AComponent GetFromTELDATOR(XmlElement SourceNode)
        {
            AComponent oReturnComponent = null;

            // The first child must be an element because it is the line or radius node passed on;
            // if it is text, a comment or missing, the result is null.
            if (SourceNode.Name == TELDATORRootNodeName && SourceNode.FirstChild is XmlElement)
            {
                XmlAttribute oTypeAttribute = SourceNode.GetAttributeNode("Type");
                if (oTypeAttribute != null)
                {
                    // Enum.Parse throws on a name that is not in ComponentTypes, and nothing here
                    // catches it; a parsed NotSpecified matches no case and leaves null.
                    switch ((ComponentTypes)Enum.Parse(typeof(ComponentTypes), oTypeAttribute.Value))
                    {
                        case ComponentTypes.LineComponent:
                            oReturnComponent = ALineComponent.GetFromTELDATOR((XmlElement)SourceNode.FirstChild);
                            break;
                        case ComponentTypes.RadiusComponent:
                            oReturnComponent = ARadiusComponent.GetFromTELDATOR((XmlElement)SourceNode.FirstChild);
                            break;
                    }
                }
            }
            return oReturnComponent;
        }

        /// <summary>
        /// Creates the component for a drawing prime (a line or an arc); other primes give null.
        /// </summary>
        public static AComponent GetFromZALDETIAPrime(object SourcePrime)
        {
            // The line's coordinates are turned into text and kept as static Single values, so a
            // DrawLine from X1,Y1 to X2,Y2 becomes a start-point/end-point line.
            if (SourcePrime is DrawLine oLine)
                return new StartPointEndPointLineComponent(
                    new TwoDimensionalPoint(new StaticValue(oLine.X1.ToString(), "Single"), new StaticValue(oLine.Y1.ToString(), "Single")),
                    new TwoDimensionalPoint(new StaticValue(oLine.X2.ToString(), "Single"), new StaticValue(oLine.Y2.ToString(), "Single")));
            if (SourcePrime is DrawArc oArc)
                return ARadiusComponent.GetFromZALDETIAPrime(oArc);
            return null;
        }

        public string ID
        {
            get { return sID; }
            set
            {
                if (sID != value)
                {
                    sID = value;
                    OnPropertyChanged("ID");
                }
            }
        }

        public bool LinkStartPointToLastEndPoint
        {
            get { return bLinkStartPointToLastEndPoint; }
            set
            {
                if (bLinkStartPointToLastEndPoint != value)
                {
                    bLinkStartPointToLastEndPoint = value;
                    OnPropertyChanged("LinkStartPointToLastEndPoint");
                }
            }
        }

        public virtual ComponentTypes Type { get { return ComponentTypes.NotSpecified; } }

        public override TELDATORElementTypes TELDATORElementType { get { return TELDATORElementTypes.Component; } }

        /// <summary>
        /// A new component of the NewType kind (its first form) with this one's identity.
        /// </summary>
        public AComponent ConvertType(ComponentTypes NewType)
        {
            AComponent oReturnComponent = null;
            // The temporary instance only gives access to the subclass's ConvertType, which builds
            // the default-geometry object that is returned; for LineComponent that is a line from
            // (0,0) to (1,1). Any other NewType gives null.
            switch (NewType)
            {
                case ComponentTypes.LineComponent:
                    oReturnComponent = new StartPointEndPointLineComponent().ConvertType(LineComponentTypes.StartPointEndPoint);
                    break;
                case ComponentTypes.RadiusComponent:
                    oReturnComponent = new CenterPointRadiusStartEndRadiusComponentRadiusComponent().ConvertType(RadiusComponentTypes.CenterPointRadiusStartEndRadiusComponent);
                    break;
            }
            // The identity is copied afterwards because the subclass's ConvertType copied the
            // empty identity of the temporary instance; geometry is never carried over.
            if (oReturnComponent != null)
            {
                oReturnComponent.UniqueID = this.UniqueID;
                oReturnComponent.ID = this.ID;
                oReturnComponent.LinkStartPointToLastEndPoint = this.LinkStartPointToLastEndPoint;
            }
            return oReturnComponent;
        }

        /// <summary>
        /// These hooks each return a fresh empty collection, so an override can call base and
        /// AddRange onto the result, as the line forms do.
        /// </summary>
        public virtual CodeExpressionCollection GenerateExpression() { return new CodeExpressionCollection(); }

        public virtual CodeStatementCollection GeneratePreStatements() { return new CodeStatementCollection(); }

        public virtual CodeStatementCollection GeneratePostStatements() { return new CodeStatementCollection(); }

        public virtual void DrawGDIPrime(Graphics SourceGraphics) { }

        public override void Copy(object SourceObject)
        {
            base.Copy(SourceObject);
            // This writes the fields directly, so no PropertyChanged is raised; the cast throws
            // InvalidCastException when the source is not an AComponent.
            AComponent oSource = (AComponent)SourceObject;
            sID = oSource.sID;
            bLinkStartPointToLastEndPoint = oSource.bLinkStartPointToLastEndPoint;
        }

        public override void DeepCopy(object SourceObject)
        {
            base.DeepCopy(SourceObject);
            AComponent oSource = (AComponent)SourceObject;
            sID = oSource.sID;
            bLinkStartPointToLastEndPoint = oSource.bLinkStartPointToLastEndPoint;
        }

        public override void LoadFromTELDATOR(XmlElement SourceNode)
        {
            // Only a node named Component is read, and any other node leaves the properties
            // unchanged; the line forms reach this node by climbing the parents of their own
            // nodes.
            if (SourceNode.Name == TELDATORRootNodeName)
            {
                foreach (XmlAttribute oAttribute in SourceNode.Attributes)
                {
                    switch (oAttribute.Name)
                    {
                        case "ID": ID = oAttribute.Value; break;
                        // bool.Parse reads the "True"/"False" text that GenerateTELDATOR writes,
                        // ignoring case, and throws FormatException on anything else.
                        case "LinkStartPointToLastEndPoint": LinkStartPointToLastEndPoint = bool.Parse(oAttribute.Value); break;
                    }
                }
            }
        }

        public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            XmlElement oRootNode = ParentDocument.CreateElement(TELDATORRootNodeName);
            oRootNode.SetAttribute("ID", ID);
            oRootNode.SetAttribute("Type", Type.ToString());
            oRootNode.SetAttribute("LinkStartPointToLastEndPoint", LinkStartPointToLastEndPoint.ToString());
            return oRootNode;
        }

        public override bool IsElementValid(ref string ValidationErrorMessage)
        {
            // The check appends to the message instead of replacing it, so errors from the base
            // and from here pile up, each on a new line. Only the space character is tested.
            bool bIsValid = base.IsElementValid(ref ValidationErrorMessage);
            // The ID tags the generated component, as the connection point IDs do their members.
            if (ID.Contains(" "))
            {
                ValidationErrorMessage = ValidationErrorMessage + "\r\nThe Component ID cannot contain spaces";
                bIsValid = false;
            }
            return bIsValid;
        }
    }
}
