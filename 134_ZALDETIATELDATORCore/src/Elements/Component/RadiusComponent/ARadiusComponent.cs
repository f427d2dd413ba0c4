using System;

using ZALDETIA.TELDATORCore;
using ZALDETIA.TELDATORCore.Elements;
using ZALDETIA.TELDATORCore.Elements.Component.RadiusComponent;
using ZALDETIA.TELDATORCore.Elements.Point;
using ZALDETIA.TELDATORCore.Elements.Value;
using WeltaRia.PKLibrary;
using static WeltaRia.PKLibrary.SharedLibrary;
using DorroTo.RenderControl.Primes;

namespace ZALDETIA.TELDATORCore.Elements.Component.RadiusComponent
{
    /// <summary>
    /// The base for arc parts. GetFromTELDATOR creates the concrete arc form named by the
    /// RadiusComponentType attribute.
    /// </summary>
    public abstract class ARadiusComponent : AComponent
    {
        /// <summary>
        /// The TELDATORRootNodeName
        /// </summary>
        public const string TELDATORRootNodeName = "RadiusComponent";

        /// <summary>
        /// Creates a new <see cref="AComponent"/> from the SourceNode <see cref="System.Xml.XmlElement"/>
        /// </summary>
        /// <param name="SourceNode">The<see cref="System.Xml.XmlElement"/> to use as the source</param>
        /// <returns>The newly created <see cref="AComponent"/></returns>
        public static AComponent GetFromTELDATOR(System.Xml.XmlElement SourceNode)
        {
            // Stays null when the node name does not match, the attribute is missing, or the type
            // has no case below.
            AComponent oReturnComponent = null;
            
            //Check for the important nodes and attributes
            if (SourceNode.Name == ARadiusComponent.TELDATORRootNodeName)
            {
                // The attribute written by GenerateTELDATOR below decides which concrete type is
                // created.
                System.Xml.XmlAttribute oRadiusComponentTypeAttribute = SourceNode.GetAttributeNode("RadiusComponentType");

                if (oRadiusComponentTypeAttribute != null)
                {
                    // An unknown type name makes Enum.Parse throw ArgumentException, which is
                    // wrapped by the catch below.
                    try
                    {
                        switch ((RadiusComponentTypes)Enum.Parse(typeof(RadiusComponentTypes), oRadiusComponentTypeAttribute.Value))
                        {
                            case RadiusComponentTypes.CenterPointRadiusStartEndRadiusComponent:
                                oReturnComponent = new CenterPointRadiusStartEndRadiusComponentRadiusComponent();
                                // The child node is passed in, and the child's LoadFromTELDATOR reads
                                // the base data through its ParentNode.
                                oReturnComponent.LoadFromTELDATOR((System.Xml.XmlElement)SourceNode.FirstChild);
                                break;
                            case RadiusComponentTypes.StartPointRadiusEndPointRadiusComponent:
                                oReturnComponent = new StartPointRadiusEndPointRadiusComponent();
                                oReturnComponent.LoadFromTELDATOR((System.Xml.XmlElement)SourceNode.FirstChild);
                                break;
                            case RadiusComponentTypes.LastPointRadiusEndPointRadiusComponent:
                                oReturnComponent = new LastPointRadiusEndPointRadiusComponent();
                                oReturnComponent.LoadFromTELDATOR((System.Xml.XmlElement)SourceNode.FirstChild);
                                break;
                            case RadiusComponentTypes.LastPointRadiusStartAngleEndAngleRadiusComponent:
                                oReturnComponent = new LastPointRadiusStartAngleEndAngleRadiusComponent();
                                oReturnComponent.LoadFromTELDATOR((System.Xml.XmlElement)SourceNode.FirstChild);
                                break;
                        }
                    }
                    catch (Exception e)
                    {
                        // Errors thrown by the concrete loaders are wrapped as well, with the
                        // original kept as the inner exception.
                        throw new Exception("Error occured while parsing XML document", e);
                    }
                }
            }
            // Callers must expect null as well as a component.
            return oReturnComponent;
        }

        /// <summary>
        /// Builds the center-point arc form. DrawArc angles are in degrees, while this form stores
        /// radians; for example, 180 becomes about 3.14159.
        /// </summary>
        public static AComponent GetFromZALDETIAPrime(DrawArc SourceArc)
        {
            // Numbers go through ToString with the current culture, so a culture that uses a
            // decimal comma produces text like "1,5".
            float fTempX = SourceArc.CenterX;
            // All values are stored as "Single", while ConvertType uses "Double".
            return new CenterPointRadiusStartEndRadiusComponentRadiusComponent(new TwoDimensionalPoint(new StaticValue(fTempX.ToString(),"Single"), new StaticValue(SourceArc.CenterY.ToString(),"Single")), new StaticValue(SourceArc.Radius.ToString(), "Single"), new StaticValue(MathHelpers.ConvertDegreesToRadians((double)SourceArc.StartAngleRaw).ToString(), "Single"), new StaticValue(MathHelpers.ConvertDegreesToRadians((double)SourceArc.EndAngleRaw).ToString(),"Single"));
        }

        public ARadiusComponent()
        {
        }

        /// <summary>
        /// Converts this ARadiusComponent from its current type to the NewType <see cref="RadiusComponentTypes"/>
        /// </summary>
        /// <param name="NewType">The new type for this ARadiusComponent</param>
        /// <returns></returns>
        public ARadiusComponent ConvertType(RadiusComponentTypes NewType)
        {
            // Returns a fresh component of NewType that keeps only UniqueID, ID and
            // LinkStartPointToLastEndPoint. Geometry is reset to fixed defaults, and null is
            // returned for a type with no case.
            ARadiusComponent oARadiusComponentToReturn = null;

            switch (NewType)
            {
                case RadiusComponentTypes.CenterPointRadiusStartEndRadiusComponent:
                    oARadiusComponentToReturn = new CenterPointRadiusStartEndRadiusComponentRadiusComponent();
                    // The identity is kept so the new component can stand in for this one.
                    oARadiusComponentToReturn.UniqueID = this.UniqueID;
                    oARadiusComponentToReturn.ID = this.ID;
                    oARadiusComponentToReturn.LinkStartPointToLastEndPoint = this.LinkStartPointToLastEndPoint;
                    ((CenterPointRadiusStartEndRadiusComponentRadiusComponent)oARadiusComponentToReturn).CenterPoint = new TwoDimensionalPoint(new StaticValue("0", "Double"), new StaticValue("0", "Double"));
                    ((CenterPointRadiusStartEndRadiusComponentRadiusComponent)oARadiusComponentToReturn).Radius = new StaticValue("1", "Double");
                    ((CenterPointRadiusStartEndRadiusComponentRadiusComponent)oARadiusComponentToReturn).StartAngle = new StaticValue("0", "Double");
                    ((CenterPointRadiusStartEndRadiusComponentRadiusComponent)oARadiusComponentToReturn).EndAngle = new StaticValue((Math.PI * 2).ToString(), "Double");
                    // Defaults give a full circle: center (0,0), radius 1, angles from 0 to 2π.
                    break;
                case RadiusComponentTypes.StartPointRadiusEndPointRadiusComponent:
                    oARadiusComponentToReturn = new StartPointRadiusEndPointRadiusComponent();
                    oARadiusComponentToReturn.UniqueID = this.UniqueID;
                    oARadiusComponentToReturn.ID = this.ID;
                    oARadiusComponentToReturn.LinkStartPointToLastEndPoint = this.LinkStartPointToLastEndPoint;
                    ((StartPointRadiusEndPointRadiusComponent)oARadiusComponentToReturn).StartPoint = new TwoDimensionalPoint(new StaticValue("0", "Double"), new StaticValue("0", "Double"));
                    ((StartPointRadiusEndPointRadiusComponent)oARadiusComponentToReturn).Radius = new StaticValue("1", "Double"); 
                    ((StartPointRadiusEndPointRadiusComponent)oARadiusComponentToReturn).EndPoint= new TwoDimensionalPoint(new StaticValue("1", "Double"), new StaticValue("1", "Double"));
                    // Defaults: start (0,0), radius 1, end (1,1).
                    break;
                case RadiusComponentTypes.LastPointRadiusEndPointRadiusComponent:
                    oARadiusComponentToReturn = new LastPointRadiusEndPointRadiusComponent();
                    oARadiusComponentToReturn.UniqueID = this.UniqueID;
                    oARadiusComponentToReturn.ID = this.ID;
                    oARadiusComponentToReturn.LinkStartPointToLastEndPoint = this.LinkStartPointToLastEndPoint;
                    ((LastPointRadiusEndPointRadiusComponent)oARadiusComponentToReturn).Radius = new StaticValue("1", "Double");
                    ((LastPointRadiusEndPointRadiusComponent)oARadiusComponentToReturn).EndPoint= new TwoDimensionalPoint(new StaticValue("1", "Double"), new StaticValue("1", "Double"));
                    // The start comes from the last point, so only the radius and end point are
                    // set.
                    break;
                case RadiusComponentTypes.LastPointRadiusStartAngleEndAngleRadiusComponent:
                    oARadiusComponentToReturn = new LastPointRadiusStartAngleEndAngleRadiusComponent();
                    oARadiusComponentToReturn.UniqueID = this.UniqueID;
                    oARadiusComponentToReturn.ID = this.ID;
                    oARadiusComponentToReturn.LinkStartPointToLastEndPoint = this.LinkStartPointToLastEndPoint;
                    ((LastPointRadiusStartAngleEndAngleRadiusComponent)oARadiusComponentToReturn).Radius = new StaticValue("1", "Double");
                    ((LastPointRadiusStartAngleEndAngleRadiusComponent)oARadiusComponentToReturn).StartAngle = new StaticValue("0", "Double");
                    ((LastPointRadiusStartAngleEndAngleRadiusComponent)oARadiusComponentToReturn).EndAngle = new StaticValue(Math.PI.ToString(), "Double");
                    // Defaults give a half circle, from 0 to π radians.
                    break;
            }

            // This instance itself is not changed.
            return oARadiusComponentToReturn;
        }

        /// <summary>
        /// Gets the RadiusComponentType <see cref="RadiusComponentTypes"/> of this ARadiusComponent
        /// </summary>
        public virtual RadiusComponentTypes RadiusComponentType { get { return RadiusComponentTypes.NotSpecified;} }

        /// <summary>
        /// Gets the <see cref="ComponentTypes"/> of this in instance of a ARadiusComponent
        /// </summary>
        public override ComponentTypes Type
        {
            // Every arc form reports RadiusComponent; RadiusComponentType tells the forms apart.
            get { return ComponentTypes.RadiusComponent; }
        }
        #region IAElement Implementation
        /// <summary>
        /// Copies the parameters of the SourceObject <see cref="Object"/> to this <see cref="ARadiusComponent"/>
        /// </summary>
        /// <param name="SourceObject">The <see cref="Object"/> to be copied from</param>
        public override void Copy(object SourceObject)
        {
            //Call "base" logic
            base.Copy(SourceObject);

            // The cast throws InvalidCastException when SourceObject is not an ARadiusComponent;
            // nothing else is copied at this level.
            ARadiusComponent oSource = (ARadiusComponent)SourceObject;
            
        }
        /// <summary>
        /// Deep copies the parameters from the SourceObject <see cref="Object"/> to this <see cref="ARadiusComponent"/>
        /// </summary>
        /// <param name="SourceObject">The <see cref="Object"/> to be deep copied from</param>
        public override void DeepCopy(object SourceObject)
        {
            //Call "base" logic
            base.DeepCopy(SourceObject);

            // Only the cast check happens here; there are no fields of its own to copy.
            ARadiusComponent oSource = (ARadiusComponent)SourceObject;

        }
        #endregion

        #region IAEDMLSerializableElement Implementation
        /// <summary>
        /// Loads the TELDATOR for this object from the <see cref="System.Xml.XmlElement"/> SourceNode
        /// </summary>
        /// <param name="SourceNode">The node to load the TELDATOR from</param>
        public override void LoadFromTELDATOR(System.Xml.XmlElement SourceNode)
        {
            //Call "parent" logic
            if (SourceNode.ParentNode != null && SourceNode.ParentNode is System.Xml.XmlElement)
                base.LoadFromTELDATOR((System.Xml.XmlElement)SourceNode.ParentNode);
            //Nothing Important to read

        }

        /// <summary>
        /// Generates the <see cref="System.Xml.XmlNode"/> TELDATOR for this <see cref="ARadiusComponent"/>
        /// </summary>
        /// <returns>The newly generated <see cref="System.Xml.XmlNode"/></returns>
        public override System.Xml.XmlElement GenerateTELDATOR(System.Xml.XmlDocument ParentDocument, System.Xml.XmlNode ParentNode)
        {
            // Unlike the line parts, oRootNode is appended directly to the base element rather
            // than to its deepest child.
            System.Xml.XmlElement oXmlElement = base.GenerateTELDATOR(ParentDocument, ParentNode);
            
            //Create the node to represent this instance
            System.Xml.XmlElement oRootNode = ParentDocument.CreateElement(TELDATORRootNodeName);

            //Append the root node to the svgx-ns:currentstate node
            oXmlElement.AppendChild(oRootNode);


            //Add the attribute
            oRootNode.SetAttribute("RadiusComponentType", RadiusComponentType.ToString());

            // The RadiusComponentType attribute written here is what GetFromTELDATOR needs in order to
            // choose the concrete type.
            return oXmlElement;
        }
        #endregion
    }
}
