using System;
using System.Xml;
using System.CodeDom;

namespace ZALDETIA.TELDATORCore.Elements.Mutator
{
	/// <summary>
	/// Provides an abstract base for mutator classes
	/// </summary>
	public abstract class AMutator : AEDMLElement
	{
		/// <summary>
		/// Root node of this element’s TELDATOR
		/// </summary>
		public const string TELDATORRootNodeName = "Mutator";

		#region Methods
		/// <summary>
		/// Retrieve a loaded mutator element from TELDATOR
		/// </summary>
		/// <param name="SourceNode">TELDATOR XmlElement to use as source</param>
		/// <returns>Loaded mutator element</returns>
		public static AMutator GetFromTELDATOR(System.Xml.XmlElement SourceNode)
		{
			// Stays null when the node name is wrong, the Type attribute is missing, or the type
			// is NotSpecified, so callers must handle a null result.
			AMutator NewMutator = null;

			// Verify we have a valid and consistent type

			if (SourceNode.Name == TELDATORRootNodeName)
			{
				XmlAttribute TypeAttribute =
					SourceNode.GetAttributeNode("Type");

				if (TypeAttribute != null)
				{
					try
					{
						// Enum.Parse is case-sensitive here, and it also accepts numeric strings.
						// An unknown name throws, and that is wrapped below.
						MutatorTypes NewType = 
							(MutatorTypes) Enum.Parse(typeof(MutatorTypes), TypeAttribute.Value);

						switch (NewType)
						{
							case MutatorTypes.PropertyMutator:
								NewMutator =
									new PropertyMutator();

								// The concrete loader receives the inner type-specific element. It
								// then climbs back to this Mutator node through ParentNode to load
								// the base data.
								NewMutator.LoadFromTELDATOR(
									(XmlElement) SourceNode.FirstChild);
								break;
							case MutatorTypes.BlankMutator:
								NewMutator =
									new BlankMutator();

								NewMutator.LoadFromTELDATOR(
									(XmlElement) SourceNode.FirstChild);
								break;
						}
					}
					catch (Exception ex)
					{
						// Any failure, including one inside the concrete loader, is rethrown with
						// the original as InnerException.
						throw new Exception("Error occured while parsing XML document", ex);
					}
				}
			}

			return NewMutator;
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
        public virtual MutatorTypes Type
        {
            get
            {
                // Subclasses override this. The value is written as the Type attribute, and
                // GetFromTELDATOR switches on it to choose the class.
                return MutatorTypes.NotSpecified;
            }
        }
		#endregion

		//-----
		//
		//	Methods
		//
		//-----
		#region Methods
		/// <summary>
		/// Returns the CodeDom implementation for this mutator for script rendering
		/// </summary>
		/// <returns>CodeDom implementation of mutator object</returns>
		public virtual System.CodeDom.CodeStatement GenerateStatement()
		{
			// A null result means this mutator produces no script statement, and callers must skip
			// it.
			return null;
		}
		/// <summary>
		/// Returns the CodeDom implementation for this mutator for pre script statements
		/// </summary>
		/// <returns>CodeDom implementation of mutator object</returns>
		public virtual System.CodeDom.CodeStatementCollection GeneratePreStatements()
		{
			// An empty collection, never null, so callers can AddRange the result without a check.
			return new System.CodeDom.CodeStatementCollection();
		}
		/// <summary>
		/// Returns the CodeDom implementation for this mutator for post script statements
		/// </summary>
		/// <returns>CodeDom implementation of mutator object</returns>
		public virtual System.CodeDom.CodeStatementCollection GeneratePostStatements()
		{
			return new System.CodeDom.CodeStatementCollection();
		}

		/// <summary>
		/// Creates a new mutator of a specified type that is the best match for this mutator of any type
		/// </summary>
		/// <param name="NewType">New type of mutator to create</param>
		/// <returns>A new mutator object</returns>
		public AMutator ConvertType(MutatorTypes NewType)
		{
			// The result stays null for NotSpecified or any type not listed below.
			AMutator NewMutator = null;

			switch (NewType)
			{
				case MutatorTypes.BlankMutator:
					NewMutator = new BlankMutator();

					// Ensure same state data

					NewMutator.UniqueID = this.UniqueID;
					// Only the UniqueID carries over, so the new mutator keeps its identity; all
					// other state starts from defaults.
					break;

				case MutatorTypes.PropertyMutator:
					NewMutator = new PropertyMutator();

					// Ensure same state data

					NewMutator.UniqueID = this.UniqueID;

					// Set defaults

					((PropertyMutator) NewMutator).TargetProperty =
						new Value.PropertyBindingValue(
							new TELDATORCore.Elements.Property.GenericProperty("", ""),
							"[CURRENT]");

					((PropertyMutator) NewMutator).MutationValue =
						new Value.StaticValue("", "");

					// A converted PropertyMutator always starts with non-null target and value
					// placeholders, so GenerateStatement can proceed as far as the expression
					// calls.
					break;
			}

			return NewMutator;
		}

		/// <summary>
		/// TELDATOR Element type of this object
		/// </summary>
		public override TELDATORElementTypes TELDATORElementType
		{
			get
			{
				return TELDATORElementTypes.Mutator;
			}
		}

		#region TELDATORCore.Elements.AEDMLElement Interface
		/// <summary>
		/// Copies all property values from specified object
		/// </summary>
		/// <param name="SourceObject">Object to copy properties from</param>
		public override void Copy(object SourceObject)
		{
			base.Copy(SourceObject);
		}
		/// <summary>
		/// Copies all property values from specified object (deep)
		/// </summary>
		/// <param name="SourceObject">Object to copy properties from deeply</param>
		public override void DeepCopy(object SourceObject)
		{
			base.DeepCopy(SourceObject);
		}

		/// <summary>
		/// Loads this element from a specified XML element
		/// </summary>
		/// <param name="SourceNode">The XML element corresponding to this element to load from</param>
		public override void LoadFromTELDATOR(System.Xml.XmlElement SourceNode)
		{
			base.LoadFromTELDATOR(SourceNode);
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
				ParentDocument.CreateElement(TELDATORRootNodeName);

			// Mutator specifc

			RootNode.SetAttribute("Type", this.Type.ToString());

			// This produces only the outer Mutator node with its Type attribute. Subclasses append
			// their own element inside it, and GetFromTELDATOR reads that element as FirstChild.
			return RootNode;
		}
		#endregion

		#endregion
	}
}
