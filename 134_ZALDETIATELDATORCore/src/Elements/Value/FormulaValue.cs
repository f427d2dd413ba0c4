/*
 * Models a value whose result is a raw expression string, together with named variables that are
 * computed before it. Serialization writes the AValue "Value" element with Type="Formula" and
 * nests a FormulaValue element holding the formula, the value type and a Variables list; loading
 * reverses this, creating each variable through AFormulaVariable.GetFromTELDATOR. For code
 * generation, GeneratePreStatements emits each variable's own pre-statements and then its
 * declaration. GenerateExpression inserts the formula text unchanged, so the formula can refer to
 * variables by their IDs.
 */
using System;
using System.Collections.Generic;
using System.Xml;

using ZALDETIA.TELDATORCore.Elements.Value.FormulaVariable;

namespace ZALDETIA.TELDATORCore.Elements.Value
{
    /// <summary>
    /// This class represents a formula value element.
    /// </summary>
    public class FormulaValue : AValue
    {
        public const string TELDATORRootNodeName = "FormulaValue";

        #region Members

        private string sFormula = "";
        /// <summary>
        /// Type name of the result; GetValueType returns it, and a StandardFormulaVariable holding
        /// this value uses it to type the variable it declares.
        /// </summary>
        private string sValueType = "Double";
        /// <summary>
        /// Variables are declared in the generated code in list order, so a variable's expression
        /// can only use variables earlier in this list.
        /// </summary>
        private List<AFormulaVariable> oVariables = new List<AFormulaVariable>();

        #endregion

        #region Constructors

        public FormulaValue() : base()
        {
        }
        public FormulaValue(string NewFormula)
            : this()
        {
            sFormula = NewFormula;
        }
        /// <summary>
        /// Throws if NewVariables is null, since List.AddRange rejects a null collection.
        /// </summary>
        public FormulaValue(string NewFormula, AFormulaVariable[] NewVariables)
            : this(NewFormula)
        {
            oVariables.AddRange(NewVariables);
        }

        #endregion

        #region Properties

        public string Formula
        {
            get { return sFormula; }
            set {
                sFormula = value;
                OnPropertyChanged("Formula");
            }
        }
        public string ValueType
        {
            get { return sValueType; }
            set {
                sValueType = value;
                OnPropertyChanged("ValueType");
            }
        }
        /// <summary>
        /// Returns the live list, so callers add and remove variables directly and no change
        /// notification is raised for that.
        /// </summary>
        public List<AFormulaVariable> Variables
        {
            get { return oVariables; }
        }

        public override ValueTypes Type
        {
            get { return ValueTypes.Formula; }
        }

        #endregion

        #region Overrides

        public override object Clone()
        {
            FormulaValue FlaValue = new FormulaValue();
            FlaValue.Copy(this);
            return FlaValue;
        }
        public override object DeepClone()
        {
            FormulaValue FlaValue = new FormulaValue();
            FlaValue.DeepCopy(this);
            return FlaValue;
        }
        
        /// <summary>
        /// Shallow copy: the variable objects are shared with the source, so editing one affects
        /// both values; DeepCopy clones each variable instead. Fields are set directly, so no
        /// Formula or ValueType notification fires.
        /// </summary>
        public override void Copy(object SourceObject)
        {
            // Call the base class object to do the copy
            base.Copy(SourceObject);
            FormulaValue FlaValue = (FormulaValue)SourceObject;

            // Execute the copy
            sFormula = FlaValue.sFormula;
            sValueType = FlaValue.sValueType;
            oVariables.Clear();
            oVariables.AddRange(FlaValue.oVariables);
        }
        public override void DeepCopy(object SourceObject)
        {
            // Call the base class object to do the copy
            base.DeepCopy(SourceObject);
            FormulaValue FlaValue = (FormulaValue)SourceObject;
    
            // Perform the copy
            sFormula = FlaValue.sFormula;
            sValueType = FlaValue.sValueType;
            oVariables.Clear();
            foreach (AFormulaVariable Variable in FlaValue.oVariables)
            {
                oVariables.Add((AFormulaVariable)Variable.DeepClone());
            }
        }

        /// <summary>
        /// Called with the FormulaValue element nested inside the outer Value element; the base
        /// call climbs to that outer element. Attributes missing from the XML leave the current
        /// Formula and ValueType as they are, while a Variables element replaces the whole list.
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
            if (SourceNode.Name == FormulaValue.TELDATORRootNodeName)
            {
                // Read all attributes
                foreach (XmlAttribute Attribute in SourceNode.Attributes)
                {
                    switch (Attribute.Name)
                    {
                        case "Formula" : this.Formula = Attribute.Value; break;
                        case "ValueType" : this.ValueType = Attribute.Value; break;
                    }
                }

                // Read all sub-elements
                foreach (XmlElement eChildNode in SourceNode.ChildNodes)
                {
                    switch(eChildNode.Name)
                    {
                        case "Variables":
                            this.Variables.Clear();
                            // Read all variables
                            foreach (XmlElement eVariableNode in eChildNode)
                            {
                                // Null comes back for a child not named FormulaVariable or lacking
                                // a recognised Type, and such entries are dropped; for example
                                // three FormulaVariable children, one without Type, yield two
                                // variables.
                                AFormulaVariable oVariable = AFormulaVariable.GetFromTELDATOR(eVariableNode);
                                if (oVariable != null) this.Variables.Add(oVariable);
                            }
                            break;
                    }
                }
            }
        }
        /// <summary>
        /// Builds a Value element with Type="Formula" that contains a FormulaValue element with
        /// Formula and ValueType attributes and an optional Variables child, and returns the outer
        /// Value element. Variables is written only when the list is non-empty.
        /// </summary>
        public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            // Create the XML node object
            XmlElement eBaseNode = base.GenerateTELDATOR(ParentDocument, ParentNode);
            XmlElement eReturnNode = ParentDocument.CreateElement(FormulaValue.TELDATORRootNodeName);
            eReturnNode.SetAttribute("Formula", Formula);
            eReturnNode.SetAttribute("ValueType", ValueType);

            // Write the variables
            if (this.Variables.Count > 0)
            {
                XmlElement eVariablesNode = ParentDocument.CreateElement("Variables");
                foreach (AFormulaVariable Variable in this.Variables)
                {
                    // Each variable writes its own outer FormulaVariable element, which the loader
                    // above passes straight to AFormulaVariable.GetFromTELDATOR.
                    eVariablesNode.AppendChild(Variable.GenerateTELDATOR(ParentDocument, eVariablesNode));
                }
                eReturnNode.AppendChild(eVariablesNode);
            }

            // Add the return node to its parent
            eBaseNode.AppendChild(eReturnNode);

            // Return the node
            return eBaseNode;
        }

        public override string GetValueType()
        {
            return ValueType;
        }

        public override System.CodeDom.CodeExpression GenerateExpression()
        {
            // The formula is inserted as raw source text with no parsing, so it must be valid in
            // the target language and may name variable IDs declared by GeneratePreStatements.
            // Example: formula "a * 2" with a variable of ID a becomes the expression a * 2.
            return new System.CodeDom.CodeSnippetExpression(Formula);
        }
        public override System.CodeDom.CodeStatement GenerateReturnStatement()
        {
            return new System.CodeDom.CodeMethodReturnStatement(this.GenerateExpression());
        }

        /// <summary>
        /// For each variable in turn, its own pre-statements come first and then its declaration,
        /// so whatever its value needs is in place before the variable is initialised. A variable
        /// whose declaration is null, such as one with no value, adds only its pre-statements.
        /// </summary>
        public override System.CodeDom.CodeStatementCollection GeneratePreStatements()
        {
            System.CodeDom.CodeStatementCollection oReturn = new System.CodeDom.CodeStatementCollection();
            foreach (AFormulaVariable Variable in this.Variables)
            {
                oReturn.AddRange(Variable.GeneratePreStatements());               
                System.CodeDom.CodeStatement oStatement = Variable.GenerateDeclarationStatement();
                if (oStatement != null) oReturn.Add(oStatement);
            }
            return oReturn;
        }

        /// <summary>
        /// Collects every problem rather than stopping at the first, appending each message to
        /// ValidationErrorMessage; the checks here run only when the base check passes. Example: an
        /// empty Formula plus one invalid variable gives false, with the formula message followed
        /// by the variable's messages.
        /// </summary>
        public override bool IsElementValid(ref string ValidationErrorMessage)
        {
            bool bReturn = true;
            if (base.IsElementValid(ref ValidationErrorMessage))
            {               
                if (this.Formula.Length <= 0)
                {
                    ValidationErrorMessage += "\r\nFormula needs to be specified for a formula value.";
                    bReturn = false;
                }
                if (this.ValueType.Length <= 0)
                {
                    ValidationErrorMessage += "\r\nValue type needs to be specified for a formula value.";
                    bReturn = false;
                }
                foreach (AFormulaVariable Variable in this.Variables)
                {
                    if (!Variable.IsElementValid(ref ValidationErrorMessage))
                    {
                        bReturn = false;
                    }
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
