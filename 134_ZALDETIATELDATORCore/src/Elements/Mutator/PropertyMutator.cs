using System;
using System.Collections.Generic;
using System.CodeDom;
using System.Xml;

using ZALDETIA.TELDATORCore.Elements.Value;

namespace ZALDETIA.TELDATORCore.Elements.Mutator
{
	/// <summary>
	/// A mutator with the ability to set a property value
	/// </summary>
	public class PropertyMutator : AMutator
	{
		/// <summary>
		/// Root node of this element’s TELDATOR
		/// </summary>
		public const string TELDATORRootNodeName = "PropertyMutator";

		//-----
		//
		//	Constructors
		//
		//-----
		#region Constructors

		/// <summary>
		/// Creates an empty property mutator
		/// </summary>
		public PropertyMutator()
		{
		}
		/// <summary>
		/// Creates a property mutator with a target property
		/// </summary>
		/// <param name="NewTargetProperty">Target property of mutator</param>
		public PropertyMutator(ZALDETIA.TELDATORCore.Elements.Value.PropertyBindingValue NewTargetProperty)
			: this()
		{
			// The constructors assign the fields directly, so construction raises no
			// PropertyChanged notification.
			oTargetProperty = NewTargetProperty;
		}
		/// <summary>
		/// Creates a property mutator with a target property and a value to set it to
		/// </summary>
		/// <param name="NewTargetProperty">Target property of mutator</param>
		/// <param name="NewMutationValue">Value to set target property to</param>
		public PropertyMutator(
			ZALDETIA.TELDATORCore.Elements.Value.PropertyBindingValue NewTargetProperty,
			ZALDETIA.TELDATORCore.Elements.Value.AValue NewMutationValue)
			: this(NewTargetProperty)
		{
			oMutationValue = NewMutationValue;
		}

		#endregion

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
				return MutatorTypes.PropertyMutator;
			}
		}

		ZALDETIA.TELDATORCore.Elements.Value.PropertyBindingValue oTargetProperty = null;
		/// <summary>
		/// Target property of mutator
		/// </summary>
		public ZALDETIA.TELDATORCore.Elements.Value.PropertyBindingValue TargetProperty
		{
			get
			{
				return oTargetProperty;
			}
			set
			{
				// Unlike MutationValue, setting the target raises no PropertyChanged event.
				oTargetProperty = value;
			}
		}

		ZALDETIA.TELDATORCore.Elements.Value.AValue oMutationValue = null;
		/// <summary>
		/// Value to set target property to
		/// </summary>
		public ZALDETIA.TELDATORCore.Elements.Value.AValue MutationValue
		{
			get
			{
				return oMutationValue;
			}
			set
			{
				oMutationValue = value;

				// This fires on every assignment, even when the same value is assigned again.
				OnPropertyChanged("MutationValue");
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
			PropertyMutator CurrentClone = 
				new PropertyMutator();

			CurrentClone.Copy(this);

			return CurrentClone;
		}
		/// <summary>
		/// Clone this object (deep)
		/// </summary>
		/// <returns>New object with all properties copied (deep) from this object</returns>
		public override object DeepClone()
		{
			PropertyMutator CurrentClone = 
				new PropertyMutator();

			CurrentClone.DeepCopy(this);

			return CurrentClone;
		}

		/// <summary>
		/// Copies all property values from specified mutator element
		/// </summary>
		/// <param name="SourceObject">Mutator element to copy properties from</param>
		public override void Copy(object SourceObject)
		{
			base.Copy(SourceObject);

			PropertyMutator SourceMutator = 
				(PropertyMutator) SourceObject;

			// This is a shallow copy: the target binding and the value are shared with the source.
			this.oTargetProperty = 
				SourceMutator.oTargetProperty;

			this.oMutationValue = 
				SourceMutator.oMutationValue;
		}
		/// <summary>
		/// Copies all property values from specified mutator element (deep)
		/// </summary>
		/// <param name="SourceObject">Mutator element to copy properties from deeply</param>
		public override void DeepCopy(object SourceObject)
		{
			base.DeepCopy(SourceObject);

			PropertyMutator SourceMutator = 
				(PropertyMutator) SourceObject;

			// A null source field leaves the target's existing value unchanged.
			if (SourceMutator.oTargetProperty != null)
			{
				this.oTargetProperty = 
					(ZALDETIA.TELDATORCore.Elements.Value.PropertyBindingValue) SourceMutator.oTargetProperty.DeepClone();
			}

			if (SourceMutator.oMutationValue != null)
			{
				this.oMutationValue = 
					(ZALDETIA.TELDATORCore.Elements.Value.AValue) SourceMutator.oMutationValue.DeepClone();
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

			if ((SourceNode.ParentNode != null) && (SourceNode.ParentNode.NodeType == XmlNodeType.Element))
			{
				// The base data lives on the enclosing Mutator element, so this node must be
				// attached to it.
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
					switch (currentChildNode.Name)
					{
						case "TargetProperty":
							AValue NewTargetProperty =
								ZALDETIA.TELDATORCore.Elements.Value.AValue.GetFromTELDATOR(
									(XmlElement) currentChildNode.FirstChild);

							// Any value type other than a property binding clears the target
							// instead of keeping the previous one. A null result from GetFromTELDATOR
							// throws NullReferenceException at this check.
							if (NewTargetProperty.Type == ValueTypes.PropertyBinding)
							{
								this.TargetProperty = (ZALDETIA.TELDATORCore.Elements.Value.PropertyBindingValue) NewTargetProperty;
							}
							else
							{
								this.TargetProperty = null;
							}
							break;

						case "MutationValue":
							// Any value type is accepted as the mutation value.
							this.MutationValue =
								ZALDETIA.TELDATORCore.Elements.Value.AValue.GetFromTELDATOR(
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
			// Generate core mutator stuff

			System.Xml.XmlElement RootNode = 
				base.GenerateTELDATOR(ParentDocument, ParentNode);

			// PropertyMutator

			System.Xml.XmlElement MutatorElement = 
				ParentDocument.CreateElement(TELDATORRootNodeName);

			// Child nodes

			// TargetProperty
			if (this.TargetProperty != null)
			{
				MutatorElement.AppendChild(
					ParentDocument.CreateElement("TargetProperty"));

				MutatorElement.LastChild.AppendChild(
					this.TargetProperty.GenerateTELDATOR(
						ParentDocument, 
						RootNode.LastChild));
			}

			// MutationValue
			if (this.MutationValue != null)
			{
				MutatorElement.AppendChild(
					ParentDocument.CreateElement("MutationValue"));

				MutatorElement.LastChild.AppendChild(
					this.MutationValue.GenerateTELDATOR(
						ParentDocument,
						RootNode.LastChild));
			}

			// The PropertyMutator element is appended last, after its children are built, and it
			// becomes the Mutator node's first child for GetFromTELDATOR.
			RootNode.AppendChild(MutatorElement);

			return RootNode;
		}

		/// <summary>
		/// Returns the CodeDom implementation for this mutator for script rendering
		/// </summary>
		/// <returns>CodeDom implementation of mutator object</returns>
		public override CodeStatement GenerateStatement()
		{
			// A statement is produced only when both parts exist and both yield expressions;
			// otherwise the result is null and the mutator contributes nothing.
			if ((this.TargetProperty != null) && (this.MutationValue != null))
			{
				CodeExpression TargetPropertyReference = this.TargetProperty.GenerateExpression();
				CodeExpression MutationValueReference = this.MutationValue.GenerateExpression();

				if ((TargetPropertyReference != null) && (MutationValueReference != null))
				{
					// This produces target = value, with the assignment left-hand side taken from
					// the property binding.
					return new CodeAssignStatement(
						TargetPropertyReference,
						MutationValueReference);
				}
			}

			return null;
		}
		/// <summary>
		/// Returns the CodeDom implementation for this mutator for pre script statements
		/// </summary>
		/// <returns>CodeDom implementation of mutator object</returns>
		public override System.CodeDom.CodeStatementCollection GeneratePreStatements()
		{
			CodeStatementCollection NewCollection = 
				new CodeStatementCollection();

			// Only the mutation value's pre-statements are gathered; the target property
			// contributes none.
			if (this.MutationValue != null)
			{
				NewCollection.AddRange(
					this.MutationValue.GeneratePreStatements());
			}

			return NewCollection;
		}

		/// <summary>
		/// Determines if the <see cref="AEDMLElement"/> is valid
		/// </summary>
		/// <param name="ValidationErrorMessage">The validation error message</param>
		/// <returns>
		/// true if valid otherwise false
		/// </returns>
		public override bool IsElementValid(ref string ValidationErrorMessage)
		{
			bool IsValid = true;

			// Child values are checked only if the base validation passes. Each child may
			// overwrite ValidationErrorMessage, so the last failing check's message is the one
			// kept.
			if (base.IsElementValid(ref ValidationErrorMessage))
			{
				// A missing target or value does not make the mutator invalid here, although
				// GenerateStatement then returns null.
				if (this.TargetProperty != null)
				{
					if (!this.TargetProperty.IsElementValid(ref ValidationErrorMessage))
					{
						IsValid = false;
					}
				}

				if (this.MutationValue != null)
				{
					if (!this.MutationValue.IsElementValid(ref ValidationErrorMessage))
					{
						IsValid = false;
					}
				}
			}
			else
			{
				IsValid = false;
			}

			return IsValid;
		}

		#endregion

		#endregion

	}
}
