/*
 * A concrete scene kind that adds no data beyond the simple and complex models held by AScene. It
 * reports the GenericScene type, so the "Type" attribute written by the base lets
 * AScene.GetFromTELDATOR recreate it. It nests an empty GenericScene element inside the Scene
 * element, and loading climbs from a child of the Scene element back to its parent for the shared
 * data.
 */
using System;
using System.Xml;

namespace ZALDETIA.TELDATORCore.Elements.Scene
{
    public class GenericScene : AScene
    {
        public const string TELDATORRootNodeName = "GenericScene";

        #region Constructor

        public GenericScene() : base()
        {
        }

        #endregion

        #region Overrides

        /// <summary>
        /// Copy adds the source's model objects to this scene's lists, and the add handler in
        /// AScene then sets their ParentScene to this clone; DeepClone below gives the clone its
        /// own deep copies instead.
        /// </summary>
        public override object Clone()
        {
            GenericScene oElement = new GenericScene();
            oElement.Copy(this);
            return oElement;
        }
        public override object DeepClone()
        {
            GenericScene oElement = new GenericScene();
            oElement.DeepCopy(this);
            return oElement;
        }

        public override SceneTypes Type
        {
            get { return SceneTypes.GenericScene; }
        }

        /// <summary>
        /// Called with a child of the Scene element; the base call hands AScene the enclosing Scene
        /// element, where the models are read, and the inner GenericScene element itself carries no
        /// data.
        /// </summary>
        public override void LoadFromTELDATOR(XmlElement SourceNode)
        {
            // Call the default implementations
            if ((SourceNode.ParentNode != null) &&
                (SourceNode.ParentNode.NodeType == XmlNodeType.Element))
            {
                base.LoadFromTELDATOR((XmlElement)SourceNode.ParentNode);
            }

            // Is it our XML data?
            if (SourceNode.Name == TELDATORRootNodeName)
            {
                // Nothing so far...
            }
        }
        /// <summary>
        /// Returns the base's Scene element, not the inner one, so the caller appends the whole
        /// nested pair. The inner element comes after any Models and ComplexModels children, but
        /// loading still works because the base climbs to the Scene parent from whichever first
        /// child it gets.
        /// </summary>
        public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            // Create base XML node object
            XmlElement oBaseNode = base.GenerateTELDATOR(ParentDocument, ParentNode);

            // Create the XML node object
            XmlElement oReturnNode = ParentDocument.CreateElement(GenericScene.TELDATORRootNodeName);

            // Add the return node to its parent
            oBaseNode.AppendChild(oReturnNode);

            // Return the node
            return oBaseNode;
        }
        #endregion
    }
}
