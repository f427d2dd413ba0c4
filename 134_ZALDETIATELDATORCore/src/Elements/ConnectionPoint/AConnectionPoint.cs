/*
 * Defines named connection points: an abstract base that holds an ID and a 2D point, plus two
 * concrete kinds. One kind only marks a point; the other also names a model type and a connection
 * point ID to anchor to. In XML, a ConnectionPoint element carries the ID and Type attributes and
 * a Point child, and the subtype's own element is nested inside it. GetFromTELDATOR reads Type to
 * choose the subclass and passes it the first child element. Each subclass's LoadFromTELDATOR then
 * climbs back to that parent so the base fields are read too. Code generation turns a point into a
 * property and, for anchors, also into a backing field.
 */
using System;
using System.Xml;
using System.CodeDom;
using System.Drawing;

using ZALDETIA.TELDATORCore;
using ZALDETIA.TELDATORCore.Elements.Point;
using WeltaRia.PKLibrary;

namespace ZALDETIA.TELDATORCore.Elements.ConnectionPoint
{


    /// <summary>
    /// AConnectionPoint is an abstract base class used to 
    /// define named connection points of an TELDATOR element
    /// </summary>
    public abstract class AConnectionPoint : AEDMLElement
    {
        #region Class Definition
        public const string TELDATORRootNodeName = "ConnectionPoint";
        /// <summary>
        /// The ID defaults to empty and the point to a new TwoDimensionalPoint, so a default
        /// instance writes an empty ID attribute and a Point element.
        /// </summary>
        private string sID = "";
        private TwoDimensionalPoint oPoint = new TwoDimensionalPoint();
        #endregion
        #region TELDATOR Factory Methods
        /// <summary>
        /// Returns null when the node is not named ConnectionPoint, has no Type attribute, or names
        /// a type with no case below, such as NotSpecified.
        /// </summary>
        public static AConnectionPoint GetFromTELDATOR(XmlElement SourceNode)
        {
            AConnectionPoint ReturnConnectionPoint = null;

            if (SourceNode.Name == TELDATORRootNodeName)
            {
                //-- Get type name
                XmlAttribute SourceNodeType = SourceNode.GetAttributeNode("Type");
                if (SourceNodeType != null)
                {
                    //-- Convert the connection point type
                    try
                    {
                        // Enum.Parse is case-sensitive and throws for a name not in
                        // ConnectionPointTypes; that exception, and any exception thrown while
                        // loading, is wrapped in the Exception thrown below with the original as
                        // inner exception.
                        switch ((ConnectionPointTypes)Enum.Parse(typeof(ConnectionPointTypes), SourceNodeType.Value))
                        {
                            case ConnectionPointTypes.GenericConnectionPoint:
                                ReturnConnectionPoint = new GenericConnectionPoint();
                                // FirstChild is passed as the subclass's own element; its
                                // LoadFromTELDATOR reads the base fields from this ConnectionPoint
                                // node by way of its parent.
                                ReturnConnectionPoint.LoadFromTELDATOR((XmlElement)SourceNode.FirstChild);
                                break;
                            case ConnectionPointTypes.AnchorConnectionPoint:
                                ReturnConnectionPoint = new AnchorConnectionPoint();
                                ReturnConnectionPoint.LoadFromTELDATOR((XmlElement)SourceNode.FirstChild);
                                break;
                        }
                    }
                    catch (Exception SourceException)
                    {
                        throw new Exception("Error occured while parsing XML document", SourceException);
                    }
                }
            }
            return ReturnConnectionPoint;
        }
        #endregion
        #region TELDATOR Property Definition
        public string ID
        {
            get
            {
                return sID;
            }
            set
            {
                // String inequality compares contents, so PropertyChanged fires only when the ID
                // text actually changes.
                if (sID != value)
                {
                    sID = value;
                    OnPropertyChanged("ID");
                }
            }
        }
        public TwoDimensionalPoint Point
        {
            get
            {
                return oPoint;
            }
            set
            {
                // This class has no dedicated change events for ID and Point; only PropertyChanged
                // is raised.
                if (oPoint != value)
                {
                    oPoint = value;
                    OnPropertyChanged("Point");
                }
            }
        }
        /// <summary>
        /// Type of connection point
        /// </summary>
        public virtual ConnectionPointTypes Type
        {
            // The value of Type is written to the Type attribute, which GetFromTELDATOR switches
            // on, so a subclass that does not override this is written as NotSpecified and reads
            // back as null.
            get
            {
                return ConnectionPointTypes.NotSpecified;
            }
        }
        #endregion
        #region Class Creation
        /// <summary>
        /// Constructor
        /// </summary>
        public AConnectionPoint()
        {
        }

        /// <summary>
        /// The fields are set directly, so no PropertyChanged fires during construction, and
        /// NewPoint is stored as given, including null.
        /// </summary>
        public AConnectionPoint(string NewID, TwoDimensionalPoint NewPoint):
            this()
        {
            sID = NewID;
            oPoint = NewPoint;
        }
        #endregion
        #region Namespace Code Generation Methods
        /// <summary>
        /// Both return null here; AnchorConnectionPoint overrides both methods and
        /// GenericConnectionPoint only the property, so callers can receive null from either.
        /// </summary>
        public virtual CodeMemberProperty GeneratePropertyMember()
        {
            return null;
        }

        public virtual CodeMemberField GenerateFieldMemeber()
        {
            return null;
        }
        #endregion

        #region Namespace Virtual Base Implementation

        /// <summary>
        /// Every connection point subclass reports this same element type; the Type property tells
        /// them apart.
        /// </summary>
        public override TELDATORElementTypes TELDATORElementType
        {
            get
            {
                return TELDATORElementTypes.ConnectionPoint;
            }
        }
        #endregion

        #region Namespace Cloning and Copy Methods
        public override void Copy(object SourceObject)
        {
            base.Copy(SourceObject);

            AConnectionPoint LSourceObject = (AConnectionPoint)SourceObject;

            // Copy shares the point object with the source, so changing the coordinates of one
            // point changes both.
            sID = LSourceObject.sID;
            oPoint = LSourceObject.oPoint;
        }

        public override void DeepCopy(object SourceObject)
        {
            base.DeepCopy(SourceObject);

            AConnectionPoint LSourceObject = (AConnectionPoint)SourceObject;

            sID = LSourceObject.sID;
            // A null source point is copied as null, like the null-tolerant deep copy of
            // radius components.
            oPoint = LSourceObject.oPoint == null ? null : (TwoDimensionalPoint)LSourceObject.oPoint.DeepClone();
        }
        #endregion
        #region Namespace TELDATOR Methods
        public override void LoadFromTELDATOR(XmlElement SourceNode)
        {
            if (SourceNode.ParentNode != null)
                if (SourceNode.ParentNode.NodeType == XmlNodeType.Element)

                    base.LoadFromTELDATOR((XmlElement)SourceNode.ParentNode);

            // Attributes other than ID are skipped here, including Type, which only the factory
            // reads.
            if (SourceNode.Name == TELDATORRootNodeName)
            {
                foreach (XmlAttribute SourceAttribute in SourceNode.Attributes)
                {
                    switch (SourceAttribute.Name)
                    {
                        case "ID":
                            ID = SourceAttribute.Value;
                            break;
                    }
                }
                foreach (XmlElement SourceChildNode in SourceNode.ChildNodes)
                {
                    switch (SourceChildNode.Name)
                    {
                        case "Point":
                            // The Point wrapper holds the point as its first child, which the
                            // TwoDimensionalPoint factory turns into a point; when no Point
                            // element is present, the current point stays in place.
                            Point = TwoDimensionalPoint.GetFromTELDATOR((XmlElement)SourceChildNode.FirstChild);
                            break;
                    }
                }
            }
        }

        public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {

            // The base class is not called here, so this element is the outermost one that the
            // subclasses add to; ParentNode is unused, and the caller attaches the returned node.
            XmlElement ReturnNode = ParentDocument.CreateElement(TELDATORRootNodeName);

            ReturnNode.SetAttribute("ID", ID);
            ReturnNode.SetAttribute("Type", Type.ToString());
            if (Point != null)
            {
                ReturnNode.AppendChild(ParentDocument.CreateElement("Point"));
                ReturnNode.LastChild.AppendChild(Point.GenerateTELDATOR(ParentDocument, ReturnNode.LastChild));
            }
      
            return ReturnNode;
        }


        #endregion

        #region Namespace Miscellaneous Methods
        public override bool IsElementValid(ref string ValidationErrorMessage)
        {
            bool ReturnValue = true;

            if (base.IsElementValid(ref ValidationErrorMessage))
            {

                // An ID such as "Left Hinge" fails here and a line is added to the message; the ID
                // is also used as a generated member name below.
                if (this.ID.Contains(" "))
                {
                    ValidationErrorMessage = ValidationErrorMessage + "\r\nThe Connection Point ID cannot contain spaces";
                    ReturnValue = false;
                }
                
                if (this.Point != null)
                {
                    if (!this.Point.IsElementValid(ref ValidationErrorMessage))
                         ReturnValue = false;
                }
            }
            else
            {
                ReturnValue = false;
            }

            return ReturnValue;
        }


        #endregion
    }

    /// <summary>
    /// AnchorConnectionPoint holds the location where another
    /// model should anchor in relation to this element
    /// </summary>
    public class AnchorConnectionPoint : AConnectionPoint
    {
        #region Class Definition
        public const string TELDATORRootNodeName = "AnchorConnectionPoint";
        /// <summary>
        /// Both default to empty; an empty ModelType makes the generated members use the library's
        /// AEDMLElement type.
        /// </summary>
        private string sModelType = "";
        private string sConnectionPointID = "";
        #endregion
        #region TELDATOR Property Definition
        public string ModelType
        {
            get
            {
                return sModelType;
            }
            set
            {
                // Unlike ID and Point, these setters raise PropertyChanged on every assignment,
                // even when the value is equal.
                sModelType = value;
                OnPropertyChanged("ModelType");
            }
        }
        public string ConnectionPointID
        {
            get
            {
                return sConnectionPointID;
            }
            set
            {
                sConnectionPointID = value;
                OnPropertyChanged("ConnectionPointID");
            }
        }
        /// <summary>
        /// Type of connection point
        /// </summary>
        public override ConnectionPointTypes Type
        {
            get
            {
                return ConnectionPointTypes.AnchorConnectionPoint;
            }
        }
        #endregion
        #region Class Creation
        /// <summary>
        /// Default constructor
        /// </summary>
        public AnchorConnectionPoint(): base()
        {
        }
        public AnchorConnectionPoint(string NewID, TwoDimensionalPoint NewPoint, 
           string NewModelType, string NewConnectionPointID):
            base(NewID, NewPoint)
        {
            // The base constructor has already set the ID and point; the anchor fields are set
            // directly, without notification.
            sModelType = NewModelType;
            sConnectionPointID = NewConnectionPointID;
        }
        #endregion
        #region Namespace Cloning and Copy Methods
        public override object Clone()
        {
            // Copy leaves the clone sharing the source's point object.
            AnchorConnectionPoint ReturnCloneObject = new AnchorConnectionPoint();
            //-- Transfer properties between two objects
            ReturnCloneObject.Copy(this);
            //-- Return the clone object
            return (object)ReturnCloneObject;
        }

        public override object DeepClone()
        {
            // DeepCopy gives the clone its own copy of the point.
            AnchorConnectionPoint ReturnCloneObject = new AnchorConnectionPoint();
            //-- Transfer properties between two objects
            ReturnCloneObject.DeepCopy(this);
            //-- Return the clone object
            return (object)ReturnCloneObject;
        }


        public override void Copy(object SourceObject)
        {
            //-- Copy base class properties
            base.Copy(SourceObject);

            AnchorConnectionPoint LSourceObject = (AnchorConnectionPoint)SourceObject;

            sModelType = LSourceObject.sModelType;
            sConnectionPointID = LSourceObject.sConnectionPointID;
        }

        public override void DeepCopy(object SourceObject)
        {
            base.DeepCopy(SourceObject);

            AnchorConnectionPoint LSourceObject = (AnchorConnectionPoint)SourceObject;
            // Strings are immutable, so Copy and DeepCopy handle these two fields the same way;
            // only the base point is treated differently.
            sModelType = LSourceObject.sModelType;
            sConnectionPointID = LSourceObject.sConnectionPointID;
        }


        #endregion
        #region Namespace TELDATOR Methods
        public override void LoadFromTELDATOR(XmlElement SourceNode)
        {
            if (SourceNode.ParentNode != null)
                if (SourceNode.ParentNode.NodeType == XmlNodeType.Element)

                    base.LoadFromTELDATOR((XmlElement)SourceNode.ParentNode);

            // The ID and Point are handled by the base call above, so only the two anchor
            // attributes are read here.
            if (SourceNode.Name == TELDATORRootNodeName)
            {
                foreach (XmlAttribute SourceAttribute in SourceNode.Attributes)
                {
                    switch (SourceAttribute.Name)
                    {
                        case "ModelType":
                            ModelType = SourceAttribute.Value;
                            break;
                        case "ConnectionPointID":
                            ConnectionPointID = SourceAttribute.Value;
                            break;
                    }
                }
            }
        }

        public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            XmlElement TopLevelReturnNode = base.GenerateTELDATOR(ParentDocument, ParentNode);
            XmlElement ReturnNode = ParentDocument.CreateElement(TELDATORRootNodeName);
            ReturnNode.SetAttribute("ModelType", this.ModelType);
            ReturnNode.SetAttribute("ConnectionPointID", this.ConnectionPointID);
            // Inserting before any existing Point element makes this node the ConnectionPoint
            // element's first child, which is the node GetFromTELDATOR passes back to
            // LoadFromTELDATOR.
            TopLevelReturnNode.InsertBefore(ReturnNode, TopLevelReturnNode.FirstChild);
            return TopLevelReturnNode;
        }
        #endregion
        #region Namespace Code Generation Methods
        public override CodeMemberProperty GeneratePropertyMember()
        {
            CodeMemberProperty ReturnMember = new CodeMemberProperty();

            //-- Set member ID
            ReturnMember.Name = this.ID;

            //-- Set member flags
            ReturnMember.Attributes = MemberAttributes.Public | MemberAttributes.Final;

            //-- Set return type of property
            if (this.ModelType.Length > 0)
            {
                // ModelType is used as the type name exactly as written.
                ReturnMember.Type = new CodeTypeReference(this.ModelType);
            }
            else
            {
                ReturnMember.Type = new CodeTypeReference(typeof(WeltaRia.PKLibrary.AEDMLElement));
            }
            //-- Set get statements
            ReturnMember.HasGet = true;
            // CodeArgumentReferenceExpression is emitted as a bare identifier, so the getter and
            // setter refer to the field named "o" plus the ID that GenerateFieldMemeber declares,
            // and the two must be emitted together. For ID Hinge and an empty ModelType this gives
            // a field oHinge and a property Hinge, both of type AEDMLElement.
            ReturnMember.GetStatements.Add(new CodeMethodReturnStatement(new CodeArgumentReferenceExpression("o" + this.ID)));

            //-- Set set statements
            ReturnMember.HasSet = true;
            ReturnMember.SetStatements.Add(new CodeAssignStatement(new CodeArgumentReferenceExpression("o" + this.ID),
                new CodePropertySetValueReferenceExpression()));

            return ReturnMember;
        }

        public override CodeMemberField GenerateFieldMemeber()
        {
            CodeMemberField ReturnMember = new CodeMemberField();

            //-- Set member ID
            ReturnMember.Name = "o" + this.ID;
            //-- Set member flags
            ReturnMember.Attributes = MemberAttributes.Private;

            //-- Set return type of property
            if (this.ModelType.Length > 0)
            {
                ReturnMember.Type = new CodeTypeReference(this.ModelType);
            }
            else
            {
                ReturnMember.Type = new CodeTypeReference(typeof(WeltaRia.PKLibrary.AEDMLElement));
            }
            return ReturnMember;
        }
        #endregion
    }

    /// <summary>
    /// GenericConnectionPoint is a way to hold important point
    /// information for any other TELDATORElement
    /// </summary>
    public class GenericConnectionPoint : AConnectionPoint
    {
        #region Class Definition
        public const string TELDATORRootNodeName = "GenericConnectionPoint";

        #endregion
        #region TELDATOR Property Definition
        /// <summary>
        /// Type of connection point
        /// </summary>
        public override ConnectionPointTypes Type
        {
            get
            {
                return ConnectionPointTypes.GenericConnectionPoint;
            }
        }
        #endregion
        #region Class Creation
        public GenericConnectionPoint(): base()
        {
        }
        public GenericConnectionPoint(string NewID, TwoDimensionalPoint NewPoint):
            base (NewID, NewPoint)
        {
        }
        #endregion
        #region Namespace Cloning and Copy Methods
        public override object Clone()
        {
            // Copy leaves the clone sharing the source's point object.
            GenericConnectionPoint ReturnClone = new GenericConnectionPoint();

            //-- Duplicate all properties to return clone
            ReturnClone.Copy(this);

            return (object)ReturnClone;
        }

        public override object DeepClone()
        {
            GenericConnectionPoint ReturnClone = new GenericConnectionPoint();

            // DeepCopy gives the clone its own copy of the point.
            ReturnClone.DeepCopy(this);
            return (object)ReturnClone;
        }

        #endregion
        #region Namespace TELDATOR Methods
        public override void LoadFromTELDATOR(XmlElement SourceNode)
        {
            // The node's own name is not checked: whichever child of the ConnectionPoint element
            // is passed in, the base fields are read from its parent, so loading works whether or
            // not this element is the first child.
            if (SourceNode.ParentNode != null)
                if (SourceNode.ParentNode.NodeType == XmlNodeType.Element)

                    base.LoadFromTELDATOR((XmlElement)SourceNode.ParentNode);
        }

        public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            XmlElement TopLevelReturnNode = base.GenerateTELDATOR(ParentDocument, ParentNode);
            XmlElement ReturnNode = ParentDocument.CreateElement(TELDATORRootNodeName);

            // The node is appended after any Point element, so when a point exists the
            // ConnectionPoint element's first child is Point rather than this node.
            TopLevelReturnNode.AppendChild(ReturnNode);

            return TopLevelReturnNode;
        }

        #endregion
        #region Namespace Code Generation Methods
        /// <summary>
        /// Builds a get-only property of type PointF whose body returns the expression from the
        /// point's GeneratePointCreationExpression; no backing field is generated, since
        /// GenerateFieldMemeber is not overridden here.
        /// </summary>
        public override CodeMemberProperty GeneratePropertyMember()
        {
            //-- Create returned member
            CodeMemberProperty ReturnMember = new CodeMemberProperty();

            //-- Set member ID
            ReturnMember.Name = this.ID;

            //-- Set member flags
            ReturnMember.Attributes = MemberAttributes.Public | MemberAttributes.Final;

            //-- Set return type of property
            ReturnMember.Type = new CodeTypeReference(typeof(PointF));

            //-- Generate the get section of the member
            ReturnMember.HasGet = true;
            ReturnMember.GetStatements.Add(new CodeMethodReturnStatement(this.Point.GeneratePointCreationExpression()));

            return ReturnMember;
        }
        #endregion
    }
}
