using System;
using System.Linq;
using System.Xml;
using System.CodeDom;


namespace ZALDETIA.TELDATORCore.Elements.Value
{
    /// <summary>
    /// Class represents a SetValue value type of the TELDATOR format.
    /// </summary>
    public class SetValue : AValue
    {
        // Name of node element.
        public const String TELDATORRootNodeName = "SetValue";

        // Private class members.
        private String sValueType = "";


        /// <summary>
        /// Constructor.
        /// </summary>
        public SetValue() : base() { }


        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="NewValueType">Type of value expected.</param>
        public SetValue(String NewValueType)
            : this()
        {
            // Set directly so construction raises no change notification.
            this.sValueType = NewValueType;
        }


        /// <summary>
        /// Gets or sets the value's type.
        /// </summary>
        public String ValueType
        {
            set
            {
                this.sValueType = value;
                this.OnPropertyChanged("ValueType");
            }
            get { return this.sValueType; }
        }


        /// <summary>
        /// Returns the TELDATOR type.
        /// </summary>
        public override ValueTypes Type
        {
            get { return ValueTypes.SetValue; }
        }


        /// <summary>
        /// Gets the value type.
        /// </summary>
        /// <returns>Value type represented as a string.</returns>
        public override String GetValueType()
        {
            // Returns the declared type even when it is empty; there is no fallback to the base.
            return this.ValueType;
        }
        

        /// <summary>
        /// Clones the object.  The cloned object becomes linked to its target
        /// elements.
        /// </summary>
        /// <returns>Clone of object.</returns>
        public override object Clone()
        {
            SetValue NewObject = new SetValue();

            NewObject.Copy(this);

            return NewObject;
        }


        /// <summary>
        /// Deep clones the object.  The cloned object is a completely different
        /// instance from its target elements.
        /// </summary>
        /// <returns>Cloned object.</returns>
        public override object DeepClone()
        {
            SetValue NewObject = new SetValue();

            NewObject.DeepCopy(this);

            return NewObject;
        }


        /// <summary>
        /// Copier.
        /// </summary>
        /// <param name="SourceObject">Object source.</param>
        public override void Copy(object SourceObject)
        {
            // Do the base copy first
            base.Copy(SourceObject);

            // Throws InvalidCastException for a source of another type.
            SetValue oValue = (SetValue)SourceObject;

            this.sValueType = oValue.sValueType;
        }


        /// <summary>
        /// Deep copier.
        /// </summary>
        /// <param name="SourceObject">Object source.</param>
        public override void DeepCopy(Object SourceObject)
        {
            // Do the base copy first
            base.DeepCopy(SourceObject);

            SetValue oValue = (SetValue)SourceObject;

            // Only a string is held, so deep and shallow copy behave the same.
            this.sValueType = oValue.sValueType;
        }


        /// <summary>
        /// Loads data from TELDATOR node passed.
        /// </summary>
        /// <param name="SourceNode">Source node where TELDATOR resides.</param>
        public override void LoadFromTELDATOR(XmlElement SourceNode)
        {
            // Do the base loading first
            if(SourceNode.ParentNode != null &&
               SourceNode.ParentNode.NodeType == XmlNodeType.Element)
              base.LoadFromTELDATOR((XmlElement)SourceNode.ParentNode);

            // As in the other values, base data comes from the parent node; own attributes are
            // read only from a SetValue node.
            if (SourceNode.Name == SetValue.TELDATORRootNodeName)
            {
                // Load values
                foreach (XmlAttribute oAttribute in SourceNode.Attributes)
                {
                    switch (oAttribute.Name)
                    {
                        // An absent ValueType attribute keeps the current value.
                        case "ValueType":
                            this.ValueType = oAttribute.Value;
                            break;
                    }
                }
            }
        }


        /// <summary>
        /// Generates an TELDATOR representation of the current object.
        /// </summary>
        /// <param name="ParentDocument">Parent document to create element.</param>
        /// <param name="ParentNode">Parent node where element is attached.</param>
        /// <returns>TELDATOR representation of object.</returns>
        public override System.Xml.XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            // Do the base generation first
            XmlElement oElement = base.GenerateTELDATOR(ParentDocument, ParentNode);

            // Only the type is stored; the set value itself is supplied at run time.
            XmlElement NewElement = ParentDocument.CreateElement(SetValue.TELDATORRootNodeName);


            // Store values in attributes
            NewElement.SetAttribute("ValueType", this.ValueType);


            // Add the class to the element chain...
            oElement.AppendChild(NewElement);

            return oElement;
        }


        /// <summary>
        /// Generates code statement from SetValue.
        /// </summary>
        /// <returns>CodeDom representation.</returns>
        public override CodeExpression GenerateExpression()
        {
            // Stands for the implicit value argument of a property setter in the generated code.
            return new CodePropertySetValueReferenceExpression();
        }
    }
}
