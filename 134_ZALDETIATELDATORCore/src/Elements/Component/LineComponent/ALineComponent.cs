/*
 * Sits between the generic component and the concrete line forms: it picks the form by a
 * LineComponentType attribute when loading and adds the LineComponent node when writing.
 * GetFromTELDATOR creates the form and hands it the form's own node. After that, each
 * LoadFromTELDATOR level passes its parent node upward. The form reads its own node, this class
 * passes on the parent of the LineComponent node, and AComponent reads the Component node's
 * attributes.
 */
using System;
using System.Xml;

using ZALDETIA.TELDATORCore.Elements.Point;
using ZALDETIA.TELDATORCore.Elements.Value;

namespace ZALDETIA.TELDATORCore.Elements.Component.LineComponent
{
    /// <summary>
    /// The base for line parts. Its "LineComponent" node goes under the component's deepest node and
    /// names the concrete form in its LineComponentType attribute.
    /// </summary>
    public abstract class ALineComponent : AComponent
    {
        public new const string TELDATORRootNodeName = "LineComponent";

        /// <summary>
        /// Creates the line form that the LineComponentType attribute names, or null.
        /// </summary>
        public static new AComponent GetFromTELDATOR(XmlElement SourceNode)
        {
            AComponent oReturnComponent = null;

            // This receives the LineComponent node, which is the Component node's first child; a
            // node with another name, or one without a LineComponentType attribute, gives null.
            if (SourceNode.Name == ALineComponent.TELDATORRootNodeName)
            {
                XmlAttribute oTypeAttribute = SourceNode.GetAttributeNode("LineComponentType");
                if (oTypeAttribute != null)
                {
                    // Any failure in parsing the form name or loading the form is rethrown
                    // wrapped, with the original as the inner exception. Examples are an unknown
                    // name or a first child that is not an element.
                    try
                    {
                        switch ((LineComponentTypes)Enum.Parse(typeof(LineComponentTypes), oTypeAttribute.Value))
                        {
                            case LineComponentTypes.StartPointEndPoint:
                                oReturnComponent = new StartPointEndPointLineComponent();
                                // The form's own node is the first child; the form's
                                // LoadFromTELDATOR climbs from it, so the inherited ID and link
                                // flag are read too.
                                oReturnComponent.LoadFromTELDATOR((XmlElement)SourceNode.FirstChild);
                                break;
                            case LineComponentTypes.StartPointLengthAngle:
                                oReturnComponent = new StartPointLengthAngleLineComponent();
                                oReturnComponent.LoadFromTELDATOR((XmlElement)SourceNode.FirstChild);
                                break;
                            case LineComponentTypes.LastPointLengthAngle:
                                oReturnComponent = new LastPointLengthAngleLineComponent();
                                oReturnComponent.LoadFromTELDATOR((XmlElement)SourceNode.FirstChild);
                                break;
                        }
                    }
                    catch (Exception e)
                    {
                        throw new Exception("Error occured while parsing XML document", e);
                    }
                }
            }
            return oReturnComponent;
        }

        public virtual LineComponentTypes LineComponentType { get { return LineComponentTypes.NotSpecified; } }

        public override ComponentTypes Type { get { return ComponentTypes.LineComponent; } }

        /// <summary>
        /// A new line of the NewType form with this one's identity and default geometry; null for a
        /// form with no class.
        /// </summary>
        public ALineComponent ConvertType(LineComponentTypes NewType)
        {
            ALineComponent oReturnComponent = null;
            switch (NewType)
            {
                case LineComponentTypes.StartPointEndPoint:
                    oReturnComponent = new StartPointEndPointLineComponent(
                        new TwoDimensionalPoint(new StaticValue("0", "Double"), new StaticValue("0", "Double")),
                        new TwoDimensionalPoint(new StaticValue("1", "Double"), new StaticValue("1", "Double")));
                    break;
                case LineComponentTypes.StartPointLengthAngle:
                    oReturnComponent = new StartPointLengthAngleLineComponent(
                        new TwoDimensionalPoint(new StaticValue("0", "Double"), new StaticValue("0", "Double")),
                        new StaticValue("1", "Double"), new StaticValue("0", "Double"));
                    break;
                case LineComponentTypes.LastPointLengthAngle:
                    oReturnComponent = new LastPointLengthAngleLineComponent(new StaticValue("1", "Double"), new StaticValue("0", "Double"));
                    break;
            }
            // Only identity is copied, not geometry, so converting replaces the old points and
            // values with the defaults above.
            if (oReturnComponent != null)
            {
                oReturnComponent.UniqueID = this.UniqueID;
                oReturnComponent.ID = this.ID;
                oReturnComponent.LinkStartPointToLastEndPoint = this.LinkStartPointToLastEndPoint;
            }
            return oReturnComponent;
        }

        public override void LoadFromTELDATOR(XmlElement SourceNode)
        {
            // A form's loader calls this with the LineComponent node, and its parent is the
            // Component node that AComponent reads; a node without an element parent is ignored.
            if (SourceNode.ParentNode != null && SourceNode.ParentNode is XmlElement)
                base.LoadFromTELDATOR((XmlElement)SourceNode.ParentNode);
        }

        public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            XmlElement oXmlElement = base.GenerateTELDATOR(ParentDocument, ParentNode);

            // TELDATORRootNodeName resolves to this class's "LineComponent", not the base's
            // "Component". The node goes under the deepest node of what the base built, and the
            // top node is returned so the caller can attach the whole tree.
            XmlElement oRootNode = ParentDocument.CreateElement(TELDATORRootNodeName);
            oRootNode.SetAttribute("LineComponentType", LineComponentType.ToString());
            CoreRoutines.GetDeepestChild(oXmlElement).AppendChild(oRootNode);

            return oXmlElement;
        }
    }
}
