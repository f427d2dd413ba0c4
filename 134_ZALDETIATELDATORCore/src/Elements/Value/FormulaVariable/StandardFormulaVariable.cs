/*
 * A formula variable that takes its value from a nested AValue and becomes a typed local variable
 * in generated code. It serialises as the base FormulaVariable element carrying ID and Type,
 * containing a StandardFormulaVariable element that holds a VariableValue wrapper around the
 * value's own XML. During code generation FormulaValue asks each variable first for
 * pre-statements, which are forwarded from the value, and then for a declaration named after the
 * ID and initialised with the value's expression. A variable with no value emits nothing and still
 * passes this class's own validation.
 */
using System;
using System.Collections.Generic;

using System.Xml;

namespace ZALDETIA.TELDATORCore.Elements.Value.FormulaVariable
{
    /// <summary>
    /// This class represents a standard formula variable.
    /// </summary>
    public class StandardFormulaVariable : AFormulaVariable
    {
        public const string TELDATORRootNodeName = "StandardFormulaVariable";

        #region Members
        /// <summary>
        /// May be null; each method here that reads it checks for null before use.
        /// </summary>
        private AValue oValue;
        #endregion

        #region Constructors
        public StandardFormulaVariable() : base()
        {
        }
        public StandardFormulaVariable(string NewID) : base(NewID)
        {
        }
        public StandardFormulaVariable(string NewID, AValue NewValue)
            : this(NewID)
        {
            oValue = NewValue;
        }
        #endregion

        #region Properties

        public AValue Value
        {
            get { return this.oValue; }
            set
            {
                oValue = value;
                OnPropertyChanged("Value");
            }
        }

        public override FormulaVariableTypes Type
        {
            get { return FormulaVariableTypes.StandardFormulaVariable; }
        }

         #endregion

        #region Overrides

        public override object Clone()
        {
            StandardFormulaVariable FlaVariable = new StandardFormulaVariable();
            FlaVariable.Copy(this);
            return FlaVariable;
        }
        public override object DeepClone()
        {
            StandardFormulaVariable FlaVariable = new StandardFormulaVariable();
            FlaVariable.DeepCopy(this);
            return FlaVariable;
        }
        
        /// <summary>
        /// Shallow copy: the same AValue object is shared with the source, so changes to it show
        /// through both variables; DeepCopy clones it instead.
        /// </summary>
        public override void Copy(object SourceObject)
        {
            // Call the base class object to do the copy
            base.Copy(SourceObject);

            // Create a strong object
            StandardFormulaVariable FlaVariable = (StandardFormulaVariable)SourceObject;

            // Perform the other copy operations
            this.oValue = FlaVariable.oValue;
        }
        public override void DeepCopy(object SourceObject)
        {
            // Call the base class object to do the copy
            base.DeepCopy(SourceObject);

            // Create a strong object
            StandardFormulaVariable FlaVariable = (StandardFormulaVariable)SourceObject;

            // Do the deep copy
            this.oValue = (FlaVariable.oValue != null) ? (AValue)FlaVariable.oValue.DeepClone() : null;
        }

        /// <summary>
        /// Called with the inner StandardFormulaVariable element; the base call climbs to the outer
        /// FormulaVariable element to read the ID. Without a VariableValue child the current value
        /// is kept.
        /// </summary>
        public override void LoadFromTELDATOR(XmlElement SourceNode)
        {
            // Call the default implementations
            if ((SourceNode.ParentNode != null) &&
                (SourceNode.ParentNode.NodeType == XmlNodeType.Element))
            {
                base.LoadFromTELDATOR((XmlElement)SourceNode.ParentNode);
            }

            // Is it our XML data?
            if (SourceNode.Name == StandardFormulaVariable.TELDATORRootNodeName)
            {
                // Read all sub-elements
                foreach (XmlNode Attribute in SourceNode.ChildNodes)
                {
                    switch (Attribute.Name)
                    {
                        case "VariableValue":
                            // A null result from GetFromTELDATOR clears any existing value. If
                            // "VariableValue" is empty, the null cast is passed on and GetFromTELDATOR
                            // fails on it.
                            this.Value = AValue.GetFromTELDATOR((XmlElement)Attribute.FirstChild);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Returns the outer FormulaVariable element from the base with the StandardFormulaVariable
        /// element appended, so the caller appends both. When Value is null no VariableValue
        /// element is written, and loading such XML leaves Value unchanged.
        /// </summary>
        public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            // Create the base node
            XmlElement eBaseNode = base.GenerateTELDATOR(ParentDocument, ParentNode);

            // Create the XML node object
            XmlElement oReturnNode = ParentDocument.CreateElement(StandardFormulaVariable.TELDATORRootNodeName);
            if (this.Value != null)
            {
                XmlElement eValueNode = ParentDocument.CreateElement("VariableValue");
                eValueNode.AppendChild(this.Value.GenerateTELDATOR(ParentDocument, eValueNode));
                oReturnNode.AppendChild(eValueNode);

            }
            eBaseNode.AppendChild(oReturnNode);
            
            // Return the base node
            return eBaseNode;
        }

        /// <summary>
        /// Only the value's pre-statements are forwarded here; the declaration comes from
        /// GenerateDeclarationStatement, and FormulaValue emits the two in that order.
        /// </summary>
        public override System.CodeDom.CodeStatementCollection GeneratePreStatements()
        {
            System.CodeDom.CodeStatementCollection oReturn = new System.CodeDom.CodeStatementCollection();
            if (this.Value != null)
            {
                oReturn.AddRange(this.Value.GeneratePreStatements());
            }
            return oReturn;
        }
        /// <summary>
        /// Builds a declaration of the form "Type ID = expression". The value's type name is passed
        /// to CoreRoutines.GetTypeFromName; a Type it returns is used, and on null the reference is
        /// built from the name string itself. Example: ID total with a FormulaValue of ValueType
        /// "Double" and formula x + 1 declares total, typed from "Double", initialised with x + 1.
        /// </summary>
        public override System.CodeDom.CodeStatement GenerateDeclarationStatement()
        {
            if (this.Value != null)
            {
                // Create the declaration
                System.CodeDom.CodeVariableDeclarationStatement oReturn = new System.CodeDom.CodeVariableDeclarationStatement();
                oReturn.Name = this.ID;
                Type oValueType = CoreRoutines.GetTypeFromName(this.Value.GetValueType());
                if (oValueType != null)
                {
                    oReturn.Type = new System.CodeDom.CodeTypeReference(oValueType);
                }
                else
                {
                    oReturn.Type = new System.CodeDom.CodeTypeReference(this.Value.GetValueType());
                }
                // AValue.GenerateExpression returns null unless overridden, so such a value gives
                // a declaration with no initializer.
                oReturn.InitExpression = this.Value.GenerateExpression();

                // Return the value
                return oReturn;
            }
            return null;
        }

        /// <summary>
        /// A null Value passes; otherwise the value's own messages are appended and its result
        /// decides. The ID check runs in the base class.
        /// </summary>
        public override bool IsElementValid(ref string ValidationErrorMessage)
        {
            bool bReturn = true;
            if (base.IsElementValid(ref ValidationErrorMessage))
            {
                if ((this.Value != null) &&
                     (!this.Value.IsElementValid(ref ValidationErrorMessage)))
                {
                    bReturn = false;
                }
            }
            else
            {
                bReturn = false;
            }
            return bReturn;
        }
        #endregion
    }
}
