using System;
using System.Xml;

namespace ZALDETIA.TELDATORCore.Elements.Model
{
	/// <summary>
	/// A simple model that can be shown in a scene
	/// </summary>
	public class SimpleModel : AModel
	{
		/// <summary>
		/// Root node of this element’s TELDATOR
		/// </summary>
		public const string TELDATORRootNodeName = "SimpleModel";

		//-----
		//
		//	Properties
		//
		//-----
		#region Properties

		/// <summary>
		/// Type of this model
		/// </summary>
        public override ModelTypes Type
        {
            get
            {
                // A fixed value, so a SimpleModel always reports this type whatever data it
                // carries.
                return ModelTypes.SimpleModel;
            }
        }
		#endregion

		//-----
		//
		//	Methods
		//
		//-----
		#region Methods

		#region TELDATORCore.Elements.AEDMLElement Interface
		/// <summary>
		/// Clone this object
		/// </summary>
		/// <returns>New object with properties equal to this object</returns>
		public override object Clone()
		{
			// The clone comes from Copy, which this class does not override; AModel's Copy decides
			// how deep it goes.
			SimpleModel CurrentClone = new SimpleModel();

			CurrentClone.Copy(this);

			return CurrentClone;
		}
		/// <summary>
		/// Clone this object (deep)
		/// </summary>
		/// <returns>New object with all properties copied (deep) from this object</returns>
		public override object DeepClone()
		{
			SimpleModel CurrentClone = new SimpleModel();

			CurrentClone.DeepCopy(this);

			return CurrentClone;
		}

		/// <summary>
		/// Loads this element from a specified XML element
		/// </summary>
		/// <param name="SourceNode">The XML element corresponding to this element to load from</param>
		public override void LoadFromTELDATOR(System.Xml.XmlElement SourceNode)
		{
			// Verify that we have a correct parent node to pass 
			// to the inherited method

			if ((SourceNode.ParentNode != null) && (SourceNode.ParentNode.NodeType == XmlNodeType.Element))
			{
				// All model data lives on the enclosing element that the base class reads; this
				// type adds nothing of its own to load.
				base.LoadFromTELDATOR((System.Xml.XmlElement) SourceNode.ParentNode);
			}
		}
		/// <summary>
		/// Generates the TELDATOR for this element and appends new child node to the specified Parent node
		/// </summary>
		/// <param name="ParentDocument">The XML Document that the new node will be added to</param>
		/// <param name="ParentNode">The XML Node that the TELDATOR nodes will be appended to</param>
		/// <returns>The TELDATOR Element generated</returns>
		public override System.Xml.XmlElement 
			GenerateTELDATOR(System.Xml.XmlDocument ParentDocument, 
						 System.Xml.XmlNode ParentNode)
		{
			// Generate core model stuff

			System.Xml.XmlElement RootNode = 
				base.GenerateTELDATOR(ParentDocument, ParentNode);

			// SimpleModel

			System.Xml.XmlElement SimpleModelElement = 
				ParentDocument.CreateElement(TELDATORRootNodeName);

			// The SimpleModel element is an empty marker nested under the base model's root. That
			// root element, not the marker, is returned.
			RootNode.AppendChild(SimpleModelElement);

			return RootNode;
		}

		#endregion

		#endregion
	}
}
