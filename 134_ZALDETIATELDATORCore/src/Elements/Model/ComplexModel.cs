/*
 * Holds a composite model as two binding lists, child model details and the connections between
 * them, on top of the base AModel data. It copies, deep-copies, and reads and writes these lists
 * as TELDATOR XML. Copy shares the source's detail objects, while DeepCopy adds a DeepClone of
 * each one. GenerateTELDATOR lets the base build the outer node and then prepends a ComplexModel
 * element to it. LoadFromTELDATOR expects that inner element and reads the base data from its
 * parent.
 */
using System;
using System.ComponentModel;
using System.Xml;

namespace ZALDETIA.TELDATORCore.Elements.Model
{
	/// <summary>
	/// A model made of other models (its child model details) joined at their connection points
	/// (its model connections)
	/// </summary>
	public class ComplexModel : AModel
	{
		/// <summary>
		/// Root node of this element's TELDATOR
		/// </summary>
		public new const string TELDATORRootNodeName = "ComplexModel";

		/// <summary>
		/// The code here never replaces either list. Copy, DeepCopy and LoadFromTELDATOR clear and
		/// refill them in place, so anything bound to Models or ModelConnections keeps a valid
		/// reference.
		/// </summary>
		private BindingList<ComplexModelChildModelDetail> oModels = new BindingList<ComplexModelChildModelDetail>();
		private BindingList<ModelToModelDetail> oModelConnections = new BindingList<ModelToModelDetail>();

		/// <summary>
		/// The child models of this model
		/// </summary>
		public BindingList<ComplexModelChildModelDetail> Models { get { return this.oModels; } }

		/// <summary>
		/// The connections between the child models
		/// </summary>
		public BindingList<ModelToModelDetail> ModelConnections { get { return this.oModelConnections; } }

		public override ModelTypes Type { get { return ModelTypes.ComplexModel; } }

		public override object Clone()
		{
			ComplexModel CurrentClone = new ComplexModel();
			CurrentClone.Copy(this);
			return CurrentClone;
		}

		public override object DeepClone()
		{
			ComplexModel CurrentClone = new ComplexModel();
			CurrentClone.DeepCopy(this);
			return CurrentClone;
		}

		public override void Copy(object SourceObject)
		{
			base.Copy(SourceObject);
			ComplexModel SourceModel = (ComplexModel)SourceObject;
			this.Models.Clear();
			// The source's own detail instances are added, not copies, so an edit to a detail
			// shows in both models.
			foreach (ComplexModelChildModelDetail evalDetail in SourceModel.Models) { this.Models.Add(evalDetail); }
			this.ModelConnections.Clear();
			foreach (ModelToModelDetail evalDetail in SourceModel.ModelConnections) { this.ModelConnections.Add(evalDetail); }
		}

		public override void DeepCopy(object SourceObject)
		{
			base.DeepCopy(SourceObject);
			ComplexModel SourceModel = (ComplexModel)SourceObject;
			this.Models.Clear();
			foreach (ComplexModelChildModelDetail evalDetail in SourceModel.Models) { this.Models.Add((ComplexModelChildModelDetail)evalDetail.DeepClone()); }
			this.ModelConnections.Clear();
			foreach (ModelToModelDetail evalDetail in SourceModel.ModelConnections) { this.ModelConnections.Add((ModelToModelDetail)evalDetail.DeepClone()); }
		}

		/// <summary>
		/// Loads the model from its "ComplexModel" node; the base model data is read from the parent
		/// "Model" node
		/// </summary>
		public override void LoadFromTELDATOR(XmlElement SourceNode)
		{
			// The base data is read only when SourceNode has an element parent. For the document
			// element the parent is the XmlDocument itself, so the base load is skipped and only
			// the lists are read.
			if ((SourceNode.ParentNode != null) && (SourceNode.ParentNode.NodeType == XmlNodeType.Element))
			{
				base.LoadFromTELDATOR((XmlElement)SourceNode.ParentNode);
			}

			// Any other node name leaves the lists untouched, and the switch ignores child
			// elements with unknown names.
			if (SourceNode.Name == TELDATORRootNodeName)
			{
				foreach (XmlElement evalElement in SourceNode.ChildNodes)
				{
					switch (evalElement.Name)
					{
						case "Models":
							// The list is cleared only when a Models element is present, so
							// loading XML without one keeps whatever the list already held.
							this.Models.Clear();
							foreach (XmlElement evalDetailElement in evalElement.ChildNodes)
							{
								ComplexModelChildModelDetail oDetail = new ComplexModelChildModelDetail();
								oDetail.LoadFromTELDATOR(evalDetailElement);
								this.Models.Add(oDetail);
							}
							break;

						case "ModelConnections":
							this.ModelConnections.Clear();
							foreach (XmlElement evalDetailElement in evalElement.ChildNodes)
							{
								ModelToModelDetail oDetail = new ModelToModelDetail();
								oDetail.LoadFromTELDATOR(evalDetailElement);
								this.ModelConnections.Add(oDetail);
							}
							break;
					}
				}
			}
		}

		/// <summary>
		/// The "ComplexModel" node is the first child of the "Model" node, which GetFromTELDATOR hands
		/// to LoadFromTELDATOR
		/// </summary>
		public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
		{
			XmlElement RootNode = base.GenerateTELDATOR(ParentDocument, ParentNode);

			XmlElement ComplexModelElement = ParentDocument.CreateElement(TELDATORRootNodeName);

			// An empty list writes no Models element at all, which on load leaves the list as it
			// was instead of clearing it.
			if (this.Models.Count > 0)
			{
				ComplexModelElement.AppendChild(ParentDocument.CreateElement("Models"));
				foreach (ComplexModelChildModelDetail evalDetail in this.Models)
				{
					// LastChild is the Models element appended just above, so each detail's node
					// goes under it; ModelConnections follows the same pattern.
					ComplexModelElement.LastChild.AppendChild(evalDetail.GenerateTELDATOR(ParentDocument, ComplexModelElement.LastChild));
				}
			}

			if (this.ModelConnections.Count > 0)
			{
				ComplexModelElement.AppendChild(ParentDocument.CreateElement("ModelConnections"));
				foreach (ModelToModelDetail evalDetail in this.ModelConnections)
				{
					ComplexModelElement.LastChild.AppendChild(evalDetail.GenerateTELDATOR(ParentDocument, ComplexModelElement.LastChild));
				}
			}

			// PrependChild puts ComplexModel first under the base node, ahead of whatever
			// base.GenerateTELDATOR wrote there.
			RootNode.PrependChild(ComplexModelElement);

			return RootNode;
		}
	}
}
