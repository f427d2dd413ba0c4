using System;
using System.Xml;

using ZALDETIA.TELDATORCore.Elements.Scene;
using ZALDETIA.TELDATORCore.Elements.Value;

namespace ZALDETIA.TELDATORCore.Elements.Model
{
	/// <summary>
	/// Provides detail about a complex model child model reference
	/// </summary>
	public class ComplexModelChildModelDetail : AEDMLElement
	{
		/// <summary>
		/// Root node of this element’s TELDATOR
		/// </summary>
		public const string TELDATORRootNodeName = "ComplexModelChildModelDetail";

		//-----
		//
		//	Properties
		//
		//-----
		#region Properties
		AScene oParentScene = null;
		/// <summary>
		/// The parent scene
		/// </summary>
		public AScene ParentScene
		{
			get
			{
				return oParentScene;
			}
			set
			{
				if (oParentScene != value)
				{
					oParentScene = value;
					// Resolving the referenced model comes before the change notification, so that
					// listeners already see the model found in the new scene.
					OnParentSceneChanged();

					OnPropertyChanged("ParentScene");
				}
			}
		}
		#region Event Firing Code
		/// <summary>
		/// Fires when a property value is changed in order to notify parent objects
		/// </summary>
		public event System.EventHandler ParentSceneChanged;

		/// <summary>
		/// Fires the <see cref="ParentSceneChanged"/> event.
		/// </summary>
		protected virtual void OnParentSceneChanged()
		{
			// The model is looked up again whenever the scene changes, because the current
			// reference may belong to the previous scene.
			this.ResetAssignedModel();
			if (ParentSceneChanged != null)
			{
				ParentSceneChanged(this, new EventArgs());
			}
		}
		#endregion

		/// <summary>
		/// A value of -1 means no backend ID has been assigned. Matches only compares backend IDs
		/// when both sides are above zero.
		/// </summary>
		int iModelBackendID = -1;
		/// <summary>
		/// Actual ID of the related model
		/// </summary>
		public int ModelBackendID
		{
			get
			{
				return iModelBackendID;
			}
			set
			{
				if (iModelBackendID != value)
				{
					iModelBackendID = value;
					OnPropertyChanged("ModelBackendID");
				}
			}
		}
		string sModelID = "";
		/// <summary>
		/// ID of the model this element is referencing
		/// </summary>
		public string ModelID
		{
			get
			{
				return sModelID;
			}
			set
			{
				if (sModelID != value)
				{
					sModelID = value;
					// Setting the ID re-resolves Model against the parent scene before the
					// ModelIDChanged and PropertyChanged events fire.
					OnModelIDChanged();

					OnPropertyChanged("ModelID");
				}
			}
		}
		#region Event Firing Code
		/// <summary>
		/// Fires when a property value is changed in order to notify parent objects
		/// </summary>
		public event System.EventHandler ModelIDChanged;

		/// <summary>
		/// Fires the <see cref="ModelIDChanged"/> event.
		/// </summary>
		protected virtual void OnModelIDChanged()
		{
			// The lookup depends on both ParentScene and ModelID, so changing either one triggers
			// it.
			this.ResetAssignedModel();
			if (ModelIDChanged != null)
			{
				ModelIDChanged(this, new EventArgs());
			}
		}
		#endregion

		/// <summary>
		/// When set directly, this field is not checked against ModelID; a later change of ModelID
		/// or ParentScene may replace it.
		/// </summary>
		Model.AModel oModel = null;
		/// <summary>
		/// Model this element is referencing
		/// </summary>
		public Model.AModel Model
		{
			get
			{
				return oModel;
			}
			set
			{
				if (oModel != value)
				{
					// Assigning Model does not update ModelID, so the two can disagree until
					// ModelID is set again.
					oModel = value;
					OnPropertyChanged("Model");
				}
			}
		}

		string sChildID = "";
		/// <summary>
		/// The reference ID of this child model from the parent model
		/// This is the reference used from scripts and in TELDATOR to identify this child
		/// </summary>
		public string ChildID
		{
			get
			{
				return sChildID;
			}
			set
			{
				if (sChildID != value)
				{
					sChildID = value;
					// ChildID does not take part in model lookup, so changing it only raises
					// events.
					OnChildIDChanged();

					OnPropertyChanged("ChildID");
				}
			}
		}
		#region Event Firing Code
		/// <summary>
		/// Fires when a property value is changed in order to notify parent objects
		/// </summary>
		public event System.EventHandler ChildIDChanged;

		/// <summary>
		/// Fires the <see cref="ChildIDChanged"/> event.
		/// </summary>
		protected virtual void OnChildIDChanged()
		{
			if (ChildIDChanged != null)
			{
				ChildIDChanged(this, new EventArgs());
			}
		}
		#endregion

		ZALDETIA.TELDATORCore.Elements.Value.AValue oRotationalAngle = null;
		/// <summary>
		/// Rotational angle to apply to this child model
		/// </summary>
		public ZALDETIA.TELDATORCore.Elements.Value.AValue RotationalAngle
		{
			get
			{
				return oRotationalAngle;
			}
			set
			{
				if (oRotationalAngle != value)
				{
					oRotationalAngle = value;
					OnRotationalAngleChanged();

					OnPropertyChanged("RotationalAngle");
				}
			}
		}
		#region Event Firing Code
		/// <summary>
		/// Fires when a property value is changed in order to notify parent objects
		/// </summary>
		public event System.EventHandler RotationalAngleChanged;

		/// <summary>
		/// Fires the <see cref="RotationalAngleChanged"/> event.
		/// </summary>
		protected virtual void OnRotationalAngleChanged()
		{
			if (RotationalAngleChanged != null)
			{
				RotationalAngleChanged(this, new EventArgs());
			}
		}
		#endregion

		bool bMirror = false;
		/// <summary>
		/// Whether or not this child model is mirrored on the Y axis
		/// </summary>
		public bool Mirror
		{
			get
			{
				return bMirror;
			}
			set
			{
				if (bMirror != value)
				{
					bMirror = value;
					OnPropertyChanged("Mirror");
				}
			}
		}

		bool bFlip = false;
		/// <summary>
		/// Whether or not this child model is flipped on the X axis
		/// </summary>
		public bool Flip
		{
			get
			{
				return bFlip;
			}
			set
			{
				if (bFlip != value)
				{
					bFlip = value;
					OnPropertyChanged("Flip");
				}
			}
		}

		bool bVisible = true;
		/// <summary>
		/// Whether or not this child model is visible
		/// </summary>
		public bool Visible
		{
			get
			{
				return bVisible;
			}
			set
			{
				if (bVisible != value)
				{
					bVisible = value;
					// The event raised here is named VisibileStateChanged; subscribers must use
					// that spelling.
					OnVisibleStateChanged();

					OnPropertyChanged("Visible");
				}
			}
		}
		#region Event Firing Code
		/// <summary>
		/// Fires when a property value is changed in order to notify parent objects
		/// </summary>
		public event System.EventHandler VisibileStateChanged;

		/// <summary>
		/// Fires the <see cref="VisibileStateChanged"/> event.
		/// </summary>
		protected virtual void OnVisibleStateChanged()
		{
			if (VisibileStateChanged != null)
			{
				VisibileStateChanged(this, new EventArgs());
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

		/// <summary>
		/// Finds the model with the same ID as the model reference in this element
		/// </summary>
		private void ResetAssignedModel()
		{
			// With no parent scene nothing is resolved, and the current model reference is left
			// unchanged.
			if (this.ParentScene != null)
			{
				foreach (ZALDETIA.TELDATORCore.Elements.Model.AModel currentModel in this.ParentScene.Models)
				{
					// The first scene model whose ID equals ModelID wins, so duplicate IDs in a
					// scene resolve to the earliest one. If nothing matches, the previous
					// reference is kept rather than cleared.
					if (currentModel.ID == this.ModelID)
					{
						// The field is written directly, so resolving a model raises no Model
						// property-change notification.
						this.oModel = currentModel;

						break;
					}
				}
			}
		}

		#region TELDATORCore.Elements.AEDMLElement Interface
		/// <summary>
		/// Clone this object
		/// </summary>
		/// <returns>New object with properties equal to this object</returns>
		public override object Clone()
		{
			// This is a shallow clone: the clone shares the Model, RotationalAngle and ParentScene
			// instances with the source.
			ComplexModelChildModelDetail CurrentClone = 
				new ComplexModelChildModelDetail();

			CurrentClone.Copy(this);

			return CurrentClone;
		}
		/// <summary>
		/// Clone this object (deep)
		/// </summary>
		/// <returns>New object with all properties copied (deep) from this object</returns>
		public override object DeepClone()
		{
			ComplexModelChildModelDetail CurrentClone = 
				new ComplexModelChildModelDetail();

			CurrentClone.DeepCopy(this);

			return CurrentClone;
		}

		/// <summary>
		/// Copies all property values from specified child model element
		/// </summary>
		/// <param name="SourceObject">Child model element to copy properties from</param>
		public override void Copy(object SourceObject)
		{
			// Fields are assigned directly rather than through the setters, so copying raises no
			// events and does not re-resolve the model.
			base.Copy(SourceObject);

			ComplexModelChildModelDetail SourceChildModelDetail = 
				(ComplexModelChildModelDetail) SourceObject;

			this.oParentScene = 
				SourceChildModelDetail.oParentScene;

			this.oModel = 
				SourceChildModelDetail.oModel;

			this.iModelBackendID = 
				SourceChildModelDetail.iModelBackendID;

			this.sModelID = 
				SourceChildModelDetail.sModelID;

			this.sChildID = 
				SourceChildModelDetail.sChildID;

			this.oRotationalAngle = 
				SourceChildModelDetail.oRotationalAngle;

			this.bMirror =
				SourceChildModelDetail.bMirror;

			this.bFlip =
				SourceChildModelDetail.bFlip;

			this.bVisible =
				SourceChildModelDetail.bVisible;
		}
		/// <summary>
		/// Copies all property values from specified child model element (deep)
		/// </summary>
		/// <param name="SourceObject">Child model element to copy properties from deeply</param>
		public override void DeepCopy(object SourceObject)
		{
			base.DeepCopy(SourceObject);

			ComplexModelChildModelDetail SourceChildModelDetail = 
				(ComplexModelChildModelDetail) SourceObject;

			// The parent scene is shared even in a deep copy, because it is the context the
			// reference lives in and not owned data.
			this.oParentScene = 
				SourceChildModelDetail.oParentScene;

			// When the source has no model, the target keeps whatever model it already had instead
			// of being set to null.
			if (SourceChildModelDetail.oModel != null)
			{
				// The model is deep cloned, so this copy no longer points at the scene's own
				// instance until ModelID or ParentScene changes and triggers a new lookup.
				this.oModel = 
					(Model.AModel) SourceChildModelDetail.oModel.DeepClone();
			}

			this.iModelBackendID = 
				SourceChildModelDetail.iModelBackendID;

			this.sModelID = 
				SourceChildModelDetail.sModelID;

			this.sChildID = 
				SourceChildModelDetail.sChildID;

			// A null source angle leaves the target's existing angle in place.
			if (SourceChildModelDetail.oRotationalAngle != null)
			{
				this.oRotationalAngle = 
					(ZALDETIA.TELDATORCore.Elements.Value.AValue) SourceChildModelDetail.oRotationalAngle.DeepClone();
			}

			this.bMirror =
				SourceChildModelDetail.bMirror;

			this.bFlip =
				SourceChildModelDetail.bFlip;

			this.bVisible =
				SourceChildModelDetail.bVisible;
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
				// The base class loads its own data from the enclosing element, so this node must
				// still be attached to an element parent when it is loaded.
				base.LoadFromTELDATOR((System.Xml.XmlElement) SourceNode.ParentNode);
			}

			// Verify that we have the correct TELDATOR Root NOde name 
			// before loading

			if (SourceNode.Name == TELDATORRootNodeName)
			{
				//--
				// Attributes
				//--

				foreach (System.Xml.XmlAttribute currentAttribute in SourceNode.Attributes)
				{
					// Unknown attributes are ignored. Each recognised one goes through its setter,
					// so loading ModelID re-resolves the model if a parent scene is already set.
					switch (currentAttribute.Name)
					{
							//--
							// String Values
							//--

						case "ChildID":
							this.ChildID = currentAttribute.Value;
							break;

						case "ModelID":
							this.ModelID = currentAttribute.Value;
							break;

							//--
							// Int Values
							//--

						case "ModelBackendID":
							// int.Parse throws on a missing number or a non-numeric value. The
							// value is expected to be written by GenerateTELDATOR.
							this.ModelBackendID = int.Parse(currentAttribute.Value);
							break;

							//--
							// Bool Values
							//--

						case "Visible":
							// bool.Parse accepts "True"/"False" in any case, which matches the
							// output of bool.ToString in GenerateTELDATOR.
							this.Visible = bool.Parse(currentAttribute.Value);
							break;

						case "Mirror":
							this.Mirror = bool.Parse(currentAttribute.Value);
							break;

						case "Flip":
							this.Flip = bool.Parse(currentAttribute.Value);
							break;
					}
				}

				//--
				// Child Nodes
				//--

				foreach (System.Xml.XmlElement currentChildNode in SourceNode.ChildNodes)
				{
					// Every child node is cast to XmlElement by the foreach, so a comment or text
					// node here throws InvalidCastException.
					switch (currentChildNode.Name)
					{
						case "RotationalAngle":
							// The value's own element is the first child of the RotationalAngle
							// wrapper, which mirrors the layout written by GenerateTELDATOR.
							this.RotationalAngle = ZALDETIA.TELDATORCore.Elements.Value.AValue.GetFromTELDATOR(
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
			// Attributes
			//--

			RootNode.SetAttribute("ChildID", this.ChildID);
			RootNode.SetAttribute("ModelID", this.ModelID);
			// Stored as a decimal string so that LoadFromTELDATOR can read it back with int.Parse. An
			// unset ID is written as "-1".
			RootNode.SetAttribute("ModelBackendID", this.ModelBackendID.ToString());
			// bool.ToString writes "True" or "False", which bool.Parse reads back.
			RootNode.SetAttribute("Visible", this.Visible.ToString());
			RootNode.SetAttribute("Mirror", this.Mirror.ToString());
			RootNode.SetAttribute("Flip", this.Flip.ToString());

			//--
			// Child Nodes
			//--

			// RotationalAngle
			if (this.RotationalAngle != null)
			{
				// The angle is written inside a RotationalAngle wrapper element. LoadFromTELDATOR
				// expects this same nesting when it reads the value back.
				RootNode.AppendChild(
					ParentDocument.CreateElement("RotationalAngle"));

				// The wrapper is the last child appended, so LastChild refers to it both as the
				// parent argument and as the append target.
				RootNode.LastChild.AppendChild(
					this.RotationalAngle.GenerateTELDATOR(ParentDocument, RootNode.LastChild));
			}

			// The root is returned without being appended; the caller decides where to attach it.
			return RootNode;
		}

		/// <summary>
		/// Determines whether the current child model element matches a specified one
		/// </summary>
		/// <param name="Other">The child model to check for a match</param>
		/// <returns>True if the child models match</returns>
		public bool Matches(ComplexModelChildModelDetail Other)
		{
			// Child model matches if model matches and child ID matches

			if ((this.iModelBackendID > 0) && (Other.iModelBackendID > 0))
			{
				// Backend IDs are compared only when both are positive. For example, 5 and 5 match
				// even if the ChildIDs differ.
				return (this.iModelBackendID == Other.iModelBackendID);
			}
			else
			{
				// When either side lacks a positive backend ID, for example -1 and 7, the ChildIDs
				// are compared instead with ordinal string equality.
				return (this.sChildID == Other.sChildID);
			}
		}

		#endregion

		#endregion
	}
}
