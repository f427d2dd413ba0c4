using System;
using System.CodeDom;
using System.Xml;

namespace ZALDETIA.TELDATORCore.Elements.Value
{
    /// <summary>
    /// This class represents an abstract value.
    /// </summary>
    public abstract class AValue : AEDMLElement
    {
        public const string TELDATORRootNodeName = "Value";

        /// <summary>
        /// Generates a new value instance by parsing an TELDATOR XML element.
        /// </summary>
        public static AValue GetFromTELDATOR(XmlElement SourceNode)
        {
            // Stays null when the node name, the "Type" attribute or the value type does not
            // match, so callers must check for null.
            AValue oValue = null;
            if (SourceNode.Name == AValue.TELDATORRootNodeName)
            {
                XmlAttribute oValueType = SourceNode.GetAttributeNode("Type");

                if (oValueType != null)
                {
                    try
                    {
                        // An unknown type name throws in Enum.Parse and is wrapped with the
                        // original kept as the inner exception. NotSpecified parses but has no
                        // case, so the result is null.
                        switch ((ValueTypes)Enum.Parse(typeof(ValueTypes), oValueType.Value))
                        {
                            case ValueTypes.StaticValue:
                                oValue = new StaticValue();
                                // Each concrete value reads from the first child, which must be an
                                // element. The shared data is reached again through its
                                // ParentNode.
                                oValue.LoadFromTELDATOR((XmlElement)SourceNode.FirstChild);
                                break;
                            case ValueTypes.PropertyBinding:
                                oValue = new PropertyBindingValue();
                                oValue.LoadFromTELDATOR((XmlElement)SourceNode.FirstChild);
                                break;
                            case ValueTypes.SetValue:
                                oValue = new SetValue();
                                oValue.LoadFromTELDATOR((XmlElement)SourceNode.FirstChild);
                                break;
                            case ValueTypes.Formula:
                                oValue = new FormulaValue();
                                oValue.LoadFromTELDATOR((XmlElement)SourceNode.FirstChild);
                                break;
                            case ValueTypes.NewInstance:
                                oValue = new NewInstanceValue();
                                oValue.LoadFromTELDATOR((XmlElement)SourceNode.FirstChild);
                                break;
                        }
                    }
                    catch (System.Exception E)
                    {
                        throw new Exception("Error occured while parsing XML document", E);
                    }
                }
            }
            return oValue;
        }

        #region Constructors
        public AValue() : base()
        {
        }
        #endregion

        #region Properties

        public virtual ValueTypes Type
        {
            get { return ValueTypes.NotSpecified; }
        }

        #endregion

        #region Methods

        /// <summary>
        /// This method creates a CodeDom expression which resolves this
        /// value.
        /// </summary>
        public virtual CodeExpression GenerateExpression()
        {
            // Base values produce no expression, and callers such as StandardFormulaVariable use
            // this result directly as an initializer.
            return null;
        }

        /// <summary>
        /// This method creates a CodeDom statement which returns this
        /// value.
        /// </summary>
        public virtual CodeStatement GenerateReturnStatement()
        {
            return null;
        }

        /// <summary>
        /// This method creates the statements required to be executed
        /// before the value is resolved.
        /// </summary>
        public virtual CodeStatementCollection GeneratePreStatements()
        {
            return new CodeStatementCollection();
        }

        /// <summary>
        /// This method creates the required statements to be executed
        /// after the value has been resolved.
        /// </summary>
        public virtual CodeStatementCollection GeneratePostStatements()
        {
            return new CodeStatementCollection();
        }

        /// <summary>
        /// This method returns the type of the value as a string.
        /// </summary>
        public virtual string GetValueType()
        {
            // The default type name. ConvertType copies it into the new value.
            return "object";
        }

        /// <summary>
        /// This method returns the value as a string.
        /// </summary>
        public virtual string GetValue()
        {
            return "";
        }

        /// <summary>
        /// Builds a fresh value of another kind that keeps only the UniqueID and, where it applies,
        /// the value type. Everything else is reset to defaults. An unhandled type returns null.
        /// </summary>
        public AValue ConvertType(ValueTypes NewType)
        {
            AValue oNewValue = null;
            switch (NewType)
            {
                case ValueTypes.StaticValue:
                    oNewValue = new StaticValue();
                    switch (this.Type)
                    {
                        default:
                            // A static value starts as "-1" with the old value's type, for example
                            // "Double" from a formula.
                            oNewValue.UniqueID = this.UniqueID;
                            ((StaticValue)oNewValue).Value = "-1";
                            ((StaticValue)oNewValue).ValueType = this.GetValueType();
                            break;
                    }
                    break;
                case ValueTypes.PropertyBinding:
                    oNewValue = new PropertyBindingValue();
                    switch (this.Type)
                    {
                        default:
                            // A property binding starts on "[CURRENT]" with a new "Double"
                            // property called "NewProperty". The old value type is not carried
                            // over.
                            oNewValue.UniqueID = this.UniqueID;
                            ((PropertyBindingValue)oNewValue).TargetElement = "[CURRENT]";
                            ((PropertyBindingValue)oNewValue).TargetProperty = new Property.GenericProperty("NewProperty", "Double");
                            break;
                    }
                    break;
                case ValueTypes.SetValue:
                    oNewValue = new SetValue();
                    oNewValue.UniqueID = this.UniqueID;
                    ((SetValue)oNewValue).ValueType = this.GetValueType();
                    break;
                case ValueTypes.NewInstance:
                    oNewValue = new NewInstanceValue();
                    oNewValue.UniqueID = this.UniqueID;
                    ((NewInstanceValue)oNewValue).ValueType = this.GetValueType();
                    break;
                case ValueTypes.Formula:
                    oNewValue = new FormulaValue();
                    oNewValue.UniqueID = this.UniqueID;
                    ((FormulaValue)oNewValue).Formula = "";
                    break;
            }
            return oNewValue;
        }
    
        #endregion

        #region Overrides

        public override TELDATORElementTypes TELDATORElementType
        {
            get { return TELDATORElementTypes.Value; }
        }
        public override void LoadFromTELDATOR(System.Xml.XmlElement SourceNode)
        {
            // Call the default implementations
            if ((SourceNode.ParentNode != null) &&
                (SourceNode.ParentNode.NodeType == XmlNodeType.Element))
            {
                base.LoadFromTELDATOR((XmlElement)SourceNode.ParentNode);
            }

            // Is it our XML data?
            if (SourceNode.Name == AValue.TELDATORRootNodeName)
            {
                // Nothing so far...
            }
        }
        public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            // Create the XML node object
            XmlElement oReturnNode = ParentDocument.CreateElement(AValue.TELDATORRootNodeName);
            // The "Type" attribute selects the concrete class in GetFromTELDATOR, so it must match a
            // ValueTypes name.
            oReturnNode.SetAttribute("Type", Type.ToString());

            // Return the node
            return oReturnNode;
        }

        #endregion
    }
}
