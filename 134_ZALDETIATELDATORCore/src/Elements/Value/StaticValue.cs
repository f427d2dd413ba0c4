using System;
using System.Linq;
using System.Xml;
using System.CodeDom;


namespace ZALDETIA.TELDATORCore.Elements.Value
{
    /// <summary>
    /// Class represents a StaticValue of AValue of TELDATOR.
    /// </summary>
    public class StaticValue : AValue
    {
        // Name of root element.
        public const String TELDATORRootNodeName = "StaticValue";

        // Private class variables.
        private String sValue = "";
        /// <summary>
        /// Empty rather than null because IsElementValid reads its Length in the default case.
        /// </summary>
        private String sValueType = "";


        /// <summary>
        /// Constructor.
        /// </summary>
        public StaticValue() : base() { }


        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="NewValue">Static value (string).</param>
        public StaticValue(String NewValue)
            : this()
        {
            // Set directly so construction raises no change notification.
            this.sValue = NewValue;
        }


        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="NewValue">Static value (string).</param>
        /// <param name="NewValueType">Value type; should be .NET Framework datatype string.</param>
        public StaticValue(String NewValue, String NewValueType)
            : this(NewValue)
        {
            this.sValueType = NewValueType;
        }


        /// <summary>
        /// Gets or sets a string value to use for static value.
        /// </summary>
        public String Value
        {
            set
            {
                this.sValue = value;
                // The notification and the XML attribute both use AValue.TELDATORRootNodeName, not
                // "Value", so listeners must match that constant.
                this.OnPropertyChanged(AValue.TELDATORRootNodeName);
            }
            get { return this.sValue; }
        }


        /// <summary>
        /// Gets or sets the value type.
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
            get { return ValueTypes.StaticValue; }
        }


        /// <summary>
        /// Clones the object.  The cloned object becomes linked to its target
        /// elements.
        /// </summary>
        /// <returns>Clone of object.</returns>
        public override object Clone()
        {
            StaticValue NewObject = new StaticValue();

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
            StaticValue NewObject = new StaticValue();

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
            StaticValue oValue = (StaticValue)SourceObject;

            this.sValue = oValue.sValue;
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

            StaticValue oValue = (StaticValue)SourceObject;

            this.sValue = oValue.sValue;            // No reason for a deep copy, just strings
            this.sValueType = oValue.sValueType;    // No reason for a deep copy, just strings
        }


        /// <summary>
        /// Loads data from TELDATOR node passed.
        /// </summary>
        /// <param name="SourceNode">Source node where TELDATOR resides.</param>
        public override void LoadFromTELDATOR(XmlElement SourceNode)
        {
            // Do the base loading first
            if (SourceNode.ParentNode != null &&
                SourceNode.ParentNode.NodeType == XmlNodeType.Element)
                base.LoadFromTELDATOR((XmlElement)SourceNode.ParentNode);

            // Own attributes are read only when the node name is StaticValue; base data comes from
            // the parent node.
            if (SourceNode.Name == StaticValue.TELDATORRootNodeName)
            {
                // Load values
                foreach (XmlAttribute oAttribute in SourceNode.Attributes)
                {
                    switch (oAttribute.Name)
                    {
                        // The attribute name must match what GenerateTELDATOR writes, which is the
                        // same constant.
                        case AValue.TELDATORRootNodeName:
                            this.Value = oAttribute.Value;
                            break;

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

            XmlElement NewElement = ParentDocument.CreateElement(StaticValue.TELDATORRootNodeName);


            // Store values in attributes
            NewElement.SetAttribute(AValue.TELDATORRootNodeName, this.Value);
            // The field is written directly; a null here would make SetAttribute write an empty
            // value.
            NewElement.SetAttribute("ValueType", this.sValueType);


            // Add the class to the element chain...
            oElement.AppendChild(NewElement);

            return oElement;
        }


        /// <summary>
        /// Generates code statement from static value.
        /// </summary>
        /// <returns>CodeDom representation.</returns>
        public override CodeExpression GenerateExpression()
        {
            // Used only by the default branch, which casts the raw string to the declared type.
            CodePrimitiveExpression Expression = new CodePrimitiveExpression(this.Value);

            // string, float, double and int become typed literals. Parse uses the current culture
            // and throws FormatException on bad text, e.g. "1,5" under an invariant culture.
            // Validate first.
            switch (CoreRoutines.GetTypeFromName(this.ValueType))
            {
                case var n when n == typeof(string):
                    return new CodePrimitiveExpression(this.Value);

                case var n when n == typeof(float):
                    return new CodePrimitiveExpression(float.Parse(this.Value));

                case var n when n == typeof(double):
                    return new CodePrimitiveExpression(double.Parse(this.Value));

                case var n when n == typeof(int):
                    return new CodePrimitiveExpression(int.Parse(this.Value));

                default:
                    // Any other type, including an empty one, becomes the string literal cast to
                    // ValueType.
                    return CoreRoutines.GenerateTypeCastExpression(Expression, this.ValueType);
            }
        }


        /// <summary>
        /// Generates return statement from static value.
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
            return this.ValueType;
        }


        /// <summary>
        /// Gets the value of the element.
        /// </summary>
        /// <returns>Value of element.</returns>
        public override String GetValue()
        {
            return this.Value;
        }


        /// <summary>
        /// Tests the element for correct formations.
        /// </summary>
        /// <param name="ValidationErrorMessage">Error message as to why the validation 
        /// failed.</param>
        /// <returns>True if element is fine, false if element is invalid.</returns>
        public override bool IsElementValid(ref string ValidationErrorMessage)
        {
            // An empty value fails at once, whatever the type.
            if (this.sValue.Length > 0)
            {
                // Is this a float, let's attempt conversion
                switch (CoreRoutines.GetTypeFromName(this.ValueType))
                {
                    case var n when n == typeof(float):
                        float flValue = 0;

                        // TryParse here and Parse in GenerateExpression both use the current
                        // culture, so a value that passes validation also parses during generation
                        // under the same culture.
                        if (float.TryParse(this.Value, out flValue))
                        {
                            return true;
                        }
                        else
                        {
                            ValidationErrorMessage += "\r\nThe value is not in correct numeric format.";
                        }

                        break;

                    case var n when n == typeof(double):
                        double dValue = 0;

                        if (double.TryParse(this.Value, out dValue))
                        {
                            return true;
                        }
                        else
                        {
                            ValidationErrorMessage += "\r\nThe value is not in correct numeric format.";
                        }

                        break;

                    case var n when n == typeof(int):
                        int iValue = 0;

                        if (int.TryParse(this.Value, out iValue))
                        {
                            return true;
                        }
                        else
                        {
                            ValidationErrorMessage += "\r\nThe value is not in correct numeric format.";
                        }

                        break;

                    default:
                        // Types other than float, double and int are accepted without checking the
                        // value; only an empty type name is rejected.
                        if (this.ValueType.Length <= 0)
                        {
                            ValidationErrorMessage += "\r\nValue type needs to be specified for a static value.";

                            return false;
                        }
                        else
                        {
                            return true;
                        }
                }
            }
            else
            {
                ValidationErrorMessage += "\r\nValue needs to be specified for static value.";

                return false;
            }

            // Reached only after a numeric parse fails and the break leaves the switch.
            return false;
        }
    }
}
