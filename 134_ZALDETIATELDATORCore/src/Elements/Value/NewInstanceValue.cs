using System;
using System.CodeDom;
using System.CodeDom.Compiler;
using System.Xml;

namespace ZALDETIA.TELDATORCore.Elements.Value
{
	/// <summary>
	/// This class represents a new instance value which returns a 
	/// new instance of the specified type when being resolved.
	/// 
	/// Please note that this type only works if the final step object
	/// is the specified type and is a Reference type.
	/// </summary>
	public class NewInstanceValue : AValue
	{
        /// <summary>
        /// Resolves to a parameterless constructor call on ValueType. An empty ValueType leaves no
        /// usable type name in the generated code.
        /// </summary>
        public const string TELDATORRootNodeName = "NewInstanceValue";

		#region Members
		private string sValueType = "";
		#endregion

		#region Constructors
        public NewInstanceValue() : base()
		{
        }
        public NewInstanceValue(string NewValueType) : this()
        {
            sValueType = NewValueType;
        }
		#endregion

		#region Public Methods
        public string ValueType
        {
            get { return sValueType; }
            set
            {
                sValueType = value;
                OnPropertyChanged("ValueType");
            }
        }

        public override ValueTypes Type
        {
            get { return ValueTypes.NewInstance; }
        }

        #endregion

        #region Overrides

        public override object Clone()
        {
            NewInstanceValue NivValue = new NewInstanceValue();
            NivValue.Copy(this);
            return NivValue;
        }
        public override object DeepClone()
        {
            NewInstanceValue NivValue = new NewInstanceValue();
            NivValue.DeepCopy(this);
            return NivValue;
        }
        
        public override void Copy(object SourceObject)
        {
            // Call the base class object to do the copy
            base.Copy(SourceObject);

            // Create a strong object
            NewInstanceValue NivValue = (NewInstanceValue)SourceObject;
            
            // Execute the copy
            this.sValueType = NivValue.sValueType;
        }
        public override void DeepCopy(object SourceObject)
        {
            // Call the base class object to do the copy
            base.DeepCopy(SourceObject);

            // Create a strong object
            NewInstanceValue NivValue = (NewInstanceValue)SourceObject;

            // Execute the copy
            this.sValueType = NivValue.sValueType;
        }

        public override void LoadFromTELDATOR(XmlElement SourceNode)
        {
            // Call the default implementations
            if ((SourceNode.ParentNode != null) &&
                (SourceNode.ParentNode.NodeType == XmlNodeType.Element))
            {
                base.LoadFromTELDATOR((XmlElement)SourceNode.ParentNode);
            }

            // Is it our XML data?
            if (SourceNode.Name == NewInstanceValue.TELDATORRootNodeName)
            {
                // Read all attributes
                foreach (XmlAttribute Attribute in SourceNode.Attributes)
                {
                    switch (Attribute.Name)
                    {
                        case "ValueType": this.ValueType = Attribute.Value;
                            break;
                    }
                }
            }
        }
        public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            // Create the base node
            XmlElement eBaseNode = base.GenerateTELDATOR(ParentDocument, ParentNode);

            // Create the XML node object
            XmlElement oReturnNode = ParentDocument.CreateElement(NewInstanceValue.TELDATORRootNodeName);
            oReturnNode.SetAttribute("ValueType", this.ValueType);
            eBaseNode.AppendChild(oReturnNode);

            // Return the base node
            return eBaseNode;
        }

        public override System.CodeDom.CodeExpression GenerateExpression()
        {
            // Uses the plain type name with no arguments, so the type must have an accessible
            // parameterless constructor in the generated code.
            return new System.CodeDom.CodeObjectCreateExpression(this.sValueType);
        }
        public override System.CodeDom.CodeStatement GenerateReturnStatement()
        {
            return new System.CodeDom.CodeMethodReturnStatement(this.GenerateExpression());
        }

        public override string GetValueType()
        {
            return this.ValueType;
        }

		#endregion
	}
}
