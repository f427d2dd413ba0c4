using System;
using System.Linq;
using System.Xml;
using System.CodeDom;
using ZALDETIA.TELDATORCore.Elements.Property;

namespace ZALDETIA.TELDATORCore.Elements.Value
{
    /// <summary>
    /// Class handles an TELDATOR PropertyBindingValue element.
    /// </summary>
    public class PropertyBindingValue : AValue
    {
        // Name of node element.
        public const String TELDATORRootNodeName = "PropertyBindingValue";

        // Private class members.
        private AProperty oTargetProperty;
        /// <summary>
        /// Empty rather than null, so TargetElement.Length in IsElementValid and the "[CURRENT]"
        /// comparison in GenerateExpression work on a fresh instance.
        /// </summary>
        private String sTargetElement = "";


        /// <summary>
        /// Constructor.
        /// </summary>
        public PropertyBindingValue() : base() { }


        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="NewTargetProperty">Property being targeted.</param>
        public PropertyBindingValue(AProperty NewTargetProperty)
            : this()
        {
            // Stored directly, not through the property, so constructing does not raise a property
            // change notification.
            this.oTargetProperty = NewTargetProperty;
        }


        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="NewTargetProperty">Property being targeted.</param>
        /// <param name="NewTargetElement">Element where property resides.</param>
        public PropertyBindingValue(AProperty NewTargetProperty, String NewTargetElement)
            : this(NewTargetProperty)
        {
            this.sTargetElement = NewTargetElement;
        }
        
        /// <summary>
        /// Gets or sets the property being referenced.  This can be null.
        /// </summary>
        public AProperty TargetProperty
        {
            // Null is allowed here; GenerateExpression still dereferences TargetProperty, so only
            // call it once a property is set.
            set
            {
                this.oTargetProperty = value;
                this.OnPropertyChanged("TargetProperty");
            }
            get { return this.oTargetProperty; }
        }


        /// <summary>
        /// Gets or sets the property's target element.  The "[CURRENT]" keyword
        /// can be specified to access the current element.
        /// </summary>
        public String TargetElement
        {
            set
            {
                this.sTargetElement = value;
                this.OnPropertyChanged("TargetElement");
            }
            get { return this.sTargetElement; }
        }


        /// <summary>
        /// Returns the TELDATOR type.
        /// </summary>
        public override ValueTypes Type
        {
            get { return ValueTypes.PropertyBinding; }
        }


        /// <summary>
        /// Clones the object.  The cloned object becomes linked to its target
        /// elements.
        /// </summary>
        /// <returns>Clone of object.</returns>
        public override object Clone()
        {
            // Copy shares the source's TargetProperty instance, so edits through either object
            // reach the same property.
            PropertyBindingValue NewObject = new PropertyBindingValue();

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
            PropertyBindingValue NewObject = new PropertyBindingValue();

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

            // The cast throws InvalidCastException if the source is not a PropertyBindingValue.
            PropertyBindingValue oValue = (PropertyBindingValue)SourceObject;

            this.oTargetProperty = oValue.oTargetProperty;
            this.sTargetElement = oValue.sTargetElement;
        }


        /// <summary>
        /// Deep copier.
        /// </summary>
        /// <param name="SourceObject">Object source.</param>
        public override void DeepCopy(Object SourceObject)
        {
            // Do the base copy first
            base.DeepCopy(SourceObject);

            PropertyBindingValue oValue = (PropertyBindingValue)SourceObject;

            // Only the target property is deep cloned; the element name is a string and is taken
            // over as is.
            this.oTargetProperty = oValue.oTargetProperty != null
                                       ? (AProperty)oValue.oTargetProperty.DeepClone()
                                       : null;
            this.sTargetElement = oValue.sTargetElement;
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

            // The base loads from the parent node, so this element's own data is read only when
            // the node has the expected name; any other name leaves these fields untouched.
            if (SourceNode.Name == PropertyBindingValue.TELDATORRootNodeName)
            {
                // Load the attribute
                foreach (XmlAttribute oAttribute in SourceNode.Attributes)
                {
                    // Unknown attributes are ignored; if TargetElement is absent, the previous
                    // value stays.
                    switch (oAttribute.Name)
                    {
                        case "TargetElement":
                            this.TargetElement = oAttribute.Value;
                            break;
                    }
                }

                // Load the children
                foreach (XmlElement oElement in SourceNode.ChildNodes)
                {
                    switch (oElement.Name)
                    {
                        case "TargetProperty":
                            // Only the last child of TargetProperty is read; GenerateTELDATOR writes
                            // exactly one child there, the property's own TELDATOR root.
                            this.TargetProperty = AProperty.GetFromTELDATOR((XmlElement)oElement.LastChild);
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

            // The subclass element is nested inside the element the base returns, which is why
            // LoadFromTELDATOR reads base data from the parent node.
            XmlElement NewElement = ParentDocument.CreateElement(PropertyBindingValue.TELDATORRootNodeName);


            // Store values in attributes
            NewElement.SetAttribute("TargetElement", this.TargetElement);


            // Store target property
            if (this.TargetProperty != null)
            {
                // An absent TargetProperty writes no child node, so loading it back leaves the
                // property null.
                NewElement.AppendChild(ParentDocument.CreateElement("TargetProperty"));
                NewElement.LastChild.AppendChild(this.TargetProperty.GenerateTELDATOR(ParentDocument,
                                                                                   NewElement));
            }


            // Add the class to the element chain...
            oElement.AppendChild(NewElement);

            return oElement;
        }


        /// <summary>
        /// Generates code statement from PropertyBindingValue.
        /// </summary>
        /// <returns>CodeDom representation.</returns>
        public override CodeExpression GenerateExpression()
        {
            CodePropertyReferenceExpression CodeExpression = new CodePropertyReferenceExpression();


            // Throws NullReferenceException when TargetProperty is null; IsElementValid
            // rejects a null property.
            CodeExpression.PropertyName = this.TargetProperty.ID;


            // Figure out target
            if (this.TargetElement == "[CURRENT]")
            {
                // "[CURRENT]" binds to a property of the generated object itself, e.g. this.Width.
                CodeExpression.TargetObject = new CodeThisReferenceExpression();
            }
            else
            {
                // Any other name is read as a member of this, e.g. TargetElement "Door" with
                // property ID "Width" gives this.Door.Width.
                CodeExpression.TargetObject = new CodePropertyReferenceExpression(new CodeThisReferenceExpression(),
                                                                                   this.TargetElement);
            }


            return CodeExpression;
        }



        /// <summary>
        /// Generates return statement from property binding value.
        /// </summary>
        /// <returns>Code statement representing a return.</returns>
        public override CodeStatement GenerateReturnStatement()
        {
            return new CodeMethodReturnStatement(this.GenerateExpression());
        }


        /// <summary>
        /// Gets the value type for this element.
        /// </summary>
        /// <returns>Name of type.</returns>
        public override String GetValueType()
        {
            // Without a bound property the type comes from the base class.
            if (this.TargetProperty != null)
            {
                return this.TargetProperty.ValueType;
            }
            else
            {
                return base.GetValueType();
            }
        }


        /// <summary>
        /// Tests the element for correct formations.
        /// </summary>
        /// <param name="ValidationErrorMessage">Error message as to why the validation 
        /// failed.</param>
        /// <returns>True if element is fine, false if element is invalid.</returns>
        public override bool IsElementValid(ref string ValidationErrorMessage)
        {
            // Checks continue after a failure, so every applicable message is added to
            // ValidationErrorMessage in one pass.
            bool bReturn = true;

            // Is the base clean
            if (base.IsElementValid(ref ValidationErrorMessage) == true)
            {
                // Ensure we have a property...
                if(this.TargetProperty != null)
                {
                    // Is the property valid?
                    if(this.TargetProperty.IsElementValid(ref ValidationErrorMessage) == false)
                    {
                        // The property writes its own reason into ValidationErrorMessage.
                        bReturn = false;
                    }
                }
                else
                {
                    ValidationErrorMessage += "\r\nA target property is required.";
                    bReturn = false;
                }

                // Ensure a target element is specified...
                if(this.TargetElement.Length <= 0)
                {
                    // Messages are appended with a leading CRLF, so the accumulated text begins
                    // with a line break.
                    ValidationErrorMessage += "\r\nA target element is required.";
                    bReturn = false;
                }
            }
            else
            {
                bReturn = false;
            }


            return bReturn;
        }
    }
}
