using System;
using System.Xml;
using System.CodeDom;

namespace ZALDETIA.TELDATORCore.Elements.Value.FormulaVariable
{
    /// <summary>
    /// This class represents an abstract formula variable.
    /// A formula variable is required to pre-compute the
    /// value of a variable for use in a formula.
    /// </summary>
    public abstract class AFormulaVariable : AEDMLElement
    {
        /// <summary>
        /// Base of formula variables. A variable is declared under its ID before the formula is
        /// evaluated, so the formula can use it by name.
        /// </summary>
        public const string TELDATORRootNodeName = "FormulaVariable";

        /// <summary>
        /// Generates a new formula variable instance by parsing an TELDATOR XML element.
        /// </summary>
        public static AFormulaVariable GetFromTELDATOR(XmlElement SourceNode)
        {
            // Stays null on a wrong node name, a missing "Type", or the NotSpecified type. Unknown
            // names throw and are wrapped with the original kept.
            AFormulaVariable oElement = null;
            if (SourceNode.Name == AFormulaVariable.TELDATORRootNodeName)
            {
                XmlAttribute oValueType = SourceNode.GetAttributeNode("Type");

                if (oValueType != null)
                {
                    try
                    {
                        switch ((FormulaVariableTypes)Enum.Parse(typeof(FormulaVariableTypes), oValueType.Value))
                        {
                            case FormulaVariableTypes.StandardFormulaVariable:
                                oElement = new StandardFormulaVariable();
                                // The concrete variable loads from the first child, which must be
                                // an element, and reaches this element through its ParentNode.
                                oElement.LoadFromTELDATOR((XmlElement)SourceNode.FirstChild);
                                break;
                        }
                    }
                    catch (System.Exception E)
                    {
                        throw new Exception("Error occured while parsing XML document", E);
                    }
                }
            }
            return oElement;
        }

        #region Members

        /// <summary>
        /// The ID becomes a local variable name in the generated code. Only emptiness is checked,
        /// not whether it is a valid identifier or unique.
        /// </summary>
        private string sID = "";

        #endregion

        #region Constructors

        public AFormulaVariable() : base()
        {
        }
        public AFormulaVariable(string NewID)
            : this()
        {
            sID = NewID;
        }

        #endregion

        #region Properties

        public string ID
        {
            get { return sID; }
            set
            {
                sID = value;
                OnPropertyChanged("ID");
            }
        }
        public virtual FormulaVariableTypes Type
        {
            get { return FormulaVariableTypes.NotSpecified; }
        }

        #endregion

        #region Methods

        /// <summary>
        /// This method creates a code DOM statement collection which is the
        /// function body before this variable is resolved.
        /// </summary>
        public virtual System.CodeDom.CodeStatementCollection GeneratePreStatements()
        {
            return new CodeStatementCollection();
        }

        /// <summary>
        /// This method creates a code DOM statement collection which is the
        /// function body after this variable has been resolved.
        /// </summary>
        public virtual System.CodeDom.CodeStatementCollection GeneratePostStatements()
        {
            return new CodeStatementCollection();
        }

        /// <summary>
        /// This method returns a code DOM statement which declares
        /// the variable in a usable way.
        /// </summary>
        public virtual System.CodeDom.CodeStatement GenerateDeclarationStatement()
        {
            // Null means nothing is declared, and FormulaValue skips null results.
            return null;
        }

        #endregion

        #region Overrides

        public override TELDATORElementTypes TELDATORElementType
        {
            get { return TELDATORElementTypes.FormulaVariable; }
        }
        public override void Copy(object SourceObject)
        {
            // Call the base class object to do the copy
            base.Copy(SourceObject);

            // Create a strong object
            AFormulaVariable oSource = (AFormulaVariable)SourceObject;

            // Execute the copy
            this.sID = oSource.sID;
        }
        public override void DeepCopy(object SourceObject)
        {
            // Call the base class object to do the copy
            base.DeepCopy(SourceObject);

            // Create a strong object
            AFormulaVariable oSource = (AFormulaVariable)SourceObject;

            // Execute the copy
            this.sID = oSource.sID;
        }
        /// <summary>
        /// Reads only the "ID" attribute. If it is missing, the current ID is kept.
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
            if (SourceNode.Name == AFormulaVariable.TELDATORRootNodeName)
            {
                // Read all attributes
                foreach (XmlAttribute Attribute in SourceNode.Attributes)
                {
                    switch (Attribute.Name)
                    {
                        case "ID": this.ID = Attribute.Value;
                            break;
                    }
                }
            }
        }
        public override XmlElement GenerateTELDATOR(XmlDocument ParentDocument, XmlNode ParentNode)
        {
            // Create the XML node object
            XmlElement oReturnNode = ParentDocument.CreateElement(AFormulaVariable.TELDATORRootNodeName);
            oReturnNode.SetAttribute("ID", ID);
            // "Type" selects the concrete class in GetFromTELDATOR, so it must match a
            // FormulaVariableTypes name.
            oReturnNode.SetAttribute("Type", Type.ToString());

            // Return the node
            return oReturnNode;
        }

        public override bool IsElementValid(ref string ValidationErrorMessage)
        {
            bool bReturn = true;
            if (base.IsElementValid(ref ValidationErrorMessage))
            {
                // An ID that is empty makes the variable invalid. An ID of spaces passes this
                // check.
                if (this.ID.Length <= 0)
                {
                    ValidationErrorMessage += "\r\nID needs to be specified for a formula variable.";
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
