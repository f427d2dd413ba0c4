using System;
using System.Xml;

using ZALDETIA.TELDATORCore.Elements.Scene;
using ZALDETIA.TELDATORCore.Elements.Value;

namespace ZALDETIA.TELDATORCore.Elements.Model
{
	/// <summary>
	/// Provides detail about a model to model connection/relation set on a complex model
	/// </summary>
	public class ModelToModelDetail : AEDMLElement
	{
		/// <summary>
		/// Root node of this element’s TELDATOR
		/// </summary>
		public const string TELDATORRootNodeName = "ModelToModelConnection";

		//-----
		//
		//	Properties
		//
		//-----
		#region Properties

		ComplexModelChildModelDetail oModelA = null;
		/// <summary>
		/// Model A in this model to model relation
		/// </summary>
		public ComplexModelChildModelDetail ModelA
		{
			get
			{
				return oModelA;
			}
			set
			{
				if (oModelA != value)
				{
					oModelA = value;
					OnModelAChanged();

					OnPropertyChanged("ModelA");
				}
			}
		}
		#region Event Firing Code
		/// <summary>
		/// Fires when a property value is changed in order to notify parent objects
		/// </summary>
		public event System.EventHandler ModelAChanged;

		/// <summary>
		/// Fires the <see cref="ModelAChanged"/> event.
		/// </summary>
		protected virtual void OnModelAChanged()
		{
			if (ModelAChanged != null)
			{
				ModelAChanged(this, new EventArgs());
			}
		}
		#endregion

		ComplexModelChildModelDetail oModelB = null;
		/// <summary>
		/// Model B in this model to model relation
		/// </summary>
		public ComplexModelChildModelDetail ModelB
		{
			get
			{
				return oModelB;
			}
			set
			{
				if (oModelB != value)
				{
					oModelB = value;
					OnModelBChanged();

					OnPropertyChanged("ModelB");
				}
			}
		}
		#region Event Firing Code
		/// <summary>
		/// Fires when a property value is changed in order to notify parent objects
		/// </summary>
		public event System.EventHandler ModelBChanged;

		/// <summary>
		/// Fires the <see cref="ModelBChanged"/> event.
		/// </summary>
		protected virtual void OnModelBChanged()
		{
			if (ModelBChanged != null)
			{
				ModelBChanged(this, new EventArgs());
			}
		}
		#endregion

		ZALDETIA.TELDATORCore.Elements.ConnectionPoint.AConnectionPoint oModelAConnectionPoint = null;
		/// <summary>
		/// Model A connection point
		/// </summary>
		public ZALDETIA.TELDATORCore.Elements.ConnectionPoint.AConnectionPoint ModelAConnectionPoint
		{
			get
			{
				return oModelAConnectionPoint;
			}
			set
			{
				if (oModelAConnectionPoint != value)
				{
					oModelAConnectionPoint = value;
					OnModelAConnectionPointChanged();

					OnPropertyChanged("ModelAConnectionPoint");
				}
			}
		}
		#region Event Firing Code
		/// <summary>
		/// Fires when a property value is changed in order to notify parent objects
		/// </summary>
		public event System.EventHandler ModelAConnectionPointChanged;

		/// <summary>
		/// Fires the <see cref="ModelAConnectionPointChanged"/> event.
		/// </summary>
		protected virtual void OnModelAConnectionPointChanged()
		{
			if (ModelAConnectionPointChanged != null)
			{
				ModelAConnectionPointChanged(this, new EventArgs());
			}
		}
		#endregion

		ZALDETIA.TELDATORCore.Elements.ConnectionPoint.AConnectionPoint oModelBConnectionPoint = null;
		/// <summary>
		/// Model B connection point
		/// </summary>
		public ZALDETIA.TELDATORCore.Elements.ConnectionPoint.AConnectionPoint ModelBConnectionPoint
		{
			get
			{
				return oModelBConnectionPoint;
			}
			set
			{
				if (oModelBConnectionPoint != value)
				{
					oModelBConnectionPoint = value;
					OnModelBConnectionPointChanged();

					OnPropertyChanged("ModelBConnectionPoint");
				}
			}
		}
		#region Event Firing Code
		/// <summary>
		/// Fires when a property value is changed in order to notify parent objects
		/// </summary>
		public event System.EventHandler ModelBConnectionPointChanged;

		/// <summary>
		/// Fires the <see cref="ModelBConnectionPointChanged"/> event.
		/// </summary>
		protected virtual void OnModelBConnectionPointChanged()
		{
			if (ModelBConnectionPointChanged != null)
			{
				ModelBConnectionPointChanged(this, new EventArgs());
			}
		}
		#endregion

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
			// This is a shallow clone: both endpoints and both connection points are shared with
			// the source.
			ModelToModelDetail CurrentClone = 
				new ModelToModelDetail();

			CurrentClone.Copy(this);

			return CurrentClone;
		}
		/// <summary>
		/// Clone this object (deep)
		/// </summary>
		/// <returns>New object with all properties copied (deep) from this object</returns>
		public override object DeepClone()
		{
			ModelToModelDetail CurrentClone = 
				new ModelToModelDetail();

			CurrentClone.DeepCopy(this);

			return CurrentClone;
		}

		/// <summary>
		/// Copies all property values from specified model element
		/// </summary>
		/// <param name="SourceObject">Model element to copy properties from</param>
		public override void Copy(object SourceObject)
		{
			base.Copy(SourceObject);

			ModelToModelDetail SourceModelToModelDetail = 
				(ModelToModelDetail) SourceObject;

			// Fields are assigned directly, so copying raises none of the change events.
			this.oModelA = 
				SourceModelToModelDetail.oModelA;

			this.oModelB = 
				SourceModelToModelDetail.oModelB;

			this.oModelAConnectionPoint = 
				SourceModelToModelDetail.oModelAConnectionPoint;

			this.oModelBConnectionPoint = 
				SourceModelToModelDetail.oModelBConnectionPoint;
		}
		/// <summary>
		/// Copies all property values from specified model element (deep)
		/// </summary>
		/// <param name="SourceObject">Model element to copy properties from deeply</param>
		public override void DeepCopy(object SourceObject)
		{
			base.DeepCopy(SourceObject);

			ModelToModelDetail SourceModelToModelDetail = 
				(ModelToModelDetail) SourceObject;

			// Each endpoint is deep cloned, so each copy also receives a deep copy of the model it
			// references, as ComplexModelChildModelDetail.DeepCopy does. A null source entry
			// leaves the target's existing value in place.
			if (SourceModelToModelDetail.oModelA != null)
			{
				this.oModelA = 
					(ComplexModelChildModelDetail) 
					SourceModelToModelDetail.oModelA.DeepClone();
			}

			if (SourceModelToModelDetail.oModelB != null)
			{
				this.oModelB = 
					(ComplexModelChildModelDetail) 
					SourceModelToModelDetail.oModelB.DeepClone();
			}

			if (SourceModelToModelDetail.oModelAConnectionPoint != null)
			{
				this.oModelAConnectionPoint = 
					(ZALDETIA.TELDATORCore.Elements.ConnectionPoint.AConnectionPoint) 
					SourceModelToModelDetail.oModelAConnectionPoint.DeepClone();
			}

			if (SourceModelToModelDetail.oModelBConnectionPoint != null)
			{
				this.oModelBConnectionPoint = 
					(ZALDETIA.TELDATORCore.Elements.ConnectionPoint.AConnectionPoint) 
					SourceModelToModelDetail.oModelBConnectionPoint.DeepClone();
			}
		}

		/// <summary>
		/// Loads this element from a specified XML element
		/// </summary>
		/// <param name="SourceNode">The XML element corresponding to this element to load from</param>
		public override void LoadFromTELDATOR(System.Xml.XmlElement SourceNode)
		{
			// Verify that we have a correct parent node to pass 
			// to the inherited method

			if ((SourceNode.ParentNode != null) && 
				(SourceNode.ParentNode.NodeType == XmlNodeType.Element))
			{
				// The base class reads its data from the enclosing element, so this node must be
				// attached to an element parent.
				base.LoadFromTELDATOR((System.Xml.XmlElement) SourceNode.ParentNode);
			}

			// Verify that we have the correct TELDATOR Root NOde name 
			// before loading

			if (SourceNode.Name == TELDATORRootNodeName)
			{
				//--
				// Child Nodes
				//--

				foreach (System.Xml.XmlElement currentChildNode in SourceNode.ChildNodes)
				{
					// Every child node is cast to XmlElement, so non-element children throw. Names
					// not listed below are ignored.
					switch (currentChildNode.Name)
					{
						case "ModelA":
							// Each endpoint is loaded into a fresh detail object. It has no parent
							// scene, so its model reference stays unresolved until a scene is
							// assigned.
							ComplexModelChildModelDetail CurrentModelA = 
								new ComplexModelChildModelDetail();

							// The endpoint's own element sits inside the ModelA wrapper, as
							// written by GenerateTELDATOR.
							CurrentModelA.LoadFromTELDATOR((XmlElement) currentChildNode.FirstChild);

							if (CurrentModelA != null)
							{
								this.ModelA = CurrentModelA;
							}

							break;

						case "ModelB":
							ComplexModelChildModelDetail CurrentModelB = 
								new ComplexModelChildModelDetail();

							CurrentModelB.LoadFromTELDATOR((XmlElement) currentChildNode.FirstChild);

							if (CurrentModelB != null)
							{
								this.ModelB = CurrentModelB;
							}

							break;

						case "ModelAConnectionPoint":
							// The concrete connection point type is chosen by
							// AConnectionPoint.GetFromTELDATOR from the first child of the wrapper.
							this.ModelAConnectionPoint 
								= ZALDETIA.TELDATORCore.Elements.ConnectionPoint.AConnectionPoint.GetFromTELDATOR(
									(XmlElement) currentChildNode.FirstChild);

							break;

						case "ModelBConnectionPoint":
							this.ModelBConnectionPoint 
								= ZALDETIA.TELDATORCore.Elements.ConnectionPoint.AConnectionPoint.GetFromTELDATOR(
									(XmlElement) currentChildNode.FirstChild);

							break;
					}
				}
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
			// Create our root node

			System.Xml.XmlElement RootNode = 
				ParentDocument.CreateElement(TELDATORRootNodeName);

			//--
			// Child Nodes
			//--

			// Model A
			if (this.ModelA != null)
			{
				// Each part is written inside a named wrapper element, and LoadFromTELDATOR reads it
				// back by that wrapper name. Null parts are omitted entirely.
				RootNode.AppendChild(
					ParentDocument.CreateElement("ModelA"));

				RootNode.LastChild.AppendChild(
					this.ModelA.GenerateTELDATOR(ParentDocument, RootNode.LastChild));
			}

			// Model B
			if (this.ModelB != null)
			{
				RootNode.AppendChild(
					ParentDocument.CreateElement("ModelB"));

				RootNode.LastChild.AppendChild(
					this.ModelB.GenerateTELDATOR(ParentDocument, RootNode.LastChild));
			}

			// ModelAConnectionPoint
			if (this.ModelAConnectionPoint != null)
			{
				RootNode.AppendChild(
					ParentDocument.CreateElement("ModelAConnectionPoint"));

				RootNode.LastChild.AppendChild(
					this.ModelAConnectionPoint.GenerateTELDATOR(ParentDocument, RootNode.LastChild));
			}

			// ModelBConnectionPoint
			if (this.ModelBConnectionPoint != null)
			{
				RootNode.AppendChild(
					ParentDocument.CreateElement("ModelBConnectionPoint"));

				RootNode.LastChild.AppendChild(
					this.ModelBConnectionPoint.GenerateTELDATOR(ParentDocument, RootNode.LastChild));
			}

			// The root is returned without being appended to ParentNode; the caller attaches it.
			return RootNode;
		}

		#endregion

		#endregion
	}
}
