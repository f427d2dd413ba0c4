using System;
using System.Xml;

namespace ZALDETIA.TELDATORCore.Elements.Mutator
{
	/// <summary>
	/// A mutator of any state
	/// </summary>
	public class BlankMutator : AMutator
	{
		/// <summary>
		/// Root node of this element’s TELDATOR
		/// </summary>
		public const string TELDATORRootNodeName = "BlankMutator";

		//-----
		//
		//	Properties
		//
		//-----
		#region Properties

		/// <summary>
		/// Returns the type of this object
		/// </summary>
		public override MutatorTypes Type
		{
			get
			{
				// GetFromTELDATOR maps this value back to the BlankMutator class.
				return MutatorTypes.BlankMutator;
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
			BlankMutator CurrentClone = 
				new BlankMutator();

			CurrentClone.Copy(this);

			return CurrentClone;
		}
		/// <summary>
		/// Clone this object (deep)
		/// </summary>
		/// <returns>New object with all properties copied (deep) from this object</returns>
		public override object DeepClone()
		{
			BlankMutator CurrentClone = 
				new BlankMutator();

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
				// A BlankMutator has no data of its own; everything is loaded by the base class
				// from the enclosing Mutator element.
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
			// Generate core mutator stuff

			System.Xml.XmlElement RootNode = 
				base.GenerateTELDATOR(ParentDocument, ParentNode);

			// BlankMutator

			System.Xml.XmlElement ShapeElement = 
				ParentDocument.CreateElement(TELDATORRootNodeName);

			// The empty BlankMutator element must be the first child of the Mutator node, because
			// GetFromTELDATOR hands FirstChild to LoadFromTELDATOR.
			RootNode.AppendChild(ShapeElement);

			return RootNode;
		}

		#endregion

		#endregion
	}
}
